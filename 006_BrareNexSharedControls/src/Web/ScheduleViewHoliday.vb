' Pairs a public holiday's date with its name for a schedule view; the two-argument constructor
' sets both, and the parameterless one delegates to it with today and an empty name.
Imports System.ComponentModel
Namespace Web
<Serializable(), TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class ScheduleViewHoliday
    Private _dtmHoliday As Date
    ''' <summary>
    ''' Name of Public Holiday
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    <Category("Behavior"), Description("Name of Public Holiday")> _
<DefaultValue("")> _
<NotifyParentProperty(True)> _
    Public Property HolidayName() As String
    ''' <summary>
    ''' Date of the public holiday
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    <Category("Behavior"), Description("Date of the public holiday")> _
    <NotifyParentProperty(True)> _
Public Property dtmHoliday() As Date
        Get
            Return _dtmHoliday
        End Get
        Set(ByVal value As Date)
            _dtmHoliday = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns through the properties, so the date lands in the private field and the name in the
    ''' auto-implemented HolidayName.
    ''' </summary>
    Sub New(ByVal m_dtmHoliday As Date, ByVal Text As String)
        MyBase.New()
        dtmHoliday = m_dtmHoliday
        HolidayName = Text
    End Sub
    Sub New()
        MyClass.New(Today, "")
    End Sub


End Class
End Namespace
