Namespace AlleRel.Net
' The controls that DigitalInterface's InitializeComponent makes but no other file declares.
Partial Class DigitalInterface

    Private components As System.ComponentModel.IContainer
    Friend WithEvents mnuWinkeyUOS As ToolStripMenuItem
    Friend WithEvents mnuWinkeyAutoCRLF As ToolStripMenuItem
    Friend WithEvents mnuSendCommandToInterface As ToolStripMenuItem
    ' The Win32 window-style index; InitializeComponent places rtfRX1 at this value.
    Private Const GWL_Style As Integer = -16

End Class
End Namespace
