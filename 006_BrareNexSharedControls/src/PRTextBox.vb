' A text field built as a user control around an inner text box, txtMain, so it can carry extra
' state for data binding. Nearly every property reads and writes txtMain directly, so there is no
' second copy of text or settings to keep in step. Events from txtMain are raised again with this
' control as the sender. SetValue loads a value and records it as OriginalText so HasChanged can
' report edits, and a SizeChanged handler keeps the outer size equal to txtMain's size.
Imports System.ComponentModel

<System.Drawing.ToolboxBitmap("C:\Projects.NET\BrareNex.NET\Images\Control_TextBox.bmp")> _
Partial Public Class PRTextbox
    Inherits System.Windows.Forms.UserControl


    Implements ISupportInitialize

    ''' <summary>
    ''' Guards PRTextbox_SizeChanged against re-entering itself while it assigns Me.Size.
    ''' </summary>
    Private IsBusy As Boolean = False


    ''' <summary>
    ''' Each event below is raised only from the matching txtMain handler further down, with Me as
    ''' sender, so subscribers never see the inner box.
    ''' </summary>
    Public Event TextChanged As EventHandler
    Public Event DoubleClick As EventHandler
    Public Shadows Event KeyPress As KeyPressEventHandler
    Public Event KeyDown As KeyEventHandler
    Public Event KeyUp As KeyEventHandler
    Public Shadows Event MouseDoubleClick As MouseEventHandler
    Public Shadows Event MouseDown As MouseEventHandler
    Public Shadows Event MouseUp As MouseEventHandler
    Public Shadows Event MouseMove As MouseEventHandler

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.BackColor = SystemColors.Window

    End Sub

    <System.ComponentModel.DefaultValue(False)> _
    Public Property AcceptsReturn() As Boolean
        Get
            Return txtMain.AcceptsReturn

        End Get
        Set(ByVal value As Boolean)
            txtMain.AcceptsReturn = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
Public Property AcceptsTab() As Boolean
        Get
            Return txtMain.AcceptsTab

        End Get
        Set(ByVal value As Boolean)
            txtMain.AcceptsTab = value

        End Set
    End Property


    ''' <summary>
    ''' The Browsable and serialization attributes make the overridden Text appear in the designer
    ''' and be saved, and the value itself is stored only in txtMain.
    ''' </summary>
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return txtMain.Text
        End Get
        Set(ByVal value As String)
            txtMain.Text = value

        End Set
    End Property

    ''' <summary>
    ''' The baseline that HasChanged compares against. SetValue writes it, and callers can reset it
    ''' after saving to mark the current text as unchanged.
    ''' </summary>
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property OriginalText() As String = ""

    Public ReadOnly Property HasChanged() As Boolean
        Get
            ' This is an ordinary string comparison with no memory of past edits. After
            ' SetValue("abc"), typing "abcd" gives True, and deleting back to "abc" gives False
            ' again.
            Return OriginalText <> Text

        End Get
    End Property

    ''' <summary>
    ''' Hidden from serialization because Text already holds the same content and is saved.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Lines() As String()
        Get
            Return txtMain.Lines

        End Get
        Set(ByVal value As String())
            txtMain.Lines = value

        End Set
    End Property

    ''' <summary>
    ''' 32767 matches the standard TextBox default, so the designer writes nothing unless the value
    ''' is changed.
    ''' </summary>
    <System.ComponentModel.DefaultValue(32767)> _
    Public Shadows Property MaxLength() As Integer
        Get
            Return txtMain.MaxLength

        End Get
        Set(ByVal value As Integer)
            txtMain.MaxLength = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Shadows Property [ReadOnly]() As Boolean
        Get
            Return txtMain.ReadOnly

        End Get
        Set(ByVal value As Boolean)
            txtMain.ReadOnly = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
Public Property Multiline() As Boolean
        Get
            Return txtMain.Multiline

        End Get
        Set(ByVal value As Boolean)
            txtMain.Multiline = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(HorizontalAlignment), "Left")> _
Public Property TextAlign() As HorizontalAlignment
        Get
            Return txtMain.TextAlign

        End Get
        Set(ByVal value As HorizontalAlignment)
            txtMain.TextAlign = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.ScrollBars), "None")> _
    Public Shadows Property ScrollBars() As System.Windows.Forms.ScrollBars
        Get
            Return txtMain.ScrollBars

        End Get
        Set(ByVal value As System.Windows.Forms.ScrollBars)
            txtMain.ScrollBars = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(True)> _
Public Shadows Property WordWrap() As Boolean
        Get
            Return txtMain.WordWrap

        End Get
        Set(ByVal value As Boolean)
            txtMain.WordWrap = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.CharacterCasing), "Normal")> _
   Public Shadows Property CharacterCasing() As System.Windows.Forms.CharacterCasing
        Get
            Return txtMain.CharacterCasing

        End Get
        Set(ByVal value As System.Windows.Forms.CharacterCasing)
            txtMain.CharacterCasing = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "Window")> _
Public Overrides Property BackColor() As Color
        Get
            Return txtMain.BackColor

        End Get
        Set(ByVal value As Color)
            ' Both colours are set so the user control's own surface matches the text box wherever
            ' txtMain does not cover it.
            txtMain.BackColor = value
            MyBase.BackColor = value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
Public Property UseSystemPasswordChar() As Boolean
        Get
            Return txtMain.UseSystemPasswordChar

        End Get
        Set(ByVal value As Boolean)
            txtMain.UseSystemPasswordChar = value

        End Set
    End Property

    ''' <summary>
    ''' ChrW(0) is the TextBox convention for "no masking character".
    ''' </summary>
    <System.ComponentModel.DefaultValue(ChrW(0))> _
    Public Property PasswordChar() As Char
        Get
            Return txtMain.PasswordChar

        End Get
        Set(ByVal value As Char)
            txtMain.PasswordChar = value

        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Property OverflowIndicatorToolTipText() As Object = Nothing

    <System.ComponentModel.Browsable(True)> _
   <System.ComponentModel.DefaultValue(GetType(Color), "Black")> _
   Public Overrides Property ForeColor() As Color
        Get
            Return txtMain.ForeColor

        End Get
        Set(ByVal value As Color)
            txtMain.ForeColor = value

        End Set
    End Property

    <DefaultValue("")> _
    Public Property WatermarkText() As String
        Get
            ' This property exists only because txtMain's own type supplies WatermarkText. It is
            ' passed through unchanged.
            Return txtMain.WatermarkText
        End Get
        Set(ByVal value As String)
            txtMain.WatermarkText = value
        End Set
    End Property

    Public Overrides Function ToString() As String

        ' Returning the text lets lists, combo displays and the debugger show the content instead
        ' of the type name.
        Return Text

    End Function

    Private Sub txtMain_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMain.DoubleClick
        ' Handlers like this one swap the sender for Me and keep the inner control's event args,
        ' so a change a subscriber makes, such as setting e.Handled in KeyPress, reaches txtMain.
        RaiseEvent DoubleClick(Me, e)
    End Sub

    Private Sub txtMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMain.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub

    Private Sub txtMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMain.KeyPress
        RaiseEvent KeyPress(Me, e)
    End Sub

    Private Sub txtMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMain.KeyUp
        RaiseEvent KeyUp(Me, e)
    End Sub

    Private Sub txtMain_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMain.MouseDoubleClick
        RaiseEvent MouseDoubleClick(Me, e)
    End Sub

    Private Sub txtMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMain.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub txtMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMain.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub

    Private Sub txtMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMain.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub

    Private Sub txtMain_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMain.TextChanged
        RaiseEvent TextChanged(Me, e)
    End Sub

    Public Sub SetValue(ByVal value As Object)
        Dim sValue As String

        sValue = ""
        ' DBNull from a data row becomes an empty string. Any other value goes through CStr, which
        ' throws InvalidCastException for objects it cannot convert.
        If Not IsDBNull(value) Then
            sValue = CStr(value)
        End If
        ' OriginalText is assigned before Text because setting Text raises TextChanged
        ' synchronously. Handlers then already see HasChanged as False for the loaded value.
        OriginalText = sValue
        Text = sValue
    End Sub

    Public Property HiddenValue() As Object = Nothing

    ''' <summary>
    ''' Both ISupportInitialize members are empty, so designer code that brackets property setup
    ''' still compiles and every property takes effect as soon as it is set.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    ''' <summary>
    ''' Gives callers txtMain for TextBoxBase members that this class does not wrap, such as
    ''' selection or Clear.
    ''' </summary>
    Public ReadOnly Property [Base]() As TextBoxBase
        Get
            Return txtMain
        End Get
    End Property

    Private Sub PRTextbox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' With Resume Next, an error while assigning Me.Size skips to the next line, so IsBusy is
        ' still reset to False.
        On Error Resume Next
        If IsBusy = False Then
            IsBusy = True
            ' Assigning Me.Size raises SizeChanged again. The IsBusy flag makes that nested call
            ' do nothing, so the outer size settles at txtMain's current size.
            Me.Size = txtMain.Size
            IsBusy = False
        End If
    End Sub
End Class
