' Extends the WinForms ErrorProvider so that every control given an error also gets a colored
' highlight through Highlighter1. SetError and SetErrorAdv record each control with a non-empty
' message in a private list, and Clear, Count and GetMessages all work from that list. Messages
' can also be looked up in a resource manager by a key built from Name and the control name.
Imports BrareNex.SharedControls.CommonTypes

<System.Drawing.ToolboxBitmap("C:\Projects.NET\BrareNex.NET\SharedControls\Images\Error.bmp")> _
Public Class ErrorProviderExt
    Inherits ErrorProvider

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New()

        If container IsNot Nothing Then
            container.Add(Me)
        End If

        InitializeComponent()

        'Add any other initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Controls that currently have a non-empty error, in the order they were first set; a control
    ''' is never listed twice.
    ''' </summary>
    Private Controls As New List(Of Control)

    'Icon padding
    <System.ComponentModel.DefaultValue(4)> Public Property IconPadding As Integer = 4
    'Icon alignment
    <System.ComponentModel.DefaultValue(GetType(ErrorIconAlignment), "MiddleRight")> Public Property IconAlignment As ErrorIconAlignment = System.Windows.Forms.ErrorIconAlignment.MiddleRight
    'Name
    <System.ComponentModel.DefaultValue("")> Public Property Name As String = ""
    'Highlight color
    Public Enum HighlightColorEnum
        ''' <summary>
        ''' AsSpecified means "use the HighlightColor property" rather than a color of its own.
        ''' </summary>
        AsSpecified = -1
        None
        Red
        Blue
        Green
        Orange
    End Enum
    Private _HighlightColor As HighlightColorEnum = HighlightColorEnum.Red
    <System.ComponentModel.DefaultValue(GetType(HighlightColorEnum), "Red")> Public Property HighlightColor() As HighlightColorEnum
        Get
            ' Any value of zero or less, meaning AsSpecified or None, reads back as None, so the
            ' AsSpecified fallback can never resolve to AsSpecified again.
            If CInt(_HighlightColor) <= 0 Then
                Return HighlightColorEnum.None
            Else
                Return _HighlightColor
            End If
        End Get
        Set(ByVal value As HighlightColorEnum)
            _HighlightColor = value
        End Set
    End Property

    Public Sub Clear()
        On Error Resume Next

        ' Always works on index 0 and removes it, so the loop runs Count times and leaves the list
        ' empty.
        For I As Integer = 0 To Controls.Count - 1
            MyBase.SetError(Controls(0), "")
            Highlighter1.SetHighlightColor(Controls(0), DevComponents.DotNetBar.Validator.eHighlightColor.None)
            Controls.RemoveAt(0)
        Next
    End Sub

    Public Sub SetError(Ctrl As Control, Message As String, Optional ByVal Color As HighlightColorEnum = HighlightColorEnum.AsSpecified)
        Call SetErrorAdv(Ctrl, Message, IconAlignment, Color, IconPadding)
    End Sub

    Public Sub SetErrorAdv(ByVal Ctrl As Control, ByVal Message As String, ByVal IconAlignment As System.Windows.Forms.ErrorIconAlignment, Optional ByVal Color As HighlightColorEnum = HighlightColorEnum.AsSpecified, Optional ByVal IconPadding As Integer = -1)
        On Error Resume Next

        ' A negative padding, such as the default -1, takes the IconPadding property instead,
        ' which is 4 unless changed.
        If IconPadding < 0 Then IconPadding = Me.IconPadding
        Call SetIconAlignment(Ctrl, IconAlignment)
        Call SetIconPadding(Ctrl, IconPadding)

        If Not Controls.Contains(Ctrl) Then
            Controls.Add(Ctrl)
        End If

        MyBase.SetError(Ctrl, Message)

        ' The highlighter gets its container lazily, on the first error that is set.
        If Highlighter1.ContainerControl Is Nothing Then
            Highlighter1.ContainerControl = ContainerControl
        End If

        ' An empty message clears the highlight and stops tracking the control that was just
        ' added.
        If Message = "" Then
            Color = HighlightColorEnum.None
            If Controls.Contains(Ctrl) Then
                Controls.Remove(Ctrl)
            End If
        Else
            'Get color from the common store
            If Color = HighlightColorEnum.AsSpecified Then Color = HighlightColor
        End If

        Highlighter1.SetHighlightColor(Ctrl, Color)
        Highlighter1.UpdateHighlights()
    End Sub

    Public Sub SetError(Ctrl As Control, ByVal resources As System.ComponentModel.ComponentResourceManager, DefaultMessage As String, Optional ByVal errIndex As Integer = -1)
        'Get message ID
        Dim Id As String = Name & "!" & Ctrl.Name
        If errIndex >= 0 Then
            Id = Id & errIndex.ToString.Trim()
        End If
        Dim Message As String = GetString(resources, Id, "")
        ' A missing or empty resource entry falls back to DefaultMessage.
        If Message = "" Then
            Message = DefaultMessage
        End If

        Call SetError(Ctrl, Message)
    End Sub

    ''' <summary>
    ''' Error count
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Count = Controls.Count
        End Get
    End Property

    Public Function GetMessages() As IEnumerable(Of String)
        Dim Msg As New List(Of String)
        ' Gives one message per tracked control, in the list's order.
        For I As Integer = 0 To Controls.Count - 1
            Msg.Add(GetError(Controls(I)))
        Next

        Return Msg
    End Function

End Class
