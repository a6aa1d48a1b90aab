Namespace AlleRel.Net
Partial Class NetworkStatus
    Inherits SingletonWinform

    Friend WithEvents ToolTip1 As BrightIdeasSoftware.ToolTipControl
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowConnectionLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CallForHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TargetForCallStackingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PassCurrentLastQSOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseConnectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenConnectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreventAutomaticReconnectAttemptsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSizer As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents SetStationAsMasterForTelnetTimeSyncToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TalkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AutoSetColumnWidths As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NetworkTabs As System.Windows.Forms.TabControl
    Friend WithEvents StationsTab As System.Windows.Forms.TabPage
    Friend WithEvents StationsOLV As BrightIdeasSoftware.ObjectListView
    Friend WithEvents ComputerName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents IPAddress As BrightIdeasSoftware.OLVColumn
    Friend WithEvents PassFreq As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Running As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Last10 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Last100 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Freq As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Message As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Send As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Read As BrightIdeasSoftware.OLVColumn
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ResynchronizeTab As System.Windows.Forms.TabPage
    Friend WithEvents ResyncStatusOLV As BrightIdeasSoftware.ObjectListView
    Friend WithEvents OlvColumn1 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn2 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents CRCOk As BrightIdeasSoftware.OLVColumn
    Friend WithEvents IsResyncInProgress As BrightIdeasSoftware.OLVColumn
    Friend WithEvents ResyncStatus As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Checked As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OK As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Fixed As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Failed As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OptionsTab As System.Windows.Forms.TabPage
    Friend WithEvents PartnerLoggingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WipePartnerCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BlockTxBandModeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BlockTXCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
