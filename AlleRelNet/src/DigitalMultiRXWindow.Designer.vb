Namespace AlleRel.Net
Partial Class DigitalMultiRXWindow
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DigitalMultiRXWindow))
        ChannelpauseStrip = New Label()
        MenuStrip = New System.Windows.Forms.MenuStrip()
        mnuSetup = New ToolStripMenuItem()
        mnuClearRXWnd = New ToolStripMenuItem()
        mnuClrTNCWnd = New ToolStripMenuItem()
        mnuTNC = New ToolStripMenuItem()
        mnutuningind = New ToolStripMenuItem()
        mnuTNCTuningInd0 = New ToolStripMenuItem()
        mnuTNCTuningInd1 = New ToolStripMenuItem()
        mnuecho = New ToolStripMenuItem()
        mnuTNCEchoControl0 = New ToolStripMenuItem()
        mnuTNCEchoControl1 = New ToolStripMenuItem()
        mnutones = New ToolStripMenuItem()
        mnuTNCTonesControl0 = New ToolStripMenuItem()
        mnuTNCTonesControl1 = New ToolStripMenuItem()
        mnurfgain = New ToolStripMenuItem()
        mnuTNCRFGain0 = New ToolStripMenuItem()
        mnuTNCRFGain1 = New ToolStripMenuItem()
        mnuTNCRFGain2 = New ToolStripMenuItem()
        mnufilter = New ToolStripMenuItem()
        mnuTNCSetFilterWidth0 = New ToolStripMenuItem()
        mnuTNCSetFilterWidth1 = New ToolStripMenuItem()
        mnuTNCSetFilterWidth2 = New ToolStripMenuItem()
        mnuTNCSetup = New ToolStripMenuItem()
        mnuTNCReset = New ToolStripMenuItem()
        mnuTNCSendInitString = New ToolStripMenuItem()
        mnuGrittyinfo = New ToolStripMenuItem()
        Label3 = New Label()
        XMMR = New AxXMMTLib.AxXMMR()
        MSComm1 = New IO.Ports.SerialPort(components)
        TNCCmdWndClr = New Button()
        TNCCmdWnd = New TextBox()
        Tuningind = New PictureBox()
        RXWindowSettings = New GroupBox()
        GRITTYSetup = New GroupBox()
        cmdGRITTYPath = New Button()
        txtGRITTYPath = New TextBox()
        Label7 = New Label()
        FldigiSetup = New GroupBox()
        cmdFldigiPath = New Button()
        txtFldigiPath2 = New TextBox()
        Label17 = New Label()
        cmdSave1 = New Button()
        cmdSave0 = New Button()
        Frame15 = New GroupBox()
        cmdSetupDxp38 = New Button()
        TNCInitString = New TextBox()
        Label4 = New Label()
        TNCDTRControl = New ComboBox()
        lblDTR = New Label()
        TNCRTSControl = New ComboBox()
        lblRTS = New Label()
        TNCFlowCtrl = New ComboBox()
        Label38 = New Label()
        TNCParity = New ComboBox()
        Label27 = New Label()
        TNCStopBits = New ComboBox()
        Label26 = New Label()
        TNCBaudRate = New ComboBox()
        Label28 = New Label()
        TNCDataBits = New ComboBox()
        Label25 = New Label()
        TNCComPort = New ComboBox()
        Label30 = New Label()
        MMTTYPathFrame = New GroupBox()
        GroupBoxWindowSize = New GroupBox()
        MMTTYSmall = New CheckBox()
        MMTTYMedium2 = New CheckBox()
        MMTTYMedium1 = New CheckBox()
        MMTTYNormal = New CheckBox()
        cmdMMTTYPath = New Button()
        txtMMTTYPath = New TextBox()
        Label1 = New Label()
        MMTTYOnTop = New CheckBox()
        GroupBoxWindowType = New GroupBox()
        SetWindowType = New ComboBox()
        OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        ToolTip = New System.Windows.Forms.ToolTip(components)
        FldigiAlignFreq = New TextBox()
        rbFldigiAlignCWMode2 = New RadioButton()
        rbFldigiAlignCWMode1 = New RadioButton()
        StatusStrip = New System.Windows.Forms.StatusStrip()
        ToolStripLetFigs = New ToolStripStatusLabel()
        ToolStripMouseOver = New ToolStripStatusLabel()
        rtfRX0 = New RichTextBox()
        rtfRX6 = New RichTextBox()
        FontSizer = New NumericUpDown()
        LoadTimer = New Timer(components)
        CWReaderSettings = New GroupBox()
        GroupBox1 = New GroupBox()
        EnableEngine3 = New CheckBox()
        CWTNCInitString = New TextBox()
        Label8 = New Label()
        CWTNCDTRControl = New ComboBox()
        Label9 = New Label()
        CWTNCRTSControl = New ComboBox()
        Label10 = New Label()
        CWTNCFlowCtrl = New ComboBox()
        Label11 = New Label()
        CWTNCParity = New ComboBox()
        Label12 = New Label()
        CWTNCStopBits = New ComboBox()
        Label13 = New Label()
        CWTNCBaudRate = New ComboBox()
        Label14 = New Label()
        CWTNCDataBits = New ComboBox()
        Label15 = New Label()
        CWTNCComPort = New ComboBox()
        Label16 = New Label()
        cmdSave3 = New Button()
        cmdSave2 = New Button()
        GroupBox3 = New GroupBox()
        Button1 = New Button()
        txtCWGetPath = New TextBox()
        Label6 = New Label()
        EnableEngine2 = New CheckBox()
        GroupBox2 = New GroupBox()
        Label20 = New Label()
        Label19 = New Label()
        Label18 = New Label()
        Button2 = New Button()
        txtFldigiPath = New TextBox()
        Label5 = New Label()
        EnableEngine1 = New CheckBox()
        Label2 = New Label()
        CWGetTimer = New Timer(components)
        FldigiRXTextTimer = New Timer(components)
        FldigiTRXStatus = New Timer(components)
        FldigiStatusTimer = New Timer(components)
        GRITTYhwndTimer = New Timer(components)
        FldigiRevCtrl = New Button()
        Timer1 = New Timer(components)
        DequeueTimer = New Timer(components)
        DequeueBackupTimer = New Timer(components)
        FldigiAFCCtrl = New Button()
        MenuStrip.SuspendLayout()
        CType(XMMR, ComponentModel.ISupportInitialize).BeginInit()
        CType(Tuningind, ComponentModel.ISupportInitialize).BeginInit()
        RXWindowSettings.SuspendLayout()
        GRITTYSetup.SuspendLayout()
        FldigiSetup.SuspendLayout()
        Frame15.SuspendLayout()
        MMTTYPathFrame.SuspendLayout()
        GroupBoxWindowSize.SuspendLayout()
        GroupBoxWindowType.SuspendLayout()
        StatusStrip.SuspendLayout()
        CType(FontSizer, ComponentModel.ISupportInitialize).BeginInit()
        CWReaderSettings.SuspendLayout()
        GroupBox1.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        '
        'ChannelpauseStrip
        '
        ChannelpauseStrip.BackColor = System.Drawing.Color.Lime
        ChannelpauseStrip.Location = New Point(12, 44)
        ChannelpauseStrip.Margin = New Padding(4, 0, 4, 0)
        ChannelpauseStrip.Name = "ChannelpauseStrip"
        ChannelpauseStrip.Size = New Size(20, 114)
        ChannelpauseStrip.TabIndex = 0
        '
        'MenuStrip
        '
        MenuStrip.AutoSize = False
        MenuStrip.Items.AddRange(New ToolStripItem() {mnuSetup, mnuClearRXWnd, mnuClrTNCWnd, mnuTNC, mnuTNCSendInitString, mnuGrittyinfo})
        MenuStrip.Location = New Point(0, 0)
        MenuStrip.Name = "MenuStrip"
        MenuStrip.Padding = New Padding(8, 2, 0, 2)
        MenuStrip.Size = New Size(1342, 32)
        MenuStrip.TabIndex = 2
        '
        'mnuSetup
        '
        mnuSetup.Name = "mnuSetup"
        mnuSetup.Size = New Size(49, 28)
        mnuSetup.Text = "Setup"
        '
        'mnuClearRXWnd
        '
        mnuClearRXWnd.Name = "mnuClearRXWnd"
        mnuClearRXWnd.Size = New Size(63, 28)
        mnuClearRXWnd.Text = "Clear RX"
        '
        'mnuClrTNCWnd
        '
        mnuClrTNCWnd.Name = "mnuClrTNCWnd"
        mnuClrTNCWnd.Size = New Size(149, 28)
        mnuClrTNCWnd.Text = "Clear TNC Cmd Window"
        '
        'mnuTNC
        '
        mnuTNC.DropDownItems.AddRange(New ToolStripItem() {mnutuningind, mnuecho, mnutones, mnurfgain, mnufilter, mnuTNCSetup, mnuTNCReset})
        mnuTNC.Name = "mnuTNC"
        mnuTNC.Size = New Size(43, 28)
        mnuTNC.Text = "TNC"
        '
        'mnutuningind
        '
        mnutuningind.DropDownItems.AddRange(New ToolStripItem() {mnuTNCTuningInd0, mnuTNCTuningInd1})
        mnutuningind.Name = "mnutuningind"
        mnutuningind.Size = New Size(162, 22)
        mnutuningind.Text = "Tuning Indicator"
        '
        'mnuTNCTuningInd0
        '
        mnuTNCTuningInd0.Name = "mnuTNCTuningInd0"
        mnuTNCTuningInd0.Size = New Size(91, 22)
        mnuTNCTuningInd0.Tag = "0"
        mnuTNCTuningInd0.Text = "On"
        '
        'mnuTNCTuningInd1
        '
        mnuTNCTuningInd1.Name = "mnuTNCTuningInd1"
        mnuTNCTuningInd1.Size = New Size(91, 22)
        mnuTNCTuningInd1.Tag = "1"
        mnuTNCTuningInd1.Text = "Off"
        '
        'mnuecho
        '
        mnuecho.DropDownItems.AddRange(New ToolStripItem() {mnuTNCEchoControl0, mnuTNCEchoControl1})
        mnuecho.Name = "mnuecho"
        mnuecho.Size = New Size(162, 22)
        mnuecho.Text = "Echo"
        '
        'mnuTNCEchoControl0
        '
        mnuTNCEchoControl0.Name = "mnuTNCEchoControl0"
        mnuTNCEchoControl0.Size = New Size(91, 22)
        mnuTNCEchoControl0.Tag = "0"
        mnuTNCEchoControl0.Text = "On"
        '
        'mnuTNCEchoControl1
        '
        mnuTNCEchoControl1.Name = "mnuTNCEchoControl1"
        mnuTNCEchoControl1.Size = New Size(91, 22)
        mnuTNCEchoControl1.Tag = "1"
        mnuTNCEchoControl1.Text = "Off"
        '
        'mnutones
        '
        mnutones.DropDownItems.AddRange(New ToolStripItem() {mnuTNCTonesControl0, mnuTNCTonesControl1})
        mnutones.Name = "mnutones"
        mnutones.Size = New Size(162, 22)
        mnutones.Text = "Tones"
        '
        'mnuTNCTonesControl0
        '
        mnuTNCTonesControl0.Name = "mnuTNCTonesControl0"
        mnuTNCTonesControl0.Size = New Size(114, 22)
        mnuTNCTonesControl0.Tag = "0"
        mnuTNCTonesControl0.Text = "Normal"
        '
        'mnuTNCTonesControl1
        '
        mnuTNCTonesControl1.Name = "mnuTNCTonesControl1"
        mnuTNCTonesControl1.Size = New Size(114, 22)
        mnuTNCTonesControl1.Tag = "1"
        mnuTNCTonesControl1.Text = "Reverse"
        '
        'mnurfgain
        '
        mnurfgain.DropDownItems.AddRange(New ToolStripItem() {mnuTNCRFGain0, mnuTNCRFGain1, mnuTNCRFGain2})
        mnurfgain.Name = "mnurfgain"
        mnurfgain.Size = New Size(162, 22)
        mnurfgain.Text = "RF Gain"
        '
        'mnuTNCRFGain0
        '
        mnuTNCRFGain0.Name = "mnuTNCRFGain0"
        mnuTNCRFGain0.Size = New Size(111, 22)
        mnuTNCRFGain0.Tag = "0"
        mnuTNCRFGain0.Text = "0"
        '
        'mnuTNCRFGain1
        '
        mnuTNCRFGain1.Name = "mnuTNCRFGain1"
        mnuTNCRFGain1.Size = New Size(111, 22)
        mnuTNCRFGain1.Tag = "1"
        mnuTNCRFGain1.Text = "+6 db"
        '
        'mnuTNCRFGain2
        '
        mnuTNCRFGain2.Name = "mnuTNCRFGain2"
        mnuTNCRFGain2.Size = New Size(111, 22)
        mnuTNCRFGain2.Tag = "2"
        mnuTNCRFGain2.Text = "+12 db"
        '
        'mnufilter
        '
        mnufilter.DropDownItems.AddRange(New ToolStripItem() {mnuTNCSetFilterWidth0, mnuTNCSetFilterWidth1, mnuTNCSetFilterWidth2})
        mnufilter.Name = "mnufilter"
        mnufilter.Size = New Size(162, 22)
        mnufilter.Text = "Filter"
        '
        'mnuTNCSetFilterWidth0
        '
        mnuTNCSetFilterWidth0.Name = "mnuTNCSetFilterWidth0"
        mnuTNCSetFilterWidth0.Size = New Size(140, 22)
        mnuTNCSetFilterWidth0.Tag = "0"
        mnuTNCSetFilterWidth0.Text = "Narrow 55hz"
        '
        'mnuTNCSetFilterWidth1
        '
        mnuTNCSetFilterWidth1.Name = "mnuTNCSetFilterWidth1"
        mnuTNCSetFilterWidth1.Size = New Size(140, 22)
        mnuTNCSetFilterWidth1.Tag = "1"
        mnuTNCSetFilterWidth1.Text = "Mid 75hz"
        '
        'mnuTNCSetFilterWidth2
        '
        mnuTNCSetFilterWidth2.Name = "mnuTNCSetFilterWidth2"
        mnuTNCSetFilterWidth2.Size = New Size(140, 22)
        mnuTNCSetFilterWidth2.Tag = "2"
        mnuTNCSetFilterWidth2.Text = "Wide 100hz"
        '
        'mnuTNCSetup
        '
        mnuTNCSetup.Name = "mnuTNCSetup"
        mnuTNCSetup.Size = New Size(162, 22)
        mnuTNCSetup.Text = "Setup TNC"
        '
        'mnuTNCReset
        '
        mnuTNCReset.Name = "mnuTNCReset"
        mnuTNCReset.Size = New Size(162, 22)
        mnuTNCReset.Text = "Hard Reset TNC"
        '
        'mnuTNCSendInitString
        '
        mnuTNCSendInitString.Name = "mnuTNCSendInitString"
        mnuTNCSendInitString.Size = New Size(146, 28)
        mnuTNCSendInitString.Text = "Send Initialization String"
        '
        'mnuGrittyinfo
        '
        mnuGrittyinfo.AutoSize = False
        mnuGrittyinfo.DisplayStyle = ToolStripItemDisplayStyle.Text
        mnuGrittyinfo.Name = "mnuGrittyinfo"
        mnuGrittyinfo.Size = New Size(323, 28)
        mnuGrittyinfo.Text = "Minimize this window and use GRITTY window to click in."
        mnuGrittyinfo.Visible = False
        '
        'Label3
        '
        Label3.Location = New Point(29, 258)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(87, 22)
        Label3.TabIndex = 3
        Label3.Text = "TNC Cmds:"
        '
        'XMMR
        '
        XMMR.Enabled = True
        XMMR.Location = New Point(73, 231)
        XMMR.Margin = New Padding(4)
        XMMR.Name = "XMMR"
        XMMR.OcxState = CType(resources.GetObject("XMMR.OcxState"), AxHost.State)
        XMMR.Size = New Size(62, 58)
        XMMR.TabIndex = 4
        XMMR.Visible = False
        '
        'TNCCmdWndClr
        '
        TNCCmdWndClr.Location = New Point(16, 294)
        TNCCmdWndClr.Margin = New Padding(4)
        TNCCmdWndClr.Name = "TNCCmdWndClr"
        TNCCmdWndClr.Size = New Size(37, 30)
        TNCCmdWndClr.TabIndex = 5
        TNCCmdWndClr.Text = "CL"
        TNCCmdWndClr.UseVisualStyleBackColor = True
        '
        'TNCCmdWnd
        '
        TNCCmdWnd.Location = New Point(16, 346)
        TNCCmdWnd.Margin = New Padding(4)
        TNCCmdWnd.Name = "TNCCmdWnd"
        TNCCmdWnd.Size = New Size(271, 20)
        TNCCmdWnd.TabIndex = 6
        '
        'Tuningind
        '
        Tuningind.BackColor = System.Drawing.Color.Black
        Tuningind.Location = New Point(-1, 680)
        Tuningind.Margin = New Padding(4)
        Tuningind.Name = "Tuningind"
        Tuningind.Size = New Size(452, 23)
        Tuningind.TabIndex = 7
        Tuningind.TabStop = False
        '
        'RXWindowSettings
        '
        RXWindowSettings.Controls.Add(GRITTYSetup)
        RXWindowSettings.Controls.Add(FldigiSetup)
        RXWindowSettings.Controls.Add(cmdSave1)
        RXWindowSettings.Controls.Add(cmdSave0)
        RXWindowSettings.Controls.Add(Frame15)
        RXWindowSettings.Controls.Add(MMTTYPathFrame)
        RXWindowSettings.Controls.Add(GroupBoxWindowType)
        RXWindowSettings.Location = New Point(380, 46)
        RXWindowSettings.Margin = New Padding(4)
        RXWindowSettings.Name = "RXWindowSettings"
        RXWindowSettings.Padding = New Padding(4)
        RXWindowSettings.Size = New Size(384, 657)
        RXWindowSettings.TabIndex = 8
        RXWindowSettings.TabStop = False
        RXWindowSettings.Text = "RX Window Settings"
        '
        'GRITTYSetup
        '
        GRITTYSetup.Controls.Add(cmdGRITTYPath)
        GRITTYSetup.Controls.Add(txtGRITTYPath)
        GRITTYSetup.Controls.Add(Label7)
        GRITTYSetup.Location = New Point(9, 572)
        GRITTYSetup.Margin = New Padding(4)
        GRITTYSetup.Name = "GRITTYSetup"
        GRITTYSetup.Padding = New Padding(4)
        GRITTYSetup.Size = New Size(365, 74)
        GRITTYSetup.TabIndex = 6
        GRITTYSetup.TabStop = False
        GRITTYSetup.Text = "GRITTY Setup"
        '
        'cmdGRITTYPath
        '
        cmdGRITTYPath.Location = New Point(290, 38)
        cmdGRITTYPath.Margin = New Padding(4)
        cmdGRITTYPath.Name = "cmdGRITTYPath"
        cmdGRITTYPath.Size = New Size(69, 25)
        cmdGRITTYPath.TabIndex = 7
        cmdGRITTYPath.Text = "Select"
        cmdGRITTYPath.UseVisualStyleBackColor = True
        '
        'txtGRITTYPath
        '
        txtGRITTYPath.Location = New Point(7, 38)
        txtGRITTYPath.Margin = New Padding(4)
        txtGRITTYPath.Name = "txtGRITTYPath"
        txtGRITTYPath.Size = New Size(273, 20)
        txtGRITTYPath.TabIndex = 6
        '
        'Label7
        '
        Label7.Location = New Point(4, 18)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(57, 18)
        Label7.TabIndex = 5
        Label7.Text = "Path:"
        '
        'FldigiSetup
        '
        FldigiSetup.Controls.Add(cmdFldigiPath)
        FldigiSetup.Controls.Add(txtFldigiPath2)
        FldigiSetup.Controls.Add(Label17)
        FldigiSetup.Location = New Point(12, 220)
        FldigiSetup.Margin = New Padding(4)
        FldigiSetup.Name = "FldigiSetup"
        FldigiSetup.Padding = New Padding(4)
        FldigiSetup.Size = New Size(365, 74)
        FldigiSetup.TabIndex = 5
        FldigiSetup.TabStop = False
        FldigiSetup.Text = "Fldigi Setup"
        '
        'cmdFldigiPath
        '
        cmdFldigiPath.Location = New Point(290, 38)
        cmdFldigiPath.Margin = New Padding(4)
        cmdFldigiPath.Name = "cmdFldigiPath"
        cmdFldigiPath.Size = New Size(69, 25)
        cmdFldigiPath.TabIndex = 7
        cmdFldigiPath.Text = "Select"
        cmdFldigiPath.UseVisualStyleBackColor = True
        '
        'txtFldigiPath2
        '
        txtFldigiPath2.Location = New Point(7, 38)
        txtFldigiPath2.Margin = New Padding(4)
        txtFldigiPath2.Name = "txtFldigiPath2"
        txtFldigiPath2.Size = New Size(273, 20)
        txtFldigiPath2.TabIndex = 6
        '
        'Label17
        '
        Label17.Location = New Point(4, 18)
        Label17.Margin = New Padding(4, 0, 4, 0)
        Label17.Name = "Label17"
        Label17.Size = New Size(57, 18)
        Label17.TabIndex = 5
        Label17.Text = "Path:"
        '
        'cmdSave1
        '
        cmdSave1.Location = New Point(283, 363)
        cmdSave1.Margin = New Padding(4)
        cmdSave1.Name = "cmdSave1"
        cmdSave1.Size = New Size(68, 26)
        cmdSave1.TabIndex = 4
        cmdSave1.Tag = "1"
        cmdSave1.Text = "Cancel"
        cmdSave1.UseVisualStyleBackColor = True
        '
        'cmdSave0
        '
        cmdSave0.Location = New Point(281, 330)
        cmdSave0.Margin = New Padding(4)
        cmdSave0.Name = "cmdSave0"
        cmdSave0.Size = New Size(69, 26)
        cmdSave0.TabIndex = 3
        cmdSave0.Tag = "0"
        cmdSave0.Text = "Save"
        cmdSave0.UseVisualStyleBackColor = True
        '
        'Frame15
        '
        Frame15.Controls.Add(cmdSetupDxp38)
        Frame15.Controls.Add(TNCInitString)
        Frame15.Controls.Add(Label4)
        Frame15.Controls.Add(TNCDTRControl)
        Frame15.Controls.Add(lblDTR)
        Frame15.Controls.Add(TNCRTSControl)
        Frame15.Controls.Add(lblRTS)
        Frame15.Controls.Add(TNCFlowCtrl)
        Frame15.Controls.Add(Label38)
        Frame15.Controls.Add(TNCParity)
        Frame15.Controls.Add(Label27)
        Frame15.Controls.Add(TNCStopBits)
        Frame15.Controls.Add(Label26)
        Frame15.Controls.Add(TNCBaudRate)
        Frame15.Controls.Add(Label28)
        Frame15.Controls.Add(TNCDataBits)
        Frame15.Controls.Add(Label25)
        Frame15.Controls.Add(TNCComPort)
        Frame15.Controls.Add(Label30)
        Frame15.Location = New Point(9, 294)
        Frame15.Margin = New Padding(4)
        Frame15.Name = "Frame15"
        Frame15.Padding = New Padding(4)
        Frame15.Size = New Size(267, 274)
        Frame15.TabIndex = 2
        Frame15.TabStop = False
        Frame15.Text = "TNC Setup"
        '
        'cmdSetupDxp38
        '
        cmdSetupDxp38.Location = New Point(85, 220)
        cmdSetupDxp38.Margin = New Padding(4)
        cmdSetupDxp38.Name = "cmdSetupDxp38"
        cmdSetupDxp38.Size = New Size(107, 32)
        cmdSetupDxp38.TabIndex = 18
        cmdSetupDxp38.Text = "Setup Dxp38"
        cmdSetupDxp38.UseVisualStyleBackColor = True
        '
        'TNCInitString
        '
        TNCInitString.Location = New Point(7, 242)
        TNCInitString.Margin = New Padding(4)
        TNCInitString.Name = "TNCInitString"
        TNCInitString.Size = New Size(251, 20)
        TNCInitString.TabIndex = 17
        TNCInitString.Text = "None"
        '
        'Label4
        '
        Label4.Location = New Point(12, 219)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(125, 18)
        Label4.TabIndex = 16
        Label4.Text = "Initialization String"
        '
        'TNCDTRControl
        '
        TNCDTRControl.DropDownStyle = ComboBoxStyle.DropDownList
        TNCDTRControl.FormattingEnabled = True
        TNCDTRControl.Items.AddRange(New Object() {"Always On", "Always Off", "Handshake"})
        TNCDTRControl.Location = New Point(141, 188)
        TNCDTRControl.Margin = New Padding(4)
        TNCDTRControl.Name = "TNCDTRControl"
        TNCDTRControl.Size = New Size(88, 21)
        TNCDTRControl.TabIndex = 15
        '
        'lblDTR
        '
        lblDTR.Location = New Point(148, 170)
        lblDTR.Margin = New Padding(4, 0, 4, 0)
        lblDTR.Name = "lblDTR"
        lblDTR.Size = New Size(45, 18)
        lblDTR.TabIndex = 14
        lblDTR.Text = "DTR"
        '
        'TNCRTSControl
        '
        TNCRTSControl.DropDownStyle = ComboBoxStyle.DropDownList
        TNCRTSControl.FormattingEnabled = True
        TNCRTSControl.Items.AddRange(New Object() {"Always On", "Always Off", "Handshake"})
        TNCRTSControl.Location = New Point(8, 188)
        TNCRTSControl.Margin = New Padding(4)
        TNCRTSControl.Name = "TNCRTSControl"
        TNCRTSControl.Size = New Size(76, 21)
        TNCRTSControl.TabIndex = 13
        '
        'lblRTS
        '
        lblRTS.Location = New Point(12, 170)
        lblRTS.Margin = New Padding(4, 0, 4, 0)
        lblRTS.Name = "lblRTS"
        lblRTS.Size = New Size(50, 18)
        lblRTS.TabIndex = 12
        lblRTS.Text = "RTS"
        '
        'TNCFlowCtrl
        '
        TNCFlowCtrl.DropDownStyle = ComboBoxStyle.DropDownList
        TNCFlowCtrl.FormattingEnabled = True
        TNCFlowCtrl.Items.AddRange(New Object() {"None", "Xon/Xoff", "RTS", "Xon/RTS"})
        TNCFlowCtrl.Location = New Point(141, 140)
        TNCFlowCtrl.Margin = New Padding(4)
        TNCFlowCtrl.Name = "TNCFlowCtrl"
        TNCFlowCtrl.Size = New Size(87, 21)
        TNCFlowCtrl.TabIndex = 11
        '
        'Label38
        '
        Label38.Location = New Point(148, 121)
        Label38.Margin = New Padding(4, 0, 4, 0)
        Label38.Name = "Label38"
        Label38.Size = New Size(96, 18)
        Label38.TabIndex = 10
        Label38.Text = "Flow Control"
        '
        'TNCParity
        '
        TNCParity.DropDownStyle = ComboBoxStyle.DropDownList
        TNCParity.FormattingEnabled = True
        TNCParity.Items.AddRange(New Object() {"Even", "Mark", "None", "Odd", "Space"})
        TNCParity.Location = New Point(8, 140)
        TNCParity.Margin = New Padding(4)
        TNCParity.Name = "TNCParity"
        TNCParity.Size = New Size(77, 21)
        TNCParity.TabIndex = 9
        '
        'Label27
        '
        Label27.Location = New Point(12, 121)
        Label27.Margin = New Padding(4, 0, 4, 0)
        Label27.Name = "Label27"
        Label27.Size = New Size(60, 18)
        Label27.TabIndex = 8
        Label27.Text = "Parity"
        '
        'TNCStopBits
        '
        TNCStopBits.DropDownStyle = ComboBoxStyle.DropDownList
        TNCStopBits.FormattingEnabled = True
        TNCStopBits.Items.AddRange(New Object() {"None", "1", "1.5", "2"})
        TNCStopBits.Location = New Point(144, 91)
        TNCStopBits.Margin = New Padding(4)
        TNCStopBits.Name = "TNCStopBits"
        TNCStopBits.Size = New Size(84, 21)
        TNCStopBits.TabIndex = 7
        '
        'Label26
        '
        Label26.Location = New Point(148, 71)
        Label26.Margin = New Padding(4, 0, 4, 0)
        Label26.Name = "Label26"
        Label26.Size = New Size(82, 14)
        Label26.TabIndex = 6
        Label26.Text = "Stop Bits"
        '
        'TNCBaudRate
        '
        TNCBaudRate.DropDownStyle = ComboBoxStyle.DropDownList
        TNCBaudRate.FormattingEnabled = True
        TNCBaudRate.Items.AddRange(New Object() {"110", "300", "1200", "2400", "4800", "9600", "19200"})
        TNCBaudRate.Location = New Point(8, 91)
        TNCBaudRate.Margin = New Padding(4)
        TNCBaudRate.Name = "TNCBaudRate"
        TNCBaudRate.Size = New Size(81, 21)
        TNCBaudRate.TabIndex = 5
        '
        'Label28
        '
        Label28.Location = New Point(12, 71)
        Label28.Margin = New Padding(4, 0, 4, 0)
        Label28.Name = "Label28"
        Label28.Size = New Size(60, 18)
        Label28.TabIndex = 4
        Label28.Text = "Speed"
        '
        'TNCDataBits
        '
        TNCDataBits.DropDownStyle = ComboBoxStyle.DropDownList
        TNCDataBits.FormattingEnabled = True
        TNCDataBits.Items.AddRange(New Object() {"4", "5", "6", "7", "8"})
        TNCDataBits.Location = New Point(146, 43)
        TNCDataBits.Margin = New Padding(4)
        TNCDataBits.Name = "TNCDataBits"
        TNCDataBits.Size = New Size(84, 21)
        TNCDataBits.TabIndex = 3
        '
        'Label25
        '
        Label25.Location = New Point(148, 23)
        Label25.Margin = New Padding(4, 0, 4, 0)
        Label25.Name = "Label25"
        Label25.Size = New Size(69, 22)
        Label25.TabIndex = 2
        Label25.Text = "Data Bits"
        '
        'TNCComPort
        '
        TNCComPort.DropDownStyle = ComboBoxStyle.DropDownList
        TNCComPort.FormattingEnabled = True
        TNCComPort.Location = New Point(11, 43)
        TNCComPort.Margin = New Padding(4)
        TNCComPort.Name = "TNCComPort"
        TNCComPort.Size = New Size(84, 21)
        TNCComPort.TabIndex = 1
        '
        'Label30
        '
        Label30.Location = New Point(12, 23)
        Label30.Margin = New Padding(4, 0, 4, 0)
        Label30.Name = "Label30"
        Label30.Size = New Size(83, 18)
        Label30.TabIndex = 0
        Label30.Text = "Com Port"
        '
        'MMTTYPathFrame
        '
        MMTTYPathFrame.Controls.Add(GroupBoxWindowSize)
        MMTTYPathFrame.Controls.Add(cmdMMTTYPath)
        MMTTYPathFrame.Controls.Add(txtMMTTYPath)
        MMTTYPathFrame.Controls.Add(Label1)
        MMTTYPathFrame.Controls.Add(MMTTYOnTop)
        MMTTYPathFrame.Location = New Point(9, 84)
        MMTTYPathFrame.Margin = New Padding(4)
        MMTTYPathFrame.Name = "MMTTYPathFrame"
        MMTTYPathFrame.Padding = New Padding(4)
        MMTTYPathFrame.Size = New Size(368, 135)
        MMTTYPathFrame.TabIndex = 1
        MMTTYPathFrame.TabStop = False
        MMTTYPathFrame.Text = "MMTTY/2Tone Setup"
        '
        'GroupBoxWindowSize
        '
        GroupBoxWindowSize.Controls.Add(MMTTYSmall)
        GroupBoxWindowSize.Controls.Add(MMTTYMedium2)
        GroupBoxWindowSize.Controls.Add(MMTTYMedium1)
        GroupBoxWindowSize.Controls.Add(MMTTYNormal)
        GroupBoxWindowSize.Location = New Point(11, 78)
        GroupBoxWindowSize.Margin = New Padding(4)
        GroupBoxWindowSize.Name = "GroupBoxWindowSize"
        GroupBoxWindowSize.Padding = New Padding(4)
        GroupBoxWindowSize.Size = New Size(349, 52)
        GroupBoxWindowSize.TabIndex = 4
        GroupBoxWindowSize.TabStop = False
        GroupBoxWindowSize.Text = "Window Size"
        '
        'MMTTYSmall
        '
        MMTTYSmall.AutoSize = True
        MMTTYSmall.Location = New Point(264, 23)
        MMTTYSmall.Margin = New Padding(4)
        MMTTYSmall.Name = "MMTTYSmall"
        MMTTYSmall.Size = New Size(51, 17)
        MMTTYSmall.TabIndex = 3
        MMTTYSmall.Text = "Small"
        MMTTYSmall.UseVisualStyleBackColor = True
        '
        'MMTTYMedium2
        '
        MMTTYMedium2.AutoSize = True
        MMTTYMedium2.Location = New Point(173, 23)
        MMTTYMedium2.Margin = New Padding(4)
        MMTTYMedium2.Name = "MMTTYMedium2"
        MMTTYMedium2.Size = New Size(62, 17)
        MMTTYMedium2.TabIndex = 2
        MMTTYMedium2.Text = "Buttons"
        MMTTYMedium2.UseVisualStyleBackColor = True
        '
        'MMTTYMedium1
        '
        MMTTYMedium1.AutoSize = True
        MMTTYMedium1.Location = New Point(89, 23)
        MMTTYMedium1.Margin = New Padding(4)
        MMTTYMedium1.Name = "MMTTYMedium1"
        MMTTYMedium1.Size = New Size(58, 17)
        MMTTYMedium1.TabIndex = 1
        MMTTYMedium1.Text = "Menus"
        MMTTYMedium1.UseVisualStyleBackColor = True
        '
        'MMTTYNormal
        '
        MMTTYNormal.AutoSize = True
        MMTTYNormal.Location = New Point(8, 23)
        MMTTYNormal.Margin = New Padding(4)
        MMTTYNormal.Name = "MMTTYNormal"
        MMTTYNormal.Size = New Size(59, 17)
        MMTTYNormal.TabIndex = 0
        MMTTYNormal.Text = "Normal"
        MMTTYNormal.UseVisualStyleBackColor = True
        '
        'cmdMMTTYPath
        '
        cmdMMTTYPath.Location = New Point(292, 46)
        cmdMMTTYPath.Margin = New Padding(4)
        cmdMMTTYPath.Name = "cmdMMTTYPath"
        cmdMMTTYPath.Size = New Size(69, 25)
        cmdMMTTYPath.TabIndex = 3
        cmdMMTTYPath.Text = "Select"
        cmdMMTTYPath.UseVisualStyleBackColor = True
        '
        'txtMMTTYPath
        '
        txtMMTTYPath.Location = New Point(9, 46)
        txtMMTTYPath.Margin = New Padding(4)
        txtMMTTYPath.Name = "txtMMTTYPath"
        txtMMTTYPath.Size = New Size(273, 20)
        txtMMTTYPath.TabIndex = 2
        '
        'Label1
        '
        Label1.Location = New Point(7, 23)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(57, 18)
        Label1.TabIndex = 1
        Label1.Text = "Path:"
        '
        'MMTTYOnTop
        '
        MMTTYOnTop.AutoSize = True
        MMTTYOnTop.Location = New Point(279, 18)
        MMTTYOnTop.Margin = New Padding(4)
        MMTTYOnTop.Name = "MMTTYOnTop"
        MMTTYOnTop.Size = New Size(62, 17)
        MMTTYOnTop.TabIndex = 0
        MMTTYOnTop.Text = "On Top"
        MMTTYOnTop.UseVisualStyleBackColor = True
        '
        'GroupBoxWindowType
        '
        GroupBoxWindowType.Controls.Add(SetWindowType)
        GroupBoxWindowType.Location = New Point(9, 23)
        GroupBoxWindowType.Margin = New Padding(4)
        GroupBoxWindowType.Name = "GroupBoxWindowType"
        GroupBoxWindowType.Padding = New Padding(4)
        GroupBoxWindowType.Size = New Size(139, 53)
        GroupBoxWindowType.TabIndex = 0
        GroupBoxWindowType.TabStop = False
        GroupBoxWindowType.Text = "Window Type"
        '
        'SetWindowType
        '
        SetWindowType.DropDownStyle = ComboBoxStyle.DropDownList
        SetWindowType.FormattingEnabled = True
        SetWindowType.Items.AddRange(New Object() {"None", "MMTTY", "TNC", "Dxp38", "GRITTY", "Fldigi", "2Tone"})
        SetWindowType.Location = New Point(16, 20)
        SetWindowType.Margin = New Padding(4)
        SetWindowType.Name = "SetWindowType"
        SetWindowType.Size = New Size(108, 21)
        SetWindowType.TabIndex = 0
        '
        'OpenFileDialog
        '
        OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'FldigiAlignFreq
        '
        FldigiAlignFreq.Location = New Point(141, 29)
        FldigiAlignFreq.Name = "FldigiAlignFreq"
        FldigiAlignFreq.Size = New Size(36, 20)
        FldigiAlignFreq.TabIndex = 7
        ToolTip.SetToolTip(FldigiAlignFreq, "Enter Frequency between 250hz to 2700hz.")
        '
        'rbFldigiAlignCWMode2
        '
        rbFldigiAlignCWMode2.AutoSize = True
        rbFldigiAlignCWMode2.Location = New Point(294, 36)
        rbFldigiAlignCWMode2.Name = "rbFldigiAlignCWMode2"
        rbFldigiAlignCWMode2.Size = New Size(48, 17)
        rbFldigiAlignCWMode2.TabIndex = 11
        rbFldigiAlignCWMode2.TabStop = True
        rbFldigiAlignCWMode2.Text = "LSB"
        ToolTip.SetToolTip(rbFldigiAlignCWMode2, "Some radios treat CW as a USB mode and others Treat it as LSB. Depending on what is choosen here is the way the alignment frequency and radio move.")
        rbFldigiAlignCWMode2.UseVisualStyleBackColor = True
        '
        'rbFldigiAlignCWMode1
        '
        rbFldigiAlignCWMode1.AutoSize = True
        rbFldigiAlignCWMode1.Location = New Point(244, 36)
        rbFldigiAlignCWMode1.Name = "rbFldigiAlignCWMode1"
        rbFldigiAlignCWMode1.Size = New Size(50, 17)
        rbFldigiAlignCWMode1.TabIndex = 10
        rbFldigiAlignCWMode1.TabStop = True
        rbFldigiAlignCWMode1.Text = "USB"
        ToolTip.SetToolTip(rbFldigiAlignCWMode1, "Some radios treat CW as a USB mode and others Treat it as LSB. Depending on what is choosen here is the way the alignment frequency and radio move.")
        rbFldigiAlignCWMode1.UseVisualStyleBackColor = True
        '
        'StatusStrip
        '
        StatusStrip.Items.AddRange(New ToolStripItem() {ToolStripLetFigs, ToolStripMouseOver})
        StatusStrip.Location = New Point(0, 735)
        StatusStrip.Name = "StatusStrip"
        StatusStrip.Padding = New Padding(2, 0, 19, 0)
        StatusStrip.Size = New Size(1342, 22)
        StatusStrip.TabIndex = 9
        '
        'ToolStripLetFigs
        '
        ToolStripLetFigs.AutoSize = False
        ToolStripLetFigs.BorderSides = ToolStripStatusLabelBorderSides.All
        ToolStripLetFigs.Font = New Font("Arial", 10F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        ToolStripLetFigs.Name = "ToolStripLetFigs"
        ToolStripLetFigs.Size = New Size(660, 17)
        ToolStripLetFigs.Spring = True
        '
        'ToolStripMouseOver
        '
        ToolStripMouseOver.AutoSize = False
        ToolStripMouseOver.BorderSides = ToolStripStatusLabelBorderSides.All
        ToolStripMouseOver.Font = New Font("Arial", 10F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        ToolStripMouseOver.Name = "ToolStripMouseOver"
        ToolStripMouseOver.Size = New Size(660, 17)
        ToolStripMouseOver.Spring = True
        '
        'rtfRX0
        '
        rtfRX0.Location = New Point(40, 46)
        rtfRX0.Margin = New Padding(4)
        rtfRX0.Name = "rtfRX0"
        rtfRX0.Size = New Size(263, 166)
        rtfRX0.TabIndex = 5
        rtfRX0.Tag = "0"
        rtfRX0.Text = ""
        '
        'rtfRX6
        '
        rtfRX6.Location = New Point(128, 46)
        rtfRX6.Margin = New Padding(4)
        rtfRX6.Name = "rtfRX6"
        rtfRX6.Size = New Size(263, 166)
        rtfRX6.TabIndex = 10
        rtfRX6.Tag = "6"
        rtfRX6.Text = ""
        '
        'FontSizer
        '
        FontSizer.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        FontSizer.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FontSizer.Location = New Point(267, 270)
        FontSizer.Margin = New Padding(4)
        FontSizer.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        FontSizer.Name = "FontSizer"
        FontSizer.Size = New Size(21, 26)
        FontSizer.TabIndex = 77
        '
        'LoadTimer
        '
        LoadTimer.Interval = 5000
        '
        'CWReaderSettings
        '
        CWReaderSettings.Controls.Add(GroupBox1)
        CWReaderSettings.Controls.Add(cmdSave3)
        CWReaderSettings.Controls.Add(cmdSave2)
        CWReaderSettings.Controls.Add(GroupBox3)
        CWReaderSettings.Controls.Add(GroupBox2)
        CWReaderSettings.Controls.Add(Label2)
        CWReaderSettings.Location = New Point(793, 46)
        CWReaderSettings.Margin = New Padding(4)
        CWReaderSettings.Name = "CWReaderSettings"
        CWReaderSettings.Padding = New Padding(4)
        CWReaderSettings.Size = New Size(412, 503)
        CWReaderSettings.TabIndex = 78
        CWReaderSettings.TabStop = False
        CWReaderSettings.Text = "CW Reader Settings"
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(EnableEngine3)
        GroupBox1.Controls.Add(CWTNCInitString)
        GroupBox1.Controls.Add(Label8)
        GroupBox1.Controls.Add(CWTNCDTRControl)
        GroupBox1.Controls.Add(Label9)
        GroupBox1.Controls.Add(CWTNCRTSControl)
        GroupBox1.Controls.Add(Label10)
        GroupBox1.Controls.Add(CWTNCFlowCtrl)
        GroupBox1.Controls.Add(Label11)
        GroupBox1.Controls.Add(CWTNCParity)
        GroupBox1.Controls.Add(Label12)
        GroupBox1.Controls.Add(CWTNCStopBits)
        GroupBox1.Controls.Add(Label13)
        GroupBox1.Controls.Add(CWTNCBaudRate)
        GroupBox1.Controls.Add(Label14)
        GroupBox1.Controls.Add(CWTNCDataBits)
        GroupBox1.Controls.Add(Label15)
        GroupBox1.Controls.Add(CWTNCComPort)
        GroupBox1.Controls.Add(Label16)
        GroupBox1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox1.Location = New Point(8, 242)
        GroupBox1.Margin = New Padding(4)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(4)
        GroupBox1.Size = New Size(398, 207)
        GroupBox1.TabIndex = 7
        GroupBox1.TabStop = False
        GroupBox1.Text = "TNC"
        '
        'EnableEngine3
        '
        EnableEngine3.AutoSize = True
        EnableEngine3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        EnableEngine3.Location = New Point(12, 20)
        EnableEngine3.Margin = New Padding(4)
        EnableEngine3.Name = "EnableEngine3"
        EnableEngine3.Size = New Size(65, 17)
        EnableEngine3.TabIndex = 18
        EnableEngine3.Tag = "2"
        EnableEngine3.Text = "Enable"
        EnableEngine3.UseVisualStyleBackColor = True
        '
        'CWTNCInitString
        '
        CWTNCInitString.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCInitString.Location = New Point(9, 158)
        CWTNCInitString.Margin = New Padding(4)
        CWTNCInitString.Name = "CWTNCInitString"
        CWTNCInitString.Size = New Size(251, 20)
        CWTNCInitString.TabIndex = 17
        CWTNCInitString.Text = "None"
        '
        'Label8
        '
        Label8.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label8.Location = New Point(12, 142)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(125, 18)
        Label8.TabIndex = 16
        Label8.Text = "Initialization String"
        '
        'CWTNCDTRControl
        '
        CWTNCDTRControl.DropDownStyle = ComboBoxStyle.DropDownList
        CWTNCDTRControl.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCDTRControl.FormattingEnabled = True
        CWTNCDTRControl.Items.AddRange(New Object() {"Always On", "Always Off", "Handshake"})
        CWTNCDTRControl.Location = New Point(188, 108)
        CWTNCDTRControl.Margin = New Padding(4)
        CWTNCDTRControl.Name = "CWTNCDTRControl"
        CWTNCDTRControl.Size = New Size(103, 21)
        CWTNCDTRControl.TabIndex = 15
        '
        'Label9
        '
        Label9.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label9.Location = New Point(212, 92)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(45, 18)
        Label9.TabIndex = 14
        Label9.Text = "DTR"
        '
        'CWTNCRTSControl
        '
        CWTNCRTSControl.DropDownStyle = ComboBoxStyle.DropDownList
        CWTNCRTSControl.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCRTSControl.FormattingEnabled = True
        CWTNCRTSControl.Items.AddRange(New Object() {"Always On", "Always Off", "Handshake"})
        CWTNCRTSControl.Location = New Point(188, 58)
        CWTNCRTSControl.Margin = New Padding(4)
        CWTNCRTSControl.Name = "CWTNCRTSControl"
        CWTNCRTSControl.Size = New Size(103, 21)
        CWTNCRTSControl.TabIndex = 13
        '
        'Label10
        '
        Label10.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label10.Location = New Point(211, 39)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(50, 18)
        Label10.TabIndex = 12
        Label10.Text = "RTS"
        '
        'CWTNCFlowCtrl
        '
        CWTNCFlowCtrl.DropDownStyle = ComboBoxStyle.DropDownList
        CWTNCFlowCtrl.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCFlowCtrl.FormattingEnabled = True
        CWTNCFlowCtrl.Items.AddRange(New Object() {"None", "Xon/Xoff", "RTS", "Xon/RTS"})
        CWTNCFlowCtrl.Location = New Point(300, 108)
        CWTNCFlowCtrl.Margin = New Padding(4)
        CWTNCFlowCtrl.Name = "CWTNCFlowCtrl"
        CWTNCFlowCtrl.Size = New Size(92, 21)
        CWTNCFlowCtrl.TabIndex = 11
        '
        'Label11
        '
        Label11.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label11.Location = New Point(301, 92)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(89, 14)
        Label11.TabIndex = 10
        Label11.Text = "Flow Control"
        '
        'CWTNCParity
        '
        CWTNCParity.DropDownStyle = ComboBoxStyle.DropDownList
        CWTNCParity.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCParity.FormattingEnabled = True
        CWTNCParity.Items.AddRange(New Object() {"Even", "Mark", "None", "Odd", "Space"})
        CWTNCParity.Location = New Point(300, 58)
        CWTNCParity.Margin = New Padding(4)
        CWTNCParity.Name = "CWTNCParity"
        CWTNCParity.Size = New Size(92, 21)
        CWTNCParity.TabIndex = 9
        '
        'Label12
        '
        Label12.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label12.Location = New Point(320, 38)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(60, 20)
        Label12.TabIndex = 8
        Label12.Text = "Parity"
        '
        'CWTNCStopBits
        '
        CWTNCStopBits.DropDownStyle = ComboBoxStyle.DropDownList
        CWTNCStopBits.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCStopBits.FormattingEnabled = True
        CWTNCStopBits.Items.AddRange(New Object() {"None", "1", "1.5", "2"})
        CWTNCStopBits.Location = New Point(103, 108)
        CWTNCStopBits.Margin = New Padding(4)
        CWTNCStopBits.Name = "CWTNCStopBits"
        CWTNCStopBits.Size = New Size(76, 21)
        CWTNCStopBits.TabIndex = 7
        '
        'Label13
        '
        Label13.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label13.Location = New Point(112, 92)
        Label13.Margin = New Padding(4, 0, 4, 0)
        Label13.Name = "Label13"
        Label13.Size = New Size(82, 14)
        Label13.TabIndex = 6
        Label13.Text = "Stop Bits"
        '
        'CWTNCBaudRate
        '
        CWTNCBaudRate.DropDownStyle = ComboBoxStyle.DropDownList
        CWTNCBaudRate.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCBaudRate.FormattingEnabled = True
        CWTNCBaudRate.Items.AddRange(New Object() {"110", "300", "1200", "2400", "4800", "9600", "19200"})
        CWTNCBaudRate.Location = New Point(8, 108)
        CWTNCBaudRate.Margin = New Padding(4)
        CWTNCBaudRate.Name = "CWTNCBaudRate"
        CWTNCBaudRate.Size = New Size(84, 21)
        CWTNCBaudRate.TabIndex = 5
        '
        'Label14
        '
        Label14.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label14.Location = New Point(12, 89)
        Label14.Margin = New Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(60, 18)
        Label14.TabIndex = 4
        Label14.Text = "Speed"
        '
        'CWTNCDataBits
        '
        CWTNCDataBits.DropDownStyle = ComboBoxStyle.DropDownList
        CWTNCDataBits.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCDataBits.FormattingEnabled = True
        CWTNCDataBits.Items.AddRange(New Object() {"4", "5", "6", "7", "8"})
        CWTNCDataBits.Location = New Point(103, 58)
        CWTNCDataBits.Margin = New Padding(4)
        CWTNCDataBits.Name = "CWTNCDataBits"
        CWTNCDataBits.Size = New Size(76, 21)
        CWTNCDataBits.TabIndex = 3
        '
        'Label15
        '
        Label15.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label15.Location = New Point(112, 39)
        Label15.Margin = New Padding(4, 0, 4, 0)
        Label15.Name = "Label15"
        Label15.Size = New Size(69, 22)
        Label15.TabIndex = 2
        Label15.Text = "Data Bits"
        '
        'CWTNCComPort
        '
        CWTNCComPort.DropDownStyle = ComboBoxStyle.DropDownList
        CWTNCComPort.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CWTNCComPort.FormattingEnabled = True
        CWTNCComPort.Location = New Point(9, 58)
        CWTNCComPort.Margin = New Padding(4)
        CWTNCComPort.Name = "CWTNCComPort"
        CWTNCComPort.Size = New Size(84, 21)
        CWTNCComPort.TabIndex = 1
        '
        'Label16
        '
        Label16.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label16.Location = New Point(12, 39)
        Label16.Margin = New Padding(4, 0, 4, 0)
        Label16.Name = "Label16"
        Label16.Size = New Size(83, 18)
        Label16.TabIndex = 0
        Label16.Text = "Com Port"
        '
        'cmdSave3
        '
        cmdSave3.Location = New Point(222, 473)
        cmdSave3.Margin = New Padding(4)
        cmdSave3.Name = "cmdSave3"
        cmdSave3.Size = New Size(68, 26)
        cmdSave3.TabIndex = 6
        cmdSave3.Tag = "3"
        cmdSave3.Text = "Cancel"
        cmdSave3.UseVisualStyleBackColor = True
        '
        'cmdSave2
        '
        cmdSave2.Location = New Point(99, 473)
        cmdSave2.Margin = New Padding(4)
        cmdSave2.Name = "cmdSave2"
        cmdSave2.Size = New Size(69, 26)
        cmdSave2.TabIndex = 5
        cmdSave2.Tag = "2"
        cmdSave2.Text = "Save"
        cmdSave2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        GroupBox3.Controls.Add(Button1)
        GroupBox3.Controls.Add(txtCWGetPath)
        GroupBox3.Controls.Add(Label6)
        GroupBox3.Controls.Add(EnableEngine2)
        GroupBox3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox3.Location = New Point(37, 130)
        GroupBox3.Margin = New Padding(4)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Padding = New Padding(4)
        GroupBox3.Size = New Size(351, 104)
        GroupBox3.TabIndex = 4
        GroupBox3.TabStop = False
        GroupBox3.Text = "CW Get"
        '
        'Button1
        '
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button1.Location = New Point(245, 62)
        Button1.Margin = New Padding(4)
        Button1.Name = "Button1"
        Button1.Size = New Size(69, 23)
        Button1.TabIndex = 3
        Button1.Text = "Browse"
        Button1.UseVisualStyleBackColor = True
        '
        'txtCWGetPath
        '
        txtCWGetPath.Location = New Point(9, 62)
        txtCWGetPath.Margin = New Padding(4)
        txtCWGetPath.Name = "txtCWGetPath"
        txtCWGetPath.Size = New Size(231, 20)
        txtCWGetPath.TabIndex = 2
        '
        'Label6
        '
        Label6.AutoSize = True
        Label6.Location = New Point(23, 43)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(100, 13)
        Label6.TabIndex = 1
        Label6.Text = "Path to CW Get:"
        '
        'EnableEngine2
        '
        EnableEngine2.AutoSize = True
        EnableEngine2.Location = New Point(13, 21)
        EnableEngine2.Margin = New Padding(4)
        EnableEngine2.Name = "EnableEngine2"
        EnableEngine2.Size = New Size(65, 17)
        EnableEngine2.TabIndex = 0
        EnableEngine2.Tag = "2"
        EnableEngine2.Text = "Enable"
        EnableEngine2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(rbFldigiAlignCWMode2)
        GroupBox2.Controls.Add(rbFldigiAlignCWMode1)
        GroupBox2.Controls.Add(Label20)
        GroupBox2.Controls.Add(Label19)
        GroupBox2.Controls.Add(FldigiAlignFreq)
        GroupBox2.Controls.Add(Label18)
        GroupBox2.Controls.Add(Button2)
        GroupBox2.Controls.Add(txtFldigiPath)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(EnableEngine1)
        GroupBox2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox2.Location = New Point(37, 34)
        GroupBox2.Margin = New Padding(4)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Padding = New Padding(4)
        GroupBox2.Size = New Size(351, 92)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Fldigi"
        '
        'Label20
        '
        Label20.Location = New Point(251, 9)
        Label20.Name = "Label20"
        Label20.Size = New Size(86, 28)
        Label20.TabIndex = 9
        Label20.Text = "For Alignment Treat CW As:"
        '
        'Label19
        '
        Label19.AutoSize = True
        Label19.Location = New Point(182, 32)
        Label19.Name = "Label19"
        Label19.Size = New Size(22, 13)
        Label19.TabIndex = 8
        Label19.Text = "Hz"
        '
        'Label18
        '
        Label18.AutoSize = True
        Label18.Location = New Point(120, 12)
        Label18.Name = "Label18"
        Label18.Size = New Size(98, 13)
        Label18.TabIndex = 6
        Label18.Text = "Align Frequency"
        '
        'Button2
        '
        Button2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button2.Location = New Point(244, 60)
        Button2.Margin = New Padding(4)
        Button2.Name = "Button2"
        Button2.Size = New Size(69, 23)
        Button2.TabIndex = 5
        Button2.Text = "Browse"
        Button2.UseVisualStyleBackColor = True
        '
        'txtFldigiPath
        '
        txtFldigiPath.Location = New Point(8, 60)
        txtFldigiPath.Margin = New Padding(4)
        txtFldigiPath.Name = "txtFldigiPath"
        txtFldigiPath.Size = New Size(231, 20)
        txtFldigiPath.TabIndex = 4
        '
        'Label5
        '
        Label5.ForeColor = SystemColors.ControlText
        Label5.Location = New Point(23, 41)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(124, 23)
        Label5.TabIndex = 1
        Label5.Text = "Path to Fldigi:"
        '
        'EnableEngine1
        '
        EnableEngine1.AutoSize = True
        EnableEngine1.Location = New Point(13, 20)
        EnableEngine1.Margin = New Padding(4)
        EnableEngine1.Name = "EnableEngine1"
        EnableEngine1.Size = New Size(65, 17)
        EnableEngine1.TabIndex = 0
        EnableEngine1.Tag = "1"
        EnableEngine1.Text = "Enable"
        EnableEngine1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label2.Location = New Point(120, 20)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(111, 13)
        Label2.TabIndex = 2
        Label2.Text = "CW Engine to Use"
        '
        'FldigiRXTextTimer
        '
        FldigiRXTextTimer.Interval = 300
        '
        'FldigiTRXStatus
        '
        FldigiTRXStatus.Interval = 400
        '
        'FldigiStatusTimer
        '
        FldigiStatusTimer.Interval = 3000
        '
        'GRITTYhwndTimer
        '
        GRITTYhwndTimer.Interval = 1000
        '
        'FldigiRevCtrl
        '
        FldigiRevCtrl.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        FldigiRevCtrl.BackColor = System.Drawing.Color.Transparent
        FldigiRevCtrl.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        FldigiRevCtrl.Location = New Point(1220, 2)
        FldigiRevCtrl.Name = "FldigiRevCtrl"
        FldigiRevCtrl.Size = New Size(47, 26)
        FldigiRevCtrl.TabIndex = 79
        FldigiRevCtrl.Text = "REV"
        FldigiRevCtrl.UseVisualStyleBackColor = False
        '
        'DequeueTimer
        '
        DequeueTimer.Interval = 1
        '
        'DequeueBackupTimer
        '
        DequeueBackupTimer.Interval = 250
        '
        'FldigiAFCCtrl
        '
        FldigiAFCCtrl.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        FldigiAFCCtrl.BackColor = System.Drawing.Color.Transparent
        FldigiAFCCtrl.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        FldigiAFCCtrl.Location = New Point(1167, 2)
        FldigiAFCCtrl.Name = "FldigiAFCCtrl"
        FldigiAFCCtrl.Size = New Size(47, 26)
        FldigiAFCCtrl.TabIndex = 80
        FldigiAFCCtrl.Text = "AFC"
        FldigiAFCCtrl.UseVisualStyleBackColor = False
        '
        'DigitalMultiRXWindow
        '
        AutoScaleMode = AutoScaleMode.None
        ClientSize = New Size(1342, 757)
        Controls.Add(FldigiAFCCtrl)
        Controls.Add(FldigiRevCtrl)
        Controls.Add(CWReaderSettings)
        Controls.Add(FontSizer)
        Controls.Add(rtfRX6)
        Controls.Add(rtfRX0)
        Controls.Add(StatusStrip)
        Controls.Add(RXWindowSettings)
        Controls.Add(Tuningind)
        Controls.Add(TNCCmdWnd)
        Controls.Add(TNCCmdWndClr)
        Controls.Add(XMMR)
        Controls.Add(Label3)
        Controls.Add(ChannelpauseStrip)
        Controls.Add(MenuStrip)
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        KeyPreview = True
        MainMenuStrip = MenuStrip
        Margin = New Padding(4)
        Name = "DigitalMultiRXWindow"
        SizeGripStyle = SizeGripStyle.Show
        Text = "DigitalMultiRXWindow"
        MenuStrip.ResumeLayout(False)
        MenuStrip.PerformLayout()
        CType(XMMR, ComponentModel.ISupportInitialize).EndInit()
        CType(Tuningind, ComponentModel.ISupportInitialize).EndInit()
        RXWindowSettings.ResumeLayout(False)
        GRITTYSetup.ResumeLayout(False)
        GRITTYSetup.PerformLayout()
        FldigiSetup.ResumeLayout(False)
        FldigiSetup.PerformLayout()
        Frame15.ResumeLayout(False)
        Frame15.PerformLayout()
        MMTTYPathFrame.ResumeLayout(False)
        MMTTYPathFrame.PerformLayout()
        GroupBoxWindowSize.ResumeLayout(False)
        GroupBoxWindowSize.PerformLayout()
        GroupBoxWindowType.ResumeLayout(False)
        StatusStrip.ResumeLayout(False)
        StatusStrip.PerformLayout()
        CType(FontSizer, ComponentModel.ISupportInitialize).EndInit()
        CWReaderSettings.ResumeLayout(False)
        CWReaderSettings.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
End Namespace
