Namespace AlleRel.Net
Partial Class TelnetClient
    Inherits SingletonWinform

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TelnetClient))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.JumpToThisSpotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StayAliveTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnReconnect = New System.Windows.Forms.Button()
        Me.ScrollingStatus = New System.Windows.Forms.Label()
        Me.TelnetTabs = New System.Windows.Forms.TabControl()
        Me.Cluster1 = New System.Windows.Forms.TabPage()
        Me.TelnetButtonsTLP = New System.Windows.Forms.TableLayoutPanel()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.TelnetText = New System.Windows.Forms.RichTextBox()
        Me.ClustersTab = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SelectedClusterGroupBox = New System.Windows.Forms.GroupBox()
        Me.OKLabelWeb = New System.Windows.Forms.Label()
        Me.ClusterLiveEnableCheckBox = New System.Windows.Forms.CheckBox()
        Me.ClusterLiveComboBox = New System.Windows.Forms.ComboBox()
        Me.ClusterLiveContinentFilterCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.AutoLogonCheckBox = New System.Windows.Forms.CheckBox()
        Me.DXSpider = New System.Windows.Forms.CheckBox()
        Me.LogonWithGroupBox = New System.Windows.Forms.GroupBox()
        Me.LogonCall = New System.Windows.Forms.TextBox()
        Me.ShowTelnetButtonsCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ClusterKeepAlive = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.StoreButton = New System.Windows.Forms.Button()
        Me.ConnectButton = New System.Windows.Forms.Button()
        Me.LocalSelectedClusterGroupBox = New System.Windows.Forms.GroupBox()
        Me.OKLabelLocal = New System.Windows.Forms.Label()
        Me.EditTelnetListButton = New System.Windows.Forms.Button()
        Me.SelectedCluster = New System.Windows.Forms.ComboBox()
        Me.BandsModes = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.mnu_Band26 = New System.Windows.Forms.CheckBox()
        Me.ShowAllModes = New System.Windows.Forms.Button()
        Me.ShowContestMode = New System.Windows.Forms.CheckBox()
        Me.mnu_Band25 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band24 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band23 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band22 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band21 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band20 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band19 = New System.Windows.Forms.CheckBox()
        Me.mnu_HfBands = New System.Windows.Forms.Button()
        Me.ShowDigi = New System.Windows.Forms.CheckBox()
        Me.ShowRTTY = New System.Windows.Forms.CheckBox()
        Me.mnu_VhfBands = New System.Windows.Forms.Button()
        Me.ShowPhone = New System.Windows.Forms.CheckBox()
        Me.mnu_UhfBands = New System.Windows.Forms.Button()
        Me.mnu_Band18 = New System.Windows.Forms.CheckBox()
        Me.ShowCW = New System.Windows.Forms.CheckBox()
        Me.mnu_Band17 = New System.Windows.Forms.CheckBox()
        Me.mnu_MwBands = New System.Windows.Forms.Button()
        Me.mnu_Band16 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band1 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band15 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band2 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band14 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band3 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band13 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band4 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band12 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band5 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band11 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band6 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band10 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band7 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band9 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band8 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band27 = New System.Windows.Forms.CheckBox()
        Me.mnu_Band28 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.FormResetDefaults = New System.Windows.Forms.Button()
        Me.FiltersTab = New System.Windows.Forms.TabPage()
        Me.StringDistanceTwoCheckbox = New System.Windows.Forms.CheckBox()
        Me.BustedSpotsCheckbox = New System.Windows.Forms.CheckBox()
        Me.ShowBCNSpots = New System.Windows.Forms.CheckBox()
        Me.lbFakeSpotFactor = New System.Windows.Forms.Label()
        Me.tbFakeSpotsMultiplicationFactor = New System.Windows.Forms.TextBox()
        Me.ShowOnlyCHSpots = New System.Windows.Forms.CheckBox()
        Me.grpPreferredSpotters = New System.Windows.Forms.GroupBox()
        Me.txtPreferredSpotters = New System.Windows.Forms.TextBox()
        Me.chkPreferredSpotters = New System.Windows.Forms.CheckBox()
        Me.TipBox = New System.Windows.Forms.TextBox()
        Me.SaveSpotsToDatabase = New System.Windows.Forms.CheckBox()
        Me.Help = New System.Windows.Forms.Button()
        Me.RandomizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.BadSpottersGroupBox = New System.Windows.Forms.GroupBox()
        Me.ClearBadSpotterFilter = New System.Windows.Forms.Button()
        Me.EditBadSpotterFilter = New System.Windows.Forms.Button()
        Me.KillBadSpottersCheckBox = New System.Windows.Forms.CheckBox()
        Me.BadSpotsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ClearBadSpotFilter = New System.Windows.Forms.Button()
        Me.EditBadSpotFilter = New System.Windows.Forms.Button()
        Me.KillBadSpotsCheckBox = New System.Windows.Forms.CheckBox()
        Me.FilterByPrefixGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CallAreaListOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.MyContinentOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.MyCountryOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.ListOfCalls = New System.Windows.Forms.TextBox()
        Me.SpotCallsLocallyCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowNowWorkableSpotsCheckBox = New System.Windows.Forms.CheckBox()
        Me.PacketTimeoutTextbox = New System.Windows.Forms.TextBox()
        Me.TimeoutLabel = New System.Windows.Forms.Label()
        Me.SpotCommentTab = New System.Windows.Forms.TabPage()
        Me.SelfComment = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.Check6 = New System.Windows.Forms.CheckBox()
        Me.Check5 = New System.Windows.Forms.CheckBox()
        Me.Check4 = New System.Windows.Forms.CheckBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BandPlanTab = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.EditBandPlanBox = New System.Windows.Forms.GroupBox()
        Me.ResetBandPlanDefaults = New System.Windows.Forms.Button()
        Me.DigitalEditBandPlan = New System.Windows.Forms.Button()
        Me.SSBEditBandPlan = New System.Windows.Forms.Button()
        Me.CWEditBandPlan = New System.Windows.Forms.Button()
        Me.SpecialCallsTab = New System.Windows.Forms.TabPage()
        Me.QsoPartySpecialCalls = New System.Windows.Forms.CheckBox()
        Me.GroupBoxSpecialCalls = New System.Windows.Forms.GroupBox()
        Me.SpecialCallsImport = New System.Windows.Forms.Button()
        Me.AutoLogonTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PacketEntry = New System.Windows.Forms.TextBox()
        Me.PacketEntryContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.ReConnectTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FlushTelnetMessagesTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TelnetTabs.SuspendLayout()
        Me.Cluster1.SuspendLayout()
        Me.ClustersTab.SuspendLayout()
        Me.SelectedClusterGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.LogonWithGroupBox.SuspendLayout()
        CType(Me.ClusterKeepAlive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.LocalSelectedClusterGroupBox.SuspendLayout()
        Me.BandsModes.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FiltersTab.SuspendLayout()
        Me.grpPreferredSpotters.SuspendLayout()
        Me.BadSpottersGroupBox.SuspendLayout()
        Me.BadSpotsGroupBox.SuspendLayout()
        Me.FilterByPrefixGroupBox.SuspendLayout()
        Me.SpotCommentTab.SuspendLayout()
        Me.BandPlanTab.SuspendLayout()
        Me.EditBandPlanBox.SuspendLayout()
        Me.SpecialCallsTab.SuspendLayout()
        Me.GroupBoxSpecialCalls.SuspendLayout()
        Me.PacketEntryContextMenuStrip.SuspendLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.JumpToThisSpotToolStripMenuItem, Me.CopyToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(166, 70)
        '
        'JumpToThisSpotToolStripMenuItem
        '
        Me.JumpToThisSpotToolStripMenuItem.Name = "JumpToThisSpotToolStripMenuItem"
        Me.JumpToThisSpotToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.JumpToThisSpotToolStripMenuItem.Text = "Jump to this spot"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'StayAliveTimer
        '
        Me.StayAliveTimer.Enabled = True
        Me.StayAliveTimer.Interval = 540000
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'btnReconnect
        '
        Me.btnReconnect.AutoSize = True
        Me.btnReconnect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReconnect.Location = New System.Drawing.Point(124, 25)
        Me.btnReconnect.Margin = New System.Windows.Forms.Padding(0)
        Me.btnReconnect.Name = "btnReconnect"
        Me.btnReconnect.Size = New System.Drawing.Size(74, 24)
        Me.btnReconnect.TabIndex = 1
        Me.btnReconnect.Text = "Reconnect"
        Me.ToolTip1.SetToolTip(Me.btnReconnect, "Reset the current connection and reconnect")
        Me.btnReconnect.UseVisualStyleBackColor = True
        '
        'ScrollingStatus
        '
        Me.ScrollingStatus.AutoSize = True
        Me.ScrollingStatus.Location = New System.Drawing.Point(765, 0)
        Me.ScrollingStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.ScrollingStatus.Name = "ScrollingStatus"
        Me.ScrollingStatus.Size = New System.Drawing.Size(86, 13)
        Me.ScrollingStatus.TabIndex = 5
        Me.ScrollingStatus.Text = "Scrolling Paused"
        Me.ToolTip1.SetToolTip(Me.ScrollingStatus, "The cursor is in the Telnet pane.  Move it out to resume scrolling.")
        '
        'TelnetTabs
        '
        Me.TelnetTabs.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TelnetTabs.Controls.Add(Me.Cluster1)
        Me.TelnetTabs.Controls.Add(Me.ClustersTab)
        Me.TelnetTabs.Controls.Add(Me.BandsModes)
        Me.TelnetTabs.Controls.Add(Me.FiltersTab)
        Me.TelnetTabs.Controls.Add(Me.SpotCommentTab)
        Me.TelnetTabs.Controls.Add(Me.BandPlanTab)
        Me.TelnetTabs.Controls.Add(Me.SpecialCallsTab)
        Me.TelnetTabs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TelnetTabs.Location = New System.Drawing.Point(0, 52)
        Me.TelnetTabs.Margin = New System.Windows.Forms.Padding(0)
        Me.TelnetTabs.Name = "TelnetTabs"
        Me.TelnetTabs.Padding = New System.Drawing.Point(10, 10)
        Me.TelnetTabs.SelectedIndex = 0
        Me.TelnetTabs.Size = New System.Drawing.Size(774, 447)
        Me.TelnetTabs.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.TelnetTabs, "Select tab for Telnet cluster interface or options")
        '
        'Cluster1
        '
        Me.Cluster1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Cluster1.Controls.Add(Me.TelnetButtonsTLP)
        Me.Cluster1.Controls.Add(Me.Button6)
        Me.Cluster1.Controls.Add(Me.TelnetText)
        Me.Cluster1.Location = New System.Drawing.Point(4, 39)
        Me.Cluster1.Margin = New System.Windows.Forms.Padding(0)
        Me.Cluster1.Name = "Cluster1"
        Me.Cluster1.Size = New System.Drawing.Size(766, 404)
        Me.Cluster1.TabIndex = 0
        Me.Cluster1.ToolTipText = "Current Cluster"
        '
        'TelnetButtonsTLP
        '
        Me.TelnetButtonsTLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TelnetButtonsTLP.ColumnCount = 6
        Me.TelnetButtonsTLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TelnetButtonsTLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TelnetButtonsTLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TelnetButtonsTLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TelnetButtonsTLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TelnetButtonsTLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TelnetButtonsTLP.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TelnetButtonsTLP.Location = New System.Drawing.Point(0, 349)
        Me.TelnetButtonsTLP.Margin = New System.Windows.Forms.Padding(0)
        Me.TelnetButtonsTLP.Name = "TelnetButtonsTLP"
        Me.TelnetButtonsTLP.Padding = New System.Windows.Forms.Padding(3)
        Me.TelnetButtonsTLP.RowCount = 2
        Me.TelnetButtonsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TelnetButtonsTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TelnetButtonsTLP.Size = New System.Drawing.Size(766, 55)
        Me.TelnetButtonsTLP.TabIndex = 0
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(300, 500)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 23)
        Me.Button6.TabIndex = 33
        Me.Button6.Text = "Ok"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'TelnetText
        '
        Me.TelnetText.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TelnetText.Dock = System.Windows.Forms.DockStyle.Top
        Me.TelnetText.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TelnetText.HideSelection = False
        Me.TelnetText.Location = New System.Drawing.Point(0, 0)
        Me.TelnetText.Name = "TelnetText"
        Me.TelnetText.ReadOnly = True
        Me.TelnetText.Size = New System.Drawing.Size(766, 100)
        Me.TelnetText.TabIndex = 0
        Me.TelnetText.TabStop = False
        Me.TelnetText.Text = ""
        Me.ToolTip1.SetToolTip(Me.TelnetText, "Filtered-out spots will show in gray in this pane.  They will not appear in the B" &
                "andmap, Available or Check windows.")
        Me.TelnetText.WordWrap = False
        '
        'ClustersTab
        '
        Me.ClustersTab.Controls.Add(Me.Label9)
        Me.ClustersTab.Controls.Add(Me.Label8)
        Me.ClustersTab.Controls.Add(Me.Label7)
        Me.ClustersTab.Controls.Add(Me.SelectedClusterGroupBox)
        Me.ClustersTab.Controls.Add(Me.GroupBox1)
        Me.ClustersTab.Controls.Add(Me.GroupBox4)
        Me.ClustersTab.Controls.Add(Me.LocalSelectedClusterGroupBox)
        Me.ClustersTab.Location = New System.Drawing.Point(4, 39)
        Me.ClustersTab.Name = "ClustersTab"
        Me.ClustersTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ClustersTab.Size = New System.Drawing.Size(766, 404)
        Me.ClustersTab.TabIndex = 2
        Me.ClustersTab.Text = "Clusters"
        Me.ClustersTab.ToolTipText = "Choose a cluster"
        Me.ClustersTab.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Wingdings", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label9.Location = New System.Drawing.Point(435, 255)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(0, 23)
        Me.Label9.TabIndex = 64
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(180, 188)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 16)
        Me.Label8.TabIndex = 63
        Me.Label8.Text = "- then -"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(184, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 16)
        Me.Label7.TabIndex = 62
        Me.Label7.Text = "- or -"
        '
        'SelectedClusterGroupBox
        '
        Me.SelectedClusterGroupBox.BackColor = System.Drawing.Color.Transparent
        Me.SelectedClusterGroupBox.Controls.Add(Me.OKLabelWeb)
        Me.SelectedClusterGroupBox.Controls.Add(Me.ClusterLiveEnableCheckBox)
        Me.SelectedClusterGroupBox.Controls.Add(Me.ClusterLiveComboBox)
        Me.SelectedClusterGroupBox.Controls.Add(Me.ClusterLiveContinentFilterCheckBox)
        Me.SelectedClusterGroupBox.Location = New System.Drawing.Point(24, 21)
        Me.SelectedClusterGroupBox.Name = "SelectedClusterGroupBox"
        Me.SelectedClusterGroupBox.Size = New System.Drawing.Size(453, 100)
        Me.SelectedClusterGroupBox.TabIndex = 61
        Me.SelectedClusterGroupBox.TabStop = False
        Me.SelectedClusterGroupBox.Text = "Select from live Cluster List on website"
        '
        'OKLabelWeb
        '
        Me.OKLabelWeb.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OKLabelWeb.BackColor = System.Drawing.Color.White
        Me.OKLabelWeb.Font = New System.Drawing.Font("Wingdings", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.OKLabelWeb.Location = New System.Drawing.Point(5, 26)
        Me.OKLabelWeb.Margin = New System.Windows.Forms.Padding(0)
        Me.OKLabelWeb.Name = "OKLabelWeb"
        Me.OKLabelWeb.Size = New System.Drawing.Size(30, 22)
        Me.OKLabelWeb.TabIndex = 106
        Me.OKLabelWeb.Text = "ü"
        Me.OKLabelWeb.Visible = False
        '
        'ClusterLiveEnableCheckBox
        '
        Me.ClusterLiveEnableCheckBox.AutoSize = True
        Me.ClusterLiveEnableCheckBox.Checked = True
        Me.ClusterLiveEnableCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ClusterLiveEnableCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClusterLiveEnableCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ClusterLiveEnableCheckBox.Location = New System.Drawing.Point(12, 56)
        Me.ClusterLiveEnableCheckBox.Name = "ClusterLiveEnableCheckBox"
        Me.ClusterLiveEnableCheckBox.Size = New System.Drawing.Size(314, 20)
        Me.ClusterLiveEnableCheckBox.TabIndex = 63
        Me.ClusterLiveEnableCheckBox.Text = "Use Live Cluster List  and opt-in to data collection"
        Me.ClusterLiveEnableCheckBox.UseVisualStyleBackColor = True
        '
        'ClusterLiveComboBox
        '
        Me.ClusterLiveComboBox.DisplayMember = "Key"
        Me.ClusterLiveComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ClusterLiveComboBox.FormattingEnabled = True
        Me.ClusterLiveComboBox.Location = New System.Drawing.Point(38, 23)
        Me.ClusterLiveComboBox.Name = "ClusterLiveComboBox"
        Me.ClusterLiveComboBox.Size = New System.Drawing.Size(314, 24)
        Me.ClusterLiveComboBox.TabIndex = 62
        Me.ClusterLiveComboBox.ValueMember = "Value"
        '
        'ClusterLiveContinentFilterCheckBox
        '
        Me.ClusterLiveContinentFilterCheckBox.AutoSize = True
        Me.ClusterLiveContinentFilterCheckBox.Location = New System.Drawing.Point(358, 26)
        Me.ClusterLiveContinentFilterCheckBox.Name = "ClusterLiveContinentFilterCheckBox"
        Me.ClusterLiveContinentFilterCheckBox.Size = New System.Drawing.Size(75, 20)
        Me.ClusterLiveContinentFilterCheckBox.TabIndex = 61
        Me.ClusterLiveContinentFilterCheckBox.Text = "NA Only"
        Me.ClusterLiveContinentFilterCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.AutoLogonCheckBox)
        Me.GroupBox1.Controls.Add(Me.DXSpider)
        Me.GroupBox1.Controls.Add(Me.LogonWithGroupBox)
        Me.GroupBox1.Controls.Add(Me.ShowTelnetButtonsCheckBox)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.ClusterKeepAlive)
        Me.GroupBox1.Location = New System.Drawing.Point(483, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 251)
        Me.GroupBox1.TabIndex = 56
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'AutoLogonCheckBox
        '
        Me.AutoLogonCheckBox.AutoSize = True
        Me.AutoLogonCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.AutoLogonCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoLogonCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AutoLogonCheckBox.Location = New System.Drawing.Point(7, 81)
        Me.AutoLogonCheckBox.Name = "AutoLogonCheckBox"
        Me.AutoLogonCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AutoLogonCheckBox.Size = New System.Drawing.Size(123, 18)
        Me.AutoLogonCheckBox.TabIndex = 81
        Me.AutoLogonCheckBox.Text = "Automatically Logon"
        Me.ToolTip1.SetToolTip(Me.AutoLogonCheckBox, "Automatically login to server")
        Me.AutoLogonCheckBox.UseVisualStyleBackColor = False
        '
        'DXSpider
        '
        Me.DXSpider.AutoSize = True
        Me.DXSpider.BackColor = System.Drawing.SystemColors.Control
        Me.DXSpider.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DXSpider.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DXSpider.Location = New System.Drawing.Point(7, 101)
        Me.DXSpider.Name = "DXSpider"
        Me.DXSpider.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DXSpider.Size = New System.Drawing.Size(161, 18)
        Me.DXSpider.TabIndex = 80
        Me.DXSpider.Text = "Format for DXSpider Cluster"
        Me.ToolTip1.SetToolTip(Me.DXSpider, "Changes format of sh/dx command in bandmap to match DXSpider requirements.")
        Me.DXSpider.UseVisualStyleBackColor = False
        '
        'LogonWithGroupBox
        '
        Me.LogonWithGroupBox.Controls.Add(Me.LogonCall)
        Me.LogonWithGroupBox.Location = New System.Drawing.Point(5, 18)
        Me.LogonWithGroupBox.Name = "LogonWithGroupBox"
        Me.LogonWithGroupBox.Size = New System.Drawing.Size(247, 57)
        Me.LogonWithGroupBox.TabIndex = 79
        Me.LogonWithGroupBox.TabStop = False
        Me.LogonWithGroupBox.Text = "Logon with"
        '
        'LogonCall
        '
        Me.LogonCall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogonCall.Location = New System.Drawing.Point(3, 18)
        Me.LogonCall.Name = "LogonCall"
        Me.LogonCall.Size = New System.Drawing.Size(241, 22)
        Me.LogonCall.TabIndex = 76
        Me.LogonCall.Text = "N0CALL"
        Me.LogonCall.WordWrap = False
        '
        'ShowTelnetButtonsCheckBox
        '
        Me.ShowTelnetButtonsCheckBox.AutoSize = True
        Me.ShowTelnetButtonsCheckBox.Location = New System.Drawing.Point(7, 125)
        Me.ShowTelnetButtonsCheckBox.Name = "ShowTelnetButtonsCheckBox"
        Me.ShowTelnetButtonsCheckBox.Size = New System.Drawing.Size(146, 20)
        Me.ShowTelnetButtonsCheckBox.TabIndex = 78
        Me.ShowTelnetButtonsCheckBox.Text = "Show Telnet Buttons"
        Me.ShowTelnetButtonsCheckBox.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(41, 159)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 50)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Cluster Keep Alive Interval (minutes)"
        '
        'ClusterKeepAlive
        '
        Me.ClusterKeepAlive.Location = New System.Drawing.Point(6, 159)
        Me.ClusterKeepAlive.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.ClusterKeepAlive.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ClusterKeepAlive.Name = "ClusterKeepAlive"
        Me.ClusterKeepAlive.Size = New System.Drawing.Size(34, 22)
        Me.ClusterKeepAlive.TabIndex = 0
        Me.ClusterKeepAlive.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.StoreButton)
        Me.GroupBox4.Controls.Add(Me.ConnectButton)
        Me.GroupBox4.Location = New System.Drawing.Point(24, 220)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(453, 58)
        Me.GroupBox4.TabIndex = 57
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Selected Cluster"
        '
        'StoreButton
        '
        Me.StoreButton.AutoSize = True
        Me.StoreButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StoreButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StoreButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StoreButton.Location = New System.Drawing.Point(328, 21)
        Me.StoreButton.Name = "StoreButton"
        Me.StoreButton.Size = New System.Drawing.Size(98, 22)
        Me.StoreButton.TabIndex = 3
        Me.StoreButton.Text = "Add to Favorites"
        Me.ToolTip1.SetToolTip(Me.StoreButton, "Add selected cluster to Favorites")
        Me.StoreButton.UseVisualStyleBackColor = True
        '
        'ConnectButton
        '
        Me.ConnectButton.AutoSize = True
        Me.ConnectButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConnectButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConnectButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectButton.Location = New System.Drawing.Point(37, 21)
        Me.ConnectButton.Name = "ConnectButton"
        Me.ConnectButton.Size = New System.Drawing.Size(74, 22)
        Me.ConnectButton.TabIndex = 2
        Me.ConnectButton.Text = "Reconnect"
        Me.ToolTip1.SetToolTip(Me.ConnectButton, "Change Cluster and return to main tab")
        Me.ConnectButton.UseVisualStyleBackColor = True
        '
        'LocalSelectedClusterGroupBox
        '
        Me.LocalSelectedClusterGroupBox.Controls.Add(Me.OKLabelLocal)
        Me.LocalSelectedClusterGroupBox.Controls.Add(Me.EditTelnetListButton)
        Me.LocalSelectedClusterGroupBox.Controls.Add(Me.SelectedCluster)
        Me.LocalSelectedClusterGroupBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LocalSelectedClusterGroupBox.Location = New System.Drawing.Point(24, 129)
        Me.LocalSelectedClusterGroupBox.Name = "LocalSelectedClusterGroupBox"
        Me.LocalSelectedClusterGroupBox.Size = New System.Drawing.Size(453, 62)
        Me.LocalSelectedClusterGroupBox.TabIndex = 55
        Me.LocalSelectedClusterGroupBox.TabStop = False
        Me.LocalSelectedClusterGroupBox.Text = "Select from Favorites List"
        '
        'OKLabelLocal
        '
        Me.OKLabelLocal.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OKLabelLocal.BackColor = System.Drawing.Color.White
        Me.OKLabelLocal.Font = New System.Drawing.Font("Wingdings", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.OKLabelLocal.Location = New System.Drawing.Point(5, 31)
        Me.OKLabelLocal.Margin = New System.Windows.Forms.Padding(0)
        Me.OKLabelLocal.Name = "OKLabelLocal"
        Me.OKLabelLocal.Size = New System.Drawing.Size(30, 22)
        Me.OKLabelLocal.TabIndex = 105
        Me.OKLabelLocal.Text = "ü"
        Me.OKLabelLocal.Visible = False
        '
        'EditTelnetListButton
        '
        Me.EditTelnetListButton.AutoSize = True
        Me.EditTelnetListButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.EditTelnetListButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditTelnetListButton.Location = New System.Drawing.Point(311, 26)
        Me.EditTelnetListButton.Name = "EditTelnetListButton"
        Me.EditTelnetListButton.Size = New System.Drawing.Size(99, 24)
        Me.EditTelnetListButton.TabIndex = 59
        Me.EditTelnetListButton.Text = "Edit Favorites"
        Me.ToolTip1.SetToolTip(Me.EditTelnetListButton, "Change Cluster and return to main tab")
        Me.EditTelnetListButton.UseVisualStyleBackColor = True
        '
        'SelectedCluster
        '
        Me.SelectedCluster.DisplayMember = "Key"
        Me.SelectedCluster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SelectedCluster.FormattingEnabled = True
        Me.SelectedCluster.Location = New System.Drawing.Point(38, 28)
        Me.SelectedCluster.Name = "SelectedCluster"
        Me.SelectedCluster.Size = New System.Drawing.Size(261, 24)
        Me.SelectedCluster.TabIndex = 58
        Me.SelectedCluster.ValueMember = "Value"
        '
        'BandsModes
        '
        Me.BandsModes.Controls.Add(Me.TableLayoutPanel1)
        Me.BandsModes.Controls.Add(Me.TextBox1)
        Me.BandsModes.Controls.Add(Me.FormResetDefaults)
        Me.BandsModes.Location = New System.Drawing.Point(4, 39)
        Me.BandsModes.Name = "BandsModes"
        Me.BandsModes.Padding = New System.Windows.Forms.Padding(3)
        Me.BandsModes.Size = New System.Drawing.Size(766, 404)
        Me.BandsModes.TabIndex = 1
        Me.BandsModes.Text = "Bands/Modes"
        Me.BandsModes.ToolTipText = "Choose bands & modes"
        Me.BandsModes.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band26, 3, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.ShowAllModes, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ShowContestMode, 4, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band25, 3, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band24, 3, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band23, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band22, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band21, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band20, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band19, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_HfBands, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ShowDigi, 4, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ShowRTTY, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_VhfBands, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ShowPhone, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_UhfBands, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band18, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ShowCW, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band17, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_MwBands, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band16, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band15, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band14, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band13, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band4, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band12, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band5, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band11, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band6, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band10, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band7, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band9, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band8, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band27, 3, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.mnu_Band28, 3, 10)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 11
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(295, 225)
        Me.TableLayoutPanel1.TabIndex = 51
        '
        'mnu_Band26
        '
        Me.mnu_Band26.AutoSize = True
        Me.mnu_Band26.Checked = True
        Me.mnu_Band26.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band26.Location = New System.Drawing.Point(148, 165)
        Me.mnu_Band26.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band26.Name = "mnu_Band26"
        Me.mnu_Band26.Size = New System.Drawing.Size(56, 20)
        Me.mnu_Band26.TabIndex = 29
        Me.mnu_Band26.Text = "2mm"
        Me.mnu_Band26.UseVisualStyleBackColor = True
        '
        'ShowAllModes
        '
        Me.ShowAllModes.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ShowAllModes.AutoSize = True
        Me.ShowAllModes.BackColor = System.Drawing.Color.NavajoWhite
        Me.ShowAllModes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShowAllModes.Location = New System.Drawing.Point(215, 0)
        Me.ShowAllModes.Margin = New System.Windows.Forms.Padding(0)
        Me.ShowAllModes.Name = "ShowAllModes"
        Me.ShowAllModes.Size = New System.Drawing.Size(80, 25)
        Me.ShowAllModes.TabIndex = 0
        Me.ShowAllModes.Text = "All Modes"
        Me.ToolTip1.SetToolTip(Me.ShowAllModes, "Select/Deslect All Modes")
        Me.ShowAllModes.UseVisualStyleBackColor = False
        '
        'ShowContestMode
        '
        Me.ShowContestMode.AutoSize = True
        Me.ShowContestMode.Location = New System.Drawing.Point(215, 105)
        Me.ShowContestMode.Margin = New System.Windows.Forms.Padding(0)
        Me.ShowContestMode.Name = "ShowContestMode"
        Me.ShowContestMode.Size = New System.Drawing.Size(72, 20)
        Me.ShowContestMode.TabIndex = 5
        Me.ShowContestMode.Text = "Contest"
        Me.ShowContestMode.UseVisualStyleBackColor = True
        '
        'mnu_Band25
        '
        Me.mnu_Band25.AutoSize = True
        Me.mnu_Band25.Checked = True
        Me.mnu_Band25.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band25.Location = New System.Drawing.Point(148, 145)
        Me.mnu_Band25.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band25.Name = "mnu_Band25"
        Me.mnu_Band25.Size = New System.Drawing.Size(67, 20)
        Me.mnu_Band25.TabIndex = 28
        Me.mnu_Band25.Text = "2.5mm"
        Me.mnu_Band25.UseVisualStyleBackColor = True
        '
        'mnu_Band24
        '
        Me.mnu_Band24.AutoSize = True
        Me.mnu_Band24.Checked = True
        Me.mnu_Band24.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band24.Location = New System.Drawing.Point(148, 125)
        Me.mnu_Band24.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band24.Name = "mnu_Band24"
        Me.mnu_Band24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mnu_Band24.Size = New System.Drawing.Size(56, 20)
        Me.mnu_Band24.TabIndex = 27
        Me.mnu_Band24.Text = "4mm"
        Me.mnu_Band24.UseVisualStyleBackColor = True
        '
        'mnu_Band23
        '
        Me.mnu_Band23.AutoSize = True
        Me.mnu_Band23.Checked = True
        Me.mnu_Band23.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band23.Location = New System.Drawing.Point(148, 105)
        Me.mnu_Band23.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band23.Name = "mnu_Band23"
        Me.mnu_Band23.Size = New System.Drawing.Size(67, 20)
        Me.mnu_Band23.TabIndex = 26
        Me.mnu_Band23.Text = "6.4mm"
        Me.mnu_Band23.UseVisualStyleBackColor = True
        '
        'mnu_Band22
        '
        Me.mnu_Band22.AutoSize = True
        Me.mnu_Band22.Checked = True
        Me.mnu_Band22.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band22.Location = New System.Drawing.Point(148, 85)
        Me.mnu_Band22.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band22.Name = "mnu_Band22"
        Me.mnu_Band22.Size = New System.Drawing.Size(52, 20)
        Me.mnu_Band22.TabIndex = 25
        Me.mnu_Band22.Text = "1cm"
        Me.mnu_Band22.UseVisualStyleBackColor = True
        '
        'mnu_Band21
        '
        Me.mnu_Band21.AutoSize = True
        Me.mnu_Band21.Checked = True
        Me.mnu_Band21.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band21.Location = New System.Drawing.Point(148, 65)
        Me.mnu_Band21.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band21.Name = "mnu_Band21"
        Me.mnu_Band21.Size = New System.Drawing.Size(52, 20)
        Me.mnu_Band21.TabIndex = 24
        Me.mnu_Band21.Text = "3cm"
        Me.mnu_Band21.UseVisualStyleBackColor = True
        '
        'mnu_Band20
        '
        Me.mnu_Band20.AutoSize = True
        Me.mnu_Band20.Checked = True
        Me.mnu_Band20.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band20.Location = New System.Drawing.Point(148, 45)
        Me.mnu_Band20.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band20.Name = "mnu_Band20"
        Me.mnu_Band20.Size = New System.Drawing.Size(52, 20)
        Me.mnu_Band20.TabIndex = 23
        Me.mnu_Band20.Text = "6cm"
        Me.mnu_Band20.UseVisualStyleBackColor = True
        '
        'mnu_Band19
        '
        Me.mnu_Band19.AutoSize = True
        Me.mnu_Band19.Checked = True
        Me.mnu_Band19.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band19.Location = New System.Drawing.Point(148, 25)
        Me.mnu_Band19.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band19.Name = "mnu_Band19"
        Me.mnu_Band19.Size = New System.Drawing.Size(52, 20)
        Me.mnu_Band19.TabIndex = 22
        Me.mnu_Band19.Text = "9cm"
        Me.mnu_Band19.UseVisualStyleBackColor = True
        '
        'mnu_HfBands
        '
        Me.mnu_HfBands.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.mnu_HfBands.AutoSize = True
        Me.mnu_HfBands.BackColor = System.Drawing.Color.NavajoWhite
        Me.mnu_HfBands.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.mnu_HfBands.Location = New System.Drawing.Point(0, 0)
        Me.mnu_HfBands.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_HfBands.Name = "mnu_HfBands"
        Me.mnu_HfBands.Size = New System.Drawing.Size(45, 25)
        Me.mnu_HfBands.TabIndex = 0
        Me.mnu_HfBands.Text = "HF"
        Me.ToolTip1.SetToolTip(Me.mnu_HfBands, "Select All HF Bands/WARC Bands/No HF Bands")
        Me.mnu_HfBands.UseVisualStyleBackColor = False
        '
        'ShowDigi
        '
        Me.ShowDigi.AutoSize = True
        Me.ShowDigi.Checked = True
        Me.ShowDigi.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowDigi.Location = New System.Drawing.Point(215, 85)
        Me.ShowDigi.Margin = New System.Windows.Forms.Padding(0)
        Me.ShowDigi.Name = "ShowDigi"
        Me.ShowDigi.Size = New System.Drawing.Size(52, 20)
        Me.ShowDigi.TabIndex = 4
        Me.ShowDigi.Text = "DIGI"
        Me.ShowDigi.UseVisualStyleBackColor = True
        '
        'ShowRTTY
        '
        Me.ShowRTTY.AutoSize = True
        Me.ShowRTTY.Checked = True
        Me.ShowRTTY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowRTTY.Location = New System.Drawing.Point(215, 65)
        Me.ShowRTTY.Margin = New System.Windows.Forms.Padding(0)
        Me.ShowRTTY.Name = "ShowRTTY"
        Me.ShowRTTY.Size = New System.Drawing.Size(59, 20)
        Me.ShowRTTY.TabIndex = 3
        Me.ShowRTTY.Text = "RTTY"
        Me.ShowRTTY.UseVisualStyleBackColor = True
        '
        'mnu_VhfBands
        '
        Me.mnu_VhfBands.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.mnu_VhfBands.AutoSize = True
        Me.mnu_VhfBands.BackColor = System.Drawing.Color.NavajoWhite
        Me.mnu_VhfBands.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.mnu_VhfBands.Location = New System.Drawing.Point(45, 0)
        Me.mnu_VhfBands.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_VhfBands.Name = "mnu_VhfBands"
        Me.mnu_VhfBands.Size = New System.Drawing.Size(48, 25)
        Me.mnu_VhfBands.TabIndex = 1
        Me.mnu_VhfBands.Text = "VHF"
        Me.ToolTip1.SetToolTip(Me.mnu_VhfBands, "Select/Deslect All VHF Bands")
        Me.mnu_VhfBands.UseVisualStyleBackColor = False
        '
        'ShowPhone
        '
        Me.ShowPhone.AutoSize = True
        Me.ShowPhone.Checked = True
        Me.ShowPhone.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowPhone.Location = New System.Drawing.Point(215, 45)
        Me.ShowPhone.Margin = New System.Windows.Forms.Padding(0)
        Me.ShowPhone.Name = "ShowPhone"
        Me.ShowPhone.Size = New System.Drawing.Size(64, 20)
        Me.ShowPhone.TabIndex = 2
        Me.ShowPhone.Text = "Phone"
        Me.ShowPhone.UseVisualStyleBackColor = True
        '
        'mnu_UhfBands
        '
        Me.mnu_UhfBands.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.mnu_UhfBands.AutoSize = True
        Me.mnu_UhfBands.BackColor = System.Drawing.Color.NavajoWhite
        Me.mnu_UhfBands.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.mnu_UhfBands.Location = New System.Drawing.Point(93, 0)
        Me.mnu_UhfBands.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_UhfBands.Name = "mnu_UhfBands"
        Me.mnu_UhfBands.Size = New System.Drawing.Size(55, 25)
        Me.mnu_UhfBands.TabIndex = 3
        Me.mnu_UhfBands.Text = "UHF"
        Me.ToolTip1.SetToolTip(Me.mnu_UhfBands, "Select/Deslect All UHF Bands")
        Me.mnu_UhfBands.UseVisualStyleBackColor = False
        '
        'mnu_Band18
        '
        Me.mnu_Band18.AutoSize = True
        Me.mnu_Band18.Checked = True
        Me.mnu_Band18.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band18.Location = New System.Drawing.Point(93, 85)
        Me.mnu_Band18.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band18.Name = "mnu_Band18"
        Me.mnu_Band18.Size = New System.Drawing.Size(55, 20)
        Me.mnu_Band18.TabIndex = 21
        Me.mnu_Band18.Text = "2304"
        Me.mnu_Band18.UseVisualStyleBackColor = True
        '
        'ShowCW
        '
        Me.ShowCW.AutoSize = True
        Me.ShowCW.Checked = True
        Me.ShowCW.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowCW.Location = New System.Drawing.Point(215, 25)
        Me.ShowCW.Margin = New System.Windows.Forms.Padding(0)
        Me.ShowCW.Name = "ShowCW"
        Me.ShowCW.Size = New System.Drawing.Size(49, 20)
        Me.ShowCW.TabIndex = 1
        Me.ShowCW.Text = "CW"
        Me.ShowCW.UseVisualStyleBackColor = True
        '
        'mnu_Band17
        '
        Me.mnu_Band17.AutoSize = True
        Me.mnu_Band17.Checked = True
        Me.mnu_Band17.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band17.Location = New System.Drawing.Point(93, 65)
        Me.mnu_Band17.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band17.Name = "mnu_Band17"
        Me.mnu_Band17.Size = New System.Drawing.Size(55, 20)
        Me.mnu_Band17.TabIndex = 20
        Me.mnu_Band17.Text = "1296"
        Me.mnu_Band17.UseVisualStyleBackColor = True
        '
        'mnu_MwBands
        '
        Me.mnu_MwBands.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.mnu_MwBands.AutoSize = True
        Me.mnu_MwBands.BackColor = System.Drawing.Color.NavajoWhite
        Me.mnu_MwBands.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.mnu_MwBands.Location = New System.Drawing.Point(148, 0)
        Me.mnu_MwBands.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_MwBands.Name = "mnu_MwBands"
        Me.mnu_MwBands.Size = New System.Drawing.Size(67, 25)
        Me.mnu_MwBands.TabIndex = 2
        Me.mnu_MwBands.Text = "Mw"
        Me.ToolTip1.SetToolTip(Me.mnu_MwBands, "Select/Deslect All MW Bands")
        Me.mnu_MwBands.UseVisualStyleBackColor = False
        '
        'mnu_Band16
        '
        Me.mnu_Band16.AutoSize = True
        Me.mnu_Band16.Checked = True
        Me.mnu_Band16.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band16.Location = New System.Drawing.Point(93, 45)
        Me.mnu_Band16.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band16.Name = "mnu_Band16"
        Me.mnu_Band16.Size = New System.Drawing.Size(48, 20)
        Me.mnu_Band16.TabIndex = 19
        Me.mnu_Band16.Text = "903"
        Me.mnu_Band16.UseVisualStyleBackColor = True
        '
        'mnu_Band1
        '
        Me.mnu_Band1.AutoSize = True
        Me.mnu_Band1.BackColor = System.Drawing.SystemColors.Control
        Me.mnu_Band1.Checked = True
        Me.mnu_Band1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.mnu_Band1.Location = New System.Drawing.Point(0, 25)
        Me.mnu_Band1.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band1.Name = "mnu_Band1"
        Me.mnu_Band1.Size = New System.Drawing.Size(45, 20)
        Me.mnu_Band1.TabIndex = 4
        Me.mnu_Band1.Text = "1.8"
        Me.mnu_Band1.UseVisualStyleBackColor = False
        '
        'mnu_Band15
        '
        Me.mnu_Band15.AutoSize = True
        Me.mnu_Band15.Checked = True
        Me.mnu_Band15.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band15.Location = New System.Drawing.Point(93, 25)
        Me.mnu_Band15.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band15.Name = "mnu_Band15"
        Me.mnu_Band15.Size = New System.Drawing.Size(48, 20)
        Me.mnu_Band15.TabIndex = 18
        Me.mnu_Band15.Text = "430"
        Me.mnu_Band15.UseVisualStyleBackColor = True
        '
        'mnu_Band2
        '
        Me.mnu_Band2.AutoSize = True
        Me.mnu_Band2.Checked = True
        Me.mnu_Band2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.mnu_Band2.Location = New System.Drawing.Point(0, 45)
        Me.mnu_Band2.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band2.Name = "mnu_Band2"
        Me.mnu_Band2.Size = New System.Drawing.Size(45, 20)
        Me.mnu_Band2.TabIndex = 5
        Me.mnu_Band2.Text = "3.5"
        Me.mnu_Band2.UseVisualStyleBackColor = True
        '
        'mnu_Band14
        '
        Me.mnu_Band14.AutoSize = True
        Me.mnu_Band14.Checked = True
        Me.mnu_Band14.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band14.Location = New System.Drawing.Point(45, 85)
        Me.mnu_Band14.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band14.Name = "mnu_Band14"
        Me.mnu_Band14.Size = New System.Drawing.Size(48, 20)
        Me.mnu_Band14.TabIndex = 17
        Me.mnu_Band14.Text = "222"
        Me.mnu_Band14.UseVisualStyleBackColor = True
        '
        'mnu_Band3
        '
        Me.mnu_Band3.AutoSize = True
        Me.mnu_Band3.Checked = True
        Me.mnu_Band3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band3.Location = New System.Drawing.Point(0, 65)
        Me.mnu_Band3.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band3.Name = "mnu_Band3"
        Me.mnu_Band3.Size = New System.Drawing.Size(34, 20)
        Me.mnu_Band3.TabIndex = 6
        Me.mnu_Band3.Text = "5"
        Me.mnu_Band3.UseVisualStyleBackColor = True
        '
        'mnu_Band13
        '
        Me.mnu_Band13.AutoSize = True
        Me.mnu_Band13.Checked = True
        Me.mnu_Band13.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band13.Location = New System.Drawing.Point(45, 65)
        Me.mnu_Band13.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band13.Name = "mnu_Band13"
        Me.mnu_Band13.Size = New System.Drawing.Size(48, 20)
        Me.mnu_Band13.TabIndex = 16
        Me.mnu_Band13.Text = "144"
        Me.mnu_Band13.UseVisualStyleBackColor = True
        '
        'mnu_Band4
        '
        Me.mnu_Band4.AutoSize = True
        Me.mnu_Band4.Checked = True
        Me.mnu_Band4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band4.Location = New System.Drawing.Point(0, 85)
        Me.mnu_Band4.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band4.Name = "mnu_Band4"
        Me.mnu_Band4.Size = New System.Drawing.Size(34, 20)
        Me.mnu_Band4.TabIndex = 7
        Me.mnu_Band4.Text = "7"
        Me.mnu_Band4.UseVisualStyleBackColor = True
        '
        'mnu_Band12
        '
        Me.mnu_Band12.AutoSize = True
        Me.mnu_Band12.Checked = True
        Me.mnu_Band12.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band12.Location = New System.Drawing.Point(45, 45)
        Me.mnu_Band12.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band12.Name = "mnu_Band12"
        Me.mnu_Band12.Size = New System.Drawing.Size(41, 20)
        Me.mnu_Band12.TabIndex = 15
        Me.mnu_Band12.Text = "70"
        Me.mnu_Band12.UseVisualStyleBackColor = True
        '
        'mnu_Band5
        '
        Me.mnu_Band5.AutoSize = True
        Me.mnu_Band5.Checked = True
        Me.mnu_Band5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band5.Location = New System.Drawing.Point(0, 105)
        Me.mnu_Band5.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band5.Name = "mnu_Band5"
        Me.mnu_Band5.Size = New System.Drawing.Size(41, 20)
        Me.mnu_Band5.TabIndex = 8
        Me.mnu_Band5.Text = "10"
        Me.mnu_Band5.UseVisualStyleBackColor = True
        '
        'mnu_Band11
        '
        Me.mnu_Band11.AutoSize = True
        Me.mnu_Band11.Checked = True
        Me.mnu_Band11.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band11.Location = New System.Drawing.Point(45, 25)
        Me.mnu_Band11.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band11.Name = "mnu_Band11"
        Me.mnu_Band11.Size = New System.Drawing.Size(41, 20)
        Me.mnu_Band11.TabIndex = 14
        Me.mnu_Band11.Text = "50"
        Me.mnu_Band11.UseVisualStyleBackColor = True
        '
        'mnu_Band6
        '
        Me.mnu_Band6.AutoSize = True
        Me.mnu_Band6.Checked = True
        Me.mnu_Band6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band6.Location = New System.Drawing.Point(0, 125)
        Me.mnu_Band6.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band6.Name = "mnu_Band6"
        Me.mnu_Band6.Size = New System.Drawing.Size(41, 20)
        Me.mnu_Band6.TabIndex = 9
        Me.mnu_Band6.Text = "14"
        Me.mnu_Band6.UseVisualStyleBackColor = True
        '
        'mnu_Band10
        '
        Me.mnu_Band10.AutoSize = True
        Me.mnu_Band10.Checked = True
        Me.mnu_Band10.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band10.Location = New System.Drawing.Point(0, 205)
        Me.mnu_Band10.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band10.Name = "mnu_Band10"
        Me.mnu_Band10.Size = New System.Drawing.Size(41, 20)
        Me.mnu_Band10.TabIndex = 13
        Me.mnu_Band10.Text = "28"
        Me.mnu_Band10.UseVisualStyleBackColor = True
        '
        'mnu_Band7
        '
        Me.mnu_Band7.AutoSize = True
        Me.mnu_Band7.Checked = True
        Me.mnu_Band7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band7.Location = New System.Drawing.Point(0, 145)
        Me.mnu_Band7.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band7.Name = "mnu_Band7"
        Me.mnu_Band7.Size = New System.Drawing.Size(41, 20)
        Me.mnu_Band7.TabIndex = 10
        Me.mnu_Band7.Text = "18"
        Me.mnu_Band7.UseVisualStyleBackColor = True
        '
        'mnu_Band9
        '
        Me.mnu_Band9.AutoSize = True
        Me.mnu_Band9.Checked = True
        Me.mnu_Band9.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band9.Location = New System.Drawing.Point(0, 185)
        Me.mnu_Band9.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band9.Name = "mnu_Band9"
        Me.mnu_Band9.Size = New System.Drawing.Size(41, 20)
        Me.mnu_Band9.TabIndex = 12
        Me.mnu_Band9.Text = "24"
        Me.mnu_Band9.UseVisualStyleBackColor = True
        '
        'mnu_Band8
        '
        Me.mnu_Band8.AutoSize = True
        Me.mnu_Band8.Checked = True
        Me.mnu_Band8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band8.Location = New System.Drawing.Point(0, 165)
        Me.mnu_Band8.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band8.Name = "mnu_Band8"
        Me.mnu_Band8.Size = New System.Drawing.Size(41, 20)
        Me.mnu_Band8.TabIndex = 11
        Me.mnu_Band8.Text = "21"
        Me.mnu_Band8.UseVisualStyleBackColor = True
        '
        'mnu_Band27
        '
        Me.mnu_Band27.AutoSize = True
        Me.mnu_Band27.Checked = True
        Me.mnu_Band27.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band27.Location = New System.Drawing.Point(148, 185)
        Me.mnu_Band27.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band27.Name = "mnu_Band27"
        Me.mnu_Band27.Size = New System.Drawing.Size(67, 20)
        Me.mnu_Band27.TabIndex = 30
        Me.mnu_Band27.Text = "1.2mm"
        Me.mnu_Band27.UseVisualStyleBackColor = True
        '
        'mnu_Band28
        '
        Me.mnu_Band28.AutoSize = True
        Me.mnu_Band28.Checked = True
        Me.mnu_Band28.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_Band28.Location = New System.Drawing.Point(148, 205)
        Me.mnu_Band28.Margin = New System.Windows.Forms.Padding(0)
        Me.mnu_Band28.Name = "mnu_Band28"
        Me.mnu_Band28.Size = New System.Drawing.Size(55, 20)
        Me.mnu_Band28.TabIndex = 31
        Me.mnu_Band28.Text = "Light"
        Me.mnu_Band28.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.Location = New System.Drawing.Point(301, 26)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(228, 82)
        Me.TextBox1.TabIndex = 31
        Me.TextBox1.Text = "Checking none of the mode boxes will allow all modes to be passed"
        '
        'FormResetDefaults
        '
        Me.FormResetDefaults.AutoSize = True
        Me.FormResetDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FormResetDefaults.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormResetDefaults.Location = New System.Drawing.Point(78, 240)
        Me.FormResetDefaults.Name = "FormResetDefaults"
        Me.FormResetDefaults.Size = New System.Drawing.Size(175, 22)
        Me.FormResetDefaults.TabIndex = 0
        Me.FormResetDefaults.Text = "Reset Band/Mode Defaults"
        Me.FormResetDefaults.UseVisualStyleBackColor = True
        '
        'FiltersTab
        '
        Me.FiltersTab.Controls.Add(Me.StringDistanceTwoCheckbox)
        Me.FiltersTab.Controls.Add(Me.BustedSpotsCheckbox)
        Me.FiltersTab.Controls.Add(Me.ShowBCNSpots)
        Me.FiltersTab.Controls.Add(Me.lbFakeSpotFactor)
        Me.FiltersTab.Controls.Add(Me.tbFakeSpotsMultiplicationFactor)
        Me.FiltersTab.Controls.Add(Me.ShowOnlyCHSpots)
        Me.FiltersTab.Controls.Add(Me.grpPreferredSpotters)
        Me.FiltersTab.Controls.Add(Me.TipBox)
        Me.FiltersTab.Controls.Add(Me.SaveSpotsToDatabase)
        Me.FiltersTab.Controls.Add(Me.Help)
        Me.FiltersTab.Controls.Add(Me.RandomizeCheckBox)
        Me.FiltersTab.Controls.Add(Me.BadSpottersGroupBox)
        Me.FiltersTab.Controls.Add(Me.BadSpotsGroupBox)
        Me.FiltersTab.Controls.Add(Me.FilterByPrefixGroupBox)
        Me.FiltersTab.Controls.Add(Me.SpotCallsLocallyCheckBox)
        Me.FiltersTab.Controls.Add(Me.ShowNowWorkableSpotsCheckBox)
        Me.FiltersTab.Controls.Add(Me.PacketTimeoutTextbox)
        Me.FiltersTab.Controls.Add(Me.TimeoutLabel)
        Me.FiltersTab.Location = New System.Drawing.Point(4, 39)
        Me.FiltersTab.Name = "FiltersTab"
        Me.FiltersTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FiltersTab.Size = New System.Drawing.Size(766, 404)
        Me.FiltersTab.TabIndex = 3
        Me.FiltersTab.Text = "Filters"
        Me.FiltersTab.ToolTipText = "Set telnet filter selections"
        Me.FiltersTab.UseVisualStyleBackColor = True
        '
        'StringDistanceTwoCheckbox
        '
        Me.StringDistanceTwoCheckbox.AutoSize = True
        Me.StringDistanceTwoCheckbox.Location = New System.Drawing.Point(596, 9)
        Me.StringDistanceTwoCheckbox.Name = "StringDistanceTwoCheckbox"
        Me.StringDistanceTwoCheckbox.Size = New System.Drawing.Size(148, 20)
        Me.StringDistanceTwoCheckbox.TabIndex = 70
        Me.StringDistanceTwoCheckbox.Text = "Two Character Errors"
        Me.ToolTip1.SetToolTip(Me.StringDistanceTwoCheckbox, "More agressive busted callsign detection.")
        Me.StringDistanceTwoCheckbox.UseVisualStyleBackColor = True
        '
        'BustedSpotsCheckbox
        '
        Me.BustedSpotsCheckbox.AutoSize = True
        Me.BustedSpotsCheckbox.Location = New System.Drawing.Point(408, 9)
        Me.BustedSpotsCheckbox.Name = "BustedSpotsCheckbox"
        Me.BustedSpotsCheckbox.Size = New System.Drawing.Size(156, 20)
        Me.BustedSpotsCheckbox.TabIndex = 69
        Me.BustedSpotsCheckbox.Text = "Remove Busted Spots"
        Me.ToolTip1.SetToolTip(Me.BustedSpotsCheckbox, "Automatically remove busted spots.")
        Me.BustedSpotsCheckbox.UseVisualStyleBackColor = True
        '
        'ShowBCNSpots
        '
        Me.ShowBCNSpots.AutoSize = True
        Me.ShowBCNSpots.Location = New System.Drawing.Point(481, 36)
        Me.ShowBCNSpots.Name = "ShowBCNSpots"
        Me.ShowBCNSpots.Size = New System.Drawing.Size(145, 20)
        Me.ShowBCNSpots.TabIndex = 68
        Me.ShowBCNSpots.Text = "Show Beacon Spots"
        Me.ShowBCNSpots.UseVisualStyleBackColor = True
        '
        'lbFakeSpotFactor
        '
        Me.lbFakeSpotFactor.AutoSize = True
        Me.lbFakeSpotFactor.Location = New System.Drawing.Point(391, 295)
        Me.lbFakeSpotFactor.Name = "lbFakeSpotFactor"
        Me.lbFakeSpotFactor.Size = New System.Drawing.Size(263, 16)
        Me.lbFakeSpotFactor.TabIndex = 67
        Me.lbFakeSpotFactor.Text = "Fake (0 .. off 1.. 100% more 2.. 200% more)"
        '
        'tbFakeSpotsMultiplicationFactor
        '
        Me.tbFakeSpotsMultiplicationFactor.Location = New System.Drawing.Point(394, 319)
        Me.tbFakeSpotsMultiplicationFactor.Name = "tbFakeSpotsMultiplicationFactor"
        Me.tbFakeSpotsMultiplicationFactor.Size = New System.Drawing.Size(58, 22)
        Me.tbFakeSpotsMultiplicationFactor.TabIndex = 66
        Me.tbFakeSpotsMultiplicationFactor.Text = "0"
        Me.ToolTip1.SetToolTip(Me.tbFakeSpotsMultiplicationFactor, "Increase telnet load by replicating with slightly different call, freq and spotte" &
        "r (Dev only),")
        '
        'ShowOnlyCHSpots
        '
        Me.ShowOnlyCHSpots.AutoSize = True
        Me.ShowOnlyCHSpots.Location = New System.Drawing.Point(223, 38)
        Me.ShowOnlyCHSpots.Name = "ShowOnlyCHSpots"
        Me.ShowOnlyCHSpots.Size = New System.Drawing.Size(252, 20)
        Me.ShowOnlyCHSpots.TabIndex = 65
        Me.ShowOnlyCHSpots.Text = "Show only spots that are in call history"
        Me.ToolTip1.SetToolTip(Me.ShowOnlyCHSpots, "Call history must be enabled for this to work")
        Me.ShowOnlyCHSpots.UseVisualStyleBackColor = True
        '
        'grpPreferredSpotters
        '
        Me.grpPreferredSpotters.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpPreferredSpotters.Controls.Add(Me.txtPreferredSpotters)
        Me.grpPreferredSpotters.Controls.Add(Me.chkPreferredSpotters)
        Me.grpPreferredSpotters.Location = New System.Drawing.Point(11, 287)
        Me.grpPreferredSpotters.Name = "grpPreferredSpotters"
        Me.grpPreferredSpotters.Size = New System.Drawing.Size(365, 54)
        Me.grpPreferredSpotters.TabIndex = 64
        Me.grpPreferredSpotters.TabStop = False
        Me.grpPreferredSpotters.Text = "Preferred Spotters"
        Me.ToolTip1.SetToolTip(Me.grpPreferredSpotters, "This feature allows for 1 to 3 spotters to be dedicated to be ""preferred"".  A pre" &
        "ferred spotter is treated with higher priority and its spots are highlighted.")
        '
        'txtPreferredSpotters
        '
        Me.txtPreferredSpotters.Location = New System.Drawing.Point(133, 21)
        Me.txtPreferredSpotters.Name = "txtPreferredSpotters"
        Me.txtPreferredSpotters.Size = New System.Drawing.Size(225, 22)
        Me.txtPreferredSpotters.TabIndex = 7
        Me.txtPreferredSpotters.Text = "space separated list (max 6)"
        Me.ToolTip1.SetToolTip(Me.txtPreferredSpotters, "Space delimited list of 1 to 6 spotters you want to see highlighted and prioritiz" &
        "ed by the program. (e.g. N0ABC-# N0XYZ-#). ")
        '
        'chkPreferredSpotters
        '
        Me.chkPreferredSpotters.AutoSize = True
        Me.chkPreferredSpotters.Location = New System.Drawing.Point(13, 22)
        Me.chkPreferredSpotters.Name = "chkPreferredSpotters"
        Me.chkPreferredSpotters.Size = New System.Drawing.Size(74, 20)
        Me.chkPreferredSpotters.TabIndex = 6
        Me.chkPreferredSpotters.Text = "Enabled"
        Me.ToolTip1.SetToolTip(Me.chkPreferredSpotters, "Use/don't use this feature.")
        Me.chkPreferredSpotters.UseVisualStyleBackColor = True
        '
        'TipBox
        '
        Me.TipBox.Location = New System.Drawing.Point(480, 62)
        Me.TipBox.Multiline = True
        Me.TipBox.Name = "TipBox"
        Me.TipBox.ReadOnly = True
        Me.TipBox.Size = New System.Drawing.Size(264, 55)
        Me.TipBox.TabIndex = 63
        Me.TipBox.Text = "Tip: Filter as many spots as you can at the cluster.  It lowers the cpu workload " &
    " on your computer(s)."
        '
        'SaveSpotsToDatabase
        '
        Me.SaveSpotsToDatabase.AutoSize = True
        Me.SaveSpotsToDatabase.Location = New System.Drawing.Point(309, 11)
        Me.SaveSpotsToDatabase.Name = "SaveSpotsToDatabase"
        Me.SaveSpotsToDatabase.Size = New System.Drawing.Size(93, 20)
        Me.SaveSpotsToDatabase.TabIndex = 62
        Me.SaveSpotsToDatabase.Text = "Save Spots"
        Me.SaveSpotsToDatabase.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.AutoSize = True
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(11, 380)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(228, 32)
        Me.Help.TabIndex = 5
        Me.Help.Text = "Help - Why don't I See Spots?"
        Me.Help.UseVisualStyleBackColor = True
        '
        'RandomizeCheckBox
        '
        Me.RandomizeCheckBox.AutoSize = True
        Me.RandomizeCheckBox.Location = New System.Drawing.Point(11, 82)
        Me.RandomizeCheckBox.Name = "RandomizeCheckBox"
        Me.RandomizeCheckBox.Size = New System.Drawing.Size(254, 20)
        Me.RandomizeCheckBox.TabIndex = 4
        Me.RandomizeCheckBox.Text = "Randomize Incoming Spot Frequencies"
        Me.ToolTip1.SetToolTip(Me.RandomizeCheckBox, "Add or subtract a small amount to each incoming spot to prevent all users from cal" &
        "ling on the exact spot frequency.")
        Me.RandomizeCheckBox.UseVisualStyleBackColor = True
        '
        'BadSpottersGroupBox
        '
        Me.BadSpottersGroupBox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BadSpottersGroupBox.Controls.Add(Me.ClearBadSpotterFilter)
        Me.BadSpottersGroupBox.Controls.Add(Me.EditBadSpotterFilter)
        Me.BadSpottersGroupBox.Controls.Add(Me.KillBadSpottersCheckBox)
        Me.BadSpottersGroupBox.Location = New System.Drawing.Point(11, 232)
        Me.BadSpottersGroupBox.Name = "BadSpottersGroupBox"
        Me.BadSpottersGroupBox.Size = New System.Drawing.Size(365, 54)
        Me.BadSpottersGroupBox.TabIndex = 61
        Me.BadSpottersGroupBox.TabStop = False
        Me.BadSpottersGroupBox.Text = "Blacklisted Spotters"
        '
        'ClearBadSpotterFilter
        '
        Me.ClearBadSpotterFilter.AutoSize = True
        Me.ClearBadSpotterFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ClearBadSpotterFilter.Location = New System.Drawing.Point(301, 14)
        Me.ClearBadSpotterFilter.Name = "ClearBadSpotterFilter"
        Me.ClearBadSpotterFilter.Size = New System.Drawing.Size(57, 33)
        Me.ClearBadSpotterFilter.TabIndex = 1
        Me.ClearBadSpotterFilter.Text = "Clear"
        Me.ClearBadSpotterFilter.UseVisualStyleBackColor = True
        '
        'EditBadSpotterFilter
        '
        Me.EditBadSpotterFilter.AutoSize = True
        Me.EditBadSpotterFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.EditBadSpotterFilter.Location = New System.Drawing.Point(133, 14)
        Me.EditBadSpotterFilter.Name = "EditBadSpotterFilter"
        Me.EditBadSpotterFilter.Size = New System.Drawing.Size(146, 33)
        Me.EditBadSpotterFilter.TabIndex = 0
        Me.EditBadSpotterFilter.Text = "Edit, Import or Export"
        Me.EditBadSpotterFilter.UseVisualStyleBackColor = True
        '
        'KillBadSpottersCheckBox
        '
        Me.KillBadSpottersCheckBox.AutoSize = True
        Me.KillBadSpottersCheckBox.Location = New System.Drawing.Point(13, 22)
        Me.KillBadSpottersCheckBox.Name = "KillBadSpottersCheckBox"
        Me.KillBadSpottersCheckBox.Size = New System.Drawing.Size(89, 20)
        Me.KillBadSpottersCheckBox.TabIndex = 6
        Me.KillBadSpottersCheckBox.Text = "Filter (242)"
        Me.ToolTip1.SetToolTip(Me.KillBadSpottersCheckBox, "Use/don't use the list of known bad spotters to filter incoming spots")
        Me.KillBadSpottersCheckBox.UseVisualStyleBackColor = True
        '
        'BadSpotsGroupBox
        '
        Me.BadSpotsGroupBox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BadSpotsGroupBox.Controls.Add(Me.ClearBadSpotFilter)
        Me.BadSpotsGroupBox.Controls.Add(Me.EditBadSpotFilter)
        Me.BadSpotsGroupBox.Controls.Add(Me.KillBadSpotsCheckBox)
        Me.BadSpotsGroupBox.Location = New System.Drawing.Point(11, 183)
        Me.BadSpotsGroupBox.Name = "BadSpotsGroupBox"
        Me.BadSpotsGroupBox.Size = New System.Drawing.Size(365, 47)
        Me.BadSpotsGroupBox.TabIndex = 60
        Me.BadSpotsGroupBox.TabStop = False
        Me.BadSpotsGroupBox.Text = "Blacklisted Spots"
        '
        'ClearBadSpotFilter
        '
        Me.ClearBadSpotFilter.AutoSize = True
        Me.ClearBadSpotFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ClearBadSpotFilter.Location = New System.Drawing.Point(302, 12)
        Me.ClearBadSpotFilter.Name = "ClearBadSpotFilter"
        Me.ClearBadSpotFilter.Size = New System.Drawing.Size(57, 29)
        Me.ClearBadSpotFilter.TabIndex = 1
        Me.ClearBadSpotFilter.Text = "Clear"
        Me.ClearBadSpotFilter.UseVisualStyleBackColor = True
        '
        'EditBadSpotFilter
        '
        Me.EditBadSpotFilter.AutoSize = True
        Me.EditBadSpotFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.EditBadSpotFilter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditBadSpotFilter.Location = New System.Drawing.Point(133, 12)
        Me.EditBadSpotFilter.Name = "EditBadSpotFilter"
        Me.EditBadSpotFilter.Size = New System.Drawing.Size(146, 29)
        Me.EditBadSpotFilter.TabIndex = 0
        Me.EditBadSpotFilter.Text = "Edit, Import or Export"
        Me.EditBadSpotFilter.UseVisualStyleBackColor = True
        '
        'KillBadSpotsCheckBox
        '
        Me.KillBadSpotsCheckBox.AutoSize = True
        Me.KillBadSpotsCheckBox.Location = New System.Drawing.Point(14, 21)
        Me.KillBadSpotsCheckBox.Name = "KillBadSpotsCheckBox"
        Me.KillBadSpotsCheckBox.Size = New System.Drawing.Size(89, 20)
        Me.KillBadSpotsCheckBox.TabIndex = 0
        Me.KillBadSpotsCheckBox.Text = "Filter (122)"
        Me.ToolTip1.SetToolTip(Me.KillBadSpotsCheckBox, "Use/don't use the list of known bad calls to filter incoming spots")
        Me.KillBadSpotsCheckBox.UseVisualStyleBackColor = True
        '
        'FilterByPrefixGroupBox
        '
        Me.FilterByPrefixGroupBox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FilterByPrefixGroupBox.Controls.Add(Me.Label3)
        Me.FilterByPrefixGroupBox.Controls.Add(Me.CallAreaListOnlyCheckBox)
        Me.FilterByPrefixGroupBox.Controls.Add(Me.MyContinentOnlyCheckBox)
        Me.FilterByPrefixGroupBox.Controls.Add(Me.MyCountryOnlyCheckBox)
        Me.FilterByPrefixGroupBox.Controls.Add(Me.ListOfCalls)
        Me.FilterByPrefixGroupBox.Location = New System.Drawing.Point(11, 106)
        Me.FilterByPrefixGroupBox.Name = "FilterByPrefixGroupBox"
        Me.FilterByPrefixGroupBox.Size = New System.Drawing.Size(365, 76)
        Me.FilterByPrefixGroupBox.TabIndex = 59
        Me.FilterByPrefixGroupBox.TabStop = False
        Me.FilterByPrefixGroupBox.Text = "Include spots only originating in:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(326, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "only"
        '
        'CallAreaListOnlyCheckBox
        '
        Me.CallAreaListOnlyCheckBox.AutoSize = True
        Me.CallAreaListOnlyCheckBox.Location = New System.Drawing.Point(16, 41)
        Me.CallAreaListOnlyCheckBox.Name = "CallAreaListOnlyCheckBox"
        Me.CallAreaListOnlyCheckBox.Size = New System.Drawing.Size(147, 20)
        Me.CallAreaListOnlyCheckBox.TabIndex = 3
        Me.CallAreaListOnlyCheckBox.Text = "from prefixes or calls"
        Me.ToolTip1.SetToolTip(Me.CallAreaListOnlyCheckBox, "Enable/Disable list of spotter's prefixes to allow")
        Me.CallAreaListOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'MyContinentOnlyCheckBox
        '
        Me.MyContinentOnlyCheckBox.AutoSize = True
        Me.MyContinentOnlyCheckBox.Location = New System.Drawing.Point(90, 19)
        Me.MyContinentOnlyCheckBox.Name = "MyContinentOnlyCheckBox"
        Me.MyContinentOnlyCheckBox.Size = New System.Drawing.Size(72, 20)
        Me.MyContinentOnlyCheckBox.TabIndex = 0
        Me.MyContinentOnlyCheckBox.Text = "NA only"
        Me.ToolTip1.SetToolTip(Me.MyContinentOnlyCheckBox, "If checked, only spots from your continent are shown.")
        Me.MyContinentOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'MyCountryOnlyCheckBox
        '
        Me.MyCountryOnlyCheckBox.AutoSize = True
        Me.MyCountryOnlyCheckBox.Location = New System.Drawing.Point(16, 19)
        Me.MyCountryOnlyCheckBox.Name = "MyCountryOnlyCheckBox"
        Me.MyCountryOnlyCheckBox.Size = New System.Drawing.Size(64, 20)
        Me.MyCountryOnlyCheckBox.TabIndex = 1
        Me.MyCountryOnlyCheckBox.Text = "K only"
        Me.ToolTip1.SetToolTip(Me.MyCountryOnlyCheckBox, "If checked, only spots from your country are shown.")
        Me.MyCountryOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'ListOfCalls
        '
        Me.ListOfCalls.Location = New System.Drawing.Point(155, 39)
        Me.ListOfCalls.Name = "ListOfCalls"
        Me.ListOfCalls.Size = New System.Drawing.Size(168, 22)
        Me.ListOfCalls.TabIndex = 1
        Me.ListOfCalls.Text = "K1 K2 K3 VE3"
        Me.ToolTip1.SetToolTip(Me.ListOfCalls, "Space delimited list of country prefixes and/or call areas to allow spots from . " &
        "(e.g. K  VE3)")
        '
        'SpotCallsLocallyCheckBox
        '
        Me.SpotCallsLocallyCheckBox.AutoSize = True
        Me.SpotCallsLocallyCheckBox.Location = New System.Drawing.Point(11, 59)
        Me.SpotCallsLocallyCheckBox.Name = "SpotCallsLocallyCheckBox"
        Me.SpotCallsLocallyCheckBox.Size = New System.Drawing.Size(291, 20)
        Me.SpotCallsLocallyCheckBox.TabIndex = 3
        Me.SpotCallsLocallyCheckBox.Text = "QSYing wipes call and puts it in the bandmap"
        Me.ToolTip1.SetToolTip(Me.SpotCallsLocallyCheckBox, "Tuning away from a frequency with a call in the call textbox will remove the call" &
        " from the textbox and spot it on the bandmap and available window. We recommend " &
        "you leave this option checked. ")
        Me.SpotCallsLocallyCheckBox.UseVisualStyleBackColor = True
        '
        'ShowNowWorkableSpotsCheckBox
        '
        Me.ShowNowWorkableSpotsCheckBox.AutoSize = True
        Me.ShowNowWorkableSpotsCheckBox.Location = New System.Drawing.Point(11, 36)
        Me.ShowNowWorkableSpotsCheckBox.Name = "ShowNowWorkableSpotsCheckBox"
        Me.ShowNowWorkableSpotsCheckBox.Size = New System.Drawing.Size(175, 20)
        Me.ShowNowWorkableSpotsCheckBox.TabIndex = 2
        Me.ShowNowWorkableSpotsCheckBox.Text = "Show non-workable spots"
        Me.ToolTip1.SetToolTip(Me.ShowNowWorkableSpotsCheckBox, "Some stations are not workable in this contest.  If this option is checked the wil" &
        "l appear in the bandmap in gray. We recommend you leave this option checked. ")
        Me.ShowNowWorkableSpotsCheckBox.UseVisualStyleBackColor = True
        '
        'PacketTimeoutTextbox
        '
        Me.PacketTimeoutTextbox.Location = New System.Drawing.Point(223, 10)
        Me.PacketTimeoutTextbox.Name = "PacketTimeoutTextbox"
        Me.PacketTimeoutTextbox.Size = New System.Drawing.Size(43, 22)
        Me.PacketTimeoutTextbox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.PacketTimeoutTextbox, "Specify how long in minutes you wish to keep spots.  The longer the spot timout, " &
        "the more resources are used by the program.")
        '
        'TimeoutLabel
        '
        Me.TimeoutLabel.AutoSize = True
        Me.TimeoutLabel.Location = New System.Drawing.Point(7, 13)
        Me.TimeoutLabel.Name = "TimeoutLabel"
        Me.TimeoutLabel.Size = New System.Drawing.Size(192, 16)
        Me.TimeoutLabel.TabIndex = 55
        Me.TimeoutLabel.Text = "Bandmap DX spot timeout (min)"
        '
        'SpotCommentTab
        '
        Me.SpotCommentTab.AutoScroll = True
        Me.SpotCommentTab.Controls.Add(Me.SelfComment)
        Me.SpotCommentTab.Controls.Add(Me.Label10)
        Me.SpotCommentTab.Controls.Add(Me.Label6)
        Me.SpotCommentTab.Controls.Add(Me.Text1)
        Me.SpotCommentTab.Controls.Add(Me.ClearButton)
        Me.SpotCommentTab.Controls.Add(Me.Check6)
        Me.SpotCommentTab.Controls.Add(Me.Check5)
        Me.SpotCommentTab.Controls.Add(Me.Check4)
        Me.SpotCommentTab.Controls.Add(Me.Check3)
        Me.SpotCommentTab.Controls.Add(Me.Check2)
        Me.SpotCommentTab.Controls.Add(Me.Check1)
        Me.SpotCommentTab.Controls.Add(Me.Label2)
        Me.SpotCommentTab.Location = New System.Drawing.Point(4, 39)
        Me.SpotCommentTab.Name = "SpotCommentTab"
        Me.SpotCommentTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SpotCommentTab.Size = New System.Drawing.Size(766, 404)
        Me.SpotCommentTab.TabIndex = 5
        Me.SpotCommentTab.Text = "Spot Comment "
        Me.SpotCommentTab.UseVisualStyleBackColor = True
        '
        'SelfComment
        '
        Me.SelfComment.Location = New System.Drawing.Point(219, 56)
        Me.SelfComment.Name = "SelfComment"
        Me.SelfComment.Size = New System.Drawing.Size(282, 22)
        Me.SelfComment.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(26, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(121, 16)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Self Spot Comment"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(26, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Spot Comment"
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(219, 13)
        Me.Text1.MaxLength = 25
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(282, 22)
        Me.Text1.TabIndex = 0
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(202, 283)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(75, 34)
        Me.ClearButton.TabIndex = 7
        Me.ClearButton.Text = "Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'Check6
        '
        Me.Check6.AutoSize = True
        Me.Check6.Location = New System.Drawing.Point(25, 254)
        Me.Check6.Name = "Check6"
        Me.Check6.Size = New System.Drawing.Size(55, 20)
        Me.Check6.TabIndex = 6
        Me.Check6.Text = "Zone"
        Me.Check6.UseVisualStyleBackColor = True
        '
        'Check5
        '
        Me.Check5.AutoSize = True
        Me.Check5.Location = New System.Drawing.Point(25, 228)
        Me.Check5.Name = "Check5"
        Me.Check5.Size = New System.Drawing.Size(71, 20)
        Me.Check5.TabIndex = 5
        Me.Check5.Text = "Section"
        Me.Check5.UseVisualStyleBackColor = True
        '
        'Check4
        '
        Me.Check4.AutoSize = True
        Me.Check4.Location = New System.Drawing.Point(25, 202)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(59, 20)
        Me.Check4.TabIndex = 4
        Me.Check4.Text = "Mode"
        Me.Check4.UseVisualStyleBackColor = True
        '
        'Check3
        '
        Me.Check3.AutoSize = True
        Me.Check3.Location = New System.Drawing.Point(25, 176)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(83, 20)
        Me.Check3.TabIndex = 3
        Me.Check3.Text = "Misc Text"
        Me.Check3.UseVisualStyleBackColor = True
        '
        'Check2
        '
        Me.Check2.AutoSize = True
        Me.Check2.Location = New System.Drawing.Point(25, 150)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(96, 20)
        Me.Check2.TabIndex = 2
        Me.Check2.Text = "Grid Square"
        Me.Check2.UseVisualStyleBackColor = True
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Location = New System.Drawing.Point(25, 124)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(85, 20)
        Me.Check1.TabIndex = 1
        Me.Check1.Text = "Exchange"
        Me.Check1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(497, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Add Log field(s) to spots you send, except for self spots (recently logged QSO da" &
    "ta )"
        '
        'BandPlanTab
        '
        Me.BandPlanTab.Controls.Add(Me.Label4)
        Me.BandPlanTab.Controls.Add(Me.EditBandPlanBox)
        Me.BandPlanTab.Location = New System.Drawing.Point(4, 39)
        Me.BandPlanTab.Name = "BandPlanTab"
        Me.BandPlanTab.Size = New System.Drawing.Size(766, 404)
        Me.BandPlanTab.TabIndex = 4
        Me.BandPlanTab.Text = "BandPlans"
        Me.BandPlanTab.ToolTipText = "Edit Telnet buttons and band plans"
        Me.BandPlanTab.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(14, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(333, 57)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "To Edit band plans (sub bands), right click one of the frequency labels in the ba" &
    "ndmap. Alternatively, use Change Band Plan in the Entry Window, Config menu."
        '
        'EditBandPlanBox
        '
        Me.EditBandPlanBox.Controls.Add(Me.ResetBandPlanDefaults)
        Me.EditBandPlanBox.Controls.Add(Me.DigitalEditBandPlan)
        Me.EditBandPlanBox.Controls.Add(Me.SSBEditBandPlan)
        Me.EditBandPlanBox.Controls.Add(Me.CWEditBandPlan)
        Me.EditBandPlanBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.EditBandPlanBox.Location = New System.Drawing.Point(8, 77)
        Me.EditBandPlanBox.Name = "EditBandPlanBox"
        Me.EditBandPlanBox.Size = New System.Drawing.Size(333, 88)
        Me.EditBandPlanBox.TabIndex = 48
        Me.EditBandPlanBox.TabStop = False
        Me.EditBandPlanBox.Text = "Edit Band Plans"
        Me.EditBandPlanBox.Visible = False
        '
        'ResetBandPlanDefaults
        '
        Me.ResetBandPlanDefaults.AutoSize = True
        Me.ResetBandPlanDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ResetBandPlanDefaults.Location = New System.Drawing.Point(6, 54)
        Me.ResetBandPlanDefaults.Name = "ResetBandPlanDefaults"
        Me.ResetBandPlanDefaults.Size = New System.Drawing.Size(291, 32)
        Me.ResetBandPlanDefaults.TabIndex = 3
        Me.ResetBandPlanDefaults.Text = "Reset Band Plan Defaults"
        Me.ResetBandPlanDefaults.UseVisualStyleBackColor = True
        '
        'DigitalEditBandPlan
        '
        Me.DigitalEditBandPlan.AutoSize = True
        Me.DigitalEditBandPlan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DigitalEditBandPlan.Location = New System.Drawing.Point(230, 20)
        Me.DigitalEditBandPlan.Name = "DigitalEditBandPlan"
        Me.DigitalEditBandPlan.Size = New System.Drawing.Size(65, 32)
        Me.DigitalEditBandPlan.TabIndex = 2
        Me.DigitalEditBandPlan.Text = "Digital"
        Me.DigitalEditBandPlan.UseVisualStyleBackColor = True
        '
        'SSBEditBandPlan
        '
        Me.SSBEditBandPlan.AutoSize = True
        Me.SSBEditBandPlan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SSBEditBandPlan.Location = New System.Drawing.Point(116, 20)
        Me.SSBEditBandPlan.Name = "SSBEditBandPlan"
        Me.SSBEditBandPlan.Size = New System.Drawing.Size(54, 32)
        Me.SSBEditBandPlan.TabIndex = 1
        Me.SSBEditBandPlan.Text = "SSB"
        Me.SSBEditBandPlan.UseVisualStyleBackColor = True
        Me.SSBEditBandPlan.Visible = False
        '
        'CWEditBandPlan
        '
        Me.CWEditBandPlan.AutoSize = True
        Me.CWEditBandPlan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CWEditBandPlan.Location = New System.Drawing.Point(6, 20)
        Me.CWEditBandPlan.Name = "CWEditBandPlan"
        Me.CWEditBandPlan.Size = New System.Drawing.Size(50, 32)
        Me.CWEditBandPlan.TabIndex = 0
        Me.CWEditBandPlan.Text = "CW"
        Me.CWEditBandPlan.UseVisualStyleBackColor = True
        '
        'SpecialCallsTab
        '
        Me.SpecialCallsTab.Controls.Add(Me.QsoPartySpecialCalls)
        Me.SpecialCallsTab.Controls.Add(Me.GroupBoxSpecialCalls)
        Me.SpecialCallsTab.Location = New System.Drawing.Point(4, 39)
        Me.SpecialCallsTab.Name = "SpecialCallsTab"
        Me.SpecialCallsTab.Size = New System.Drawing.Size(766, 404)
        Me.SpecialCallsTab.TabIndex = 6
        Me.SpecialCallsTab.Text = "Special Calls"
        Me.SpecialCallsTab.UseVisualStyleBackColor = True
        '
        'QsoPartySpecialCalls
        '
        Me.QsoPartySpecialCalls.AutoSize = True
        Me.QsoPartySpecialCalls.Location = New System.Drawing.Point(27, 109)
        Me.QsoPartySpecialCalls.Name = "QsoPartySpecialCalls"
        Me.QsoPartySpecialCalls.Size = New System.Drawing.Size(364, 20)
        Me.QsoPartySpecialCalls.TabIndex = 3
        Me.QsoPartySpecialCalls.Text = "Automatically include QSO Party bonus station callsign(s)"
        Me.ToolTip1.SetToolTip(Me.QsoPartySpecialCalls, "Adds the QSO Party bonus station callsign(s) to the Special Calls list. ")
        Me.QsoPartySpecialCalls.UseVisualStyleBackColor = True
        '
        'GroupBoxSpecialCalls
        '
        Me.GroupBoxSpecialCalls.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBoxSpecialCalls.Controls.Add(Me.SpecialCallsImport)
        Me.GroupBoxSpecialCalls.Location = New System.Drawing.Point(27, 30)
        Me.GroupBoxSpecialCalls.Name = "GroupBoxSpecialCalls"
        Me.GroupBoxSpecialCalls.Size = New System.Drawing.Size(346, 62)
        Me.GroupBoxSpecialCalls.TabIndex = 2
        Me.GroupBoxSpecialCalls.TabStop = False
        Me.GroupBoxSpecialCalls.Text = "Special Callsigns"
        '
        'SpecialCallsImport
        '
        Me.SpecialCallsImport.AutoSize = True
        Me.SpecialCallsImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SpecialCallsImport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpecialCallsImport.Location = New System.Drawing.Point(81, 21)
        Me.SpecialCallsImport.Name = "SpecialCallsImport"
        Me.SpecialCallsImport.Size = New System.Drawing.Size(146, 29)
        Me.SpecialCallsImport.TabIndex = 1
        Me.SpecialCallsImport.Text = "Edit, Import or Export"
        Me.SpecialCallsImport.UseVisualStyleBackColor = True
        '
        'AutoLogonTimer
        '
        Me.AutoLogonTimer.Interval = 1000
        '
        'PacketEntry
        '
        Me.PacketEntry.ContextMenuStrip = Me.PacketEntryContextMenuStrip
        Me.PacketEntry.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PacketEntry.ForeColor = System.Drawing.Color.Black
        Me.PacketEntry.Location = New System.Drawing.Point(0, 0)
        Me.PacketEntry.Name = "PacketEntry"
        Me.PacketEntry.Size = New System.Drawing.Size(957, 23)
        Me.PacketEntry.TabIndex = 0
        '
        'PacketEntryContextMenuStrip
        '
        Me.PacketEntryContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem1, Me.PasteToolStripMenuItem, Me.SelectAllToolStripMenuItem, Me.ClearToolStripMenuItem})
        Me.PacketEntryContextMenuStrip.Name = "PacketEntryContextMenuStrip"
        Me.PacketEntryContextMenuStrip.Size = New System.Drawing.Size(123, 114)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem1
        '
        Me.CopyToolStripMenuItem1.Name = "CopyToolStripMenuItem1"
        Me.CopyToolStripMenuItem1.Size = New System.Drawing.Size(122, 22)
        Me.CopyToolStripMenuItem1.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select All"
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.ClearToolStripMenuItem.Text = "Clear"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Type:"
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.Location = New System.Drawing.Point(811, 2)
        Me.FontSizer.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer.TabIndex = 2
        '
        'ReConnectTimer
        '
        Me.ReConnectTimer.Enabled = True
        Me.ReConnectTimer.Interval = 540000
        '
        'FlushTelnetMessagesTimer
        '
        Me.FlushTelnetMessagesTimer.Interval = 1000
        '
        'TelnetClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(829, 688)
        Me.Controls.Add(Me.FontSizer)
        Me.Controls.Add(Me.btnReconnect)
        Me.Controls.Add(Me.ScrollingStatus)
        Me.Controls.Add(Me.TelnetTabs)
        Me.Controls.Add(Me.PacketEntry)
        Me.Controls.Add(Me.Label1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "TelnetClient"
        Me.ShowInTaskbar = False
        Me.Text = "Telnet"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TelnetTabs.ResumeLayout(False)
        Me.Cluster1.ResumeLayout(False)
        Me.ClustersTab.ResumeLayout(False)
        Me.ClustersTab.PerformLayout()
        Me.SelectedClusterGroupBox.ResumeLayout(False)
        Me.SelectedClusterGroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.LogonWithGroupBox.ResumeLayout(False)
        Me.LogonWithGroupBox.PerformLayout()
        CType(Me.ClusterKeepAlive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.LocalSelectedClusterGroupBox.ResumeLayout(False)
        Me.LocalSelectedClusterGroupBox.PerformLayout()
        Me.BandsModes.ResumeLayout(False)
        Me.BandsModes.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.FiltersTab.ResumeLayout(False)
        Me.FiltersTab.PerformLayout()
        Me.grpPreferredSpotters.ResumeLayout(False)
        Me.grpPreferredSpotters.PerformLayout()
        Me.BadSpottersGroupBox.ResumeLayout(False)
        Me.BadSpottersGroupBox.PerformLayout()
        Me.BadSpotsGroupBox.ResumeLayout(False)
        Me.BadSpotsGroupBox.PerformLayout()
        Me.FilterByPrefixGroupBox.ResumeLayout(False)
        Me.FilterByPrefixGroupBox.PerformLayout()
        Me.SpotCommentTab.ResumeLayout(False)
        Me.SpotCommentTab.PerformLayout()
        Me.BandPlanTab.ResumeLayout(False)
        Me.EditBandPlanBox.ResumeLayout(False)
        Me.EditBandPlanBox.PerformLayout()
        Me.SpecialCallsTab.ResumeLayout(False)
        Me.SpecialCallsTab.PerformLayout()
        Me.GroupBoxSpecialCalls.ResumeLayout(False)
        Me.GroupBoxSpecialCalls.PerformLayout()
        Me.PacketEntryContextMenuStrip.ResumeLayout(False)
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
