' Models an HTML select list whose options live in one flat list and are tied to optional groups
' only through matching GroupID strings. Options come from AddOption, Populate or the DataTable
' constructor, and SelectedValue reads and sets the Selected flags they carry. Rendering writes
' the name attribute, then either every option or each group's options wrapped in optgroup tags.
' CompactMode controls line breaks around group tags at render time, but it reaches options only
' when AddOption creates them.
Imports System.Text
Imports BrareNex.Common.Extensions

Namespace Web.HtmlObjects
<Serializable>
Public Class [Select] : Inherits BaseElement

#Region "Properties"

    Public Property Name As String = ""
    Public Property Groups As New List(Of OptGroup)
    Public Property Options As New List(Of OptionItem)
    Public Property CompactMode As Boolean = True


    Public Function AddOptGroup(Label As String, ID As String) As OptGroup
        Dim Grp As New OptGroup(ID, Label)
        Me.Groups.Add(Grp)
        Return Grp
    End Function

    ''' <summary>
    ''' AppendLineAfter is copied from CompactMode at this moment, so changing CompactMode later
    ''' does not touch options already added.
    ''' </summary>
    Public Function AddOption(Text As String, value As String, Optional IsSelected As Boolean = False, Optional GroupID As String = "") As OptionItem
        Dim Opt As New OptionItem(Text, value, GroupID, IsSelected)
        Opt.AppendLineAfter = (Not CompactMode)
        Me.Options.Add(Opt)
        Return Opt
    End Function

#End Region

#Region "Public Methods"

    Sub New(Optional mName As String = "", Optional mCssClass As String = "", Optional mStyle As String = "")
        Me._Tag = "select"
        Me.Name = mName
        Me.CssClass = mCssClass
        Me.Style = New StyleBuilder(mStyle)
        Me.AppendLineAfter = False

    End Sub

    ''' <summary>
    ''' Options take their text from fldText and their value from fldValue. Besides the name, the
    ''' CSS class and style are left empty.
    ''' </summary>
    Sub New(mName As String, Tbl As DataTable, fldText As String, fldValue As String)
        Me.New(mName)
        Populate(Tbl, fldText, fldValue)
    End Sub

    Public Property [SelectedValue] As String
        Get
            ' Returns the stored Value of the first selected option, or an empty string when none
            ' is selected. An option that renders its text as its value still reports an empty
            ' string here.
            For i As Integer = 0 To Me.Options.Count - 1
                If Me.Options.Item(i).Selected Then Return Me.Options.Item(i).Value
            Next
            Return ""
        End Get
        Set(value As String)
            ' Every option whose Value equals the given string becomes selected and all others are
            ' cleared, so an unmatched value leaves nothing selected.
            For i As Integer = 0 To Me.Options.Count - 1
                Me.Options.Item(i).Selected = (Me.Options.Item(i).Value = value)
            Next
        End Set
    End Property

    ''' <summary>
    ''' An empty NewSelectedValue or NewID keeps what the clone already has, so Copy cannot clear
    ''' the selection.
    ''' </summary>
    Public Function Copy(NewName As String, Optional NewSelectedValue As String = "", Optional NewID As String = "") As [Select]
        Dim Output As [Select] = Me.Clone_()
        Output.Name = NewName
        If NewID <> "" Then Output.ID = NewID
        If NewSelectedValue <> "" Then
            Output.SelectedValue = NewSelectedValue
        End If
        Return Output
    End Function

    ''' <summary>
    ''' Rows are appended after any existing options. With no fldValue, each option's value is empty
    ''' and rendering falls back to its text.
    ''' </summary>
    Public Sub Populate(Tbl As DataTable, fldText As String, Optional fldValue As String = "")
        For i As Integer = 0 To Tbl.Rows.Count - 1
            Me.Options.Add(New OptionItem(Tbl.Rows.Item(i), fldText, fldValue))
        Next
    End Sub


#End Region

#Region "Properties"


    Protected Sub AddValidation()
        ' Guards against adding data-val twice when several validation rules are attached.
        If Not Me.Attributes.ContainsKey("data-val") Then
            Me.AddAttrPlus("data-val", "true")
        End If

    End Sub

    Public Sub AddValidation_Required(Optional Message As String = "Value is required.")
        AddValidation()
        Me.AddAttrPlus("data-val-required", Message)

    End Sub

    Protected Overrides Sub Render_Begin(ByRef sb As StringBuilder, Optional AddClosingBracket As Boolean = True)
        Dim AddLastBracket As Boolean = AddClosingBracket
        MyBase.Render_Begin(sb, False)
        If Me.Name.Trim <> "" Then sb.AppendFormat(" name=""{0}""", Me.Name)

        If (AddLastBracket) Then sb.Append(">")
    End Sub

    Protected Overrides Sub Render_Contents(ByRef sb As StringBuilder)
        ' Without groups, all options render in list order. Once any group exists, only options
        ' whose GroupID equals a group's ID are written, so ungrouped or mismatched options are
        ' dropped.
        If Me.Groups.Count = 0 Then
            For i As Integer = 0 To Me.Options.Count - 1
                Me.Options.Item(i).Render(sb)
            Next
        Else
            For grp As Integer = 0 To Me.Groups.Count - 1
                sb.Append(FormatStr("<optgroup label=""{0}"">", Me.Groups.Item(grp).Label.Replace("""", """""")))
                If Me.CompactMode = False Then sb.AppendLine()

                For i As Integer = 0 To Me.Options.Count - 1
                    If Me.Options.Item(i).GroupID = Me.Groups.Item(grp).ID Then
                        Me.Options.Item(i).Render(sb)
                    End If
                Next

                sb.Append("</optgroup>")
                If Me.CompactMode = False Then sb.AppendLine()
            Next

        End If
    End Sub

#End Region

#Region "Nested Classes/Structures"

    <Serializable> Public Class OptionItem : Inherits BaseElement
        Public Sub New(mText As String, Optional mValue As String = "", Optional mGroupID As String = "", Optional mSelected As Boolean = False)
            Me._Tag = "option"
            Me._CanChangeTag = False
            Me.Value = mValue
            Me.Content = mText
            Me.Selected = mSelected
            Me.GroupID = mGroupID
            Me.AppendLineAfter = False
        End Sub
        Public Sub New(Row As DataRow, fldText As String, Optional fldValue As String = "", Optional mGroupID As String = "", Optional mSelected As Boolean = False)
            Me.New(Row.Item(fldText).ToString, "", mGroupID, mSelected)
            If (fldValue <> "") Then Me.Value = Row.Item(fldValue).ToString.Trim
        End Sub
        Property Value As String = ""
        Property Selected As Boolean = False
        Public Property GroupID As String = ""

        Protected Overrides Sub Render_Begin(ByRef sb As StringBuilder, Optional AddClosingBracket As Boolean = True)
            Dim AddLastBracket As Boolean = AddClosingBracket
            MyBase.Render_Begin(sb, False)
            ' An empty Value falls back to the option text, so an option with text Red and no
            ' value renders value="Red". Double quotes inside the value are doubled.
            Dim vl As String = Me.Value
            If vl = "" Then vl = Me.Content
            sb.AppendFormat(" value=""{0}""", vl.Replace("""", """"""))
            If Me.Selected Then sb.Append(" selected")

            If (AddLastBracket) Then sb.Append(">")
        End Sub

    End Class

    <Serializable> Public Class OptGroup
        Public Sub New(m_ID As String, mLabel As String)
            Me.ID = m_ID
            Me.Label = mLabel
        End Sub
        Property ID As String = ""
        Property Label As String = ""
        Property Disabled As Boolean = False

    End Class
#End Region
End Class

End Namespace
