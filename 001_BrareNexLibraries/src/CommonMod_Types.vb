Imports BrareNex.Common
Imports BrareNex.Common.DynamicDomains.CommonMod_Types

Public Module CommonMod_Types

    ' *******************************************************************************
    ' *   CDATE(x) function cannot convert string values like mm/yy to a date unless
    ' *   stated otherwise in system date format. This function allows us to convert any
    ' *   classic ASP dateformat of mm/yy in same format. For invalid formats
    ' *   (except empty, NOthing or NULL) just return null.
    ' *******************************************************************************

    Public Function CDateTime(Obj As Object) As DateTime_Nullable
        Dim dt As New DateTime_Nullable(Obj)
        Return dt
    End Function

    ' *******************************************************************************
    ' *   ToDateTime(dt) function cannot convert string values like mm/yy to a date unless
    ' *   stated otherwise in system date format. This function allows us to convert any
    ' *   classic ASP dateformat of mm/yy in same format. For invalid formats
    ' *   (except empty, NOthing or NULL) just return null.
    ' *******************************************************************************

    Public Function ToDateTime(Source As DateTime) As DateTime_Nullable
        Dim dt As New DateTime_Nullable(Source)
        Return dt
    End Function

    Public Function ToDateTime(Source As DateTime?) As DateTime_Nullable
        Dim dt As New DateTime_Nullable(Source)
        Return dt
    End Function

    ''' <summary>
    ''' IIf evaluates both values and returns Object, so True gives 1 and False gives 0 by default.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToNumericValue(Source As Boolean, Optional TrueValue As Object = 1, Optional FalseValue As Object = 0) As Object
        Return IIf(Source, TrueValue, FalseValue)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToValue(Of T)(Source As Boolean, TrueValue As T, FalseValue As T) As T
        ' The Object result of IIf is converted back to T.
        Return IIf(Source, TrueValue, FalseValue)
    End Function

    Public Function ToString(Source As Boolean, TrueValue As String, FalseValue As String) As String
        Return IIf(Source, TrueValue, FalseValue)
    End Function

    ''' <summary>
    ''' Source is ByRef, so the caller's variable changes too. Example: with i = 5, Plus(i, 2)
    ''' returns 7 and i becomes 7.
    ''' </summary>
    Public Function Plus(ByRef Source As Integer, Optional AddValue As Integer = 1) As Integer
        Source += AddValue
        Return Source
    End Function

    ''' <summary>
    ''' Like Plus, the caller's variable is reduced and the new value returned: with i = 5, Minus(i)
    ''' returns 4.
    ''' </summary>
    Public Function Minus(ByRef Source As Integer, Optional SubtractValue As Integer = 1) As Integer
        Source -= SubtractValue
        Return Source
    End Function


End Module
