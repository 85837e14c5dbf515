Namespace TransportObjects
''' <summary>
''' Describes one lookup-table fetch; its Key gives value equality so requests can be deduplicated
''' or used as dictionary and cache keys.
''' </summary>
<Serializable()> Public Class LookupRequestBase
    Implements IComparable(Of LookupRequestBase), _
                System.Collections.Generic.IComparer(Of LookupRequestBase), _
                IEqualityComparer, _
                System.Collections.Generic.IEqualityComparer(Of LookupRequestBase)

    Public Overridable Property TableNo As Integer = -1

    Public Property CustomTableName As String = ""
    Public Property CustomFilter As String = "-1" '// Special cases to indicate the FilterName
    Public Property CustomSort As String = "-1" '// Special cases to indicate the SortName
    Public Property Fields As String = "*"
    ''' <summary>
    ''' Passed to TableInfo.ToString as a Short when building the FROM clause.
    ''' </summary>
    Public Property GetFrom As Byte = 1
    Public Property dtmRefreshed As ServerObjects.DateTime_Nullable = DBNull.Value
    Public Property AllowCache As Boolean = True

#Region "IComparable Implementation"

    ''' <summary>
    ''' Orders by TableNo, then trimmed lower-case table name, then filter, then GetFrom; Fields and
    ''' CustomSort are ignored, so requests differing only in those compare as 0 while their Keys
    ''' differ.
    ''' </summary>
    Function Compare(x As LookupRequestBase, y As LookupRequestBase) As Integer _
        Implements IComparer(Of LookupRequestBase).Compare
        If (x.TableNo <> y.TableNo) Then Return x.TableNo.CompareTo(y.TableNo)
        If (x.CustomTableName.ToLower.Trim <> y.CustomTableName.ToLower.Trim) Then Return String.CompareOrdinal(x.CustomTableName.ToLower.Trim, y.CustomTableName.ToLower.Trim)
        If (x.CustomFilter.Trim.ToLower <> y.CustomFilter.Trim.ToLower) Then Return String.CompareOrdinal(x.CustomFilter.Trim.ToLower, y.CustomFilter.Trim.ToLower)
        If (x.GetFrom <> y.GetFrom) Then Return x.GetFrom.CompareTo(y.GetFrom)
        Return 0
    End Function
    Public Function CompareTo(other As LookupRequestBase) As Integer _
        Implements IComparable(Of LookupRequestBase).CompareTo
        Return Compare(Me, other)
    End Function

#End Region

#Region "IEquatable Requirements"
    ''' <summary>
    ''' Both operators read Key on each side, so a Nothing operand throws.
    ''' </summary>
    Public Shared Operator =(ByVal x As LookupRequestBase, y As LookupRequestBase) As Boolean
        Return (x.Key = y.Key)
    End Operator

    Public Shared Operator <>(ByVal x As LookupRequestBase, y As LookupRequestBase) As Boolean
        Return (x.Key <> y.Key)
    End Operator

    Public ReadOnly Property Key As String
        Get
            ' Example: TableNo 5, no custom table, filter "-1", GetFrom 1, Fields "*" gives
            ' "[5]/[].(-1),1:*"; lowercasing makes casing differences irrelevant, and CustomSort
            ' is not part of the key.
            Return String.Format("[{0}]/[{1}].({2}),{3}:{4}", TableNo.ToString.Trim, CustomTableName, CustomFilter, GetFrom.ToString.Trim, Fields).ToLower.Trim
        End Get
    End Property
    Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer.Equals
        Return (CType(x, LookupRequestBase).Key = CType(y, LookupRequestBase).Key)
    End Function

    ''' <summary>
    ''' Hashing the same Key used by Equals keeps hash-based collections consistent with equality.
    ''' </summary>
    Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer.GetHashCode
        Return CType(obj, LookupRequestBase).Key.GetHashCode
    End Function


    Public Overloads Function Equals(x As LookupRequestBase, y As LookupRequestBase) As Boolean Implements IEqualityComparer(Of LookupRequestBase).Equals
        Return (x.Key = y.Key)
    End Function

    Public Overloads Function GetHashCode(obj As LookupRequestBase) As Integer Implements IEqualityComparer(Of LookupRequestBase).GetHashCode
        Return obj.Key.GetHashCode
    End Function
#End Region

    ''' <summary>
    ''' Builds the clauses after SELECT first and prepends the field list at the end, because Fields
    ''' may be reset along the way.
    ''' </summary>
    Public Function GenerateSelectSQL(Optional TableInfo As ServerObjects.DatabaseTable = Nothing) As String
        Dim sSQL As String = " FROM "
        Dim HasReqFilter As Boolean = False

        ' A custom table name wins; otherwise the table info renders the name for GetFrom; with
        ' neither, a "{Tablename}" placeholder is left for later substitution.
        If (CustomTableName.Trim <> "") Then
            sSQL &= CustomTableName
        Else
            If Not (TableInfo Is Nothing) Then
                sSQL &= TableInfo.ToString(CShort(GetFrom))
            Else
                sSQL &= "{Tablename}"
            End If
        End If

        ' Rewrites the property itself, so an empty or one-character field list becomes "*" and
        ' the Key changes too.
        If (Fields.Length < 2) Then Fields = "*"

        ' A required filter always comes first, and later filters are joined to it with AND.
        If (Not TableInfo Is Nothing) AndAlso (TableInfo.RequiredFilter <> "") Then
            sSQL &= " WHERE " & TableInfo.RequiredFilter
            HasReqFilter = True
        End If

        ' Filters over two characters are used verbatim; exactly "-1" falls back to the default
        ' filter; any other short value, such as "", adds no filter. Example: required "Active=1",
        ' filter "-1", default "Type=2" gives "WHERE Active=1 AND Type=2".
        If (CustomFilter.Length > 2) Then
            If HasReqFilter Then
                sSQL &= " AND "
            Else
                sSQL &= " WHERE "
            End If
            sSQL &= CustomFilter
        Else
            If (CustomFilter = "-1") AndAlso (Not TableInfo Is Nothing) AndAlso (Not TableInfo.DefaultFilter = "") Then
                If HasReqFilter Then
                    sSQL &= " AND "
                Else
                    sSQL &= " WHERE "
                End If
                sSQL &= TableInfo.DefaultFilter
            End If
        End If

        ' The same rule applies to sorting: longer text is used as-is, "-1" takes the default
        ' sort, and other short values add no ORDER BY.
        If (CustomSort.Length > 2) Then
            sSQL &= " ORDER BY " & CustomSort
        Else
            If (CustomSort = "-1") AndAlso (Not TableInfo Is Nothing) AndAlso (TableInfo.DefaultSort <> "") Then
                sSQL &= " ORDER BY " & TableInfo.DefaultSort
            End If
        End If

        sSQL = "SELECT " & Fields & sSQL
        Return sSQL
    End Function

End Class

''' <summary>
''' Carries the item and parent IDs, the lookup tables to fetch with them, and flags and named
''' options that shape the response.
''' </summary>
<Serializable()> Public Class RequestObjectBase
    Public Property LookupRequests As List(Of LookupRequestBase) = New List(Of LookupRequestBase)
    Public Property ID As Integer = -1
    Public Property ParentID As Integer = -1
    Public Property RetrieveLookupData As Boolean = True
    Public Property UseCompression As Boolean = True
    Public Property IncludeRelatedData As Boolean = False
    Public Property Options As Collections.Specialized.NameValueCollection = New Collections.Specialized.NameValueCollection

    Public Sub New(Optional ItemID As Integer = -1, Optional mParentID As Integer = -1)
        ' Replaces the list already created by the property initializer, so each instance starts
        ' with an empty, unshared list.
        LookupRequests = New List(Of LookupRequestBase)
        ID = ItemID
        ParentID = mParentID
    End Sub
End Class
End Namespace

Public Enum DataSourceTypeEnum As Byte
    SQLServer = 0
    Excel = 1
    Access = 2
    OleDB = 3
    ODBC = 4
    Text = 5
    XML = 6
End Enum
