Imports System.Threading

''' <summary>
''' Class handles all encryption and decryption tasks.
''' An encryption that uses junk characters.
''' </summary>
''' <remarks></remarks>
Public Class PRCrypto
    ''' <summary>
    ''' Number of output characters per input character. The first slot of each block records where
    ''' the real character sits, and the other slots hold filler.
    ''' </summary>
    Dim _BlockSize As Integer = 8
    ''' <summary>
    ''' Zero lets the output length follow the input. A larger value pads the output to at least
    ''' this many blocks, so short values give the same output length.
    ''' </summary>
    Dim _MaxLength As Integer = 0

    Public Sub New(Optional ByVal BlockSize As Integer = 8, Optional ByVal MaxLength As Integer = 0)
        _BlockSize = BlockSize
        _MaxLength = MaxLength
    End Sub

    ''' <summary>
    ''' Both orders hold the same characters: codes 32 to 64, A to Z, a to z and codes 123 to 128.
    ''' The sorted order puts codes 123 to 128 first and keeps the two alphabets apart.
    ''' </summary>
    Private Function GenerateChars(Optional ByVal Sorted As Boolean = False) As List(Of String)
        Dim CharList As New List(Of String)

        If Not Sorted Then
            'Generate list of valid characters
            For x As Integer = 32 To 64
                CharList.Add(Chr(x))
            Next

            For x As Integer = 65 To 90
                CharList.Add(CStr(Chr(x)).ToUpper)
                CharList.Add(CStr(Chr(x)).ToLower)
            Next

            For x As Integer = 123 To 128
                CharList.Add(Chr(x))
            Next
        Else
            'Generate Sorted list of valid characters
            For x As Integer = 123 To 128
                CharList.Add(Chr(x))
            Next

            For x As Integer = 32 To 64
                CharList.Add(Chr(x))
            Next

            For x As Integer = 65 To 90
                CharList.Add(CStr(Chr(x)).ToUpper)
            Next

            For x As Integer = 65 To 90
                CharList.Add(CStr(Chr(x)).ToLower)
            Next
        End If


        Return CharList
    End Function

    ''' <summary>
    ''' Walking the key backwards, each key character is removed from the list and reinserted at the
    ''' front. The result starts with the key's distinct characters in order of first appearance,
    ''' e.g. key "aba" gives "ab" followed by the rest.
    ''' </summary>
    Private Function GenerateChars(ByVal Key As String) As String
        Dim CharList As List(Of String) = GenerateChars()
        Dim KeyArr As Char() = Key.ToArray
        Dim i As Integer
        For x As Integer = KeyArr.Count - 1 To 0 Step -1
            i = CharList.IndexOf(KeyArr(x))
            If i >= 0 Then
                CharList.RemoveAt(i)
            End If
            CharList.Insert(0, KeyArr(x))
        Next

        Return FormatStr("{0}", CType(StringExt.ToString(CharList, "", "", "", "", "", ""), String))
    End Function

    Private Function JunkChars(ByVal Chars As String, ByVal NoChars As Integer) As List(Of String)
        Dim CharList As New List(Of String)
        Dim idx As Integer

        Randomize()

        For x As Integer = 1 To NoChars
            ' Int(Rnd * (Count - 1)) gives an index from 0 to Count - 2.
            idx = CType(Int((Rnd(x) * (Chars.Count - 1))), Integer)
            CharList.Add(Chars(idx))
        Next
        Return CharList
    End Function

    Friend Function Encrypt(ByVal Key As String, ByVal Value As String) As String
        'Returns Value encrypted with Key.

        Dim ActiveChars As String = GenerateChars(Key)
        Dim StaticChars As String = StringExt.ToString(GenerateChars(True), "", "", "", "", "", "")
        Dim Code As List(Of String) = Nothing

        If _MaxLength = 0 Then
            ' Every slot starts as filler; the loop below overwrites only the offset slot and the
            ' real-character slot of each block.
            Code = JunkChars(ActiveChars, Value.Length * _BlockSize)
        Else
            Code = JunkChars(ActiveChars, Math.Max(_MaxLength, Value.Length) * _BlockSize)
        End If

        Dim R As String = StrReverse(Value)


        Dim chr1 As Integer
        Dim NewOS As Integer 'New Offset
        Dim NewPos As Integer
        Randomize()
        For POS1 As Integer = 0 To R.Count - 1
            ' The character is found in the sorted list but written from the keyed list, so the
            ' key decides the substitution. Characters outside the list are encoded as a space.
            chr1 = StaticChars.IndexOf(CStr(R(POS1)))
            If chr1 < 0 Then chr1 = StaticChars.IndexOf(" ")
            'Generate New Pos
            NewOS = CType(Int(Rnd(POS1) * Math.Min(_BlockSize - 1, (ActiveChars.Length - 1 - POS1) \ (POS1 + 1))) + 1, Integer)
            NewPos = POS1 * _BlockSize + NewOS
            Code(NewPos) = ActiveChars(chr1)
            ' The offset is stored scaled by block position, e.g. block 2 with offset 3 stores
            ' ActiveChars(11), and Decrypt recovers (11 - 2) / 3 = 3.
            Code(POS1 * _BlockSize) = ActiveChars(NewOS * (POS1 + 1) + POS1)
        Next

        If _MaxLength > R.Count Then
            For POS1 As Integer = R.Count To _MaxLength - 1
                ' Padding blocks get a fixed first slot and no real character.
                Code(POS1 * _BlockSize) = ActiveChars(POS1 + 1)
            Next
        End If

        ' The trailer encodes twice the input length as an index, e.g. 5 characters give
        ' ActiveChars(10). Value.Length * 2 must stay below ActiveChars.Length.
        Code.Add(ActiveChars(Value.Length * 2))

        Return StringExt.ToString(Code, "", "", "", "", "", "")

    End Function

    Friend Function Decrypt(ByVal Key As String, ByVal CodedValue As String) As String
        Dim ActiveChars As String = GenerateChars(Key)
        Dim StaticChars As String = StringExt.ToString(GenerateChars(True), "", "", "", "", "", "")

        Dim x As Integer
        Dim R As String = ""
        Dim NewSeq As Integer
        Dim OldSeq As Integer

        ' Halving the trailer's index gives the number of real blocks, so any padding blocks after
        ' them are never read.
        NewSeq = CInt(ActiveChars.IndexOf(CodedValue(CodedValue.Length - 1)) / 2)
        For i As Integer = 0 To NewSeq - 1
            OldSeq = i * _BlockSize
            ' Undoes the scaling of the offset stored in the block's first slot, then maps the
            ' keyed character at that offset back through the sorted list.
            x = CType((ActiveChars.IndexOf(CStr(CodedValue(OldSeq))) - i) / (i + 1), Integer)
            R = R & StaticChars(ActiveChars.IndexOf(CodedValue(OldSeq + x)))
        Next

        Return StrReverse(R)

    End Function

    Public Shared Function Encrypt(ByVal Key As String, ByVal Value As String, Optional ByVal BlockSize As Integer = 8, Optional ByVal MaxLength As Integer = 0) As String
        Dim Crypto As New PRCrypto(BlockSize, MaxLength)
        Return Crypto.Encrypt(Key, Value)
    End Function

    ''' <summary>
    ''' Needs the Key and BlockSize used to encrypt. MaxLength has no effect here because the
    ''' trailer gives the length.
    ''' </summary>
    Public Shared Function Decrypt(ByVal Key As String, ByVal CodedValue As String, Optional ByVal BlockSize As Integer = 8, Optional ByVal MaxLength As Integer = 0) As String
        Dim Crypto As New PRCrypto(BlockSize, MaxLength)
        Return Crypto.Decrypt(Key, CodedValue)
    End Function

End Class
