Namespace AlleRel.Net
''' <summary>
''' The "Set" dialog of one port on the Configurer's hardware tab: serial settings, what the DTR
''' and RTS lines do, PTT delay, Winkey/DVK use and the SO2R protocol of the port. OK writes the
''' choices into the port (a copy of it lives in Ports until the Configurer saves).
''' </summary>
Friend Class ConfigurerDialog
    Inherits CYRETECBaseForm

    Public port As CYRETECPort
    Public Ports As CYRETECPortManager

    Private Shared ReadOnly LineFunctions As String() = {"Always Off", "Always On", "PTT", "CW", "Handshake"}

    Public Sub New()
        InitializeComponent()
        SpeedCombo.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        ParityCombo.Items.AddRange(New Object() {"N", "E", "O"})
        DataBitsCombo.Items.AddRange(New Object() {"7", "8"})
        StopBitsCombo.Items.AddRange(New Object() {"1", "2"})
        DTRCombo.Items.AddRange(LineFunctions)
        RTSCombo.Items.AddRange(LineFunctions)
        TwoRadioCombo.Items.AddRange(New Object() {"None", "MK2R", "OTRSP"})
    End Sub

    Private Sub ConfigurerDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If port Is Nothing Then
            Close()
            Exit Sub
        End If
        Text = "Port Settings - " & port.Description()
        SpeedCombo.Text = port.PortSpeed
        ParityCombo.Text = port.PortParity
        DataBitsCombo.Text = port.PortDataBits
        StopBitsCombo.Text = port.PortStopBits
        DTRCombo.Text = port.DTRFunction
        RTSCombo.Text = port.RTSFunction
        PTTDelayUpDown.Value = Math.Max(PTTDelayUpDown.Minimum, Math.Min(PTTDelayUpDown.Maximum, port.PTTDelay))
        WinkeyCheck.Checked = port.IsWinKey
        DVKCheck.Checked = port.IsDVK
        TwoRadioCombo.Text = If(String.IsNullOrEmpty(port.TwoRadioProtocol), "None", port.TwoRadioProtocol)
        ' Serial settings belong to radio and Winkey ports; line functions to the other ports.
        SerialGroup.Enabled = port.IsRadioPort() OrElse port.IsWinKey OrElse port.IsDigitalPort
    End Sub

    Private Sub WinkeyCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WinkeyCheck.CheckedChanged
        ' A Winkey drives its own lines.
        DTRCombo.Enabled = Not WinkeyCheck.Checked
        RTSCombo.Enabled = Not WinkeyCheck.Checked
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        With port
            .PortSpeed = SpeedCombo.Text
            .PortParity = ParityCombo.Text
            .PortDataBits = DataBitsCombo.Text
            .PortStopBits = StopBitsCombo.Text
            .DTRFunction = DTRCombo.Text
            .RTSFunction = RTSCombo.Text
            .PTTDelay = CShort(PTTDelayUpDown.Value)
            .IsWinKey = WinkeyCheck.Checked
            .IsDVK = DVKCheck.Checked
            .TwoRadioProtocol = TwoRadioCombo.Text
        End With
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub InitializeComponent()
        Me.SerialGroup = New System.Windows.Forms.GroupBox()
        Me.SpeedCombo = New System.Windows.Forms.ComboBox()
        Me.ParityCombo = New System.Windows.Forms.ComboBox()
        Me.DataBitsCombo = New System.Windows.Forms.ComboBox()
        Me.StopBitsCombo = New System.Windows.Forms.ComboBox()
        Me.LinesTable = New System.Windows.Forms.TableLayoutPanel()
        Me.DTRCombo = New System.Windows.Forms.ComboBox()
        Me.RTSCombo = New System.Windows.Forms.ComboBox()
        Me.PTTDelayUpDown = New System.Windows.Forms.NumericUpDown()
        Me.TwoRadioCombo = New System.Windows.Forms.ComboBox()
        Me.WinkeyCheck = New System.Windows.Forms.CheckBox()
        Me.DVKCheck = New System.Windows.Forms.CheckBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelDialogButton = New System.Windows.Forms.Button()
        CType(Me.PTTDelayUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SerialGroup.SuspendLayout()
        Me.LinesTable.SuspendLayout()
        Me.SuspendLayout()
        '
        'SerialGroup
        '
        Me.SerialGroup.Controls.AddRange(New System.Windows.Forms.Control() {Me.SpeedCombo, Me.ParityCombo, Me.DataBitsCombo, Me.StopBitsCombo})
        Me.SerialGroup.Location = New System.Drawing.Point(8, 4)
        Me.SerialGroup.Name = "SerialGroup"
        Me.SerialGroup.Size = New System.Drawing.Size(300, 48)
        Me.SerialGroup.Text = "Speed / Parity / Data bits / Stop bits"
        '
        'SpeedCombo
        '
        Me.SpeedCombo.Location = New System.Drawing.Point(6, 19)
        Me.SpeedCombo.Name = "SpeedCombo"
        Me.SpeedCombo.Size = New System.Drawing.Size(80, 21)
        '
        'ParityCombo
        '
        Me.ParityCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ParityCombo.Location = New System.Drawing.Point(92, 19)
        Me.ParityCombo.Name = "ParityCombo"
        Me.ParityCombo.Size = New System.Drawing.Size(60, 21)
        '
        'DataBitsCombo
        '
        Me.DataBitsCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DataBitsCombo.Location = New System.Drawing.Point(158, 19)
        Me.DataBitsCombo.Name = "DataBitsCombo"
        Me.DataBitsCombo.Size = New System.Drawing.Size(60, 21)
        '
        'StopBitsCombo
        '
        Me.StopBitsCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StopBitsCombo.Location = New System.Drawing.Point(224, 19)
        Me.StopBitsCombo.Name = "StopBitsCombo"
        Me.StopBitsCombo.Size = New System.Drawing.Size(60, 21)
        '
        'LinesTable
        '
        Me.LinesTable.ColumnCount = 2
        Me.LinesTable.Controls.Add(New System.Windows.Forms.Label With {.Text = "DTR", .AutoSize = True}, 0, 0)
        Me.LinesTable.Controls.Add(Me.DTRCombo, 1, 0)
        Me.LinesTable.Controls.Add(New System.Windows.Forms.Label With {.Text = "RTS", .AutoSize = True}, 0, 1)
        Me.LinesTable.Controls.Add(Me.RTSCombo, 1, 1)
        Me.LinesTable.Controls.Add(New System.Windows.Forms.Label With {.Text = "PTT delay (ms)", .AutoSize = True}, 0, 2)
        Me.LinesTable.Controls.Add(Me.PTTDelayUpDown, 1, 2)
        Me.LinesTable.Controls.Add(New System.Windows.Forms.Label With {.Text = "SO2R protocol", .AutoSize = True}, 0, 3)
        Me.LinesTable.Controls.Add(Me.TwoRadioCombo, 1, 3)
        Me.LinesTable.Controls.Add(Me.WinkeyCheck, 0, 4)
        Me.LinesTable.Controls.Add(Me.DVKCheck, 1, 4)
        Me.LinesTable.Location = New System.Drawing.Point(8, 58)
        Me.LinesTable.Name = "LinesTable"
        Me.LinesTable.RowCount = 5
        Me.LinesTable.Size = New System.Drawing.Size(300, 140)
        '
        'DTRCombo
        '
        Me.DTRCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DTRCombo.Name = "DTRCombo"
        Me.DTRCombo.Size = New System.Drawing.Size(140, 21)
        '
        'RTSCombo
        '
        Me.RTSCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RTSCombo.Name = "RTSCombo"
        Me.RTSCombo.Size = New System.Drawing.Size(140, 21)
        '
        'PTTDelayUpDown
        '
        Me.PTTDelayUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.PTTDelayUpDown.Name = "PTTDelayUpDown"
        Me.PTTDelayUpDown.Size = New System.Drawing.Size(70, 20)
        '
        'TwoRadioCombo
        '
        Me.TwoRadioCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TwoRadioCombo.Name = "TwoRadioCombo"
        Me.TwoRadioCombo.Size = New System.Drawing.Size(140, 21)
        '
        'WinkeyCheck
        '
        Me.WinkeyCheck.AutoSize = True
        Me.WinkeyCheck.Name = "WinkeyCheck"
        Me.WinkeyCheck.Text = "Winkey"
        '
        'DVKCheck
        '
        Me.DVKCheck.AutoSize = True
        Me.DVKCheck.Name = "DVKCheck"
        Me.DVKCheck.Text = "DVK"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(152, 204)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        '
        'CancelDialogButton
        '
        Me.CancelDialogButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelDialogButton.Location = New System.Drawing.Point(233, 204)
        Me.CancelDialogButton.Name = "CancelDialogButton"
        Me.CancelDialogButton.Text = "Cancel"
        '
        'ConfigurerDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelDialogButton
        Me.ClientSize = New System.Drawing.Size(316, 234)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SerialGroup, Me.LinesTable, Me.OKButton, Me.CancelDialogButton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfigurerDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Port Settings"
        CType(Me.PTTDelayUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SerialGroup.ResumeLayout(False)
        Me.LinesTable.ResumeLayout(False)
        Me.LinesTable.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents SerialGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SpeedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ParityCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DataBitsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents StopBitsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents LinesTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DTRCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RTSCombo As System.Windows.Forms.ComboBox
    Friend WithEvents PTTDelayUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents TwoRadioCombo As System.Windows.Forms.ComboBox
    Friend WithEvents WinkeyCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DVKCheck As System.Windows.Forms.CheckBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelDialogButton As System.Windows.Forms.Button
End Class
End Namespace
