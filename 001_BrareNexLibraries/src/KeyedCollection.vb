''' <summary>
''' A collection of IIndexableObject items keyed by their default Key.
''' </summary>
<Serializable>
Public Class KeyedCollection(Of T As IIndexableObject)
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, T)

    ''' <summary>
    ''' The key is read once, when an item is added, and the item stays filed under that key. Key()
    ''' with no argument asks for the default key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(item As T) As String
        Return item.Key()
    End Function

    ''' <summary>
    ''' Items are added one at a time in enumeration order through Add. If a duplicate key throws
    ''' ArgumentException partway through, the items before it stay in the collection.
    ''' </summary>
    Public Sub AddRange(Items As IEnumerable(Of T))
        For Each Item As T In Items
            Me.Add(Item)
        Next
    End Sub
End Class

''' <summary>
''' Named values of one type, found by name (ignoring case) or by position. Each item can carry a
''' description text.
''' </summary>
<Serializable>
Public Class NameValueCollection(Of T)
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, NameValueCollection(Of T).NameValueItem)

    ''' <summary>
    ''' With the OrdinalIgnoreCase comparer, "Name" and "NAME" are the same key, so adding both
    ''' throws ArgumentException.
    ''' </summary>
    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    Protected Overrides Function GetKeyForItem(item As NameValueItem) As String
        Return item.KeyForItem
    End Function

    ''' <summary>
    ''' The new item is returned so the caller can keep working with it. Text defaults to empty.
    ''' </summary>
    Public Overloads Function Add(Name As String, Value As T, Optional Text As String = "") As NameValueItem
        Dim Item As New NameValueItem(Name, Value, Text)
        Me.Add(Item)
        Return Item
    End Function

    <Serializable>
    Public Class NameValueItem
        Implements IIndexableObject(Of String)

        Public Property Name As String = ""
        Public Property Value As T
        Public Property Text As String = ""

        Public Sub New(mName As String, mValue As T, Optional mText As String = "")
            Name = mName : Value = mValue : Text = mText
        End Sub

        Public ReadOnly Property KeyForItem As String Implements IIndexableObject(Of String).KeyForItem
            Get
                ' Name is the key, taken when the item is added.
                Return Name
            End Get
        End Property

        Public Overrides Function ToString() As String Implements IIndexableObject(Of String).ToString
            Return Name
        End Function
    End Class
End Class
