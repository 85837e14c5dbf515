Imports BrareNex.Common
Imports BrareNex.Common.Extensions
Imports BrareNex.Common.Transport
Imports System.Runtime.CompilerServices

''' <summary>
''' NullIf returns Object so that it can hand back either the typed Source or DBNull. Example:
''' NullIf(0, 0) gives DBNull.Value and NullIf(5, 0) gives 5.
''' </summary>
Public Module CommonMod1

#Region " NullIf "

    ''' <summary>
    ''' Returns the value as DBNull if Value = Source, otherwise returns Source. 
    ''' The return value can be passed to a SQL Statement with no further processing.
    ''' </summary>
    <Extension()> _
    Function NullIf(Of T)(Source As T, Value As T)
        If Source.Equals(Value) Then
            Return DBNull.Value
        Else
            Return Source
        End If
    End Function

#End Region

#Region "Generate"

    <Extension()>
    Public Function Generate(Source As ITaggableObject, SourceText As String, _
                             Optional ByVal AdditionalTags As List(Of DataFieldBase) = Nothing, _
                             Optional OnFieldNotFound_SetDefault As Boolean = True, _
                             Optional DefaultValueSep As String = ";", _
                             Optional FormatSep As String = "|:", _
                             Optional FormatForHtml As Boolean = False) As String

        ' Any exception in building the table or filling the template makes the function return
        ' SourceText unchanged. This covers a duplicate field name or a value that does not fit
        ' its column type.
        Try
            ' ################ Create a Datatable from the Tags Collection

            Dim Tags As List(Of DataFieldBase) = Source.GetTagsValues()
            ' Despite its name, this list holds values. They are kept in the same order as the
            ' columns added below, so entry i fills column i.
            Dim TagDataTypes As New List(Of Object)

            ' ## Add any additional values
            If AdditionalTags IsNot Nothing Then
                For intIdx As Integer = 0 To AdditionalTags.Count - 1
                    ' Additional tags go after the source's own tags. A field name already present
                    ' makes Columns.Add throw, and the template then comes back unfilled.
                    Tags.Add(AdditionalTags(intIdx))
                Next
            End If

            Dim tagDataTable As New DataTable("TempTable")
            Dim tagRow As DataRow

            For intIdx As Integer = 0 To Tags.Count - 1
                tagDataTable.Columns.Add(Tags(intIdx).FieldName, Tags(intIdx).DataType.ToSystemType)
                TagDataTypes.Add(Tags(intIdx).Value)

                ' A lookup field adds a second, string column right after its own. Its display
                ' text is added to the value list at the same point to keep both in step.
                If Tags(intIdx).IsLookup Then
                    tagDataTable.Columns.Add(Tags(intIdx).LookupFieldName, GetType(String))
                    TagDataTypes.Add(Tags(intIdx).ValueText)
                End If
            Next

            ' The row is made from the table but never added to Rows. Its Table reference is still
            ' enough for the template routine to look up column names.
            tagRow = tagDataTable.NewRow()
            For intIdx As Integer = 0 To TagDataTypes.Count - 1
                tagRow(intIdx) = TagDataTypes(intIdx)
            Next

            ' ################ Now Call ToString("...,tagRow to replace the All the tags that exist in TagsCollection
            Return CommonMod_Data.ToString(tagRow, SourceText, OnFieldNotFound_SetDefault, DefaultValueSep, FormatSep, FormatForHtml)

        Catch ex As Exception
            ' #### If the Source Text contains no tags then just return the OrignalText string
            Return SourceText
        End Try

    End Function

#End Region

#Region "Methods for ITransportObject"

    <Extension()>
    Public Function ToCompressibleObject(Of T)(Src As T, Optional Compress As Boolean = True) As TransportObjects.CompressibleObject(Of T)
        Return New TransportObjects.CompressibleObject(Of T)(Src, Compress)
    End Function

#End Region

End Module
