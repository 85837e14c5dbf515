''' <summary>
''' Provides a button that behaves like a combo box: clicking it opens a dropdown menu, and choosing
''' a menu entry makes that entry the selection shown on the button's caption and image. Each menu
''' entry carries a ComboItemExt in its Tag, and the ComboItems collection reads and writes the list
''' only through that menu, so the menu is the single store of items. Every change of selection goes
''' through SelectedItem, which raises SelectedIndexChanging (and can be cancelled) before
''' SelectedIndexChanged. Removing the selected entry clears the selection through
''' DropRemovedSelection, which raises only SelectedIndexChanged.
''' </summary>
<ComponentModel.DefaultEvent("SelectedIndexChanged"), ToolboxBitmap("C:\Projects.NET\BrareNex.NET\SharedControls\Images\Control_ComboBox.bmp")> _
Public Class PRComboboxButton
    Public Event SelectedIndexChanged(sender As Object, e As EventArgs)
    Public Event SelectedIndexChanging(ByVal sender As Object, ByVal e As PRCombobox.SelectedIndexChangingArgs)

    <ComponentModel.DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            ' The read-only state has no field of its own: it is true exactly when the dropdown
            ' menu is detached from the button, so clicks open nothing.
            Return (btnCombo.KryptonContextMenu Is Nothing)
        End Get
        Set(value As Boolean)
            If value Then
                btnCombo.KryptonContextMenu = Nothing
            Else
                btnCombo.KryptonContextMenu = cmDropdown
            End If
        End Set
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public Overloads Property Text() As String
        Get
            Return btnCombo.Text
        End Get
        Set(ByVal value As String)
            btnCombo.Text = value
        End Set
    End Property

    <ComponentModel.DefaultValue(False)> _
    Public Property ShowExtraText() As Boolean
        Get
            ' The flag is stored inverted in the menu's StandardStyle. An item's ExtraText is set
            ' from this flag only when its ExtraInfo is assigned, so items added earlier keep
            ' whatever they got then.
            Return Not mnuItems.StandardStyle
        End Get
        Set(ByVal value As Boolean)
            mnuItems.StandardStyle = Not value
        End Set
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public ReadOnly Property Items() As ComboItems
        Get
            Return _Items
        End Get
    End Property
    ''' <summary>
    ''' Wraps the dropdown menu's item list. Positions here are menu positions, and each entry's Tag
    ''' is the ComboItemExt created for it.
    ''' </summary>
    Public Class ComboItems
        Private Parent As PRComboboxButton

        Friend Sub New(ByVal mParent As PRComboboxButton)
            Parent = mParent
        End Sub
        ''' <summary>
        ''' The item passed in is copied into a new ComboItemExt bound to a new menu entry. The copy
        ''' is what is returned, and it is the object that SelectedItem and Item(Index) hand back
        ''' later.
        ''' </summary>
        Public Function Add(ByVal Item As BrareNex.Libraries.ComboItem, Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem
            Dim CtlItm As New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem("", New EventHandler(AddressOf Parent.ItemClicked))
            Dim NewItem As New ComboItemExt(Parent, CtlItm, Item) With {.Image = Img}
            Parent.mnuItems.Items.Add(CtlItm)
            Return NewItem
        End Function
        ''' <summary>
        ''' HelpText becomes the item's ExtraInfo, which shows as extra text on the menu entry only
        ''' while ShowExtraText is on.
        ''' </summary>
        Public Function Add(ByVal Code As String, ByVal Text As String, Optional ByVal HelpText As String = "", Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem
            Return Add(New BrareNex.Libraries.ComboItem(Code, Text) With {.ExtraInfo = HelpText}, Img)
        End Function
        Public Function Add(ByVal ID As Integer, ByVal Text As String, Optional ByVal HelpText As String = "", Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem
            Return Add(New BrareNex.Libraries.ComboItem(ID, Text) With {.ExtraInfo = HelpText}, Img)
        End Function
        ''' <summary>
        ''' Items are added without images, in array order.
        ''' </summary>
        Public Sub AddRange(ByVal Items() As BrareNex.Libraries.ComboItem)
            Dim icount As Integer = Items.Count - 1
            For i As Integer = 0 To icount
                Add(Items(i))
            Next
        End Sub
        Public Sub Insert(ByVal Index As Integer, ByVal Item As BrareNex.Libraries.ComboItem, Optional ByVal Img As Image = Nothing)
            Dim CtlItm As New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem("", New EventHandler(AddressOf Parent.ItemClicked))
            Dim NewItem As New ComboItemExt(Parent, CtlItm, Item) With {.Image = Img}

            Parent.mnuItems.Items.Insert(Index, CtlItm)
        End Sub

        ''' <summary>
        ''' This is the default property, so Items(i) returns whether the entry at i is enabled, not
        ''' the item itself. Use Item(i) to get the item.
        ''' </summary>
        Default Public Property [ItemEnabled](ByVal Index As Integer) As Boolean
            Get
                Return DirectCast(Parent.mnuItems.Items(Index), ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem).Enabled
            End Get
            Set(value As Boolean)
                DirectCast(Parent.mnuItems.Items(Index), ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem).Enabled = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the lowest enabled position. It returns -1 when the list is empty or every entry
        ''' is disabled.
        ''' </summary>
        Public ReadOnly Property FirstEnabledItem() As Integer
            Get
                Dim IC As Integer = Count - 1
                For Index As Integer = 0 To IC
                    If Me.ItemEnabled(Index) Then Return Index
                Next
                Return -1
            End Get
        End Property
        Public Property Item(ByVal Index As Integer) As BrareNex.Libraries.ComboItem
            Get
                Return Parent.mnuItems.Items(Index).Tag
            End Get
            Set(ByVal value As BrareNex.Libraries.ComboItem)
                ' The assigned value is copied into a new wrapper that takes over the existing
                ' menu entry. The constructor overwrites the entry's text, image target and Tag,
                ' so later reads return the new wrapper.
                Dim NewItem As New ComboItemExt(Parent, Parent.mnuItems.Items.Item(Index), value)
            End Set
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return Parent.mnuItems.Items.Count
            End Get
        End Property
        Public Sub RemoveAt(ByVal Index As Integer)
            ' This is a reference comparison, and it must be taken before the removal because
            ' afterwards the entry and its Tag are no longer reachable by index.
            Dim WasSelected As Boolean = Parent.mnuItems.Items(Index).Tag Is Parent._SelectedItem
            Parent.mnuItems.Items.RemoveAt(Index)
            If WasSelected Then Parent.DropRemovedSelection()
        End Sub
        Public Sub Remove(ByVal itmX As BrareNex.Libraries.ComboItem)
            Dim ItemIndex As Integer = IndexOf(itmX)
            If ItemIndex >= 0 Then RemoveAt(ItemIndex)
        End Sub
        Public Sub Clear()
            Parent.mnuItems.Items.Clear()
            ' Safe to call when nothing is selected, because DropRemovedSelection returns at once
            ' in that case.
            Parent.DropRemovedSelection()
        End Sub
        Public Function IndexOf(ByVal ID As Integer) As Integer
            Dim IC As Integer = Count - 1
            For Index As Integer = 0 To IC
                ' Linear scan that returns the first match. With two items sharing ID 7, the lower
                ' position is always returned.
                If Item(Index).ID = ID Then Return Index
            Next
            Return -1
        End Function
        Public Function IndexOf(ByVal Code As String) As Integer
            Dim IC As Integer = Count - 1
            For Index As Integer = 0 To IC
                If Item(Index).Code = Code Then Return Index
            Next
            Return -1
        End Function
        Public Function IndexOf(ByVal Item As BrareNex.Libraries.ComboItem) As Integer
            Dim IC As Integer = Count - 1
            For Index As Integer = 0 To IC
                ' Matches by key rather than by reference, so a separate ComboItem with the same
                ' Code or ID finds the stored copy. SelectedIndex and ComboItemExt.Index rely on
                ' this.
                If Me.Item(Index).GetKey(Libraries.ComboKeyModeEnum.Code_or_ID) = Item.GetKey(Libraries.ComboKeyModeEnum.Code_or_ID) Then Return Index
            Next
            Return -1
        End Function
    End Class

    Private _Items As New ComboItems(Me)
    <Global.System.ComponentModel.DefaultValue("")> _
    Public Property DropdownHeadingText() As String
        Get
            Return lblHeading.Text
        End Get
        Set(ByVal value As String)
            lblHeading.Text = value
            ' The heading label is hidden whenever the text is empty, so no blank heading row
            ' appears in the dropdown.
            lblHeading.Visible = (value <> "")
        End Set
    End Property

    Private _NullText As String = ""
    <Global.System.ComponentModel.DefaultValue("")> _
    Public Property NullText() As String
        Get
            Return _NullText
        End Get
        Set(ByVal value As String)
            _NullText = value
            ' Writes the button caption straight away, even while an item is selected. The next
            ' change of selection sets the caption again.
            btnCombo.Text = _NullText
        End Set
    End Property

    Private _NullImage As Image = Nothing
    Public Property NullImage() As Image
        Get
            Return _NullImage
        End Get
        Set(ByVal value As Image)
            _NullImage = value
            btnCombo.Values.Image = _NullImage
        End Set
    End Property
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public Property SelectedIndex() As Integer
        Get
            If SelectedItem Is Nothing Then
                Return -1
            Else
                ' Derived by searching the list each time. If two items share a key, the position
                ' of the first one is reported.
                Return Items.IndexOf(DirectCast(SelectedItem, Libraries.ComboItem))
            End If
        End Get
        Set(ByVal value As Integer)
            ' Any negative value clears the selection. A value at or beyond Count fails in the
            ' menu list's indexer.
            If value < 0 Then
                SelectedItem = Nothing
            Else
                SelectedItem = mnuItems.Items(value).Tag
            End If
        End Set
    End Property

    Private _SelectedItem As ComboItemExt = Nothing
    ''' <summary>
    ''' An item bound to its menu entry, so changes to Text, Image and ExtraInfo are pushed onto the
    ''' visible entry.
    ''' </summary>
    Public Class ComboItemExt
        Inherits BrareNex.Libraries.ComboItem

        Friend Property Parent As PRComboboxButton = Nothing
        Friend Property Control As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
        Public Overrides ReadOnly Property Index() As Integer
            Get
                ' Not stored: it is found by a key search on every read, so it stays correct after
                ' inserts and removals.
                Return Parent.Items.IndexOf(Me)
            End Get
        End Property
        Public Overloads Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                If Not Control Is Nothing Then Control.Text = value
            End Set
        End Property
        Public Overloads Property Image() As Image
            Get
                Return Control.Image
            End Get
            Set(value As Image)
                If Not Control Is Nothing Then Control.Image = value
            End Set
        End Property
        Public Overloads Overrides Property ExtraInfo() As String
            Get
                Return MyBase.ExtraInfo
            End Get
            Set(ByVal value As String)
                MyBase.ExtraInfo = value
                If Not Parent Is Nothing AndAlso Not Control Is Nothing Then
                    If Parent.ShowExtraText Then
                        Control.ExtraText = value
                    Else
                        Control.ExtraText = ""
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Parent and Control are assigned before the copied values, because the overridden Text
        ''' and ExtraInfo setters push to the menu entry only once both are set. The entry's Tag is
        ''' set last, which ties the entry back to this wrapper.
        ''' </summary>
        Friend Sub New(ByVal mParent As PRComboboxButton, ByVal Ctl As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem, ByVal Source As BrareNex.Libraries.ComboItem)
            Parent = mParent
            Control = Ctl
            ID = Source.ID
            Code = Source.Code
            Text = Source.Text
            Tag = Source.Tag
            ExtraInfo = Source.ExtraInfo
            Control.Tag = Me
        End Sub
    End Class
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public Overloads Property SelectedItem() As ComboItemExt
        Get
            Return _SelectedItem
        End Get
        Set(ByVal value As ComboItemExt)
            ' The old index is captured before _SelectedItem changes, so the Changing arguments
            ' and the final comparison both see the previous position.
            Dim OldIndex As Integer = SelectedIndex
            Dim NewIndex As Integer = -1
            If Not value Is Nothing Then NewIndex = value.Index
            Dim nArg As New PRCombobox.SelectedIndexChangingArgs(OldIndex, NewIndex)
            RaiseEvent SelectedIndexChanging(Me, nArg)
            ' A cancelled change leaves the selection, caption and image untouched, and
            ' SelectedIndexChanged is not raised.
            If nArg.Cancel Then Exit Property
            _SelectedItem = value
            If Not _SelectedItem Is Nothing Then
                btnCombo.Text = _SelectedItem.Text
                btnCombo.Values.Image = _SelectedItem.Image
            Else
                btnCombo.Text = NullText
                btnCombo.Values.Image = NullImage
            End If
            ' Re-selecting the same item still raises SelectedIndexChanging, but not
            ' SelectedIndexChanged. For example, going from 2 to 2, or from nothing (-1) to
            ' nothing, fires no change event.
            If OldIndex <> SelectedIndex Then
                RaiseEvent SelectedIndexChanged(Me, New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Handler for every menu entry. The clicked entry's Tag is its ComboItemExt, so the click
    ''' takes the same path as setting SelectedItem in code, including cancellation.
    ''' </summary>
    Friend Sub ItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim CtlItm As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem = sender
        SelectedItem = CtlItm.Tag
        CtlItm = Nothing
    End Sub

    ''' <summary>
    ''' Used after the selected entry has already been removed, so SelectedIndexChanging is not
    ''' raised and the change cannot be vetoed. The button reverts to NullText and NullImage.
    ''' </summary>
    Private Sub DropRemovedSelection()
        If _SelectedItem Is Nothing Then Exit Sub
        _SelectedItem = Nothing
        btnCombo.Text = NullText
        btnCombo.Values.Image = NullImage
        RaiseEvent SelectedIndexChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Looks up the first item with this ID. When none is found, the current selection is kept
    ''' unless UnselectIfNotFound clears it, and that path still goes through the usual events.
    ''' </summary>
    Public Function SelectItem(ByVal ID As Integer, Optional ByVal UnselectIfNotFound As Boolean = False) As Boolean
        Dim iIndex As Integer = Items.IndexOf(ID)
        If iIndex >= 0 Then
            SelectedIndex = iIndex
            Return True
        Else
            If UnselectIfNotFound Then SelectedIndex = -1
            Return False
        End If
    End Function

    Public Function SelectItem(ByVal Code As String, Optional ByVal UnselectIfNotFound As Boolean = False) As Boolean
        Dim iIndex As Integer = Items.IndexOf(Code)
        If iIndex >= 0 Then
            SelectedIndex = iIndex
            Return True
        Else
            If UnselectIfNotFound Then SelectedIndex = -1
            Return False
        End If
    End Function
    ''' <summary>
    ''' The ID column must hold values CInt can convert. A text or tag field name containing "[" is
    ''' handed to CommonMod_Data.ToString as a pattern rather than read as a plain column name.
    ''' </summary>
    Public Sub Populate(ByVal Tbl As DataTable, ByVal fldID As String, ByVal fldText As String, Optional ByVal fldTag As String = "", _
                        Optional ByVal ClearFirst As Boolean = True, Optional ByVal SelectFirst As Boolean = True, Optional ByVal NullValue As BrareNex.Libraries.ComboItem = Nothing)
        If ClearFirst Then Items.Clear()
        ' NullValue is added before the rows, so with ClearFirst it sits at position 0 and is what
        ' SelectFirst selects.
        If Not NullValue Is Nothing Then Items.Add(NullValue)
        For iRow As Integer = 0 To Tbl.Rows.Count - 1
            Dim sText As String = ""
            If fldText.Contains("[") Then
                sText = Libraries.CommonMod_Data.ToString(Tbl.Rows(iRow), fldText, True, ",", "|:", False)
            Else
                sText = Tbl.Rows(iRow).Item(fldText).ToString
            End If
            Dim iItem As New BrareNex.Libraries.ComboItem(CInt(Tbl.Rows(iRow).Item(fldID)), sText)
            If fldTag <> "" Then
                If fldTag.Contains("[") Then
                    iItem.Tag = Libraries.CommonMod_Data.ToString(Tbl.Rows(iRow), fldTag, True, ",", "|:", False)
                Else
                    iItem.Tag = Tbl.Rows(iRow).Item(fldTag)
                End If
            End If
            Items.Add(iItem)
        Next
        ' With ClearFirst off, position 0 may be an item that was already in the list rather than
        ' the first new row.
        If SelectFirst And Items.Count > 0 Then
            SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' The parameter hides the Items property, so Me.Items is the control's list and Items is the
    ''' source sequence. Each Items(iRow) fetches an element by position from that sequence.
    ''' </summary>
    Public Sub Populate(ByVal Items As IEnumerable(Of BrareNex.Libraries.ICanCreateComboItem), Optional ByVal ClearFirst As Boolean = True, Optional ByVal SelectFirst As Boolean = True, Optional ByVal NullValue As BrareNex.Libraries.ComboItem = Nothing)
        If ClearFirst Then Me.Items.Clear()
        If Not NullValue Is Nothing Then Me.Items.Add(NullValue)
        For iRow As Integer = 0 To Items.Count - 1
            Dim sText As String = ""
            Dim iItem As BrareNex.Libraries.ComboItem = Items(iRow).ToComboItem
            Me.Items.Add(iItem)
        Next
        ' This count is the source sequence's, so an empty source selects nothing even when
        ' NullValue was added.
        If SelectFirst And Items.Count > 0 Then
            SelectedIndex = 0
        End If
    End Sub

    Public Class SelectedIndexChangingArgs
        Public Property NewIndex() As Integer = -1
        Public Property PrevIndex() As Integer = -1
        Public Property Cancel() As Boolean = False
        ''' <summary>
        ''' Copies the three values from the grid library's arguments into this class.
        ''' </summary>
        Friend Sub New(ByVal Original As Syncfusion.Windows.Forms.Tools.SelectedIndexChangingArgs)
            NewIndex = Original.NewIndex
            PrevIndex = Original.PrevIndex
            Cancel = Original.Cancel
        End Sub
    End Class
    Public Class MouseClickCancelEventArgs
        Public Property MouseClickPoint() As Point
        Public Property Cancel() As Boolean = False
        ''' <summary>
        ''' Copies the click point and cancel flag from the library's arguments.
        ''' </summary>
        Friend Sub New(ByVal e As Syncfusion.Windows.Forms.Tools.MouseClickCancelEventArgs)
            MouseClickPoint = e.MouseClickPoint
            Cancel = e.Cancel
        End Sub
    End Class

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.NullText = ""
        Me.NullImage = Nothing
        Me.DropdownHeadingText = ""
    End Sub

End Class
