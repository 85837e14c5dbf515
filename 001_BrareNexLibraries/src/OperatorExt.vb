''' <summary>
''' A filter operator: its short Text for a button, a HelpText for a menu, and the operators that
''' suit a SQL data type. Operators compare equal by their value, so a copy matches the shared one.
''' </summary>
<Serializable>
Public NotInheritable Class OperatorExt
    Public ReadOnly Property Value As Integer
    Public ReadOnly Property Name As String
    Public ReadOnly Property Text As String
    Public ReadOnly Property HelpText As String

    Private Sub New(mValue As Integer, mName As String, mText As String, mHelpText As String)
        Value = mValue : Name = mName : Text = mText : HelpText = mHelpText
    End Sub

    Public Shared ReadOnly Equal As New OperatorExt(0, "Equal", "=", "Equal to the value")
    Public Shared ReadOnly NotEqualTo As New OperatorExt(1, "NotEqualTo", "<>", "Not equal to the value")
    Public Shared ReadOnly StartsWith As New OperatorExt(2, "StartsWith", "abc*", "Starts with the text")
    Public Shared ReadOnly EndsWith As New OperatorExt(3, "EndsWith", "*abc", "Ends with the text")
    Public Shared ReadOnly Contains As New OperatorExt(4, "Contains", "*abc*", "Contains the text")
    Public Shared ReadOnly Wildcards As New OperatorExt(5, "Wildcards", "a?c*", "Matches the pattern (* any text, ? one character)")
    Public Shared ReadOnly Before As New OperatorExt(6, "Before", "<=", "On or before the value")
    Public Shared ReadOnly After As New OperatorExt(7, "After", ">=", "On or after the value")
    Public Shared ReadOnly Between As New OperatorExt(8, "Between", "a..b", "Between the two values")
    Public Shared ReadOnly IsNull As New OperatorExt(9, "IsNull", "Ø", "Has no value")

    ''' <summary>
    ''' Text types get the text operators, date and number types the comparisons, others equality.
    ''' The first one is the default.
    ''' </summary>
    Public Shared Function GetOperators(DataType As SqlDbType) As IEnumerable(Of OperatorExt)
        Select Case DataType
            Case SqlDbType.Char, SqlDbType.NChar, SqlDbType.VarChar, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.NText, SqlDbType.Xml
                Return {StartsWith, EndsWith, Contains, Equal, NotEqualTo, Wildcards}
            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2, SqlDbType.SmallDateTime, SqlDbType.DateTimeOffset, SqlDbType.Time,
                 SqlDbType.TinyInt, SqlDbType.SmallInt, SqlDbType.Int, SqlDbType.BigInt, SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Real, SqlDbType.Money, SqlDbType.SmallMoney
                Return {Equal, Before, After, Between, NotEqualTo, IsNull}
            Case Else
                Return {Equal, NotEqualTo, IsNull}
        End Select
    End Function

    ''' <summary>
    ''' The operator's text followed by the value, drawn on a bitmap Width pixels wide for a grid cell.
    ''' </summary>
    Public Function ToImage(Value As String, Width As Integer) As System.Drawing.Image
        Dim Bmp As New System.Drawing.Bitmap(Width, 16)
        Using G = System.Drawing.Graphics.FromImage(Bmp), F As New System.Drawing.Font("Tahoma", 8.25!)
            G.DrawString(Text & " " & Value, F, System.Drawing.Brushes.Black, 0, 1)
        End Using
        Return Bmp
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other = TryCast(obj, OperatorExt)
        Return other IsNot Nothing AndAlso other.Value = Value
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Value
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Shared Operator =(a As OperatorExt, b As OperatorExt) As Boolean
        If a Is Nothing OrElse b Is Nothing Then Return a Is b
        Return a.Value = b.Value
    End Operator

    Public Shared Operator <>(a As OperatorExt, b As OperatorExt) As Boolean
        Return Not a = b
    End Operator
End Class
