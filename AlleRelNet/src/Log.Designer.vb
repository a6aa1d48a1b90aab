Namespace AlleRel.Net
Partial Class Log
    Inherits SingletonWinform

    Friend WithEvents mnu_Tools As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_EditComment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_EditDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsPlayContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsJumpToFrequency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsShowMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ToolsSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsCopyGenericString As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsCopyADIFString As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ShowQRZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ChangeTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsChangeOperator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsChangeMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsChangeFrequency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsChangeStationName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteCustomColumnWidthsToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_SetStartInterpolationTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SetStopInterpolationTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ToolsRescore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_DeleteCustomColumnWidths As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grd_log As BrightIdeasSoftware.FastObjectListView
    Friend WithEvents grd_dupes As BrightIdeasSoftware.FastObjectListView
    Friend WithEvents OlvColumn1 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn2 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn3 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn4 As BrightIdeasSoftware.OLVColumn
End Class
End Namespace
