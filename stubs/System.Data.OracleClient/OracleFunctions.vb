' Stand-in for the Oracle server's own functions that the project's SQL calls and SQLite lacks: NVL, DECODE
' and TO_CHAR of a date. SIGN is SQLite's own.
Namespace System.Data.OracleClient

    <SqliteFunction(Name:="NVL", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class OracleNVL
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If fncNull(args(0)) Then Return args(1)
            Return args(0)
        End Function

        Friend Shared Function fncNull(ByVal obj As Object) As Boolean
            Return obj Is Nothing OrElse TypeOf obj Is DBNull
        End Function

    End Class

    ''' <summary>
    ''' DECODE(expr, search1, result1, ... [, default]). As in Oracle, NULL matches NULL, and with no
    ''' default an unmatched expr gives NULL.
    ''' </summary>
    <SqliteFunction(Name:="DECODE", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class OracleDECODE
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            For int As Integer = 1 To args.Length - 2 Step 2
                If fncSame(args(0), args(int)) Then Return args(int + 1)
            Next
            If args.Length Mod 2 = 0 Then Return args(args.Length - 1)
            Return DBNull.Value
        End Function

        Private Shared Function fncSame(ByVal obj1 As Object, ByVal obj2 As Object) As Boolean
            If OracleNVL.fncNull(obj1) OrElse OracleNVL.fncNull(obj2) Then
                Return OracleNVL.fncNull(obj1) AndAlso OracleNVL.fncNull(obj2)
            End If
            If TypeOf obj1 Is String OrElse TypeOf obj2 Is String Then Return CStr(obj1) = CStr(obj2)
            Return CDec(obj1) = CDec(obj2)
        End Function

    End Class

    ''' <summary>
    ''' TO_CHAR(date, format) with the format elements YYYY, MM, DD, HH24, MI and SS.
    ''' </summary>
    <SqliteFunction(Name:="TO_CHAR", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class OracleTO_CHAR
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strFormat As String = CStr(args(1)).Replace("HH24", "HH").Replace("MI", "mm")
            strFormat = strFormat.Replace("YYYY", "yyyy").Replace("DD", "dd").Replace("SS", "ss")
            Return CDate(args(0)).ToString(strFormat)
        End Function

    End Class

End Namespace
