' Hosts a tree-style filter editor in a C1FlexGrid: each filter field is a level-0 node and each
' candidate value is a child node, and the wrapper classes below read and write check state, text,
' colour and visibility directly on those grid rows. The Ext collections create nodes as items are
' added and remove them as items go. Every node's row UserData points back at its wrapper, which
' is how the grid event handlers find the field or value behind a row. The key, mouse and edit
' handlers keep parent and child check states consistent and add or remove custom values. BuildSQL
' asks each field for a SQL fragment, joins them with AND and collects named parameters into the
' request.
Imports BrareNex.Libraries
Imports BrareNex.Common
Imports BrareNex.Common.Extensions
Imports System.ComponentModel
Imports BrareNex.Libraries.TransportObjects
Imports BrareNex.SharedControls.FilterEngines.CellEditors
Imports DevComponents.DotNetBar
Imports C1.Win.C1FlexGrid

Namespace FilterEngines
Public Class FilterEngine

    Public Event FilterApplied(ByRef sender As FilterEngine)
    Public Event RefreshFilterFields(ByRef sender As FilterEngine)
    Public Event AddLookupValues_Clicked(ByRef Fld As FilterEngineFieldExt)

    Private _Fields As New FilterEngineFieldCollectionExt(Me)
    ''' <summary>
    ''' Default text colours per field type, indexed by the enum's numeric value through TextColor;
    ''' only numeric values 0 to 2 have an entry.
    ''' </summary>
    Private _TextColor() As Color = {Color.Black, Color.Blue, Color.Purple}
    Private _ShowToolbar As Boolean = True

    ''' <summary>
    ''' Set by the Enter key handler so the edit the grid would start for that same key press is
    ''' cancelled once in BeforeEdit.
    ''' </summary>
    Private _PressedEnter As Boolean = False


    Public Sub New()

        InitializeComponent()

        biApply.Image = Images.Execute(16)
        biRefreshEngine.Image = Images.Refresh(16)

        grdData.Styles.Highlight.ForeColor = System.Drawing.SystemColors.WindowText
        ' Clearing the fields also sets the grid's row count to zero (see ClearItems), so this has
        ' to run after InitializeComponent has created grdData.
        Fields.Clear()

    End Sub


    Public ReadOnly Property Fields As FilterEngineFieldCollectionExt
        Get
            Return _Fields
        End Get
    End Property


    Public Property ShowToolbar As Boolean
        Get
            Return _ShowToolbar
        End Get
        Set(ByVal value As Boolean)
            _ShowToolbar = value
            ' The flag is kept separately because PerformApply reads it to decide whether Enter
            ' applies the filter.
            barFilter.Visible = value
        End Set
    End Property


    Private Sub tsbApply_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biApply.Click
        ApplyFilter()
    End Sub


    ''' <summary>
    ''' Resets every value of every field to its CheckedByDefault state; with On Error Resume Next,
    ''' a value whose assignment fails is skipped and the loop carries on.
    ''' </summary>
    Private Sub tsmSelectDefaultFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biSelectDefaultFilter.Click
        On Error Resume Next

        Dim FldNum, SubFldNum As Integer

        For FldNum = 0 To Fields.Count - 1
            For SubFldNum = 0 To Fields(FldNum).FieldValues.Count - 1
                Fields(FldNum).FieldValues(SubFldNum).Checked = Fields(FldNum).FieldValues(SubFldNum).CheckedByDefault
            Next
        Next

    End Sub


    Private Sub tsmRefreshFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biRefreshEngine.Click
        RaiseEvent RefreshFilterFields(Me)
    End Sub


    ''' <summary>
    ''' Used by the Enter key: the filter is applied from the keyboard only while the toolbar is
    ''' shown.
    ''' </summary>
    Friend Sub PerformApply()
        On Error Resume Next

        If ShowToolbar Then ApplyFilter()
    End Sub


    ''' <summary>
    ''' Only raises FilterApplied; handlers of that event do the actual work, and any error raised
    ''' by a handler is swallowed here by On Error Resume Next.
    ''' </summary>
    Public Sub ApplyFilter()
        On Error Resume Next
        RaiseEvent FilterApplied(Me)
    End Sub


    ''' <summary>
    ''' Reads and writes the colour slot for a field type by casting the enum to Byte as the array
    ''' index; FilterEngineFieldCollectionExt.Add uses it for fields that arrive with Color.Empty.
    ''' </summary>
    Default Public Property TextColor(ByVal FilterFieldType As FilterFieldTypeEnum) As Color
        Get
            Return _TextColor(CType(FilterFieldType, Byte))
        End Get
        Set(ByVal value As Color)
            _TextColor(CType(FilterFieldType, Byte)) = value
        End Set
    End Property


    Public Property TextColor_StandardLookup() As Color
        Get
            Return Me.TextColor(FilterFieldTypeEnum.StandardLookup)
        End Get
        Set(ByVal value As Color)
            Me.TextColor(FilterFieldTypeEnum.StandardLookup) = value
        End Set
    End Property


    Public Property TextColor_Custom() As Color
        Get
            Return Me.TextColor(FilterFieldTypeEnum.Custom)
        End Get
        Set(ByVal value As Color)
            Me.TextColor(FilterFieldTypeEnum.Custom) = value
        End Set
    End Property


    Public Property TextColor_AdvancedLookup() As Color
        Get
            Return Me.TextColor(FilterFieldTypeEnum.AdvancedLookup)
        End Get
        Set(ByVal value As Color)
            Me.TextColor(FilterFieldTypeEnum.AdvancedLookup) = value
        End Set
    End Property


    Public Sub BuildSQL(ByVal FilterObj As DataListRequest, Optional ByVal IncludeOnlyFields As IEnumerable(Of String) = Nothing, Optional ByVal ExcludeFields As IEnumerable(Of String) = Nothing)
        If IncludeOnlyFields IsNot Nothing Then IncludeOnlyFields = IncludeOnlyFields.ToLower.Trim(True)
        If ExcludeFields IsNot Nothing Then ExcludeFields = ExcludeFields.ToLower.Trim(True)

        FilterObj.Parameters.Clear()
        FilterObj.FilterString = ""


        Dim i As Integer

        For i = 0 To Fields.Count - 1
            ' A field is only used when its trimmed, lower-cased name appears in the include list;
            ' a Nothing list means every field qualifies.
            If IncludeOnlyFields IsNot Nothing AndAlso (Not IncludeOnlyFields.Contains(Fields(i).FieldName.ToLower.Trim)) Then Continue For
            If ExcludeFields IsNot Nothing AndAlso (ExcludeFields.Contains(Fields(i).FieldName.ToLower.Trim)) Then Continue For

            With Fields(i).Ext
                ' Params is passed ByRef, so a field's BuildSQL may add to the request's parameter
                ' collection as it builds its fragment.
                Dim tmp As String = .BuildSQL(FilterObj.Parameters)
                If FilterObj.FilterString <> "" And tmp <> "" Then FilterObj.FilterString &= " AND "
                FilterObj.FilterString &= tmp
            End With
        Next
    End Sub


    ''' <summary>
    ''' Gives the nested field class a way to raise the engine's own event; the field collection
    ''' wires each AdvancedLookup field's event to this method.
    ''' </summary>
    Friend Sub AddLookupValues_Clicked_Raiser(ByVal Fld As FilterEngineFieldExt)
        RaiseEvent AddLookupValues_Clicked(Fld)
    End Sub


    ''' <summary>
    ''' Keeps parent and child check boxes consistent after the user edits one. Only enabled,
    ''' visible children take part in either direction.
    ''' </summary>
    Private Sub grdData_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdData.AfterEdit
        Dim Node As Node = grdData.Rows(e.Row).Node

        ' A parent edit is pushed down: checked checks every child, unchecked clears every child,
        ' and grayed returns each child to its own CheckedByDefault.
        If Node.Level = 0 Then
            'Parent Node
            Dim i As Integer
            For i = 0 To Node.Nodes.Count - 1

                Dim mFld As FilterEngineFieldValueExt = CType(Node.Nodes(i).Row.UserData, FilterEngineFieldValueExt)
                If Not mFld.Enabled OrElse Not mFld.Visible Then Continue For

                If Node.Checked.IsIn(CheckEnum.Checked, CheckEnum.TSChecked) Then
                    Node.Nodes(i).Checked = CheckEnum.Checked
                ElseIf Node.Checked.IsIn(CheckEnum.Unchecked, CheckEnum.TSUnchecked) Then
                    Node.Nodes(i).Checked = CheckEnum.Unchecked
                ElseIf Node.Checked.IsIn(CheckEnum.Grayed, CheckEnum.TSGrayed) Then
                    Node.Nodes(i).Checked = mFld.CheckedByDefault.ToNumericValue(CheckEnum.Checked, CheckEnum.Unchecked)
                End If
            Next

            ' After clearing a parent the children are shown, so the user can pick individual
            ' values.
            If Node.Checked.IsIn(CheckEnum.Unchecked, CheckEnum.TSUnchecked) Then
                'we need to expand the child nodes
                Node.Collapsed = False
            End If

        ElseIf Node.Level > 0 Then
            'Child Node
            Dim i As Integer
            Dim TotalCount As Integer = 0
            Dim CheckedCount As Integer = 0

            For i = 0 To Node.Parent.Nodes.Count - 1

                Dim mFld As FilterEngineFieldValueExt = CType(Node.Parent.Nodes(i).Row.UserData, FilterEngineFieldValueExt)
                If mFld.Enabled AndAlso mFld.Visible Then

                    TotalCount += 1
                    ' Only the plain Checked state counts here, matching
                    ' FilterEngineFieldValueExt.Checked.
                    If Node.Parent.Nodes(i).Checked = CheckEnum.Checked Then
                        CheckedCount += 1
                    End If
                Else
                    Continue For
                End If
            Next

            Dim TsBit As Integer = 0
            Dim RowCol As FilterEngineFieldExt = CType(Node.Parent.Row.UserData, FilterEngineFieldExt)
            ' Adding 3 moves a CheckEnum value from its two-state member to the matching
            ' three-state member (Unchecked to TSUnchecked, Checked to TSChecked), used when the
            ' field's default selection is Some.
            If RowCol.CheckedByDefault = DefaultSelectedEnum.Some Then TsBit = 3


            ' Example: with three enabled, visible siblings, 0 checked gives Unchecked, 3 checked
            ' gives Checked (or TSChecked with a Some default), and 1 or 2 checked gives TSGrayed.
            If CheckedCount = 0 Then
                Node.Parent.Checked = CheckEnum.Unchecked + TsBit
            ElseIf CheckedCount = TotalCount Then
                Node.Parent.Checked = CheckEnum.Checked + TsBit
            Else
                Node.Parent.Checked = CheckEnum.TSGrayed
            End If

        End If

        Node = Nothing
    End Sub

    Private Sub grdData_BeforeEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdData.BeforeEdit

        ' The Enter key has already applied the filter, so the edit it would start is dropped once
        ' and the flag is reset.
        If _PressedEnter Then
            e.Cancel = True
            _PressedEnter = False
            Exit Sub
        End If

        ' Non-StandardLookup field rows edit through a CustomFieldCell; its check box is loaded
        ' from the field (read late-bound from UserData) before the editor opens.
        If grdData.Rows(e.Row).Node.Level = 0 Then
            If CType(CType(grdData.Rows(e.Row), C1.Win.C1FlexGrid.RowCol).UserData, FilterEngineFieldExt).FieldType <> FilterFieldTypeEnum.StandardLookup Then
                DirectCast(CType(grdData.Rows(e.Row), C1.Win.C1FlexGrid.RowCol).Editor, CustomFieldCell).Checked = CType(grdData.Rows(e.Row), C1.Win.C1FlexGrid.RowCol).UserData.Checked
            End If
        End If

    End Sub

    Private Sub grdData_BeforeSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grdData.BeforeSelChange
        ' When the new selection starts in column 1 on a merged cell, the change is cancelled and
        ' column 0 over the same rows is selected instead.
        If e.NewRange.LeftCol = 1 Then
            Dim bIsMerged As Boolean = Not grdData.GetMergedRange(e.NewRange.r1, e.NewRange.c1).IsSingleCell
            If bIsMerged Then
                'If the new selected cell is part of a merged range, we will expand the select to include the full range
                e.Cancel = True
                grdData.Select(e.NewRange.r1, 0, e.NewRange.r2, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only StandardLookup field rows toggle here; other field types use a CustomFieldCell editor
    ''' and are handled by the key and mouse handlers.
    ''' </summary>
    Private Sub grdData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdData.DoubleClick

        'handles when user clicks on a lookup field - it expands and collapses the children
        If grdData.Row >= 0 AndAlso grdData.Rows(grdData.Row).Node.Level = 0 AndAlso CType(CType(grdData.Rows(grdData.Row), C1.Win.C1FlexGrid.RowCol).UserData, FilterEngineFieldExt).FieldType = FilterFieldTypeEnum.StandardLookup Then
            Dim Node As Node = grdData.Rows(grdData.Row).Node
            Node.Collapsed = Not Node.Collapsed
            Node = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Keyboard actions on the grid: Enter applies, Space toggles a field or adds a custom value,
    ''' Insert adds a custom value, and Delete removes custom values in the selection. Errors in any
    ''' branch are skipped by On Error Resume Next.
    ''' </summary>
    Private Sub grdData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdData.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.Enter Then
            ' The flag lets BeforeEdit cancel the edit this key press would otherwise start.
            _PressedEnter = True
            e.Handled = True
            e.SuppressKeyPress = True
            PerformApply()
        ElseIf e.KeyCode = Keys.Space AndAlso grdData.Selection.IsSingleCell Then

            'handles checking and unckecking the fields 

            Dim Node As Node = grdData.Rows(grdData.Row).Node

            If Node.Level = 0 Then
                Dim Fld As FilterEngineFieldExt = CType(Node.Row.UserData, FilterEngineFieldExt)

                ' A field row with children has its check toggled, with Indeterminate treated as
                ' not checked so it becomes Checked.
                If Node.Nodes.Count > 0 Then

                    'if it has children nodes, then select/unselect all the child nodes
                    Fld.Checked = (Fld.Checked = CheckState.Checked).ToValue(CheckState.Unchecked, CheckState.Checked)
                    ' AfterEdit is called directly with the field row's index so the children
                    ' follow the parent's new state, the same as after a user edit.
                    grdData_AfterEdit(grdData, New C1.Win.C1FlexGrid.RowColEventArgs(Node.Row.Index, 0))

                    e.SuppressKeyPress = True
                    e.Handled = True
                Else
                    ' An empty field row that is not a StandardLookup is checked and gets a first
                    ' custom value (a string or date editor row, or the lookup event for
                    ' AdvancedLookup).
                    If Fld.FieldType <> FilterFieldTypeEnum.StandardLookup Then
                        Fld.Checked = CheckState.Checked
                        Fld.AddCustomChild(Nothing)
                        e.Handled = True
                        e.SuppressKeyPress = True
                    End If
                End If
                Fld = Nothing
            End If

        ElseIf e.KeyCode = Keys.Insert Then
            'User wants to add new value to field
            Dim Node As Node = grdData.Rows(grdData.Row).Node
            Dim Fld As FilterEngineFieldExt = Nothing

            ' On a value row the owning field is taken from the parent node, so Insert works from
            ' either level.
            If Node.Level = 0 Then
                'add new value!
                Fld = CType(Node.Row.UserData, FilterEngineFieldExt)
            Else
                Fld = CType(Node.Parent.Row.UserData, FilterEngineFieldExt)
            End If

            ' StandardLookup fields have a fixed value list and never get user-added values.
            If Fld.FieldType <> FilterFieldTypeEnum.StandardLookup Then
                Fld.AddCustomChild(Nothing)
                e.Handled = True
                e.SuppressKeyPress = True
            End If

        ElseIf e.KeyCode = Keys.Delete Then
            'Removing a value from the list
            Dim rng As CellRange = grdData.Selection

            Dim iRow As Integer
            ' Rows are walked from bottom to top so removing a node does not shift the indices of
            ' rows still to be visited.
            iRow = rng.BottomRow

            Do While iRow >= rng.TopRow
                If grdData.Rows(iRow).Node.Level > 0 Then
                    'Remove value
                    Dim Fld As FilterEngineFieldExt = CType(CType(grdData.Rows(iRow).Node.Parent.Row, C1.Win.C1FlexGrid.RowCol).UserData, FilterEngineFieldExt)
                    If Fld.FieldType <> FilterFieldTypeEnum.StandardLookup Then
                        ' The value is removed by its node's position among its siblings, which
                        ' matches its position in FieldValues because the collection adds each
                        ' node as the last child.
                        Fld.FieldValues.RemoveAt(grdData.Rows(iRow).Node.Index)
                    End If
                End If
                iRow -= 1
            Loop

        End If
    End Sub


    ''' <summary>
    ''' A click in column 0 of a non-StandardLookup row is forwarded as a Space key press, which
    ''' acts on the grid's current row and needs a single-cell selection.
    ''' </summary>
    Private Sub grdData_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdData.MouseClick
        Dim RowNum As Integer = grdData.MouseRow
        Dim ColNum As Integer = grdData.MouseCol

        If RowNum >= 0 AndAlso ColNum = 0 Then
            If grdData.Rows(RowNum).Node.Level = 0 Then
                If CType(CType(grdData.Rows(RowNum), C1.Win.C1FlexGrid.RowCol).UserData, FilterEngineFieldExt).FieldType = FilterFieldTypeEnum.StandardLookup Then Exit Sub
            Else
                If CType(CType(grdData.Rows(RowNum).Node.Parent.Row, C1.Win.C1FlexGrid.RowCol).UserData, FilterEngineFieldExt).FieldType = FilterFieldTypeEnum.StandardLookup Then Exit Sub
            End If

            Dim rng As CellRange = New CellRange()
            rng.r1 = RowNum
            rng.r2 = RowNum
            rng.c1 = ColNum
            rng.c2 = ColNum
            grdData_KeyDown(grdData, New System.Windows.Forms.KeyEventArgs(Keys.Space))
        End If

    End Sub


    '======================================================================================
    Partial Public Class FilterEngineFieldExt
        Inherits FilterEngineField


        Public Event AddLookupValues_Clicked(ByVal Fld As FilterEngineFieldExt)


        ''' <summary>
        ''' The grid node this field is drawn on; most overridden properties read and write this
        ''' node's row instead of a stored value.
        ''' </summary>
        Friend Property Node As C1.Win.C1FlexGrid.Node = Nothing

        Public Sub Expand()
            If Node IsNot Nothing Then Node.Expanded = True
        End Sub

        Public Sub Collapse()
            If Node IsNot Nothing Then Node.Expanded = False
        End Sub


        ''' <summary>
        ''' Reads the displayed text of column 0 of the field's row; the setter does nothing until a
        ''' node is attached.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid.GetDataDisplay(Node.Row.Index, 0)
            End Get
            Set(ByVal value As String)
                If Node Is Nothing Then Exit Property
                With CType(CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid, C1.Win.C1FlexGrid.C1FlexGrid)
                    .SetData(Node.Row.Index, 0, value)
                End With
            End Set
        End Property


        Public Overrides Property ForeColor As Color
            Get
                Return CType(Node.Row, C1.Win.C1FlexGrid.RowCol).StyleDisplay.ForeColor
            End Get
            Set(ByVal value As Color)
                ' Color.Empty is ignored so an unset colour never overwrites the row's style.
                If value <> Color.Empty Then CType(Node.Row, C1.Win.C1FlexGrid.RowCol).StyleNew.ForeColor = value
            End Set
        End Property


        ''' <summary>
        ''' Maps the node's two- and three-state CheckEnum values onto CheckState; any other value,
        ''' such as None, reads as Checked.
        ''' </summary>
        Public Overrides Property Checked As CheckState
            Get
                Select Case Node.Checked
                    Case C1.Win.C1FlexGrid.CheckEnum.Checked, C1.Win.C1FlexGrid.CheckEnum.TSChecked
                        Return CheckState.Checked
                    Case C1.Win.C1FlexGrid.CheckEnum.Unchecked, C1.Win.C1FlexGrid.CheckEnum.TSUnchecked
                        Return CheckState.Unchecked
                    Case C1.Win.C1FlexGrid.CheckEnum.Grayed, C1.Win.C1FlexGrid.CheckEnum.TSGrayed
                        Return CheckState.Indeterminate
                    Case Else
                        Return CheckState.Checked
                End Select
            End Get
            Set(ByVal value As CheckState)
                ' Fields whose default selection is Some are stored with three-state values (see
                ' the note in AfterEdit), so Unchecked becomes TSUnchecked, for example.
                Dim TsBit As Integer = 0
                If Me.CheckedByDefault = DefaultSelectedEnum.Some Then TsBit = 3

                Select Case value
                    Case CheckState.Unchecked
                        Node.Checked = CheckEnum.Unchecked + TsBit
                    Case CheckState.Indeterminate
                        Node.Checked = CheckEnum.Grayed + TsBit
                    Case Else
                        Node.Checked = CheckEnum.Checked + TsBit
                End Select
            End Set
        End Property

        Public Overrides Property Visible As Boolean
            Get
                ' Before a node is attached the base class value is used, so the property works on
                ' a detached field too.
                If Node Is Nothing Then Return MyBase.Visible
                Return Node.Row.Visible
            End Get
            Set(ByVal value As Boolean)
                If Node Is Nothing Then
                    MyBase.Visible = value
                Else
                    CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Visible = value
                End If
            End Set
        End Property

        Public Overrides Function Ext() As FilterEngineFieldExt
            Return Me
        End Function

        ''' <summary>
        ''' Builds a literal IN list for lookup fields. Example: checked values 1, 2 and a DBNull
        ''' for Status give "((Status IN (1, 2)) OR (Status IS NULL))". Values are written as their
        ''' trimmed text, not as parameters.
        ''' </summary>
        Protected Overloads Function BuildSQL() As String

            Dim SqlStr As String = ""
            Dim CheckedValues As String = ""
            Dim IncludeNulls As Boolean = False
            Dim CntChecked As Integer = 0


            Dim i As Integer
            For i = 0 To FieldValues.Count - 1
                If FieldValues(i).Checked Then
                    CntChecked += 1

                    If FieldType = FilterFieldTypeEnum.Custom Then
                    Else
                        If IsDBNull(FieldValues(i).Value) Then
                            'We will tag on the (fieldname IS NULL) - not use the IN clause
                            IncludeNulls = True
                        Else
                            If CheckedValues <> "" Then CheckedValues &= ", "
                            CheckedValues &= FieldValues(i).Value.ToString.Trim
                        End If
                    End If
                End If
            Next

            If FieldType <> FilterFieldTypeEnum.Custom AndAlso CheckedValues <> "" Then
                SqlStr = String.Format("({0} IN ({1}))", FieldName, CheckedValues)
            ElseIf CheckedValues <> "" Then
                SqlStr = CheckedValues
            End If
            If IncludeNulls Then
                If SqlStr <> "" Then SqlStr &= " OR "
                SqlStr &= String.Format("({0} IS NULL)", FieldName)
            End If

            ' If ExcludeIfAllSelected is set and every value is checked, the field adds no
            ' condition at all, since choosing everything filters nothing.
            If SqlStr <> "" Then SqlStr = "(" & SqlStr & ")"

            If ExcludeIfAllSelected AndAlso CntChecked = FieldValues.Count Then
                Return ""
            Else
                Return SqlStr
            End If

        End Function


        Public Overloads Overridable Function BuildSQL(ByRef Params As DataFields) As String

            If FieldType = FilterFieldTypeEnum.StandardLookup Or FieldType = FilterFieldTypeEnum.AdvancedLookup Then
                Return BuildSQL()
            End If

            Dim SqlStr As String = ""

            Dim i As Integer
            For i = 0 To FieldValues.Count - 1
                If FieldValues(i).Checked Then
                    'up to the value to determine the IN/NOTIN, IsNull, etc...

                    Dim mTmp As String = FieldValues(i).Ext.ToStringSQL(Params)
                    ' A value that returns an empty fragment adds no OR joiner.
                    If SqlStr <> "" AndAlso mTmp <> "" Then SqlStr &= " OR "
                    SqlStr &= mTmp
                End If
            Next


            If SqlStr <> "" Then SqlStr = "(" & SqlStr & ")"

            Return SqlStr

        End Function


        ''' <summary>
        ''' Copies a plain field's settings onto this field; Checked, ForeColor and Visible go
        ''' straight onto the grid row, so Node must be attached first, as the constructor does.
        ''' </summary>
        Public Sub CopyFrom(ByVal Fld As FilterEngineField)
            Me.FieldType = Fld.FieldType

            MyBase.CopyFrom(CType(Fld, DataField))

            Me.HasSecurity = Fld.HasSecurity
            ' CheckedByDefault is copied before Checked because the Checked setter reads it to
            ' choose between two- and three-state values.
            Me.CheckedByDefault = Fld.CheckedByDefault
            Me.DefaultCheckedValues = Fld.DefaultCheckedValues
            Me.InvisibleValue = Fld.InvisibleValue
            Me.Checked = Fld.Checked
            Me.ForeColor = Fld.ForeColor
            Me.Visible = Fld.Visible
            Me.CollapsedByDefault = Fld.CollapsedByDefault
            Me.ExcludeIfAllSelected = Fld.ExcludeIfAllSelected

        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Ties a new field wrapper to a grid node: the row's UserData points back at this wrapper
        ''' so the grid handlers can find it.
        ''' </summary>
        Friend Sub New(ByRef Fld As FilterEngineField, ByRef mNode As Node, Optional ByVal LoadChildren As Boolean = True)
            MyBase.New()

            Node = mNode
            CType(Node.Row, C1.Win.C1FlexGrid.RowCol).UserData = Me

            CopyFrom(Fld)


            ' The value collection is replaced after copying so every value added below creates
            ' its own child node under this field's node.
            FieldValues = New FilterEngineFieldValueCollectionExt(Me)

            ' Non-StandardLookup fields get a CustomFieldCell editor on their row whose Add and
            ' Clear buttons call AddCustomChild and Clear_Clicked.
            If FieldType <> FilterFieldTypeEnum.StandardLookup Then

                Dim Cell As New CustomFieldCell
                Cell.Text = Text
                Cell.ForeColor = Me.ForeColor
                Cell.Node = Node
                AddHandler Cell.Add_Clicked, AddressOf AddCustomChild
                AddHandler Cell.Clear_Clicked, AddressOf Clear_Clicked
                CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Editor = Cell

            End If

            ' Both branches apply CollapsedByDefault; only the second also copies the source
            ' values, each through the collection's Add, which creates a child node.
            If LoadChildren = False Then
                Node.Collapsed = Me.CollapsedByDefault
            Else

                Dim i As Integer
                For i = 0 To Fld.FieldValues.Count - 1
                    FieldValues.Add(Fld.FieldValues(i))
                Next

                Node.Collapsed = Me.CollapsedByDefault
            End If

        End Sub

        ''' <summary>
        ''' Removes every value and, through the collection's Clear, leaves the field unchecked.
        ''' </summary>
        Friend Sub Clear_Clicked(ByVal sender As CustomFieldCell)
            FieldValues.Clear()
        End Sub

        ''' <summary>
        ''' Custom fields get a new string or date value row and the grid starts editing its column
        ''' 1 right away; other data types add nothing. AdvancedLookup fields raise
        ''' AddLookupValues_Clicked instead, which the collection forwards to the engine.
        ''' </summary>
        Friend Sub AddCustomChild(ByVal sender As CustomFieldCell)

            If FieldType = FilterFieldTypeEnum.Custom Then
                If DataType.IsString Then
                    With CType(FieldValues, FilterEngineFieldValueCollectionExt).AddString
                        CType(.Node.Row, C1.Win.C1FlexGrid.RowCol).Grid.StartEditing(.Node.Row.Index, 1)
                    End With
                ElseIf DataType.IsDateTime Then
                    With CType(FieldValues, FilterEngineFieldValueCollectionExt).AddDate
                        CType(.Node.Row, C1.Win.C1FlexGrid.RowCol).Grid.StartEditing(.Node.Row.Index, 1)
                    End With
                End If
            ElseIf FieldType = FilterFieldTypeEnum.AdvancedLookup Then
                RaiseEvent AddLookupValues_Clicked(Me)
            End If

        End Sub

    End Class


    '======================================================================================
    Public Class FilterEngineFieldCollectionExt
        Inherits FilterEngineFieldCollection

        ''' <summary>
        ''' The engine whose grid receives the nodes; Add and ClearItems use it, so it has to be set
        ''' before either is called.
        ''' </summary>
        Public Property FilterEngine As FilterEngine = Nothing

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Engine As FilterEngine)
            Me.New()
            Me.FilterEngine = Engine
        End Sub


        ''' <summary>
        ''' Adds a top-level node for the field and wraps it. A field with no colour takes the
        ''' engine's colour for its type; the passed field object itself is changed.
        ''' </summary>
        Public Overloads Function Add(ByVal Field As FilterEngineField) As FilterEngineFieldExt
            Dim FldExt As FilterEngineFieldExt
            Dim mNode As Node = CType(FilterEngine.grdData, C1.Win.C1FlexGrid.C1FlexGrid).Rows.AddNode(0)

            If Field.ForeColor = Color.Empty Then Field.ForeColor = FilterEngine.TextColor(Field.FieldType)

            FldExt = New FilterEngineFieldExt(Field, mNode, True)

            ' Only AdvancedLookup fields forward their add-values request to the engine's
            ' AddLookupValues_Clicked event.
            If FldExt.FieldType = FilterFieldTypeEnum.AdvancedLookup Then
                AddHandler FldExt.AddLookupValues_Clicked, AddressOf FilterEngine.AddLookupValues_Clicked_Raiser
            End If

            MyBase.Add(FldExt)

            Return FldExt
        End Function


        Public Overloads Function Add(ByVal Field As FilterField) As FilterEngineFieldExt
            Dim FldExt As FilterEngineFieldExt
            Dim mNode As Node = CType(FilterEngine.grdData, C1.Win.C1FlexGrid.C1FlexGrid).Rows.AddNode(0)

            If Field.ForeColor = Color.Empty Then Field.ForeColor = FilterEngine.TextColor(Field.FieldType)

            FldExt = New FilterEngineFieldExt(Field, mNode)

            If FldExt.FieldType = FilterFieldTypeEnum.AdvancedLookup Then
                AddHandler FldExt.AddLookupValues_Clicked, AddressOf FilterEngine.AddLookupValues_Clicked_Raiser
            End If

            MyBase.Add(FldExt)

            Return FldExt
        End Function

        ''' <summary>
        ''' Clearing the list also empties the grid, so no orphan rows remain without a wrapper.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            FilterEngine.grdData.Rows.Count = 0
        End Sub

    End Class


    '======================================================================================
    Public Class FilterEngineFieldValueExt
        Inherits FilterEngineFieldValue

        ''' <summary>
        ''' The child node this value is drawn on; Parent is the owning field, whose FieldName and
        ''' DataType are used when building SQL.
        ''' </summary>
        Friend Property Node As Node = Nothing
        Public Property Parent As FilterEngineFieldExt = Nothing


        ' The base constructor's initial values reach these setters before Node is set; the
        ' constructor below applies the real ones.
        Public Overrides Property Checked As Boolean
            Get
                ' Only the plain Checked state reads as true; every other CheckEnum value reads as
                ' false.
                Return (Node.Checked = CheckEnum.Checked)
            End Get
            Set(ByVal value As Boolean)
                If Node Is Nothing Then Exit Property
                Node.Checked = value.ToValue(CheckEnum.Checked, CheckEnum.Unchecked)
            End Set
        End Property


        Public Overrides Property Enabled As Boolean
            Get
                Return CType(Node.Row, C1.Win.C1FlexGrid.RowCol).AllowEditing
            End Get
            Set(ByVal value As Boolean)
                If Node Is Nothing Then Exit Property
                CType(Node.Row, C1.Win.C1FlexGrid.RowCol).AllowEditing = value
                ' A disabled value is drawn gray; enabling it again does not restore the colour
                ' here.
                If Not value Then ForeColor = Color.Gray
            End Set
        End Property


        Public Overrides Property FontBold As Boolean
            Get
                Return CType(Node.Row, C1.Win.C1FlexGrid.RowCol).StyleDisplay.Font.Bold
            End Get
            Set(ByVal value As Boolean)
                If Node Is Nothing Then Exit Property
                MyBase.FontBold = value
                ' Applies a bold version of the fixed-cell font to the row; the constructor calls
                ' this only when the source value is bold.
                CType(Node.Row, C1.Win.C1FlexGrid.RowCol).StyleNew.Font = New Font(CType(Node.Row, C1.Win.C1FlexGrid.RowCol).StyleFixedDisplay.Font, FontStyle.Bold)
            End Set
        End Property


        Public Overrides Property HasAccess As Boolean
            Get
                Return MyBase.HasAccess
            End Get
            Set(ByVal value As Boolean)
                ' Losing access disables, unchecks and grays the value; regaining it re-enables
                ' the value and returns it to its CheckedByDefault state.
                If Node Is Nothing Then Exit Property
                MyBase.HasAccess = value
                Enabled = value
                If Not value Then
                    Checked = False
                    ForeColor = Color.Gray
                Else
                    Checked = CheckedByDefault
                End If
            End Set
        End Property


        Public Overrides Property Text As String
            Get
                Dim bIsMerged As Integer = 0
                ' When column 0 of the row is part of a merged range the text is read from column
                ' 1 instead; the setter always writes column 0.
                If Not CType(CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid, C1.Win.C1FlexGrid.C1FlexGrid).GetMergedRange(Node.Row.Index, 0).IsSingleCell Then bIsMerged = 1
                Return CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid.GetDataDisplay(Node.Row.Index, bIsMerged)
            End Get
            Set(ByVal value As String)
                If Node Is Nothing Then Exit Property
                With CType(CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid, C1.Win.C1FlexGrid.C1FlexGridBase)
                    .SetData(Node.Row.Index, 0, value)
                End With
            End Set
        End Property

        Public Overrides Property ForeColor As Color
            Get
                Return CType(Node.Row, C1.Win.C1FlexGrid.RowCol).StyleDisplay.ForeColor
            End Get
            Set(ByVal value As Color)
                If Node Is Nothing Then Exit Property
                CType(Node.Row, C1.Win.C1FlexGrid.RowCol).StyleNew.ForeColor = value
            End Set
        End Property

        Public Overrides Property Visible As Boolean
            Get
                Return CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Visible
            End Get
            Set(ByVal value As Boolean)
                If Node Is Nothing Then Exit Property
                CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Copies a plain value onto a child node. The node and UserData are set first so the
        ''' overridden setters below reach the grid row.
        ''' </summary>
        Public Sub New(ByVal Src As FilterEngineFieldValue, ByVal mNode As Node)
            MyBase.New()
            Node = mNode
            CType(Node.Row, C1.Win.C1FlexGrid.RowCol).UserData = Me

            Enabled = Src.Enabled
            Visible = Src.Visible
            ' HasAccess is only assigned when access is missing, so its disable, uncheck and gray
            ' steps run only for values without access.
            If Not Src.HasAccess Then HasAccess = Src.HasAccess
            Me.Value = Src.Value
            Text = Src.Text
            Me.CheckedByDefault = Src.CheckedByDefault
            ' A value without access always ends up unchecked, whatever the source's Checked says.
            Checked = Src.Checked AndAlso Src.HasAccess
            ' A source colour is applied only to enabled values, so a disabled value keeps the
            ' gray set by Enabled; e.g. a disabled value with a red source colour stays gray.
            If Src.ForeColor <> Color.Empty AndAlso Enabled Then ForeColor = Src.ForeColor
            If Src.FontBold Then FontBold = True

        End Sub


        Public Overrides Function Ext() As FilterEngineFieldValueExt
            Return Me
        End Function


        Public Overrides Function ToString() As String
            Return Me.Text
        End Function

        Public Overridable Function ToStringSQL(ByRef Params As DataFields) As String
            Dim SQL As String = "({0} {1} {2})"

            Dim FldParam As String = String.Format("@{0}_{1}", Me.Parent.FieldName, Me.Node.Index.ToString.Trim)

            If IsDBNull(Me.Value) Then
                SQL = String.Format(SQL, Me.Parent.FieldName, "IS", "NULL")
            Else
                SQL = String.Format(SQL, Me.Parent.FieldName, "=", FldParam)
                ' A Nothing parameter list is replaced with a new one, which reaches the caller
                ' because Params is ByRef.
                If Params Is Nothing Then Params = New DataFields
                Params.Add(New DataField(FldParam, Me.Parent.DataType)).Value = Me.Value
            End If

            Return SQL
        End Function

        ''' <summary>
        ''' Same naming rule as ToStringSQL above, so subclasses produce matching parameter names.
        ''' </summary>
        Protected Function _GetParameterName() As String
            Return String.Format("@{0}_{1}", Me.Parent.FieldName, Me.Node.Index.ToString.Trim)
        End Function

    End Class


    '======================================================================================
    Public Class StringFilterEngineFieldValueExt
        Inherits FilterEngineFieldValueExt

        Friend Property Editor As StringValueCell

        ''' <summary>
        ''' Starts from a blank, checked, enabled value, then puts a StringValueCell editor on
        ''' column 1 that is drawn as an image only.
        ''' </summary>
        Public Sub New(ByVal m_node As Node)
            MyBase.New(New FilterEngineFieldValue With {.Checked = True, .Enabled = True, .Text = "", .ForeColor = Color.Empty}, m_node)

            'create new editor custom cell
            'add events
            'insert cell editor into node's grid

            Editor = New StringValueCell
            Editor.node = Node

            AddHandler Editor.Changed, AddressOf Editor_Changed
            Me.Node.Row.StyleNew.ForeColor = Color.Black

            With CType(CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid, C1.Win.C1FlexGrid.C1FlexGrid).GetCellRange(Node.Row.Index, 1).StyleNew
                .Editor = Editor
                .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftCenter
                .Display = C1.Win.C1FlexGrid.DisplayEnum.ImageOnly
            End With

            ' Called once here so the cell shows the editor's initial image before the user
            ' changes anything.
            Editor_Changed(Editor)

        End Sub


        ''' <summary>
        ''' Redraws column 1 with the editor's current image whenever the editor reports a change.
        ''' </summary>
        Private Sub Editor_Changed(ByVal sender As StringValueCell)
            CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid.SetCellImage(Node.Row.Index, 1, Editor.ToImage)
        End Sub

        Public Property [Operator] As OperatorExt
            Get
                Return Editor.SelectedOperator
            End Get
            Set(ByVal value As OperatorExt)
                Editor.SelectedOperator = value
            End Set
        End Property

        Public Overrides Property Value As Object
            Get
                Return Editor.Value
            End Get
            Set(ByVal value As Object)
                ' The base constructor assigns Value before Editor exists, so that first call is
                ' ignored.
                If Editor IsNot Nothing Then Editor.Value = value.ToString
            End Set
        End Property


        Public Overrides Function ToStringSQL(ByRef Params As DataFields) As String

            If IsDBNull(Me.Value) Then
                Return MyBase.ToStringSQL(Params)
            Else

                Dim ParamName As String = _GetParameterName()
                Const csSQL As String = "({0} {1} {2})"
                Dim tmpValue As String = Me.Value.ToString
                ' For Equal and NotEqualTo, % and _ are removed from the text before it is
                ' compared.
                If Me.Operator = OperatorExt.Equal OrElse Me.Operator = OperatorExt.NotEqualTo Then tmpValue = tmpValue.Replace("%", "").Replace("_", "")
                Dim tmpComp As String = "LIKE"
                Select Case Me.Operator
                    Case OperatorExt.StartsWith
                        tmpValue = tmpValue & "%"
                    Case OperatorExt.EndsWith
                        tmpValue = "%" & tmpValue
                    Case OperatorExt.Contains
                        tmpValue = "%" & tmpValue & "%"
                    Case OperatorExt.Wildcards
                        tmpValue = tmpValue.Replace("*", "%").Replace("?", "_")
                    Case OperatorExt.NotEqualTo
                        tmpComp = "<>"
                    ' Equal and any operator not listed compare with =.
                    Case Else
                        tmpComp = "="
                End Select

                If Params Is Nothing Then Params = New DataFields
                With Params.Add(New DataField(ParamName, Me.Parent.DataType))
                    .Value = tmpValue
                End With
                Return String.Format(csSQL, Me.Parent.FieldName, tmpComp, ParamName)
            End If

        End Function


    End Class


    '======================================================================================
    Public Class DateFilterEngineFieldValueExt
        Inherits FilterEngineFieldValueExt


        Friend Property Editor As DateValueCell

        ''' <summary>
        ''' Starts from a blank, checked, enabled value with a DBNull-to-DBNull date range, and puts
        ''' a DateValueCell editor on column 1 drawn as an image only.
        ''' </summary>
        Public Sub New(ByVal m_node As Node)
            MyBase.New(New FilterEngineFieldValue With {.Checked = True, .Enabled = True, .Text = "", .ForeColor = Color.Empty}, m_node)

            'create new editor custom cell
            'add events
            'insert cell editor into node's grid

            Editor = New DateValueCell
            Values = New ValueRange(Of BrareNex.Libraries.DateTime_Nullable)(System.DBNull.Value, System.DBNull.Value)
            Editor.node = Node

            AddHandler Editor.Changed, AddressOf Editor_Changed
            Me.Node.Row.StyleNew.ForeColor = Color.Black

            With CType(CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid, C1.Win.C1FlexGrid.C1FlexGrid).GetCellRange(Node.Row.Index, 1).StyleNew
                .Editor = Editor
                .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftCenter
                .Display = C1.Win.C1FlexGrid.DisplayEnum.ImageOnly
            End With

            Editor_Changed(Editor)

        End Sub


        Private Sub Editor_Changed(ByVal sender As DateValueCell)
            CType(Node.Row, C1.Win.C1FlexGrid.RowCol).Grid.SetCellImage(Node.Row.Index, 1, Editor.ToImage)
        End Sub


        Public Property [Operator] As OperatorExt
            Get
                Return Editor.SelectedOperator
            End Get
            Set(ByVal value As OperatorExt)
                Editor.SelectedOperator = value
            End Set
        End Property

        Public Overrides Property Value As Object
            Get
                Return Editor.Value
            End Get
            Set(ByVal value As Object)
                ' Ignored while the base constructor runs, before Editor exists; afterwards the
                ' value must be a date ValueRange.
                If Editor IsNot Nothing Then Editor.Value = CType(value, ValueRange(Of BrareNex.Libraries.DateTime_Nullable))
            End Set
        End Property

        Public Property Values As ValueRange(Of BrareNex.Libraries.DateTime_Nullable)
            Get
                Return CType(Value, ValueRange(Of BrareNex.Libraries.DateTime_Nullable))
            End Get
            Set(ByVal value As ValueRange(Of BrareNex.Libraries.DateTime_Nullable))
                Me.Value = value
            End Set
        End Property


        ''' <summary>
        ''' Chooses a template per operator with {0} for the field name and bracketed placeholders
        ''' that ToStringSQL swaps for parameters; an operator not listed yields an empty template.
        ''' </summary>
        Private Function _ToStringSQL() As String
            Dim SQL As String = ""

            Select Case Me.Operator
                Case OperatorExt.IsNull
                    SQL = "({0} IS NULL)"

                Case OperatorExt.Before
                    'value 1
                    SQL = "({0} <= [Value1])"

                Case OperatorExt.After
                    'value 1
                    SQL = "({0} >= [Value1])"

                Case OperatorExt.Equal
                    'value 1
                    SQL = "(({0} >= [Value1.a]) AND ({0} <= [Value1.b]))"

                Case OperatorExt.NotEqualTo
                    'value 1
                    SQL = "({0} <> [Value1])"

                Case OperatorExt.Between
                    'value 1 & 2
                    SQL = "(({0} >= [Value1.a]) AND ({0} <= [Value2.b]))"

            End Select

            Return FormatStr(SQL, Parent.FieldName)
        End Function

        Public Overrides Function ToStringSQL(ByRef Params As DataFields) As String
            Dim SQL As String = _ToStringSQL()
            Dim ParamName As String = _GetParameterName()
            Dim tmp As DateTime_Nullable

            If SQL.Contains("[Value1.a]") Then
                tmp = Me.Values.Value1
                tmp = New Date(tmp.Value.Year, tmp.Value.Month, tmp.Value.Day, 0, 0, 0)

                SQL = SQL.Replace("[Value1.a]", ParamName & "aa")
                Params.Add(ParamName & "aa", Parent.DataType, tmp.ToSqlValue(False))
            End If

            If SQL.Contains("[Value1.b]") Then
                tmp = Me.Values.Value1
                tmp = New Date(tmp.Value.Year, tmp.Value.Month, tmp.Value.Day, 23, 59, 59)

                SQL = SQL.Replace("[Value1.b]", ParamName & "ab")
                Params.Add(ParamName & "ab", Parent.DataType, tmp.ToSqlValue(False))
            End If

            ' Before, After and NotEqualTo bind Value1 as it stands, without moving it to a day
            ' boundary.
            If SQL.Contains("[Value1]") Then
                SQL = SQL.Replace("[Value1]", ParamName & "a")
                Params.Add(ParamName & "a", Parent.DataType, Me.Values.Value1.ToSqlValue(True))
            End If



            If SQL.Contains("[Value2.a]") Then
                tmp = Me.Values.Value2
                tmp = New Date(tmp.Value.Year, tmp.Value.Month, tmp.Value.Day, 0, 0, 0)

                SQL = SQL.Replace("[Value2.a]", ParamName & "ba")
                Params.Add(ParamName & "ba", Parent.DataType, tmp.ToSqlValue(False))
            End If

            If SQL.Contains("[Value2.b]") Then
                tmp = Me.Values.Value2
                tmp = New Date(tmp.Value.Year, tmp.Value.Month, tmp.Value.Day, 23, 59, 59)

                SQL = SQL.Replace("[Value2.b]", ParamName & "bb")
                Params.Add(ParamName & "bb", Parent.DataType, tmp.ToSqlValue(False))
            End If

            If SQL.Contains("[Value2]") Then
                SQL = SQL.Replace("[Value2]", ParamName & "b")
                Params.Add(ParamName & "b", Parent.DataType, Me.Values.Value2.ToSqlValue(True))
            End If

            Return SQL

        End Function

    End Class


    '======================================================================================
    Public Class FilterEngineFieldValueCollectionExt
        Inherits FilterEngineFieldValueCollection

        ''' <summary>
        ''' The field that owns these values; new child nodes are added under its node.
        ''' </summary>
        Friend Property Parent As FilterEngineFieldExt = Nothing


        Public Sub New(ByVal mParent As FilterEngineFieldExt)
            MyBase.New()
            Parent = mParent
        End Sub


        ''' <summary>
        ''' Each added value is copied into a new wrapper on a new last-child node, so collection
        ''' order and sibling order stay the same.
        ''' </summary>
        Public Overrides Function Add(ByVal item As FilterEngineFieldValue) As FilterEngineFieldValue
            Dim mNode As Node = Parent.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, Nothing)
            Dim mFld As New FilterEngineFieldValueExt(item, mNode)
            ' Parent has to be set because ToStringSQL reads the field's name and data type from
            ' it.
            mFld.Parent = Parent
            Return MyBase.Add(mFld)
        End Function


        Public Function AddString() As StringFilterEngineFieldValueExt
            Dim mNode As Node = Parent.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, Nothing)
            Dim mFld As New StringFilterEngineFieldValueExt(mNode)
            mFld.Parent = Parent
            Return CType(MyBase.Add(mFld), StringFilterEngineFieldValueExt)
        End Function

        Public Function AddDate() As DateFilterEngineFieldValueExt
            Dim mNode As Node = Parent.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, Nothing)
            Dim mFld As New DateFilterEngineFieldValueExt(mNode)
            mFld.Parent = Parent
            Return CType(MyBase.Add(mFld), DateFilterEngineFieldValueExt)
        End Function

        ''' <summary>
        ''' The grid node is removed before the item; when the last value goes, the owning field is
        ''' unchecked.
        ''' </summary>
        Public Overrides Sub RemoveAt(ByVal Index As Integer)
            CType(Me(Index), FilterEngineFieldValueExt).Node.RemoveNode()
            MyBase.RemoveAt(Index)

            If Me.Count = 0 Then Parent.Checked = CheckState.Unchecked
        End Sub

        Public Overloads Overrides Sub Clear()
            Dim i As Integer
            ' Removes from the end so indices stay valid, and each removal also deletes its grid
            ' node.
            For i = Count - 1 To 0 Step -1
                RemoveAt(i)
            Next
            MyBase.Clear()
            Parent.Checked = CheckState.Unchecked
        End Sub


    End Class


End Class
End Namespace
