''' <summary>
''' Describes one named, typed field value and turns it into a SqlClient parameter. Fields compare
''' and hash by name without regard to case, so they can act as a key comparer in sets and
''' dictionaries. The Value setter can replace unusable dates with DBNull when
''' EnforceDataTypeOnValue is on. Constructors and Clone assign through the Value property, so the
''' same check runs again whenever a field is built or copied. Because Value depends on DataType,
''' DataType must be set before Value.
''' </summary>
<Serializable()> _
Public Class DataFieldBase
    Implements IEqualityComparer(Of DataField), ICloneable, IIndexableObject

    <System.ComponentModel.DefaultValue("")> _
    Property FieldName As String = ""
    <System.ComponentModel.DefaultValue(SqlDbType.VarChar)> _
    Property DataType As SqlDbType = SqlDbType.VarChar
    <System.ComponentModel.DefaultValue(True)> _
    Property EnforceDataTypeOnValue As Boolean = True

    Private _Value As Object

    Public Property Value As Object
        Get
            Return _Value
        End Get
        Set(ByVal value As Object)
            ' Only when enforcing, when IsDateTime accepts DataType and when the value is not
            ' already DBNull. A non-date value, or the VB literal #12:00:00 AM# (midnight on
            ' 1/1/0001, the default Date), is stored as DBNull so it is never sent as a real date.
            If EnforceDataTypeOnValue AndAlso IsDateTime(_DataType) AndAlso Not IsDBNull(value) Then
                If (Not IsDate(value)) OrElse CDate(value) = #12:00:00 AM# Then value = DBNull.Value
            End If
            _Value = value
        End Set
    End Property

    Public Function GetParameter(Optional IncludeValue As Boolean = True) As System.Data.SqlClient.SqlParameter
        ' ToValue chooses between "" and "@" depending on whether FieldName already starts with
        ' "@", so the parameter name carries exactly one "@" prefix, e.g. "Qty" becomes "@Qty".
        Dim res As New System.Data.SqlClient.SqlParameter(ToValue(Of String)(FieldName.StartsWith("@"), "", "@") & _FieldName, _DataType)
        ' With IncludeValue False the parameter carries only its name and type, and its value is
        ' set later.
        If (IncludeValue) Then res.Value = _Value
        Return res
    End Function

    Public Sub New()

    End Sub

    Public Sub New(mFieldName As String, Optional mDataType As System.Data.SqlDbType = SqlDbType.VarChar, Optional mValue As Object = Nothing, Optional mEnforceDataType As Boolean = True)
        ' EnforceDataTypeOnValue and DataType are both set before Value is assigned, so the date
        ' check in the setter sees the final settings.
        EnforceDataTypeOnValue = mEnforceDataType
        FieldName = mFieldName : DataType = mDataType
        ' Bit fields are stored as TinyInt.
        If DataType = SqlDbType.Bit Then DataType = SqlDbType.TinyInt

        ' A missing value becomes DBNull, so GetParameter sends a database null rather than an
        ' unset value.
        If mValue Is Nothing Then Value = DBNull.Value Else Value = mValue
    End Sub
    Public Sub New(Fld As DataFieldBase)
        Me.New(Fld.FieldName, Fld.DataType, Fld.Value, Fld.EnforceDataTypeOnValue)
    End Sub

    Public Sub New(Fld As DataFieldBase, ByVal mValue As Object)
        Me.New(Fld.FieldName, Fld.DataType, mValue, Fld.EnforceDataTypeOnValue)
    End Sub

    ''' <summary>
    ''' Matches by field name, ignoring case, and matches GetHashCode below so that equal fields
    ''' hash alike.
    ''' </summary>
    Public Overloads Function Equals(ByVal x As DataField, ByVal y As DataField) As Boolean Implements IEqualityComparer(Of DataField).Equals
        Return (x.FieldName.ToLower = y.FieldName.ToLower)
    End Function

    Public Overloads Function GetHashCode(ByVal obj As DataField) As Integer Implements IEqualityComparer(Of DataField).GetHashCode
        Return obj.FieldName.ToLower.GetHashCode
    End Function

    ''' <summary>
    ''' Clone assigns Value through the property, so the date check runs again on the copy.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        Dim mField As DataFieldBase = New DataFieldBase
        mField.FieldName = FieldName
        mField.DataType = DataType
        mField.EnforceDataTypeOnValue = EnforceDataTypeOnValue
        mField.Value = Value
        Return mField
    End Function

    ''' <summary>
    ''' KeyType is ignored; the field name alone is the key.
    ''' </summary>
    Default Public Overridable ReadOnly Property Key(Optional KeyType As Object = Nothing) As String Implements IIndexableObject.Key
        Get
            Return FieldName
        End Get
    End Property

    ' Return a String that represents the current object.
    Public Overrides Function ToString() As String
        Return FieldName
    End Function
End Class
