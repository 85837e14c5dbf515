' Reports an exception to the user. If ErrorLogging is configured, the error is written there
' first, and its suppress flag can skip the dialog entirely. Otherwise a task dialog shows the
' message and the first inner message, with one command that saves the error details to a file.
' ErrorInfo carries the exception, title, parent form and a screen capture taken when it is built.
' Its save handler writes a one-row XML table, and LoadFromFile reads that table back using the
' same column layout.
Imports BrareNex.Libraries
Public Class ErrorBox


    Public Shared Function Show(ByVal Info As ErrorInfo) As DialogResult
        If AppCommon.ErrorLogging IsNot Nothing Then
            AppCommon.ErrorLogging.Write(System.Diagnostics.EventLogEntryType.Error, "Application", Info.Title, Info.Exception.Message)
            ' When boxes are suppressed, the error has already been logged, and OK is returned
            ' without showing anything.
            If AppCommon.ErrorLogging.SuppressErrorBoxes Then Return DialogResult.OK
        End If
        ' The dialog caption joins the application title with its four-part version.
        Dim Task As New DevComponents.DotNetBar.TaskDialogInfo(My.Application.Info.Title & " v" & My.Application.Info.Version.ToString(4) & " - Error", CType(7, DevComponents.DotNetBar.eTaskDialogIcon), Info.Title, "<font color=""black"">The following error has occurred:</font><br />" & Info.Exception.Message, DevComponents.DotNetBar.eTaskDialogButton.Close)
        Task.TopMost = True
        If Info.Exception.InnerException IsNot Nothing Then
            ' Only one level of inner exception is added to the text.
            Task.Text &= "<br /><br /><font color=""black"">Secondary error description:</font><br />" & Info.Exception.InnerException.Message
        End If
        Task.Text &= "<br /><br /> "
        Dim Cmd As New DevComponents.DotNetBar.Command
        Cmd.Image = Images.Apply_32()
        Cmd.Name = "btnSaveError"
        Cmd.Text = "<font size=""+2"">Save error information to file</font><br /><font color=""gray"">This will save the error, screen print and additional info<br />to a file that can be sent to us for further investigation</font>"
        ' The handler is bound to this ErrorInfo instance, so the save command writes this
        ' exception and its capture.
        AddHandler Cmd.Executed, AddressOf Info.Button_Execute
        Task.Buttons = New DevComponents.DotNetBar.Command() {Cmd}

        If Info.ParentForm IsNot Nothing Then
            DevComponents.DotNetBar.TaskDialog.Show(Info.ParentForm, Task)
        Else
            DevComponents.DotNetBar.TaskDialog.Show(Task)
        End If
        ' OK is returned whatever the user does in the dialog.
        Return DialogResult.OK

    End Function
    ''' <summary>
    ''' Convenience overload with no data table or tag; the screen capture is still taken by the
    ''' ErrorInfo constructor.
    ''' </summary>
    Public Shared Function Show(ByVal ex As Exception, Optional ByVal mTitle As String = "", Optional ByVal ParentForm As Form = Nothing) As DialogResult
        Dim Info As New ErrorInfo(ex, mTitle, Nothing, Nothing, ParentForm)
        Return Show(Info)
    End Function

    Public Class ErrorInfo

#Region "Property definitions"

        Public Property Exception As Exception
        Public Property Title As String = ""
        Public Property Tbl As DataTable = Nothing
        Public Property Tag As Object = Nothing
        Public Property ApplicationName As String = "HR Manage"
        Public Property ScreenPrint As Image = Nothing
        Public Property ParentForm As Form = Nothing

#End Region

        ''' <summary>
        ''' The capture is taken here rather than on save, so it shows the screen as it was when the
        ''' error was reported.
        ''' </summary>
        Sub New(ByVal ex As Exception, Optional ByVal mTitle As String = "", Optional ByVal DataTable As DataTable = Nothing, Optional ByVal Tag As Object = Nothing, Optional ByVal Frm As Form = Nothing)
            Exception = ex
            Title = mTitle
            Tbl = DataTable
            Me.Tag = Tag
            Me.ParentForm = Frm
            ' With a form, only that form is captured; without one, SetScreenPrint clears the
            ' image and the next line captures the whole screen instead.
            SetScreenPrint(Frm)
            If Frm Is Nothing Then ScreenPrint = BrareNex.Common.Helpers.Imaging.CaptureScreen()
        End Sub

        Sub SetScreenPrint(ByVal Form As Form)
            If Form Is Nothing Then ScreenPrint = Nothing Else Me.ScreenPrint = CommonTypes.CaptureToImage(Form)
        End Sub

        ''' <summary>
        ''' Writes the file only when the user confirms the save dialog; cancelling does nothing.
        ''' </summary>
        Friend Sub Button_Execute(ByVal sender As Object, ByVal e As EventArgs)
            Dim SaveFile As New SaveFileDialog
            SaveFile.Filter = "HR Manage Error Information|*.ErrInfo"
            SaveFile.Title = "Save Error Information..."
            If SaveFile.ShowDialog() = DialogResult.OK Then SaveToFile(SaveFile.FileName)

        End Sub
        ''' <summary>
        ''' Save and load both build the table from this one method, so the column names and types
        ''' always match.
        ''' </summary>
        Private Shared Function GenerateDataTable() As DataTable
            Dim Rtn As New DataTable("HR Manage Error Information")
            Rtn.Columns.Add("ApplicationName", GetType(String))
            Rtn.Columns.Add("Title", GetType(String))
            Rtn.Columns.Add("Message", GetType(String))
            Rtn.Columns.Add("StackTrace", GetType(String))
            Rtn.Columns.Add("Source", GetType(String))
            Rtn.Columns.Add("ScreenPrint", GetType(Byte()))
            Rtn.Columns.Add("Inner.Message", GetType(String))
            Rtn.Columns.Add("Inner.StackTrace", GetType(String))
            Rtn.Columns.Add("Inner.Source", GetType(String))
            Return Rtn
        End Function

        Sub SaveToFile(ByVal FN As String)
            Dim Rtn = GenerateDataTable()
            Dim Row = Rtn.NewRow
            Row("ApplicationName") = ApplicationName
            Row("Title") = Title
            Row("Message") = Exception.Message
            Row("StackTrace") = Exception.StackTrace
            Row("Source") = Exception.Source
            ' Without a capture the column stays DBNull; the image is stored as compressed bytes.
            If ScreenPrint IsNot Nothing Then Row("ScreenPrint") = Compression.Compress(ScreenPrint, 1)
            ' The inner-exception columns stay DBNull when there is no inner exception.
            If Exception.InnerException IsNot Nothing Then
                Row("Inner.Message") = Exception.InnerException.Message
                Row("Inner.StackTrace") = Exception.InnerException.StackTrace
                Row("Inner.Source") = Exception.InnerException.Source
            End If
            Rtn.Rows.Add(Row)
            ' The XML is written without a schema, so LoadFromFile must build the typed columns
            ' before reading it, which lets the byte column be restored.
            Rtn.WriteXml(FN)
        End Sub
        Public Shared Function LoadFromFile(ByVal FN As String) As DataTable
            Dim Rtn = GenerateDataTable()
            Rtn.ReadXml(FN)
            Return Rtn
        End Function
    End Class

  


End Class
