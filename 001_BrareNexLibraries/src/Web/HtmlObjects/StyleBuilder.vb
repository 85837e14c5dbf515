' Parses CSS declaration text into a keyed list of StyleItem entries and renders it back as an
' inline style attribute or, when a selector Tag is set, as a rule block. Content is both the
' parser and the serializer: setting it splits the text on semicolons and passes each piece to
' Add, and reading it joins the items' ToString output. The constructors route their text through
' Content, so the same parsing rules apply to them.
Imports System.Linq
Imports System.Text
Imports BrareNex.Common.Extensions

Namespace Web.HtmlObjects
<Serializable>
Public Class StyleBuilder
#Region "Properties"

    Public Property Tag As String = ""
    Public Property Styles As New KeyedCollection(Of String, StyleItem)

    Public Property [Content] As String
        Get
            Dim sb As New StringBuilder("")
            For i As Integer = 0 To Me.Styles.Count - 1
                sb.Append(Me.Styles.Item(i).ToString)
            Next
            Return sb.ToString
        End Get
        Set(value As String)
            ' Blank input clears the items but keeps the current Tag.
            If value.Trim = "" Then
                Me.Styles.Clear()
            Else
                value = value.Replace(vbCrLf, "").Trim
                Dim ItemTag As Integer
                ' Text before the first brace becomes the selector. For "p { color: red; }", Tag
                ' is "p" and the pieces are " color: red" and " }"; Add skips the brace piece
                ' because it has no colon.
                If value.Contains("{") Then
                    ItemTag = value.IndexOf("{")
                    Me.Tag = value.Substring(0, ItemTag).Trim
                    value = value.Substring(ItemTag + 1)
                End If
                Dim ListItems As String() = value.Split({";"}, StringSplitOptions.RemoveEmptyEntries)

                Me.Styles.Clear()
                For i As Integer = 0 To ListItems.Count - 1
                    Me.Add(ListItems(i))
                Next
            End If

        End Set
    End Property


#End Region

#Region "Methods"

    Public Overloads Function Render() As String
        If Me.Tag = "" Then
            ' Both forms end with a trailing space.
            Return "style=""" & Me.Content & """ "
        Else
            Return Me.Tag & " {" & Me.Content & "} "
        End If
    End Function

    Public Function Add(Attr As String, Value As String, Optional Important As Boolean = False) As StyleBuilder
        Dim mItem As New StyleItem(Attr, Value, Important)
        Me.Styles.Add(mItem)
        Return Me
    End Function
    Public Function Add(mStyle As String) As StyleBuilder
        ' Pieces without a colon are ignored rather than added as empty items.
        If Not mStyle.Contains(":") Then Return Me
        Dim mItem As New StyleItem(mStyle)
        Me.Styles.Add(mItem)
        Return Me
    End Function

    <Serializable> Public Class StyleItem : Implements IIndexableObject(Of String)
        Property Attribute As String = ""
        Property Value As String = ""
        Property Important As Boolean = False

        Public Sub New(Attr As String, mValue As String, Optional mImportant As Boolean = False)
            Me.Attribute = Attr
            Me.Value = mValue
            Me.Important = mImportant
        End Sub
        Public Sub New(StyleItem As String)
            If StyleItem.ToLower.Contains("!important") Then
                Me.Important = True
                StyleItem = StyleItem.ReplaceInv("!important", "")
            End If
            ' Splitting with a count of 2 keeps later colons in the value, so "background:
            ' url(a:b)" gives the attribute background and the value url(a:b).
            Dim lst() As String = StyleItem.Replace(";", "").Split({":"}, 2, StringSplitOptions.RemoveEmptyEntries)
            If lst.Count = 2 Then
                Me.Attribute = lst(0).Trim
                Me.Value = lst(1).Trim
            ElseIf lst.Count > 0 Then
                Me.Attribute = lst(0).Trim
            End If
        End Sub

        Public Overrides Function ToString() As String Implements IIndexableObject(Of String).ToString
            Return Attribute & ": " & Value & ToValue(Of String)(Me.Important, " !important", "") & ";"
        End Function

        Public ReadOnly Property KeyForItem As String Implements IIndexableObject(Of String).KeyForItem
            Get
                Return Attribute
            End Get
        End Property
    End Class
#End Region

#Region "Constructor continuation"
    Sub New()
        Tag = ""
    End Sub

    Sub New(Style As String)
        MyClass.New()
        Me.Content = Style
    End Sub

    ''' <summary>
    ''' When Style contains a brace, setting Content afterwards replaces the TagName given here.
    ''' </summary>
    Sub New(TagName As String, Style As String)
        MyClass.New()
        Me.Tag = TagName
        Me.Content = Style
    End Sub

#End Region

End Class
End Namespace
