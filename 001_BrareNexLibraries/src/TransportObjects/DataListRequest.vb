' Carries list queries, record links, item references and error details across a serialization
' boundary. DataListRequest is the hub: it is built from a filter, sort and field list or copied
' from BrareNex.Common.Data.DataListRequest. Upgrade converts it back, and ToInlineSQL folds its
' named parameters into the filter text. ReferencedItem holds at most one of an ID, an index or a
' code, or a null state. RelatedDataItem picks the other side of a two-record link.
Imports BrareNex.Common
Imports BrareNex.Common.Extensions
Imports System.Text.RegularExpressions
Namespace TransportObjects

    ''' <summary>
    ''' Serializable request for a filtered, sorted data list. Converts to and from
    ''' BrareNex.Common.Data.DataListRequest and can render its filter as inline SQL.
    ''' </summary>
    <Serializable()> _
    Public Class DataListRequest

        Private _Parameters As New BrareNex.Libraries.DataFields
        Private _Options As New BrareNex.Libraries.NameValueCollection(Of Object)

        Property Source As Integer = -1
        Property FilterString As String = ""
        Property SortOrder As String = "-1"
        Property TimeoutDuration As Integer = 120
        Property ParentRecordID As Integer = -1
        Property GetFrom As Short = -1
        Property FieldList As New List(Of String)

        Public ReadOnly Property Parameters As BrareNex.Libraries.DataFields
            Get
                Return _Parameters
            End Get
        End Property

        Public ReadOnly Property Options As BrareNex.Libraries.NameValueCollection(Of Object)
            Get
                Return _Options
            End Get
        End Property

        Property UseCompression As Boolean = True

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The field list stays empty when strFields is "*" or blank after trimming. Otherwise it
        ''' is split on commas, dropping empty entries without trimming, so "Name, Code" gives
        ''' "Name" and " Code".
        ''' </summary>
        Public Sub New(ByVal strFilter As String, Optional ByVal strSort As String = "-1", Optional ByVal strFields As String = "*")
            FilterString = strFilter
            SortOrder = strSort
            If Not strFields.Trim().IsIn({"*", ""}) Then FieldList.AddRange(strFields.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries))
        End Sub

        Public Sub New(ByVal From As BrareNex.Common.Data.DataListRequest)
            ' Values are read from a new Common request built from From in Flat where-clause mode,
            ' not from From itself. UseCompression, Options, TimeoutDuration and ParentRecordID
            ' are not copied, so they keep their defaults.
            With New BrareNex.Common.Data.DataListRequest(From, BrareNex.Common.Data.WhereClause.ModeEnum.Flat)
                FilterString = .FilterString
                SortOrder = .SortOrder
                Source = .Source
                FieldList.AddRange(.FieldList)
                GetFrom = .GetFrom
                For I As Integer = 0 To .Parameters.Count - 1
                    Dim Param = .Parameters(I)
                    Parameters.Add(Param.FieldName, Param.DataType, Param.Value)
                Next
            End With
        End Sub

        ''' <summary>
        ''' The field argument is "*", and the columns are appended afterwards from FieldList.
        ''' Options are copied item by item by key. TimeoutDuration and ParentRecordID are not
        ''' passed on.
        ''' </summary>
        Public Function Upgrade() As BrareNex.Common.Data.DataListRequest
            Dim Ret As New BrareNex.Common.Data.DataListRequest(Me.FilterString, Me.SortOrder, "*")
            With Ret
                .UseCompression = Me.UseCompression
                .GetFrom = Me.GetFrom
                .Source = Me.Source
                .FieldList.AddRange(Me.FieldList)
                .Parameters.AddRange(Me.Parameters, False)
                For I As Integer = 0 To Me.Options.Count - 1
                    Dim item = Me.Options.ElementAt(I)
                    .Options.Add(item.KeyForItem, item.Value)
                Next
            End With
            Return Ret
        End Function

        Public Function ToInlineSQL() As String
            Dim I As Integer
            Dim strReturn = FilterString
            For I = 0 To Parameters.Count - 1
                Dim strValue = "NULL"
                ' DBNull keeps the NULL set just above. Dates use a fixed 24-hour yyyy-MM-dd
                ' HH:mm:ss form whatever the current culture.
                If IsDBNull(Parameters(I).Value) Then
                ElseIf Parameters(I).DataType.IsString Then
                    strValue = "'" & Parameters(I).Value.ToString.Replace("'", "''") & "'"
                ElseIf Parameters(I).DataType.IsDateTime Then
                    strValue = "'" & Format(Parameters(I).Value, "yyyy-MM-dd HH:mm:ss") & "'"
                Else
                    ' Other types are written unquoted with invariant culture formatting.
                    strValue = Convert.ToString(Parameters(I).Value, System.Globalization.CultureInfo.InvariantCulture)
                End If
                ' The value goes through a match evaluator rather than a replacement string, so $
                ' sequences inside values are copied literally instead of being read as group
                ' references. Parameters are applied in order to the running result, so text
                ' inserted by one value is visible to later patterns.
                Dim strParam = Parameters(I).FieldName
                If Not strParam.StartsWith("@") Then strParam = "@" & strParam
                ' Case-sensitive replacement of every occurrence not followed by another name
                ' character, so "@Id" does not match the start of "@IdList".
                strReturn = Regex.Replace(strReturn, Regex.Escape(strParam) & "(?![\w@#$])", Function(m As Match) strValue)
            Next
            Return strReturn
        End Function
    End Class

    ''' <summary>
    ''' GetTagsValues returns the TagsValues instance itself, so changes made through it show up in
    ''' the property.
    ''' </summary>
    Public Class TagList
        Implements ITaggableObject

        Property TagsValues As New List(Of DataFieldBase)

        Public Function GetTagsValues() As List(Of DataFieldBase) Implements ITaggableObject.GetTagsValues
            Return TagsValues
        End Function

    End Class

    ''' <summary>
    ''' Links two records, each named by a field name and an ID. The Get methods compare the given
    ''' name with EntityFieldName, trimmed and case-insensitively. With Entity Customer/5 and
    ''' Related Order/9, GetSecondaryID(" customer") is 9, GetSecondaryID("Order") is 5 and
    ''' GetPrimaryID("Order") is 9. A name matching neither side is treated as the Related side.
    ''' </summary>
    <Serializable()> _
    Public Class RelatedDataItem
        Property EntityID As Integer = -1
        Property EntityFieldName As String = ""
        Property RelatedID As Integer = -1
        Property RelatedFieldName As String = ""
        Property Source As Integer = -1

        Public Sub New()
        End Sub

        Public Sub New(ByVal Src As Integer, ByVal PrimaryFieldName As String, ByVal PrimaryID As Integer, ByVal SecondaryFieldName As String, ByVal SecondaryID As Integer)
            Source = Src
            EntityFieldName = PrimaryFieldName
            EntityID = PrimaryID
            RelatedID = SecondaryID
            RelatedFieldName = SecondaryFieldName
        End Sub

        Public Function GetSecondaryFieldName(ByVal PrimaryFieldName As String) As String
            If Me.EntityFieldName.ToLower().Trim() = PrimaryFieldName.ToLower().Trim() Then
                Return Me.RelatedFieldName
            End If
            Return Me.EntityFieldName
        End Function

        Public Function GetSecondaryID(ByVal PrimaryFieldName As String) As Integer
            If Me.EntityFieldName.ToLower().Trim() = PrimaryFieldName.ToLower().Trim() Then
                Return Me.RelatedID
            End If
            Return Me.EntityID
        End Function

        Public Function GetPrimaryID(ByVal PrimaryFieldName As String) As Integer
            If Me.EntityFieldName.ToLower().Trim() = PrimaryFieldName.ToLower().Trim() Then
                Return Me.EntityID
            End If
            Return Me.RelatedID
        End Function
    End Class

    ''' <summary>
    ''' Each property setter marks the value initialised, resets the other two (ID and Index to -1,
    ''' Code to "") and clears IsNull, so the last assignment decides the kind. A
    ''' default-constructed value is uninitialised and reports IsNull True.
    ''' </summary>
    <Serializable()> _
    Public Structure ReferencedItem
        Implements IIndexableObject
        Implements IEquatable(Of ReferencedItem)

        Property ID As Long
            Get
                Return _ID
            End Get
            Set(value As Long)
                _ID = value
                _Initialised = True
                _Index = -1
                _Code = ""
                _IsNull = False
            End Set
        End Property
        Private _ID As Long
        Private _Initialised As Boolean
        Private _IsNull As Boolean

        Public Property Index As Integer
            Get
                Return _Index
            End Get
            Set(value As Integer)
                _Index = value
                _Initialised = True
                _ID = -1
                _Code = ""
                _IsNull = False
            End Set
        End Property
        Private _Index As Integer

        Public Property Code As String
            Get
                Return _Code
            End Get
            Set(value As String)
                _Code = value
                _Initialised = True
                _ID = -1
                _Index = -1
                _IsNull = False
            End Set
        End Property
        Private _Code As String

        Public Property IsNull As Boolean
            Get
                Return _IsNull Or Not _Initialised
            End Get
            Set(value As Boolean)
                ' Setting True wipes all three values. Setting False only marks the item
                ' initialised and leaves the stored value as it was.
                _IsNull = value
                _Initialised = True
                If _IsNull Then
                    _ID = -1
                    _Index = -1
                    _Code = ""
                End If
            End Set
        End Property

        Public ReadOnly Property Key(Optional KeyType As Object = Nothing) As String Implements IIndexableObject.Key
            Get
                ' The ToString prefixes are shortened: code X gives X, ID 5 gives A5, index 3
                ' gives I3, and an uninitialised item gives an empty key.
                Return Me.ToString().Replace("Code=", "").Replace("ID=", "A").Replace("Index=", "I")
            End Get
        End Property

        ''' <summary>
        ''' Code comes before ID, and ID before Index. An initialised item with a blank code and a
        ''' negative ID prints its Index, so Empty() prints Index=-1.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Not _Initialised Then Return ""
            If Me.Code.Trim() <> "" Then Return String.Concat("Code=", Me.Code.Trim())
            If Me.ID >= 0 Then Return String.Concat("ID=", Me.ID.ToString().Trim())
            Return String.Concat("Index=", Me.Index.ToString().Trim())
        End Function

        ''' <summary>
        ''' Idx is set first and then overwritten by a non-negative ID, or else by a non-blank code,
        ''' because those setters reset Index. New(3, 7) therefore holds ID 7 and Index -1. With
        ''' CheckIfNull, New(-1) becomes null; without it, the item stays non-null with Index -1.
        ''' </summary>
        Public Sub New(ByVal Idx As Integer, Optional ByVal ID As Long = -1, Optional ByVal mCode As String = "", Optional ByVal CheckIfNull As Boolean = True)
            Index = Idx
            If ID >= 0 Then
                Me.ID = ID
            ElseIf mCode.Trim() <> "" Then
                Me.Code = mCode
            End If
            If CheckIfNull AndAlso Index < 0 AndAlso ID < 0 AndAlso Code = "" Then IsNull = True
        End Sub

        ''' <summary>
        ''' Unlike the constructor, these factories never mark the item null, so FromIndex(-1) is
        ''' non-null.
        ''' </summary>
        Public Shared Function FromIndex(ByVal Idx As Integer) As ReferencedItem
            Dim ret As New ReferencedItem
            ret.Index = Idx
            Return ret
        End Function

        Public Shared Function FromID(ByVal ID As Long) As ReferencedItem
            Dim ret As New ReferencedItem
            ret.ID = ID
            Return ret
        End Function

        Public Shared Function FromCode(ByVal Code As String) As ReferencedItem
            Dim ret As New ReferencedItem
            ret.Code = Code
            Return ret
        End Function

        Public Shared Function Empty() As ReferencedItem
            Dim ret As New ReferencedItem(-1, , , True)
            ret.IsNull = True
            Return ret
        End Function

        ''' <summary>
        ''' Parses ToString output with a case-insensitive prefix. Blank or unrecognised text stays
        ''' null. Val reads the leading number, so "ID=12abc" gives 12. An ID outside Long range
        ''' throws OverflowException from CLng. Code keeps its case and drops only the first five
        ''' characters after trimming.
        ''' </summary>
        Public Shared Function FromString(ByVal str As String) As ReferencedItem
            Dim ret As New ReferencedItem(-1, , , True)
            ret.IsNull = True
            If str.Trim = "" Then
            ElseIf str.ToLower.Trim.StartsWith("index=") Then
                ret.Index = CInt(Val(str.ToLower.Replace("index=", "")))
            ElseIf str.ToLower().Trim().StartsWith("id=") Then
                ret.ID = CLng(Val(str.ToLower().Replace("id=", "")))
            ElseIf str.ToLower.Trim().StartsWith("code=") Then
                ret.Code = str.Trim.Substring(5)
            End If
            Return ret
        End Function

        Public Shared Operator =(ByVal Src As ReferencedItem, ByVal Target As ReferencedItem) As Boolean
            Return Src.Equals(Target)
        End Operator

        Public Shared Operator <>(ByVal Src As ReferencedItem, ByVal Target As ReferencedItem) As Boolean
            Return Not Src.Equals(Target)
        End Operator

        ''' <summary>
        ''' Null-ness must agree first, and two null or uninitialised items are equal. Otherwise a
        ''' match needs the same non-negative ID, the same non-negative Index or the same non-blank
        ''' trimmed code. FromID(5) and FromIndex(5) therefore differ, and FromID(-1) is not equal
        ''' even to a copy of itself.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As ReferencedItem) As Boolean Implements IEquatable(Of ReferencedItem).Equals
            If Me.IsNull <> other.IsNull Then Return False
            If Me.ID >= 0 AndAlso Me.ID = other.ID Then Return True
            If Me.Index >= 0 AndAlso Me.Index = other.Index Then Return True
            If If(Me.Code, "").Trim <> "" AndAlso If(Me.Code, "").Trim = If(other.Code, "").Trim Then Return True
            If Me.IsNull = other.IsNull AndAlso Me.IsNull Then Return True
            Return False
        End Function
    End Structure


    ''' <summary>
    ''' The Obsolete attribute has its error flag set, so code that uses this class fails to
    ''' compile.
    ''' </summary>
    <Serializable()> _
    <Obsolete("Use BrareNex.Common.Transport.ErrorInfo instead", True)> _
    Public Class MiniException
        Inherits BrareNex.Common.Transport.ErrorInfo

        Public Sub New(ByVal ex As Exception)
            MyBase.New(ex, True)
        End Sub

        ''' <summary>
        ''' A Nothing argument leaves the object unchanged. An inner exception is wrapped in a new
        ''' MiniException, which goes through the base ErrorInfo constructor.
        ''' </summary>
        Public Sub SetException(ByVal ex As Exception)
            If ex IsNot Nothing Then
                Me.Message = ex.Message
                Me.Source = ex.Source
                Me.StackTrace = ex.StackTrace
                If ex.InnerException IsNot Nothing Then Me.InnerException = New MiniException(ex.InnerException)
            End If

        End Sub
    End Class


End Namespace
