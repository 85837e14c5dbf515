Imports BrareNex.Libraries

Public Class DocumentTests

    ''' <summary> The status lookup that AttachmentBrowser.Init takes. </summary>
    Private Shared Function Statuses() As DataTable
        Dim T As New DataTable
        T.Columns.Add("ID", GetType(Integer)) : T.Columns.Add("Description", GetType(String))
        T.Rows.Add(1, "Active")
        Return T
    End Function

    ''' <summary>
    ''' Types a path into Mono's file dialog and presses its button (Open or Save).
    ''' </summary>
    Private Shared Sub PickFile(ByVal Dlg As Form, ByVal FN As String, ByVal Button As String)
        ' In Mono's file dialog the file-name box is the first ComboBox with DropDown style. Its
        ' text is set to the full path before the button is pressed.
        AllControls(Dlg).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FN
        Press(Dlg, Button)
    End Sub

    <Fact>
    Sub ImageSelectorBrowsesExportsAndDeletes()
        Dim Src = TempFile("pick.png")
        ' A 7 by 5 bitmap gives a size that identifies the browsed image in the assert below.
        Using B As New Bitmap(7, 5) : B.Save(Src, Imaging.ImageFormat.Png) : End Using
        Dim S As New ImageSelector With {.ItemName = "Logo"}
        Dim F = Host(S)
        Dim Methods As New List(Of ImageSelector.ImageChangeMethodEnum)
        ' Each change event adds its method. Browse and delete add "Browsed" and "Deleted", and
        ' the export in between adds nothing.
        AddHandler S.SelectedImageChanged, Sub(o, e) Methods.Add(e.Method)
        WithModal(Sub() ClickItem(S, Part(Of Object)(S, "biBrowse")), Sub(D) PickFile(D, Src, "Open"))
        Assert.Equal(New Size(7, 5), S.SelectedImage.Size)
        Assert.True(S.HasChanged)
        Dim Out = TempFile("logo.jpg")
        ' Deleting first means the JPEG check reads a file written by this run.
        If IO.File.Exists(Out) Then IO.File.Delete(Out)
        WithModal(Sub() ClickItem(S, Part(Of Object)(S, "biExport")), Sub(D) PickFile(D, Out, "Save"))
        Using Saved = Image.FromFile(Out)
            ' The export is JPEG although the source was PNG, matching the .jpg name given.
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, Saved.RawFormat.Guid)
        End Using
        ClickItem(S, Part(Of Object)(S, "biDelete"))
        Assert.Null(S.SelectedImage)
        Assert.Equal("Browsed,Deleted", String.Join(",", Methods))
        F.Close()
    End Sub

    <Fact>
    Sub DocumentUploaderLoadsAndSavesADocument()
        Dim Src = TempFile("notes.txt")
        IO.File.WriteAllText(Src, "meeting notes")
        Dim U As New DocumentUploader
        Dim F = Host(U)
        ' A document object is set first, and loading fills it in. Filename keeps only
        ' "notes.txt", not the full temporary path.
        U.Document = New DocumentBase With {.DocumentName = "Notes"}
        WithModal(Sub() ClickItem(U, Part(Of Object)(U, "biLoadFromFile")), Sub(D) PickFile(D, Src, "Open"))
        Assert.Equal("notes.txt", U.Document.Filename)
        Assert.True(U.Document.HasContentChanged)
        Dim Out = TempFile("copy.txt")
        If IO.File.Exists(Out) Then IO.File.Delete(Out)
        ' The user saves it, then declines to open it.
        WithModal(Sub() ClickItem(U, Part(Of Object)(U, "biExport")),
                  Sub(D) PickFile(D, Out, "Save"),
                  Sub(Ask) Press(Ask, "No"))
        Assert.Equal("meeting notes", IO.File.ReadAllText(Out))
        ClickItem(U, Part(Of Object)(U, "biDelete"))
        ' Delete clears the document's content and leaves Filename as an empty string.
        Assert.Equal("", U.Document.Filename)
        F.Close()
    End Sub

    <Fact>
    Sub AttachmentBrowserAddsALoadedDocument()
        Dim Types As New DataTable
        ' The type lookup maps extensions to type IDs. "txt" maps to 4, which the saved document
        ' reports as DocumentTypeID 4S.
        Types.Columns.Add("TypeID", GetType(Integer)) : Types.Columns.Add("TypeName", GetType(String)) : Types.Columns.Add("Ext", GetType(String))
        Types.Rows.Add(0, "Other", "") : Types.Rows.Add(4, "Text file", "txt")
        Dim Stored As New DataTable
        Stored.Columns.Add("DocumentID", GetType(Integer)) : Stored.Columns.Add("DocumentName", GetType(String)) : Stored.Columns.Add("Filename", GetType(String))
        Stored.Columns.Add("FileType", GetType(String)) : Stored.Columns.Add("FileSize", GetType(Integer))
        Stored.Columns.Add("dtmUpdated", GetType(Date)) : Stored.Columns.Add("StatusID", GetType(Integer))

        Dim A As New AttachmentBrowser
        Dim F = Host(A, 700, 500)
        A.Init(Statuses())
        A.InitLookup_Type(Types, "TypeID", "TypeName", "Ext")
        Dim Saved As DocumentBase = Nothing
        ' OnSave passes its arguments ByRef. The handler records the document, adds row 31 to
        ' Stored and hands that row back through e.DataRow. The list then shows one item.
        AddHandler A.OnSave, Sub(s As AttachmentBrowser, ByRef e As AttachmentBrowser.AttachmentBrowserSaveEventArgs)
                                 Saved = s.SelectedDocument
                                 e.DataRow = Stored.Rows.Add(31, Saved.DocumentName, Saved.Filename, Saved.FileType, Saved.FileSize, Now, 1)
                             End Sub
        ' Populate receives the still-empty table, so the list starts with no items.
        A.Populate(Stored)
        Dim Src = TempFile("minutes.txt")
        IO.File.WriteAllText(Src, "minutes of the meeting")
        WithModal(Sub() Part(Of ToolStripItem)(A, "tsbLoadFrom").PerformClick(), Sub(D) PickFile(D, Src, "Open"))
        Part(Of Control)(A, "txtDocumentName").Text = "Minutes"
        ' With a file loaded and a name typed, OK saves without raising any dialog.
        NoDialog(Sub() Part(Of ToolStripItem)(A, "tsbOk").PerformClick())
        Assert.Equal("Minutes", Saved.DocumentName)
        Assert.Equal(4S, Saved.DocumentTypeID)
        Assert.Equal("txt", Saved.FileType)
        Assert.Equal(1, Part(Of ListViews.PRListView)(A, "lvwData").Items.Count)
        ' Saving a new document with no file is refused with the reasons listed.
        A.CreateNew()
        Dim Said As String = ""
        WithModal(Sub() Part(Of ToolStripItem)(A, "tsbOk").PerformClick(), Sub(M)
                                                                              Said = DialogText(M)
                                                                              Press(M, "OK")
                                                                          End Sub)
        Assert.Contains("- No document / file has been loaded.", Said)
        Assert.Contains("- You must specify a name for the document", Said)
        F.Close()
    End Sub

    <Fact>
    Sub AttachmentBrowserShowsAndKeepsAListedDocumentsDetails()
        Dim Stored As New DataTable
        For Each C In {"DocumentID", "DocumentName", "Filename", "FileType", "FileSize", "dtmUpdated", "StatusID", "Notes"}
            ' dtmUpdated is typed Date; names ending in "ID" and FileSize are Integer; all others
            ' are String. For example, StatusID is Integer and Notes is String.
            Stored.Columns.Add(C, If(C = "dtmUpdated", GetType(Date), If(C.EndsWith("ID") OrElse C = "FileSize", GetType(Integer), GetType(String))))
        Next
        Stored.Rows.Add(12, "Budget", "budget.txt", "txt", 2048, Now, 1, "Second draft")

        Dim A As New AttachmentBrowser
        Dim F = Host(A, 700, 500)
        ' m_fldDesc names the column shown in txtDescription. Populate selects the first row, so
        ' its Notes and FileType appear without a click.
        A.Init(Statuses(), m_fldDesc:="Notes")
        A.Populate(Stored)
        Assert.Equal("Second draft", Part(Of Control)(A, "txtDescription").Text)
        Assert.Equal("txt", A.SelectedDocument.FileType)
        F.Close()
    End Sub

    <Fact>
    Sub HtmlEditorsTurnPlainTextIntoHtml()
        Dim E As New HtmlEditor
        Dim F = Host(E)
        ' Plain text is escaped and "<" becomes &lt;. CRLF becomes <br />, and the result is
        ' wrapped in the default font style seen in OuterHtml.
        E.Text = "a < b" & vbCrLf & "c"
        Assert.Contains("a &lt; b<br />c", E.OuterHtml)
        Assert.Contains("FONT-FAMILY: arial; FONT-SIZE: 10pt", E.OuterHtml)
        ' Text that already holds markup is kept as given.
        E.Text = "<p>Hello</p>"
        Assert.Equal("<p>Hello</p>", E.InnerHtml)
        ' Turning editing off also hides the toolbars.
        E.AllowEditing = False
        Assert.False(E.ShowToolbars)
        F.Close()

        Dim T As New HtmlTextbox
        F = Host(T)
        T.Text = "x & y"
        ' The textbox escapes "&" in plain text, and the Text getter returns the escaped HTML.
        Assert.Contains("x &amp; y", T.Text)
        T.Text = "<html><body><b>bold</b></body></html>"
        Assert.Contains("<b>bold</b>", T.InnerHtml)
        F.Close()
    End Sub

End Class
