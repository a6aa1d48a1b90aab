Namespace AlleRel.Net
''' <summary>
''' The prompt window of InputBoxW: a prompt, one line of text, OK and Cancel. XPosition and
''' YPosition place it on the screen (both 0: centred on the screen).
''' </summary>
Public Class InputBoxWForm
    Inherits CYRETECBaseForm

    Public XPosition As Integer
    Public YPosition As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The text as typed.
    ''' </summary>
    Public ReadOnly Property TextValue As String
        Get
            Return txtValue.Text
        End Get
    End Property

    Private Sub InputBoxWForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If XPosition <> 0 OrElse YPosition <> 0 Then
            StartPosition = FormStartPosition.Manual
            Location = New Point(XPosition, YPosition)
        End If
        txtValue.SelectAll()
        txtValue.Focus()
    End Sub

    Private Sub InitializeComponent()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.Location = New System.Drawing.Point(8, 8)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(290, 60)
        '
        'txtValue
        '
        Me.txtValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValue.Location = New System.Drawing.Point(8, 72)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(372, 20)
        Me.txtValue.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(305, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(305, 37)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'InputBoxWForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(388, 100)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblPrompt, Me.txtValue, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InputBoxWForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
