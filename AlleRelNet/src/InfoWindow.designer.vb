Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InfoWindow
    Inherits SingletonWinform

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents MsgTextBox As System.Windows.Forms.RichTextBox
    Public WithEvents BandChangelbl As System.Windows.Forms.Label
    Public WithEvents Status As System.Windows.Forms.Label
    Public WithEvents OperatorCallsign As System.Windows.Forms.Label
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents NetStatus As System.Windows.Forms.Label
    Public WithEvents StationFreq As System.Windows.Forms.Label
    Public WithEvents StationLast10 As System.Windows.Forms.Label
    Public WithEvents StationLast100 As System.Windows.Forms.Label
    Public WithEvents StationName As System.Windows.Forms.Label
    Public WithEvents StationOperator As System.Windows.Forms.Label
    Public WithEvents StationPassFreq As System.Windows.Forms.Button
    Public WithEvents StationRun As System.Windows.Forms.CheckBox
    Friend WithEvents ViewMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_ViewCallframeSpot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewCountryInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewSunriseSunset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewMessages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewWWVMessages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ClearMessage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewShowSpots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RateLabel As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents RatesFrame As System.Windows.Forms.Panel
    Friend WithEvents GoalChart As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents FontSizer As System.Windows.Forms.NumericUpDown
    Friend WithEvents RateChart As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents GoalLabel As System.Windows.Forms.Label
    Friend WithEvents RateGoalValue As System.Windows.Forms.Label
    Friend WithEvents RateGoalLabel As System.Windows.Forms.Label
    Friend WithEvents EditGoals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetGoal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoalsChart20Min As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoalsChart30Min As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoalsChart60min As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ViewNetworkedRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ViewGoals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_CopyToClipboard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSizer2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents NextIntervalGoal As System.Windows.Forms.Label
    Friend WithEvents QsoTimerMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents QsoOffTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimeSinceLastQSO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QsoTimerAllRadioAllStation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QsoTimerThisStation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QsoTimerLeftRadio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QsoTimerRightRadio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffTimeCountDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffTimeCountUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffTimeCumulative As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewQSOTimers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewBandRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_contacts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_points As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ct As Contact
    Friend WithEvents leftradio As RadioInterface
    Friend WithEvents rightradio As RadioInterface
    Friend WithEvents AppStyler As ApplicationStyles

    Public strGoalBand As String
    Public dbname As String
    Private Const infoRed As Integer = 12632319
    Private Const infoYellow As Integer = 12648447
    Private Const infoGreen As Integer = 12648384
    Private BearingCtl As System.Windows.Forms.Control
    Private SunriseCtl As System.Windows.Forms.Control
    Private WWVCtl As System.Windows.Forms.Control
    Private MinutesOnBandCtl As System.Windows.Forms.Control
    Private PacketMessageCtl As System.Windows.Forms.Control
    Private BandChgs As Short
    Private BandHour As Short
    Private QSOGoal As Short
    Private ActiveConnection As Short
    Private IsMultipleDayGoals As Boolean
    Private Last10Qs As Short
    Private Last100Qs As Short
    Private LastHourQs As Short
    Private LastClockHourQs As Short
    Private Last10Points As Integer
    Private Last100Points As Integer
    Private LastHourPoints As Integer
    Private LastClockHourPoints As Integer
    Private Const BufferSize As Integer = 40000
    Private TimerOn As Boolean
    Private SuperCheckPartial_Caption As String
    Private IsTxCounter As Short(,)
    Private tmp_IsTxCounter As Short()
    Private QSONr As Short()
    Private TxCounts As Short()
    Private Ratio As Double()
    Private Minute_counter As Short
    Private GoalsArray As Short(,)
    Private GoalsStepSizeMinutes As Short
    Private QsoTimerOption As Short
    Private IsFormLoaded As Boolean
    Private Const DefaultGoal As Integer = 50
    Private Const WindowWidthBufferVal As Integer = 10
    Private NextTop As Short
    Private ContestStartStr As String
    Private MessageDisplayed As Boolean
    Private IsUpdateNextSecond As Boolean
    Private IsUpdate2NextSecond As Boolean
    Private CurrentPeriodBeginTime As Date
    Public dict As Object
    Private Shared _instance As InfoWindow = Nothing
End Class
End Namespace
