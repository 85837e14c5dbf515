''' <summary>
''' Wraps an inner text box so that it edits a single Double, clamped to MinValue and MaxValue and
''' rounded to DecimalPlaces. Every write to Value goes through the Value setter, which then calls
''' RefreshText to show the number with DisplayFormat. When the box gets focus it shows the raw
''' number instead. On leaving focus, the typed text is parsed back into Value. SetValue records a
''' baseline that HasChanged compares against. The inner box's input events are raised again with
''' this control as sender.
''' </summary>
<System.Drawing.ToolboxBitmap("C:\Projects.NET\BrareNex.NET\Images\Control_NumericTextBox.bmp")> _
Public Class NumericTextbox
    Inherits System.Windows.Forms.UserControl
    Implements ComponentModel.ISupportInitialize
    ''' <summary>
    ''' TextChanged is raised only from txtMain_Leave, and only when the committed number differs
    ''' from the previous one. It is not raised on each keystroke. The other events pass the inner
    ''' box's arguments through unchanged.
    ''' </summary>
    Public Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    ''' <summary>
    ''' Set while code is rewriting the inner text or resizing. NumericTextbox_SizeChanged checks it
    ''' so that its own Size assignment does not re-enter.
    ''' </summary>
    Private IsBusy As Boolean = False
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.RefreshText()
    End Sub
    <System.ComponentModel.DefaultValue("")> _
 <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Text() As String
        Get
            Return (Me.txtMain.Text)
        End Get
        Set(ByVal value As String)
            ' Val returns 0 for text such as "", "abc" or "0". In every one of those cases Value
            ' is left as it was, so zero cannot be set through Text.
            If Val(value) = 0 Then Exit Property
            Me.Value = Val(value)
        End Set
    End Property
    ''' <summary>
    ''' Clamping happens only when Value is assigned. Changing MinValue or MaxValue later leaves the
    ''' stored number as it is.
    ''' </summary>
    <System.ComponentModel.DefaultValue(-1.7976931348623157E+308)> _
         <System.ComponentModel.Browsable(True)> _
         <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property MinValue As Double = Double.MinValue
    <System.ComponentModel.DefaultValue(1.7976931348623157E+308)> _
         <System.ComponentModel.Browsable(True)> _
         <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property MaxValue As Double = Double.MaxValue
    ''' <summary>
    ''' When False, a zero Value shows as an empty box. Changing this flag takes effect at the next
    ''' RefreshText.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
       <System.ComponentModel.Browsable(True)> _
       <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property ShowZeroValue As Boolean = True
    Private _DisplayFormat As String = "#,##0.00"
    <System.ComponentModel.DefaultValue("#,##0.00")> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property DisplayFormat() As String
        Get
            Return (Me._DisplayFormat)
        End Get
        Set(ByVal value As String)
            ' Redraws at once so the new pattern shows. An empty pattern falls back to the plain
            ' ToString in RefreshText.
            Me._DisplayFormat = value
            Me.RefreshText()
        End Set
    End Property
    Private _DecimalPlaces As Integer = 2
    <System.ComponentModel.DefaultValue(2)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property DecimalPlaces() As Integer
        Get
            Return Me._DecimalPlaces
        End Get
        Set(ByVal value As Integer)
            ' Negative counts become 0 because Math.Round rejects negative digit counts.
            If value < 0 Then value = 0
            Me._DecimalPlaces = value
            ' Re-rounds the current number through the Value setter, which also redraws.
            ' Math.Round rounds halves to even, so with Value 2.5 and DecimalPlaces set to 0 the
            ' result is 2.
            Me.Value = Math.Round(Me.Value, Me.DecimalPlaces)
        End Set
    End Property
    Private _Value As Double = 0.0
    <System.ComponentModel.DefaultValue(0)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property Value() As Double
        Get
            Return (Me._Value)
        End Get
        Set(ByVal value As Double)
            ' Bounds are applied before rounding. For example, with MaxValue 100 and DecimalPlaces
            ' 2, assigning 123.456 stores 100 and shows "100.00". Assigning 12.3456 stores 12.35.
            If value < Me.MinValue Then
                value = Me.MinValue
            ElseIf value > Me.MaxValue Then
                value = Me.MaxValue
            End If
            Me._Value = Math.Round(value, Me.DecimalPlaces)
            Me.RefreshText()
        End Set
    End Property
    Private Sub RefreshText()
        Me.IsBusy = True


        ' Format uses the current culture. Under comma grouping, 1234.5 with "#,##0.00" shows as
        ' "1,234.50".
        If Me.Value = 0 AndAlso Me.ShowZeroValue = False Then
            Me.txtMain.Text = ""
        Else
            If Me.DisplayFormat <> "" Then
                Me.txtMain.Text = Format(Me.Value, Me.DisplayFormat)
            Else
                Me.txtMain.Text = Me.Value.ToString().Trim()
            End If

        End If

        Me.IsBusy = False
    End Sub
    <System.ComponentModel.DefaultValue(0)> _
       <System.ComponentModel.Browsable(True)> _
       <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property OriginalValue As Double = 0.0
    Public ReadOnly Property HasChanged() As Boolean
        Get
            ' Exact Double comparison. SetValue sets both sides to the same number, so it reads
            ' False until Value changes.
            Return (Me.Value <> Me.OriginalValue)
        End Get
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return Me.txtMain.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.txtMain.ReadOnly = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(HorizontalAlignment), "Right")> _
    Public Property TextAlign() As System.Windows.Forms.HorizontalAlignment
        Get
            Return Me.txtMain.TextAlign
        End Get
        Set(ByVal value As System.Windows.Forms.HorizontalAlignment)
            Me.txtMain.TextAlign = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Window")> _
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return Me.txtMain.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.txtMain.BackColor = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Black")> _
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return Me.txtMain.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.txtMain.ForeColor = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue("")> _
    Public Property WatermarkText() As String
        Get
            Return Me.txtMain.WatermarkText
        End Get
        Set(ByVal value As String)
            Me.txtMain.WatermarkText = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the inner text. That is the formatted string when the box lacks focus and the raw
    ''' number while it is being edited.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return (Me.Text)
    End Function

    Private Sub txtMain_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMain.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

    Private Sub txtMain_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMain.Enter
        Me.IsBusy = True
        ' Shows the number without grouping, in invariant form such as "1234.5". Val in
        ' txtMain_Leave reads only a period as the decimal mark and stops at the first comma. It
        ' could not parse "1,234.50" back.
        Me.txtMain.Text = Me.Value.ToString(System.Globalization.CultureInfo.InvariantCulture).Trim()
        Me.IsBusy = False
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

    Private Sub txtMain_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMain.Leave
        Me.IsBusy = True
        ' Keeps the number from before the edit so the change test below can compare against it.
        Dim J As Double = Me.Value()
        ' Val reads the leading numeric part and gives 0 for text with none. For example, "12.5x"
        ' becomes 12.5 and "abc" becomes 0. The Value setter then clamps, rounds and puts the
        ' formatted text back.
        Me.Value = Val(Me.txtMain.Text)
        Me.IsBusy = False
        ' Compares the stored numbers after rounding. Typing "3.001" over 3 with two decimal
        ' places stores 3 again, so no event is raised.
        If Me.Value <> J Then
            RaiseEvent TextChanged(Me, e)
        End If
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

    Public Sub SetValue(ByVal value As Object)
        Dim J As Double = 0
        ' A database null counts as 0. Anything else goes through Val, so a string like "7 items"
        ' gives 7.
        If IsDBNull(value) = False Then
            J = Val(value)
        End If

        ' The baseline is set before Value, so HasChanged is False right after loading. The
        ' baseline keeps the unclamped, unrounded J, while Value may be clamped or rounded.
        Me.OriginalValue = J
        Me.Value = J
    End Sub

    Public Property HiddenValue() As Object = Nothing

    ''' <summary>
    ''' Both init methods do nothing, so each property setter acts at once during designer loading.
    ''' A Value loaded before its bounds or DecimalPlaces is not adjusted again when they arrive.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        ' Do nothing
    End Sub
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Do nothing
    End Sub

    ''' <summary>
    ''' Gives callers direct access to the inner box. Writing its Text bypasses clamping and
    ''' formatting until the next focus change or Value assignment.
    ''' </summary>
    Public ReadOnly Property Base() As TextBoxBase
        Get
            Return (Me.txtMain)
        End Get
    End Property

    ''' <summary>
    ''' Forces the outer control back to the inner box's size after any resize. Setting Me.Size
    ''' raises this handler again, and IsBusy makes that nested call return without acting. On Error
    ''' Resume Next ignores any error raised here.
    ''' </summary>
    Private Sub NumericTextbox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        If Me.IsBusy = False Then
            Me.IsBusy = True
            Me.Size = Me.txtMain.Size()
            Me.IsBusy = False
        End If
    End Sub

End Class
