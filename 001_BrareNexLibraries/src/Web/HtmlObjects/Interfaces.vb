Namespace Web.HtmlObjects

    ''' <summary> Marks the classes that render as one HTML element. </summary>
    Public Interface IBaseElement
    End Interface

    ''' <summary> Marks the elements that take child elements through the Add... methods. </summary>
    Public Interface IAddActions
    End Interface

    ''' <summary> The name, with "_" as "-", is the CSS class of a validation message. </summary>
    Public Enum FieldValidationState
        field_validation_valid
        field_validation_error
    End Enum

    ''' <summary> Bootstrap grid sizes, written into col-{size}-{n}. </summary>
    Public Enum BsColSizeEnum
        xs
        sm
        md
        lg
    End Enum

    ''' <summary> Complete writes the doctype and the html, head and body tags; ContentsOnly only what is inside them. </summary>
    Public Enum DocRenderStyleEnum
        Complete
        ContentsOnly
    End Enum

    ''' <summary> What a header include loads: a script file or a stylesheet. </summary>
    Public Enum IncludeTagEnum
        script
        stylesheet
    End Enum

End Namespace
