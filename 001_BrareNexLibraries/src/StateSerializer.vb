Imports System.Text
Imports BrareNex.Common.Extensions

''' <summary>
''' The collection holds named string values and round-trips them as text, writing each record as
''' "[FieldName]=Value" and joining records with RecordSeparator. That text can also be encrypted
''' into a key string and read back from one.
''' </summary>
<Serializable()> Public Class StateSerializer
    Inherits BrareNex.Libraries.KeyedCollection(Of String, StateSerializer.StateObjectValue)
    ''' <summary>
    ''' The same separator splits records in FromString and joins them in ToString, so reading needs
    ''' the separator that was used to write.
    ''' </summary>
    Public Overloads Property RecordSeparator As String = vbCrLf
#Region "Primary Methods"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' RecordSeparator has to be set before FromString runs, because parsing splits on it.
    ''' </summary>
    Public Sub New(ByVal StateValue As String, Optional mRecordSep As String = vbCrLf)
        MyBase.New()
        Me.RecordSeparator = mRecordSep
        Me.FromString(StateValue)
    End Sub

    Public Sub FromString(ByVal StateValue As String, Optional ByVal ClearFirst As Boolean = True)
        ' Blank input returns before any clearing, so existing entries stay even when ClearFirst
        ' is True.
        If StateValue.Trim = "" Then Exit Sub
        ' Empty pieces are dropped, so the trailing separator that ToString writes adds nothing.
        ' Pieces not in "[name]=value" form come back as Nothing and are skipped.
        Dim Arr() As String = StateValue.Split(New String() {Me.RecordSeparator}, StringSplitOptions.RemoveEmptyEntries)
        If ClearFirst Then Me.Clear()
        For i = 0 To Arr.Count - 1
            Dim d As StateSerializer.StateObjectValue = StateSerializer.StateObjectValue.FromString(Arr(i))
            If d IsNot Nothing Then Me.Add(d)
        Next
    End Sub
    Public Overrides Function ToString() As String
        Dim myString As StringBuilder = New StringBuilder
        For i = 0 To Me.Count - 1
            ' The separator follows every record, including the last one.
            myString.Append(Me(i).ToString() & Me.RecordSeparator)
        Next
        Return myString.ToString()
    End Function

    ''' <summary>
    ''' On failure GetValueFromKey throws UnauthorizedAccessException, which happens before any
    ''' clearing.
    ''' </summary>
    Public Sub FromKey(ByVal Key As String, Password As String, Optional ByVal ClearFirst As Boolean = True)
        Me.FromString(GetValueFromKey(Key, Password), ClearFirst)
    End Sub

    ''' <summary>
    ''' On a bad password the Rijndael path returns "!ERROR!" instead of throwing. That text parses
    ''' to no records, so with ClearFirst the collection ends up empty.
    ''' </summary>
    Public Sub FromKey(ByVal Key As String, Password As String, ByVal Initializer As String, Optional ByVal ClearFirst As Boolean = True)
        Me.FromString(BrareNex.Libraries.Security.Encryption.DecryptRijndael_FromString(Key, Password, Initializer), ClearFirst)

    End Sub
    Public Function ToKey(Password As String) As String
        ' This pairs with GetValueFromKey, which uses the same initializer literal. The overloads
        ' that take an Initializer pair with each other through Rijndael, so a key must be read by
        ' the matching overload.
        Return Me.ToString().ToTripleDes(Password, "YOUR_INITIALIZER")
    End Function
    Public Function ToKey(ByVal Password As String, ByVal Initializer As String) As String
        Return BrareNex.Libraries.Security.Encryption.EncryptRijndael_ToString(Me.ToString(), Password, Initializer)

    End Function
    ''' <summary>
    ''' An existing entry is updated in place; otherwise a new one is appended. Either way the value
    ''' goes through StateObjectValue.SetValue conversion.
    ''' </summary>
    Public Sub SetValue(FieldName As String, ByVal Value As Object)
        Dim myIdx As Integer = Me.IndexOf(FieldName)
        If myIdx < 0 Then
            Me.Add(New StateSerializer.StateObjectValue(FieldName, Value))
        Else
            Me.Item(myIdx).SetValue(Value)
        End If
    End Sub

    ''' <summary>
    ''' Returns requested state value of blank or 
    ''' </summary>
    ''' <param name="FieldName">Name of Field (Tag Name)</param>
    ''' <param name="DefaultValue">Default Value when value was not found (""=blank)</param>
    ''' <returns>Returns the value, or DefaultValue if not found/blank</returns>
    Public Function GetValue(FieldName As String, Optional DefaultValue As String = "") As Object
        Dim myIdx As Integer = Me.IndexOf(FieldName)
        ' A blank stored value counts as missing, so the result is either a non-blank string or
        ' DefaultValue.
        If myIdx < 0 OrElse Me(myIdx).Value = "" Then Return DefaultValue
        Return Me(myIdx).Value
    End Function

    ''' <summary>
    ''' The base data is written first, and RecordSeparator is stored under the name that the
    ''' protected constructor reads back.
    ''' </summary>
    Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("RecordSeparator", Me.RecordSeparator)
    End Sub
    Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        Me.RecordSeparator = info.GetString("RecordSeparator")
    End Sub
#End Region

#Region "Static Methods"
    ''' <summary>
    ''' The check runs vbCrLf, then vbTab, then "|", and the first one found wins; for example,
    ''' "[a]=1|[b]=2" selects "|". ToString escapes vbCrLf in values and SetValue turns tabs into
    ''' spaces, so those two characters in the text normally come from separators.
    ''' </summary>
    Public Overloads Shared Function CreateFromString(strState As String, Optional AutoDetectRecordSep As Boolean = True) As StateSerializer
        If Not AutoDetectRecordSep Then Return StateSerializer.CreateFromString(strState, vbCrLf)
        Dim ArrSeps() As String = New String() {vbCrLf, vbTab, "|"}
        For i = 0 To ArrSeps.Count - 1
            If strState.Contains(ArrSeps(i)) Then Return StateSerializer.CreateFromString(strState, ArrSeps(i))
        Next
        Return StateSerializer.CreateFromString(strState, vbCrLf)
    End Function
    Public Overloads Shared Function CreateFromString(ByVal strState As String, ByVal strRecordSep As String) As StateSerializer
        Dim q As New StateSerializer(strState, strRecordSep)
        Return q
    End Function

    ''' <summary>
    ''' The "!ERROR!" sentinel marks failure, so a decrypted text equal to it is also treated as a
    ''' failure.
    ''' </summary>
    Private Shared Function GetValueFromKey(strKey As String, Password As String) As String
        Dim forRet As String = strKey.FromTripleDes(Password, "!ERROR!", "YOUR_INITIALIZER")
        If forRet <> "!ERROR!" Then
            Return forRet
        Else
            '' Decryption Failed!! (NOTE: We do Not Clear the words - resubmitting a blank should be OK)
            Throw New System.UnauthorizedAccessException
        End If
    End Function

    ''' <summary>
    ''' Decryption comes first, and separator detection then runs on the plaintext.
    ''' </summary>
    Public Overloads Shared Function CreateFromKey(ByVal strState As String, Password As String, Optional AutoDetectRecordSep As Boolean = True) As StateSerializer
        '' Read From Key String and Underlying Keywords w/appropriate Record Seperator for format
        Return StateSerializer.CreateFromString(GetValueFromKey(strState, Password), AutoDetectRecordSep)
    End Function

    Public Overloads Shared Function CreateFromKey(ByVal strState As String, Password As String, ByVal strRecordSep As String) As StateSerializer
        '' Read From Key String and Underlying Keywords w/appropriate Record Seperator for format
        Return StateSerializer.CreateFromString(GetValueFromKey(strState, Password), strRecordSep)
    End Function

#End Region

#Region "Types"

    <Serializable> Public Class StateObjectValue
        Implements IIndexableObject, BrareNex.Libraries.IIndexableObject(Of String)

        Public Property FieldName As String = ""
        Public Property Value As String = ""


        ''' <summary>
        ''' Nothing and DBNull become blank. Tabs become spaces, so a tab separator cannot split a
        ''' value, and values are trimmed by default.
        ''' </summary>
        Public Sub SetValue(ByVal mValue As Object, Optional TrimStrings As Boolean = True)
            If mValue Is Nothing Then
                Me.Value = ""
            ElseIf IsDBNull(mValue) Then
                Me.Value = ""
            Else
                Me.Value = mValue.ToString().Replace(vbTab, " ")
            End If
            If TrimStrings Then Me.Value = Me.Value.Trim()
        End Sub
#Region "IIndexableObject"
        ''' <summary>
        ''' KeyType is ignored, and both interfaces see FieldName as the key.
        ''' </summary>
        ReadOnly Property Key(Optional ByVal KeyType As Object = Nothing) As String Implements IIndexableObject.Key
            Get
                Return Me.FieldName
            End Get
        End Property
        Public ReadOnly Property KeyForItem() As String Implements IIndexableObject(Of String).KeyForItem
            Get
                Return Me.FieldName
            End Get
        End Property
#End Region

        Public Overrides Function ToString() As String Implements IIndexableObject(Of String).ToString
            ' vbCrLf inside a value is written as "<br />" so a vbCrLf separator does not split
            ' it; the FullString constructor turns it back.
            Return "[" & Me.FieldName & "]=" & Me.Value.Replace(vbCrLf, "<br />")
        End Function
        ''' <summary>
        ''' Returning Nothing for malformed strings lets FromString skip them instead of adding
        ''' blank entries.
        ''' </summary>
        Public Shared Function FromString(FullString As String) As StateSerializer.StateObjectValue
            If Not FullString.StartsWith("[") OrElse Not FullString.Contains("]=") Then
                Return Nothing
            Else
                Return New StateSerializer.StateObjectValue(FullString)
            End If
        End Function
        Public Sub New()
        End Sub
        Public Sub New(mFieldName As String, mValue As Object)
            Me.FieldName = mFieldName
            Me.SetValue(mValue)
        End Sub
        Public Sub New(FullString As String)
            ' Malformed input leaves FieldName and Value empty.
            If Not FullString.StartsWith("[") OrElse Not FullString.Contains("]=") Then
            Else
                Dim i As Integer = FullString.IndexOf("=")
                ' The name is the text before the first "=", and its first and last characters are
                ' then stripped: "[Color]=Red" gives "Color". A name containing "=" would be cut
                ' at that point.
                Me.FieldName = FullString.Split(New String() {"="}, StringSplitOptions.RemoveEmptyEntries)(0)
                Me.FieldName = Me.FieldName.Substring(1, Me.FieldName.Length - 2)
                ' The value is everything after the first "=", so "=" inside values survives, but
                ' trimming drops leading and trailing spaces.
                Me.Value = FullString.Substring(i + 1).Replace("<br />", vbCrLf).Trim
            End If
        End Sub

    End Class
#End Region

End Class
