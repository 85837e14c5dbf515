' Wraps an inner date editor (dtp) and a popup month calendar (calBrowse in popCalendar) as one
' control with a nullable value, and most properties simply forward to dtp. Clicking dtp's
' drop-down button opens or closes the popup calendar instead of dtp's own drop-down. A date
' picked in the calendar is written to dtp, while edits made in dtp are copied back to the
' calendar's selection. The two flags below keep those handlers from feeding each other and ensure
' each change raises ValueChanged once.
Imports BrareNex.Libraries
Imports System.ComponentModel

<ToolboxBitmap("C:\Projects.NET\BrareNex.NET\SharedControls\Images\Control_DateTimePicker.bmp")> _
Public Class PRDateTimePicker
    Inherits System.Windows.Forms.UserControl
    Implements ISupportInitialize

    Public Event CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' True while a handler copies a value from one inner control to the other, so that the
    ''' follow-on change event is ignored.
    ''' </summary>
    Private IsBusy As Boolean = False
    ''' <summary>
    ''' Set only by the popup's BeforePopup and BeforeCloseUp handlers; it decides whether the
    ''' drop-down button opens or closes the popup, and whether calendar picks are accepted.
    ''' </summary>
    Private IsCalendarVisible As Boolean = False

    Public Sub New()

        InitializeComponent()
        ' The control starts with the current date and time, not empty.
        dtp.Value = Now

    End Sub

#Region "ISupportInitialize Implementation"
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit

    End Sub
#End Region

    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property Value() As DateTime_Nullable
        Get
            ' An empty editor reads as the null date; otherwise dtp's value is converted with
            ' CDateTime.
            If dtp.IsEmpty = True Then
                Return DateTime_Nullable.GetNullDate
            Else
                Return CDateTime(dtp.Value)
            End If
        End Get
        Set(ByVal value As DateTime_Nullable)
            ' A null value empties the editor; a real value clears the empty state and then writes
            ' the date.
            If value.IsNull = True Then
                dtp.IsEmpty = True
            Else
                dtp.IsEmpty = False
                dtp.Value = value.Value
            End If
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property AllowNull() As Boolean
        Get
            Return dtp.AllowEmptyState
        End Get
        Set(ByVal value As Boolean)
            dtp.AllowEmptyState = value
            ' The clear button is shown only when AllowNull is true.
            dtp.Buttonclear.Visible = value
        End Set
    End Property

    <DefaultValue(False)> _
    Public Property ShowCheckbox() As Boolean
        Get
            Return dtp.ShowCheckBox
        End Get
        Set(ByVal value As Boolean)
            dtp.ShowCheckBox = value
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property Checked() As Boolean
        Get
            ' Maps to dtp's LockUpdateChecked, whose change event raises CheckedChanged.
            Return dtp.LockUpdateChecked
        End Get
        Set(ByVal value As Boolean)
            dtp.LockUpdateChecked = value
        End Set
    End Property

    <DefaultValue(DateTimePickerFormat.Custom)> _
    Public Property DisplayFormat() As DateTimePickerFormat
        Get
            Dim retVal As DateTimePickerFormat

            ' Time and TimeComputer both read as Time, so a TimeComputer format is reported as
            ' Time; every unlisted format reads as Custom.
            Select Case dtp.Format
                Case DevComponents.Editors.eDateTimePickerFormat.LongDate
                    retVal = DateTimePickerFormat.Long

                Case DevComponents.Editors.eDateTimePickerFormat.ShortDate
                    retVal = DateTimePickerFormat.Short

                Case DevComponents.Editors.eDateTimePickerFormat.Time, DevComponents.Editors.eDateTimePickerFormat.TimeComputer
                    retVal = DateTimePickerFormat.Time

                Case Else
                    retVal = DateTimePickerFormat.Custom

            End Select

            Return retVal
        End Get

        Set(ByVal value As DateTimePickerFormat)
            Select Case value
                Case DateTimePickerFormat.Long
                    dtp.Format = DevComponents.Editors.eDateTimePickerFormat.LongDate

                Case DateTimePickerFormat.Short
                    dtp.Format = DevComponents.Editors.eDateTimePickerFormat.ShortDate

                Case DateTimePickerFormat.Time
                    dtp.Format = DevComponents.Editors.eDateTimePickerFormat.Time

                ' Custom and any other value select dtp's custom format, which uses
                ' DisplayFormatCustom.
                Case Else
                    dtp.Format = DevComponents.Editors.eDateTimePickerFormat.Custom

            End Select
        End Set
    End Property

    <DefaultValue("yyyy-MM-dd")> _
    Public Property DisplayFormatCustom() As String
        Get
            Return dtp.CustomFormat
        End Get
        Set(ByVal value As String)
            dtp.Customformat = value
        End Set
    End Property

    <DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            ' ReadOnly is the inverse of dtp.Enabled, so a read-only control is also disabled.
            Return Not dtp.Enabled
        End Get
        Set(ByVal value As Boolean)
            dtp.Enabled = Not value
        End Set
    End Property

    <DefaultValue("Not Specified")> _
    Public Property WatermarkText() As String
        Get
            Return dtp.WatermarkText
        End Get
        Set(ByVal value As System.String)
            dtp.WatermarkText = value
        End Set
    End Property

    Private Sub CalBrowse_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles calBrowse.DateSelected
        ' Picks are taken only while the popup is open and no sync is running.
        If IsBusy = False AndAlso IsCalendarVisible = True Then
            IsBusy = True

            Dim tmpDate As Date = calBrowse.SelectionStart

            ' "h" is matched case-insensitively but "m" is not, so "HH:mm" counts and month "M"
            ' does not. For example, with "yyyy-MM-dd HH:mm" and a current time of 14:30:05, the
            ' picked day keeps 14:30:05. The default "yyyy-MM-dd" keeps the calendar's own time.
            If ((DisplayFormatCustom.ToLower.Contains("h")) OrElse (DisplayFormatCustom.Contains("m"))) AndAlso (Me.Value.IsNull = False) Then
                tmpDate = New Date(tmpDate.Year, tmpDate.Month, tmpDate.Day, Me.Value.Value.Hour, Me.Value.Value.Minute, Me.Value.Value.Second)
            End If

            popCalendar.HidePopup(Syncfusion.Windows.Forms.PopupCloseType.Done)
            ' IsBusy is still true, so if this raises dtp.ValueChanged, that handler skips, and
            ' ValueChanged is raised only once below.
            dtp.Value = tmpDate

            RaiseEvent ValueChanged(Me, e)
            IsBusy = False
        End If

    End Sub

    Private Sub dtp_CheckBoxCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtp.LockUpdateChanged
        RaiseEvent CheckedChanged(Me, e)
    End Sub

    Private Sub dtp_ButtonDropDownClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtp.ButtonDropDownClick
        ' Cancelling stops dtp's own drop-down so the popup calendar is used instead.
        e.Cancel = True

        If IsCalendarVisible = False Then
            ' Opens just below the editor's left edge, converted to screen coordinates.
            popCalendar.ShowPopup(Me.PointToScreen(New Point(dtp.Location.X, dtp.Location.Y + dtp.Size.Height)))
        Else
            popCalendar.HidePopup(Syncfusion.Windows.Forms.PopupCloseType.Canceled)
        End If
    End Sub

    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtp.ValueChanged
        If IsBusy = False Then
            IsBusy = True

            ' A null value makes the calendar highlight today.
            If Me.Value.IsNull = False Then
                calBrowse.SelectionStart = dtp.Value
            Else
                calBrowse.SelectionStart = Today
            End If

            RaiseEvent ValueChanged(Me, e)
            IsBusy = False
        End If
    End Sub

    Private Sub popCalender_BeforeCloseUp(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popCalendar.BeforeCloseUp
        IsCalendarVisible = False
    End Sub

    Private Sub popCalender_BeforePopup(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popCalendar.BeforePopup
        IsCalendarVisible = True
    End Sub

End Class
