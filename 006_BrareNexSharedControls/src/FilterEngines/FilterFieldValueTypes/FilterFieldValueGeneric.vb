' Holds a filter value of a generic type for a FilterField as a pair of bounds, and turns it into
' display text, SQL with inline literals, or SQL with named parameters. Value1 is the lower bound
' and Value2 the upper. DBNull in one bound leaves that side open, DBNull in both means IS NULL,
' and equal bounds mean a single-value match. _ToStringSQL builds a condition template with
' @Value1/@Value2 placeholders. The two public ToStringSQL overloads then replace those
' placeholders either with formatted literals or with parameter names added to a DataFields
' collection. Text is refreshed from ToString once both bounds are set.
Imports System.Data, Syncfusion.Windows.Forms.Tools, System.Windows.Forms
Imports BrareNex.SharedControls.FilterEngines
Imports BrareNex.Libraries

Namespace FilterEngines.FilterFieldValueTypes

  Public Class FilterFieldValueGeneric(Of NumType)
    Inherits FilterFieldValue

    Implements IFilterFieldValueGeneric

    ''' <summary>
    ''' Lower bound of the range; DBNull means there is no lower limit.
    ''' </summary>
    Private _Value1 As Object
    ''' <summary>
    ''' Upper bound of the range; DBNull means there is no upper limit.
    ''' </summary>
    Private _Value2 As Object

    Friend Sub New(ByVal Fld As FilterField, ByVal Idx As Integer)
      MyBase.New(Fld, Idx)
    End Sub

    Friend Sub New(ByVal Fld As FilterField, ByVal Idx As Integer, ByVal mValue1 As NumType, _
      ByVal mValue2 As NumType)

      Me.New(Fld, Idx)

      _Value1 = mValue1
      _Value2 = mValue2

      ' Text is recomputed so the display matches the bounds just stored.
      Me.Text = Me.ToString

    End Sub

    Friend Sub New(ByVal Fld As FilterField, ByVal Idx As Integer, ByVal mValue1 As Object, _
          ByVal mValue2 As Object)

      Me.New(Fld, Idx)

      _Value1 = mValue1
      _Value2 = mValue2

      Me.Text = Me.ToString
    End Sub

    Public ReadOnly Property DataType() As SqlDbType Implements IFilterFieldValueGeneric.DataType
      Get
        Return MyBase.FilterField.DataType
      End Get
    End Property

    Friend Shadows ReadOnly Property FilterField() As FilterField Implements IFilterFieldValueGeneric.FilterField
      Get
        Return MyBase.FilterField
      End Get
    End Property

    Friend Shadows Sub CreateNode()
      ' When the parent field has no tree node yet, or this value is hidden, no node is made. Node
      ' stays Nothing, so ShowNode does nothing.
      If Me.FilterField.Node Is Nothing OrElse Not Me.Visible Then Exit Sub

      ' Create the Node
      Me.Node = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("")

      ' Only DateTime values get an editor control. Other types get a bare node, which is why the
      ' height and focus steps check CustomControl for Nothing.
      If GetType(NumType).Equals(GetType(DateTime)) Then
        Me.Node.CustomControl = New DateFieldValueNode(Me)
      End If

      ' Give it a height and Add it
      If Not Me.Node.CustomControl Is Nothing Then Me.Node.Height = Me.Node.CustomControl.Height
      Me.FilterField.Node.Nodes.Add(Me.Node)
      Me.Node.Checked = True

      ' Focus This Node
      If Not Me.Node.CustomControl Is Nothing Then
        If Me.Node.CustomControl.CanFocus Then Me.Node.CustomControl.Focus()
      End If

    End Sub

    Protected Overrides Sub ShowNode()
      If Me.Node Is Nothing Then Exit Sub

      Me.Node.Tag = Me
      Me.Node.Enabled = Me.Enabled
      Me.Node.EnabledButtons = Me.Enabled
      Me.Node.Checked = Me.Checked
    End Sub

    Public Property Value1() As Object Implements IFilterFieldValueGeneric.Value1
      Get
        Return _Value1
      End Get
      Set(ByVal Value As Object)

        _Value1 = Value

        ' ToString reads both bounds, so Text is only refreshed once neither is Nothing; until
        ' then Text keeps its previous value.
        If _Value1 Is Nothing Or _Value2 Is Nothing Then Exit Property

        Me.Text = Me.ToString

      End Set
    End Property

    Public Property Value2() As Object Implements IFilterFieldValueGeneric.Value2
      Get
        Return _Value2
      End Get
      Set(ByVal Value As Object)
        _Value2 = Value

        If _Value1 Is Nothing Or _Value2 Is Nothing Then Exit Property

        Me.Text = Me.ToString
      End Set
    End Property

    Public Overrides Function ToString() As String

      Dim ReturnStr As String = ""

      ' Example: Value1 = DBNull and Value2 = 100 give "Less Than 100", or "Before" followed by
      ' the formatted value for DateTime; DBNull in Value2 gives "More Than"/"After".
      If IsDBNull(_Value1) And IsDBNull(_Value2) Then
        ReturnStr = "Is NULL"
      ElseIf IsDBNull(_Value1) Then
        If Me.FilterField.DisplayFormat <> "" Then
          ReturnStr = Format(CType(Value2, NumType), Me.FilterField.DisplayFormat)
        Else
          ReturnStr = Value2.ToString
        End If
        If GetType(NumType).Equals(GetType(DateTime)) Then
          ReturnStr = "Before " & ReturnStr
        Else
          ReturnStr = "Less Than " & ReturnStr
        End If
      ElseIf IsDBNull(_Value2) Then
        If Me.FilterField.DisplayFormat <> "" Then
          ReturnStr = Format(CType(Value1, NumType), Me.FilterField.DisplayFormat)
        Else
          ReturnStr = Value1.ToString
        End If
        If GetType(NumType).Equals(GetType(DateTime)) Then
          ReturnStr = "After " & ReturnStr
        Else
          ReturnStr = "More Than " & ReturnStr
        End If
      Else
        ' Equal bounds show as one value: 5 and 5 give "= 5", while 5 and 10 give "Between 5 AND
        ' 10". DisplayFormat, when set, is applied after casting to NumType.
        If Value1 = Value2 Then
          If Me.FilterField.DisplayFormat <> "" Then
            ReturnStr = String.Format("= {0}", Format(CType(Value1, NumType), Me.FilterField.DisplayFormat))
          Else
            ReturnStr = String.Format("= {0}", Value1.ToString)
          End If
        Else
          If Me.FilterField.DisplayFormat <> "" Then
            ReturnStr = String.Format("Between {0} AND {1}", _
                Format(CType(Value1, NumType), Me.FilterField.DisplayFormat), Format(CType(Value2, NumType), Me.FilterField.DisplayFormat))
          Else
            ReturnStr = String.Format("Between {0} AND {1}", Value1.ToString, Value2.ToString)
          End If
        End If
      End If

      Return ReturnStr

    End Function

    Private Function _ToStringSQL() As String

      Dim ReturnStr As String = ""

      If IsDBNull(_Value1) And IsDBNull(_Value2) Then
        ReturnStr = String.Format("({0} IS NULL)", Me.FilterField.FieldName)
      ElseIf IsDBNull(_Value1) Then
        ReturnStr = String.Format("({0} <= @Value2)", Me.FilterField.FieldName)
      ElseIf IsDBNull(_Value2) Then
        ReturnStr = String.Format("({0} >= @Value1)", Me.FilterField.FieldName)
      Else
        ' In the whole-day template @Value1 appears twice; both callers use String.Replace, which
        ' replaces every occurrence, so both uses get the same literal or parameter.
        If Value1 = Value2 AndAlso TypeOf _Value1 Is Date Then
          ' One date ("Is on") covers that whole day, whatever the time of day in the column.
          ReturnStr = String.Format("(({0} >= @Value1) AND ({0} < DATEADD(day, 1, @Value1)))", Me.FilterField.FieldName)
        ElseIf Value1 = Value2 Then
          ReturnStr = String.Format("({0} = @Value1)", Me.FilterField.FieldName)
        Else
          ReturnStr = String.Format("(({0} >= @Value1) AND ({0} <= @Value2))", Me.FilterField.FieldName)
        End If
      End If

      Return ReturnStr

    End Function

    Public Overrides Function ToStringSQL() As String
      ' An empty StoreFormat skips the extra formatting step in the overload below.
      Return Me.ToStringSQL("")
    End Function

    Public Overloads Function ToStringSQL(ByVal StoreFormat As String) As String

      Dim ReturnStr As String = _ToStringSQL()

      ' The literal is built in steps, and each later step overrides the earlier one: trimmed
      ' ToString, then the invariant date pattern for DateTime fields, then StoreFormat when
      ' given. Only DateTime fields are quoted, so other values go in bare.
      If ReturnStr.Contains("@Value1") Then
        Dim strVal As String = Me.Value1.ToString.Trim
        ' InvariantCulture keeps the date text independent of the machine's regional settings.
        If Me.FilterField.DataType = SqlDbType.DateTime Then strVal = CDate(Value1).ToString("yyyyMMdd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture)
        If StoreFormat <> "" Then strVal = Format(Value1, StoreFormat)
        If Me.FilterField.DataType = SqlDbType.DateTime Then strVal = "'" & strVal & "'"
        ReturnStr = ReturnStr.Replace("@Value1", strVal)
      End If

      If ReturnStr.Contains("@Value2") Then
        Dim strVal As String = Me.Value2.ToString.Trim
        If Me.FilterField.DataType = SqlDbType.DateTime Then strVal = CDate(Value2).ToString("yyyyMMdd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture)
        If StoreFormat <> "" Then strVal = Format(Value2, StoreFormat)
        If Me.FilterField.DataType = SqlDbType.DateTime Then strVal = "'" & strVal & "'"
        ReturnStr = ReturnStr.Replace("@Value2", strVal)
      End If

      Return ReturnStr

    End Function

    Public Overrides Function ToStringSQL(ByRef Params As Libraries.DataFields) As String

      Dim ReturnStr As String = _ToStringSQL()
      Dim ParamCounter As Integer = -1

      If Params Is Nothing Then Params = New DataFields

      If ReturnStr.Contains("@Value1") Then
        Dim strParam As String = String.Format("@{0}_{1}a", Me.FilterField.FieldName, Me.Index.ToString)
        ReturnStr = ReturnStr.Replace("@Value1", strParam)
        With Params.Add(New DataField(strParam, Me.FilterField.DataType))
          .Value = Value1
        End With
      End If

      If ReturnStr.Contains("@Value2") Then
        Dim strParam As String = String.Format("@{0}_{1}b", Me.FilterField.FieldName, Me.Index.ToString)
        ReturnStr = ReturnStr.Replace("@Value2", strParam)
        ParamCounter += 1
        With Params.Add(New DataField(strParam, Me.FilterField.DataType))
          .Value = Value2
        End With
      End If

      Return ReturnStr

    End Function

    ''' <summary>
    ''' RemoveAt uses Index as a position in FieldValues, so Index must match this value's current
    ''' place in that list.
    ''' </summary>
    Friend Sub RemoveMe() Implements IFilterFieldValueGeneric.RemoveMe
      Me.FilterField.FieldValues.RemoveAt(Me.Index)
      Me.FilterField.Node.TreeView.Refresh()
    End Sub
  End Class

End Namespace
