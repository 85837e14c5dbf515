' A multi-select dropdown built on a Krypton button whose context menu holds one checkable menu
' item per choice. Each menu item's Tag holds a ComboItemExt that copies a ComboItem's data and
' pushes Text, Image and ExtraInfo changes into that menu item, so the menu collection is the only
' store of items and ComboItems is an index-based view over it. Clicking an item flips its check,
' rebuilds the button caption from the checked texts through GenerateText, and raises
' ItemCheckedChanged and then SelectedItemsChanged. The programmatic selection methods and
' Populate also rebuild the caption but raise no events.
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports BrareNex.Libraries
Imports ComponentFactory.Krypton.Toolkit
Imports System.ComponentModel

<ToolboxBitmap("C:\Projects.NET\BrareNex.NET\SharedControls\Images\Control_ComboBox.bmp"), DefaultEvent("SelectedItemsChanged")> _
Public Class PRMultiComboboxButton
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectedItemsChanged(ByVal sender As Object, ByVal e As List(Of ComboItemExt))
    Public Event ItemCheckedChanged(ByVal sender As Object, ByVal item As ComboItemExt, ByVal NewValue As Boolean)
    ''' <summary>
    ''' Built with Me so its methods can reach mnuItems and ItemClicked; it keeps no list of its
    ''' own.
    ''' </summary>
    Private _Items As ComboItems = New ComboItems(Me)
    Private _NullText As String = ""
    Private _NullImage As Image = Nothing

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        NullText = ""
        ' Going through the properties rather than the fields pushes an empty caption and no image
        ' into btnCombo, and the empty heading hides lblHeading.
        NullImage = Nothing
        DropdownHeadingText = ""

    End Sub

    ''' <summary>
    ''' Read-only state is stored only as whether the button has its context menu. Detaching
    ''' cmDropdown means clicking opens nothing, and the getter reports True whenever the menu is
    ''' Nothing, however it got that way.
    ''' </summary>
    <DefaultValue(False)> Public Property [ReadOnly]() As Boolean
        Get
            Return (btnCombo.KryptonContextMenu Is Nothing)
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                btnCombo.KryptonContextMenu = Nothing
            Else
                btnCombo.KryptonContextMenu = cmDropdown
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Text() As String
        Get
            Return btnCombo.Text
        End Get
        Set(ByVal value As String)
            btnCombo.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Inverse of mnuItems.StandardStyle. ComboItemExt.ExtraInfo reads this when an item's
    ''' ExtraInfo is assigned, and this setter only changes StandardStyle, so ExtraText already
    ''' copied into existing items stays as it was.
    ''' </summary>
    <DefaultValue(False)> Public Property ShowExtraText() As Boolean
        Get
            Return Not mnuItems.StandardStyle
        End Get
        Set(ByVal value As Boolean)
            mnuItems.StandardStyle = Not value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Items() As ComboItems
        Get
            Return _Items
        End Get
    End Property

    <DefaultValue("")> Public Property DropdownHeadingText() As String
        Get
            Return lblHeading.Text
        End Get
        Set(ByVal value As String)
            lblHeading.Text = value
            lblHeading.Visible = (value <> "")
        End Set
    End Property

    ''' <summary>
    ''' Setting NullText overwrites the caption at once, even while items are checked, until the
    ''' next GenerateText call replaces it.
    ''' </summary>
    <DefaultValue("")> Public Property NullText() As String
        Get
            Return _NullText
        End Get
        Set(ByVal value As String)
            _NullText = value
            btnCombo.Text = _NullText
        End Set
    End Property

    Public Property NullImage() As Image
        Get
            Return _NullImage
        End Get
        Set(ByVal value As Image)
            _NullImage = value
            btnCombo.Values.Image = _NullImage
        End Set
    End Property

    ''' <summary>
    ''' Positions of checked menu items in menu order. The setter checks exactly the listed
    ''' positions and unchecks every other one, ignores positions past the end, and raises no
    ''' events; with 3 items and {0, 2, 5}, items 0 and 2 end up checked and 1 unchecked.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedIndexes() As Int32()
        Get
            Dim xResp As New List(Of Int32)
            For idx As Int32 = 0 To mnuItems.Items.Count - 1
                Dim itmX As KryptonContextMenuItem = mnuItems.Items.Item(idx)
                If itmX.Checked Then xResp.Add(idx)
            Next
            Return xResp.ToArray
        End Get
        Set(ByVal value As Int32())
            For idx As Int32 = 0 To mnuItems.Items.Count - 1
                Dim itmX As KryptonContextMenuItem = mnuItems.Items.Item(idx)
                itmX.Checked = value.Contains(idx)
            Next
            btnCombo.Text = GenerateText()
        End Set
    End Property

    ''' <summary>
    ''' Joins the texts of checked items with ", " in menu order, so checked "Red" and "Blue" give
    ''' "Red, Blue"; with nothing checked the result is NullText. ComboItemExt.Text keeps the menu
    ''' item text in step with the item.
    ''' </summary>
    Friend Function GenerateText() As String
        Dim xText As String = ""
        For idx As Int32 = 0 To mnuItems.Items.Count - 1
            Dim itmX As KryptonContextMenuItem = mnuItems.Items.Item(idx)
            If itmX.Checked Then
                If xText <> "" Then xText &= ", "
                xText &= itmX.Text
            End If
        Next
        If xText = "" Then xText = NullText
        Return xText
    End Function

    ''' <summary>
    ''' Builds a new list on each call from the Tags of checked menu items, which ComboItemExt's
    ''' constructor sets to the wrapper itself.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedItems() As List(Of ComboItemExt)
        Get
            Dim xResp As New List(Of ComboItemExt)
            For idx As Int32 = 0 To mnuItems.Items.Count - 1
                Dim itmX As KryptonContextMenuItem = mnuItems.Items.Item(idx)
                If itmX.Checked Then xResp.Add(CType(itmX.Tag, ComboItemExt))
            Next
            Return xResp
        End Get
    End Property

    ''' <summary>
    ''' Click handler attached to every menu item made by ComboItems.Add and Insert; AutoClose is
    ''' off there so several items can be toggled in one opening. The check and caption are updated
    ''' before the events, so handlers see the new state. ItemCheckedChanged's sender is the menu
    ''' item, not this control.
    ''' </summary>
    Friend Sub ItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim kItem As KryptonContextMenuItem = CType(sender, KryptonContextMenuItem)
        kItem.Checked = Not kItem.Checked
        btnCombo.Text = GenerateText()
        RaiseEvent ItemCheckedChanged(sender, CType(kItem.Tag, ComboItemExt), kItem.Checked)
        RaiseEvent SelectedItemsChanged(Me, Me.SelectedItems)
    End Sub

    ''' <summary>
    ''' Scans SelectedItems, so each call rebuilds that list; true if any checked item has this ID.
    ''' </summary>
    Public Function IsItemSelected(ByVal ID As Int32) As Boolean
        For Each itmX As ComboItemExt In SelectedItems
            If itmX.ID = ID Then Return True
        Next
        Return False
    End Function

    Public Function IsItemSelected(ByVal Code As String) As Boolean
        For Each itmX As ComboItemExt In SelectedItems
            If itmX.Code = Code Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Acts on the first item with this ID only. When none matches it returns False and changes
    ''' nothing; otherwise it sets the check, refreshes the caption and raises no events.
    ''' </summary>
    Public Function SelectItem(ByVal ID As Int32, Optional ByVal IsSelected As Boolean = True) As Boolean
        Dim idx As Int32 = Items.IndexOf(ID)
        If idx >= 0 Then
            CType(mnuItems.Items.Item(idx), KryptonContextMenuItem).Checked = IsSelected
            btnCombo.Text = GenerateText()
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SelectItem(ByVal Code As String, Optional ByVal IsSelected As Boolean = True) As Boolean
        Dim idx As Int32 = Items.IndexOf(Code)
        If idx >= 0 Then
            CType(mnuItems.Items.Item(idx), KryptonContextMenuItem).Checked = IsSelected
            btnCombo.Text = GenerateText()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets every item the same way and refreshes the caption once; no events are raised.
    ''' </summary>
    Public Sub SelectAll(ByVal IsSelected As Boolean)
        For idx As Int32 = 0 To mnuItems.Items.Count - 1
            CType(mnuItems.Items.Item(idx), KryptonContextMenuItem).Checked = IsSelected
        Next
        btnCombo.Text = GenerateText()
    End Sub

    ''' <summary>
    ''' If the fldID column is String, its values go into Code and ID is left unset; otherwise each
    ''' value goes through CInt into ID, which throws for a DBNull cell. A text or tag field
    ''' containing "[" is handed with the row to CommonMod_Data.ToString instead of being read as a
    ''' column name. NullValue is added before the rows, so with ClearFirst it sits at index 0.
    ''' </summary>
    Public Sub Populate(ByVal Tbl As DataTable, ByVal fldID As String, ByVal fldText As String, Optional ByVal fldTag As String = "", Optional ByVal ClearFirst As Boolean = True, Optional ByVal NullValue As BrareNex.Libraries.ComboItem = Nothing)
        Dim fldCode As String = ""
        ' Clearing fldID after moving its name to fldCode is what makes the loop take the Code
        ' branch.
        If Tbl.Columns(fldID).DataType.Equals(GetType(String)) Then
            fldCode = fldID
            fldID = ""
        End If
        If ClearFirst Then Items.Clear()
        If NullValue IsNot Nothing Then Items.Add(NullValue)
        For idx As Int32 = 0 To Tbl.Rows.Count - 1
            Dim nItem As New BrareNex.Libraries.ComboItem()
            If fldText.Contains("[") Then
                nItem.Text = BrareNex.Libraries.CommonMod_Data.ToString(Tbl.Rows(idx), fldText, True, ",", "|:", False)
            Else
                nItem.Text = Tbl.Rows(idx)(fldText).ToString
            End If
            If fldID <> "" Then
                nItem.ID = CInt(Tbl.Rows(idx)(fldID))
            Else
                nItem.Code = Tbl.Rows(idx)(fldCode).ToString
            End If
            If fldTag <> "" Then
                If fldTag.Contains("[") Then
                    nItem.Tag = BrareNex.Libraries.CommonMod_Data.ToString(Tbl.Rows(idx), fldTag, True, ",", "|:", False)
                Else
                    ' A plain tag field stores the raw cell object, not its text.
                    nItem.Tag = Tbl.Rows(idx)(fldTag)
                End If
            End If
            Items.Add(nItem)
        Next
        ' The caption is rebuilt because Clear may have removed checked items.
        btnCombo.Text = GenerateText()
    End Sub

    ''' <summary>
    ''' Indexes here are menu positions in mnuItems.Items, shared with SelectedIndexes.
    ''' </summary>
    Class ComboItems
        Private Parent As PRMultiComboboxButton
        Friend Sub New(ByVal mParent As PRMultiComboboxButton)
            Parent = mParent
        End Sub

        ''' <summary>
        ''' Returns the ComboItemExt wrapper, not the argument: later edits to the returned object
        ''' reach the menu, edits to the passed item do not.
        ''' </summary>
        Public Function Add(ByVal Item As BrareNex.Libraries.ComboItem, Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem

            Dim itmX As New KryptonContextMenuItem("", AddressOf Parent.ItemClicked)
            itmX.AutoClose = False

            ' The wrapper is built before the menu item joins the menu; its constructor writes
            ' text and extra text straight into itmX.
            Dim nItem As New ComboItemExt(Parent, itmX, Item)
            nItem.Image = Img
            Parent.mnuItems.Items.Add(itmX)

            Return nItem

        End Function

        Public Function Add(ByVal Code As String, ByVal Text As String, Optional ByVal HelpText As String = "", Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem
            Dim nItem As New BrareNex.Libraries.ComboItem(Code, Text)
            nItem.ExtraInfo = HelpText
            Return Add(nItem, Img)
        End Function

        Public Function Add(ByVal ID As Int32, ByVal Text As String, Optional ByVal HelpText As String = "", Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem
            Dim nItem As New BrareNex.Libraries.ComboItem(ID, Text)
            nItem.ExtraInfo = HelpText
            Return Add(nItem, Img)
        End Function

        Public Sub AddRange(ByVal Items() As Libraries.ComboItem)
            For idx As Int32 = 0 To Items.Count - 1
                Add(Items(idx))
            Next
        End Sub

        ''' <summary>
        ''' Same as Add but at a menu position, and the wrapper is not returned; it stays reachable
        ''' through the menu item's Tag.
        ''' </summary>
        Public Sub Insert(ByVal Index As Int32, ByVal Item As BrareNex.Libraries.ComboItem, Optional ByVal Img As Image = Nothing)
            Dim itmX As New KryptonContextMenuItem("", AddressOf Parent.ItemClicked)
            itmX.AutoClose = False

            Dim nItem As New ComboItemExt(Parent, itmX, Item)
            nItem.Image = Img
            Parent.mnuItems.Items.Insert(Index, itmX)
        End Sub

        ''' <summary>
        ''' Default property, so Items(i) in Visual Basic gives the enabled state of the menu item
        ''' at i, not the item itself.
        ''' </summary>
        Default Public Property ItemEnabled(ByVal Index As Int32) As Boolean
            Get
                Return CType(Parent.mnuItems.Items.Item(Index), KryptonContextMenuItem).Enabled
            End Get
            Set(ByVal value As Boolean)
                CType(Parent.mnuItems.Items.Item(Index), KryptonContextMenuItem).Enabled = value
            End Set
        End Property

        ''' <summary>
        ''' -1 when the list is empty or every item is disabled.
        ''' </summary>
        Public ReadOnly Property FirstEnabledItem() As Int32
            Get
                For idx As Int32 = 0 To Me.Count - 1
                    If ItemEnabled(idx) Then Return idx
                Next
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' The getter reads the menu item's Tag. The setter builds a new wrapper over the existing
        ''' menu item, which copies the value's fields in and replaces the Tag with itself.
        ''' </summary>
        Public Property Item(ByVal Index As Int32) As BrareNex.Libraries.ComboItem
            Get
                Return CType(Parent.mnuItems.Items.Item(Index).Tag, BrareNex.Libraries.ComboItem)
            End Get
            Set(ByVal value As BrareNex.Libraries.ComboItem)
                Dim itmX As New ComboItemExt(Parent, Parent.mnuItems.Items.Item(Index), value)
            End Set
        End Property

        Public ReadOnly Property Count() As Int32
            Get
                Return Parent.mnuItems.Items.Count
            End Get
        End Property

        Public Sub RemoveAt(ByVal Index As Int32)
            Parent.mnuItems.Items.RemoveAt(Index)
        End Sub

        ''' <summary>
        ''' Matches by key through IndexOf(ComboItem), so a different object with the same key
        ''' removes the listed item.
        ''' </summary>
        Public Sub Remove(ByVal itmX As Libraries.ComboItem)
            Dim idx As Int32 = IndexOf(itmX)
            If idx >= 0 Then
                Parent.mnuItems.Items.RemoveAt(idx)
            End If
        End Sub

        Public Sub Clear()
            Parent.mnuItems.Items.Clear()
        End Sub

        ''' <summary>
        ''' First match wins when IDs repeat; -1 when none.
        ''' </summary>
        Public Function IndexOf(ByVal ID As Int32) As Int32
            For idx As Int32 = 0 To Me.Count - 1
                If Item(idx).ID = ID Then Return idx
            Next
            Return -1
        End Function

        Public Function IndexOf(ByVal Code As String) As Int32
            For idx As Int32 = 0 To Me.Count - 1
                If Item(idx).Code = Code Then Return idx
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Compares GetKey in Code_or_ID mode, not object identity; ComboItemExt.Index relies on
        ''' this.
        ''' </summary>
        Public Function IndexOf(ByVal Item As BrareNex.Libraries.ComboItem) As Int32
            For idx As Int32 = 0 To Me.Count - 1
                If Me.Item(idx).GetKey(ComboKeyModeEnum.Code_or_ID) = Item.GetKey(ComboKeyModeEnum.Code_or_ID) Then Return idx
            Next
            Return -1
        End Function

    End Class

    ''' <summary>
    ''' A ComboItem bound to one menu item of one PRMultiComboboxButton; the menu item keeps it in
    ''' its Tag.
    ''' </summary>
    Public Class ComboItemExt
        Inherits BrareNex.Libraries.ComboItem

        Friend Property Parent As PRMultiComboboxButton = Nothing
        Friend Property Control As KryptonContextMenuItem
        ''' <summary>
        ''' Found by a linear key search on each read; -1 once the item's key is no longer in the
        ''' list.
        ''' </summary>
        Public Overrides ReadOnly Property Index() As Integer
            Get
                Return Parent.Items.IndexOf(Me)
            End Get
        End Property

        ''' <summary>
        ''' The guard skips the push to the menu while no menu item is attached.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                If Control IsNot Nothing Then Control.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Kept only on the menu item; this class stores no image of its own.
        ''' </summary>
        Public Property Image() As Image
            Get
                Return Control.Image
            End Get
            Set(ByVal value As Image)
                If Control IsNot Nothing Then Control.Image = value
            End Set
        End Property

        ''' <summary>
        ''' ExtraText gets the value only if ShowExtraText is on at the moment of assignment,
        ''' otherwise it is cleared.
        ''' </summary>
        Public Overrides Property ExtraInfo() As String
            Get
                Return MyBase.ExtraInfo
            End Get
            Set(ByVal value As String)
                MyBase.ExtraInfo = value
                If (Parent IsNot Nothing) AndAlso (Control IsNot Nothing) Then
                    If Parent.ShowExtraText Then Control.ExtraText = value Else Control.ExtraText = ""
                End If
            End Set
        End Property

        ''' <summary>
        ''' Parent and Control are assigned first so the overridden Text and ExtraInfo setters below
        ''' reach the menu item; the Tag link is set last.
        ''' </summary>
        Friend Sub New(ByVal mParent As PRMultiComboboxButton, ByVal Ctl As KryptonContextMenuItem, ByVal Source As BrareNex.Libraries.ComboItem)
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

    ''' <summary>
    ''' Copies values from the Syncfusion arguments; Cancel is read through CancelEventArgs, and
    ''' changes made to this copy are not written back to the original.
    ''' </summary>
    Class SelectedIndexChangingArgs
        Public Property NewIndex() As Int32 = -1
        Public Property PrevIndex() As Int32 = -1
        Public Property Cancel() As Boolean = False
        Friend Sub New(ByVal Original As Syncfusion.Windows.Forms.Tools.SelectedIndexChangingArgs)
            NewIndex = Original.NewIndex
            PrevIndex = Original.PrevIndex
            Cancel = DirectCast(Original, System.ComponentModel.CancelEventArgs).Cancel
        End Sub
    End Class

    ''' <summary>
    ''' Copies the click point and Cancel flag from the Syncfusion arguments in one direction only.
    ''' </summary>
    Class MouseClickCancelEventArgs
        Public Property MouseClickPoint As System.Drawing.Point
        Public Property Cancel() As Boolean = False
        Friend Sub New(ByVal e As Syncfusion.Windows.Forms.Tools.MouseClickCancelEventArgs)
            MouseClickPoint = e.MouseClickPoint
            Cancel = DirectCast(e, System.ComponentModel.CancelEventArgs).Cancel
        End Sub
    End Class
End Class
