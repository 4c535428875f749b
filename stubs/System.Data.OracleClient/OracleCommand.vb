' Stand-in for Oracle's OracleCommand (System.Data.OracleClient): runs the project's Oracle SQL on SQLite as
' it is written, but for what SQLite lacks: the (+) outer-join marker, DUAL and SYSDATE.
Namespace System.Data.OracleClient

    Public NotInheritable Class OracleCommand

        ' A condition "AND X.col = Y.col(+)": Y is the outer-joined alias.
        Private Const C_外部結合 As String = "\s+AND\s+([\w.]+)\s*=\s*(\w+)\.(\w+)\s*\(\+\)"

        Public Property CommandText As String
        Public Property Connection As OracleConnection
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Function ExecuteReader() As OracleDataReader
            Dim cmd As New SqliteCommand(fncSqlite(CommandText), Connection.mcnnSqlite)
            For Each kvp As KeyValuePair(Of String, Object) In Parameters.mdicValue
                cmd.Parameters.AddWithValue(":" & kvp.Key, kvp.Value)
            Next
            Return New OracleDataReader(cmd.ExecuteReader())
        End Function

        Private Shared Function fncSqlite(ByVal strSQL As String) As String
            Dim dicOn As New Dictionary(Of String, String)
            ' The (+) conditions of one alias become the ON of a LEFT JOIN that takes the place of that
            ' alias's comma entry in FROM.
            For Each mat As Match In Regex.Matches(strSQL, C_外部結合)
                Dim strAlias As String = mat.Groups(2).Value
                Dim strOn As String = mat.Groups(1).Value & " = " & strAlias & "." & mat.Groups(3).Value
                dicOn(strAlias) = If(dicOn.ContainsKey(strAlias), dicOn(strAlias) & " AND ", "") & strOn
            Next
            strSQL = Regex.Replace(strSQL, C_外部結合, " ")
            For Each strAlias As String In dicOn.Keys
                strSQL = New Regex(",\s*(\w+)\s+" & strAlias & "\b").Replace(strSQL, " LEFT JOIN $1 " & strAlias & " ON " & dicOn(strAlias) & " ", 1)
            Next
            ' SQLite selects without FROM DUAL, and reads the server's clock as local time.
            strSQL = Regex.Replace(strSQL, "\s+FROM\s+DUAL\b", " ", RegexOptions.IgnoreCase)
            Return Regex.Replace(strSQL, "\bSYSDATE\b", "datetime('now','localtime')", RegexOptions.IgnoreCase)
        End Function

    End Class

    Public NotInheritable Class OracleParameterCollection

        Friend ReadOnly mdicValue As New Dictionary(Of String, Object)

        ' The name goes without its colon, as with Oracle's client.
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            mdicValue(parameterName) = value
        End Sub

    End Class

End Namespace
