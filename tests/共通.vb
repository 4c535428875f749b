''' <summary>
''' Runs every test of this program and ends with the line "N passed, N failed". Helpers: a new
''' stand-in database per test, rows written into it, and a run of the form as a caller does it.
''' </summary>
Module 共通

    Friend ReadOnly gstrDir As String = AppDomain.CurrentDomain.BaseDirectory
    Friend ReadOnly gstrLog As String = IO.Path.Combine(gstrDir, "LOG", "Mate.log")
    Friend gintMsgBox As Integer

    Function Main() As Integer
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        runner.Load(GetType(共通).Assembly, New Dictionary(Of String, Object))
        Dim res As ITestResult = runner.Run(TestListener.NULL, TestFilter.Empty)
        Call sub結果(res)
        Console.WriteLine(res.PassCount & " passed, " & res.FailCount & " failed")
        Return If(res.FailCount = 0 AndAlso res.PassCount > 0, 0, 1)
    End Function

    Private Sub sub結果(ByVal res As ITestResult)
        If res.HasChildren Then
            For Each resChild As ITestResult In res.Children
                Call sub結果(resChild)
            Next
        Else
            Console.WriteLine(res.ResultState.Status.ToString & " " & res.FullName & " " & res.Message)
        End If
    End Sub

    ' A new Mate.db from the shipped schema, and no log.
    Friend Sub subDB作成()
        IO.File.Delete(IO.Path.Combine(gstrDir, "Mate.db"))
        IO.File.Delete(gstrLog)
        Call subSQL(IO.File.ReadAllText(IO.Path.Combine(gstrDir, "schema.sql")))
    End Sub

    Friend Sub subSQL(ByVal strSQL As String, ParamArray objValues() As Object)
        Using cnn As New SqliteConnection("Data Source=" & IO.Path.Combine(gstrDir, "Mate.db"))
            cnn.Open()
            Using cmd As New SqliteCommand(strSQL, cnn)
                For int As Integer = 0 To objValues.Length - 1
                    cmd.Parameters.AddWithValue(":P" & int, objValues(int))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' Rows of company 1: objValues holds one value per column of strCols, row after row.
    Friend Sub subInsert(ByVal strTable As String, ByVal strCols As String, ParamArray objValues() As Object)
        Dim intCols As Integer = strCols.Split(","c).Length
        For intRow As Integer = 0 To objValues.Length - 1 Step intCols
            Dim strNames As String = String.Join(",", Enumerable.Range(0, intCols).Select(Function(int) ":P" & int))
            Call subSQL("INSERT INTO " & strTable & " (KAISYA," & strCols & ") VALUES (1," & strNames & ")",
                        objValues.Skip(intRow).Take(intCols).ToArray())
        Next
    End Sub

    ' Shows the form as a caller does, after subPara_new, into gudtOutTable_1. A timer closes each
    ' message box; subItem runs whenever the form starts an item.
    Friend Function fncRun(ByVal subSet As Action(Of mFrm集計合計), Optional ByVal subItem As Action(Of mFrm集計合計) = Nothing) As mFrm集計合計
        Dim frm As New mFrm集計合計
        frm.subPara_new()
        frm.gintDataTableNo = 1
        subSet(frm)
        If subItem IsNot Nothing Then AddHandler frm.Controls("btnCancel").TextChanged, Sub() subItem(frm)
        gintMsgBox = 0
        Using tmr As New Timer With {.Interval = 50}
            AddHandler tmr.Tick, Sub()
                                     For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If frmOpen IsNot frm Then frmOpen.Close() : gintMsgBox += 1
                                     Next
                                 End Sub
            tmr.Start()
            frm.ShowDialog()
        End Using
        Return frm
    End Function

    ' The table's rows as "v1,v2 / v1,v2", with the values of strCols.
    Friend Function fncText(ByVal dtb As DataTable, ByVal strCols As String) As String
        Return String.Join(" / ", dtb.Rows.Cast(Of DataRow).Select(
            Function(row) String.Join(",", strCols.Split(","c).Select(Function(strCol) row(strCol).ToString()))))
    End Function

End Module
