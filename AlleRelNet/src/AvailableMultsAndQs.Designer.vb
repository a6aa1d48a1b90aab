Imports BrightIdeasSoftware
Namespace AlleRel.Net
Partial Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AvailableMultsAndQs))
        Me.DisplayCountsTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Menu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_DeleteSpot = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_BlacklistCall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_BlacklistSpotter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_SetBands = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ShowQsAndMults = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_So2rFocusFollowsSpot = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AdvancedSO2V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_QSYToTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EnableRightClickOnSpot = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TurnRotor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_SummaryTableBands = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AutoResizeColumns = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ShowSummaryPanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BandModeButton = New System.Windows.Forms.Button()
        Me.MultsQsButton = New System.Windows.Forms.Button()
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.SelectedSpotTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HotItemToolTipTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HotItemStartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SumTbl = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RecentSpotTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PauseLabel = New System.Windows.Forms.Label()
        Me.ProcessSpotsTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ColumnHeaderMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_Call = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Freq = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Mode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Dir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Mlt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SN = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Spotter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Sun = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Grid = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Pts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Star = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Heart = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Heard = New System.Windows.Forms.ToolStripMenuItem()
        Me.MultList = New AlleRel.Net.NoHeaderMenuOLV()
        Me.OlvColumn1 = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.OlvColumn2 = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.OlvColumn3 = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.TimeStamp = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.OlvColumn4 = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.OlvColumn6 = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.OlvColumn8 = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.OlvColumn9 = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.OlvColumn5 = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.Notes = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.Points = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.PreferredSpotter = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.SpecialCallSpot = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.HeardRecently = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.Menu1.SuspendLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ColumnHeaderMenu.SuspendLayout()
        CType(Me.MultList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DisplayCountsTimer
        '
        Me.DisplayCountsTimer.Enabled = True
        Me.DisplayCountsTimer.Interval = 750
        '
        'Menu1
        '
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_DeleteSpot, Me.ToolStripSeparator1, Me.mnu_BlacklistCall, Me.mnu_BlacklistSpotter, Me.ToolStripSeparator2, Me.mnu_SetBands, Me.ToolStripSeparator6, Me.mnu_ShowQsAndMults, Me.ToolStripSeparator3, Me.mnu_So2rFocusFollowsSpot, Me.mnu_AdvancedSO2V, Me.mnu_QSYToTop, Me.mnu_EnableRightClickOnSpot, Me.mnu_TurnRotor, Me.ToolStripSeparator5, Me.mnu_SummaryTableBands, Me.mnu_AutoResizeColumns, Me.mnu_ShowSummaryPanel, Me.mnu_Help})
        Me.Menu1.Name = "Menu1"
        Me.Menu1.Size = New System.Drawing.Size(337, 342)
        '
        'mnu_DeleteSpot
        '
        Me.mnu_DeleteSpot.Name = "mnu_DeleteSpot"
        Me.mnu_DeleteSpot.Size = New System.Drawing.Size(336, 22)
        Me.mnu_DeleteSpot.Text = "Delete Spot"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(333, 6)
        '
        'mnu_BlacklistCall
        '
        Me.mnu_BlacklistCall.Name = "mnu_BlacklistCall"
        Me.mnu_BlacklistCall.Size = New System.Drawing.Size(336, 22)
        Me.mnu_BlacklistCall.Text = "Blacklist Callsign"
        '
        'mnu_BlacklistSpotter
        '
        Me.mnu_BlacklistSpotter.Name = "mnu_BlacklistSpotter"
        Me.mnu_BlacklistSpotter.Size = New System.Drawing.Size(336, 22)
        Me.mnu_BlacklistSpotter.Text = "Blacklist Spotter"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(333, 6)
        '
        'mnu_SetBands
        '
        Me.mnu_SetBands.Name = "mnu_SetBands"
        Me.mnu_SetBands.Size = New System.Drawing.Size(336, 22)
        Me.mnu_SetBands.Text = "Set Band && Mode Filter Options...."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(333, 6)
        '
        'mnu_ShowQsAndMults
        '
        Me.mnu_ShowQsAndMults.DoubleClickEnabled = True
        Me.mnu_ShowQsAndMults.Name = "mnu_ShowQsAndMults"
        Me.mnu_ShowQsAndMults.Size = New System.Drawing.Size(336, 22)
        Me.mnu_ShowQsAndMults.Text = "Show Q's && Mults"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(333, 6)
        '
        'mnu_So2rFocusFollowsSpot
        '
        Me.mnu_So2rFocusFollowsSpot.Name = "mnu_So2rFocusFollowsSpot"
        Me.mnu_So2rFocusFollowsSpot.Size = New System.Drawing.Size(336, 22)
        Me.mnu_So2rFocusFollowsSpot.Text = "SO2R Focus Follows Spot"
        '
        'mnu_AdvancedSO2V
        '
        Me.mnu_AdvancedSO2V.Name = "mnu_AdvancedSO2V"
        Me.mnu_AdvancedSO2V.Size = New System.Drawing.Size(336, 22)
        Me.mnu_AdvancedSO2V.Text = "Advanced SO2V VFO Selection (Radio Dependent)"
        '
        'mnu_QSYToTop
        '
        Me.mnu_QSYToTop.CheckOnClick = True
        Me.mnu_QSYToTop.Name = "mnu_QSYToTop"
        Me.mnu_QSYToTop.Size = New System.Drawing.Size(336, 22)
        Me.mnu_QSYToTop.Text = "QSY to top spot after logging QSO"
        '
        'mnu_EnableRightClickOnSpot
        '
        Me.mnu_EnableRightClickOnSpot.Name = "mnu_EnableRightClickOnSpot"
        Me.mnu_EnableRightClickOnSpot.Size = New System.Drawing.Size(336, 22)
        Me.mnu_EnableRightClickOnSpot.Text = "Enable Right Click QSY On Spot"
        '
        'mnu_TurnRotor
        '
        Me.mnu_TurnRotor.Name = "mnu_TurnRotor"
        Me.mnu_TurnRotor.Size = New System.Drawing.Size(336, 22)
        Me.mnu_TurnRotor.Text = "Turn Rotor"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(333, 6)
        '
        'mnu_SummaryTableBands
        '
        Me.mnu_SummaryTableBands.Name = "mnu_SummaryTableBands"
        Me.mnu_SummaryTableBands.Size = New System.Drawing.Size(336, 22)
        Me.mnu_SummaryTableBands.Text = "Summary Panel Band Selection...."
        '
        'mnu_AutoResizeColumns
        '
        Me.mnu_AutoResizeColumns.Name = "mnu_AutoResizeColumns"
        Me.mnu_AutoResizeColumns.Size = New System.Drawing.Size(336, 22)
        Me.mnu_AutoResizeColumns.Text = "Auto Resize Columns"
        '
        'mnu_ShowSummaryPanel
        '
        Me.mnu_ShowSummaryPanel.Checked = True
        Me.mnu_ShowSummaryPanel.CheckOnClick = True
        Me.mnu_ShowSummaryPanel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ShowSummaryPanel.Name = "mnu_ShowSummaryPanel"
        Me.mnu_ShowSummaryPanel.Size = New System.Drawing.Size(336, 22)
        Me.mnu_ShowSummaryPanel.Text = "Show Summary Panel"
        '
        'mnu_Help
        '
        Me.mnu_Help.Name = "mnu_Help"
        Me.mnu_Help.Size = New System.Drawing.Size(336, 22)
        Me.mnu_Help.Text = "Help"
        '
        'BandModeButton
        '
        Me.BandModeButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BandModeButton.BackColor = System.Drawing.Color.LightBlue
        Me.BandModeButton.Location = New System.Drawing.Point(369, 0)
        Me.BandModeButton.Name = "BandModeButton"
        Me.BandModeButton.Size = New System.Drawing.Size(91, 23)
        Me.BandModeButton.TabIndex = 127
        Me.BandModeButton.Text = "Bands && Modes"
        Me.BandModeButton.UseVisualStyleBackColor = False
        '
        'MultsQsButton
        '
        Me.MultsQsButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MultsQsButton.BackColor = System.Drawing.Color.LightBlue
        Me.MultsQsButton.Location = New System.Drawing.Point(0, 0)
        Me.MultsQsButton.Margin = New System.Windows.Forms.Padding(0)
        Me.MultsQsButton.Name = "MultsQsButton"
        Me.MultsQsButton.Size = New System.Drawing.Size(67, 23)
        Me.MultsQsButton.TabIndex = Band_6
        Me.MultsQsButton.Text = "Mults && Qs"
        Me.MultsQsButton.UseVisualStyleBackColor = False
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.Location = New System.Drawing.Point(471, 345)
        Me.FontSizer.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer.TabIndex = 129
        Me.FontSizer.Visible = False
        '
        'SelectedSpotTimer
        '
        Me.SelectedSpotTimer.Interval = 3000
        '
        'HotItemToolTipTimer
        '
        Me.HotItemToolTipTimer.Interval = 4000
        '
        'HotItemStartTimer
        '
        Me.HotItemStartTimer.Interval = 500
        '
        'SumTbl
        '
        Me.SumTbl.ColumnCount = 2
        Me.SumTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SumTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SumTbl.Location = New System.Drawing.Point(10, 10)
        Me.SumTbl.Name = "SumTbl"
        Me.SumTbl.RowCount = 2
        Me.SumTbl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SumTbl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SumTbl.Size = New System.Drawing.Size(55, 83)
        Me.SumTbl.TabIndex = 131
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'RecentSpotTimer
        '
        Me.RecentSpotTimer.Interval = 3000
        '
        'PauseLabel
        '
        Me.PauseLabel.AutoSize = True
        Me.PauseLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PauseLabel.Location = New System.Drawing.Point(205, 214)
        Me.PauseLabel.Name = "PauseLabel"
        Me.PauseLabel.Size = New System.Drawing.Size(122, 13)
        Me.PauseLabel.TabIndex = 132
        Me.PauseLabel.Text = "Scrolling Pausing 6 secs"
        Me.PauseLabel.Visible = False
        '
        'ProcessSpotsTimer
        '
        Me.ProcessSpotsTimer.Enabled = True
        Me.ProcessSpotsTimer.Interval = 200
        '
        'ColumnHeaderMenu
        '
        Me.ColumnHeaderMenu.AutoClose = False
        Me.ColumnHeaderMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Call, Me.mnu_Freq, Me.mnu_Mode, Me.mnu_Dir, Me.mnu_Mlt, Me.mnu_SN, Me.mnu_TS, Me.mnu_Spotter, Me.mnu_Sun, Me.mnu_Grid, Me.mnu_Pts, Me.mnu_Star, Me.mnu_Heart, Me.mnu_Heard})
        Me.ColumnHeaderMenu.Name = "Menu1"
        Me.ColumnHeaderMenu.Size = New System.Drawing.Size(355, 312)
        '
        'mnu_Call
        '
        Me.mnu_Call.CheckOnClick = True
        Me.mnu_Call.Name = "mnu_Call"
        Me.mnu_Call.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Call.Text = "Call - Callsign"
        '
        'mnu_Freq
        '
        Me.mnu_Freq.Name = "mnu_Freq"
        Me.mnu_Freq.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Freq.Text = "Freq"
        '
        'mnu_Mode
        '
        Me.mnu_Mode.Name = "mnu_Mode"
        Me.mnu_Mode.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Mode.Text = "Mode"
        '
        'mnu_Dir
        '
        Me.mnu_Dir.Name = "mnu_Dir"
        Me.mnu_Dir.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Dir.Text = "Dir    - Short Path Bearing"
        '
        'mnu_Mlt
        '
        Me.mnu_Mlt.Name = "mnu_Mlt"
        Me.mnu_Mlt.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Mlt.Text = "Mlt - # of Multipliers"
        '
        'mnu_SN
        '
        Me.mnu_SN.Name = "mnu_SN"
        Me.mnu_SN.Size = New System.Drawing.Size(354, 22)
        Me.mnu_SN.Text = "SN    - Signal to Noise Ratio"
        '
        'mnu_TS
        '
        Me.mnu_TS.Name = "mnu_TS"
        Me.mnu_TS.Size = New System.Drawing.Size(354, 22)
        Me.mnu_TS.Text = "TS   - GMT Time"
        '
        'mnu_Spotter
        '
        Me.mnu_Spotter.Name = "mnu_Spotter"
        Me.mnu_Spotter.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Spotter.Text = "Spotter"
        '
        'mnu_Sun
        '
        Me.mnu_Sun.Name = "mnu_Sun"
        Me.mnu_Sun.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Sun.Text = "Sun    - Sunrise/Sunset Minutes To/From"
        '
        'mnu_Grid
        '
        Me.mnu_Grid.Name = "mnu_Grid"
        Me.mnu_Grid.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Grid.Text = "Grid"
        '
        'mnu_Pts
        '
        Me.mnu_Pts.Name = "mnu_Pts"
        Me.mnu_Pts.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Pts.Text = "Pts    - Points (can be high cpu)"
        '
        'mnu_Star
        '
        Me.mnu_Star.Name = "mnu_Star"
        Me.mnu_Star.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Star.Text = "★    - Spotted by Preferred Spotter + Propagation Tag"
        '
        'mnu_Heart
        '
        Me.mnu_Heart.Name = "mnu_Heart"
        Me.mnu_Heart.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Heart.Text = "♥    - Special Calls"
        '
        'mnu_Heard
        '
        Me.mnu_Heard.Name = "mnu_Heard"
        Me.mnu_Heard.Size = New System.Drawing.Size(354, 22)
        Me.mnu_Heard.Text = "🔊    - Heard by SDR n seconds ago"
        '
        'MultList
        '
        Me.MultList.AllColumns.Add(Me.OlvColumn1)
        Me.MultList.AllColumns.Add(Me.OlvColumn2)
        Me.MultList.AllColumns.Add(Me.OlvColumn3)
        Me.MultList.AllColumns.Add(Me.TimeStamp)
        Me.MultList.AllColumns.Add(Me.OlvColumn4)
        Me.MultList.AllColumns.Add(Me.OlvColumn6)
        Me.MultList.AllColumns.Add(Me.OlvColumn8)
        Me.MultList.AllColumns.Add(Me.OlvColumn9)
        Me.MultList.AllColumns.Add(Me.OlvColumn5)
        Me.MultList.AllColumns.Add(Me.Notes)
        Me.MultList.AllColumns.Add(Me.Points)
        Me.MultList.AllColumns.Add(Me.PreferredSpotter)
        Me.MultList.AllColumns.Add(Me.SpecialCallSpot)
        Me.MultList.AllColumns.Add(Me.HeardRecently)
        Me.MultList.AllowColumnReorder = True
        Me.MultList.AlternateRowBackColor = System.Drawing.Color.Cyan
        Me.MultList.BackColor = System.Drawing.SystemColors.Window
        Me.MultList.CausesValidation = False
        Me.MultList.CellEditTabChangesRows = True
        Me.MultList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.OlvColumn1, Me.OlvColumn2, Me.OlvColumn3, Me.TimeStamp, Me.OlvColumn4, Me.OlvColumn6, Me.OlvColumn8, Me.OlvColumn9, Me.OlvColumn5, Me.Notes, Me.Points, Me.PreferredSpotter, Me.SpecialCallSpot, Me.HeardRecently})
        Me.MultList.Cursor = System.Windows.Forms.Cursors.Default
        Me.MultList.EmptyListMsg = ""
        Me.MultList.EmptyListMsgFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MultList.FullRowSelect = True
        Me.MultList.GridLines = True
        Me.MultList.HeaderUsesThemes = False
        Me.MultList.HideSelection = False
        Me.MultList.HighlightBackgroundColor = System.Drawing.Color.White
        Me.MultList.Location = New System.Drawing.Point(0, 100)
        Me.MultList.MultiSelect = False
        Me.MultList.Name = "MultList"
        Me.MultList.ShowGroups = False
        Me.MultList.ShowImagesOnSubItems = True
        Me.MultList.Size = New System.Drawing.Size(489, 496)
        Me.MultList.SortGroupItemsByPrimaryColumn = False
        Me.MultList.TabIndex = 130
        Me.MultList.TintSortColumn = True
        Me.MultList.UnfocusedHighlightBackgroundColor = System.Drawing.Color.White
        Me.MultList.UnfocusedHighlightForegroundColor = System.Drawing.Color.Black
        Me.MultList.UseCompatibleStateImageBehavior = False
        Me.MultList.UseHotItem = True
        Me.MultList.UseTranslucentHotItem = True
        Me.MultList.UseTranslucentSelection = True
        Me.MultList.View = System.Windows.Forms.View.Details
        Me.MultList.VirtualMode = True
        '
        'OlvColumn1
        '
        Me.OlvColumn1.AspectName = "CallSign"
        Me.OlvColumn1.CellPadding = Nothing
        Me.OlvColumn1.Sortable = False
        Me.OlvColumn1.Text = "Call"
        '
        'OlvColumn2
        '
        Me.OlvColumn2.AspectName = "Freq"
        Me.OlvColumn2.AspectToStringFormat = "{0:F1}"
        Me.OlvColumn2.CellPadding = Nothing
        Me.OlvColumn2.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.OlvColumn2.Sortable = False
        Me.OlvColumn2.Text = "Freq"
        Me.OlvColumn2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OlvColumn3
        '
        Me.OlvColumn3.AspectName = "Bearing"
        Me.OlvColumn3.AspectToStringFormat = "{0:F0}°"
        Me.OlvColumn3.CellPadding = Nothing
        Me.OlvColumn3.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OlvColumn3.Sortable = False
        Me.OlvColumn3.Text = "Dir"
        Me.OlvColumn3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TimeStamp
        '
        Me.TimeStamp.AspectName = "ExpirationAnnotatedTime"
        Me.TimeStamp.AspectToStringFormat = ""
        Me.TimeStamp.CellPadding = Nothing
        Me.TimeStamp.DisplayIndex = 6
        Me.TimeStamp.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TimeStamp.Sortable = False
        Me.TimeStamp.Text = "TS"
        Me.TimeStamp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TimeStamp.ToolTipText = "Clock indicates soon to expire"
        '
        'OlvColumn4
        '
        Me.OlvColumn4.AspectName = "Mode"
        Me.OlvColumn4.CellPadding = Nothing
        Me.OlvColumn4.DisplayIndex = 3
        Me.OlvColumn4.Sortable = False
        Me.OlvColumn4.Text = "Mode"
        '
        'OlvColumn6
        '
        Me.OlvColumn6.AspectName = "SNR"
        Me.OlvColumn6.CellPadding = Nothing
        Me.OlvColumn6.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OlvColumn6.Sortable = False
        Me.OlvColumn6.Text = "SN"
        Me.OlvColumn6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OlvColumn8
        '
        Me.OlvColumn8.AspectName = "Spotter"
        Me.OlvColumn8.CellPadding = Nothing
        Me.OlvColumn8.DisplayIndex = 7
        Me.OlvColumn8.Sortable = False
        Me.OlvColumn8.Text = "Spotter"
        '
        'OlvColumn9
        '
        Me.OlvColumn9.AspectName = "GridSquare"
        Me.OlvColumn9.CellPadding = Nothing
        Me.OlvColumn9.DisplayIndex = 8
        Me.OlvColumn9.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.OlvColumn9.Sortable = False
        Me.OlvColumn9.Text = "Grid"
        Me.OlvColumn9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'OlvColumn5
        '
        Me.OlvColumn5.AspectName = "OLVMult"
        Me.OlvColumn5.AspectToStringFormat = ""
        Me.OlvColumn5.CellPadding = Nothing
        Me.OlvColumn5.DisplayIndex = 4
        Me.OlvColumn5.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.OlvColumn5.Sortable = False
        Me.OlvColumn5.Text = "Mlt"
        Me.OlvColumn5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Notes
        '
        Me.Notes.AspectName = "Sun"
        Me.Notes.CellPadding = Nothing
        Me.Notes.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Notes.Sortable = False
        Me.Notes.Text = "Sun"
        Me.Notes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Notes.ToolTipText = "Time Until/Since Sunise/Sunset"
        '
        'Points
        '
        Me.Points.AspectName = "CachedPoints"
        Me.Points.AspectToStringFormat = ""
        Me.Points.CellPadding = Nothing
        Me.Points.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Points.Sortable = False
        Me.Points.Text = "Pts"
        Me.Points.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PreferredSpotter
        '
        Me.PreferredSpotter.AspectName = "PreferredSpotterAnnotation"
        Me.PreferredSpotter.CellPadding = Nothing
        Me.PreferredSpotter.HeaderTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.PreferredSpotter.Sortable = False
        Me.PreferredSpotter.Text = "★"
        Me.PreferredSpotter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.PreferredSpotter.ToolTipText = "Is a Preferred Spotter"
        '
        'SpecialCallSpot
        '
        Me.SpecialCallSpot.AspectName = "SpecialCallAnnotation"
        Me.SpecialCallSpot.CellPadding = Nothing
        Me.SpecialCallSpot.Sortable = False
        Me.SpecialCallSpot.Text = "♥"
        Me.SpecialCallSpot.ToolTipText = "Special Station e.g. Bonus Station"
        '
        'HeardRecently
        '
        Me.HeardRecently.AspectName = "LastHeardRounded"
        Me.HeardRecently.AspectToStringFormat = ""
        Me.HeardRecently.CellPadding = Nothing
        Me.HeardRecently.Sortable = False
        Me.HeardRecently.Text = "🔊"
        Me.HeardRecently.ToolTipText = "Seconds since last detected in Spectrum Window"
        '
        'AvailableMultsAndQs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AntiqueWhite
        Me.ClientSize = New System.Drawing.Size(489, 496)
        Me.Controls.Add(Me.PauseLabel)
        Me.Controls.Add(Me.SumTbl)
        Me.Controls.Add(Me.FontSizer)
        Me.Controls.Add(Me.MultsQsButton)
        Me.Controls.Add(Me.BandModeButton)
        Me.Controls.Add(Me.MultList)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AvailableMultsAndQs"
        Me.ShowInTaskbar = False
        Me.Text = "AvailableMultsAndQs"
        Me.Menu1.ResumeLayout(False)
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ColumnHeaderMenu.ResumeLayout(False)
        CType(Me.MultList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents DisplayCountsTimer As System.Windows.Forms.Timer
    Friend WithEvents Menu1 As System.Windows.Forms.ContextMenuStrip
End Class
End Namespace
