' Builds a file-upload control styled as a small button. It is a one-row table: the first cell
' holds a "Select" label with a transparent file input laid over it, and the second shows the
' chosen file name. Render emits only this table, not the base Input.
Imports BrareNex.Common.Web

Namespace Web.HtmlObjects.Custom
    <Serializable()> _
    Public Class UploadButton
        Inherits BrareNex.Libraries.Web.HtmlObjects.Input

        Dim tblContainer As New Table("", "")
        Dim innerElement As New BrareNex.Libraries.Web.HtmlObjects.Input(InputTypeEnum.file, "", "", "", "")

        Public Sub New(ByVal mName As String, Optional ByVal strID As String = "", Optional ByVal BootstrapColor As String = "info")
            MyBase.New(InputTypeEnum.file, mName, "", "", "")
            If strID <> "" Then Me.ID = strID
            With tblContainer.AddRow("", "vertical-align: middle")
                With .AddCell().AddElement(TagEnum.div, "", FormatStr("btn btn-{0} btn-xs", BootstrapColor), "position: relative; overflow: hidden; margin-right: 4px;")

                    .AddElement(TagEnum.span, "Select")
                    innerElement = .AddInput(InputTypeEnum.file, Name, , , "position: absolute;top: 0;right: 0;margin: 0;padding: 0;font-size: 20px;cursor: pointer;opacity: 0;filter: alpha(opacity=0);")
                    With innerElement
                        .ID = strID
                        ' The script writes the selected name into the cell with ID
                        ' strID_FileInfo, removing the C:\fakepath\ prefix that browsers add. It
                        ' keeps strID as passed, so a later ID change does not retarget it.
                        .AddAttrPlus("onchange", "document.getElementById('" & strID & "_FileInfo').innerText = this.value.replace('C:\\fakepath\\', '');")
                    End With
                End With

                With .AddCell()
                    .ID = strID & "_FileInfo"
                    .AddElement(TagEnum.span, "Choose File", "text-primary")
                End With

            End With
        End Sub

        Public Overrides Sub Render(ByRef sb As System.Text.StringBuilder)
            ' ID and Name are copied at render time, so changes made after construction reach the
            ' real input.
            innerElement.ID = Me.ID
            innerElement.Name = Me.Name
            tblContainer.Render(sb)
        End Sub
    End Class
End Namespace
