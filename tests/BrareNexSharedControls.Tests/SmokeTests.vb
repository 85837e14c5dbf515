''' <summary>
''' Every control and form of the library opens: its designer code, resources and vendor parts load.
''' </summary>
Public Class SmokeTests
    <Fact>
    Sub EveryFormOpens()
        Dim errs As New List(Of String)
        ' Each entry is a factory, so a constructor that throws is caught inside the loop and
        ' recorded instead of stopping the remaining controls.
        Dim makers As New List(Of Func(Of Control)) From {
            Function() New DialogButton, Function() New PRTextbox, Function() New PRComboboxButtonNew, Function() New PRCombobox,
            Function() New PRComboboxExt, Function() New PRComboboxButton, Function() New PRMultiComboboxButton, Function() New PRDateTimePicker,
            Function() New NumericTextbox, Function() New PRTextboxExt, Function() New EllipsButton, Function() New OperatorSelector,
            Function() New RadioList, Function() New ImageSelector, Function() New DocumentUploader, Function() New AttachmentBrowser,
            Function() New HtmlEditor, Function() New HtmlTextbox, Function() New ListViews.PRListView, Function() New ListManager,
            Function() New FilterEngines.FilterEngine, Function() New FilterEngines.PRFilterEngine, Function() New dbConnectionBuilder,
            Function() New ScheduleControl, Function() New Reporting.ExcelReportControl, Function() New WizardResultBox,
            Function() New BannerForEditorNew, Function() New Form1, Function() New TextEditors.Html_Hyperlink,
            Function() New BrareNex.SharedControls.LinkLabel}
        For Each m In makers
            Try
                Dim c = m()
                If TypeOf c Is Form Then
                    ' DoEvents lets Load and the first paint run, so errors there surface before
                    ' Close.
                    CType(c, Form).Show() : Application.DoEvents() : CType(c, Form).Close()
                Else
                    ' Host docks the control onto a new form, shows it and lets it lay out; only
                    ' that host form is closed.
                    Dim f = Host(c) : f.Close()
                End If
            Catch ex As Exception
                ' The full exception text is kept so all failures are reported together.
                errs.Add(ex.ToString())
            End Try
        Next
        ' Comparing the joined messages with the empty string makes a failure print every
        ' collected error, separated by dashed lines.
        Assert.Equal("", String.Join(vbLf & "-----" & vbLf, errs))
    End Sub
End Class
