Imports BrareNex.Libraries
Imports DevComponents.DotNetBar

Public Class BasicControlsTests

    <Fact>
    Sub DialogButtonTypeSetsCaptionAndImage()
        Dim B As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.MoveUp}
        ' The button type sets both the caption, where & marks the mnemonic letter, and an image.
        Assert.Equal("Move &Up", B.DisplayedText)
        Assert.NotNull(B.DisplayedImage)
        B.ButtonType = DialogButton.ButtonTypeEnum.ExportExcel
        Assert.Equal("&Export", B.DisplayedText)
        ' Tiny mode shows no caption.
        B.ButtonMode = DialogButton.ButtonModeEnum.Tiny
        Assert.Equal("", B.DisplayedText)
        ' A new button defaults to 90 by 28.
        Assert.Equal(New Size(90, 28), New DialogButton().Size)
    End Sub

    <Fact>
    Sub PRTextboxTracksChangesAgainstLoadedValue()
        Dim T As New PRTextbox
        Dim F = Host(T)
        Dim Raised As Object = Nothing
        AddHandler T.TextChanged, Sub(s, e) Raised = s
        ' SetValue writes 42 as text and raises TextChanged with the textbox as sender, yet leaves
        ' HasChanged False, so the set value is the baseline that changes are measured against.
        T.SetValue(42)
        Assert.Equal("42", T.Text)
        Assert.False(T.HasChanged)
        Assert.Same(T, Raised)
        ' Text that differs from the set value marks the box as changed.
        T.Text = "43"
        Assert.True(T.HasChanged)
        ' DBNull shows as empty text.
        T.SetValue(DBNull.Value)
        Assert.Equal("", T.Text)
        F.Close()
    End Sub

    <Fact>
    Sub NumericTextboxCommitsTypedTextClampedAndRounded()
        Dim N As New NumericTextbox With {.MinValue = 0, .MaxValue = 100, .DecimalPlaces = 2}
        Dim Other As New TextBox
        Dim F = Host(N)
        F.Controls.Add(Other)
        ' 250 is above MaxValue, so it is clamped to 100.
        N.Value = 250
        Assert.Equal(100.0, N.Value)
        ' DoEvents lets the focus messages run before text is typed into the inner txtMain part.
        N.Focus() : Application.DoEvents()
        Part(Of Control)(N, "txtMain").Text = "12.345"
        ' Moving focus away commits the typed text: 12.345 kept to two decimal places gives 12.34.
        Other.Focus() : Application.DoEvents()
        Assert.Equal(12.34, N.Value)
        ' Text that is not a number gives 0.
        N.SetValue("abc")
        Assert.Equal(0.0, N.Value)
        F.Close()
    End Sub

    <Fact>
    Sub PRDateTimePickerHoldsNullAndDates()
        Dim P As New PRDateTimePicker With {.AllowNull = True}
        Dim F = Host(P)
        Dim Changes As Integer = 0
        AddHandler P.ValueChanged, Sub() Changes += 1
        ' Each assignment raises ValueChanged once.
        P.Value = New DateTime_Nullable(New Date(2024, 2, 29))
        Assert.Equal(New Date(2024, 2, 29), P.Value.Value)
        Assert.Equal(1, Changes)
        P.Value = DateTime_Nullable.GetNullDate
        Assert.True(P.Value.IsNull)
        F.Close()
    End Sub

    <Fact>
    Sub PRComboboxButtonNewPicksAnItem()
        Dim C As New PRComboboxButtonNew With {.NullText = "<none>", .DropdownHeadingText = "Pick one"}
        Dim F = Host(C)
        C.Items.Add(1, "One", "the first")
        C.Items.Add(2, "Two")
        Dim Changed As Integer = 0
        AddHandler C.SelectedIndexChanged, Sub() Changed += 1
        ' The user clicks the second entry of the drop-down (item 0 is the heading).
        Dim Btn = CType(C.Controls.Find("btnCombo", True)(0), ButtonX)
        ' SubItems(0) is the heading, so SubItems(2) is the second item: checking it gives index 1
        ' and ID 2, and raises SelectedIndexChanged once.
        CType(Btn.SubItems(2), ButtonItem).Checked = True
        Assert.Equal(1, C.SelectedIndex)
        Assert.Equal(2, C.SelectedItem.ID)
        Assert.Equal("Two", Btn.Text)
        Assert.Equal(1, Changed)
        ' An unknown ID returns False, and with True as the second argument the selection is
        ' cleared and NullText is shown.
        Assert.False(C.SelectItem(9, True))
        Assert.Equal(-1, C.SelectedIndex)
        Assert.Equal("<none>", Btn.Text)
        F.Close()
    End Sub

    <Fact>
    Sub PRComboboxPopulatesFromTableAndSelects()
        Dim T As New DataTable
        T.Columns.Add("ID", GetType(Integer)) : T.Columns.Add("Name", GetType(String))
        T.Rows.Add(3, "Three") : T.Rows.Add(7, "Seven")
        Dim C As New PRCombobox
        Dim F = Host(C)
        ' After populating, the first row is selected.
        C.Populate(T, "ID", "Name", "", True, True, Nothing)
        Assert.Equal(2, C.Items.Count)
        Assert.Equal(0, C.SelectedIndex)
        Assert.True(C.SelectItem(7))
        Assert.Equal("Seven", C.SelectedItem.Text)
        Assert.False(C.SelectItem(8, True))
        Assert.Equal(-1, C.SelectedIndex)
        F.Close()
    End Sub

    <Fact>
    Sub PRComboboxButtonSelectsByCode()
        Dim C As New PRComboboxButton
        Dim F = Host(C)
        C.Items.Add("NO", "Norway")
        C.Items.Add("SE", "Sweden")
        Assert.True(C.SelectItem("SE"))
        Assert.Equal("Sweden", C.SelectedItem.Text)
        ' Without the second argument, a failed lookup keeps the earlier selection, index 1.
        Assert.False(C.SelectItem("DK"))
        Assert.Equal(1, C.SelectedIndex)
        F.Close()
    End Sub

    <Fact>
    Sub PRMultiComboboxButtonTicksSeveral()
        Dim C As New PRMultiComboboxButton With {.NullText = "(all)"}
        Dim F = Host(C)
        C.Items.Add(1, "Oslo") : C.Items.Add(2, "Bergen") : C.Items.Add(3, "Tromsø")
        Dim Menu = Part(Of ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems)(C, "mnuItems")
        ' Clicking a menu item ticks that item, so these two clicks tick the first two.
        CType(Menu.Items(0), ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem).PerformClick()
        CType(Menu.Items(1), ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem).PerformClick()
        Assert.Equal({0, 1}, C.SelectedIndexes)
        ' The text joins the ticked items' texts with a comma and a space.
        Assert.Equal("Oslo, Bergen", C.Text)
        ' The argument here is an ID: ID 2 belongs to the second item, while index 2 is not
        ' ticked.
        Assert.True(C.IsItemSelected(2))
        C.SelectAll(False)
        ' With nothing ticked, the NullText is shown.
        Assert.Equal("(all)", C.Text)
        F.Close()
    End Sub

    <Fact>
    Sub OperatorSelectorOffersOperatorsForTheType()
        Dim O As New OperatorSelector
        Dim F = Host(O)
        ' A new selector starts on StartsWith.
        Assert.Equal(OperatorExt.StartsWith, O.SelectedOperator)
        Dim Seen As OperatorExt = Nothing
        AddHandler O.Changed, Sub(s, op) Seen = op
        ' Changing the type to DateTime switches to Equal and raises Changed with the new
        ' operator.
        O.DataType = SqlDbType.DateTime
        Assert.Equal(OperatorExt.Equal, Seen)
        O.SelectedOperator = OperatorExt.Between
        Assert.Equal(FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.dn_Between, O.ToOperatorEnum())
        F.Close()
    End Sub

    <Fact>
    Sub RadioListReportsTheCheckedValue()
        Dim R As New RadioList
        Dim F = Host(R)
        R.Add("Yes", 1) : R.Add("No", 0) : R.Add("Maybe", 5)
        Dim Raised As Integer = 0
        AddHandler R.SelectedIndexChanged, Sub() Raised += 1
        R(2).Checked = True
        ' ItemFor looks up by value, not position: value 0 is the second button.
        Assert.Same(R(1), R.ItemFor(0))
        Assert.Equal(5, R.SelectedIntValue)
        ' Setting value 0 checks No and unchecks Maybe, and by now the event has been raised
        ' twice, once for each selection.
        R.SelectedIntValue = 0
        Assert.Equal("0", R.SelectedStrValue)
        Assert.False(R(2).Checked)
        Assert.Equal(2, Raised)
        ' An unknown value leaves nothing checked, which reads back as -1.
        R.SelectedIntValue = 9
        Assert.Equal(-1, R.SelectedIntValue)
        F.Close()
    End Sub

    <Fact>
    Sub ErrorProviderExtCollectsMessages()
        Dim F As New Form
        Dim A As New TextBox, B As New TextBox
        F.Controls.AddRange({A, B})
        F.Show()
        Dim E As New ErrorProviderExt With {.ContainerControl = F}
        E.SetError(A, "Name is required")
        E.SetError(B, "Too long")
        Assert.Equal(2, E.Count)
        ' Messages come back in the order they were set.
        Assert.Equal({"Name is required", "Too long"}, E.GetMessages())
        ' An empty message removes that control's entry.
        E.SetError(A, "")
        Assert.Equal({"Too long"}, E.GetMessages())
        E.Clear()
        Assert.Equal(0, E.Count)
        F.Close()
    End Sub

    <Fact>
    Sub WizardResultBoxShowsTheOutcome()
        Dim W As New WizardResultBox
        Dim F = Host(W)
        W.ShowResult("All done")
        Dim Texts = AllControls(W).Select(Function(c) c.Text).ToList()
        Assert.Contains("All done", Texts)
        W.ErrorString = ""
        W.ShowResult(New InvalidOperationException("Broken"))
        ' An exception sets the result to Errors.
        Assert.Equal(WizardResultBox.WizardResultEnum.Errors, W.Result)
        ' The error text is the message, a blank line, then a line starting with Source:.
        Assert.Contains(AllControls(W), Function(c) c.Text.StartsWith("Broken" & vbCrLf & vbCrLf & "Source:"))
        F.Close()
    End Sub

End Class
