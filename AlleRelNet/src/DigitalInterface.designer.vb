Namespace AlleRel.Net
Partial Class DigitalInterface
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DigitalInterface))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SetUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAutoTRXUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBringToForeground = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSound = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowRXMixer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowTXMixer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetupMMTTY = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAFCwithCQ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNetOnOffwithRun = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHoverMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRtClick = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRtClickDontDropCall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSendTextFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTextOutput = New System.Windows.Forms.ToolStripMenuItem()
        Me.DigitalCallStackingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDigCallStackEnableFIFO = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDigCallStackEnableLIFO = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDigCallStackEnableFIFOMults = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDigCallStackDisabled = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEnableRXWinCallPause = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddRXWindowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEnableAttachedRXWins = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenRXWindows = New System.Windows.Forms.ToolStripMenuItem()
        Me.InterfaceMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumodedisplay0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumodedisplay1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumodedisplay2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumodedisplay3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumodedisplay4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumodedisplay5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChangeCWGetPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumodedisplay6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumodedisplay7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCTX = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCRX = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCAbort = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnutuningind = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCTuningInd0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCTuningInd1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuecho = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCEchoControl0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCEchoControl1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnutones = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCTonesControl0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCTonesControl1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurfgain = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCRFGain0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCRFGain1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCRFGain2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCSetFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCSetFilterWidth0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCSetFilterWidth1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCSetFilterWidth2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTNCReset = New System.Windows.Forms.ToolStripMenuItem()
        Me.TinyFSKSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaudRate = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaudRate0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaudRate1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaudRate2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaudRate3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FSKPolarity = New System.Windows.Forms.ToolStripMenuItem()
        Me.FSKPolarityHigh = New System.Windows.Forms.ToolStripMenuItem()
        Me.FSKPolarityLow = New System.Windows.Forms.ToolStripMenuItem()
        Me.FSKPolarityNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.FSKPolarityReversed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfigMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyDiddle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyDiddleOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyDiddleOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyUOS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyUOSOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyUOSOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyAutoCRLF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyAutoCRLFOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWinkeyAutoCRLFOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSendCommandToInterface = New System.Windows.Forms.ToolStripMenuItem()
        Me.rtfTXContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuClearTX = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPasteText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearCommand = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuClearRX = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearTXText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearCommandWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextOutputDateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.CallTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SCQTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FldigiRXTextTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FldigiTRXStatus = New System.Windows.Forms.Timer(Me.components)
        Me.FldigiStatusTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CalltextContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCallTextClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCallTextCallClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSortOrder0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSortOrder1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.FigsTxt = New System.Windows.Forms.Panel()
        Me.SO2VTxDot = New System.Windows.Forms.Label()
        Me.lblMO = New System.Windows.Forms.Label()
        Me.lblfigs = New System.Windows.Forms.Label()
        Me.MouseOver = New System.Windows.Forms.Label()
        Me.FigsText = New System.Windows.Forms.Label()
        Me.TXDot = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TxRxframe = New System.Windows.Forms.TableLayoutPanel()
        Me.FldigiLockCtrl = New System.Windows.Forms.Button()
        Me.FldigiRevCtrl = New System.Windows.Forms.Button()
        Me.ClearRx = New System.Windows.Forms.Button()
        Me.cmdAbort = New System.Windows.Forms.Button()
        Me.MMTTYHamDefault = New System.Windows.Forms.Button()
        Me.cmdTX = New System.Windows.Forms.Button()
        Me.Alignbtn = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.Callsend = New System.Windows.Forms.Button()
        Me.Macro26 = New System.Windows.Forms.Button()
        Me.Calltext = New System.Windows.Forms.ListBox()
        Me.rtfTX = New System.Windows.Forms.RichTextBox()
        Me.Macroframe1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Macro5 = New System.Windows.Forms.Button()
        Me.Macro4 = New System.Windows.Forms.Button()
        Me.Macro1 = New System.Windows.Forms.Button()
        Me.Macro0 = New System.Windows.Forms.Button()
        Me.Macro7 = New System.Windows.Forms.Button()
        Me.Macro6 = New System.Windows.Forms.Button()
        Me.Macro2 = New System.Windows.Forms.Button()
        Me.Macro3 = New System.Windows.Forms.Button()
        Me.Macroframe2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Macro9 = New System.Windows.Forms.Button()
        Me.Macro10 = New System.Windows.Forms.Button()
        Me.Macro8 = New System.Windows.Forms.Button()
        Me.Macro11 = New System.Windows.Forms.Button()
        Me.Macro12 = New System.Windows.Forms.Button()
        Me.Macro15 = New System.Windows.Forms.Button()
        Me.Macro14 = New System.Windows.Forms.Button()
        Me.Macro13 = New System.Windows.Forms.Button()
        Me.Macroframe3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Macro18 = New System.Windows.Forms.Button()
        Me.Macro17 = New System.Windows.Forms.Button()
        Me.Macro16 = New System.Windows.Forms.Button()
        Me.Macro22 = New System.Windows.Forms.Button()
        Me.Macro19 = New System.Windows.Forms.Button()
        Me.Macro20 = New System.Windows.Forms.Button()
        Me.Macro21 = New System.Windows.Forms.Button()
        Me.Macro23 = New System.Windows.Forms.Button()
        Me.XMMR = New AxXMMTLib.AxXMMR()
        Me.rtfRX4 = New System.Windows.Forms.RichTextBox()
        Me.rtfRX0 = New System.Windows.Forms.RichTextBox()
        Me.rtfRX1 = New System.Windows.Forms.RichTextBox()
        Me.rtfRX2 = New System.Windows.Forms.RichTextBox()
        Me.rtfRX6 = New System.Windows.Forms.RichTextBox()
        Me.rtfRX3 = New System.Windows.Forms.RichTextBox()
        Me.Channelpause4 = New System.Windows.Forms.Label()
        Me.Channelpause3 = New System.Windows.Forms.Label()
        Me.Channelpause2 = New System.Windows.Forms.Label()
        Me.Channelpause1 = New System.Windows.Forms.Label()
        Me.Channelpause0 = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.Macro25 = New System.Windows.Forms.Button()
        Me.Macro24 = New System.Windows.Forms.Button()
        Me.Tuningind = New System.Windows.Forms.PictureBox()
        Me.PanelSplitter = New System.Windows.Forms.SplitContainer()
        Me.FraContainer = New System.Windows.Forms.Panel()
        Me.RXWindowHolder = New System.Windows.Forms.Panel()
        Me.XMMRStatus = New System.Windows.Forms.Timer(Me.components)
        Me.txtNanoInfo = New System.Windows.Forms.TextBox()
        Me.MenuStrip1.SuspendLayout()
        Me.rtfTXContextMenu.SuspendLayout()
        Me.mnuClearCommand.SuspendLayout()
        Me.CalltextContextMenuStrip.SuspendLayout()
        Me.FigsTxt.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TxRxframe.SuspendLayout()
        Me.Macroframe1.SuspendLayout()
        Me.Macroframe2.SuspendLayout()
        Me.Macroframe3.SuspendLayout()
        CType(Me.XMMR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tuningind, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelSplitter.Panel1.SuspendLayout()
        Me.PanelSplitter.Panel2.SuspendLayout()
        Me.PanelSplitter.SuspendLayout()
        Me.RXWindowHolder.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AutoSize = False
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetUpToolStripMenuItem, Me.InterfaceMenu, Me.mnuHelp, Me.mnuTNC, Me.TinyFSKSetup})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.MenuStrip1.Size = New System.Drawing.Size(1341, 32)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'SetUpToolStripMenuItem
        '
        Me.SetUpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings, Me.mnuAutoTRXUpdate, Me.mnuBringToForeground, Me.mnuSound, Me.mnuSetupMMTTY, Me.mnuAFCwithCQ, Me.mnuNetOnOffwithRun, Me.mnuHoverMode, Me.mnuRtClick, Me.mnuRtClickDontDropCall, Me.mnuSendTextFile, Me.mnuTextOutput, Me.DigitalCallStackingToolStripMenuItem, Me.mnuEnableRXWinCallPause, Me.AddRXWindowsToolStripMenuItem})
        Me.SetUpToolStripMenuItem.Name = "SetUpToolStripMenuItem"
        Me.SetUpToolStripMenuItem.Size = New System.Drawing.Size(49, 32)
        Me.SetUpToolStripMenuItem.Text = "Setup"
        '
        'mnuSettings
        '
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(328, 22)
        Me.mnuSettings.Text = "Settings"
        '
        'mnuAutoTRXUpdate
        '
        Me.mnuAutoTRXUpdate.Name = "mnuAutoTRXUpdate"
        Me.mnuAutoTRXUpdate.Size = New System.Drawing.Size(328, 22)
        Me.mnuAutoTRXUpdate.Text = "Turn Auto TRXUpdate On"
        '
        'mnuBringToForeground
        '
        Me.mnuBringToForeground.Name = "mnuBringToForeground"
        Me.mnuBringToForeground.Size = New System.Drawing.Size(328, 22)
        Me.mnuBringToForeground.Text = "Bring to foreground when made active"
        '
        'mnuSound
        '
        Me.mnuSound.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowRXMixer, Me.mnuShowTXMixer})
        Me.mnuSound.Name = "mnuSound"
        Me.mnuSound.Size = New System.Drawing.Size(328, 22)
        Me.mnuSound.Text = "Soundcard"
        '
        'mnuShowRXMixer
        '
        Me.mnuShowRXMixer.Name = "mnuShowRXMixer"
        Me.mnuShowRXMixer.Size = New System.Drawing.Size(120, 22)
        Me.mnuShowRXMixer.Tag = "0"
        Me.mnuShowRXMixer.Text = "RX Mixer"
        '
        'mnuShowTXMixer
        '
        Me.mnuShowTXMixer.Name = "mnuShowTXMixer"
        Me.mnuShowTXMixer.Size = New System.Drawing.Size(120, 22)
        Me.mnuShowTXMixer.Tag = "1"
        Me.mnuShowTXMixer.Text = "TX Mixer"
        '
        'mnuSetupMMTTY
        '
        Me.mnuSetupMMTTY.Name = "mnuSetupMMTTY"
        Me.mnuSetupMMTTY.Size = New System.Drawing.Size(328, 22)
        Me.mnuSetupMMTTY.Text = "Setup MMTTY"
        '
        'mnuAFCwithCQ
        '
        Me.mnuAFCwithCQ.Name = "mnuAFCwithCQ"
        Me.mnuAFCwithCQ.Size = New System.Drawing.Size(328, 22)
        Me.mnuAFCwithCQ.Text = "AFC On/Off with CQ"
        '
        'mnuNetOnOffwithRun
        '
        Me.mnuNetOnOffwithRun.Name = "mnuNetOnOffwithRun"
        Me.mnuNetOnOffwithRun.Size = New System.Drawing.Size(328, 22)
        Me.mnuNetOnOffwithRun.Text = "Net On/Off with Run Change"
        '
        'mnuHoverMode
        '
        Me.mnuHoverMode.Name = "mnuHoverMode"
        Me.mnuHoverMode.Size = New System.Drawing.Size(328, 22)
        Me.mnuHoverMode.Text = "Turn Hover Mode On/Off"
        '
        'mnuRtClick
        '
        Me.mnuRtClick.Name = "mnuRtClick"
        Me.mnuRtClick.Size = New System.Drawing.Size(328, 22)
        Me.mnuRtClick.Text = "Rt Click = Return NOT Menu"
        '
        'mnuRtClickDontDropCall
        '
        Me.mnuRtClickDontDropCall.Name = "mnuRtClickDontDropCall"
        Me.mnuRtClickDontDropCall.Size = New System.Drawing.Size(328, 22)
        Me.mnuRtClickDontDropCall.Text = "With RtClicked enabled Don't drop On-Deck call"
        '
        'mnuSendTextFile
        '
        Me.mnuSendTextFile.Name = "mnuSendTextFile"
        Me.mnuSendTextFile.Size = New System.Drawing.Size(328, 22)
        Me.mnuSendTextFile.Text = "Send Text File"
        '
        'mnuTextOutput
        '
        Me.mnuTextOutput.Name = "mnuTextOutput"
        Me.mnuTextOutput.Size = New System.Drawing.Size(328, 22)
        Me.mnuTextOutput.Text = "Output RX Window to text file"
        '
        'DigitalCallStackingToolStripMenuItem
        '
        Me.DigitalCallStackingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDigCallStackEnableFIFO, Me.mnuDigCallStackEnableLIFO, Me.mnuDigCallStackEnableFIFOMults, Me.mnuDigCallStackDisabled})
        Me.DigitalCallStackingToolStripMenuItem.Name = "DigitalCallStackingToolStripMenuItem"
        Me.DigitalCallStackingToolStripMenuItem.Size = New System.Drawing.Size(328, 22)
        Me.DigitalCallStackingToolStripMenuItem.Text = "Digital Call Stacking"
        '
        'mnuDigCallStackEnableFIFO
        '
        Me.mnuDigCallStackEnableFIFO.Name = "mnuDigCallStackEnableFIFO"
        Me.mnuDigCallStackEnableFIFO.Size = New System.Drawing.Size(227, 22)
        Me.mnuDigCallStackEnableFIFO.Text = "Enable using First In First Out"
        '
        'mnuDigCallStackEnableLIFO
        '
        Me.mnuDigCallStackEnableLIFO.Name = "mnuDigCallStackEnableLIFO"
        Me.mnuDigCallStackEnableLIFO.Size = New System.Drawing.Size(227, 22)
        Me.mnuDigCallStackEnableLIFO.Text = "Enable using Last in First Out"
        '
        'mnuDigCallStackEnableFIFOMults
        '
        Me.mnuDigCallStackEnableFIFOMults.Name = "mnuDigCallStackEnableFIFOMults"
        Me.mnuDigCallStackEnableFIFOMults.Size = New System.Drawing.Size(227, 22)
        Me.mnuDigCallStackEnableFIFOMults.Text = "Enable using FIFO Mults First"
        '
        'mnuDigCallStackDisabled
        '
        Me.mnuDigCallStackDisabled.Name = "mnuDigCallStackDisabled"
        Me.mnuDigCallStackDisabled.Size = New System.Drawing.Size(227, 22)
        Me.mnuDigCallStackDisabled.Text = "Disabled"
        '
        'mnuEnableRXWinCallPause
        '
        Me.mnuEnableRXWinCallPause.BackColor = System.Drawing.SystemColors.Control
        Me.mnuEnableRXWinCallPause.Name = "mnuEnableRXWinCallPause"
        Me.mnuEnableRXWinCallPause.Size = New System.Drawing.Size(328, 22)
        Me.mnuEnableRXWinCallPause.Text = "Use RX Window Callsign Pause Routines"
        '
        'AddRXWindowsToolStripMenuItem
        '
        Me.AddRXWindowsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEnableAttachedRXWins, Me.mnuOpenRXWindows})
        Me.AddRXWindowsToolStripMenuItem.Name = "AddRXWindowsToolStripMenuItem"
        Me.AddRXWindowsToolStripMenuItem.Size = New System.Drawing.Size(328, 22)
        Me.AddRXWindowsToolStripMenuItem.Text = "Add. RX Windows"
        '
        'mnuEnableAttachedRXWins
        '
        Me.mnuEnableAttachedRXWins.Name = "mnuEnableAttachedRXWins"
        Me.mnuEnableAttachedRXWins.Size = New System.Drawing.Size(247, 22)
        Me.mnuEnableAttachedRXWins.Text = "Enable Attached RX Windows"
        '
        'mnuOpenRXWindows
        '
        Me.mnuOpenRXWindows.Name = "mnuOpenRXWindows"
        Me.mnuOpenRXWindows.Size = New System.Drawing.Size(247, 22)
        Me.mnuOpenRXWindows.Text = "Open Add. RX Windows (4 avail.)"
        '
        'InterfaceMenu
        '
        Me.InterfaceMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnumodedisplay0, Me.mnumodedisplay1, Me.mnumodedisplay2, Me.mnumodedisplay3, Me.mnumodedisplay4, Me.mnumodedisplay5, Me.mnumodedisplay6, Me.mnumodedisplay7})
        Me.InterfaceMenu.Name = "InterfaceMenu"
        Me.InterfaceMenu.Size = New System.Drawing.Size(65, 32)
        Me.InterfaceMenu.Text = "Interface"
        '
        'mnumodedisplay0
        '
        Me.mnumodedisplay0.Name = "mnumodedisplay0"
        Me.mnumodedisplay0.Size = New System.Drawing.Size(139, 22)
        Me.mnumodedisplay0.Tag = "0"
        Me.mnumodedisplay0.Text = "MMVARI"
        '
        'mnumodedisplay1
        '
        Me.mnumodedisplay1.Name = "mnumodedisplay1"
        Me.mnumodedisplay1.Size = New System.Drawing.Size(139, 22)
        Me.mnumodedisplay1.Tag = "1"
        Me.mnumodedisplay1.Text = "MMTTY"
        '
        'mnumodedisplay2
        '
        Me.mnumodedisplay2.Name = "mnumodedisplay2"
        Me.mnumodedisplay2.Size = New System.Drawing.Size(139, 22)
        Me.mnumodedisplay2.Tag = "2"
        Me.mnumodedisplay2.Text = "Fldigi"
        '
        'mnumodedisplay3
        '
        Me.mnumodedisplay3.Name = "mnumodedisplay3"
        Me.mnumodedisplay3.Size = New System.Drawing.Size(139, 22)
        Me.mnumodedisplay3.Tag = "3"
        Me.mnumodedisplay3.Text = "Other (TNC)"
        '
        'mnumodedisplay4
        '
        Me.mnumodedisplay4.Name = "mnumodedisplay4"
        Me.mnumodedisplay4.Size = New System.Drawing.Size(139, 22)
        Me.mnumodedisplay4.Tag = "4"
        Me.mnumodedisplay4.Text = "Fldigi"
        '
        'mnumodedisplay5
        '
        Me.mnumodedisplay5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuChangeCWGetPath})
        Me.mnumodedisplay5.Name = "mnumodedisplay5"
        Me.mnumodedisplay5.Size = New System.Drawing.Size(139, 22)
        Me.mnumodedisplay5.Tag = "5"
        Me.mnumodedisplay5.Text = "CWGet"
        '
        'mnuChangeCWGetPath
        '
        Me.mnuChangeCWGetPath.Name = "mnuChangeCWGetPath"
        Me.mnuChangeCWGetPath.Size = New System.Drawing.Size(182, 22)
        Me.mnuChangeCWGetPath.Text = "Change CWGet Path"
        '
        'mnumodedisplay6
        '
        Me.mnumodedisplay6.Name = "mnumodedisplay6"
        Me.mnumodedisplay6.Size = New System.Drawing.Size(139, 22)
        Me.mnumodedisplay6.Tag = "6"
        Me.mnumodedisplay6.Text = "MRP40"
        '
        'mnumodedisplay7
        '
        Me.mnumodedisplay7.Name = "mnumodedisplay7"
        Me.mnumodedisplay7.Size = New System.Drawing.Size(139, 22)
        Me.mnumodedisplay7.Tag = "7"
        Me.mnumodedisplay7.Text = "WSJT-JTTY"
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 32)
        Me.mnuHelp.Text = "Help"
        '
        'mnuTNC
        '
        Me.mnuTNC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTNCTX, Me.mnuTNCRX, Me.mnuTNCAbort, Me.mnutuningind, Me.mnuecho, Me.mnutones, Me.mnurfgain, Me.mnuTNCSetFilter, Me.mnuTNCSetup, Me.mnuTNCReset})
        Me.mnuTNC.Name = "mnuTNC"
        Me.mnuTNC.Size = New System.Drawing.Size(43, 32)
        Me.mnuTNC.Text = "TNC"
        '
        'mnuTNCTX
        '
        Me.mnuTNCTX.Name = "mnuTNCTX"
        Me.mnuTNCTX.Size = New System.Drawing.Size(162, 22)
        Me.mnuTNCTX.Text = "TX"
        '
        'mnuTNCRX
        '
        Me.mnuTNCRX.Name = "mnuTNCRX"
        Me.mnuTNCRX.Size = New System.Drawing.Size(162, 22)
        Me.mnuTNCRX.Text = "RX"
        '
        'mnuTNCAbort
        '
        Me.mnuTNCAbort.Name = "mnuTNCAbort"
        Me.mnuTNCAbort.Size = New System.Drawing.Size(162, 22)
        Me.mnuTNCAbort.Text = "Abort"
        '
        'mnutuningind
        '
        Me.mnutuningind.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTNCTuningInd0, Me.mnuTNCTuningInd1})
        Me.mnutuningind.Name = "mnutuningind"
        Me.mnutuningind.Size = New System.Drawing.Size(162, 22)
        Me.mnutuningind.Text = "Tuning Indicator"
        '
        'mnuTNCTuningInd0
        '
        Me.mnuTNCTuningInd0.Name = "mnuTNCTuningInd0"
        Me.mnuTNCTuningInd0.Size = New System.Drawing.Size(91, 22)
        Me.mnuTNCTuningInd0.Tag = "0"
        Me.mnuTNCTuningInd0.Text = "On"
        '
        'mnuTNCTuningInd1
        '
        Me.mnuTNCTuningInd1.Name = "mnuTNCTuningInd1"
        Me.mnuTNCTuningInd1.Size = New System.Drawing.Size(91, 22)
        Me.mnuTNCTuningInd1.Tag = "1"
        Me.mnuTNCTuningInd1.Text = "Off"
        '
        'mnuecho
        '
        Me.mnuecho.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTNCEchoControl0, Me.mnuTNCEchoControl1})
        Me.mnuecho.Name = "mnuecho"
        Me.mnuecho.Size = New System.Drawing.Size(162, 22)
        Me.mnuecho.Text = "Echo"
        '
        'mnuTNCEchoControl0
        '
        Me.mnuTNCEchoControl0.Name = "mnuTNCEchoControl0"
        Me.mnuTNCEchoControl0.Size = New System.Drawing.Size(91, 22)
        Me.mnuTNCEchoControl0.Tag = "0"
        Me.mnuTNCEchoControl0.Text = "On"
        '
        'mnuTNCEchoControl1
        '
        Me.mnuTNCEchoControl1.Name = "mnuTNCEchoControl1"
        Me.mnuTNCEchoControl1.Size = New System.Drawing.Size(91, 22)
        Me.mnuTNCEchoControl1.Tag = "1"
        Me.mnuTNCEchoControl1.Text = "Off"
        '
        'mnutones
        '
        Me.mnutones.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTNCTonesControl0, Me.mnuTNCTonesControl1})
        Me.mnutones.Name = "mnutones"
        Me.mnutones.Size = New System.Drawing.Size(162, 22)
        Me.mnutones.Text = "Tones"
        '
        'mnuTNCTonesControl0
        '
        Me.mnuTNCTonesControl0.Name = "mnuTNCTonesControl0"
        Me.mnuTNCTonesControl0.Size = New System.Drawing.Size(114, 22)
        Me.mnuTNCTonesControl0.Tag = "0"
        Me.mnuTNCTonesControl0.Text = "Normal"
        '
        'mnuTNCTonesControl1
        '
        Me.mnuTNCTonesControl1.Name = "mnuTNCTonesControl1"
        Me.mnuTNCTonesControl1.Size = New System.Drawing.Size(114, 22)
        Me.mnuTNCTonesControl1.Tag = "1"
        Me.mnuTNCTonesControl1.Text = "Reverse"
        '
        'mnurfgain
        '
        Me.mnurfgain.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTNCRFGain0, Me.mnuTNCRFGain1, Me.mnuTNCRFGain2})
        Me.mnurfgain.Name = "mnurfgain"
        Me.mnurfgain.Size = New System.Drawing.Size(162, 22)
        Me.mnurfgain.Text = "RF Gain"
        '
        'mnuTNCRFGain0
        '
        Me.mnuTNCRFGain0.Name = "mnuTNCRFGain0"
        Me.mnuTNCRFGain0.Size = New System.Drawing.Size(111, 22)
        Me.mnuTNCRFGain0.Tag = "0"
        Me.mnuTNCRFGain0.Text = "0"
        '
        'mnuTNCRFGain1
        '
        Me.mnuTNCRFGain1.Name = "mnuTNCRFGain1"
        Me.mnuTNCRFGain1.Size = New System.Drawing.Size(111, 22)
        Me.mnuTNCRFGain1.Tag = "1"
        Me.mnuTNCRFGain1.Text = "+6 db"
        '
        'mnuTNCRFGain2
        '
        Me.mnuTNCRFGain2.Name = "mnuTNCRFGain2"
        Me.mnuTNCRFGain2.Size = New System.Drawing.Size(111, 22)
        Me.mnuTNCRFGain2.Tag = "2"
        Me.mnuTNCRFGain2.Text = "+12 db"
        '
        'mnuTNCSetFilter
        '
        Me.mnuTNCSetFilter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTNCSetFilterWidth0, Me.mnuTNCSetFilterWidth1, Me.mnuTNCSetFilterWidth2})
        Me.mnuTNCSetFilter.Name = "mnuTNCSetFilter"
        Me.mnuTNCSetFilter.Size = New System.Drawing.Size(162, 22)
        Me.mnuTNCSetFilter.Text = "Filter"
        '
        'mnuTNCSetFilterWidth0
        '
        Me.mnuTNCSetFilterWidth0.Name = "mnuTNCSetFilterWidth0"
        Me.mnuTNCSetFilterWidth0.Size = New System.Drawing.Size(140, 22)
        Me.mnuTNCSetFilterWidth0.Tag = "0"
        Me.mnuTNCSetFilterWidth0.Text = "Narrow 55hz"
        '
        'mnuTNCSetFilterWidth1
        '
        Me.mnuTNCSetFilterWidth1.Name = "mnuTNCSetFilterWidth1"
        Me.mnuTNCSetFilterWidth1.Size = New System.Drawing.Size(140, 22)
        Me.mnuTNCSetFilterWidth1.Tag = "1"
        Me.mnuTNCSetFilterWidth1.Text = "Mid 75hz"
        '
        'mnuTNCSetFilterWidth2
        '
        Me.mnuTNCSetFilterWidth2.Name = "mnuTNCSetFilterWidth2"
        Me.mnuTNCSetFilterWidth2.Size = New System.Drawing.Size(140, 22)
        Me.mnuTNCSetFilterWidth2.Tag = "2"
        Me.mnuTNCSetFilterWidth2.Text = "Wide 100hz"
        '
        'mnuTNCSetup
        '
        Me.mnuTNCSetup.Name = "mnuTNCSetup"
        Me.mnuTNCSetup.Size = New System.Drawing.Size(162, 22)
        Me.mnuTNCSetup.Text = "Setup TNC"
        '
        'mnuTNCReset
        '
        Me.mnuTNCReset.Name = "mnuTNCReset"
        Me.mnuTNCReset.Size = New System.Drawing.Size(162, 22)
        Me.mnuTNCReset.Text = "Hard Reset TNC"
        '
        'TinyFSKSetup
        '
        Me.TinyFSKSetup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BaudRate, Me.FSKPolarity, Me.mnuConfigMenu, Me.mnuWinkeyDiddle, Me.mnuWinkeyUOS, Me.mnuWinkeyAutoCRLF, Me.mnuSendCommandToInterface})
        Me.TinyFSKSetup.Name = "TinyFSKSetup"
        Me.TinyFSKSetup.Size = New System.Drawing.Size(94, 32)
        Me.TinyFSKSetup.Text = "TinyFSK Setup"
        '
        'BaudRate
        '
        Me.BaudRate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BaudRate0, Me.BaudRate1, Me.BaudRate2, Me.BaudRate3})
        Me.BaudRate.Name = "BaudRate"
        Me.BaudRate.Size = New System.Drawing.Size(223, 22)
        Me.BaudRate.Text = "Baud Rate"
        '
        'BaudRate0
        '
        Me.BaudRate0.Name = "BaudRate0"
        Me.BaudRate0.Size = New System.Drawing.Size(101, 22)
        Me.BaudRate0.Tag = "0"
        Me.BaudRate0.Text = "45.45"
        '
        'BaudRate1
        '
        Me.BaudRate1.Name = "BaudRate1"
        Me.BaudRate1.Size = New System.Drawing.Size(101, 22)
        Me.BaudRate1.Tag = "1"
        Me.BaudRate1.Text = "50"
        '
        'BaudRate2
        '
        Me.BaudRate2.Name = "BaudRate2"
        Me.BaudRate2.Size = New System.Drawing.Size(101, 22)
        Me.BaudRate2.Tag = "2"
        Me.BaudRate2.Text = "75"
        '
        'BaudRate3
        '
        Me.BaudRate3.Name = "BaudRate3"
        Me.BaudRate3.Size = New System.Drawing.Size(101, 22)
        Me.BaudRate3.Tag = "3"
        Me.BaudRate3.Text = "100"
        '
        'FSKPolarity
        '
        Me.FSKPolarity.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FSKPolarityHigh, Me.FSKPolarityLow, Me.FSKPolarityNormal, Me.FSKPolarityReversed})
        Me.FSKPolarity.Name = "FSKPolarity"
        Me.FSKPolarity.Size = New System.Drawing.Size(223, 22)
        Me.FSKPolarity.Text = "FSK Polarity"
        '
        'FSKPolarityHigh
        '
        Me.FSKPolarityHigh.Name = "FSKPolarityHigh"
        Me.FSKPolarityHigh.Size = New System.Drawing.Size(114, 22)
        Me.FSKPolarityHigh.Tag = "0"
        Me.FSKPolarityHigh.Text = "High"
        '
        'FSKPolarityLow
        '
        Me.FSKPolarityLow.Name = "FSKPolarityLow"
        Me.FSKPolarityLow.Size = New System.Drawing.Size(114, 22)
        Me.FSKPolarityLow.Tag = "1"
        Me.FSKPolarityLow.Text = "Low"
        '
        'FSKPolarityNormal
        '
        Me.FSKPolarityNormal.Name = "FSKPolarityNormal"
        Me.FSKPolarityNormal.Size = New System.Drawing.Size(114, 22)
        Me.FSKPolarityNormal.Tag = "2"
        Me.FSKPolarityNormal.Text = "Normal"
        '
        'FSKPolarityReversed
        '
        Me.FSKPolarityReversed.Name = "FSKPolarityReversed"
        Me.FSKPolarityReversed.Size = New System.Drawing.Size(114, 22)
        Me.FSKPolarityReversed.Tag = "3"
        Me.FSKPolarityReversed.Text = "Reverse"
        '
        'mnuConfigMenu
        '
        Me.mnuConfigMenu.Name = "mnuConfigMenu"
        Me.mnuConfigMenu.Size = New System.Drawing.Size(223, 22)
        Me.mnuConfigMenu.Text = "Configuration Menu"
        '
        'mnuWinkeyDiddle
        '
        Me.mnuWinkeyDiddle.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWinkeyDiddleOn, Me.mnuWinkeyDiddleOff})
        Me.mnuWinkeyDiddle.Name = "mnuWinkeyDiddle"
        Me.mnuWinkeyDiddle.Size = New System.Drawing.Size(223, 22)
        Me.mnuWinkeyDiddle.Text = "Diddle"
        '
        'mnuWinkeyDiddleOn
        '
        Me.mnuWinkeyDiddleOn.Name = "mnuWinkeyDiddleOn"
        Me.mnuWinkeyDiddleOn.Size = New System.Drawing.Size(91, 22)
        Me.mnuWinkeyDiddleOn.Tag = "0"
        Me.mnuWinkeyDiddleOn.Text = "On"
        '
        'mnuWinkeyDiddleOff
        '
        Me.mnuWinkeyDiddleOff.Name = "mnuWinkeyDiddleOff"
        Me.mnuWinkeyDiddleOff.Size = New System.Drawing.Size(91, 22)
        Me.mnuWinkeyDiddleOff.Tag = "1"
        Me.mnuWinkeyDiddleOff.Text = "Off"
        '
        'mnuWinkeyUOS
        '
        Me.mnuWinkeyUOS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWinkeyUOSOn, Me.mnuWinkeyUOSOff})
        Me.mnuWinkeyUOS.Name = "mnuWinkeyUOS"
        Me.mnuWinkeyUOS.Size = New System.Drawing.Size(223, 22)
        Me.mnuWinkeyUOS.Text = "UOS"
        '
        'mnuWinkeyUOSOn
        '
        Me.mnuWinkeyUOSOn.Name = "mnuWinkeyUOSOn"
        Me.mnuWinkeyUOSOn.Size = New System.Drawing.Size(91, 22)
        Me.mnuWinkeyUOSOn.Tag = "0"
        Me.mnuWinkeyUOSOn.Text = "On"
        '
        'mnuWinkeyUOSOff
        '
        Me.mnuWinkeyUOSOff.Name = "mnuWinkeyUOSOff"
        Me.mnuWinkeyUOSOff.Size = New System.Drawing.Size(91, 22)
        Me.mnuWinkeyUOSOff.Tag = "1"
        Me.mnuWinkeyUOSOff.Text = "Off"
        '
        'mnuWinkeyAutoCRLF
        '
        Me.mnuWinkeyAutoCRLF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWinkeyAutoCRLFOn, Me.mnuWinkeyAutoCRLFOff})
        Me.mnuWinkeyAutoCRLF.Name = "mnuWinkeyAutoCRLF"
        Me.mnuWinkeyAutoCRLF.Size = New System.Drawing.Size(223, 22)
        Me.mnuWinkeyAutoCRLF.Text = "Auto CR/LF"
        '
        'mnuWinkeyAutoCRLFOn
        '
        Me.mnuWinkeyAutoCRLFOn.Name = "mnuWinkeyAutoCRLFOn"
        Me.mnuWinkeyAutoCRLFOn.Size = New System.Drawing.Size(91, 22)
        Me.mnuWinkeyAutoCRLFOn.Tag = "0"
        Me.mnuWinkeyAutoCRLFOn.Text = "On"
        '
        'mnuWinkeyAutoCRLFOff
        '
        Me.mnuWinkeyAutoCRLFOff.Name = "mnuWinkeyAutoCRLFOff"
        Me.mnuWinkeyAutoCRLFOff.Size = New System.Drawing.Size(91, 22)
        Me.mnuWinkeyAutoCRLFOff.Tag = "1"
        Me.mnuWinkeyAutoCRLFOff.Text = "Off"
        '
        'mnuSendCommandToInterface
        '
        Me.mnuSendCommandToInterface.Name = "mnuSendCommandToInterface"
        Me.mnuSendCommandToInterface.Size = New System.Drawing.Size(223, 22)
        Me.mnuSendCommandToInterface.Text = "Send Command to Interface"
        '
        'rtfTXContextMenu
        '
        Me.rtfTXContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClearTX, Me.mnuPasteText})
        Me.rtfTXContextMenu.Name = "rtfTXContextMenu"
        Me.rtfTXContextMenu.Size = New System.Drawing.Size(119, 48)
        '
        'mnuClearTX
        '
        Me.mnuClearTX.Name = "mnuClearTX"
        Me.mnuClearTX.Size = New System.Drawing.Size(118, 22)
        Me.mnuClearTX.Text = "Clear TX"
        '
        'mnuPasteText
        '
        Me.mnuPasteText.Name = "mnuPasteText"
        Me.mnuPasteText.Size = New System.Drawing.Size(118, 22)
        Me.mnuPasteText.Text = "Paste"
        '
        'mnuClearCommand
        '
        Me.mnuClearCommand.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClearRX, Me.mnuClearTXText, Me.mnuClearCommandWindow})
        Me.mnuClearCommand.Name = "ContextMenuStrip1"
        Me.mnuClearCommand.Size = New System.Drawing.Size(162, 70)
        '
        'mnuClearRX
        '
        Me.mnuClearRX.Name = "mnuClearRX"
        Me.mnuClearRX.Size = New System.Drawing.Size(161, 22)
        Me.mnuClearRX.Text = "Clear RX"
        '
        'mnuClearTXText
        '
        Me.mnuClearTXText.Name = "mnuClearTXText"
        Me.mnuClearTXText.Size = New System.Drawing.Size(161, 22)
        Me.mnuClearTXText.Text = "Clear TX"
        '
        'mnuClearCommandWindow
        '
        Me.mnuClearCommandWindow.Name = "mnuClearCommandWindow"
        Me.mnuClearCommandWindow.Size = New System.Drawing.Size(161, 22)
        Me.mnuClearCommandWindow.Text = "Clear Command"
        '
        'TextOutputDateTimer
        '
        Me.TextOutputDateTimer.Interval = 60000
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 2000
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 3000
        '
        'CallTimer
        '
        Me.CallTimer.Interval = 1000
        '
        'FldigiRXTextTimer
        '
        Me.FldigiRXTextTimer.Interval = 300
        '
        'FldigiTRXStatus
        '
        Me.FldigiTRXStatus.Interval = 400
        '
        'FldigiStatusTimer
        '
        Me.FldigiStatusTimer.Interval = 500
        '
        'CalltextContextMenuStrip
        '
        Me.CalltextContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCallTextClear, Me.mnuCallTextCallClear, Me.SortOrderToolStripMenuItem})
        Me.CalltextContextMenuStrip.Name = "ContextMenuStrip1"
        Me.CalltextContextMenuStrip.Size = New System.Drawing.Size(170, 70)
        '
        'mnuCallTextClear
        '
        Me.mnuCallTextClear.Name = "mnuCallTextClear"
        Me.mnuCallTextClear.Size = New System.Drawing.Size(169, 22)
        Me.mnuCallTextClear.Text = "Clear List"
        '
        'mnuCallTextCallClear
        '
        Me.mnuCallTextCallClear.Name = "mnuCallTextCallClear"
        Me.mnuCallTextCallClear.Size = New System.Drawing.Size(169, 22)
        Me.mnuCallTextCallClear.Text = "Clear Selected call"
        '
        'SortOrderToolStripMenuItem
        '
        Me.SortOrderToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSortOrder0, Me.mnuSortOrder1})
        Me.SortOrderToolStripMenuItem.Name = "SortOrderToolStripMenuItem"
        Me.SortOrderToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.SortOrderToolStripMenuItem.Text = "Sort Order"
        '
        'mnuSortOrder0
        '
        Me.mnuSortOrder0.Name = "mnuSortOrder0"
        Me.mnuSortOrder0.Size = New System.Drawing.Size(157, 22)
        Me.mnuSortOrder0.Tag = "0"
        Me.mnuSortOrder0.Text = "Last In First Out"
        '
        'mnuSortOrder1
        '
        Me.mnuSortOrder1.Name = "mnuSortOrder1"
        Me.mnuSortOrder1.Size = New System.Drawing.Size(157, 22)
        Me.mnuSortOrder1.Tag = "1"
        Me.mnuSortOrder1.Text = "First In First Out"
        '
        'openFileDialog
        '
        Me.openFileDialog.FileName = "OpenFileDialog"
        '
        'FigsTxt
        '
        Me.FigsTxt.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FigsTxt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FigsTxt.Controls.Add(Me.SO2VTxDot)
        Me.FigsTxt.Controls.Add(Me.lblMO)
        Me.FigsTxt.Controls.Add(Me.lblfigs)
        Me.FigsTxt.Controls.Add(Me.MouseOver)
        Me.FigsTxt.Controls.Add(Me.FigsText)
        Me.FigsTxt.Controls.Add(Me.TXDot)
        Me.FigsTxt.Dock = System.Windows.Forms.DockStyle.Top
        Me.FigsTxt.Location = New System.Drawing.Point(0, 32)
        Me.FigsTxt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 0)
        Me.FigsTxt.Name = "FigsTxt"
        Me.FigsTxt.Size = New System.Drawing.Size(1341, 51)
        Me.FigsTxt.TabIndex = 45
        '
        'SO2VTxDot
        '
        Me.SO2VTxDot.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SO2VTxDot.BackColor = System.Drawing.Color.Red
        Me.SO2VTxDot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SO2VTxDot.ForeColor = System.Drawing.Color.White
        Me.SO2VTxDot.Location = New System.Drawing.Point(1298, 1)
        Me.SO2VTxDot.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SO2VTxDot.Name = "SO2VTxDot"
        Me.SO2VTxDot.Size = New System.Drawing.Size(38, 20)
        Me.SO2VTxDot.TabIndex = 5
        Me.SO2VTxDot.Text = "TX"
        Me.SO2VTxDot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SO2VTxDot.Visible = False
        '
        'lblMO
        '
        Me.lblMO.AutoSize = True
        Me.lblMO.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMO.Location = New System.Drawing.Point(358, 2)
        Me.lblMO.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMO.Name = "lblMO"
        Me.lblMO.Size = New System.Drawing.Size(87, 16)
        Me.lblMO.TabIndex = 4
        Me.lblMO.Text = "MouseOver"
        '
        'lblfigs
        '
        Me.lblfigs.AutoSize = True
        Me.lblfigs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfigs.Location = New System.Drawing.Point(49, 1)
        Me.lblfigs.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblfigs.Name = "lblfigs"
        Me.lblfigs.Size = New System.Drawing.Size(90, 16)
        Me.lblfigs.TabIndex = 3
        Me.lblfigs.Text = "Letters/Figs"
        '
        'MouseOver
        '
        Me.MouseOver.BackColor = System.Drawing.Color.White
        Me.MouseOver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MouseOver.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MouseOver.ForeColor = System.Drawing.Color.White
        Me.MouseOver.Location = New System.Drawing.Point(358, 22)
        Me.MouseOver.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.MouseOver.Name = "MouseOver"
        Me.MouseOver.Size = New System.Drawing.Size(341, 23)
        Me.MouseOver.TabIndex = 2
        '
        'FigsText
        '
        Me.FigsText.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FigsText.BackColor = System.Drawing.Color.White
        Me.FigsText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FigsText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FigsText.ForeColor = System.Drawing.Color.Black
        Me.FigsText.Location = New System.Drawing.Point(4, 22)
        Me.FigsText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FigsText.Name = "FigsText"
        Me.FigsText.Size = New System.Drawing.Size(344, 23)
        Me.FigsText.TabIndex = 1
        '
        'TXDot
        '
        Me.TXDot.BackColor = System.Drawing.Color.Red
        Me.TXDot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TXDot.ForeColor = System.Drawing.Color.White
        Me.TXDot.Location = New System.Drawing.Point(4, 1)
        Me.TXDot.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TXDot.Name = "TXDot"
        Me.TXDot.Size = New System.Drawing.Size(38, 20)
        Me.TXDot.TabIndex = 0
        Me.TXDot.Text = "TX"
        Me.TXDot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.AutoSize = True
        Me.Panel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel2.BackColor = System.Drawing.Color.Red
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.TxRxframe)
        Me.Panel2.Controls.Add(Me.cmdClear)
        Me.Panel2.Controls.Add(Me.Callsend)
        Me.Panel2.Controls.Add(Me.Macro26)
        Me.Panel2.Controls.Add(Me.Calltext)
        Me.Panel2.Controls.Add(Me.rtfTX)
        Me.Panel2.Controls.Add(Me.Macroframe1)
        Me.Panel2.Controls.Add(Me.Macroframe2)
        Me.Panel2.Controls.Add(Me.Macroframe3)
        Me.Panel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(0, 468)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1013, 160)
        Me.Panel2.TabIndex = 46
        '
        'TxRxframe
        '
        Me.TxRxframe.ColumnCount = 8
        Me.TxRxframe.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TxRxframe.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TxRxframe.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TxRxframe.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TxRxframe.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TxRxframe.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TxRxframe.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TxRxframe.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TxRxframe.Controls.Add(Me.FldigiLockCtrl, 6, 0)
        Me.TxRxframe.Controls.Add(Me.FldigiRevCtrl, 7, 0)
        Me.TxRxframe.Controls.Add(Me.ClearRx, 0, 0)
        Me.TxRxframe.Controls.Add(Me.cmdAbort, 4, 0)
        Me.TxRxframe.Controls.Add(Me.MMTTYHamDefault, 5, 0)
        Me.TxRxframe.Controls.Add(Me.cmdTX, 3, 0)
        Me.TxRxframe.Controls.Add(Me.Alignbtn, 2, 0)
        Me.TxRxframe.Location = New System.Drawing.Point(1, 52)
        Me.TxRxframe.Margin = New System.Windows.Forms.Padding(0)
        Me.TxRxframe.Name = "TxRxframe"
        Me.TxRxframe.RowCount = 1
        Me.TxRxframe.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TxRxframe.Size = New System.Drawing.Size(570, 26)
        Me.TxRxframe.TabIndex = 39
        '
        'FldigiLockCtrl
        '
        Me.FldigiLockCtrl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FldigiLockCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.FldigiLockCtrl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FldigiLockCtrl.Location = New System.Drawing.Point(426, 0)
        Me.FldigiLockCtrl.Margin = New System.Windows.Forms.Padding(0)
        Me.FldigiLockCtrl.Name = "FldigiLockCtrl"
        Me.FldigiLockCtrl.Size = New System.Drawing.Size(71, 26)
        Me.FldigiLockCtrl.TabIndex = 5
        Me.FldigiLockCtrl.Text = "Lock"
        Me.ToolTip.SetToolTip(Me.FldigiLockCtrl, "Lock")
        Me.FldigiLockCtrl.UseVisualStyleBackColor = False
        '
        'FldigiRevCtrl
        '
        Me.FldigiRevCtrl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FldigiRevCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.FldigiRevCtrl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FldigiRevCtrl.Location = New System.Drawing.Point(497, 0)
        Me.FldigiRevCtrl.Margin = New System.Windows.Forms.Padding(0)
        Me.FldigiRevCtrl.Name = "FldigiRevCtrl"
        Me.FldigiRevCtrl.Size = New System.Drawing.Size(73, 26)
        Me.FldigiRevCtrl.TabIndex = 6
        Me.FldigiRevCtrl.Text = "Rev"
        Me.ToolTip.SetToolTip(Me.FldigiRevCtrl, "Reverse")
        Me.FldigiRevCtrl.UseVisualStyleBackColor = False
        '
        'ClearRx
        '
        Me.ClearRx.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearRx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClearRx.Location = New System.Drawing.Point(0, 0)
        Me.ClearRx.Margin = New System.Windows.Forms.Padding(0)
        Me.ClearRx.Name = "ClearRx"
        Me.ClearRx.Size = New System.Drawing.Size(71, 26)
        Me.ClearRx.TabIndex = 1
        Me.ClearRx.Text = "Clr RX"
        Me.ToolTip.SetToolTip(Me.ClearRx, "Clear Rx Pane")
        Me.ClearRx.UseVisualStyleBackColor = True
        '
        'cmdAbort
        '
        Me.cmdAbort.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAbort.BackColor = System.Drawing.Color.LimeGreen
        Me.cmdAbort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbort.Location = New System.Drawing.Point(284, 0)
        Me.cmdAbort.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(71, 26)
        Me.cmdAbort.TabIndex = 10
        Me.cmdAbort.Text = "RX"
        Me.ToolTip.SetToolTip(Me.cmdAbort, "Rx")
        Me.cmdAbort.UseVisualStyleBackColor = False
        '
        'MMTTYHamDefault
        '
        Me.MMTTYHamDefault.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MMTTYHamDefault.BackColor = System.Drawing.SystemColors.Control
        Me.MMTTYHamDefault.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMTTYHamDefault.Location = New System.Drawing.Point(355, 0)
        Me.MMTTYHamDefault.Margin = New System.Windows.Forms.Padding(0)
        Me.MMTTYHamDefault.Name = "MMTTYHamDefault"
        Me.MMTTYHamDefault.Size = New System.Drawing.Size(71, 26)
        Me.MMTTYHamDefault.TabIndex = 11
        Me.MMTTYHamDefault.Text = "Ham"
        Me.ToolTip.SetToolTip(Me.MMTTYHamDefault, "Ham")
        Me.MMTTYHamDefault.UseVisualStyleBackColor = False
        '
        'cmdTX
        '
        Me.cmdTX.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTX.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTX.Location = New System.Drawing.Point(213, 0)
        Me.cmdTX.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdTX.Name = "cmdTX"
        Me.cmdTX.Size = New System.Drawing.Size(71, 26)
        Me.cmdTX.TabIndex = 9
        Me.cmdTX.Text = "TX"
        Me.ToolTip.SetToolTip(Me.cmdTX, "Tx")
        Me.cmdTX.UseVisualStyleBackColor = False
        '
        'Alignbtn
        '
        Me.Alignbtn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Alignbtn.BackColor = System.Drawing.SystemColors.Control
        Me.Alignbtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Alignbtn.Location = New System.Drawing.Point(142, 0)
        Me.Alignbtn.Margin = New System.Windows.Forms.Padding(0)
        Me.Alignbtn.Name = "Alignbtn"
        Me.Alignbtn.Size = New System.Drawing.Size(71, 26)
        Me.Alignbtn.TabIndex = 8
        Me.Alignbtn.Text = "Align"
        Me.ToolTip.SetToolTip(Me.Alignbtn, "Align")
        Me.Alignbtn.UseVisualStyleBackColor = False
        '
        'cmdClear
        '
        Me.cmdClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.Location = New System.Drawing.Point(645, 132)
        Me.cmdClear.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(55, 26)
        Me.cmdClear.TabIndex = 37
        Me.cmdClear.Text = "CLR"
        Me.ToolTip.SetToolTip(Me.cmdClear, "Clear")
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'Callsend
        '
        Me.Callsend.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Callsend.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Callsend.Location = New System.Drawing.Point(586, 132)
        Me.Callsend.Margin = New System.Windows.Forms.Padding(0)
        Me.Callsend.Name = "Callsend"
        Me.Callsend.Size = New System.Drawing.Size(55, 26)
        Me.Callsend.TabIndex = 36
        Me.Callsend.Text = "Grab"
        Me.ToolTip.SetToolTip(Me.Callsend, "Grab")
        Me.Callsend.UseVisualStyleBackColor = False
        '
        'Macro26
        '
        Me.Macro26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro26.Location = New System.Drawing.Point(939, 28)
        Me.Macro26.Margin = New System.Windows.Forms.Padding(4)
        Me.Macro26.Name = "Macro26"
        Me.Macro26.Size = New System.Drawing.Size(68, 26)
        Me.Macro26.TabIndex = 65
        Me.Macro26.Tag = "26"
        Me.Macro26.UseVisualStyleBackColor = True
        Me.Macro26.Visible = False
        '
        'Calltext
        '
        Me.Calltext.ContextMenuStrip = Me.CalltextContextMenuStrip
        Me.Calltext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Calltext.FormattingEnabled = True
        Me.Calltext.IntegralHeight = False
        Me.Calltext.Location = New System.Drawing.Point(586, 9)
        Me.Calltext.Margin = New System.Windows.Forms.Padding(0)
        Me.Calltext.Name = "Calltext"
        Me.Calltext.Size = New System.Drawing.Size(115, 119)
        Me.Calltext.TabIndex = 35
        '
        'rtfTX
        '
        Me.rtfTX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rtfTX.ContextMenuStrip = Me.rtfTXContextMenu
        Me.rtfTX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfTX.Location = New System.Drawing.Point(1, 9)
        Me.rtfTX.Margin = New System.Windows.Forms.Padding(4)
        Me.rtfTX.Name = "rtfTX"
        Me.rtfTX.ShowSelectionMargin = True
        Me.rtfTX.Size = New System.Drawing.Size(583, 46)
        Me.rtfTX.TabIndex = 34
        Me.rtfTX.Text = ""
        '
        'Macroframe1
        '
        Me.Macroframe1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Macroframe1.ColumnCount = 8
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.Macroframe1.Controls.Add(Me.Macro5, 5, 0)
        Me.Macroframe1.Controls.Add(Me.Macro4, 4, 0)
        Me.Macroframe1.Controls.Add(Me.Macro1, 1, 0)
        Me.Macroframe1.Controls.Add(Me.Macro0, 0, 0)
        Me.Macroframe1.Controls.Add(Me.Macro7, 7, 0)
        Me.Macroframe1.Controls.Add(Me.Macro6, 6, 0)
        Me.Macroframe1.Controls.Add(Me.Macro2, 2, 0)
        Me.Macroframe1.Controls.Add(Me.Macro3, 3, 0)
        Me.Macroframe1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.Macroframe1.Location = New System.Drawing.Point(1, 79)
        Me.Macroframe1.Margin = New System.Windows.Forms.Padding(0)
        Me.Macroframe1.Name = "Macroframe1"
        Me.Macroframe1.RowCount = 1
        Me.Macroframe1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Macroframe1.Size = New System.Drawing.Size(570, 26)
        Me.Macroframe1.TabIndex = 4
        '
        'Macro5
        '
        Me.Macro5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro5.Location = New System.Drawing.Point(355, 0)
        Me.Macro5.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro5.Name = "Macro5"
        Me.Macro5.Size = New System.Drawing.Size(71, 26)
        Me.Macro5.TabIndex = 42
        Me.Macro5.Tag = "5"
        Me.Macro5.UseVisualStyleBackColor = True
        '
        'Macro4
        '
        Me.Macro4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro4.Location = New System.Drawing.Point(284, 0)
        Me.Macro4.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro4.Name = "Macro4"
        Me.Macro4.Size = New System.Drawing.Size(71, 26)
        Me.Macro4.TabIndex = 44
        Me.Macro4.Tag = "4"
        Me.Macro4.UseVisualStyleBackColor = True
        '
        'Macro1
        '
        Me.Macro1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro1.Location = New System.Drawing.Point(71, 0)
        Me.Macro1.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro1.Name = "Macro1"
        Me.Macro1.Size = New System.Drawing.Size(71, 26)
        Me.Macro1.TabIndex = 38
        Me.Macro1.Tag = "1"
        Me.Macro1.UseVisualStyleBackColor = True
        '
        'Macro0
        '
        Me.Macro0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro0.BackColor = System.Drawing.SystemColors.Control
        Me.Macro0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro0.Location = New System.Drawing.Point(0, 0)
        Me.Macro0.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro0.Name = "Macro0"
        Me.Macro0.Size = New System.Drawing.Size(71, 26)
        Me.Macro0.TabIndex = 42
        Me.Macro0.Tag = "0"
        Me.Macro0.UseVisualStyleBackColor = False
        '
        'Macro7
        '
        Me.Macro7.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro7.Location = New System.Drawing.Point(497, 0)
        Me.Macro7.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro7.Name = "Macro7"
        Me.Macro7.Size = New System.Drawing.Size(73, 26)
        Me.Macro7.TabIndex = 41
        Me.Macro7.Tag = "7"
        Me.Macro7.UseVisualStyleBackColor = True
        '
        'Macro6
        '
        Me.Macro6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro6.BackColor = System.Drawing.SystemColors.Control
        Me.Macro6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro6.Location = New System.Drawing.Point(426, 0)
        Me.Macro6.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro6.Name = "Macro6"
        Me.Macro6.Size = New System.Drawing.Size(71, 26)
        Me.Macro6.TabIndex = 43
        Me.Macro6.Tag = "6"
        Me.Macro6.UseVisualStyleBackColor = False
        '
        'Macro2
        '
        Me.Macro2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro2.Location = New System.Drawing.Point(142, 0)
        Me.Macro2.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro2.Name = "Macro2"
        Me.Macro2.Size = New System.Drawing.Size(71, 26)
        Me.Macro2.TabIndex = 45
        Me.Macro2.Tag = "2"
        Me.Macro2.UseVisualStyleBackColor = True
        '
        'Macro3
        '
        Me.Macro3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro3.Location = New System.Drawing.Point(213, 0)
        Me.Macro3.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro3.Name = "Macro3"
        Me.Macro3.Size = New System.Drawing.Size(71, 26)
        Me.Macro3.TabIndex = 43
        Me.Macro3.Tag = "3"
        Me.Macro3.UseVisualStyleBackColor = True
        '
        'Macroframe2
        '
        Me.Macroframe2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Macroframe2.ColumnCount = 8
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.Macroframe2.Controls.Add(Me.Macro9, 1, 0)
        Me.Macroframe2.Controls.Add(Me.Macro10, 2, 0)
        Me.Macroframe2.Controls.Add(Me.Macro8, 0, 0)
        Me.Macroframe2.Controls.Add(Me.Macro11, 3, 0)
        Me.Macroframe2.Controls.Add(Me.Macro12, 4, 0)
        Me.Macroframe2.Controls.Add(Me.Macro15, 7, 0)
        Me.Macroframe2.Controls.Add(Me.Macro14, 6, 0)
        Me.Macroframe2.Controls.Add(Me.Macro13, 5, 0)
        Me.Macroframe2.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.Macroframe2.Location = New System.Drawing.Point(1, 105)
        Me.Macroframe2.Margin = New System.Windows.Forms.Padding(0)
        Me.Macroframe2.Name = "Macroframe2"
        Me.Macroframe2.RowCount = 1
        Me.Macroframe2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Macroframe2.Size = New System.Drawing.Size(570, 26)
        Me.Macroframe2.TabIndex = 4
        '
        'Macro9
        '
        Me.Macro9.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro9.Location = New System.Drawing.Point(71, 0)
        Me.Macro9.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro9.Name = "Macro9"
        Me.Macro9.Size = New System.Drawing.Size(71, 26)
        Me.Macro9.TabIndex = 38
        Me.Macro9.Tag = "9"
        Me.Macro9.UseVisualStyleBackColor = True
        '
        'Macro10
        '
        Me.Macro10.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro10.Location = New System.Drawing.Point(142, 0)
        Me.Macro10.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro10.Name = "Macro10"
        Me.Macro10.Size = New System.Drawing.Size(71, 26)
        Me.Macro10.TabIndex = 39
        Me.Macro10.Tag = "10"
        Me.Macro10.UseVisualStyleBackColor = True
        '
        'Macro8
        '
        Me.Macro8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro8.Location = New System.Drawing.Point(0, 0)
        Me.Macro8.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro8.Name = "Macro8"
        Me.Macro8.Size = New System.Drawing.Size(71, 26)
        Me.Macro8.TabIndex = 37
        Me.Macro8.Tag = "8"
        Me.Macro8.UseVisualStyleBackColor = True
        '
        'Macro11
        '
        Me.Macro11.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro11.Location = New System.Drawing.Point(213, 0)
        Me.Macro11.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro11.Name = "Macro11"
        Me.Macro11.Size = New System.Drawing.Size(71, 26)
        Me.Macro11.TabIndex = 42
        Me.Macro11.Tag = "11"
        Me.Macro11.UseVisualStyleBackColor = True
        '
        'Macro12
        '
        Me.Macro12.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro12.Location = New System.Drawing.Point(284, 0)
        Me.Macro12.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro12.Name = "Macro12"
        Me.Macro12.Size = New System.Drawing.Size(71, 26)
        Me.Macro12.TabIndex = 40
        Me.Macro12.Tag = "12"
        Me.Macro12.UseVisualStyleBackColor = True
        '
        'Macro15
        '
        Me.Macro15.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro15.Location = New System.Drawing.Point(497, 0)
        Me.Macro15.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro15.Name = "Macro15"
        Me.Macro15.Size = New System.Drawing.Size(73, 26)
        Me.Macro15.TabIndex = 44
        Me.Macro15.Tag = "15"
        Me.Macro15.UseVisualStyleBackColor = True
        '
        'Macro14
        '
        Me.Macro14.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro14.Location = New System.Drawing.Point(426, 0)
        Me.Macro14.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro14.Name = "Macro14"
        Me.Macro14.Size = New System.Drawing.Size(71, 26)
        Me.Macro14.TabIndex = 40
        Me.Macro14.Tag = "14"
        Me.Macro14.UseVisualStyleBackColor = True
        '
        'Macro13
        '
        Me.Macro13.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro13.Location = New System.Drawing.Point(355, 0)
        Me.Macro13.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro13.Name = "Macro13"
        Me.Macro13.Size = New System.Drawing.Size(71, 26)
        Me.Macro13.TabIndex = 39
        Me.Macro13.Tag = "13"
        Me.Macro13.UseVisualStyleBackColor = True
        '
        'Macroframe3
        '
        Me.Macroframe3.ColumnCount = 8
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.Macroframe3.Controls.Add(Me.Macro18, 2, 0)
        Me.Macroframe3.Controls.Add(Me.Macro17, 1, 0)
        Me.Macroframe3.Controls.Add(Me.Macro16, 0, 0)
        Me.Macroframe3.Controls.Add(Me.Macro22, 6, 0)
        Me.Macroframe3.Controls.Add(Me.Macro19, 3, 0)
        Me.Macroframe3.Controls.Add(Me.Macro20, 4, 0)
        Me.Macroframe3.Controls.Add(Me.Macro21, 5, 0)
        Me.Macroframe3.Controls.Add(Me.Macro23, 7, 0)
        Me.Macroframe3.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.Macroframe3.Location = New System.Drawing.Point(1, 131)
        Me.Macroframe3.Margin = New System.Windows.Forms.Padding(0)
        Me.Macroframe3.Name = "Macroframe3"
        Me.Macroframe3.RowCount = 1
        Me.Macroframe3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Macroframe3.Size = New System.Drawing.Size(570, 26)
        Me.Macroframe3.TabIndex = 4
        '
        'Macro18
        '
        Me.Macro18.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro18.Location = New System.Drawing.Point(142, 0)
        Me.Macro18.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro18.Name = "Macro18"
        Me.Macro18.Size = New System.Drawing.Size(71, 26)
        Me.Macro18.TabIndex = 48
        Me.Macro18.Tag = "18"
        Me.Macro18.UseVisualStyleBackColor = True
        '
        'Macro17
        '
        Me.Macro17.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro17.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Macro17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro17.Location = New System.Drawing.Point(71, 0)
        Me.Macro17.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro17.Name = "Macro17"
        Me.Macro17.Size = New System.Drawing.Size(71, 26)
        Me.Macro17.TabIndex = 47
        Me.Macro17.Tag = "17"
        Me.Macro17.UseVisualStyleBackColor = True
        '
        'Macro16
        '
        Me.Macro16.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro16.Location = New System.Drawing.Point(0, 0)
        Me.Macro16.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro16.Name = "Macro16"
        Me.Macro16.Size = New System.Drawing.Size(71, 26)
        Me.Macro16.TabIndex = 41
        Me.Macro16.Tag = "16"
        Me.Macro16.Text = "Shrt CQ"
        Me.Macro16.UseVisualStyleBackColor = True
        '
        'Macro22
        '
        Me.Macro22.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro22.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro22.Location = New System.Drawing.Point(426, 0)
        Me.Macro22.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro22.Name = "Macro22"
        Me.Macro22.Size = New System.Drawing.Size(71, 26)
        Me.Macro22.TabIndex = 45
        Me.Macro22.Tag = "22"
        Me.Macro22.UseVisualStyleBackColor = True
        '
        'Macro19
        '
        Me.Macro19.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro19.Location = New System.Drawing.Point(213, 0)
        Me.Macro19.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro19.Name = "Macro19"
        Me.Macro19.Size = New System.Drawing.Size(71, 26)
        Me.Macro19.TabIndex = 41
        Me.Macro19.Tag = "19"
        Me.Macro19.UseVisualStyleBackColor = True
        '
        'Macro20
        '
        Me.Macro20.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro20.Location = New System.Drawing.Point(284, 0)
        Me.Macro20.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro20.Name = "Macro20"
        Me.Macro20.Size = New System.Drawing.Size(71, 26)
        Me.Macro20.TabIndex = 43
        Me.Macro20.Tag = "20"
        Me.Macro20.UseVisualStyleBackColor = True
        '
        'Macro21
        '
        Me.Macro21.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro21.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro21.Location = New System.Drawing.Point(355, 0)
        Me.Macro21.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro21.Name = "Macro21"
        Me.Macro21.Size = New System.Drawing.Size(71, 26)
        Me.Macro21.TabIndex = 44
        Me.Macro21.Tag = "21"
        Me.Macro21.UseVisualStyleBackColor = True
        '
        'Macro23
        '
        Me.Macro23.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro23.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Macro23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro23.Location = New System.Drawing.Point(497, 0)
        Me.Macro23.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro23.Name = "Macro23"
        Me.Macro23.Size = New System.Drawing.Size(73, 26)
        Me.Macro23.TabIndex = 46
        Me.Macro23.Tag = "23"
        Me.Macro23.UseVisualStyleBackColor = True
        '
        'XMMR
        '
        Me.XMMR.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.XMMR.Enabled = True
        Me.XMMR.Location = New System.Drawing.Point(1058, 538)
        Me.XMMR.Margin = New System.Windows.Forms.Padding(4)
        Me.XMMR.Name = "XMMR"
        Me.XMMR.OcxState = CType(resources.GetObject("XMMR.OcxState"), System.Windows.Forms.AxHost.State)
        Me.XMMR.Size = New System.Drawing.Size(125, 81)
        Me.XMMR.TabIndex = 64
        Me.XMMR.Visible = False
        '
        'rtfRX4
        '
        Me.rtfRX4.AutoWordSelection = True
        Me.rtfRX4.BackColor = System.Drawing.Color.White
        Me.rtfRX4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtfRX4.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.rtfRX4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfRX4.HideSelection = False
        Me.rtfRX4.Location = New System.Drawing.Point(791, -30)
        Me.rtfRX4.Margin = New System.Windows.Forms.Padding(0)
        Me.rtfRX4.MaxLength = 8000
        Me.rtfRX4.Name = "rtfRX4"
        Me.rtfRX4.Size = New System.Drawing.Size(488, 134)
        Me.rtfRX4.TabIndex = 64
        Me.rtfRX4.Tag = "4"
        Me.rtfRX4.Text = ""
        Me.rtfRX4.WordWrap = False
        '
        'rtfRX0
        '
        Me.rtfRX0.AutoWordSelection = True
        Me.rtfRX0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtfRX0.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtfRX0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfRX0.HideSelection = False
        Me.rtfRX0.Location = New System.Drawing.Point(672, -98)
        Me.rtfRX0.Margin = New System.Windows.Forms.Padding(0)
        Me.rtfRX0.MaxLength = 8000
        Me.rtfRX0.Name = "rtfRX0"
        Me.rtfRX0.Size = New System.Drawing.Size(973, 160)
        Me.rtfRX0.TabIndex = 61
        Me.rtfRX0.Tag = "0"
        Me.rtfRX0.Text = ""
        Me.rtfRX0.WordWrap = False
        '
        'rtfRX1
        '
        Me.rtfRX1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtfRX1.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtfRX1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfRX1.HideSelection = False
        Me.rtfRX1.Location = New System.Drawing.Point(731, GWL_Style)
        Me.rtfRX1.Margin = New System.Windows.Forms.Padding(0)
        Me.rtfRX1.MaxLength = 8000
        Me.rtfRX1.Name = "rtfRX1"
        Me.rtfRX1.Size = New System.Drawing.Size(1196, 164)
        Me.rtfRX1.TabIndex = 59
        Me.rtfRX1.Tag = "1"
        Me.rtfRX1.Text = ""
        '
        'rtfRX2
        '
        Me.rtfRX2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rtfRX2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtfRX2.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtfRX2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfRX2.HideSelection = False
        Me.rtfRX2.Location = New System.Drawing.Point(1098, -92)
        Me.rtfRX2.Margin = New System.Windows.Forms.Padding(0)
        Me.rtfRX2.MaxLength = 8000
        Me.rtfRX2.Name = "rtfRX2"
        Me.rtfRX2.Size = New System.Drawing.Size(666, 164)
        Me.rtfRX2.TabIndex = 62
        Me.rtfRX2.Tag = "2"
        Me.rtfRX2.Text = ""
        '
        'rtfRX6
        '
        Me.rtfRX6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtfRX6.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtfRX6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfRX6.HideSelection = False
        Me.rtfRX6.Location = New System.Drawing.Point(456, 129)
        Me.rtfRX6.Margin = New System.Windows.Forms.Padding(0)
        Me.rtfRX6.MaxLength = 8000
        Me.rtfRX6.Name = "rtfRX6"
        Me.rtfRX6.Size = New System.Drawing.Size(666, 164)
        Me.rtfRX6.TabIndex = 74
        Me.rtfRX6.Tag = "6"
        Me.rtfRX6.Text = ""
        '
        'rtfRX3
        '
        Me.rtfRX3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtfRX3.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtfRX3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfRX3.HideSelection = False
        Me.rtfRX3.Location = New System.Drawing.Point(839, 439)
        Me.rtfRX3.Margin = New System.Windows.Forms.Padding(0)
        Me.rtfRX3.MaxLength = 8000
        Me.rtfRX3.Name = "rtfRX3"
        Me.rtfRX3.Size = New System.Drawing.Size(370, 149)
        Me.rtfRX3.TabIndex = 62
        Me.rtfRX3.Tag = "3"
        Me.rtfRX3.Text = ""
        '
        'Channelpause4
        '
        Me.Channelpause4.BackColor = System.Drawing.Color.Lime
        Me.Channelpause4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Channelpause4.Location = New System.Drawing.Point(732, 212)
        Me.Channelpause4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Channelpause4.Name = "Channelpause4"
        Me.Channelpause4.Size = New System.Drawing.Size(18, 166)
        Me.Channelpause4.TabIndex = 71
        Me.Channelpause4.Tag = "4"
        Me.Channelpause4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Channelpause3
        '
        Me.Channelpause3.BackColor = System.Drawing.Color.Lime
        Me.Channelpause3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Channelpause3.Location = New System.Drawing.Point(712, 212)
        Me.Channelpause3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Channelpause3.Name = "Channelpause3"
        Me.Channelpause3.Size = New System.Drawing.Size(18, 166)
        Me.Channelpause3.TabIndex = 70
        Me.Channelpause3.Tag = "3"
        Me.Channelpause3.Text = "3"
        Me.Channelpause3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Channelpause2
        '
        Me.Channelpause2.BackColor = System.Drawing.Color.Lime
        Me.Channelpause2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Channelpause2.Location = New System.Drawing.Point(692, 212)
        Me.Channelpause2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Channelpause2.Name = "Channelpause2"
        Me.Channelpause2.Size = New System.Drawing.Size(18, 166)
        Me.Channelpause2.TabIndex = 69
        Me.Channelpause2.Tag = "2"
        Me.Channelpause2.Text = "2"
        Me.Channelpause2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Channelpause1
        '
        Me.Channelpause1.BackColor = System.Drawing.Color.Lime
        Me.Channelpause1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Channelpause1.Location = New System.Drawing.Point(672, 212)
        Me.Channelpause1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Channelpause1.Name = "Channelpause1"
        Me.Channelpause1.Size = New System.Drawing.Size(18, 166)
        Me.Channelpause1.TabIndex = 68
        Me.Channelpause1.Tag = "1"
        Me.Channelpause1.Text = "1"
        Me.Channelpause1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Channelpause0
        '
        Me.Channelpause0.BackColor = System.Drawing.Color.Lime
        Me.Channelpause0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Channelpause0.Location = New System.Drawing.Point(752, 212)
        Me.Channelpause0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Channelpause0.Name = "Channelpause0"
        Me.Channelpause0.Size = New System.Drawing.Size(18, 166)
        Me.Channelpause0.TabIndex = 67
        Me.Channelpause0.Tag = "0"
        Me.Channelpause0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 500
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.Location = New System.Drawing.Point(861, 435)
        Me.FontSizer.Margin = New System.Windows.Forms.Padding(4)
        Me.FontSizer.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(20, 26)
        Me.FontSizer.TabIndex = 76
        '
        'Macro25
        '
        Me.Macro25.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro25.Location = New System.Drawing.Point(1183, 0)
        Me.Macro25.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro25.Name = "Macro25"
        Me.Macro25.Size = New System.Drawing.Size(71, 0)
        Me.Macro25.TabIndex = 3
        Me.Macro25.Tag = "25"
        Me.Macro25.UseVisualStyleBackColor = True
        Me.Macro25.Visible = False
        '
        'Macro24
        '
        Me.Macro24.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Macro24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Macro24.Location = New System.Drawing.Point(1112, 0)
        Me.Macro24.Margin = New System.Windows.Forms.Padding(0)
        Me.Macro24.Name = "Macro24"
        Me.Macro24.Size = New System.Drawing.Size(71, 0)
        Me.Macro24.TabIndex = 9
        Me.Macro24.Tag = "24"
        Me.Macro24.UseMnemonic = False
        Me.Macro24.UseVisualStyleBackColor = True
        '
        'Tuningind
        '
        Me.Tuningind.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tuningind.BackColor = System.Drawing.Color.Black
        Me.Tuningind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tuningind.Location = New System.Drawing.Point(0, 113)
        Me.Tuningind.Margin = New System.Windows.Forms.Padding(0)
        Me.Tuningind.Name = "Tuningind"
        Me.Tuningind.Size = New System.Drawing.Size(968, 24)
        Me.Tuningind.TabIndex = 73
        Me.Tuningind.TabStop = False
        Me.Tuningind.Visible = False
        '
        'PanelSplitter
        '
        Me.PanelSplitter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelSplitter.BackColor = System.Drawing.Color.Black
        Me.PanelSplitter.Location = New System.Drawing.Point(0, 89)
        Me.PanelSplitter.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelSplitter.Name = "PanelSplitter"
        Me.PanelSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'PanelSplitter.Panel1
        '
        Me.PanelSplitter.Panel1.BackColor = System.Drawing.Color.DarkRed
        Me.PanelSplitter.Panel1.Controls.Add(Me.FraContainer)
        '
        'PanelSplitter.Panel2
        '
        Me.PanelSplitter.Panel2.BackColor = System.Drawing.Color.Cyan
        Me.PanelSplitter.Panel2.Controls.Add(Me.RXWindowHolder)
        Me.PanelSplitter.Size = New System.Drawing.Size(1295, 381)
        Me.PanelSplitter.SplitterDistance = 187
        Me.PanelSplitter.SplitterWidth = 5
        Me.PanelSplitter.TabIndex = 74
        '
        'FraContainer
        '
        Me.FraContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FraContainer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FraContainer.BackColor = System.Drawing.Color.Chocolate
        Me.FraContainer.Location = New System.Drawing.Point(0, 0)
        Me.FraContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.FraContainer.Name = "FraContainer"
        Me.FraContainer.Size = New System.Drawing.Size(1290, 187)
        Me.FraContainer.TabIndex = 74
        '
        'RXWindowHolder
        '
        Me.RXWindowHolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RXWindowHolder.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.RXWindowHolder.BackColor = System.Drawing.Color.Chocolate
        Me.RXWindowHolder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.RXWindowHolder.Controls.Add(Me.Tuningind)
        Me.RXWindowHolder.Controls.Add(Me.Macro24)
        Me.RXWindowHolder.Controls.Add(Me.Macro25)
        Me.RXWindowHolder.Controls.Add(Me.rtfRX0)
        Me.RXWindowHolder.Controls.Add(Me.rtfRX1)
        Me.RXWindowHolder.Controls.Add(Me.rtfRX2)
        Me.RXWindowHolder.Controls.Add(Me.rtfRX3)
        Me.RXWindowHolder.Controls.Add(Me.rtfRX4)
        Me.RXWindowHolder.Controls.Add(Me.rtfRX6)
        Me.RXWindowHolder.Controls.Add(Me.Channelpause4)
        Me.RXWindowHolder.Controls.Add(Me.Channelpause3)
        Me.RXWindowHolder.Controls.Add(Me.Channelpause2)
        Me.RXWindowHolder.Controls.Add(Me.Channelpause1)
        Me.RXWindowHolder.Controls.Add(Me.Channelpause0)
        Me.RXWindowHolder.Location = New System.Drawing.Point(0, 0)
        Me.RXWindowHolder.Margin = New System.Windows.Forms.Padding(0)
        Me.RXWindowHolder.Name = "RXWindowHolder"
        Me.RXWindowHolder.Size = New System.Drawing.Size(1290, 146)
        Me.RXWindowHolder.TabIndex = 47
        '
        'XMMRStatus
        '
        Me.XMMRStatus.Interval = 10000
        '
        'txtNanoInfo
        '
        Me.txtNanoInfo.BackColor = System.Drawing.Color.White
        Me.txtNanoInfo.Location = New System.Drawing.Point(1201, 478)
        Me.txtNanoInfo.Multiline = True
        Me.txtNanoInfo.Name = "txtNanoInfo"
        Me.txtNanoInfo.Size = New System.Drawing.Size(128, 142)
        Me.txtNanoInfo.TabIndex = 77
        Me.txtNanoInfo.Visible = False
        '
        'DigitalInterface
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1341, 632)
        Me.Controls.Add(Me.txtNanoInfo)
        Me.Controls.Add(Me.PanelSplitter)
        Me.Controls.Add(Me.FontSizer)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.FigsTxt)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.XMMR)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "DigitalInterface"
        Me.Text = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.rtfTXContextMenu.ResumeLayout(False)
        Me.mnuClearCommand.ResumeLayout(False)
        Me.CalltextContextMenuStrip.ResumeLayout(False)
        Me.FigsTxt.ResumeLayout(False)
        Me.FigsTxt.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TxRxframe.ResumeLayout(False)
        Me.Macroframe1.ResumeLayout(False)
        Me.Macroframe2.ResumeLayout(False)
        Me.Macroframe3.ResumeLayout(False)
        CType(Me.XMMR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tuningind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSplitter.Panel1.ResumeLayout(False)
        Me.PanelSplitter.Panel2.ResumeLayout(False)
        CType(Me.PanelSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSplitter.ResumeLayout(False)
        Me.RXWindowHolder.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
