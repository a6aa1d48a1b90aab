Namespace AlleRel.Net
Partial Class InfoWindow
    Inherits SingletonWinform

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InfoWindow))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RateLabel = New System.Windows.Forms.Label()
        Me.ViewMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_ClearMessage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ViewCallframeSpot = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewCountryInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewSunriseSunset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewWWVMessages = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewMessages = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewGoals = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewQSOTimers = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ViewNetworkedRate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewBandRate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_contacts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_points = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.GoalsChart20Min = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoalsChart30Min = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoalsChart60min = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditGoals = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetGoal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_CopyToClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewShowSpots = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoalLabel = New System.Windows.Forms.Label()
        Me.GoalChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.RateChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.NextIntervalGoal = New System.Windows.Forms.Label()
        Me.LastQsoTime = New System.Windows.Forms.Label()
        Me.QsoTimerMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.QsoOffTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.OffTimeCountDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.OffTimeCountUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.OffTimeCumulative = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TimeSinceLastQSO = New System.Windows.Forms.ToolStripMenuItem()
        Me.QsoTimerAllRadioAllStation = New System.Windows.Forms.ToolStripMenuItem()
        Me.QsoTimerThisStation = New System.Windows.Forms.ToolStripMenuItem()
        Me.QsoTimerLeftRadio = New System.Windows.Forms.ToolStripMenuItem()
        Me.QsoTimerRightRadio = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimeOnBand = New System.Windows.Forms.Label()
        Me.OperatorCallsign = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NetStatus = New System.Windows.Forms.Label()
        Me.StationFreq = New System.Windows.Forms.Label()
        Me.StationLast10 = New System.Windows.Forms.Label()
        Me.StationLast100 = New System.Windows.Forms.Label()
        Me.StationName = New System.Windows.Forms.Label()
        Me.StationOperator = New System.Windows.Forms.Label()
        Me.StationPassFreq = New System.Windows.Forms.Button()
        Me.StationRun = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FontSizer2 = New System.Windows.Forms.NumericUpDown()
        Me.TimeOnBandFrame = New System.Windows.Forms.GroupBox()
        Me.BandChanges = New System.Windows.Forms.TextBox()
        Me.Run1Run2 = New System.Windows.Forms.Label()
        Me.BandChangelbl = New System.Windows.Forms.Label()
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.RatesFrame = New System.Windows.Forms.Panel()
        Me.RateGoalValue = New System.Windows.Forms.Label()
        Me.RateGoalLabel = New System.Windows.Forms.Label()
        Me.MsgTextBox = New System.Windows.Forms.RichTextBox()
        Me.Status = New System.Windows.Forms.Label()
        Me._Label1_4 = New System.Windows.Forms.Label()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.LastQSOTimeFrame = New System.Windows.Forms.GroupBox()
        Me.ViewMenuStrip.SuspendLayout()
        CType(Me.GoalChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RateChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.QsoTimerMenuStrip.SuspendLayout()
        CType(Me.FontSizer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TimeOnBandFrame.SuspendLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RatesFrame.SuspendLayout()
        Me.LastQSOTimeFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'RateLabel
        '
        Me.RateLabel.AutoSize = True
        Me.RateLabel.ContextMenuStrip = Me.ViewMenuStrip
        Me.RateLabel.Location = New System.Drawing.Point(WindowWidthBufferVal, 8)
        Me.RateLabel.Name = "RateLabel"
        Me.RateLabel.Size = New System.Drawing.Size(121, 14)
        Me.RateLabel.TabIndex = 35
        Me.RateLabel.Text = "  Q's - 10, 100, 60m, 0m"
        Me.ToolTip1.SetToolTip(Me.RateLabel, "QSO rates for the last 10, 100 QSOs.  For last 60 minutes and since the top of t" & _
        "he hour.  Shaded area is the goal.")
        '
        'ViewMenuStrip
        '
        Me.ViewMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ClearMessage, Me.ToolStripSeparator2, Me.mnu_ViewCallframeSpot, Me.mnu_ViewCountryInfo, Me.mnu_ViewSunriseSunset, Me.mnu_ViewWWVMessages, Me.mnu_ViewMessages, Me.mnu_ViewGoals, Me.mnu_ViewQSOTimers, Me.ToolStripSeparator1, Me.mnu_ViewNetworkedRate, Me.mnu_ViewBandRate, Me.mnu_contacts, Me.mnu_points, Me.ToolStripSeparator5, Me.GoalsChart20Min, Me.GoalsChart30Min, Me.GoalsChart60min, Me.EditGoals, Me.SetGoal, Me.ToolStripSeparator3, Me.mnu_CopyToClipboard, Me.mnu_ViewShowSpots, Me.mnu_Help})
        Me.ViewMenuStrip.Name = "ContextMenuStrip1"
        Me.ViewMenuStrip.Size = New System.Drawing.Size(270, 468)
        '
        'mnu_ClearMessage
        '
        Me.mnu_ClearMessage.Name = "mnu_ClearMessage"
        Me.mnu_ClearMessage.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ClearMessage.Text = "Clear Message Window"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(266, 6)
        '
        'mnu_ViewCallframeSpot
        '
        Me.mnu_ViewCallframeSpot.Checked = True
        Me.mnu_ViewCallframeSpot.CheckOnClick = True
        Me.mnu_ViewCallframeSpot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ViewCallframeSpot.Name = "mnu_ViewCallframeSpot"
        Me.mnu_ViewCallframeSpot.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewCallframeSpot.Text = "Callframe Spot"
        '
        'mnu_ViewCountryInfo
        '
        Me.mnu_ViewCountryInfo.Checked = True
        Me.mnu_ViewCountryInfo.CheckOnClick = True
        Me.mnu_ViewCountryInfo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ViewCountryInfo.Name = "mnu_ViewCountryInfo"
        Me.mnu_ViewCountryInfo.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewCountryInfo.Text = "Country Info"
        '
        'mnu_ViewSunriseSunset
        '
        Me.mnu_ViewSunriseSunset.Checked = True
        Me.mnu_ViewSunriseSunset.CheckOnClick = True
        Me.mnu_ViewSunriseSunset.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ViewSunriseSunset.Name = "mnu_ViewSunriseSunset"
        Me.mnu_ViewSunriseSunset.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewSunriseSunset.Text = "Sunrise/Sunset"
        '
        'mnu_ViewWWVMessages
        '
        Me.mnu_ViewWWVMessages.Checked = True
        Me.mnu_ViewWWVMessages.CheckOnClick = True
        Me.mnu_ViewWWVMessages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ViewWWVMessages.Name = "mnu_ViewWWVMessages"
        Me.mnu_ViewWWVMessages.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewWWVMessages.Text = "WWV Messages"
        '
        'mnu_ViewMessages
        '
        Me.mnu_ViewMessages.Checked = True
        Me.mnu_ViewMessages.CheckOnClick = True
        Me.mnu_ViewMessages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ViewMessages.Name = "mnu_ViewMessages"
        Me.mnu_ViewMessages.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewMessages.Text = "Message Window"
        '
        'mnu_ViewGoals
        '
        Me.mnu_ViewGoals.Checked = True
        Me.mnu_ViewGoals.CheckOnClick = True
        Me.mnu_ViewGoals.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ViewGoals.Name = "mnu_ViewGoals"
        Me.mnu_ViewGoals.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewGoals.Text = "Show Goals"
        '
        'mnu_ViewQSOTimers
        '
        Me.mnu_ViewQSOTimers.Checked = True
        Me.mnu_ViewQSOTimers.CheckOnClick = True
        Me.mnu_ViewQSOTimers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ViewQSOTimers.Name = "mnu_ViewQSOTimers"
        Me.mnu_ViewQSOTimers.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewQSOTimers.Text = "Show QSO Timers"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(266, 6)
        '
        'mnu_ViewNetworkedRate
        '
        Me.mnu_ViewNetworkedRate.CheckOnClick = True
        Me.mnu_ViewNetworkedRate.Name = "mnu_ViewNetworkedRate"
        Me.mnu_ViewNetworkedRate.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewNetworkedRate.Text = "Rates && Goals - All Computers"
        '
        'mnu_ViewBandRate
        '
        Me.mnu_ViewBandRate.CheckOnClick = True
        Me.mnu_ViewBandRate.Name = "mnu_ViewBandRate"
        Me.mnu_ViewBandRate.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewBandRate.Text = "Rates && Goals - Only Current Band"
        '
        'mnu_contacts
        '
        Me.mnu_contacts.Checked = True
        Me.mnu_contacts.CheckOnClick = True
        Me.mnu_contacts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_contacts.Name = "mnu_contacts"
        Me.mnu_contacts.Size = New System.Drawing.Size(269, 22)
        Me.mnu_contacts.Text = "Contacts"
        '
        'mnu_points
        '
        Me.mnu_points.CheckOnClick = True
        Me.mnu_points.Name = "mnu_points"
        Me.mnu_points.Size = New System.Drawing.Size(269, 22)
        Me.mnu_points.Text = "Points"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(266, 6)
        '
        'GoalsChart20Min
        '
        Me.GoalsChart20Min.CheckOnClick = True
        Me.GoalsChart20Min.Name = "GoalsChart20Min"
        Me.GoalsChart20Min.Size = New System.Drawing.Size(269, 22)
        Me.GoalsChart20Min.Text = "Goals Chart - 20min Moving Average"
        '
        'GoalsChart30Min
        '
        Me.GoalsChart30Min.CheckOnClick = True
        Me.GoalsChart30Min.Name = "GoalsChart30Min"
        Me.GoalsChart30Min.Size = New System.Drawing.Size(269, 22)
        Me.GoalsChart30Min.Text = "Goals Chart - 30min Moving Average"
        '
        'GoalsChart60min
        '
        Me.GoalsChart60min.CheckOnClick = True
        Me.GoalsChart60min.Name = "GoalsChart60min"
        Me.GoalsChart60min.Size = New System.Drawing.Size(269, 22)
        Me.GoalsChart60min.Text = "Goals Chart - 60min Moving Average"
        '
        'EditGoals
        '
        Me.EditGoals.Name = "EditGoals"
        Me.EditGoals.Size = New System.Drawing.Size(269, 22)
        Me.EditGoals.Text = "Edit, Export Goals..."
        '
        'SetGoal
        '
        Me.SetGoal.Name = "SetGoal"
        Me.SetGoal.Size = New System.Drawing.Size(269, 22)
        Me.SetGoal.Text = "Import Goals..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(266, 6)
        '
        'mnu_CopyToClipboard
        '
        Me.mnu_CopyToClipboard.Name = "mnu_CopyToClipboard"
        Me.mnu_CopyToClipboard.Size = New System.Drawing.Size(269, 22)
        Me.mnu_CopyToClipboard.Text = "Copy Message Text to Clipboard"
        '
        'mnu_ViewShowSpots
        '
        Me.mnu_ViewShowSpots.Name = "mnu_ViewShowSpots"
        Me.mnu_ViewShowSpots.Size = New System.Drawing.Size(269, 22)
        Me.mnu_ViewShowSpots.Text = "Show RBN Spots of this Station"
        '
        'mnu_Help
        '
        Me.mnu_Help.Name = "mnu_Help"
        Me.mnu_Help.Size = New System.Drawing.Size(269, 22)
        Me.mnu_Help.Text = "Help"
        '
        'GoalLabel
        '
        Me.GoalLabel.AutoSize = True
        Me.GoalLabel.ContextMenuStrip = Me.ViewMenuStrip
        Me.GoalLabel.Location = New System.Drawing.Point(252, 8)
        Me.GoalLabel.Name = "GoalLabel"
        Me.GoalLabel.Size = New System.Drawing.Size(77, 14)
        Me.GoalLabel.TabIndex = 132
        Me.GoalLabel.Text = "Goals  - Q's/hr"
        Me.ToolTip1.SetToolTip(Me.GoalLabel, "Goals and QSO rates for the last 5 periods. Right click to set the time interval" & _
        ".")
        '
        'GoalChart
        '
        ChartArea1.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea1.AxisY2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea1.BorderWidth = 2
        ChartArea1.Name = "ChartArea1"
        Me.GoalChart.ChartAreas.Add(ChartArea1)
        Legend1.AutoFitMinFontSize = 6
        Legend1.Enabled = False
        Legend1.Name = "Legend1"
        Me.GoalChart.Legends.Add(Legend1)
        Me.GoalChart.Location = New System.Drawing.Point(175, 14)
        Me.GoalChart.Margin = New System.Windows.Forms.Padding(0)
        Me.GoalChart.Name = "GoalChart"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Area
        Series1.Legend = "Legend1"
        Series1.MarkerSize = 6
        Series1.Name = "Series0"
        Series1.XValueMember = "Hour"
        Series1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Single]
        Series1.YValueMembers = "Cnt"
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series2.Legend = "Legend1"
        Series2.Name = "Series1"
        Series2.XValueMember = "Hour"
        Series2.YValueMembers = "Cnt"
        Me.GoalChart.Series.Add(Series1)
        Me.GoalChart.Series.Add(Series2)
        Me.GoalChart.Size = New System.Drawing.Size(192, 115)
        Me.GoalChart.TabIndex = 36
        Me.GoalChart.TabStop = False
        Me.GoalChart.Text = "GoalChart"
        Me.ToolTip1.SetToolTip(Me.GoalChart, "Goals and QSO rates for the last 5 periods. Right click to set the time interval" & _
        ".")
        '
        'RateChart
        '
        ChartArea2.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea2.AxisY2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea2.Name = "ChartArea1"
        Me.RateChart.ChartAreas.Add(ChartArea2)
        Legend2.AutoFitMinFontSize = 6
        Legend2.Enabled = False
        Legend2.Name = "Legend1"
        Me.RateChart.Legends.Add(Legend2)
        Me.RateChart.Location = New System.Drawing.Point(0, 14)
        Me.RateChart.Margin = New System.Windows.Forms.Padding(0)
        Me.RateChart.Name = "RateChart"
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Area
        Series3.Legend = "Legend1"
        Series3.MarkerSize = 6
        Series3.Name = "Series0"
        Series3.XValueMember = "Hour"
        Series3.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Single]
        Series3.YValueMembers = "Cnt"
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series4.Legend = "Legend1"
        Series4.Name = "Series1"
        Series4.XValueMember = "Hour"
        Series4.YValueMembers = "Cnt"
        Me.RateChart.Series.Add(Series3)
        Me.RateChart.Series.Add(Series4)
        Me.RateChart.Size = New System.Drawing.Size(180, 110)
        Me.RateChart.TabIndex = 131
        Me.RateChart.TabStop = False
        Me.RateChart.Text = "RateChart"
        Me.ToolTip1.SetToolTip(Me.RateChart, "QSO rates for the last 10, 100 QSOs.  For last 60 minutes and since the top of t" & _
        "he hour.  Shaded area is the goal.")
        '
        'NextIntervalGoal
        '
        Me.NextIntervalGoal.AutoSize = True
        Me.NextIntervalGoal.ContextMenuStrip = Me.ViewMenuStrip
        Me.NextIntervalGoal.Location = New System.Drawing.Point(264, 119)
        Me.NextIntervalGoal.Name = "NextIntervalGoal"
        Me.NextIntervalGoal.Size = New System.Drawing.Size(57, 14)
        Me.NextIntervalGoal.TabIndex = 133
        Me.NextIntervalGoal.Text = "Next Goal "
        Me.ToolTip1.SetToolTip(Me.NextIntervalGoal, "Goals and QSO rates for the last 5 periods. Right click to set the time interval" & _
        ".")
        '
        'LastQsoTime
        '
        Me.LastQsoTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LastQsoTime.ContextMenuStrip = Me.QsoTimerMenuStrip
        Me.LastQsoTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.LastQsoTime.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastQsoTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LastQsoTime.Location = New System.Drawing.Point(6, 16)
        Me.LastQsoTime.Margin = New System.Windows.Forms.Padding(0)
        Me.LastQsoTime.Name = "LastQsoTime"
        Me.LastQsoTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LastQsoTime.Size = New System.Drawing.Size(97, 28)
        Me.LastQsoTime.TabIndex = 29
        Me.LastQsoTime.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.LastQsoTime, "Right click for options.")
        '
        'QsoTimerMenuStrip
        '
        Me.QsoTimerMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QsoOffTime, Me.ToolStripSeparator4, Me.TimeSinceLastQSO})
        Me.QsoTimerMenuStrip.Name = "QsoTimerMenuStrip"
        Me.QsoTimerMenuStrip.Size = New System.Drawing.Size(363, 54)
        '
        'QsoOffTime
        '
        Me.QsoOffTime.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OffTimeCountDown, Me.OffTimeCountUp, Me.OffTimeCumulative})
        Me.QsoOffTime.Name = "QsoOffTime"
        Me.QsoOffTime.Size = New System.Drawing.Size(362, 22)
        Me.QsoOffTime.Text = "Display Off Time (full minutes with no QSO's)"
        '
        'OffTimeCountDown
        '
        Me.OffTimeCountDown.CheckOnClick = True
        Me.OffTimeCountDown.Name = "OffTimeCountDown"
        Me.OffTimeCountDown.Size = New System.Drawing.Size(259, 22)
        Me.OffTimeCountDown.Text = "Current Interval Count Down Timer"
        '
        'OffTimeCountUp
        '
        Me.OffTimeCountUp.CheckOnClick = True
        Me.OffTimeCountUp.Name = "OffTimeCountUp"
        Me.OffTimeCountUp.Size = New System.Drawing.Size(259, 22)
        Me.OffTimeCountUp.Text = "Current Interval Count Up Timer"
        '
        'OffTimeCumulative
        '
        Me.OffTimeCumulative.CheckOnClick = True
        Me.OffTimeCumulative.Name = "OffTimeCumulative"
        Me.OffTimeCumulative.Size = New System.Drawing.Size(259, 22)
        Me.OffTimeCumulative.Text = "Cumulative Contest Off Time"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(359, 6)
        '
        'TimeSinceLastQSO
        '
        Me.TimeSinceLastQSO.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QsoTimerAllRadioAllStation, Me.QsoTimerThisStation, Me.QsoTimerLeftRadio, Me.QsoTimerRightRadio})
        Me.TimeSinceLastQSO.Name = "TimeSinceLastQSO"
        Me.TimeSinceLastQSO.Size = New System.Drawing.Size(362, 22)
        Me.TimeSinceLastQSO.Text = "Time Since Last QSO (not for off time rule compliance)"
        '
        'QsoTimerAllRadioAllStation
        '
        Me.QsoTimerAllRadioAllStation.Name = "QsoTimerAllRadioAllStation"
        Me.QsoTimerAllRadioAllStation.Size = New System.Drawing.Size(284, 22)
        Me.QsoTimerAllRadioAllStation.Text = "All Computers & Radios"
        '
        'QsoTimerThisStation
        '
        Me.QsoTimerThisStation.Name = "QsoTimerThisStation"
        Me.QsoTimerThisStation.Size = New System.Drawing.Size(284, 22)
        Me.QsoTimerThisStation.Text = "Both Radios (SO2R), VFO A/B (SO1V/2V)"
        '
        'QsoTimerLeftRadio
        '
        Me.QsoTimerLeftRadio.Name = "QsoTimerLeftRadio"
        Me.QsoTimerLeftRadio.Size = New System.Drawing.Size(284, 22)
        Me.QsoTimerLeftRadio.Text = "Left Radio (SO2R), VFOA (SO2V)"
        '
        'QsoTimerRightRadio
        '
        Me.QsoTimerRightRadio.Name = "QsoTimerRightRadio"
        Me.QsoTimerRightRadio.Size = New System.Drawing.Size(284, 22)
        Me.QsoTimerRightRadio.Text = "Right Radio (SO2R), VFO B (SO2V)"
        '
        'TimeOnBand
        '
        Me.TimeOnBand.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TimeOnBand.ContextMenuStrip = Me.ViewMenuStrip
        Me.TimeOnBand.Cursor = System.Windows.Forms.Cursors.Default
        Me.TimeOnBand.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeOnBand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TimeOnBand.Location = New System.Drawing.Point(6, 16)
        Me.TimeOnBand.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.TimeOnBand.Name = "TimeOnBand"
        Me.TimeOnBand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TimeOnBand.Size = New System.Drawing.Size(97, 28)
        Me.TimeOnBand.TabIndex = 29
        Me.TimeOnBand.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.TimeOnBand, "Band or Band-Mode change timer.")
        '
        'OperatorCallsign
        '
        Me.OperatorCallsign.AutoSize = True
        Me.OperatorCallsign.BackColor = System.Drawing.SystemColors.Control
        Me.OperatorCallsign.ContextMenuStrip = Me.ViewMenuStrip
        Me.OperatorCallsign.Cursor = System.Windows.Forms.Cursors.Default
        Me.OperatorCallsign.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OperatorCallsign.ForeColor = System.Drawing.Color.Blue
        Me.OperatorCallsign.Location = New System.Drawing.Point(381, 103)
        Me.OperatorCallsign.Name = "OperatorCallsign"
        Me.OperatorCallsign.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OperatorCallsign.Size = New System.Drawing.Size(119, 24)
        Me.OperatorCallsign.TabIndex = 5
        Me.OperatorCallsign.Text = "OpCallsign"
        Me.ToolTip1.SetToolTip(Me.OperatorCallsign, "Current operator callsign stored with QSO records.")
        '
        'Label1
        '
        Me.Label1.ContextMenuStrip = Me.ViewMenuStrip
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 0
        '
        'NetStatus
        '
        Me.NetStatus.Location = New System.Drawing.Point(0, 0)
        Me.NetStatus.Name = "NetStatus"
        Me.NetStatus.Size = New System.Drawing.Size(100, 23)
        Me.NetStatus.TabIndex = 0
        '
        'StationFreq
        '
        Me.StationFreq.Location = New System.Drawing.Point(0, 0)
        Me.StationFreq.Name = "StationFreq"
        Me.StationFreq.Size = New System.Drawing.Size(100, 23)
        Me.StationFreq.TabIndex = 0
        '
        'StationLast10
        '
        Me.StationLast10.Location = New System.Drawing.Point(0, 0)
        Me.StationLast10.Name = "StationLast10"
        Me.StationLast10.Size = New System.Drawing.Size(100, 23)
        Me.StationLast10.TabIndex = 0
        '
        'StationLast100
        '
        Me.StationLast100.Location = New System.Drawing.Point(0, 0)
        Me.StationLast100.Name = "StationLast100"
        Me.StationLast100.Size = New System.Drawing.Size(100, 23)
        Me.StationLast100.TabIndex = 0
        '
        'StationName
        '
        Me.StationName.Location = New System.Drawing.Point(0, 0)
        Me.StationName.Name = "StationName"
        Me.StationName.Size = New System.Drawing.Size(100, 23)
        Me.StationName.TabIndex = 0
        '
        'StationOperator
        '
        Me.StationOperator.Location = New System.Drawing.Point(0, 0)
        Me.StationOperator.Name = "StationOperator"
        Me.StationOperator.Size = New System.Drawing.Size(100, 23)
        Me.StationOperator.TabIndex = 0
        '
        'StationPassFreq
        '
        Me.StationPassFreq.Location = New System.Drawing.Point(0, 0)
        Me.StationPassFreq.Name = "StationPassFreq"
        Me.StationPassFreq.Size = New System.Drawing.Size(75, 23)
        Me.StationPassFreq.TabIndex = 0
        '
        'StationRun
        '
        Me.StationRun.Location = New System.Drawing.Point(0, 0)
        Me.StationRun.Name = "StationRun"
        Me.StationRun.Size = New System.Drawing.Size(104, 24)
        Me.StationRun.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Interval = 60000
        '
        'FontSizer2
        '
        Me.FontSizer2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer2.Location = New System.Drawing.Point(548, 274)
        Me.FontSizer2.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.FontSizer2.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer2.Name = "FontSizer2"
        Me.FontSizer2.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer2.TabIndex = 131
        '
        'TimeOnBandFrame
        '
        Me.TimeOnBandFrame.BackColor = System.Drawing.SystemColors.Control
        Me.TimeOnBandFrame.ContextMenuStrip = Me.ViewMenuStrip
        Me.TimeOnBandFrame.Controls.Add(Me.TimeOnBand)
        Me.TimeOnBandFrame.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeOnBandFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TimeOnBandFrame.Location = New System.Drawing.Point(380, 196)
        Me.TimeOnBandFrame.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.TimeOnBandFrame.Name = "TimeOnBandFrame"
        Me.TimeOnBandFrame.Padding = New System.Windows.Forms.Padding(0)
        Me.TimeOnBandFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TimeOnBandFrame.Size = New System.Drawing.Size(110, 50)
        Me.TimeOnBandFrame.TabIndex = 28
        Me.TimeOnBandFrame.TabStop = False
        Me.TimeOnBandFrame.Text = "10 Min Band Timer"
        '
        'BandChanges
        '
        Me.BandChanges.AcceptsReturn = True
        Me.BandChanges.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BandChanges.ContextMenuStrip = Me.ViewMenuStrip
        Me.BandChanges.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BandChanges.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BandChanges.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BandChanges.Location = New System.Drawing.Point(508, 148)
        Me.BandChanges.Margin = New System.Windows.Forms.Padding(2)
        Me.BandChanges.MaxLength = 0
        Me.BandChanges.Name = "BandChanges"
        Me.BandChanges.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BandChanges.Size = New System.Drawing.Size(33, 32)
        Me.BandChanges.TabIndex = 6
        Me.BandChanges.TabStop = False
        Me.BandChanges.Tag = "Band changes made in this hour."
        Me.BandChanges.Text = "0"
        Me.BandChanges.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.BandChanges.Visible = False
        '
        'Run1Run2
        '
        Me.Run1Run2.BackColor = System.Drawing.SystemColors.Control
        Me.Run1Run2.ContextMenuStrip = Me.ViewMenuStrip
        Me.Run1Run2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Run1Run2.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Run1Run2.ForeColor = System.Drawing.Color.Blue
        Me.Run1Run2.Location = New System.Drawing.Point(484, 211)
        Me.Run1Run2.Margin = New System.Windows.Forms.Padding(2)
        Me.Run1Run2.Name = "Run1Run2"
        Me.Run1Run2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Run1Run2.Size = New System.Drawing.Size(75, 32)
        Me.Run1Run2.TabIndex = 31
        Me.Run1Run2.Text = "MULT"
        Me.Run1Run2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Run1Run2.Visible = False
        '
        'BandChangelbl
        '
        Me.BandChangelbl.BackColor = System.Drawing.SystemColors.Control
        Me.BandChangelbl.ContextMenuStrip = Me.ViewMenuStrip
        Me.BandChangelbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.BandChangelbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BandChangelbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BandChangelbl.Location = New System.Drawing.Point(496, 133)
        Me.BandChangelbl.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.BandChangelbl.Name = "BandChangelbl"
        Me.BandChangelbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BandChangelbl.Size = New System.Drawing.Size(63, 16)
        Me.BandChangelbl.TabIndex = 7
        Me.BandChangelbl.Text = "Band Chgs"
        Me.BandChangelbl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BandChangelbl.Visible = False
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.Location = New System.Drawing.Point(548, 2)
        Me.FontSizer.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer.TabIndex = 130
        '
        'RatesFrame
        '
        Me.RatesFrame.ContextMenuStrip = Me.ViewMenuStrip
        Me.RatesFrame.Controls.Add(Me.NextIntervalGoal)
        Me.RatesFrame.Controls.Add(Me.RateGoalValue)
        Me.RatesFrame.Controls.Add(Me.RateGoalLabel)
        Me.RatesFrame.Controls.Add(Me.RateLabel)
        Me.RatesFrame.Controls.Add(Me.GoalLabel)
        Me.RatesFrame.Controls.Add(Me.GoalChart)
        Me.RatesFrame.Controls.Add(Me.RateChart)
        Me.RatesFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RatesFrame.Location = New System.Drawing.Point(3, 109)
        Me.RatesFrame.Name = "RatesFrame"
        Me.RatesFrame.Size = New System.Drawing.Size(374, 137)
        Me.RatesFrame.TabIndex = 35
        '
        'RateGoalValue
        '
        Me.RateGoalValue.AutoSize = True
        Me.RateGoalValue.Location = New System.Drawing.Point(149, 36)
        Me.RateGoalValue.Margin = New System.Windows.Forms.Padding(0)
        Me.RateGoalValue.Name = "RateGoalValue"
        Me.RateGoalValue.Size = New System.Drawing.Size(19, 14)
        Me.RateGoalValue.TabIndex = 132
        Me.RateGoalValue.Text = "40"
        '
        'RateGoalLabel
        '
        Me.RateGoalLabel.Location = New System.Drawing.Point(145, 22)
        Me.RateGoalLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.RateGoalLabel.Name = "RateGoalLabel"
        Me.RateGoalLabel.Size = New System.Drawing.Size(29, 14)
        Me.RateGoalLabel.TabIndex = 131
        Me.RateGoalLabel.Text = "Goal"
        '
        'MsgTextBox
        '
        Me.MsgTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MsgTextBox.ContextMenuStrip = Me.ViewMenuStrip
        Me.MsgTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MsgTextBox.HideSelection = False
        Me.MsgTextBox.Location = New System.Drawing.Point(3, 304)
        Me.MsgTextBox.Name = "MsgTextBox"
        Me.MsgTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.MsgTextBox.Size = New System.Drawing.Size(567, 157)
        Me.MsgTextBox.TabIndex = 30
        Me.MsgTextBox.Text = ""
        '
        'Status
        '
        Me.Status.BackColor = System.Drawing.SystemColors.Control
        Me.Status.Cursor = System.Windows.Forms.Cursors.Default
        Me.Status.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Status.Location = New System.Drawing.Point(0, 260)
        Me.Status.Name = "Status"
        Me.Status.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Status.Size = New System.Drawing.Size(622, 14)
        Me.Status.TabIndex = 26
        '
        '_Label1_4
        '
        Me._Label1_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Label1_4.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_4.ContextMenuStrip = Me.ViewMenuStrip
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_4.Location = New System.Drawing.Point(3, 88)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(567, 15)
        Me._Label1_4.TabIndex = 4
        Me._Label1_4.Visible = False
        '
        '_Label1_3
        '
        Me._Label1_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_3.ContextMenuStrip = Me.ViewMenuStrip
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_3.Location = New System.Drawing.Point(3, 72)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(567, 15)
        Me._Label1_3.TabIndex = 3
        '
        '_Label1_2
        '
        Me._Label1_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_2.ContextMenuStrip = Me.ViewMenuStrip
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_2.Location = New System.Drawing.Point(3, 56)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(567, 15)
        Me._Label1_2.TabIndex = 2
        '
        '_Label1_1
        '
        Me._Label1_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.ContextMenuStrip = Me.ViewMenuStrip
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(3, 40)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(567, 15)
        Me._Label1_1.TabIndex = 1
        '
        '_Label1_0
        '
        Me._Label1_0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.ContextMenuStrip = Me.ViewMenuStrip
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(3, 24)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(567, 14)
        Me._Label1_0.TabIndex = 0
        '
        'Timer2
        '
        Me.Timer2.Interval = 3000
        '
        'LastQSOTimeFrame
        '
        Me.LastQSOTimeFrame.BackColor = System.Drawing.SystemColors.Control
        Me.LastQSOTimeFrame.ContextMenuStrip = Me.QsoTimerMenuStrip
        Me.LastQSOTimeFrame.Controls.Add(Me.LastQsoTime)
        Me.LastQSOTimeFrame.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastQSOTimeFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LastQSOTimeFrame.Location = New System.Drawing.Point(380, 133)
        Me.LastQSOTimeFrame.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.LastQSOTimeFrame.Name = "LastQSOTimeFrame"
        Me.LastQSOTimeFrame.Padding = New System.Windows.Forms.Padding(0)
        Me.LastQSOTimeFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LastQSOTimeFrame.Size = New System.Drawing.Size(110, 50)
        Me.LastQSOTimeFrame.TabIndex = 30
        Me.LastQSOTimeFrame.TabStop = False
        Me.LastQSOTimeFrame.Text = "Since Last QSO"
        '
        'InfoWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(567, 631)
        Me.ContextMenuStrip = Me.ViewMenuStrip
        Me.Controls.Add(Me.LastQSOTimeFrame)
        Me.Controls.Add(Me.FontSizer2)
        Me.Controls.Add(Me.TimeOnBandFrame)
        Me.Controls.Add(Me.BandChanges)
        Me.Controls.Add(Me.Run1Run2)
        Me.Controls.Add(Me.BandChangelbl)
        Me.Controls.Add(Me.FontSizer)
        Me.Controls.Add(Me.RatesFrame)
        Me.Controls.Add(Me.MsgTextBox)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.OperatorCallsign)
        Me.Controls.Add(Me._Label1_4)
        Me.Controls.Add(Me._Label1_3)
        Me.Controls.Add(Me._Label1_2)
        Me.Controls.Add(Me._Label1_1)
        Me.Controls.Add(Me._Label1_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(10, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InfoWindow"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Info"
        Me.ToolTip1.SetToolTip(Me, "Right-Click for options")
        Me.ViewMenuStrip.ResumeLayout(False)
        CType(Me.GoalChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RateChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.QsoTimerMenuStrip.ResumeLayout(False)
        CType(Me.FontSizer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TimeOnBandFrame.ResumeLayout(False)
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RatesFrame.ResumeLayout(False)
        Me.RatesFrame.PerformLayout()
        Me.LastQSOTimeFrame.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub

End Class
End Namespace
