Namespace AlleRel.Net
Partial Class NetworkStatus
    Inherits SingletonWinform

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NetworkStatus))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PassCurrentLastQSOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TalkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CallForHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowConnectionLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TargetForCallStackingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseConnectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenConnectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreventAutomaticReconnectAttemptsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetStationAsMasterForTelnetTimeSyncToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_AutoSetColumnWidths = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_StopNetworking = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecoveringFromABrokenComputerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RescoreWhenDoneCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResyncAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResyncContestButton = New System.Windows.Forms.Button()
        Me.ResyncSinceButton = New System.Windows.Forms.Button()
        Me.ResyncLastNHours = New System.Windows.Forms.TextBox()
        Me.ResyncLastButton = New System.Windows.Forms.Button()
        Me.RescoreContestButton = New System.Windows.Forms.Button()
        Me.RescoreSinceButton = New System.Windows.Forms.Button()
        Me.RescoreLastButton = New System.Windows.Forms.Button()
        Me.LogQSOsAtAllStationsCheckBox = New System.Windows.Forms.CheckBox()
        Me.TraceMessagesCheckBox = New System.Windows.Forms.CheckBox()
        Me.Run2RadioButton = New System.Windows.Forms.RadioButton()
        Me.Run1RadioButton = New System.Windows.Forms.RadioButton()
        Me.mnu_ConfigDontWorkNonMults = New System.Windows.Forms.CheckBox()
        Me.PartnerLoggingCheckBox = New System.Windows.Forms.CheckBox()
        Me.SetPassButton = New System.Windows.Forms.Button()
        Me.EditComputerNamesButton = New System.Windows.Forms.Button()
        Me.StopNetworkingButton = New System.Windows.Forms.Button()
        Me.ResetSerialNrButton = New System.Windows.Forms.Button()
        Me.ForceTimeSyncButton = New System.Windows.Forms.Button()
        Me.TalkButton = New System.Windows.Forms.Button()
        Me.BlockTxBandCheckBox = New System.Windows.Forms.CheckBox()
        Me.StopTXCqOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.StopTXCheckBox = New System.Windows.Forms.CheckBox()
        Me.BlockTxBandModeCheckBox = New System.Windows.Forms.CheckBox()
        Me.BlockTXCheckBox = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Type = New BrightIdeasSoftware.OLVColumn()
        Me.SubType = New BrightIdeasSoftware.OLVColumn()
        Me.AutoNR = New BrightIdeasSoftware.OLVColumn()
        Me.CRCOk = New BrightIdeasSoftware.OLVColumn()
        Me.Checked = New BrightIdeasSoftware.OLVColumn()
        Me.CopyClearMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NetworkTabs = New System.Windows.Forms.TabControl()
        Me.StationsTab = New System.Windows.Forms.TabPage()
        Me.StationsOLV = New BrightIdeasSoftware.ObjectListView()
        Me.ComputerName = New BrightIdeasSoftware.OLVColumn()
        Me.IPAddress = New BrightIdeasSoftware.OLVColumn()
        Me.PassFreq = New BrightIdeasSoftware.OLVColumn()
        Me.Running = New BrightIdeasSoftware.OLVColumn()
        Me.Last10 = New BrightIdeasSoftware.OLVColumn()
        Me.Last100 = New BrightIdeasSoftware.OLVColumn()
        Me.Freq = New BrightIdeasSoftware.OLVColumn()
        Me.Op = New BrightIdeasSoftware.OLVColumn()
        Me.Message = New BrightIdeasSoftware.OLVColumn()
        Me.Send = New BrightIdeasSoftware.OLVColumn()
        Me.Read = New BrightIdeasSoftware.OLVColumn()
        Me.Master = New BrightIdeasSoftware.OLVColumn()
        Me.Band = New BrightIdeasSoftware.OLVColumn()
        Me.Run1Run2Status = New BrightIdeasSoftware.OLVColumn()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ResynchronizeTab = New System.Windows.Forms.TabPage()
        Me.ResyncGroupBox = New System.Windows.Forms.GroupBox()
        Me.RescoreRecommended = New System.Windows.Forms.Label()
        Me.ResyncTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ResyncDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.ResyncStatusOLV = New BrightIdeasSoftware.ObjectListView()
        Me.OlvColumn1 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn2 = New BrightIdeasSoftware.OLVColumn()
        Me.IsResyncInProgress = New BrightIdeasSoftware.OLVColumn()
        Me.ResyncStatus = New BrightIdeasSoftware.OLVColumn()
        Me.OK = New BrightIdeasSoftware.OLVColumn()
        Me.Fixed = New BrightIdeasSoftware.OLVColumn()
        Me.Failed = New BrightIdeasSoftware.OLVColumn()
        Me.RescoreTab = New System.Windows.Forms.TabPage()
        Me.RescoreGroupBox = New System.Windows.Forms.GroupBox()
        Me.RescoreTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RescoreDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.RescoreLastNHours = New System.Windows.Forms.TextBox()
        Me.OptionsTab = New System.Windows.Forms.TabPage()
        Me.DontSendTelnet = New System.Windows.Forms.CheckBox()
        Me.TelnetDirectAllow = New System.Windows.Forms.CheckBox()
        Me.DisableAllTXInterlocks = New System.Windows.Forms.CheckBox()
        Me.WipePartnerCheckBox = New System.Windows.Forms.CheckBox()
        Me.CallStackTargetTab = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.MultiCallStackingComboBox1 = New System.Windows.Forms.ComboBox()
        Me.MultiCallStackingComboBox2 = New System.Windows.Forms.ComboBox()
        Me.SendLeftRadioButton = New System.Windows.Forms.Button()
        Me.SendRightRadioButton = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ActionsTab = New System.Windows.Forms.TabPage()
        Me.MessagesTab = New System.Windows.Forms.TabPage()
        Me.MessagesRTB = New System.Windows.Forms.RichTextBox()
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.OlvColumn3 = New BrightIdeasSoftware.OLVColumn()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.CopyClearMenuStrip.SuspendLayout()
        Me.NetworkTabs.SuspendLayout()
        Me.StationsTab.SuspendLayout()
        CType(Me.StationsOLV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl2.SuspendLayout()
        Me.ResynchronizeTab.SuspendLayout()
        Me.ResyncGroupBox.SuspendLayout()
        CType(Me.ResyncStatusOLV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RescoreTab.SuspendLayout()
        Me.RescoreGroupBox.SuspendLayout()
        Me.OptionsTab.SuspendLayout()
        Me.CallStackTargetTab.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.ActionsTab.SuspendLayout()
        Me.MessagesTab.SuspendLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PassCurrentLastQSOToolStripMenuItem, Me.ToolStripSeparator1, Me.TalkToolStripMenuItem, Me.CallForHelpToolStripMenuItem, Me.ShowConnectionLogToolStripMenuItem, Me.TargetForCallStackingToolStripMenuItem, Me.ToolStripSeparator2, Me.CloseConnectionToolStripMenuItem, Me.OpenConnectionToolStripMenuItem, Me.PreventAutomaticReconnectAttemptsToolStripMenuItem, Me.SetStationAsMasterForTelnetTimeSyncToolStripMenuItem, Me.ToolStripSeparator3, Me.mnu_AutoSetColumnWidths, Me.mnu_StopNetworking, Me.RecoveringFromABrokenComputerToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(354, 308)
        '
        'PassCurrentLastQSOToolStripMenuItem
        '
        Me.PassCurrentLastQSOToolStripMenuItem.Name = "PassCurrentLastQSOToolStripMenuItem"
        Me.PassCurrentLastQSOToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.PassCurrentLastQSOToolStripMenuItem.Text = "Pass Current/Last QSO"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(350, 6)
        '
        'TalkToolStripMenuItem
        '
        Me.TalkToolStripMenuItem.Name = "TalkToolStripMenuItem"
        Me.TalkToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.TalkToolStripMenuItem.Text = "Talk"
        '
        'CallForHelpToolStripMenuItem
        '
        Me.CallForHelpToolStripMenuItem.Name = "CallForHelpToolStripMenuItem"
        Me.CallForHelpToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.CallForHelpToolStripMenuItem.Text = "Call for Help"
        '
        'ShowConnectionLogToolStripMenuItem
        '
        Me.ShowConnectionLogToolStripMenuItem.Name = "ShowConnectionLogToolStripMenuItem"
        Me.ShowConnectionLogToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.ShowConnectionLogToolStripMenuItem.Text = "Show Connection Log"
        '
        'TargetForCallStackingToolStripMenuItem
        '
        Me.TargetForCallStackingToolStripMenuItem.Name = "TargetForCallStackingToolStripMenuItem"
        Me.TargetForCallStackingToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.TargetForCallStackingToolStripMenuItem.Text = "Target for Call Stacking"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(350, 6)
        '
        'CloseConnectionToolStripMenuItem
        '
        Me.CloseConnectionToolStripMenuItem.Name = "CloseConnectionToolStripMenuItem"
        Me.CloseConnectionToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.CloseConnectionToolStripMenuItem.Text = "Close Connection"
        '
        'OpenConnectionToolStripMenuItem
        '
        Me.OpenConnectionToolStripMenuItem.Name = "OpenConnectionToolStripMenuItem"
        Me.OpenConnectionToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.OpenConnectionToolStripMenuItem.Text = "Open Connection"
        '
        'PreventAutomaticReconnectAttemptsToolStripMenuItem
        '
        Me.PreventAutomaticReconnectAttemptsToolStripMenuItem.Name = "PreventAutomaticReconnectAttemptsToolStripMenuItem"
        Me.PreventAutomaticReconnectAttemptsToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.PreventAutomaticReconnectAttemptsToolStripMenuItem.Text = "Prevent Automatic Reconnect Attempts"
        '
        'SetStationAsMasterForTelnetTimeSyncToolStripMenuItem
        '
        Me.SetStationAsMasterForTelnetTimeSyncToolStripMenuItem.Name = "SetStationAsMasterForTelnetTimeSyncToolStripMenuItem"
        Me.SetStationAsMasterForTelnetTimeSyncToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.SetStationAsMasterForTelnetTimeSyncToolStripMenuItem.Text = "Set station as master for telnet && time sync"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(350, 6)
        '
        'mnu_AutoSetColumnWidths
        '
        Me.mnu_AutoSetColumnWidths.Name = "mnu_AutoSetColumnWidths"
        Me.mnu_AutoSetColumnWidths.Size = New System.Drawing.Size(353, 22)
        Me.mnu_AutoSetColumnWidths.Text = "Auto-Set Column Widths"
        '
        'mnu_StopNetworking
        '
        Me.mnu_StopNetworking.Name = "mnu_StopNetworking"
        Me.mnu_StopNetworking.Size = New System.Drawing.Size(353, 22)
        Me.mnu_StopNetworking.Text = "Stop Networking (not recommended during contest)"
        '
        'RecoveringFromABrokenComputerToolStripMenuItem
        '
        Me.RecoveringFromABrokenComputerToolStripMenuItem.Name = "RecoveringFromABrokenComputerToolStripMenuItem"
        Me.RecoveringFromABrokenComputerToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.RecoveringFromABrokenComputerToolStripMenuItem.Text = "Recovering from a Broken Logging Computer"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(353, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'RescoreWhenDoneCheckBox
        '
        Me.RescoreWhenDoneCheckBox.AutoSize = True
        Me.RescoreWhenDoneCheckBox.Location = New System.Drawing.Point(686, 17)
        Me.RescoreWhenDoneCheckBox.Name = "RescoreWhenDoneCheckBox"
        Me.RescoreWhenDoneCheckBox.Size = New System.Drawing.Size(127, 17)
        Me.RescoreWhenDoneCheckBox.TabIndex = 14
        Me.RescoreWhenDoneCheckBox.Text = "Rescore When Done"
        Me.ToolTip2.SetToolTip(Me.RescoreWhenDoneCheckBox, "Recalculate the score when resync is complete")
        Me.RescoreWhenDoneCheckBox.UseVisualStyleBackColor = True
        '
        'ResyncAllCheckBox
        '
        Me.ResyncAllCheckBox.AutoSize = True
        Me.ResyncAllCheckBox.Location = New System.Drawing.Point(556, 17)
        Me.ResyncAllCheckBox.Name = "ResyncAllCheckBox"
        Me.ResyncAllCheckBox.Size = New System.Drawing.Size(117, 17)
        Me.ResyncAllCheckBox.TabIndex = 13
        Me.ResyncAllCheckBox.Text = "Resync All Stations"
        Me.ToolTip2.SetToolTip(Me.ResyncAllCheckBox, "Resync this machine and run resync with these parameters from all machines current" & _
        "ly connected")
        Me.ResyncAllCheckBox.UseVisualStyleBackColor = True
        '
        'ResyncContestButton
        '
        Me.ResyncContestButton.Location = New System.Drawing.Point(17, 14)
        Me.ResyncContestButton.Name = "ResyncContestButton"
        Me.ResyncContestButton.Size = New System.Drawing.Size(54, 23)
        Me.ResyncContestButton.TabIndex = 10
        Me.ResyncContestButton.Text = "Contest"
        Me.ToolTip2.SetToolTip(Me.ResyncContestButton, "Resync QSOs since the start of this contest")
        Me.ResyncContestButton.UseVisualStyleBackColor = True
        '
        'ResyncSinceButton
        '
        Me.ResyncSinceButton.Location = New System.Drawing.Point(216, 14)
        Me.ResyncSinceButton.Name = "ResyncSinceButton"
        Me.ResyncSinceButton.Size = New System.Drawing.Size(54, 23)
        Me.ResyncSinceButton.TabIndex = 3
        Me.ResyncSinceButton.Text = "Since: "
        Me.ToolTip2.SetToolTip(Me.ResyncSinceButton, "Resync starting at the time specified to the right")
        Me.ResyncSinceButton.UseVisualStyleBackColor = True
        '
        'ResyncLastNHours
        '
        Me.ResyncLastNHours.Location = New System.Drawing.Point(132, 15)
        Me.ResyncLastNHours.Name = "ResyncLastNHours"
        Me.ResyncLastNHours.Size = New System.Drawing.Size(29, 20)
        Me.ResyncLastNHours.TabIndex = 6
        Me.ResyncLastNHours.Text = "4"
        Me.ToolTip2.SetToolTip(Me.ResyncLastNHours, "Number of hours to resync")
        '
        'ResyncLastButton
        '
        Me.ResyncLastButton.Location = New System.Drawing.Point(89, 14)
        Me.ResyncLastButton.Name = "ResyncLastButton"
        Me.ResyncLastButton.Size = New System.Drawing.Size(37, 23)
        Me.ResyncLastButton.TabIndex = 4
        Me.ResyncLastButton.Tag = ""
        Me.ResyncLastButton.Text = "Last "
        Me.ToolTip2.SetToolTip(Me.ResyncLastButton, "Resync QSOs for N hours. ")
        Me.ResyncLastButton.UseVisualStyleBackColor = True
        '
        'RescoreContestButton
        '
        Me.RescoreContestButton.Location = New System.Drawing.Point(17, 17)
        Me.RescoreContestButton.Name = "RescoreContestButton"
        Me.RescoreContestButton.Size = New System.Drawing.Size(54, 23)
        Me.RescoreContestButton.TabIndex = 10
        Me.RescoreContestButton.Text = "Contest"
        Me.ToolTip2.SetToolTip(Me.RescoreContestButton, "Rescore the entire contest")
        Me.RescoreContestButton.UseVisualStyleBackColor = True
        '
        'RescoreSinceButton
        '
        Me.RescoreSinceButton.Location = New System.Drawing.Point(233, 17)
        Me.RescoreSinceButton.Name = "RescoreSinceButton"
        Me.RescoreSinceButton.Size = New System.Drawing.Size(54, 23)
        Me.RescoreSinceButton.TabIndex = 3
        Me.RescoreSinceButton.Text = "Since: "
        Me.ToolTip2.SetToolTip(Me.RescoreSinceButton, "Rescore QSOs since the date specified to the right")
        Me.RescoreSinceButton.UseVisualStyleBackColor = True
        '
        'RescoreLastButton
        '
        Me.RescoreLastButton.Location = New System.Drawing.Point(103, 17)
        Me.RescoreLastButton.Name = "RescoreLastButton"
        Me.RescoreLastButton.Size = New System.Drawing.Size(37, 23)
        Me.RescoreLastButton.TabIndex = 4
        Me.RescoreLastButton.Text = "Last "
        Me.ToolTip2.SetToolTip(Me.RescoreLastButton, "Rescore QSOs for the number of hours specified to the right")
        Me.RescoreLastButton.UseVisualStyleBackColor = True
        '
        'LogQSOsAtAllStationsCheckBox
        '
        Me.LogQSOsAtAllStationsCheckBox.AutoSize = True
        Me.LogQSOsAtAllStationsCheckBox.Location = New System.Drawing.Point(11, 29)
        Me.LogQSOsAtAllStationsCheckBox.Name = "LogQSOsAtAllStationsCheckBox"
        Me.LogQSOsAtAllStationsCheckBox.Size = New System.Drawing.Size(141, 17)
        Me.LogQSOsAtAllStationsCheckBox.TabIndex = 12
        Me.LogQSOsAtAllStationsCheckBox.Text = "Log QSOs at all Stations"
        Me.ToolTip2.SetToolTip(Me.LogQSOsAtAllStationsCheckBox, "Uncheck if you don't want QSOs logged at all stations. This is usually used only i" & _
        "f networking is very unreliable or logs are huge (like a DXpedition).")
        Me.LogQSOsAtAllStationsCheckBox.UseVisualStyleBackColor = True
        '
        'TraceMessagesCheckBox
        '
        Me.TraceMessagesCheckBox.AutoSize = True
        Me.TraceMessagesCheckBox.Location = New System.Drawing.Point(191, 52)
        Me.TraceMessagesCheckBox.Name = "TraceMessagesCheckBox"
        Me.TraceMessagesCheckBox.Size = New System.Drawing.Size(208, 17)
        Me.TraceMessagesCheckBox.TabIndex = 11
        Me.TraceMessagesCheckBox.Text = "Trace Networked Computer Messages"
        Me.ToolTip2.SetToolTip(Me.TraceMessagesCheckBox, "Used for debugging. Turn on only when asked by a developer of the program.")
        Me.TraceMessagesCheckBox.UseVisualStyleBackColor = True
        '
        'Run2RadioButton
        '
        Me.Run2RadioButton.AutoSize = True
        Me.Run2RadioButton.Location = New System.Drawing.Point(68, 6)
        Me.Run2RadioButton.Name = "Run2RadioButton"
        Me.Run2RadioButton.Size = New System.Drawing.Size(76, 17)
        Me.Run2RadioButton.TabIndex = 10
        Me.Run2RadioButton.Text = "Run2/Mult"
        Me.ToolTip2.SetToolTip(Me.Run2RadioButton, "Assign this station to be the Run 2 station")
        Me.Run2RadioButton.UseVisualStyleBackColor = True
        '
        'Run1RadioButton
        '
        Me.Run1RadioButton.AutoSize = True
        Me.Run1RadioButton.BackColor = System.Drawing.Color.Transparent
        Me.Run1RadioButton.Location = New System.Drawing.Point(11, 7)
        Me.Run1RadioButton.Name = "Run1RadioButton"
        Me.Run1RadioButton.Size = New System.Drawing.Size(51, 17)
        Me.Run1RadioButton.TabIndex = 9
        Me.Run1RadioButton.Text = "Run1"
        Me.ToolTip2.SetToolTip(Me.Run1RadioButton, "Assign this station to be the Run 1 station")
        Me.Run1RadioButton.UseVisualStyleBackColor = False
        '
        'mnu_ConfigDontWorkNonMults
        '
        Me.mnu_ConfigDontWorkNonMults.AutoSize = True
        Me.mnu_ConfigDontWorkNonMults.Location = New System.Drawing.Point(11, 52)
        Me.mnu_ConfigDontWorkNonMults.Name = "mnu_ConfigDontWorkNonMults"
        Me.mnu_ConfigDontWorkNonMults.Size = New System.Drawing.Size(169, 17)
        Me.mnu_ConfigDontWorkNonMults.TabIndex = 8
        Me.mnu_ConfigDontWorkNonMults.Text = "Mult-One don't work non-mults"
        Me.ToolTip2.SetToolTip(Me.mnu_ConfigDontWorkNonMults, "Show a warning if you are trying to work a non-mult (used for CQWW M/S)")
        Me.mnu_ConfigDontWorkNonMults.UseVisualStyleBackColor = True
        '
        'PartnerLoggingCheckBox
        '
        Me.PartnerLoggingCheckBox.AutoSize = True
        Me.PartnerLoggingCheckBox.Location = New System.Drawing.Point(31, 123)
        Me.PartnerLoggingCheckBox.Name = "PartnerLoggingCheckBox"
        Me.PartnerLoggingCheckBox.Size = New System.Drawing.Size(140, 17)
        Me.PartnerLoggingCheckBox.TabIndex = 3
        Me.PartnerLoggingCheckBox.Text = "Partner Mode (not used)"
        Me.ToolTip2.SetToolTip(Me.PartnerLoggingCheckBox, resources.GetString("PartnerLoggingCheckBox.ToolTip"))
        Me.PartnerLoggingCheckBox.UseVisualStyleBackColor = True
        '
        'SetPassButton
        '
        Me.SetPassButton.AutoSize = True
        Me.SetPassButton.Location = New System.Drawing.Point(6, 35)
        Me.SetPassButton.Name = "SetPassButton"
        Me.SetPassButton.Size = New System.Drawing.Size(137, 23)
        Me.SetPassButton.TabIndex = 13
        Me.SetPassButton.Text = "Set Your Pass Frequency"
        Me.ToolTip2.SetToolTip(Me.SetPassButton, "Set the frequency that you want other ops to recommend when they are passing mult" & _
        "s to you. ")
        Me.SetPassButton.UseVisualStyleBackColor = True
        '
        'EditComputerNamesButton
        '
        Me.EditComputerNamesButton.AutoSize = True
        Me.EditComputerNamesButton.Location = New System.Drawing.Point(158, 35)
        Me.EditComputerNamesButton.Name = "EditComputerNamesButton"
        Me.EditComputerNamesButton.Size = New System.Drawing.Size(135, 23)
        Me.EditComputerNamesButton.TabIndex = 12
        Me.EditComputerNamesButton.Text = "Edit Computer Addresses"
        Me.ToolTip2.SetToolTip(Me.EditComputerNamesButton, "Edit the computer names.  Needed only for contest hosts that want complete control" & _
        " over which computers join the network.  It is also use to network stations acros" & _
        "s a WAN.")
        Me.EditComputerNamesButton.UseVisualStyleBackColor = True
        '
        'StopNetworkingButton
        '
        Me.StopNetworkingButton.AutoSize = True
        Me.StopNetworkingButton.Location = New System.Drawing.Point(89, 6)
        Me.StopNetworkingButton.Name = "StopNetworkingButton"
        Me.StopNetworkingButton.Size = New System.Drawing.Size(96, 23)
        Me.StopNetworkingButton.TabIndex = 11
        Me.StopNetworkingButton.Text = "Stop Networking"
        Me.ToolTip2.SetToolTip(Me.StopNetworkingButton, "End networking mode. Click on the Network Status window to restart.")
        Me.StopNetworkingButton.UseVisualStyleBackColor = True
        '
        'ResetSerialNrButton
        '
        Me.ResetSerialNrButton.AutoSize = True
        Me.ResetSerialNrButton.Location = New System.Drawing.Point(299, 6)
        Me.ResetSerialNrButton.Name = "ResetSerialNrButton"
        Me.ResetSerialNrButton.Size = New System.Drawing.Size(185, 23)
        Me.ResetSerialNrButton.TabIndex = 2
        Me.ResetSerialNrButton.Text = "Reset Serial Numbers at all Stations"
        Me.ToolTip2.SetToolTip(Me.ResetSerialNrButton, "Release reserved serial numbers at all station.  Use sparingly.  Contest sponsors " & _
        "don't care about gaps in serial numbers. ")
        Me.ResetSerialNrButton.UseVisualStyleBackColor = True
        '
        'ForceTimeSyncButton
        '
        Me.ForceTimeSyncButton.AutoSize = True
        Me.ForceTimeSyncButton.Location = New System.Drawing.Point(193, 6)
        Me.ForceTimeSyncButton.Name = "ForceTimeSyncButton"
        Me.ForceTimeSyncButton.Size = New System.Drawing.Size(98, 23)
        Me.ForceTimeSyncButton.TabIndex = 1
        Me.ForceTimeSyncButton.Text = "Force Time Sync"
        Me.ToolTip2.SetToolTip(Me.ForceTimeSyncButton, "Force other stations time to synchronize to yours.  Their computer MUST be in admi" & _
        "n mode for this to work. Changing time is an admin function.")
        Me.ForceTimeSyncButton.UseVisualStyleBackColor = True
        '
        'TalkButton
        '
        Me.TalkButton.AutoSize = True
        Me.TalkButton.Location = New System.Drawing.Point(6, 6)
        Me.TalkButton.Name = "TalkButton"
        Me.TalkButton.Size = New System.Drawing.Size(75, 23)
        Me.TalkButton.TabIndex = 0
        Me.TalkButton.Text = "Talk (Ctl-E)"
        Me.ToolTip2.SetToolTip(Me.TalkButton, "Open the talk window.")
        Me.TalkButton.UseVisualStyleBackColor = True
        '
        'BlockTxBandCheckBox
        '
        Me.BlockTxBandCheckBox.AutoSize = True
        Me.BlockTxBandCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BlockTxBandCheckBox.Location = New System.Drawing.Point(433, 23)
        Me.BlockTxBandCheckBox.Name = "BlockTxBandCheckBox"
        Me.BlockTxBandCheckBox.Size = New System.Drawing.Size(445, 17)
        Me.BlockTxBandCheckBox.TabIndex = 18
        Me.BlockTxBandCheckBox.Text = "Block my transmitter only if another station is transmitting on same band. No M1/" & _
    "M2 rules."
        Me.ToolTip2.SetToolTip(Me.BlockTxBandCheckBox, "Prevent my transmitter from sending only if another station is transmitting on sa" & _
        "me band")
        Me.BlockTxBandCheckBox.UseVisualStyleBackColor = True
        '
        'StopTXCqOnlyCheckBox
        '
        Me.StopTXCqOnlyCheckBox.AutoSize = True
        Me.StopTXCqOnlyCheckBox.Location = New System.Drawing.Point(433, 85)
        Me.StopTXCqOnlyCheckBox.Name = "StopTXCqOnlyCheckBox"
        Me.StopTXCqOnlyCheckBox.Size = New System.Drawing.Size(361, 17)
        Me.StopTXCqOnlyCheckBox.TabIndex = 17
        Me.StopTXCqOnlyCheckBox.Text = "Stop my station from transmitting to prevent other station block, CQ only"
        Me.ToolTip2.SetToolTip(Me.StopTXCqOnlyCheckBox, "Stop my transmitter when another station wants to TX only when this station is sen" & _
        "ding a CQ")
        Me.StopTXCqOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'StopTXCheckBox
        '
        Me.StopTXCheckBox.AutoSize = True
        Me.StopTXCheckBox.Location = New System.Drawing.Point(433, 65)
        Me.StopTXCheckBox.Name = "StopTXCheckBox"
        Me.StopTXCheckBox.Size = New System.Drawing.Size(318, 17)
        Me.StopTXCheckBox.TabIndex = 16
        Me.StopTXCheckBox.Text = "Stop my station from transmitting to prevent other station block"
        Me.ToolTip2.SetToolTip(Me.StopTXCheckBox, "Stop my transmitter when another station wants to TX")
        Me.StopTXCheckBox.UseVisualStyleBackColor = True
        '
        'BlockTxBandModeCheckBox
        '
        Me.BlockTxBandModeCheckBox.AutoSize = True
        Me.BlockTxBandModeCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BlockTxBandModeCheckBox.Location = New System.Drawing.Point(433, 44)
        Me.BlockTxBandModeCheckBox.Name = "BlockTxBandModeCheckBox"
        Me.BlockTxBandModeCheckBox.Size = New System.Drawing.Size(485, 17)
        Me.BlockTxBandModeCheckBox.TabIndex = 5
        Me.BlockTxBandModeCheckBox.Text = "Block my transmitter only if another station transmitting on same band and mode. " & _
    "No M1/M2 rules."
        Me.ToolTip2.SetToolTip(Me.BlockTxBandModeCheckBox, "Prevent my transmitter from sending only if another station transmitting on same " & _
        "band and mode")
        Me.BlockTxBandModeCheckBox.UseVisualStyleBackColor = True
        '
        'BlockTXCheckBox
        '
        Me.BlockTXCheckBox.AutoSize = True
        Me.BlockTXCheckBox.Location = New System.Drawing.Point(433, 3)
        Me.BlockTXCheckBox.Name = "BlockTXCheckBox"
        Me.BlockTXCheckBox.Size = New System.Drawing.Size(250, 17)
        Me.BlockTXCheckBox.TabIndex = 4
        Me.BlockTXCheckBox.Text = "Block my transmitter with M1 && M2 contest rules"
        Me.ToolTip2.SetToolTip(Me.BlockTXCheckBox, "Prevent my transmitter from sending")
        Me.BlockTXCheckBox.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 3000
        '
        'Type
        '
        Me.Type.AspectName = "Type"
        Me.Type.CellPadding = Nothing
        Me.Type.DisplayIndex = 3
        Me.Type.FillsFreeSpace = True
        Me.Type.IsEditable = False
        Me.Type.IsVisible = False
        Me.Type.Text = "Type"
        '
        'SubType
        '
        Me.SubType.AspectName = "SubType"
        Me.SubType.CellPadding = Nothing
        Me.SubType.DisplayIndex = 4
        Me.SubType.FillsFreeSpace = True
        Me.SubType.IsEditable = False
        Me.SubType.IsVisible = False
        Me.SubType.Text = "SubType"
        '
        'AutoNR
        '
        Me.AutoNR.AspectName = "AutoNR"
        Me.AutoNR.CellPadding = Nothing
        Me.AutoNR.FillsFreeSpace = True
        Me.AutoNR.IsVisible = False
        '
        'CRCOk
        '
        Me.CRCOk.AspectName = "CRCOk"
        Me.CRCOk.AspectToStringFormat = ""
        Me.CRCOk.CellPadding = Nothing
        Me.CRCOk.DisplayIndex = 2
        Me.CRCOk.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.CRCOk.IsEditable = False
        Me.CRCOk.IsVisible = False
        Me.CRCOk.Text = "OK?"
        Me.CRCOk.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.CRCOk.Width = 76
        '
        'Checked
        '
        Me.Checked.AspectName = "Checked"
        Me.Checked.CellPadding = Nothing
        Me.Checked.DisplayIndex = 4
        Me.Checked.IsVisible = False
        Me.Checked.Text = "# Ckd"
        Me.Checked.Width = 64
        '
        'CopyClearMenuStrip
        '
        Me.CopyClearMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearToolStripMenuItem, Me.CopyToolStripMenuItem, Me.SelectAllToolStripMenuItem})
        Me.CopyClearMenuStrip.Name = "CopyClearMenuStrip"
        Me.CopyClearMenuStrip.Size = New System.Drawing.Size(156, 70)
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.ClearToolStripMenuItem.Text = "Clear Messages"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select All"
        '
        'NetworkTabs
        '
        Me.NetworkTabs.Controls.Add(Me.StationsTab)
        Me.NetworkTabs.Controls.Add(Me.ResynchronizeTab)
        Me.NetworkTabs.Controls.Add(Me.RescoreTab)
        Me.NetworkTabs.Controls.Add(Me.OptionsTab)
        Me.NetworkTabs.Controls.Add(Me.CallStackTargetTab)
        Me.NetworkTabs.Controls.Add(Me.ActionsTab)
        Me.NetworkTabs.Controls.Add(Me.MessagesTab)
        Me.NetworkTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NetworkTabs.Location = New System.Drawing.Point(0, 0)
        Me.NetworkTabs.Name = "NetworkTabs"
        Me.NetworkTabs.SelectedIndex = 0
        Me.NetworkTabs.Size = New System.Drawing.Size(1033, 175)
        Me.NetworkTabs.TabIndex = 11
        '
        'StationsTab
        '
        Me.StationsTab.Controls.Add(Me.StationsOLV)
        Me.StationsTab.Controls.Add(Me.TabControl2)
        Me.StationsTab.Location = New System.Drawing.Point(4, 22)
        Me.StationsTab.Name = "StationsTab"
        Me.StationsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.StationsTab.Size = New System.Drawing.Size(1025, 149)
        Me.StationsTab.TabIndex = 0
        Me.StationsTab.Text = "Stations"
        Me.StationsTab.UseVisualStyleBackColor = True
        '
        'StationsOLV
        '
        Me.StationsOLV.AllColumns.Add(Me.ComputerName)
        Me.StationsOLV.AllColumns.Add(Me.IPAddress)
        Me.StationsOLV.AllColumns.Add(Me.PassFreq)
        Me.StationsOLV.AllColumns.Add(Me.Running)
        Me.StationsOLV.AllColumns.Add(Me.Last10)
        Me.StationsOLV.AllColumns.Add(Me.Last100)
        Me.StationsOLV.AllColumns.Add(Me.Freq)
        Me.StationsOLV.AllColumns.Add(Me.Op)
        Me.StationsOLV.AllColumns.Add(Me.Message)
        Me.StationsOLV.AllColumns.Add(Me.Send)
        Me.StationsOLV.AllColumns.Add(Me.Read)
        Me.StationsOLV.AllColumns.Add(Me.Master)
        Me.StationsOLV.AllColumns.Add(Me.Band)
        Me.StationsOLV.AllColumns.Add(Me.Run1Run2Status)
        Me.StationsOLV.AllColumns.Add(Me.OlvColumn3)
        Me.StationsOLV.AllowColumnReorder = True
        Me.StationsOLV.AutoArrange = False
        Me.StationsOLV.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.SingleClick
        Me.StationsOLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ComputerName, Me.IPAddress, Me.PassFreq, Me.Running, Me.Last10, Me.Last100, Me.Freq, Me.Op, Me.Message, Me.Send, Me.Read, Me.Master, Me.Band, Me.Run1Run2Status, Me.OlvColumn3})
        Me.StationsOLV.ContextMenuStrip = Me.ContextMenuStrip1
        Me.StationsOLV.Cursor = System.Windows.Forms.Cursors.Default
        Me.StationsOLV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StationsOLV.HasCollapsibleGroups = False
        Me.StationsOLV.HeaderUsesThemes = False
        Me.StationsOLV.HideSelection = False
        Me.StationsOLV.Location = New System.Drawing.Point(3, 3)
        Me.StationsOLV.MultiSelect = False
        Me.StationsOLV.Name = "StationsOLV"
        Me.StationsOLV.ShowGroups = False
        Me.StationsOLV.Size = New System.Drawing.Size(1019, 143)
        Me.StationsOLV.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.StationsOLV.TabIndex = 3
        Me.StationsOLV.TintSortColumn = True
        Me.StationsOLV.UseAlternatingBackColors = True
        Me.StationsOLV.UseCellFormatEvents = True
        Me.StationsOLV.UseCompatibleStateImageBehavior = False
        Me.StationsOLV.UseHotItem = True
        Me.StationsOLV.View = System.Windows.Forms.View.Details
        '
        'ComputerName
        '
        Me.ComputerName.AspectName = "ComputerName"
        Me.ComputerName.CellPadding = Nothing
        Me.ComputerName.Hideable = False
        Me.ComputerName.Text = "Computer"
        Me.ComputerName.Width = 113
        '
        'IPAddress
        '
        Me.IPAddress.AspectName = "IPandPort"
        Me.IPAddress.CellPadding = Nothing
        Me.IPAddress.Text = "IP Address"
        Me.IPAddress.Width = 113
        '
        'PassFreq
        '
        Me.PassFreq.AspectName = "PassFrequency"
        Me.PassFreq.AspectToStringFormat = "{0:F}"
        Me.PassFreq.CellPadding = Nothing
        Me.PassFreq.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PassFreq.IsEditable = False
        Me.PassFreq.Text = "Pass"
        Me.PassFreq.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PassFreq.Width = 76
        '
        'Running
        '
        Me.Running.AspectName = "RunningLabel"
        Me.Running.CellPadding = Nothing
        Me.Running.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Running.Text = "Run"
        Me.Running.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Running.Width = 91
        '
        'Last10
        '
        Me.Last10.AspectName = "Last10"
        Me.Last10.CellPadding = Nothing
        Me.Last10.Text = "10"
        Me.Last10.Width = 65
        '
        'Last100
        '
        Me.Last100.AspectName = "Last100"
        Me.Last100.CellPadding = Nothing
        Me.Last100.Text = "100"
        Me.Last100.Width = 64
        '
        'Freq
        '
        Me.Freq.AspectName = "Freq"
        Me.Freq.AspectToStringFormat = "{0:F}"
        Me.Freq.CellPadding = Nothing
        Me.Freq.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Freq.Text = "Freq"
        Me.Freq.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Freq.Width = 104
        '
        'Op
        '
        Me.Op.AspectName = "Operator_Renamed"
        Me.Op.CellPadding = Nothing
        Me.Op.Text = "Op"
        '
        'Message
        '
        Me.Message.AspectName = "Message"
        Me.Message.CellPadding = Nothing
        Me.Message.Text = "Msg"
        Me.Message.Width = 101
        '
        'Send
        '
        Me.Send.AspectName = "IsWriterConnected"
        Me.Send.CellPadding = Nothing
        Me.Send.Text = "Send"
        '
        'Read
        '
        Me.Read.AspectName = "IsReaderConnected"
        Me.Read.CellPadding = Nothing
        Me.Read.Text = "Receive"
        '
        'Master
        '
        Me.Master.AspectName = "IsMaster"
        Me.Master.CellPadding = Nothing
        Me.Master.CheckBoxes = True
        Me.Master.FillsFreeSpace = True
        Me.Master.Text = "Master"
        '
        'Band
        '
        Me.Band.AspectName = "Band"
        Me.Band.CellPadding = Nothing
        Me.Band.Text = "Band"
        '
        'Run1Run2Status
        '
        Me.Run1Run2Status.AspectName = "IsRun1Run2Status"
        Me.Run1Run2Status.CellPadding = Nothing
        Me.Run1Run2Status.Text = "R/M"
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Location = New System.Drawing.Point(143, 34)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(599, 14)
        Me.TabControl2.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(591, 0)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(591, 0)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ResynchronizeTab
        '
        Me.ResynchronizeTab.Controls.Add(Me.ResyncGroupBox)
        Me.ResynchronizeTab.Controls.Add(Me.ResyncStatusOLV)
        Me.ResynchronizeTab.Location = New System.Drawing.Point(4, 22)
        Me.ResynchronizeTab.Name = "ResynchronizeTab"
        Me.ResynchronizeTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ResynchronizeTab.Size = New System.Drawing.Size(1025, 149)
        Me.ResynchronizeTab.TabIndex = 1
        Me.ResynchronizeTab.Text = "Resynchronize  "
        Me.ResynchronizeTab.UseVisualStyleBackColor = True
        '
        'ResyncGroupBox
        '
        Me.ResyncGroupBox.Controls.Add(Me.RescoreWhenDoneCheckBox)
        Me.ResyncGroupBox.Controls.Add(Me.ResyncAllCheckBox)
        Me.ResyncGroupBox.Controls.Add(Me.RescoreRecommended)
        Me.ResyncGroupBox.Controls.Add(Me.ResyncTimePicker)
        Me.ResyncGroupBox.Controls.Add(Me.ResyncContestButton)
        Me.ResyncGroupBox.Controls.Add(Me.ResyncSinceButton)
        Me.ResyncGroupBox.Controls.Add(Me.Label3)
        Me.ResyncGroupBox.Controls.Add(Me.ResyncDatePicker)
        Me.ResyncGroupBox.Controls.Add(Me.ResyncLastNHours)
        Me.ResyncGroupBox.Controls.Add(Me.ResyncLastButton)
        Me.ResyncGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResyncGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.ResyncGroupBox.Name = "ResyncGroupBox"
        Me.ResyncGroupBox.Size = New System.Drawing.Size(1019, 39)
        Me.ResyncGroupBox.TabIndex = 10
        Me.ResyncGroupBox.TabStop = False
        Me.ResyncGroupBox.Text = "Resync"
        '
        'RescoreRecommended
        '
        Me.RescoreRecommended.AutoSize = True
        Me.RescoreRecommended.Location = New System.Drawing.Point(819, 19)
        Me.RescoreRecommended.Name = "RescoreRecommended"
        Me.RescoreRecommended.Size = New System.Drawing.Size(192, 13)
        Me.RescoreRecommended.TabIndex = 12
        Me.RescoreRecommended.Text = "Rescore recommended when complete"
        Me.RescoreRecommended.Visible = False
        '
        'ResyncTimePicker
        '
        Me.ResyncTimePicker.CustomFormat = "HH:mm"
        Me.ResyncTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.ResyncTimePicker.Location = New System.Drawing.Point(482, 15)
        Me.ResyncTimePicker.Name = "ResyncTimePicker"
        Me.ResyncTimePicker.ShowUpDown = True
        Me.ResyncTimePicker.Size = New System.Drawing.Size(68, 20)
        Me.ResyncTimePicker.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(165, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Hours"
        '
        'ResyncDatePicker
        '
        Me.ResyncDatePicker.Location = New System.Drawing.Point(276, 15)
        Me.ResyncDatePicker.Name = "ResyncDatePicker"
        Me.ResyncDatePicker.Size = New System.Drawing.Size(200, 20)
        Me.ResyncDatePicker.TabIndex = 5
        '
        'ResyncStatusOLV
        '
        Me.ResyncStatusOLV.AllColumns.Add(Me.OlvColumn1)
        Me.ResyncStatusOLV.AllColumns.Add(Me.OlvColumn2)
        Me.ResyncStatusOLV.AllColumns.Add(Me.CRCOk)
        Me.ResyncStatusOLV.AllColumns.Add(Me.IsResyncInProgress)
        Me.ResyncStatusOLV.AllColumns.Add(Me.ResyncStatus)
        Me.ResyncStatusOLV.AllColumns.Add(Me.Checked)
        Me.ResyncStatusOLV.AllColumns.Add(Me.OK)
        Me.ResyncStatusOLV.AllColumns.Add(Me.Fixed)
        Me.ResyncStatusOLV.AllColumns.Add(Me.Failed)
        Me.ResyncStatusOLV.AllowColumnReorder = True
        Me.ResyncStatusOLV.AutoArrange = False
        Me.ResyncStatusOLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.OlvColumn1, Me.OlvColumn2, Me.IsResyncInProgress, Me.ResyncStatus, Me.OK, Me.Fixed, Me.Failed})
        Me.ResyncStatusOLV.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ResyncStatusOLV.HasCollapsibleGroups = False
        Me.ResyncStatusOLV.HeaderUsesThemes = False
        Me.ResyncStatusOLV.HideSelection = False
        Me.ResyncStatusOLV.Location = New System.Drawing.Point(3, 54)
        Me.ResyncStatusOLV.Name = "ResyncStatusOLV"
        Me.ResyncStatusOLV.ShowGroups = False
        Me.ResyncStatusOLV.Size = New System.Drawing.Size(945, 82)
        Me.ResyncStatusOLV.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ResyncStatusOLV.TabIndex = 4
        Me.ResyncStatusOLV.TintSortColumn = True
        Me.ResyncStatusOLV.UseCellFormatEvents = True
        Me.ResyncStatusOLV.UseCompatibleStateImageBehavior = False
        Me.ResyncStatusOLV.View = System.Windows.Forms.View.Details
        '
        'OlvColumn1
        '
        Me.OlvColumn1.AspectName = "ComputerName"
        Me.OlvColumn1.CellPadding = Nothing
        Me.OlvColumn1.Text = "Name"
        Me.OlvColumn1.Width = 113
        '
        'OlvColumn2
        '
        Me.OlvColumn2.AspectName = "IPandPort"
        Me.OlvColumn2.CellPadding = Nothing
        Me.OlvColumn2.Text = "IP Address"
        Me.OlvColumn2.Width = 113
        '
        'IsResyncInProgress
        '
        Me.IsResyncInProgress.AspectName = "IsResyncInProgress"
        Me.IsResyncInProgress.CellPadding = Nothing
        Me.IsResyncInProgress.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.IsResyncInProgress.Text = "In Prog"
        Me.IsResyncInProgress.Width = 91
        '
        'ResyncStatus
        '
        Me.ResyncStatus.AspectName = "ResyncStatus"
        Me.ResyncStatus.CellPadding = Nothing
        Me.ResyncStatus.Text = "Status"
        Me.ResyncStatus.Width = 300
        '
        'OK
        '
        Me.OK.AspectName = "Ok"
        Me.OK.AspectToStringFormat = ""
        Me.OK.CellPadding = Nothing
        Me.OK.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OK.Text = "# Hours OK"
        Me.OK.Width = 104
        '
        'Fixed
        '
        Me.Fixed.AspectName = "Fixed"
        Me.Fixed.CellPadding = Nothing
        Me.Fixed.Text = "# Hours Fixed"
        Me.Fixed.Width = 101
        '
        'Failed
        '
        Me.Failed.AspectName = "Failed"
        Me.Failed.CellPadding = Nothing
        Me.Failed.FillsFreeSpace = True
        Me.Failed.Text = "# Hours Failed"
        Me.Failed.Width = 110
        '
        'RescoreTab
        '
        Me.RescoreTab.AutoScroll = True
        Me.RescoreTab.Controls.Add(Me.RescoreGroupBox)
        Me.RescoreTab.Location = New System.Drawing.Point(4, 22)
        Me.RescoreTab.Name = "RescoreTab"
        Me.RescoreTab.Size = New System.Drawing.Size(1025, 149)
        Me.RescoreTab.TabIndex = 6
        Me.RescoreTab.Text = "Rescore"
        Me.RescoreTab.UseVisualStyleBackColor = True
        '
        'RescoreGroupBox
        '
        Me.RescoreGroupBox.Controls.Add(Me.RescoreTimePicker)
        Me.RescoreGroupBox.Controls.Add(Me.RescoreContestButton)
        Me.RescoreGroupBox.Controls.Add(Me.RescoreSinceButton)
        Me.RescoreGroupBox.Controls.Add(Me.Label4)
        Me.RescoreGroupBox.Controls.Add(Me.RescoreDatePicker)
        Me.RescoreGroupBox.Controls.Add(Me.RescoreLastNHours)
        Me.RescoreGroupBox.Controls.Add(Me.RescoreLastButton)
        Me.RescoreGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.RescoreGroupBox.Name = "RescoreGroupBox"
        Me.RescoreGroupBox.Size = New System.Drawing.Size(584, 49)
        Me.RescoreGroupBox.TabIndex = 11
        Me.RescoreGroupBox.TabStop = False
        Me.RescoreGroupBox.Text = "Rescore Log, No Log Resync"
        '
        'RescoreTimePicker
        '
        Me.RescoreTimePicker.CustomFormat = "HH:mm"
        Me.RescoreTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.RescoreTimePicker.Location = New System.Drawing.Point(499, 18)
        Me.RescoreTimePicker.Name = "RescoreTimePicker"
        Me.RescoreTimePicker.ShowUpDown = True
        Me.RescoreTimePicker.Size = New System.Drawing.Size(67, 20)
        Me.RescoreTimePicker.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(181, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Hours"
        '
        'RescoreDatePicker
        '
        Me.RescoreDatePicker.Location = New System.Drawing.Point(293, 18)
        Me.RescoreDatePicker.Name = "RescoreDatePicker"
        Me.RescoreDatePicker.Size = New System.Drawing.Size(200, 20)
        Me.RescoreDatePicker.TabIndex = 5
        '
        'RescoreLastNHours
        '
        Me.RescoreLastNHours.Location = New System.Drawing.Point(146, 18)
        Me.RescoreLastNHours.Name = "RescoreLastNHours"
        Me.RescoreLastNHours.Size = New System.Drawing.Size(29, 20)
        Me.RescoreLastNHours.TabIndex = 6
        Me.RescoreLastNHours.Text = "4"
        '
        'OptionsTab
        '
        Me.OptionsTab.AutoScroll = True
        Me.OptionsTab.Controls.Add(Me.BlockTxBandCheckBox)
        Me.OptionsTab.Controls.Add(Me.StopTXCqOnlyCheckBox)
        Me.OptionsTab.Controls.Add(Me.StopTXCheckBox)
        Me.OptionsTab.Controls.Add(Me.DontSendTelnet)
        Me.OptionsTab.Controls.Add(Me.TelnetDirectAllow)
        Me.OptionsTab.Controls.Add(Me.DisableAllTXInterlocks)
        Me.OptionsTab.Controls.Add(Me.LogQSOsAtAllStationsCheckBox)
        Me.OptionsTab.Controls.Add(Me.TraceMessagesCheckBox)
        Me.OptionsTab.Controls.Add(Me.Run2RadioButton)
        Me.OptionsTab.Controls.Add(Me.Run1RadioButton)
        Me.OptionsTab.Controls.Add(Me.mnu_ConfigDontWorkNonMults)
        Me.OptionsTab.Controls.Add(Me.BlockTxBandModeCheckBox)
        Me.OptionsTab.Controls.Add(Me.BlockTXCheckBox)
        Me.OptionsTab.Controls.Add(Me.PartnerLoggingCheckBox)
        Me.OptionsTab.Controls.Add(Me.WipePartnerCheckBox)
        Me.OptionsTab.Location = New System.Drawing.Point(4, 22)
        Me.OptionsTab.Name = "OptionsTab"
        Me.OptionsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.OptionsTab.Size = New System.Drawing.Size(1025, 149)
        Me.OptionsTab.TabIndex = 2
        Me.OptionsTab.Text = "Options"
        Me.OptionsTab.UseVisualStyleBackColor = True
        '
        'DontSendTelnet
        '
        Me.DontSendTelnet.AutoSize = True
        Me.DontSendTelnet.Location = New System.Drawing.Point(433, 125)
        Me.DontSendTelnet.Name = "DontSendTelnet"
        Me.DontSendTelnet.Size = New System.Drawing.Size(287, 17)
        Me.DontSendTelnet.TabIndex = 15
        Me.DontSendTelnet.Text = "Do Not Send Telnet Spots to Other Stations in Network"
        Me.DontSendTelnet.UseVisualStyleBackColor = True
        Me.DontSendTelnet.Visible = False
        '
        'TelnetDirectAllow
        '
        Me.TelnetDirectAllow.AutoSize = True
        Me.TelnetDirectAllow.Location = New System.Drawing.Point(433, 105)
        Me.TelnetDirectAllow.Name = "TelnetDirectAllow"
        Me.TelnetDirectAllow.Size = New System.Drawing.Size(172, 17)
        Me.TelnetDirectAllow.TabIndex = 14
        Me.TelnetDirectAllow.Text = "Allow Direct Telnet Connection"
        Me.TelnetDirectAllow.UseVisualStyleBackColor = True
        Me.TelnetDirectAllow.Visible = False
        '
        'DisableAllTXInterlocks
        '
        Me.DisableAllTXInterlocks.AutoSize = True
        Me.DisableAllTXInterlocks.Enabled = False
        Me.DisableAllTXInterlocks.Location = New System.Drawing.Point(31, 104)
        Me.DisableAllTXInterlocks.Name = "DisableAllTXInterlocks"
        Me.DisableAllTXInterlocks.Size = New System.Drawing.Size(262, 17)
        Me.DisableAllTXInterlocks.TabIndex = 13
        Me.DisableAllTXInterlocks.Text = "Disable All Software Transmit Interlocks (not used)"
        Me.DisableAllTXInterlocks.UseVisualStyleBackColor = True
        Me.DisableAllTXInterlocks.Visible = False
        '
        'WipePartnerCheckBox
        '
        Me.WipePartnerCheckBox.AutoSize = True
        Me.WipePartnerCheckBox.Location = New System.Drawing.Point(191, 30)
        Me.WipePartnerCheckBox.Name = "WipePartnerCheckBox"
        Me.WipePartnerCheckBox.Size = New System.Drawing.Size(226, 17)
        Me.WipePartnerCheckBox.TabIndex = 2
        Me.WipePartnerCheckBox.Text = "Wipe callsign when logged by stack target"
        Me.WipePartnerCheckBox.UseVisualStyleBackColor = True
        '
        'CallStackTargetTab
        '
        Me.CallStackTargetTab.AutoScroll = True
        Me.CallStackTargetTab.Controls.Add(Me.TableLayoutPanel1)
        Me.CallStackTargetTab.Location = New System.Drawing.Point(4, 22)
        Me.CallStackTargetTab.Name = "CallStackTargetTab"
        Me.CallStackTargetTab.Size = New System.Drawing.Size(1025, 149)
        Me.CallStackTargetTab.TabIndex = 5
        Me.CallStackTargetTab.Text = "Call Stack Targets"
        Me.CallStackTargetTab.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MultiCallStackingComboBox1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.MultiCallStackingComboBox2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.SendLeftRadioButton, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.SendRightRadioButton, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(546, 75)
        Me.TableLayoutPanel1.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(129, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Destination Radio"
        '
        'MultiCallStackingComboBox1
        '
        Me.MultiCallStackingComboBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MultiCallStackingComboBox1.FormattingEnabled = True
        Me.MultiCallStackingComboBox1.Items.AddRange(New Object() {"None", "Send Partner F-Keys to Stack Target VFOA/Radio1", "Send Partner F-Keys to Stack Target VFOB/Radio2"})
        Me.MultiCallStackingComboBox1.Location = New System.Drawing.Point(132, 19)
        Me.MultiCallStackingComboBox1.Margin = New System.Windows.Forms.Padding(6, 6, 0, 0)
        Me.MultiCallStackingComboBox1.Name = "MultiCallStackingComboBox1"
        Me.MultiCallStackingComboBox1.Size = New System.Drawing.Size(414, 21)
        Me.MultiCallStackingComboBox1.TabIndex = 19
        '
        'MultiCallStackingComboBox2
        '
        Me.MultiCallStackingComboBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MultiCallStackingComboBox2.FormattingEnabled = True
        Me.MultiCallStackingComboBox2.Items.AddRange(New Object() {"None", "Send Partner F-Keys to Stack Target VFOA/Radio1", "Send Partner F-Keys to Stack Target VFOB/Radio2"})
        Me.MultiCallStackingComboBox2.Location = New System.Drawing.Point(132, 50)
        Me.MultiCallStackingComboBox2.Margin = New System.Windows.Forms.Padding(6, 6, 0, 0)
        Me.MultiCallStackingComboBox2.Name = "MultiCallStackingComboBox2"
        Me.MultiCallStackingComboBox2.Size = New System.Drawing.Size(414, 21)
        Me.MultiCallStackingComboBox2.TabIndex = 13
        '
        'SendLeftRadioButton
        '
        Me.SendLeftRadioButton.AutoSize = True
        Me.SendLeftRadioButton.Location = New System.Drawing.Point(3, 16)
        Me.SendLeftRadioButton.Name = "SendLeftRadioButton"
        Me.SendLeftRadioButton.Size = New System.Drawing.Size(120, 23)
        Me.SendLeftRadioButton.TabIndex = 18
        Me.SendLeftRadioButton.Text = "Send My Left Radio"
        Me.SendLeftRadioButton.UseVisualStyleBackColor = True
        '
        'SendRightRadioButton
        '
        Me.SendRightRadioButton.AutoSize = True
        Me.SendRightRadioButton.Location = New System.Drawing.Point(3, 47)
        Me.SendRightRadioButton.Name = "SendRightRadioButton"
        Me.SendRightRadioButton.Size = New System.Drawing.Size(120, 23)
        Me.SendRightRadioButton.TabIndex = 17
        Me.SendRightRadioButton.Text = "Send My Right Radio"
        Me.SendRightRadioButton.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(3, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Send Freq/Mode (Alt+I)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ActionsTab
        '
        Me.ActionsTab.AutoScroll = True
        Me.ActionsTab.Controls.Add(Me.SetPassButton)
        Me.ActionsTab.Controls.Add(Me.EditComputerNamesButton)
        Me.ActionsTab.Controls.Add(Me.StopNetworkingButton)
        Me.ActionsTab.Controls.Add(Me.ResetSerialNrButton)
        Me.ActionsTab.Controls.Add(Me.ForceTimeSyncButton)
        Me.ActionsTab.Controls.Add(Me.TalkButton)
        Me.ActionsTab.Location = New System.Drawing.Point(4, 22)
        Me.ActionsTab.Name = "ActionsTab"
        Me.ActionsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ActionsTab.Size = New System.Drawing.Size(1025, 149)
        Me.ActionsTab.TabIndex = 3
        Me.ActionsTab.Text = "Actions"
        Me.ActionsTab.UseVisualStyleBackColor = True
        '
        'MessagesTab
        '
        Me.MessagesTab.Controls.Add(Me.MessagesRTB)
        Me.MessagesTab.Location = New System.Drawing.Point(4, 22)
        Me.MessagesTab.Name = "MessagesTab"
        Me.MessagesTab.Padding = New System.Windows.Forms.Padding(3)
        Me.MessagesTab.Size = New System.Drawing.Size(1025, 149)
        Me.MessagesTab.TabIndex = 7
        Me.MessagesTab.Text = "Messages"
        Me.MessagesTab.UseVisualStyleBackColor = True
        '
        'MessagesRTB
        '
        Me.MessagesRTB.ContextMenuStrip = Me.CopyClearMenuStrip
        Me.MessagesRTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessagesRTB.HideSelection = False
        Me.MessagesRTB.Location = New System.Drawing.Point(3, 3)
        Me.MessagesRTB.Name = "MessagesRTB"
        Me.MessagesRTB.Size = New System.Drawing.Size(1019, 143)
        Me.MessagesRTB.TabIndex = 0
        Me.MessagesRTB.Text = ""
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.Location = New System.Drawing.Point(830, 0)
        Me.FontSizer.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer.TabIndex = 3
        '
        'OlvColumn3
        '
        Me.OlvColumn3.AspectName = "Mode"
        Me.OlvColumn3.CellPadding = Nothing
        Me.OlvColumn3.Text = "Mode"
        '
        'NetworkStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1033, 175)
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Controls.Add(Me.NetworkTabs)
        Me.Controls.Add(Me.FontSizer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(16, 211)
        Me.Name = "NetworkStatus"
        Me.ShowInTaskbar = False
        Me.Text = "Network Status"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.CopyClearMenuStrip.ResumeLayout(False)
        Me.NetworkTabs.ResumeLayout(False)
        Me.StationsTab.ResumeLayout(False)
        CType(Me.StationsOLV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl2.ResumeLayout(False)
        Me.ResynchronizeTab.ResumeLayout(False)
        Me.ResyncGroupBox.ResumeLayout(False)
        Me.ResyncGroupBox.PerformLayout()
        CType(Me.ResyncStatusOLV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RescoreTab.ResumeLayout(False)
        Me.RescoreGroupBox.ResumeLayout(False)
        Me.RescoreGroupBox.PerformLayout()
        Me.OptionsTab.ResumeLayout(False)
        Me.OptionsTab.PerformLayout()
        Me.CallStackTargetTab.ResumeLayout(False)
        Me.CallStackTargetTab.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ActionsTab.ResumeLayout(False)
        Me.ActionsTab.PerformLayout()
        Me.MessagesTab.ResumeLayout(False)
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
