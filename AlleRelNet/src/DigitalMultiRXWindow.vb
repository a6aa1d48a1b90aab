' Declares the controls and the state fields of a Windows Forms window that shows received text in
' rich text boxes and keeps settings for several outside decoders, serial ports, timers and a TCP
' client. Because the class is Partial, this part only holds fields and the native API
' declarations, and methods elsewhere in the class read and write them. Option Strict Off lets
' fields typed As Object, such as Hostform and dict, be called late-bound, so their member names
' are checked only at run time.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class DigitalMultiRXWindow
        Inherits System.Windows.Forms.Form

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' A Handles clause on a WithEvents field follows whatever object is assigned to it, so
        ''' replacing one of these controls moves its event handlers to the new instance.
        ''' </summary>
        Friend WithEvents ToolStripMouseOver As System.Windows.Forms.ToolStripStatusLabel
        Friend WithEvents rtfRX0 As System.Windows.Forms.RichTextBox
        Friend WithEvents rtfRX6 As System.Windows.Forms.RichTextBox
        Friend WithEvents FontSizer As System.Windows.Forms.NumericUpDown
        ''' <summary>
        ''' Windows.Forms timers raise Tick on the UI thread, so their handlers can touch the rich
        ''' text boxes and other controls without marshalling.
        ''' </summary>
        Friend WithEvents LoadTimer As System.Windows.Forms.Timer
        Friend WithEvents CWReaderSettings As System.Windows.Forms.GroupBox
        Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents txtCWGetPath As System.Windows.Forms.TextBox
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents EnableEngine2 As System.Windows.Forms.CheckBox
        Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents EnableEngine1 As System.Windows.Forms.CheckBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents CWGetTimer As System.Windows.Forms.Timer
        Friend WithEvents FldigiRXTextTimer As System.Windows.Forms.Timer
        Friend WithEvents FldigiTRXStatus As System.Windows.Forms.Timer
        Friend WithEvents FldigiStatusTimer As System.Windows.Forms.Timer
        Friend WithEvents Button2 As System.Windows.Forms.Button
        Friend WithEvents txtFldigiPath As System.Windows.Forms.TextBox
        Friend WithEvents EnableEngine3 As System.Windows.Forms.CheckBox
        Friend WithEvents CWTNCStopBits As System.Windows.Forms.ComboBox
        Friend WithEvents Label13 As System.Windows.Forms.Label
        Friend WithEvents CWTNCBaudRate As System.Windows.Forms.ComboBox
        Friend WithEvents Label14 As System.Windows.Forms.Label
        Friend WithEvents CWTNCDataBits As System.Windows.Forms.ComboBox
        Friend WithEvents Label15 As System.Windows.Forms.Label
        Friend WithEvents CWTNCComPort As System.Windows.Forms.ComboBox
        Friend WithEvents Label16 As System.Windows.Forms.Label
        Friend WithEvents FldigiSetup As System.Windows.Forms.GroupBox
        Friend WithEvents cmdFldigiPath As System.Windows.Forms.Button
        Friend WithEvents txtFldigiPath2 As System.Windows.Forms.TextBox
        Friend WithEvents Label17 As System.Windows.Forms.Label
        Friend WithEvents GRITTYSetup As System.Windows.Forms.GroupBox
        Friend WithEvents cmdGRITTYPath As System.Windows.Forms.Button
        Friend WithEvents txtGRITTYPath As System.Windows.Forms.TextBox
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents GRITTYhwndTimer As System.Windows.Forms.Timer
        Friend WithEvents mnuGrittyinfo As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents FldigiRevCtrl As System.Windows.Forms.Button
        Friend WithEvents Label19 As System.Windows.Forms.Label
        Friend WithEvents FldigiAlignFreq As System.Windows.Forms.TextBox
        Friend WithEvents Label18 As System.Windows.Forms.Label
        Friend WithEvents rbFldigiAlignCWMode2 As System.Windows.Forms.RadioButton
        Friend WithEvents rbFldigiAlignCWMode1 As System.Windows.Forms.RadioButton
        Friend WithEvents Label20 As System.Windows.Forms.Label
        Friend WithEvents Timer1 As System.Windows.Forms.Timer
        Friend WithEvents DequeueTimer As System.Windows.Forms.Timer
        Friend WithEvents DequeueBackupTimer As System.Windows.Forms.Timer
        Friend WithEvents FldigiAFCCtrl As System.Windows.Forms.Button

        ''' <summary>
        ''' Public, so code outside the form can check whether its load has already run.
        ''' </summary>
        Public FormLoadoccured As Boolean

        ''' <summary>
        ''' These values go into the hWndInsertAfter argument of SetWindowPos: -1 lifts a window
        ''' into the topmost band and -2 drops it out of that band.
        ''' </summary>
        Private Const HWND_TOPMOST As Integer = -1
        Private Const HWND_NOTOPMOST As Integer = -2
        ''' <summary>
        ''' &amp;H40 makes SetWindowPos show the window as well as reposition it.
        ''' </summary>
        Private Const SWP_SHOWWINDOW As Integer = &H40

        Private COMRxData As String
        Private MyRXWindowNumber As Short
        Private MyParentNumber As Short
        Private WindowType As String
        Private MMTTYPath As String
        ''' <summary>
        ''' Typed As Object, so every call through Hostform is resolved at run time, and a wrong
        ''' member name fails only when that line executes.
        ''' </summary>
        Private Hostform As Object
        Private LOADING As Boolean
        Private oDigi As DigitalProcessing
        Private Txt As String
        Private WindowSize As String
        Private TNCComPortName As String
        Private CWTNCComPortName As String
        Private CallSignSpace As Boolean
        Private tunind As Boolean
        Private RtClicked As Boolean
        Private GiveMMTTYHelp As Boolean
        Private MMTTYConnected As Boolean
        Private MMTTYRetryCount As Integer
        Private IsRetryingMMTTY As Boolean
        Private OnTop As Boolean
        ''' <summary>
        ''' Stays Nothing until it is ReDim'd, so indexing it before sizing throws a
        ''' NullReferenceException.
        ''' </summary>
        Private Color() As System.Drawing.Color
        Private MyRXid As String
        Private tmpPath As String
        Private DXP38 As Dxp38TNC
        Private ComPort As Integer
        Private DXPLoaded As Boolean
        Private Unloaded As Boolean
        ''' <summary>
        ''' Public array of boxes that starts as Nothing, as do ChannelPause and RxWinXMMR below, so
        ''' each needs a ReDim or an assignment before any element is used.
        ''' </summary>
        Public rtfRX() As System.Windows.Forms.RichTextBox
        Private ChannelPause() As System.Windows.Forms.Label
        Private RxWinXMMR() As AxXMMTLib.AxXMMR
        Public myName As String
        Private LineCount As Integer
        Private rtbindex As Integer
        Private InsertionPoint As Integer
        Private OldTerminator As Boolean
        ''' <summary>
        ''' Dim at class level declares a Private field, the same as the Private fields around it.
        ''' </summary>
        Dim underLineFont As System.Drawing.Font
        Dim normalFont As System.Drawing.Font
        Dim ReverseOn As Boolean
        ''' <summary>
        ''' Long is 64 bits here, unlike the 32-bit Integer fields.
        ''' </summary>
        Private OldSwitch As Long
        Private MtySwitch As Long

        'For CWGet
        Public CWInterfacetype As String
        Public CWGetisLoaded1 As Boolean
        Public CWGetisLoaded2 As Boolean
        ''' <summary>
        ''' Window handles are kept as 32-bit Integer, which matches the hwnd parameters of the
        ''' Declare statements below; a Form's IntPtr Handle needs ToInt32 before it is stored here.
        ''' </summary>
        Public CWGetHandle1 As Integer
        Public CWGetHandle2 As Integer
        Private CancelCWInterface As Boolean
        Private ReaderMode As Boolean
        Private Fldigipath As String
        Private CWGetPath As String
        Private MRP40Path As String
        Private CWGetCommandPrompts As String
        Private Fldigi1 As clsFldigiXMLRPC
        Public m_Fldigi As TGG_LIB.FLDIGI.FLDIGI
        Private FldigiHwnd As Integer
        Private FldigiLoaded As Boolean
        Private FldigiTRXStatusString As String
        Private FldigiRev As Boolean
        Private FldigiAFC As Boolean
        Private FldigiWaterFallMode As String
        Private FldigiAlignCWMode As String
        Private OldRadioFreq As String
        Private userDPI As Integer
        Public GrittyTop As Integer
        Public GrittyLeft As Integer
        Public GrittyRight As Integer
        Public GrittyBottom As Integer
        Private GRITTYhwnd As Integer
        Private tcp As AsyncTcpClient
        Private GRITTYIP As String
        Private GRITTYIPSendString As String
        Private GRITTYLoaded As Boolean
        Private GRITTYPath As String
        Private SetupLoaded As Boolean

        Public Const SWP_NOMOVE As Integer = &H2
        Public Const SWP_NOSIZE As Integer = &H1
        ''' <summary>
        ''' FLAGS is 2 Or 1 = 3, so SetWindowPos keeps the window's position and size and ignores
        ''' its x, y, cx and cy arguments, changing only the z-order.
        ''' </summary>
        Public Const FLAGS As Integer = SWP_NOMOVE Or SWP_NOSIZE

        Friend WithEvents AppStyler As ApplicationStyles
        ''' <summary>
        ''' Assigning a StationClass instance here wires its events to any handlers declared with
        ''' Handles stn.
        ''' </summary>
        Friend WithEvents stn As StationClass

        ''' <summary>
        ''' Public and late-bound like Hostform, so whatever object is stored here is used without
        ''' compile-time member checks.
        ''' </summary>
        Public dict As Object

        ''' <summary>
        ''' Without an access modifier, a Declare in a class is Public. The alias lets callers use
        ''' SetWindowPos1 while still binding to user32's SetWindowPos, which returns nonzero on
        ''' success.
        ''' </summary>
        Declare Function SetWindowPos1 Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

        ''' <summary>
        ''' Bound to user32's GetWindowRect under the same name, with the rectangle supplied through
        ''' SafeNativeMethods.RECT.
        ''' </summary>
        Private Declare Function GetWindowRect Lib "user32" Alias "GetWindowRect" (ByVal hwnd As Integer, ByVal lpRect As SafeNativeMethods.RECT) As Integer

    End Class
End Namespace
