Imports System.IO
Imports C1.C1Zip
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Compression Class contains functions to compress different content using different compression levels
''' </summary>
''' <remarks></remarks>
Public Class Compression

  Private _CompressionLevel As CompressionLevelEnum

  ''' <summary>
  ''' Boolean value used to decide whether to use the best compression algorithm or not
  ''' </summary>
  ''' <param name="UseBestCompression"></param>
  ''' <remarks></remarks>
  Public Sub New(Optional UseBestCompression As Boolean = True)
    _CompressionLevel = CType(-1, CompressionLevelEnum)
    If UseBestCompression Then _CompressionLevel = CompressionLevelEnum.BestCompression
  End Sub

  ''' <summary>
  ''' Integer value used to decide which compression level to use (0 = Store, 1 = best speed, 9 = best compression, -1 = default)
  ''' </summary>
  ''' <param name="Level"></param>
  ''' <remarks></remarks>
  Public Sub New(Level As Integer)
    If Level = -1 Or Level = 0 Or Level = 1 Or Level = 9 Then
      _CompressionLevel = CType(Level, CompressionLevelEnum)
    Else
      _CompressionLevel = CType(-1, CompressionLevelEnum)
    End If
  End Sub

  ''' <summary>
  ''' Function used to compress a string variable
  ''' </summary>
  ''' <param name="strValue"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function Compress(strValue As String) As Byte()
    Dim stream As New MemoryStream

    Dim target As New C1ZStreamWriter(stream, _CompressionLevel)
    Dim writer As StreamWriter
    Try
      writer = New StreamWriter(target)
      writer.Write(strValue)
      writer.Flush()
      target.Close()
      Return stream.ToArray
    Catch ex As Exception
      Throw ex
    Finally
      target.Close()
      target = Nothing
      stream = Nothing
    End Try

  End Function

  ''' <summary>
  ''' Function used to compress a datatable variable
  ''' </summary>
  ''' <param name="Tbl"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function Compress(ByRef Tbl As DataTable) As Byte()
    Return CompressObject(Tbl)
  End Function

  ''' <summary>
  ''' Function used to compress a dataset variable
  ''' </summary>
  ''' <param name="ds"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function Compress(ByRef ds As DataSet) As Byte()
    Return CompressObject(ds)
  End Function

  ''' <summary>
  ''' Function used to compress a datatable variable being saved as the passed filename 
  ''' </summary>
  ''' <param name="Tbl"></param>
  ''' <param name="FN"></param>
  ''' <remarks></remarks>
  Public Sub Compress(ByRef Tbl As DataTable, FN As String)
    CompressObject(Tbl, FN)
  End Sub

  ''' <summary>
  ''' Function used to compress a dataset variable being saved as the passed filename 
  ''' </summary>
  ''' <param name="ds"></param>
  ''' <param name="FN"></param>
  ''' <remarks></remarks>
  Public Sub Compress(ByRef ds As DataSet, FN As String)
    CompressObject(ds, FN)
  End Sub


  ''' <summary>
  ''' Function used to compress a variable that can be a datatable or a dataset
  ''' </summary>
  ''' <param name="Obj"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CompressObject(Obj As Object) As Byte()
    Dim stream As New MemoryStream
    Dim bf As New BinaryFormatter()
    Dim gzo As C1ZStreamWriter

    Try
      gzo = New C1ZStreamWriter(stream, _CompressionLevel)
      bf.Serialize(gzo, Obj)
      gzo.Close()
      Return stream.ToArray()
    Catch ex As Exception
      Throw ex
    Finally
      gzo = Nothing
      stream.Close()
      stream = Nothing
    End Try

  End Function

  ''' <summary>
  ''' Function used to compress a variable that can be a datatable or a dataset being saved as the passed file name
  ''' </summary>
  ''' <param name="Obj"></param>
  ''' <param name="FN"></param>
  ''' <remarks></remarks>
  Public Sub CompressObject(Obj As Object, FN As String)
    Dim fs As FileStream = Nothing
    Dim bf As New BinaryFormatter()
    Dim gzo As C1ZStreamWriter

    Try
      fs = New FileStream(FN, FileMode.Create)
      gzo = New C1ZStreamWriter(fs, _CompressionLevel)
      bf.Serialize(gzo, Obj)
      gzo.Close()
    Catch ex As Exception
      Throw ex
    Finally
      If fs IsNot Nothing Then fs.Close()
      gzo = Nothing
      fs = Nothing
    End Try
  End Sub


  ''' <summary>
  ''' Function used to extract a compressed string
  ''' </summary>
  ''' <param name="Data"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ExtractString(ByRef data() As Byte) As String
    Dim stream As MemoryStream
    Dim source As C1ZStreamReader
    Dim reader As StreamReader

    Try
      stream = New MemoryStream(data)
      source = New C1ZStreamReader(stream)
      reader = New StreamReader(source)
      Return reader.ReadToEnd
    Catch ex As Exception
      Throw ex
    Finally
      reader = Nothing
      source = Nothing
      If stream IsNot Nothing Then stream.Close()
      stream = Nothing
    End Try


  End Function

  ''' <summary>
  ''' Function used to extract a datatable from a compressed byte array
  ''' </summary>
  ''' <param name="data"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ExtractDataTable(ByRef data() As Byte) As DataTable
    Return CType(ExtractData(data), DataTable)
  End Function

  ''' <summary>
  ''' Function used to extract a dataset from a compressed byte array
  ''' </summary>
  ''' <param name="data"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ExtractDataSet(ByRef data() As Byte) As DataSet
    Return CType(ExtractData(data), DataSet)
  End Function

  ''' <summary>
  ''' Function used to extract a datatable from a compressed file
  ''' </summary>
  ''' <param name="FN"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ExtractDataTable(FN As String) As DataTable
    Return CType(ExtractData(FN), DataTable)
  End Function

  ''' <summary>
  ''' Function used to extract a dataset from a compressed file
  ''' </summary>
  ''' <param name="FN"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ExtractDataSet(FN As String) As DataSet
    Return CType(ExtractData(FN), DataSet)
  End Function


  ''' <summary>
  ''' Function used to extract data which can either be a datatable or a dataset from a compressed byte array
  ''' </summary>
  ''' <param name="data"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ExtractData(ByRef data() As Byte) As Object
    Dim stream As MemoryStream
    Dim source As C1ZStreamReader
    Dim bf As BinaryFormatter

    Try
      stream = New MemoryStream(data)
      source = New C1ZStreamReader(stream)
      bf = New BinaryFormatter()

      Return bf.Deserialize(source)
    Catch ex As Exception
      Throw ex
    Finally
      bf = Nothing
      source = Nothing
      If stream IsNot Nothing Then stream.Close()
      stream = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Function used to extract data which can either be a datatable or a dataset from a compressed file
  ''' </summary>
  ''' <param name="FN"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ExtractData(ByRef FN As String) As Object
    Dim fs As FileStream
    Dim source As C1ZStreamReader
    Dim bf As BinaryFormatter

    Try
      fs = New FileStream(FN, FileMode.Open, FileAccess.Read, FileShare.Read)
      source = New C1ZStreamReader(fs)
      bf = New BinaryFormatter()
      Return bf.Deserialize(source)
    Catch ex As Exception
      Throw ex
    Finally
      bf = Nothing
      source = Nothing
      If fs IsNot Nothing Then fs.Close()
      fs = Nothing
    End Try
  End Function


  ''' <summary>
  ''' Copy one stream into another stream
  ''' </summary>
  ''' <param name="dstStream"></param>
  ''' <param name="srcStream"></param>
  ''' <remarks></remarks>
  Private Sub StreamCopy(dstStream As Stream, srcStream As Stream)
    Dim buf(1024 * 32) As Byte
    Dim c As Integer

    Do
      c = srcStream.Read(buf, 0, buf.Length)
      If c = 0 Then
        Exit Do
      End If
      dstStream.Write(buf, 0, c)
    Loop
    dstStream.Flush()
  End Sub

  ''' <summary>
  ''' Function used to get the compressed version of a file, which will be passed as data to a compressed file
  ''' </summary>
  ''' <param name="FN"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CompressFN(FN As String) As Byte()
    Dim stream As New MemoryStream
    Dim bf As New BinaryFormatter()
    Dim fs As FileStream = Nothing
    Dim target As C1ZStreamWriter

    Try
      fs = New FileStream(FN, FileMode.Open, FileAccess.Read)
      target = New C1ZStreamWriter(stream, _CompressionLevel)
      StreamCopy(target, fs)
      target.Close()
      Return stream.ToArray
    Catch ex As Exception
      Throw ex
    Finally
      If fs IsNot Nothing Then
        fs.Close()
        fs = Nothing
      End If
      target = Nothing

      stream.Close()
      stream = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Function used to extract a file to a certain path
  ''' </summary>
  ''' <param name="Data"></param>
  ''' <param name="FN"></param>
  ''' <remarks></remarks>
  Public Sub ExtractFN(Data() As Byte, FN As String)
    Dim stream As MemoryStream
    Dim source As C1ZStreamReader
    Dim bf As BinaryFormatter
    Dim fs As FileStream = Nothing

    Try
      stream = New MemoryStream(Data)
      fs = New FileStream(FN, FileMode.Create, FileAccess.Write)
      source = New C1ZStreamReader(stream)
      StreamCopy(fs, source)
    Catch ex As Exception
      Throw ex
    Finally
      If fs IsNot Nothing Then
        fs.Close()
        fs = Nothing
      End If
      source = Nothing
      If stream IsNot Nothing Then stream.Close()
      stream = Nothing
    End Try

  End Sub



  ''' <summary>
  ''' Function used to analyse a string or an object and compress it based on the Level
  ''' </summary>
  ''' <param name="value"></param>
  ''' <param name="Level"> 0 = Store | 1 = Fast | 9 = Best | -1 = Default</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function Compress(value As Object, Level As Integer) As Byte()
    If value Is Nothing Then Return Nothing
    Dim Cls As New Compression(Level)
    Return Cls.CompressObject(value)
  End Function

  ''' <summary>
  ''' Function used to analyse a string or an object and extract it based on the type of the compressed content
  ''' </summary>
  ''' <param name="value"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function Extract(value As Byte()) As Object
    If value Is Nothing Then Return Nothing
    Dim Cls As New Compression(True)
    Return Cls.ExtractData(value)
  End Function

  ''' <summary>
  ''' Function used to extract a compressed datatable
  ''' </summary>
  ''' <param name="value"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function Extract_AsDataTable(value As Byte()) As DataTable
    If value Is Nothing Then Return Nothing
    Dim Cls As New Compression(True)
    Return Cls.ExtractDataTable(value)
  End Function

  ''' <summary>
  ''' Function used to extract a compressed dataset
  ''' </summary>
  ''' <param name="value"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function Extract_AsDataSet(value As Byte()) As DataSet
    If value Is Nothing Then Return Nothing
    Dim Cls As New Compression(True)
    Return Cls.ExtractDataSet(value)
  End Function

  ''' <summary>
  ''' Function used to get recommended compression level based on the file type
  ''' </summary>
  ''' <param name="Filename"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetRecommendedLevel(Filename As String) As Integer
    Dim Extensions() As String = {"zip", "rar", "7z", "arj", "xlsx", "docx", "pptx", "cab", "lzh", "arc"}
    For i As Integer = 0 To Extensions.Count - 1
      If Filename.ToString.Trim.EndsWith(Extensions(i)) Then Return 0
    Next
    Return 9
  End Function

  ''' <summary>
  ''' Function used to return a list of files as one zip file
  ''' </summary>
  ''' <param name="Files"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function NewZipFile(ParamArray Files As File()) As File
    Return NewZipFile(Files, "")
  End Function

  ''' <summary>
  ''' Function used to return a list of files as one zip file
  ''' </summary>
  ''' <param name="Files"></param>
  ''' <param name="Password"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function NewZipFile(Files As File(), Password As String) As File
    Dim Stream As New MemoryStream()
    Dim ZipFile As New C1ZipFile(Stream, True) With {.CompressionLevel = CompressionLevelEnum.BestCompression, .Comment = "Report created with HR Manage.NET", .Password = Password}
    For i As Integer = 0 To Files.Count - 1
      ZipFile.Entries.Add(New MemoryStream(Files(i).GetContent), Files(i).Filename)
    Next
    Dim ZippedData() As Byte = Stream.ToArray
    ZipFile.Close()
    Dim nFile As New File With {.Filename = "CompressedFile1.zip"}
    nFile.LoadFrom(ZippedData, False, Nothing)
    nFile.FileSize = nFile.Content.Count
    ZipFile.Close()
    Return nFile
  End Function

End Class

<Serializable>
Public Class ZipFile
  Inherits File

  Private _UseBestCompression As Boolean = True
  Private _Comment As String = ""
  Private _IsLoadedInMemory As Boolean = True

  Private _ZipFilename As String = ""

  ''' <summary>
  ''' Password used to protect zip file and allow compression and decompression operations
  ''' </summary>
  ''' <value>Password</value>
  ''' <returns>Password</returns>
  ''' <remarks></remarks>
  Public Property Password As String = ""
  ''' <summary>
  ''' Constructor to create empty zip file with a Comment and many optional settings
  ''' </summary>
  ''' <param name="UseBestCompression">Use best algorithm on compression</param>
  ''' <param name="Comment">Comment to identify zip file content</param>
  ''' <param name="Pw">Password used to protect zip file and allow compression and decompression operations</param>
  ''' <remarks></remarks>
  Public Sub New(Optional UseBestCompression As Boolean = True, Optional Comment As String = "", Optional Pw As String = "")
    Password = Pw
    CreateNew(UseBestCompression, Comment)
  End Sub

  ''' <summary>
  ''' Constructor used to upload existing zip file from any location
  ''' </summary>
  ''' <param name="SourceZipFile">Target zip file location</param>
  ''' <param name="LoadIntoMemory">Set whether or not to Load zip file into memory</param>
  ''' <remarks></remarks>
  Public Sub New(SourceZipFile As String, Optional LoadIntoMemory As Boolean = True)
    If Not LoadIntoMemory AndAlso System.IO.File.Exists(SourceZipFile) Then
      ReferenceFile(SourceZipFile)
    Else
      LoadFromFile(SourceZipFile, False)
    End If
  End Sub

  ''' <summary>
  ''' Constructor to get existing zip file in memory
  ''' </summary>
  ''' <param name="SourceZipFile">Target file content</param>
  ''' <param name="Pw">Password used to decrypt file content</param>
  ''' <remarks></remarks>
  Public Sub New(SourceZipFile() As Byte, Optional Pw As String = "")
    Password = Pw
    LoadFromBytes(SourceZipFile, False)
  End Sub

  ''' <summary>
  ''' Constructor to create new zip file to be loaded in memory while adding initial files
  ''' </summary>
  ''' <param name="UseBestCompression"></param>
  ''' <param name="Comment"></param>
  ''' <param name="Files"></param>
  ''' <remarks></remarks>
  Public Sub New(UseBestCompression As Boolean, Comment As String, ParamArray Files As File())
    CreateNew(UseBestCompression, Comment)
    AddFiles(Files)
  End Sub

  ''' <summary>
  ''' Constructor to create new zip physical zip file
  ''' </summary>
  ''' <param name="TargetZipFile">Target file location</param>
  ''' <param name="UseBestCompression">Use best algorithm on compression</param>
  ''' <param name="Comment">Comment to identify zip file content</param>
  ''' <param name="Pw">Password used to protect zip file and allow compression and decompression operations</param>
  ''' <remarks></remarks>
  Public Sub New(TargetZipFile As String, UseBestCompression As Boolean, Comment As String, Optional Pw As String = "")
    Password = Pw
    _UseBestCompression = UseBestCompression
    _Comment = Comment
    _ZipFilename = TargetZipFile
    _IsLoadedInMemory = False
    Dim zfile As New C1.C1Zip.C1ZipFile(TargetZipFile, True)
    If UseBestCompression Then zfile.CompressionLevel = CompressionLevelEnum.BestCompression
    If Password <> "" Then zfile.Password = Password
    If Comment <> "" Then zfile.Comment = Comment
    zfile.Close()
  End Sub

  ''' <summary>
  ''' Subroutine used to upload existing zip file from any location
  ''' </summary>
  ''' <param name="mFilename">Target file location</param>
  ''' <param name="CompressContent">Possibility to compress file content before attaching</param>
  ''' <remarks></remarks>
  Public Overloads Sub LoadFromFile(mFilename As String, CompressContent As Boolean)
    MyBase.LoadFrom(mFilename, False)
    _IsLoadedInMemory = True
    _ZipFilename = ""
  End Sub

  ''' <summary>
  ''' Subroutine used to upload existing zip file from any location
  ''' </summary>
  ''' <param name="mFilename">Target file location</param>
  ''' <remarks></remarks>
  Public Overloads Sub LoadFromFile(mFilename As String)
    MyBase.LoadFrom(mFilename, False)
    _IsLoadedInMemory = True
    _ZipFilename = ""
  End Sub

  ''' <summary>
  ''' Function used to load zip file content into memory
  ''' </summary>
  ''' <param name="Data">File content</param>
  ''' <param name="mIsCompressed">Possibility to compress file content before attaching</param>
  ''' <remarks></remarks>
  Public Overloads Sub LoadFromBytes(Data() As Byte, Optional mIsCompressed As Boolean = True)
    MyBase.LoadFrom(Data, mIsCompressed)
    _IsLoadedInMemory = True
    _ZipFilename = ""
  End Sub


  ''' <summary>
  ''' Subroutine used to reference a zip file location without loading it in memory
  ''' </summary>
  ''' <param name="SourceZipFile"></param>
  ''' <remarks></remarks>
  Public Sub ReferenceFile(SourceZipFile As String)
    _IsLoadedInMemory = False
    _ZipFilename = SourceZipFile
    MyBase.Content = Nothing
    MyBase.FileSize = 0
    If System.IO.File.Exists(_ZipFilename) Then
      Dim fi As New IO.FileInfo(SourceZipFile)
      MyBase.FileSize = CInt(fi.Length)
    End If
  End Sub

  ''' <summary>
  ''' Function use to Get C1ZipFile Object to work on
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetZipFile() As C1ZipFile
    If _IsLoadedInMemory Then
      Return New C1ZipFile(New System.IO.MemoryStream(MyBase.Content), False) With {.Password = Password}
    Else
      Return New C1ZipFile(_ZipFilename, Not System.IO.File.Exists(_ZipFilename)) With {.Password = Password}
    End If
  End Function

  ''' <summary>
  ''' Function used to get list of files in an archive
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ListFiles() As List(Of File)
    Dim Output As New List(Of File)
    Dim zFile As C1ZipFile = GetZipFile()
    For i As Integer = 0 To zFile.Entries.Count - 1
      Dim mFile As New File
      mFile.Filename = zFile.Entries(i).FileName
      mFile.FileSize = zFile.Entries(i).SizeUncompressed
      mFile.CompressedSize = zFile.Entries(i).SizeCompressed
      Output.Add(mFile)
    Next
    zFile.Close()
    Return Output
  End Function

  ''' <summary>
  ''' Function used to get a file in an archive based on the full path selecting options on whether to read file and set result into a new file , to save file physically, or to return the physical stream
  ''' </summary>
  ''' <param name="Filename">Compressed File name (include Path of file in case of different folders)</param>
  ''' <returns>New Ziped File Object</returns>
  ''' <remarks></remarks>
  Public Function GetFile(Filename As String) As File
    Dim Output As New File
    Dim zFile As C1ZipFile = GetZipFile()
    Dim zEntry As C1ZipEntry = zFile.Entries.Item(Filename)
    If zEntry Is Nothing Then
      zFile.Close()
      Return Nothing
    End If
    Dim mStream As New MemoryStream
    Using TmpStream As Stream = zEntry.OpenReader
      TmpStream.CopyTo(mStream)
      Output.LoadFrom(mStream.ToArray, False, Nothing)
      TmpStream.Close()
    End Using
    Output.Filename = zEntry.FileName
    mStream.Close()
    zFile.Close()
    Return Output
  End Function

  ''' <summary>
  ''' Function used to get a file in an archive based on the full path selecting options on whether to read file and set result into a new file , to save file physically, or to return the physical stream
  ''' </summary>
  ''' <param name="Filename">Compressed File name (include Path of file in case of different folders)</param>
  ''' <param name="SaveTo">Decompression Folder</param>
  ''' <returns>True if extract operation is done well , False if the file Cloud not found the requested file or if an error occured while extracting this file</returns>
  ''' <remarks></remarks>
  Public Function GetFile(Filename As String, SaveTo As String) As Boolean
    Dim Output As New File
    Dim zFile As C1ZipFile = GetZipFile()
    Dim zEntry As C1ZipEntry = zFile.Entries.Item(Filename)
    If zEntry Is Nothing Then
      zFile.Close()
      Return False
    End If
    Dim mStream As New FileStream(SaveTo, FileMode.Create)
    Using TmpStream As Stream = zEntry.OpenReader
      TmpStream.CopyTo(mStream)
      mStream.Flush()
      TmpStream.Close()
    End Using
    mStream.Close()
    mStream = Nothing
    zFile.Close()
    Return True
  End Function

  ''' <summary>
  ''' Subroutine used to create empty zip file in memory with a Comment and many optional settings
  ''' </summary>
  ''' <param name="UseBestCompression">Use best algorithm on compression</param>
  ''' <param name="Comment">Comment to identify zip file content</param>
  ''' <remarks></remarks>
  Public Sub CreateNew(Optional UseBestCompression As Boolean = True, Optional Comment As String = "")
    _UseBestCompression = UseBestCompression
    _Comment = Comment
    _ZipFilename = ""
    _IsLoadedInMemory = True
    Dim Stream As New System.IO.MemoryStream()
    Dim zfile As New C1.C1Zip.C1ZipFile(Stream, True)
    If UseBestCompression Then zfile.CompressionLevel = CompressionLevelEnum.BestCompression
    If Password <> "" Then zfile.Password = Password
    If Comment <> "" Then zfile.Comment = Comment
    LoadFromBytes(Stream.ToArray, False)
    zfile.Close()
  End Sub

  ''' <summary>
  ''' Subroutine used to add new files to existing zip file in memory
  ''' </summary>
  ''' <param name="Files">List of new files</param>
  ''' <remarks></remarks>
  Public Sub AddFiles(ParamArray Files As File())
    Dim stream As New System.IO.MemoryStream()
    Dim zfile As C1ZipFile = Nothing
    If _IsLoadedInMemory Then
      stream.Write(MyBase.Content, 0, MyBase.Content.Length)
      zfile = New C1ZipFile(stream)
    Else
      zfile = New C1ZipFile(_ZipFilename, Not System.IO.File.Exists(_ZipFilename))
    End If
    If _UseBestCompression Then zfile.CompressionLevel = CompressionLevelEnum.BestCompression
    If Password <> "" Then zfile.Password = Password
    For i As Integer = 0 To Files.Count - 1
      zfile.Entries.Add(New MemoryStream(Files(i).GetContent), Files(i).Filename)
    Next
    If _IsLoadedInMemory Then LoadFromBytes(stream.ToArray, False)
    zfile.Close()
  End Sub

End Class
