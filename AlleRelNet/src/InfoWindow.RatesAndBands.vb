' Computes and displays the Info Window's contact rates and band-change counter from the SQLite
' DXLog table. UpdateRates is the entry point: it picks a reference time (now, or a log time
' passed in by DisplayChartLogDate) and fills the shared Last10, Last100, LastHour and
' LastClockHour counts and points through RateForLastNQs and QsForLastNMinutes. It then draws them
' with UpdateRateGraph and UpdateGoalGraph. Both query helpers append the same band and station
' filters from SingleBandSqlString and MultiUserSqlString, driven by menu check states. BandChgs
' is rebuilt from the log by SetInitialBandChangeCount, bumped per countable contact by
' UpdateBandChanges, and coloured by SetBandChangesColor.
Imports System.Data.SQLite
Imports AlleRel.Net.AlleRelCommon
Imports AlleRel.Net.SharedCode
Imports AlleRel.Net.DBSupport
Imports System.Windows.Forms.DataVisualization.Charting
Imports CompareMethod = Microsoft.VisualBasic.CompareMethod

Namespace AlleRel.Net
Partial Class InfoWindow
    Inherits SingletonWinform

    ''' <summary>
    ''' Recomputes all four rate slots and their points at one reference time and redraws both
    ''' charts; Force is only passed on to UpdateGoalGraph.
    ''' </summary>
    Private Sub UpdateRates(Optional ByVal Force As Boolean = False, _
                            Optional ByVal LogTime As Date = #1/1/2014 1:00:00 PM#)
        Dim GraphTime As Date = LogTime
        ' IsLogTime False makes QsForLastNMinutes leave its window open at the top, so only live
        ' mode counts rows stamped after GraphTime.
        Dim IsLogTime As Boolean = True
        Dim rate10Points As Integer = 0
        Try
            ' The default LogTime marks a live refresh: only then are the band counter, caption
            ' and operator call refreshed and GraphTime moved to current GMT; any other value
            ' charts the log as it stood at that time.
            If LogTime = #1/1/2014 1:00:00 PM# Then
                ReleaseControl("NotCW", False)
                BandChanges.Text = Max(BandChgs, 0)
                SetBandChangesColor(BandChgs)
                ReleaseControl("NotCW", False)
                UpdateCaption()
                OperatorCallsign.Text = OpOrStationCall(False)
                GraphTime = GMTNow()
                IsLogTime = False

            End If

            If mnu_ViewGoals.Checked Then
                ' The goal depends on the contest day and hour of GraphTime, and GetGoalForTime
                ' caches it per hour.
                QSOGoal = GetGoalForTime(GraphTime)
            End If
            ReleaseControl("NotCW", False)
            ' The last-10 rate. rate10Points is reused as the points output for every call below.
            Last10Qs = RateForLastNQs(10, GraphTime, mnu_ViewNetworkedRate.Checked, rate10Points)
            Last10Points = rate10Points
            ReleaseControl("NotCW", False)
            Last100Qs = RateForLastNQs(100, GraphTime, mnu_ViewNetworkedRate.Checked, rate10Points)
            Last100Points = rate10Points
            ReleaseControl("NotCW", False)
            ' A fixed 60-minute window ending at GraphTime, counted in SQL rather than walked row
            ' by row like the last-N rates.
            LastHourQs = QsForLastNMinutes(60, GraphTime, IsLogTime, rate10Points)
            LastHourPoints = rate10Points
            ReleaseControl("NotCW", False)
            ' Minutes since the top of the hour, possibly fractional: at 14:25:30 this is
            ' (25*60+30)/60 = 25.5, so the window starts at 14:00:00.
            LastClockHourQs = QsForLastNMinutes((Minute(GraphTime) * 60 + Second(GraphTime)) / 60, _
                                                GraphTime, IsLogTime, rate10Points)
            LastClockHourPoints = rate10Points
            ' MyStation always gets this computer's own rates. With the networked view on, the
            ' displayed values cover all stations, so last-10 and last-100 are recomputed with
            ' AllStations False, which keeps only rows from this computer. The Double rates are
            ' narrowed to Short here.
            If IsMultiUserAndMultiOpMgrMyStation() Then
                Dim tl10 As Short = Last10Qs
                Dim tl100 As Short = Last100Qs
                If mnu_ViewNetworkedRate.Checked Then
                    tl10 = RateForLastNQs(10, GraphTime, False, rate10Points)
                    tl100 = RateForLastNQs(100, GraphTime, False, rate10Points)
                End If
                With MultiOpMgr.MyStation
                    .Last10 = tl10
                    .Last100 = tl100
                End With
            End If
            UpdateRateGraph(GraphTime)
            UpdateGoalGraph(GraphTime, Force)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns QSOs per hour over the newest n qualifying contacts at or before GraphTime, walking
    ''' back newest first and stopping early at an off-time gap longer than the contest's
    ''' MinimumOffTime; Points receives the summed points of accepted rows.
    ''' </summary>
    Private Function RateForLastNQs(ByVal n As Short, ByVal GraphTime As Date, ByVal AllStations As Boolean, ByRef Points As Integer) As Double
        Dim sqlstring As String

        Dim dr As SQLiteDataReader = Nothing
        RateForLastNQs = 0
        Dim LaterDateTime As Date
        Dim bail As Boolean = False
        Dim EarlierDateTime As Date
        Dim QsoCount As Short
        Dim MinimumOffTime As Short

        ' In WAE only rows whose Exchange1 is "QSO" qualify, and no points are summed for them.
        Dim CountOnlyQSOs As Boolean = Station.CurrentContest.IsWAE()
        Dim accPoints As Integer = 0
        Try
            sqlstring = String.Format("Select * from DXLog where {0} and ts <= '{1}' and ts >= '{2}'", _
                             Station.CurrentContest.ClaimedQSOSQLWhereString, _
                             uTS(GraphTime), _
                             uTS(FirstContactTS()))

            sqlstring = sqlstring & SingleBandSqlString(mnu_ViewBandRate.Checked, Station.ActiveRadio.Frequency)
            ' The station filter follows the networked menu, not AllStations, so with the
            ' networked view on every station's rows come back and AllStations does the filtering
            ' in the loop.
            sqlstring = sqlstring & MultiUserSqlString(Not mnu_ViewNetworkedRate.Checked) & " order by ts Desc"

            dr = DXLogDb.ExecuteQuery(sqlstring)
            If dr.HasRows = False Then
                Exit Function
            End If

            ' LaterDateTime holds the timestamp of the last accepted contact; starting it at
            ' GraphTime measures the first gap from the graph time itself.
            LaterDateTime = GraphTime

            MinimumOffTime = Station.CurrentContest.MinimumOffTime()

            ' Each pass accepts at most one qualifying row; QsoCount ends one past the number
            ' accepted and is corrected after the loop.
            For QsoCount = 1 To n
                If dr.Read = False Then
                    Exit For
                End If
                EarlierDateTime = CDate(dr.Item("ts"))
                ' Skips rows that do not qualify until one does, but a skipped row still ends the
                ' walk once it lies more than MinimumOffTime minutes before the last accepted
                ' contact.
                While True
                    ' A row qualifies when the log is single-user or all stations are wanted, or,
                    ' otherwise, when its NetBiosName matches this computer; in WAE it must also
                    ' be a "QSO" row.
                    If (IsMultiUser = False OrElse (IsMultiUser = True AndAlso AllStations = True)) Then
                        If CountOnlyQSOs = False Then
                            accPoints += dr.Item("Points")
                            Exit While   ' Skip the selection test
                        ElseIf dr.Item("Exchange1") = "QSO" Then
                            ' Just countQSOs
                            Exit While
                        End If
                    Else
                        If IsMultiUserAndMultiOpMgrMyStation() Then
                            ' So it it SO1V, our station and we are not show network rate.
                            If NullsOk(dr.Item("NetBiosName")) = MultiOpMgr.MyStation.ComputerName Then
                                If CountOnlyQSOs = False Then
                                    accPoints += dr.Item("Points")
                                    Exit While   ' Skip the selection test
                                ElseIf dr.Item("Exchange1") = "QSO" Then
                                    Exit While
                                End If
                            End If
                        End If
                    End If


                    If DateDiff(DateInterval.Minute, EarlierDateTime, LaterDateTime) > MinimumOffTime Then
                        Exit While
                    End If

                    ' Running out of rows while skipping sets bail, which ends the outer loop
                    ' without counting the current pass.
                    If dr.Read = False Then
                        bail = True
                        Exit While
                    End If
                    EarlierDateTime = CDate(dr.Item("ts"))
                End While
                If Not bail Then
                    ' A gap above MinimumOffTime stops the count so the rate covers only the
                    ' current operating stretch: with MinimumOffTime 30, a row at 13:20 after one
                    ' accepted at 14:00 (40 minutes) ends the walk and is not counted.
                    If DateDiff(DateInterval.Minute, EarlierDateTime, LaterDateTime) > MinimumOffTime Then
                        Exit For
                    End If
                    LaterDateTime = EarlierDateTime
                Else
                    Exit For
                End If

            Next
            ' A full pass leaves QsoCount at n+1, and an early exit at pass k leaves k, so one is
            ' taken off.
            QsoCount = QsoCount - 1
            ' Below 10 contacts the elapsed time is floored at 60 seconds: 3 contacts in the last
            ' 20 seconds give 3/(60/3600) = 180 per hour instead of 540.
            If QsoCount < 10 Then
                RateForLastNQs = QsoCount / (Max(60, DateDiff(DateInterval.Second, LaterDateTime, GraphTime)) / 3600)
            Else
                ' 100 contacts spanning 3000 seconds give 100/(3000/3600) = 120 per hour.
                RateForLastNQs = QsoCount / (DateDiff(DateInterval.Second, LaterDateTime, GraphTime) / 3600)
            End If
            Points = accPoints

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(dr)
        End Try
    End Function

    ''' <summary>
    ''' Returns the count of claimed contacts in the last n minutes before GraphTime (n may be
    ''' fractional) and their point total through Points, both from one aggregate SQL query.
    ''' </summary>
    Private Function QsForLastNMinutes(ByVal n As Double, ByVal GraphTime As Date, _
                                       ByVal IsLogTime As Boolean, ByRef Points As Integer) As Double
        Dim sqlstring As String
        Dim contactdr As SQLiteDataReader = Nothing
        QsForLastNMinutes = 0

        ' n is turned into seconds so fractional minutes keep their precision: 25.5 goes back 1530
        ' seconds.
        Dim BeginDateTime As Date = GraphTime.AddSeconds(n * -60)

        If IsLogTime = False Then    '  Real time only
            sqlstring = " select count (TS) as rowcount, sum (Points) as totpoints From DXLOG WHERE  " _
                        & Station.CurrentContest.ClaimedQSOSQLWhereString & " and TS >= '" & uTS(BeginDateTime) & "'"
        Else ' log time
            sqlstring = " select count (TS) as rowcount, sum (Points) as totpoints From DXLOG WHERE  " _
            & Station.CurrentContest.ClaimedQSOSQLWhereString & " and TS >= '" & uTS(BeginDateTime) & "' " _
            & " and TS <= '" & uTS(GraphTime) & "'"
        End If
        sqlstring = sqlstring & SingleBandSqlString(mnu_ViewBandRate.Checked, Station.ActiveRadio.Frequency)
        sqlstring = sqlstring & MultiUserSqlString(Not mnu_ViewNetworkedRate.Checked)
        ' Same WAE rule as RateForLastNQs: only "QSO" rows are counted.
        If Station.CurrentContest.IsWAE Then sqlstring = sqlstring & " and Exchange1 = 'QSO'"
        ' There is no Catch here, so a query error reaches UpdateRates' handler after the reader
        ' is closed.
        Try

            contactdr = DXLogDb.ExecuteQuery(sqlstring)
            ' The aggregate always yields one row; with no matching contacts the count is 0 and
            ' the sum is NULL, which becomes zero points.
            contactdr.Read()
            If Not IsDBNull(contactdr.Item("totpoints")) Then
                Points = contactdr.Item("totpoints")
            Else
                Points = 0
            End If
            QsForLastNMinutes = CDbl(contactdr.Item("rowcount"))

        Finally
            CloseSQLiteDataReader(contactdr)
        End Try

    End Function

    ''' <summary>
    ''' Returns a filter to this computer's NetBiosName only when Qualifier is set on a multi-user
    ''' station, otherwise an empty string; quotes in the name are doubled to keep the SQL literal
    ''' intact.
    ''' </summary>
    Private Function MultiUserSqlString(ByVal Qualifier As Boolean) As String
        MultiUserSqlString = ""
        Try
            If Qualifier Then
                If IsMultiUserAndMultiOpMgrMyStation() Then
                    MultiUserSqlString = " and NetBiosName = '" & Replace(MultiOpMgr.MyStation.ComputerName, "'", "''") & "'"
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Function
    ''' <summary>
    ''' Returns a Band filter for the band containing Freq when Qualifier is set, otherwise an empty
    ''' string; Freq is only read.
    ''' </summary>
    Private Function SingleBandSqlString(ByVal Qualifier As Boolean, ByRef Freq As Double) As String
        SingleBandSqlString = ""
        If Qualifier Then
            SingleBandSqlString = " and Band = " & uNum(BandFor(Val(Freq)))

        End If
    End Function

    ''' <summary>
    ''' Colours the counter against the contest maximum: with BandChangeCountMax 8, counts 0 to 6
    ''' are green, 7 is yellow and 8 or more are red.
    ''' </summary>
    Public Sub SetBandChangesColor(ByRef chgs As Short)

        If chgs < Station.CurrentContestInstance.BandChangeCountMax - 1 Then
            BandChanges.BackColor = ColorTranslator.FromOle(infoGreen)
        End If
        If chgs = Station.CurrentContestInstance.BandChangeCountMax - 1 Then
            BandChanges.BackColor = ColorTranslator.FromOle(infoYellow)
        End If
        If chgs > Station.CurrentContestInstance.BandChangeCountMax - 1 Then
            BandChanges.BackColor = ColorTranslator.FromOle(infoRed)
        End If
        BandChanges.ForeColor = ForeColorFor(BandChanges.BackColor)

    End Sub
    ''' <summary>
    ''' Rounds up to the start of the following minute, dropping seconds and fractions: 12:34:56 and
    ''' 12:34:00 both become 12:35:00.
    ''' </summary>
    Public Function ReturnNextMinute(ByVal ts As DateTime) As DateTime
        Dim nextDate As DateTime

        nextDate = ts.AddMinutes(1)
        ReturnNextMinute = New DateTime(nextDate.Year, nextDate.Month, nextDate.Day, nextDate.Hour, nextDate.Minute, 0)

    End Function

    ''' <summary>
    ''' Rebuilds BandChgs, BandHour and LastBandChangeTime by replaying the log's claimed contacts,
    ''' so the counter matches the log after a load or restart.
    ''' </summary>
    Public Sub SetInitialBandChangeCount()
        Dim sqlstring As String
        Dim contactdr As SQLiteDataReader = Nothing
        Try
            BandChgs = 0
            ' With neither a change limit nor a band timer there is nothing to count, and BandChgs
            ' stays 0.
            If Station.CurrentContestInstance.BandChangeCountMax() = 0 AndAlso _
                Station.CurrentContestInstance.BandChangeTimerDuration = 0 Then
                Exit Sub
            End If
            Dim hourlimit As Date
            Dim cntct As Contact


            ' Select Case True takes the first true mode: whole contest, reset period, band-timer
            ' lookback, or the current hour.
            Select Case True
                Case UserDefContest.CCountBandChangesPerContest
                    hourlimit = CDate("1999-01-01")
                Case UserDefContest.CCountBandChangesPerPeriod
                    hourlimit = ResetDupesTime
                Case TimeOnBand.Visible
                    ' With the band timer shown, the lookback is twice the timer duration before
                    ' now.
                    hourlimit = GMTNow.AddMinutes(Station.CurrentContestInstance.BandChangeTimerDuration * -2)
                Case Else
                    hourlimit = GMTNow
            End Select
            ' The start is truncated to the hour, so a limit of 14:25 queries from 14:00:00.
            sqlstring = String.Format("Select * from DXLog where {0} and TS>= '{1}'", _
                                      Station.CurrentContest.ClaimedQSOSQLWhereString, _
                                      Format(hourlimit, "yyyy-MM-dd HH:00:00"))
            contactdr = DXLogDb.ExecuteQuery(sqlstring)
            If contactdr.HasRows = False Then
                Exit Sub
            End If
            cntct = New Contact
            BandHour = Microsoft.VisualBasic.Hour(hourlimit)
            ' The contest's last-QSO bands are cleared before the replay; each contact then goes
            ' through IsCountableBandChange in the order the query returns them.
            Station.CurrentContestInstance.ClearLastQSOBands()

            Do While contactdr.Read = True
                cntct.FromRow(contactdr, False)
                ' Outside per-contest and timer modes, only contacts in the same hour or period as
                ' hourlimit are replayed.
                If (TimeOnBand.Visible OrElse IsSameHourOrPeriod(cntct.Timestamp, hourlimit)) Or _
                    UserDefContest.CCountBandChangesPerContest Then

                    ' This is important. All other functions depend on the contacts current country being correct!!!!
                    cntct.Country.FindCountry(cntct.CallSign)

                    If Station.CurrentContestInstance.IsCountableBandChange(cntct) Then

                        BandChgs += 1
                        If BandChgs > 0 Then
                            ' The last band change time becomes the minute after the contact's
                            ' timestamp, as in UpdateBandChanges.
                            LastBandChangeTime = ReturnNextMinute(cntct.Timestamp)
                        End If
                        BandChanges.Text = Max(BandChgs, 0)

                    End If
                End If

            Loop


        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(contactdr)
        End Try
    End Sub
    ''' <summary>
    ''' Counts a new contact c as a band change when the contest says it is one, after resetting the
    ''' count at a new period or clock hour, and warns through the focused entry window near and
    ''' past the limit.
    ''' </summary>
    Private Sub UpdateBandChanges(ByRef c As Contact)
        Dim thisBandHour As Short
        If UserDefContest.CCountBandChangesPerContest Then
            ' nothing to reset until changechgMax 
        ElseIf UserDefContest.CCountBandChangesPerPeriod Then
            ' In per-period mode a changed ResetDupesTime starts a new period and clears the
            ' count.
            If CurrentPeriodBeginTime <> ResetDupesTime Then

                BandChgs = 0
                CurrentPeriodBeginTime = ResetDupesTime
            End If
        Else
            ' In per-hour mode the count clears whenever the contact's clock hour differs from the
            ' previous one.
            thisBandHour = Microsoft.VisualBasic.Hour(c.Timestamp)
            If thisBandHour <> BandHour Then
                BandChgs = 0
            End If
            BandHour = thisBandHour
        End If
        If TotalQsInContest() = 1 Then
            ' First QSO of contest. Set Bandchanges to zero.
            BandChgs = 0
        End If

        If Station.CurrentContestInstance.IsCountableBandChange(c) Then
            ' The band-change time is set even when no count limit applies.
            LastBandChangeTime = ReturnNextMinute(c.Timestamp)
            ' A non-zero BandChangeCountMax converts to True, so counting and warnings happen only
            ' when a limit exists.
            If Station.CurrentContestInstance.BandChangeCountMax() Then
                BandChgs = BandChgs + 1

                BandChanges.Text = Max(BandChgs, 0)
                Dim bc As Short = CShort(BandChanges.Text)
                SetBandChangesColor(bc)


                ' With a limit of 8: a count of 7 warns of one more change, 8 warns of none left,
                ' 9 or more reports the limit exceeded.
                Select Case BandChanges.Text
                    Case Station.CurrentContestInstance.BandChangeCountMax - 1
                        Me.BringToFront()
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.NIMBIconType = NIMBIcon.Err
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.Title.Text = "******** Band Change Count ******** "
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.AppendText("Contest rules permit ONLY 1 MORE band change this hour. " & _
                                                                                        "Check the Info Window Band Change Counter.", AppStyler.OutOfBandColor, True)
                    Case Station.CurrentContestInstance.BandChangeCountMax
                        Me.BringToFront()
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.NIMBIconType = NIMBIcon.Err
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.Title.Text = "******** Band Change Count ******** "
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.AppendText("Contest rules permit NO MORE band changes this hour. " & _
                                                                                        "Check the Info Window Band Change Counter.", AppStyler.OutOfBandColor, True)
                    Case Is > Station.CurrentContestInstance.BandChangeCountMax
                        Me.BringToFront()
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.NIMBIconType = NIMBIcon.Err
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.Title.Text = "******** Band Change Count ******** "
                        Station.EntryWindowFor(Station.FocusWindowNr).aNIMB.AppendText("Maximum band changes permitted by contest rules " & _
                                                                                            "HAVE BEEN EXCEEDED. Check the Info Window Band Change Counter.", AppStyler.OutOfBandColor, True)
                End Select

            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the band timer frame only when the contest has a timer duration and the band-change
    ''' counter only when it has a change limit, captioning the timer as a band/mode timer for the
    ''' listed contests.
    ''' </summary>
    Private Sub HideShowTimeOnBand()
        TimeOnBandFrame.Visible = Station.CurrentContestInstance.BandChangeTimerDuration > 0
        If TimeOnBandFrame.Visible Then
            Select Case Station.CurrentContestInstance.ContestName
                Case "ARIDX", "LZBALCHIK"
                    TimeOnBandFrame.Text = Station.CurrentContestInstance.BandChangeTimerDuration & " Min B/M Timer"
                Case "IARU"
                    If Station.CurrentContestInstance.IsMultiOne Then
                        TimeOnBandFrame.Text = Station.CurrentContestInstance.BandChangeTimerDuration & " Min B/M Timer"
                    Else
                        TimeOnBandFrame.Text = Station.CurrentContestInstance.BandChangeTimerDuration & " Min Band Timer"
                    End If
                Case Else
                    TimeOnBandFrame.Text = Station.CurrentContestInstance.BandChangeTimerDuration & " Min Band Timer"
            End Select
        End If
        Select Case Station.CurrentContestInstance.ContestName
            Case Else
                BandChangelbl.Text = "Band Chgs"
        End Select
        BandChangelbl.Visible = Station.CurrentContestInstance.BandChangeCountMax > 0
        BandChanges.Visible = BandChangelbl.Visible

        ' Widens the window so the counter column up to Run1Run2 plus the buffer fits when the
        ' counter is shown.
        If BandChanges.Visible = True And Me.Width < (Run1Run2.Left + Run1Run2.Width + WindowWidthBufferVal) Then
            Me.Width = (Run1Run2.Left + Run1Run2.Width + WindowWidthBufferVal)
        End If
    End Sub
    ''' <summary>
    ''' Passing a non-default log time makes UpdateRates chart the log as of that moment and skip
    ''' the live-only updates.
    ''' </summary>
    Friend Sub DisplayChartLogDate(ByVal LogTime As DateTime)
        Timer1.Stop()
        UpdateRates(True, LogTime)
    End Sub

    ''' <summary>
    ''' Loads the four rates (or points) into slots 1 to 4 of a six-bar chart, scales the Y axis,
    ''' colours each bar against the goal and shows or hides the flat goal line.
    ''' </summary>
    Private Sub UpdateRateGraph(ByVal GraphTime As Date)

        Dim HistoricalRate(5) As Integer
        Dim HistoricalGoal(5) As Integer

        Dim MaxRate As Integer = 0
        Try
            ' The contacts menu selects QSO rates; otherwise the same slots show points, whose
            ' maximum ignores the goal.
            If mnu_contacts.Checked Then
                HistoricalRate(0) = 0
                HistoricalRate(1) = Last10Qs
                HistoricalRate(2) = Last100Qs
                HistoricalRate(3) = LastHourQs
                HistoricalRate(4) = LastClockHourQs
                HistoricalRate(5) = 0
                If mnu_ViewGoals.Checked Then
                    ' Seeding MaxRate with the goal keeps the goal line inside the axis.
                    MaxRate = QSOGoal
                End If
                For i As Short = 0 To 5
                    If HistoricalRate(i) > MaxRate Then
                        MaxRate = HistoricalRate(i)
                    End If
                Next
            Else
                HistoricalRate(0) = 0
                HistoricalRate(1) = Last10Points
                HistoricalRate(2) = Last100Points
                HistoricalRate(3) = LastHourPoints
                HistoricalRate(4) = LastClockHourPoints
                HistoricalRate(5) = 0

                For i As Short = 0 To 5
                    If HistoricalRate(i) > MaxRate Then
                        MaxRate = HistoricalRate(i)
                    End If
                Next

            End If
            With RateChart
                If MaxRate > 0 Then
                    ' The axis gets 35% headroom: a top value of 200 gives a maximum of 270; with
                    ' all zeros the axis is left as it was.
                    .ChartAreas(0).AxisY.Maximum = MaxRate * 1.35
                End If

                .Series(1).Points.DataBindY(HistoricalRate)
                ' Slots 0 and 5 are zero padding drawn as empty points.
                .Series(1).Points(0).IsEmpty = True
                .Series(1).Points(1).Color = ColorForArate(HistoricalRate(1), QSOGoal)
                .Series(1).Points(2).Color = ColorForArate(HistoricalRate(2), QSOGoal)
                .Series(1).Points(3).Color = ColorForArate(HistoricalRate(3), QSOGoal)
                .Series(1).Points(4).Color = ColorForArate(HistoricalRate(4), QSOGoal)
                .Series(1).Points(5).IsEmpty = True
                ' Keeps the label up to one character past its last comma and appends the minute
                ' of GraphTime, e.g. "Rate, " plus 25 gives "Rate, 25m".
                Dim tempString As String = Microsoft.VisualBasic.Left(RateLabel.Text, InStrRev(RateLabel.Text, ",", -1, CompareMethod.Text) + 1)
                RateLabel.Text = tempString & Minute(GraphTime) & "m"
                If mnu_ViewGoals.Checked AndAlso mnu_contacts.Checked Then
                    For i As Short = 0 To 5
                        HistoricalGoal(i) = QSOGoal
                    Next

                    .Series(0).Color = AppStyles.GridMainColor
                    .Series(0).Points.DataBindY(HistoricalGoal)
                    RateGoalValue.Text = CStr(QSOGoal)
                    RateGoalValue.Visible = True
                    RateGoalLabel.Visible = True
                Else
                    ' The goal series is hidden by painting it in the window's back colour.
                    .Series(0).Color = Me.BackColor
                    RateGoalValue.Visible = False
                    RateGoalLabel.Visible = False
                End If
            End With
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Compares a rate with the goal: with goal 100, 120 gets the first colour, 50 (at or below
    ''' half) the second, and 75 yellow; a goal of 0 puts every non-negative rate in the first case.
    ''' </summary>
    Private Function ColorForArate(ByVal rate As Integer, ByVal goal As Integer) As System.Drawing.Color
        Select Case True
            Case rate >= goal
                ColorForArate = AppStyler.MultiMultBackColor
            Case rate <= goal * 0.5
                ColorForArate = AppStyles.MultBackColor
            Case Else
                ColorForArate = Color.Yellow
        End Select
    End Function

    ''' <summary>
    ''' Maps GraphTime to a 1-based contest day and an hour of that day and looks up the goal for
    ''' them, reusing the last result while the day and hour are unchanged.
    ''' </summary>
    Private Function GetGoalForTime(ByVal GraphTime As Date) As Short
        ' These statics cache the last day, hour and goal across calls.
        Static lastDay As Integer
        Static lastHour As Integer
        Static lastGoal As Short
        Dim c As Integer
        Dim h As Integer
        Dim d As Long
        Dim StartTime As Date = Station.CurrentContestInstance.StartDate

        Try
            d = DateDiff(DateInterval.Minute, StartTime, GraphTime)
            ' Minutes since start are clamped to 0..5760 (four days).
            If d > 5760 Then d = 5760
            If d < 0 Then d = 0

            ' Adding the start hour counts from midnight of the start day: a 12:00 start and 38
            ' hours later gives 2280 + 720 = 3000 minutes, so day 3, hour 2.
            d += StartTime.Hour * 60

            c = Int(d / (24 * 60))
            d = d - (c * 24 * 60)
            c = c + 1
            h = Int(d / 60)
            ' The computed day is always at least 1, so the zero-initialised statics never match
            ' on the first call.
            If lastDay = c AndAlso lastHour = h Then
                GetGoalForTime = lastGoal
                Exit Function
            End If
            lastDay = c
            lastHour = h
            GetGoalForTime = GetGoal(c, h)
            lastGoal = GetGoalForTime

        Catch ex As Exception
            HandleError(ex, "", "", "")
            GetGoalForTime = 0
            Exit Function
        End Try
    End Function
End Class
End Namespace
