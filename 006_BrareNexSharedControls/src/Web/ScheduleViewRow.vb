' Describes one row of a schedule view: an ID for the entity the row stands for, the text shown
' for it, and whether its contents may be clicked. The parameterless constructor yields -1, an
' empty name and clicking allowed.
Imports System.ComponentModel
Namespace Web
<Serializable(), TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class ScheduleViewRow
    Private _RowID As Integer
    Private _RowName As String
    Private _AllowClick As Boolean

    <Category("Behavior"), Description("Name / Text of Row")> _
    <DefaultValue("")> _
<NotifyParentProperty(True)> _
Public Property RowName() As String
        Get
            Return _RowName
        End Get
        Set(ByVal value As String)
            _RowName = value
        End Set
    End Property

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

    <Category("Behavior"), Description("Determines if contents for this row is clickable")> _
     <DefaultValue("")> _
<NotifyParentProperty(True)> _
Public Property AllowClick() As Boolean
        Get
            Return _AllowClick
        End Get
        Set(ByVal value As Boolean)
            _AllowClick = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the values through the public properties; passing False for mAllowClick marks the row's
    ''' contents as not clickable.
    ''' </summary>
    Sub New(ByVal ID As Integer, ByVal Text As String, ByVal mAllowClick As Boolean)
        Me.RowID = ID
        Me.RowName = Text
        Me.AllowClick = mAllowClick

    End Sub
    ''' <summary>
    ''' Delegates with -1 as an unassigned ID, matching the DefaultValue declared on RowID.
    ''' </summary>
    Sub New()
        MyClass.New(-1, "", True)
    End Sub

End Class
End Namespace
