' A filter panel control that holds a collection of filter fields shown in a tree view and joins
' each field's SQL fragment into one AND-ed condition. The condition can be built as a plain
' string, as a string plus a parameter collection, or written into a list request with optional
' include and exclude field names. Enter in the tree, the toolbar apply button and PerformApply
' raise events that subscribers handle. Per-type text colours are kept in a three-slot array
' indexed by filter field type.
Imports BrareNex.SharedControls.Images
Imports BrareNex.Common.Extensions

Namespace FilterEngines

Public Class PRFilterEngine
    Implements IFilterEngine

#Region "Events"

#Region "FilterApplied"
    Public Event FilterApplied(ByRef sender As PRFilterEngine)
    Public Event KeyDown(ByRef sender As PRFilterEngine, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event KeyEnter(ByRef sender As PRFilterEngine)
#End Region 'FilterApplied

#Region "RefreshFilterFields"
    Public Event RefreshFilterFields(ByRef sender As PRFilterEngine)
#End Region 'RefreshFilterFields

#End Region '"Events"


#Region "Variables"

    Private _Fields As FilterFieldCollection
    ''' <summary>
    ''' Bounds are 0 to 2. TextColor uses the enum value directly as the index, so only enum members
    ''' whose value is 0, 1 or 2 have a slot.
    ''' </summary>
    Private _TextColor(2) As Color
    Private _ShowToolbar As Boolean

#End Region '"Variables"

#Region "Constructors"

    Public Sub New()
        InitializeComponent()
        _Fields = New FilterFieldCollection(Me)
        _TextColor(0) = Color.Black
        _TextColor(1) = Color.Blue
        _TextColor(2) = Color.Purple
        ' Set through the property rather than the field, so the toolbar itself is also hidden.
        Me.ShowToolbar = False

        tsbApply.Image = Images.Ok_16()
        tsmRefreshFilter.Image = Images.Refresh_16()
    End Sub

#End Region '"Constructors"

#Region "Properties"

    Public ReadOnly Property Fields() As FilterFieldCollection
        Get
            Return _Fields
        End Get
    End Property

    Public ReadOnly Property TreeView() As Syncfusion.Windows.Forms.Tools.TreeViewAdv Implements IFilterEngine.TreeView
        Get
            Return tvwData
        End Get
    End Property

    Public Property ShowToolbar() As Boolean
        Get
            Return _ShowToolbar
        End Get
        Set(ByVal Value As Boolean)
            _ShowToolbar = Value
            tbrFilter.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Implements the interface's Item member, which lets IFilterEngine callers read and write the
    ''' colours by field type.
    ''' </summary>
    Public Property TextColor(ByVal FilterFieldType As FilterFieldTypeEnum) As Color Implements IFilterEngine.Item
        Get
            Return _TextColor(FilterFieldType)
        End Get
        Set(ByVal Value As Color)
            _TextColor(FilterFieldType) = Value
        End Set
    End Property
    Public Property TextColor_StandardLookup() As Color
        Get
            Return Me.TextColor(FilterFieldTypeEnum.StandardLookup)
        End Get
        Set(ByVal Value As Color)
            Me.TextColor(FilterFieldTypeEnum.StandardLookup) = Value
        End Set
    End Property
    Public Property TextColor_Custom() As Color
        Get
            Return Me.TextColor(FilterFieldTypeEnum.Custom)
        End Get
        Set(ByVal Value As Color)
            Me.TextColor(FilterFieldTypeEnum.Custom) = Value
        End Set
    End Property
    Public Property TextColor_AdvancedLookup() As Color
        Get
            Return Me.TextColor(FilterFieldTypeEnum.AdvancedLookup)
        End Get
        Set(ByVal Value As Color)
            Me.TextColor(FilterFieldTypeEnum.AdvancedLookup) = Value
        End Set
    End Property

#End Region '"Properties"

#Region "Methods"

    Public Function BuildSQL() As String
        Dim _SQL As String
        Dim _Current As String
        Dim i As Integer

        _SQL = ""
        For i = 0 To Me.Fields.Count - 1
            _Current = Me.Fields.Item(i).BuildSQL
            ' The separator is added only when both the text so far and the new fragment are
            ' non-empty. Fields that return an empty fragment are therefore skipped without a
            ' dangling AND: fragments "", "A=1", "", "B=2" give "A=1 AND B=2".
            If _SQL <> "" And _Current <> "" Then _SQL = _SQL & " AND "
            _SQL = _SQL & _Current
        Next i

        BuildSQL = _SQL

    End Function
    Public Function BuildSQL(ByRef Params As BrareNex.Libraries.DataFields) As String
        Dim _SQL As String
        Dim _Current As String
        Dim i As Integer

        _SQL = ""
        ' Params is ByRef, so a Nothing argument is replaced by a new collection the caller
        ' receives. An existing collection is cleared so parameters from an earlier build are not
        ' mixed in.
        If Params Is Nothing Then
            Params = New Libraries.DataFields
        Else
            Params.Clear()
        End If

        For i = 0 To Me.Fields.Count - 1
            _Current = Me.Fields.Item(i).BuildSQL(Params)
            If _SQL <> "" And _Current <> "" Then _SQL = _SQL & " AND "
            _SQL = _SQL & _Current
        Next i

        ' The finished condition is also stored on the parameter collection as well as being
        ' returned.
        Params.StringData = _SQL

        BuildSQL = _SQL

    End Function

    Public Sub BuildSQL(ByRef FilterObj As Libraries.TransportObjects.DataListRequest, _
                         Optional ByVal IncludeOnlyFields As IEnumerable(Of String) = Nothing, _
                         Optional ByVal ExcludeFields As IEnumerable(Of String) = Nothing)

        ' The name lists are normalised with the Common extensions so they can be compared with
        ' the lower-cased, trimmed field names below.
        If IncludeOnlyFields IsNot Nothing Then
            IncludeOnlyFields = IncludeOnlyFields.ToLower.Trim(True)
        End If
        If ExcludeFields IsNot Nothing Then
            ExcludeFields = ExcludeFields.ToLower.Trim(True)
        End If

        ' Resetting the request first means repeated calls rebuild the filter instead of appending
        ' to the previous one.
        FilterObj.Parameters.Clear()
        FilterObj.FilterString = ""

        For i As Integer = 0 To Me.Fields.Count - 1
            ' When both lists are given, a field must appear in the include list and must not
            ' appear in the exclude list. The exclude check is reached only for fields that passed
            ' the include check.
            If (IncludeOnlyFields IsNot Nothing) AndAlso _
                (Not IncludeOnlyFields.Contains(Me.Fields.Item(i).FieldName.ToLower.Trim)) Then
                Continue For

            ElseIf (ExcludeFields IsNot Nothing) AndAlso _
                (ExcludeFields.Contains(Me.Fields.Item(i).FieldName.ToLower.Trim)) Then
                Continue For
            End If

            Dim _Current As String = Me.Fields.Item(i).BuildSQL(FilterObj.Parameters)
            If FilterObj.FilterString <> "" And _Current <> "" Then FilterObj.FilterString &= " AND "
            FilterObj.FilterString &= _Current
        Next i

    End Sub

#End Region '"Methods"

#Region "Event Handlers"

    Private Sub tvwData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwData.KeyDown
        ' With this in place, an exception thrown by a KeyDown subscriber does not stop the Enter
        ' handling below.
        On Error Resume Next
        RaiseEvent KeyDown(Me, e)

        ' Only Enter is marked handled and its KeyPress suppressed, once KeyDown subscribers
        ' have run and the filter is applied.
        If e.KeyCode = Keys.Enter Then
            Me.PerformApply()
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Friend Sub PerformApply() Implements BrareNex.SharedControls.FilterEngines.IFilterEngine.PerformApply
        On Error Resume Next
        RaiseEvent KeyEnter(Me)

        ' Enter applies the filter only while the toolbar is shown. Otherwise only KeyEnter is
        ' raised.
        If ShowToolbar Then
            ApplyFilter()
        End If

    End Sub

    Public Sub ApplyFilter()
        On Error Resume Next
        RaiseEvent FilterApplied(Me)

    End Sub
    Private Sub tsbApply_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbApply.ButtonClick
        ApplyFilter()
    End Sub

    ''' <summary>
    ''' Every value's Checked flag is set back to its CheckedByDefault flag. FilterApplied is not
    ''' raised here, so the filter stays unapplied until Apply is used.
    ''' </summary>
    Private Sub tsmSelectDefaultFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSelectDefaultFilter.Click
        On Error Resume Next
        For Each _Field As FilterField In Me.Fields
            For Each _Value As FilterFieldValue In _Field.FieldValues
                _Value.Checked = _Value.CheckedByDefault
            Next
        Next

    End Sub

    Private Sub tsmRefreshFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmRefreshFilter.Click
        ' The refresh itself is left to subscribers. This control only signals the request.
        RaiseEvent RefreshFilterFields(Me)
    End Sub

#End Region '"Event Handlers"

End Class

End Namespace
