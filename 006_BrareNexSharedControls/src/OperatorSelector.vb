' A user control that lets the user pick a comparison operator for a filter field from a Krypton
' context menu built for a SQL data type. Setting DataType rebuilds the menu from
' OperatorExt.GetOperators and selects the first entry. Each menu click goes through
' SelectedOperator, which stores the operator in the button's Tag, shows its text, checks the
' matching item and raises Changed. ToOperatorEnum then translates the current selection into the
' filter engine's operator enumeration.
Option Explicit On
Imports System.Data.SqlDbType
Imports BrareNex.Libraries
Imports ComponentFactory.Krypton.Toolkit
Public Class OperatorSelector

    Public Event Changed(ByVal sender As OperatorSelector, ByVal NewOperator As OperatorExt)
    Private _DataType As SqlDbType = VarChar

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Size = New Size(48, 20)
        ' The menu is built during construction, so Changed is already raised here for the first
        ' VarChar operator.
        Init(VarChar)
    End Sub
    Protected Sub Init(ByVal DataType As SqlDbType)
        Dim m As KryptonContextMenuItem, i As Integer

        Me._DataType = DataType

        ' Clearing first keeps repeated DataType assignments from piling up items.
        Me.mnuOperators.Items.Clear()

        Dim oper As IEnumerable(Of OperatorExt) = OperatorExt.GetOperators(DataType)

        ' If the operator list is empty, no item is selected and the button keeps whatever
        ' operator it held before.
        For i = 0 To oper.Count - 1

            m = New KryptonContextMenuItem(oper(i).Text, AddressOf miTextOperator_Click)
            m.ExtraText = oper(i).HelpText
            m.Tag = oper(i)
            Me.mnuOperators.Items.Add(m)

            ' Selecting the first operator resets the choice on every rebuild and raises Changed
            ' once.
            If i = 0 Then Me.miTextOperator_Click(m, Nothing)
        Next

    End Sub
    Public Property DataType() As SqlDbType
        Get
            Return Me._DataType
        End Get
        Set(ByVal Value As SqlDbType)
            ' The setter stores the type only through Init, so any assignment rebuilds the menu
            ' and resets the selection.
            Me.Init(Value)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedOperator() As OperatorExt
        Get
            ' This returns Nothing until something has been selected.
            Return DirectCast(Me.btnOperator.Tag, OperatorExt)
        End Get
        Set(ByVal Value As OperatorExt)
            Dim I As Integer, m As KryptonContextMenuItem
            Me.btnOperator.Tag = Value
            ' Value must not be Nothing, because reading its Text would fail.
            Me.btnOperator.Text = Value.Text

            For I = 0 To Me.mnuOperators.Items.Count - 1
                m = DirectCast(Me.mnuOperators.Items(I), KryptonContextMenuItem)

                ' Only items whose Tag equals Value stay checked, so the menu mirrors the button.
                If Value.Equals(m.Tag) Then
                    m.Checked = True
                Else
                    m.Checked = False
                End If
                m = Nothing
            Next

            ' Changed is raised on every assignment, even when the operator is unchanged.
            RaiseEvent Changed(Me, Value)
        End Set
    End Property
    Private Sub miTextOperator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KryptonContextMenuItem3.Click, KryptonContextMenuItem1.Click, KryptonContextMenuItem2.Click, KryptonContextMenuItem4.Click, KryptonContextMenuItem5.Click, KryptonContextMenuItem6.Click
        ' The Tag was set to an OperatorExt in Init; sender is Object, so Tag is read late-bound.
        Dim Ops As Libraries.OperatorExt = DirectCast(sender.Tag, Libraries.OperatorExt)
        Me.SelectedOperator = Ops
    End Sub
    Public Function ToOperatorEnum() As FilterEngines.FilterFieldValueTypes.OperatorTypeEnum
        Dim v As Libraries.OperatorExt = Me.SelectedOperator
        Dim rv As FilterEngines.FilterFieldValueTypes.OperatorTypeEnum

        ' Any operator not matched below leaves rv at the enumeration's default zero value.
        If v = OperatorExt.StartsWith Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.s_StartsWith
        ElseIf v = OperatorExt.EndsWith Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.s_EndsWith
        ElseIf v = OperatorExt.Contains Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.s_Contains
        ElseIf v = OperatorExt.Wildcards Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.s_Custom
        ElseIf v = OperatorExt.NotEqualTo Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.DontEqual
        ElseIf v = OperatorExt.After Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.dn_After
        ElseIf v = OperatorExt.Before Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.dn_Before
        ElseIf v = OperatorExt.Between Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.dn_Between
        ElseIf v = OperatorExt.IsNull Then
            rv = FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.dn_NotCaptured
        Else
        End If

        Return rv
    End Function
End Class
