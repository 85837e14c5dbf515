Imports System.IO

''' <summary>
''' Class respresents a document stored as an in-memory data item.
''' Marked Serializable so this class can be used for transport across a wcf/wse web connection.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class File

    Protected _IsCompressed As Boolean

    ''' <summary>
    ''' Property Obtains and sets fully-qualified file name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Filename As String = ""
    ''' <summary>
    ''' Property obtains and sets the real file size as a count of bytes.
    ''' </summary>
    ''' <value>Value must be set prior to storing compressed data</value>
    ''' <returns></returns>
    ''' <remarks>File size will always be less than or equal to the size of the array returned by the <paramref name="Content"></paramref> Property</remarks>
    Public Property FileSize As Integer = 0
    ''' <summary>
    ''' Property shows the file array size which in effect is the compressed file size
    ''' <para>It will also be the file size if IsCompressed returns False</para>
    ''' <para>Also represents the total size in memory that this class will consume.</para>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CompressedSize As Integer = 0
    ''' <summary>
    ''' Byte array containing content of file. The content may be in compressed or uncompressed form based on the value returned by the <paramref name="IsCompressed"></paramref> property.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Content As Byte() = Nothing

    ''' <summary>
    ''' Property returns True if Content property contains compressed data.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsCompressed() As Boolean
        Get
            Return _IsCompressed
        End Get
    End Property

    Public Sub SetCompressed(ByVal Value As Boolean)
        If Content Is Nothing Then
            Exit Sub
        End If

        Dim XCont As Byte() = Nothing

        If Value AndAlso Not IsCompressed Then
            XCont = Compression.Compress(Content, Compression.GetRecommendedLevel(Filename))
            _IsCompressed = True
            CompressedSize = XCont.Length
        ElseIf Not Value AndAlso IsCompressed Then
            XCont = CType(Compression.Extract(Content), Byte())
            _IsCompressed = False
        End If

        If XCont IsNot Nothing Then
            Content = XCont
        End If
    End Sub
    ''' <summary>
    ''' Sub takes a byte array and stores it as content in this instance of PRFile.
    ''' </summary>
    ''' <param name="Data">Byte array containing data</param>
    ''' <remarks>It is assumed that the data passed into this sub is compressed.</remarks>
    Public Overridable Sub LoadFromBytes(ByVal Data As Byte(), Optional ByVal mIsCompressed As Boolean = True)
        Me.Content = Data
        _IsCompressed = mIsCompressed

        If Not _IsCompressed Then
            FileSize = Data.Count
        Else
            CompressedSize = Data.Count
        End If
    End Sub

    Public Overridable Sub LoadFromFile(ByVal mFilename As String)
        LoadFromFile(mFilename, False)
    End Sub
    ''' <summary>
    ''' Sub reads the indicated file into the content property.
    ''' </summary>
    ''' <param name="mFilename">Fully-qualified file name.</param>
    ''' <remarks>
    ''' Content is loaded uncompressed unless CompressContent is True
    ''' </remarks> 
    Public Overridable Sub LoadFromFile(ByVal mFilename As String, ByVal CompressContent As Boolean)
        Try
            Content = System.IO.File.ReadAllBytes(mFilename)
            Filename = Path.GetFileName(mFilename)
            If Filename.Trim = "" Then
                Filename = Path.GetFileNameWithoutExtension(mFilename).ToString
            End If
            FileSize = Content.Length
            _IsCompressed = False
            If CompressContent Then
                SetCompressed(True)
                CompressContent = Content.Count > 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Constructor creates an instance of PRFile.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Constructor creates an instance of PRFile based on document file indicated by <paramref name="SourceFile"></paramref>
    ''' </summary>
    ''' <param name="SourceFile">Path to file to be loaded.</param>
    ''' <param name="CompressContent">Indicates if file is to be stored compressed. If True, the Content property will be loaded with the compressed data.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal SourceFile As String, Optional ByVal CompressContent As Boolean = True)
        LoadFromFile(SourceFile, CompressContent)
    End Sub
    ''' <summary>
    ''' Constructor creates an instance of PRFile based on the file detail provided in the parameters.
    ''' </summary>
    ''' <param name="mFilename">Filename of document</param>
    ''' <param name="Content">Byte array containing the data for the document. Data is assumed to be compressed.</param>
    ''' <param name="mFileSize">Raw document size (If Content is compressed, the compressed size of the content parameter will be different from this value</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal mFilename As String, ByVal Content As Byte(), ByVal mFileSize As Integer, Optional ByVal IsCompressed As Boolean = True)
        FileSize = mFileSize
        LoadFromBytes(Content, IsCompressed)
        Filename = mFilename
    End Sub
    ''' <summary>
    ''' Function returns the document contents of the instance as an array. If the embedded data is compressed, it will be extracted prior to return.
    ''' </summary>
    ''' <returns>Returns an array of bytes.</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetContent() As Byte()
        If Content Is Nothing Then
            Return Nothing
        End If
        If IsCompressed Then
            Return CType(Compression.Extract(Content), Byte())
        End If
        Return Content
    End Function
    ''' <summary>
    ''' Save document to disk at location indicated by path in <paramref name="FN"></paramref>
    ''' </summary>
    ''' <param name="FN"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SaveTo(ByVal FN As String)
        Try
            System.IO.File.WriteAllBytes(FN, GetContent)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Method saves file content into the temporary folder and then uses the shell process to open the file.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Preview()
        Try
            Dim Fn As String = My.Computer.FileSystem.GetTempFileName
            Dim mExt As Integer = Filename.LastIndexOf(".")
            Dim Extn As String = "."
            If mExt > 0 Then
                Extn = Filename.Substring(mExt)
            End If
            mExt = Fn.LastIndexOf("\")
            Fn = Fn.Substring(0, mExt + 1) + Filename.Replace(Extn, "") + "_" + Fn.Substring(mExt + 1).Replace(".tmp", Extn)
            Me.SaveTo(Fn)
            Process.Start(Fn)
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub
End Class
