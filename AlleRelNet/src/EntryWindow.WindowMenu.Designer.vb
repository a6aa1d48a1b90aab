Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits CYRETECBaseForm

    Public WithEvents mnu_HelpShowErrorLog As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_HelpFeature As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_HelpDash2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents UserInfo As Label
    Public WithEvents LogCommonDialogPrint As PrintDialog
    Public WithEvents LogCommonDialogColor As ColorDialog
    Public WithEvents LogCommonDialogFont As FontDialog
    Public WithEvents LogCommonDialogSave As SaveFileDialog
    Public WithEvents LogCommonDialogOpen As OpenFileDialog
    Public WithEvents mnu_WindowBandmap As ToolStripMenuItem
    Public WithEvents mnu_HelpHomePage As ToolStripMenuItem
    Public WithEvents mnu_WindowCheck As ToolStripMenuItem
    Public WithEvents mnu_WindowAvailableMultsAndQs As ToolStripMenuItem
    Public WithEvents mnu_WindowCWKey As ToolStripMenuItem
    Public WithEvents mnu_WindowGrayLine As ToolStripMenuItem
    Public WithEvents mnu_WindowDigitalInterface1 As ToolStripMenuItem
    Public WithEvents mnu_Window As ToolStripMenuItem
    Public WithEvents mnu_WindowEntryWindow As ToolStripMenuItem
    Public WithEvents mnu_WindowInfo As ToolStripMenuItem
    Public WithEvents mnu_WindowLog As ToolStripMenuItem

    Public WithEvents mnu_WindowTelnet As ToolStripMenuItem

    Public WithEvents mnu_ViewScoreSummary As ToolStripMenuItem
    Public WithEvents mnu_VisibleDupesheet As ToolStripMenuItem

End Class
End Namespace
