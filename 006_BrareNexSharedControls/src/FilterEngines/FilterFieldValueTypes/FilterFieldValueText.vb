' Holds one text filter value and a comparison operator for a FilterField, and turns it into
' display text, a SQL condition with a quoted literal, or one with a named parameter. Both SQL
' paths share _ProcessValueAndOperator, which maps the operator to =, <> or LIKE and adds %
' wildcards. DBNull values are passed on to the base class. CreateNode hosts a
' StringFieldValueNode editor in the tree, and that editor writes text and operator changes back
' here.
Imports System.Data, Syncfusion.Windows.Forms.Tools, System.Windows.Forms
Imports BrareNex.SharedControls.FilterEngines
Imports BrareNex.Libraries

Namespace FilterEngines.FilterFieldValueTypes

  Public Class FilterFieldValueText
    Inherits FilterFieldValue


    ''' <summary>
    ''' Starts-with is the default, and the two-argument constructor keeps it.
    ''' </summary>
    Private _Operator As OperatorTypeEnum = OperatorTypeEnum.s_StartsWith


    Friend Sub New(ByVal Fld As FilterField, ByVal Idx As Integer)
      MyBase.New(Fld, Idx)
      Me.Value = ""
    End Sub

    Friend Sub New(ByVal Fld As FilterField, ByVal Idx As Integer, ByVal strVal As String, Optional ByVal mOperator As OperatorTypeEnum = OperatorTypeEnum.s_StartsWith)
      MyBase.New(Fld, Idx)

      Me._Operator = mOperator

      Me.Value = strVal
    End Sub

    Public ReadOnly Property DataType() As SqlDbType
      Get
        Return SqlDbType.VarChar
      End Get
    End Property

    Friend Shadows Sub CreateNode()
      If Me.FilterField.Node Is Nothing OrElse Not Me.Visible Then Exit Sub

      ' Create the Node
      Me.Node = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("")
      ' Every text value gets an editor control, so the height and focus steps below need no
      ' Nothing check.
      Me.Node.CustomControl = New StringFieldValueNode(Me)
      Me.Node.Checked = True
      Me.Node.Height = Me.Node.CustomControl.Height
      Me.FilterField.Node.Nodes.Add(Me.Node)
      If Me.Node.CustomControl.CanFocus Then Me.Node.CustomControl.Focus()

    End Sub

    Protected Overrides Sub ShowNode()
      If Me.Node Is Nothing Then Exit Sub

      Me.Node.Tag = Me
      Me.Node.Enabled = Me.Enabled
      Me.Node.EnabledButtons = Me.Enabled
      Me.Node.Checked = Me.Checked
    End Sub

    Public Property [Operator]() As OperatorTypeEnum
      Get
        Return _Operator
      End Get
      Set(ByVal Value As OperatorTypeEnum)
        _Operator = Value
      End Set
    End Property

    Public Shadows Property Value() As Object
      Get
        Return MyBase.Value
      End Get
      Set(ByVal Value As Object)
        MyBase.Value = Value
      End Set
    End Property

    Public Overrides Function ToString() As String

      Dim ReturnStr As String

      ReturnStr = MyBase.ToString

      ' DBNull shows "Is NULL" and blank or whitespace-only text shows "Not Captured". Anything
      ' else is the operator word plus the quoted text: Contains with abc gives "Contains 'abc'".
      ' Operators not listed, such as s_Custom, keep the "=" word.
      If IsDBNull(Me.Value) Then
        Return "Is NULL"
      ElseIf ReturnStr.Trim = "" Then
        Return "Not Captured"
      Else

        ' Create the Value String
        ReturnStr = "'" & ReturnStr & "'"

        ' Create Operator String
        Dim strOperator As String = "="


        Select Case _Operator
            Case OperatorTypeEnum.Equal
            Case OperatorTypeEnum.s_StartsWith
                strOperator = "Starts with"
            Case OperatorTypeEnum.DontEqual
                strOperator = "Not"
            Case OperatorTypeEnum.s_Contains
                strOperator = "Contains"
            Case OperatorTypeEnum.s_EndsWith
                strOperator = "Ends with"
        End Select

        ' Build it all
        Return String.Format("{0} {1}", strOperator, ReturnStr)

      End If

    End Function

    Public Overrides Function ToStringSQL() As String

      If IsDBNull(Me.Value) Then
        Return MyBase.ToStringSQL()
      Else
        ' Set Return String
        Dim ReturnFormat As String = "({0} {1} '{2}')"

        ' Build Operator
        Dim strOperator As String = "="
        Dim strValue As String = MyBase.ToString()

        ' Wildcards are added before quotes are doubled, so the doubling covers the whole literal:
        ' it's becomes it''s inside '{2}'.
        Me._ProcessValueAndOperator(strValue, strOperator)

        ' Replace quotes
        strValue = strValue.Replace("'", "''")

        ' Return the String
        Return String.Format(ReturnFormat, Me.FilterField.FieldName, strOperator, strValue)
      End If

    End Function

    ''' <summary>
    ''' Same operator and wildcard handling as the literal form, but the value goes into a
    ''' DataField, so quotes are not doubled. Starts-with ab gives "(Field LIKE &lt;param&gt;)" with
    ''' the value ab%. Params is created when Nothing.
    ''' </summary>
    Public Overrides Function ToStringSQL(ByRef Params As DataFields) As String

      If IsDBNull(Me.Value) Then
        Return MyBase.ToStringSQL(Params)
      Else

        ' Set Return String
        Dim strParam As String = Me._GetParameterName
        Dim ReturnFormat As String = "({0} {1} {2})"

        ' Build Operator
        Dim strOperator As String = "="
        Dim strValue As String = MyBase.ToString()

        Me._ProcessValueAndOperator(strValue, strOperator)

        ' Add Options
        If Params Is Nothing Then Params = New DataFields
        ' The parameter type comes from the FilterField, not from this class's DataType property.
        With Params.Add(New DataField(strParam, Me.FilterField.DataType))
          .Value = strValue
        End With

        ' Return the String
        Return String.Format(ReturnFormat, Me.FilterField.FieldName, strOperator, strParam)

      End If

    End Function

    ''' <summary>
    ''' For every operator except Equal and DontEqual, typed % and _ are removed first, so users
    ''' can't inject wildcards: Contains 5%_off becomes %5off%. s_Custom is stripped too, then * and
    ''' ? become % and _, so a*b? becomes LIKE a%b_.
    ''' </summary>
    Private Sub _ProcessValueAndOperator(ByRef strValue As String, _
          ByRef strOperator As String)

      If _Operator <> OperatorTypeEnum.Equal And _
              _Operator <> OperatorTypeEnum.DontEqual Then strValue = strValue.Replace("%", "").Replace("_", "")
      strOperator = "="

      Select Case _Operator
          Case OperatorTypeEnum.Equal
          Case OperatorTypeEnum.s_StartsWith
              strOperator = "LIKE"
              strValue = strValue & "%"
          Case OperatorTypeEnum.s_Contains
              strOperator = "LIKE"
              strValue = "%" & strValue & "%"
          Case OperatorTypeEnum.s_EndsWith
              strOperator = "LIKE"
              strValue = "%" & strValue

          Case OperatorTypeEnum.DontEqual
              strOperator = "<>"
          Case OperatorTypeEnum.s_Custom
              strValue = strValue.Replace("*", "%").Replace("?", "_")
              strOperator = "LIKE"
      End Select

    End Sub

    ''' <summary>
    ''' Removes by Index, which must be this value's current position in FieldValues; the tree is
    ''' then redrawn.
    ''' </summary>
    Friend Sub RemoveMe()
      Me.FilterField.FieldValues.RemoveAt(Me.Index)
      Me.FilterField.Node.TreeView.Refresh()
    End Sub

  End Class

End Namespace
