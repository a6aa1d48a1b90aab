' Declares the per-instance and shared state of a designer-generated Windows Forms entry window
' that derives from CYRETECBaseForm. The state covers menu items, timers, radio and network
' objects, cached frequencies and callsigns, layout flag constants and Windows message codes.
' Fields marked WithEvents let handler methods in other parts of this partial class bind to their
' events with Handles clauses. Assigning a new object to such a field moves those bindings to the
' new object.
Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.Threading
Imports NorveNix

Namespace AlleRel.Net
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class EntryWindow
        Inherits CYRETECBaseForm

        ''' <summary>
        ''' WithEvents is needed here so methods with a Handles clause naming these items can
        ''' receive their events; without it those Handles clauses would not compile.
        ''' </summary>
        Friend WithEvents BandButtonLeftClickEnabled As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents mnu_WindowCWReader As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        Friend WithEvents ScoreReportingTimer As System.Windows.Forms.Timer
        Friend WithEvents mnu_ToolsTalk As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents EntryWindowIdentifier As System.Windows.Forms.Label

        'This class will be inherited by other forms

        Public CWIF_UIInstance As SerialPortMonitor

        Public NeededQ As Contact
        Private SunLat As Single
        Private SunLon As Single
        Private Exchlabelcoll As LabelCollection
        Private Index_Wait As Short
        Private aStr_Wait As String

        ''' <summary>
        ''' The two radio objects are kept in separate WithEvents fields so each one's events reach
        ''' their own handlers; being Private, they are reachable from outside only through members
        ''' of this class.
        ''' </summary>
        Private WithEvents ActiveRadio As RadioInterface
        Private WithEvents SecondRadio As RadioInterface

        Public WithEvents AppStyler As ApplicationStyles

        Public WithEvents CWIFInt As CWIFInterfaceClass
        ''' <summary>
        ''' Each Windows Forms timer raises Tick on the UI thread, so its handlers can touch
        ''' controls directly; a timer raises nothing until it is enabled or started.
        ''' </summary>
        Public WithEvents RepeatTimer As System.Windows.Forms.Timer
        Public WithEvents GMTTimer As System.Windows.Forms.Timer
        Public WithEvents ScheduleTimer As System.Windows.Forms.Timer
        Public WithEvents LoggerAudioTimer As System.Windows.Forms.Timer
        Public WithEvents udp As UDPClass
        Public WithEvents QSYHighlighterTimer As System.Windows.Forms.Timer
        Public WithEvents MorseRunnerStartTimer As System.Windows.Forms.Timer
        Dim CurrentBandModeLabelVar As Label

        Dim CallSelStart As Short
        Dim GridSquareEntered As String
        Dim myowner As Integer
        Dim LastButton As Short
        Public LastChangedRadioFreq As Double
        Public LastControl As Object

        Dim LastMsg As Short
        Dim LastNHours As Short
        Dim LastRadioFreq As Double 'Local current running VFO.
        Dim LastRadio1Freq As Double 'Local current running VFO.
        Dim LastRadio2Freq As Double 'Local current running VFO.
        Dim LastClearWindowFreq As Double 'Local current running VFO.
        Public LastRxFreq As Double 'Local non-running VFO (if available).
        Dim LastRQTCSentNr As String
        Dim windowsdown As Boolean

        Dim LastWAEString As String

        Dim DisplayingHelp As Boolean
        'These routines are durring transmit so we do not want to interrupt them

        Public _IsExchangeAlreadySent As Boolean
        Dim IsTypedExchange As Boolean
        Friend aNIMB As NonIntrusiveMsgBox
        Dim IsHideButtons As Boolean
        Dim IsVFOBWarn As Boolean

        Dim StackedCW As String
        Dim StackedSSB As String
        Public SpotLocalCallFreq As Double
        Dim IsMacroLoggingError As Boolean
        Dim IsSOCallStackError As Boolean
        Friend IsSendCallStackTargetRadio As Short

        Private QTCSendCount As Short
        Dim QTCCount As Short
        Dim CommPortEventIndex As Short
        Dim IsIgnoreCallsignChange As Boolean
        Dim IsRecordingMessage As Short
        Dim IsDontUpdateCheckWindow As Boolean
        Const NoButton As Short = 13
        Dim SendingErrors As Short
        Public IsAltQPressed As Boolean
        Dim DvkRecording As Boolean
        Private Const MinCallSignLen As Short = 2
        Dim SelectEntireCallsign As Boolean

        Private LastQSOTime As Date

        Private LastQSOFrequency As Double
        Private LastQSOTimestamp As DateTime
        Private IgnoreScpCalls As Boolean

        Dim EntryWinLayout As Integer
        ''' <summary>
        ''' Each constant is a distinct power of two, so several can be combined with Or into one
        ''' Integer and tested with And; for example FkeyConst Or BearingConst gives 5, and 5 And
        ''' ButtonConst gives 0, meaning the button flag is clear.
        ''' </summary>
        Const FkeyConst As Integer = 1
        Const ButtonConst As Integer = 2
        Const BearingConst As Integer = 4
        Const UserInfoConst As Integer = 8
        Const BandPanelConst As Integer = 16


        Private TlpBandLabels As System.Windows.Forms.TableLayoutPanel
        Private TlpBandLabels_Width As Short
        Private TlpBandLabels_X As Short

        Public CallsStacked As Boolean

        'BANDBUTTON Streamlined Bottom Band Bar - responsive buttons

        Dim BandButtonDisplay As Integer

        Const ButtonWidthConst As Short = 28
        Const ButtonHeightConst As Short = 20
        Const TopOfUsableWindowConst As Integer = 36

        Dim IsBPTreadActive As Boolean
        Const ClearBandPanelTimeConst As Integer = 3

        Dim StartTime As Double

        'ENDBANDBUTTON

        Dim IsBandButtonLeftClickEnabled As Boolean
        Private ErrorMsgDisplayedClearIt As Boolean

        Dim LastGridSquare As String
        Dim LastCallsign As String

        Dim _rawinput As RawInput_dll.RawInput


        Dim callSignTextBoxListener As TextBoxMessageListener
        Dim rcvNrTextTextBoxListener As TextBoxMessageListener
        Dim nameTextTextBoxListener As TextBoxMessageListener

        ''' <summary>
        ''' Friend, so any code in this assembly can read or replace the last focused entry text
        ''' box, not only this form.
        ''' </summary>
        Friend lastFocussedEntryTextBox As TextBox

        Private Const WM_DEVICECHANGE As Integer = &H219 ' The WM_DEVICECHANGE message is sent whenever a device is connected.
        ''' <summary>
        ''' Windows passes this value as the wParam of WM_DEVICECHANGE when a device has been added
        ''' to or removed from the system, so both constants are needed to recognize that case.
        ''' </summary>
        Private Const DBT_DEVNODES_CHANGED As Integer = &H7


        Dim stinfo As ProcessStartInfo

        Dim MRCallSent As String
        Dim LastSentExch As String

        ''' <summary>
        ''' Shared, so there is one copy for every EntryWindow instance and every form derived from
        ''' it; a value set through one window is seen by all the others.
        ''' </summary>
        Private Shared jumprxtx_flag As Boolean
        Private Shared cqmsg As String
        Private Shared tumsg As String

        'don't inherit EntryWindow anything !!!!

        Dim AntennaHist As String
        Dim StnDirectionHist As Short

        Dim OldCWSent As String 'Ctrl+Shift+R
        Dim BearingDegStr As String 'DB changes

        '3.04.0 Properties for DXKeeper multithreading integration

        Private AMQWinNamed As AvailableMultsAndQs
        Private _hideSerialTask As Task
        ''' <summary>
        ''' Two Short durations, the long one three times the normal one.
        ''' </summary>
        Const SN_Normal_Time_Value As Short = 10
        Const SN_Long_Time_Value As Short = 30

        ''' <summary>
        ''' WM_QUERYENDSESSION is sent to top-level windows when the user logs off or the system
        ''' shuts down, and WM_CANCELMODE tells a window to cancel internal modes such as mouse
        ''' capture; these values let an overridden window procedure recognize those messages.
        ''' </summary>
        Const WM_QUERYENDSESSION As Integer = &H11
        Const WM_CANCELMODE As Integer = &H1F
        Const WMessageRightClickTaskbar As Integer = &H313
    End Class
End Namespace
