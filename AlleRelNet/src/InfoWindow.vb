' Handles the info window's events, driven mostly by station events: contact logged or deleted,
' contest changes, messages, spots and a periodic clock tick. Contact and contest handlers reset
' shared state (BandChgs, BandHour, LastBandChangeTime, CurrentPeriodBeginTime) and raise
' IsUpdateNextSecond and IsUpdate2NextSecond. stn_GMTTimer then reads that state on its next call
' to redraw the band-change count, time-on-band and off-time displays. Calls that arrive off the
' UI thread are marshalled with BeginInvoke or InvokeIfRequired before they touch controls. Menu
' handlers save the chosen view settings and re-lay out or redraw, and mouse and key handlers
' mostly send focus back to the main window.
Imports NorveNix.SharedCode
Imports NorveNix.AlleRelCommon
Imports NorveNix.BeverageDirectionDrawing

Imports NorveNix
Imports NorveNix.StationClass
Imports NorveNix.AdminClass
Imports AlleRelExtensions

Namespace AlleRel.Net
Partial Friend Class InfoWindow
    Inherits SingletonWinform
#Region "eventsandhandlers"
    ''' <summary>
    ''' Resets the band-change tracking after a deletion. Setting BandHour to -1 makes the next
    ''' hourly check in stn_GMTTimer differ from the current hour and zero the count. The 1900
    ''' LastBandChangeTime makes secondsOnBand very large, so the time-on-band display shows as
    ''' expired until a new band change is recorded.
    ''' </summary>
    Private Sub stn_ContactDeleted(ByRef CallSign As String, ByRef Freq As Double, ByRef Mode As String)
        Try
            BandHour = -1
            LastBandChangeTime = #1/1/1900#

            SetInitialBandChangeCount()

            ' Max clamps a negative count to 0 for display only; BandChgs itself is left as
            ' computed.
            BandChanges.Text = CStr(Max(BandChgs, 0))
            SetBandChangesColor(BandChgs)

            Timer1.Start()
            ' Both flags force the minute-based off-time displays to redraw on the next tick
            ' instead of waiting for the next whole minute.
            IsUpdateNextSecond = True
            IsUpdate2NextSecond = True

        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub
    Private Sub stn_ContactLogged(c As Contact)
        Try
            Timer2.Enabled = True
            ' Shows how many contacts one multiplier is worth, formatted to one decimal, e.g. 12.5
            ' as "12.5 Q's".
            RatesFrame.Text = "Rates - 1 mult = " & Format(Score.QsPerMult(), "0.0") & " Q's"
            UpdateBandChanges(c)
            Timer1.Start()
            IsUpdateNextSecond = True
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub
    Private Sub stn_ContestStartChange()
        ' The start date and time are formatted separately and the string ends with "Z", marking
        ' it as UTC.
        ContestStartStr = "Contest Start Time:  " + Format(Station.CurrentContestInstance.StartDate, "short date") + " " &
                Format(Station.CurrentContestInstance.StartDate, "HH:mm:ss") & "Z "
        ' The contest-start text only goes to the status bar while the goals view is checked;
        ' otherwise the string is stored for later use.
        If mnu_ViewGoals.Checked Then
            Status.Text = ContestStartStr
        End If
        LoadGoalArray()
        UpdateRates(True)
        IsUpdateNextSecond = True
        IsUpdate2NextSecond = True
    End Sub
    ''' <summary>
    ''' Runs the whole reset inside a layout suspension, so the controls that HideShowTimeOnBand and
    ''' the other calls change are re-laid out once at the end.
    ''' </summary>
    Private Sub stn_ContestChanged(ByRef c As Contest, IsClearSerialNumbers As Boolean)
        DoWhileSuspendLayout(Me, Sub()
                                     Try
                                         Run1Run2.Visible = False
                                         ContestStartStr = "Contest Start Time:  " + Format(Station.CurrentContestInstance.StartDate, "short date") + " " &
               Format(Station.CurrentContestInstance.StartDate, "HH:mm:ss") & "Z "
                                         If mnu_ViewGoals.Checked Then
                                             Status.Text = ContestStartStr
                                         End If
                                         LoadGoalArray()
                                         UpdateRates(True)
                                         ' Aligning CurrentPeriodBeginTime with ResetDupesTime
                                         ' here stops the per-period check in stn_GMTTimer from
                                         ' zeroing the freshly computed band-change count on its
                                         ' next tick.
                                         CurrentPeriodBeginTime = ResetDupesTime
                                         SetInitialBandChangeCount()
                                         HideShowTimeOnBand()
                                         BandChanges.Text = CStr(Max(BandChgs, 0))
                                         SetBandChangesColor(BandChgs)
                                         SetTimerCheckMark(QsoTimerOption)
                                         IsUpdateNextSecond = True
                                         IsUpdate2NextSecond = True

                                     Catch ex As Exception
                                         HandleError(ex, "")
                                     End Try
                                 End Sub)
    End Sub
    ''' <summary>
    ''' Runs on each clock tick and redraws the band-change count, the time-on-band countdown, the
    ''' off-time display and the Run1/Run2 label. It returns at once while shutting down so no
    ''' control is touched then.
    ''' </summary>
    Private Sub stn_GMTTimer()
        Try
            If IsShuttingDown Then Return

            Dim HourNow As Integer = Hour(GMTNow)
            ' When band changes are counted per contest nothing is reset here; otherwise the count
            ' resets either at each new period or at each new UTC hour.
            If UserDefContest.CCountBandChangesPerContest = False Then
                If UserDefContest.CCountBandChangesPerPeriod Then
                    ' A period reset happens only when CurrentPeriodBeginTime differs both from
                    ' ResetDupesTime and from the fixed date compared here; afterwards the two
                    ' match, so the reset fires once per period.
                    If CurrentPeriodBeginTime <> ResetDupesTime AndAlso
                            CurrentPeriodBeginTime <> #1/1/2014 1:00:00 PM# Then
                        BandChgs = 0
                        CurrentPeriodBeginTime = ResetDupesTime
                        BandChanges.Text = "0"
                        SetBandChangesColor(CShort(BandChanges.Text))
                    End If
                Else
                    ' BandHour remembers the hour of the last reset, so the count is zeroed once,
                    ' at the first tick of each new UTC hour.
                    If HourNow <> BandHour Then
                        BandHour = CShort(HourNow)
                        BandChgs = 0
                        BandChanges.Text = "0"
                        SetBandChangesColor(CShort(BandChanges.Text))
                    End If
                End If
            End If
            ' BandChangeTimerDuration is in minutes and is multiplied by 60 for comparison with
            ' seconds. When the duration is 0 the time-on-band control is left unchanged.
            Dim secondsOnBand As Long = DateDiff(DateInterval.Second, LastBandChangeTime, GMTNow)
            If Station.CurrentContestInstance.BandChangeTimerDuration > 0 Then
                Dim secondsLeft As Long
                ' Once the allowed time has passed, secondsLeft keeps its default 0, so the
                ' formatting step below also shows "00:00" on green.
                If CDbl(secondsOnBand) > Station.CurrentContestInstance.BandChangeTimerDuration * 60 Then
                    TimeOnBand.BackColor = ColorTranslator.FromOle(infoGreen)
                    TimeOnBand.Text = "00:00"
                Else
                    secondsLeft = Station.CurrentContestInstance.BandChangeTimerDuration * 60 - secondsOnBand
                    ' Example: with a 10-minute duration and 550 seconds on band, 50 seconds are
                    ' left, which gives yellow and, via Right(..., 5) of "00:00:50", the text
                    ' "00:50".
                    If secondsLeft = 0 Then
                        TimeOnBand.BackColor = MultBackColor
                    ElseIf secondsLeft < 60 Then
                        TimeOnBand.BackColor = ColorTranslator.FromOle(infoYellow)
                    Else
                        TimeOnBand.BackColor = MultiMultBackColor
                    End If
                End If
                TimeOnBand.ForeColor = ForeColorFor(TimeOnBand.BackColor)
                TimeOnBand.Text = Strings.Right(NorveNix.SharedCode.SecondsToTime(secondsLeft).ToString("HH:mm:ss"), 5)
            End If

            If LastQSOTimeFrame.Visible Then
                Dim secondsOff As Long
                ' An empty Calls collection shows "0:00" on the form color, whatever timer option
                ' is chosen.
                If Calls.Count = 0 Then
                    LastQsoTime.Text = "0:00"
                    LastQsoTime.BackColor = FormBackColor
                ElseIf QsoTimerOption > 2 Then ' all radio all station, this station one person
                    IsUpdateNextSecond = False
                    ' Options 3 and 4 both take the last contact time from LastContactTS. The
                    ' Boolean passed to MultiUserSqlString is True only for option 4.
                    secondsOff = DateDiff(DateInterval.Second, LastContactTS(QsoTimerOption, MultiUserSqlString(QsoTimerOption > 3)), GMTNow)
                    Select Case True
                        Case secondsOff < 0    'should catch forcing QSO dates into the future
                            LastQsoTime.Text = "0:00"
                        ' 86399 is one second short of a day. Below 3541 seconds only "mm:ss" is
                        ' shown; longer gaps show the full "HH:mm:ss".
                        Case secondsOff > 86399
                            LastQsoTime.Text = "> 24hrs"
                        Case secondsOff < 3541
                            LastQsoTime.Text = Strings.Right(NorveNix.SharedCode.SecondsToTime(secondsOff).ToString("HH:mm:ss"), 5)
                        Case Else
                            LastQsoTime.Text = Strings.Right(NorveNix.SharedCode.SecondsToTime(secondsOff).ToString("HH:mm:ss"), 8)
                    End Select
                    ' Between 120 and 180 seconds no case matches, so the background keeps
                    ' whatever color it already had.
                    Select Case True
                        Case secondsOff < 60
                            LastQsoTime.BackColor = FormBackColor
                        Case secondsOff < 120
                            LastQsoTime.BackColor = ColorTranslator.FromOle(infoYellow)
                        Case secondsOff > 180
                            LastQsoTime.BackColor = ColorTranslator.FromOle(infoRed)
                    End Select
                ElseIf QsoTimerOption = 2 Then
                    ' (Minute*60+Second) Mod 60 is zero only when Second is zero, so the
                    ' cumulative figure updates at the top of each minute or when the flag forces
                    ' it. ComputeCumulativeTimeOff is multiplied by 60 and Left(..., 5) shows
                    ' "HH:mm".
                    If IsUpdate2NextSecond OrElse (GMTNow.Minute * 60 + GMTNow.Second) Mod 60 = 0 Then
                        IsUpdate2NextSecond = False
                        LastQsoTime.Text = Strings.Left(NorveNix.SharedCode.SecondsToTime(ComputeCumulativeTimeOff() * 60).ToString("HH:mm:ss"), 5)
                        LastQsoTime.BackColor = FormBackColor
                    End If
                Else
                    'these options update once per minute. First we calculate how long it is between the last qso and now
                    'rounding both to the next lower minute
                    If IsUpdateNextSecond OrElse (GMTNow.Minute * 60 + GMTNow.Second) Mod 60 = 0 Then
                        IsUpdateNextSecond = False
                        Dim qsoTimeNow As Date = GMTNow()
                        ' The current time is rounded down to its minute and the last contact is
                        ' rounded up to the next minute. A contact at exactly :00 seconds still
                        ' moves a full minute forward. Example: contact at 12:03:20 becomes
                        ' 12:04:00, now 12:10:45 becomes 12:10:00, giving 360 seconds.
                        qsoTimeNow = qsoTimeNow.AddSeconds(-qsoTimeNow.Second)
                        Dim qsoTimeTimerStarted As Date = LastContactTS(QsoTimerOption)
                        qsoTimeTimerStarted = qsoTimeTimerStarted.AddSeconds(60 - qsoTimeTimerStarted.Second)
                        ' Options 0, 1, 5 and 6 land here. Whether the display counts up or down
                        ' depends on the OffTimeCountUp check mark, not on the option number.
                        Dim maxTime As Integer = Station.CurrentContest.MinimumOffTime * 60
                        secondsOff = DateDiff(DateInterval.Second, qsoTimeTimerStarted, qsoTimeNow)
                        If OffTimeCountUp.Checked = True Then
                            secondsOff = Max(secondsOff, 0)
                            ' Gaps over a day blank the text and, in the check below, fall back to
                            ' the form color instead of green.
                            If secondsOff > 86399 Then
                                LastQsoTime.Text = ""
                            Else
                                LastQsoTime.Text = Strings.Left(NorveNix.SharedCode.SecondsToTime(secondsOff).ToString("HH:mm:ss"), 5)
                            End If
                            If secondsOff >= maxTime Then
                                If secondsOff > 86399 Then
                                    LastQsoTime.BackColor = FormBackColor

                                Else
                                    LastQsoTime.BackColor = ColorTranslator.FromOle(infoGreen)
                                End If
                            Else
                                LastQsoTime.BackColor = FormBackColor
                            End If
                        Else
                            ' Count-down is clamped to the range 0..maxTime. Example:
                            ' MinimumOffTime 10 gives maxTime 600; with 360 seconds off, 240 are
                            ' left and Left(..., 5) of "00:04:00" shows "00:04" (hours:minutes).
                            ' It turns green only at 0.
                            secondsOff = Max(maxTime - CInt(secondsOff), 0)
                            secondsOff = Min(maxTime, secondsOff)
                            LastQsoTime.Text = Strings.Left(NorveNix.SharedCode.SecondsToTime(secondsOff).ToString("HH:mm:ss"), 5)
                            If secondsOff = 0 Then
                                LastQsoTime.BackColor = ColorTranslator.FromOle(infoGreen)
                            Else
                                LastQsoTime.BackColor = FormBackColor
                            End If
                        End If
                    End If
                End If
            End If
            ' The first true case wins. Multi-two contests label the value as Run1/Run2, the
            ' multi-one case uses RUN/MULT, and any other contest hides the label.
            Select Case True
                Case Station.CurrentContestInstance.IsMultiTwo
                    If Run1Run2Value() = 1 Then
                        Run1Run2.Text = "Run1"
                    Else
                        Run1Run2.Text = "Run2"
                    End If
                    Run1Run2.Visible = True
                Case Station.CurrentContestInstance.IsMultiOneAndIsCQWWMS
                    If Run1Run2Value() = 1 Then
                        Run1Run2.Text = "RUN"
                    Else
                        Run1Run2.Text = "MULT"
                    End If
                    Run1Run2.Visible = True
                Case Else
                    Run1Run2.Visible = False
            End Select
            ' Widens the window just enough to show the label plus WindowWidthBufferVal. The
            ' window is never narrowed here.
            If Run1Run2.Visible And Me.Width < Run1Run2.Left + Run1Run2.Width + WindowWidthBufferVal Then
                Me.Width = Run1Run2.Left + Run1Run2.Width + WindowWidthBufferVal
            End If
            ' The text color is derived from the final background so it stays readable whichever
            ' branch set the color.
            LastQsoTime.ForeColor = ForeColorFor(LastQsoTime.BackColor)
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub
    Private Sub stn_InfoWindowStatusText(TextStr As String)
        ' Status text can arrive off the UI thread, so it is posted with BeginInvoke and dropped
        ' when the window cannot take invoke calls yet.
        If IsReadyToProcessInvokeCalls(Me) Then
            BeginInvoke(New StatusTextArrivedDelegate(AddressOf StatusTextArrived), TextStr)
        End If
    End Sub
    Delegate Sub StatusTextArrivedDelegate(ByVal TextStr As String)
    Private Sub StatusTextArrived(ByVal TextStr As String)
        Status.Text = TextStr
    End Sub
    Private Sub stn_MessageArrived(S As String, Col As Color)
        If IsReadyToProcessInvokeCalls(Me) Then
            ' Messages containing "WWV DE" or "WCY DE", and empty ones, are discarded before being
            ' posted to the UI thread.
            If InStr(S, "WWV DE") > 0 Then Return
            If InStr(S, "WCY DE") > 0 Then Return
            If Len(S) = 0 Then Return
            BeginInvoke(New MessageArDelegate(AddressOf MessageArrived), S, Col)
        End If
    End Sub
    Delegate Sub MessageArDelegate(ByVal S As String, Col As Color)
    ''' <summary>
    ''' Appends a UTC-timestamped line to the end of the rich text box. Color.Black picks the small
    ''' font in InfoColor; any other color picks a bold medium font in MultColor, so Col only
    ''' chooses between these two styles.
    ''' </summary>
    Private Sub MessageArrived(ByVal S As String, Col As Color)
        Dim StringToInsert As String
        StringToInsert = Format(GMTNow(), "HH:mm:ss") & " " & S
        With MsgTextBox
            .SelectionAlignment = HorizontalAlignment.Left
            .SelectionStart = Len(.Text)
            .SelectionColor = Col
            If Col = Color.Black Then
                .SelectionFont = AppStyles.AdjustedFont(Name & "2", AppStyles.SmallFont2)
                .SelectionColor = InfoColor
            Else
                .SelectionFont = AppStyles.AdjustedFont(Name & "2", AppStyles.MediumFont)
                .SelectionColor = MultColor
                .SelectionFont = AppStyles.CreateOrGetFont(.SelectionFont, FontStyle.Bold)
            End If

            .SelectedText = StringToInsert
            ' A lone "." is written with its timestamp, then the window is refreshed and the
            ' method returns without a line break or buffer trimming.
            If S = "." Then
                Me.Refresh()
                Exit Sub
            End If
            ' A line break is added only when the message does not already contain one.
            If InStr(S, ControlChars.CrLf) = 0 Then
                .SelectedText = ControlChars.CrLf
            End If
            ' When the text grows past BufferSize, the first 3000 characters are cut, and the
            ' caret is moved back to the end.
            If Len(.Text) > BufferSize Then
                .SelectionStart = 0
                .SelectionLength = 3000
                .SelectedText = ""
            End If
            .SelectionStart = Len(.Text)
        End With
    End Sub
    Private Sub stn_NetworkStatus()
        UpdateRates(True)
    End Sub
    Private Sub stn_Run1Run2Changed()
        ' Reuses the contact-deleted reset; its arguments are not read there, so empty values are
        ' passed.
        stn_ContactDeleted("", 0, "")
    End Sub
    ''' <summary>
    ''' Builds hourly goals from an earlier contest's log and stores them in the GOAL lookup table.
    ''' </summary>
    Private Sub stn_SelectedContestNR(NR As Long)
        Dim db = New AnyDatabase(dbname)
        Dim sql As New System.Text.StringBuilder
        Dim FirstJDay As Integer
        Dim SqlString As String
        Try
            db.OpenConnection()

            SqlString = "Select * from dxlog where ContestNr = " & NR & " order by TS limit 1"

            Using rdr As SQLite.SQLiteDataReader = db.ExecuteQuery(SqlString)
                ' FirstJDay is the day of year of the contest's first QSO minus one, so that first
                ' day counts as day 1. A negative value means no QSO was found.
                FirstJDay = FirstQSOJulianDate(rdr) - 1
            End Using

            If FirstJDay < 0 Then
                MsgBox("No QSOs in the selected contest", vbExclamation)
                Exit Sub
            End If

            ' The existing GOAL rows are removed before the new ones are read, so the import
            ' replaces the goals instead of merging them.
            AdminDb.LookupTable.DeleteByType("GOAL")
            With sql
                ' Groups the contest's QSOs by day of year and UTC hour from TS. strGoalBand is
                ' inserted between the contest filter and the GROUP BY.
                .Append("Select strftime('%j', TS) as jdate, strftime('%H', TS) as hr,")
                .Append("count(strftime('%j', TS) || strftime('%H', TS)) as count ")
                .Append("from DXLog where ContestNr=")
                .Append(CStr(NR))
                .Append(strGoalBand)
                .Append("Group by (strftime('%j', TS) || strftime('%H', TS)) ")
                .Append("Order by (strftime('%j', TS) || strftime('%H', TS))")
            End With

            Using rdr As SQLite.SQLiteDataReader = db.ExecuteQuery(sql.ToString)
                While rdr.Read
                    ' The key is the relative day followed by a two-digit hour, matching the "dhh"
                    ' form used by EditGoals. Example: first QSO on day 300 gives FirstJDay 299,
                    ' so QSOs on day 301 at hour 14 are stored as "214" with their count.
                    AdminDb.LookupTable.InsertInto("GOAL", String.Format("{0}{1}", Format(Val(rdr("jdate")) - FirstJDay, "0"), Format(Val(rdr("hr")), "00")), rdr("Count"))
                End While
            End Using
            ' Called directly rather than through BeginInvoke, so this message goes straight into
            ' the message box.
            MessageArrived("Goals imported successfully", Color.Black)

        Catch ex As Exception
            HandleError(ex, "")
        Finally
            ' The connection is closed in Finally, so it is released after the early "no QSOs"
            ' exit and after errors too.
            db.Close()
            db = Nothing
        End Try
    End Sub
    Private Sub stn_ShowRatesFromLog(TS As Date)
        DisplayChartLogDate(TS)
    End Sub
    Private Sub stn_ForceInfoWinUpdate()
        UpdateRates(True)
    End Sub
    Private Sub stn_SpotAtFrequency(ps As PacketSpot, RadioNr As Integer, noSCP As Boolean, useCachedMultCount As Boolean)
        ' Spot events may arrive on another thread; the beverage direction for that radio is set
        ' on the UI thread.
        InvokeIfRequired(Me, Sub()
                                 SetBeverageDirection(RadioNr, ps)
                             End Sub)
    End Sub

    Private Sub stn_SpotSelected(p As PacketSpot, RadioNr As Integer, MakeActive As Boolean)
        InvokeIfRequired(Me, Sub()
                                 SetBeverageDirection(RadioNr, p)
                             End Sub)
    End Sub

    Private Sub stn_WindowFocusSwapped(ByRef RadioNR As Integer)
        ct = Station.FocusContact
        ' Passes the focused contact's current callsign as both the old and new value, which
        ' re-runs call-change handling for the newly focused radio.
        ct.CallChanged(ct.CallSign, ct.CallSign)
    End Sub
    Private Sub stn_WWVArrived(ByRef WWVStr As String)
        If IsReadyToProcessInvokeCalls(Me) Then
            ' WWV text is posted to the UI thread and dropped when the window cannot take invoke
            ' calls yet.
            BeginInvoke(New WWVMessageArrivedDelegate(AddressOf WWVMessageArrived), WWVStr)
        End If
    End Sub

    Delegate Sub WWVMessageArrivedDelegate(ByVal WWVStr As String)
    Private Sub WWVMessageArrived(ByVal WWVStr As String)
        WWVCtl.Text = WWVStr
    End Sub
    Private Sub SetGoal_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles SetGoal.Click
        Try
            ' The radio timeout is suspended before the modal dialog, which blocks until the
            ' import dialog closes. Goals and rates are then reloaded so the chart reflects the
            ' import.
            Station.ActiveRadio.SuspendRadioTimeout()
            ImportGoals.ShowDialog()
            LoadGoalArray()
            UpdateRates(True)
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub

    Private Sub EditGoals_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles EditGoals.Click
        Try
            ' After the lookup table is edited, goals are reloaded, rates redrawn and focus
            ' returned to the main window.
            EditALookUpTable("Change QSO Goals by Hour", "Goal", "Hour (dhh)", "Goal (Q's)", , True)
            LoadGoalArray()
            UpdateRates(True)
            SetFocusMain()
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub
    Private Sub Label1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Label1.Click
        SetFocusMain()
    End Sub
    Public Sub mnu_Help_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_Help.Click
        ShowHelp()
    End Sub
    Public Sub mnu_ViewShowSpots_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewShowSpots.Click
        ' Opens a page built with the station's own callsign as a query value.
        ShowPage("http://www.reversebeacon.net/dxsd1/dxsd1.php?f=0&c=" & Station.MyCall & "&t=dx")

    End Sub
    ''' <summary>
    ''' Each view toggle below saves its checked state under a fixed setting key, then re-lays out
    ''' the visible controls.
    ''' </summary>
    Public Sub mnu_ViewCallframeSpot_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewCallframeSpot.Click
        Call SaveCYRETECSetting("CallframeSpotVisible", mnu_ViewCallframeSpot.Checked)
        HideShowControls()
    End Sub
    Public Sub mnu_ViewCountryInfo_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewCountryInfo.Click
        Call SaveCYRETECSetting("CountryInfoVisible", mnu_ViewCountryInfo.Checked)
        HideShowControls()
    End Sub
    Public Sub mnu_ViewMessages_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewMessages.Click
        Call SaveCYRETECSetting("MessagesVisible", mnu_ViewMessages.Checked)
        HideShowControls()
        ' Resizes the window from NextTop after the controls are re-laid out, plus a 40-pixel
        ' margin.
        Me.Height = NextTop + 40
    End Sub
    Public Sub mnu_ViewWWVMessages_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewWWVMessages.Click
        Call SaveCYRETECSetting("WWVMessagesVisible", mnu_ViewWWVMessages.Checked)
        HideShowControls()
    End Sub
    ''' <summary>
    ''' The rate toggles only change what is computed, so they redraw the rates rather than the
    ''' layout.
    ''' </summary>
    Public Sub mnu_ViewNetworkedRate_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewNetworkedRate.Click
        Call SaveCYRETECSetting("ViewNetworkedRate", mnu_ViewNetworkedRate.Checked)
        UpdateRates(True)
    End Sub
    Public Sub mnu_ViewBandRate_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewBandRate.Click
        Call SaveCYRETECSetting("ViewBandRate", mnu_ViewBandRate.Checked)
        UpdateRates(True)
    End Sub
    Public Sub mnu_ViewSunriseSunset_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewSunriseSunset.Click
        Call SaveCYRETECSetting("SunriseSunsetVisible", mnu_ViewSunriseSunset.Checked)
        HideShowControls()
    End Sub
    Public Sub mnu_ViewGoals_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles mnu_ViewGoals.Click
        Call SaveCYRETECSetting("ChartGoalsVisible", mnu_ViewGoals.Checked)
        HideShowControls()
        UpdateRates(True)
    End Sub
    Private Sub mnu_ViewQSOTimers_Click(sender As Object, e As EventArgs) Handles mnu_ViewQSOTimers.Click
        Call SaveCYRETECSetting("QSOTimersVisible", mnu_ViewQSOTimers.Checked)
        HideShowControls()
    End Sub

    ''' <summary>
    ''' The goal chart handlers set the chart interval in minutes (20, 30 or 60) and force a redraw
    ''' for the current time.
    ''' </summary>
    Private Sub GoalsChart20Min_Click(sender As Object, e As EventArgs) Handles GoalsChart20Min.Click
        SetCheckMark(20)
        UpdateGoalGraph(GMTNow, True)
    End Sub

    Private Sub GoalsChart30Min_Click(sender As Object, e As EventArgs) Handles GoalsChart30Min.Click
        SetCheckMark(30)
        UpdateGoalGraph(GMTNow, True)
    End Sub

    Private Sub GoalsChart60Min_Click(sender As Object, e As EventArgs) Handles GoalsChart60min.Click
        SetCheckMark(60)
        UpdateGoalGraph(GMTNow, True)
    End Sub
    ''' <summary>
    ''' These handlers store the timer option read by stn_GMTTimer: 0 count down, 1 count up, 2
    ''' cumulative, 3 all radios all stations, 4 this station, 5 left radio, 6 right radio.
    ''' </summary>
    Private Sub OffTimeCountDown_Click(sender As Object, e As EventArgs) Handles OffTimeCountDown.Click
        SetTimerCheckMark(0)
    End Sub
    Private Sub OffTimeCountUp_Click(sender As Object, e As EventArgs) Handles OffTimeCountUp.Click
        SetTimerCheckMark(1)
    End Sub
    Private Sub OffTimeCumulative_Click(sender As Object, e As EventArgs) Handles OffTimeCumulative.Click
        SetTimerCheckMark(2)
    End Sub

    Private Sub QsoTimerAllRadioAllStation_Click(sender As Object, e As EventArgs) Handles QsoTimerAllRadioAllStation.Click
        SetTimerCheckMark(3)
    End Sub
    Private Sub QsoTimerThisStation_Click(sender As Object, e As EventArgs) Handles QsoTimerThisStation.Click
        SetTimerCheckMark(4)
    End Sub

    Private Sub QsoTimerLeftRadio_Click(sender As Object, e As EventArgs) Handles QsoTimerLeftRadio.Click
        SetTimerCheckMark(5)
    End Sub

    Private Sub QsoTimerRightRadio_Click(sender As Object, e As EventArgs) Handles QsoTimerRightRadio.Click
        SetTimerCheckMark(6)
    End Sub
    ''' <summary>
    ''' The contacts and points menu items act as a pair: unchecking one checks the other and runs
    ''' its handler, so exactly one of them ends up checked. Each sets the rate label and redraws
    ''' rates and the goal graph.
    ''' </summary>
    Private Sub mnu_contacts_Click(sender As Object, e As System.EventArgs) Handles mnu_contacts.Click
        If mnu_contacts.Checked Then
            mnu_points.Checked = False
            SaveCYRETECSetting("ShowQSOPoints", True)
            SetRateChartToolTip()
            RateLabel.Text = "Q's - 10, 100, 60m, 0m"
            UpdateRates(False)
            UpdateGoalGraph(GMTNow, True)
        Else
            mnu_points.Checked = True
            mnu_points_Click(mnu_points, New System.EventArgs)
        End If
    End Sub
    Private Sub mnu_points_Click(sender As Object, e As System.EventArgs) Handles mnu_points.Click
        If mnu_points.Checked Then
            mnu_contacts.Checked = False
            SaveCYRETECSetting("ShowQSOPoints", False)
            SetRateChartToolTip()
            RateLabel.Text = "Points - 10, 100, 60m, 0m"
            UpdateRates(False)
            UpdateGoalGraph(GMTNow, True)
        Else
            mnu_contacts.Checked = True
            mnu_contacts_Click(mnu_contacts, New System.EventArgs)
        End If
    End Sub
    Private Sub StationFreq_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles StationFreq.MouseDown
        ' MouseButtons values are bit flags; dividing by &H100000 gives 1 for the left button and
        ' 2 for the right.
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub
    ''' <summary>
    ''' Takes the button number directly instead of MouseEventArgs and has no Handles clause here.
    ''' </summary>
    Private Sub StationList_MouseDown(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        HandleButton(Button)
    End Sub
    Private Sub StationName_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles StationName.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub
    Private Sub StationOperator_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles StationOperator.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub
    Private Sub Status_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles Status.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub
    Private Sub RatesFrame_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles RatesFrame.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub
    Private Sub MsgTextBox_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles MsgTextBox.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub
    Private Sub Op_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles OperatorCallsign.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub
    Private Sub Label1_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub
    Private Sub BandChangelbl_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles BandChangelbl.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub

    Private Sub BandChanges_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles BandChanges.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub

    Private Sub InfoWindow_MouseDown(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        HandleButton(Button)
    End Sub

    ''' <summary>
    ''' A right click (2) does nothing; every other button returns focus to the main window.
    ''' </summary>
    Private Sub HandleButton(ByRef Button As Short)
        Select Case Button
            Case 2
            Case Else
                SetFocusMain()
        End Select
    End Sub
    Private Sub BandChanges_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BandChanges.KeyPress
        ' KeyAscii is always set to 0, so each key press is marked handled and swallowed. The
        ' band-change label then hands focus back to the main window.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        KeyAscii = 0
        SetFocusMain()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Swallows every key press so the message box cannot be edited by typing, while keeping focus
    ''' in the box.
    ''' </summary>
    Private Sub MsgTextBox_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MsgTextBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub InfoWindow_KeyDown(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        FormSetFocusOnKeyDown(eventSender, eventArgs)
    End Sub
#End Region
End Class
End Namespace
