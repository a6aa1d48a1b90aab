Namespace AlleRel.Net
    Partial Class EntryWindow
        Inherits CYRETECBaseForm

        Friend WithEvents mnu_Import_CallHistory As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents LayoutMenuStrip As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents LayoutOptionFkeyPanel As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents LayoutOptionButtonPanel As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents LayoutOptionBearingInfo As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents LayoutOptionUserInfo As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents CalFrame As GroupBoxEx
        Friend WithEvents LayoutOptionBandPanel As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ChangeBandPanelBands As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnu_NetworkStatus As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents _mnu_FileConvertDatabase As System.Windows.Forms.ToolStripMenuItem
    End Class
End Namespace
