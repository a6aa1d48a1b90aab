Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits AlleRel.Net.CYRETECBaseForm

    Friend WithEvents mnu_Rotors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpectrumWindowDisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimeBox As System.Windows.Forms.Label
    Friend WithEvents ShowGMTTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_OpenWSJTBandList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EntryWindowRadioInfo As Label
    Public WithEvents AntBox As Label
    Friend WithEvents DisplaySentCWToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SkedsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_CopyAllContestsToAnotherDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
End Namespace
