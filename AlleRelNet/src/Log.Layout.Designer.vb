Namespace AlleRel.Net
Partial Class Log
    Inherits SingletonWinform

    'NOTE: The following procedure is required by Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Log))
        Me.mnu_Tools = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_EditComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsPlayContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsJumpToFrequency = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ShowQRZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ChangeTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsChangeOperator = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsChangeMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AddComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsChangeFrequency = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsChangeStationName = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsChangeIsClaimed = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowRatesToThisQSO = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteCustomColumnWidthsToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_SetStartInterpolationTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SetStopInterpolationTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsRescore = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_AutoSetColumnWidths = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_DeleteCustomColumnWidths = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsShowMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsShowOperator = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ToolsSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsCopyGenericString = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsCopyADIFString = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.grd_log = New BrightIdeasSoftware.FastObjectListView()
        Me.OlvColumn1 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn2 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn3 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn4 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn5 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn6 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn7 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn8 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn9 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn10 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn11 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn12 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn13 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn14 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn15 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn16 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn17 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn18 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn19 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn20 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn21 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn22 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn23 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn24 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn25 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn26 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn27 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn28 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn29 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn30 = New BrightIdeasSoftware.OLVColumn()
        Me.ResubmitLog = New System.Windows.Forms.Label()
        Me.grd_dupes = New BrightIdeasSoftware.FastObjectListView()
        Me.OlvColumn31 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn32 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn33 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn34 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn35 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn36 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn37 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn38 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn39 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn40 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn41 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn42 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn43 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn44 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn45 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn46 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn47 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn48 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn49 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn50 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn51 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn52 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn53 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn54 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn55 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn56 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn57 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn58 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn59 = New BrightIdeasSoftware.OLVColumn()
        Me.OlvColumn60 = New BrightIdeasSoftware.OLVColumn()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ShowDupesTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SetFocusMainTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ReorderTimer = New System.Windows.Forms.Timer(Me.components)
        Me.mnu_Tools.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grd_log, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grd_dupes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnu_Tools
        '
        Me.mnu_Tools.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mnu_Tools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_EditComment, Me.mnu_EditDelete, Me.mnu_ToolsPlayContact, Me.mnu_ToolsJumpToFrequency, Me.mnu_ShowQRZ, Me.ToolStripMenuItem10, Me.mnu_ChangeTime, Me.mnu_ToolsChangeOperator, Me.mnu_ToolsChangeMode, Me.mnu_AddComment, Me.mnu_ToolsChangeFrequency, Me.mnu_ToolsChangeStationName, Me.mnu_ToolsChangeIsClaimed, Me.ShowRatesToThisQSO, Me.DeleteCustomColumnWidthsToolStripMenuItem, Me.mnu_SetStartInterpolationTime, Me.mnu_SetStopInterpolationTime, Me.mnu_ToolsRescore, Me.ToolStripMenuItem22, Me.mnu_AutoSetColumnWidths, Me.mnu_DeleteCustomColumnWidths, Me.mnu_ToolsShowMode, Me.mnu_ToolsShowOperator, Me.ToolStripMenuItem1, Me.mnu_ToolsSelectAll, Me.mnu_ToolsCopy, Me.ToolStripMenuItem2, Me.mnu_Help})
        Me.mnu_Tools.Name = "ContextMenuStrip1"
        Me.mnu_Tools.Size = New System.Drawing.Size(369, 562)
        '
        'mnu_EditComment
        '
        Me.mnu_EditComment.Name = "mnu_EditComment"
        Me.mnu_EditComment.Size = New System.Drawing.Size(368, 22)
        Me.mnu_EditComment.Text = "Edit Contact"
        '
        'mnu_EditDelete
        '
        Me.mnu_EditDelete.Name = "mnu_EditDelete"
        Me.mnu_EditDelete.Size = New System.Drawing.Size(368, 22)
        Me.mnu_EditDelete.Text = "Delete Contact"
        '
        'mnu_ToolsPlayContact
        '
        Me.mnu_ToolsPlayContact.Name = "mnu_ToolsPlayContact"
        Me.mnu_ToolsPlayContact.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsPlayContact.Text = "Play Contact"
        '
        'mnu_ToolsJumpToFrequency
        '
        Me.mnu_ToolsJumpToFrequency.Name = "mnu_ToolsJumpToFrequency"
        Me.mnu_ToolsJumpToFrequency.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsJumpToFrequency.Text = "Jump to this frequency"
        '
        'mnu_ShowQRZ
        '
        Me.mnu_ShowQRZ.Name = "mnu_ShowQRZ"
        Me.mnu_ShowQRZ.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ShowQRZ.Text = "www.qrz.com"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(365, 6)
        '
        'mnu_ChangeTime
        '
        Me.mnu_ChangeTime.Name = "mnu_ChangeTime"
        Me.mnu_ChangeTime.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ChangeTime.Text = "Change Timestamps of the entire log by a fixed amount"
        '
        'mnu_ToolsChangeOperator
        '
        Me.mnu_ToolsChangeOperator.Name = "mnu_ToolsChangeOperator"
        Me.mnu_ToolsChangeOperator.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsChangeOperator.Text = "Change Operator "
        '
        'mnu_ToolsChangeMode
        '
        Me.mnu_ToolsChangeMode.Name = "mnu_ToolsChangeMode"
        Me.mnu_ToolsChangeMode.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsChangeMode.Text = "Change Mode"
        '
        'mnu_AddComment
        '
        Me.mnu_AddComment.Name = "mnu_AddComment"
        Me.mnu_AddComment.Size = New System.Drawing.Size(368, 22)
        Me.mnu_AddComment.Text = "Add/Change Note"
        '
        'mnu_ToolsChangeFrequency
        '
        Me.mnu_ToolsChangeFrequency.Name = "mnu_ToolsChangeFrequency"
        Me.mnu_ToolsChangeFrequency.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsChangeFrequency.Text = "Change Rx and Tx Frequency"
        '
        'mnu_ToolsChangeStationName
        '
        Me.mnu_ToolsChangeStationName.Name = "mnu_ToolsChangeStationName"
        Me.mnu_ToolsChangeStationName.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsChangeStationName.Text = "Change Station Name"
        '
        'mnu_ToolsChangeIsClaimed
        '
        Me.mnu_ToolsChangeIsClaimed.Name = "mnu_ToolsChangeIsClaimed"
        Me.mnu_ToolsChangeIsClaimed.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsChangeIsClaimed.Text = "Change X-QSO Status"
        '
        'ShowRatesToThisQSO
        '
        Me.ShowRatesToThisQSO.Name = "ShowRatesToThisQSO"
        Me.ShowRatesToThisQSO.Size = New System.Drawing.Size(368, 22)
        Me.ShowRatesToThisQSO.Text = "Show rates to this QSO in Info Window"
        '
        'DeleteCustomColumnWidthsToolStripMenuItem
        '
        Me.DeleteCustomColumnWidthsToolStripMenuItem.Name = "DeleteCustomColumnWidthsToolStripMenuItem"
        Me.DeleteCustomColumnWidthsToolStripMenuItem.Size = New System.Drawing.Size(365, 6)
        '
        'mnu_SetStartInterpolationTime
        '
        Me.mnu_SetStartInterpolationTime.Name = "mnu_SetStartInterpolationTime"
        Me.mnu_SetStartInterpolationTime.Size = New System.Drawing.Size(368, 22)
        Me.mnu_SetStartInterpolationTime.Text = "Set Start Interpolation Time && Row"
        '
        'mnu_SetStopInterpolationTime
        '
        Me.mnu_SetStopInterpolationTime.Name = "mnu_SetStopInterpolationTime"
        Me.mnu_SetStopInterpolationTime.Size = New System.Drawing.Size(368, 22)
        Me.mnu_SetStopInterpolationTime.Text = "Set Stop Interpolation Time && row"
        '
        'mnu_ToolsRescore
        '
        Me.mnu_ToolsRescore.Name = "mnu_ToolsRescore"
        Me.mnu_ToolsRescore.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsRescore.Text = "Rescore from this point on "
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(365, 6)
        '
        'mnu_AutoSetColumnWidths
        '
        Me.mnu_AutoSetColumnWidths.Name = "mnu_AutoSetColumnWidths"
        Me.mnu_AutoSetColumnWidths.Size = New System.Drawing.Size(368, 22)
        Me.mnu_AutoSetColumnWidths.Text = "Auto-Set Column Widths"
        '
        'mnu_DeleteCustomColumnWidths
        '
        Me.mnu_DeleteCustomColumnWidths.Name = "mnu_DeleteCustomColumnWidths"
        Me.mnu_DeleteCustomColumnWidths.Size = New System.Drawing.Size(368, 22)
        Me.mnu_DeleteCustomColumnWidths.Text = "Delete custom column widths"
        '
        'mnu_ToolsShowMode
        '
        Me.mnu_ToolsShowMode.Name = "mnu_ToolsShowMode"
        Me.mnu_ToolsShowMode.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsShowMode.Text = "Show Mode"
        '
        'mnu_ToolsShowOperator
        '
        Me.mnu_ToolsShowOperator.Name = "mnu_ToolsShowOperator"
        Me.mnu_ToolsShowOperator.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsShowOperator.Text = "Show Operator"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(365, 6)
        '
        'mnu_ToolsSelectAll
        '
        Me.mnu_ToolsSelectAll.Name = "mnu_ToolsSelectAll"
        Me.mnu_ToolsSelectAll.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsSelectAll.Text = "Select All"
        '
        'mnu_ToolsCopy
        '
        Me.mnu_ToolsCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ToolsCopyGenericString, Me.mnu_ToolsCopyADIFString})
        Me.mnu_ToolsCopy.Name = "mnu_ToolsCopy"
        Me.mnu_ToolsCopy.Size = New System.Drawing.Size(368, 22)
        Me.mnu_ToolsCopy.Text = "Copy"
        '
        'mnu_ToolsCopyGenericString
        '
        Me.mnu_ToolsCopyGenericString.Name = "mnu_ToolsCopyGenericString"
        Me.mnu_ToolsCopyGenericString.Size = New System.Drawing.Size(207, 22)
        Me.mnu_ToolsCopyGenericString.Text = "Copy Generic Print String"
        '
        'mnu_ToolsCopyADIFString
        '
        Me.mnu_ToolsCopyADIFString.Name = "mnu_ToolsCopyADIFString"
        Me.mnu_ToolsCopyADIFString.Size = New System.Drawing.Size(207, 22)
        Me.mnu_ToolsCopyADIFString.Text = "Copy ADIF String"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(365, 6)
        '
        'mnu_Help
        '
        Me.mnu_Help.Name = "mnu_Help"
        Me.mnu_Help.Size = New System.Drawing.Size(368, 22)
        Me.mnu_Help.Text = "Help"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.ContextMenuStrip = Me.mnu_Tools
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.FontSizer)
        Me.SplitContainer1.Panel1.Controls.Add(Me.grd_log)
        Me.SplitContainer1.Panel1MinSize = 5
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ResubmitLog)
        Me.SplitContainer1.Panel2.Controls.Add(Me.grd_dupes)
        Me.SplitContainer1.Panel2MinSize = 5
        Me.SplitContainer1.Size = New System.Drawing.Size(644, 206)
        Me.SplitContainer1.SplitterDistance = 109
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 7
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.BackColor = System.Drawing.SystemColors.Window
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FontSizer.Location = New System.Drawing.Point(625, 0)
        Me.FontSizer.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer.TabIndex = 5
        '
        'grd_log
        '
        Me.grd_log.AllColumns.Add(Me.OlvColumn1)
        Me.grd_log.AllColumns.Add(Me.OlvColumn2)
        Me.grd_log.AllColumns.Add(Me.OlvColumn3)
        Me.grd_log.AllColumns.Add(Me.OlvColumn4)
        Me.grd_log.AllColumns.Add(Me.OlvColumn5)
        Me.grd_log.AllColumns.Add(Me.OlvColumn6)
        Me.grd_log.AllColumns.Add(Me.OlvColumn7)
        Me.grd_log.AllColumns.Add(Me.OlvColumn8)
        Me.grd_log.AllColumns.Add(Me.OlvColumn9)
        Me.grd_log.AllColumns.Add(Me.OlvColumn10)
        Me.grd_log.AllColumns.Add(Me.OlvColumn11)
        Me.grd_log.AllColumns.Add(Me.OlvColumn12)
        Me.grd_log.AllColumns.Add(Me.OlvColumn13)
        Me.grd_log.AllColumns.Add(Me.OlvColumn14)
        Me.grd_log.AllColumns.Add(Me.OlvColumn15)
        Me.grd_log.AllColumns.Add(Me.OlvColumn16)
        Me.grd_log.AllColumns.Add(Me.OlvColumn17)
        Me.grd_log.AllColumns.Add(Me.OlvColumn18)
        Me.grd_log.AllColumns.Add(Me.OlvColumn19)
        Me.grd_log.AllColumns.Add(Me.OlvColumn20)
        Me.grd_log.AllColumns.Add(Me.OlvColumn21)
        Me.grd_log.AllColumns.Add(Me.OlvColumn22)
        Me.grd_log.AllColumns.Add(Me.OlvColumn23)
        Me.grd_log.AllColumns.Add(Me.OlvColumn24)
        Me.grd_log.AllColumns.Add(Me.OlvColumn25)
        Me.grd_log.AllColumns.Add(Me.OlvColumn26)
        Me.grd_log.AllColumns.Add(Me.OlvColumn27)
        Me.grd_log.AllColumns.Add(Me.OlvColumn28)
        Me.grd_log.AllColumns.Add(Me.OlvColumn29)
        Me.grd_log.AllColumns.Add(Me.OlvColumn30)
        Me.grd_log.AllowColumnReorder = True
        Me.grd_log.AlternateRowBackColor = System.Drawing.Color.Cyan
        Me.grd_log.BackColor = System.Drawing.SystemColors.Window
        Me.grd_log.CausesValidation = False
        Me.grd_log.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.DoubleClick
        Me.grd_log.CellEditTabChangesRows = True
        Me.grd_log.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.OlvColumn1, Me.OlvColumn2, Me.OlvColumn3, Me.OlvColumn4, Me.OlvColumn5, Me.OlvColumn6, Me.OlvColumn7, Me.OlvColumn8, Me.OlvColumn9, Me.OlvColumn10, Me.OlvColumn11, Me.OlvColumn12, Me.OlvColumn13, Me.OlvColumn14, Me.OlvColumn15, Me.OlvColumn16, Me.OlvColumn17, Me.OlvColumn18, Me.OlvColumn19, Me.OlvColumn20, Me.OlvColumn21, Me.OlvColumn22, Me.OlvColumn23, Me.OlvColumn24, Me.OlvColumn25, Me.OlvColumn26, Me.OlvColumn27, Me.OlvColumn28, Me.OlvColumn29, Me.OlvColumn30})
        Me.grd_log.ContextMenuStrip = Me.mnu_Tools
        Me.grd_log.Cursor = System.Windows.Forms.Cursors.Default
        Me.grd_log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grd_log.FullRowSelect = True
        Me.grd_log.HeaderUsesThemes = False
        Me.grd_log.HideSelection = False
        Me.grd_log.HighlightBackgroundColor = System.Drawing.Color.White
        Me.grd_log.Location = New System.Drawing.Point(0, 0)
        Me.grd_log.Name = "grd_log"
        Me.grd_log.SelectColumnsOnRightClick = False
        Me.grd_log.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.grd_log.ShowGroups = False
        Me.grd_log.ShowImagesOnSubItems = True
        Me.grd_log.Size = New System.Drawing.Size(644, 109)
        Me.grd_log.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.grd_log.TabIndex = 0
        Me.grd_log.UnfocusedHighlightBackgroundColor = System.Drawing.Color.White
        Me.grd_log.UnfocusedHighlightForegroundColor = System.Drawing.Color.Black
        Me.grd_log.UseCellFormatEvents = True
        Me.grd_log.UseCompatibleStateImageBehavior = False
        Me.grd_log.UseHotItem = True
        Me.grd_log.UseTranslucentHotItem = True
        Me.grd_log.UseTranslucentSelection = True
        Me.grd_log.View = System.Windows.Forms.View.Details
        Me.grd_log.VirtualMode = True
        Me.grd_log.Visible = False
        '
        'OlvColumn1
        '
        Me.OlvColumn1.CellPadding = Nothing
        Me.OlvColumn1.Text = "Time"
        '
        'OlvColumn2
        '
        Me.OlvColumn2.CellPadding = Nothing
        '
        'OlvColumn3
        '
        Me.OlvColumn3.CellPadding = Nothing
        '
        'OlvColumn4
        '
        Me.OlvColumn4.CellPadding = Nothing
        '
        'OlvColumn5
        '
        Me.OlvColumn5.CellPadding = Nothing
        '
        'OlvColumn6
        '
        Me.OlvColumn6.CellPadding = Nothing
        '
        'OlvColumn7
        '
        Me.OlvColumn7.CellPadding = Nothing
        '
        'OlvColumn8
        '
        Me.OlvColumn8.CellPadding = Nothing
        '
        'OlvColumn9
        '
        Me.OlvColumn9.CellPadding = Nothing
        '
        'OlvColumn10
        '
        Me.OlvColumn10.CellPadding = Nothing
        '
        'OlvColumn11
        '
        Me.OlvColumn11.CellPadding = Nothing
        '
        'OlvColumn12
        '
        Me.OlvColumn12.CellPadding = Nothing
        '
        'OlvColumn13
        '
        Me.OlvColumn13.CellPadding = Nothing
        '
        'OlvColumn14
        '
        Me.OlvColumn14.CellPadding = Nothing
        '
        'OlvColumn15
        '
        Me.OlvColumn15.CellPadding = Nothing
        '
        'OlvColumn16
        '
        Me.OlvColumn16.CellPadding = Nothing
        '
        'OlvColumn17
        '
        Me.OlvColumn17.CellPadding = Nothing
        '
        'OlvColumn18
        '
        Me.OlvColumn18.CellPadding = Nothing
        '
        'OlvColumn19
        '
        Me.OlvColumn19.CellPadding = Nothing
        '
        'OlvColumn20
        '
        Me.OlvColumn20.CellPadding = Nothing
        '
        'OlvColumn21
        '
        Me.OlvColumn21.CellPadding = Nothing
        '
        'OlvColumn22
        '
        Me.OlvColumn22.CellPadding = Nothing
        '
        'OlvColumn23
        '
        Me.OlvColumn23.CellPadding = Nothing
        '
        'OlvColumn24
        '
        Me.OlvColumn24.CellPadding = Nothing
        '
        'OlvColumn25
        '
        Me.OlvColumn25.CellPadding = Nothing
        '
        'OlvColumn26
        '
        Me.OlvColumn26.CellPadding = Nothing
        '
        'OlvColumn27
        '
        Me.OlvColumn27.CellPadding = Nothing
        '
        'OlvColumn28
        '
        Me.OlvColumn28.CellPadding = Nothing
        '
        'OlvColumn29
        '
        Me.OlvColumn29.CellPadding = Nothing
        '
        'OlvColumn30
        '
        Me.OlvColumn30.CellPadding = Nothing
        '
        'ResubmitLog
        '
        Me.ResubmitLog.AutoSize = True
        Me.ResubmitLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ResubmitLog.Location = New System.Drawing.Point(569, 72)
        Me.ResubmitLog.Name = "ResubmitLog"
        Me.ResubmitLog.Size = New System.Drawing.Size(74, 15)
        Me.ResubmitLog.TabIndex = 10
        Me.ResubmitLog.Text = "Resubmit Log"
        '
        'grd_dupes
        '
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn31)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn32)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn33)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn34)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn35)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn36)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn37)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn38)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn39)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn40)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn41)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn42)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn43)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn44)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn45)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn46)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn47)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn48)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn49)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn50)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn51)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn52)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn53)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn54)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn55)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn56)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn57)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn58)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn59)
        Me.grd_dupes.AllColumns.Add(Me.OlvColumn60)
        Me.grd_dupes.AllowColumnReorder = True
        Me.grd_dupes.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.DoubleClick
        Me.grd_dupes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.OlvColumn31, Me.OlvColumn32, Me.OlvColumn33, Me.OlvColumn34, Me.OlvColumn35, Me.OlvColumn36, Me.OlvColumn37, Me.OlvColumn38, Me.OlvColumn39, Me.OlvColumn40, Me.OlvColumn41, Me.OlvColumn42, Me.OlvColumn43, Me.OlvColumn44, Me.OlvColumn45, Me.OlvColumn46, Me.OlvColumn47, Me.OlvColumn48, Me.OlvColumn49, Me.OlvColumn50, Me.OlvColumn51, Me.OlvColumn52, Me.OlvColumn53, Me.OlvColumn54, Me.OlvColumn55, Me.OlvColumn56, Me.OlvColumn57, Me.OlvColumn58, Me.OlvColumn59, Me.OlvColumn60})
        Me.grd_dupes.ContextMenuStrip = Me.mnu_Tools
        Me.grd_dupes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grd_dupes.FullRowSelect = True
        Me.grd_dupes.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.grd_dupes.HeaderUsesThemes = False
        Me.grd_dupes.HideSelection = False
        Me.grd_dupes.Location = New System.Drawing.Point(0, 0)
        Me.grd_dupes.Name = "grd_dupes"
        Me.grd_dupes.SelectColumnsOnRightClick = False
        Me.grd_dupes.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.grd_dupes.ShowGroups = False
        Me.grd_dupes.ShowImagesOnSubItems = True
        Me.grd_dupes.Size = New System.Drawing.Size(644, 95)
        Me.grd_dupes.TabIndex = 0
        Me.grd_dupes.UseCellFormatEvents = True
        Me.grd_dupes.UseCompatibleStateImageBehavior = False
        Me.grd_dupes.UseHotItem = True
        Me.grd_dupes.UseTranslucentHotItem = True
        Me.grd_dupes.UseTranslucentSelection = True
        Me.grd_dupes.View = System.Windows.Forms.View.Details
        Me.grd_dupes.VirtualMode = True
        '
        'OlvColumn31
        '
        Me.OlvColumn31.CellPadding = Nothing
        '
        'OlvColumn32
        '
        Me.OlvColumn32.CellPadding = Nothing
        '
        'OlvColumn33
        '
        Me.OlvColumn33.CellPadding = Nothing
        '
        'OlvColumn34
        '
        Me.OlvColumn34.CellPadding = Nothing
        '
        'OlvColumn35
        '
        Me.OlvColumn35.CellPadding = Nothing
        '
        'OlvColumn36
        '
        Me.OlvColumn36.CellPadding = Nothing
        '
        'OlvColumn37
        '
        Me.OlvColumn37.CellPadding = Nothing
        '
        'OlvColumn38
        '
        Me.OlvColumn38.CellPadding = Nothing
        '
        'OlvColumn39
        '
        Me.OlvColumn39.CellPadding = Nothing
        '
        'OlvColumn40
        '
        Me.OlvColumn40.CellPadding = Nothing
        '
        'OlvColumn41
        '
        Me.OlvColumn41.CellPadding = Nothing
        '
        'OlvColumn42
        '
        Me.OlvColumn42.CellPadding = Nothing
        '
        'OlvColumn43
        '
        Me.OlvColumn43.CellPadding = Nothing
        '
        'OlvColumn44
        '
        Me.OlvColumn44.CellPadding = Nothing
        '
        'OlvColumn45
        '
        Me.OlvColumn45.CellPadding = Nothing
        '
        'OlvColumn46
        '
        Me.OlvColumn46.CellPadding = Nothing
        '
        'OlvColumn47
        '
        Me.OlvColumn47.CellPadding = Nothing
        '
        'OlvColumn48
        '
        Me.OlvColumn48.CellPadding = Nothing
        '
        'OlvColumn49
        '
        Me.OlvColumn49.CellPadding = Nothing
        '
        'OlvColumn50
        '
        Me.OlvColumn50.CellPadding = Nothing
        '
        'OlvColumn51
        '
        Me.OlvColumn51.CellPadding = Nothing
        '
        'OlvColumn52
        '
        Me.OlvColumn52.CellPadding = Nothing
        '
        'OlvColumn53
        '
        Me.OlvColumn53.CellPadding = Nothing
        '
        'OlvColumn54
        '
        Me.OlvColumn54.CellPadding = Nothing
        '
        'OlvColumn55
        '
        Me.OlvColumn55.CellPadding = Nothing
        '
        'OlvColumn56
        '
        Me.OlvColumn56.CellPadding = Nothing
        '
        'OlvColumn57
        '
        Me.OlvColumn57.CellPadding = Nothing
        '
        'OlvColumn58
        '
        Me.OlvColumn58.CellPadding = Nothing
        '
        'OlvColumn59
        '
        Me.OlvColumn59.CellPadding = Nothing
        '
        'OlvColumn60
        '
        Me.OlvColumn60.CellPadding = Nothing
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.Location = New System.Drawing.Point(303, 97)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'SetFocusMainTimer
        '
        Me.SetFocusMainTimer.Interval = 500
        '
        'Log
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.DodgerBlue
        Me.ClientSize = New System.Drawing.Size(644, 206)
        Me.ContextMenuStrip = Me.mnu_Tools
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.DoubleBuffered = True
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(395, 85)
        Me.Name = "Log"
        Me.ShowInTaskbar = False
        Me.Text = "Log"
        Me.ToolTip1.SetToolTip(Me, "Right-Click for options")
        Me.mnu_Tools.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grd_log, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grd_dupes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
