' Stand-in for Oracle's OracleDataReader (System.Data.OracleClient): reads the rows of the SQLite reader
' that the stand-in's OracleCommand opened.
Namespace System.Data.OracleClient

    Public NotInheritable Class OracleDataReader
        Inherits DbDataReader

        Private ReadOnly mrdrSqlite As SqliteDataReader

        Friend Sub New(ByVal rdrSqlite As SqliteDataReader)
            mrdrSqlite = rdrSqlite
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return mrdrSqlite.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mrdrSqlite.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mrdrSqlite.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mrdrSqlite.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mrdrSqlite.RecordsAffected
            End Get
        End Property

        ''' <summary>
        ''' Values come back as SQLite stores them, such as Int64, Double or String. Oracle's own
        ''' reader returns Decimal for NUMBER columns.
        ''' </summary>
        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return mrdrSqlite(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mrdrSqlite(name)
            End Get
        End Property

        Public Overrides Sub Close()
            mrdrSqlite.Close()
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            Return mrdrSqlite.GetSchemaTable()
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mrdrSqlite.GetEnumerator()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return mrdrSqlite.NextResult()
        End Function

        Public Overrides Function Read() As Boolean
            Return mrdrSqlite.Read()
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return mrdrSqlite.GetValues(values)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return mrdrSqlite.GetOrdinal(name)
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mrdrSqlite.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mrdrSqlite.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        ''' <summary>
        ''' Gives SQLite's declared type names, not Oracle's such as NUMBER or VARCHAR2.
        ''' </summary>
        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return mrdrSqlite.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return mrdrSqlite.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return mrdrSqlite.GetName(ordinal)
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return mrdrSqlite.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return mrdrSqlite.GetByte(ordinal)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return mrdrSqlite.GetChar(ordinal)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return mrdrSqlite.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return mrdrSqlite.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return mrdrSqlite.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return mrdrSqlite.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return mrdrSqlite.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return mrdrSqlite.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return mrdrSqlite.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return mrdrSqlite.GetInt64(ordinal)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return mrdrSqlite.GetString(ordinal)
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return mrdrSqlite.GetValue(ordinal)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return mrdrSqlite.IsDBNull(ordinal)
        End Function

    End Class

End Namespace
