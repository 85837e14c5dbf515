' Models one filter field shown as a check-box node in a Syncfusion tree, together with its
' selectable values, and turns the checked values into a SQL WHERE fragment. A
' FilterFieldCollection owned by a filter engine sets each field's Parent on insert. That creates
' the field node in the engine's TreeView and calls CreateNode on every value. Values are added
' through FilterFieldValueCollection, usually from a DataTable by PopulateValues. Checking a field
' node cascades to its visible, enabled values through SelectChildren, while the IsBusy flag keeps
' the class's own node updates from re-entering the check handler; BuildSQL then reads only the
' values' Checked flags.
Namespace FilterEngines

    <Serializable()> _
    Public Class FilterField
        Inherits FilterEngineField

#Region "Nested"
        ''' <summary>
        ''' Carries one candidate value to AddingValue handlers during PopulateValues. A handler may
        ''' edit Text, Value, CheckedByDefault and Enabled, or set Cancel to skip the row. It can
        ''' also request bold or a colour; the colour is applied only when SetColor is True.
        ''' </summary>
        Public Class PopulateValuesEventArg
            Inherits EventArgs
            ''' <summary>
            ''' The source row, so a handler can read columns other than the value and text ones.
            ''' </summary>
            Public DataRow As DataRow
            Public Value As Object
            Public Text As String
            Public Color As Color
            Public SetBold As Boolean
            Public SetItalic As Boolean
            Public SetColor As Boolean
            Public Cancel As Boolean
            Public CheckedByDefault As Boolean
            Public Enabled As Boolean

            ''' <summary>
            ''' Defaults describe a plain, enabled value that is checked by default and not
            ''' cancelled.
            ''' </summary>
            Public Sub New()
                DataRow = Nothing
                Value = 0
                Text = ""
                Color = Color.Black
                SetBold = False
                SetItalic = False
                SetColor = False
                CheckedByDefault = True
                Enabled = True
                Cancel = False
            End Sub

            ''' <summary>
            ''' Leaves the styling flags False and Color unset; since SetColor stays False, the
            ''' unset Color is never applied.
            ''' </summary>
            Public Sub New(mText As String, mValue As Object, Optional mCheckedByDefault As Boolean = True, Optional mEnabled As Boolean = True)
                DataRow = Nothing
                Value = mValue
                Text = mText
                Enabled = mEnabled
                CheckedByDefault = mCheckedByDefault
            End Sub

        End Class
#End Region

        ''' <summary>
        ''' Raised by the add button of an AdvancedLookup field instead of adding a value locally;
        ''' the field itself adds nothing in that case and only expands its node after handlers
        ''' return.
        ''' </summary>
        Event AddLookupValues_Clicked(Fld As FilterField)
        Private _Node As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Private _Values As FilterFieldValueCollection
        ''' <summary>
        ''' Re-entrancy guard: while True, CheckedChanged ignores node CheckStateChanged events
        ''' caused by this class's own updates.
        ''' </summary>
        Private IsBusy As Boolean
        Private _Parent As FilterFieldCollection
        ''' <summary>
        ''' A non-null parent gets a fresh node, appended to the engine tree reached through
        ''' Parent.Parent.TreeView, and then CreateNode is called on every existing value. The Node
        ''' setter reads Parent.Parent for the text colour, so _Parent must be assigned before Node,
        ''' as here. Setting Nothing only clears the reference.
        ''' </summary>
        Friend Property Parent As FilterFieldCollection
            Get
                Return _Parent
            End Get
            Set(value As FilterFieldCollection)
                _Parent = value
                If _Parent Is Nothing Then Exit Property
                Me.Node = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
                Me.Parent.Parent.TreeView.Nodes.Add(Me.Node)
                For Index = 0 To Me.FieldValues.Count - 1
                    Me.FieldValues(Index).CreateNode()
                Next
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing unhooks the check and add-button handlers from the current node and
        ''' clears its Tag. Assigning a node binds it to this field through Tag, copies text and
        ''' check state, takes the colour the engine returns for this FieldType, and hooks
        ''' CheckStateChanged; this needs Parent already set.
        ''' </summary>
        Public Property Node As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
            Get
                Return _Node
            End Get
            Set(value As Syncfusion.Windows.Forms.Tools.TreeNodeAdv)

                If value Is Nothing Then
                    If Not _Node Is Nothing Then
                        RemoveHandler _Node.CheckStateChanged, AddressOf Me.CheckedChanged
                        ' Only Custom and AdvancedLookup nodes carry the add button, so only they
                        ' have its handlers to remove.
                        If Me.FieldType = FilterFieldTypeEnum.Custom Or Me.FieldType = FilterFieldTypeEnum.AdvancedLookup Then
                            RemoveHandler _Node.CustomControl.Click, AddressOf Me.AddButton_Click
                            RemoveHandler _Node.CustomControl.MouseEnter, AddressOf Me.AddButton_MouseEnter
                            RemoveHandler _Node.CustomControl.MouseLeave, AddressOf Me.AddButton_MouseLeave
                        End If
                        _Node.Tag = Nothing
                    End If
                End If
                _Node = value

                If Not _Node Is Nothing Then
                    _Node.Tag = Me
                    _Node.Text = Me.Text
                    _Node.CheckState = Me.Checked
                    _Node.TextColor = Me.Parent.Parent.Item(Me.FieldType)
                    AddHandler _Node.CheckStateChanged, AddressOf Me.CheckedChanged
                    ' Custom and AdvancedLookup fields get an interactive check box plus an 18x18
                    ' add button as the node's custom control; the node height is taken from the
                    ' button so the row fits it.
                    If Me.FieldType = FilterFieldTypeEnum.Custom Or Me.FieldType = FilterFieldTypeEnum.AdvancedLookup Then
                        _Node.InteractiveCheckBox = True
                        Dim AddButton As New LinkLabel
                        With AddButton
                            .Text = ""
                            .Image = Global.BrareNex.SharedControls.My.Resources.Add_FilterValueGreen_16.ToBitmap
                            .Size = New Size(18, 18)
                            .ImageAlign = Drawing.ContentAlignment.MiddleCenter
                            .Cursor = Cursors.Hand
                        End With
                        _Node.Height = AddButton.Height
                        _Node.CustomControl = AddButton
                        AddHandler AddButton.MouseEnter, AddressOf Me.AddButton_MouseEnter
                        AddHandler AddButton.MouseLeave, AddressOf Me.AddButton_MouseLeave
                        AddHandler AddButton.Click, AddressOf Me.AddButton_Click
                    End If
                End If

            End Set
        End Property

        ''' <summary>
        ''' Adds a value suited to the field: AdvancedLookup raises AddLookupValues_Clicked, text
        ''' types get an empty text value, date types get an empty date range, and other data types
        ''' add nothing. IsBusy is held over the additions and the expand so CheckedChanged ignores
        ''' any node check change they cause.
        ''' </summary>
        Private Sub AddButton_Click(sender As Object, e As EventArgs)
            IsBusy = True
            If Me.FieldType = FilterFieldTypeEnum.AdvancedLookup Then
                RaiseEvent AddLookupValues_Clicked(Me)
            ElseIf Me.DataType = SqlDbType.VarChar Or Me.DataType = SqlDbType.Char Or Me.DataType = SqlDbType.Text Then
                Me.FieldValues.AddString()
            ElseIf Me.DataType = SqlDbType.DateTime Or Me.DataType = SqlDbType.SmallDateTime Or Me.DataType = SqlDbType.Date Then
                Me.FieldValues.AddDateRange()
            End If
            _Node.Expand()
            _Node.TreeView.Refresh()
            IsBusy = False
        End Sub

        ''' <summary>
        ''' Swaps to the red icon on hover; ToBitmap makes a new Bitmap each time, so the replaced
        ''' one is disposed to release its GDI resources.
        ''' </summary>
        Private Sub AddButton_MouseEnter(sender As Object, e As EventArgs)
            Dim CMD As LinkLabel = sender
            Dim OldImage As Image = CMD.Image
            CMD.Image = Global.BrareNex.SharedControls.My.Resources.Add_FilterValueRed_16.ToBitmap
            If OldImage IsNot Nothing Then OldImage.Dispose()
        End Sub

        ''' <summary>
        ''' Restores the green icon, disposing the red bitmap the same way.
        ''' </summary>
        Private Sub AddButton_MouseLeave(sender As Object, e As EventArgs)
            Dim CMD As LinkLabel = sender
            Dim OldImage As Image = CMD.Image
            CMD.Image = Global.BrareNex.SharedControls.My.Resources.Add_FilterValueGreen_16.ToBitmap
            If OldImage IsNot Nothing Then OldImage.Dispose()
        End Sub

        ''' <summary>
        ''' Shared setup for the overloads that chain to it: no node, an empty value collection
        ''' owned by this field, and an InvisibleValue typed to DataType, the string "-1" for
        ''' VarChar and the integer -1 otherwise.
        ''' </summary>
        Sub New()
            _Node = Nothing
            DataType = SqlDbType.SmallInt
            _Values = New FilterFieldValueCollection(Me)
            If DataType = SqlDbType.VarChar Then
                InvisibleValue = "-1"
            Else
                InvisibleValue = -1
            End If
            IsBusy = False
        End Sub

        ''' <summary>
        ''' StandardLookup fields start fully checked with every value checked by default; other
        ''' types start unchecked with nothing checked by default. No node exists yet, so the
        ''' Checked setter only stores the state here.
        ''' </summary>
        Sub New(FldType As FilterFieldTypeEnum, Optional mSecurity As Boolean = False)
            Me.New
            Me.FieldType = FldType
            Me.CheckedByDefault = DefaultSelectedEnum.All
            Me.Checked = CheckState.Checked

            If FldType <> FilterFieldTypeEnum.StandardLookup Then
                Me.CheckedByDefault = DefaultSelectedEnum.None
                Me.Checked = CheckState.Unchecked
            End If

            Me.HasSecurity = mSecurity
        End Sub

        ''' <summary>
        ''' Only name and data type come from Fld; InvisibleValue is not recomputed after DataType
        ''' changes here.
        ''' </summary>
        Sub New(Fld As Libraries.DataFieldBase, fType As FilterFieldTypeEnum)
            Me.New(fType, False)
            Me.FieldName = Fld.FieldName
            Me.DataType = Fld.DataType
            Me.FieldType = fType
        End Sub

        ''' <summary>
        ''' This overload sets no FieldType or check defaults itself; everything else comes from
        ''' CopyFrom.
        ''' </summary>
        Sub New(DataField As Libraries.DataField)
            Me.New
            Me.CopyFrom(DataField)
        End Sub

        ''' <summary>
        ''' CopyFrom runs after the type-based defaults, so anything it copies overrides them.
        ''' </summary>
        Sub New(DataField As Libraries.DataField, FldType As FilterFieldTypeEnum, Optional mSecurity As Boolean = False)
            Me.New(FldType, mSecurity)
            Me.CopyFrom(DataField)
        End Sub

        ''' <summary>
        ''' Calls the base constructor directly, skipping the parameterless setup, so the value
        ''' collection is created here. DefaultChecked maps All and Some across, and any other
        ''' setting becomes None. One value is added per list entry and then filled from it.
        ''' </summary>
        Sub New(Fld As Common.ManagerForms.FilterField)
            MyBase.New(Fld)
            _Values = New FilterFieldValueCollection(Me)
            If Fld.DefaultChecked = Common.ManagerForms.DefaultCheckedEnum.All Then
                Me.CheckedByDefault = DefaultSelectedEnum.All
            ElseIf Fld.DefaultChecked = Common.ManagerForms.DefaultCheckedEnum.Some Then
                Me.CheckedByDefault = DefaultSelectedEnum.Some
            Else
                Me.CheckedByDefault = DefaultSelectedEnum.None
            End If

            Dim ValuesList = Fld.GetValuesList()
            For Index = 0 To ValuesList.Count - 1
                Dim mVal = ValuesList(Index)
                ' Add() appends an empty enabled value whose fields are then overwritten from the
                ' list entry.
                Dim NewVal = Me.FieldValues.Add()
                With NewVal
                    .Text = mVal.Text
                    .Value = mVal.ID
                    .Checked = mVal.Checked
                    ' Only Active values can be toggled, and NoAccess values are marked as having
                    ' no access. The Visible test relies on the enum order: states up to UserEditable
                    ' are shown.
                    .Enabled = (mVal.State = Common.ManagerForms.ValueStateEnum.Active)
                    .CheckedByDefault = mVal.DefaultChecked
                    .HasAccess = Not (mVal.State = Common.ManagerForms.ValueStateEnum.NoAccess)
                    .Visible = mVal.State <= Common.ManagerForms.ValueStateEnum.UserEditable
                End With
            Next
        End Sub

        ReadOnly Property FieldValues As FilterFieldValueCollection
            Get
                Return _Values
            End Get
        End Property

        ''' <summary>
        ''' Fills values from a table: an optional hidden placeholder, an optional null entry, then
        ''' one value per row with ToString text from fldText and the raw fldValue object.
        ''' CheckedByDefault is True for each entry only when the field default is All. Existing
        ''' values are not cleared first, so calling again appends.
        ''' </summary>
        Overrides Sub PopulateValues(Tbl As DataTable, fldValue As String, fldText As String)
            Try
                ' Add the standard hidden invisible value
                If Me.FieldType = FilterFieldTypeEnum.StandardLookup Then FieldValues.AddHidden(InvisibleValue)

                ' The null entry holds DBNull, which BuildSQL turns into an IS NULL test rather
                ' than an IN item.
                If AllowNull Then FieldValues.Add(NullValueText, DBNull.Value, Me.CheckedByDefault = DefaultSelectedEnum.All)

                For I = 0 To Tbl.Rows.Count - 1
                    With FieldValues.Add((Tbl.Rows(I)(fldText).ToString()), Tbl.Rows(I)(fldValue), Me.CheckedByDefault = DefaultSelectedEnum.All)
                        ' Example: with default Some and DefaultCheckedValues holding 7, the row
                        ' whose value equals 7 comes out checked and default-checked, while other
                        ' rows keep the False from the All test.
                        If Me.CheckedByDefault = DefaultSelectedEnum.Some AndAlso DefaultCheckedValues.Count > 0 _
                        Then If DefaultCheckedValues.Contains(.Value) Then .CheckedByDefault = True : .Checked = True
                    End With
                Next

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' The ByRef parameters let handlers pass changes back; in practice they edit the argument
        ''' object in place.
        ''' </summary>
        Event AddingValue(ByRef sender As FilterField, ByRef e As PopulateValuesEventArg)
        ''' <summary>
        ''' Same filling as the other overload, but each row first goes through AddingValue, so
        ''' OnAddingValue and any handler already attached can rewrite, style or cancel it.
        ''' </summary>
        Overloads Sub PopulateValues(Tbl As DataTable, fldValue As String, fldText As String,
                                     OnAddingValue As AddingValueEventHandler)
            Try
                ' Attached only for this call; Finally removes it even when a row throws, so later
                ' calls do not run it.
                If OnAddingValue IsNot Nothing Then AddHandler AddingValue, OnAddingValue

                ' Add the standard hidden invisible value
                If Me.FieldType = FilterFieldTypeEnum.StandardLookup Then FieldValues.AddHidden(InvisibleValue)
                If AllowNull Then FieldValues.Add(NullValueText, DBNull.Value, Me.CheckedByDefault = DefaultSelectedEnum.All)

                For I = 0 To Tbl.Rows.Count - 1
                    Dim e As New PopulateValuesEventArg(Tbl.Rows(I)(fldText).ToString(),
                                                        Tbl.Rows(I)(fldValue),
                                                        Me.CheckedByDefault = DefaultSelectedEnum.All) With {
                        .DataRow = Tbl.Rows(I)}
                    ' Handlers run before the value exists, so Cancel drops the row entirely.
                    ' DefaultCheckedValues is applied afterwards and can still check an entry a
                    ' handler marked as not checked by default.
                    RaiseEvent AddingValue(Me, e)

                    If e.Cancel Then Continue For
                    With FieldValues.Add(e.Text, e.Value, e.CheckedByDefault, e.Enabled)
                        .FontBold = e.SetBold
                        If e.SetColor Then .TextColor = e.Color
                        If Me.CheckedByDefault = DefaultSelectedEnum.Some AndAlso DefaultCheckedValues.Count > 0 _
                        Then If DefaultCheckedValues.Contains(.Value) Then .CheckedByDefault = True : .Checked = True
                    End With
                Next
            Catch ex As Exception
                Throw ex
            Finally
                If OnAddingValue IsNot Nothing Then RemoveHandler AddingValue, OnAddingValue
            End Try
        End Sub

        ''' <summary>
        ''' Node check handler. For non-interactive check boxes it copies the node state into the
        ''' field and cascades it to the values. For interactive ones, as set up for Custom and
        ''' AdvancedLookup, it acts only when a field with no values is checked.
        ''' </summary>
        Private Sub CheckedChanged(sender As Object, e As EventArgs)
            If Not IsBusy And Not _Node.InteractiveCheckBox Then
                ' Me.Checked still holds the previous state here, since the node state is copied
                ' only below. Example: with default Some, clicking an unchecked node yields
                ' Indeterminate, so SelectChildren restores each value's own default instead of
                ' checking all of them.
                If _Node.CheckState = CheckState.Checked And Me.Checked = CheckState.Unchecked Then
                    If Me.CheckedByDefault = DefaultSelectedEnum.Some Then
                        ' IsBusy stops the CheckStateChanged raised by this assignment from
                        ' re-entering the handler.
                        IsBusy = True
                        _Node.CheckState = CheckState.Indeterminate
                        IsBusy = False
                    End If
                End If
                MyBase.Checked = _Node.CheckState
                SelectChildren()
            ElseIf Not IsBusy AndAlso _Node.CheckState = CheckState.Checked AndAlso (Me.FieldType = FilterFieldTypeEnum.Custom _
            Or Me.FieldType = FilterFieldTypeEnum.AdvancedLookup) AndAlso FieldValues.Count = 0 Then
                ' Checking an empty Custom or AdvancedLookup field behaves like pressing its add
                ' button.
                AddButton_Click(Nothing, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Shadows the base property, so code holding the base type bypasses the node syncing.
        ''' Setting stores the state, mirrors it into the node under IsBusy so CheckedChanged
        ''' ignores the echo, and cascades to the values. Without a node, only the stored state
        ''' changes.
        ''' </summary>
        Shadows Property Checked As CheckState
            Get
                Return MyBase.Checked
            End Get

            Set(value As CheckState)
                MyBase.Checked = value
                If _Node IsNot Nothing Then
                    IsBusy = True
                    _Node.CheckState = MyBase.Checked
                    SelectChildren()
                    IsBusy = False
                End If
            End Set
        End Property

        ''' <summary>
        ''' Applies the field state to values that are both enabled and visible: Checked sets them,
        ''' Unchecked clears them, and Indeterminate resets each to its CheckedByDefault. Hidden or
        ''' disabled values, such as the StandardLookup placeholder, keep their state. An unchecked
        ''' field also expands its node.
        ''' </summary>
        Private Sub SelectChildren()
            If MyBase.Checked = CheckState.Unchecked Then If _Node IsNot Nothing Then _Node.Expand()
            For Index = 0 To Me.FieldValues.Count - 1
                If Me.FieldValues(Index).Enabled AndAlso Me.FieldValues(Index).Visible Then
                    If MyBase.Checked = CheckState.Indeterminate Then
                        Me.FieldValues(Index).Checked = Me.FieldValues(Index).CheckedByDefault
                    Else
                        Me.FieldValues(Index).Checked = (MyBase.Checked = CheckState.Checked)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns an empty string when no value is checked. Custom values render themselves and
        ''' are ORed; other types become an IN list plus an IS NULL test for a checked DBNull entry.
        ''' Example: checked 1, 5 and DBNull on StatusID give ((StatusID IN (1, 5)) OR (StatusID IS
        ''' NULL)).
        ''' </summary>
        Overloads Function BuildSQL() As String
            Dim SQL As String = ""
            Dim ValuesSQL As String = ""
            Dim IncludeNull As Boolean = False
            For Index = 0 To Me.FieldValues.Count - 1
                If Me.FieldValues(Index).Checked Then
                    If FieldType = FilterFieldTypeEnum.Custom Then
                        Dim ValueSQL As String = Me.FieldValues(Index).ToStringSQL()
                        ' The separator is added only when both sides are non-empty, so values
                        ' rendering to an empty string leave no dangling OR.
                        If ValuesSQL <> "" AndAlso ValueSQL <> "" Then ValuesSQL &= " OR "
                        ValuesSQL &= ValueSQL
                    Else
                        If IsDBNull(Me.FieldValues(Index).Value) Then
                            IncludeNull = True
                        Else
                            If ValuesSQL <> "" Then ValuesSQL &= ", "
                            ' Values go in as their trimmed ToString text. Text values are quoted.
                            If TypeOf Me.FieldValues(Index).Value Is String Then
                                ' Embedded single quotes are doubled, so O'Brien becomes
                                ' 'O''Brien'.
                                ValuesSQL &= "'" & Me.FieldValues(Index).Value.ToString.Trim.Replace("'", "''") & "'"
                            Else
                                ValuesSQL &= Me.FieldValues(Index).Value.ToString.Trim
                            End If
                        End If
                    End If
                End If

            Next
            If FieldType <> FilterFieldTypeEnum.Custom AndAlso ValuesSQL <> "" Then
                SQL = String.Format("({0} IN ({1}))", FieldName, ValuesSQL)
            ElseIf ValuesSQL <> "" Then
                SQL = ValuesSQL
            End If

            ' Custom fields never set IncludeNull, so a checked DBNull value adds no IS NULL test
            ' for them.
            If IncludeNull Then
                If SQL <> "" Then SQL &= " OR "
                SQL &= String.Format("({0} IS NULL)", FieldName)
            End If

            ' The outer parentheses keep an inner OR grouped if the fragment is combined with
            ' other conditions.
            If SQL <> "" Then
                SQL = "(" & SQL & ")"
            End If
            Return SQL
        End Function

        ''' <summary>
        ''' Lookup types fall back to the literal IN-list form and leave Params untouched. Other
        ''' types OR together each checked value's ToStringSQL(Params), all receiving the same
        ''' Params collection, and wrap the result in parentheses; nothing checked gives an empty
        ''' string.
        ''' </summary>
        Overloads Function BuildSQL(ByRef Params As Libraries.DataFields) As String
            If FieldType = FilterFieldTypeEnum.StandardLookup Or FieldType = FilterFieldTypeEnum.AdvancedLookup Then Return BuildSQL()

            Dim SQL As String = ""
            For Index = 0 To Me.FieldValues.Count - 1
                If Me.FieldValues(Index).Checked Then
                    Dim ValueSQL As String = Me.FieldValues(Index).ToStringSQL(Params)
                    If SQL <> "" AndAlso ValueSQL <> "" Then SQL &= " OR "
                    SQL &= ValueSQL
                End If
            Next
            If SQL <> "" Then SQL = "(" & SQL & ")"
            Return SQL
        End Function
    End Class

    ''' <summary>
    ''' Fields keyed by FieldName through LCStringEqualityComparer; adding a field whose name
    ''' matches an existing key throws, and renaming a field after insertion leaves its old key in
    ''' place. When created with an engine, inserting a field sets its Parent and so puts its node
    ''' in the engine's tree.
    ''' </summary>
    <Serializable()> _
    Public Class FilterFieldCollection
        Inherits ObjectModel.KeyedCollection(Of String, FilterField)

        Private _Parent As IFilterEngine

        Protected Overrides Function GetKeyForItem(ByVal item As FilterField) As String
            Return item.FieldName
        End Function

        Friend ReadOnly Property Parent As IFilterEngine
            Get
                Return _Parent
            End Get
        End Property

        ''' <summary>
        ''' Engine-owned collection: fields added here get nodes in Caller's TreeView.
        ''' </summary>
        Friend Sub New(Caller As IFilterEngine)
            MyBase.New(New Libraries.LCStringEqualityComparer)
            _Parent = Caller
        End Sub

        ''' <summary>
        ''' Detached collection: no nodes are created, and Clear and Remove do not touch any tree.
        ''' </summary>
        Sub New()
            MyBase.New(New Libraries.LCStringEqualityComparer)
            _Parent = Nothing
        End Sub

        ''' <summary>
        ''' Wraps each manager-form definition in a FilterField; the collection is detached, so no
        ''' nodes are created.
        ''' </summary>
        Sub New(Lst As IEnumerable(Of Common.ManagerForms.FilterField))
            Me.New
            For Index = 0 To Lst.Count - 1
                Me.Add(New FilterField(Lst.ElementAt(Index)))
            Next
        End Sub

        ''' <summary>
        ''' Add, Insert and AddRange all arrive here; Parent is assigned before the base insert, so
        ''' the field's node exists by the time the field is stored.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As FilterField)
            If Parent IsNot Nothing Then item.Parent = Me
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            ' Clears every node in the engine tree, not only those belonging to fields of this
            ' collection.
            If Parent IsNot Nothing Then Me.Parent.TreeView.Nodes.Clear()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            If Parent IsNot Nothing Then
                ' Runs before the base removal, while index still refers to the field being
                ' removed.
                Me.Parent.TreeView.Nodes.Remove(Me(index).Node)
            End If
            MyBase.RemoveItem(index)
        End Sub

        ''' <summary>
        ''' Goes through MyBase.Add and therefore InsertItem, so fields get parented exactly as with
        ''' Add.
        ''' </summary>
        Sub AddRange(Items As IEnumerable(Of FilterField))
            For Index = 0 To Items.Count() - 1
                MyBase.Add(Items(Index))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Values of one field. Each value receives the owning field and a position taken from Count at
    ''' creation, and removal renumbers the values after it so their stored index follows their
    ''' position.
    ''' </summary>
    <Serializable()> _
    Public Class FilterFieldValueCollection
        Inherits ObjectModel.Collection(Of FilterFieldValue)
        Friend FilterField As FilterField
        Friend Sub New(Fld As FilterField)
            Me.FilterField = Fld
        End Sub

        ''' <summary>
        ''' Linear scan with Libraries.Common.CompareObject; returns the first match, or Nothing
        ''' when none match.
        ''' </summary>
        ReadOnly Property ItemByValue(ByVal ItemValue As Object) As FilterFieldValue
            Get
                For Index = 0 To Me.Count - 1
                    If Libraries.Common.CompareObject(ItemValue, MyBase.Item(Index).Value) Then Return MyBase.Item(Index)
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Same scan as ItemByValue, reporting only whether a match exists.
        ''' </summary>
        Function ContainsValue(ByVal ItemValue As Object) As Boolean
            For Index = 0 To Me.Count - 1
                If Libraries.Common.CompareObject(ItemValue, MyBase.Item(Index).Value) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Empty text and value, enabled and checked by default.
        ''' </summary>
        Overloads Function Add() As FilterFieldValue
            Return Add("", "")
        End Function

        ''' <summary>
        ''' The index passed is Count, the position the value takes once added. CreateNode is called
        ''' before the value joins the collection; the field's Parent setter makes the same call for
        ''' values added earlier.
        ''' </summary>
        Overloads Function Add(Text As String, Value As Object, Optional CheckedByDefault As Boolean = True, Optional Enabled As Boolean = True) As FilterFieldValue
            Dim NewVal As New FilterFieldValue(Me.FilterField, Value, Text, Me.Count, CheckedByDefault, Enabled, True)
            NewVal.CreateNode()
            MyBase.Add(NewVal)
            Return NewVal
        End Function

        ''' <summary>
        ''' A text value with a preset comparison operator; AddString below creates one with
        ''' neither.
        ''' </summary>
        Overloads Function Add(Value As String, compareOperator As FilterFieldValueTypes.OperatorTypeEnum) As FilterFieldValueTypes.FilterFieldValueText
            Dim NewVal As New FilterFieldValueTypes.FilterFieldValueText(Me.FilterField, Me.Count, Value, compareOperator)
            NewVal.CreateNode()
            MyBase.Add(NewVal)
            Return NewVal
        End Function

        Overloads Function AddString() As FilterFieldValueTypes.FilterFieldValueText
            Dim NewVal As New FilterFieldValueTypes.FilterFieldValueText(Me.FilterField, Me.Count)
            NewVal.CreateNode()
            MyBase.Add(NewVal)
            Return NewVal
        End Function

        ''' <summary>
        ''' Typed date pair forwarding to AddDateRange, whose Object parameters go straight to the
        ''' generic value's constructor.
        ''' </summary>
        Overloads Function Add(Value1 As Date, Value2 As Date) As FilterFieldValueTypes.FilterFieldValueGeneric(Of Date)
            Return AddDateRange(Value1, Value2)
        End Function

        Overloads Function AddDateRange(Value1 As Object, Value2 As Object) As FilterFieldValueTypes.FilterFieldValueGeneric(Of Date)
            Dim NewVal As New FilterFieldValueTypes.FilterFieldValueGeneric(Of Date)(Me.FilterField, Me.Count, Value1, Value2)
            NewVal.CreateNode()
            MyBase.Add(NewVal)
            Return NewVal
        End Function

        Overloads Function AddDateRange() As FilterFieldValueTypes.FilterFieldValueGeneric(Of Date)
            Dim NewVal As New FilterFieldValueTypes.FilterFieldValueGeneric(Of Date)(Me.FilterField, Me.Count)
            NewVal.CreateNode()
            MyBase.Add(NewVal)
            Return NewVal
        End Function

        ''' <summary>
        ''' Integer and Single pairs forward the same way to AddInteger and AddSingle.
        ''' </summary>
        Overloads Function Add(Value1 As Integer, Value2 As Integer) As FilterFieldValueTypes.FilterFieldValueGeneric(Of Integer)
            Return AddInteger(Value1, Value2)
        End Function

        Overloads Function AddInteger(Value1 As Object, Value2 As Object) As FilterFieldValueTypes.FilterFieldValueGeneric(Of Integer)
            Dim NewVal As New FilterFieldValueTypes.FilterFieldValueGeneric(Of Integer)(Me.FilterField, Me.Count, Value1, Value2)
            NewVal.CreateNode()
            MyBase.Add(NewVal)
            Return NewVal
        End Function

        Overloads Function Add(Value1 As Single, Value2 As Single) As FilterFieldValueTypes.FilterFieldValueGeneric(Of Single)
            Return AddSingle(Value1, Value2)
        End Function

        Overloads Function AddSingle(Value1 As Object, Value2 As Object) As FilterFieldValueTypes.FilterFieldValueGeneric(Of Single)
            Dim NewVal As New FilterFieldValueTypes.FilterFieldValueGeneric(Of Single)(Me.FilterField, Me.Count, Value1, Value2)
            NewVal.CreateNode()
            MyBase.Add(NewVal)
            Return NewVal
        End Function


        ''' <summary>
        ''' Appends an invisible, disabled value with Checked and CheckedByDefault both set from
        ''' Checked. Unlike the other Add methods, it makes no CreateNode call. Being disabled, it
        ''' is skipped by SelectChildren.
        ''' </summary>
        Overloads Function AddHidden(Optional Checked As Boolean = True) As FilterFieldValue
            Dim NewVal As New FilterFieldValue(Me.FilterField, Me.Count)
            NewVal.Visible = False
            NewVal.Checked = Checked
            NewVal.CheckedByDefault = Checked
            NewVal.Enabled = False
            MyBase.Add(NewVal)
            Return NewVal
        End Function

        ''' <summary>
        ''' Value is set after the entry is already in the collection; PopulateValues uses this for
        ''' the StandardLookup placeholder.
        ''' </summary>
        Overloads Function AddHidden(Value As Object, Optional Checked As Boolean = True) As FilterFieldValue
            Dim NewVal = AddHidden(Checked)
            NewVal.Value = Value
            Return NewVal
        End Function


        ''' <summary>
        ''' Runs each value's Node setter with Nothing while the values are still reachable, then
        ''' empties the list.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            For Index = 0 To Me.Count - 1
                MyBase.Item(Index).Node = Nothing
            Next
            MyBase.ClearItems()
        End Sub

        ''' <summary>
        ''' Example: removing position 1 of four values renumbers the former positions 2 and 3 to 1
        ''' and 2, keeping _Index in line with Add's use of Count for new values.
        ''' </summary>
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.Item(index).Node = Nothing
            MyBase.RemoveItem(index)
            For I = index To Me.Count - 1
                MyBase.Item(I)._Index = I
            Next
        End Sub

    End Class

End Namespace
