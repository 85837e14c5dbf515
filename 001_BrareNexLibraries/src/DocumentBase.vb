''' <summary>
''' Container class that formalizes the information needed to be stored as part of documents stored.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class DocumentBase
    Inherits File

    ''' <summary>
    ''' Property obtains and sets integer identifier.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DocumentID As Integer = -1
    ''' <summary>
    ''' Property obtains and sets this file's short name (doesn't include the extension)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DocumentName As String = ""
    ''' <summary>
    ''' Obtains and sets a numeric identifier.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DocumentTypeID As Int16 = 0
    ''' <summary>
    ''' Obtains and sets a label describing the document type.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DocumentType As String = "Unknown"
    ''' <summary>
    ''' Property obtains and sets File type descriptor.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FileType As String = ""
    ''' <summary>
    ''' Property of the document record flags that the content has changed and triggers an update to the database record.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HasContentChanged As Boolean = False
    ''' <summary>
    ''' Obtains or sets a description of the file. For reasons on managing duplicate documents, this property was added. It can be used to provide a
    ''' more user-friendlier way of indicating which of the duplicate document is required, and also can be used to limit the duplicate
    ''' display data to only those documents that are needed at a particular level.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Description As String = ""
    ''' <summary>
    ''' Categorizes documents into general groupings with which they can be easily accessed.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CategoryID As Int16 = -1
    ''' <summary>
    ''' Property obtains and sets a code identifying the current state of a document.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Array Cell status [-2]:   0 = All, 1 = Document, 2=Retired</remarks>
    Public Property StatusID As Byte = 0

    Public Property AddBlankByte As Boolean = False

    Public Sub New()
    End Sub

    Public Overrides Sub LoadFromFile(ByVal mFilename As String)
        MyBase.LoadFromFile(mFilename, True)
        Me.HasContentChanged = True
    End Sub
End Class
