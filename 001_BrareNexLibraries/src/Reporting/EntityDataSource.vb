' Turns a typed record source, either an object sequence or a ready DataTable, into DataTables
' shaped by the derived class, and builds an ActiveReports document from an RpxReportExt template.
' Derived classes supply the table layout, the per-object row filling and the field prefix for
' each DataSourceID. GenerateReport creates a main report and its subreports for each pass, gives
' each one a table through AssignDataSource and wires the subreports in through LinkSubReport. It
' then runs the main report and appends its pages to one result report.
Imports BrareNex.Libraries.Reporting.RpxReport

Namespace Reporting

#Region "Abstract Base Classes"
    Public MustInherit Class EntityDataSource(Of T)
        Implements IEntityDataSource

        ''' <summary>Geeft de Lijst met gegevens terug voor een dummy bestand</summary>
        Public MustOverride Function GetSampleData() As IEntityDataSource Implements IEntityDataSource.GetSampleData

        ''' <summary>Voeg aan de lijst de gegevens van het object toe</summary>
        Protected MustOverride Sub AddObjectToTable(ByRef Tbl As DataTable, ByVal Obj As T, ByVal DataSourceID As Integer)

        ''' <summary>Maak de tabel met de juiste kop</summary>
        Protected MustOverride Function GetBlankTable(ByVal DataSourceID As Integer) As DataTable

        ''' <summary>Retourneert de standaard prefix die aan alle velden meegegeven wordt. Dit kan enkel in samenhang met de DataSourceID</summary>
        Protected MustOverride Function GetFieldPrefix(ByVal DataSourceID As Integer) As String

        ''' <summary>Datasource kan afkomstig zijn van Entity Framework of stored prosedures. Enige voorwaarde is dat je de records kan itereren</summary>
        Public Property DataSource As IEnumerable(Of T) = New List(Of T)

        ''' <summary>Datatable kan worden gevuld vanuit een externe bron. Enige voorwaarde is dat je de records kan itereren</summary>
        Public Property DataSource_Table As DataTable = Nothing

        ''' <summary>Zet de lijst met object om in een Datatable</summary>
        Public Overridable Function ToDataTable(ByVal DataSourceID As Integer) As DataTable

            Dim Tbl As DataTable = GetBlankTable(DataSourceID)

            ' DataSource starts as an empty List, so the DataSource_Table branch runs only when a
            ' caller sets DataSource to Nothing. An empty sequence gives a table with only the
            ' header.
            If DataSource IsNot Nothing Then
                For Idx As Integer = 0 To DataSource.Count - 1
                    AddObjectToTable(Tbl, DataSource(Idx), DataSourceID)
                Next
            ElseIf DataSource_Table IsNot Nothing Then
                For Idx As Integer = 0 To DataSource_Table.Rows.Count - 1
                    AddRowToTable(DataSource_Table.Rows(Idx), Tbl, DataSourceID)
                Next
            End If

            Return Tbl
        End Function

        ''' <param name="RecordIdx">The record to be return 0=first</param>
        Public Overridable Function ToDataTable(ByVal DataSourceID As Integer, ByVal RecordIdx As Integer) As DataTable
            Dim Tbl As DataTable = GetBlankTable(DataSourceID)

            If DataSource IsNot Nothing Then
                ' RecordIdx picks a single record by position, 0 being the first, so the table
                ' holds at most one row.
                AddObjectToTable(Tbl, DataSource(RecordIdx), DataSourceID)
            ElseIf DataSource_Table IsNot Nothing Then
                Call AddRowToTable(DataSource_Table.Rows(RecordIdx), Tbl, DataSourceID)
            End If

            Return Tbl
        End Function

        Public Overridable Function ToDataTable(ByVal DataSourceID As Integer, ByVal Item As T) As DataTable
            Dim Tbl As DataTable = GetBlankTable(DataSourceID)

            AddObjectToTable(Tbl, Item, DataSourceID)

            Return Tbl
        End Function

        ''' <summary>Overload: Strongly Typed version of DataRow</summary>
        Protected Overridable Sub AddRowToTable(ByRef DatabaseRow As DataRow, ByRef Tbl As DataTable, ByVal DataSourceID As Integer)

            Dim DataRow As DataRow = Tbl.NewRow
            Dim FieldValue As Object

            ' Each source column is copied by name into the column whose caption matches within
            ' the prefix group. Source columns with no matching caption are dropped without
            ' notice.
            For ColIdx As Integer = 0 To DatabaseRow.Table.Columns.Count - 1
                FieldValue = DatabaseRow(ColIdx)
                SetFieldValue(Tbl, DataRow, DatabaseRow.Table.Columns(ColIdx).ColumnName, FieldValue, GetFieldPrefix(DataSourceID))
            Next

            'Handle multi key references between datasources (like [Region.Name] or [Order.Customer.Region.Name]).
            For ColIdx As Integer = 0 To Tbl.Columns.Count - 1
                If Tbl.Columns(ColIdx).Caption.Contains("[") Then
                    SetFieldValue(Tbl, DataRow, Tbl.Columns(ColIdx).Caption, CommonMod_Data.ToString(DatabaseRow, Tbl.Columns(ColIdx).Caption, True, ",", "|:", False), GetFieldPrefix(DataSourceID))
                End If
            Next
            Tbl.Rows.Add(DataRow)
        End Sub

        Protected Overridable Sub SetFieldValue(ByRef Tbl As DataTable, ByRef Row As DataRow, ByVal FieldName As String, ByVal Value As Object, Optional ByVal Prefix As String = "-1")
            ' The default "-1" becomes "-1.". An empty prefix skips the column-name filter
            ' entirely.
            If Prefix <> "" AndAlso Not Prefix.EndsWith(".") Then Prefix &= "." 'ensure that prefix allways ends with a period '.' 

            For ColIdx As Integer = 0 To Tbl.Columns.Count - 1
                ' The column name selects the prefix group and the caption is the field name, both
                ' compared case-insensitively. For example, prefix "Order" becomes "Order.", so
                ' the column "Order.Name" with caption "Name" receives the value for field "name".
                ' The first match wins.
                If Prefix = "" OrElse Tbl.Columns(ColIdx).ColumnName.ToLower.StartsWith(Prefix.ToLower) Then
                    If Tbl.Columns(ColIdx).Caption.ToLower = FieldName.ToLower Then
                        Row(ColIdx) = Value
                        Exit For
                    End If
                End If
            Next
        End Sub

        ''' <summary>Genereerd een report aan de hand van de meegegeven template</summary>
        Public Function GenerateReport(ByVal RpxReportObj As RpxReportExt) As DataDynamics.ActiveReports.ActiveReport

            Dim EmptyReport As New DataDynamics.ActiveReports.ActiveReport

            ' Staying at 0 means one pass with I=0. In OneRecordPerReport style it becomes
            ' Count-1, so three records give passes 0 to 2. An empty source gives -1, so there are
            ' no passes and the returned report has no pages.
            Dim NrOfIterations As Integer = 0
            If RpxReportObj.ReportStyle = RpxReportStyleEnum.OneRecordPerReport Then
                If Me.DataSource IsNot Nothing Then
                    NrOfIterations = Me.DataSource.Count - 1
                ElseIf Me.DataSource_Table IsNot Nothing Then
                    NrOfIterations = Me.DataSource_Table.Rows.Count - 1
                End If
            End If

            For I As Integer = 0 To NrOfIterations
                Dim MainReport As DataDynamics.ActiveReports.ActiveReport
                MainReport = RpxReportObj.ToBlankActiveReport(True)

                ' Sub Rpx
                Dim CurrentSubRpxReports As New List(Of RpxSubReport)
                Dim CurrentSameLevelReports As New List(Of RpxSubReport)

                ' Sub Rpt
                Dim CurrentSubReports As New List(Of DataDynamics.ActiveReports.ActiveReport)
                Dim CurrentSameLevelRpt As New List(Of DataDynamics.ActiveReports.ActiveReport)

                ' The sub-RpxReport list and the ActiveReport list are built in step, so the same
                ' index refers to the same subreport in both. The "Before" types get their data
                ' here, before the main report does. All other types get theirs after the main
                ' report.
                For x As Integer = 0 To RpxReportObj.SubReports.Count - 1
                    If RpxReportObj.SubReports(x).ReportType = RpxReportTypeEnum.SameLevelReport_Before _
                                Or RpxReportObj.SubReports(x).ReportType = RpxReportTypeEnum.SubReport_Before Then

                        CurrentSubRpxReports.Add(RpxReportObj.SubReports(x))
                        CurrentSubReports.Add(RpxReportObj.SubReports(x).ToBlankActiveReport(False))

                        AssignDataSource(CurrentSubReports(CurrentSubReports.Count - 1), CurrentSubRpxReports(CurrentSubRpxReports.Count - 1), I)
                    Else
                        CurrentSameLevelReports.Add(RpxReportObj.SubReports(x))
                        CurrentSameLevelRpt.Add(RpxReportObj.SubReports(x).ToBlankActiveReport(False))
                    End If
                Next

                ' In a style other than Listing, the main report gets only record I.
                AssignDataSource(MainReport, RpxReportObj, I)

                For x As Integer = 0 To CurrentSubReports.Count - 1
                    LinkSubReport(MainReport, CurrentSubReports(x), CurrentSubRpxReports(x))
                Next

                For x As Integer = 0 To CurrentSameLevelRpt.Count - 1
                    AssignDataSource(CurrentSameLevelRpt(x), CurrentSameLevelReports(x), I)
                    LinkSubReport(MainReport, CurrentSameLevelRpt(x), CurrentSameLevelReports(x))
                Next

                ' Pages exist only after Run, so the bookmark and the page copy have to come after
                ' this call.
                MainReport.Run()

                GeneratingReport_AddBookmark(MainReport, I)

                ' Each pass adds its pages to EmptyReport in record order, which builds one
                ' combined document.
                For pCount As Integer = 0 To MainReport.Document.Pages.Count - 1
                    EmptyReport.Document.Pages.Add(MainReport.Document.Pages(pCount))
                Next

            Next

            Return EmptyReport
        End Function

        ''' <param name="RecordIdx">This value may changes when report is returned in different formats</param>
        Public Overridable Sub GeneratingReport_AddBookmark(ByVal Rpt As DataDynamics.ActiveReports.ActiveReport, ByVal RecordIdx As Integer)
            '#Bookmarks
            Rpt.Sections(0).AddBookmark("Record #" & (RecordIdx + 1).ToString.Trim)
        End Sub

        ''' <param name="RecordIdx">In case of 'Record per Report'-Style: Pick the given record.</param>
        Private Sub AssignDataSource(ByRef Rpt As DataDynamics.ActiveReports.ActiveReport, ByRef RpxReport As RpxReport, Optional ByVal RecordIdx As Integer = 0)

            ' A Listing gets every record of its DataSourceID. Any other style gets only record
            ' RecordIdx.
            If RpxReport.ReportStyle = RpxReportStyleEnum.Listing Then
                Rpt.DataSource = Me.ToDataTable(RpxReport.DataSourceID)
            Else
                'Geen listings: Toon enkel het huidige record
                Rpt.DataSource = Me.ToDataTable(RpxReport.DataSourceID, RecordIdx)
            End If

        End Sub

        Private Sub LinkSubReport(ByRef RootReport As DataDynamics.ActiveReports.ActiveReport, ByRef SubRpt As DataDynamics.ActiveReports.ActiveReport, ByRef SubRpxReport As RpxReport)

            ' A main report is never embedded in another report, so the method stops here for that
            ' type.
            If SubRpxReport.ReportType = RpxReportTypeEnum.MainReport Then
                Exit Sub
            End If

            With DirectCast(SubRpxReport, RpxSubReport)
                ' The target is looked up by section name and then by control name. That control
                ' has to be an ActiveReports SubReport, or the DirectCast fails. If either name is
                ' blank, the subreport is left unlinked.
                If .SubReportName.Trim <> "" AndAlso .SectionName.Trim <> "" Then
                    DirectCast(RootReport.Sections(.SectionName).Controls(.SubReportName), DataDynamics.ActiveReports.SubReport).Report = SubRpt
                End If
            End With

        End Sub
    End Class
#End Region


End Namespace
