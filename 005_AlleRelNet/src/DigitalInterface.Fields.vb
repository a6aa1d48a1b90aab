Namespace AlleRel.Net
' The controls that DigitalInterface's InitializeComponent makes but no other piece declares.
Partial Class DigitalInterface

    Private components As System.ComponentModel.IContainer
    Friend WithEvents mnuWinkeyUOS As ToolStripMenuItem
    Friend WithEvents mnuWinkeyAutoCRLF As ToolStripMenuItem
    Friend WithEvents mnuSendCommandToInterface As ToolStripMenuItem

End Class
End Namespace
