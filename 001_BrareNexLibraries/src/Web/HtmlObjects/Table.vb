Namespace Web.HtmlObjects
    ''' <summary> A &lt;table&gt; built row by row; each row hands out its cells as elements. </summary>
    <Serializable>
    Public Class Table : Inherits Element

        Public Sub New(Optional mCssClass As String = "", Optional mStyle As String = "")
            MyBase.New(TagEnum.table)
            CssClass = mCssClass
            Style = New StyleBuilder(mStyle)
        End Sub

        Public Function AddRow(Optional mCssClass As String = "", Optional mStyle As String = "") As TableRow
            Dim x As New TableRow(mCssClass, mStyle) With {.CompactMode = CompactMode}
            If CompactMode Then x.AppendLineAfter = False
            Children.Add(x)
            Return x
        End Function

        <Serializable>
        Public Class TableRow : Inherits Element

            Public Sub New(Optional mCssClass As String = "", Optional mStyle As String = "")
                MyBase.New(TagEnum.tr)
                CssClass = mCssClass
                Style = New StyleBuilder(mStyle)
            End Sub

            ''' <summary> Adds a td cell, or a th cell for a header. </summary>
            Public Function AddCell(Optional mCssClass As String = "", Optional mStyle As String = "", Optional IsHeader As Boolean = False) As Element
                Return AddElement(If(IsHeader, TagEnum.th, TagEnum.td), "", mCssClass, mStyle)
            End Function
        End Class
    End Class

    ''' <summary> A list: &lt;ul&gt;, &lt;ol&gt; or &lt;dl&gt; after ListEnum; its items are child elements. </summary>
    <Serializable>
    Public Class TreeList : Inherits Element

        Public Property ListType As ListEnum = ListEnum.Unordered

        Public Sub New(Optional mListType As ListEnum = ListEnum.Unordered, Optional mCssClass As String = "", Optional mStyle As String = "")
            MyBase.New()
            ListType = mListType
            Tag = If(mListType = ListEnum.Ordered, "ol", If(mListType = ListEnum.Definition, "dl", "ul"))
            CssClass = mCssClass
            Style = New StyleBuilder(mStyle)
        End Sub
    End Class
End Namespace
