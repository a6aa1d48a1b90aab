Namespace AlleRel.Net
Partial Class GraphicalBandmap
    Inherits CYRETECBaseForm
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphicalBandmap))
        Me._FreqLbl_0 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._RadioButton_3 = New System.Windows.Forms.Button()
        Me._RadioButton_2 = New System.Windows.Forms.Button()
        Me._RadioButton_1 = New System.Windows.Forms.Button()
        Me._RadioButton_0 = New System.Windows.Forms.Button()
        Me.GetSpots = New System.Windows.Forms.Button()
        Me.btn_Bandwidth = New System.Windows.Forms.Button()
        Me.lbl_RIT = New System.Windows.Forms.Label()
        Me.lbl_XIT = New System.Windows.Forms.Label()
        Me.lbl_Mode = New System.Windows.Forms.Label()
        Me.lbl_SplitFrequency = New System.Windows.Forms.Label()
        Me.lbl_Frequency = New System.Windows.Forms.Label()
        Me.lbl_RITFrequency = New System.Windows.Forms.Label()
        Me._Callsign_0 = New System.Windows.Forms.Label()
        Me.FrameRadio1 = New System.Windows.Forms.Panel()
        Me.ResetRadioButton = New System.Windows.Forms.Button()
        Me.ButtonsPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.QSXRowPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.FreqRowPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.GoCQFrequency = New System.Windows.Forms.Button()
        Me.ZoomUpDown = New System.Windows.Forms.NumericUpDown()
        Me.TuningToleranceLabel = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Arrow2 = New System.Windows.Forms.Label()
        Me.TXArrow = New System.Windows.Forms.Label()
        Me.BandmapContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_View = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_BlacklistSpot = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_BlacklistSpotter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Zoomin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisableMouseWheel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ViewBottomOfBand = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewTopOfBand = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_RemoveSingleBandSpectrumSpots = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_RemoveSingleBandSpotsNotSelf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_RemoveSingleBandSpots = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_RemoveNonSelfSpots = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_RemoveAllSpots = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_TurnRotor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewShowLast10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewShowBuckPacket = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewShowStation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewShowSunriseSunset = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_SetTransceiverOffsetFrequency = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SetTransceiverTimeout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SetTransceiverFilterCodes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_CWWide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_CWNarrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SSBWide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SSBNarrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_DigiWide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_DigiNarrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_FindCallsign = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_BringToForeground = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ResetRadios = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_PacketSpotTimeout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsPacketWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsPacketWindow2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ReverseUpDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ShowHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ShowMyCallHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ShowNetworkStationNames = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightClickTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.Panel1 = New AlleRel.Net.BufferedPanel()
        Me.Panel2 = New AlleRel.Net.BufferedPanel()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.CWPanel = New System.Windows.Forms.Panel()
        Me.CWLabel = New System.Windows.Forms.Label()
        Me.DigiPanel = New System.Windows.Forms.Panel()
        Me.DigiLabel = New System.Windows.Forms.Label()
        Me.SSBPanel = New System.Windows.Forms.Panel()
        Me.SSBLabel = New System.Windows.Forms.Label()
        Me.FrequencyContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetCWTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetDigiBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetDigiTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetSSBTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveDigiSubband = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutofBandPanel = New System.Windows.Forms.Panel()
        Me.ArrowDown = New System.Windows.Forms.Label()
        Me.ArrowUp = New System.Windows.Forms.Label()
        Me.ResetRadioButtonTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CountdownLabel = New System.Windows.Forms.Label()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.ScrollLock = New System.Windows.Forms.Label()
        Me.FrameRadio1.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.QSXRowPanel.SuspendLayout()
        Me.FreqRowPanel.SuspendLayout()
        CType(Me.ZoomUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BandmapContextMenu.SuspendLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.CWPanel.SuspendLayout()
        Me.DigiPanel.SuspendLayout()
        Me.SSBPanel.SuspendLayout()
        Me.FrequencyContextMenu.SuspendLayout()
        Me.OutofBandPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_FreqLbl_0
        '
        Me._FreqLbl_0.AutoSize = True
        Me._FreqLbl_0.BackColor = System.Drawing.SystemColors.ButtonFace
        Me._FreqLbl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._FreqLbl_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FreqLbl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FreqLbl_0.Location = New System.Drawing.Point(14, 135)
        Me._FreqLbl_0.Name = "_FreqLbl_0"
        Me._FreqLbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FreqLbl_0.Size = New System.Drawing.Size(43, 14)
        Me._FreqLbl_0.TabIndex = 21
        Me._FreqLbl_0.Text = "FreqLbl"
        Me._FreqLbl_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._FreqLbl_0, "Click to tune the radio to this frequency.")
        Me._FreqLbl_0.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = False
        '
        '_RadioButton_3
        '
        Me._RadioButton_3.AutoSize = True
        Me._RadioButton_3.BackColor = System.Drawing.SystemColors.Control
        Me._RadioButton_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._RadioButton_3.Dock = System.Windows.Forms.DockStyle.Fill
        Me._RadioButton_3.FlatAppearance.BorderSize = 0
        Me._RadioButton_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._RadioButton_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._RadioButton_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RadioButton_3.Location = New System.Drawing.Point(84, 0)
        Me._RadioButton_3.Margin = New System.Windows.Forms.Padding(0)
        Me._RadioButton_3.Name = "_RadioButton_3"
        Me._RadioButton_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._RadioButton_3.Size = New System.Drawing.Size(28, 2)
        Me._RadioButton_3.TabIndex = 29
        Me.ToolTip1.SetToolTip(Me._RadioButton_3, "Send request to active Telnet window to show spots for this band.")
        Me._RadioButton_3.UseVisualStyleBackColor = False
        '
        '_RadioButton_2
        '
        Me._RadioButton_2.AutoSize = True
        Me._RadioButton_2.BackColor = System.Drawing.SystemColors.Control
        Me._RadioButton_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._RadioButton_2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._RadioButton_2.FlatAppearance.BorderSize = 0
        Me._RadioButton_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._RadioButton_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._RadioButton_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RadioButton_2.Location = New System.Drawing.Point(56, 0)
        Me._RadioButton_2.Margin = New System.Windows.Forms.Padding(0)
        Me._RadioButton_2.Name = "_RadioButton_2"
        Me._RadioButton_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._RadioButton_2.Size = New System.Drawing.Size(28, 2)
        Me._RadioButton_2.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me._RadioButton_2, "Send request to active Telnet window to show spots for this band.")
        Me._RadioButton_2.UseVisualStyleBackColor = False
        '
        '_RadioButton_1
        '
        Me._RadioButton_1.AutoSize = True
        Me._RadioButton_1.BackColor = System.Drawing.SystemColors.Control
        Me._RadioButton_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._RadioButton_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me._RadioButton_1.FlatAppearance.BorderSize = 0
        Me._RadioButton_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._RadioButton_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._RadioButton_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RadioButton_1.Location = New System.Drawing.Point(28, 0)
        Me._RadioButton_1.Margin = New System.Windows.Forms.Padding(0)
        Me._RadioButton_1.Name = "_RadioButton_1"
        Me._RadioButton_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._RadioButton_1.Size = New System.Drawing.Size(28, 2)
        Me._RadioButton_1.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me._RadioButton_1, "Send request to active Telnet window to show spots for this band.")
        Me._RadioButton_1.UseVisualStyleBackColor = False
        '
        '_RadioButton_0
        '
        Me._RadioButton_0.AutoSize = True
        Me._RadioButton_0.BackColor = System.Drawing.SystemColors.Control
        Me._RadioButton_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._RadioButton_0.Dock = System.Windows.Forms.DockStyle.Fill
        Me._RadioButton_0.FlatAppearance.BorderSize = 0
        Me._RadioButton_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._RadioButton_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._RadioButton_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RadioButton_0.Location = New System.Drawing.Point(0, 0)
        Me._RadioButton_0.Margin = New System.Windows.Forms.Padding(0)
        Me._RadioButton_0.Name = "_RadioButton_0"
        Me._RadioButton_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._RadioButton_0.Size = New System.Drawing.Size(28, 2)
        Me._RadioButton_0.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me._RadioButton_0, "Send request to active Telnet window to show spots for this band.")
        Me._RadioButton_0.UseVisualStyleBackColor = False
        '
        'GetSpots
        '
        Me.GetSpots.AutoSize = True
        Me.GetSpots.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GetSpots.BackColor = System.Drawing.SystemColors.Control
        Me.GetSpots.Cursor = System.Windows.Forms.Cursors.Default
        Me.GetSpots.FlatAppearance.BorderSize = 0
        Me.GetSpots.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GetSpots.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GetSpots.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GetSpots.Location = New System.Drawing.Point(24, 0)
        Me.GetSpots.Margin = New System.Windows.Forms.Padding(0)
        Me.GetSpots.Name = "GetSpots"
        Me.GetSpots.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GetSpots.Size = New System.Drawing.Size(52, 23)
        Me.GetSpots.TabIndex = 25
        Me.GetSpots.Text = "SH/DX"
        Me.ToolTip1.SetToolTip(Me.GetSpots, "Send request to the Telnet window to show spots for this band.")
        Me.GetSpots.UseVisualStyleBackColor = False
        '
        'btn_Bandwidth
        '
        Me.btn_Bandwidth.AutoSize = True
        Me.btn_Bandwidth.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Bandwidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.btn_Bandwidth.FlatAppearance.BorderSize = 0
        Me.btn_Bandwidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Bandwidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Bandwidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_Bandwidth.Location = New System.Drawing.Point(76, 0)
        Me.btn_Bandwidth.Margin = New System.Windows.Forms.Padding(0)
        Me.btn_Bandwidth.Name = "btn_Bandwidth"
        Me.btn_Bandwidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btn_Bandwidth.Size = New System.Drawing.Size(41, 23)
        Me.btn_Bandwidth.TabIndex = 24
        Me.btn_Bandwidth.TabStop = False
        Me.btn_Bandwidth.Text = "Nar"
        Me.ToolTip1.SetToolTip(Me.btn_Bandwidth, "Toggle between narrow & wide filters for the current mode.")
        Me.btn_Bandwidth.UseVisualStyleBackColor = False
        '
        'lbl_RIT
        '
        Me.lbl_RIT.AutoSize = True
        Me.lbl_RIT.BackColor = System.Drawing.Color.White
        Me.lbl_RIT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_RIT.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_RIT.ForeColor = System.Drawing.Color.Red
        Me.lbl_RIT.Location = New System.Drawing.Point(9, 0)
        Me.lbl_RIT.Name = "lbl_RIT"
        Me.lbl_RIT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_RIT.Size = New System.Drawing.Size(22, 14)
        Me.lbl_RIT.TabIndex = 22
        Me.lbl_RIT.Text = "RIT"
        Me.ToolTip1.SetToolTip(Me.lbl_RIT, "Turn on/off RIT.")
        '
        'lbl_XIT
        '
        Me.lbl_XIT.AutoSize = True
        Me.lbl_XIT.BackColor = System.Drawing.Color.White
        Me.lbl_XIT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_XIT.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_XIT.ForeColor = System.Drawing.Color.Red
        Me.lbl_XIT.Location = New System.Drawing.Point(117, 0)
        Me.lbl_XIT.Name = "lbl_XIT"
        Me.lbl_XIT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_XIT.Size = New System.Drawing.Size(22, 14)
        Me.lbl_XIT.TabIndex = 21
        Me.lbl_XIT.Text = "XIT"
        Me.ToolTip1.SetToolTip(Me.lbl_XIT, "Turn on/off XIT.")
        '
        'lbl_Mode
        '
        Me.lbl_Mode.AutoSize = True
        Me.lbl_Mode.BackColor = System.Drawing.Color.White
        Me.lbl_Mode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Mode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Mode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_Mode.Location = New System.Drawing.Point(145, 0)
        Me.lbl_Mode.Name = "lbl_Mode"
        Me.lbl_Mode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Mode.Size = New System.Drawing.Size(33, 14)
        Me.lbl_Mode.TabIndex = 20
        Me.lbl_Mode.Text = "Mode"
        Me.ToolTip1.SetToolTip(Me.lbl_Mode, "Current Radio Mode. Click to toggle through modes.")
        '
        'lbl_SplitFrequency
        '
        Me.lbl_SplitFrequency.AutoSize = True
        Me.lbl_SplitFrequency.BackColor = System.Drawing.Color.White
        Me.lbl_SplitFrequency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_SplitFrequency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SplitFrequency.ForeColor = System.Drawing.Color.Red
        Me.lbl_SplitFrequency.Location = New System.Drawing.Point(3, 0)
        Me.lbl_SplitFrequency.Name = "lbl_SplitFrequency"
        Me.lbl_SplitFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_SplitFrequency.Size = New System.Drawing.Size(0, 14)
        Me.lbl_SplitFrequency.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.lbl_SplitFrequency, "Current transmit frequency, if different from the receive frequency.")
        Me.lbl_SplitFrequency.Visible = False
        '
        'lbl_Frequency
        '
        Me.lbl_Frequency.AutoSize = True
        Me.lbl_Frequency.BackColor = System.Drawing.Color.White
        Me.lbl_Frequency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Frequency.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Frequency.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Frequency.Location = New System.Drawing.Point(3, 0)
        Me.lbl_Frequency.Name = "lbl_Frequency"
        Me.lbl_Frequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Frequency.Size = New System.Drawing.Size(18, 19)
        Me.lbl_Frequency.TabIndex = 23
        Me.lbl_Frequency.Text = "0"
        Me.ToolTip1.SetToolTip(Me.lbl_Frequency, "Current receive frequency")
        '
        'lbl_RITFrequency
        '
        Me.lbl_RITFrequency.AutoSize = True
        Me.lbl_RITFrequency.BackColor = System.Drawing.Color.White
        Me.lbl_RITFrequency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_RITFrequency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_RITFrequency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_RITFrequency.Location = New System.Drawing.Point(37, 0)
        Me.lbl_RITFrequency.Name = "lbl_RITFrequency"
        Me.lbl_RITFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_RITFrequency.Size = New System.Drawing.Size(74, 14)
        Me.lbl_RITFrequency.TabIndex = 30
        Me.lbl_RITFrequency.Text = "RITFrequency"
        Me.ToolTip1.SetToolTip(Me.lbl_RITFrequency, "RIT frequency.  Only in effect if RIT or XIT is red.")
        '
        '_Callsign_0
        '
        Me._Callsign_0.AutoSize = True
        Me._Callsign_0.BackColor = System.Drawing.SystemColors.Window
        Me._Callsign_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Callsign_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Callsign_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Callsign_0.Location = New System.Drawing.Point(77, 138)
        Me._Callsign_0.Name = "_Callsign_0"
        Me._Callsign_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Callsign_0.Size = New System.Drawing.Size(44, 14)
        Me._Callsign_0.TabIndex = 18
        Me._Callsign_0.Text = "Callsign"
        Me.ToolTip1.SetToolTip(Me._Callsign_0, "Click to tune the radio to this station.")
        Me._Callsign_0.Visible = False
        '
        'FrameRadio1
        '
        Me.FrameRadio1.Controls.Add(Me.ResetRadioButton)
        Me.FrameRadio1.Controls.Add(Me.ButtonsPanel)
        Me.FrameRadio1.Controls.Add(Me.QSXRowPanel)
        Me.FrameRadio1.Controls.Add(Me.FreqRowPanel)
        Me.FrameRadio1.Location = New System.Drawing.Point(0, 0)
        Me.FrameRadio1.Name = "FrameRadio1"
        Me.FrameRadio1.Size = New System.Drawing.Size(216, 77)
        Me.FrameRadio1.TabIndex = 31
        Me.ToolTip1.SetToolTip(Me.FrameRadio1, "Frequency of the radio in kHz")
        '
        'ResetRadioButton
        '
        Me.ResetRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ResetRadioButton.Location = New System.Drawing.Point(0, 27)
        Me.ResetRadioButton.Name = "ResetRadioButton"
        Me.ResetRadioButton.Size = New System.Drawing.Size(216, 23)
        Me.ResetRadioButton.TabIndex = 42
        Me.ResetRadioButton.Text = "Click to Reset Radio"
        Me.ResetRadioButton.UseVisualStyleBackColor = True
        Me.ResetRadioButton.Visible = False
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ButtonsPanel.ColumnCount = 4
        Me.ButtonsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.ButtonsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.ButtonsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.ButtonsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.ButtonsPanel.Controls.Add(Me._RadioButton_0, 0, 0)
        Me.ButtonsPanel.Controls.Add(Me._RadioButton_1, 1, 0)
        Me.ButtonsPanel.Controls.Add(Me._RadioButton_3, 3, 0)
        Me.ButtonsPanel.Controls.Add(Me._RadioButton_2, 2, 0)
        Me.ButtonsPanel.Location = New System.Drawing.Point(3, 50)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.RowCount = 9
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.ButtonsPanel.Size = New System.Drawing.Size(112, 18)
        Me.ButtonsPanel.TabIndex = 31
        '
        'QSXRowPanel
        '
        Me.QSXRowPanel.AutoSize = True
        Me.QSXRowPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.QSXRowPanel.ColumnCount = 5
        Me.QSXRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.QSXRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.QSXRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.QSXRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.QSXRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.QSXRowPanel.Controls.Add(Me.lbl_XIT, 3, 0)
        Me.QSXRowPanel.Controls.Add(Me.lbl_SplitFrequency, 0, 0)
        Me.QSXRowPanel.Controls.Add(Me.lbl_RITFrequency, 2, 0)
        Me.QSXRowPanel.Controls.Add(Me.lbl_Mode, 4, 0)
        Me.QSXRowPanel.Controls.Add(Me.lbl_RIT, 1, 0)
        Me.QSXRowPanel.Location = New System.Drawing.Point(3, 30)
        Me.QSXRowPanel.Name = "QSXRowPanel"
        Me.QSXRowPanel.RowCount = 1
        Me.QSXRowPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.QSXRowPanel.Size = New System.Drawing.Size(181, 14)
        Me.QSXRowPanel.TabIndex = 0
        '
        'FreqRowPanel
        '
        Me.FreqRowPanel.AutoSize = True
        Me.FreqRowPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FreqRowPanel.ColumnCount = 4
        Me.FreqRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FreqRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FreqRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FreqRowPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FreqRowPanel.Controls.Add(Me.GoCQFrequency, 3, 0)
        Me.FreqRowPanel.Controls.Add(Me.lbl_Frequency, 0, 0)
        Me.FreqRowPanel.Controls.Add(Me.btn_Bandwidth, 2, 0)
        Me.FreqRowPanel.Controls.Add(Me.GetSpots, 1, 0)
        Me.FreqRowPanel.Location = New System.Drawing.Point(3, 3)
        Me.FreqRowPanel.Name = "FreqRowPanel"
        Me.FreqRowPanel.RowCount = 1
        Me.FreqRowPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FreqRowPanel.Size = New System.Drawing.Size(153, 23)
        Me.FreqRowPanel.TabIndex = 30
        '
        'GoCQFrequency
        '
        Me.GoCQFrequency.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GoCQFrequency.AutoSize = True
        Me.GoCQFrequency.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GoCQFrequency.BackColor = System.Drawing.SystemColors.Control
        Me.GoCQFrequency.Cursor = System.Windows.Forms.Cursors.Default
        Me.GoCQFrequency.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GoCQFrequency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GoCQFrequency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GoCQFrequency.Location = New System.Drawing.Point(117, 0)
        Me.GoCQFrequency.Margin = New System.Windows.Forms.Padding(0)
        Me.GoCQFrequency.Name = "GoCQFrequency"
        Me.GoCQFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GoCQFrequency.Size = New System.Drawing.Size(36, 23)
        Me.GoCQFrequency.TabIndex = 32
        Me.GoCQFrequency.TabStop = False
        Me.GoCQFrequency.Text = "CQ"
        Me.ToolTip1.SetToolTip(Me.GoCQFrequency, "Jump between CQ Frequency and Available Window Selected Spot")
        Me.GoCQFrequency.UseVisualStyleBackColor = False
        '
        'ZoomUpDown
        '
        Me.ZoomUpDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZoomUpDown.Location = New System.Drawing.Point(197, 505)
        Me.ZoomUpDown.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.ZoomUpDown.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.ZoomUpDown.Name = "ZoomUpDown"
        Me.ZoomUpDown.Size = New System.Drawing.Size(16, 26)
        Me.ZoomUpDown.TabIndex = 35
        Me.ToolTip1.SetToolTip(Me.ZoomUpDown, "Click then mousewheel to zoom bandmap")
        Me.ZoomUpDown.Visible = False
        '
        'TuningToleranceLabel
        '
        Me.TuningToleranceLabel.BackColor = System.Drawing.Color.Red
        Me.TuningToleranceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TuningToleranceLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TuningToleranceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TuningToleranceLabel.Location = New System.Drawing.Point(38, 17)
        Me.TuningToleranceLabel.Name = "TuningToleranceLabel"
        Me.TuningToleranceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TuningToleranceLabel.Size = New System.Drawing.Size(40, 14)
        Me.TuningToleranceLabel.TabIndex = 37
        Me.ToolTip1.SetToolTip(Me.TuningToleranceLabel, "Click to tune the radio to this station.")
        Me.TuningToleranceLabel.Visible = False
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(216, 534)
        Me.ShapeContainer1.TabIndex = 28
        Me.ShapeContainer1.TabStop = False
        '
        'Line1
        '
        Me.Line1.Name = "Line1"
        Me.Line1.X1 = 72
        Me.Line1.X2 = 72
        Me.Line1.Y1 = 99
        Me.Line1.Y2 = 1089
        '
        'Arrow2
        '
        Me.Arrow2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Arrow2.Font = New System.Drawing.Font("Wingdings 3", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Arrow2.ForeColor = System.Drawing.Color.Blue
        Me.Arrow2.Location = New System.Drawing.Point(24, 221)
        Me.Arrow2.Margin = New System.Windows.Forms.Padding(0)
        Me.Arrow2.Name = "Arrow2"
        Me.Arrow2.Size = New System.Drawing.Size(14, 17)
        Me.Arrow2.TabIndex = 29
        Me.Arrow2.Text = "u"
        '
        'TXArrow
        '
        Me.TXArrow.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TXArrow.Font = New System.Drawing.Font("Wingdings 3", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.TXArrow.ForeColor = System.Drawing.Color.Red
        Me.TXArrow.Location = New System.Drawing.Point(24, 238)
        Me.TXArrow.Margin = New System.Windows.Forms.Padding(0)
        Me.TXArrow.Name = "TXArrow"
        Me.TXArrow.Size = New System.Drawing.Size(14, 17)
        Me.TXArrow.TabIndex = 30
        Me.TXArrow.Text = "u"
        '
        'BandmapContextMenu
        '
        Me.BandmapContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_View})
        Me.BandmapContextMenu.Name = "ContextMenuStrip1"
        Me.BandmapContextMenu.Size = New System.Drawing.Size(100, 26)
        '
        'mnu_View
        '
        Me.mnu_View.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ViewRemove, Me.ToolStripSeparator1, Me.mnu_BlacklistSpot, Me.ToolStripSeparator2, Me.mnu_BlacklistSpotter, Me.mnu_Zoomin, Me.mnu_ZoomOut, Me.mnuDisableMouseWheel, Me.ToolStripSeparator3, Me.mnu_ViewBottomOfBand, Me.mnu_ViewTopOfBand, Me.ToolStripSeparator4, Me.mnu_RemoveSingleBandSpectrumSpots, Me.mnu_RemoveSingleBandSpotsNotSelf, Me.mnu_RemoveSingleBandSpots, Me.ToolStripSeparator5, Me.mnu_RemoveNonSelfSpots, Me.mnu_RemoveAllSpots, Me.ToolStripSeparator6, Me.mnu_TurnRotor, Me.mnu_ViewShowLast10, Me.mnu_ViewShowBuckPacket, Me.mnu_ViewShowStation, Me.mnu_ViewShowSunriseSunset, Me.ToolStripSeparator7, Me.mnu_SetTransceiverOffsetFrequency, Me.mnu_SetTransceiverTimeout, Me.mnu_SetTransceiverFilterCodes, Me.ToolStripSeparator8, Me.mnu_FindCallsign, Me.mnu_BringToForeground, Me.mnu_ResetRadios, Me.ToolStripSeparator9, Me.mnu_PacketSpotTimeout, Me.mnu_ToolsPacketWindow, Me.mnu_ToolsPacketWindow2, Me.mnu_ReverseUpDown, Me.mnu_ShowHistory, Me.mnu_ShowMyCallHistory, Me.mnu_Help, Me.mnu_ShowNetworkStationNames})
        Me.mnu_View.Name = "mnu_View"
        Me.mnu_View.Size = New System.Drawing.Size(99, 22)
        Me.mnu_View.Text = "&View"
        Me.mnu_View.Visible = False
        '
        'mnu_ViewRemove
        '
        Me.mnu_ViewRemove.Name = "mnu_ViewRemove"
        Me.mnu_ViewRemove.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ViewRemove.Text = "Remove Selected Spot"
        Me.mnu_ViewRemove.ToolTipText = "Remove this spot from the  spot collection  (use Alt-D in Entry window to delete " &
    "current callframe spot)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_BlacklistSpot
        '
        Me.mnu_BlacklistSpot.Name = "mnu_BlacklistSpot"
        Me.mnu_BlacklistSpot.Size = New System.Drawing.Size(325, 22)
        Me.mnu_BlacklistSpot.Text = "Blacklist Callsign"
        Me.mnu_BlacklistSpot.ToolTipText = "Filter out spots of this callsign. Turn on blacklisting in the Telnet/Filters tab"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_BlacklistSpotter
        '
        Me.mnu_BlacklistSpotter.Name = "mnu_BlacklistSpotter"
        Me.mnu_BlacklistSpotter.Size = New System.Drawing.Size(325, 22)
        Me.mnu_BlacklistSpotter.Text = "Blacklist Spotter"
        Me.mnu_BlacklistSpotter.ToolTipText = "Prevent display of spots by this spotter. Turn on blacklisting in the Telnet/Filt" &
    "ers tab."
        '
        'mnu_Zoomin
        '
        Me.mnu_Zoomin.Name = "mnu_Zoomin"
        Me.mnu_Zoomin.Size = New System.Drawing.Size(325, 22)
        Me.mnu_Zoomin.Text = "Zoom &In (Numeric Pad +)"
        Me.mnu_Zoomin.ToolTipText = "Devote more space per kHz to displaying spots."
        '
        'mnu_ZoomOut
        '
        Me.mnu_ZoomOut.Name = "mnu_ZoomOut"
        Me.mnu_ZoomOut.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ZoomOut.Text = "Zoom &Out (Numeric Pad -)"
        Me.mnu_ZoomOut.ToolTipText = "Devote less space per kHz to displaying spots"
        '
        'mnuDisableMouseWheel
        '
        Me.mnuDisableMouseWheel.Name = "mnuDisableMouseWheel"
        Me.mnuDisableMouseWheel.Size = New System.Drawing.Size(325, 22)
        Me.mnuDisableMouseWheel.Text = "Disable Mouse Wheel"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_ViewBottomOfBand
        '
        Me.mnu_ViewBottomOfBand.Name = "mnu_ViewBottomOfBand"
        Me.mnu_ViewBottomOfBand.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ViewBottomOfBand.Text = "Go to Bottom Of Band"
        Me.mnu_ViewBottomOfBand.ToolTipText = "Set the radio frequency to the bottom of this band."
        '
        'mnu_ViewTopOfBand
        '
        Me.mnu_ViewTopOfBand.Name = "mnu_ViewTopOfBand"
        Me.mnu_ViewTopOfBand.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ViewTopOfBand.Text = "Go to Top of Band"
        Me.mnu_ViewTopOfBand.ToolTipText = "Set the radio frequency to the top of this band."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_RemoveSingleBandSpectrumSpots
        '
        Me.mnu_RemoveSingleBandSpectrumSpots.Name = "mnu_RemoveSingleBandSpectrumSpots"
        Me.mnu_RemoveSingleBandSpectrumSpots.Size = New System.Drawing.Size(325, 22)
        Me.mnu_RemoveSingleBandSpectrumSpots.Text = "Remove Spectrum Scope Spots, This Band"
        '
        'mnu_RemoveSingleBandSpotsNotSelf
        '
        Me.mnu_RemoveSingleBandSpotsNotSelf.Name = "mnu_RemoveSingleBandSpotsNotSelf"
        Me.mnu_RemoveSingleBandSpotsNotSelf.Size = New System.Drawing.Size(325, 22)
        Me.mnu_RemoveSingleBandSpotsNotSelf.Text = "Remove Spots, This Band Only, Leave Self Spots"
        Me.mnu_RemoveSingleBandSpotsNotSelf.ToolTipText = "This option is not processed immediately"
        '
        'mnu_RemoveSingleBandSpots
        '
        Me.mnu_RemoveSingleBandSpots.Name = "mnu_RemoveSingleBandSpots"
        Me.mnu_RemoveSingleBandSpots.Size = New System.Drawing.Size(325, 22)
        Me.mnu_RemoveSingleBandSpots.Text = "Remove Spots, This Band Only"
        Me.mnu_RemoveSingleBandSpots.ToolTipText = "This option is not processed immediately"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_RemoveNonSelfSpots
        '
        Me.mnu_RemoveNonSelfSpots.Name = "mnu_RemoveNonSelfSpots"
        Me.mnu_RemoveNonSelfSpots.Size = New System.Drawing.Size(325, 22)
        Me.mnu_RemoveNonSelfSpots.Text = "Remove Spots, ALL Bands, Leave Self Spots"
        Me.mnu_RemoveNonSelfSpots.ToolTipText = "This option is not processed immediately"
        '
        'mnu_RemoveAllSpots
        '
        Me.mnu_RemoveAllSpots.Name = "mnu_RemoveAllSpots"
        Me.mnu_RemoveAllSpots.Size = New System.Drawing.Size(325, 22)
        Me.mnu_RemoveAllSpots.Text = "Remove Spots, ALL BANDS"
        Me.mnu_RemoveAllSpots.ToolTipText = "This option is not processed immediately"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_TurnRotor
        '
        Me.mnu_TurnRotor.Name = "mnu_TurnRotor"
        Me.mnu_TurnRotor.Size = New System.Drawing.Size(325, 22)
        Me.mnu_TurnRotor.Text = "Turn Rotor"
        Me.mnu_TurnRotor.ToolTipText = "Turn rotor to the calculated beam heading for this station"
        '
        'mnu_ViewShowLast10
        '
        Me.mnu_ViewShowLast10.Name = "mnu_ViewShowLast10"
        Me.mnu_ViewShowLast10.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ViewShowLast10.Text = "Show Last 10 Spots"
        Me.mnu_ViewShowLast10.ToolTipText = "Show the last 10 spots for this station in the Telnet window"
        '
        'mnu_ViewShowBuckPacket
        '
        Me.mnu_ViewShowBuckPacket.Name = "mnu_ViewShowBuckPacket"
        Me.mnu_ViewShowBuckPacket.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ViewShowBuckPacket.Text = "Show QRZ"
        Me.mnu_ViewShowBuckPacket.ToolTipText = "Open QRZ.com with this station's call"
        '
        'mnu_ViewShowStation
        '
        Me.mnu_ViewShowStation.Name = "mnu_ViewShowStation"
        Me.mnu_ViewShowStation.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ViewShowStation.Text = "Show Station"
        Me.mnu_ViewShowStation.ToolTipText = "Issue the show/station command on Telnet for this callsign"
        '
        'mnu_ViewShowSunriseSunset
        '
        Me.mnu_ViewShowSunriseSunset.Name = "mnu_ViewShowSunriseSunset"
        Me.mnu_ViewShowSunriseSunset.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ViewShowSunriseSunset.Text = "Show Sunrise/Sunset"
        Me.mnu_ViewShowSunriseSunset.ToolTipText = "Show sunrise/sunset times on Telnet for this callsign"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_SetTransceiverOffsetFrequency
        '
        Me.mnu_SetTransceiverOffsetFrequency.Name = "mnu_SetTransceiverOffsetFrequency"
        Me.mnu_SetTransceiverOffsetFrequency.Size = New System.Drawing.Size(325, 22)
        Me.mnu_SetTransceiverOffsetFrequency.Text = "Set Transceiver Offset Frequency"
        Me.mnu_SetTransceiverOffsetFrequency.ToolTipText = "Set up the offsets for transverters."
        '
        'mnu_SetTransceiverTimeout
        '
        Me.mnu_SetTransceiverTimeout.Name = "mnu_SetTransceiverTimeout"
        Me.mnu_SetTransceiverTimeout.Size = New System.Drawing.Size(325, 22)
        Me.mnu_SetTransceiverTimeout.Text = "Set Transceiver Timeout Time"
        Me.mnu_SetTransceiverTimeout.ToolTipText = "Set the amount of time without a response before the program gives up trying to c" &
    "ommunicate with this transceiver."
        '
        'mnu_SetTransceiverFilterCodes
        '
        Me.mnu_SetTransceiverFilterCodes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_CWWide, Me.mnu_CWNarrow, Me.mnu_SSBWide, Me.mnu_SSBNarrow, Me.mnu_DigiWide, Me.mnu_DigiNarrow})
        Me.mnu_SetTransceiverFilterCodes.Name = "mnu_SetTransceiverFilterCodes"
        Me.mnu_SetTransceiverFilterCodes.Size = New System.Drawing.Size(325, 22)
        Me.mnu_SetTransceiverFilterCodes.Text = "Set Transceiver Filter Codes"
        '
        'mnu_CWWide
        '
        Me.mnu_CWWide.Name = "mnu_CWWide"
        Me.mnu_CWWide.Size = New System.Drawing.Size(137, 22)
        Me.mnu_CWWide.Text = "CW Wide"
        '
        'mnu_CWNarrow
        '
        Me.mnu_CWNarrow.Name = "mnu_CWNarrow"
        Me.mnu_CWNarrow.Size = New System.Drawing.Size(137, 22)
        Me.mnu_CWNarrow.Text = "CW Narrow"
        '
        'mnu_SSBWide
        '
        Me.mnu_SSBWide.Name = "mnu_SSBWide"
        Me.mnu_SSBWide.Size = New System.Drawing.Size(137, 22)
        Me.mnu_SSBWide.Text = "SSB Wide"
        '
        'mnu_SSBNarrow
        '
        Me.mnu_SSBNarrow.Name = "mnu_SSBNarrow"
        Me.mnu_SSBNarrow.Size = New System.Drawing.Size(137, 22)
        Me.mnu_SSBNarrow.Text = "SSB Narrow"
        '
        'mnu_DigiWide
        '
        Me.mnu_DigiWide.Name = "mnu_DigiWide"
        Me.mnu_DigiWide.Size = New System.Drawing.Size(137, 22)
        Me.mnu_DigiWide.Text = "Digi Wide"
        '
        'mnu_DigiNarrow
        '
        Me.mnu_DigiNarrow.Name = "mnu_DigiNarrow"
        Me.mnu_DigiNarrow.Size = New System.Drawing.Size(137, 22)
        Me.mnu_DigiNarrow.Text = "Digi Narrow"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_FindCallsign
        '
        Me.mnu_FindCallsign.Name = "mnu_FindCallsign"
        Me.mnu_FindCallsign.Size = New System.Drawing.Size(325, 22)
        Me.mnu_FindCallsign.Text = "Find a Callsign (use Alt+F8 to Return)"
        Me.mnu_FindCallsign.ToolTipText = "Find this callsign on another band. Use Alt-F8 to return to this frequency."
        '
        'mnu_BringToForeground
        '
        Me.mnu_BringToForeground.Name = "mnu_BringToForeground"
        Me.mnu_BringToForeground.Size = New System.Drawing.Size(325, 22)
        Me.mnu_BringToForeground.Text = "Bring to Foreground When Made Active"
        Me.mnu_BringToForeground.ToolTipText = "Bring this window to the foreground when made active"
        '
        'mnu_ResetRadios
        '
        Me.mnu_ResetRadios.Name = "mnu_ResetRadios"
        Me.mnu_ResetRadios.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ResetRadios.Text = "Reset Radios"
        Me.mnu_ResetRadios.ToolTipText = "Use to reset this radio. Equivalent to opening/closing the Config window"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(322, 6)
        '
        'mnu_PacketSpotTimeout
        '
        Me.mnu_PacketSpotTimeout.Name = "mnu_PacketSpotTimeout"
        Me.mnu_PacketSpotTimeout.Size = New System.Drawing.Size(325, 22)
        Me.mnu_PacketSpotTimeout.Text = "Set Spot Timeout"
        '
        'mnu_ToolsPacketWindow
        '
        Me.mnu_ToolsPacketWindow.Name = "mnu_ToolsPacketWindow"
        Me.mnu_ToolsPacketWindow.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ToolsPacketWindow.Text = "Telnet Bands/Modes"
        Me.mnu_ToolsPacketWindow.ToolTipText = "Navigate to the Telnet band/modes tab.  If you don't see spots, you should check " &
    "that tab."
        '
        'mnu_ToolsPacketWindow2
        '
        Me.mnu_ToolsPacketWindow2.Name = "mnu_ToolsPacketWindow2"
        Me.mnu_ToolsPacketWindow2.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ToolsPacketWindow2.Text = "Telnet Filters"
        Me.mnu_ToolsPacketWindow2.ToolTipText = "Navigate to the Telnet/Fitlers tab"
        '
        'mnu_ReverseUpDown
        '
        Me.mnu_ReverseUpDown.Checked = True
        Me.mnu_ReverseUpDown.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ReverseUpDown.Name = "mnu_ReverseUpDown"
        Me.mnu_ReverseUpDown.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ReverseUpDown.Text = "Show Lowest Freq at Bottom"
        '
        'mnu_ShowHistory
        '
        Me.mnu_ShowHistory.Name = "mnu_ShowHistory"
        Me.mnu_ShowHistory.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ShowHistory.Text = "Show Telnet History"
        Me.mnu_ShowHistory.ToolTipText = "Show the spot history of this callsign in a message box"
        '
        'mnu_ShowMyCallHistory
        '
        Me.mnu_ShowMyCallHistory.Name = "mnu_ShowMyCallHistory"
        Me.mnu_ShowMyCallHistory.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ShowMyCallHistory.Text = "Show My Call Spot History"
        Me.mnu_ShowMyCallHistory.ToolTipText = "Show the spot history of my callisgn in a message box (also displayed automatical" &
    "ly in the  info window."
        '
        'mnu_Help
        '
        Me.mnu_Help.Name = "mnu_Help"
        Me.mnu_Help.Size = New System.Drawing.Size(325, 22)
        Me.mnu_Help.Text = "Help"
        Me.mnu_Help.ToolTipText = "Open web browser to help for this window"
        '
        'mnu_ShowNetworkStationNames
        '
        Me.mnu_ShowNetworkStationNames.Checked = True
        Me.mnu_ShowNetworkStationNames.CheckOnClick = True
        Me.mnu_ShowNetworkStationNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ShowNetworkStationNames.Name = "mnu_ShowNetworkStationNames"
        Me.mnu_ShowNetworkStationNames.Size = New System.Drawing.Size(325, 22)
        Me.mnu_ShowNetworkStationNames.Text = "Show Network Station Names"
        '
        'RightClickTimer
        '
        Me.RightClickTimer.Interval = 250
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.Location = New System.Drawing.Point(198, 80)
        Me.FontSizer.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer.TabIndex = 32
        '
        'Panel1
        '
        Me.Panel1.ContextMenuStrip = Me.BandmapContextMenu
        Me.Panel1.Location = New System.Drawing.Point(143, 189)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(117, 49)
        Me.Panel1.TabIndex = 33
        '
        'Panel2
        '
        Me.Panel2.ContextMenuStrip = Me.BandmapContextMenu
        Me.Panel2.Controls.Add(Me.TuningToleranceLabel)
        Me.Panel2.Location = New System.Drawing.Point(143, 298)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(117, 49)
        Me.Panel2.TabIndex = 34
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipText = "This is a magical notification icon"
        Me.NotifyIcon1.BalloonTipTitle = "Title!"
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'CWPanel
        '
        Me.CWPanel.Controls.Add(Me.CWLabel)
        Me.CWPanel.Enabled = False
        Me.CWPanel.Location = New System.Drawing.Point(0, 267)
        Me.CWPanel.Name = "CWPanel"
        Me.CWPanel.Size = New System.Drawing.Size(68, 50)
        Me.CWPanel.TabIndex = 36
        '
        'CWLabel
        '
        Me.CWLabel.AutoSize = True
        Me.CWLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CWLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CWLabel.Location = New System.Drawing.Point(0, 0)
        Me.CWLabel.Name = "CWLabel"
        Me.CWLabel.Size = New System.Drawing.Size(26, 15)
        Me.CWLabel.TabIndex = 0
        Me.CWLabel.Text = "CW"
        '
        'DigiPanel
        '
        Me.DigiPanel.Controls.Add(Me.DigiLabel)
        Me.DigiPanel.Enabled = False
        Me.DigiPanel.Location = New System.Drawing.Point(0, 323)
        Me.DigiPanel.Name = "DigiPanel"
        Me.DigiPanel.Size = New System.Drawing.Size(68, 50)
        Me.DigiPanel.TabIndex = 37
        '
        'DigiLabel
        '
        Me.DigiLabel.AutoSize = True
        Me.DigiLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DigiLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.DigiLabel.Location = New System.Drawing.Point(0, 0)
        Me.DigiLabel.Name = "DigiLabel"
        Me.DigiLabel.Size = New System.Drawing.Size(29, 15)
        Me.DigiLabel.TabIndex = 1
        Me.DigiLabel.Text = "Digi"
        '
        'SSBPanel
        '
        Me.SSBPanel.Controls.Add(Me.SSBLabel)
        Me.SSBPanel.Enabled = False
        Me.SSBPanel.Location = New System.Drawing.Point(0, 383)
        Me.SSBPanel.Name = "SSBPanel"
        Me.SSBPanel.Size = New System.Drawing.Size(68, 50)
        Me.SSBPanel.TabIndex = 38
        '
        'SSBLabel
        '
        Me.SSBLabel.AutoSize = True
        Me.SSBLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSBLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.SSBLabel.Location = New System.Drawing.Point(0, 0)
        Me.SSBLabel.Name = "SSBLabel"
        Me.SSBLabel.Size = New System.Drawing.Size(31, 15)
        Me.SSBLabel.TabIndex = 0
        Me.SSBLabel.Text = "SSB"
        '
        'FrequencyContextMenu
        '
        Me.FrequencyContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetCWTop, Me.SetDigiBottom, Me.SetDigiTop, Me.SetSSBTop, Me.RemoveDigiSubband})
        Me.FrequencyContextMenu.Name = "FrequencyContextMenu"
        Me.FrequencyContextMenu.Size = New System.Drawing.Size(239, 114)
        '
        'SetCWTop
        '
        Me.SetCWTop.Name = "SetCWTop"
        Me.SetCWTop.Size = New System.Drawing.Size(238, 22)
        Me.SetCWTop.Text = "Set as CW sub band max freq ┴"
        '
        'SetDigiBottom
        '
        Me.SetDigiBottom.Name = "SetDigiBottom"
        Me.SetDigiBottom.Size = New System.Drawing.Size(238, 22)
        Me.SetDigiBottom.Text = "Set as Digi sub band min freq ┬"
        '
        'SetDigiTop
        '
        Me.SetDigiTop.Name = "SetDigiTop"
        Me.SetDigiTop.Size = New System.Drawing.Size(238, 22)
        Me.SetDigiTop.Text = "Set as Digi sub band max freq ┴"
        '
        'SetSSBTop
        '
        Me.SetSSBTop.Name = "SetSSBTop"
        Me.SetSSBTop.Size = New System.Drawing.Size(238, 22)
        Me.SetSSBTop.Text = "Set as SSB sub band max freq"
        '
        'RemoveDigiSubband
        '
        Me.RemoveDigiSubband.Name = "RemoveDigiSubband"
        Me.RemoveDigiSubband.Size = New System.Drawing.Size(238, 22)
        Me.RemoveDigiSubband.Text = "Remove Digi sub band"
        '
        'OutofBandPanel
        '
        Me.OutofBandPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.OutofBandPanel.Controls.Add(Me.ArrowDown)
        Me.OutofBandPanel.Controls.Add(Me.ArrowUp)
        Me.OutofBandPanel.Location = New System.Drawing.Point(0, 0)
        Me.OutofBandPanel.Name = "OutofBandPanel"
        Me.OutofBandPanel.Size = New System.Drawing.Size(68, 5000)
        Me.OutofBandPanel.TabIndex = 39
        Me.OutofBandPanel.Visible = False
        '
        'ArrowDown
        '
        Me.ArrowDown.AutoSize = True
        Me.ArrowDown.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ArrowDown.Font = New System.Drawing.Font("Consolas", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArrowDown.ForeColor = System.Drawing.Color.Blue
        Me.ArrowDown.Location = New System.Drawing.Point(35, 2500)
        Me.ArrowDown.Margin = New System.Windows.Forms.Padding(0)
        Me.ArrowDown.Name = "ArrowDown"
        Me.ArrowDown.Size = New System.Drawing.Size(22, 24)
        Me.ArrowDown.TabIndex = 32
        Me.ArrowDown.Text = "▼"
        '
        'ArrowUp
        '
        Me.ArrowUp.AutoSize = True
        Me.ArrowUp.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ArrowUp.Font = New System.Drawing.Font("Consolas", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArrowUp.ForeColor = System.Drawing.Color.Blue
        Me.ArrowUp.Location = New System.Drawing.Point(27, 2492)
        Me.ArrowUp.Margin = New System.Windows.Forms.Padding(0)
        Me.ArrowUp.Name = "ArrowUp"
        Me.ArrowUp.Size = New System.Drawing.Size(22, 24)
        Me.ArrowUp.TabIndex = 30
        Me.ArrowUp.Text = "▲"
        '
        'ResetRadioButtonTimer
        '
        Me.ResetRadioButtonTimer.Enabled = True
        Me.ResetRadioButtonTimer.Interval = 1000
        '
        'CountdownLabel
        '
        Me.CountdownLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CountdownLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CountdownLabel.Location = New System.Drawing.Point(109, 367)
        Me.CountdownLabel.Name = "CountdownLabel"
        Me.CountdownLabel.Size = New System.Drawing.Size(18, 19)
        Me.CountdownLabel.TabIndex = 42
        Me.CountdownLabel.Text = "0"
        Me.CountdownLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CountdownLabel.Visible = False
        '
        'MessageLabel
        '
        Me.MessageLabel.AutoSize = True
        Me.MessageLabel.Location = New System.Drawing.Point(117, 461)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(0, 13)
        Me.MessageLabel.TabIndex = 43
        '
        'ScrollLock
        '
        Me.ScrollLock.AutoSize = True
        Me.ScrollLock.Location = New System.Drawing.Point(0, 0)
        Me.ScrollLock.Name = "ScrollLock"
        Me.ScrollLock.Size = New System.Drawing.Size(19, 13)
        Me.ScrollLock.TabIndex = 44
        Me.ScrollLock.Text = "🔓"
        '
        'GraphicalBandmap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(216, 534)
        Me.ContextMenuStrip = Me.BandmapContextMenu
        Me.Controls.Add(Me.ScrollLock)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.CountdownLabel)
        Me.Controls.Add(Me.SSBPanel)
        Me.Controls.Add(Me.CWPanel)
        Me.Controls.Add(Me.DigiPanel)
        Me.Controls.Add(Me.TXArrow)
        Me.Controls.Add(Me.ZoomUpDown)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.FontSizer)
        Me.Controls.Add(Me.FrameRadio1)
        Me.Controls.Add(Me.Arrow2)
        Me.Controls.Add(Me._FreqLbl_0)
        Me.Controls.Add(Me._Callsign_0)
        Me.Controls.Add(Me.OutofBandPanel)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 200)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(25, 39)
        Me.Name = "GraphicalBandmap"
        Me.ShowInTaskbar = False
        Me.Text = "Bandmap"
        Me.ToolTip1.SetToolTip(Me, "Right-Click for options")
        Me.FrameRadio1.ResumeLayout(False)
        Me.FrameRadio1.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.QSXRowPanel.ResumeLayout(False)
        Me.QSXRowPanel.PerformLayout()
        Me.FreqRowPanel.ResumeLayout(False)
        Me.FreqRowPanel.PerformLayout()
        CType(Me.ZoomUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BandmapContextMenu.ResumeLayout(False)
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.CWPanel.ResumeLayout(False)
        Me.CWPanel.PerformLayout()
        Me.DigiPanel.ResumeLayout(False)
        Me.DigiPanel.PerformLayout()
        Me.SSBPanel.ResumeLayout(False)
        Me.SSBPanel.PerformLayout()
        Me.FrequencyContextMenu.ResumeLayout(False)
        Me.OutofBandPanel.ResumeLayout(False)
        Me.OutofBandPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
