' Wraps an inner DevComponents combo box (cboData) in a user control and exposes an item model
' built on BrareNex.Libraries.ComboItem. Each item added through ComboItems becomes a ComboItemExt
' whose zBaseItem is the DevComponents item actually stored in the inner list. That base item's
' Tag points back to the wrapper, so index lookups run from the inner list to the Tag, then to the
' wrapper and on to zOriginalItem. Setters on the wrapper call RefreshDisplay, which copies values
' back to the source item and onto the base item. Populate fills the list from a DataTable or from
' ICanCreateComboItem objects, raising OnPopulatingItem for each item. Typed keys build a prefix
' buffer for incremental search; navigation keys and focus loss reset it, and it is suspended
' while Shift is held.
Imports System.ComponentModel
Imports BrareNex.Common
Imports BrareNex.Common.Extensions
Imports BrareNex.Libraries

''' <summary>
''' DefaultEvent makes SelectedIndexChanged the event the designer wires on double-click.
''' </summary>
<ToolboxBitmap("C:\Projects.NET\BrareNex.NET\SharedControls\Images\Control_ComboBox.bmp"), DefaultEvent("SelectedIndexChanged")> _
Public Class PRCombobox
    Inherits UserControl
    Implements ISupportInitialize
    ''' <summary>
    ''' Raised from the inner combo's own SelectedIndexChanged, with this control as sender instead
    ''' of the inner combo.
    ''' </summary>
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectedIndexChanging(ByVal sender As Object, ByVal e As SelectedIndexChangingArgs)
    ''' <summary>
    ''' Raised once per item in both Populate overloads, before the item is added; a handler may
    ''' replace Item or set Cancel to skip it.
    ''' </summary>
    Public Event OnPopulatingItem(ByVal sender As Object, ByRef e As ComboPopulateItemEventArgs)
    Public Event DropDown(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Can be built from the Syncfusion args, copying all three values, or from an old and new
    ''' index, with Cancel starting False.
    ''' </summary>
    Public Class SelectedIndexChangingArgs
        Public Property NewIndex As Integer = -1
        Public Property PrevIndex As Integer = -1
        Public Property Cancel As Boolean = False
        Friend Sub New(ByVal Original As Syncfusion.Windows.Forms.Tools.SelectedIndexChangingArgs)
            Me.NewIndex = Original.NewIndex
            Me.PrevIndex = Original.PrevIndex
            Me.Cancel = Original.Cancel
        End Sub
        Friend Sub New(ByVal oIdx As Integer, ByVal nIdx As Integer)
            Me.NewIndex = nIdx
            Me.PrevIndex = oIdx
            Me.Cancel = False
        End Sub
    End Class
    ''' <summary>
    ''' Copies the click point and Cancel flag from the matching Syncfusion args.
    ''' </summary>
    Public Class MouseClickCancelEventArgs
        Public Property MouseClickPoint As Point
        Public Property Cancel As Boolean = False

        Friend Sub New(ByVal e As Syncfusion.Windows.Forms.Tools.MouseClickCancelEventArgs)
            Me.MouseClickPoint = e.MouseClickPoint
            Me.Cancel = e.Cancel
        End Sub
    End Class


    ''' <summary>
    ''' DataRow is set only by the DataTable overload of Populate and stays Nothing in the
    ''' ICanCreateComboItem overload.
    ''' </summary>
    Public Class ComboPopulateItemEventArgs
        Public Property Item As ComboItem = Nothing
        Public Property DataRow As DataRow = Nothing
        Public Property Cancel As Boolean = False

    End Class

    ''' <summary>
    ''' Pairs the caller's library item (zOriginalItem) with the DevComponents item shown in the
    ''' inner list (zBaseItem) and keeps the two in step.
    ''' </summary>
    Public Class ComboItemExt : Inherits ComboItem
        Friend Property Parent As PRCombobox = Nothing
        Private _zBaseItem As DevComponents.Editors.ComboItem = Nothing
        Friend Property zBaseItem As DevComponents.Editors.ComboItem
            Get
                ' Created lazily on first access. Tag is set to this wrapper so the list item can
                ' be mapped back, and RefreshDisplay then pushes the current values onto it.
                If _zBaseItem Is Nothing Then
                    _zBaseItem = New DevComponents.Editors.ComboItem
                    _zBaseItem.Tag = Me
                    RefreshDisplay()
                End If
                Return _zBaseItem
            End Get
            Set(ByVal value As DevComponents.Editors.ComboItem)
                ' A replacement base item also gets its Tag pointed here, so Items(i) still
                ' resolves to this wrapper.
                _zBaseItem = value
                If _zBaseItem IsNot Nothing Then _zBaseItem.Tag = Me
            End Set
        End Property
        ''' <summary>
        ''' The object the caller passed in. RefreshDisplay writes changes back to it, so
        ''' GetSelectedItem returns current values.
        ''' </summary>
        Public Property zOriginalItem As ComboItem = Nothing
        Public Overrides ReadOnly Property Index As Integer
            Get
                ' Searches the inner list for the key GetKey builds from ID and Code, the same key
                ' RefreshDisplay stores as the base item's Value.
                Return Parent.cboData.Items.IndexOf(ComboItem.GetKey(Me.ID, Me.Code, ComboKeyModeEnum.Code_or_ID))
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                ' Assigning through MyBase and then refreshing updates both the displayed item and
                ' the source item.
                MyBase.Text = value
                RefreshDisplay()
            End Set
        End Property
        Public Overrides Property Style As BrareNex.Libraries.ComboItem.ItemStyle
            Get
                Return MyBase.Style
            End Get
            Set(ByVal value As BrareNex.Libraries.ComboItem.ItemStyle)
                MyBase.Style = value
                Me.RefreshDisplay()
            End Set
        End Property
        ''' <summary>
        ''' Reads -1 when no image is set. Setting it replaces Image with a new ItemImage rather
        ''' than editing the old one.
        ''' </summary>
        Public Property ImageIndex As Integer
            Get
                If Me.Image IsNot Nothing Then Return Me.Image.Index
                Return -1
            End Get
            Set(ByVal value As Integer)
                Me.Image = New BrareNex.Libraries.ComboItem.ItemImage(value, True)
                RefreshDisplay()
            End Set
        End Property
        Public Property ImageKey As String
            Get
                If Me.Image IsNot Nothing Then Return Me.Image.Key
                Return ""
            End Get
            Set(ByVal value As String)
                Me.Image = New BrareNex.Libraries.ComboItem.ItemImage(value, True)
                RefreshDisplay()
            End Set
        End Property
        ''' <summary>
        ''' Values are assigned through MyBase, so the overridden setters do not run here.
        ''' _zBaseItem is still Nothing at this point, so RefreshDisplay would return at once
        ''' anyway.
        ''' </summary>
        Friend Sub New(ByVal mParent As PRCombobox, ByVal Source As BrareNex.Libraries.ComboItem)
            Me.Parent = mParent
            Me.zOriginalItem = Source
            Me.ID = Source.ID
            Me.Code = Source.Code
            MyBase.Text = Source.Text
            Me.Tag = Source.Tag
            Me.ExtraInfo = Source.ExtraInfo
            Me.Image = Source.Image
            MyBase.Style = Source.Style

        End Sub
        Public Sub RefreshDisplay()
            ' Does nothing until the base item exists. Values set before then reach the display
            ' when zBaseItem is first read.
            If (_zBaseItem Is Nothing) OrElse (zOriginalItem Is Nothing) Then Return
            With _zBaseItem
                'Sync original
                zOriginalItem.ID = Me.ID
                zOriginalItem.Code = Me.Code
                zOriginalItem.Text = Me.Text
                zOriginalItem.Image = Me.Image
                zOriginalItem.ExtraInfo = Me.ExtraInfo
                zOriginalItem.Tag = Me.Tag
                zOriginalItem.Style = Me.Style


                'Update base
                .Text = Me.Text
                ' The key is formed from ID and Code in Code_or_ID mode; Index relies on it to
                ' find this item.
                .Value = ComboItem.GetKey(Me.ID, Me.Code, ComboKeyModeEnum.Code_or_ID)
                ' Colours, font, alignment and image position are copied only when a Style is set;
                ' otherwise the base item keeps its own.
                If Me.Style IsNot Nothing Then
                    .BackColor = Me.Style.BackColor
                    .FontName = Me.Style.FontName
                    .FontSize = Me.Style.FontSize
                    .FontStyle = Me.Style.FontStyle
                    .ForeColor = Me.Style.ForeColor
                    .Image = Me.Image.Image
                    .TextAlignment = Me.Style.Align
                    .ImagePosition = Me.Image.Position
                End If
                ' An image key is resolved to a position in the inner combo's image list.
                ' IndexOfKey yields -1 for a key that is not in the list.
                If Me.ImageKey <> "" Then Me.Image = New BrareNex.Libraries.ComboItem.ItemImage(Parent.cboData.Images.Images.IndexOfKey(Me.ImageKey), True)
                If Me.ImageIndex >= 0 Then .ImageIndex = Me.ImageIndex
            End With
        End Sub

    End Class
    ''' <summary>
    ''' A view over the inner combo's item list with no storage of its own; every read goes through
    ''' the base item's Tag.
    ''' </summary>
    Public Class ComboItems
        Private Parent As PRCombobox
        Private Const cnstKeyType As ComboKeyModeEnum = ComboKeyModeEnum.Code_or_ID
        Friend Sub New(ByVal mParent As PRCombobox)
            Parent = mParent
        End Sub
        Default Public Property Item(ByVal Index As Integer) As ComboItemExt
            Get
                ' Every inner item is expected to have been added through this class, so its Tag
                ' holds a ComboItemExt.
                Return CType(CType(Parent.cboData.Items(Index), DevComponents.Editors.ComboItem).Tag, ComboItemExt)
            End Get
            Set(ByVal value As ComboItemExt)
                Parent.cboData.Items(Index) = value.zBaseItem
            End Set
        End Property
        Public Property zItemBase(ByVal Index As Integer) As DevComponents.Editors.ComboItem
            Get
                Return CType(Parent.cboData.Items(Index), DevComponents.Editors.ComboItem)
            End Get
            Set(ByVal value As DevComponents.Editors.ComboItem)
                Parent.cboData.Items(Index) = value
            End Set
        End Property
        ''' <summary>
        ''' Linear scan that returns the first item with a matching ID, or -1 when none matches.
        ''' </summary>
        Public Function IndexOf(ByVal ID As Integer) As Integer
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).ID = ID Then Return i
            Next
            Return -1
        End Function
        Public Function IndexOf(ByVal Code As String) As Integer
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).Code = Code Then Return i
            Next
            Return -1
        End Function
        Public Function IndexOf(ByVal Item As ComboItem) As Integer
            ' Matches by Code only when Code is non-empty and ID is negative. For example, Code
            ' "A" with ID -1 searches by "A", while Code "A" with ID 5 searches by 5.
            If Item.Code <> "" AndAlso Item.ID < 0 Then Return Me.IndexOf(Item.Code) Else Return Me.IndexOf(Item.ID)
        End Function
        ''' <summary>
        ''' Returns the index the inner list assigns to the new base item.
        ''' </summary>
        Public Function Add(ByVal Item As ComboItem) As Integer
            Dim NewItm As New ComboItemExt(Parent, Item)
            Return Parent.cboData.Items.Add(NewItm.zBaseItem)
        End Function
        ''' <summary>
        ''' The source item is built from Code and Text with an image at ImageIndex, which defaults
        ''' to -1.
        ''' </summary>
        Public Function Add(ByVal Code As String, ByVal Text As String, Optional ByVal ImageIndex As Integer = -1) As ComboItemExt
            Dim NewItm As New ComboItemExt(Parent, New BrareNex.Libraries.ComboItem(Code, Text) With {.Image = New ComboItem.ItemImage(ImageIndex, True)})
            Parent.cboData.Items.Add(NewItm.zBaseItem)
            Return NewItm
        End Function
        Public Function Add(ByVal ID As Integer, ByVal Text As String, Optional ByVal ImageIndex As Integer = -1) As ComboItem
            Dim NewItm As New ComboItemExt(Parent, New BrareNex.Libraries.ComboItem(ID, Text) With {.Image = New ComboItem.ItemImage(ImageIndex, True)})
            Parent.cboData.Items.Add(NewItm.zBaseItem)
            Return NewItm
        End Function
        ''' <summary>
        ''' The custom image is appended to the image list and the item points at its last slot;
        ''' with 3 images already present, the new one is index 3.
        ''' </summary>
        Public Function Add(ByVal Item As ComboItem, ByVal CustomImage As Image) As Integer
            If CustomImage IsNot Nothing AndAlso Parent.cboData.Images IsNot Nothing Then
                Parent.cboData.Images.Images.Add(CustomImage)
                Item.Image = New ComboItem.ItemImage(Parent.cboData.Images.Images.Count - 1, True)
            End If
            Dim NewItm As New ComboItemExt(Parent, Item)
            Return Add(NewItm)
        End Function
        Public Sub AddRange(ByVal Items As ComboItem())
            For i As Integer = 0 To Items.Count - 1
                Me.Add(Items(i))
            Next
        End Sub
        ''' <summary>
        ''' Index refers to the inner list; the caller's item is wrapped first, just as Add does.
        ''' </summary>
        Public Sub Insert(ByVal Index As Integer, ByVal Item As ComboItem)
            Dim NewItm As New ComboItemExt(Parent, Item)
            Parent.cboData.Items.Insert(Index, NewItm.zBaseItem)
        End Sub
        Public Sub RemoveAt(ByVal Index As Integer)
            Parent.cboData.Items.RemoveAt(Index)
        End Sub
        ''' <summary>
        ''' Matches by ID or Code, not by reference, removes only the first match and does nothing
        ''' when there is none.
        ''' </summary>
        Public Sub Remove(ByVal itmX As ComboItem)
            Dim Idx As Integer = Me.IndexOf(itmX)
            If Idx >= 0 Then Me.RemoveAt(Idx)
        End Sub
        Public Sub Clear()
            Parent.cboData.Items.Clear()
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return Parent.cboData.Items.Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Guards the size handler against re-entry, because assigning Size raises SizeChanged again.
    ''' </summary>
    Protected IsBusy As Boolean = False
    Private _Items As ComboItems = New ComboItems(Me)

    ''' <summary>
    ''' Characters typed so far in the current incremental search.
    ''' </summary>
    Private Buffer As String = ""
    ''' <summary>
    ''' Set on Shift key-down and cleared on key-up; typed search is skipped while it is set.
    ''' </summary>
    Private ShiftPressed As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Item ImageIndex and ImageKey values refer to this 16x16 32-bit list unless the ImageList
        ' property replaces it.
        cboData.Images = New System.Windows.Forms.ImageList With {.ImageSize = New System.Drawing.Size(16, 16), .ColorDepth = ColorDepth.Depth32Bit}

        ' Add any initialization after the InitializeComponent() call.
        If Me.Height < cboData.Height Then PRCombobox_SizeChanged(Me, Nothing)

    End Sub
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit

    End Sub
    ''' <summary>
    ''' Read-only is the inverse of the inner combo's Enabled state.
    ''' </summary>
    <DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return Not cboData.Enabled
        End Get
        Set(ByVal value As Boolean)
            cboData.Enabled = Not value
        End Set
    End Property
    <DefaultValue(GetType(ComboBoxStyle), "DropDownList")> _
    Public Property DropDownStyle() As System.Windows.Forms.ComboBoxStyle
        Get
            Return cboData.DropDownStyle
        End Get
        Set(ByVal value As ComboBoxStyle)
            cboData.DropDownStyle = value
        End Set
    End Property
    <DefaultValue(False)> _
    Public Property Sorted() As Boolean
        Get
            Return cboData.Sorted
        End Get
        Set(ByVal value As Boolean)
            cboData.Sorted = value
        End Set
    End Property
    <DefaultValue("")> _
    Public Property WatermarkText() As String
        Get
            Return cboData.WatermarkText
        End Get
        Set(ByVal value As String)
            cboData.WatermarkText = value
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the designer so the text is not serialized into form code.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Text() As String
        Get
            Return cboData.Text
        End Get
        Set(ByVal value As String)
            cboData.Text = value
        End Set
    End Property

    Public ReadOnly Property Items As ComboItems
        Get
            Return _Items
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedItem As ComboItemExt
        Get
            ' Returns Nothing when nothing is selected; otherwise it maps the inner selection back
            ' through the base item's Tag.
            If cboData.SelectedIndex < 0 Then Return Nothing
            Return CType(CType(cboData.SelectedItem, DevComponents.Editors.ComboItem).Tag, ComboItemExt)
        End Get
        Set(ByVal value As ComboItemExt)
            ' Locates the item by ID or Code. An item that is not found gives -1, which clears the
            ' selection.
            cboData.SelectedIndex = Items.IndexOf(value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedIndex() As Integer
        Get
            Return cboData.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            cboData.SelectedIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the caller's original item rather than the wrapper, or OnNoSelect when nothing is
    ''' selected.
    ''' </summary>
    Public Function GetSelectedItem(Optional ByVal OnNoSelect As BrareNex.Libraries.ComboItem = Nothing) As BrareNex.Libraries.ComboItem
        If cboData.SelectedIndex < 0 Then Return OnNoSelect
        Return SelectedItem.zOriginalItem
    End Function
    ''' <summary>
    ''' If the ID is not found, the current selection is kept unless UnselectIfNotFound is set.
    ''' </summary>
    Public Function SelectItem(ByVal ID As Integer, Optional ByVal UnselectIfNotFound As Boolean = False) As Boolean
        Dim Idx As Integer = Me.Items.IndexOf(ID)
        If Idx >= 0 Then
            SelectedIndex = Idx
            Return True
        End If
        If UnselectIfNotFound Then Me.cboData.SelectedIndex = -1
        Return False
    End Function
    ''' <summary>
    ''' A missing ID is first added with the given text, and may make the control read-only, before
    ''' it is selected by ID.
    ''' </summary>
    Public Function SelectItem(ByVal ID As Integer, ByVal TextForNewItemIfNotFound As String, Optional ByVal MakeControlReadOnly As Boolean = False) As Boolean
        Dim Found As Boolean = True
        If Items.IndexOf(ID) < 0 Then
            Items.Add(ID, TextForNewItemIfNotFound, -1)
            Found = False
            If MakeControlReadOnly Then Me.ReadOnly = True
        End If
        Return Me.SelectItem(ID)
    End Function

    ''' <summary>
    ''' Uses the lookup value's ID and text, adding the item if it is missing.
    ''' </summary>
    Public Function SelectItem(ByVal Item As BrareNex.Common.LookupValue) As Boolean
        Return Me.SelectItem(Item.ID, Item.Text, False)
    End Function

    Public Function SelectItem(ByVal Code As String, Optional ByVal UnselectIfNotFound As Boolean = False) As Boolean
        Dim Idx As Integer = Me.Items.IndexOf(Code)
        If Idx >= 0 Then
            SelectedIndex = Idx
            Return True
        End If
        If UnselectIfNotFound Then Me.cboData.SelectedIndex = -1
        Return False
    End Function
    ''' <summary>
    ''' With ClearFirst off, rows are appended. NullValue, when given, is added before the rows, so
    ''' it lands at index 0 after a clear and SelectFirst selects it. A fldText or fldTag containing
    ''' "[" is treated as a template for CommonMod_Data.ToString; otherwise it names a single
    ''' column.
    ''' </summary>
    Public Sub Populate(ByVal Tbl As DataTable, ByVal fldID As String, ByVal fldText As String, Optional ByVal fldTag As String = "",
                        Optional ByVal ClearFirst As Boolean = True, Optional ByVal SelectFirst As Boolean = True,
                        Optional ByVal NullValue As ComboItem = Nothing)
        If ClearFirst Then Me.Items.Clear()
        If Not NullValue Is Nothing Then Me.Items.Add(NullValue)
        For i As Integer = 0 To Tbl.Rows.Count - 1
            Dim strItem As String = ""
            If fldText.Contains("[") Then
                strItem = CommonMod_Data.ToString(Tbl.Rows(i), fldText, True, ",", "|:", False)
            Else
                strItem = Tbl.Rows(i)(fldText).ToString
            End If
            Dim Itm As ComboItem = Nothing
            ' A numeric ID column gives an ID-keyed item through CInt; any other type gives a
            ' Code-keyed item from the value's text.
            If Tbl.Columns(fldID).DataType.ToSqlDbType(SqlDbType.Variant).IsNumeric Then
                Itm = New ComboItem(CInt(Tbl.Rows(i)(fldID)), strItem)
            Else
                Itm = New ComboItem(Tbl.Rows(i)(fldID).ToString, strItem)
            End If
            If fldTag <> "" Then
                If fldTag.Contains("[") Then
                    Itm.Tag = CommonMod_Data.ToString(Tbl.Rows(i), fldTag, True, ",", "|:", False)
                Else
                    Itm.Tag = Tbl.Rows(i)(fldTag)
                End If

            End If
            Dim eA As New ComboPopulateItemEventArgs With {.Item = Itm, .DataRow = Tbl.Rows(i)}
            RaiseEvent OnPopulatingItem(Me, eA)
            If Not eA.Cancel Then Me.Items.Add(eA.Item)
        Next
        ' Selects index 0 only when SelectFirst is set and at least one item exists.
        If SelectFirst And Me.Items.Count > 0 Then Me.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Works like the DataTable overload, except each element supplies its own ComboItem and the
    ''' event args carry no DataRow.
    ''' </summary>
    Public Sub Populate(ByVal Items As IEnumerable(Of ICanCreateComboItem), Optional ByVal ClearFirst As Boolean = True, Optional ByVal SelectFirst As Boolean = True,
                        Optional ByVal NullValue As ComboItem = Nothing)
        If ClearFirst Then Me.Items.Clear()
        If Not NullValue Is Nothing Then Me.Items.Add(NullValue)
        For i As Integer = 0 To Items.Count - 1
            Dim strItem As String = ""

            Dim Itm = Items(i).ToComboItem
            Dim eA As New ComboPopulateItemEventArgs With {.Item = Itm}
            RaiseEvent OnPopulatingItem(Me, eA)
            If Not eA.Cancel Then Me.Items.Add(eA.Item)
        Next
        If SelectFirst And Me.Items.Count > 0 Then Me.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Comparison ignores case and surrounding spaces and needs a whole-text match, so " abc "
    ''' matches "ABC" but "ab" does not.
    ''' </summary>
    Public Function FindString(ByVal strValue As String) As Integer
        For i As Integer = 0 To Me.Items.Count - 1
            If Me.Items(i).Text.ToUpper.Trim = strValue.ToUpper.Trim Then Return i
        Next
        Return -1

    End Function

    Private Sub cboData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboData.SelectedIndexChanged
        RaiseEvent SelectedIndexChanged(Me, e)
    End Sub

    Private Sub cboData_DropDown(sender As Object, e As EventArgs) Handles cboData.DropDown
        RaiseEvent DropDown(Me, e)
    End Sub
    Private Sub cboData_DropDownClosed(sender As System.Object, e As EventArgs) Handles cboData.DropDownClosed

    End Sub
    ''' <summary>
    ''' The control is resized to the inner combo's size unless its height lies between the inner
    ''' height and 20. With an inner height of 20, a control height of 20 is kept, while 25 snaps
    ''' back to 20.
    ''' </summary>
    Protected Overridable Sub PRCombobox_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If IsBusy Then Return
        If Me.Height <= 20 AndAlso Me.Height >= cboData.Height Then Return
        IsBusy = True
        Me.Size = cboData.Size
        IsBusy = False

    End Sub
    Public Property ImageList() As ImageList
        Get
            Return cboData.Images
        End Get
        Set(ByVal value As ImageList)
            cboData.Images = value
        End Set
    End Property

    ''' <summary>
    ''' Appends the key to the buffer and searches the inner combo. If the longer string finds
    ''' nothing, the search restarts with the key alone; with "ab" buffered, typing "x" tries "abx"
    ''' and then "x". A match is selected and the key is marked handled; no match clears the buffer.
    ''' </summary>
    Private Sub cboData_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cboData.KeyPress
        If cboData.Items.Count = 0 Then Return
        If ShiftPressed Then Return
        Try
            Dim Idx As Integer
            Buffer &= e.KeyChar
            Idx = cboData.FindString(Buffer)
            If Idx < 0 Then
                Buffer = e.KeyChar
                Idx = cboData.FindString(Buffer)
            End If
            If Idx >= 0 Then
                cboData.SelectedIndex = Idx
                e.Handled = True
            Else
                Buffer = ""
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboData_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cboData.KeyDown
        ' Navigation keys end the current search, so the next typed character starts a new one.
        If e.KeyCode.IsIn(Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp, Keys.Up, Keys.Down, Keys.Left, Keys.Right) Then
            Buffer = ""
        ElseIf e.KeyCode = Keys.ShiftKey Then
            ShiftPressed = True

        End If


    End Sub

    Private Sub cboData_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cboData.KeyUp
        If e.KeyCode = Keys.ShiftKey Then ShiftPressed = False

    End Sub

    ''' <summary>
    ''' Losing focus resets the search buffer.
    ''' </summary>
    Private Sub cboData_LostFocus(sender As System.Object, e As System.EventArgs) Handles cboData.LostFocus
        Buffer = ""
    End Sub
End Class
