' Keeps a set of named values in a hidden form field by storing the text form of a StateSerializer
' in the field's Value, so they travel with the page across postbacks. Every read and every write
' parses Value afresh, and every write serializes the whole set back.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BrareNex.Libraries
Imports BrareNex.Libraries.Web
Imports System.Web
Namespace Web


<ToolboxData("<{0}:StateHandlingControl runat=server></{0}:StateHandlingControl>")>
<DefaultProperty("Text")>
Public Class StateHandlingControl
    Inherits HiddenField

    ''' <summary>
    ''' Default property, so callers write ctl("key") to read or assign a value; DefaultValue only
    ''' matters when reading.
    ''' </summary>
    Default Public Overloads Property ItemValue(Key As String, Optional ByVal DefaultValue As String = "") As Object
        Set(value As Object)
            Me.SetProperty(Key, value)
        End Set
        Get
            Return Me.GetProperty(Key, DefaultValue)
        End Get
    End Property

    Public Function GetState() As StateSerializer
        Return New StateSerializer(Me.Value)
    End Function

    Public Sub SetState(value As StateSerializer)
        Me.Value = value.ToString
    End Sub

    Private Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object)
        Dim sState As New StateSerializer(Me.Value)
        sState.SetValue(PropertyName, Value)
        Me.Value = sState.ToString
    End Sub

    Private Function GetProperty(ByVal PropertyName As String, Optional ByVal DefaultValue As String = "") As Object
        Dim sState As New StateSerializer(Me.Value)
        Return sState.GetValue(PropertyName, DefaultValue)

    End Function


End Class

End Namespace
