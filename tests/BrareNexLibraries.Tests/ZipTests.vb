Imports LibFile = BrareNex.Libraries.File

''' <summary> Zip archives through ZipFile and Compression.NewZipFile, as the agent's zip steps use them. </summary>
Public Class ZipTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own folder, made in the
    ''' constructor and deleted in Dispose.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "bnl_zip_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Dir)
        ' Five hundred repeated letters make the first file compressible.
        IO.File.WriteAllText(Path.Combine(Dir, "a.txt"), "alpha " & New String("a"c, 500))
        IO.File.WriteAllText(Path.Combine(Dir, "b.txt"), "bravo")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
    End Sub

    Private Function P(name As String) As String
        Return Path.Combine(Dir, name)
    End Function

    <Fact>
    Public Sub PasswordZipWithComment_SavedThenOneEntryExtracted()
        Dim Zip As New ZipFile(True, "nightly backup", "s3cret")
        Zip.AddFiles(New LibFile(P("a.txt"), False), New LibFile(P("b.txt"), False))
        Zip.SaveTo(P("out.zip"))

        ' Opens the archive with Ionic.Zip directly to check that the comment and the encryption
        ' were actually written.
        Using raw = Ionic.Zip.ZipFile.Read(P("out.zip"))
            Assert.Equal("nightly backup", raw.Comment)
            Assert.True(raw("a.txt").UsesEncryption)
        End Using
        Dim Reader As New ZipFile(P("out.zip"), False) With {.Password = "s3cret"}
        ' ListFiles gives bare entry names in the order they were added.
        Assert.Equal({"a.txt", "b.txt"}, Reader.ListFiles().Select(Function(f) f.Filename).ToArray())
        ' GetFile with a target path returns True and writes the entry there.
        Assert.True(Reader.GetFile("b.txt", P("b.out")))
        Assert.Equal("bravo", IO.File.ReadAllText(P("b.out")))
    End Sub

    <Fact>
    Public Sub PlainZip_InMemory_HasNoPasswordAndGivesEntriesBack()
        ' NewZipFile builds the archive in memory, and its bytes are read back through the
        ' byte-array constructor.
        Dim Zipped As LibFile = Compression.NewZipFile(New LibFile(P("a.txt"), False), New LibFile(P("b.txt"), False))
        Dim Reader As New ZipFile(Zipped.GetContent())
        Dim a As LibFile = Reader.GetFile("a.txt")
        ' The one-argument GetFile returns the entry's exact bytes.
        Assert.Equal(IO.File.ReadAllBytes(P("a.txt")), a.GetContent())
        Assert.Equal(2, Reader.ListFiles().Count)
    End Sub

    <Fact>
    Public Sub ExistingZip_GetsMoreFilesAdded()
        Dim First As New ZipFile(True, "", "")
        First.AddFiles(New LibFile(P("a.txt"), False))
        First.SaveTo(P("grow.zip"))

        ' Saving to the same path keeps a.txt and adds b.txt, as the list below checks.
        Dim Again As New ZipFile(P("grow.zip"), True)
        Again.AddFiles(New LibFile(P("b.txt"), False))
        Again.SaveTo(P("grow.zip"))

        Dim Names = New ZipFile(P("grow.zip"), False).ListFiles().Select(Function(f) f.Filename).ToList()
        Assert.Equal({"a.txt", "b.txt"}, Names.ToArray())
    End Sub

    <Fact>
    Public Sub WrongPasswordOrMissingEntry_Fail()
        Dim Zip As New ZipFile(True, "", "right")
        Zip.AddFiles(New LibFile(P("a.txt"), False))
        Zip.SaveTo(P("locked.zip"))

        Dim Reader As New ZipFile(P("locked.zip"), False) With {.Password = "wrong"}
        ' A wrong password throws, and any exception type passes.
        Assert.ThrowsAny(Of Exception)(Sub() Reader.GetFile("a.txt", P("a.out")))
        ' A missing entry returns False rather than throwing, and the one-argument form returns
        ' Nothing.
        Assert.False(Reader.GetFile("missing.txt", P("m.out")))
        Assert.Null(New ZipFile(P("locked.zip"), True).GetFile("missing.txt"))
    End Sub
End Class
