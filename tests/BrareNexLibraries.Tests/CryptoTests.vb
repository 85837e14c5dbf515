''' <summary> The junk-character cipher and the TripleDES/Rijndael helpers. </summary>
Public Class CryptoTests

    <Fact>
    Public Sub PRCrypto_BothCopies_RoundTrip()
        ' Both the unqualified PRCrypto and the one under BrareNex.Libraries.Security are checked,
        ' and each must decode its own output with the same key.
        Dim Coded As String = PRCrypto.Encrypt("Key1", "HELLO 42")
        ' The coded text must differ from the input, so an encoding that changes nothing fails
        ' here.
        Assert.NotEqual("HELLO 42", Coded)
        Assert.Equal("HELLO 42", PRCrypto.Decrypt("Key1", Coded))
        Assert.Equal("HELLO 42", BrareNex.Libraries.Security.PRCrypto.Decrypt("Key1", BrareNex.Libraries.Security.PRCrypto.Encrypt("Key1", "HELLO 42")))
        Dim Longest As String = "THE QUICK BROWN FOX JUMPS OVER THE LAZY DOG 7"
        ' Repeating the same round trip 200 times only adds coverage if the encoded form can
        ' change between calls, so many varied outputs of both copies get decoded.
        For i As Integer = 1 To 200
            Assert.Equal(Longest, PRCrypto.Decrypt("Key1", PRCrypto.Encrypt("Key1", Longest)))
            Assert.Equal(Longest, BrareNex.Libraries.Security.PRCrypto.Decrypt("Key1", BrareNex.Libraries.Security.PRCrypto.Encrypt("Key1", Longest)))
        Next
        ' A value longer than MaxLength is not cut short.
        Assert.Equal("HELLO 42", PRCrypto.Decrypt("Key1", PRCrypto.Encrypt("Key1", "HELLO 42", 8, 4), 8, 4))
        Assert.Equal("HELLO 42", BrareNex.Libraries.Security.PRCrypto.Decrypt("Key1", BrareNex.Libraries.Security.PRCrypto.Encrypt("Key1", "HELLO 42", 8, 4), 8, 4))
    End Sub

    <Fact>
    Public Sub Encryption_RoundTripsAndReportsWrongKey()
        Dim Coded As String = BrareNex.Libraries.Security.Encryption.EncryptTripleDes_ToString("secret text", "k1")
        Assert.Equal("secret text", BrareNex.Libraries.Security.Encryption.DecryptTripleDes_FromString(Coded, "k1"))
        ' A wrong key returns the text !ERROR! instead of throwing.
        Assert.Equal("!ERROR!", BrareNex.Libraries.Security.Encryption.DecryptTripleDes_FromString(Coded, "k2"))

        ' Non-ASCII letters must come back unchanged, so the step from text to bytes has to keep
        ' them.
        Dim Rij As String = BrareNex.Libraries.Security.Encryption.EncryptRijndael_ToString("ünïcode", "k1", "iv")
        Assert.Equal("ünïcode", BrareNex.Libraries.Security.Encryption.DecryptRijndael_FromString(Rij, "k1", "iv"))
        ' The optional fourth argument is what comes back when decoding fails, here because of the
        ' wrong key.
        Assert.Equal("bad", BrareNex.Libraries.Security.Encryption.DecryptRijndael_FromString(Rij, "k2", "iv", "bad"))
        ' The byte-array pair is called without an iv argument and must still round-trip.
        Assert.Equal("plain", BrareNex.Libraries.Security.Encryption.DecryptRijndael_FromBytes(BrareNex.Libraries.Security.Encryption.EncryptRijndael_ToBytes("plain", "k1"), "k1"))
    End Sub
End Class
