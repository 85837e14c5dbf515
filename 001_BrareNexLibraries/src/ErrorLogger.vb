''' <summary>
''' Appends tab-separated entries to a text file, and clears the file once it grows past MaxLogSize
''' kilobytes. CurrentSize caches the running length across Write calls, and zero means it must be
''' re-read from the file.
''' </summary>
Public Class ErrorLogger
    Public Property Filename As String = ""
    Public Property SuppressErrorBoxes As Boolean = False
    ''' <summary>
    ''' Zero disables the size check.
    ''' </summary>
    Public Property MaxLogSize As Integer = 0 'in kb
    Private CurrentSize As Integer = 0
    Public Sub New()

    End Sub
    Public Sub New(FN As String, Optional SuppressErrors As Boolean = False)
        Filename = FN
        SuppressErrorBoxes = SuppressErrors
    End Sub
    Public Sub Write(Entry As EventLogEntryType, SectionName As String, Title As String, Message As String)
        If Filename.Trim = "" Then Exit Sub
        Try
            If CurrentSize = 0 Then
                If IO.File.Exists(Filename) Then
                    Dim FI As New IO.FileInfo(Filename)
                    ' The file length is capped at Integer.MaxValue before conversion.
                    CurrentSize = CInt(Math.Min(FI.Length, Integer.MaxValue))
                End If
            End If

            ' CLng keeps the multiplication from overflowing. For example, MaxLogSize 100 clears
            ' the file once the size exceeds 102400.
            If MaxLogSize > 0 AndAlso CurrentSize > CLng(MaxLogSize) * 1024 Then
                IO.File.WriteAllText(Filename, "")
                CurrentSize = 0
            End If
            Dim s As String = Entry.ToString & vbTab & Now.ToString & vbTab & SectionName & vbTab & Title & vbTab & Message & vbNewLine
            ' A header row is added when the file is new, empty or just cleared.
            If CurrentSize = 0 Then
                s = FormatStr("Type{0}Timestamp{0}Section{0}Title{0}Message{1}", vbTab, vbNewLine) & s
            End If
            CurrentSize += s.Length
            IO.File.AppendAllText(Filename, s)
        Catch ex As Exception
            ' Failures never propagate. They only show a message box, unless boxes are suppressed.
            If Not SuppressErrorBoxes Then MsgBox(ex.Message, MsgBoxStyle.Critical, "Error writing log")

        End Try
    End Sub
End Class
