Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits CYRETECBaseForm

    Friend WithEvents mnuSetLogType As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
