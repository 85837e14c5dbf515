''' <summary>
''' Extension methods for lists and sequences that add items only when they are absent, remove
''' duplicates, and look up items of IIndexableObject by key or text. Uniqueness for plain items
''' follows the list's Contains, while for indexable objects it follows the string Key returned for
''' a given KeyType. The key-based methods all rest on IndexOf, which returns the first matching
''' position or -1. Contains, GetItem and the keyed AddUnique build on IndexOf, so they all use the
''' same comparison.
''' </summary>
Public Module CommonMod_Collections

  <System.Runtime.CompilerServices.Extension()>
  Public Sub AddRange(Of T)(ByVal source As List(Of T), ParamArray Items() As T)
    source.AddRange(Items)
  End Sub


  <System.Runtime.CompilerServices.Extension()>
  Public Function AddUnique(Of T)(ByVal Source As List(Of T), Item As T) As Boolean
    ' Returns True only when the item was appended, so callers can tell a new item from an item
    ' already in the list.
    If Not Source.Contains(Item) Then
      Source.Add(Item)
      Return True
    End If
    Return False
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function AddRangeUnique(Of T)(ByVal Source As List(Of T), ParamArray Items() As T) As Integer
    ' Each Contains check also sees items added earlier in this same call. For example, Source {1}
    ' with Items {1, 2, 2} ends as {1, 2} and returns 1.
    Dim mCount As Integer = 0
    For i As Integer = 0 To Items.Count - 1
      If Not Source.Contains(Items(i)) Then
        Source.Add(Items(i))
        mCount += 1
      End If
    Next
    Return mCount
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function ToUniqueList(Of T)(ByVal Source As IEnumerable(Of T)) As List(Of T)
    Dim Result As New List(Of T)
    ' Count and Source(i) are LINQ calls on the sequence. The first occurrence of each value is
    ' kept, in its original order.
    For i As Integer = 0 To Source.Count - 1
      If Not Result.Contains(Source(i)) Then Result.Add(Source(i))
    Next
    Return Result
  End Function


  <System.Runtime.CompilerServices.Extension()>
  Public Function IndexOf(ByVal Source As IEnumerable(Of IIndexableObject), Key As String, Optional KeyType As Object = Nothing) As Integer
    For i As Integer = 0 To Source.Count - 1
      ' The first match wins, so with duplicate keys the later items are never found by IndexOf,
      ' Contains or GetItem.
      If (Source(i).Key(KeyType) = Key) Then Return i
    Next
    Return -1
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function IndexOf(ByVal Source As IEnumerable(Of BrareNex.Libraries.IIndexableObject(Of String)), Key As String) As Integer
    For i As Integer = 0 To Source.Count - 1
      If (Source(i).KeyForItem = Key) Then Return i
    Next
    Return -1
  End Function


  <System.Runtime.CompilerServices.Extension()>
  Public Function Contains(ByVal Source As IEnumerable(Of IIndexableObject), Key As String, Optional KeyType As Object = Nothing) As Boolean
    Return (Source.IndexOf(Key, KeyType) >= 0)
  End Function



  <System.Runtime.CompilerServices.Extension()>
  Public Function Contains(ByVal Source As IEnumerable(Of IIndexableObject), Item As IIndexableObject) As Boolean
    Return (Source.Contains(Item.Key))
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function Find(ByVal Source As IEnumerable(Of IIndexableObject), Text As String, Optional CaseAndTrimSensitive As Boolean = False) As IIndexableObject
    For i As Integer = 0 To Source.Count - 1
      If CaseAndTrimSensitive Then
        ' The sensitive branch compares ToString exactly. Otherwise both sides are lowercased and
        ' trimmed, so " Alpha" matches "alpha ".
        If (Source(i).ToString = Text) Then Return Source(i)
      Else
        If (Source(i).ToString.ToLower.Trim = Text.ToLower().Trim) Then Return Source(i)
      End If
    Next
    Return Nothing
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function [GetItem](ByVal Source As IEnumerable(Of IIndexableObject), Key As String, Optional KeyType As Object = Nothing) As IIndexableObject
    Dim Index As Integer = Source.IndexOf(Key, KeyType)
    If Index >= 0 Then Return Source(Index)
    Return Nothing
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function GetKeys_AsList(ByVal Source As IEnumerable(Of IIndexableObject), Optional KeyType As Object = Nothing, Optional UniqueOnly As Boolean = False) As List(Of String)
    Dim Res As New List(Of String)
    For i As Integer = 0 To Source.Count - 1
      Dim mKey As String = Source(i).Key(KeyType)
      ' When UniqueOnly is False, duplicate keys stay in the list. When it is True, only the first
      ' occurrence of each key is kept.
      If Not UniqueOnly OrElse Not Res.Contains(mKey) Then
        Res.Add(mKey)
      End If
    Next
    Return Res
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function AddUnique(ByVal Source As List(Of IIndexableObject), Item As IIndexableObject, Optional KeyType As Object = Nothing) As Boolean
    ' Uniqueness here is decided by the key under KeyType, not by object identity.
    If Not Source.Contains(Item.Key(KeyType), KeyType) Then
      Source.Add(Item)
      Return True
    End If
    Return False
  End Function

#Region "Keyed Collection"
  <System.Runtime.CompilerServices.Extension()>
  Public Function ToKeyedCollection(ByVal Source As IEnumerable(Of IIndexableObject)) As KeyedCollection(Of IIndexableObject)
    Dim Res As New KeyedCollection(Of IIndexableObject)
    Res.AddRange(Source)
    Return Res
  End Function


#End Region
End Module
