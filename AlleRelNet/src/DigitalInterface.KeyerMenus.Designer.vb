Namespace AlleRel.Net
Partial Class DigitalInterface
    Inherits System.Windows.Forms.Form

    Public WithEvents rtfRX6 As System.Windows.Forms.RichTextBox
    Friend WithEvents FontSizer As System.Windows.Forms.NumericUpDown
    Friend WithEvents mnuChangeCWGetPath As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Public WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents mnuNetOnOffwithRun As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Macro26 As System.Windows.Forms.Button
    Friend WithEvents Macro25 As System.Windows.Forms.Button
    Friend WithEvents Macro24 As System.Windows.Forms.Button
    Public WithEvents Tuningind As System.Windows.Forms.PictureBox
    Public WithEvents FraContainer As System.Windows.Forms.Panel
    Public WithEvents RXWindowHolder As System.Windows.Forms.Panel
    Public WithEvents PanelSplitter As System.Windows.Forms.SplitContainer
    Public WithEvents mnuTNCTuningInd0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCTuningInd1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCEchoControl0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCEchoControl1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCTonesControl0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCTonesControl1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCRFGain0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCRFGain1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCRFGain2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCSetFilterWidth0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCSetFilterWidth1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTNCSetFilterWidth2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XMMRStatus As System.Windows.Forms.Timer
    Friend WithEvents TinyFSKSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaudRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaudRate0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaudRate1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaudRate2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FSKPolarity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FSKPolarityHigh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FSKPolarityLow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearCommandWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConfigMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents SO2VTxDot As System.Windows.Forms.Label
    Friend WithEvents BaudRate3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FSKPolarityNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FSKPolarityReversed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWinkeyDiddle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWinkeyDiddleOn As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
