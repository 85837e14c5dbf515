' Example: the shared controls on one form - a list view, a text box, an item picker, a date
' picker, a schedule, and buttons that open the connection builder, the delete box and the error box.
' Start: mono examples/SharedControlsExample/bin/Release/net48/SharedControlsExample.exe
Imports BrareNex.Libraries
Imports BrareNex.SharedControls

Module Program

    Sub Main()
        Dim Frm As New Form With {.Text = "Shared controls", .ClientSize = New Size(760, 480)}

        Dim People As New DataTable
        People.Columns.Add("ID", GetType(Integer)) : People.Columns.Add("Name", GetType(String))
        People.Rows.Add(1, "Ada") : People.Rows.Add(2, "Alan") : People.Rows.Add(3, "Grace")
        Dim List As New ListViews.PRListView With {.Dock = DockStyle.Left, .Width = 260}
        ' The key field name matches the table's ID column; the Delete handler below reads each
        ' selected item's ID_AsInt.
        List.PrimaryKeyColumn.FieldName = "ID"
        ' Name is the only visible column, and the Delete handler reads it back by the same name,
        ' so renaming it here means renaming it there too.
        List.Columns.Add("Name", "Name", SqlDbType.VarChar, 200)
        ' Rows are loaded after the key and the columns are set.
        List.Populate(People)

        Dim Panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
        Dim Name As New PRTextbox With {.WatermarkText = "Type a name", .Width = 300}
        Dim Picker As New PRComboboxButtonNew With {.Width = 300, .NullText = "<pick a colour>"}
        Picker.Items.Add(1, "Red") : Picker.Items.Add(2, "Green") : Picker.Items.Add(3, "Blue")
        Dim Dates As New PRDateTimePicker
        Dim Schedule As New ScheduleControl
        Schedule.LoadFromObject(New ScheduledTask(ScheduleIntervalEnum.Daily, "06:30"))

        Dim Connect As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.Config, .Text = "Connect..."}
        AddHandler Connect.Click, Sub()
                                      Dim Cn As New dbConnectionBase(DataSourceTypeEnum.Csv, "", """__"",""__""")
                                      ' The title changes only when Show_Build returns True;
                                      ' otherwise the connection object is dropped.
                                      If CommonTypes.CommonMod.Show_Build(Cn) Then Frm.Text = "Connection: " & Cn.ConnectionString
                                  End Sub
        Dim Delete As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.Delete}
        AddHandler Delete.Click, Sub()
                                     Dim Items As New List(Of ComboItem)
                                     ' With nothing selected, the loop adds no items and the
                                     ' delete box still opens with an empty list.
                                     For i = 0 To List.SelectedItems.Count - 1
                                         Items.Add(New ComboItem(List.SelectedItems(i).ID_AsInt, CStr(List.SelectedItems(i)("Name").Value)))
                                     Next
                                     Using Box As New DeleteBox("People", Items)
                                         ' MethodID is read only when the dialog ends with OK, and
                                         ' Using disposes the box either way.
                                         If Box.ShowDialog(Frm) = DialogResult.OK Then Frm.Text = "Delete method " & Box.MethodID
                                     End Using
                                 End Sub
        Dim Fail As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.Execute, .Text = "Fail"}
        AddHandler Fail.Click, Sub() ErrorBox.Show(New InvalidOperationException("Something went wrong"), "Example error", Frm)

        Panel.Controls.AddRange({Name, Picker, Dates, Schedule, Connect, Delete, Fail})
        ' Docking is laid out from the end of the collection, so List takes its left strip first
        ' and Panel fills what remains; swapping the order would let the fill panel lie under the
        ' list.
        Frm.Controls.AddRange({Panel, List})
        ' Application.Run shows the form and blocks until it is closed.
        Application.Run(Frm)
    End Sub

End Module
