Namespace TransportObjects
''' <summary>
''' Class wraps objects that can be compressed to reduce the cost of transmission.
''' </summary>
''' <typeparam name="T">The root type of the object that needs to be compressed.</typeparam>
<Serializable()> _
Public Class CompressibleObject(Of T)
    ''' <summary>
    ''' Holds either the object itself or, when compression is on, the result of
    ''' Compression.Compress. _UseCompression tells GetValue which one it is.
    ''' </summary>
    Private Data As Object = Nothing
    Private _UseCompression As Boolean = False

    Public Sub SetValue(ByVal Obj As T, Optional ByVal Compress As Boolean = True)
        Dim obj1 As Object = Obj
        ' When compressing, DataTable and DataSet payloads are switched to Xml remoting format
        ' first; otherwise they are switched to Binary.
        Dim fmt As SerializationFormat = CType(IIf(Compress, SerializationFormat.Xml, SerializationFormat.Binary), SerializationFormat)

        If obj1 Is Nothing Then
            ' A Nothing value is never compressed, so GetValue returns Nothing for it.
            Compress = False
        ElseIf TypeOf obj1 Is DataTable Then
            CType(obj1, DataTable).RemotingFormat = fmt
        ElseIf TypeOf obj1 Is DataSet Then
            CType(obj1, DataSet).RemotingFormat = fmt
        End If

        _UseCompression = Compress
        If Compress Then
            Data = CObj(Compression.Compress(obj1, 9))
        Else
            Data = obj1
        End If

    End Sub

    Public Function GetValue() As T
        If Data Is Nothing Then
            Return Nothing
        End If
        If _UseCompression Then
            ' A compressed payload is cast to Byte() before extraction.
            Return CType(Compression.Extract(DirectCast(Data, Byte())), T)
        End If
        Return CType(Data, T)
    End Function

    Public ReadOnly Property UseCompression As Boolean
        Get
            Return _UseCompression
        End Get
    End Property

    ''' <summary>
    ''' Leaves Data empty, so GetValue returns Nothing until SetValue is called.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal Obj As T, Optional ByVal Compress As Boolean = True)
        SetValue(Obj, Compress)
    End Sub

End Class
End Namespace
