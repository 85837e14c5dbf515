Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Security
''' <summary>
''' PRCrypto hides each character of the reversed value in a block of BlockSize filler characters
''' drawn from a key-derived alphabet. One position in each block holds the substituted character,
''' and the block's first position records where that character sits, so Decrypt needs the same key
''' and BlockSize to read it back.
''' </summary>
Public Class PRCrypto
    ''' <summary>
    ''' This is the width of each block, and each block carries one character of the value.
    ''' </summary>
    Private _BlockSize As Integer = 8
    ''' <summary>
    ''' When this is nonzero and not smaller than the value's length, the output is padded to this
    ''' many blocks, so shorter values give output of the same size; zero sizes the output by the
    ''' value alone.
    ''' </summary>
    Private _MaxLength As Integer = 0 '' Max Possible Length

    Public Sub New(Optional BlockSize As Integer = 8, Optional MaxLength As Integer = 0)
        Me._BlockSize = BlockSize
        Me._MaxLength = MaxLength
    End Sub

    ''' <summary>
    ''' Both orders hold the same 91 characters and differ only in sequence. The unsorted order
    ''' seeds the key alphabet, while the sorted order gives the index each plaintext character is
    ''' encoded by.
    ''' </summary>
    Private Function GenerateChars(Optional ByVal Sorted As Boolean = False) As List(Of String)
        Dim lst As New List(Of String)
        If Not Sorted Then
            For i = 32 To 64
                lst.Add(Chr(i))
            Next
            '' Upper
            For i = 65 To 90
                ' Here each uppercase letter is followed at once by its lowercase form, unlike the
                ' sorted branch, which lists all uppercase letters before any lowercase.
                lst.Add(Chr(i).ToString().ToUpper)
                lst.Add(Chr(i).ToString().ToLower)
            Next

            '' Symbols
            For i = 123 To 128
                lst.Add(Chr(i))

            Next
        Else
            '' Symbols
            For i = 123 To 128
                lst.Add(Chr(i))

            Next
            For i = 32 To 64
                lst.Add(Chr(i))
            Next

            For i = 65 To 90
                lst.Add(Chr(i).ToString().ToUpper)
            Next
            For i = 65 To 90
                lst.Add(Chr(i).ToString().ToLower)
            Next
        End If

        Return lst

    End Function
    ''' <summary>
    ''' The key's characters are moved to the front of the default alphabet in the order they first
    ''' appear in the key. Walking the key backwards and inserting at index 0 removes repeats, e.g.
    ''' key "aba" starts the result with "ab". Key characters outside the alphabet are added as
    ''' well. Every character in the result is unique, which Decrypt relies on when it maps
    ''' characters back to positions with IndexOf.
    ''' </summary>
    Private Function GenerateChars(ByVal Key As String) As String
        Dim lst As List(Of String) = GenerateChars()
        Dim arr() As Char = Key.ToArray()
        For i As Integer = arr.Count - 1 To 0 Step -1
            Dim idx As Integer = lst.IndexOf(arr(i))
            If idx >= 0 Then
                lst.RemoveAt(idx)
            End If
            lst.Insert(0, arr(i))
        Next

        Return FormatStr("{0}", String.Join("", lst))
    End Function

    Private Function JunkChars(ByVal Chars As String, NoChars As Integer) As List(Of String)
        Dim lstJunk As New List(Of String)
        Randomize()
        For i As Integer = 1 To NoChars
            ' Int(Rnd * (Count - 1)) gives indexes from 0 to Count - 2, so the filler never uses
            ' the last character of the key alphabet.
            Dim idx As Integer = Int(Rnd(i) * (Chars.Count - 1))
            lstJunk.Add(Chars(idx))
        Next
        Return lstJunk
    End Function


    ''' <summary>
    ''' This is a substitution: a character at index n of the sorted alphabet is written as
    ''' strKey(n). The value is encoded reversed, and Decrypt reverses it back.
    ''' </summary>
    Friend Function Encrypt(ByVal Key As String, ByVal Value As String) As String
        Dim strKey As String = Me.GenerateChars(Key)
        Dim strChars As String = String.Join("", Me.GenerateChars(True))
        Dim strEncrypted As List(Of String) = Nothing
        ' Buffer size example: with BlockSize 8 and a 3-character value, MaxLength 5 gives 40
        ' filler characters, while MaxLength 0 or 2 gives 24.
        If Me._MaxLength = 0 OrElse Value.Length > Me._MaxLength Then
            strEncrypted = Me.JunkChars(strKey, Value.Length * Me._BlockSize)
        Else
            strEncrypted = Me.JunkChars(strKey, Me._MaxLength * Me._BlockSize)
        End If

        Dim strValue As String = StrReverse(Value)
        Randomize()

        For i As Integer = 0 To strValue.Count - 1
            Dim idx As Integer = strChars.IndexOf(CStr(strValue(i)))
            ' Characters outside the alphabet are encoded as a space, so they decrypt as spaces.
            If idx < 0 Then
                idx = strChars.IndexOf(" ")
            End If


            ' The offset lies between 1 and BlockSize - 1, which keeps the character inside block
            ' i and off its first position. The second bound keeps offset*(i+1)+i at or below
            ' strKey.Length - 1, so the header index on the next lines stays in range.
            Dim intOffset As Integer = Int(Rnd(i) * Math.Min(Me._BlockSize - 1, (strKey.Length - 1 - i) \ (i + 1))) + 1
            strEncrypted(i * Me._BlockSize + intOffset) = strKey(idx)
            ' The block header encodes the offset: for i = 2 and offset 3 it writes strKey(11),
            ' and Decrypt recovers (11 - 2) / 3 = 3.
            strEncrypted(i * Me._BlockSize) = strKey(intOffset * (i + 1) + i)
        Next

        '' Mask the rest
        If Me._MaxLength > strValue.Count Then
            ' Padding blocks after the value also get a header character, strKey(i + 1), so they
            ' are not left as plain filler at that position.
            For i = strValue.Count To Me._MaxLength - 1
                strEncrypted(i * Me._BlockSize) = strKey(i + 1)
            Next
        End If

        '' put in length as kev element
        strEncrypted.Add(strKey(Value.Length * 2))

        ' The output is BlockSize characters per block plus one trailing character,
        ' strKey(Value.Length * 2), which carries the length. Value.Length * 2 must therefore be
        ' smaller than the key alphabet's length.
        Return String.Join("", strEncrypted)
    End Function
    ''' <summary>
    ''' Only BlockSize is used here; the block count comes from the trailing character, so MaxLength
    ''' padding blocks are never read.
    ''' </summary>
    Friend Function Decrypt(ByVal Key As String, ByVal CodedValue As String) As String
        Dim strKey As String = Me.GenerateChars(Key)
        Dim strChars As String = String.Join("", Me.GenerateChars(True))
        Dim strPlainText As String = ""

        ' If the trailing character sits at key-alphabet index 10, the length is 5. Encrypt always
        ' writes an even index, so the division is exact.
        Dim intLength As Integer = strKey.IndexOf(CodedValue(CodedValue.Length - 1)) / 2

        For i As Integer = 0 To intLength - 1
            Dim k As Integer = i * Me._BlockSize
            ' This inverts Encrypt's header formula, header index = offset*(i+1)+i.
            Dim intOffset As Integer = (CInt(strKey.IndexOf(CStr(CodedValue(k)))) - i) / (i + 1)

            ' The character's position in strKey is used as an index into the sorted alphabet,
            ' which undoes the substitution.
            strPlainText = strPlainText & strChars(strKey.IndexOf(CodedValue(k + intOffset)))
        Next
        Return StrReverse(strPlainText)
    End Function

    ''' <summary>
    ''' The shared entry points build an instance with the given settings. Decrypt must be called
    ''' with the same Key and BlockSize that were used to encrypt.
    ''' </summary>
    Public Shared Function Encrypt(ByVal Key As String, ByVal Value As String, Optional BlockSize As Integer = 8, Optional MaxLength As Integer = 0) As String
        Dim CryptoG As New PRCrypto(BlockSize, MaxLength)

        Return CryptoG.Encrypt(Key, Value)
    End Function
    Public Shared Function Decrypt(ByVal Key As String, ByVal CodedValue As String, Optional BlockSize As Integer = 8, Optional MaxLength As Integer = 0) As String
        Dim CryptoG As New PRCrypto(BlockSize, MaxLength)

        Return CryptoG.Decrypt(Key, CodedValue)
    End Function
End Class
''' <summary>
''' These static helpers derive cipher keys by hashing password strings. Each string form is the
''' Base64 of the matching byte form.
''' </summary>
Public Class Encryption
#Region "TripleDES"
    ''' <summary>
    ''' The key is the 16-byte MD5 hash of the UTF-8 key string. ECB mode takes no IV, so only the
    ''' key string has to match on decryption.
    ''' </summary>
    Public Shared Function EncryptTripleDes_ToBytes(ByVal Value As String, ByVal Key As String) As Byte()
        Dim UE As UTF8Encoding = New UTF8Encoding
        Dim HashGen As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
        Dim TDES As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
        Dim Hash() As Byte = Nothing
        Dim BuffIn() As Byte = Nothing
        Dim BuffOut() As Byte = Nothing

        '' Set the Key
        Hash = HashGen.ComputeHash(UE.GetBytes(Key))
        TDES.Key = Hash

        '' Set Properties
        TDES.Mode = CipherMode.ECB
        TDES.Padding = PaddingMode.PKCS7

        '' Input is converted into a byte array
        BuffIn = UE.GetBytes(Value)

        '' Process the Encryption
        Try
            Dim ITransf As ICryptoTransform
            ITransf = TDES.CreateEncryptor
            BuffOut = ITransf.TransformFinalBlock(BuffIn, 0, BuffIn.Length)
        Catch ex As Exception
            ' On failure the method returns a one-element byte array rather than Nothing, so
            ' EncryptTripleDes_ToString still produces Base64.
            Return New Byte(0) {}
        Finally
            ' Clear runs whether or not the transform succeeded, releasing the providers'
            ' resources.
            TDES.Clear()
            HashGen.Clear()
        End Try

        '' Return the array of encrypted bytes
        Return BuffOut
    End Function

    Public Shared Function EncryptTripleDes_ToString(ByVal Value As String, ByVal Key As String) As String
        Return Convert.ToBase64String(EncryptTripleDes_ToBytes(Value, Key))

    End Function

    ''' <summary>
    ''' Convert.FromBase64String runs outside the Try in DecryptTripleDes_FromBytes, so malformed
    ''' Base64 throws instead of returning ErrorString.
    ''' </summary>
    Public Shared Function DecryptTripleDes_FromString(ByVal CodedValue As String, ByVal Key As String, Optional ByVal ErrorString As String = "!ERROR!") As String
        Return DecryptTripleDes_FromBytes(Convert.FromBase64String(CodedValue), Key, ErrorString)
    End Function

    ''' <summary>
    ''' Any failure inside the transform, such as a wrong key causing a padding error, returns
    ''' ErrorString instead of throwing.
    ''' </summary>
    Public Shared Function DecryptTripleDes_FromBytes(ByVal CodedValue() As Byte, ByVal Key As String, Optional ByVal ErrorString As String = "!ERROR!") As String
        Dim UE As UTF8Encoding = New UTF8Encoding
        Dim HashGen As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
        Dim TDES As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
        Dim Hash() As Byte = Nothing
        Dim BuffOut() As Byte = Nothing

        '' Set the Key
        Hash = HashGen.ComputeHash(UE.GetBytes(Key))
        TDES.Key = Hash

        '' Set Properties
        TDES.Mode = CipherMode.ECB
        TDES.Padding = PaddingMode.PKCS7

        '' Execute the Cipher (Decryption)
        Try
            Dim ITransf As ICryptoTransform
            ITransf = TDES.CreateDecryptor
            BuffOut = ITransf.TransformFinalBlock(CodedValue, 0, CodedValue.Length)

        Catch ex As Exception
            Return ErrorString
        Finally
            TDES.Clear()
            HashGen.Clear()
        End Try

        '' Return the Decrypted Byte Array as String
        Return UE.GetString(BuffOut)
    End Function


#End Region


    ''' <summary>
    ''' RijndaelManaged defaults apply: a 256-bit key, a 128-bit block, and CBC mode with PKCS7
    ''' padding. The plaintext is encoded as UTF-16, so the decrypting side decodes with
    ''' Encoding.Unicode.
    ''' </summary>
    Public Shared Function EncryptRijndael_ToBytes(ByVal plaintext As String, ByVal Key As String, Optional ByVal InitVector As String = "") As Byte()
        ' Convert the plaintext string to a byte array. 
        Dim plaintextBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(plaintext)

        ' Create the Rijndael object. 
        Dim rijndael As System.Security.Cryptography.SymmetricAlgorithm = New System.Security.Cryptography.RijndaelManaged

        ' KeySize \ 8 is 32 bytes, but SHA-1 gives only 20, so TruncateHash zero-fills the last
        ' 12.
        rijndael.Key = TruncateHash(Key, rijndael.KeySize \ 8)
        ' BlockSize \ 8 is 16 bytes, so the 20-byte hash of InitVector is cut to its first 16.
        ' Decryption must be given the same InitVector.
        rijndael.IV = TruncateHash(InitVector, rijndael.BlockSize \ 8)


        Dim memStream As MemoryStream = New MemoryStream
        Dim encStream As CryptoStream = New CryptoStream(memStream, rijndael.CreateEncryptor, CryptoStreamMode.Write)
        ' Use the  encoder to write the byte array to the stream. 
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
        ' FlushFinalBlock writes the padded last block; without it memStream would lack the final
        ' block of ciphertext.
        encStream.FlushFinalBlock()

        ' Convert the encrypted stream to a byte array. 
        Return memStream.ToArray
    End Function


    Public Shared Function EncryptRijndael_ToString(ByVal plaintext As String, ByVal Key As String, Optional ByVal InitVector As String = "") As String
        ' Retrieve the ciphertext string. 
        Return System.Convert.ToBase64String(EncryptRijndael_ToBytes(plaintext, Key, InitVector))
    End Function

    ''' <summary>
    ''' Any failure, including a mismatched Key or InitVector, returns ErrorString instead of
    ''' throwing.
    ''' </summary>
    Public Shared Function DecryptRijndael_FromBytes(ByVal encryptedBytes() As Byte, ByVal Key As String, Optional ByVal InitVector As String = "", Optional ByVal ErrorString As String = "!ERROR!") As String
        Try


            ' Create the Rijndael object. 
            Dim rijndael As System.Security.Cryptography.SymmetricAlgorithm = New System.Security.Cryptography.RijndaelManaged


            ' Set the properties for the Rijndael object using the Key and IV 
            rijndael.Key = TruncateHash(Key, rijndael.KeySize \ 8)
            rijndael.IV = TruncateHash(InitVector, rijndael.BlockSize \ 8)

            Dim memStream As MemoryStream = New MemoryStream
            Dim encStream As CryptoStream = New CryptoStream(memStream, rijndael.CreateDecryptor, CryptoStreamMode.Write)
            ' Use the  decoder to write the byte array to the stream. 
            encStream.Write(encryptedBytes, 0, encryptedBytes.Length)
            encStream.FlushFinalBlock()

            ' Convert the plaintext stream to a string. 
            Return System.Text.Encoding.Unicode.GetString(memStream.ToArray)
        Catch ex As Exception
            Return ErrorString
        End Try
    End Function

    ''' <summary>
    ''' Base64 decoding happens before the Try in DecryptRijndael_FromBytes, so invalid Base64
    ''' throws.
    ''' </summary>
    Public Shared Function DecryptRijndael_FromString(ByVal encryptedtext As String, ByVal Key As String, Optional ByVal InitVector As String = "", Optional ByVal ErrorString As String = "!ERROR!") As String
        Dim EncryptedArr() As Byte

        EncryptedArr = System.Convert.FromBase64String(encryptedtext)
        Return DecryptRijndael_FromBytes(EncryptedArr, Key, InitVector, ErrorString)
    End Function

    ''' <summary>
    ''' The key text is hashed as UTF-16. ReDim Preserve keeps the first min(20, length) hash bytes
    ''' and zero-fills the rest; for example, length 32 gives 20 hash bytes followed by 12 zeros.
    ''' </summary>
    Friend Shared Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()
        Dim sha1 As System.Security.Cryptography.SHA1CryptoServiceProvider = New System.Security.Cryptography.SHA1CryptoServiceProvider

        ' Hash the key.  
        Dim keyBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Truncate or pad the hash.  
        ReDim Preserve hash(length - 1)
        Return hash
    End Function
End Class

End Namespace
