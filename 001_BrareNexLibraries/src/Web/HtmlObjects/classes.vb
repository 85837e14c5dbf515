' Declares enumerations naming HTML input kinds, list styles, page sections, table sections and
' tags, most spelled lowercase like the markup they match.
Namespace Web.HtmlObjects

    ''' <summary>
    ''' Members number from 0 in declared order, so text (0) is the default of an unset
    ''' InputTypeEnum.
    ''' </summary>
    Public Enum InputTypeEnum
        text
        password
        radio
        checkbox
        textarea
        hidden
        file
        number
        button
        submit
    End Enum

    Public Enum ListEnum
        Unordered
        Ordered
        Definition
    End Enum

    Public Enum SectionEnum
        Head
        Body
        Footer
        div
    End Enum

    Public Enum TableSectionEnum
        thead
        tbody
        tfoot
    End Enum

    Public Enum TagEnum
        p
        div
        span
        form
        h1
        h2
        h3
        h4
        h5
        h6
        small
        legend
        fieldset
        br
        hr
        img
        meta
        abbr
        label
        a
        input
        table
        tr
        th
        td
        b
        i
        u
        button
        script
        style
    End Enum

    ''' <summary>
    ''' none is first and so is 0, the value an unset TextTagEnum holds.
    ''' </summary>
    Public Enum TextTagEnum
        none
        b
        i
        u
        font
        span
        small
    End Enum

End Namespace
