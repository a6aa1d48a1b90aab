Imports System.Drawing
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>
''' A message box with up to three buttons of the caller's wording: the first answers Yes, the
''' second No and the third Cancel ("" leaves a button out). Shown modeless with AutoCloseMsec
''' set, it closes itself after that time; x and y place it.
''' </summary>
Public Class CustomMessageBox
    Inherits Form

    Public Property AutoCloseMsec As Integer
    Public Property x As Integer = -1
    Public Property y As Integer = -1

    Private WithEvents closeTimer As System.Windows.Forms.Timer

    Public Sub New(ByVal title As String, ByVal message As String, ByVal button1 As String, ByVal button2 As String, ByVal button3 As String,
                   Optional ByVal ownerForm As Form = Nothing)
        Text = title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = If(ownerForm Is Nothing, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)
        If ownerForm IsNot Nothing Then Owner = ownerForm
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
        End If

        Dim msgLabel As New Label With {.Text = message, .AutoSize = True, .MaximumSize = New Size(420, 0), .Location = New Point(12, 12)}
        Controls.Add(msgLabel)
        Dim buttons As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .Dock = DockStyle.Bottom, .AutoSize = True, .Padding = New Padding(6)}
        ' Added right to left, so the first button ends up leftmost.
        For Each b In {Tuple.Create(button3, DialogResult.Cancel), Tuple.Create(button2, DialogResult.No), Tuple.Create(button1, DialogResult.Yes)}
            If Len(b.Item1) = 0 Then Continue For
            Dim btn As New Button With {.Text = b.Item1, .DialogResult = b.Item2, .AutoSize = True}
            buttons.Controls.Add(btn)
            If b.Item2 = DialogResult.Yes Then AcceptButton = btn
            If b.Item2 = DialogResult.Cancel OrElse CancelButton Is Nothing Then CancelButton = btn
        Next
        Controls.Add(buttons)
        ClientSize = New Size(Math.Max(300, msgLabel.PreferredSize.Width + 24), msgLabel.PreferredSize.Height + 70)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If x >= 0 AndAlso y >= 0 Then
            StartPosition = FormStartPosition.Manual
            Location = New Point(x, y)
        End If
        MyBase.OnLoad(e)
        If AutoCloseMsec > 0 Then
            closeTimer = New System.Windows.Forms.Timer With {.Interval = AutoCloseMsec}
            closeTimer.Start()
        End If
    End Sub

    Private Sub closeTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closeTimer.Tick
        closeTimer.Stop()
        Close()
    End Sub

End Class
End Namespace
