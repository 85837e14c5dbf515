Imports System.IO
Namespace Reporting
	<Serializable()>
Public Class RpxReport
	Property ReportID As Int32 = -1
	Overridable Property DataSourceID As Int32 = 0
	Property ReportName As String = ""
	Property Description As String = ""
	Overridable Property ReportType As RpxReportTypeEnum = RpxReportTypeEnum.MainReport
	Property ReportStyle As RpxReportStyleEnum = RpxReportStyleEnum.Listing
	Property Content As Byte() = Nothing

	''' <summary>
	''' Content is an array, so the same byte array reference is shared with RptObj rather than
	''' duplicated.
	''' </summary>
	Public Overridable Sub CopyFrom(RptObj As RpxReport)
		ReportID = RptObj.ReportID
		ReportName = RptObj.ReportName
		Description = RptObj.Description
		DataSourceID = RptObj.DataSourceID
		ReportType = RptObj.ReportType
		ReportStyle = RptObj.ReportStyle
		Content = RptObj.Content
	End Sub

	''' <summary>
	''' The order must match the first seven columns built by GeneratePrrDataset in RpxReportExt.
	''' Subclasses append their own values after these.
	''' </summary>
	Overridable Function ToObjectArray() As List(Of Object)
		Dim tmpContent As Byte() = Content
		Return New List(Of Object)({ReportID, DataSourceID, ReportName, Description, ReportType, ReportStyle, tmpContent})
	End Function

	''' <summary>
	''' Columns are read by name, and the numeric and enum fields are converted implicitly. Only
	''' Content tolerates DBNull, which maps it to Nothing.
	''' </summary>
	Overridable Sub LoadData(Row As DataRow)
		Me.ReportID = Row("ReportID")
		Me.DataSourceID = Row("DataSourceID")
		Me.ReportName = Row("ReportName").ToString
		Me.Description = Row("Description").ToString
		Me.ReportType = Row("ReportTypeID")
		Me.ReportStyle = Row("ReportStyleID")
		If Not IsDBNull(Row("Content")) Then
			Dim tmpContent As Byte() = Row("Content")
			Me.Content = tmpContent
		Else
			Content = Nothing
		End If
	End Sub

	Public Overrides Function ToString() As String
		Return ReportName
	End Function

#Region "Rpx .rpx file support"

	Public Sub ImportRpx(FN As String)			'Initialize Rpx from .Rpx file (Replace old Rpx object if already loaded)
		Content = IO.File.ReadAllBytes(FN)
	End Sub

	''' <summary>
	''' Content must be set, because WriteAllBytes rejects a null array.
	''' </summary>
	Public Sub ExportRpx(FN As String)			'Export .Rpx file of object and save to file
		IO.File.WriteAllBytes(FN, Content)
	End Sub

	''' <summary>
	''' With no Content, returns Nothing or an empty report depending on the flag. Otherwise Content
	''' is parsed as XML layout.
	''' </summary>
	Public Function ToBlankActiveReport(Optional ByVal ReturnBlankIfNoContents As Boolean = False) As DataDynamics.ActiveReports.ActiveReport
		If Content Is Nothing Then
			If ReturnBlankIfNoContents Then
				Return New DataDynamics.ActiveReports.ActiveReport
			Else
				Return Nothing
			End If
		End If

		Dim ar As New DataDynamics.ActiveReports.ActiveReport
		ar.LoadLayout(New System.Xml.XmlTextReader(New MemoryStream(Content)))
		Return ar

	End Function

#End Region

	<Serializable()>
	Public Class RpxSubReport
		Inherits RpxReport

		Property SectionName As String = ""
		Property SubReportName As String = ""

		''' <summary>
		''' Sets the type to SubReport at construction. LoadData or CopyFrom later overwrite it from
		''' the source.
		''' </summary>
		Public Sub New()
			MyBase.New()
			ReportType = RpxReportTypeEnum.SubReport
		End Sub

		''' <summary>
		''' Produces nine values, the base seven followed by the two section names, which is the
		''' column order of the SubReports table.
		''' </summary>
		Public Overrides Function ToObjectArray() As List(Of Object)
			Dim RowArr As List(Of Object) = MyBase.ToObjectArray
			RowArr.Add(SectionName)
			RowArr.Add(SubReportName)
			Return RowArr
		End Function

		Public Overrides Sub LoadData(Row As DataRow)
			MyBase.LoadData(Row)
			SectionName = Row("SectionName").ToString
			SubReportName = Row("SubReportName").ToString
		End Sub
	End Class

End Class

End Namespace
