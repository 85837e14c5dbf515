' Serializable containers passed to and from report generation. ReportRequest names a report and
' category and carries its filter as raw text or as a DataListRequest, one per constructor, plus
' optional selected IDs and options. ReportFullData pairs a report definition and table with typed
' items. ReportContent carries a result as a DataSet, a DataTable or a file.
Imports BrareNex.Libraries.Reporting

Namespace TransportObjects.Reporting
    <Serializable()>
    Public Class ReportRequest
        Property ReportID As Integer = -1
        Property CategoryID As Short = -1
        Property FilterString As String = ""
        Property FilterObj As DataListRequest = Nothing
        ''' <summary>
        ''' SelectedIDs and FilterObj stay Nothing unless set, so readers check for Nothing, not an
        ''' empty list.
        ''' </summary>
        Property SelectedIDs As List(Of Integer) = Nothing
        Property PrimaryKeyField As String = ""
        Property Options As New Dictionary(Of String, Object)

        Public Sub New()

        End Sub

        Public Sub New(ByVal ID As Integer, ByVal mCategoryID As Short, ByVal strFilter As String)
            ReportID = ID
            CategoryID = mCategoryID
            FilterString = strFilter
        End Sub

        Public Sub New(ByVal ID As Integer, ByVal mCategoryID As Short, ByVal mFilter As DataListRequest)
            ReportID = ID
            CategoryID = mCategoryID
            FilterObj = mFilter
        End Sub
    End Class

    <Serializable()>
    Public Class ReportFullData(Of T)
        Property Report As RpxReportExt = Nothing
        Property DataTable As DataTable = Nothing
        Property Items As New List(Of T)
    End Class

    <Serializable()> _
    Public Class ReportContent

        Property DataSet As DataSet
        Property DataTable As DataTable
        Property File As BrareNex.Libraries.File

        Public Sub New()
            DataSet = Nothing
            DataTable = Nothing
            File = Nothing
        End Sub

        ''' <summary>
        ''' Each constructor resets all three members and then sets only the one passed in.
        ''' </summary>
        Public Sub New(ByVal Tbl As DataTable)
            DataSet = Nothing
            DataTable = Nothing
            File = Nothing
            DataTable = Tbl
        End Sub

        Public Sub New(ByVal ds As DataSet)
            DataSet = Nothing
            DataTable = Nothing
            File = Nothing
            DataSet = ds
        End Sub
    End Class
End Namespace
