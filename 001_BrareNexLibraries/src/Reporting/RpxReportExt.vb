Imports System.IO
Namespace Reporting
	''' <summary>
	''' Adds a category and a list of sub-reports to a report and stores the whole set as an XML
	''' DataSet. The DataSet has one main-report row and one row per sub-report.
	''' </summary>
	<Serializable()>
Public Class RpxReportExt
	Inherits RpxReport
#Region "Public Variables"
	Private _SubReports As New List(Of RpxSubReport)
	Property CategoryID As Int16 = -1
	Property Category As String = ""
	''' <summary>
	''' Only the reference is read-only, so callers can still add or remove items in the list.
	''' </summary>
	Public ReadOnly Property SubReports As List(Of RpxSubReport)
			Get
				Return _SubReports
			End Get
	End Property
#End Region
#Region "Load/Save"
	''' <summary>
	''' The typed schema is built before ReadXml so the loaded values arrive as the declared column
	''' types.
	''' </summary>
	Public Sub LoadFrom(prrFile As String)
		Dim ds As DataSet = GeneratePrrDataset()
		ds.ReadXml(prrFile)
		LoadFrom(ds)
	End Sub
	Public Sub LoadFrom(RpxContent As Byte())
		Dim ds As DataSet = GeneratePrrDataset()
		Dim ms As New MemoryStream(RpxContent)
		ds.ReadXml(ms)
		ms.Close()
		LoadFrom(ds)
	End Sub
	''' <summary>
	''' Reads only the first row of table 0, which must exist. The existing sub-reports are cleared,
	''' and each row of table 1 becomes a new RpxSubReport.
	''' </summary>
	Public Sub LoadFrom(ds As DataSet)
		CategoryID = ds.Tables(0).Rows(0)("CategoryID")
		Category = ds.Tables(0).Rows(0)("Category").ToString
		LoadData(ds.Tables(0).Rows(0))
		_SubReports.Clear()
		For X As Integer = 0 To ds.Tables(1).Rows.Count - 1
			Dim rprt As New RpxReport.RpxSubReport
			rprt.LoadData(ds.Tables(1).Rows(X))
			_SubReports.Add(rprt)
		Next
	End Sub
	''' <summary>
	''' StreamWriter encodes the text as UTF-8, and those bytes are then parsed as XML by the
	''' byte-array overload.
	''' </summary>
	Public Sub LoadContent(Content As String)
		Dim ms As New MemoryStream, sw As New StreamWriter(ms)
		sw.Write(Content)
		sw.Flush()
		LoadFrom(ms.ToArray())
		sw.Close()
		ms = Nothing
		sw = Nothing
	End Sub
	Public Sub SaveTo(prrFile As String)
		ToDataset.WriteXml(prrFile)
	End Sub
	''' <summary>
	''' Data is replaced with a new array holding the XML.
	''' </summary>
	Public Sub SaveTo(ByRef Data As Byte())
		Dim ms As New MemoryStream
		ToDataset.WriteXml(ms)
		Data = ms.ToArray
		ms.Close()
	End Sub
	Public Function ToDataset() As DataSet
		' The row gets nine values: ToObjectArray's seven, then CategoryID and Category. VersionNo
		' is left out of the array, so DataRowCollection.Add fills it with its default of 0.
		Dim ds As DataSet = GeneratePrrDataset(), RowArr As List(Of Object) = ToObjectArray()
		RowArr.Add(CategoryID)
		RowArr.Add(Category)
		ds.Tables(0).Rows.Add(RowArr.ToArray)
		For X As Integer = 0 To SubReports.Count - 1
			ds.Tables("SubReports").Rows.Add(SubReports(X).ToObjectArray.ToArray)
		Next
		Return ds
	End Function
	Public Function ToContentString() As String
		Dim ds As DataSet = ToDataset
		Dim sw As New StringWriter
		ds.WriteXml(sw)
		Dim Content As String = sw.ToString
		sw.Close()
		Return Content
	End Function
	''' <summary>
	''' SubReports are not copied, so this object keeps its own list.
	''' </summary>
	Public Overloads Sub CopyFrom(RptObj As RpxReportExt)
		MyBase.CopyFrom(RptObj)
		CategoryID = RptObj.CategoryID
		Category = RptObj.Category
	End Sub
#End Region
#Region "Internal Functions"
	''' <summary>
	''' Both tables start with the same seven columns in the order ToObjectArray emits them.
	''' MainReport then adds CategoryID, Category and VersionNo, and SubReports adds SectionName and
	''' SubReportName.
	''' </summary>
	Private Function GeneratePrrDataset() As DataSet
		Dim ds As New DataSet("BrareNex.Report")
		ds.Tables.Add("MainReport")                    'Index 0
		ds.Tables.Add("SubReports")                    'Index 1

		For X As Integer = 0 To 1
			With ds.Tables(X)
				.Columns.Add("ReportID", GetType(Int32))
				.Columns.Add("DataSourceID", GetType(Int32))
				.Columns.Add("ReportName", GetType(String))
				.Columns.Add("Description", GetType(String))
				.Columns.Add("ReportTypeID", GetType(RpxReportTypeEnum))
				.Columns.Add("ReportStyleID", GetType(RpxReportStyleEnum))
				.Columns.Add("Content", GetType(Byte()))
			End With
		Next
		With ds.Tables("MainReport").Columns
			.Add("CategoryID", GetType(Int16)).DefaultValue = -1
			.Add("Category", GetType(String)).DefaultValue = ""
			.Add("VersionNo", GetType(Decimal)).DefaultValue = 0
		End With
		With ds.Tables("SubReports").Columns
			.Add("SectionName", GetType(String))
			.Add("SubReportName", GetType(String))
		End With

		Return ds
	End Function
#End Region
End Class
End Namespace
