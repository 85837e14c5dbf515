' Supplies the shared control images as static factory functions over the project's embedded
' resources. Most sized functions pass an icon resource and the requested width to
' BrareNex.Common.GetIconImage. The fixed-size helpers such as Ok_16 or Delete_32 call those
' functions with a constant width. Other helpers return a resource directly: as an Icon, as a
' stored bitmap, or converted with ToBitmap at the icon's own size. DataSource maps a data source
' kind to an icon and renders it the same way.
Imports System
Imports BrareNex.Libraries

''' <summary>
''' Holds only Shared members, so callers use it without creating an instance.
''' </summary>
Public Class Images
    ''' <summary>
    ''' Width goes straight to GetIconImage; no size checking happens here.
    ''' </summary>
    Public Shared Function Ok(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Ok, Width)
    End Function

    Public Shared Function Cancel(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Cancel, Width)
    End Function

    Public Shared Function Apply(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Save_Apply, Width)
    End Function

    Public Shared Function NewFile(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.NewFile, Width)
    End Function

    Public Shared Function NewFile2(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.NewFile2, Width)
    End Function

    Public Shared Function NewStar(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.NewStar, Width)
    End Function

    Public Shared Function NewWindow(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.NewWindow, Width)
    End Function

    Public Shared Function Add(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Add, Width)
    End Function

    Public Shared Function Open(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Open, Width)
    End Function

    Public Shared Function Edit(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Edit, Width)
    End Function

    Public Shared Function Delete(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Delete, Width)
    End Function

    Public Shared Function Remove(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Remove, Width)
    End Function

    Public Shared Function Undelete(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Undelete, Width)
    End Function

    Public Shared Function Execute(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Execute, Width)
    End Function

    Public Shared Function Browse(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Browse, Width)
    End Function

    ''' <summary>
    ''' Merge_Old renders the Merge resource and Merge renders Merge_New, so the two return
    ''' different pictures.
    ''' </summary>
    Public Shared Function Merge_Old(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Merge, Width)
    End Function

    Public Shared Function Merge(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Merge_New, Width)
    End Function

    Public Shared Function Config(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Config, Width)
    End Function

    Public Shared Function PointOfView(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.PointOfView, Width)
    End Function

    Public Shared Function Preview(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Preview, Width)
    End Function

    Public Shared Function Print(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Print, Width)
    End Function

    Public Shared Function Excel(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Excel, Width)
    End Function

    Public Shared Function Csv(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.CsvFile, Width)
    End Function

    ''' <summary>
    ''' Same pairing as the merge functions: Refresh_Old uses Refresh and Refresh uses Refresh_New,
    ''' which the sized Refresh_16 helper picks up.
    ''' </summary>
    Public Shared Function Refresh_Old(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Refresh, Width)
    End Function

    Public Shared Function Refresh(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Refresh_New, Width)
    End Function

    Public Shared Function ShutDown(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.ShutDown, Width)
    End Function

    Public Shared Function Copy(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Copy, Width)
    End Function

    Public Shared Function Paste(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Paste, Width)
    End Function

    Public Shared Function Cut(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Cut, Width)
    End Function

    Public Shared Function Warning(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Warning, Width)
    End Function

    Public Shared Function FilterEngine(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.FilterEngine, Width)
    End Function

    Public Shared Function Dashboard(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Dashboard, Width)
    End Function

    ''' <summary>
    ''' Returns the Dashboard icon resource itself, without scaling, for places that need an Icon
    ''' rather than an Image.
    ''' </summary>
    Public Shared Function Dashboard_Icon() As System.Drawing.Icon
        Return My.Resources.Dashboard
    End Function

    ''' <summary>
    ''' Uses the same SqlServer_Icon resource that DataSource picks for SQL Server sources; OleDb
    ''' below likewise matches the OleDb case there.
    ''' </summary>
    Public Shared Function DataServer(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.SqlServer_Icon, Width)
    End Function

    Public Shared Function Database(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Database_Icon, Width)
    End Function

    Public Shared Function OleDb(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.OleDB_Icon, Width)
    End Function

    Public Shared Function ExcelFile(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.ExcelFile_Icon, Width)
    End Function

    Public Shared Function TextFile(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.TextFile_Icon, Width)
    End Function

    Public Shared Function WordDocument(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.WordDocument, Width)
    End Function

    Public Shared Function AccessFile(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.AccessFile_Icon, Width)
    End Function

    Public Shared Function HtmlFile(Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(My.Resources.Page_Html, Width)
    End Function

    ''' <summary>
    ''' The resource key is "Arrow_" followed by the enum member's name, so a member named Up is
    ''' looked up as Arrow_Up; ResourceManager.GetObject returns Nothing for a missing key, and that
    ''' Nothing then reaches the caller.
    ''' </summary>
    Public Shared Function Arrow_Icon(Direction As DirectionEnum) As System.Drawing.Icon
        Return CType(My.Resources.ResourceManager.GetObject("Arrow_" & Direction.ToString), System.Drawing.Icon)
    End Function

    ''' <summary>
    ''' Scales whatever Arrow_Icon finds, so every DirectionEnum member used here needs a matching
    ''' Arrow_ resource.
    ''' </summary>
    Public Shared Function Arrow(Direction As DirectionEnum, Width As Int32) As System.Drawing.Image
        Return BrareNex.Common.GetIconImage(Arrow_Icon(Direction), Width)
    End Function

    ''' <summary>
    ''' Returns the Image from NewFile(16) as a Bitmap through implicit narrowing conversion, so the
    ''' object GetIconImage produces must be a Bitmap at run time; every helper below that calls a
    ''' width function works the same way.
    ''' </summary>
    Public Shared Function New_16() As Bitmap
        Return NewFile(16)
    End Function

    ''' <summary>
    ''' ToBitmap converts the icon at its own stored size instead of scaling it to 16 pixels.
    ''' </summary>
    Public Shared Function NewBatch_16() As Bitmap
        Return My.Resources.tbrNew_multi16.ToBitmap
    End Function

    Public Shared Function Add_16() As Bitmap
        Return Add(16)
    End Function

    ''' <summary>
    ''' Returns the stored bitmap resource as is; the _16 suffix describes the resource, not a
    ''' scaling step.
    ''' </summary>
    Public Shared Function Insert_Horiz_16() As Bitmap
        Return My.Resources.Insert_Horiz_16
    End Function

    Public Shared Function Insert_Vert_16() As Bitmap
        Return My.Resources.Insert_Vert_16
    End Function

    Public Shared Function Edit_16() As Bitmap
        Return Edit(16)
    End Function

    Public Shared Function Open_16() As Bitmap
        Return Open(16)
    End Function

    Public Shared Function Delete_16() As Bitmap
        Return Delete(16)
    End Function

    Public Shared Function Delete_32() As Bitmap
        Return Delete(32)
    End Function

    Public Shared Function Remove_16() As Bitmap
        Return Remove(16)
    End Function

    Public Shared Function Browse_16() As Bitmap
        Return Browse(16)
    End Function

    Public Shared Function Apply_16() As Bitmap
        Return Apply(16)
    End Function

    Public Shared Function Apply_32() As Bitmap
        Return Apply(32)
    End Function

    ''' <summary>
    ''' Converted with ToBitmap at the icon's stored size rather than through GetIconImage.
    ''' </summary>
    Public Shared Function SetInactive_32() As Bitmap
        Return My.Resources.ico_SetInactive_32.ToBitmap
    End Function

    Public Shared Function Config_16() As Bitmap
        Return Config(16)
    End Function

    ''' <summary>
    ''' The back and next arrows come from stored bitmaps, not from the DirectionEnum-based
    ''' Arrow_Icon lookup above.
    ''' </summary>
    Public Shared Function Arrow_Back_16() As Bitmap
        Return My.Resources.btnBack16
    End Function

    Public Shared Function Arrow_Next_16() As Bitmap
        Return My.Resources.btnNext16
    End Function

    ''' <summary>
    ''' MoveUp and MoveDown are icon resources converted at their stored size.
    ''' </summary>
    Public Shared Function MoveUp_16() As Bitmap
        Return My.Resources.MoveUp_16.ToBitmap
    End Function

    Public Shared Function MoveDown_16() As Bitmap
        Return My.Resources.MoveDown_16.ToBitmap
    End Function

    Public Shared Function Ok_16() As Bitmap
        Return Ok(16)
    End Function

    Public Shared Function Ok_32() As Bitmap
        Return Ok(32)
    End Function

    Public Shared Function Cancel_16() As Bitmap
        Return Cancel(16)
    End Function

    Public Shared Function Cancel_32() As Bitmap
        Return Cancel(32)
    End Function

    Public Shared Function Execute_16() As Bitmap
        Return Execute(16)
    End Function

    Public Shared Function Execute_32() As Bitmap
        Return Execute(32)
    End Function

    Public Shared Function Print_16() As Bitmap
        Return Print(16)
    End Function

    Public Shared Function PrintList_32() As Bitmap
        Return My.Resources.PrintList_32.ToBitmap
    End Function

    Public Shared Function PrintSelected_32() As Bitmap
        Return My.Resources.PrintSelected_32.ToBitmap
    End Function

    Public Shared Function Denied_16() As Bitmap
        Return My.Resources.ico_AccessDenied_16.ToBitmap
    End Function

    Public Shared Function Refresh_16() As Bitmap
        Return Refresh(16)
    End Function

    ''' <summary>
    ''' The question and info images come from icon resources converted with ToBitmap, with no width
    ''' argument.
    ''' </summary>
    Public Shared Function Q_16() As Bitmap
        Return My.Resources.btnQ16.ToBitmap
    End Function

    Public Shared Function Info_16() As Bitmap
        Return My.Resources.btnInfo16.ToBitmap
    End Function

    Public Shared Function Warning_16() As Bitmap
        Return Warning(16)
    End Function

    Public Shared Function Excel_16() As Bitmap
        Return Excel(16)
    End Function

    Public Shared Function Excel_32() As Bitmap
        Return Excel(32)
    End Function

    Public Shared Function WordDocument_16() As Bitmap
        Return WordDocument(16)
    End Function

    Public Shared Function WordDocument_32() As Bitmap
        Return WordDocument(32)
    End Function

    ''' <summary>
    ''' WordDocument is the only image offered here as a 48-pixel helper.
    ''' </summary>
    Public Shared Function WordDocument_48() As Bitmap
        Return WordDocument(48)
    End Function

    Public Shared Function ShutDown_16() As Bitmap
        Return ShutDown(16)
    End Function

    Public Shared Function ShutDown_32() As Bitmap
        Return ShutDown(32)
    End Function

    ''' <summary>
    ''' The ico_ functions return the raw Icon resources that Delete, Browse, Merge_Old, Preview and
    ''' Print scale, for callers that need an Icon.
    ''' </summary>
    Public Shared Function ico_Delete() As Icon
        Return My.Resources.Delete
    End Function

    Public Shared Function ico_Browse() As Icon
        Return My.Resources.Browse
    End Function

    Public Shared Function ico_Merge() As Icon
        Return My.Resources.Merge
    End Function

    Public Shared Function ico_Preview() As Icon
        Return My.Resources.Preview
    End Function

    Public Shared Function ico_Print() As Icon
        Return My.Resources.Print
    End Function

    ''' <summary>
    ''' The 128-pixel success image reuses the Ok icon and Warning_128 reuses the Warning icon,
    ''' while Error_128 comes from its own resource at its stored size.
    ''' </summary>
    Public Shared Function Success_128() As Bitmap
        Return Ok(128)
    End Function

    Public Shared Function Warning_128() As Bitmap
        Return Warning(128)
    End Function

    Public Shared Function Error_128() As Bitmap
        Return My.Resources.imgError_128.ToBitmap
    End Function

    ''' <summary>
    ''' Picks an icon for the source kind and scales it to ImgSize, 32 pixels unless given; for
    ''' example SqlServer with ImgSize 16 renders SqlServer_Icon at width 16.
    ''' </summary>
    Public Shared Function DataSource(Source As DataSourceTypeEnum, Optional ImgSize As Int16 = 32) As System.Drawing.Image
        Dim MyImage As System.Drawing.Icon = Nothing
        Select Case Source
            Case DataSourceTypeEnum.SqlServer
                MyImage = My.Resources.SqlServer_Icon

            Case DataSourceTypeEnum.XML
                MyImage = My.Resources.XML_Icon

            Case DataSourceTypeEnum.OleDb
                MyImage = My.Resources.OleDB_Icon

            ' ODBC sources share the generic Database_Icon, the same one the Database function
            ' returns.
            Case DataSourceTypeEnum.ODBC
                MyImage = My.Resources.Database_Icon

            Case DataSourceTypeEnum.JSON
                MyImage = My.Resources.JSON

            Case DataSourceTypeEnum.Access
                MyImage = My.Resources.AccessFile_Icon

            Case DataSourceTypeEnum.Excel
                ' Excel and CSV sources reuse the Excel and CsvFile icons behind the Excel and Csv
                ' functions.
                MyImage = My.Resources.Excel

            Case DataSourceTypeEnum.CSV
                MyImage = My.Resources.CsvFile

            Case DataSourceTypeEnum.FixedText
                MyImage = My.Resources.TextFile_Icon

            ' SQL scripts are the one case that bypasses GetIconImage: the SqlFile_32b resource is
            ' redrawn into a new ImgSize by ImgSize bitmap, so the result is always square.
            Case DataSourceTypeEnum.SqlScript
                Return New Bitmap(My.Resources.SqlFile_32b, ImgSize, ImgSize)

            ' Any other DataSourceTypeEnum value falls back to the NewFile icon.
            Case Else
                MyImage = My.Resources.NewFile

        End Select
        ' The Int16 ImgSize widens to the Int32 width that the sized functions also pass to
        ' GetIconImage.
        Return BrareNex.Common.GetIconImage(MyImage, ImgSize)
    End Function

End Class
