Namespace clsKMF

    ''' <summary>
    ''' The customer master KMF: finds a customer of company mintKaisya by its code CCD.
    ''' </summary>
    Public Class mclsKMF

        ''' <summary>
        ''' The caller must set all three fields before fncGetByCCD. mobjcommDB is used there only
        ''' to log an error.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer

        ' The customer found; mlngCD stays 0 when none was.
        Public mudtKMF(0) As 顧客項目
        Public Structure 顧客項目
            Dim mlngCD As Long
        End Structure

        ''' <summary>
        ''' fncGetByCCD writes mlngCD only on a hit. Without this call first, a miss leaves the
        ''' previous customer's CD in place.
        ''' </summary>
        Public Sub sub顧客_Clear_All()
            ReDim mudtKMF(0)
        End Sub

        '/// 顧客CCDから顧客を読む。見つかれば True。
        Public Function fncGetByCCD(ByVal lngCCD As Long) As Boolean
            Dim cmdMate As New OracleCommand
            Dim rdrMate As OracleDataReader
            Dim blnFound As Boolean
            With cmdMate
                .CommandText = "SELECT CD FROM KMF WHERE KAISYA = :KAISYA AND CCD = :CCD"
                .Connection = mcnnMate
                .Parameters.AddWithValue("KAISYA", mintKaisya)
                .Parameters.AddWithValue("CCD", lngCCD)
            End With
            Try
                rdrMate = cmdMate.ExecuteReader
                ' Only the first row is read if several match.
                blnFound = rdrMate.Read()
                If blnFound Then mudtKMF(0).mlngCD = CLng(rdrMate("CD"))
                rdrMate.Close()
            Catch ex As Exception
                Call mobjcommDB.psbログ出力ERR(",clsKMF", cmdMate.CommandText, ex)
                ' An error returns False just as a miss does. Only the log tells the two apart.
                Return False
            End Try
            Return blnFound
        End Function

    End Class

End Namespace
