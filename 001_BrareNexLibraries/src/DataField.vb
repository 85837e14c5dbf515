' Holds one database column value together with its display and editing settings (name, SQL type,
' caption, nullability, updatability, format, lookup info), and gathers these fields into a
' collection looked up by name without regard to case. DataField constructors chain so the SQL
' type is set before the value, and date types start as DBNull. DataField converts both ways with
' Common.Data.Field, translating the updatable code and the Importable option. DataFields offers
' Add and AddS helpers that turn .NET values into field values, swapping chosen sentinel values
' for DBNull, and uses LCStringEqualityComparer for its keys.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports BrareNex.Common.Extensions

<Serializable> Public Class DataField : Inherits DataFieldBase
    Implements ICloneable
    Implements IIndexableObject

    ''' <summary>
    ''' The numeric order matters: FullyEditable is 0, InsertOnly 1 and ReadOnly 2, and ToFieldNew
    ''' reorders these through a lookup array.
    ''' </summary>
    Public Enum FieldUpdatableEnum
        'AUTOINCREMENT FIELDS CANNOT BE EDITED OR UPDATED. THERE IS NO OTHER OPTION FOR AUTOINCREMENT FIELDS.
        'The updatable will be used to set other options
        FullyEditable
        InsertOnly
        [ReadOnly]
    End Enum

    Public Property ID As Integer = -1
    <System.ComponentModel.DefaultValue("")>
    Public Overridable Property Text As String
    Public Function IsDataTypeNumeric() As Boolean
        Return DataType.IsNumeric()
    End Function
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Public Property DataType_AsType As Type
        Get
            Return DataType.ToSystemType()
        End Get
        Set(value As Type)
            DataType = value.ToSqlDbType
        End Set
    End Property
    <System.ComponentModel.DefaultValue("")>
    Public Property DisplayFormat As String = ""
    <DefaultValue(False)>
    Public Property AllowNull As Boolean = False
    <System.ComponentModel.DefaultValue("")>
    Public Property NullValueText As String = ""
    <System.ComponentModel.DefaultValue(FieldUpdatableEnum.FullyEditable)>
    Public Property Updatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable
    Public Property Tag As Object = Nothing
    Public Property CanImport As Boolean = False
    Public Property DefaultValue As Object = Nothing
    <DefaultValue(False)>
    Public Property HasChanged As Boolean = False
    Public Property LookupTableNo As Integer = -1
    Public Property Parent As String = ""


    ''' <summary>
    ''' Value starts as an empty string, but when DataType is already a date type it becomes DBNull
    ''' instead, so date fields never start holding "".
    ''' </summary>
    Public Sub New()
        MyBase.Value = ""
        Text = String.Empty
        If DataType.IsIn(SqlDbType.Date, SqlDbType.DateTime, SqlDbType.SmallDateTime, SqlDbType.DateTime2) Then MyBase.Value = DBNull.Value
    End Sub
    ''' <summary>
    ''' Repeats the date check because DataType only now has its final value: New("Born",
    ''' SqlDbType.Date) leaves Value as DBNull, while New("Name", SqlDbType.VarChar) leaves "".
    ''' </summary>
    Public Sub New(mFieldName As String, mDataType As SqlDbType)
        Me.New()
        MyBase.FieldName = mFieldName
        MyBase.DataType = mDataType
        If DataType.IsIn(SqlDbType.Date, SqlDbType.DateTime, SqlDbType.SmallDateTime, SqlDbType.DateTime2) Then MyBase.Value = DBNull.Value
    End Sub
    ''' <summary>
    ''' Assigns backing fields directly, so an override of Text in a derived class is not called
    ''' during construction.
    ''' </summary>
    Public Sub New(mFieldName As String, mDataType As SqlDbType, mText As String, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, mDataType)
        _Text = mText
        _AllowNull = mAllowNull
        _Updatable = mUpdatable
    End Sub

    ''' <summary>
    ''' Each typed overload picks the SqlDbType from the .NET type of mValue (String VarChar,
    ''' Integer Int, Short SmallInt, Date DateTime, Byte TinyInt, Single Real, Double Float, Decimal
    ''' Decimal, Boolean Bit) and assigns the value after that, replacing the DBNull a DateTime
    ''' field would otherwise start with.
    ''' </summary>
    Public Sub New(mFieldName As String, mText As String, mValue As String, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.VarChar, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub
    Public Sub New(mFieldName As String, mText As String, mValue As Integer, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.Int, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub
    Public Sub New(mFieldName As String, mText As String, mValue As Short, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.SmallInt, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub
    Public Sub New(mFieldName As String, mText As String, mValue As Date, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.DateTime, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub
    Public Sub New(mFieldName As String, mText As String, mValue As Byte, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.TinyInt, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub
    Public Sub New(mFieldName As String, mText As String, mValue As Single, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.Real, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub
    Public Sub New(mFieldName As String, mText As String, mValue As Double, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.Float, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub
    Public Sub New(mFieldName As String, mText As String, mValue As Decimal, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.Decimal, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub
    Public Sub New(mFieldName As String, mText As String, mValue As Boolean, Optional mAllowNull As Boolean = False, Optional mUpdatable As FieldUpdatableEnum = FieldUpdatableEnum.FullyEditable)
        Me.New(mFieldName, SqlDbType.Bit, mText, mAllowNull, mUpdatable)
        MyBase.Value = mValue
    End Sub

    ''' <summary>
    ''' Returns the backing field, so a derived override of Text does not change what ToString
    ''' shows.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Text
    End Function
    ''' <summary>
    ''' Copies every setting and the value from Obj but ends by setting HasChanged to False, so the
    ''' copy starts unchanged whatever the state of the source.
    ''' </summary>
    Public Overridable Sub CopyFrom(Obj As DataField)
        EnforceDataTypeOnValue = Obj.EnforceDataTypeOnValue
        FieldName = Obj.FieldName
        DataType = Obj.DataType
        ID = Obj.ID
        Text = Obj.Text
        Updatable = Obj._Updatable
        AllowNull = Obj.AllowNull
        DefaultValue = Obj.DefaultValue
        DisplayFormat = Obj.DisplayFormat
        NullValueText = Obj.NullValueText
        Tag = Obj.Tag
        MyBase.Value = Obj.Value
        CanImport = Obj.CanImport
        LookupTableNo = Obj.LookupTableNo
        Parent = Obj.Parent
        LookupFieldName = Obj.LookupFieldName
        ValueText = Obj.ValueText
        HasChanged = False
    End Sub
    ''' <summary>
    ''' The copy is of type DataField whatever the runtime type of Me, unless a derived class
    ''' overrides Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim target As New DataField
        target.CopyFrom(Me)
        Return target
    End Function

    ''' <summary>
    ''' KeyType is ignored; the key is FieldName as typed, whereas DataFields keys by its lowercase
    ''' form.
    ''' </summary>
    Public Overridable ReadOnly Property Key(Optional KeyType As Object = Nothing) As String Implements IIndexableObject.Key
        Get
            Return FieldName
        End Get
    End Property
    ''' <summary>
    ''' The chained constructor sets name, type, caption, nullability and Updatable (a direct cast
    ''' of the source's numeric code); the remaining settings follow, with Value last so DataType
    ''' and EnforceDataTypeOnValue are already in place.
    ''' </summary>
    Public Sub New(Src As BrareNex.Common.Data.Field)
        Me.New(Src.FieldName, Src.DataType, Src.Text, Src.AllowNull, CType(Src.Updatable, FieldUpdatableEnum))

        Me.DisplayFormat = Src.DisplayFormat
        Me.DefaultValue = Src.DefaultValue
        Me.Tag = Src.Tag
        Me.NullValueText = Src.NullValueText
        Me.EnforceDataTypeOnValue = Src.EnforceDataTypeOnValue
        Me.LookupTableNo = Src.LookupTableNo
        Me.LookupFieldName = Src.LookupFieldName
        ' CanImport is True only when Src.Options contains Importable.
        Me.CanImport = Src.Options.Contains(Common.Data.FieldOptionEnum.Importable)
        Me.Value = Src.Value
    End Sub
    ''' <summary>
    ''' The field as a Common.Data.Field, the reverse of New(Field).
    ''' </summary>
    Public Function ToFieldNew() As BrareNex.Common.Data.Field
        Dim Fld As New BrareNex.Common.Data.Field With {.FieldName = FieldName, .DataType = DataType, .Text = Text,
            .DisplayFormat = DisplayFormat, .DefaultValue = DefaultValue, .Tag = Tag, .LookupTableNo = LookupTableNo,
            .LookupFieldName = LookupFieldName, .EnforceDataTypeOnValue = EnforceDataTypeOnValue}
        ' Nullability and its display text go through initNullable together rather than as
        ' separate properties.
        Fld.initNullable(AllowNull, NullValueText)
        ' Field counts 0 updatable, 1 read-only, 2 insert-only.
        Fld.Updatable = {0, 2, 1}(Updatable)
        If CanImport Then Fld.Options.Add(Common.Data.FieldOptionEnum.Importable)
        Fld.Value = Value
        Return Fld
    End Function
End Class


''' <summary>
''' Keyed by lowercase FieldName; adding a second field whose name differs only in case throws
''' ArgumentException, because KeyedCollection rejects duplicate keys.
''' </summary>
<Serializable> Public Class DataFields : Inherits KeyedCollection(Of String, DataField)
    Public Property Tag As Object = Nothing
    ''' <summary>
    ''' A field whose FieldName is Nothing throws NullReferenceException here when it is added.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(item As DataField) As String
        Return item.FieldName.ToLower
    End Function

    Public Sub New()
        ' The comparer compares lowercase forms, so "Name" and "NAME" are the same key.
        MyBase.New(New LCStringEqualityComparer)
    End Sub
    Public Sub New(strValue As String)
        Me.New()
        Me.StringData = strValue
    End Sub

    Public Property StringData As String = ""
    ''' <summary>
    ''' Converts each Common.Data.Field in order through DataField's converting constructor.
    ''' </summary>
    Public Sub New(Src As IEnumerable(Of BrareNex.Common.Data.Field))
        Me.New()
        For i As Integer = 0 To Src.Count - 1
            Me.Add(New DataField(Src.ElementAt(i)))
        Next
    End Sub
    ''' <summary>
    ''' Returns the same instance, so callers can go on setting the field they just added.
    ''' </summary>
    Public Function Add(ByRef item As DataField) As DataField
        MyBase.Add(item)
        Return item
    End Function
    Public Function Add(FieldName As String, Text As String, DataType As SqlDbType, Optional AllowNull As Boolean = False) As DataField
        Dim dfield As New DataField(FieldName, DataType, Text, AllowNull, DataField.FieldUpdatableEnum.FullyEditable)
        MyBase.Add(dfield)
        Return dfield
    End Function

    ''' <summary>
    ''' Fields added this way have an empty caption and allow nulls, unlike the four-argument
    ''' overload, whose AllowNull defaults to False.
    ''' </summary>
    Public Function Add(FieldName As String, DataType As SqlDbType) As DataField
        Dim dfield As New DataField(FieldName, DataType, "", True)
        MyBase.Add(dfield)
        Return dfield
    End Function
    Public Function Add(FieldName As String, DataType As SqlDbType, Value As Object) As DataField
        Dim dfield As New DataField(FieldName, DataType, "", True)
        dfield.Value = Value
        MyBase.Add(dfield)
        Return dfield
    End Function

    ''' <summary>
    ''' ToSqlValue receives True unless IncludeTime is set, so by default the time part is not
    ''' requested.
    ''' </summary>
    Public Function AddS(FieldName As String, dtmValue As DateTime_Nullable, Optional IncludeTime As Boolean = False, Optional DataType As SqlDbType = SqlDbType.DateTime) As DataField
        Dim dfield As New DataField(FieldName, DataType)
        dfield.Value = dtmValue.ToSqlValue(Not IncludeTime)
        MyBase.Add(dfield)
        Return dfield
    End Function
    ''' <summary>
    ''' Stores oTrue or oFalse rather than a Boolean; with the defaults, AddS("Active", True) stores
    ''' 1 in a TinyInt field.
    ''' </summary>
    Public Function AddS(FieldName As String, Value As Boolean, Optional oTrue As Object = 1, Optional oFalse As Object = 0, Optional DataType As SqlDbType = SqlDbType.TinyInt) As DataField
        Dim dfield As New DataField(FieldName, DataType)
        If Value Then
            dfield.Value = oTrue
        Else
            dfield.Value = oFalse
        End If
        MyBase.Add(dfield)
        Return dfield
    End Function
    ''' <summary>
    ''' OnNull is a sentinel: AddS("Code", "", "") stores DBNull. Because the VB = operator treats
    ''' Nothing and "" as equal, a Value of Nothing with OnNull "" also becomes DBNull.
    ''' </summary>
    Public Function AddS(FieldName As String, Value As String, Optional OnNull As String = Nothing, Optional DataType As SqlDbType = SqlDbType.VarChar) As DataField
        Dim dfield As New DataField(FieldName, DataType)
        dfield.Value = Value
        If Not OnNull Is Nothing AndAlso Value = OnNull Then
            dfield.Value = DBNull.Value
        End If
        MyBase.Add(dfield)
        Return dfield
    End Function
    ''' <summary>
    ''' Example: AddS("Qty", 0, 0) stores DBNull, while AddS("Qty", 5, 0) stores 5 converted by
    ''' CastToSqlValue for Int.
    ''' </summary>
    Public Function AddS(FieldName As String, Value As Long, Optional OnNull As Long? = Nothing, Optional DataType As SqlDbType = SqlDbType.Int) As DataField
        Dim dfield As New DataField(FieldName, DataType)
        If Not OnNull Is Nothing AndAlso Value = OnNull.Value Then
            dfield.Value = DBNull.Value
        Else
            dfield.Value = Value.CastToSqlValue(DataType)
        End If
        MyBase.Add(dfield)
        Return dfield
    End Function

    ''' <summary>
    ''' Shadows the base indexer and reads straight from the underlying list by position.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(Index As Integer) As DataField
        Get
            Return Items.Item(Index)
        End Get
    End Property
    ''' <summary>
    ''' Lowercases the name first; a missing name raises KeyNotFoundException from KeyedCollection.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(FieldName As String) As DataField
        Get
            Return MyBase.Item(FieldName.ToLower)
        End Get
    End Property

    Public Shadows Function Contains(FieldName As String) As Boolean
        Return MyBase.Contains(FieldName.ToLower)
    End Function
    ''' <summary>
    ''' A linear scan comparing lowercase names that returns -1 when the name is absent, where Item
    ''' would throw instead.
    ''' </summary>
    Public Function IndexOf(FieldName As String) As Integer
        For i As Integer = 0 To Me.Count - 1
            If Me.Items.Item(i).FieldName.ToLower = FieldName.ToLower Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class

''' <summary>
''' Compares strings by their ToLower forms and hashes the same lowercase form, so strings that
''' compare equal also hash alike; ToLower follows the current culture.
''' </summary>
<Serializable> Public Class LCStringEqualityComparer
    Implements IEqualityComparer(Of String), IEqualityComparer
    Public Overloads Function Equals(x As String, y As String) As Boolean Implements IEqualityComparer(Of String).Equals
        Return x.ToLower = y.ToLower
    End Function
    Public Overloads Function GetHashCode(obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
        Return obj.ToLower.GetHashCode
    End Function
    ''' <summary>
    ''' The non-generic members call ToString and then use the string versions; Nothing arguments
    ''' throw NullReferenceException.
    ''' </summary>
    Public Overloads Function Equals1(x As Object, y As Object) As Boolean Implements IEqualityComparer.Equals
        Return Equals(x.ToString, y.ToString)
    End Function

    Public Overloads Function GetHashCode1(obj As Object) As Integer Implements IEqualityComparer.GetHashCode
        Return GetHashCode(obj.ToString)
    End Function
End Class
