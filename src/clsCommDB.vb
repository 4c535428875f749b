Namespace clsCommDB

    ''' <summary>
    ''' The program's common routines: the settings, the database connection, the server date and the log.
    ''' </summary>
    Public Class mclsCommDB

        ' The settings file, read from mstrPATH.
        Public Const C_設定ファイル As String = "Xml初期設定.xml"

        ''' <summary>
        ''' Folder that holds the settings file and under which the log path is combined. It must be
        ''' set before pfc共通開始: if it is Nothing, Path.Combine throws inside the Try and the method
        ''' returns False.
        ''' </summary>
        Public mstrPATH As String
        ''' <summary>
        ''' Replaced as a whole by pfc共通開始 on a successful read. Until then every field is Nothing
        ''' or 0, so psbログ出力 would combine a Nothing log path.
        ''' </summary>
        Public Xml初期設定 As New 初期設定項目
        ''' <summary>
        ''' Opened by pfcDBOpen and queried by pfcGetSysdate. Nothing in this class closes it.
        ''' </summary>
        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Filled by pfcGetSysdate with the server date as a yyyymmdd number. mintSYSDATE_Time
        ''' holds hhmmss through CInt, so a time read as "090507" is stored as 90507, losing its
        ''' leading zero.
        ''' </summary>
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer

        ''' <summary>
        ''' Remembers the flag given to pfc共通開始, so psb共通終了 logs the end only when the start was
        ''' logged.
        ''' </summary>
        Private mblnログ出力 As Boolean

        '/// 共通開始: 設定ファイル読込み。blnログ出力 True は開始と終了をログに書く。
        Public Function pfc共通開始(ByVal blnログ出力 As Boolean) As Boolean
            ' Any failure here, such as a missing file or bad XML, returns False without writing a
            ' log. Xml初期設定 is assigned only after a full read, so it keeps its previous contents.
            Try
                Using stmXml As New IO.FileStream(IO.Path.Combine(mstrPATH, C_設定ファイル), IO.FileMode.Open, IO.FileAccess.Read)
                    Xml初期設定 = CType(New XmlSerializer(GetType(初期設定項目)).Deserialize(stmXml), 初期設定項目)
                End Using
            Catch ex As Exception
                Return False
            End Try
            mblnログ出力 = blnログ出力
            ' Logging can only follow the read, because the log path and file name come from the
            ' settings just loaded.
            If mblnログ出力 Then Call psbログ出力("開始")
            Return True
        End Function

        '/// データベース接続開始
        Public Function pfcDBOpen() As Boolean
            Try
                ' Xmlオラクル is passed as the connection string as it stands. On failure the error is
                ' logged and False is returned, while mcnnMate may still hold the unopened
                ' connection.
                mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
            Catch ex As Exception
                Call psbログ出力ERR(",pfcDBOpen", "", ex)
                Return False
            End Try
            Return True
        End Function

        '/// Server日付取得: yyyymmdd と hhmmss
        Public Function pfcGetSysdate() As Boolean
            Dim cmdMate As New OracleCommand
            Dim rdrMate As OracleDataReader
            With cmdMate
                .CommandText = "SELECT TO_CHAR(SYSDATE,'YYYYMMDD') AS SDATE, TO_CHAR(SYSDATE,'HH24MISS') AS STIME FROM DUAL"
                .Connection = mcnnMate
            End With
            Try
                rdrMate = cmdMate.ExecuteReader
                ' Read's result is not checked. SELECT ... FROM DUAL gives one row; if no row
                ' came, the indexers below would throw and the method would return False.
                rdrMate.Read()
                mintSYSDATE = CInt(rdrMate("SDATE"))
                mintSYSDATE_Time = CInt(rdrMate("STIME"))
                rdrMate.Close()
            Catch ex As Exception
                Call psbログ出力ERR(",pfcGetSysdate", cmdMate.CommandText, ex)
                Return False
            End Try
            Return True
        End Function

        '/// ログ出力: 設定の XmlLOG_PATH の XmlLOG に日時付きで追記
        Public Sub psbログ出力(ByVal strMSG As String)
            ' The file is mstrPATH\XmlLOG_PATH\XmlLOG. If XmlLOG_PATH is absolute, Path.Combine
            ' drops mstrPATH.
            Dim strFile As String = IO.Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH, Xml初期設定.XmlLOG)
            ' CreateDirectory does nothing when the folder already exists, so calling it on every
            ' write is harmless.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strFile))
            ' Write failures are not caught here. They reach the caller, including the Catch
            ' blocks that call psbログ出力ERR.
            IO.File.AppendAllText(strFile, Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strMSG & vbCrLf)
        End Sub

        '/// エラーログ出力: プログラムID、SQL、エラー
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, ByVal ex As Exception)
            ' Callers pass a leading comma in strPGMID. For example, pfcDBOpen with an empty SQL
            ' logs "ERR,pfcDBOpen,,<message>".
            Dim strMSG As String = "ERR" & strPGMID & "," & strSQL
            If ex IsNot Nothing Then strMSG &= "," & ex.Message
            Call psbログ出力(strMSG)
        End Sub

        '/// 共通終了
        Public Sub psb共通終了()
            If mblnログ出力 Then Call psbログ出力("終了")
        End Sub

    End Class

    ''' <summary>
    ''' The settings file's contents, one element per setting.
    ''' </summary>
    <XmlRoot("Xml初期設定")>
    Public Class 初期設定項目
        ''' <summary>
        ''' XmlSerializer fills each public field from the child element of the same name. An
        ''' element absent from the file leaves the field at Nothing or 0.
        ''' </summary>
        Public Xml会社 As Integer
        Public Xml店舗 As Integer
        Public Xml名称 As String
        Public Xml端末 As Integer
        Public Xml端末名称 As String
        Public Xml担当者 As Long
        Public Xml複数起動 As Integer
        ''' <summary>
        ''' Used by pfcDBOpen as the connection string.
        ''' </summary>
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As Integer
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As Integer
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        ''' <summary>
        ''' Relative to mstrPATH unless absolute; see psbログ出力.
        ''' </summary>
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As Integer
        Public Xml担当Level As Integer
        Public XmlメンテMode As Integer
        Public Xml実行チェック As Boolean
        Public XmlSuperPassWord As Integer
        Public XmlPrintNo As Integer
        Public Xml検索 As Integer
    End Class

End Namespace
