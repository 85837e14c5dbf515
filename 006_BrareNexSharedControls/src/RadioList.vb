' A list control of radio-style check boxes that tracks the selected item. Add creates each item
' with either an integer ID or a string code as its checked value. Items can be looked up by
' index, ID or code. SelectedStrValue and SelectedIntValue read the first checked item, and
' setting them checks every matching item and unchecks the rest. Orientation maps a FlowDirection
' onto the layout mode plus row reversal. DefaultWidth sets the width of new items and resizes
' existing items that still have the old default width.
Imports Syncfusion.Windows.Forms.Tools
<System.Drawing.ToolboxBitmap("C:\Projects.NET\BrareNex.NET\SharedControls\Resources\Radiolist.png"), System.ComponentModel.DefaultEvent("SelectedIndexChanged")> _
Public Class RadioList

    Public Event SelectedIndexChanged(ByVal sender As RadioList, ByVal NewSelectedItem As RadioButtonAdv)
    ''' <summary>
    ''' The width given to new items; it also identifies which existing items still follow the
    ''' default.
    ''' </summary>
    Dim _DefaultWidth As Integer = 100
    Public Sub New()
        InitializeComponent()

        Me.flowMain.LayoutMode = Syncfusion.Windows.Forms.Tools.FlowLayoutMode.Horizontal
        flowMain.ReverseRows = False

    End Sub
    <ComponentModel.DefaultValue(0)> _
    Property Orientation() As FlowDirection
        Get
            ' Horizontal without reversal is left-to-right, horizontal with reversal is
            ' right-to-left, and vertical is top-down or bottom-up in the same way.
            If Me.flowMain.LayoutMode = FlowLayoutMode.Horizontal And flowMain.ReverseRows = False Then Return FlowDirection.LeftToRight
            If Me.flowMain.LayoutMode = FlowLayoutMode.Horizontal Then Return FlowDirection.RightToLeft
            If Me.flowMain.LayoutMode = FlowLayoutMode.Vertical And flowMain.ReverseRows = False Then Return FlowDirection.TopDown
            Return FlowDirection.BottomUp
        End Get
        Set(ByVal value As FlowDirection)
            Select Case value
                Case Windows.Forms.FlowDirection.LeftToRight
                    Me.flowMain.LayoutMode = FlowLayoutMode.Horizontal
                    flowMain.ReverseRows = False
                Case Windows.Forms.FlowDirection.RightToLeft
                    Me.flowMain.LayoutMode = FlowLayoutMode.Horizontal
                    flowMain.ReverseRows = True
                Case Windows.Forms.FlowDirection.TopDown
                    Me.flowMain.LayoutMode = FlowLayoutMode.Vertical
                    flowMain.ReverseRows = False
                Case Windows.Forms.FlowDirection.BottomUp
                    Me.flowMain.LayoutMode = FlowLayoutMode.Vertical
                    flowMain.ReverseRows = True

            End Select
        End Set
    End Property
    <ComponentModel.DefaultValue(100)> _
    Property DefaultWidth() As Integer
        Get
            Return _DefaultWidth
        End Get
        Set(ByVal value As Integer)
            ' For example, changing from 100 to 150 widens items that are exactly 100, while an
            ' item set to 120 keeps its width.
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).Width = _DefaultWidth Then Me.Item(i).Width = value
            Next
            _DefaultWidth = value
        End Set
    End Property
    Public Sub Clear()
        Controls.Clear()
    End Sub
    ''' <summary>
    ''' A non-empty Code takes precedence: the checked value is the code and the unchecked value is
    ''' "". Otherwise the checked value is ID and the unchecked value is -1.
    ''' </summary>
    Public Function Add(ByVal Text As String, Optional ByVal ID As Integer = -1, Optional ByVal Code As String = "", Optional ByVal Enabled As Boolean = True) As DevComponents.DotNetBar.Controls.CheckBoxX
        Dim rtn As New DevComponents.DotNetBar.Controls.CheckBoxX
        rtn.CheckBoxStyle = [DevComponents].DotNetBar.eCheckBoxStyle.RadioButton
        rtn.Width = _DefaultWidth
        rtn.Text = Text
        If Code <> "" Then
            rtn.CheckValueChecked = Code
            rtn.CheckValueUnchecked = ""
        Else
            ' -1 is also what SelectedIntValue returns when nothing is checked, so an item added
            ' without an ID cannot be told apart from no selection.
            rtn.CheckValueUnchecked = -1
            rtn.CheckValueChecked = ID
        End If
        rtn.Enabled = Enabled

        AddHandler rtn.CheckedChanged, AddressOf Me.radItem_CheckChanged
        Controls.Add(rtn)
        Return rtn
    End Function
    Public ReadOnly Property Count() As Integer
        Get
            ' Counts every child control, and Item casts each one, so the control's children are
            ' expected to be the items added here.
            Return Controls.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Idx As Integer) As DevComponents.DotNetBar.Controls.CheckBoxX
        Get
            Return CType(Controls(Idx), DevComponents.DotNetBar.Controls.CheckBoxX)
        End Get
    End Property
    ''' <summary>
    ''' Returns the first item whose checked value equals ID, or Nothing when none matches.
    ''' </summary>
    Public Function ItemFor(ByVal ID As Integer) As DevComponents.DotNetBar.Controls.CheckBoxX
        For i = 0 To Me.Count - 1
            If Me(i).CheckValueChecked = ID Then Return Me(i)
        Next
        Return Nothing
    End Function
    Public Function ItemFor(ByVal Code As String) As DevComponents.DotNetBar.Controls.CheckBoxX
        For i = 0 To Me.Count - 1
            If Me(i).CheckValueChecked = Code Then Return Me(i)
        Next
        Return Nothing
    End Function
    Public Property SelectedStrValue() As String
        Get
            ' CheckValue of a checked item is its checked value, that is its code or ID as text;
            ' "" means nothing is checked.
            For i = 0 To Me.Count - 1
                If Me(i).Checked Then
                    Return Me(i).CheckValue.ToString
                End If
            Next
            Return ""
        End Get
        Set(ByVal Value As String)
            ' A value that matches no item leaves every item unchecked.
            For i = 0 To Me.Count - 1
                If Me(i).CheckValueChecked.ToString = Value Then
                    Me(i).Checked = True
                Else
                    Me(i).Checked = False
                End If
            Next
        End Set
    End Property
    Public Property SelectedIntValue() As Integer
        Get
            For i = 0 To Me.Count - 1
                If Me(i).Checked Then
                    ' Converts the checked value to an integer; for items added with an ID, this
                    ' is that ID.
                    Return CType(Me(i).CheckValue, Integer)
                End If
            Next
            Return -1
        End Get
        Set(ByVal Value As Integer)
            For i = 0 To Me.Count - 1
                If CType(Me(i).CheckValueChecked, Integer) = Value Then
                    Me(i).Checked = True
                Else
                    Me(i).Checked = False
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Raised only when an item becomes checked, not when the previous item unchecks, so one
    ''' selection change raises one event.
    ''' </summary>
    Private Sub radItem_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If sender.Checked = True Then RaiseEvent SelectedIndexChanged(Me, TryCast(sender, RadioButtonAdv))

    End Sub
End Class
