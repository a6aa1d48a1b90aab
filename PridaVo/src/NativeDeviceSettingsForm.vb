''' <summary>
''' The settings dialog of a native device: a number box (with the field's range and step) or a check
''' box per field, named by the field's key. OK writes the edited values back into the fields;
''' "Reset to Defaults" puts every box back to its field's default.
''' </summary>
Friend Class NativeDeviceSettingsForm
    Inherits Form

    Private ReadOnly Fields As List(Of NativeDeviceSettingField)
    Private ReadOnly Editors As New List(Of Control)
    Private WithEvents OKButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .AutoSize = True}
    Private WithEvents ResetButton As New Button With {.Text = "Reset to Defaults", .AutoSize = True}
    Private ReadOnly CancelBtn As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .AutoSize = True}

    Public Sub New(title As String, fields As List(Of NativeDeviceSettingField), owner As Form)
        Text = title
        Me.Fields = fields
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        If owner IsNot Nothing Then BackColor = owner.BackColor

        Dim table As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .RowCount = fields.Count, .Padding = New Padding(10)}
        For Each field As NativeDeviceSettingField In fields
            table.Controls.Add(New Label With {.Text = field.Label, .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, Editors.Count)
            Dim editor As Control
            If field.IsBoolean Then
                editor = New CheckBox With {.Checked = field.Value <> 0, .AutoSize = True}
            Else
                editor = New NumericUpDown With {.Minimum = field.Minimum, .Maximum = field.Maximum, .Increment = field.StepSize,
                                                 .Value = Math.Min(field.Maximum, Math.Max(field.Minimum, field.Value))}
            End If
            editor.Name = field.Key
            table.Controls.Add(editor, 1, Editors.Count)
            Editors.Add(editor)
        Next

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        buttons.Controls.AddRange(New Control() {CancelBtn, OKButton, ResetButton})
        Controls.Add(table)
        Controls.Add(buttons)
        AcceptButton = OKButton
        CancelButton = CancelBtn
        ClientSize = New Size(360, 70 + 32 * fields.Count)
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        For i As Integer = 0 To Fields.Count - 1
            If Fields(i).IsBoolean Then
                Fields(i).Value = If(DirectCast(Editors(i), CheckBox).Checked, 1, 0)
            Else
                Fields(i).Value = CInt(DirectCast(Editors(i), NumericUpDown).Value)
            End If
        Next
    End Sub

    Private Sub ResetButton_Click(sender As Object, e As EventArgs) Handles ResetButton.Click
        For i As Integer = 0 To Fields.Count - 1
            If Fields(i).IsBoolean Then
                DirectCast(Editors(i), CheckBox).Checked = Fields(i).DefaultValue <> 0
            Else
                DirectCast(Editors(i), NumericUpDown).Value = Fields(i).DefaultValue
            End If
        Next
    End Sub
End Class
