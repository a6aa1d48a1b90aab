' Declares a Windows form that holds a set of ActiveX button, level and view controls, three
' timers, and many fields of shared state for the class's other partial parts to read and write.
' The constructor does nothing except call InitializeComponent. Dispose releases the component
' container and then always passes control to the base form's disposal.
Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles on these fields attach automatically whenever
    ''' a new control instance is assigned to the field.
    ''' </summary>
    Friend WithEvents BtnAFC2 As AxMMVARILib.AxXMMVBtn
    Friend WithEvents BtnAFC3 As AxMMVARILib.AxXMMVBtn
    Friend WithEvents XMMVLvl1 As AxMMVARILib.AxXMMVLvl
    Friend WithEvents XMMVLvl2 As AxMMVARILib.AxXMMVLvl
    Friend WithEvents XMMVLvl3 As AxMMVARILib.AxXMMVLvl
    Friend WithEvents XMMVView1 As AxMMVARILib.AxXMMVView
    Friend WithEvents XMMVView2 As AxMMVARILib.AxXMMVView
    Friend WithEvents XMMVView3 As AxMMVARILib.AxXMMVView
    Friend WithEvents Swap0 As AxMMVARILib.AxXMMVBtn
    Friend WithEvents Swap1 As AxMMVARILib.AxXMMVBtn
    Friend WithEvents Swap2 As AxMMVARILib.AxXMMVBtn
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Timer2 As Timer
    Friend WithEvents UpdateFreq As Timer

    Dim UserClosing As Boolean = False

    Private g_dwHandle As Long
    Private g_wPopupFreq As Integer
    ''' <summary>
    ''' Matches the Win32 BitBlt raster-operation code of the same name.
    ''' </summary>
    Const SRCCOPY = &HCC0020
    Dim CWIDString As String
    Dim PSKPort As Integer
    Dim SignalLine As Integer
    Dim PrtFunct As String
    Public PortStr As String
    Public swapch As Integer
    Public Form As Form
    ''' <summary>
    ''' Only dblF2 carries the As clause, but in VB.NET a comma list sharing one As clause gives
    ''' both fields the type Double.
    ''' </summary>
    Public dblF1, dblF2 As Double
    Public XmviewMouseDown As Boolean
    Public XmviewStdragFreq As Integer
    Public XmviewEndragFreq As Integer
    Public XmviewDragging As Boolean
    Public ActiveChannel As Long
    Public Alignfreq As Integer
    Public RttyShift As Double
    Public MultiRXhWnd As Integer
    Private Starting As Boolean
    ''' <summary>
    ''' VB array bounds are upper bounds, so Mselect(8) holds nine elements, indices 0 through 8.
    ''' </summary>
    Private Mselect(8) As Short
    Private MMVARIOnTop As Boolean
    Private TNCControl As Boolean
    Private MMVARIType As String
    ''' <summary>
    ''' As with dblF1 and dblF2, all four fields share the one As Integer clause.
    ''' </summary>
    Public ReceiveFreq0, ReceiveFreq1, ReceiveFreq2, ReceiveFreq3 As Integer
    Private LOADING As Boolean
    Public HostformUnloading As Boolean = False
    Private BandpassOnOff As Boolean
    Friend WithEvents stn As StationClass
    Private WFFreq As Integer ' Track the waterfall freq
    Public UseMultiRX As Boolean
    Private DisplayCaptionFreq As String
    Private FSKPortType As String
    Public RadioNr As Short
    Public TotalMultiRxChannels As Integer
    Public RTTYSpectrumUBoundry As Integer
    Public RTTYSpectrumLBoundry As Integer
    Public OtherSpectrumUBoundry As Integer
    Public OtherSpectrumLBoundry As Integer
    Public ChannelSpacing As Integer
    Public MultiRXFormLoaded As Boolean
    Private XMMVVIEWRadioFreq As Double
    Private AlignafterLeftClick As Boolean
    Private UpdatingRXFreq As Boolean
    Private ShowChannelmarkerDisplay As Boolean
    ''' <summary>
    ''' Both dimensions are upper bounds, so this is a 25 by 4 grid of 100 cells.
    ''' </summary>
    Private FreqAry(24, 3) As Integer
    Private ShowAudioFreqOnly As Boolean
    Public holdTX As Boolean
    Private Aborting As Boolean
    Private ParentNr As Short
    Private MyInterfaceNr As Short
    Private Hostform As Object
    Private oldfreq As String
    Public myName As String
    Public AFCStatus As Boolean = False
    Public IsFormLoaded As Boolean = False

    ''' <summary>
    ''' These values match the Win32 SetWindowPos constants of the same names.
    ''' </summary>
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2

    ''' <summary>
    ''' View types run consecutively from 0 to 4.
    ''' </summary>
    Private Const viewtypeFFT As Integer = 0
    Private Const viewtypeWATER As Integer = 1
    Private Const viewtypeWAVE As Integer = 2
    Private Const viewtypeFREQERR As Integer = 3
    Private Const viewtypeSMALWATER As Integer = 4
    Private Const errLostRX As Integer = 1
    Private Const errorLostTX As Integer = 2
    Private Const errorSoundOpen As Integer = 3
    Private Const errComOpen As Integer = 4

    ''' <summary>
    ''' The txstate and cmdtx codes agree for 0, 1, 2 and 4, but value 3 means WAIT as a state and
    ''' CW as a command. The two sets therefore cannot be used in place of each other.
    ''' </summary>
    Private Const txstateRX As Integer = 0
    Private Const txstateTX As Integer = 1
    Private Const txstateREQRX As Integer = 2
    Private Const txstateWAIT As Integer = 3
    Private Const txstateTONE As Integer = 4
    Private Const cmdtxRX As Integer = 0
    Private Const cmdtxTX As Integer = 1
    Private Const cmdtxREQRX As Integer = 2
    Private Const cmdtxCW As Integer = 3
    Private Const cmdtxTONE As Integer = 4
    Private Const collectNONE As Integer = 0
    Private Const collectSYNC As Integer = 1
    Private Const collectWAVE As Integer = 2

    Private Const pttlineRTS As Integer = 0
    Private Const pttlineDTR As Integer = 1
    Private Const pttlineTXD As Integer = 2
    Friend WithEvents AppStyler As ApplicationStyles
    ''' <summary>
    ''' Declared without an As clause, so the field's type is Object. The Dictionary it holds
    ''' compares keys without regard to case, so "ABC" and "abc" address the same entry.
    ''' </summary>
    Public dict = New Generic.Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose still runs if disposing the components
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization and the managed container
            ' is left alone. The container is also skipped when no components were created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
