''' <summary>
''' Lets the user cut the first line of a fixed-width text file into columns: a click on the line
''' sets or clears a break before that character, and the breaks can be typed as positions too.
''' </summary>
Public Class FixedTextColumns
    Inherits Form

    Friend WithEvents txtLine As New TextBox With {.ReadOnly = True, .Font = New Font(FontFamily.GenericMonospace, 9), .Dock = DockStyle.Top, .WordWrap = False}
    Friend WithEvents txtBreaks As New TextBox With {.Dock = DockStyle.Top}
    Friend chkHeadings As New CheckBox With {.Text = "The first line holds the column names", .Dock = DockStyle.Top, .AutoSize = True}
    Friend WithEvents btnOk As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.Ok}
    Friend WithEvents btnCancel As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.Cancel}
    Private ReadOnly Line As String

    Public Sub New(ByVal FirstLine As String)
        Line = If(FirstLine, "")
        Text = "Fixed Width Columns"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(560, 130)
        txtLine.Text = Line
        Dim lblBreaks As New Label With {.Text = "Column breaks (character positions, comma separated); click the line to add or remove one:", .Dock = DockStyle.Top, .AutoSize = True}
        Dim panButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        panButtons.Controls.AddRange({btnCancel, btnOk})
        Controls.AddRange({panButtons, chkHeadings, txtBreaks, lblBreaks, txtLine})
        AcceptButton = btnOk
        CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' The break positions typed or clicked, in order, each inside the line.
    ''' </summary>
    Public Function GetBreaks() As List(Of Integer)
        Dim Rtn As New List(Of Integer)
        For Each Part In txtBreaks.Text.Split({","c, " "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim Pos As Integer
            If Integer.TryParse(Part, Pos) AndAlso Pos > 0 AndAlso Pos < Line.Length AndAlso Not Rtn.Contains(Pos) Then Rtn.Add(Pos)
        Next
        Rtn.Sort()
        Return Rtn
    End Function

    ''' <summary>
    ''' The line cut at the breaks: one piece per column, each as wide as its column.
    ''' </summary>
    Public Function GetColumns() As List(Of String)
        Dim Rtn As New List(Of String)
        Dim Start As Integer = 0
        For Each Pos In GetBreaks()
            Rtn.Add(Line.Substring(Start, Pos - Start))
            Start = Pos
        Next
        If Start < Line.Length Then Rtn.Add(Line.Substring(Start))
        Return Rtn
    End Function

    Private Sub txtLine_Click(sender As Object, e As EventArgs) Handles txtLine.Click
        Dim Pos As Integer = txtLine.SelectionStart
        If Pos <= 0 OrElse Pos >= Line.Length Then Return
        Dim Breaks = GetBreaks()
        If Breaks.Contains(Pos) Then Breaks.Remove(Pos) Else Breaks.Add(Pos)
        Breaks.Sort()
        txtBreaks.Text = String.Join(",", Breaks)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

End Class
