Namespace AlleRel.Net
Partial Class Audio
    Inherits SingletonWinform

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Audio))
        AudioTabControl = New TabControl()
        Monitor = New TabPage()
        MonitorTableLayoutPanel = New TableLayoutPanel()
        MonitorTextBox = New TextBox()
        RecordLevelBar = New NorveNix.VerticalProgressBar()
        RecordVolumeControl = New TrackBar()
        LeftLabel = New Label()
        RecordLabel = New Label()
        RightOutputLeveler = New NorveNix.VerticalProgressBar()
        LeftOutputLeveler = New NorveNix.VerticalProgressBar()
        LeftOutputLabel = New Label()
        RightOutputLabel = New Label()
        RightLabel = New Label()
        Panel1 = New Panel()
        AuditWavFiles = New Button()
        ConcatenateWavFiles = New CheckBox()
        MonitorTestButton = New Button()
        NeverChangeLevels = New CheckBox()
        Label1 = New Label()
        LeftVolumeControl = New TrackBar()
        LeftLevelBar = New NorveNix.VerticalProgressBar()
        LeftWavLabel = New Label()
        LeftSetLabel = New Label()
        RightLevelBar = New NorveNix.VerticalProgressBar()
        RightVolumeControl = New TrackBar()
        RightWavLabel = New Label()
        RightSetLabel = New Label()
        PlaybackSetup = New TabPage()
        PlaybackLayoutPanel = New TableLayoutPanel()
        RadioCodecCheck1 = New CheckBox()
        RadioCodecCheck2 = New CheckBox()
        Radio2OutputDevice = New ComboBox()
        Radio1OutputDevice = New ComboBox()
        PlayBackRadio2Label = New Label()
        PlayBackRadio1Label = New Label()
        SoundcardType = New ComboBox()
        PlaybackTextBox = New TextBox()
        RecordSetup = New TabPage()
        MessageRecordLayoutPanel = New TableLayoutPanel()
        RecordingTextbox = New TextBox()
        MessageRecordingCombo2 = New ComboBox()
        Radio2MicMute = New CheckBox()
        Radio1MicMute = New CheckBox()
        RecordSamplesPerSecond = New ComboBox()
        MessageRecordingCombo1 = New ComboBox()
        RecordingChanLabel = New Label()
        RecordingChanComboBox = New ComboBox()
        SampleRateLabel = New Label()
        RecordRadio1Label = New Label()
        RecordRadio2Label = New Label()
        AnnouncementSetup = New TabPage()
        PlayIsSplitCW = New Button()
        PlayIsSplitEnabled = New Button()
        IsSplitCWText = New TextBox()
        IsSplitAnnounceLabel = New Label()
        GroupBox1 = New GroupBox()
        Label2 = New Label()
        CWFreqTextBox = New TextBox()
        EchoCWCB = New CheckBox()
        PlayMultiMultCW = New Button()
        PlayMultiMultEnabled = New Button()
        MultiMultCWText = New TextBox()
        MultiMultWavFileLabel = New Label()
        PlayMultEnabled = New Button()
        PlayMultCW = New Button()
        MultCWText = New TextBox()
        MultWavFileLabel = New Label()
        ActionLabel1 = New Label()
        PlayQSOErrorCW = New Button()
        PlayQSOErrorEnabled = New Button()
        QSOErrorCWText = New TextBox()
        QSOErrorWavFileLabel = New Label()
        PlayDupeEnabled = New Button()
        PlayDupeCW = New Button()
        DupeCWText = New TextBox()
        DupeWavFileLabel = New Label()
        AnnouncementSoundCardLabel = New Label()
        AnnouncementsOutputDevice = New ComboBox()
        PiperSetup = New TabPage()
        EditPhonetics = New Button()
        EditLetters = New Button()
        EditAltPhonetics = New Button()
        DownloadButton = New Button()
        PiperLabel1 = New Label()
        PiperComboBox = New ComboBox()
        QSORecording = New TabPage()
        QSORecordingPortCombo = New ComboBox()
        QSORecordingCombo = New ComboBox()
        _Label1_18 = New Label()
        _Label1_17 = New Label()
        VuMeterTimer = New Timer(components)
        ToolTip1 = New ToolTip(components)
        Label3 = New Label()
        AudioTabControl.SuspendLayout()
        Monitor.SuspendLayout()
        MonitorTableLayoutPanel.SuspendLayout()
        CType(RecordVolumeControl, ComponentModel.ISupportInitialize).BeginInit()
        Panel1.SuspendLayout()
        CType(LeftVolumeControl, ComponentModel.ISupportInitialize).BeginInit()
        CType(RightVolumeControl, ComponentModel.ISupportInitialize).BeginInit()
        PlaybackSetup.SuspendLayout()
        PlaybackLayoutPanel.SuspendLayout()
        RecordSetup.SuspendLayout()
        MessageRecordLayoutPanel.SuspendLayout()
        AnnouncementSetup.SuspendLayout()
        GroupBox1.SuspendLayout()
        PiperSetup.SuspendLayout()
        QSORecording.SuspendLayout()
        SuspendLayout()
        ' 
        ' AudioTabControl
        ' 
        AudioTabControl.Controls.Add(Monitor)
        AudioTabControl.Controls.Add(PlaybackSetup)
        AudioTabControl.Controls.Add(RecordSetup)
        AudioTabControl.Controls.Add(AnnouncementSetup)
        AudioTabControl.Controls.Add(PiperSetup)
        AudioTabControl.Controls.Add(QSORecording)
        AudioTabControl.Dock = DockStyle.Fill
        AudioTabControl.Location = New Point(0, 0)
        AudioTabControl.Name = "AudioTabControl"
        AudioTabControl.SelectedIndex = 0
        AudioTabControl.Size = New Size(763, 458)
        AudioTabControl.TabIndex = 217
        ' 
        ' Monitor
        ' 
        Monitor.AutoScroll = True
        Monitor.Controls.Add(MonitorTableLayoutPanel)
        Monitor.Location = New Point(4, 22)
        Monitor.Name = "Monitor"
        Monitor.Padding = New Padding(3)
        Monitor.Size = New Size(755, 432)
        Monitor.TabIndex = 0
        Monitor.Text = "Monitor"
        Monitor.UseVisualStyleBackColor = True
        ' 
        ' MonitorTableLayoutPanel
        ' 
        MonitorTableLayoutPanel.ColumnCount = 10
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.ColumnStyles.Add(New ColumnStyle())
        MonitorTableLayoutPanel.Controls.Add(MonitorTextBox, 0, 3)
        MonitorTableLayoutPanel.Controls.Add(RecordLevelBar, 8, 2)
        MonitorTableLayoutPanel.Controls.Add(RecordVolumeControl, 7, 2)
        MonitorTableLayoutPanel.Controls.Add(LeftLabel, 0, 0)
        MonitorTableLayoutPanel.Controls.Add(RecordLabel, 7, 0)
        MonitorTableLayoutPanel.Controls.Add(RightOutputLeveler, 5, 2)
        MonitorTableLayoutPanel.Controls.Add(LeftOutputLeveler, 2, 2)
        MonitorTableLayoutPanel.Controls.Add(LeftOutputLabel, 2, 1)
        MonitorTableLayoutPanel.Controls.Add(RightOutputLabel, 5, 1)
        MonitorTableLayoutPanel.Controls.Add(RightLabel, 2, 0)
        MonitorTableLayoutPanel.Controls.Add(Panel1, 9, 2)
        MonitorTableLayoutPanel.Controls.Add(LeftVolumeControl, 1, 2)
        MonitorTableLayoutPanel.Controls.Add(LeftLevelBar, 0, 2)
        MonitorTableLayoutPanel.Controls.Add(LeftWavLabel, 0, 1)
        MonitorTableLayoutPanel.Controls.Add(LeftSetLabel, 1, 1)
        MonitorTableLayoutPanel.Controls.Add(RightLevelBar, 3, 2)
        MonitorTableLayoutPanel.Controls.Add(RightVolumeControl, 4, 2)
        MonitorTableLayoutPanel.Controls.Add(RightWavLabel, 3, 1)
        MonitorTableLayoutPanel.Controls.Add(RightSetLabel, 4, 1)
        MonitorTableLayoutPanel.Dock = DockStyle.Fill
        MonitorTableLayoutPanel.Location = New Point(3, 3)
        MonitorTableLayoutPanel.Name = "MonitorTableLayoutPanel"
        MonitorTableLayoutPanel.RowCount = 4
        MonitorTableLayoutPanel.RowStyles.Add(New RowStyle())
        MonitorTableLayoutPanel.RowStyles.Add(New RowStyle())
        MonitorTableLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 100F))
        MonitorTableLayoutPanel.RowStyles.Add(New RowStyle())
        MonitorTableLayoutPanel.Size = New Size(749, 426)
        MonitorTableLayoutPanel.TabIndex = 218
        ' 
        ' MonitorTextBox
        ' 
        MonitorTextBox.Location = New Point(3, 129)
        MonitorTextBox.Multiline = True
        MonitorTextBox.Name = "MonitorTextBox"
        MonitorTextBox.ReadOnly = True
        MonitorTextBox.ScrollBars = ScrollBars.Vertical
        MonitorTextBox.Size = New Size(67, 201)
        MonitorTextBox.TabIndex = 232
        ' 
        ' RecordLevelBar
        ' 
        RecordLevelBar.Anchor = AnchorStyles.None
        RecordLevelBar.Location = New Point(347, 29)
        RecordLevelBar.MarqueeAnimationSpeed = 50
        RecordLevelBar.Name = "RecordLevelBar"
        RecordLevelBar.Size = New Size(10, 94)
        RecordLevelBar.TabIndex = 222
        ' 
        ' RecordVolumeControl
        ' 
        RecordVolumeControl.AutoSize = False
        RecordVolumeControl.Location = New Point(299, 29)
        RecordVolumeControl.Maximum = 100
        RecordVolumeControl.Name = "RecordVolumeControl"
        RecordVolumeControl.Orientation = Orientation.Vertical
        RecordVolumeControl.Size = New Size(25, 94)
        RecordVolumeControl.TabIndex = 221
        ' 
        ' LeftLabel
        ' 
        LeftLabel.Anchor = AnchorStyles.None
        LeftLabel.AutoSize = True
        LeftLabel.Location = New Point(3, 0)
        LeftLabel.Name = "LeftLabel"
        LeftLabel.Size = New Size(67, 13)
        LeftLabel.TabIndex = 223
        LeftLabel.Text = "Left Channel"
        ' 
        ' RecordLabel
        ' 
        RecordLabel.AutoSize = True
        RecordLabel.Dock = DockStyle.Fill
        RecordLabel.Location = New Point(299, 0)
        RecordLabel.Name = "RecordLabel"
        RecordLabel.Size = New Size(42, 13)
        RecordLabel.TabIndex = 225
        RecordLabel.Text = "Record"
        ' 
        ' RightOutputLeveler
        ' 
        RightOutputLeveler.Anchor = AnchorStyles.None
        RightOutputLeveler.Location = New Point(263, 29)
        RightOutputLeveler.Name = "RightOutputLeveler"
        RightOutputLeveler.Size = New Size(20, 94)
        RightOutputLeveler.TabIndex = 226
        ' 
        ' LeftOutputLeveler
        ' 
        LeftOutputLeveler.Anchor = AnchorStyles.None
        LeftOutputLeveler.BackColor = Color.Yellow
        LeftOutputLeveler.ForeColor = Color.Red
        LeftOutputLeveler.Location = New Point(134, 29)
        LeftOutputLeveler.Name = "LeftOutputLeveler"
        LeftOutputLeveler.Size = New Size(20, 94)
        LeftOutputLeveler.TabIndex = 227
        ' 
        ' LeftOutputLabel
        ' 
        LeftOutputLabel.AutoSize = True
        LeftOutputLabel.Location = New Point(107, 13)
        LeftOutputLabel.Name = "LeftOutputLabel"
        LeftOutputLabel.Size = New Size(39, 13)
        LeftOutputLabel.TabIndex = 229
        LeftOutputLabel.Text = "Output"
        ' 
        ' RightOutputLabel
        ' 
        RightOutputLabel.AutoSize = True
        RightOutputLabel.Location = New Point(254, 13)
        RightOutputLabel.Name = "RightOutputLabel"
        RightOutputLabel.Size = New Size(39, 13)
        RightOutputLabel.TabIndex = 231
        RightOutputLabel.Text = "Output"
        ' 
        ' RightLabel
        ' 
        RightLabel.Anchor = AnchorStyles.None
        RightLabel.AutoSize = True
        RightLabel.Location = New Point(107, 0)
        RightLabel.Name = "RightLabel"
        RightLabel.Size = New Size(74, 13)
        RightLabel.TabIndex = 224
        RightLabel.Text = "Right Channel"
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(AuditWavFiles)
        Panel1.Controls.Add(ConcatenateWavFiles)
        Panel1.Controls.Add(MonitorTestButton)
        Panel1.Controls.Add(NeverChangeLevels)
        Panel1.Controls.Add(Label1)
        Panel1.Dock = DockStyle.Fill
        Panel1.Location = New Point(363, 29)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(383, 94)
        Panel1.TabIndex = 238
        ' 
        ' AuditWavFiles
        ' 
        AuditWavFiles.AutoSize = True
        AuditWavFiles.AutoSizeMode = AutoSizeMode.GrowAndShrink
        AuditWavFiles.Location = New Point(4, 34)
        AuditWavFiles.Name = "AuditWavFiles"
        AuditWavFiles.Size = New Size(91, 23)
        AuditWavFiles.TabIndex = 331
        AuditWavFiles.Text = "Audit Wav Files"
        AuditWavFiles.UseVisualStyleBackColor = True
        ' 
        ' ConcatenateWavFiles
        ' 
        ConcatenateWavFiles.BackColor = SystemColors.Control
        ConcatenateWavFiles.Cursor = Cursors.Default
        ConcatenateWavFiles.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ConcatenateWavFiles.ForeColor = SystemColors.ControlText
        ConcatenateWavFiles.Location = New Point(4, 6)
        ConcatenateWavFiles.Name = "ConcatenateWavFiles"
        ConcatenateWavFiles.RightToLeft = RightToLeft.No
        ConcatenateWavFiles.Size = New Size(244, 24)
        ConcatenateWavFiles.TabIndex = 330
        ConcatenateWavFiles.Text = "Concatenate All *.Wav Files Before Playing"
        ConcatenateWavFiles.UseVisualStyleBackColor = False
        ' 
        ' MonitorTestButton
        ' 
        MonitorTestButton.AutoSize = True
        MonitorTestButton.AutoSizeMode = AutoSizeMode.GrowAndShrink
        MonitorTestButton.Location = New Point(3, 67)
        MonitorTestButton.Name = "MonitorTestButton"
        MonitorTestButton.Size = New Size(38, 23)
        MonitorTestButton.TabIndex = 237
        MonitorTestButton.Text = "Test"
        MonitorTestButton.UseVisualStyleBackColor = True
        ' 
        ' NeverChangeLevels
        ' 
        NeverChangeLevels.AutoSize = True
        NeverChangeLevels.Location = New Point(120, 36)
        NeverChangeLevels.Name = "NeverChangeLevels"
        NeverChangeLevels.Size = New Size(159, 17)
        NeverChangeLevels.TabIndex = 236
        NeverChangeLevels.Text = "Never Change Audio Levels"
        NeverChangeLevels.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(65, 74)
        Label1.Name = "Label1"
        Label1.Size = New Size(135, 13)
        Label1.TabIndex = 235
        Label1.Text = "Press Esc to End Playback"
        ' 
        ' LeftVolumeControl
        ' 
        LeftVolumeControl.AutoSize = False
        LeftVolumeControl.Location = New Point(76, 29)
        LeftVolumeControl.Maximum = 100
        LeftVolumeControl.Name = "LeftVolumeControl"
        LeftVolumeControl.Orientation = Orientation.Vertical
        LeftVolumeControl.Size = New Size(25, 94)
        LeftVolumeControl.TabIndex = 218
        ' 
        ' LeftLevelBar
        ' 
        LeftLevelBar.Anchor = AnchorStyles.None
        LeftLevelBar.Location = New Point(31, 29)
        LeftLevelBar.MarqueeAnimationSpeed = 50
        LeftLevelBar.Name = "LeftLevelBar"
        LeftLevelBar.RightToLeft = RightToLeft.No
        LeftLevelBar.Size = New Size(10, 94)
        LeftLevelBar.TabIndex = 219
        ' 
        ' LeftWavLabel
        ' 
        LeftWavLabel.AutoSize = True
        LeftWavLabel.Location = New Point(3, 13)
        LeftWavLabel.Name = "LeftWavLabel"
        LeftWavLabel.Size = New Size(30, 13)
        LeftWavLabel.TabIndex = 228
        LeftWavLabel.Text = "Wav"
        ' 
        ' LeftSetLabel
        ' 
        LeftSetLabel.AutoSize = True
        LeftSetLabel.Location = New Point(76, 13)
        LeftSetLabel.Name = "LeftSetLabel"
        LeftSetLabel.Size = New Size(23, 13)
        LeftSetLabel.TabIndex = 234
        LeftSetLabel.Text = "Set"
        ' 
        ' RightLevelBar
        ' 
        RightLevelBar.Anchor = AnchorStyles.None
        RightLevelBar.Location = New Point(197, 29)
        RightLevelBar.MarqueeAnimationSpeed = 50
        RightLevelBar.Name = "RightLevelBar"
        RightLevelBar.Size = New Size(10, 94)
        RightLevelBar.TabIndex = 220
        ' 
        ' RightVolumeControl
        ' 
        RightVolumeControl.AutoSize = False
        RightVolumeControl.Location = New Point(223, 29)
        RightVolumeControl.Maximum = 100
        RightVolumeControl.Name = "RightVolumeControl"
        RightVolumeControl.Orientation = Orientation.Vertical
        RightVolumeControl.Size = New Size(25, 94)
        RightVolumeControl.TabIndex = 217
        ' 
        ' RightWavLabel
        ' 
        RightWavLabel.AutoSize = True
        RightWavLabel.Location = New Point(187, 13)
        RightWavLabel.Name = "RightWavLabel"
        RightWavLabel.Size = New Size(30, 13)
        RightWavLabel.TabIndex = 230
        RightWavLabel.Text = "Wav"
        ' 
        ' RightSetLabel
        ' 
        RightSetLabel.AutoSize = True
        RightSetLabel.Location = New Point(223, 13)
        RightSetLabel.Name = "RightSetLabel"
        RightSetLabel.Size = New Size(23, 13)
        RightSetLabel.TabIndex = 233
        RightSetLabel.Text = "Set"
        ' 
        ' PlaybackSetup
        ' 
        PlaybackSetup.AutoScroll = True
        PlaybackSetup.Controls.Add(PlaybackLayoutPanel)
        PlaybackSetup.Location = New Point(4, 22)
        PlaybackSetup.Name = "PlaybackSetup"
        PlaybackSetup.Padding = New Padding(3)
        PlaybackSetup.Size = New Size(755, 432)
        PlaybackSetup.TabIndex = 1
        PlaybackSetup.Text = "Playback"
        PlaybackSetup.UseVisualStyleBackColor = True
        ' 
        ' PlaybackLayoutPanel
        ' 
        PlaybackLayoutPanel.ColumnCount = 2
        PlaybackLayoutPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        PlaybackLayoutPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        PlaybackLayoutPanel.Controls.Add(RadioCodecCheck1, 0, 3)
        PlaybackLayoutPanel.Controls.Add(RadioCodecCheck2, 1, 3)
        PlaybackLayoutPanel.Controls.Add(Radio2OutputDevice, 1, 2)
        PlaybackLayoutPanel.Controls.Add(Radio1OutputDevice, 0, 2)
        PlaybackLayoutPanel.Controls.Add(PlayBackRadio2Label, 1, 1)
        PlaybackLayoutPanel.Controls.Add(PlayBackRadio1Label, 0, 1)
        PlaybackLayoutPanel.Controls.Add(SoundcardType, 0, 0)
        PlaybackLayoutPanel.Controls.Add(PlaybackTextBox, 0, 4)
        PlaybackLayoutPanel.Dock = DockStyle.Fill
        PlaybackLayoutPanel.Location = New Point(3, 3)
        PlaybackLayoutPanel.Name = "PlaybackLayoutPanel"
        PlaybackLayoutPanel.RowCount = 5
        PlaybackLayoutPanel.RowStyles.Add(New RowStyle())
        PlaybackLayoutPanel.RowStyles.Add(New RowStyle())
        PlaybackLayoutPanel.RowStyles.Add(New RowStyle())
        PlaybackLayoutPanel.RowStyles.Add(New RowStyle())
        PlaybackLayoutPanel.RowStyles.Add(New RowStyle())
        PlaybackLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 20F))
        PlaybackLayoutPanel.Size = New Size(749, 426)
        PlaybackLayoutPanel.TabIndex = 325
        ' 
        ' RadioCodecCheck1
        ' 
        RadioCodecCheck1.BackColor = SystemColors.Control
        RadioCodecCheck1.Cursor = Cursors.Default
        RadioCodecCheck1.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RadioCodecCheck1.ForeColor = SystemColors.ControlText
        RadioCodecCheck1.Location = New Point(8, 77)
        RadioCodecCheck1.Margin = New Padding(8, 3, 3, 3)
        RadioCodecCheck1.Name = "RadioCodecCheck1"
        RadioCodecCheck1.RightToLeft = RightToLeft.No
        RadioCodecCheck1.Size = New Size(318, 22)
        RadioCodecCheck1.TabIndex = 323
        RadioCodecCheck1.Text = "Internal Radio Codec"
        RadioCodecCheck1.UseVisualStyleBackColor = False
        ' 
        ' RadioCodecCheck2
        ' 
        RadioCodecCheck2.BackColor = SystemColors.Control
        RadioCodecCheck2.Cursor = Cursors.Default
        RadioCodecCheck2.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RadioCodecCheck2.ForeColor = SystemColors.ControlText
        RadioCodecCheck2.Location = New Point(377, 77)
        RadioCodecCheck2.Name = "RadioCodecCheck2"
        RadioCodecCheck2.RightToLeft = RightToLeft.No
        RadioCodecCheck2.Size = New Size(324, 22)
        RadioCodecCheck2.TabIndex = 322
        RadioCodecCheck2.Text = "Internal Radio Codec"
        RadioCodecCheck2.UseVisualStyleBackColor = False
        ' 
        ' Radio2OutputDevice
        ' 
        Radio2OutputDevice.BackColor = SystemColors.Window
        Radio2OutputDevice.Cursor = Cursors.Default
        Radio2OutputDevice.DropDownStyle = ComboBoxStyle.DropDownList
        Radio2OutputDevice.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Radio2OutputDevice.ForeColor = SystemColors.WindowText
        Radio2OutputDevice.Location = New Point(377, 49)
        Radio2OutputDevice.MaxDropDownItems = 11
        Radio2OutputDevice.Name = "Radio2OutputDevice"
        Radio2OutputDevice.RightToLeft = RightToLeft.No
        Radio2OutputDevice.Size = New Size(250, 22)
        Radio2OutputDevice.TabIndex = 321
        ' 
        ' Radio1OutputDevice
        ' 
        Radio1OutputDevice.BackColor = SystemColors.Window
        Radio1OutputDevice.Cursor = Cursors.Default
        Radio1OutputDevice.DropDownStyle = ComboBoxStyle.DropDownList
        Radio1OutputDevice.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Radio1OutputDevice.ForeColor = SystemColors.WindowText
        Radio1OutputDevice.Location = New Point(3, 49)
        Radio1OutputDevice.MaxDropDownItems = 11
        Radio1OutputDevice.Name = "Radio1OutputDevice"
        Radio1OutputDevice.RightToLeft = RightToLeft.No
        Radio1OutputDevice.Size = New Size(250, 22)
        Radio1OutputDevice.TabIndex = 319
        ' 
        ' PlayBackRadio2Label
        ' 
        PlayBackRadio2Label.BackColor = SystemColors.Control
        PlayBackRadio2Label.Cursor = Cursors.Default
        PlayBackRadio2Label.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayBackRadio2Label.ForeColor = SystemColors.ControlText
        PlayBackRadio2Label.Location = New Point(377, 28)
        PlayBackRadio2Label.Name = "PlayBackRadio2Label"
        PlayBackRadio2Label.RightToLeft = RightToLeft.No
        PlayBackRadio2Label.Size = New Size(180, 18)
        PlayBackRadio2Label.TabIndex = 320
        PlayBackRadio2Label.Text = "Radio 2"
        ' 
        ' PlayBackRadio1Label
        ' 
        PlayBackRadio1Label.BackColor = SystemColors.Control
        PlayBackRadio1Label.Cursor = Cursors.Default
        PlayBackRadio1Label.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayBackRadio1Label.ForeColor = SystemColors.ControlText
        PlayBackRadio1Label.Location = New Point(8, 28)
        PlayBackRadio1Label.Margin = New Padding(8, 0, 3, 0)
        PlayBackRadio1Label.Name = "PlayBackRadio1Label"
        PlayBackRadio1Label.RightToLeft = RightToLeft.No
        PlayBackRadio1Label.Size = New Size(180, 18)
        PlayBackRadio1Label.TabIndex = 318
        PlayBackRadio1Label.Text = "Radio 1"
        ' 
        ' SoundcardType
        ' 
        SoundcardType.BackColor = SystemColors.Window
        SoundcardType.Cursor = Cursors.Default
        SoundcardType.DropDownStyle = ComboBoxStyle.DropDownList
        SoundcardType.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        SoundcardType.ForeColor = SystemColors.WindowText
        SoundcardType.Items.AddRange(New Object() {"SO1V / SO2V: Single Soundcard", "SO2R: Single Soundcard Mono", "SO2R: Single Soundcard L/R", "SO2R: Two Soundcards Mono"})
        SoundcardType.Location = New Point(3, 3)
        SoundcardType.Name = "SoundcardType"
        SoundcardType.RightToLeft = RightToLeft.No
        SoundcardType.Size = New Size(323, 22)
        SoundcardType.TabIndex = 317
        ' 
        ' PlaybackTextBox
        ' 
        PlaybackTextBox.Location = New Point(3, 105)
        PlaybackTextBox.Multiline = True
        PlaybackTextBox.Name = "PlaybackTextBox"
        PlaybackTextBox.ScrollBars = ScrollBars.Vertical
        PlaybackTextBox.Size = New Size(323, 228)
        PlaybackTextBox.TabIndex = 328
        ' 
        ' RecordSetup
        ' 
        RecordSetup.Controls.Add(MessageRecordLayoutPanel)
        RecordSetup.Location = New Point(4, 22)
        RecordSetup.Name = "RecordSetup"
        RecordSetup.Size = New Size(755, 432)
        RecordSetup.TabIndex = 2
        RecordSetup.Text = "Message Recording"
        RecordSetup.UseVisualStyleBackColor = True
        ' 
        ' MessageRecordLayoutPanel
        ' 
        MessageRecordLayoutPanel.ColumnCount = 2
        MessageRecordLayoutPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        MessageRecordLayoutPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        MessageRecordLayoutPanel.Controls.Add(RecordingTextbox, 0, 5)
        MessageRecordLayoutPanel.Controls.Add(MessageRecordingCombo2, 1, 1)
        MessageRecordLayoutPanel.Controls.Add(Radio2MicMute, 1, 2)
        MessageRecordLayoutPanel.Controls.Add(Radio1MicMute, 0, 2)
        MessageRecordLayoutPanel.Controls.Add(RecordSamplesPerSecond, 0, 4)
        MessageRecordLayoutPanel.Controls.Add(MessageRecordingCombo1, 0, 1)
        MessageRecordLayoutPanel.Controls.Add(RecordingChanLabel, 1, 3)
        MessageRecordLayoutPanel.Controls.Add(RecordingChanComboBox, 1, 4)
        MessageRecordLayoutPanel.Controls.Add(SampleRateLabel, 0, 3)
        MessageRecordLayoutPanel.Controls.Add(RecordRadio1Label, 0, 0)
        MessageRecordLayoutPanel.Controls.Add(RecordRadio2Label, 1, 0)
        MessageRecordLayoutPanel.Dock = DockStyle.Fill
        MessageRecordLayoutPanel.Location = New Point(0, 0)
        MessageRecordLayoutPanel.Name = "MessageRecordLayoutPanel"
        MessageRecordLayoutPanel.RowCount = 6
        MessageRecordLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 28F))
        MessageRecordLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 28F))
        MessageRecordLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 28F))
        MessageRecordLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 28F))
        MessageRecordLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 28F))
        MessageRecordLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 60F))
        MessageRecordLayoutPanel.Size = New Size(755, 432)
        MessageRecordLayoutPanel.TabIndex = 327
        ' 
        ' RecordingTextbox
        ' 
        RecordingTextbox.Location = New Point(3, 143)
        RecordingTextbox.Multiline = True
        RecordingTextbox.Name = "RecordingTextbox"
        RecordingTextbox.ScrollBars = ScrollBars.Vertical
        RecordingTextbox.Size = New Size(325, 190)
        RecordingTextbox.TabIndex = 317
        ' 
        ' MessageRecordingCombo2
        ' 
        MessageRecordingCombo2.BackColor = SystemColors.Window
        MessageRecordingCombo2.Cursor = Cursors.Default
        MessageRecordingCombo2.DropDownStyle = ComboBoxStyle.DropDownList
        MessageRecordingCombo2.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        MessageRecordingCombo2.ForeColor = SystemColors.WindowText
        MessageRecordingCombo2.Location = New Point(380, 31)
        MessageRecordingCombo2.MaxDropDownItems = 11
        MessageRecordingCombo2.Name = "MessageRecordingCombo2"
        MessageRecordingCombo2.RightToLeft = RightToLeft.No
        MessageRecordingCombo2.Size = New Size(290, 22)
        MessageRecordingCombo2.TabIndex = 318
        ' 
        ' Radio2MicMute
        ' 
        Radio2MicMute.AutoSize = True
        Radio2MicMute.Location = New Point(380, 59)
        Radio2MicMute.Name = "Radio2MicMute"
        Radio2MicMute.Size = New Size(151, 17)
        Radio2MicMute.TabIndex = 329
        Radio2MicMute.Text = "Mute Mic During Playback"
        Radio2MicMute.UseVisualStyleBackColor = True
        ' 
        ' Radio1MicMute
        ' 
        Radio1MicMute.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Radio1MicMute.AutoSize = True
        Radio1MicMute.Location = New Point(8, 64)
        Radio1MicMute.Margin = New Padding(8, 3, 3, 3)
        Radio1MicMute.Name = "Radio1MicMute"
        Radio1MicMute.Size = New Size(151, 17)
        Radio1MicMute.TabIndex = 330
        Radio1MicMute.Text = "Mute Mic During Playback"
        Radio1MicMute.UseVisualStyleBackColor = True
        ' 
        ' RecordSamplesPerSecond
        ' 
        RecordSamplesPerSecond.BackColor = SystemColors.Window
        RecordSamplesPerSecond.Cursor = Cursors.Default
        RecordSamplesPerSecond.DropDownStyle = ComboBoxStyle.DropDownList
        RecordSamplesPerSecond.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RecordSamplesPerSecond.ForeColor = SystemColors.WindowText
        RecordSamplesPerSecond.Items.AddRange(New Object() {"6000", "8000", "12000"})
        RecordSamplesPerSecond.Location = New Point(8, 115)
        RecordSamplesPerSecond.Margin = New Padding(8, 3, 3, 3)
        RecordSamplesPerSecond.Name = "RecordSamplesPerSecond"
        RecordSamplesPerSecond.RightToLeft = RightToLeft.No
        RecordSamplesPerSecond.Size = New Size(89, 22)
        RecordSamplesPerSecond.TabIndex = 300
        ' 
        ' MessageRecordingCombo1
        ' 
        MessageRecordingCombo1.BackColor = SystemColors.Window
        MessageRecordingCombo1.Cursor = Cursors.Default
        MessageRecordingCombo1.DropDownStyle = ComboBoxStyle.DropDownList
        MessageRecordingCombo1.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        MessageRecordingCombo1.ForeColor = SystemColors.WindowText
        MessageRecordingCombo1.Location = New Point(3, 31)
        MessageRecordingCombo1.MaxDropDownItems = 11
        MessageRecordingCombo1.Name = "MessageRecordingCombo1"
        MessageRecordingCombo1.RightToLeft = RightToLeft.No
        MessageRecordingCombo1.Size = New Size(290, 22)
        MessageRecordingCombo1.TabIndex = 304
        ' 
        ' RecordingChanLabel
        ' 
        RecordingChanLabel.AutoSize = True
        RecordingChanLabel.BackColor = SystemColors.Control
        RecordingChanLabel.Cursor = Cursors.Default
        RecordingChanLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RecordingChanLabel.ForeColor = SystemColors.ControlText
        RecordingChanLabel.Location = New Point(380, 84)
        RecordingChanLabel.Name = "RecordingChanLabel"
        RecordingChanLabel.RightToLeft = RightToLeft.No
        RecordingChanLabel.Size = New Size(157, 14)
        RecordingChanLabel.TabIndex = 331
        RecordingChanLabel.Text = "Number of Recording Channels"
        RecordingChanLabel.Visible = False
        ' 
        ' RecordingChanComboBox
        ' 
        RecordingChanComboBox.BackColor = SystemColors.Window
        RecordingChanComboBox.Cursor = Cursors.Default
        RecordingChanComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        RecordingChanComboBox.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RecordingChanComboBox.ForeColor = SystemColors.WindowText
        RecordingChanComboBox.Items.AddRange(New Object() {"1", "2"})
        RecordingChanComboBox.Location = New Point(380, 115)
        RecordingChanComboBox.Name = "RecordingChanComboBox"
        RecordingChanComboBox.RightToLeft = RightToLeft.No
        RecordingChanComboBox.Size = New Size(89, 22)
        RecordingChanComboBox.TabIndex = 332
        RecordingChanComboBox.Visible = False
        ' 
        ' SampleRateLabel
        ' 
        SampleRateLabel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        SampleRateLabel.AutoSize = True
        SampleRateLabel.BackColor = SystemColors.Control
        SampleRateLabel.Cursor = Cursors.Default
        SampleRateLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        SampleRateLabel.ForeColor = SystemColors.ControlText
        SampleRateLabel.Location = New Point(10, 98)
        SampleRateLabel.Margin = New Padding(10, 0, 3, 0)
        SampleRateLabel.Name = "SampleRateLabel"
        SampleRateLabel.RightToLeft = RightToLeft.No
        SampleRateLabel.Size = New Size(67, 14)
        SampleRateLabel.TabIndex = 328
        SampleRateLabel.Text = "Sample Rate"
        ' 
        ' RecordRadio1Label
        ' 
        RecordRadio1Label.Anchor = AnchorStyles.Left
        RecordRadio1Label.AutoSize = True
        RecordRadio1Label.BackColor = SystemColors.Control
        RecordRadio1Label.Cursor = Cursors.Default
        RecordRadio1Label.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RecordRadio1Label.ForeColor = SystemColors.ControlText
        RecordRadio1Label.Location = New Point(3, 7)
        RecordRadio1Label.Name = "RecordRadio1Label"
        RecordRadio1Label.RightToLeft = RightToLeft.No
        RecordRadio1Label.Size = New Size(128, 14)
        RecordRadio1Label.TabIndex = 303
        RecordRadio1Label.Text = "Radio1 Recording Device"
        ' 
        ' RecordRadio2Label
        ' 
        RecordRadio2Label.Anchor = AnchorStyles.Left
        RecordRadio2Label.AutoSize = True
        RecordRadio2Label.BackColor = SystemColors.Control
        RecordRadio2Label.Cursor = Cursors.Default
        RecordRadio2Label.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RecordRadio2Label.ForeColor = SystemColors.ControlText
        RecordRadio2Label.Location = New Point(380, 7)
        RecordRadio2Label.Name = "RecordRadio2Label"
        RecordRadio2Label.RightToLeft = RightToLeft.No
        RecordRadio2Label.Size = New Size(128, 14)
        RecordRadio2Label.TabIndex = 328
        RecordRadio2Label.Text = "Radio2 Recording Device"
        ' 
        ' AnnouncementSetup
        ' 
        AnnouncementSetup.Controls.Add(PlayIsSplitCW)
        AnnouncementSetup.Controls.Add(PlayIsSplitEnabled)
        AnnouncementSetup.Controls.Add(IsSplitCWText)
        AnnouncementSetup.Controls.Add(IsSplitAnnounceLabel)
        AnnouncementSetup.Controls.Add(GroupBox1)
        AnnouncementSetup.Controls.Add(PlayMultiMultCW)
        AnnouncementSetup.Controls.Add(PlayMultiMultEnabled)
        AnnouncementSetup.Controls.Add(MultiMultCWText)
        AnnouncementSetup.Controls.Add(MultiMultWavFileLabel)
        AnnouncementSetup.Controls.Add(PlayMultEnabled)
        AnnouncementSetup.Controls.Add(PlayMultCW)
        AnnouncementSetup.Controls.Add(MultCWText)
        AnnouncementSetup.Controls.Add(MultWavFileLabel)
        AnnouncementSetup.Controls.Add(ActionLabel1)
        AnnouncementSetup.Controls.Add(PlayQSOErrorCW)
        AnnouncementSetup.Controls.Add(PlayQSOErrorEnabled)
        AnnouncementSetup.Controls.Add(QSOErrorCWText)
        AnnouncementSetup.Controls.Add(QSOErrorWavFileLabel)
        AnnouncementSetup.Controls.Add(PlayDupeEnabled)
        AnnouncementSetup.Controls.Add(PlayDupeCW)
        AnnouncementSetup.Controls.Add(DupeCWText)
        AnnouncementSetup.Controls.Add(DupeWavFileLabel)
        AnnouncementSetup.Controls.Add(AnnouncementSoundCardLabel)
        AnnouncementSetup.Controls.Add(AnnouncementsOutputDevice)
        AnnouncementSetup.Location = New Point(4, 22)
        AnnouncementSetup.Name = "AnnouncementSetup"
        AnnouncementSetup.Size = New Size(755, 432)
        AnnouncementSetup.TabIndex = 4
        AnnouncementSetup.Text = "CW Monitor/Announcments"
        AnnouncementSetup.UseVisualStyleBackColor = True
        ' 
        ' PlayIsSplitCW
        ' 
        PlayIsSplitCW.AutoSize = True
        PlayIsSplitCW.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayIsSplitCW.Location = New Point(376, 359)
        PlayIsSplitCW.Name = "PlayIsSplitCW"
        PlayIsSplitCW.Size = New Size(126, 24)
        PlayIsSplitCW.TabIndex = 24
        PlayIsSplitCW.Text = "Play Radio Split String"
        PlayIsSplitCW.TextAlign = ContentAlignment.MiddleLeft
        ToolTip1.SetToolTip(PlayIsSplitCW, "Click to play radio split string")
        PlayIsSplitCW.UseVisualStyleBackColor = True
        ' 
        ' PlayIsSplitEnabled
        ' 
        PlayIsSplitEnabled.AutoSize = True
        PlayIsSplitEnabled.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayIsSplitEnabled.Location = New Point(236, 357)
        PlayIsSplitEnabled.Name = "PlayIsSplitEnabled"
        PlayIsSplitEnabled.Size = New Size(70, 24)
        PlayIsSplitEnabled.TabIndex = 23
        PlayIsSplitEnabled.Text = "Disabled"
        ToolTip1.SetToolTip(PlayIsSplitEnabled, "Radio split announcement enable/disable button")
        PlayIsSplitEnabled.UseMnemonic = False
        PlayIsSplitEnabled.UseVisualStyleBackColor = True
        ' 
        ' IsSplitCWText
        ' 
        IsSplitCWText.BackColor = SystemColors.Window
        IsSplitCWText.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IsSplitCWText.ForeColor = SystemColors.WindowText
        IsSplitCWText.Location = New Point(8, 359)
        IsSplitCWText.Name = "IsSplitCWText"
        IsSplitCWText.ShortcutsEnabled = False
        IsSplitCWText.Size = New Size(162, 20)
        IsSplitCWText.TabIndex = 22
        ToolTip1.SetToolTip(IsSplitCWText, "Enter the radio split announce CW string")
        ' 
        ' IsSplitAnnounceLabel
        ' 
        IsSplitAnnounceLabel.AutoSize = True
        IsSplitAnnounceLabel.BackColor = SystemColors.Control
        IsSplitAnnounceLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IsSplitAnnounceLabel.ForeColor = SystemColors.ControlText
        IsSplitAnnounceLabel.Location = New Point(5, 336)
        IsSplitAnnounceLabel.Margin = New Padding(3)
        IsSplitAnnounceLabel.Name = "IsSplitAnnounceLabel"
        IsSplitAnnounceLabel.Size = New Size(152, 14)
        IsSplitAnnounceLabel.TabIndex = 21
        IsSplitAnnounceLabel.Text = "CW Radio Split Announcement"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Label2)
        GroupBox1.Controls.Add(CWFreqTextBox)
        GroupBox1.Controls.Add(EchoCWCB)
        GroupBox1.Location = New Point(375, 22)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(275, 67)
        GroupBox1.TabIndex = 20
        GroupBox1.TabStop = False
        GroupBox1.Text = "CW via sound card settings"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(138, 27)
        Label2.Name = "Label2"
        Label2.Size = New Size(31, 13)
        Label2.TabIndex = 2
        Label2.Text = "Freq:"
        ' 
        ' CWFreqTextBox
        ' 
        CWFreqTextBox.HideSelection = False
        CWFreqTextBox.Location = New Point(194, 23)
        CWFreqTextBox.Name = "CWFreqTextBox"
        CWFreqTextBox.Size = New Size(58, 20)
        CWFreqTextBox.TabIndex = 1
        CWFreqTextBox.Text = "550"
        CWFreqTextBox.TextAlign = HorizontalAlignment.Right
        ToolTip1.SetToolTip(CWFreqTextBox, "Enter CW pitch frequency in Hz")
        ' 
        ' EchoCWCB
        ' 
        EchoCWCB.AutoSize = True
        EchoCWCB.Location = New Point(19, 27)
        EchoCWCB.Name = "EchoCWCB"
        EchoCWCB.Size = New Size(72, 17)
        EchoCWCB.TabIndex = 0
        EchoCWCB.Text = "Echo CW"
        ToolTip1.SetToolTip(EchoCWCB, "Enable/disable CW monitor")
        EchoCWCB.UseVisualStyleBackColor = True
        ' 
        ' PlayMultiMultCW
        ' 
        PlayMultiMultCW.AutoSize = True
        PlayMultiMultCW.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayMultiMultCW.Location = New Point(379, 299)
        PlayMultiMultCW.Name = "PlayMultiMultCW"
        PlayMultiMultCW.Size = New Size(126, 24)
        PlayMultiMultCW.TabIndex = 19
        PlayMultiMultCW.Text = "Play Multi-Mult String"
        PlayMultiMultCW.TextAlign = ContentAlignment.MiddleLeft
        ToolTip1.SetToolTip(PlayMultiMultCW, "Click to play multi mult string")
        PlayMultiMultCW.UseVisualStyleBackColor = True
        ' 
        ' PlayMultiMultEnabled
        ' 
        PlayMultiMultEnabled.AutoSize = True
        PlayMultiMultEnabled.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayMultiMultEnabled.Location = New Point(236, 297)
        PlayMultiMultEnabled.Name = "PlayMultiMultEnabled"
        PlayMultiMultEnabled.Size = New Size(70, 24)
        PlayMultiMultEnabled.TabIndex = 18
        PlayMultiMultEnabled.Text = "Disabled"
        ToolTip1.SetToolTip(PlayMultiMultEnabled, "Multi mult announcement enable/disable button")
        PlayMultiMultEnabled.UseMnemonic = False
        PlayMultiMultEnabled.UseVisualStyleBackColor = True
        ' 
        ' MultiMultCWText
        ' 
        MultiMultCWText.BackColor = SystemColors.Window
        MultiMultCWText.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        MultiMultCWText.ForeColor = SystemColors.WindowText
        MultiMultCWText.Location = New Point(11, 299)
        MultiMultCWText.Name = "MultiMultCWText"
        MultiMultCWText.ShortcutsEnabled = False
        MultiMultCWText.Size = New Size(159, 20)
        MultiMultCWText.TabIndex = 17
        ToolTip1.SetToolTip(MultiMultCWText, "Enter the multi mult announce CW string")
        ' 
        ' MultiMultWavFileLabel
        ' 
        MultiMultWavFileLabel.AutoSize = True
        MultiMultWavFileLabel.BackColor = SystemColors.Control
        MultiMultWavFileLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        MultiMultWavFileLabel.ForeColor = SystemColors.ControlText
        MultiMultWavFileLabel.Location = New Point(8, 277)
        MultiMultWavFileLabel.Margin = New Padding(3)
        MultiMultWavFileLabel.Name = "MultiMultWavFileLabel"
        MultiMultWavFileLabel.Size = New Size(146, 14)
        MultiMultWavFileLabel.TabIndex = 16
        MultiMultWavFileLabel.Text = "CW Multi-Mult Announcement"
        ' 
        ' PlayMultEnabled
        ' 
        PlayMultEnabled.AutoSize = True
        PlayMultEnabled.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayMultEnabled.Location = New Point(236, 239)
        PlayMultEnabled.Name = "PlayMultEnabled"
        PlayMultEnabled.Size = New Size(70, 24)
        PlayMultEnabled.TabIndex = 15
        PlayMultEnabled.Text = "Disabled"
        ToolTip1.SetToolTip(PlayMultEnabled, "Single mult announcement enable/disable button")
        PlayMultEnabled.UseMnemonic = False
        PlayMultEnabled.UseVisualStyleBackColor = True
        ' 
        ' PlayMultCW
        ' 
        PlayMultCW.AutoSize = True
        PlayMultCW.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayMultCW.Location = New Point(379, 236)
        PlayMultCW.Name = "PlayMultCW"
        PlayMultCW.Size = New Size(126, 24)
        PlayMultCW.TabIndex = 14
        PlayMultCW.Text = "Play Single-Mult String"
        PlayMultCW.TextAlign = ContentAlignment.MiddleLeft
        ToolTip1.SetToolTip(PlayMultCW, "Click to play single mult string")
        PlayMultCW.UseVisualStyleBackColor = True
        ' 
        ' MultCWText
        ' 
        MultCWText.BackColor = SystemColors.Window
        MultCWText.Cursor = Cursors.Default
        MultCWText.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        MultCWText.ForeColor = SystemColors.WindowText
        MultCWText.Location = New Point(11, 239)
        MultCWText.Name = "MultCWText"
        MultCWText.ShortcutsEnabled = False
        MultCWText.Size = New Size(159, 20)
        MultCWText.TabIndex = 13
        ToolTip1.SetToolTip(MultCWText, "Enter the single multiplier announce CW string")
        ' 
        ' MultWavFileLabel
        ' 
        MultWavFileLabel.AutoSize = True
        MultWavFileLabel.BackColor = SystemColors.Control
        MultWavFileLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        MultWavFileLabel.ForeColor = SystemColors.ControlText
        MultWavFileLabel.Location = New Point(8, 217)
        MultWavFileLabel.Margin = New Padding(3)
        MultWavFileLabel.Name = "MultWavFileLabel"
        MultWavFileLabel.Size = New Size(154, 14)
        MultWavFileLabel.TabIndex = 12
        MultWavFileLabel.Text = "CW Single-Mult Announcement"
        ' 
        ' ActionLabel1
        ' 
        ActionLabel1.AutoSize = True
        ActionLabel1.BackColor = SystemColors.Control
        ActionLabel1.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ActionLabel1.ForeColor = SystemColors.ControlText
        ActionLabel1.Location = New Point(246, 100)
        ActionLabel1.Margin = New Padding(3)
        ActionLabel1.Name = "ActionLabel1"
        ActionLabel1.Size = New Size(51, 14)
        ActionLabel1.TabIndex = 10
        ActionLabel1.Text = "Currently"
        ' 
        ' PlayQSOErrorCW
        ' 
        PlayQSOErrorCW.AutoSize = True
        PlayQSOErrorCW.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayQSOErrorCW.Location = New Point(379, 180)
        PlayQSOErrorCW.Name = "PlayQSOErrorCW"
        PlayQSOErrorCW.Size = New Size(126, 24)
        PlayQSOErrorCW.TabIndex = 9
        PlayQSOErrorCW.Text = "Play QSO Error String"
        PlayQSOErrorCW.TextAlign = ContentAlignment.MiddleLeft
        ToolTip1.SetToolTip(PlayQSOErrorCW, "Click to play QSO error string")
        PlayQSOErrorCW.UseVisualStyleBackColor = True
        ' 
        ' PlayQSOErrorEnabled
        ' 
        PlayQSOErrorEnabled.AutoSize = True
        PlayQSOErrorEnabled.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayQSOErrorEnabled.Location = New Point(236, 178)
        PlayQSOErrorEnabled.Name = "PlayQSOErrorEnabled"
        PlayQSOErrorEnabled.Size = New Size(70, 24)
        PlayQSOErrorEnabled.TabIndex = 8
        PlayQSOErrorEnabled.Text = "Disabled"
        ToolTip1.SetToolTip(PlayQSOErrorEnabled, "QSO error announcement enable/disable button")
        PlayQSOErrorEnabled.UseMnemonic = False
        PlayQSOErrorEnabled.UseVisualStyleBackColor = True
        ' 
        ' QSOErrorCWText
        ' 
        QSOErrorCWText.BackColor = SystemColors.Window
        QSOErrorCWText.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        QSOErrorCWText.ForeColor = SystemColors.WindowText
        QSOErrorCWText.Location = New Point(11, 180)
        QSOErrorCWText.Name = "QSOErrorCWText"
        QSOErrorCWText.ShortcutsEnabled = False
        QSOErrorCWText.Size = New Size(159, 20)
        QSOErrorCWText.TabIndex = 7
        ToolTip1.SetToolTip(QSOErrorCWText, "Enter the QSO error announce CW string")
        ' 
        ' QSOErrorWavFileLabel
        ' 
        QSOErrorWavFileLabel.AutoSize = True
        QSOErrorWavFileLabel.BackColor = SystemColors.Control
        QSOErrorWavFileLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        QSOErrorWavFileLabel.ForeColor = SystemColors.ControlText
        QSOErrorWavFileLabel.Location = New Point(8, 158)
        QSOErrorWavFileLabel.Margin = New Padding(3)
        QSOErrorWavFileLabel.Name = "QSOErrorWavFileLabel"
        QSOErrorWavFileLabel.Size = New Size(152, 14)
        QSOErrorWavFileLabel.TabIndex = 6
        QSOErrorWavFileLabel.Text = "CW QSO Error Announcement"
        ' 
        ' PlayDupeEnabled
        ' 
        PlayDupeEnabled.AutoSize = True
        PlayDupeEnabled.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayDupeEnabled.Location = New Point(236, 123)
        PlayDupeEnabled.Name = "PlayDupeEnabled"
        PlayDupeEnabled.Size = New Size(70, 26)
        PlayDupeEnabled.TabIndex = 5
        PlayDupeEnabled.Text = "Disabled"
        ToolTip1.SetToolTip(PlayDupeEnabled, "Dupe announcement enable/disable button")
        PlayDupeEnabled.UseMnemonic = False
        PlayDupeEnabled.UseVisualStyleBackColor = True
        ' 
        ' PlayDupeCW
        ' 
        PlayDupeCW.AutoSize = True
        PlayDupeCW.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        PlayDupeCW.Location = New Point(379, 120)
        PlayDupeCW.Name = "PlayDupeCW"
        PlayDupeCW.Size = New Size(126, 24)
        PlayDupeCW.TabIndex = 4
        PlayDupeCW.Text = "Play Dupe String"
        PlayDupeCW.TextAlign = ContentAlignment.MiddleLeft
        ToolTip1.SetToolTip(PlayDupeCW, "Click to play dupe string")
        PlayDupeCW.UseVisualStyleBackColor = True
        ' 
        ' DupeCWText
        ' 
        DupeCWText.BackColor = SystemColors.Window
        DupeCWText.Cursor = Cursors.Default
        DupeCWText.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DupeCWText.ForeColor = SystemColors.WindowText
        DupeCWText.Location = New Point(11, 123)
        DupeCWText.Name = "DupeCWText"
        DupeCWText.ShortcutsEnabled = False
        DupeCWText.Size = New Size(159, 20)
        DupeCWText.TabIndex = 3
        ToolTip1.SetToolTip(DupeCWText, "Enter the dupe announce CW string")
        ' 
        ' DupeWavFileLabel
        ' 
        DupeWavFileLabel.AutoSize = True
        DupeWavFileLabel.BackColor = SystemColors.Control
        DupeWavFileLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DupeWavFileLabel.ForeColor = SystemColors.ControlText
        DupeWavFileLabel.Location = New Point(8, 100)
        DupeWavFileLabel.Margin = New Padding(3)
        DupeWavFileLabel.Name = "DupeWavFileLabel"
        DupeWavFileLabel.Size = New Size(127, 14)
        DupeWavFileLabel.TabIndex = 2
        DupeWavFileLabel.Text = "CW Dupe Announcement"
        ' 
        ' AnnouncementSoundCardLabel
        ' 
        AnnouncementSoundCardLabel.AutoSize = True
        AnnouncementSoundCardLabel.BackColor = SystemColors.Control
        AnnouncementSoundCardLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        AnnouncementSoundCardLabel.ForeColor = SystemColors.ControlText
        AnnouncementSoundCardLabel.Location = New Point(8, 21)
        AnnouncementSoundCardLabel.Margin = New Padding(3)
        AnnouncementSoundCardLabel.Name = "AnnouncementSoundCardLabel"
        AnnouncementSoundCardLabel.Size = New Size(204, 14)
        AnnouncementSoundCardLabel.TabIndex = 1
        AnnouncementSoundCardLabel.Text = "CW Monitor/Announcements Sound Card"
        ' 
        ' AnnouncementsOutputDevice
        ' 
        AnnouncementsOutputDevice.BackColor = SystemColors.Window
        AnnouncementsOutputDevice.Cursor = Cursors.Default
        AnnouncementsOutputDevice.DropDownStyle = ComboBoxStyle.DropDownList
        AnnouncementsOutputDevice.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        AnnouncementsOutputDevice.ForeColor = SystemColors.WindowText
        AnnouncementsOutputDevice.Location = New Point(11, 43)
        AnnouncementsOutputDevice.MaxDropDownItems = 11
        AnnouncementsOutputDevice.Name = "AnnouncementsOutputDevice"
        AnnouncementsOutputDevice.RightToLeft = RightToLeft.No
        AnnouncementsOutputDevice.Size = New Size(300, 22)
        AnnouncementsOutputDevice.TabIndex = 0
        ToolTip1.SetToolTip(AnnouncementsOutputDevice, "Select sound card used for CW monitor and announcements below")
        ' 
        ' PiperSetup
        ' 
        PiperSetup.Controls.Add(Label3)
        PiperSetup.Controls.Add(EditPhonetics)
        PiperSetup.Controls.Add(EditLetters)
        PiperSetup.Controls.Add(EditAltPhonetics)
        PiperSetup.Controls.Add(DownloadButton)
        PiperSetup.Controls.Add(PiperLabel1)
        PiperSetup.Controls.Add(PiperComboBox)
        PiperSetup.Location = New Point(4, 22)
        PiperSetup.Name = "PiperSetup"
        PiperSetup.Size = New Size(755, 432)
        PiperSetup.TabIndex = 5
        PiperSetup.Text = "Text to Speech"
        PiperSetup.UseVisualStyleBackColor = True
        ' 
        ' EditPhonetics
        ' 
        EditPhonetics.AutoSize = True
        EditPhonetics.Location = New Point(415, 39)
        EditPhonetics.Name = "EditPhonetics"
        EditPhonetics.Size = New Size(173, 23)
        EditPhonetics.TabIndex = 5
        EditPhonetics.Text = "Edit Std Phonetics"
        EditPhonetics.UseVisualStyleBackColor = True
        ' 
        ' EditLetters
        ' 
        EditLetters.AutoSize = True
        EditLetters.Location = New Point(415, 149)
        EditLetters.Name = "EditLetters"
        EditLetters.Size = New Size(173, 23)
        EditLetters.TabIndex = 4
        EditLetters.Text = "{SpaceCall} Pronunciations"
        EditLetters.UseVisualStyleBackColor = True
        ' 
        ' EditAltPhonetics
        ' 
        EditAltPhonetics.AutoSize = True
        EditAltPhonetics.Location = New Point(415, 94)
        EditAltPhonetics.Name = "EditAltPhonetics"
        EditAltPhonetics.Size = New Size(173, 23)
        EditAltPhonetics.TabIndex = 3
        EditAltPhonetics.Text = "Edit Alt Phonetics"
        EditAltPhonetics.UseVisualStyleBackColor = True
        ' 
        ' DownloadButton
        ' 
        DownloadButton.AutoSize = True
        DownloadButton.Location = New Point(61, 44)
        DownloadButton.Name = "DownloadButton"
        DownloadButton.Size = New Size(173, 23)
        DownloadButton.TabIndex = 2
        DownloadButton.Text = "Download Model Files"
        DownloadButton.UseVisualStyleBackColor = True
        ' 
        ' PiperLabel1
        ' 
        PiperLabel1.AutoSize = True
        PiperLabel1.Location = New Point(58, 123)
        PiperLabel1.Name = "PiperLabel1"
        PiperLabel1.Size = New Size(108, 13)
        PiperLabel1.TabIndex = 1
        PiperLabel1.Text = "Piper Model Filename"
        ' 
        ' PiperComboBox
        ' 
        PiperComboBox.FormattingEnabled = True
        PiperComboBox.Location = New Point(61, 149)
        PiperComboBox.Name = "PiperComboBox"
        PiperComboBox.Size = New Size(332, 21)
        PiperComboBox.TabIndex = 0
        ' 
        ' QSORecording
        ' 
        QSORecording.Controls.Add(QSORecordingPortCombo)
        QSORecording.Controls.Add(QSORecordingCombo)
        QSORecording.Controls.Add(_Label1_18)
        QSORecording.Controls.Add(_Label1_17)
        QSORecording.Location = New Point(4, 22)
        QSORecording.Name = "QSORecording"
        QSORecording.Padding = New Padding(3)
        QSORecording.Size = New Size(755, 432)
        QSORecording.TabIndex = 3
        QSORecording.Text = "QSO Recording"
        QSORecording.UseVisualStyleBackColor = True
        ' 
        ' QSORecordingPortCombo
        ' 
        QSORecordingPortCombo.BackColor = SystemColors.Window
        QSORecordingPortCombo.Cursor = Cursors.Default
        QSORecordingPortCombo.DropDownStyle = ComboBoxStyle.DropDownList
        QSORecordingPortCombo.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        QSORecordingPortCombo.ForeColor = SystemColors.WindowText
        QSORecordingPortCombo.Location = New Point(168, 39)
        QSORecordingPortCombo.Name = "QSORecordingPortCombo"
        QSORecordingPortCombo.RightToLeft = RightToLeft.No
        QSORecordingPortCombo.Size = New Size(145, 22)
        QSORecordingPortCombo.TabIndex = 314
        ' 
        ' QSORecordingCombo
        ' 
        QSORecordingCombo.BackColor = SystemColors.Window
        QSORecordingCombo.Cursor = Cursors.Default
        QSORecordingCombo.DropDownStyle = ComboBoxStyle.DropDownList
        QSORecordingCombo.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        QSORecordingCombo.ForeColor = SystemColors.WindowText
        QSORecordingCombo.Location = New Point(168, 15)
        QSORecordingCombo.Name = "QSORecordingCombo"
        QSORecordingCombo.RightToLeft = RightToLeft.No
        QSORecordingCombo.Size = New Size(145, 22)
        QSORecordingCombo.TabIndex = 313
        ' 
        ' _Label1_18
        ' 
        _Label1_18.BackColor = SystemColors.Control
        _Label1_18.Cursor = Cursors.Default
        _Label1_18.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        _Label1_18.ForeColor = SystemColors.ControlText
        _Label1_18.Location = New Point(24, 39)
        _Label1_18.Name = "_Label1_18"
        _Label1_18.RightToLeft = RightToLeft.No
        _Label1_18.Size = New Size(177, 17)
        _Label1_18.TabIndex = 312
        _Label1_18.Text = "Select QSO Recording Port"
        ' 
        ' _Label1_17
        ' 
        _Label1_17.BackColor = SystemColors.Control
        _Label1_17.Cursor = Cursors.Default
        _Label1_17.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        _Label1_17.ForeColor = SystemColors.ControlText
        _Label1_17.Location = New Point(8, 15)
        _Label1_17.Name = "_Label1_17"
        _Label1_17.RightToLeft = RightToLeft.No
        _Label1_17.Size = New Size(145, 17)
        _Label1_17.TabIndex = 311
        _Label1_17.Text = "Select QSO Recording Device"
        ' 
        ' VuMeterTimer
        ' 
        VuMeterTimer.Enabled = True
        ' 
        ' ToolTip1
        ' 
        ToolTip1.IsBalloon = True
        ToolTip1.ShowAlways = True
        ' 
        ' Label3
        ' 
        Label3.Location = New Point(415, 210)
        Label3.Name = "Label3"
        Label3.Size = New Size(289, 182)
        Label3.TabIndex = 6
        Label3.Text = resources.GetString("Label3.Text")
        ' 
        ' Audio
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(763, 458)
        Controls.Add(AudioTabControl)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "Audio"
        Text = "Audio Setup & Monitor"
        AudioTabControl.ResumeLayout(False)
        Monitor.ResumeLayout(False)
        MonitorTableLayoutPanel.ResumeLayout(False)
        MonitorTableLayoutPanel.PerformLayout()
        CType(RecordVolumeControl, ComponentModel.ISupportInitialize).EndInit()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        CType(LeftVolumeControl, ComponentModel.ISupportInitialize).EndInit()
        CType(RightVolumeControl, ComponentModel.ISupportInitialize).EndInit()
        PlaybackSetup.ResumeLayout(False)
        PlaybackLayoutPanel.ResumeLayout(False)
        PlaybackLayoutPanel.PerformLayout()
        RecordSetup.ResumeLayout(False)
        MessageRecordLayoutPanel.ResumeLayout(False)
        MessageRecordLayoutPanel.PerformLayout()
        AnnouncementSetup.ResumeLayout(False)
        AnnouncementSetup.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        PiperSetup.ResumeLayout(False)
        PiperSetup.PerformLayout()
        QSORecording.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
End Class
End Namespace
