Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MorseRunnerParams
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MorseRunnerParams))
        Me.MRStart = New System.Windows.Forms.Button()
        Me.QRM = New System.Windows.Forms.CheckBox()
        Me.QRN = New System.Windows.Forms.CheckBox()
        Me.QSB = New System.Windows.Forms.CheckBox()
        Me.Flutter = New System.Windows.Forms.CheckBox()
        Me.Lids = New System.Windows.Forms.CheckBox()
        Me.Activity = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Duration = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.WrongContest = New System.Windows.Forms.Label()
        Me.RestartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Mute = New System.Windows.Forms.CheckBox()
        Me.CQWW = New System.Windows.Forms.RadioButton()
        Me.CQWPX = New System.Windows.Forms.RadioButton()
        Me.CQmsg = New System.Windows.Forms.TextBox()
        Me.TUmsg = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Sidetone = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.Activity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Duration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MRStart
        '
        Me.MRStart.Location = New System.Drawing.Point(91, 240)
        Me.MRStart.Name = "MRStart"
        Me.MRStart.Size = New System.Drawing.Size(140, 23)
        Me.MRStart.TabIndex = 0
        Me.MRStart.Text = "Start MorseRunner"
        Me.MRStart.UseVisualStyleBackColor = True
        '
        'QRM
        '
        Me.QRM.AutoSize = True
        Me.QRM.Location = New System.Drawing.Point(27, 12)
        Me.QRM.Name = "QRM"
        Me.QRM.Size = New System.Drawing.Size(51, 17)
        Me.QRM.TabIndex = 1
        Me.QRM.Text = "QRM"
        Me.QRM.UseVisualStyleBackColor = True
        '
        'QRN
        '
        Me.QRN.AutoSize = True
        Me.QRN.Location = New System.Drawing.Point(27, 35)
        Me.QRN.Name = "QRN"
        Me.QRN.Size = New System.Drawing.Size(50, 17)
        Me.QRN.TabIndex = 2
        Me.QRN.Text = "QRN"
        Me.QRN.UseVisualStyleBackColor = True
        '
        'QSB
        '
        Me.QSB.AutoSize = True
        Me.QSB.Location = New System.Drawing.Point(27, 58)
        Me.QSB.Name = "QSB"
        Me.QSB.Size = New System.Drawing.Size(48, 17)
        Me.QSB.TabIndex = 3
        Me.QSB.Text = "QSB"
        Me.QSB.UseVisualStyleBackColor = True
        '
        'Flutter
        '
        Me.Flutter.AutoSize = True
        Me.Flutter.Location = New System.Drawing.Point(27, 81)
        Me.Flutter.Name = "Flutter"
        Me.Flutter.Size = New System.Drawing.Size(55, 17)
        Me.Flutter.TabIndex = 4
        Me.Flutter.Text = "Flutter"
        Me.Flutter.UseVisualStyleBackColor = True
        '
        'Lids
        '
        Me.Lids.AutoSize = True
        Me.Lids.Location = New System.Drawing.Point(27, 104)
        Me.Lids.Name = "Lids"
        Me.Lids.Size = New System.Drawing.Size(45, 17)
        Me.Lids.TabIndex = 5
        Me.Lids.Text = "Lids"
        Me.Lids.UseVisualStyleBackColor = True
        '
        'Activity
        '
        Me.Activity.Location = New System.Drawing.Point(27, 127)
        Me.Activity.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Activity.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Activity.Name = "Activity"
        Me.Activity.Size = New System.Drawing.Size(36, 20)
        Me.Activity.TabIndex = 6
        Me.Activity.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(69, 129)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Activity"
        '
        'Duration
        '
        Me.Duration.Location = New System.Drawing.Point(163, 12)
        Me.Duration.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.Duration.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Duration.Name = "Duration"
        Me.Duration.Size = New System.Drawing.Size(36, 20)
        Me.Duration.TabIndex = 8
        Me.Duration.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(205, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Duration"
        '
        'WrongContest
        '
        Me.WrongContest.AutoSize = True
        Me.WrongContest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WrongContest.Location = New System.Drawing.Point(12, 69)
        Me.WrongContest.Name = "WrongContest"
        Me.WrongContest.Size = New System.Drawing.Size(364, 16)
        Me.WrongContest.TabIndex = 10
        Me.WrongContest.Text = "Current Contest Must be CQWW CW or CQ WPX CW "
        Me.WrongContest.Visible = False
        '
        'Mute
        '
        Me.Mute.AutoSize = True
        Me.Mute.Location = New System.Drawing.Point(163, 49)
        Me.Mute.Name = "Mute"
        Me.Mute.Size = New System.Drawing.Size(124, 17)
        Me.Mute.TabIndex = 11
        Me.Mute.Text = "Mute When Sending"
        Me.Mute.UseVisualStyleBackColor = True
        '
        'CQWW
        '
        Me.CQWW.AutoSize = True
        Me.CQWW.Location = New System.Drawing.Point(163, 114)
        Me.CQWW.Name = "CQWW"
        Me.CQWW.Size = New System.Drawing.Size(62, 17)
        Me.CQWW.TabIndex = 12
        Me.CQWW.TabStop = True
        Me.CQWW.Text = "CQWW"
        Me.CQWW.UseVisualStyleBackColor = True
        '
        'CQWPX
        '
        Me.CQWPX.AutoSize = True
        Me.CQWPX.Location = New System.Drawing.Point(163, 137)
        Me.CQWPX.Name = "CQWPX"
        Me.CQWPX.Size = New System.Drawing.Size(68, 17)
        Me.CQWPX.TabIndex = 13
        Me.CQWPX.TabStop = True
        Me.CQWPX.Text = "CQ WPX"
        Me.CQWPX.UseVisualStyleBackColor = True
        '
        'CQmsg
        '
        Me.CQmsg.Location = New System.Drawing.Point(27, 162)
        Me.CQmsg.Name = "CQmsg"
        Me.CQmsg.Size = New System.Drawing.Size(156, 20)
        Me.CQmsg.TabIndex = 14
        '
        'TUmsg
        '
        Me.TUmsg.Location = New System.Drawing.Point(27, 188)
        Me.TUmsg.Name = "TUmsg"
        Me.TUmsg.Size = New System.Drawing.Size(156, 20)
        Me.TUmsg.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(189, 165)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "CQ Message"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(189, 191)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "TU Message"
        '
        'Sidetone
        '
        Me.Sidetone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sidetone.FormattingEnabled = True
        Me.Sidetone.Items.AddRange(New Object() {"300", "350", "400", "450", "500", "550", "600", "650", "700", "750"})
        Me.Sidetone.Location = New System.Drawing.Point(163, 87)
        Me.Sidetone.Name = "Sidetone"
        Me.Sidetone.Size = New System.Drawing.Size(62, 21)
        Me.Sidetone.TabIndex = 18
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(231, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Sidetone Pitch"
        '
        'MorseRunnerParams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 289)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Sidetone)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TUmsg)
        Me.Controls.Add(Me.CQmsg)
        Me.Controls.Add(Me.CQWPX)
        Me.Controls.Add(Me.CQWW)
        Me.Controls.Add(Me.Mute)
        Me.Controls.Add(Me.WrongContest)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Duration)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Activity)
        Me.Controls.Add(Me.Lids)
        Me.Controls.Add(Me.Flutter)
        Me.Controls.Add(Me.QSB)
        Me.Controls.Add(Me.QRN)
        Me.Controls.Add(Me.QRM)
        Me.Controls.Add(Me.MRStart)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MorseRunnerParams"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Morse Runner Setup"
        Me.TopMost = True
        CType(Me.Activity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Duration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MRStart As System.Windows.Forms.Button
    Friend WithEvents QRM As System.Windows.Forms.CheckBox
    Friend WithEvents QRN As System.Windows.Forms.CheckBox
    Friend WithEvents QSB As System.Windows.Forms.CheckBox
    Friend WithEvents Flutter As System.Windows.Forms.CheckBox
    Friend WithEvents Lids As System.Windows.Forms.CheckBox
    Friend WithEvents Activity As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Duration As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents WrongContest As System.Windows.Forms.Label
    Friend WithEvents RestartTimer As System.Windows.Forms.Timer
    Friend WithEvents Mute As System.Windows.Forms.CheckBox
    Friend WithEvents CQWW As System.Windows.Forms.RadioButton
    Friend WithEvents CQWPX As System.Windows.Forms.RadioButton
    Friend WithEvents CQmsg As System.Windows.Forms.TextBox
    Friend WithEvents TUmsg As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Sidetone As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
End Namespace
