' Describes a filterable field: its lookup values, check states and defaults, and its conversion
' to and from ManagerForms.FilterField. A field is built empty, from a DataFieldBase with a type,
' or from a FilterField whose values are mapped into FieldValues. PopulateValues appends values
' from a DataTable. SetChecked_Children pushes a check state down to the values, and
' ToFilterFieldNew builds a FilterField back from the current state. FilterEngineFieldCollection
' holds fields by string key and can be serialized.
Imports BrareNex.Common.Data
Imports BrareNex.Libraries
Imports BrareNex.Common.ManagerForms
Imports System.Runtime.Serialization
Imports C1.Win.C1FlexGrid

Namespace FilterEngines

#Region "FilterEngines structures"

<Serializable()>
Public Class FilterEngineField
    Inherits DataField

    Property HasSecurity As Boolean
    Overridable Property FieldType As FilterFieldTypeEnum

    Public Property CheckedByDefault As DefaultSelectedEnum
        Get
            Return _CheckedByDefault
        End Get
        Set(value As DefaultSelectedEnum)
            ' Setting this also resets Checked: All gives Checked, None gives Unchecked and Some
            ' gives Indeterminate.
            _CheckedByDefault = value

            Select Case _CheckedByDefault
                Case DefaultSelectedEnum.All
                    Checked = CheckState.Checked

                Case DefaultSelectedEnum.None
                    Checked = CheckState.Unchecked

                Case DefaultSelectedEnum.Some
                    Checked = CheckState.Indeterminate
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The backing field starts at All directly, so the setter's side effect on Checked does not
    ''' run at construction.
    ''' </summary>
    Private _CheckedByDefault As DefaultSelectedEnum = DefaultSelectedEnum.All

    'Wanted to pass this as a string, but the object cannot be serialized.
    Public Property InvisibleValue As Object = -1

    Public Property FieldValues As FilterEngineFieldValueCollection = New FilterEngineFieldValueCollection
    Public Property DefaultCheckedValues As List(Of Integer) = New List(Of Integer)
    Overridable Property Checked As CheckState
    Overridable Property ForeColor As Color
    Overridable Property Visible As Boolean

    Public Property CollapsedByDefault As Boolean = True
    Public Property ExcludeIfAllSelected As Boolean = False

    Public Sub New()
        ' Backing fields are assigned instead of the Overridable properties, so setters in derived
        ' classes do not run during construction.
        _Checked = CheckState.Checked
        _ForeColor = Color.Empty
        _FieldType = FilterFieldTypeEnum.StandardLookup
        _HasSecurity = False
        _Visible = True
    End Sub

    Public Sub New(ByVal Fld As DataFieldBase, ByVal fType As FilterFieldTypeEnum)
        ' MyClass.New runs this class's parameterless constructor before the field name, data type
        ' and type are copied.
        MyClass.New()
        Me.FieldName = Fld.FieldName
        Me.DataType = Fld.DataType
        Me.FieldType = fType
    End Sub

    Public Sub New(ByVal Fld As Common.ManagerForms.FilterField)
        ' This constructor skips the parameterless one, so Checked and ForeColor keep their type
        ' defaults. FieldType also keeps its default when FilterType matches none of the three
        ' branches.
        MyBase.New(Fld)

        If Fld.FilterType = Common.ManagerForms.FilterTypeEnum.StandardLookup Then
            FieldType = FilterFieldTypeEnum.StandardLookup
        ElseIf Fld.FilterType = Common.ManagerForms.FilterTypeEnum.Custom Then
            FieldType = FilterFieldTypeEnum.Custom
        ElseIf Fld.FilterType = Common.ManagerForms.FilterTypeEnum.AdvancedLookup Then
            FieldType = FilterFieldTypeEnum.AdvancedLookup
        End If

        HasSecurity = (Fld.Options.Contains(Common.Data.FieldOptionEnum.HasSecurity))
        Visible = (Not Fld.Options.Contains(Common.Data.FieldOptionEnum.DoNOTDisplay))

        Dim cvList As List(Of Common.ManagerForms.FilterValue) = Fld.GetValuesList
        Me.FieldValues = New FilterEngineFieldValueCollection
        ' Values are mapped one to one. Enabled is true only for Active values, and HasAccess is
        ' false only for NoAccess, so an inactive value is disabled but still accessible.
        Me.FieldValues.AddRange((From item In cvList
                                 Select New FilterEngineFieldValue With {.Text = item.Text,
                                                                       .Value = item.ID,
                                                                       .Checked = item.Checked,
                                                                       .Enabled = (item.State = ValueStateEnum.Active),
                                                                       .CheckedByDefault = item.DefaultChecked,
                                                                       .HasAccess = (item.State <> ValueStateEnum.NoAccess)}))

    End Sub

    <System.Runtime.CompilerServices.IndexerName("Key")>
    Public Overrides ReadOnly Property Key(Optional ByVal KeyType As Object = Nothing) As String
        Get
            ' A Nothing or blank KeyType returns FieldName alone. Otherwise the trimmed KeyType is
            ' used as a prefix, so " A " with FieldName "Dept" gives "ADept".
            If KeyType Is Nothing Then
                Return Me.FieldName
            Else
                If KeyType.ToString.Trim() = "" Then
                    Return Me.FieldName
                Else
                    Return KeyType.ToString.Trim() + Me.FieldName
                End If
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me.Text
    End Function

    Public Overridable Function Ext() As FilterEngine.FilterEngineFieldExt
        Return Nothing
    End Function


    Public Sub SetChecked_Children(ByVal NewState As CheckState)

        For i As Integer = 0 To Me.FieldValues.Count - 1
            ' Hidden, disabled or inaccessible values keep their current state.
            If Me.FieldValues(i).Visible = True AndAlso Me.FieldValues(i).Enabled = True AndAlso Me.FieldValues(i).HasAccess Then

                Dim tState As CheckState = NewState
                ' Indeterminate means each value goes back to its own default, mapped through
                ' ToValue. Any resulting state other than Unchecked checks the value.
                If tState = CheckState.Indeterminate Then tState = Me.FieldValues(i).CheckedByDefault.ToValue(CheckState.Checked, CheckState.Unchecked)
                Me.FieldValues(i).Checked = (tState <> CheckState.Unchecked)

            End If
        Next

        ' The field takes NewState even if no value qualified for the change.
        Me.Checked = NewState

    End Sub

    Public Overridable Sub PopulateValues(ByVal Tbl As DataTable, ByVal fldValue As String, ByVal fldText As String)

        Try

            ' Standard lookups first get a hidden, disabled, checked entry holding InvisibleValue.
            ' Because it is hidden and disabled, SetChecked_Children never changes it. FieldValues
            ' is not cleared, so each call appends more entries.
            If Me.FieldType = FilterFieldTypeEnum.StandardLookup Then
                Me.FieldValues.Add(New FilterEngineFieldValue() With {.Value = Me.InvisibleValue,
                                                                      .Enabled = False,
                                                                      .Visible = False,
                                                                    .CheckedByDefault = True,
                                                                        .Checked = True})
            End If

            ' When nulls are allowed, a DBNull entry comes before the table rows. It is checked
            ' only when the default is All.
            If MyBase.AllowNull = True Then
                With Me.FieldValues.Add(MyBase.NullValueText, DBNull.Value)
                    .CheckedByDefault = (Me.CheckedByDefault = DefaultSelectedEnum.All)
                    .Checked = .CheckedByDefault
                End With
            End If


            For i As Integer = 0 To Tbl.Rows.Count - 1
                With Me.FieldValues.Add(Tbl.Rows(i)(fldText).ToString, Tbl.Rows(i)(fldValue))

                    .CheckedByDefault = (Me.CheckedByDefault = DefaultSelectedEnum.All)
                    .Checked = .CheckedByDefault
                    ' With Some, a row is checked when its value, converted with CInt, is listed.
                    ' For example, with DefaultCheckedValues {3, 7}, row 7 is checked and row 5
                    ' stays unchecked. A value that CInt cannot convert throws, and the exception
                    ' is rethrown below.
                    If Me.CheckedByDefault = DefaultSelectedEnum.Some AndAlso Me.DefaultCheckedValues.Count > 0 Then
                        If Me.DefaultCheckedValues.Contains(CInt(.Value)) Then
                            .CheckedByDefault = True
                            .Checked = True
                        End If
                    End If
                End With
            Next

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Public Function ToFilterFieldNew() As Common.ManagerForms.FilterField
        ' The FieldType value plus one becomes the ManagerForms filter type. The third argument is
        ' true when HasSecurity is true or ExcludeIfAllSelected is false. For example, no security
        ' with ExcludeIfAllSelected true gives False.
        Dim fF As Common.ManagerForms.FilterField = New Common.ManagerForms.FilterField(MyBase.ToFieldNew, Me.FieldType + 1, (Me.HasSecurity Or (Not Me.ExcludeIfAllSelected)))


        Select Case Me.CheckedByDefault
            Case DefaultSelectedEnum.All
                fF.DefaultChecked = DefaultCheckedEnum.All
            Case DefaultSelectedEnum.None
                fF.DefaultChecked = DefaultCheckedEnum.None
            ' Some, and any other value, maps to DefaultCheckedEnum.Some.
            Case Else
                fF.DefaultChecked = DefaultCheckedEnum.Some
        End Select

        If Not Me.DefaultCheckedValues Is Nothing AndAlso Me.DefaultCheckedValues.Count > 0 Then
            For i As Integer = 0 To DefaultCheckedValues.Count - 1
                ' The integer ids are copied as strings.
                fF.CheckedByDefault.Add(DefaultCheckedValues(i).ToString)
            Next
        End If

        ' InvisibleValue is added to InternalCheckedValues on every call, whether or not a hidden
        ' entry exists in FieldValues.
        fF.InternalCheckedValues.Add(Me.InvisibleValue)
        For i As Integer = 0 To Me.FieldValues.Count - 1
            With FieldValues(i)
                ' Every value is copied, including hidden and disabled ones, and each is marked
                ' Active whatever its Enabled or HasAccess state.
                fF.Values.Add(New FilterValue(.Value, .Text, .Checked, ValueStateEnum.Active))
            End With
        Next

        Return fF

    End Function

End Class

<Serializable()>
Public Class FilterEngineFieldCollection
    Inherits KeyedCollection(Of String, FilterEngineField)

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The deserialization constructor passes the stored data to the base collection so a
    ''' serialized collection can be rebuilt.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class

#End Region

End Namespace
