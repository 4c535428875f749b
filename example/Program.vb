''' <summary>
''' A calling program: makes the database from the shipped schema with a few sales rows, asks
''' mFrm集計合計 for sales totals per store and date, and prints what it hands back.
''' </summary>
Module Program

    Sub Main()
        Call subDB作成()

        Dim frm As New mFrm集計合計
        With frm
            .subPara_new()
            .gPara基本(3).intGroup = 0              ' 店舗
            .gPara基本(1).intGroup = 1              ' 日付
            .gPara基本(1).blnWhereFlag = True       ' 日付 20261201 - 20261231
            .gPara基本(1).lngFrom = 20261201
            .gPara基本(1).lngTo = 20261231
            .gPara取得(1).blnGetFlag = True          ' URI: KUBN 1, 11
            .gPara取得(2).blnGetFlag = True          ' URI_H: KUBN 2, 12
            .gPara取得(3).blnGetFlag = True          ' URI_ALL: both
            .gPara明細(1).blnGetFlag = True          ' _KSUU 数量
            .gPara明細(5).blnGetFlag = True          ' _URKEI 売上小計
            .gParaソート(1).blnSort_Flag = True
            .gParaソート(1).strSort_Name = "URI_ALL_URKEI"
            .gParaソート(1).intSort_Type = 1
            .gintDataTableNo = 1
            .gblnFrmDisp = True
            .ShowDialog()
        End With

        Console.WriteLine("gblnCancel=" & frm.gblnCancel & " gintRowCo=" & frm.gintRowCo)
        Dim dtb As DataTable = frm.gudtOutTable_1
        Console.WriteLine(String.Join(vbTab, dtb.Columns.Cast(Of DataColumn).Select(Function(col) col.ColumnName)))
        For Each row As DataRow In dtb.Rows
            Console.WriteLine(String.Join(vbTab, row.ItemArray))
        Next
    End Sub

    ' Mate.db, the database that the shipped settings name, beside this program.
    Private Sub subDB作成()
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        IO.File.Delete(IO.Path.Combine(strDir, "Mate.db"))
        Using cnn As New SqliteConnection("Data Source=" & IO.Path.Combine(strDir, "Mate.db"))
            cnn.Open()
            Using cmd As New SqliteCommand(IO.File.ReadAllText(IO.Path.Combine(strDir, "schema.sql")), cnn)
                cmd.ExecuteNonQuery()
            End Using
            ' 店舗, 日付, KUBN, 数量 DATA1, DATA3 (税込), DATA11 (内税)
            For Each lngRow() As Long In {New Long() {1, 20261201, 1, 2, 1100, 100},
                                          New Long() {1, 20261201, 2, 1, 550, 50},
                                          New Long() {1, 20261202, 12, -1, -550, -50},
                                          New Long() {2, 20261201, 1, 5, 3300, 300},
                                          New Long() {2, 20261130, 1, 9, 9900, 900}}
                Using cmd As New SqliteCommand("INSERT INTO URTZT (KAISYA, S_DATE, UTIME, TENPO, KUBN, DKUBN, DATA1, DATA3, DATA11) " &
                                               "VALUES (1, :S_DATE, 120000, :TENPO, :KUBN, 0, :DATA1, :DATA3, :DATA11)", cnn)
                    cmd.Parameters.AddWithValue(":TENPO", lngRow(0))
                    cmd.Parameters.AddWithValue(":S_DATE", lngRow(1))
                    cmd.Parameters.AddWithValue(":KUBN", lngRow(2))
                    cmd.Parameters.AddWithValue(":DATA1", lngRow(3))
                    cmd.Parameters.AddWithValue(":DATA3", lngRow(4))
                    cmd.Parameters.AddWithValue(":DATA11", lngRow(5))
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

End Module
