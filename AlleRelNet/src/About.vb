Namespace AlleRel.Net
''' <summary>
''' The program's name, version and build, with a status line that long database work (upgrade,
''' compacting) uses to tell the user to wait. Shown at start-up while the station is being set up
''' and from Help - About.
''' </summary>
Public Class About
    Inherits CYRETECBaseForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub About_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        VersionLabel.Text = NorveNix.SharedLib.AppInfo()
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
        End If
    End Sub

    ''' <summary>
    ''' Shows a message until it is replaced; "" clears it.
    ''' </summary>
    Public Sub SetTemporaryStatusMessage(ByVal msg As String)
        InvokeIfRequired(Me, Sub()
                                 StatusLabel.Text = msg
                                 StatusLabel.Refresh()
                             End Sub)
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Close()
    End Sub

    Private Sub InitializeComponent()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'VersionLabel
        '
        Me.VersionLabel.Location = New System.Drawing.Point(12, 12)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(360, 40)
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(12, 58)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(360, 40)
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(297, 104)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        '
        'About
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 136)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.VersionLabel, Me.StatusLabel, Me.OKButton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
End Class
End Namespace
