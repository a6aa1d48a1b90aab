' Holds the state of a Windows Forms dialog: the controls it manages, parallel arrays of per-line
' text boxes and buttons, and many flags, counters and held strings shared across its code.
' Dispose releases the component container and then always hands off to the base form. The
' constructor runs InitializeComponent before any other use of the form. Every array declared with
' upper bound 10 has eleven slots, indexed 0 to 10.
Imports System.Threading
Imports FLDigi
Imports AlleRel.XmlrpcCYRETEC


Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class QTCWindow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if releasing the component container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose, when disposing is True. The
            ' Nothing check covers a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Record2 As System.Windows.Forms.Button
    Friend WithEvents Record1 As System.Windows.Forms.Button
    Friend WithEvents Play3 As System.Windows.Forms.Button
    Friend WithEvents Play2 As System.Windows.Forms.Button
    Friend WithEvents Play1 As System.Windows.Forms.Button
    Friend WithEvents Play0 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CloseSetup2 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents CW2Msg As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CW3Msg As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CW1Msg As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents CWqtcFieldSpacing As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents lblKeysMessage As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnClear As System.Windows.Forms.Button

    ''' <summary>
    ''' These three text box arrays and the two button arrays below share one index per line. A
    ''' bound of 10 gives eleven elements, so loops must run 0 To 10 or use UBound.
    ''' </summary>
    Public QTCLinesA(10) As TextBox
    Public QTCLinesB(10) As TextBox
    Public QTCLinesC(10) As TextBox
    Public QTCBtn(10) As Button
    Public CfmBtn(10) As Button
    ''' <summary>
    ''' A Short, so it tops out at 32767. It starts at zero for each new form.
    ''' </summary>
    Public QTCRxCount As Short = 0

    Public BypassCFM As Boolean
    Public BypassQRV As Boolean
    Public BypassCFMNr As Short
    Public BypassTextCheck As Boolean
    Public HdrAgnClears As Boolean
    Public AgnClears As Boolean
    Public QTCRXed As Boolean
    Public QTCLineNum As Short
    Public QTCSent As Boolean
    Private CurrentControl As Control
    Private QTCFocusOtherAlwaysSwap As Boolean = False
    Private CurrentQTCGroup As String = ""
    Private NewQTCGroup As String = ""
    Private Exiting As Boolean


    Private EditedQTCHeader As Boolean
    Private ContestMode As String = ""

    Private LastQTCGroupSent As Short

    ''' <summary>
    ''' These per-line string and number arrays use the same 0 to 10 indexing as the control arrays
    ''' above, so one index addresses the same line in every array.
    ''' </summary>
    Private QTCExchange1(10) As String
    Private QTCMistText(10) As String
    Private QTCSNT(10) As String
    Private QTCRCV(10) As String
    Private QTCSentNR(10) As Integer
    Private QTCNR(10) As String
    Private QTCCount As Short

    ''' <summary>
    ''' Per-line Boolean flags, all False until set, indexed like the arrays above.
    ''' </summary>
    Private QTCMsgSent(10) As Boolean
    Private QTCSaved(10) As Boolean


    Private QtcQRVString As String
    Private QtcTUString As String = ""
    Private WAEAgainString As String
    Private HoldRXAmtSent As Short
    Private HoldQTCA As String = ""
    Private HoldQTCB As String = ""
    Private HoldQTCC As String = ""
    Private HoldQTCHeader As String = ""
    Private HoldQTCGroup As String = ""

    Private RXAmtSent As Short
    Private Rxamt As Integer

    Private ReAskingforQTC As Boolean = False
    Private EditingQTC(10) As Boolean

    Private QTCSpacing As String
    Private strRXReady As String
    Private strSaveQTC As String
    Private strSendAllEnd As String
    Private strSendAllHead As String
    Private strSSaveQTC As String
    Private strAGN As String
    Private strAllAgn As String
    Private striplfs As Boolean
    Private strRUQRV As String


    ''' <summary>
    ''' Typed as Object, so member calls on it are late bound and are resolved only when they run.
    ''' </summary>
    Private HostForm As Object
    Public MyInterfacenr As Short
    Private CurrentRXQTCLine As Short
    Private LastRQTCSentNr As String
    Private LastWAEString As String
    Private bolHeaderKeysHandled As Boolean
    Private QTCError As Boolean
    Private userDPI As Integer

    Private QTCCanceled As Boolean = False
    Private Loading As Boolean = False
    Private DontErase As Boolean = False
    Private ct As Contact

    ''' <summary>
    ''' Modifier key states, kept in fields so they outlast a single key event.
    ''' </summary>
    Private shiftdown As Boolean
    Private altdown As Boolean
    Private ctrldown As Boolean

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this object's events. Assigning a new instance moves
    ''' those handlers to it.
    ''' </summary>
    Friend WithEvents stn As StationClass

    Friend WithEvents FontSizer As NumericUpDown

    Friend WithEvents AppStyler As ApplicationStyles

    ''' <summary>
    ''' Declared As Object, so lookups on it are late bound. The OrdinalIgnoreCase comparer treats
    ''' keys that differ only in letter case, such as "abc" and "ABC", as the same key.
    ''' </summary>
    Public dict As Object = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' InitializeComponent must run here, because every control field above stays Nothing until it
    ''' does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
