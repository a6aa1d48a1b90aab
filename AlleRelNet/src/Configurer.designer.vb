Namespace AlleRel.Net
Partial Class Configurer
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configurer))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpBtn = New System.Windows.Forms.Button()
        Me.RadioModeCombo2 = New System.Windows.Forms.ComboBox()
        Me.RadioModeCombo1 = New System.Windows.Forms.ComboBox()
        Me.RadioModeCombo3 = New System.Windows.Forms.ComboBox()
        Me.RadioModeCombo4 = New System.Windows.Forms.ComboBox()
        Me.WinkeyKeyingMode = New System.Windows.Forms.ComboBox()
        Me.Winkey2PinPot = New System.Windows.Forms.CheckBox()
        Me.WinkeyAutospace = New System.Windows.Forms.CheckBox()
        Me.WinkeyToneFrequency = New System.Windows.Forms.ComboBox()
        Me.HangTime = New System.Windows.Forms.ComboBox()
        Me.ReversePaddles = New System.Windows.Forms.CheckBox()
        Me.WinkeyPin5Function = New System.Windows.Forms.ComboBox()
        Me.WinkeyPaddleOnlySidetone = New System.Windows.Forms.CheckBox()
        Me.WinkeyUse2ndOutput = New System.Windows.Forms.CheckBox()
        Me.WinkeySidetone = New System.Windows.Forms.CheckBox()
        Me.SSBTuningToleranceText = New System.Windows.Forms.TextBox()
        Me.CWTuningToleranceText = New System.Windows.Forms.TextBox()
        Me.RTTYTuningToleranceText = New System.Windows.Forms.TextBox()
        Me.DefaultNrSpotsText = New System.Windows.Forms.TextBox()
        Me.CWWeightText = New System.Windows.Forms.TextBox()
        Me.AutoCompletionMode = New System.Windows.Forms.CheckBox()
        Me.SSBUpDownIncrementText = New System.Windows.Forms.TextBox()
        Me.PgUpPgDnIncrementText = New System.Windows.Forms.TextBox()
        Me.CWUpDownIncrementText = New System.Windows.Forms.TextBox()
        Me.RevCWModeRadio1 = New System.Windows.Forms.CheckBox()
        Me.MuteMic = New System.Windows.Forms.CheckBox()
        Me.CwSpeedKeyIncrement = New System.Windows.Forms.TextBox()
        Me.CwSpeedKeyIncrement2 = New System.Windows.Forms.TextBox()
        Me.ClearPopulatedExch = New System.Windows.Forms.CheckBox()
        Me.RevCWModeRadio2 = New System.Windows.Forms.CheckBox()
        Me.LettersFilePathText = New System.Windows.Forms.TextBox()
        Me.Frame26 = New System.Windows.Forms.GroupBox()
        Me.cmbMMVARI2FSKPortType = New System.Windows.Forms.ComboBox()
        Me.MMVARI2Mode0 = New System.Windows.Forms.RadioButton()
        Me.MMVARI2Mode1 = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MMVARI1SetupFrame = New System.Windows.Forms.GroupBox()
        Me.cmbMMVARI1FSKPortType = New System.Windows.Forms.ComboBox()
        Me.MMVARI1Mode1 = New System.Windows.Forms.RadioButton()
        Me.MMVARI1Mode0 = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblMMVARIMode = New System.Windows.Forms.Label()
        Me.FraFldigiSetup1 = New System.Windows.Forms.GroupBox()
        Me.cbFldigiPath2 = New System.Windows.Forms.Button()
        Me.txtFldigiPath1 = New System.Windows.Forms.TextBox()
        Me.lblFldigiPath1 = New System.Windows.Forms.Label()
        Me.FraFldigiSetup0 = New System.Windows.Forms.GroupBox()
        Me.txtFldigiPath0 = New System.Windows.Forms.TextBox()
        Me.cbFldigiPath1 = New System.Windows.Forms.Button()
        Me.lblFldigiPath0 = New System.Windows.Forms.Label()
        Me.Mmtty1PathFrame1 = New System.Windows.Forms.GroupBox()
        Me.cbMMTTY1Path1 = New System.Windows.Forms.Button()
        Me.txtMmtty1Path1 = New System.Windows.Forms.TextBox()
        Me.MMTTY2Mode0 = New System.Windows.Forms.RadioButton()
        Me.MMTTY2Mode1 = New System.Windows.Forms.RadioButton()
        Me.lblMMTTYPath1 = New System.Windows.Forms.Label()
        Me.lblMMTTYMode1 = New System.Windows.Forms.Label()
        Me.Mmtty1PathFrame0 = New System.Windows.Forms.GroupBox()
        Me.txtMmtty1Path0 = New System.Windows.Forms.TextBox()
        Me.cbMMTTY1Path0 = New System.Windows.Forms.Button()
        Me.MMTTY1Mode0 = New System.Windows.Forms.RadioButton()
        Me.MMTTY1Mode1 = New System.Windows.Forms.RadioButton()
        Me.lblMMTTYPath0 = New System.Windows.Forms.Label()
        Me.lblMMTTYMode0 = New System.Windows.Forms.Label()
        Me.NextCallKeyBox = New System.Windows.Forms.ComboBox()
        Me.CutNumbers = New System.Windows.Forms.CheckBox()
        Me.TULogKeycodeText = New System.Windows.Forms.TextBox()
        Me.InsKeycodeText = New System.Windows.Forms.TextBox()
        Me.SendPartialCalls = New System.Windows.Forms.CheckBox()
        Me.ContestSpacing = New System.Windows.Forms.CheckBox()
        Me.WorkDupes = New System.Windows.Forms.CheckBox()
        Me.FillExchange = New System.Windows.Forms.CheckBox()
        Me.StopSendingCQ = New System.Windows.Forms.CheckBox()
        Me.SendLeadingZeros = New System.Windows.Forms.CheckBox()
        Me.EndofQSOKeyBox = New System.Windows.Forms.ComboBox()
        Me.AgainKeyBox = New System.Windows.Forms.ComboBox()
        Me.QSOB4KeyBox = New System.Windows.Forms.ComboBox()
        Me.MyCallKeyBox = New System.Windows.Forms.ComboBox()
        Me.CQKeyBox = New System.Windows.Forms.ComboBox()
        Me.HisCallKeyBox = New System.Windows.Forms.ComboBox()
        Me.ExchangeKeyBox = New System.Windows.Forms.ComboBox()
        Me.SendCorrectedCallCheckBox = New System.Windows.Forms.CheckBox()
        Me._so2r_0 = New System.Windows.Forms.RadioButton()
        Me._so2r_1 = New System.Windows.Forms.RadioButton()
        Me._so2r_2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ScoreSumTotalsOnly = New System.Windows.Forms.CheckBox()
        Me.IsStartReportingApp = New System.Windows.Forms.CheckBox()
        Me.PerOperatorFKeyMessages = New System.Windows.Forms.CheckBox()
        Me.Ahk_file = New System.Windows.Forms.TextBox()
        Me.BroadcastAllQSOsCheckBox = New System.Windows.Forms.CheckBox()
        Me.BroadcastRadioCheckBox = New System.Windows.Forms.CheckBox()
        Me.BroadcastContactCheckBox = New System.Windows.Forms.CheckBox()
        Me.BroadcastAppInfoCheckBox = New System.Windows.Forms.CheckBox()
        Me.Rtty2TuType = New System.Windows.Forms.ComboBox()
        Me.Rtty1TuType = New System.Windows.Forms.ComboBox()
        Me.Rtty2FlowCtrl = New System.Windows.Forms.ComboBox()
        Me.Rtty2BaudRate = New System.Windows.Forms.ComboBox()
        Me.Rtty2Parity = New System.Windows.Forms.ComboBox()
        Me.Rtty2StopBits = New System.Windows.Forms.ComboBox()
        Me.Rtty2DataBits = New System.Windows.Forms.ComboBox()
        Me.Rtty1FlowCtrl = New System.Windows.Forms.ComboBox()
        Me.Rtty1DataBits = New System.Windows.Forms.ComboBox()
        Me.Rtty1StopBits = New System.Windows.Forms.ComboBox()
        Me.Rtty1Parity = New System.Windows.Forms.ComboBox()
        Me.Rtty1BaudRate = New System.Windows.Forms.ComboBox()
        Me.PaintFakeCaretMode = New System.Windows.Forms.CheckBox()
        Me.BroadcastExternalLookupCheckBox = New System.Windows.Forms.CheckBox()
        Me.EnableWinkeyRTTY1 = New System.Windows.Forms.CheckBox()
        Me.EnableWinkeyRTTY2 = New System.Windows.Forms.CheckBox()
        Me.WSJTJTDXCommandLineParams2 = New System.Windows.Forms.TextBox()
        Me.WSJTJTDXCommandLineParams1 = New System.Windows.Forms.TextBox()
        Me.txtWSJTJTDXPath1 = New System.Windows.Forms.TextBox()
        Me.cbEWFreqTuningIndicator = New System.Windows.Forms.CheckBox()
        Me.StartStopAHK = New System.Windows.Forms.CheckBox()
        Me.RealTimeScoringCheckBox = New System.Windows.Forms.CheckBox()
        Me.cbo_Languages = New System.Windows.Forms.ComboBox()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnu_SO2R = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SO2RManualManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Dash21 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_SO2RLeftManualRightAuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SO2RLeftAutoRightManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Dash22 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_SO2RLeftAuto1RightAuto2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SO2RLeftAuto2RightAuto1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me._SSTab1_TabPage7 = New System.Windows.Forms.TabPage()
        Me.FixedDirectionalAutoSelect = New System.Windows.Forms.CheckBox()
        Me.AntennaDataGridView = New System.Windows.Forms.DataGridView()
        Me.StartRotorProgram = New System.Windows.Forms.CheckBox()
        Me.DisplayMyRotors = New System.Windows.Forms.CheckBox()
        Me.DisplayNetworkRotors = New System.Windows.Forms.CheckBox()
        Me._SSTab1_TabPage6 = New System.Windows.Forms.TabPage()
        Me.IsGivePreferenceToPacketSpotModeCheckbox = New System.Windows.Forms.CheckBox()
        Me.Frame14 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.LogModeCombo = New System.Windows.Forms.ComboBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me._Label1_11 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me._SSTab1_TabPage5 = New System.Windows.Forms.TabPage()
        Me.GBWinkeyRTTY = New System.Windows.Forms.GroupBox()
        Me.Winkeylbl2 = New System.Windows.Forms.Label()
        Me.WinkeyRttyKeyPort2 = New System.Windows.Forms.ComboBox()
        Me.Winkeylbl1 = New System.Windows.Forms.Label()
        Me.WinkeyRttyKeyPort1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.IndependentPot = New System.Windows.Forms.RadioButton()
        Me.UseSpeedPot = New System.Windows.Forms.RadioButton()
        Me.IgnoreSpeedPot = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Frame32 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Frame8 = New System.Windows.Forms.GroupBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.WinkeyKeyComp = New System.Windows.Forms.TextBox()
        Me.WinkeyCharExtensionText = New System.Windows.Forms.TextBox()
        Me.WinkeyTailTimeText = New System.Windows.Forms.TextBox()
        Me.WinkeyLeadTimeText = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
        Me.DisableStereoKey = New System.Windows.Forms.CheckBox()
        Me.OverwriteSN = New System.Windows.Forms.CheckBox()
        Me.MorseRunnerMode = New System.Windows.Forms.CheckBox()
        Me.chkEmailCabrilloFile = New System.Windows.Forms.CheckBox()
        Me.CheckForUpdates = New System.Windows.Forms.CheckBox()
        Me.Frame27 = New System.Windows.Forms.GroupBox()
        Me.Frame25 = New System.Windows.Forms.GroupBox()
        Me.Frame22 = New System.Windows.Forms.GroupBox()
        Me.Frame21 = New System.Windows.Forms.GroupBox()
        Me.Frame18 = New System.Windows.Forms.GroupBox()
        Me.Frame13 = New System.Windows.Forms.GroupBox()
        Me.Frame12 = New System.Windows.Forms.GroupBox()
        Me.Frame11 = New System.Windows.Forms.GroupBox()
        Me.Frame10 = New System.Windows.Forms.GroupBox()
        Me.Frame9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me.Frame16 = New System.Windows.Forms.GroupBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Frame15 = New System.Windows.Forms.GroupBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.lblNoteAny = New System.Windows.Forms.Label()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Frame96 = New System.Windows.Forms.GroupBox()
        Me.Frame98 = New System.Windows.Forms.GroupBox()
        Me.Frame17 = New System.Windows.Forms.GroupBox()
        Me.frame99 = New System.Windows.Forms.GroupBox()
        Me.Frame19 = New System.Windows.Forms.GroupBox()
        Me.Frame20 = New System.Windows.Forms.GroupBox()
        Me.Frame97 = New System.Windows.Forms.GroupBox()
        Me.CallExchSeparatorText = New System.Windows.Forms.TextBox()
        Me.Frame24 = New System.Windows.Forms.GroupBox()
        Me.CutNumberStyle = New System.Windows.Forms.ComboBox()
        Me.Frame31 = New System.Windows.Forms.GroupBox()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.TCPAddrLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DetailsLabel = New System.Windows.Forms.Label()
        Me.CWOtherLabel = New System.Windows.Forms.Label()
        Me.DigitalLabel = New System.Windows.Forms.Label()
        Me.RadioLabel = New System.Windows.Forms.Label()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._Label1_10 = New System.Windows.Forms.Label()
        Me._Label1_9 = New System.Windows.Forms.Label()
        Me._Label1_8 = New System.Windows.Forms.Label()
        Me.WarningMessage = New System.Windows.Forms.Label()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblScoreReportingNotes = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ScoreInterval = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.ScorePassword = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ScoreUsername = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ScoreReportingServer = New System.Windows.Forms.ComboBox()
        Me.BroadcastDataTab = New System.Windows.Forms.TabPage()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.ExternalLookupError = New System.Windows.Forms.Label()
        Me.BroadcastExternalLookupTextBox = New System.Windows.Forms.TextBox()
        Me.ScoreError = New System.Windows.Forms.Label()
        Me.BroadcastScoreTextbox = New System.Windows.Forms.TextBox()
        Me.BroadcastScoreCheckBox = New System.Windows.Forms.CheckBox()
        Me.RotorLabel = New System.Windows.Forms.Label()
        Me.RotorError = New System.Windows.Forms.Label()
        Me.SpotsError = New System.Windows.Forms.Label()
        Me.BroadcastRotorTextbox = New System.Windows.Forms.TextBox()
        Me.BroadcastSpotsTextbox = New System.Windows.Forms.TextBox()
        Me.BroadcastSpotsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ContactError = New System.Windows.Forms.Label()
        Me.RadioError = New System.Windows.Forms.Label()
        Me.DestinationError = New System.Windows.Forms.Label()
        Me.BroadcastContactTextbox = New System.Windows.Forms.TextBox()
        Me.BroadcastRadioTextbox = New System.Windows.Forms.TextBox()
        Me.ApplicationInfoTextbox = New System.Windows.Forms.TextBox()
        Me.WSJTJTDXSetup = New System.Windows.Forms.TabPage()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.chkWSJTAutoLodBL2 = New System.Windows.Forms.CheckBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.chkWSJTAutoLodBL1 = New System.Windows.Forms.CheckBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.fraWSJTJTDXPath1 = New System.Windows.Forms.GroupBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cbWSJTJTDXPath2 = New System.Windows.Forms.Button()
        Me.lblWSJTJTDXPath2 = New System.Windows.Forms.Label()
        Me.txtWSJTJTDXPath2 = New System.Windows.Forms.TextBox()
        Me.cbWSJTJTDXPath1 = New System.Windows.Forms.Button()
        Me.lblWSJTJTDXPath1 = New System.Windows.Forms.Label()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.EnableExternalLoggingTCP2 = New System.Windows.Forms.CheckBox()
        Me.ExternalLoggingTCPPort2 = New System.Windows.Forms.TextBox()
        Me.ExternalLoggingTCPIP2 = New System.Windows.Forms.TextBox()
        Me.ExternalTCPSetup = New System.Windows.Forms.GroupBox()
        Me.EnableExternalLoggingTCP1 = New System.Windows.Forms.CheckBox()
        Me.ExternalLoggingTCPPort1 = New System.Windows.Forms.TextBox()
        Me.ExternalLoggingTCPIP1 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.EnableWSJTJTDXUDP2 = New System.Windows.Forms.CheckBox()
        Me.WSJTJTDXUDPPort2 = New System.Windows.Forms.TextBox()
        Me.WSJTJTDXUDPIP2 = New System.Windows.Forms.TextBox()
        Me.JTAlertUDPSetup = New System.Windows.Forms.GroupBox()
        Me.EnableWSJTJTDXUDP1 = New System.Windows.Forms.CheckBox()
        Me.WSJTJTDXUDPPort1 = New System.Windows.Forms.TextBox()
        Me.WSJTJTDXUDPIP1 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Frame26.SuspendLayout()
        Me.MMVARI1SetupFrame.SuspendLayout()
        Me.FraFldigiSetup1.SuspendLayout()
        Me.FraFldigiSetup0.SuspendLayout()
        Me.Mmtty1PathFrame1.SuspendLayout()
        Me.Mmtty1PathFrame0.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me._SSTab1_TabPage7.SuspendLayout()
        CType(Me.AntennaDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage6.SuspendLayout()
        Me.Frame14.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me._SSTab1_TabPage5.SuspendLayout()
        Me.GBWinkeyRTTY.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Frame32.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me._SSTab1_TabPage4.SuspendLayout()
        Me.Frame27.SuspendLayout()
        Me.Frame25.SuspendLayout()
        Me.Frame22.SuspendLayout()
        Me.Frame21.SuspendLayout()
        Me.Frame18.SuspendLayout()
        Me.Frame13.SuspendLayout()
        Me.Frame12.SuspendLayout()
        Me.Frame11.SuspendLayout()
        Me.Frame10.SuspendLayout()
        Me.Frame9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me._SSTab1_TabPage3.SuspendLayout()
        Me.Frame16.SuspendLayout()
        Me.Frame15.SuspendLayout()
        Me._SSTab1_TabPage2.SuspendLayout()
        Me.Frame96.SuspendLayout()
        Me.Frame98.SuspendLayout()
        Me.Frame17.SuspendLayout()
        Me.frame99.SuspendLayout()
        Me.Frame19.SuspendLayout()
        Me.Frame20.SuspendLayout()
        Me.Frame97.SuspendLayout()
        Me.Frame24.SuspendLayout()
        Me.Frame31.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SSTab1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.ScoreInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.BroadcastDataTab.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.WSJTJTDXSetup.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.fraWSJTJTDXPath1.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.ExternalTCPSetup.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.JTAlertUDPSetup.SuspendLayout()
        Me.SuspendLayout()
        '
        'HelpBtn
        '
        Me.HelpBtn.AutoSize = True
        Me.HelpBtn.BackColor = System.Drawing.SystemColors.Control
        Me.HelpBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.HelpBtn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpBtn.Location = New System.Drawing.Point(428, 520)
        Me.HelpBtn.Name = "HelpBtn"
        Me.HelpBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpBtn.Size = New System.Drawing.Size(73, 28)
        Me.HelpBtn.TabIndex = 2
        Me.HelpBtn.Text = "&Help"
        Me.ToolTip1.SetToolTip(Me.HelpBtn, "Display help for the configurer.")
        Me.HelpBtn.UseVisualStyleBackColor = False
        '
        'RadioModeCombo2
        '
        Me.RadioModeCombo2.AccessibleName = "Radio 1 PSK Mode"
        Me.RadioModeCombo2.BackColor = System.Drawing.SystemColors.Window
        Me.RadioModeCombo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioModeCombo2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioModeCombo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadioModeCombo2.Items.AddRange(New Object() {"No Change", "LSB", "USB", "RTTY", "RTTY-R", "PSK", "PSK-R", "AFSK", "AFSK-R"})
        Me.RadioModeCombo2.Location = New System.Drawing.Point(72, 72)
        Me.RadioModeCombo2.Name = "RadioModeCombo2"
        Me.RadioModeCombo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioModeCombo2.Size = New System.Drawing.Size(79, 22)
        Me.RadioModeCombo2.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.RadioModeCombo2, "Select the mode for the radio when PSK is used.")
        '
        'RadioModeCombo1
        '
        Me.RadioModeCombo1.AccessibleName = "Radio 1 RTTY Mode"
        Me.RadioModeCombo1.BackColor = System.Drawing.SystemColors.Window
        Me.RadioModeCombo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioModeCombo1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioModeCombo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadioModeCombo1.Items.AddRange(New Object() {"No Change", "LSB", "USB", "RTTY", "RTTY-R", "PSK", "PSK-R", "AFSK", "AFSK-R"})
        Me.RadioModeCombo1.Location = New System.Drawing.Point(72, 40)
        Me.RadioModeCombo1.Name = "RadioModeCombo1"
        Me.RadioModeCombo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioModeCombo1.Size = New System.Drawing.Size(79, 22)
        Me.RadioModeCombo1.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.RadioModeCombo1, "Select the mode for the radio when RTTY is used.")
        '
        'RadioModeCombo3
        '
        Me.RadioModeCombo3.AccessibleName = "Radio 2 RTTY Mode"
        Me.RadioModeCombo3.BackColor = System.Drawing.SystemColors.Window
        Me.RadioModeCombo3.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioModeCombo3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioModeCombo3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadioModeCombo3.Items.AddRange(New Object() {"No Change", "LSB", "USB", "RTTY", "RTTY-R", "PSK", "PSK-R", "AFSK", "AFSK-R"})
        Me.RadioModeCombo3.Location = New System.Drawing.Point(168, 40)
        Me.RadioModeCombo3.Name = "RadioModeCombo3"
        Me.RadioModeCombo3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioModeCombo3.Size = New System.Drawing.Size(79, 22)
        Me.RadioModeCombo3.TabIndex = 5
        Me.RadioModeCombo3.Text = "RadioModeCombo3"
        Me.ToolTip1.SetToolTip(Me.RadioModeCombo3, "Select the mode for the radio when RTTY is used.")
        '
        'RadioModeCombo4
        '
        Me.RadioModeCombo4.AccessibleName = "Radio 2 PSK Mode"
        Me.RadioModeCombo4.BackColor = System.Drawing.SystemColors.Window
        Me.RadioModeCombo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioModeCombo4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioModeCombo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadioModeCombo4.Items.AddRange(New Object() {"No Change", "LSB", "USB", "RTTY", "RTTY-R", "PSK", "PSK-R", "AFSK", "AFSK-R"})
        Me.RadioModeCombo4.Location = New System.Drawing.Point(168, 72)
        Me.RadioModeCombo4.Name = "RadioModeCombo4"
        Me.RadioModeCombo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioModeCombo4.Size = New System.Drawing.Size(79, 22)
        Me.RadioModeCombo4.TabIndex = 6
        Me.RadioModeCombo4.Text = "RadioModeCombo4"
        Me.ToolTip1.SetToolTip(Me.RadioModeCombo4, "Select the mode for the radio when PSK is used.")
        '
        'WinkeyKeyingMode
        '
        Me.WinkeyKeyingMode.AccessibleName = "Keying Mode"
        Me.WinkeyKeyingMode.BackColor = System.Drawing.SystemColors.Window
        Me.WinkeyKeyingMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.WinkeyKeyingMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WinkeyKeyingMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyKeyingMode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WinkeyKeyingMode.Items.AddRange(New Object() {"Iambic A", "Iambic B", "Utimatic", "Semi-Automatic"})
        Me.WinkeyKeyingMode.Location = New System.Drawing.Point(8, 64)
        Me.WinkeyKeyingMode.Name = "WinkeyKeyingMode"
        Me.WinkeyKeyingMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyKeyingMode.Size = New System.Drawing.Size(81, 22)
        Me.WinkeyKeyingMode.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.WinkeyKeyingMode, "Choose the keying mode for the keyer.")
        '
        'Winkey2PinPot
        '
        Me.Winkey2PinPot.BackColor = System.Drawing.SystemColors.Control
        Me.Winkey2PinPot.Cursor = System.Windows.Forms.Cursors.Default
        Me.Winkey2PinPot.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Winkey2PinPot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Winkey2PinPot.Location = New System.Drawing.Point(8, 96)
        Me.Winkey2PinPot.Name = "Winkey2PinPot"
        Me.Winkey2PinPot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Winkey2PinPot.Size = New System.Drawing.Size(182, 25)
        Me.Winkey2PinPot.TabIndex = 3
        Me.Winkey2PinPot.Text = "Pot is wired with two leads"
        Me.ToolTip1.SetToolTip(Me.Winkey2PinPot, "Check this if you have a version 1 pcb board (rare).")
        Me.Winkey2PinPot.UseVisualStyleBackColor = False
        '
        'WinkeyAutospace
        '
        Me.WinkeyAutospace.BackColor = System.Drawing.SystemColors.Control
        Me.WinkeyAutospace.Cursor = System.Windows.Forms.Cursors.Default
        Me.WinkeyAutospace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyAutospace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WinkeyAutospace.Location = New System.Drawing.Point(192, 64)
        Me.WinkeyAutospace.Name = "WinkeyAutospace"
        Me.WinkeyAutospace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyAutospace.Size = New System.Drawing.Size(153, 25)
        Me.WinkeyAutospace.TabIndex = 2
        Me.WinkeyAutospace.Text = "Autospace"
        Me.ToolTip1.SetToolTip(Me.WinkeyAutospace, "Force full spaces between words.")
        Me.WinkeyAutospace.UseVisualStyleBackColor = False
        '
        'WinkeyToneFrequency
        '
        Me.WinkeyToneFrequency.AccessibleName = "Sidetone Frequency"
        Me.WinkeyToneFrequency.BackColor = System.Drawing.SystemColors.Window
        Me.WinkeyToneFrequency.Cursor = System.Windows.Forms.Cursors.Default
        Me.WinkeyToneFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WinkeyToneFrequency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyToneFrequency.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WinkeyToneFrequency.Items.AddRange(New Object() {"3759", "1879", "1252", "940", "752", "625", "535", "469", "417", "375"})
        Me.WinkeyToneFrequency.Location = New System.Drawing.Point(8, 160)
        Me.WinkeyToneFrequency.Name = "WinkeyToneFrequency"
        Me.WinkeyToneFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyToneFrequency.Size = New System.Drawing.Size(81, 22)
        Me.WinkeyToneFrequency.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.WinkeyToneFrequency, "Frequency of sidetone.")
        '
        'HangTime
        '
        Me.HangTime.AccessibleName = "Hang Time"
        Me.HangTime.BackColor = System.Drawing.SystemColors.Window
        Me.HangTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.HangTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HangTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HangTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.HangTime.Items.AddRange(New Object() {"1.00", "1.33", "1.66", "2.00"})
        Me.HangTime.Location = New System.Drawing.Point(9, 424)
        Me.HangTime.Name = "HangTime"
        Me.HangTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HangTime.Size = New System.Drawing.Size(81, 22)
        Me.HangTime.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.HangTime, "Set Winkey Hang Time")
        '
        'ReversePaddles
        '
        Me.ReversePaddles.BackColor = System.Drawing.SystemColors.Control
        Me.ReversePaddles.Cursor = System.Windows.Forms.Cursors.Default
        Me.ReversePaddles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReversePaddles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ReversePaddles.Location = New System.Drawing.Point(8, 188)
        Me.ReversePaddles.Name = "ReversePaddles"
        Me.ReversePaddles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ReversePaddles.Size = New System.Drawing.Size(161, 25)
        Me.ReversePaddles.TabIndex = 9
        Me.ReversePaddles.Text = "Reverse Paddles"
        Me.ToolTip1.SetToolTip(Me.ReversePaddles, "Check for left-handed keying.")
        Me.ReversePaddles.UseVisualStyleBackColor = False
        '
        'WinkeyPin5Function
        '
        Me.WinkeyPin5Function.AccessibleName = "Pin 5 Function"
        Me.WinkeyPin5Function.BackColor = System.Drawing.SystemColors.Window
        Me.WinkeyPin5Function.Cursor = System.Windows.Forms.Cursors.Default
        Me.WinkeyPin5Function.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WinkeyPin5Function.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyPin5Function.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WinkeyPin5Function.Items.AddRange(New Object() {"PTT", "Sidetone", "2nd CW", "None"})
        Me.WinkeyPin5Function.Location = New System.Drawing.Point(4, 14)
        Me.WinkeyPin5Function.Name = "WinkeyPin5Function"
        Me.WinkeyPin5Function.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyPin5Function.Size = New System.Drawing.Size(81, 22)
        Me.WinkeyPin5Function.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.WinkeyPin5Function, "For two radio contesting, you probably want to choose 2nd CW")
        '
        'WinkeyPaddleOnlySidetone
        '
        Me.WinkeyPaddleOnlySidetone.BackColor = System.Drawing.SystemColors.Control
        Me.WinkeyPaddleOnlySidetone.Cursor = System.Windows.Forms.Cursors.Default
        Me.WinkeyPaddleOnlySidetone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyPaddleOnlySidetone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WinkeyPaddleOnlySidetone.Location = New System.Drawing.Point(8, 42)
        Me.WinkeyPaddleOnlySidetone.Name = "WinkeyPaddleOnlySidetone"
        Me.WinkeyPaddleOnlySidetone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyPaddleOnlySidetone.Size = New System.Drawing.Size(141, 25)
        Me.WinkeyPaddleOnlySidetone.TabIndex = 2
        Me.WinkeyPaddleOnlySidetone.Text = "Paddle only sidetone"
        Me.ToolTip1.SetToolTip(Me.WinkeyPaddleOnlySidetone, "If checked, Winkey doesn't emit sidetone when computer is sending.")
        Me.WinkeyPaddleOnlySidetone.UseVisualStyleBackColor = False
        '
        'WinkeyUse2ndOutput
        '
        Me.WinkeyUse2ndOutput.BackColor = System.Drawing.SystemColors.Control
        Me.WinkeyUse2ndOutput.Cursor = System.Windows.Forms.Cursors.Default
        Me.WinkeyUse2ndOutput.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyUse2ndOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WinkeyUse2ndOutput.Location = New System.Drawing.Point(80, 16)
        Me.WinkeyUse2ndOutput.Name = "WinkeyUse2ndOutput"
        Me.WinkeyUse2ndOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyUse2ndOutput.Size = New System.Drawing.Size(113, 25)
        Me.WinkeyUse2ndOutput.TabIndex = 1
        Me.WinkeyUse2ndOutput.Text = "Use 2nd Output"
        Me.ToolTip1.SetToolTip(Me.WinkeyUse2ndOutput, "Determines if 2nd output is used.")
        Me.WinkeyUse2ndOutput.UseVisualStyleBackColor = False
        '
        'WinkeySidetone
        '
        Me.WinkeySidetone.BackColor = System.Drawing.SystemColors.Control
        Me.WinkeySidetone.Cursor = System.Windows.Forms.Cursors.Default
        Me.WinkeySidetone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeySidetone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WinkeySidetone.Location = New System.Drawing.Point(8, 16)
        Me.WinkeySidetone.Name = "WinkeySidetone"
        Me.WinkeySidetone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeySidetone.Size = New System.Drawing.Size(73, 25)
        Me.WinkeySidetone.TabIndex = 0
        Me.WinkeySidetone.Text = "Sidetone"
        Me.ToolTip1.SetToolTip(Me.WinkeySidetone, "Sets whether sidetone is heard.")
        Me.WinkeySidetone.UseVisualStyleBackColor = False
        '
        'SSBTuningToleranceText
        '
        Me.SSBTuningToleranceText.AcceptsReturn = True
        Me.SSBTuningToleranceText.BackColor = System.Drawing.SystemColors.Window
        Me.SSBTuningToleranceText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SSBTuningToleranceText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSBTuningToleranceText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SSBTuningToleranceText.Location = New System.Drawing.Point(8, 16)
        Me.SSBTuningToleranceText.MaxLength = 0
        Me.SSBTuningToleranceText.Name = "SSBTuningToleranceText"
        Me.SSBTuningToleranceText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SSBTuningToleranceText.Size = New System.Drawing.Size(139, 20)
        Me.SSBTuningToleranceText.TabIndex = 0
        Me.SSBTuningToleranceText.Text = "SSBTuningTolerance"
        Me.ToolTip1.SetToolTip(Me.SSBTuningToleranceText, "Determines how close you must be to a spot before it shows in callsign textbox fr" &
        "ame.")
        '
        'CWTuningToleranceText
        '
        Me.CWTuningToleranceText.AcceptsReturn = True
        Me.CWTuningToleranceText.BackColor = System.Drawing.SystemColors.Window
        Me.CWTuningToleranceText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CWTuningToleranceText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CWTuningToleranceText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CWTuningToleranceText.Location = New System.Drawing.Point(8, 16)
        Me.CWTuningToleranceText.MaxLength = 0
        Me.CWTuningToleranceText.Name = "CWTuningToleranceText"
        Me.CWTuningToleranceText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CWTuningToleranceText.Size = New System.Drawing.Size(139, 20)
        Me.CWTuningToleranceText.TabIndex = 0
        Me.CWTuningToleranceText.Text = "CWTuningTolerance"
        Me.ToolTip1.SetToolTip(Me.CWTuningToleranceText, "Determines how close you must be to a spot before it shows in callsign textbox fr" &
        "ame.")
        '
        'RTTYTuningToleranceText
        '
        Me.RTTYTuningToleranceText.AcceptsReturn = True
        Me.RTTYTuningToleranceText.BackColor = System.Drawing.SystemColors.Window
        Me.RTTYTuningToleranceText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RTTYTuningToleranceText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTTYTuningToleranceText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RTTYTuningToleranceText.Location = New System.Drawing.Point(8, 16)
        Me.RTTYTuningToleranceText.MaxLength = 0
        Me.RTTYTuningToleranceText.Name = "RTTYTuningToleranceText"
        Me.RTTYTuningToleranceText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RTTYTuningToleranceText.Size = New System.Drawing.Size(139, 20)
        Me.RTTYTuningToleranceText.TabIndex = 0
        Me.RTTYTuningToleranceText.Text = "RTTYTuningTolerance"
        Me.ToolTip1.SetToolTip(Me.RTTYTuningToleranceText, "Determines how close you must be to a spot before it shows in callsign textbox fr" &
        "ame.")
        '
        'DefaultNrSpotsText
        '
        Me.DefaultNrSpotsText.AcceptsReturn = True
        Me.DefaultNrSpotsText.BackColor = System.Drawing.SystemColors.Window
        Me.DefaultNrSpotsText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DefaultNrSpotsText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultNrSpotsText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DefaultNrSpotsText.Location = New System.Drawing.Point(8, 16)
        Me.DefaultNrSpotsText.MaxLength = 0
        Me.DefaultNrSpotsText.Name = "DefaultNrSpotsText"
        Me.DefaultNrSpotsText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DefaultNrSpotsText.Size = New System.Drawing.Size(132, 20)
        Me.DefaultNrSpotsText.TabIndex = 0
        Me.DefaultNrSpotsText.Text = "DefaultNrSpots"
        Me.ToolTip1.SetToolTip(Me.DefaultNrSpotsText, "Number of spots to show when sh/dx clicked on bandmap.  Does not affect packet/tel" &
        "net window sh/dx.  That is set from config menu on entry window.")
        '
        'CWWeightText
        '
        Me.CWWeightText.AcceptsReturn = True
        Me.CWWeightText.BackColor = System.Drawing.SystemColors.Window
        Me.CWWeightText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CWWeightText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CWWeightText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CWWeightText.Location = New System.Drawing.Point(8, 16)
        Me.CWWeightText.MaxLength = 0
        Me.CWWeightText.Name = "CWWeightText"
        Me.CWWeightText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CWWeightText.Size = New System.Drawing.Size(132, 20)
        Me.CWWeightText.TabIndex = 0
        Me.CWWeightText.Text = "CWWeight"
        Me.ToolTip1.SetToolTip(Me.CWWeightText, "Set the CW weight.  Usually best to leave at 50.")
        '
        'AutoCompletionMode
        '
        Me.AutoCompletionMode.BackColor = System.Drawing.SystemColors.Control
        Me.AutoCompletionMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.AutoCompletionMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoCompletionMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AutoCompletionMode.Location = New System.Drawing.Point(176, 422)
        Me.AutoCompletionMode.Name = "AutoCompletionMode"
        Me.AutoCompletionMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AutoCompletionMode.Size = New System.Drawing.Size(145, 25)
        Me.AutoCompletionMode.TabIndex = 18
        Me.AutoCompletionMode.Text = "Auto-Completion Mode unused"
        Me.ToolTip1.SetToolTip(Me.AutoCompletionMode, "Determines if callsigns are automatically expanded to the right into a previously" &
        " logged call if that is the only possible " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "match.  Like Inte" &
        "rnet Explorer does with URL's.")
        Me.AutoCompletionMode.UseVisualStyleBackColor = False
        Me.AutoCompletionMode.Visible = False
        '
        'SSBUpDownIncrementText
        '
        Me.SSBUpDownIncrementText.AcceptsReturn = True
        Me.SSBUpDownIncrementText.BackColor = System.Drawing.SystemColors.Window
        Me.SSBUpDownIncrementText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SSBUpDownIncrementText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSBUpDownIncrementText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SSBUpDownIncrementText.Location = New System.Drawing.Point(8, 16)
        Me.SSBUpDownIncrementText.MaxLength = 0
        Me.SSBUpDownIncrementText.Name = "SSBUpDownIncrementText"
        Me.SSBUpDownIncrementText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SSBUpDownIncrementText.Size = New System.Drawing.Size(146, 20)
        Me.SSBUpDownIncrementText.TabIndex = 0
        Me.SSBUpDownIncrementText.Text = "SSB Up/Down Tuning Incr"
        Me.ToolTip1.SetToolTip(Me.SSBUpDownIncrementText, "SSSB tuning increment per Up/Dn action")
        '
        'PgUpPgDnIncrementText
        '
        Me.PgUpPgDnIncrementText.AcceptsReturn = True
        Me.PgUpPgDnIncrementText.BackColor = System.Drawing.SystemColors.Window
        Me.PgUpPgDnIncrementText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PgUpPgDnIncrementText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PgUpPgDnIncrementText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PgUpPgDnIncrementText.Location = New System.Drawing.Point(8, 16)
        Me.PgUpPgDnIncrementText.MaxLength = 0
        Me.PgUpPgDnIncrementText.Name = "PgUpPgDnIncrementText"
        Me.PgUpPgDnIncrementText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PgUpPgDnIncrementText.Size = New System.Drawing.Size(146, 20)
        Me.PgUpPgDnIncrementText.TabIndex = 0
        Me.PgUpPgDnIncrementText.Text = "PgUp/PgDn Tuning Incr"
        Me.ToolTip1.SetToolTip(Me.PgUpPgDnIncrementText, "Sets increment for the {PGUP}{PGDN}{FREQUP}{FREQDN} macros ")
        '
        'CWUpDownIncrementText
        '
        Me.CWUpDownIncrementText.AcceptsReturn = True
        Me.CWUpDownIncrementText.BackColor = System.Drawing.SystemColors.Window
        Me.CWUpDownIncrementText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CWUpDownIncrementText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CWUpDownIncrementText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CWUpDownIncrementText.Location = New System.Drawing.Point(8, 16)
        Me.CWUpDownIncrementText.MaxLength = 0
        Me.CWUpDownIncrementText.Name = "CWUpDownIncrementText"
        Me.CWUpDownIncrementText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CWUpDownIncrementText.Size = New System.Drawing.Size(146, 20)
        Me.CWUpDownIncrementText.TabIndex = 0
        Me.CWUpDownIncrementText.Text = "CW Up/Down Tuning Incr"
        Me.ToolTip1.SetToolTip(Me.CWUpDownIncrementText, "CW tuning increment per Up/Dn Arrow action ")
        '
        'RevCWModeRadio1
        '
        Me.RevCWModeRadio1.BackColor = System.Drawing.SystemColors.Control
        Me.RevCWModeRadio1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RevCWModeRadio1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RevCWModeRadio1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RevCWModeRadio1.Location = New System.Drawing.Point(336, 352)
        Me.RevCWModeRadio1.Name = "RevCWModeRadio1"
        Me.RevCWModeRadio1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RevCWModeRadio1.Size = New System.Drawing.Size(161, 25)
        Me.RevCWModeRadio1.TabIndex = 19
        Me.RevCWModeRadio1.Text = "Use Reverse CW Radio 1"
        Me.ToolTip1.SetToolTip(Me.RevCWModeRadio1, "Tells radio to use Reverse CW mode, where supported")
        Me.RevCWModeRadio1.UseVisualStyleBackColor = False
        '
        'MuteMic
        '
        Me.MuteMic.BackColor = System.Drawing.SystemColors.Control
        Me.MuteMic.Cursor = System.Windows.Forms.Cursors.Default
        Me.MuteMic.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MuteMic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MuteMic.Location = New System.Drawing.Point(336, 263)
        Me.MuteMic.Name = "MuteMic"
        Me.MuteMic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MuteMic.Size = New System.Drawing.Size(297, 25)
        Me.MuteMic.TabIndex = 13
        Me.MuteMic.Text = "Mute mic on supported radios"
        Me.ToolTip1.SetToolTip(Me.MuteMic, "A few radios such as Ten-Tec Orion support this command")
        Me.MuteMic.UseVisualStyleBackColor = False
        '
        'CwSpeedKeyIncrement
        '
        Me.CwSpeedKeyIncrement.AcceptsReturn = True
        Me.CwSpeedKeyIncrement.BackColor = System.Drawing.SystemColors.Window
        Me.CwSpeedKeyIncrement.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CwSpeedKeyIncrement.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CwSpeedKeyIncrement.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CwSpeedKeyIncrement.Location = New System.Drawing.Point(8, 16)
        Me.CwSpeedKeyIncrement.MaxLength = 0
        Me.CwSpeedKeyIncrement.Name = "CwSpeedKeyIncrement"
        Me.CwSpeedKeyIncrement.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CwSpeedKeyIncrement.Size = New System.Drawing.Size(132, 20)
        Me.CwSpeedKeyIncrement.TabIndex = 0
        Me.CwSpeedKeyIncrement.Text = "CW Speed Increment"
        Me.ToolTip1.SetToolTip(Me.CwSpeedKeyIncrement, "Sets step size for the PgUp/Dn CW speed keys")
        '
        'CwSpeedKeyIncrement2
        '
        Me.CwSpeedKeyIncrement2.AcceptsReturn = True
        Me.CwSpeedKeyIncrement2.BackColor = System.Drawing.SystemColors.Window
        Me.CwSpeedKeyIncrement2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CwSpeedKeyIncrement2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CwSpeedKeyIncrement2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CwSpeedKeyIncrement2.Location = New System.Drawing.Point(8, 16)
        Me.CwSpeedKeyIncrement2.MaxLength = 0
        Me.CwSpeedKeyIncrement2.Name = "CwSpeedKeyIncrement2"
        Me.CwSpeedKeyIncrement2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CwSpeedKeyIncrement2.Size = New System.Drawing.Size(132, 20)
        Me.CwSpeedKeyIncrement2.TabIndex = 0
        Me.CwSpeedKeyIncrement2.Text = "Alt CW Speed Incr."
        Me.ToolTip1.SetToolTip(Me.CwSpeedKeyIncrement2, "Sets step size for the PgUp/Dn CW speed keys when Shift+PgUp/Dn is pressed")
        '
        'ClearPopulatedExch
        '
        Me.ClearPopulatedExch.BackColor = System.Drawing.SystemColors.Control
        Me.ClearPopulatedExch.Cursor = System.Windows.Forms.Cursors.Default
        Me.ClearPopulatedExch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClearPopulatedExch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ClearPopulatedExch.Location = New System.Drawing.Point(16, 263)
        Me.ClearPopulatedExch.Name = "ClearPopulatedExch"
        Me.ClearPopulatedExch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ClearPopulatedExch.Size = New System.Drawing.Size(314, 25)
        Me.ClearPopulatedExch.TabIndex = 12
        Me.ClearPopulatedExch.Text = "Clear automatically populated exchange on callsign change"
        Me.ToolTip1.SetToolTip(Me.ClearPopulatedExch, "Populated exchange is from call history or previous logged contact.")
        Me.ClearPopulatedExch.UseVisualStyleBackColor = False
        '
        'RevCWModeRadio2
        '
        Me.RevCWModeRadio2.BackColor = System.Drawing.SystemColors.Control
        Me.RevCWModeRadio2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RevCWModeRadio2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RevCWModeRadio2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RevCWModeRadio2.Location = New System.Drawing.Point(336, 373)
        Me.RevCWModeRadio2.Name = "RevCWModeRadio2"
        Me.RevCWModeRadio2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RevCWModeRadio2.Size = New System.Drawing.Size(161, 25)
        Me.RevCWModeRadio2.TabIndex = 20
        Me.RevCWModeRadio2.Text = "Use Reverse CW Radio 2"
        Me.ToolTip1.SetToolTip(Me.RevCWModeRadio2, "Tells radio to use Reverse CW mode, where supported")
        Me.RevCWModeRadio2.UseVisualStyleBackColor = False
        '
        'LettersFilePathText
        '
        Me.LettersFilePathText.AcceptsReturn = True
        Me.LettersFilePathText.BackColor = System.Drawing.SystemColors.Window
        Me.LettersFilePathText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LettersFilePathText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LettersFilePathText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LettersFilePathText.Location = New System.Drawing.Point(8, 16)
        Me.LettersFilePathText.MaxLength = 0
        Me.LettersFilePathText.Name = "LettersFilePathText"
        Me.LettersFilePathText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LettersFilePathText.Size = New System.Drawing.Size(291, 20)
        Me.LettersFilePathText.TabIndex = 0
        Me.LettersFilePathText.Text = "LettersFile Path"
        Me.ToolTip1.SetToolTip(Me.LettersFilePathText, "Location of DVK letter & number wav files")
        '
        'Frame26
        '
        Me.Frame26.BackColor = System.Drawing.SystemColors.Control
        Me.Frame26.Controls.Add(Me.cmbMMVARI2FSKPortType)
        Me.Frame26.Controls.Add(Me.MMVARI2Mode0)
        Me.Frame26.Controls.Add(Me.MMVARI2Mode1)
        Me.Frame26.Controls.Add(Me.Label14)
        Me.Frame26.Controls.Add(Me.Label4)
        Me.Frame26.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame26.Location = New System.Drawing.Point(218, 331)
        Me.Frame26.Name = "Frame26"
        Me.Frame26.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame26.Size = New System.Drawing.Size(213, 57)
        Me.Frame26.TabIndex = 270
        Me.Frame26.TabStop = False
        Me.Frame26.Text = "DI-2 MMVARI Setup"
        Me.ToolTip1.SetToolTip(Me.Frame26, "This section is for configuring MMVARI's RTTY Mode Keying Type. All Other modes " &
        "will use AFSK Keying.")
        '
        'cmbMMVARI2FSKPortType
        '
        Me.cmbMMVARI2FSKPortType.AccessibleName = "DI-2 FSK Port"
        Me.cmbMMVARI2FSKPortType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMMVARI2FSKPortType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMMVARI2FSKPortType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMMVARI2FSKPortType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMMVARI2FSKPortType.Items.AddRange(New Object() {"FSK8250", "EXTFSK", "EXTFSK64", "TinyFSK"})
        Me.cmbMMVARI2FSKPortType.Location = New System.Drawing.Point(123, 30)
        Me.cmbMMVARI2FSKPortType.Name = "cmbMMVARI2FSKPortType"
        Me.cmbMMVARI2FSKPortType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMMVARI2FSKPortType.Size = New System.Drawing.Size(68, 22)
        Me.cmbMMVARI2FSKPortType.TabIndex = 274
        Me.cmbMMVARI2FSKPortType.Text = "Select"
        Me.ToolTip1.SetToolTip(Me.cmbMMVARI2FSKPortType, resources.GetString("cmbMMVARI2FSKPortType.ToolTip"))
        '
        'MMVARI2Mode0
        '
        Me.MMVARI2Mode0.AccessibleName = "DI-1 AFSK"
        Me.MMVARI2Mode0.BackColor = System.Drawing.SystemColors.Control
        Me.MMVARI2Mode0.Cursor = System.Windows.Forms.Cursors.Default
        Me.MMVARI2Mode0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMVARI2Mode0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMVARI2Mode0.Location = New System.Drawing.Point(8, 32)
        Me.MMVARI2Mode0.Name = "MMVARI2Mode0"
        Me.MMVARI2Mode0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMVARI2Mode0.Size = New System.Drawing.Size(54, 17)
        Me.MMVARI2Mode0.TabIndex = 273
        Me.MMVARI2Mode0.TabStop = True
        Me.MMVARI2Mode0.Tag = "0"
        Me.MMVARI2Mode0.Text = "AFSK"
        Me.MMVARI2Mode0.UseVisualStyleBackColor = False
        '
        'MMVARI2Mode1
        '
        Me.MMVARI2Mode1.AccessibleName = "DI-2 FSK"
        Me.MMVARI2Mode1.BackColor = System.Drawing.SystemColors.Control
        Me.MMVARI2Mode1.Cursor = System.Windows.Forms.Cursors.Default
        Me.MMVARI2Mode1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMVARI2Mode1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMVARI2Mode1.Location = New System.Drawing.Point(68, 32)
        Me.MMVARI2Mode1.Name = "MMVARI2Mode1"
        Me.MMVARI2Mode1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMVARI2Mode1.Size = New System.Drawing.Size(49, 17)
        Me.MMVARI2Mode1.TabIndex = 272
        Me.MMVARI2Mode1.TabStop = True
        Me.MMVARI2Mode1.Tag = "1"
        Me.MMVARI2Mode1.Text = "FSK"
        Me.MMVARI2Mode1.UseVisualStyleBackColor = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(128, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(46, 14)
        Me.Label14.TabIndex = 275
        Me.Label14.Text = "FSKPort"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
    End Sub

End Class
End Namespace
