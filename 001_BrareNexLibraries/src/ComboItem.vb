''' <summary>
''' A selectable item that pairs a numeric ID and a string Code with display Text, plus optional
''' ExtraInfo, Tag and ImageKey. ToString returns Text, so list controls that show ToString display
''' the description. Key builds a lookup string from the ID and Code, shaped by an optional prefix.
''' </summary>
<Serializable()> _
Public Class ComboItem
    Implements IIndexableObject

    Public Property ID As Integer = -1
    Public Property Code As String = ""
    Public Overridable Property Text As String = ""
    Public Overridable Property ExtraInfo As String = ""
    Public Property Tag As Object = Nothing

    Public Overridable ReadOnly Property Index As Integer Implements IIndexableObject.Index
        Get
            ' Always -1 here; derived classes can override it to report a real position.
            Return -1
        End Get
    End Property

    Public Property ImageKey As String = ""

    Public Sub New()

    End Sub
    Public Sub New(ByVal iID As Integer, ByVal sDescription As String)
        ID = iID : Text = sDescription
    End Sub

    Public Sub New(ByVal sCode As String, ByVal sDescription As String)
        Code = sCode : Text = sDescription
    End Sub
    Public Sub New(ByVal iID As Integer, ByVal sCode As String, ByVal sDescription As String)
        Code = sCode : ID = iID : Text = sDescription
    End Sub

    ''' <summary>
    ''' With no KeyType the key is "ID.Code", e.g. ID 5 and Code "A" give "5.A", and a default item
    ''' gives "-1.".
    ''' </summary>
    Default Public ReadOnly Property Key(Optional KeyType As Object = Nothing) As String Implements IIndexableObject.Key
        Get
            If KeyType Is Nothing Then
                Return ID.ToString.Trim & "." & Code
            End If
            ' With a prefix, a non-blank Code and no ID (ID below 0) give prefix plus Code, e.g.
            ' "K" and "A" give "KA". Otherwise the ID is used, e.g. "K" and 5 give "K5".
            If (Code.Trim <> "") AndAlso ID < 0 Then
                Return KeyType.ToString.Trim & Code
            End If
            Return KeyType.ToString.Trim & ID.ToString.Trim
        End Get
    End Property

    ' Return a String that represents the current object.
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
