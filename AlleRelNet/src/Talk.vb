Namespace AlleRel.Net
''' <summary>
''' Text chat between networked stations. A line typed in UserInput starts with the computer name
''' it goes to ("*" for all) and is sent with Enter; messages from other stations are shown above.
''' </summary>
Public Class Talk
    Inherits CYRETECBaseForm

    Private WithEvents stn As StationClass

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Talk_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        stn = Station
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
            Messages.BackColor = AppStyles.GridMainColor
            Messages.ForeColor = AppStyles.GridForeColor
        End If
        RestoreFormPosition(Me, "", "")
        RestoreFormSize(Me, "", "")
        UserInput.Focus()
    End Sub

    Private Sub Talk_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveFormPosition(Me, "", "")
        SaveFormSize(Me, "", "")
        stn = Nothing
    End Sub

    Private Sub stn_TalkMessageArrived(ByVal S As String, ByVal aColor As Color) Handles stn.TalkMessageArrived
        InvokeIfRequired(Me, Sub() AddLine(S, aColor))
    End Sub

    Friend Sub AddLine(ByVal S As String, ByVal aColor As Color)
        With Messages
            .SelectionStart = .TextLength
            .SelectionLength = 0
            .SelectionColor = aColor
            .AppendText(Format(GMTNow(), "HH:mm") & " " & S & vbNewLine)
            .ScrollToCaret()
        End With
    End Sub

    Private Sub UserInput_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles UserInput.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.SuppressKeyPress = True
                SendLine()
            Case Keys.Escape
                e.SuppressKeyPress = True
                Close()
                SetFocusMain(True)
        End Select
    End Sub

    ''' <summary>
    ''' Sends the typed line; the first word names the station, and is kept for the next line.
    ''' </summary>
    Private Sub SendLine()
        Dim line As String = Trim(UserInput.Text)
        If line.Length = 0 OrElse MultiOpMgr Is Nothing Then Exit Sub
        If MultiOpMgr.SendMessage(line) Then
            AddLine(line, ForeColor)
            TalkStn = FirstToken(line, " ")
            UserInput.Text = TalkStn & " "
            UserInput.SelectionStart = UserInput.Text.Length
        End If
    End Sub

    Private Sub InitializeComponent()
        Me.Messages = New System.Windows.Forms.RichTextBox()
        Me.UserInput = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Messages
        '
        Me.Messages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Messages.Name = "Messages"
        Me.Messages.ReadOnly = True
        Me.Messages.TabStop = False
        '
        'UserInput
        '
        Me.UserInput.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UserInput.Name = "UserInput"
        Me.UserInput.TabIndex = 0
        '
        'Talk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 200)
        Me.Controls.Add(Me.Messages)
        Me.Controls.Add(Me.UserInput)
        Me.Name = "Talk"
        Me.ShowInTaskbar = False
        Me.Text = "Talk  (first word: station name or *)"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Messages As System.Windows.Forms.RichTextBox
    Friend WithEvents UserInput As System.Windows.Forms.TextBox
End Class
End Namespace
