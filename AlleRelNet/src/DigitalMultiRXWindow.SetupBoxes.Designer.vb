Namespace AlleRel.Net
Partial Class DigitalMultiRXWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents ChannelpauseStrip As System.Windows.Forms.Label
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClrTNCWnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnutuningind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuecho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnutones As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnurfgain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnufilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTNCSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTNCReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTNCSendInitString As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MSComm1 As System.IO.Ports.SerialPort
    Private WithEvents TNCCmdWndClr As System.Windows.Forms.Button
    Private WithEvents TNCCmdWnd As System.Windows.Forms.TextBox
    Private WithEvents RXWindowSettings As System.Windows.Forms.GroupBox
    Private WithEvents Frame15 As System.Windows.Forms.GroupBox
    Private WithEvents TNCStopBits As System.Windows.Forms.ComboBox
    Private WithEvents Label26 As System.Windows.Forms.Label
    Private WithEvents TNCBaudRate As System.Windows.Forms.ComboBox
    Private WithEvents Label28 As System.Windows.Forms.Label
    Private WithEvents TNCDataBits As System.Windows.Forms.ComboBox
    Private WithEvents Label25 As System.Windows.Forms.Label
    Private WithEvents TNCComPort As System.Windows.Forms.ComboBox
    Private WithEvents Label30 As System.Windows.Forms.Label
    Private WithEvents MMTTYPathFrame As System.Windows.Forms.GroupBox
    Private WithEvents GroupBoxWindowSize As System.Windows.Forms.GroupBox
    Private WithEvents MMTTYSmall As System.Windows.Forms.CheckBox
    Private WithEvents MMTTYMedium2 As System.Windows.Forms.CheckBox
    Friend WithEvents MMTTYMedium1 As System.Windows.Forms.CheckBox
    Private WithEvents MMTTYNormal As System.Windows.Forms.CheckBox
    Private WithEvents cmdMMTTYPath As System.Windows.Forms.Button
    Private WithEvents txtMMTTYPath As System.Windows.Forms.TextBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents MMTTYOnTop As System.Windows.Forms.CheckBox
    Private WithEvents GroupBoxWindowType As System.Windows.Forms.GroupBox
    Private WithEvents SetWindowType As System.Windows.Forms.ComboBox
    Private WithEvents cmdSave1 As System.Windows.Forms.Button
    Private WithEvents cmdSave0 As System.Windows.Forms.Button
    Private WithEvents cmdSetupDxp38 As System.Windows.Forms.Button
    Private WithEvents TNCInitString As System.Windows.Forms.TextBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents TNCDTRControl As System.Windows.Forms.ComboBox
    Private WithEvents lblDTR As System.Windows.Forms.Label
    Private WithEvents TNCRTSControl As System.Windows.Forms.ComboBox
    Private WithEvents lblRTS As System.Windows.Forms.Label
    Private WithEvents TNCFlowCtrl As System.Windows.Forms.ComboBox
    Private WithEvents Label38 As System.Windows.Forms.Label
    Private WithEvents TNCParity As System.Windows.Forms.ComboBox
    Private WithEvents Label27 As System.Windows.Forms.Label
    Private WithEvents XMMR As AxXMMTLib.AxXMMR
    Private WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Private WithEvents ToolTip As System.Windows.Forms.ToolTip
    Private WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripLetFigs As System.Windows.Forms.ToolStripStatusLabel
End Class
End Namespace
