''' <summary>
''' Shows a long message (an error report) read-only, with a button that copies it to the clipboard.
''' The caller sets the window's Text and MessageText, then shows it.
''' </summary>
Public Class MessageWindow
    Inherits Form

    Private ReadOnly MessageTextBox As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
    Private WithEvents CopyButton As New Button With {.Text = "Copy to Clipboard", .AutoSize = True}
    Private ReadOnly CloseButton As New Button With {.Text = "Close", .AutoSize = True, .DialogResult = DialogResult.OK}

    Public Sub New()
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        buttons.Controls.Add(CloseButton)
        buttons.Controls.Add(CopyButton)
        Controls.Add(MessageTextBox)
        Controls.Add(buttons)
        AcceptButton = CloseButton
        CancelButton = CloseButton
        ClientSize = New Size(700, 400)
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Public Property MessageText As String
        Get
            Return MessageTextBox.Text
        End Get
        Set(value As String)
            MessageTextBox.Text = value
        End Set
    End Property

    Private Sub CopyButton_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        If MessageText.Length > 0 Then Clipboard.SetText(MessageText)
    End Sub
End Class
