' Builds a Windows Forms receive window. The constructor gives every flag, path and mode string a
' known starting value, allocates the per-channel control arrays and a lookup table, and only then
' calls InitializeComponent to create the controls. The WithEvents fields let handlers bind to the
' tuning indicator, the TNC menu items and the CWGet serial-setting controls.
Imports System.Data.SQLite
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports System.Xml.Serialization
Imports AlleRel.Net.CTESTWINLib.ReadOnlyVariables
Imports AlleRel.Net.CTESTWINLib.ReadWriteVariables
Imports AlleRel.Net.TenTec.Windows.iMRBLib
Imports AlleRel.Net.WriteConsoleLib
Namespace AlleRel.Net
Partial Public Class DigitalMultiRXWindow
    Inherits System.Windows.Forms.Form

    Public WithEvents mnuClearRXWnd As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmdSave3 As System.Windows.Forms.Button
    Private WithEvents cmdSave2 As System.Windows.Forms.Button

    ''' <summary>
    ''' Defaults are set before InitializeComponent, so any handler fired while the controls are
    ''' being built sees these values.
    ''' </summary>
    Public Sub New()
        FormLoadoccured = False
        CallSignSpace = False
        tunind = False
        RtClicked = False
        GiveMMTTYHelp = False
        MMTTYConnected = False
        IsRetryingMMTTY = False
        OnTop = False
        ' A VB array bound is the upper index, so (24) gives 25 slots, 0 to 24, each an empty
        ' Color until it is filled.
        Color = New System.Drawing.Color(24) {}
        DXPLoaded = False
        Unloaded = False
        ' The rich text boxes and pause labels start as Nothing, so each slot must be assigned
        ' before it is used.
        rtfRX = New System.Windows.Forms.RichTextBox(24) {}
        ChannelPause = New System.Windows.Forms.Label(24) {}
        ' Only five XMMR slots, 0 to 4, against 25 per-channel boxes.
        RxWinXMMR = New AxXMMTLib.AxXMMR(4) {}
        rtbindex = 0
        InsertionPoint = 0
        OldTerminator = False
        ReverseOn = False
        CWInterfacetype = ""
        CWGetisLoaded1 = False
        CWGetisLoaded2 = False
        CancelCWInterface = False
        ReaderMode = False
        Fldigipath = ""
        MRP40Path = ""
        CWGetCommandPrompts = ""
        FldigiLoaded = False
        FldigiRev = False
        FldigiAFC = False
        FldigiWaterFallMode = ""
        FldigiAlignCWMode = ""
        OldRadioFreq = ""
        tcp = Nothing
        GRITTYLoaded = False
        GRITTYPath = ""
        SetupLoaded = False
        ' Keys compare ordinally and ignore case, so "Mode" and "MODE" are the same entry, and
        ' calling Add with both throws.
        dict = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        InitializeComponent()
    End Sub

#Region "Public class global variables"

    Public WithEvents Tuningind As PictureBox
    Public WithEvents mnuTNCTuningInd0 As ToolStripMenuItem
    Public WithEvents mnuTNCTuningInd1 As ToolStripMenuItem
    Public WithEvents mnuTNCEchoControl0 As ToolStripMenuItem
    Public WithEvents mnuTNCEchoControl1 As ToolStripMenuItem
    Public WithEvents mnuTNCTonesControl0 As ToolStripMenuItem
    Public WithEvents mnuTNCTonesControl1 As ToolStripMenuItem
    Public WithEvents mnuTNCRFGain0 As ToolStripMenuItem
    Public WithEvents mnuTNCRFGain1 As ToolStripMenuItem
    Public WithEvents mnuTNCRFGain2 As ToolStripMenuItem
    Public WithEvents mnuTNCSetFilterWidth0 As ToolStripMenuItem
    Public WithEvents mnuTNCSetFilterWidth1 As ToolStripMenuItem
    Public WithEvents mnuTNCSetFilterWidth2 As ToolStripMenuItem

#End Region


#Region "Class global variables used to configure CWGet"
    ''' <summary>
    ''' These controls gather the CWGet TNC init string, DTR, RTS, flow control and parity.
    ''' </summary>
    Private WithEvents GroupBox1 As GroupBox
    Private WithEvents CWTNCInitString As TextBox
    Private WithEvents Label8 As Label
    Private WithEvents CWTNCDTRControl As ComboBox
    Private WithEvents Label9 As Label
    Private WithEvents CWTNCRTSControl As ComboBox
    Private WithEvents Label10 As Label
    Private WithEvents CWTNCFlowCtrl As ComboBox
    Private WithEvents Label11 As Label
    Private WithEvents CWTNCParity As ComboBox
    Private WithEvents Label12 As Label
#End Region


End Class
End Namespace
