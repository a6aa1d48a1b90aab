Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits AlleRel.Net.CYRETECBaseForm

#Region "My Events"

    Public WithEvents RotorInterface As System.Windows.Forms.TextBox
    Public WithEvents mnu_HelpAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_HelpDash3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnu_HelpDownloadManual As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_Help3830 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_HelpYahoo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_DownloadLatestVersion As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_HelpBug As System.Windows.Forms.ToolStripMenuItem

#End Region

End Class
End Namespace
