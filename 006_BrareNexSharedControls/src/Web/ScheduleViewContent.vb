' Holds one schedule entry as a plain data object: the entity and row IDs it belongs to, its type
' and status codes, a start and end date, tooltip text and a cell color. The constructor fills
' every field with a sentinel or neutral value, so a new instance reads -1 for the IDs and codes,
' today for both dates, white for the color and an empty tooltip. ToString joins the tooltip and
' the date range into one piece of display text.
Imports System.ComponentModel
Imports System.Drawing
Namespace Web
''' <summary>
''' Serializable permits serialization of instances, and ExpandableObjectConverter makes a property
''' grid show an instance as an expandable node with one child row per property.
''' </summary>
<Serializable(), TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class ScheduleViewContent
    Private _RowID As Integer
    Private _ID As Integer
    Private _TypeID, _StatusID As Short
    Private _dtmStart, _dtmEnd As Date
    Private _Tooltip As String
    Private _Color As Color

    ''' <summary>
    ''' Gets or sets the <see cref="ID"/> value of the entity stored in this ScheduleViewContent
    ''' </summary>
    ''' Integer
    <Category("Behavior"), Description("ID of the entity stored in this row Row")> _
    <DefaultValue(-1)> _
<NotifyParentProperty(True)> _
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the <see cref="RowID"/> value of the row that this ScheduleViewContent is stored in
    ''' </summary>
    ''' Integer
    <Category("Behavior"), Description("ID of the entity stored in this row Row")> _
        <DefaultValue(-1)> _
<NotifyParentProperty(True)> _
Public Property RowID() As Integer
        Get
            Return _RowID
        End Get
        Set(ByVal value As Integer)
            _RowID = value
        End Set
    End Property

    ''' <summary>
    ''' Selection Start date
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    <Category("Behavior"), Description("Selection Start date")> _
    <NotifyParentProperty(True)> _
Public Property dtmStart() As Date
        Get
            Return _dtmStart
        End Get
        Set(ByVal value As Date)
            _dtmStart = value
        End Set
    End Property

    ''' <summary>
    ''' Selection End Date
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    <Category("Behavior"), Description("Selection End date")> _
    <NotifyParentProperty(True)> _
Public Property dtmEnd() As Date
        Get
            Return _dtmEnd
        End Get
        Set(ByVal value As Date)
            _dtmEnd = value
        End Set
    End Property


    ''' <summary>
    ''' Tooltip text
    ''' </summary>
    <Category("Behavior"), Description("Tooltip text"),
    DefaultValue("")> _
<NotifyParentProperty(True)> _
Public Property Tooltip() As String
        Get
            Return _Tooltip
        End Get
        Set(ByVal value As String)
            _Tooltip = value
        End Set
    End Property

    ''' <summary>
    ''' Type ID of this content
    ''' </summary>
    <Category("Behavior"), Description("Type ID of the legend item"),
DefaultValue(-1)> _
<NotifyParentProperty(True)> _
Public Property TypeID() As Short
        Get
            Return _TypeID
        End Get
        Set(ByVal value As Short)
            _TypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Status ID of this row
    ''' </summary>
    <Category("Behavior"), Description("Status ID of the legend item"),
    DefaultValue(-1)> _
<NotifyParentProperty(True)> _
Public Property StatusID() As Short
        Get
            Return _StatusID
        End Get
        Set(ByVal value As Short)
            _StatusID = value
        End Set
    End Property

    ''' <summary>
    ''' Color of the cell
    ''' </summary>
    ''' <returns>Color</returns>
    <Category("Appearance")> _
<NotifyParentProperty(True)> _
    Public Property Color() As Color
        Get
            Return _Color
        End Get
        Set(ByVal value As Color)
            _Color = value
        End Set
    End Property


    ''' <summary>
    ''' Builds the date range from both dates, each written by Format as full weekday, day, full
    ''' month name and four-digit year under the current culture, joined by a spaced dash.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strDetails As String
        strDetails = Format(dtmStart, "dddd, d MMMM yyyy") & " - " & Format(dtmEnd, "dddd, d MMMM yyyy")
        ' A Nothing tooltip also equals an empty string under VB string comparison, so both cases
        ' return only the date range; otherwise the tooltip comes first, on its own line.
        If Tooltip = "" Then Return strDetails
        Return Tooltip & vbNewLine & strDetails
    End Function

    ''' <summary>
    ''' -1 marks IDs and codes that have not been assigned; both dates start at today, which carries
    ''' no time part.
    ''' </summary>
    Sub New()
        MyBase.New()
        Color = Drawing.Color.White
        StatusID = -1
        TypeID = -1
        dtmEnd = Today
        dtmStart = Today
        ID = -1
        RowID = -1
        Tooltip = ""
    End Sub


End Class
End Namespace
