''' <summary>
''' Displays a saved error record: the constructor loads the file into a DataTable, fills text boxes
''' from its first row, and shows the inner-error controls only when an inner message exists.
''' </summary>
Public Class ErrorViewer

    Sub New(ByVal FN As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim dt As DataTable = ErrorBox.ErrorInfo.LoadFromFile(FN)

        ' Only row 0 is read, so the table needs at least one row with each named column.
        txtTitle.Text = dt.Rows(0)("Title").ToString
        txtApplication.Text = dt.Rows(0)("ApplicationName").ToString
        txtErrorMessage.Text = dt.Rows(0)("Message").ToString

        txtStackTrace.Text = dt.Rows(0)("Source").ToString + vbCrLf + dt.Rows(0)("StackTrace").ToString

        ' A null screenshot leaves the picture box empty.
        If Not IsDBNull(dt.Rows(0)("ScreenPrint")) Then
            picScreenPrint.Image = BrareNex.Libraries.Compression.Extract(dt.Rows(0)("ScreenPrint"))
        End If

        Dim bInner As Boolean = Not IsDBNull(dt.Rows(0)("Inner.Message"))

        If bInner Then
            txtInnerError.Text = dt.Rows(0)("Inner.Message").ToString
            txtInnerStack.Text = dt.Rows(0)("Inner.Source").ToString + vbCrLf + dt.Rows(0)("Inner.StackTrace").ToString
        End If

        lblInnerError.Visible = bInner
        lblInnerStack.Visible = bInner
        txtInnerError.Visible = bInner
        txtInnerStack.Visible = bInner

    End Sub
End Class
