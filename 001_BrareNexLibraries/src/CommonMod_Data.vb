Imports BrareNex.Common
Imports BrareNex.Common.Extensions
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Syncfusion.XlsIO

Public Module CommonMod_Data

    ' ########################################################################################
    ' ###                               Database Functions
    ' ########################################################################################
#Region "Database functions"

    ' *******************************************************************************
    ' *  IsNull 
    ' *  Params: Obj (object) - The object to check
    ' *          RetVal (Object) - Value to return if obj is NULL
    ' *******************************************************************************
    Public Function IsNull(ByVal Obj As Object, ByVal RetVal As Object) As Object
        ' Both Nothing and DBNull count as null here. IsNothingThen below checks only Nothing, so
        ' DBNull passes through it.
        If Obj Is Nothing OrElse IsDBNull(Obj) Then
            Return RetVal
        Else
            Return Obj
        End If
    End Function

    ''' <summary>
    ''' If the first object provided is nothing, then return the second object
    ''' </summary>
    ''' <param name="Obj"></param>
    ''' <param name="RetVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsNothingThen(ByVal Obj As Object, ByVal RetVal As Object) As Object
        If Obj Is Nothing Then
            Return RetVal
        Else
            Return Obj
        End If
    End Function

    ' *******************************************************************************
    ' *  Join a series of SQL Statements together
    ' *******************************************************************************
    Public Function SqlStringJoin(ByVal strJoiner As String, ByVal s() As String, Optional ByVal SurroundBrackets As Boolean = False, Optional ByVal KeywordInFront As Boolean = False, Optional ByVal EachExpressionInBrackets As Boolean = True) As String
        Dim strReturn As String = ""

        For intIdx As Integer = 0 To s.Count - 1
            ' The joiner is only inserted between two non-blank parts, so blank entries never
            ' produce "AND AND". Example: joiner "AND" with {"a=1", "", "b=2"} gives "(a=1) AND
            ' (b=2)".
            If strReturn.Trim <> "" AndAlso s(intIdx).Trim <> "" Then strReturn &= " " & strJoiner & " "
            If EachExpressionInBrackets AndAlso s(intIdx).Trim() <> "" Then
                strReturn &= "(" & s(intIdx) & ")"
            Else
                strReturn &= s(intIdx)
            End If
        Next

        ' When every entry is empty the result stays "", with no brackets or keyword. Callers can
        ' then append it unconditionally.
        If strReturn <> "" Then
            If SurroundBrackets Then strReturn = "(" & strReturn & ")"
            ' With both options set, {"a=1"} and joiner "AND" give " AND ((a=1))". The keyword
            ' comes after the outer brackets are added.
            If KeywordInFront Then strReturn = $" {strJoiner} {strReturn}"
        End If

        Return strReturn
    End Function

#End Region

#Region "ToString functions"

    ' *******************************************************************************
    ' *  ToString(Source As DataRow, Fields As String)
    ' *  Return a copy of the Source string with all tags replaced for the value in ValuesCollection. 
    ' *******************************************************************************
    <Extension()> _
    Public Function ToString(Source As DataRow, Fields As String, Optional OnFieldNotFound_SetDefault As Boolean = True, Optional DefaultValueSep As String = ",", Optional FormatSep As String = "|:", Optional FormatForHtml As Boolean = False) As String


        ' Create a List (ArrayList) to contain a string array consisting of
        ' all possible fields that has no entries (or no rows) in the table.
        Dim NotFoundList As New System.Collections.Generic.List(Of String)


        ' *****************
        ' *** Check if the Field parameter actually contains a fieldname and no tags. If so, format the data in the field and return.
        If Not Fields.Contains("[") AndAlso Source IsNot Nothing AndAlso Source.Table.Columns.Contains(Fields) Then
            ' *** Then format the content of this field and return it
            Dim o = Source(Fields)
            ' A plain column name with no "[" returns that field's text directly, with null as "".
            Return IsNull(o, "").ToString
        Else


            ' *****************
            ' *** Loop thru the template for more tags and replace them for real data

            ' ############## Get Format Template and data
            Dim strReturn As String = Fields

            ' ############# See if the is a Tag in the string and if so, replace the Tag with matching data.
            Dim intStart As Integer = strReturn.IndexOf("[")

            ' ############## To make sure a left over start tag does not get an infinit loop, (and that if there is a starting and closing tag (Start < End) we start the below LOOP... "<>" = False and it wil therefor not proceess the tags.
            While Not intStart < 0

                ' ############## Get the tagsName
                Dim intEnd As Integer = strReturn.IndexOf("]", intStart)
                ' A "[" with no later "]" makes IndexOf return -1. That is below intStart, so the
                ' loop stops and the rest of the text is left as it is.
                If intEnd < intStart Then Exit While
                Dim TagText As String = strReturn.Substring(intStart + 1, intEnd - intStart - 1)
                ' Tag layout is [Field<FormatSep>Format<DefaultValueSep>Default]. Example with
                ' "|:" and ";": "[Amount|:0.00;n/a]" splits into {"Amount", "0.00", "n/a"}.
                Dim TagParts = TagText.Split(New String() {FormatSep, DefaultValueSep}, StringSplitOptions.None)
                ' The default is always the last part, so the default text itself must not contain
                ' either separator.
                Dim DefaultValue As String = "" : If TagText.Contains(DefaultValueSep) Then DefaultValue = TagParts(TagParts.GetUpperBound(0))
                ' The format is read from part 1, so it must come before the default in the tag.
                Dim TagFormat As String = "" : If TagText.Contains(FormatSep) Then TagFormat = TagParts(1)
                Dim TagValue As String = ""

                ' ############# First Check if the DatacolumW is in the collection. If not, then we will not change the content of this Tag
                If Source Is Nothing OrElse Not Source.Table.Columns.Contains(TagParts(0)) Then
                    ' #### If the field is NOT to be set to default AND it's not found, add this text to the return list so we can repalce any default tags later.
                    If Not OnFieldNotFound_SetDefault Then
                        Dim strFindText As String = "[" & TagText & "]"
                        NotFoundList.Add(strFindText)
                        ' Each pass searches for "[" from the start of the string, so a tag left
                        ' in bracket form would be found again forever. It is parked as
                        ' "<--...-->" and restored after the loop.
                        TagValue = strFindText.Replace("[", "<--").Replace("]", "-->")
                        ' ################# If the source could not locate the field, and default values is allowed, return the DefaultValue.
                    ElseIf TagParts.Count > 1 Then
                        ' ############# Just get the default value.
                        TagValue = DefaultValue
                    End If
                ElseIf Not IsDBNull(Source(TagParts(0))) Then
                    ' ############# Get the value
                    If TagFormat = "" Then
                        ' With no format the value's own ToString is used. With a format, VB's
                        ' Format function applies the format text from the tag.
                        TagValue = Source(TagParts(0)).ToString()
                    Else
                        ' ##### Format the value with the format given in the tag
                        TagValue = Format(Source(TagParts(0)), TagFormat)
                    End If

                ElseIf TagText.Contains(DefaultValueSep) Then
                    ' ################ If the field is NULL then return whats after the , (Colon if ti exist at all)
                    TagValue = DefaultValue
                End If

                ' ############# Change [...] to (....) so a tag in the text can not create an unlimit loop because an exiting [ will then never be found.
                TagValue = TagValue.Replace("[", "(").Replace("]", ")")
                ' Only CRLF pairs become <br />. A lone LF or CR is left as it is.
                If FormatForHtml Then TagValue = TagValue.Replace(vbCrLf, "<br />")
                ' Every occurrence of the same tag is replaced at once, so repeated tags cost one
                ' pass.
                strReturn = strReturn.Replace("[" & TagText & "]", TagValue)

                ' ############# Keeps looking for more TAGS
                intStart = strReturn.IndexOf("[")

            End While

            ' ########### Change back to [...]
            If NotFoundList.Count > 0 Then
                ' This turns the parked "<--...-->" markers back into their original [..] tags, so
                ' unmatched tags survive in the output.
                For intIdx = 0 To NotFoundList.Count - 1
                    Dim strWith As String = NotFoundList(intIdx).Replace("[", "<--").Replace("]", "-->")
                    strReturn = strReturn.Replace(strWith, NotFoundList(intIdx))
                Next
            End If

            Return strReturn
        End If
    End Function

    ' *******************************************************************************
    ' *  ToString(Tags() as DataFieldBase , ByVal strTemplate As String)
    ' *  Return a copy of the Source string with all tags replaced for the value in ValuesCollection. 
    ' *******************************************************************************
    <Extension()> _
    Public Function ToString(Source As System.Collections.Generic.IEnumerable(Of DataFieldBase), strTemplate As String, Optional OnFieldNotFound_SetDefault As Boolean = True, Optional FormatForHtml As Boolean = False) As String
        Dim ValuesCollection As DataTable = ToDataTable(Source)
        ' This overload uses "|;" as the default separator, so templates write "[Field|;default]".
        ' Only the single generated row is used.
        Return ToString(ValuesCollection.Rows(0), strTemplate, OnFieldNotFound_SetDefault, "|;", "|:", FormatForHtml)
    End Function

    ' *******************************************************************************
    ' *  GetValue_ToString
    ' *  Fetches a row of the Source datatable given the KeyFieldName and KeyValue.
    ' *  It then formats the string in strFields given the values of the fields in the datatable.
    ' *  Expects to find one record in the source datatable. Only uses the first record in the 
    ' *  Source table if there are more than one record. Returns empty string if no record is found.
    ' *******************************************************************************
    <Extension()>
    Public Function GetValue_ToString(Source As DataTable, KeyFieldName As String, KeyFieldValue As Object, strFields As String) As String

        ' Strings and dates are quoted with single quotes doubled. All other types go into the
        ' filter as their ToString text.
        Dim strWhere As String = KeyFieldValue.ToString
        If TypeOf KeyFieldValue Is String OrElse TypeOf KeyFieldValue Is Date Then
            strWhere = "'" & strWhere.Replace("'", "''") & "'"
        End If

        ' KeyFieldName is placed into the Select expression as it is.
        Dim rowCollection As DataRow() = Source.Select(KeyFieldName & " = " & strWhere)
        If rowCollection.Count = 0 Then
            Return ""
        Else
            ' Only the first matching row is used, with the default separators of the row
            ' overload.
            Return ToString(rowCollection(0), strFields)
        End If

    End Function

#End Region

    ' ########################################################################################
    ' ###                               Return Data in Various Formats
    ' ########################################################################################
#Region "---- Create Raw data files"

    ' *******************************************************************************
    ' *  WriteCSV
    ' *  Writes a Datatable to disk in CSV format. After each field is a Delimiter
    ' *******************************************************************************
    Public Sub WriteCSV(Source As DataTable, Filename As String, Optional Delimiter As String = vbTab, Optional RowStartChar As String = "", Optional ByVal RowEndChar As String = "", Optional DateFormat As String = "", Optional ByVal NullValueText As String = "")
        ' ############ Combine all of the delimiters into an array so ir can be taken out and we are sure to match the SuD-routine signature
        WriteCSV(Source, Filename, {RowStartChar, Delimiter, RowEndChar}, DateFormat, NullValueText)
    End Sub

    ' *******************************************************************************
    ' *  WriteCSV
    ' * Delimit(0) - RowStart
    ' * Delimit(1) - ColumnDelimiter
    ' * Delimit(2) - RowEnd
    ' *******************************************************************************
    Public Sub WriteCSV(Source As DataTable, Filename As String, Delimiters() As String, Optional ByVal DateFormat As String = "", Optional NullValueText As String = "")
        Dim objStream As IO.StreamWriter = Nothing
        Dim strRow As String = ""

        Try

            ' ####### Create file for writing. Overwrite the file if it exists
            objStream = New IO.StreamWriter(Filename, False)
            ' Lines are written with Write plus their own RowEnd and CRLF, so this setting only
            ' matters to WriteLine.
            objStream.NewLine = Delimiters(2) & vbCrLf

            ' ###### Write Headers
            For intIdx As Integer = 0 To Source.Columns.Count - 1
                Dim strVal As String = Source.Columns(intIdx).ColumnName
                ' With no RowStart the fields are not enclosed. The delimiter is therefore
                ' stripped from names and values so a field cannot split into two columns.
                If Delimiters(0) = "" Then strVal = strVal.Replace(Delimiters(1), "")
                If intIdx > 0 Then strRow &= Delimiters(1)
                strRow &= strVal
            Next
            objStream.Write(Delimiters(0) & strRow & Delimiters(2) & vbCrLf)

            ' ###### Write Records
            For intRow As Integer = 0 To Source.Rows.Count - 1
                strRow = ""
                For intCol As Integer = 0 To Source.Columns.Count - 1
                    ' DBNull cells are written as NullValueText.
                    Dim strVal As String = NullValueText
                    If Not IsDBNull(Source.Rows(intRow)(intCol)) Then
                        ' Dates use DateFormat only when it is non-blank. All other values use
                        ' their trimmed ToString.
                        If Source.Columns(intCol).DataType.ToSqlDbType.IsDateTime AndAlso DateFormat.Trim <> "" Then
                            strVal = CDateTime(Source.Rows(intRow)(intCol)).ToString(DateFormat, NullValueText)
                        Else
                            strVal = Source.Rows(intRow)(intCol).ToString().Trim
                        End If
                    End If

                    ' ###### If the RowStart is empty, then delimiters is not allowed in the field
                    If Delimiters(0) = "" Then strVal = strVal.Replace(Delimiters(1), "")
                    If intCol > 0 Then strRow &= Delimiters(1)
                    strRow &= strVal
                Next
                objStream.Write(Delimiters(0) & strRow & Delimiters(2) & vbCrLf)
            Next

        Catch ex As Exception
            Throw ex

        Finally
            ' The writer is flushed and closed even after an error, so a partly written file
            ' remains on disk.
            If objStream IsNot Nothing Then
                objStream.Flush()
                objStream.Close()
            End If
        End Try

    End Sub

    ' *******************************************************************************
    ' *  ProcessTextLine
    ' * Delimit(0) - RowStart
    ' * Delimit(1) - ColumnDelimiter
    ' * Delimit(2) - RowEnd
    ' *******************************************************************************
    Private Function ProcessTextLine(ByVal strLine As String, ByVal strDelimiters() As String, Optional ByVal MaxCols As Integer = -1, Optional ByVal SkipBlankLines As Boolean = True) As Generic.List(Of String)

        ' A line that starts or ends with the delimiter is not trimmed. This keeps a tab delimiter
        ' from being trimmed away along with its empty edge column.
        If Not strLine.StartsWith(strDelimiters(1)) AndAlso Not strLine.EndsWith(strDelimiters(1)) Then strLine = strLine.Trim

        ' ************ Remove Unused Charaters
        Dim strValues = strLine.Replace(vbNullChar, "").Split(New String() {strDelimiters(1)}, StringSplitOptions.None)
        Dim lstReturn As New List(Of String)(CType(strValues, IEnumerable(Of String)))

        ' ************ Make Start and End delimiters are correct if not empty
        If lstReturn.Count > 0 Then
            ' ******** Very Important if you question marks that are both a RowStart and a Delimiter
            If strDelimiters(0) <> "" Then
                ' The first field loses RowStart's length in characters whatever they are. A first
                ' field shorter than RowStart is left as it is.
                If lstReturn(0).Length >= strDelimiters(0).Length Then lstReturn(0) = lstReturn(0).Substring(strDelimiters(0).Length)
            End If
            If strDelimiters(2) <> "" Then
                Dim intIdx As Integer = lstReturn.Count - 1
                ' The last field loses RowEnd's length in the same way.
                If lstReturn(intIdx).Length >= strDelimiters(2).Length Then lstReturn(intIdx) = lstReturn(intIdx).Substring(0, lstReturn(intIdx).Length - strDelimiters(2).Length)
            End If

            ' ************ Only use MaxCols columns even if the text file is corrupt
            If MaxCols > 0 AndAlso lstReturn.Count > MaxCols Then
                ' Extra fields beyond MaxCols are dropped. Lines with fewer fields are returned
                ' short.
                lstReturn.RemoveRange(MaxCols, lstReturn.Count - MaxCols)
            End If

            ' ************ Trim Data in all Columns
            For intIdx2 As Integer = 0 To lstReturn.Count - 1
                lstReturn(intIdx2) = lstReturn(intIdx2).Trim()
            Next
        End If

        ' ************ If skipBlankline, then only return when a line has at least one column with data
        If SkipBlankLines Then
            ' A line whose fields are all blank comes back as an empty list.
            For intIdx = 0 To lstReturn.Count - 1
                If lstReturn(intIdx).Trim <> "" Then Return lstReturn
            Next
            ' If no column contained any data, then clear the array
            lstReturn.Clear()
        End If

        Return lstReturn

    End Function

    ' *******************************************************************************
    ' *  ReadCSV
    ' *  Read a file that contains Comma seperated values (CSV) and return a datatable
    ' * Delimit(0) - RowStart
    ' * Delimit(1) - ColumnDelimiter
    ' * Delimit(2) - RowEnd
    ' *******************************************************************************
    Public Sub ReadCSV(Source As DataTable, Filename As String, Optional ByVal Delimiter As String = ",", Optional ByVal RowStartChar As String = "", Optional ByVal RowEndChar As String = "")
        ' ############ Combine all of the delimiters into an array so ir can be taken out and we are sure to match the SuD-routine signature
        ReadCSV(Source, Filename, {RowStartChar, Delimiter, RowEndChar})
    End Sub

    ' *******************************************************************************
    ' *  ReadCSV
    ' *  Read a file that contains Comma seperated values (CSV) and return a datatable
    ' * Delimit(0) - RowStart
    ' * Delimit(1) - ColumnDelimiter
    ' * Delimit(2) - RowEnd
    ' *******************************************************************************
    Public Sub ReadCSV(Source As DataTable, Filename As String, strDelimiters() As String)

        Dim objStream As IO.StreamReader = Nothing

        Try
            ' ####### Read Records
            ' *******************************************************************************
            objStream = New System.IO.StreamReader(Filename)
            ' An empty file throws rather than returning a table with no columns.
            If objStream.Peek() = -1 Then
                Throw New Exception("Text file is blank and does not contain any data")
            Else
                Dim strline As String = objStream.ReadLine()
                ' The first line supplies the column names.
                Dim ColNames As Generic.List(Of String) = ProcessTextLine(strline, strDelimiters, -1, True)


                ' ############ Make sure all columns names are unique. Change any ones that arent to 1, 2, 3... etc
                For intIdx As Integer = 0 To ColNames.Count - 1
                    ' A blank name becomes "Column" plus its index, e.g. "Column2".
                    If ColNames(intIdx).Length = 0 Then ColNames(intIdx) = "Column" & intIdx.ToString.Trim
                    ' An earlier duplicate gets "_" plus its index and the last one keeps the
                    ' name. Example: {"A", "A"} becomes {"A_0", "A"}.
                    If ColNames.IndexOf(ColNames(intIdx), intIdx + 1) >= 0 Then
                        ColNames(intIdx) += "_" & intIdx.ToString.Trim
                    End If
                Next

                ' *********************************************************************** Build the datatable from the columns list above
                Source.Columns.Clear()
                For intIdx As Integer = 0 To ColNames.Count - 1
                    Source.Columns.Add(ColNames(intIdx), GetType(String))
                Next

                ' *********************************************************************** Read the rest of the data and add to the the source datatable
                While objStream.Peek <> -1
                    Dim strDataLine As String = objStream.ReadLine

                    ' MaxCols is the header count, so extra fields on a data line are dropped.
                    Dim arrValues = ProcessTextLine(strDataLine, strDelimiters, Source.Columns.Count, True).ToArray()
                    ' ###################################################################### Add  Line if its not an empty collection
                    If arrValues.Count >= 1 Then Source.Rows.Add(arrValues)

                End While
            End If

        Catch ex As Exception
            Throw ex

        Finally
            If objStream IsNot Nothing Then
                objStream.Close()
                objStream.Dispose()
            End If
            objStream = Nothing
        End Try

    End Sub

    ' *******************************************************************************
    ' *  WriteExcel
    ' *  Writes the sourced data table to Excel format
    ' *******************************************************************************

    Public Sub WriteExcel(Source As DataTable, Filename As String, SheetName As String)
        Dim ExcelApp As ExcelEngine
        Dim newFile As Boolean = False
        Dim xlsVersion As ExcelVersion

        Try
            ' ###### Assign default values
            If SheetName = "" Then SheetName = "Sheet1"
            ExcelApp = New ExcelEngine()

            ' Only ".xlsx" selects the 2007 format. Any other extension is saved as 97-2003.
            If Filename.ToLower.Trim.EndsWith(".xlsx") Then
                xlsVersion = ExcelVersion.Excel2007
            Else
                xlsVersion = ExcelVersion.Excel97to2003
            End If

            ' ###### Open file if it exist, if not create one
            Dim xlBook As IWorkbook = Nothing
            If IO.File.Exists(Filename) = True Then
                xlBook = ExcelApp.Excel.Workbooks.Open(Filename, xlsVersion)
            Else
                ' Only a new workbook is created with SheetName. An existing file gets the sheet
                ' added when it is missing.
                xlBook = ExcelApp.Excel.Workbooks.Create(New String() {SheetName})
                newFile = True
            End If

            Dim xlSheet As IWorksheet = xlBook.Worksheets(SheetName)
            If xlSheet Is Nothing Then xlSheet = xlBook.Worksheets.Create(SheetName)

            ' ####### Copy the datatable to Excel. "True" copies the heading
            xlSheet.ImportDataTable(Source, True, 1, 1)

            ' *** Release used objects
            xlSheet = Nothing

            If newFile Then
                ' The version is set only for a new file, before its first save.
                xlBook.Version = xlsVersion
                xlBook.SaveAs(Filename)
            Else
                xlBook.Save()
            End If

            xlBook.Close(False)

            xlBook = Nothing

        Catch ex As Exception
            Throw ex

        Finally
            ExcelApp.Dispose()
            ExcelApp = Nothing

        End Try
    End Sub

#End Region

#Region "---- Read Files"

    ' *******************************************************************************
    ' *  ToDataTable(Source as IWorksheet) 
    ' *    
    ' *******************************************************************************
    <Extension()>
    Public Function ToDataTable(ByRef Source As IWorksheet, Optional ByVal RemoveBlankColumns As Boolean = False) As DataTable
        Dim dTable As New DataTable(Source.Name)
        Dim BlankColumnIDs As New List(Of Integer)

        ' ############ Determine Excel Sheet, that contains data. If sheet has no data, return an empty datatable
        Dim OrgRange As IRange = Source.UsedRange
        ' An empty sheet gives a named table with no columns.
        If OrgRange.Rows.Count = 0 OrElse OrgRange.Columns.Count = 0 Then
            Return dTable
        End If

        For intIdx As Integer = 0 To OrgRange.Columns.Count - 1
            ' The first row of the used range is read as the heading row and later rows as data.
            ' Every column is typed as string.
            Dim strHeading As String = OrgRange(OrgRange.Row, OrgRange.Column + intIdx).Text.Trim
            If strHeading = "" Then
                If Not RemoveBlankColumns Then
                    strHeading = "xlColumn_" & intIdx.ToString.Trim
                Else
                    ' Skipped columns are recorded so the data loop below can leave out the same
                    ' positions.
                    BlankColumnIDs.Add(intIdx)
                    Continue For
                End If
            End If
            ' ########## If the Heading is not unique, change by apending column number
            If dTable.Columns.Contains(strHeading) Then strHeading &= " (" & intIdx.ToString.Trim & ")"
            dTable.Columns.Add(New DataColumn(strHeading, GetType(String)))
        Next

        ' ################# Copy the data rows of the sheet
        For intRowIdx As Integer = 1 To OrgRange.Rows.Count - 1
            Dim newRow As DataRow = dTable.NewRow()

            Dim intColIdx2 As Integer = -1
            For intColIdx As Integer = 0 To OrgRange.Columns.Count - 1
                If Not BlankColumnIDs.Contains(intColIdx) Then
                    ' This counter advances only for kept columns, so values land in the matching
                    ' table column.
                    intColIdx2 += 1
                    newRow(intColIdx2) = OrgRange(OrgRange.Row + intRowIdx, OrgRange.Column + intColIdx).Value
                End If
            Next
            dTable.Rows.Add(newRow)
        Next

        Return dTable
    End Function

    ' *******************************************************************************
    ' *  ReadExcel
    ' *  Reads one sheet of an Excel file (the first when SheetName is blank) into Source
    ' *******************************************************************************
    Public Sub ReadExcel(Source As DataTable, Filename As String, Optional SheetName As String = "")
        Dim ExcelApp As New ExcelEngine()
        Try
            Dim xlsVersion As ExcelVersion = If(Filename.ToLower.Trim.EndsWith(".xlsx"), ExcelVersion.Excel2007, ExcelVersion.Excel97to2003)
            Dim xlBook As IWorkbook = ExcelApp.Excel.Workbooks.Open(Filename, xlsVersion)
            Dim xlSheet As IWorksheet = If(SheetName = "", xlBook.Worksheets(0), xlBook.Worksheets(SheetName))
            Source.Merge(xlSheet.ToDataTable())
            xlBook.Close(False)
        Finally
            ExcelApp.Dispose()
        End Try
    End Sub

#End Region

#Region " Other convertors "

    <Extension()>
    Public Function ToXML(Source As DataTable) As String
        Dim objStream As IO.MemoryStream = New IO.MemoryStream()
        Try
            Source.WriteXml(objStream)
            ' The XML is written as UTF-8, so it is decoded as UTF-8.
            Return System.Text.Encoding.UTF8.GetString(objStream.ToArray)
        Catch ex As Exception
            Throw ex

        Finally
            objStream.Close()
            objStream = Nothing
        End Try

    End Function

    <Extension()>
    Public Function WriteXML(Source As DataSet, Optional ByVal WriteMode As XmlWriteMode = XmlWriteMode.IgnoreSchema, Optional Compress As Boolean = True) As File
        Dim objStream As IO.MemoryStream = New IO.MemoryStream()

        Try
            ' **************** Write XML to stream
            Source.WriteXml(objStream, WriteMode)
            Dim strFileName As String = Source.DataSetName
            ' A blank DataSetName gives "Dataset.xml"; otherwise "Orders" gives "Orders.xml".
            If strFileName.Trim = "" Then strFileName = "Dataset"
            strFileName = strFileName & ".xml"

            ' The bytes are copied out before the Finally block closes the stream.
            Return New File(strFileName, objStream.ToArray, objStream.Length, Compress)

        Catch ex As Exception
            Throw ex

        Finally
            objStream.Close()
            objStream = Nothing
        End Try

    End Function

    <Extension()>
    Public Function WriteXML(Source As DataTable, Optional ByVal WriteMode As XmlWriteMode = XmlWriteMode.IgnoreSchema, Optional Compress As Boolean = True) As File
        Dim objStream As IO.MemoryStream = New IO.MemoryStream()

        Try
            ' **************** Write XML to stream
            Source.WriteXml(objStream, WriteMode)
            Dim strFileName As String = Source.TableName
            ' A blank TableName gives "DataTable.xml".
            If strFileName.Trim = "" Then strFileName = "DataTable"
            strFileName = strFileName & ".xml"

            Return New File(strFileName, objStream.ToArray, objStream.Length, Compress)

        Catch ex As Exception
            Throw ex

        Finally
            objStream.Close()
            objStream = Nothing
        End Try

    End Function

#End Region

#Region "---- Type Convertors"

    ' ########################################################################################
    ' ###                               Type Convertors
    ' ########################################################################################

    ' *******************************************************************************
    ' *  Convert Tags to a DataTable
    ' *******************************************************************************
    <Extension()>
    Public Function ToDataTable(Source As System.Collections.Generic.IEnumerable(Of DataFieldBase)) As DataTable
        ' All fields go into one row, each lookup field followed by its text column. A repeated
        ' field name throws.
        Dim dTable As New DataTable("Generated")
        Dim Values As New List(Of Object)

        ' ************************* Build the source table
        For intIdx As Integer = 0 To Source.Count - 1
            dTable.Columns.Add(Source(intIdx).FieldName, Source(intIdx).DataType.ToSystemType)
            Values.Add(Source(intIdx).Value)

            If Source(intIdx).IsLookup Then
                dTable.Columns.Add(Source(intIdx).LookupFieldName, GetType(String))
                Values.Add(Source(intIdx).ValueText)
            End If
        Next

        ' ************************* Add the record
        dTable.Rows.Add(Values.ToArray)

        ' ************************* Return the table
        Return dTable
    End Function

    <Extension()>
    Public Function ToDataTable(Source As System.Collections.Generic.IEnumerable(Of Int32), Optional FieldName As String = "ID") As DataTable
        ' Each item becomes its own row, duplicates included. The same holds for the other list
        ' overloads.
        Dim dTable As New DataTable("IntIdList")
        dTable.Columns.Add(FieldName, GetType(Int32))
        For intIdx As Integer = 0 To Source.Count - 1
            dTable.Rows.Add(Source(intIdx))
        Next
        Return dTable
    End Function

    <Extension()>
    Public Function ToDataTable(Source As System.Collections.Generic.IEnumerable(Of Int64), Optional FieldName As String = "ID") As DataTable
        Dim dTable As New DataTable("LongIdList")
        dTable.Columns.Add(FieldName, GetType(Int64))
        For intIdx As Integer = 0 To Source.Count - 1
            dTable.Rows.Add(Source(intIdx))
        Next
        Return dTable
    End Function

    <Extension()>
    Public Function ToDataTable(Source As System.Collections.Generic.IEnumerable(Of Int16), Optional FieldName As String = "ID") As DataTable
        Dim dTable As New DataTable("ShortIdList")
        dTable.Columns.Add(FieldName, GetType(Int16))
        For intIdx As Integer = 0 To Source.Count - 1
            dTable.Rows.Add(Source(intIdx))
        Next
        Return dTable
    End Function

    <Extension()>
    Public Function ToDataTable(Source As System.Collections.Generic.IEnumerable(Of String), Optional ByVal FieldName As String = "ID") As DataTable
        Dim dTable As New DataTable("StringIdList")
        dTable.Columns.Add(FieldName, GetType(String))
        For intIdx As Integer = 0 To Source.Count - 1
            dTable.Rows.Add(Source(intIdx))
        Next
        Return dTable
    End Function

#End Region

End Module
