' Represents one selectable value of a filter field and keeps its state mirrored onto a Syncfusion
' TreeNodeAdv in the filter tree. The constructors take their defaults from the owning
' FilterField. The setters for Text, Enabled and Checked push each change to the attached node
' through ShowNode or CheckedChanged. The checked state flows both ways: setting Checked writes to
' the node while IsBusy suppresses the node's CheckStateChanged echo, and a click on the node
' copies its state back. CreateNode attaches a node under the field's node, and the ToStringSQL
' overloads turn the value into a literal or parameterized condition on the field.
Imports System.Drawing
Imports Syncfusion.Windows.Forms.Tools
Imports BrareNex.Libraries

Namespace FilterEngines
    <Serializable()> _
    Public Class FilterFieldValue
        Inherits FilterEngineFieldValue

        ''' <summary>
        ''' Filled by the first non-empty Text assignment and kept after that unless ToolTip is set
        ''' explicitly.
        ''' </summary>
        Private _ToolTip As String
        Protected _FilterField As FilterField
        ''' <summary>
        ''' While a node is attached, the Checked getter reads the node's state instead of the base
        ''' value.
        ''' </summary>
        Private _Node As TreeNodeAdv
        ''' <summary>
        ''' Forms the suffix of the SQL parameter name, so two values of one field sharing an index
        ''' would produce the same parameter name.
        ''' </summary>
        Friend _Index As Integer

        ''' <summary>
        ''' True only while CheckedChanged(True) writes to the node, so the CheckStateChanged
        ''' handler does not copy the same state back.
        ''' </summary>
        Private IsBusy As Boolean

        ''' <summary>
        ''' Starts from the field's InvisibleValue and is checked only when the field's default
        ''' selection is All.
        ''' </summary>
        Friend Sub New(Fld As FilterField, Idx As Integer)
            _FilterField = Fld
            _ToolTip = ""
            Value = Fld.InvisibleValue
            Enabled = True
            Checked = Fld.CheckedByDefault = BrareNex.SharedControls.FilterEngines.DefaultSelectedEnum.All
            CheckedByDefault = (Fld.CheckedByDefault = BrareNex.SharedControls.FilterEngines.DefaultSelectedEnum.All)
            Visible = True
            _Index = Idx
            FontBold = False
            TextColor = Color.Black
            IsBusy = False

            ' Assigned last because its setter enables the value and resets Checked to
            ' CheckedByDefault, which must already be set above.
            HasAccess = True
        End Sub

        ''' <summary>
        ''' Runs the basic constructor first, then overrides its defaults; IsChecked becomes both
        ''' the current and the default checked state.
        ''' </summary>
        Friend Sub New(Fld As FilterField, ID As Object, Desc As String, Idx As Integer, _
            Optional IsChecked As Boolean = True, Optional IsEnabled As Boolean = True, Optional IsVisible As Boolean = True)
            Me.New(Fld, Idx)
            Value = ID
            Text = Desc
            _ToolTip = Desc
            Enabled = IsEnabled
            Visible = IsVisible
            Checked = IsChecked
            CheckedByDefault = IsChecked
            FontBold = False
            TextColor = Color.Black
        End Sub

#Region "Properties"

        ''' <summary>
        ''' Setting the text refreshes the node and fills an empty tooltip, so a later explicit
        ''' ToolTip assignment still wins.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                MyBase.Text = Value
                ShowNode()
                If _ToolTip = "" Then _ToolTip = MyBase.Text
            End Set
        End Property

        Public Overrides Property Value() As Object
            Get
                Return MyBase.Value
            End Get
            Set(ByVal Value As Object)
                MyBase.Value = Value
            End Set
        End Property

        Public Property ToolTip() As String
            Get
                Return _ToolTip
            End Get
            Set(ByVal Value As String)
                _ToolTip = Value
            End Set
        End Property

        ''' <summary>
        ''' Without access the stored state is forced to False whatever is assigned; either way the
        ''' result is then pushed to the node.
        ''' </summary>
        Public Overrides Property Checked() As Boolean
            Get
                If _Node Is Nothing Then Return MyBase.Checked
                Return _Node.Checked
            End Get
            Set(ByVal Value As Boolean)
                If Not MyBase.HasAccess Then
                    MyBase.Checked = False
                Else
                    MyBase.Checked = Value
                End If
                CheckedChanged(True)
            End Set
        End Property

        Public Overrides Property CheckedByDefault() As Boolean
            Get
                Return MyBase.CheckedByDefault
            End Get
            Set(ByVal Value As Boolean)
                MyBase.CheckedByDefault = Value
            End Set
        End Property

        Public Overrides Property Enabled() As Boolean
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal Value As Boolean)
                MyBase.Enabled = Value
                ShowNode()
            End Set
        End Property

        Public Overrides Property Visible() As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal Value As Boolean)
                MyBase.Visible = Value
            End Set
        End Property

        ''' <summary>
        ''' Revoking access disables and unchecks the value; granting it enables the value and
        ''' restores CheckedByDefault, discarding whatever checked state it had before.
        ''' </summary>
        Public Overrides Property HasAccess() As Boolean
            Get
                Return MyBase.HasAccess
            End Get
            Set(ByVal Value As Boolean)
                MyBase.HasAccess = Value

                Me.Enabled = Value
                If Not Value Then
                    Me.Checked = Value
                Else
                    Checked = CheckedByDefault
                End If

            End Set
        End Property

        Public Overrides Property FontBold() As Boolean
            Get
                Return MyBase.FontBold
            End Get
            Set(ByVal Value As Boolean)
                MyBase.FontBold = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as the base ForeColor, which ShowNode copies to the node's TextColor.
        ''' </summary>
        Public Property TextColor() As Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(ByVal Value As Color)
                MyBase.ForeColor = Value
            End Set
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property

        ''' <summary>
        ''' Assigning Nothing first removes the current node from the tree and unhooks it; a new
        ''' node receives the current state and the CheckStateChanged handler.
        ''' </summary>
        Public Property Node() As TreeNodeAdv
            Get
                Return _Node
            End Get
            Set(ByVal Value As TreeNodeAdv)
                If Value Is Nothing Then RemoveNode()
                _Node = Value
                If Not _Node Is Nothing Then
                    ShowNode()
                    AddHandler _Node.CheckStateChanged, AddressOf CheckedChanged
                End If
            End Set
        End Property

        ''' <summary>
        ''' Tag points back to this value so tree code can reach it from a node; a DBNull value is
        ''' shown italic regardless of FontBold, and each call builds a new Font from the node's
        ''' current one.
        ''' </summary>
        Protected Overridable Sub ShowNode()
            If _Node Is Nothing Then Exit Sub

            _Node.Text = MyBase.Text
            _Node.Tag = Me
            _Node.Enabled = MyBase.Enabled
            _Node.EnabledButtons = MyBase.Enabled

            If IsDBNull(MyBase.Value) Then
                _Node.Font = New Font(_Node.Font, FontStyle.Italic)
            Else
                If MyBase.FontBold Then
                    _Node.Font = New Font(_Node.Font, FontStyle.Bold)
                Else
                    _Node.Font = New Font(_Node.Font, FontStyle.Regular)
                End If
            End If

            _Node.TextColor = MyBase.ForeColor
            _Node.Checked = MyBase.Checked
        End Sub

        ''' <summary>
        ''' Does nothing when the field has no node or this value is hidden; assigning Node fills
        ''' and hooks the new node before it is added under the field's node.
        ''' </summary>
        Friend Sub CreateNode()
            If _FilterField.Node Is Nothing Then Exit Sub
            If Not MyBase.Visible Then Exit Sub
            Me.Node = New TreeNodeAdv
            _FilterField.Node.Nodes.Add(Node)
        End Sub

        ''' <summary>
        ''' Unhooking the handler keeps the detached node from writing back into this value.
        ''' </summary>
        Protected Overridable Sub RemoveNode()
            If _Node Is Nothing Then Exit Sub

            _Node.CustomControl = Nothing
            RemoveHandler _Node.CheckStateChanged, AddressOf CheckedChanged
            _Node.Tag = Nothing
            _Node.Remove()
        End Sub

        Public Sub CopyFrom(Fld As BrareNex.SharedControls.FilterEngines.FilterFieldValue)
            ' HasAccess is assigned first, because its setter also sets Checked and Enabled;
            ' the values copied after it then take effect.
            Me.HasAccess = Fld.HasAccess
            Me.Checked = Fld.Checked
            Me.CheckedByDefault = Fld.CheckedByDefault
            Me.Enabled = Fld.Enabled
            Me.FontBold = Fld.FontBold
            Me.Text = Fld.Text
            Me.TextColor = Fld.TextColor
            ' ToolTip is copied after Text because the Text setter may fill the tooltip; this
            ' later assignment makes the source's tooltip win.
            Me.ToolTip = Fld.ToolTip
            Me.Value = Fld.Value
            Me.Visible = Fld.Visible
        End Sub

        Friend ReadOnly Property FilterField() As FilterField
            Get
                Return _FilterField
            End Get
        End Property

#End Region

#Region "Methods"


        ''' <summary>
        ''' Internal = True pushes the stored state to the node under IsBusy; Internal = False pulls
        ''' the node's state into the base value.
        ''' </summary>
        Private Sub CheckedChanged(Internal As Boolean)
            If _Node Is Nothing Then Exit Sub
            If Internal Then
                IsBusy = True
                _Node.Checked = MyBase.Checked
                IsBusy = False
            Else
                MyBase.Checked = _Node.Checked
            End If
        End Sub

        ''' <summary>
        ''' Ignores the event raised by this object's own write to the node.
        ''' </summary>
        Private Sub CheckedChanged(sender As Object, e As System.EventArgs)
            If Not IsBusy Then CheckedChanged(False)
        End Sub

        ''' <summary>
        ''' DBNull becomes the literal NULL, which ToStringSQL places after IS.
        ''' </summary>
        Public Overrides Function ToString() As String
            If IsDBNull(Value) Then Return "NULL"
            Return Value.ToString
        End Function

        ''' <summary>
        ''' Builds an inline condition: a value 5 on field Qty gives (Qty = 5), DBNull gives (Qty IS
        ''' NULL), and for string or DateTime fields the item is quoted with embedded quotes
        ''' doubled, so it's becomes 'it''s'.
        ''' </summary>
        Public Overridable Overloads Function ToStringSQL() As String
            Dim MyReturn As String
            Dim MyOperator As String
            Dim Item As String

            MyReturn = "({0} {1} {2})"
            MyOperator = "="
            Item = ToString()

            If IsDBNull(Value) Then
                MyOperator = "IS"
            Else
                ' DateTime values use an invariant ISO-style format with milliseconds, so the text
                ' does not depend on the current culture.
                If TypeOf Value Is DateTime Then Item = CDate(Value).ToString("yyyy-MM-ddTHH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
                ' Quoting follows the field's declared type, not the runtime type of the value.
                If _FilterField.DataType_AsType.Equals(GetType(String)) OrElse _
                    _FilterField.DataType_AsType.Equals(GetType(DateTime)) Then _
                    Item = "'" & Item.Replace("'", "''") & "'"
            End If

            Return String.Format(MyReturn, _FilterField.FieldName, MyOperator, Item)
        End Function

        Public Overridable Overloads Function ToStringSQL(ByRef Params As DataFields) As String
            Dim MyReturn As String
            Dim MyOperator As String
            Dim Item As String

            MyReturn = "({0} {1} {2})"
            MyOperator = String.Format("@{0}_{1}", _FilterField.FieldName, _Index.ToString.Trim)

            If IsDBNull(Value) Then
                Return String.Format(MyReturn, _FilterField.FieldName, "IS", ToString)

            Else
                Item = String.Format(MyReturn, _FilterField.FieldName, "=", MyOperator)

                ' Params is ByRef, so a collection created here reaches the caller, and later
                ' values can keep adding to it.
                If Params Is Nothing Then Params = New DataFields
                With Params.Add(New DataField(MyOperator, _FilterField.DataType))
                    .Value = Value
                End With


                Return Item
            End If

        End Function

        ''' <summary>
        ''' Uses the same name format as the parameterized ToStringSQL, so overriding code can refer
        ''' to the parameter this value adds.
        ''' </summary>
        Protected Function _GetParameterName() As String
            Return String.Format("@{0}_{1}", _FilterField.FieldName, Index.ToString.Trim)
        End Function

#End Region


    End Class
End Namespace
