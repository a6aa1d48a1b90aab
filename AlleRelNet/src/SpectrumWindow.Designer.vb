Namespace AlleRel.Net
Partial Class SpectrumWindow
    Inherits CYRETECBaseForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpectrumWindow))
        Me.SpectrumContextStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.WindowsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenANewWindowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpectumSourceMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceRadio1MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceRadio2MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AirspySourceMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IQViaExtIODllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IC7610IQViaFTDIDLL = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceSendingToPortMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InputSourceNameMenuItem = New System.Windows.Forms.ToolStripTextBox()
        Me.RelayOptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoRelayOptionMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelayOnPortMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelayPortMenuItemTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.SourceNameMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExternalSourceMenuItem = New System.Windows.Forms.ToolStripTextBox()
        Me.AssociatedRadioMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Radio1MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Radio2MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReverseFrequencyScaleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowWaterfallMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowNoiseFloorAsLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowInstantaneousMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SnapToSignalMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomSpotsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuSetFocus = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SIgnalDecayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FastDecayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MediumDecayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SlowDecayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlternateSignalDetectorMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseAlternateSSBSignalDetectorMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RoundSSBSigsToNearest05KHzMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IsRecentSignalsOnlyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToggleBackgroundColorMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllowSettingFixedEdgesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScrollingOptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CenterModeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixedModeScrollingMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixedModeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RespectModeSubbandsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixedFreqMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetScreenSizeFactorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripFactor1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripFactor2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripFactor3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AntiSmearMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveThisSpotMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindCQFreqAboveMenuItiem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindCQFreqBelowMenuItiem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResetMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowStatsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteThisWindowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Spectrum = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.NoiseFloorLabel = New System.Windows.Forms.Label()
        Me.ContrastSlider = New System.Windows.Forms.TrackBar()
        Me.StaticSenstivitySlider = New System.Windows.Forms.TrackBar()
        Me.BarOrColumn = New System.Windows.Forms.ComboBox()
        Me.ShowNonDupeSignals = New System.Windows.Forms.CheckBox()
        Me.ShowOnlyUnknownSignals = New System.Windows.Forms.CheckBox()
        Me.ShowDupeSignals = New System.Windows.Forms.CheckBox()
        Me.ShowSignalsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowSpotsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowOnlyHeard = New System.Windows.Forms.CheckBox()
        Me.ShowDupes = New System.Windows.Forms.CheckBox()
        Me.ZoomIn = New System.Windows.Forms.Label()
        Me.ZoomOut = New System.Windows.Forms.Label()
        Me.SizeToggle = New System.Windows.Forms.Label()
        Me.CenterButton = New System.Windows.Forms.Button()
        Me.UseSDRServerCheckbox = New System.Windows.Forms.CheckBox()
        Me.CQFreqButton = New System.Windows.Forms.Button()
        Me.SpotStatus = New System.Windows.Forms.ComboBox()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Splitter = New System.Windows.Forms.SplitContainer()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SpectrumBandwidthWarning = New System.Windows.Forms.TextBox()
        Me.StaticLabel = New System.Windows.Forms.Label()
        Me.ContrastLabel = New System.Windows.Forms.Label()
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.StaticSensitivityWarning = New System.Windows.Forms.TextBox()
        Me.Waterfall = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SpectrumTab = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SpectrumControlsTLP = New System.Windows.Forms.TableLayoutPanel()
        Me.SelfSpotSignals = New System.Windows.Forms.CheckBox()
        Me.SignalGroupBox = New System.Windows.Forms.GroupBox()
        Me.WarningMessage = New System.Windows.Forms.Label()
        Me.SpotGroupBox = New System.Windows.Forms.GroupBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.DLLNameLabel = New System.Windows.Forms.Label()
        Me.StartDLL = New System.Windows.Forms.TextBox()
        Me.SDRServerConnect = New System.Windows.Forms.Button()
        Me.SDRServerSectionLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SeparatorLine = New System.Windows.Forms.PictureBox()
        Me.SDRServerConnectionAddress = New System.Windows.Forms.TextBox()
        Me.IFFrequencyTextBox = New System.Windows.Forms.TextBox()
        Me.AirspyIFFreqLabel = New System.Windows.Forms.Label()
        Me.AirspyConnect = New System.Windows.Forms.Button()
        Me.AirspySourceLabel = New System.Windows.Forms.Label()
        Me.AirspyConnectionAddress = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.StoppedLabel = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.DisplayBinsComboBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SampleRateLabel = New System.Windows.Forms.Label()
        Me.ShowHideGUIButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FrequencyBinsComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DLLComboBox = New System.Windows.Forms.ComboBox()
        Me.ReverseIQCheckBox = New System.Windows.Forms.CheckBox()
        Me.SpectrumContextStrip.SuspendLayout()
        CType(Me.Spectrum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContrastSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StaticSenstivitySlider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Splitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Splitter.Panel1.SuspendLayout()
        Me.Splitter.Panel2.SuspendLayout()
        Me.Splitter.SuspendLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Waterfall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SpectrumTab.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SpectrumControlsTLP.SuspendLayout()
        Me.SignalGroupBox.SuspendLayout()
        Me.SpotGroupBox.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.SeparatorLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SpectrumContextStrip
        '
        Me.SpectrumContextStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WindowsMenuItem, Me.SpectumSourceMenuItem, Me.RelayOptionsMenuItem, Me.AssociatedRadioMenuItem, Me.ToolStripSeparator2, Me.ReverseFrequencyScaleMenuItem, Me.ShowWaterfallMenuItem, Me.ShowNoiseFloorAsLine, Me.ShowInstantaneousMenuItem, Me.SnapToSignalMenuItem, Me.ZoomSpotsMenuItem, Me.ToolStripMenuSetFocus, Me.ToolStripSeparator5, Me.SIgnalDecayMenuItem, Me.AlternateSignalDetectorMenuItem, Me.UseAlternateSSBSignalDetectorMenuItem, Me.RoundSSBSigsToNearest05KHzMenuItem, Me.IsRecentSignalsOnlyMenuItem, Me.ToggleBackgroundColorMenuItem, Me.AllowSettingFixedEdgesMenuItem, Me.ScrollingOptionsMenuItem, Me.FixedFreqMenuItem, Me.SetScreenSizeFactorToolStripMenuItem, Me.AntiSmearMenuItem, Me.RemoveThisSpotMenuItem, Me.FindCQFreqAboveMenuItiem, Me.FindCQFreqBelowMenuItiem, Me.ToolStripSeparator1, Me.ResetMenuItem, Me.ShowStatsToolStripMenuItem, Me.ToolStripSeparator3, Me.DeleteThisWindowMenuItem, Me.ToolStripSeparator4, Me.SettingsMenuItem, Me.HelpMenuItem})
        Me.SpectrumContextStrip.Name = "SpectrumContextStrip"
        Me.SpectrumContextStrip.Size = New System.Drawing.Size(333, 694)
        '
        'WindowsMenuItem
        '
        Me.WindowsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenANewWindowMenuItem})
        Me.WindowsMenuItem.Name = "WindowsMenuItem"
        Me.WindowsMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.WindowsMenuItem.Text = "Windows"
        '
        'OpenANewWindowMenuItem
        '
        Me.OpenANewWindowMenuItem.Name = "OpenANewWindowMenuItem"
        Me.OpenANewWindowMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.OpenANewWindowMenuItem.Text = "Open a new window"
        '
        'SpectumSourceMenuItem
        '
        Me.SpectumSourceMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceRadio1MenuItem, Me.SourceRadio2MenuItem, Me.AirspySourceMenuItem, Me.IQViaExtIODllToolStripMenuItem, Me.IC7610IQViaFTDIDLL, Me.SourceSendingToPortMenuItem})
        Me.SpectumSourceMenuItem.Name = "SpectumSourceMenuItem"
        Me.SpectumSourceMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.SpectumSourceMenuItem.Text = "Spectrum Source"
        Me.SpectumSourceMenuItem.ToolTipText = "Identify the attached radio or  spectrum source that will be displayed."
        Me.SpectumSourceMenuItem.Visible = False
        '
        'SourceRadio1MenuItem
        '
        Me.SourceRadio1MenuItem.Name = "SourceRadio1MenuItem"
        Me.SourceRadio1MenuItem.Size = New System.Drawing.Size(320, 22)
        Me.SourceRadio1MenuItem.Text = "Radio 1 (Icom 7300/7610/7850/7851/9700 only)"
        '
        'SourceRadio2MenuItem
        '
        Me.SourceRadio2MenuItem.Name = "SourceRadio2MenuItem"
        Me.SourceRadio2MenuItem.Size = New System.Drawing.Size(320, 22)
        Me.SourceRadio2MenuItem.Text = "Radio 2 (Icom 7300/7610/7850/7851/9700 only)"
        '
        'AirspySourceMenuItem
        '
        Me.AirspySourceMenuItem.Name = "AirspySourceMenuItem"
        Me.AirspySourceMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.AirspySourceMenuItem.Text = "Airspy HF+ Spyserver"
        '
        'IQViaExtIODllToolStripMenuItem
        '
        Me.IQViaExtIODllToolStripMenuItem.Name = "IQViaExtIODllToolStripMenuItem"
        Me.IQViaExtIODllToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.IQViaExtIODllToolStripMenuItem.Text = "I/Q via ExtIO dll"
        '
        'IC7610IQViaFTDIDLL
        '
        Me.IC7610IQViaFTDIDLL.Name = "IC7610IQViaFTDIDLL"
        Me.IC7610IQViaFTDIDLL.Size = New System.Drawing.Size(320, 22)
        Me.IC7610IQViaFTDIDLL.Text = "IC7610 I/Q via FTDI dll"
        '
        'SourceSendingToPortMenuItem
        '
        Me.SourceSendingToPortMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InputSourceNameMenuItem})
        Me.SourceSendingToPortMenuItem.Name = "SourceSendingToPortMenuItem"
        Me.SourceSendingToPortMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.SourceSendingToPortMenuItem.Text = "For all other radios, source named"
        '
        'InputSourceNameMenuItem
        '
        Me.InputSourceNameMenuItem.AutoSize = False
        Me.InputSourceNameMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.InputSourceNameMenuItem.Name = "InputSourceNameMenuItem"
        Me.InputSourceNameMenuItem.Size = New System.Drawing.Size(500, 23)
        Me.InputSourceNameMenuItem.Text = "(enter source name)"
        '
        'RelayOptionsMenuItem
        '
        Me.RelayOptionsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoRelayOptionMenuItem, Me.RelayOnPortMenuItem, Me.SourceNameMenuItem})
        Me.RelayOptionsMenuItem.Name = "RelayOptionsMenuItem"
        Me.RelayOptionsMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.RelayOptionsMenuItem.Text = "Relay options"
        Me.RelayOptionsMenuItem.ToolTipText = "Should the data in this spectrum be sent to another computer?"
        '
        'NoRelayOptionMenuItem
        '
        Me.NoRelayOptionMenuItem.Name = "NoRelayOptionMenuItem"
        Me.NoRelayOptionMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.NoRelayOptionMenuItem.Text = "Do not relay this spectrum"
        '
        'RelayOnPortMenuItem
        '
        Me.RelayOnPortMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RelayPortMenuItemTextBox})
        Me.RelayOnPortMenuItem.Name = "RelayOnPortMenuItem"
        Me.RelayOnPortMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.RelayOnPortMenuItem.Text = "Broadcast on IP:13064..."
        '
        'RelayPortMenuItemTextBox
        '
        Me.RelayPortMenuItemTextBox.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.RelayPortMenuItemTextBox.Name = "RelayPortMenuItemTextBox"
        Me.RelayPortMenuItemTextBox.Size = New System.Drawing.Size(300, 23)
        Me.RelayPortMenuItemTextBox.Text = "(e.g. 192.168.1.112:13064, dx.spectrum.example:13064)"
        Me.RelayPortMenuItemTextBox.ToolTipText = "Enter one or more IP:port pairs. Separate the pairs by commas.  Use colon to sepa" &
    "rate IP & Port.  Default port is 13064. Port is only needed for WAN destinations."
        '
        'SourceNameMenuItem
        '
        Me.SourceNameMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExternalSourceMenuItem})
        Me.SourceNameMenuItem.Name = "SourceNameMenuItem"
        Me.SourceNameMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.SourceNameMenuItem.Text = "Name of this source"
        '
        'ExternalSourceMenuItem
        '
        Me.ExternalSourceMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ExternalSourceMenuItem.Name = "ExternalSourceMenuItem"
        Me.ExternalSourceMenuItem.Size = New System.Drawing.Size(400, 23)
        Me.ExternalSourceMenuItem.Text = "(Enter name by which this source will be known to  other computers.)"
        '
        'AssociatedRadioMenuItem
        '
        Me.AssociatedRadioMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Radio1MenuItem, Me.Radio2MenuItem})
        Me.AssociatedRadioMenuItem.Name = "AssociatedRadioMenuItem"
        Me.AssociatedRadioMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.AssociatedRadioMenuItem.Text = "Associated Radio"
        Me.AssociatedRadioMenuItem.ToolTipText = "Choose the radio that will change when  you click on a signal in the spectrum dis" &
    "play."
        Me.AssociatedRadioMenuItem.Visible = False
        '
        'Radio1MenuItem
        '
        Me.Radio1MenuItem.Name = "Radio1MenuItem"
        Me.Radio1MenuItem.Size = New System.Drawing.Size(113, 22)
        Me.Radio1MenuItem.Text = "Radio 1"
        '
        'Radio2MenuItem
        '
        Me.Radio2MenuItem.Name = "Radio2MenuItem"
        Me.Radio2MenuItem.Size = New System.Drawing.Size(113, 22)
        Me.Radio2MenuItem.Text = "Radio 2"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(329, 6)
        '
        'ReverseFrequencyScaleMenuItem
        '
        Me.ReverseFrequencyScaleMenuItem.CheckOnClick = True
        Me.ReverseFrequencyScaleMenuItem.Name = "ReverseFrequencyScaleMenuItem"
        Me.ReverseFrequencyScaleMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.ReverseFrequencyScaleMenuItem.Text = "Show lowest frequency at the bottom of display"
        '
        'ShowWaterfallMenuItem
        '
        Me.ShowWaterfallMenuItem.CheckOnClick = True
        Me.ShowWaterfallMenuItem.Name = "ShowWaterfallMenuItem"
        Me.ShowWaterfallMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.ShowWaterfallMenuItem.Text = "Show Waterfall"
        '
        'ShowNoiseFloorAsLine
        '
        Me.ShowNoiseFloorAsLine.Name = "ShowNoiseFloorAsLine"
        Me.ShowNoiseFloorAsLine.Size = New System.Drawing.Size(332, 22)
        Me.ShowNoiseFloorAsLine.Text = "Show NoiseFloor As Line"
        '
        'ShowInstantaneousMenuItem
        '
        Me.ShowInstantaneousMenuItem.Name = "ShowInstantaneousMenuItem"
        Me.ShowInstantaneousMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.ShowInstantaneousMenuItem.Text = "Show Instantaneous Signal Levels"
        '
        'SnapToSignalMenuItem
        '
        Me.SnapToSignalMenuItem.Checked = True
        Me.SnapToSignalMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SnapToSignalMenuItem.Name = "SnapToSignalMenuItem"
        Me.SnapToSignalMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.SnapToSignalMenuItem.Text = "Snap to Signal"
        '
        'ZoomSpotsMenuItem
        '
        Me.ZoomSpotsMenuItem.CheckOnClick = True
        Me.ZoomSpotsMenuItem.Name = "ZoomSpotsMenuItem"
        Me.ZoomSpotsMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.ZoomSpotsMenuItem.Text = "Zoom spots while tuning"
        '
        'ToolStripMenuSetFocus
        '
        Me.ToolStripMenuSetFocus.Name = "ToolStripMenuSetFocus"
        Me.ToolStripMenuSetFocus.Size = New System.Drawing.Size(332, 22)
        Me.ToolStripMenuSetFocus.Text = "Set Focus to Associated Window on Freq Change"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(329, 6)
        '
        'SIgnalDecayMenuItem
        '
        Me.SIgnalDecayMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FastDecayMenuItem, Me.MediumDecayMenuItem, Me.SlowDecayMenuItem})
        Me.SIgnalDecayMenuItem.Name = "SIgnalDecayMenuItem"
        Me.SIgnalDecayMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.SIgnalDecayMenuItem.Text = "Signal Decay Speed"
        '
        'FastDecayMenuItem
        '
        Me.FastDecayMenuItem.Checked = True
        Me.FastDecayMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FastDecayMenuItem.Name = "FastDecayMenuItem"
        Me.FastDecayMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.FastDecayMenuItem.Text = "Fast"
        '
        'MediumDecayMenuItem
        '
        Me.MediumDecayMenuItem.Name = "MediumDecayMenuItem"
        Me.MediumDecayMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.MediumDecayMenuItem.Text = "Medium"
        '
        'SlowDecayMenuItem
        '
        Me.SlowDecayMenuItem.Name = "SlowDecayMenuItem"
        Me.SlowDecayMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.SlowDecayMenuItem.Text = "Slow"
        '
        'AlternateSignalDetectorMenuItem
        '
        Me.AlternateSignalDetectorMenuItem.CheckOnClick = True
        Me.AlternateSignalDetectorMenuItem.Name = "AlternateSignalDetectorMenuItem"
        Me.AlternateSignalDetectorMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.AlternateSignalDetectorMenuItem.Text = "Use Alternate Signal Detector"
        Me.AlternateSignalDetectorMenuItem.Visible = False
        '
        'UseAlternateSSBSignalDetectorMenuItem
        '
        Me.UseAlternateSSBSignalDetectorMenuItem.CheckOnClick = True
        Me.UseAlternateSSBSignalDetectorMenuItem.Name = "UseAlternateSSBSignalDetectorMenuItem"
        Me.UseAlternateSSBSignalDetectorMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.UseAlternateSSBSignalDetectorMenuItem.Text = "Use Alternate SSB Signal Detector"
        Me.UseAlternateSSBSignalDetectorMenuItem.Visible = False
        '
        'RoundSSBSigsToNearest05KHzMenuItem
        '
        Me.RoundSSBSigsToNearest05KHzMenuItem.CheckOnClick = True
        Me.RoundSSBSigsToNearest05KHzMenuItem.Name = "RoundSSBSigsToNearest05KHzMenuItem"
        Me.RoundSSBSigsToNearest05KHzMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.RoundSSBSigsToNearest05KHzMenuItem.Text = "Round SSB Sigs to nearest 0.5 kHz"
        '
        'IsRecentSignalsOnlyMenuItem
        '
        Me.IsRecentSignalsOnlyMenuItem.CheckOnClick = True
        Me.IsRecentSignalsOnlyMenuItem.Name = "IsRecentSignalsOnlyMenuItem"
        Me.IsRecentSignalsOnlyMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.IsRecentSignalsOnlyMenuItem.Text = "Only Jump to Signals Heard in Last Second"
        '
        'ToggleBackgroundColorMenuItem
        '
        Me.ToggleBackgroundColorMenuItem.Name = "ToggleBackgroundColorMenuItem"
        Me.ToggleBackgroundColorMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.ToggleBackgroundColorMenuItem.Text = "Toggle Background Color"
        '
        'AllowSettingFixedEdgesMenuItem
        '
        Me.AllowSettingFixedEdgesMenuItem.CheckOnClick = True
        Me.AllowSettingFixedEdgesMenuItem.Name = "AllowSettingFixedEdgesMenuItem"
        Me.AllowSettingFixedEdgesMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.AllowSettingFixedEdgesMenuItem.Text = "Allow Setting Fixed Edges (Icom only)"
        '
        'ScrollingOptionsMenuItem
        '
        Me.ScrollingOptionsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CenterModeMenuItem, Me.FixedModeScrollingMenuItem, Me.FixedModeMenuItem, Me.RespectModeSubbandsToolStripMenuItem})
        Me.ScrollingOptionsMenuItem.Name = "ScrollingOptionsMenuItem"
        Me.ScrollingOptionsMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.ScrollingOptionsMenuItem.Text = "Scrolling Options"
        '
        'CenterModeMenuItem
        '
        Me.CenterModeMenuItem.CheckOnClick = True
        Me.CenterModeMenuItem.Name = "CenterModeMenuItem"
        Me.CenterModeMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.CenterModeMenuItem.Text = "Center Mode"
        '
        'FixedModeScrollingMenuItem
        '
        Me.FixedModeScrollingMenuItem.CheckOnClick = True
        Me.FixedModeScrollingMenuItem.Name = "FixedModeScrollingMenuItem"
        Me.FixedModeScrollingMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.FixedModeScrollingMenuItem.Text = "Fixed Mode (with Scrolling)"
        '
        'FixedModeMenuItem
        '
        Me.FixedModeMenuItem.CheckOnClick = True
        Me.FixedModeMenuItem.Name = "FixedModeMenuItem"
        Me.FixedModeMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.FixedModeMenuItem.Text = "Fixed Mode"
        '
        'RespectModeSubbandsToolStripMenuItem
        '
        Me.RespectModeSubbandsToolStripMenuItem.CheckOnClick = True
        Me.RespectModeSubbandsToolStripMenuItem.Name = "RespectModeSubbandsToolStripMenuItem"
        Me.RespectModeSubbandsToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.RespectModeSubbandsToolStripMenuItem.Text = "Respect Mode Subbands"
        '
        'FixedFreqMenuItem
        '
        Me.FixedFreqMenuItem.Name = "FixedFreqMenuItem"
        Me.FixedFreqMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.FixedFreqMenuItem.Text = "Set Fixed Freq"
        '
        'SetScreenSizeFactorToolStripMenuItem
        '
        Me.SetScreenSizeFactorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripFactor1, Me.ToolStripFactor2, Me.ToolStripFactor3})
        Me.SetScreenSizeFactorToolStripMenuItem.Name = "SetScreenSizeFactorToolStripMenuItem"
        Me.SetScreenSizeFactorToolStripMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.SetScreenSizeFactorToolStripMenuItem.Text = "Set screen size factor"
        Me.SetScreenSizeFactorToolStripMenuItem.Visible = False
        '
        'ToolStripFactor1
        '
        Me.ToolStripFactor1.Name = "ToolStripFactor1"
        Me.ToolStripFactor1.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripFactor1.Text = "1x"
        '
        'ToolStripFactor2
        '
        Me.ToolStripFactor2.Name = "ToolStripFactor2"
        Me.ToolStripFactor2.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripFactor2.Text = "2x"
        '
        'ToolStripFactor3
        '
        Me.ToolStripFactor3.Name = "ToolStripFactor3"
        Me.ToolStripFactor3.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripFactor3.Text = "3x"
        '
        'AntiSmearMenuItem
        '
        Me.AntiSmearMenuItem.Name = "AntiSmearMenuItem"
        Me.AntiSmearMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.AntiSmearMenuItem.Text = "Reduce spectrum smearing when tuning"
        Me.AntiSmearMenuItem.Visible = False
        '
        'RemoveThisSpotMenuItem
        '
        Me.RemoveThisSpotMenuItem.Enabled = False
        Me.RemoveThisSpotMenuItem.Name = "RemoveThisSpotMenuItem"
        Me.RemoveThisSpotMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.RemoveThisSpotMenuItem.Text = "Remove this Spot"
        '
        'FindCQFreqAboveMenuItiem
        '
        Me.FindCQFreqAboveMenuItiem.Name = "FindCQFreqAboveMenuItiem"
        Me.FindCQFreqAboveMenuItiem.Size = New System.Drawing.Size(332, 22)
        Me.FindCQFreqAboveMenuItiem.Text = "Find CQ Freq Above this Freq"
        Me.FindCQFreqAboveMenuItiem.Visible = False
        '
        'FindCQFreqBelowMenuItiem
        '
        Me.FindCQFreqBelowMenuItiem.Name = "FindCQFreqBelowMenuItiem"
        Me.FindCQFreqBelowMenuItiem.Size = New System.Drawing.Size(332, 22)
        Me.FindCQFreqBelowMenuItiem.Text = "Find CQ Freq From Bottom of Band to this Freq"
        Me.FindCQFreqBelowMenuItiem.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(329, 6)
        '
        'ResetMenuItem
        '
        Me.ResetMenuItem.Name = "ResetMenuItem"
        Me.ResetMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.ResetMenuItem.Text = "Reset Radios"
        '
        'ShowStatsToolStripMenuItem
        '
        Me.ShowStatsToolStripMenuItem.Name = "ShowStatsToolStripMenuItem"
        Me.ShowStatsToolStripMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.ShowStatsToolStripMenuItem.Text = "Show Stats"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(329, 6)
        '
        'DeleteThisWindowMenuItem
        '
        Me.DeleteThisWindowMenuItem.Name = "DeleteThisWindowMenuItem"
        Me.DeleteThisWindowMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.DeleteThisWindowMenuItem.Text = "Permanently delete this window"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(329, 6)
        '
        'SettingsMenuItem
        '
        Me.SettingsMenuItem.Name = "SettingsMenuItem"
        Me.SettingsMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.SettingsMenuItem.Text = "Settings"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Name = "HelpMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.HelpMenuItem.Text = "Help"
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'Spectrum
        '
        Me.Spectrum.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Spectrum.BackImageWrapMode = System.Windows.Forms.DataVisualization.Charting.ChartImageWrapMode.Unscaled
        ChartArea1.BackColor = System.Drawing.Color.White
        ChartArea1.Name = "ChartArea1"
        Me.Spectrum.ChartAreas.Add(ChartArea1)
        Me.Spectrum.ContextMenuStrip = Me.SpectrumContextStrip
        Me.Spectrum.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.Spectrum.Legends.Add(Legend1)
        Me.Spectrum.Location = New System.Drawing.Point(0, 0)
        Me.Spectrum.Name = "Spectrum"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Averaged"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Instantaneous"
        Series3.ChartArea = "ChartArea1"
        Series3.Legend = "Legend1"
        Series3.Name = "Radio Frequency"
        Me.Spectrum.Series.Add(Series1)
        Me.Spectrum.Series.Add(Series2)
        Me.Spectrum.Series.Add(Series3)
        Me.Spectrum.Size = New System.Drawing.Size(959, 273)
        Me.Spectrum.TabIndex = 1
        Me.Spectrum.Text = "Chart1"
        Me.ToolTip1.SetToolTip(Me.Spectrum, resources.GetString("Spectrum.ToolTip"))
        Me.Spectrum.Visible = False
        '
        'NoiseFloorLabel
        '
        Me.NoiseFloorLabel.AutoSize = True
        Me.NoiseFloorLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoiseFloorLabel.Location = New System.Drawing.Point(298, 3)
        Me.NoiseFloorLabel.Name = "NoiseFloorLabel"
        Me.NoiseFloorLabel.Size = New System.Drawing.Size(85, 15)
        Me.NoiseFloorLabel.TabIndex = 229
        Me.NoiseFloorLabel.Text = "NoiseFloorLabel"
        Me.NoiseFloorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.NoiseFloorLabel, " ")
        '
        'ContrastSlider
        '
        Me.ContrastSlider.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ContrastSlider.AutoSize = False
        Me.ContrastSlider.LargeChange = 100
        Me.ContrastSlider.Location = New System.Drawing.Point(837, 119)
        Me.ContrastSlider.Maximum = 300
        Me.ContrastSlider.Minimum = -100
        Me.ContrastSlider.Name = "ContrastSlider"
        Me.ContrastSlider.Size = New System.Drawing.Size(174, 16)
        Me.ContrastSlider.SmallChange = 40
        Me.ContrastSlider.TabIndex = 244
        Me.ContrastSlider.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me.ContrastSlider, "Adjust waterfall contrast")
        Me.ContrastSlider.Value = 60
        '
        'StaticSenstivitySlider
        '
        Me.StaticSenstivitySlider.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.StaticSenstivitySlider.AutoSize = False
        Me.StaticSenstivitySlider.LargeChange = 10
        Me.StaticSenstivitySlider.Location = New System.Drawing.Point(819, 170)
        Me.StaticSenstivitySlider.Maximum = 95
        Me.StaticSenstivitySlider.Name = "StaticSenstivitySlider"
        Me.StaticSenstivitySlider.Size = New System.Drawing.Size(174, 16)
        Me.StaticSenstivitySlider.SmallChange = 5
        Me.StaticSenstivitySlider.TabIndex = 248
        Me.StaticSenstivitySlider.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me.StaticSenstivitySlider, "Raising the static sensitivity will drop more samples ." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If a warning appears, reduce the value of this settin" & "g.")
        Me.StaticSenstivitySlider.Value = 60
        '
        'BarOrColumn
        '
        Me.BarOrColumn.Dock = System.Windows.Forms.DockStyle.Left
        Me.BarOrColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BarOrColumn.FormattingEnabled = True
        Me.BarOrColumn.Items.AddRange(New Object() {"Auto", "Bar", "Column"})
        Me.BarOrColumn.Location = New System.Drawing.Point(3, 225)
        Me.BarOrColumn.Name = "BarOrColumn"
        Me.BarOrColumn.Size = New System.Drawing.Size(59, 21)
        Me.BarOrColumn.TabIndex = 12
        Me.BarOrColumn.Text = "Column"
        Me.ToolTip1.SetToolTip(Me.BarOrColumn, "Determines the spectrum orientation.  Bar = Portrait, Column = Landscape. Auto sw" &
        "itches based on window proportions.")
        '
        'ShowNonDupeSignals
        '
        Me.ShowNonDupeSignals.AutoSize = True
        Me.ShowNonDupeSignals.Location = New System.Drawing.Point(2, 16)
        Me.ShowNonDupeSignals.Name = "ShowNonDupeSignals"
        Me.ShowNonDupeSignals.Size = New System.Drawing.Size(80, 17)
        Me.ShowNonDupeSignals.TabIndex = 2
        Me.ShowNonDupeSignals.Text = "Non-Dupes"
        Me.ToolTip1.SetToolTip(Me.ShowNonDupeSignals, "Turn off to hide traces or markers, and to make Shift+up/down skip these signals.")
        Me.ShowNonDupeSignals.UseVisualStyleBackColor = True
        '
        'ShowOnlyUnknownSignals
        '
        Me.ShowOnlyUnknownSignals.AutoSize = True
        Me.ShowOnlyUnknownSignals.Location = New System.Drawing.Point(2, 52)
        Me.ShowOnlyUnknownSignals.Name = "ShowOnlyUnknownSignals"
        Me.ShowOnlyUnknownSignals.Size = New System.Drawing.Size(133, 17)
        Me.ShowOnlyUnknownSignals.TabIndex = 1
        Me.ShowOnlyUnknownSignals.Text = "Only Unknown Signals"
        Me.ToolTip1.SetToolTip(Me.ShowOnlyUnknownSignals, "Choose this to hunt for new signals that have not yet been spotted or worked.")
        Me.ShowOnlyUnknownSignals.UseVisualStyleBackColor = True
        '
        'ShowDupeSignals
        '
        Me.ShowDupeSignals.AutoSize = True
        Me.ShowDupeSignals.Location = New System.Drawing.Point(2, 34)
        Me.ShowDupeSignals.Name = "ShowDupeSignals"
        Me.ShowDupeSignals.Size = New System.Drawing.Size(57, 17)
        Me.ShowDupeSignals.TabIndex = 0
        Me.ShowDupeSignals.Text = "Dupes"
        Me.ToolTip1.SetToolTip(Me.ShowDupeSignals, "Turn off to hide traces or markers, and to make Shift+up/down skip these signals.")
        Me.ShowDupeSignals.UseVisualStyleBackColor = True
        '
        'ShowSignalsCheckBox
        '
        Me.ShowSignalsCheckBox.AutoSize = True
        Me.ShowSignalsCheckBox.Location = New System.Drawing.Point(3, 85)
        Me.ShowSignalsCheckBox.Name = "ShowSignalsCheckBox"
        Me.ShowSignalsCheckBox.Size = New System.Drawing.Size(149, 30)
        Me.ShowSignalsCheckBox.TabIndex = 230
        Me.ShowSignalsCheckBox.Text = "Show Red Signal Markers" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "at the Base of Traces"
        Me.ShowSignalsCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.ShowSignalsCheckBox, "Show red signal markers. This option affects whetther traces are hidden (see choic" &
        "es below)")
        Me.ShowSignalsCheckBox.UseVisualStyleBackColor = True
        '
        'ShowSpotsCheckBox
        '
        Me.ShowSpotsCheckBox.AutoSize = True
        Me.ShowSpotsCheckBox.Checked = True
        Me.ShowSpotsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowSpotsCheckBox.Location = New System.Drawing.Point(2, 13)
        Me.ShowSpotsCheckBox.Name = "ShowSpotsCheckBox"
        Me.ShowSpotsCheckBox.Size = New System.Drawing.Size(80, 17)
        Me.ShowSpotsCheckBox.TabIndex = 2
        Me.ShowSpotsCheckBox.Text = "Non-Dupes"
        Me.ToolTip1.SetToolTip(Me.ShowSpotsCheckBox, "Spots you will want to work, not dupes and not zero point QSOs.")
        Me.ShowSpotsCheckBox.UseVisualStyleBackColor = True
        '
        'ShowOnlyHeard
        '
        Me.ShowOnlyHeard.AutoSize = True
        Me.ShowOnlyHeard.Location = New System.Drawing.Point(2, 55)
        Me.ShowOnlyHeard.Name = "ShowOnlyHeard"
        Me.ShowOnlyHeard.Size = New System.Drawing.Size(140, 17)
        Me.ShowOnlyHeard.TabIndex = 1
        Me.ShowOnlyHeard.Text = "Only spots you can hear"
        Me.ToolTip1.SetToolTip(Me.ShowOnlyHeard, "This option will show only spots that have been heard by the radio that produced " &
        "this spectrum.")
        Me.ShowOnlyHeard.UseVisualStyleBackColor = True
        '
        'ShowDupes
        '
        Me.ShowDupes.AutoSize = True
        Me.ShowDupes.Location = New System.Drawing.Point(2, 34)
        Me.ShowDupes.Name = "ShowDupes"
        Me.ShowDupes.Size = New System.Drawing.Size(57, 17)
        Me.ShowDupes.TabIndex = 0
        Me.ShowDupes.Text = "Dupes"
        Me.ToolTip1.SetToolTip(Me.ShowDupes, "Spots you won't want to work, dupes, zero point QSOs , etc. ")
        Me.ShowDupes.UseVisualStyleBackColor = True
        '
        'ZoomIn
        '
        Me.ZoomIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomIn.BackColor = System.Drawing.Color.White
        Me.ZoomIn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ZoomIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZoomIn.Location = New System.Drawing.Point(431, 118)
        Me.ZoomIn.Margin = New System.Windows.Forms.Padding(0)
        Me.ZoomIn.Name = "ZoomIn"
        Me.ZoomIn.Size = New System.Drawing.Size(21, 22)
        Me.ZoomIn.TabIndex = 246
        Me.ZoomIn.Text = "+"
        Me.ZoomIn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.ZoomIn, "Zoom In")
        '
        'ZoomOut
        '
        Me.ZoomOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomOut.BackColor = System.Drawing.Color.White
        Me.ZoomOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ZoomOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZoomOut.Location = New System.Drawing.Point(482, 118)
        Me.ZoomOut.Margin = New System.Windows.Forms.Padding(0)
        Me.ZoomOut.Name = "ZoomOut"
        Me.ZoomOut.Size = New System.Drawing.Size(17, 22)
        Me.ZoomOut.TabIndex = 245
        Me.ZoomOut.Text = "-"
        Me.ZoomOut.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.ZoomOut, "Zoom Out")
        '
        'SizeToggle
        '
        Me.SizeToggle.AutoSize = True
        Me.SizeToggle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SizeToggle.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SizeToggle.Location = New System.Drawing.Point(342, 89)
        Me.SizeToggle.Name = "SizeToggle"
        Me.SizeToggle.Size = New System.Drawing.Size(23, 26)
        Me.SizeToggle.TabIndex = 243
        Me.SizeToggle.Text = ">"
        Me.ToolTip1.SetToolTip(Me.SizeToggle, "Click to open/close settings pane.")
        '
        'CenterButton
        '
        Me.CenterButton.AutoSize = True
        Me.CenterButton.BackColor = System.Drawing.SystemColors.Control
        Me.CenterButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CenterButton.Location = New System.Drawing.Point(0, 489)
        Me.CenterButton.Name = "CenterButton"
        Me.CenterButton.Size = New System.Drawing.Size(48, 23)
        Me.CenterButton.TabIndex = 244
        Me.CenterButton.Text = "Center"
        Me.ToolTip1.SetToolTip(Me.CenterButton, "Center display on current radio frequency")
        Me.CenterButton.UseVisualStyleBackColor = False
        '
        'UseSDRServerCheckbox
        '
        Me.UseSDRServerCheckbox.AutoSize = True
        Me.UseSDRServerCheckbox.Location = New System.Drawing.Point(13, 149)
        Me.UseSDRServerCheckbox.Name = "UseSDRServerCheckbox"
        Me.UseSDRServerCheckbox.Size = New System.Drawing.Size(105, 17)
        Me.UseSDRServerCheckbox.TabIndex = 13
        Me.UseSDRServerCheckbox.Text = "Use SDR Server"
        Me.ToolTip1.SetToolTip(Me.UseSDRServerCheckbox, "Use SDR Server as the source for spectrum data")
        Me.UseSDRServerCheckbox.UseVisualStyleBackColor = True
        '
        'CQFreqButton
        '
        Me.CQFreqButton.AutoSize = True
        Me.CQFreqButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CQFreqButton.Location = New System.Drawing.Point(0, 0)
        Me.CQFreqButton.Name = "CQFreqButton"
        Me.CQFreqButton.Size = New System.Drawing.Size(30, 23)
        Me.CQFreqButton.TabIndex = 0
        '
        'SpotStatus
        '
        Me.SpotStatus.FormattingEnabled = True
        Me.SpotStatus.Location = New System.Drawing.Point(569, 470)
        Me.SpotStatus.Name = "SpotStatus"
        Me.SpotStatus.Size = New System.Drawing.Size(63, 21)
        Me.SpotStatus.TabIndex = 237
        Me.SpotStatus.Visible = False
        '
        'Splitter
        '
        Me.Splitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Splitter.Location = New System.Drawing.Point(0, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'Splitter.Panel1
        '
        Me.Splitter.Panel1.Controls.Add(Me.CQFreqButton)
        Me.Splitter.Panel1.Controls.Add(Me.Button1)
        Me.Splitter.Panel1.Controls.Add(Me.SpectrumBandwidthWarning)
        Me.Splitter.Panel1.Controls.Add(Me.StaticLabel)
        Me.Splitter.Panel1.Controls.Add(Me.ContrastLabel)
        Me.Splitter.Panel1.Controls.Add(Me.StaticSenstivitySlider)
        Me.Splitter.Panel1.Controls.Add(Me.FontSizer)
        Me.Splitter.Panel1.Controls.Add(Me.ZoomIn)
        Me.Splitter.Panel1.Controls.Add(Me.ZoomOut)
        Me.Splitter.Panel1.Controls.Add(Me.ContrastSlider)
        Me.Splitter.Panel1.Controls.Add(Me.SizeToggle)
        Me.Splitter.Panel1.Controls.Add(Me.StaticSensitivityWarning)
        Me.Splitter.Panel1.Controls.Add(Me.NoiseFloorLabel)
        Me.Splitter.Panel1.Controls.Add(Me.Spectrum)
        '
        'Splitter.Panel2
        '
        Me.Splitter.Panel2.Controls.Add(Me.Waterfall)
        Me.Splitter.Size = New System.Drawing.Size(961, 444)
        Me.Splitter.SplitterDistance = 275
        Me.Splitter.TabIndex = 242
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(0, 259)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(8, 8)
        Me.Button1.TabIndex = 252
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'SpectrumBandwidthWarning
        '
        Me.SpectrumBandwidthWarning.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SpectrumBandwidthWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpectrumBandwidthWarning.Location = New System.Drawing.Point(11, 11)
        Me.SpectrumBandwidthWarning.Multiline = True
        Me.SpectrumBandwidthWarning.Name = "SpectrumBandwidthWarning"
        Me.SpectrumBandwidthWarning.ReadOnly = True
        Me.SpectrumBandwidthWarning.Size = New System.Drawing.Size(802, 93)
        Me.SpectrumBandwidthWarning.TabIndex = 251
        Me.SpectrumBandwidthWarning.Text = "Spectrum window cannot display > 1 Mhz of  data. Adjust your spectrum source."
        Me.SpectrumBandwidthWarning.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.SpectrumBandwidthWarning.Visible = False
        '
        'StaticLabel
        '
        Me.StaticLabel.AutoSize = True
        Me.StaticLabel.Location = New System.Drawing.Point(834, 161)
        Me.StaticLabel.Name = "StaticLabel"
        Me.StaticLabel.Size = New System.Drawing.Size(34, 13)
        Me.StaticLabel.TabIndex = 250
        Me.StaticLabel.Text = "Static"
        '
        'ContrastLabel
        '
        Me.ContrastLabel.AutoSize = True
        Me.ContrastLabel.Location = New System.Drawing.Point(822, 102)
        Me.ContrastLabel.Name = "ContrastLabel"
        Me.ContrastLabel.Size = New System.Drawing.Size(46, 13)
        Me.ContrastLabel.TabIndex = 249
        Me.ContrastLabel.Text = "Contrast"
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.Location = New System.Drawing.Point(458, 130)
        Me.FontSizer.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer.TabIndex = 247
        '
        'StaticSensitivityWarning
        '
        Me.StaticSensitivityWarning.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.StaticSensitivityWarning.Location = New System.Drawing.Point(298, 97)
        Me.StaticSensitivityWarning.Name = "StaticSensitivityWarning"
        Me.StaticSensitivityWarning.ReadOnly = True
        Me.StaticSensitivityWarning.Size = New System.Drawing.Size(100, 13)
        Me.StaticSensitivityWarning.TabIndex = 231
        Me.StaticSensitivityWarning.Text = "Turn down static sensitivity"
        Me.StaticSensitivityWarning.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Waterfall
        '
        Me.Waterfall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Waterfall.Location = New System.Drawing.Point(0, 0)
        Me.Waterfall.Name = "Waterfall"
        Me.Waterfall.Size = New System.Drawing.Size(959, 163)
        Me.Waterfall.TabIndex = 243
        Me.Waterfall.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(0, 0)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(200, 100)
        Me.TabPage2.TabIndex = 0
        Me.TabPage2.Text = "TabPage2"
        '
        'SpectrumTab
        '
        Me.SpectrumTab.Controls.Add(Me.TabPage1)
        Me.SpectrumTab.Controls.Add(Me.TabPage3)
        Me.SpectrumTab.Controls.Add(Me.TabPage4)
        Me.SpectrumTab.Location = New System.Drawing.Point(412, 86)
        Me.SpectrumTab.Name = "SpectrumTab"
        Me.SpectrumTab.SelectedIndex = 0
        Me.SpectrumTab.Size = New System.Drawing.Size(199, 336)
        Me.SpectrumTab.TabIndex = 253
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SpectrumControlsTLP)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(191, 310)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Spectrum"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SpectrumControlsTLP
        '
        Me.SpectrumControlsTLP.ColumnCount = 1
        Me.SpectrumControlsTLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SpectrumControlsTLP.Controls.Add(Me.SelfSpotSignals, 0, 5)
        Me.SpectrumControlsTLP.Controls.Add(Me.BarOrColumn, 0, 5)
        Me.SpectrumControlsTLP.Controls.Add(Me.SignalGroupBox, 0, 2)
        Me.SpectrumControlsTLP.Controls.Add(Me.ShowSignalsCheckBox, 0, 1)
        Me.SpectrumControlsTLP.Controls.Add(Me.SpotGroupBox, 0, 0)
        Me.SpectrumControlsTLP.Location = New System.Drawing.Point(-5, 0)
        Me.SpectrumControlsTLP.Margin = New System.Windows.Forms.Padding(0)
        Me.SpectrumControlsTLP.Name = "SpectrumControlsTLP"
        Me.SpectrumControlsTLP.RowCount = 6
        Me.SpectrumControlsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SpectrumControlsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SpectrumControlsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SpectrumControlsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SpectrumControlsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SpectrumControlsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SpectrumControlsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SpectrumControlsTLP.Size = New System.Drawing.Size(200, 326)
        Me.SpectrumControlsTLP.TabIndex = 227
        '
        'SelfSpotSignals
        '
        Me.SelfSpotSignals.AutoSize = True
        Me.SelfSpotSignals.Location = New System.Drawing.Point(3, 202)
        Me.SelfSpotSignals.Name = "SelfSpotSignals"
        Me.SelfSpotSignals.Size = New System.Drawing.Size(190, 17)
        Me.SelfSpotSignals.TabIndex = 232
        Me.SelfSpotSignals.Text = "Self Spot Signals Above Threshold"
        Me.SelfSpotSignals.UseVisualStyleBackColor = True
        '
        'SignalGroupBox
        '
        Me.SignalGroupBox.Controls.Add(Me.WarningMessage)
        Me.SignalGroupBox.Controls.Add(Me.ShowNonDupeSignals)
        Me.SignalGroupBox.Controls.Add(Me.ShowOnlyUnknownSignals)
        Me.SignalGroupBox.Controls.Add(Me.ShowDupeSignals)
        Me.SignalGroupBox.ForeColor = System.Drawing.Color.Black
        Me.SignalGroupBox.Location = New System.Drawing.Point(3, 121)
        Me.SignalGroupBox.Name = "SignalGroupBox"
        Me.SignalGroupBox.Size = New System.Drawing.Size(174, 75)
        Me.SignalGroupBox.TabIndex = 229
        Me.SignalGroupBox.TabStop = False
        Me.SignalGroupBox.Text = "Show These Signal Traces"
        '
        'WarningMessage
        '
        Me.WarningMessage.AutoSize = True
        Me.WarningMessage.BackColor = System.Drawing.Color.Black
        Me.WarningMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WarningMessage.ForeColor = System.Drawing.Color.White
        Me.WarningMessage.Location = New System.Drawing.Point(-798, 54)
        Me.WarningMessage.Name = "WarningMessage"
        Me.WarningMessage.Size = New System.Drawing.Size(949, 25)
        Me.WarningMessage.TabIndex = 4
        Me.WarningMessage.Text = "Make sure that the radio is connected via USB and the virtual com port is running" &
    " at 115200 baud."
        '
        'SpotGroupBox
        '
        Me.SpotGroupBox.Controls.Add(Me.ShowSpotsCheckBox)
        Me.SpotGroupBox.Controls.Add(Me.ShowOnlyHeard)
        Me.SpotGroupBox.Controls.Add(Me.ShowDupes)
        Me.SpotGroupBox.ForeColor = System.Drawing.Color.Black
        Me.SpotGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.SpotGroupBox.Name = "SpotGroupBox"
        Me.SpotGroupBox.Size = New System.Drawing.Size(174, 76)
        Me.SpotGroupBox.TabIndex = 228
        Me.SpotGroupBox.TabStop = False
        Me.SpotGroupBox.Text = "Show These Spots at Top"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.DLLNameLabel)
        Me.TabPage3.Controls.Add(Me.StartDLL)
        Me.TabPage3.Controls.Add(Me.SDRServerConnect)
        Me.TabPage3.Controls.Add(Me.SDRServerSectionLabel)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Controls.Add(Me.SeparatorLine)
        Me.TabPage3.Controls.Add(Me.SDRServerConnectionAddress)
        Me.TabPage3.Controls.Add(Me.UseSDRServerCheckbox)
        Me.TabPage3.Controls.Add(Me.IFFrequencyTextBox)
        Me.TabPage3.Controls.Add(Me.AirspyIFFreqLabel)
        Me.TabPage3.Controls.Add(Me.AirspyConnect)
        Me.TabPage3.Controls.Add(Me.AirspySourceLabel)
        Me.TabPage3.Controls.Add(Me.AirspyConnectionAddress)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(191, 310)
        Me.TabPage3.TabIndex = 1
        Me.TabPage3.Text = "Connect"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'DLLNameLabel
        '
        Me.DLLNameLabel.AutoSize = True
        Me.DLLNameLabel.Location = New System.Drawing.Point(10, 230)
        Me.DLLNameLabel.Name = "DLLNameLabel"
        Me.DLLNameLabel.Size = New System.Drawing.Size(110, 13)
        Me.DLLNameLabel.TabIndex = 20
        Me.DLLNameLabel.Text = "Name of DLL to Start "
        '
        'StartDLL
        '
        Me.StartDLL.Location = New System.Drawing.Point(13, 246)
        Me.StartDLL.Name = "StartDLL"
        Me.StartDLL.Size = New System.Drawing.Size(139, 20)
        Me.StartDLL.TabIndex = 19
        '
        'SDRServerConnect
        '
        Me.SDRServerConnect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SDRServerConnect.Location = New System.Drawing.Point(166, 194)
        Me.SDRServerConnect.Name = "SDRServerConnect"
        Me.SDRServerConnect.Size = New System.Drawing.Size(24, 25)
        Me.SDRServerConnect.TabIndex = 18
        Me.SDRServerConnect.Text = "C"
        Me.SDRServerConnect.UseVisualStyleBackColor = True
        '
        'SDRServerSectionLabel
        '
        Me.SDRServerSectionLabel.AutoSize = True
        Me.SDRServerSectionLabel.Location = New System.Drawing.Point(10, 126)
        Me.SDRServerSectionLabel.Name = "SDRServerSectionLabel"
        Me.SDRServerSectionLabel.Size = New System.Drawing.Size(95, 13)
        Me.SDRServerSectionLabel.TabIndex = 17
        Me.SDRServerSectionLabel.Text = "SDR Server Setup"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 179)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(162, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "SDR Server Connection Address"
        '
        'SeparatorLine
        '
        Me.SeparatorLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SeparatorLine.Enabled = False
        Me.SeparatorLine.Location = New System.Drawing.Point(1, 115)
        Me.SeparatorLine.Name = "SeparatorLine"
        Me.SeparatorLine.Size = New System.Drawing.Size(200, 2)
        Me.SeparatorLine.TabIndex = 15
        Me.SeparatorLine.TabStop = False
        '
        'SDRServerConnectionAddress
        '
        Me.SDRServerConnectionAddress.Location = New System.Drawing.Point(13, 197)
        Me.SDRServerConnectionAddress.Name = "SDRServerConnectionAddress"
        Me.SDRServerConnectionAddress.Size = New System.Drawing.Size(139, 20)
        Me.SDRServerConnectionAddress.TabIndex = 14
        Me.SDRServerConnectionAddress.Text = "127.0.0.1"
        '
        'IFFrequencyTextBox
        '
        Me.IFFrequencyTextBox.Location = New System.Drawing.Point(13, 70)
        Me.IFFrequencyTextBox.Name = "IFFrequencyTextBox"
        Me.IFFrequencyTextBox.ShortcutsEnabled = False
        Me.IFFrequencyTextBox.Size = New System.Drawing.Size(139, 20)
        Me.IFFrequencyTextBox.TabIndex = 4
        Me.IFFrequencyTextBox.Text = "099"
        '
        'AirspyIFFreqLabel
        '
        Me.AirspyIFFreqLabel.AutoSize = True
        Me.AirspyIFFreqLabel.Location = New System.Drawing.Point(10, 49)
        Me.AirspyIFFreqLabel.Name = "AirspyIFFreqLabel"
        Me.AirspyIFFreqLabel.Size = New System.Drawing.Size(131, 13)
        Me.AirspyIFFreqLabel.TabIndex = 3
        Me.AirspyIFFreqLabel.Text = "Airspy IF Freq in kHz (or 0)"
        '
        'AirspyConnect
        '
        Me.AirspyConnect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AirspyConnect.Location = New System.Drawing.Point(166, 23)
        Me.AirspyConnect.Name = "AirspyConnect"
        Me.AirspyConnect.Size = New System.Drawing.Size(24, 25)
        Me.AirspyConnect.TabIndex = 2
        Me.AirspyConnect.Text = "C"
        Me.AirspyConnect.UseVisualStyleBackColor = True
        '
        'AirspySourceLabel
        '
        Me.AirspySourceLabel.AutoSize = True
        Me.AirspySourceLabel.Location = New System.Drawing.Point(10, 7)
        Me.AirspySourceLabel.Name = "AirspySourceLabel"
        Me.AirspySourceLabel.Size = New System.Drawing.Size(151, 13)
        Me.AirspySourceLabel.TabIndex = 1
        Me.AirspySourceLabel.Text = "Airspy spectum source (ip:port)"
        '
        'AirspyConnectionAddress
        '
        Me.AirspyConnectionAddress.Location = New System.Drawing.Point(13, 26)
        Me.AirspyConnectionAddress.Name = "AirspyConnectionAddress"
        Me.AirspyConnectionAddress.Size = New System.Drawing.Size(139, 20)
        Me.AirspyConnectionAddress.TabIndex = 0
        Me.AirspyConnectionAddress.Text = "127.0.0.1:5555"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.StoppedLabel)
        Me.TabPage4.Controls.Add(Me.TextBox1)
        Me.TabPage4.Controls.Add(Me.DisplayBinsComboBox)
        Me.TabPage4.Controls.Add(Me.Label5)
        Me.TabPage4.Controls.Add(Me.SampleRateLabel)
        Me.TabPage4.Controls.Add(Me.ShowHideGUIButton)
        Me.TabPage4.Controls.Add(Me.Label4)
        Me.TabPage4.Controls.Add(Me.FrequencyBinsComboBox)
        Me.TabPage4.Controls.Add(Me.Label3)
        Me.TabPage4.Controls.Add(Me.DLLComboBox)
        Me.TabPage4.Controls.Add(Me.ReverseIQCheckBox)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(191, 310)
        Me.TabPage4.TabIndex = 2
        Me.TabPage4.Text = "I/Q"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'StoppedLabel
        '
        Me.StoppedLabel.Location = New System.Drawing.Point(6, 179)
        Me.StoppedLabel.Name = "StoppedLabel"
        Me.StoppedLabel.Size = New System.Drawing.Size(163, 26)
        Me.StoppedLabel.TabIndex = 10
        Me.StoppedLabel.Text = "Spectrum paused click CLOSE this SDR's own UI to resume"
        Me.StoppedLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.StoppedLabel.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(15, 229)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(163, 69)
        Me.TextBox1.TabIndex = 9
        '
        'DisplayBinsComboBox
        '
        Me.DisplayBinsComboBox.FormattingEnabled = True
        Me.DisplayBinsComboBox.Items.AddRange(New Object() {"512", "1024", "2048", "4096"})
        Me.DisplayBinsComboBox.Location = New System.Drawing.Point(82, 86)
        Me.DisplayBinsComboBox.Name = "DisplayBinsComboBox"
        Me.DisplayBinsComboBox.Size = New System.Drawing.Size(87, 21)
        Me.DisplayBinsComboBox.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Display Bins"
        '
        'SampleRateLabel
        '
        Me.SampleRateLabel.AutoSize = True
        Me.SampleRateLabel.Location = New System.Drawing.Point(10, 209)
        Me.SampleRateLabel.Name = "SampleRateLabel"
        Me.SampleRateLabel.Size = New System.Drawing.Size(68, 13)
        Me.SampleRateLabel.TabIndex = 6
        Me.SampleRateLabel.Text = "Sample Rate"
        '
        'ShowHideGUIButton
        '
        Me.ShowHideGUIButton.AutoSize = True
        Me.ShowHideGUIButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShowHideGUIButton.Location = New System.Drawing.Point(11, 154)
        Me.ShowHideGUIButton.Name = "ShowHideGUIButton"
        Me.ShowHideGUIButton.Size = New System.Drawing.Size(164, 22)
        Me.ShowHideGUIButton.TabIndex = 5
        Me.ShowHideGUIButton.Text = "OPEN this SDR's own UI"
        Me.ShowHideGUIButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Freq Bins"
        '
        'FrequencyBinsComboBox
        '
        Me.FrequencyBinsComboBox.FormattingEnabled = True
        Me.FrequencyBinsComboBox.Items.AddRange(New Object() {"8192", "16384", "32768", "65536", "131072", "262144"})
        Me.FrequencyBinsComboBox.Location = New System.Drawing.Point(82, 56)
        Me.FrequencyBinsComboBox.Name = "FrequencyBinsComboBox"
        Me.FrequencyBinsComboBox.Size = New System.Drawing.Size(87, 21)
        Me.FrequencyBinsComboBox.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "ExtIO dll name"
        '
        'DLLComboBox
        '
        Me.DLLComboBox.FormattingEnabled = True
        Me.DLLComboBox.Location = New System.Drawing.Point(5, 27)
        Me.DLLComboBox.Name = "DLLComboBox"
        Me.DLLComboBox.Size = New System.Drawing.Size(183, 21)
        Me.DLLComboBox.TabIndex = 1
        '
        'ReverseIQCheckBox
        '
        Me.ReverseIQCheckBox.AutoSize = True
        Me.ReverseIQCheckBox.Location = New System.Drawing.Point(16, 114)
        Me.ReverseIQCheckBox.Name = "ReverseIQCheckBox"
        Me.ReverseIQCheckBox.Size = New System.Drawing.Size(85, 17)
        Me.ReverseIQCheckBox.TabIndex = 0
        Me.ReverseIQCheckBox.Text = "Reverse I/Q"
        Me.ReverseIQCheckBox.UseVisualStyleBackColor = True
        '
        'SpectrumWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(961, 444)
        Me.Controls.Add(Me.CenterButton)
        Me.Controls.Add(Me.SpectrumTab)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.SpotStatus)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(100, 100)
        Me.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Name = "SpectrumWindow"
        Me.ShowInTaskbar = False
        Me.Text = "Spectrum Monitor"
        Me.SpectrumContextStrip.ResumeLayout(False)
        CType(Me.Spectrum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContrastSlider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StaticSenstivitySlider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Splitter.Panel1.ResumeLayout(False)
        Me.Splitter.Panel1.PerformLayout()
        Me.Splitter.Panel2.ResumeLayout(False)
        CType(Me.Splitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Splitter.ResumeLayout(False)
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Waterfall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SpectrumTab.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SpectrumControlsTLP.ResumeLayout(False)
        Me.SpectrumControlsTLP.PerformLayout()
        Me.SignalGroupBox.ResumeLayout(False)
        Me.SignalGroupBox.PerformLayout()
        Me.SpotGroupBox.ResumeLayout(False)
        Me.SpotGroupBox.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.SeparatorLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
