Namespace AlleRel.Net
''' <summary>
''' Asks for a UTC date and time (to the minute). SelectedTS holds the choice after OK.
''' </summary>
Public Class DateTimePickerForm
    Inherits CYRETECBaseForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property SelectedTS As Date
        Get
            Return Picker.Value
        End Get
    End Property

    Public Sub SetInitialTS(ByVal ts As Date)
        If ts < Picker.MinDate OrElse ts > Picker.MaxDate Then ts = GMTNow()
        Picker.Value = ts
    End Sub

    Public Sub SetLabel(ByVal text As String)
        PromptLabel.Text = text
    End Sub

    ''' <summary>
    ''' Opens over the middle of another window.
    ''' </summary>
    Public Sub SetPositionFrom(ByVal aForm As Form)
        StartPosition = FormStartPosition.Manual
        Location = New Point(aForm.Left + (aForm.Width - Width) \ 2, aForm.Top + (aForm.Height - Height) \ 2)
    End Sub

    Private Sub InitializeComponent()
        Me.PromptLabel = New System.Windows.Forms.Label()
        Me.Picker = New System.Windows.Forms.DateTimePicker()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelPickButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PromptLabel
        '
        Me.PromptLabel.Location = New System.Drawing.Point(8, 8)
        Me.PromptLabel.Name = "PromptLabel"
        Me.PromptLabel.Size = New System.Drawing.Size(260, 32)
        '
        'Picker
        '
        Me.Picker.CustomFormat = "yyyy-MM-dd HH:mm"
        Me.Picker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Picker.Location = New System.Drawing.Point(8, 44)
        Me.Picker.Name = "Picker"
        Me.Picker.Size = New System.Drawing.Size(160, 20)
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(112, 74)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        '
        'CancelPickButton
        '
        Me.CancelPickButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelPickButton.Location = New System.Drawing.Point(193, 74)
        Me.CancelPickButton.Name = "CancelPickButton"
        Me.CancelPickButton.Text = "Cancel"
        '
        'DateTimePickerForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelPickButton
        Me.ClientSize = New System.Drawing.Size(276, 106)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PromptLabel, Me.Picker, Me.OKButton, Me.CancelPickButton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DateTimePickerForm"
        Me.ShowInTaskbar = False
        Me.Text = "Select Date and Time (UTC)"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents Picker As System.Windows.Forms.DateTimePicker
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelPickButton As System.Windows.Forms.Button
End Class
End Namespace
