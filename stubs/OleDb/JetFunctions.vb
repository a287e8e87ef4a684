' STAND-IN, part of the OLE DB stand-in (see OleDb.vb): the Jet functions that the program's SQL
' calls, written as SQLite functions. Dates and times come in as text 'yyyy-MM-dd HH:mm:ss'.
Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetFunctions
        Friend Shared Sub Register()
            For Each t As Type In New Type() {GetType(JetHour), GetType(JetWeekDay), GetType(JetCSng), GetType(JetCStr), GetType(JetIIf), GetType(JetIsNull), GetType(JetStDev)}
                SqliteFunction.RegisterFunction(t)
            Next
        End Sub

        Friend Shared Function ToDate(ByVal value As Object) As Date
            Return Convert.ToDateTime(value, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    <SqliteFunction(Name:="Hour", Arguments:=1, FuncType:=FunctionType.Scalar)> _
    Friend Class JetHour
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Return JetFunctions.ToDate(args(0)).Hour
        End Function
    End Class

    ''' <summary>
    ''' Sunday is 1 and Saturday 7, as Jet's WeekDay without a second argument.
    ''' </summary>
    <SqliteFunction(Name:="WeekDay", Arguments:=1, FuncType:=FunctionType.Scalar)> _
    Friend Class JetWeekDay
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Return CInt(JetFunctions.ToDate(args(0)).DayOfWeek) + 1
        End Function
    End Class

    <SqliteFunction(Name:="CSng", Arguments:=1, FuncType:=FunctionType.Scalar)> _
    Friend Class JetCSng
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Return Convert.ToSingle(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="CStr", Arguments:=1, FuncType:=FunctionType.Scalar)> _
    Friend Class JetCStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Return Convert.ToString(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="IIF", Arguments:=3, FuncType:=FunctionType.Scalar)> _
    Friend Class JetIIf
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If Not IsDBNull(args(0)) AndAlso Convert.ToDouble(args(0)) <> 0 Then Return args(1)
            Return args(2)
        End Function
    End Class

    <SqliteFunction(Name:="JetIsNull", Arguments:=1, FuncType:=FunctionType.Scalar)> _
    Friend Class JetIsNull
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            ' Jet's IsNull gives True as -1, but this stub gives 1, so SQL that compares the
            ' result with -1 behaves differently here. It is also registered under the name
            ' JetIsNull, not IsNull.
            Return If(IsDBNull(args(0)), 1, 0)
        End Function
    End Class

    ''' <summary>
    ''' Sample standard deviation; Null below two values, as Jet's StDev.
    ''' </summary>
    <SqliteFunction(Name:="StDev", Arguments:=1, FuncType:=FunctionType.Aggregate)> _
    Friend Class JetStDev
        Inherits SqliteFunction
        Public Overrides Sub [Step](ByVal args() As Object, ByVal stepNumber As Integer, ByRef contextData As Object)
            If contextData Is Nothing Then contextData = New List(Of Double)
            If Not IsDBNull(args(0)) Then CType(contextData, List(Of Double)).Add(Convert.ToDouble(args(0)))
        End Sub

        Public Overrides Function Final(ByVal contextData As Object) As Object
            Dim values As List(Of Double) = CType(contextData, List(Of Double))
            If values Is Nothing OrElse values.Count < 2 Then Return DBNull.Value
            Dim mean As Double = values.Average()
            Return Math.Sqrt(values.Sum(Function(v) (v - mean) ^ 2) / (values.Count - 1))
        End Function
    End Class
End Namespace
