' Implements a combo-box-like control on a DotNetBar drop-down button. Each list entry is a
' checkable ButtonItem in one option group, placed in btnCombo.SubItems after the heading label at
' position 0, so list index i maps to SubItems(i + 1). ComboItems creates those buttons and wraps
' each source ComboItem in a ComboItemExt kept in the button's Tag. A click fires CheckedChanged
' into ItemClicked, which goes through the SelectedItem setter; that setter raises the vetoable
' SelectedIndexChanging, syncs check marks and the button face, then raises SelectedIndexChanged.
' IsBusy blocks re-entry while check states are changed in code.
Imports BrareNex.Libraries

<System.Drawing.ToolboxBitmap("C:\Projects.NET\BrareNex.NET\SharedControls\Images\Control_ComboBox.bmp")> _
<System.ComponentModel.DefaultEvent("SelectedIndexChanged")> _
Public Class PRComboboxButtonNew

    ''' <summary>
    ''' A ComboItem bound to one drop-down ButtonItem, so changing its Text, ExtraInfo or Image
    ''' updates that button at once.
    ''' </summary>
    Public Class ComboItemExt : Inherits BrareNex.Libraries.ComboItem

        Friend Property Parent() As PRComboboxButtonNew
        Friend Property Control() As DevComponents.DotNetBar.ButtonItem

        ''' <summary>
        ''' Found by key match through ComboItems.IndexOf, so two items with the same default key
        ''' both report the first one's position, and a detached item reports -1.
        ''' </summary>
        Public Overrides ReadOnly Property Index() As Integer
            Get
                Return Parent.Items.IndexOf(Me)
            End Get
        End Property

        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                DisplayText()
            End Set
        End Property

        ''' <summary>
        ''' The image lives only on the button; the setter ignores the value when no button is
        ''' attached.
        ''' </summary>
        Public Property Image() As Image
            Get
                Return Control.Image
            End Get
            Set(ByVal value As Image)
                If Not (Control Is Nothing) Then
                    Control.Image = value
                End If
            End Set
        End Property

        Public Overrides Property ExtraInfo() As String
            Get
                Return MyBase.ExtraInfo
            End Get
            Set(ByVal value As String)
                MyBase.ExtraInfo = value
                DisplayText()
            End Set
        End Property

        ''' <summary>
        ''' ShowExtraText is read only here, when Text or ExtraInfo is set. Toggling ShowExtraText
        ''' later does not redraw items already added, so set it before populating.
        ''' </summary>
        Private Sub DisplayText()
            If Not (Control Is Nothing) Then
                If Parent.ShowExtraText Then
                    ' Rich mode bolds the main text and adds ExtraInfo on a second line only when
                    ' it is non-empty. For example, Text "Red" with ExtraInfo "Warm" gives the
                    ' bold "Red", then "<br />", then "Warm".
                    Control.Text = FormatStr("<b>{0}</b>", ToHtml(MyBase.Text, "", "<br />"))
                    If MyBase.ExtraInfo <> "" Then
                        Control.Text &= "<br />" & ToHtml(MyBase.ExtraInfo, "", "<br />")
                    End If
                Else
                    Control.Text = MyBase.Text
                End If
            End If
        End Sub

        ''' <summary>
        ''' Parent and Control must be assigned before Text and ExtraInfo, because their setters
        ''' call DisplayText, which reads Parent.ShowExtraText and writes Control.Text.
        ''' </summary>
        Friend Sub New(ByVal mParent As PRComboboxButtonNew, ByVal Ctl As DevComponents.DotNetBar.ButtonItem, ByVal Source As BrareNex.Libraries.ComboItem)
            Parent = Nothing
            Parent = mParent
            Control = Ctl

            ID = Source.ID
            Code = Source.Code
            Text = Source.Text
            Tag = Source.Tag
            ExtraInfo = Source.ExtraInfo
            ' Back-link from button to wrapper; ItemClicked, SelectedIndex and Items.Item all read
            ' it through Tag.
            Control.Tag = Me
        End Sub
    End Class

    ''' <summary>
    ''' List facade over btnCombo.SubItems. It has no storage of its own, so every index is shifted
    ''' by one past the heading label.
    ''' </summary>
    Public Class ComboItems
        Private Parent As PRComboboxButtonNew

        Friend Sub New(ByVal mParent As PRComboboxButtonNew)
            Parent = mParent
        End Sub

        ''' <summary>
        ''' Returns the new ComboItemExt wrapper, not the ComboItem passed in. The shared
        ''' OptionGroup and AutoCheckOnClick make a click check this button, and CheckedChanged
        ''' feeds ItemClicked.
        ''' </summary>
        Public Function Add(ByVal Item As BrareNex.Libraries.ComboItem, Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem
            Dim btn As New DevComponents.DotNetBar.ButtonItem
            With btn
                .OptionGroup = "ComboBox"
                .AutoCheckOnClick = True
                AddHandler .CheckedChanged, AddressOf Parent.ItemClicked
            End With
            Dim itmX As New ComboItemExt(Parent, btn, Item)
            itmX.Image = Img
            Parent.btnCombo.SubItems.Add(btn)
            Return itmX
        End Function
        ''' <summary>
        ''' Convenience overload keyed by Code; HelpText becomes ExtraInfo.
        ''' </summary>
        Public Function Add(ByVal Code As String, ByVal Text As String, Optional ByVal HelpText As String = "", Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem
            Return Add(New BrareNex.Libraries.ComboItem(Code, Text) With {.ExtraInfo = (HelpText)}, Img)
        End Function
        ''' <summary>
        ''' Convenience overload keyed by ID; HelpText becomes ExtraInfo.
        ''' </summary>
        Public Function Add(ByVal ID As Integer, ByVal Text As String, Optional ByVal HelpText As String = "", Optional ByVal Img As Image = Nothing) As BrareNex.Libraries.ComboItem
            Return Add(New BrareNex.Libraries.ComboItem(ID, Text) With {.ExtraInfo = (HelpText)}, Img)
        End Function
        ''' <summary>
        ''' Items are added in array order without images.
        ''' </summary>
        Public Sub AddRange(ByVal Items As BrareNex.Libraries.ComboItem())
            For i As Integer = 0 To Items.Count - 1
                Me.Add(Items(i))
            Next
        End Sub
        ''' <summary>
        ''' Index is a list position, so Index = Count appends at the end. Unlike Add, the wrapper
        ''' is not returned.
        ''' </summary>
        Public Sub Insert(ByVal Index As Integer, ByVal Item As BrareNex.Libraries.ComboItem, Optional ByVal Img As Image = Nothing)
            Dim btn As New DevComponents.DotNetBar.ButtonItem
            With btn
                .OptionGroup = "ComboBox"
                .AutoCheckOnClick = True
                AddHandler .CheckedChanged, AddressOf Parent.ItemClicked
            End With
            Dim itmX As New ComboItemExt(Parent, btn, Item)
            itmX.Image = Img
            Parent.btnCombo.SubItems.Insert(Index + 1, btn)
        End Sub
        ''' <summary>
        ''' Default property, so Items(i) reads or sets the enabled state of entry i rather than
        ''' returning the item.
        ''' </summary>
        Default Public Property ItemEnabled(ByVal Index As Integer) As Boolean
            Get
                Return CType(Parent.btnCombo.SubItems(Index + 1), DevComponents.DotNetBar.ButtonItem).Enabled
            End Get
            Set(ByVal value As Boolean)
                CType(Parent.btnCombo.SubItems(Index + 1), DevComponents.DotNetBar.ButtonItem).Enabled = value
            End Set
        End Property
        ''' <summary>
        ''' Returns -1 when the list is empty or every entry is disabled.
        ''' </summary>
        Public ReadOnly Property FirstEnabledItem() As Integer
            Get
                For i As Integer = 0 To Count - 1
                    ' Me(i) goes through the default ItemEnabled property.
                    If Me(i) = True Then
                        Return i
                    End If
                Next
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' The getter returns the ComboItemExt from the button's Tag. The setter wraps the new
        ''' value around the existing button, so text and keys are replaced, the image stays, and
        ''' the previous wrapper is detached from the button.
        ''' </summary>
        Public Property Item(ByVal Index As Integer) As BrareNex.Libraries.ComboItem
            Get
                Return CType(Parent.btnCombo.SubItems(Index + 1).Tag, BrareNex.Libraries.ComboItem)
            End Get
            Set(ByVal value As BrareNex.Libraries.ComboItem)
                Dim itmX As New ComboItemExt(Parent, CType(Parent.btnCombo.SubItems(Index + 1), DevComponents.DotNetBar.ButtonItem), value)
            End Set
        End Property
        ''' <summary>
        ''' Assumes the heading label occupies SubItems(0); with three entries SubItems.Count is 4.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Parent.btnCombo.SubItems.Count - 1
            End Get
        End Property
        ''' <summary>
        ''' Removes only the button; SelectedItem is left untouched.
        ''' </summary>
        Public Sub RemoveAt(ByVal Index As Integer)
            Parent.btnCombo.SubItems.RemoveAt(Index + 1)
        End Sub
        ''' <summary>
        ''' Matches by default key, so the first item with an equal key is removed. An unknown item
        ''' does nothing.
        ''' </summary>
        Public Sub Remove(ByVal itmX As BrareNex.Libraries.ComboItem)
            Dim index As Integer = Me.IndexOf(itmX)
            If index >= 0 Then
                Parent.btnCombo.SubItems.RemoveAt(index + 1)
            End If
        End Sub
        ''' <summary>
        ''' The heading label is put back after clearing so that the index + 1 mapping keeps
        ''' working.
        ''' </summary>
        Public Sub Clear()
            Parent.btnCombo.SubItems.Clear()
            Parent.btnCombo.SubItems.Add(Parent.lblHeading)
        End Sub
        ''' <summary>
        ''' Linear scan that returns the first match, or -1.
        ''' </summary>
        Public Function IndexOf(ByVal ID As Integer) As Integer
            For i As Integer = 0 To Me.Count - 1
                If Item(i).ID = ID Then Return i
            Next
            Return -1
        End Function
        Public Function IndexOf(ByVal Code As String) As Integer
            For i As Integer = 0 To Me.Count - 1
                If Item(i).Code = Code Then Return i
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Equality is by GetKey in the default key mode, not by reference.
        ''' </summary>
        Public Function IndexOf(ByVal Item As BrareNex.Libraries.ComboItem) As Integer
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).GetKey(Libraries.ComboKeyModeEnum._Default) = Item.GetKey(Libraries.ComboKeyModeEnum._Default) Then Return i
            Next
            Return -1
        End Function
    End Class

    ''' <summary>
    ''' Created in the field initializer, so Items is usable before the constructor body runs.
    ''' </summary>
    Private _Items As New ComboItems(Me)
    ''' <summary>
    ''' Set while code changes button check states. The SelectedItem setter exits at once while it
    ''' is True, so the CheckedChanged events those changes raise cannot start a nested selection.
    ''' </summary>
    Private IsBusy As Boolean = False
    Private _ReadOnly As Boolean = False
    Private _ShowExtraText As Boolean = False
    Private _NullText As String = ""
    Private _NullImage As Image = Nothing
    Private _SelectedItem As ComboItemExt = Nothing

    ''' <summary>
    ''' The property assignments must follow InitializeComponent because they write to btnCombo and
    ''' lblHeading. An empty heading text also hides the label.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        NullText = ""
        NullImage = Nothing
        DropdownHeadingText = ""
    End Sub

#Region " Properties & Methods "

    ''' <summary>
    ''' Read-only mode hides every entry button and stops clicks from checking them, leaving the
    ''' heading and the current button face as they are.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(ByVal value As Boolean)
            _ReadOnly = value
            IsBusy = True
            ' Starts at 1 to skip the heading label.
            For i As Integer = 1 To btnCombo.SubItems.Count - 1
                With CType(btnCombo.SubItems(i), DevComponents.DotNetBar.ButtonItem)
                    .AutoCheckOnClick = Not _ReadOnly
                    .Visible = Not _ReadOnly
                End With
            Next
            IsBusy = False
        End Set
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <ComponentModel.Browsable(False)> _
    Public Overloads Property Text() As String
        Get
            Return btnCombo.Text
        End Get
        Set(ByVal value As String)
            btnCombo.Text = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property ShowExtraText() As Boolean
        Get
            Return _ShowExtraText
        End Get
        Set(ByVal value As Boolean)
            _ShowExtraText = value
        End Set
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property Items() As ComboItems
        Get
            Return _Items
        End Get
    End Property

    ''' <summary>
    ''' The heading label is shown only while its text is non-empty.
    ''' </summary>
    <System.ComponentModel.DefaultValue("")> _
    Public Property DropdownHeadingText() As String
        Get
            Return lblHeading.Text
        End Get
        Set(ByVal value As String)
            lblHeading.Text = value
            lblHeading.Visible = (value <> "")
        End Set
    End Property

    ''' <summary>
    ''' Applied to the button face immediately, whether or not an item is selected, and reused
    ''' whenever the selection is cleared.
    ''' </summary>
    <System.ComponentModel.DefaultValue("")> _
    Public Property NullText() As String
        Get
            Return _NullText
        End Get
        Set(ByVal value As String)
            _NullText = value
            btnCombo.Text = _NullText
        End Set
    End Property

    ''' <summary>
    ''' Like NullText, applied at once and reused when the selection is cleared.
    ''' </summary>
    Public Property NullImage() As Image
        Get
            Return _NullImage
        End Get
        Set(ByVal value As Image)
            _NullImage = value
            btnCombo.Image = _NullImage
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelectedIndex() As Integer
        Get
            If Me.SelectedItem Is Nothing Then
                Return -1
            Else
                ' Resolved by key match each time, so it reflects the item's current position
                ' after inserts or removals.
                Return Items.IndexOf(Me.SelectedItem)
            End If
        End Get
        Set(ByVal value As Integer)
            ' Any negative value clears the selection. A non-negative value reads the wrapper from
            ' the button's Tag, so it must be less than Count.
            If value < 0 Then
                Me.SelectedItem = Nothing
            Else
                Me.SelectedItem = CType(btnCombo.SubItems(value + 1).Tag, ComboItemExt)
            End If
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedItem() As ComboItemExt
        Get
            Return _SelectedItem
        End Get
        Set(ByVal value As ComboItemExt)
            ' Re-entry from programmatic check changes is ignored here.
            If IsBusy Then Exit Property

            ' Captured before _SelectedItem changes, so it is the previous index passed to
            ' handlers and compared at the end.
            Dim currV As Integer = SelectedIndex
            Dim newV As Integer = -1
            If Not value Is Nothing Then
                newV = value.Index
            End If
            ' Verify if new value is ok
            Dim e As New PRCombobox.SelectedIndexChangingArgs(currV, newV)
            ' Handlers can veto the change. On cancel the button checks are put back to match the
            ' current selection, nothing else is updated and SelectedIndexChanged is not raised.
            RaiseEvent SelectedIndexChanging(Me, e)
            If e.Cancel Then
                IsBusy = True
                For i As Integer = 0 To Items.Count - 1
                    ' Only the previously selected button stays checked; with currV = -1 every
                    ' button is unchecked.
                    CType(btnCombo.SubItems(i + 1), DevComponents.DotNetBar.ButtonItem).Checked = (i = currV)
                Next
                IsBusy = False
                Exit Property
            End If

            ' Checking the button below raises CheckedChanged, which re-enters this setter through
            ' ItemClicked with the same item. There currV already equals newV, so
            ' SelectedIndexChanging is raised again but SelectedIndexChanged is not.
            _SelectedItem = value
            If Not _SelectedItem Is Nothing Then
                btnCombo.Text = _SelectedItem.Text
                btnCombo.Image = _SelectedItem.Image
                If Not CType(btnCombo.SubItems(newV + 1), DevComponents.DotNetBar.ButtonItem).Checked Then
                    CType(btnCombo.SubItems(newV + 1), DevComponents.DotNetBar.ButtonItem).Checked = True
                End If
            Else
                ' Unchecking raises CheckedChanged too, but ItemClicked ignores unchecked buttons.
                For i As Integer = 0 To Items.Count - 1
                    CType(btnCombo.SubItems(i + 1), DevComponents.DotNetBar.ButtonItem).Checked = False
                Next
                btnCombo.Text = NullText
                btnCombo.Image = NullImage
            End If
            ' Raised only on a real index change. Selecting index 2 while 2 is already selected
            ' raises nothing; going from 2 to -1 raises it once.
            If currV <> SelectedIndex Then RaiseEvent SelectedIndexChanged(Me, New System.EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Set selection based on ComboItem ID 
    ''' </summary>
    ''' <param name="ID">ID value</param>
    ''' <param name="UnselectIfNotFound">Clear selection if item is unknown</param>
    ''' <returns>True if item was found, False if not</returns>
    Public Function SelectItem(ByVal ID As Integer, Optional ByVal UnselectIfNotFound As Boolean = False) As Boolean
        ' A found ID selects the first match through SelectedIndex, so handlers can still veto it;
        ' the return value reports only whether the ID was found.
        Dim idx As Integer = Items.IndexOf(ID)
        If idx >= 0 Then
            SelectedIndex = idx
            Return True
        Else
            If UnselectIfNotFound Then SelectedIndex = -1
            Return False
        End If
    End Function
    ''' <summary>
    ''' Set selection based on ComboItem Code 
    ''' </summary>
    ''' <param name="Code">Code value</param>
    ''' <param name="UnselectIfNotFound">Clear selection if item is unknown</param>
    ''' <returns>True if item was found, False if not</returns>
    Public Function SelectItem(ByVal Code As String, Optional ByVal UnselectIfNotFound As Boolean = False) As Boolean
        ' Same as the ID overload, but matched by Code.
        Dim idx As Integer = Items.IndexOf(Code)
        If idx >= 0 Then
            SelectedIndex = idx
            Return True
        Else
            If UnselectIfNotFound Then SelectedIndex = -1
            Return False
        End If
    End Function

    ''' <summary>
    ''' Populate combo options
    ''' </summary>
    ''' <param name="Tbl">DataTable to use as data source</param>
    ''' <param name="fldID">Column name for item ID value</param>
    ''' <param name="fldText">Column name for item text value, can be a formatting string</param>
    ''' <param name="fldTag">(Optional) Column name for item tag data</param>
    ''' <param name="ClearFirst">(Optional) If True wipe out existing entries (default)</param>
    ''' <param name="SelectFirst">(Optional) Select first item from list by default</param>
    ''' <param name="NullValue">(Optional) ComboItem to add as top entry</param>
    Public Sub Populate(ByVal Tbl As DataTable, _
                        ByVal fldID As String, ByVal fldText As String, Optional ByVal fldTag As String = "", _
                        Optional ByVal ClearFirst As Boolean = True, Optional ByVal SelectFirst As Boolean = True, Optional ByVal NullValue As BrareNex.Libraries.ComboItem = Nothing)
        ' Clearing keeps the heading label. The optional NullValue therefore lands at index 0 when
        ' ClearFirst is set, otherwise after the existing entries.
        If ClearFirst Then Items.Clear()
        ' Null value only if specified
        If Not (NullValue Is Nothing) Then Items.Add(NullValue)
        ' Fill in data
        For Each row As DataRow In Tbl.Rows
            Dim sTxt As String = ""
            ' A column name containing "[" is treated as a template for CommonMod_Data.ToString;
            ' otherwise the single column value is converted to text.
            If fldText.Contains("[") Then
                sTxt = CommonMod_Data.ToString(row, fldText, True, ",", "|:", False)
            Else
                sTxt = row(fldText).ToString
            End If

            ' Add item
            Dim itmX As New BrareNex.Libraries.ComboItem(CInt(row(fldID)), sTxt)
            ' Add tag if present
            If fldTag <> "" Then
                If fldTag.Contains("[") Then
                    ' Add tag as text
                    itmX.Tag = CommonMod_Data.ToString(row, fldTag, True, ",", "|:", False)
                Else
                    ' Add tag as value
                    itmX.Tag = row(fldTag)
                End If
            End If
            ' CInt on the ID column throws for DBNull or non-numeric values, so every row needs a
            ' convertible ID.
            Items.Add(itmX)
        Next
        ' Select first item, if data present
        If SelectFirst And Items.Count > 0 Then SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Populate combo options
    ''' </summary>
    ''' <param name="Items">ICanCreateComboItem collection to use as data source</param>
    ''' <param name="ClearFirst">If True wipe out existing entries</param>
    ''' <param name="SelectFirst">Select first item from list by default</param>
    ''' <param name="NullValue">(Optional) ComboItem to add as top entry</param>
    Public Sub Populate(ByVal Items As IEnumerable(Of BrareNex.Libraries.ICanCreateComboItem), _
                        Optional ByVal ClearFirst As Boolean = True, Optional ByVal SelectFirst As Boolean = True, Optional ByVal NullValue As BrareNex.Libraries.ComboItem = Nothing)
        ' The Items parameter hides the property of the same name, so the control's list is
        ' reached through Me.Items.
        If ClearFirst Then Me.Items.Clear()
        ' Null value only if specified
        If Not (NullValue Is Nothing) Then Me.Items.Add(NullValue)
        ' Fill in data
        For i As Integer = 0 To Items.Count - 1
            Dim sTxt As String = ""
            ' Each source object builds its own ComboItem, and its ID, Code, Text and ExtraInfo
            ' are copied by the ComboItemExt constructor.
            Dim itmX As BrareNex.Libraries.ComboItem = Items(i).ToComboItem
            Me.Items.Add(itmX)
        Next
        ' Select first item, if data present
        If SelectFirst And Items.Count > 0 Then SelectedIndex = 0
    End Sub


#End Region

    ''' <summary>
    ''' Raised only after a selection actually changes to a different index.
    ''' </summary>
    Public Delegate Sub SelectedIndexChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectedIndexChanged As SelectedIndexChangedEventHandler

    ''' <summary>
    ''' Mirrors a Syncfusion argument object by copying its indices and Cancel flag at construction.
    ''' </summary>
    Public Class SelectedIndexChangingArgs
        Public Property NewIndex() As Integer = -1
        Public Property PrevIndex() As Integer = -1
        Public Property Cancel() As Boolean = False

        Friend Sub New(ByVal Original As Syncfusion.Windows.Forms.Tools.SelectedIndexChangingArgs)
            NewIndex = Original.NewIndex
            PrevIndex = Original.PrevIndex
            Cancel = Original.Cancel
        End Sub
    End Class
    ''' <summary>
    ''' Copies the click point and Cancel flag from the Syncfusion argument object.
    ''' </summary>
    Public Class MouseClickCancelEventArgs
        Public Property MouseClickPoint() As Point
        Public Property Cancel() As Boolean = False

        Friend Sub New(ByVal e As Syncfusion.Windows.Forms.Tools.MouseClickCancelEventArgs)
            MouseClickPoint = e.MouseClickPoint
            Cancel = e.Cancel
        End Sub
    End Class

    ''' <summary>
    ''' Raised before every accepted or vetoed selection attempt; setting Cancel restores the
    ''' previous check marks.
    ''' </summary>
    Public Delegate Sub SelectedIndexChangingEventHandler(ByVal sender As Object, ByVal e As PRCombobox.SelectedIndexChangingArgs)
    Public Event SelectedIndexChanging As SelectedIndexChangingEventHandler
    ''' <summary>
    ''' Handles every entry button's CheckedChanged. Only a check selects the item, because
    ''' option-group unchecks also arrive here.
    ''' </summary>
    Friend Sub ItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        With CType(sender, DevComponents.DotNetBar.ButtonItem)
            If .Checked Then
                Me.SelectedItem = CType(.Tag, ComboItemExt)
            End If
        End With
    End Sub
End Class
