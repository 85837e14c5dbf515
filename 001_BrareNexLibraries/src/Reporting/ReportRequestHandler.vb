Imports BrareNex.Common
Imports BrareNex.Libraries.TransportObjects.SearchGrid
Imports BrareNex.Libraries.TransportObjects.Reporting
Imports System.Data.SqlClient
Namespace Reporting
	''' <summary>
	''' Holds one connection, an optional transaction and one report request, and turns the
	''' request's selection into SQL filter fragments or temp tables. Each temp table it creates is
	''' added to TempTables.
	''' </summary>
	Public Class ReportRequestHandler
#Region "Properties"
		Property cn As SqlConnection = Nothing
		Property Scope As SqlTransaction = Nothing
		Property Req As ReportRequest = Nothing
		''' <summary>
		''' This class only appends to this list. It receives names from both the temp-table path of
		''' GetMainFilter and every CreateTempTable call.
		''' </summary>
		Property TempTables As New List(Of String)
#End Region
#Region "Sub Routines"
		Public Sub New(cnMain As SqlConnection, mReq As ReportRequest)
			cn = cnMain
			Req = mReq
			' Commands are built with Scope, so they run without a transaction until a caller
			' assigns one.
			Scope = Nothing
		End Sub
#End Region
#Region "All Other"

		Private TempSuffix As String = ""

		''' <summary>
		''' The suffix is built once and then reused, so every caller of one handler gets the same
		''' value. For example, a first call at 14:03:07.045 gives "_14030745", because milliseconds
		''' are not padded.
		''' </summary>
		Public Function Suffix() As String
			If TempSuffix = "" Then TempSuffix = "_" & Format(Now, "HHmmss") & Now.Millisecond.ToString.Trim
			Return TempSuffix
		End Function

		''' <summary>
		''' Uses the request's primary key both as the column stored in the temp table and as the
		''' column being filtered.
		''' </summary>
		Overridable Function GetMainFilter(Optional TempTableName As String = "", Optional SourceTable As String = "") As String
			Return GetMainFilter(TempTableName, SourceTable, Req.PrimaryKeyField, Req.PrimaryKeyField)
		End Function

		''' <summary>
		''' Without both a temp table name and a source table, returns an inline list such as "ID IN
		''' (3, 7)" for SelectedIDs {3,7}. It returns "" when there are no IDs or no key. Otherwise
		''' it fills the temp table and returns a subquery filter on it.
		''' </summary>
		Overridable Function GetMainFilter(TempTableName As String, SourceTable As String, CustomPrimaryKeyField As String, Optional ParentKeyField As String = "") As String
			Dim strReturn As String = ""
			' Replaces a missing ID list on the request itself, so the Count checks below cannot
			' hit Nothing.
			If Req.SelectedIDs Is Nothing Then Req.SelectedIDs = New List(Of Int32)
			If ParentKeyField = "" Then ParentKeyField = CustomPrimaryKeyField
			If TempTableName = "" Or SourceTable = "" Then
				If Req.SelectedIDs.Count > 0 And ParentKeyField <> "" Then
					strReturn = ParentKeyField & " IN (" & Req.SelectedIDs.ToString(", ", "-1") & ")"
				End If
			Else
				Dim cmd As New SqlCommand("", cn, Scope)
				' A filter object takes precedence over SelectedIDs. A blank filter string returns
				' "" before any table is created or recorded.
				If Not Req.FilterObj Is Nothing Then
					If Req.FilterObj.FilterString.Trim = "" Then Return ""
					' SELECT INTO creates the table itself, so the table must not already exist on
					' this connection or transaction.
					cmd.CommandText = "SELECT " & CustomPrimaryKeyField & " INTO {0} FROM " & SourceTable & " WHERE " & Req.FilterObj.FilterString
					For X As Int32 = 0 To Req.FilterObj.Parameters.Count - 1
						' Copies every filter parameter by name and type so the placeholders
						' inside FilterString bind when the command runs.
						cmd.Parameters.Add(Req.FilterObj.Parameters(X).FieldName, Req.FilterObj.Parameters(X).DataType).Value = Req.FilterObj.Parameters(X).Value
					Next
					FormatStrByRef(cmd.CommandText, TempTableName)
					cmd.ExecuteNonQuery()
				Else
					Dim SelList As List(Of Int32) = Nothing
					If Req.SelectedIDs.Count > 0 Then
						SelList = Req.SelectedIDs
					Else
						' With no filter object and no selected IDs there is nothing to restrict,
						' so no table is made.
						Return ""
					End If
					' This path drops any existing table first, then creates a single int column
					' named after CustomPrimaryKeyField and fills it from the table-valued
					' parameter.
					cmd.CommandText = "IF OBJECT_ID('tempdb..{0}') IS NOT NULL DROP TABLE {0}; CREATE TABLE {0} ({1} int); INSERT INTO {0} SELECT ID FROM @List"
					FormatStrByRef(cmd.CommandText, TempTableName, CustomPrimaryKeyField)
					Dim prmList As SqlParameter = cmd.Parameters.Add("@List", SqlDbType.Structured)
					' The server table type must exist, and its column must match the DataTable
					' column "ID".
					prmList.TypeName = "IntIdList"
					prmList.Value = SelList.ToDataTable("ID")
					prmList = Nothing
					cmd.ExecuteNonQuery()

				End If
				If TempTableName <> "" Then TempTables.Add(TempTableName)
				' For example, TempTableName "#Sel", ParentKeyField "OrderID" and
				' CustomPrimaryKeyField "ID" give "(OrderID IN (SELECT ID FROM #Sel))".
				strReturn = String.Format("({1} IN (SELECT {2} FROM {0}))", TempTableName, ParentKeyField, CustomPrimaryKeyField)
			End If
			Return strReturn
		End Function

		''' <summary>
		''' A name without a leading "#" gets "##" prepended, and because the name is ByRef the
		''' caller sees the final name. The SQL type is the lowercased enum name, and only varchar
		''' and nvarchar get "(50)".
		''' </summary>
		Overridable Sub CreateTempTable(ByRef TempTableName As String, fldName As String, strValues As String, Optional ByVal fldType As SqlDbType = SqlDbType.Int)
			Dim strTypeName As String = fldType.ToString.ToLower
			If fldType.IsIn(SqlDbType.VarChar, SqlDbType.NVarChar) Then strTypeName &= "(50)"
			If fldName.Trim = "" Then fldName = "ID"
			If Not TempTableName.StartsWith("#") Then TempTableName = "##" & TempTableName

			Dim cmd As New SqlCommand("IF OBJECT_ID('tempdb.." & TempTableName & "') IS NOT NULL DROP TABLE " & TempTableName & ";", cn, Scope)
			cmd.CommandText &= FormatStr("CREATE TABLE {0} ({1} {2})", TempTableName, fldName, strTypeName)
			cmd.ExecuteNonQuery()
			' The name is recorded before the insert runs, so it is listed even if the insert
			' fails.
			TempTables.Add(TempTableName)
			' A value string that starts with "select" (case-insensitive, after trimming) is
			' appended as the source of INSERT. Anything else is treated as a comma-separated
			' list.
			If strValues.ToLower.Trim.StartsWith("select") Then
				'Create the temp table with data directly from a select statement.
				cmd.CommandText = FormatStr("INSERT INTO {0} {1}", TempTableName, strValues)
				cmd.ExecuteNonQuery()
			Else
				cmd.CommandText = FormatStr("INSERT INTO {0} SELECT ID FROM @List", TempTableName)
				Dim prmList As SqlParameter = cmd.Parameters.Add("@List", SqlDbType.Structured)
				' The server table type follows fldType. Every type other than Int, SmallInt and
				' BigInt, including VarChar, is sent as strings with empty entries dropped.
				If fldType = SqlDbType.Int Then
					prmList.TypeName = "IntIdList" : prmList.Value = strValues.SplitToList(Of Int32)(",").ToDataTable("ID")
				ElseIf fldType = SqlDbType.SmallInt Then
					prmList.TypeName = "ShortIdList" : prmList.Value = strValues.SplitToList(Of Int16)(",").ToDataTable("ID")
				ElseIf fldType = SqlDbType.BigInt Then
					prmList.TypeName = "LongIdList" : prmList.Value = strValues.SplitToList(Of Int64)(",").ToDataTable("ID")
				Else
					prmList.TypeName = "StringIdList" : prmList.Value = strValues.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).ToDataTable("ID")
				End If
				prmList = Nothing
				cmd.ExecuteNonQuery()
			End If
		End Sub

		Overridable Sub CreateTempTable(ByRef TempTableName As String, fldName As String, Values As IEnumerable(Of Int32))
			CreateTempTable(TempTableName, fldName, Values.ToString(",", ""), SqlDbType.Int)
		End Sub

		Overridable Sub CreateTempTable(ByRef TempTableName As String, fldName As String, Values As IEnumerable(Of Int16))
			CreateTempTable(TempTableName, fldName, Values.ToString(",", ""), SqlDbType.SmallInt)
		End Sub

		Overridable Sub CreateTempTable(ByRef TempTableName As String, fldName As String, Values As IEnumerable(Of String))
			' The strings are joined with commas and split again by the overload above, so a value
			' containing a comma becomes several rows.
			CreateTempTable(TempTableName, fldName, Values.ToString(",", "", "", "", "", ""), SqlDbType.VarChar)
		End Sub

#End Region

	End Class
End Namespace
