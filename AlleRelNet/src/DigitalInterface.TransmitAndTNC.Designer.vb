Namespace AlleRel.Net
Partial Class DigitalInterface
    Inherits Form

    Public WithEvents Channelpause0 As Label
    Public WithEvents cmdTX As Button
    Public WithEvents cmdAbort As Button
    Public WithEvents rtfTX As RichTextBox
    Friend WithEvents mnuTNC As ToolStripMenuItem
    Friend WithEvents mnuTNCTX As ToolStripMenuItem
    Friend WithEvents mnuTNCRX As ToolStripMenuItem
    Friend WithEvents mnuTNCAbort As ToolStripMenuItem
    Friend WithEvents mnutuningind As ToolStripMenuItem
    Friend WithEvents mnuecho As ToolStripMenuItem
    Friend WithEvents mnutones As ToolStripMenuItem
    Friend WithEvents mnurfgain As ToolStripMenuItem
    Friend WithEvents mnuTNCSetFilter As ToolStripMenuItem
    Friend WithEvents mnuTNCSetup As ToolStripMenuItem
    Friend WithEvents mnuTNCReset As ToolStripMenuItem
    Public WithEvents rtfRX3 As RichTextBox
    Public WithEvents rtfRX4 As RichTextBox
    Private WithEvents ToolTip As System.Windows.Forms.ToolTip
    Public WithEvents mnuTextOutput As ToolStripMenuItem
    Friend WithEvents AddRXWindowsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuEnableAttachedRXWins As ToolStripMenuItem
    Public WithEvents mnuOpenRXWindows As ToolStripMenuItem
    Public WithEvents mnuDigCallStackEnableFIFO As ToolStripMenuItem
    Public WithEvents mnuDigCallStackEnableLIFO As ToolStripMenuItem
    Public WithEvents mnuDigCallStackDisabled As ToolStripMenuItem
    Public WithEvents mnuDigCallStackEnableFIFOMults As ToolStripMenuItem
    Public WithEvents TXDot As Label
    Friend WithEvents MMTTYHamDefault As Button
    Public WithEvents mnuEnableRXWinCallPause As ToolStripMenuItem
    Public WithEvents SCQTimer As Timer
    Public WithEvents mnuAFCwithCQ As ToolStripMenuItem
    Public WithEvents XMMR As AxXMMTLib.AxXMMR
    Public WithEvents mnuBringToForeground As ToolStripMenuItem
    Friend WithEvents Timer3 As Timer
    Friend WithEvents mnumodedisplay4 As ToolStripMenuItem
    Friend WithEvents mnumodedisplay5 As ToolStripMenuItem
    Friend WithEvents mnumodedisplay6 As ToolStripMenuItem
End Class
End Namespace
