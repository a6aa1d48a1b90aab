Namespace AlleRel.Net
''' <summary>
''' A plain window that shows a block of text (reports, status descriptions, connection logs) in
''' MessageText, read-only and selectable for copying.
''' </summary>
Public Class MsgForm
    Inherits CYRETECBaseForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MsgForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If AppStyles IsNot Nothing Then
            MessageText.BackColor = AppStyles.GridMainColor
            MessageText.ForeColor = AppStyles.GridForeColor
        End If
        RestoreFormPosition(Me, "", "")
        RestoreFormSize(Me, "", "")
        MessageText.SelectionLength = 0
    End Sub

    Private Sub MsgForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me, "", "")
        SaveFormSize(Me, "", "")
    End Sub

    Private Sub MessageText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MessageText.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub InitializeComponent()
        Me.MessageText = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'MessageText
        '
        Me.MessageText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageText.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.MessageText.Multiline = True
        Me.MessageText.Name = "MessageText"
        Me.MessageText.ReadOnly = True
        Me.MessageText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.MessageText.WordWrap = False
        '
        'MsgForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 350)
        Me.Controls.Add(Me.MessageText)
        Me.KeyPreview = True
        Me.Name = "MsgForm"
        Me.ShowInTaskbar = False
        Me.Text = "Message"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents MessageText As System.Windows.Forms.TextBox
End Class
End Namespace
