Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits AlleRel.Net.CYRETECBaseForm

    Public WithEvents mnu_FileImportStateAndProvince As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents DXLOGFrame As GroupBoxEx
    Public WithEvents GridSquareText As System.Windows.Forms.TextBox
    Public WithEvents RCVText As System.Windows.Forms.TextBox
    Public WithEvents SNTText As System.Windows.Forms.TextBox
    Public WithEvents RcvNrText As System.Windows.Forms.TextBox
    Public WithEvents SSExchange As System.Windows.Forms.TextBox
    Public WithEvents SectionText As System.Windows.Forms.TextBox
    Public WithEvents Exchange1Text As System.Windows.Forms.TextBox
    Public WithEvents SntNrText As System.Windows.Forms.TextBox
    Public WithEvents CQZoneText As System.Windows.Forms.TextBox
    Public WithEvents NameText As System.Windows.Forms.TextBox
    Public WithEvents PowerText As System.Windows.Forms.TextBox
    Public WithEvents CommentText As System.Windows.Forms.TextBox
    Public WithEvents MiscText As System.Windows.Forms.TextBox
    Public WithEvents mnu_FileImport As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
