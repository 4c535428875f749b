' Stand-in for Oracle's client and server (System.Data.OracleClient): neither can be had here, so the
' connection opens the SQLite database file that the connection string's Data Source names, through
' Mono.Data.Sqlite.
Namespace System.Data.OracleClient

    Public NotInheritable Class OracleConnection

        Public Property ConnectionString As String

        Friend mcnnSqlite As SqliteConnection

        Shared Sub New()
            ' The Oracle functions that the project's SQL calls and SQLite lacks.
            SqliteFunction.RegisterFunction(GetType(OracleNVL))
            SqliteFunction.RegisterFunction(GetType(OracleDECODE))
            SqliteFunction.RegisterFunction(GetType(OracleTO_CHAR))
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnnSqlite Is Nothing Then Return ConnectionState.Closed
                Return mcnnSqlite.State
            End Get
        End Property

        Public Sub Open()
            Dim bld As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            ' A relative Data Source lies in the program's folder. Like a server, it makes no new database.
            Dim strFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, CStr(bld("Data Source")))
            mcnnSqlite = New SqliteConnection("Data Source=" & strFile & ";FailIfMissing=True")
            mcnnSqlite.Open()
        End Sub

        Public Sub Close()
            If mcnnSqlite IsNot Nothing Then mcnnSqlite.Close()
        End Sub

    End Class

End Namespace
