' Feeds the info window's goal chart with recent contact rates and the matching hourly goals, and
' handles a few of the window's menu actions. UpdateGoalGraph is throttled to about once a minute
' unless forced. It splits the recent past into five intervals of GoalsStepSizeMinutes each. For
' every interval it counts logged contacts through GetQsoCount and looks up the hour's goal
' through GetGoal and GetHrGoal, then binds both series to GoalChart. GetHrGoal reads the day-hour
' goal table that LoadGoalArray builds from the admin lookup table, so that table must be loaded
' before goals are looked up. SetCheckMark chooses the step size, and ShowGoalChart and
' ShowRateChart prepare the two charts' appearance.
Imports System.Text
Imports System.Runtime.InteropServices
Imports AlleRel.Net
Imports AlleRel.Net.DBSupport
Imports System.Data.SQLite


Namespace AlleRel.Net
''' <summary>
''' Class for giving user information on an ongoing basis.
''' </summary>
Partial Friend Class InfoWindow
    Inherits SingletonWinform

    ''' <summary>
    ''' TimeGetTime reading from the last full run of UpdateGoalGraph; zero means it has not run
    ''' yet, so no throttling applies.
    ''' </summary>
    Private UpdateGoalGraphLastRun As Long

    ''' <summary>
    ''' One-entry cache for UpdateGoalGraph: the contest day, hour and goal of the last lookup, so
    ''' that adjacent intervals in the same hour skip GetGoal.
    ''' </summary>
    Private GoalsGraph_LastDay As Integer
    Private GoalsGraph_LastHour As Integer
    Private GoalsGraph_LastHrGoal As Short

    ''' <summary>
    ''' Updates the on-screen bar-graph with the current and interval goal
    ''' </summary>
    ''' <param name="GraphTime">The current time</param>
    Private Sub UpdateGoalGraph(ByVal GraphTime As DateTime, Optional ByVal Force As Boolean = False)
        Dim TimeDiff As Long
        Dim Day As Integer
        Dim Hour As Integer

        Dim StartTime As DateTime
        ' These local arrays hold intervals 0..4, oldest first, and the local GoalsArray hides the
        ' class-level two-dimensional goal table inside this method.
        Dim GoalsArray(4) As Short
        Dim RateArray(4) As Short
        Dim StepOffset As Short = GoalsStepSizeMinutes

        Dim fOpHour As Integer

        Dim NextGoal As Short

        Dim GraphHighestValue As Integer = 0

        Dim ContestStartDate As Date = Station.CurrentContestInstance.StartDate

        Try
            If UpdateGoalGraphLastRun > 0 Then
                If AlleRelCommon.TimeGetTime() - UpdateGoalGraphLastRun < 59500 AndAlso Force = False Then
                    Exit Sub
                End If
            End If

            UpdateGoalGraphLastRun = AlleRelCommon.TimeGetTime()

            If mnu_ViewGoals.Checked Then
                ' X runs from -4 to 1: X = -4..0 fill the five columns, and X = 1 is the interval
                ' after now, used only for the "Next Goal" text, so index 5 is never written.
                For X = -4 To 1
                    fOpHour = X + 4
                    StartTime = GraphTime.AddMinutes(CDbl(X * StepOffset))

                    TimeDiff = DateDiff(Microsoft.VisualBasic.DateInterval.Minute, ContestStartDate, StartTime)

                    ' The minute offset is clamped to 0..5760 (four days) so that times before or
                    ' long after the start map to the first or last goal hour.
                    If TimeDiff > (60 * 24 * 4) Then
                        TimeDiff = (60 * 24 * 4)
                    End If

                    If TimeDiff < 0 Then
                        TimeDiff = 0
                    End If
                    'Add hours user set from ContestStartDate
                    TimeDiff = TimeDiff + (ContestStartDate.Hour * 60)

                    ' Worked example: for a start at 12:00 and a time 30 hours later, TimeDiff is
                    ' 1800 + 720 = 2520, so Day = 1 and 1080 minutes remain. That gives Day 2,
                    ' Hour 18, which is 18:00 on the second day. At the clamp, 5760 + 720 gives
                    ' Day 5, and GetGoal returns 0 for that.
                    Day = Int(TimeDiff / 1440)

                    'reduce minutes by days we added
                    TimeDiff = TimeDiff - (Day * 1440)

                    'Contest day is zero based, therefore add 1 so it doesn't start with 0.
                    Day = Day + 1

                    Hour = Int(TimeDiff / 60)

                    If X = 1 Then
                        NextGoal = GetGoal(Day, Hour)
                        Me.NextIntervalGoal.Text = "Next Goal " & CStr(NextGoal)
                    Else
                        ' Only the most recent day/hour is remembered, so this reuse helps when
                        ' consecutive intervals fall in the same hour, for example 20-minute
                        ' steps.
                        If GoalsGraph_LastDay = Day AndAlso GoalsGraph_LastHour = Hour Then
                            GoalsArray(fOpHour) = GoalsGraph_LastHrGoal
                        Else
                            GoalsGraph_LastDay = Day
                            GoalsGraph_LastHour = Hour
                            GoalsArray(fOpHour) = GetGoal(Day, Hour)
                            GoalsGraph_LastHrGoal = GoalsArray(fOpHour)
                        End If
                    End If

                Next
            End If

            For X = -4 To 0
                fOpHour = X + 4
                StartTime = GraphTime.AddMinutes(CDbl(X * StepOffset))
                ' The count is scaled to an hourly rate. For example, 15 contacts in a 20-minute
                ' step become 15 * 3 = 45, which is stored as a Short.
                RateArray(fOpHour) = GetQsoCount(StartTime, StepOffset) * (60 / StepOffset)
            Next

            ' The Y-axis scale takes the largest rate, and it takes the largest goal only while
            ' goals are shown.
            For X = 0 To 4
                If mnu_ViewGoals.Checked AndAlso GoalsArray(X) > GraphHighestValue Then
                    GraphHighestValue = GoalsArray(X)
                End If
                If RateArray(X) > GraphHighestValue Then
                    GraphHighestValue = RateArray(X)
                End If
            Next


            With Me.GoalChart
                If GraphHighestValue > 0 Then
                    ' This gives headroom rounded to a multiple of 10. A peak of 240 gives
                    ' CInt(26.4) = 26 and a maximum of 270, and a peak of 5 gives CInt(0.55) = 1
                    ' and a maximum of 20. With no data the axis stays at 100.
                    Dim val = CInt(GraphHighestValue * 0.11)
                    val = (val + 1) * 10
                    .ChartAreas(0).AxisY.Maximum = val
                Else
                    .ChartAreas(0).AxisY.Maximum = 100
                End If
                ' Series 0 carries the rate columns and series 1 the goals; series 1 is hidden
                ' rather than cleared when goals are off.
                .Series(0).Points.DataBindY(RateArray)

                If mnu_ViewGoals.Checked = True Then
                    .Series(1).Points.DataBindY(GoalsArray)
                    .Series(1).Enabled = True
                Else
                    .Series(1).Enabled = False
                End If

            End With

            ' The label wording follows the rate scope. The single-station, non-networked case
            ' shows plain or band rates. Networked rate shows all stations, and otherwise the
            ' local host name is shown in upper case.
            If IsMultiUser = False OrElse MultiOpMgr Is Nothing Then

                If mnu_ViewBandRate.Checked = True Then
                    If mnu_contacts.Checked = True Then
                        GoalLabel.Text = "Active Band - Q's/Hr"
                    Else
                        GoalLabel.Text = "Active Band - Q's/Hr"
                    End If
                Else
                    If mnu_contacts.Checked = True Then
                        GoalLabel.Text = "Q's/Hr"
                    Else
                        GoalLabel.Text = "Q's/Hr"
                    End If
                End If

            Else

                If mnu_ViewNetworkedRate.Checked = True Then
                    If mnu_ViewBandRate.Checked = True Then
                        If mnu_contacts.Checked = True Then
                            GoalLabel.Text = "My Band All Stns - Q's/Hr"
                        Else
                            GoalLabel.Text = "My Band All Stns - Q's/Hr"
                        End If
                    Else
                        If mnu_contacts.Checked = True Then
                            GoalLabel.Text = "All Stations - Q's/Hr"
                        Else
                            GoalLabel.Text = "All Stations - Q's/Hr"
                        End If
                    End If
                Else
                    If mnu_ViewBandRate.Checked = True Then
                        If mnu_contacts.Checked = True Then
                            GoalLabel.Text = "Active Band - Q's/Hr"
                        Else
                            GoalLabel.Text = "Active Band - Q's/Hr"
                        End If
                    Else
                        If mnu_contacts.Checked = True Then
                            GoalLabel.Text = Utility.LocalHostName.ToUpperInvariant & " - Q's/Hr"
                        Else
                            GoalLabel.Text = Utility.LocalHostName.ToUpperInvariant & " - Q's/Hr"
                        End If
                    End If
                End If
            End If

            ' calculate GoalLabel.Left based on width and location of GoalChart

            GoalLabel.Left = 15 + GoalChart.Left + GoalChart.Width / 2 - GoalLabel.Width / 2

        Catch ex As Exception
            ' Any failure while computing or drawing is passed to HandleError, and the chart keeps
            ' its previous data.
            HandleError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Counts claimed contacts in a window that ends at a snapped time and starts DurationMin
    ''' minutes earlier, with both bounds inclusive. For 20, 30 and 60 the end is snapped to the
    ''' clock-aligned bucket containing StartTime. Any other duration uses StartTime as the end
    ''' unchanged.
    ''' </summary>
    Private Function GetQsoCount(ByVal StartTime As DateTime, ByVal DurationMin As Short) As Integer
        Dim mySqlReader As SQLiteDataReader = Nothing

        Dim OrgToTime As DateTime = StartTime

        Dim SqlQuery As String

        ' If the query fails, HandleError runs and the function falls through to return 0.
        GetQsoCount = Nothing

        Select Case DurationMin
            Case 30
                ' Worked example for 30: 14:47 truncates to 14:00, becomes 14:30, and since minute
                ' 47 >= 30 it becomes 14:59, so the window is 14:29 to 14:59. For 14:10 the window
                ' is 14:00 to 14:30.
                StartTime = CDate(String.Format("{0:yyyy-MM-dd HH:00:00}", StartTime))

                StartTime = StartTime.AddMinutes(30)

                If OrgToTime.Minute >= 30 Then
                    StartTime = StartTime.AddMinutes(29)
                End If

            Case 20

                ' For 20, 14:25 ends at 14:20 + 19 = 14:39 with the window 14:19 to 14:39, and
                ' 14:45 ends at 14:20 + 39 = 14:59.
                StartTime = CDate(String.Format("{0:yyyy-MM-dd HH:00:00}", StartTime))

                StartTime = StartTime.AddMinutes(20)

                If OrgToTime.Minute >= 20 Then
                    If OrgToTime.Minute < 40 Then
                        StartTime = StartTime.AddMinutes(19)
                    End If

                    If OrgToTime.Minute >= 40 Then
                        StartTime = StartTime.AddMinutes(39)
                    End If
                End If

            Case 60

                ' For 60, 14:47 gives the window 14:00 to 15:00.
                StartTime = CDate(String.Format("{0:yyyy-MM-dd HH:00:00}", StartTime))

                StartTime = StartTime.AddHours(1)

        End Select


        SqlQuery = String.Format("select count(*) as NumQSOs from dxlog where {0}", Station.CurrentContest.ClaimedQSOSQLWhereString) & " and TS >= '" & uTS(StartTime.AddMinutes(-1 * DurationMin)) & "' and TS <= '" & uTS(StartTime) & "'"

        ' With band rate checked, the count is limited to the active radio's band. The multi-user
        ' clause receives the inverse of the networked-rate check.
        SqlQuery = SqlQuery & SingleBandSqlString(mnu_ViewBandRate.Checked, Station.ActiveRadio.Frequency)
        SqlQuery = SqlQuery & MultiUserSqlString(Not mnu_ViewNetworkedRate.Checked)

        ' For WAE contests, only rows whose Exchange1 is 'QSO' are counted.
        If Station.CurrentContest.IsWAE Then
            SqlQuery = SqlQuery & " and Exchange1 = 'QSO'"
        End If


        Try
            mySqlReader = DXLogDb.ExecuteQuery(SqlQuery)
            mySqlReader.Read()
            Return Val(mySqlReader.Item("NumQSOs"))
        Catch ex As Exception
            HandleError(ex)
        Finally
            ' The reader is closed on both the success and error paths.
            CloseSQLiteDataReader(mySqlReader)
        End Try

    End Function

    ''' <summary>
    ''' Builds the class-level goal table with row 0 of the first dimension holding a day-hour code
    ''' and row 1 holding the goal. The layout is (field, entry) because ReDim Preserve can only
    ''' grow the last dimension. GetHrGoal expects the entries in ascending code order.
    ''' </summary>
    Private Sub LoadGoalArray()
        Dim Row As Int16
        Dim mySqlReader As SQLiteDataReader = Nothing

        Try
            ' Seeds one entry (100, DefaultGoal), which GetHrGoal treats as day 1, hour 00. The
            ' first valid database row overwrites it, so the default survives only when no row
            ' qualifies.
            ReDim GoalsArray(1, 0)
            GoalsArray(0, 0) = 100
            GoalsArray(1, 0) = DefaultGoal

            mySqlReader = AdminDb.LookupTable.SelectByType("GOAL", "CAST(abbreviation AS INTEGER)", "key,abbreviation")

            If mySqlReader.HasRows Then
                Row = 0
                Do While mySqlReader.Read
                    ' Rows with an empty code or goal, a code below 100, or a negative goal are
                    ' skipped, and the skipped rows don't consume an index.
                    If Len(mySqlReader.Item("abbreviation")) = 0 = True _
                        OrElse Len(mySqlReader.Item("key")) = 0 = True _
                        OrElse CInt(Val(mySqlReader.Item("abbreviation"))) < 100 = True _
                        OrElse CInt(Val(mySqlReader.Item("key"))) < 0 = True Then
                        Continue Do
                    End If

                    If Row > 0 Then
                        ReDim Preserve GoalsArray(1, Row)
                    End If

                    GoalsArray(0, Row) = CShort(CInt(Val(mySqlReader.Item("abbreviation"))))
                    GoalsArray(1, Row) = CShort(CInt(Val(mySqlReader.Item("key"))))
                    Row = Row + 1S
                Loop
            End If

        Catch ex As Exception
            HandleError(ex)
        Finally
            CloseSQLiteDataReader(mySqlReader)
        End Try

    End Sub

    Private GoalsGraph_LastGoalsDay As Short
    Private GoalsGraph_LastGoalsHour As Short
    Private GoalsGraph_ReturnGoal As Short

    ''' <summary>
    ''' Uses the day and hour passed to it to find the last inserted goal that applies to current time
    ''' </summary>
    ''' <param name="ContestDay">Current Day of contest</param>
    ''' <param name="ContestHour">Current hour of day</param>
    Private Function GetGoal(ByRef ContestDay As Short, ByRef ContestHour As Short) As Short
        ' Used when the day or hour is below range, so that early times get the goal in force at
        ' the contest's starting hour on day 1.
        Dim ContestStartHour As Integer = DatePart(DateInterval.Hour, Station.CurrentContestInstance.StartDate)

        Try
            ' GetGoal keeps its own cache, separate from UpdateGoalGraph's. A repeated day/hour
            ' pair returns the stored goal without scanning the table.
            GetGoal = GoalsGraph_ReturnGoal

            If GoalsGraph_LastGoalsDay = ContestDay _
          AndAlso GoalsGraph_LastGoalsHour = ContestHour Then
            Else
                GoalsGraph_LastGoalsDay = ContestDay
                GoalsGraph_LastGoalsHour = ContestHour

                If ContestDay < 1 OrElse ContestHour < 0 Then
                    GoalsGraph_ReturnGoal = GetHrGoal(1, ContestStartHour)
                    GetGoal = GoalsGraph_ReturnGoal
                ElseIf ContestDay > 4 Then
                    GoalsGraph_ReturnGoal = 0
                    GetGoal = GoalsGraph_ReturnGoal
                Else
                    GoalsGraph_ReturnGoal = GetHrGoal(ContestDay, ContestHour)
                    GetGoal = GoalsGraph_ReturnGoal
                End If

            End If
        Catch ex As Exception
            HandleError(ex)
            ' Any failure yields DefaultGoal instead of the cached value.
            Return DefaultGoal
        End Try

    End Function


    ''' <summary>
    ''' Given a Contest day and hour, Return the hour goal
    ''' </summary>
    Private Function GetHrGoal(ByRef ContestDay As Short, ByRef ContestHour As Short) As Short
        Dim Row As Int16

        GetHrGoal = Nothing

        For Row = 0S To CType(UBound(GoalsArray, 2), Short)
            If GoalsArray(0, Row) <= CInt(Val(ContestDay & Format(ContestHour, "D2"))) Then
                GetHrGoal = GoalsArray(1, Row)
            End If

            If GoalsArray(0, Row) = CInt(Val(ContestDay & Format(ContestHour, "D2"))) Then
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Reports True when the lookup table has a GOAL row whose code reads above 99, judged from the
    ''' first such row returned. Query errors are not caught here and propagate after the reader is
    ''' closed.
    ''' </summary>
    Private Function IsMultipleDayGoalsFunc() As Boolean
        Dim SqlString As String
        Dim mySqlReader As SQLiteDataReader = Nothing

        IsMultipleDayGoalsFunc = False

        SqlString = "select abbreviation from lookup where type = 'GOAL' and CAST(abbreviation AS INTEGER) > 99 "

        Try
            mySqlReader = AdminDb.ExecuteQuery(SqlString)
            mySqlReader.Read()
            If mySqlReader.HasRows Then
                Return (Val(mySqlReader.Item("abbreviation")) > 99)
            End If
        Finally
            CloseSQLiteDataReader(mySqlReader)
        End Try
    End Function


    ''' <summary>
    ''' Set the proper values to the chart before we show it.
    ''' </summary>
    Private Sub ShowGoalChart()
        Dim mySqlReader As SQLiteDataReader = Nothing

        Try
            With Me.GoalChart
                .Visible = True
                .ChartAreas(0).AxisY.Minimum = 0
                .ChartAreas(0).AxisX.Minimum = 1
                .ChartAreas(0).AxisX.Maximum = 5
                .BackColor = Me.BackColor
                .Palette = DataVisualization.Charting.ChartColorPalette.None
                .PaletteCustomColors = New Color() {AppStyles.QBackColor, AppStyles.MultBackColor}

                .Series(0).Points.AddXY(1, 190)
                .Series(0).Points.AddXY(2, 240)
                .Series(0).Points.AddXY(3, 200)
                .Series(0).Points.AddXY(4, 140)
                .Series(0).Points.AddXY(5, 240)

                .Series(1).Points.AddXY(1, 150)
                .Series(1).Points.AddXY(2, 150)
                .Series(1).Points.AddXY(3, 240)
                .Series(1).Points.AddXY(4, 240)
                .Series(1).Points.AddXY(5, 240)
                .Series(1).BorderWidth = 2

                .ChartAreas(0).AxisX.LabelStyle.Enabled = False
            End With
        Catch ex As Exception
            HandleError(ex)
        Finally
            CloseSQLiteDataReader(mySqlReader)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares RateChart with six zero-height labelled columns on series 1 and a flat area at
    ''' DefaultGoal on series 0, and hides all axis labels and ticks.
    ''' </summary>
    Private Sub ShowRateChart()
        Try
            With Me.RateChart
                .Visible = True
                .ChartAreas(0).AxisY.Minimum = 0
                .ChartAreas(0).AxisY.Maximum = 100
                .ChartAreas(0).AxisX.Minimum = 0
                .ChartAreas(0).AxisX.Maximum = 7
                .ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.NotSet
                .ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.NotSet

                .Series(1).ChartType = DataVisualization.Charting.SeriesChartType.Column

                .Series(1).Points.AddXY(0, 0)
                .Series(1).Points.AddXY(1, 0)
                .Series(1).Points.AddXY(2, 0)
                .Series(1).Points.AddXY(3, 0)
                .Series(1).Points.AddXY(4, 0)
                .Series(1).Points.AddXY(5, 0)

                .Series(1).IsValueShownAsLabel = True
                .Series(1).LabelForeColor = ForeColorFor(AppStyles.GridMainColor)

                ' Inside this method the local Val hides the Val conversion function, so Val here
                ' is the integer.
                Dim Val As Integer = DefaultGoal

                .Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Area
                .Series(0).Points.AddXY(0, Val)
                .Series(0).Points.AddXY(1, Val)
                .Series(0).Points.AddXY(2, Val)
                .Series(0).Points.AddXY(3, Val)
                .Series(0).Points.AddXY(4, Val)
                .Series(0).Points.AddXY(5, Val)
                .Series(0).BorderWidth = 3

                .ChartAreas(0).AxisX.Enabled = DataVisualization.Charting.AxisEnabled.False
                .ChartAreas(0).AxisX.IsMarginVisible = False
                .ChartAreas(0).AxisX.LabelStyle.Enabled = False
                .ChartAreas(0).AxisY.LabelStyle.Enabled = False

                .ChartAreas(0).AxisX.MinorTickMark.Enabled = False
                .ChartAreas(0).AxisX.MajorTickMark.Enabled = False
                .ChartAreas(0).AxisY.MinorTickMark.Enabled = False
                .ChartAreas(0).AxisY.MajorTickMark.Enabled = False

                .ChartAreas(0).BackColor = AppStyles.FormBackColor
                .ChartAreas(0).BorderWidth = 1
                .ChartAreas(0).BorderColor = ForeColorFor(AppStyles.GridMainColor)
                .ChartAreas(0).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid

                .BackColor = AppStyles.FormBackColor

            End With
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the message box text with every line, including the last, ending in CRLF. When the
    ''' box is empty the clipboard is only cleared. Only ExternalException, which is raised when the
    ''' clipboard is held elsewhere, is caught here.
    ''' </summary>
    Private Sub CopyToClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_CopyToClipboard.Click
        Try
            My.Computer.Clipboard.Clear()
            If Len(MsgTextBox.Text) > 0 Then
                Dim Output As New StringBuilder()
                My.Computer.Clipboard.Clear()
                For Each Line As String In MsgTextBox.Lines
                    Output.Append(Line & vbCrLf)
                Next
                System.Windows.Forms.Clipboard.SetText(Output.ToString)
            End If
        Catch ec As ExternalException
            MsgBox("Clipboard error", , "The clipboard is busy in another application")
        End Try

    End Sub

    ''' <summary>
    ''' Empties the message box and returns input focus to the main window.
    ''' </summary>
    Private Sub mnu_ClearMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ClearMessage.Click
        MsgTextBox.Text = String.Empty
        SetFocusMain(True)
    End Sub

    ''' <summary>
    ''' Sets the chart step size and makes the three step menu items act like radio buttons. Any
    ''' value other than 20 or 30, for example 45, falls back to 60. The chosen value is saved as
    ''' the "GraphAverage" setting, and focus returns to the main window.
    ''' </summary>
    Private Sub SetCheckMark(ByVal OptionVal As Short)

        Select Case OptionVal
            Case 20
                GoalsStepSizeMinutes = 20
                GoalsChart20Min.Checked = True
                GoalsChart30Min.Checked = False
                GoalsChart60min.Checked = False
            Case 30
                GoalsStepSizeMinutes = 30
                GoalsChart20Min.Checked = False
                GoalsChart30Min.Checked = True
                GoalsChart60min.Checked = False
            Case Else
                GoalsStepSizeMinutes = 60
                GoalsChart20Min.Checked = False
                GoalsChart30Min.Checked = False
                GoalsChart60min.Checked = True
        End Select

        SaveCYRETECSetting("GraphAverage", GoalsStepSizeMinutes)
        SetFocusMain(True)
    End Sub

End Class
End Namespace
