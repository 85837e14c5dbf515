''' <summary>
''' An object that can be found in a list by a text key. KeyType lets an implementer give more than
''' one kind of key; Nothing asks for the default key.
''' </summary>
Public Interface IIndexableObject
    ReadOnly Property Key(Optional KeyType As Object = Nothing) As String
End Interface
