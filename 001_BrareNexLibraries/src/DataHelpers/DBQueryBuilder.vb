' Builds the text of a SQL SELECT statement, and an SqlCommand around it, from parts held in lists
' and strings: the selected fields, the from-sources with their join conditions, a filter,
' grouping, ordering and parameters. QueryBuilder collects these parts through chainable Add
' methods and assembles them in a fixed clause order in ToString. FromSource renders one table or
' subquery with its join, and Join renders one ON condition. Each FromSource and Join stores its
' position in its parent list when it is created, and that position decides whether a comma, a
' join keyword or an AND/OR prefix is written, so items must be added in the order they should
' appear.
Imports BrareNex.Common.Extensions
Imports System.Data.SqlClient
Imports System.Text

Namespace DataHelpers
    Public Class QueryBuilder
        Public Property Fields As List(Of String) = New List(Of String)
        ''' <summary>
        ''' Sources render in list order. Each one's Index is set from this list's Count when
        ''' AddSource creates it.
        ''' </summary>
        Public Property FromSource As List(Of FromSource) = New List(Of FromSource)
        Public Property Order_By As String = ""
        ''' <summary>
        ''' Inserted verbatim as either the WHERE or the HAVING clause, depending on
        ''' HavingInsteadOfWhere.
        ''' </summary>
        Public Property [Where] As String = ""
        Public Property Parameters As List(Of SqlParameter) = New List(Of SqlParameter)
        Public Property Group_By As List(Of String) = New List(Of String)
        Public Property IntoTempTableName As String = ""
        ''' <summary>
        ''' Unless this is No, every ToString call rebuilds Group_By through GenerateGroupings.
        ''' Detect and Yes behave the same there.
        ''' </summary>
        Public Property AutoGenerateGrouping As AutoGenerateGroupingEnum = AutoGenerateGroupingEnum.Detect
        Public Property HavingInsteadOfWhere As Boolean = False
        Public Enum AutoGenerateGroupingEnum
            No = 0
            Detect = 1
            Yes = 2
        End Enum
        Public Function AddField(FieldName As String, Optional AutoSplitOnComma As Boolean = True) As QueryBuilder
            ' Entries keep their surrounding spaces: "a, b" adds "a" and " b". Pass False for an
            ' expression whose own commas must stay intact.
            If AutoSplitOnComma AndAlso FieldName.Contains(",") Then
                Fields.AddRange(FieldName.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries))
            Else
                Fields.Add(FieldName)
            End If
            Return Me
        End Function
        Public Function AddSource(Src As String, Optional mAlias As String = "", Optional mJoinType As JoinTypeEnum = JoinTypeEnum.None) As FromSource
            ' The new source's index is the list count before the add, so the first source gets 0
            ' and is written with no comma or join keyword.
            Dim tmp As New FromSource(FromSource.Count, Src, mAlias, mJoinType)
            FromSource.Add(tmp)
            Return tmp
        End Function
        Public Function AddGroupField(FieldName As String, Optional AutoSplitOnComma As Boolean = True) As QueryBuilder
            If AutoSplitOnComma AndAlso FieldName.Contains(",") Then
                Group_By.AddRange(FieldName.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries))
            Else
                Group_By.Add(FieldName)
            End If
            ' Turns auto grouping off, so ToString keeps this hand-built list instead of clearing
            ' and regenerating it.
            AutoGenerateGrouping = AutoGenerateGroupingEnum.No
            Return Me
        End Function
        Public Function AddParameter(FieldName As String, DataType As SqlDbType, Optional Value As Object = Nothing) As SqlParameter
            ' " Id " becomes "@Id". A name that already starts with "@" after trimming is kept as
            ' passed.
            If Not FieldName.Trim.StartsWith("@") Then FieldName = "@" & FieldName.Trim
            Dim SqlParam As New SqlParameter(FieldName, DataType)
            ' A Nothing value leaves the parameter's Value unset.
            If Value IsNot Nothing Then SqlParam.Value = Value
            Parameters.Add(SqlParam)
            Return SqlParam
        End Function
        Public Function AddParameter(Fld As DataFieldBase) As SqlParameter
            Return AddParameter(Fld.FieldName, Fld.DataType, Fld.Value)
        End Function
        ''' <summary>
        ''' Rebuilds Group_By from the plain column fields. It keeps them only if some field
        ''' contains a function call, and it returns whether grouping applies. Example: fields
        ''' "CustId" and "SUM(Amt) AS Total" give Group_By = {"CustId"} and True.
        ''' </summary>
        Public Function GenerateGroupings() As Boolean
            Dim hasMathematicalOperators As Boolean = False
            Group_By.Clear()

            For aa As Integer = 0 To Fields.Count - 1
                If HasFunction(Fields(aa).Trim) Then
                    hasMathematicalOperators = True
                ElseIf Fields(aa).IndexOfAny("()+-*/\'"",".ToArray) < 0 Then
                    'Simple field name, check for Alias onlt:
                    Dim tmp As String = Fields(aa).Trim
                    ' The lowercase copy makes the " as " search case-insensitive; "Name AS N"
                    ' gives "Name".
                    Dim ai As Integer = tmp.ToLower.IndexOf(" as ")
                    If ai > 0 Then
                        tmp = tmp.Substring(0, ai)
                    End If
                    Group_By.Add(tmp)
                End If
            Next
            ' With no function-call field, no GROUP BY is emitted at all.
            If hasMathematicalOperators = False Then
                Group_By.Clear()
                Return False
            Else
                Return True
            End If
        End Function
        Private Function HasFunction(strField As String) As Boolean
            ' A "(" is a function call only if the character before it is neither "(" nor a space.
            ' Fields whose last "(" sits before position 3 are rejected outright, so "f(x)"
            ' returns False, while "SUM(Amt)" passes because the "M" precedes its "(" at position
            ' 3.
            If strField.Trim = "" OrElse Not strField.Contains("(") OrElse strField.LastIndexOf("(") < 3 Then Return False

            ' The search starts at 1 so that reading the preceding character never uses position
            ' -1. "(a + b)" finds no later "(" and returns False.
            Dim yy As Integer = strField.IndexOf("(", 1)
            Do While yy > 0
                If Not strField.Substring(yy - 1, 1).IsIn("(", " ") Then Return True
                yy = strField.IndexOf("(", yy + 1)
            Loop
            Return False
        End Function

        ''' <summary>
        ''' Emits the clauses in the order SELECT, INTO, FROM, WHERE, GROUP BY, HAVING, ORDER BY.
        ''' Through GenerateGroupings, this call can replace Group_By.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim Q As New StringBuilder("SELECT ")
            If Fields.Count = 0 Then
                Q.Append("*")
            Else
                Q.Append(Fields.ToString(", "))
            End If
            If IntoTempTableName.Trim <> "" Then Q.Append(" INTO " & IntoTempTableName)

            Q.Append(" FROM ")
            For aa As Integer = 0 To FromSource.Count - 1
                Q.Append(FromSource(aa).ToString)
            Next
            ' Where appears exactly once when non-blank: here as WHERE, or after GROUP BY as
            ' HAVING.
            If [Where].Trim <> "" AndAlso Not HavingInsteadOfWhere Then Q.Append(" WHERE " & [Where] & " ")
            If AutoGenerateGrouping <> AutoGenerateGroupingEnum.No Then GenerateGroupings()
            If Group_By.Count > 0 Then Q.Append(" GROUP BY " & Group_By.ToString(", ") & " ")
            If [Where].Trim <> "" AndAlso HavingInsteadOfWhere Then Q.Append(" HAVING " & [Where] & " ")

            If Order_By.Trim <> "" Then Q.Append(" ORDER BY " & Order_By)
            Return Q.ToString
        End Function

        ''' <summary>
        ''' The command text comes from ToString, so automatic grouping runs here too. An
        ''' SqlParameter can belong to only one command's collection, so a second call throws while
        ''' the parameters still belong to an earlier command.
        ''' </summary>
        Public Function ToCommand(Optional ByRef cn As SqlConnection = Nothing,
                                  Optional ByRef trans As SqlTransaction = Nothing) As SqlCommand
            Dim cmd As New SqlCommand(ToString, cn, trans)
            If Parameters.Count > 0 Then cmd.Parameters.AddRange(Parameters.ToArray)
            Return cmd
        End Function
        Public Sub New(Optional AutoGenGrouping As AutoGenerateGroupingEnum = AutoGenerateGroupingEnum.Detect)
            AutoGenerateGrouping = AutoGenGrouping
        End Sub
        ''' <summary>
        ''' A blank mFrom adds no source. A blank or "*" mFields adds no fields, and ToString then
        ''' selects "*".
        ''' </summary>
        Public Sub New(mFrom As String, Optional mFields As String = "*", Optional mWhere As String = "", Optional mSort As String = "", Optional AutoGenGrouping As AutoGenerateGroupingEnum = AutoGenerateGroupingEnum.Detect)
            AutoGenerateGrouping = AutoGenGrouping
            If mFrom.Trim <> "" Then AddSource(mFrom, "", JoinTypeEnum.None)
            If Not mFields.Trim.IsIn("", "*") Then AddField(mFields)
            [Where] = mWhere
            Order_By = mSort
        End Sub
    End Class
    Public Class FromSource
        Public Property Source As String = ""
        Public Property [Alias] As String = ""
        Public Property Joins As List(Of Join) = New List(Of Join)
        Public Property JoinType As JoinTypeEnum = JoinTypeEnum.None
        ''' <summary>
        ''' Position in QueryBuilder.FromSource. Zero means the leading source, which gets no comma,
        ''' join keyword or ON.
        ''' </summary>
        Friend Property Index As Integer = 0
        Public Class Join
            Public Property LeftFieldName As String = ""
            Public Property RightFieldName As String = ""
            Public Property Prefix As JoinPrefixEnum = JoinPrefixEnum.AND
            Friend Property Index As Integer = 0
            Friend Sub New(mIndex As Integer, LeftField As String, RightField As String, Optional mPrefix As JoinPrefixEnum = JoinPrefixEnum.AND)
                Index = mIndex
                LeftFieldName = LeftField
                RightFieldName = RightField
                Prefix = mPrefix
            End Sub
            Public Overrides Function ToString() As String
                ' The first condition of a source, or one whose prefix is None, is written bare.
                ' Later ones get a leading " AND " or " OR " from the enum name, e.g. "a.Id = b.Id
                ' AND a.X = b.X".
                If Index = 0 OrElse Prefix = JoinPrefixEnum.None Then
                    Return FormatStr("{0} = {1}", LeftFieldName, RightFieldName)
                Else
                    Return FormatStr(" {2} {0} = {1}", LeftFieldName, RightFieldName, Prefix.ToString)
                End If
            End Function
        End Class
        ''' <summary>
        ''' Without an explicit alias, an alias is split off the source text. "dbo.Orders o" gives
        ''' "dbo.Orders" and "o", and "dbo.Orders AS o" gives the same because the trailing " as" is
        ''' cut. "(SELECT ...) AS q" takes the text after the last ") " as "AS q" and drops the "as"
        ''' to get "q".
        ''' </summary>
        Public Sub New(mIndex As Integer, Src As String, Optional mAlias As String = "", Optional mJoinType As JoinTypeEnum = JoinTypeEnum.None)
            Index = mIndex
            Source = Src.Trim
            [Alias] = mAlias.Trim
            If [Alias] = "" Then
                If Source.Contains(") ") Then
                    Dim x As String = Source.Substring(Source.LastIndexOf(") ") + 1).Trim
                    If x.ToLower.StartsWith("as") Then x = x.Substring(2).Trim
                    [Alias] = x
                    ' Keeps everything through the last ")" so the subquery's parentheses stay on
                    ' Source.
                    Source = Source.Substring(0, Source.LastIndexOf(")") + 1).Trim
                ElseIf Source.Contains(" ") Then
                    [Alias] = Source.Substring(Source.LastIndexOf(" ")).Trim
                    Source = Source.Substring(0, Source.LastIndexOf(" ")).Trim
                    If Source.ToLower.EndsWith(" as") Then Source = Source.Substring(0, Source.Length - 3).Trim
                End If
            End If
            JoinType = mJoinType
        End Sub
        Public Function AddFieldJoin(LeftField As String, RightField As String, Optional Prefix As JoinPrefixEnum = JoinPrefixEnum.AND) As FromSource
            ' The index is the list count before the add, so the first condition is written
            ' without a prefix.
            Dim tmp As New Join(Joins.Count, LeftField, RightField, Prefix)
            Joins.Add(tmp)
            ' Returns the source rather than the Join, so several AddFieldJoin calls can be
            ' chained.
            Return Me
        End Function

        Public Overrides Function ToString() As String
            Dim Src As String = Source
            ' A source with spaces that does not already start with "(" is treated as a subquery
            ' and wrapped, e.g. "SELECT * FROM t" becomes "(SELECT * FROM t)".
            If Src.Contains(" ") AndAlso Not Src.StartsWith("(") Then Src = "(" & Src & ")"
            If [Alias] <> "" Then Src &= " " & [Alias]

            Dim sB As New StringBuilder("")
            ' Only a source after the first that has a join type gets the join keyword and ON
            ' clause. Underscores in the join type name become spaces. A later source with no join
            ' type follows a comma, as in "FROM a, b".
            If Index > 0 AndAlso JoinType <> JoinTypeEnum.None Then
                sB.AppendFormat(" {0} {1}", JoinType.ToString.Replace("_", " "), Src)
                ' A join with no field conditions, such as a CROSS JOIN, gets no ON.
                If Joins.Count > 0 Then sB.Append(" ON ")
                For aa As Integer = 0 To Joins.Count - 1
                    sB.Append(Joins(aa).ToString)
                Next
            Else
                If Index > 0 Then sB.Append(", ")
                sB.Append(Src)
            End If
            Return sB.ToString
        End Function

    End Class

End Namespace
