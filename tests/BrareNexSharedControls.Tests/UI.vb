''' <summary>
''' Drives the library's modal dialogs the way a user would: a WinForms timer finds the form that
''' opened and hands it to the test, which presses its buttons.
''' </summary>
Module UI

    ''' <summary>
    ''' Runs Open, which shows modal forms one after another; each Drive in turn gets the next form
    ''' once it is visible. A form left open for 10 seconds is closed so the test fails instead of
    ''' hanging.
    ''' </summary>
    Sub WithModal(ByVal Open As Action, ByVal ParamArray Drives() As Action(Of Form))
        Dim Before = Application.OpenForms.Cast(Of Form)().ToList()
        Dim Handled As New List(Of Form)
        Dim Err As Exception = Nothing
        Dim Ticks As Integer = 0
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick,
            Sub()
                Dim F = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) Not Before.Contains(x) AndAlso x.Visible)
                If F Is Nothing Then Return
                If Handled.Contains(F) OrElse Handled.Count = Drives.Length Then
                    Ticks += 1
                    If Ticks > 100 Then
                        Ticks = 0 : F.Close() : Err = If(Err, New TimeoutException(F.Text & " was not closed"))
                    End If
                    Return
                End If
                Ticks = 0
                Handled.Add(F)
                Try
                    Drives(Handled.Count - 1)(F)
                Catch ex As Exception
                    Err = If(Err, ex)
                    F.Close()
                End Try
            End Sub
        T.Start()
        Try
            Open()
        Finally
            T.Stop()
            T.Dispose()
        End Try
        If Err IsNot Nothing Then Throw New Exception("Driving the dialog failed", Err)
    End Sub

    ''' <summary>
    ''' Runs Work, which should open no dialog; one that opens (an error box) is closed and its
    ''' text fails the test.
    ''' </summary>
    Sub NoDialog(ByVal Work As Action)
        WithModal(Work, Sub(F) Throw New Exception("Unexpected dialog: " & DialogText(F)))
    End Sub

    ''' <summary>
    ''' What a dialog says: its caption, its controls' texts, and the text a message box paints.
    ''' </summary>
    Function DialogText(ByVal F As Form) As String
        Dim Painted = F.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return F.Text & " " & If(Painted Is Nothing, "", CStr(Painted.GetValue(F))) & " " & String.Join(" ", AllControls(F).Select(Function(c) c.Text))
    End Function

    ''' <summary>
    ''' Every control under Root, depth first.
    ''' </summary>
    Function AllControls(ByVal Root As Control) As IEnumerable(Of Control)
        Dim Rtn As New List(Of Control)
        For Each C As Control In Root.Controls
            Rtn.Add(C)
            Rtn.AddRange(AllControls(C))
        Next
        Return Rtn
    End Function

    ''' <summary>
    ''' Presses the button under Root that reads Text, else the first whose text contains it.
    ''' </summary>
    Sub Press(ByVal Root As Control, ByVal Text As String)
        Dim Buttons = AllControls(Root).OfType(Of Button)().ToList()
        Dim B = If(Buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = Text), Buttons.First(Function(x) x.Text.Contains(Text)))
        B.PerformClick()
    End Sub

    ''' <summary>
    ''' Shows Ctl on a form of its own, lets it lay out, and returns the form.
    ''' </summary>
    Function Host(ByVal Ctl As Control, Optional ByVal Width As Integer = 600, Optional ByVal Height As Integer = 400) As Form
        Dim F As New Form With {.Width = Width, .Height = Height}
        Ctl.Dock = DockStyle.Fill
        F.Controls.Add(Ctl)
        F.Show()
        Application.DoEvents()
        Return F
    End Function

    ''' <summary>
    ''' Clicks the tool strip entry that shows a toolbar item of the library's bars.
    ''' </summary>
    Sub ClickItem(ByVal Root As Control, ByVal Item As Object)
        Dim All As New List(Of ToolStripItem)
        For Each S In AllControls(Root).OfType(Of ToolStrip)()
            Dim Walk As Action(Of ToolStripItemCollection) = Nothing
            Walk = Sub(Items)
                       For Each I As ToolStripItem In Items
                           All.Add(I)
                           If TypeOf I Is ToolStripDropDownItem Then Walk(CType(I, ToolStripDropDownItem).DropDownItems)
                       Next
                   End Sub
            Walk(S.Items)
        Next
        Dim Shown = All.FirstOrDefault(Function(i) i.Tag Is Item)
        If Shown IsNot Nothing Then
            Shown.PerformClick()
        Else
            ' An entry of a button's drop-down, shown only while it is open: clicked as the menu would.
            Item.GetType().GetMethod("PerformClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Item, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The text of cell Address of the first sheet of a workbook file.
    ''' </summary>
    Function ReadCell(ByVal FN As String, ByVal Address As String, Optional ByVal Sheet As Integer = 0) As String
        Using Eng As New Syncfusion.XlsIO.ExcelEngine
            Dim Wb = Eng.Excel.Workbooks.Open(FN, Syncfusion.XlsIO.ExcelParseOptions.Default)
            Return Wb.Worksheets(Sheet).Range(Address).Text
        End Using
    End Function

    ''' <summary>
    ''' A child control or component of a form or user control by its designer name.
    ''' </summary>
    Function Part(Of T)(ByVal Owner As Object, ByVal Name As String) As T
        Dim Flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim P = Owner.GetType().GetProperty(Name, Flags)
        Return CType(If(P IsNot Nothing, P.GetValue(Owner), Owner.GetType().GetField(Name, Flags).GetValue(Owner)), T)
    End Function

    Function TempFile(ByVal Name As String) As String
        Dim Dir = Path.Combine(Path.GetTempPath(), "SharedControlsTests")
        Directory.CreateDirectory(Dir)
        Return Path.Combine(Dir, Name)
    End Function

End Module
