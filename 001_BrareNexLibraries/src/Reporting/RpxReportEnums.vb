Namespace Reporting
    ''' <summary>
    ''' Where a report stands: the main report, a subreport in a section of it, or a report at the
    ''' same level; the _Before kinds get their data before the main report.
    ''' </summary>
    Public Enum RpxReportTypeEnum
        MainReport = 0
        SubReport = 1
        SubReport_Before = 2
        SameLevelReport = 3
        SameLevelReport_Before = 4
    End Enum

    ''' <summary>
    ''' Listing shows all records in one report; OneRecordPerReport runs the report once per record.
    ''' </summary>
    Public Enum RpxReportStyleEnum
        Listing = 0
        OneRecordPerReport = 1
    End Enum

    ''' <summary>
    ''' A source of report data that can hand out sample data for designing a report.
    ''' </summary>
    Public Interface IEntityDataSource
        Function GetSampleData() As IEntityDataSource
    End Interface
End Namespace
