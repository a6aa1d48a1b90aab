' Runs the load-time setup of an entry window, and flashes the window's status strip when it is
' tuned. The load handler counts the open entry windows to decide whether this one is window 1
' (the main window) or window 2 (the second radio), and the two take different paths. Window 1
' starts the shared singletons, station, ports, CW keying and loaded files, and may create window
' 2. Window 2 takes the station and score that window 1 already built. Both then read per-radio
' settings, build timers and attach raw keyboard input, and a Finally block always shows the form
' and restores its saved placement. HighlightThisEntryWindowForQSY colours the strip and restarts
' QSYHighlighterTimer, and the timer's tick puts the normal colour back.
Imports System.Collections.Concurrent
Imports System.Math
Imports System.Data.SQLite
Imports NorveNix
Imports AlleRel
Imports TRXServer

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "Form-level Variables and Objects"

#End Region

#Region "Timers"
#End Region

#Region "Menu Items"

#End Region

#Region "Timers"

#End Region

#Region "Current Contact Clicks"


#End Region


    'Multi-op

    '*************************************************
    'Form Events
    '*************************************************
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Counts the forms named "EntryWindow", this one included, so a count of 1 means no other
        ' entry window is open yet.
        Dim EntryWindowCount As Short
        Dim frm As Form

        ' The outer Try catches failures that happen before the traced block, such as in the skeds
        ' delete or the localization call.
        Try

            If IsRuntime() = False Then
                KillAllPridaVos()
            End If


            'Retrieve language strings
            Localization.SetLocalStrings(Me, False)

            ' Runs on every window load and drops sked rows older than 14 days; SQLite's
            ' date('now','-14 day') gives the cutoff date that time is compared with.
            AlleRelCommon.DXLogDb.ExecuteNonQuery("delete from skeds where time < date('now','-14 day')")

            ' The Using block ends the performance trace however the block is left, including the
            ' Exit Sub paths below.
            Using PerformanceTraceHelper.LogStart("EntryWindow.Main_Load, RadioNr:{0}", RadioNr)
                Try
                    ' End stops the whole process at once, so a load that starts during shutdown
                    ' goes no further.
                    If CWIFMain.IsShuttingDown Then
                        End
                    End If

                    Cursor.Current = Cursors.WaitCursor

                    AppStyler = AlleRelCommon.AppStyles

                    'clear values for F5-F12 contacts
                    AlleRelCommon.ClearUDCvariables()

                    For Each frm In My.Application.OpenForms
                        If frm.Name = "EntryWindow" Then EntryWindowCount += 1
                    Next

                    ' Window 1 owns the one-time station startup; window 2 reuses the result in
                    ' the Else branch.
                    If EntryWindowCount = 1 Then    'This is the main entry window 
                        RadioNr = 1
                        MainEntryWindow = Me

                        If CWIFMain.IsShuttingDown Then
                            Exit Sub
                        End If

                        ' The shared lock makes this startup run for one window at a time, and the
                        ' SingletonsInitialized flag lets the singletons be built only once.
                        SyncLock AlleRelCommon.GlobalEntryWindowStartUpSyncObject
                            If Not SingletonsInitialized Then
                                InitializeSingletonClasses()
                            End If
                            Program_Initialize()

                            stn = AlleRelCommon.Station

                            ' Any stored value other than "true", ignoring case, leaves multi-op
                            ' off.
                            Dim myString As String = GetCYRETECSetting("MultiOp Mode", "False")
                            AlleRelCommon.IsMultiUser = (UCase(myString) = "TRUE")

                            stn.Initialize()

                            SetupTitleBarService()

                            LastRadioFreq = 0

                            AlleRelCommon.QTCMode = "QSO"

                            If AlleRelCommon.IsSO1V Then
                                CallSign.AccessibleName = "Call"
                            Else
                                CallSign.AccessibleName = "A Call"
                            End If

                            ' Each saved tick is read with the control's current state as the
                            ' default, and only the text "TRUE", ignoring case, turns it on; the
                            ' GMT tick and the sent-CW tick are read from different sections.
                            ShowGMTTime.Checked = (UCase(AlleRelCommon.ReadSetting("EntryWindow1", "ShowGMTTime", ShowGMTTime.Checked)) = "TRUE")
                            DisplaySentCWToolStripMenuItem.Checked = (UCase(AlleRelCommon.ReadSetting("EntryWindow0", "ShowSentCW", DisplaySentCWToolStripMenuItem.Checked)) = "TRUE")
                            AlleRelCommon.DisplaySentCWInEntryWindow = DisplaySentCWToolStripMenuItem.Checked

                            TimeBox.Visible = ShowGMTTime.Checked
                            SetTimeBox()
                            SetAntBox()

                            AlleRelCommon.CreateKeysDictionary()
                            ' The callsign dictionary is loaded only when the station call equals
                            ' this literal.
                            If AlleRelCommon.Station.MyCall = "XX1TEST" Then
                                Load_Callsign_Dictionary()
                            End If
                        End SyncLock

                        If RadioNr = 1 Then CPULoadTimer.Enabled = False

                        'Could be second radio window openning

                    Else
                        ' Window 2 builds no station state of its own; it takes what window 1
                        ' already built.
                        RadioNr = 2

                        ' The score labels are filled from the existing Score object, or blanked
                        ' when there is none yet.
                        If Not IsNotObject(Score) Then
                            ToolStripStatusLabel2.Text = Score.ScoreBreakdown()
                            ToolStripStatusLabel3.Text = Score.ScoreString & ""
                        Else
                            ToolStripStatusLabel2.Text = ""
                            ToolStripStatusLabel3.Text = ""
                        End If

                        RepeatIcon1.Text = ""
                        IsTwoWindow = True
                        SO2RWindow = Me

                        stn = AlleRelCommon.Station
                        ' Applies the current contest to this window by hand, because window 2
                        ' skips the startup that does this for window 1.
                        stn_ContestChanged(stn.CurrentContest, True)

                        CallSign.AccessibleName = "B Call"
                        SetupTitleBarService()
                        TimeBox.Visible = False

                    End If

                    ' Binds ct to the current contact of this window's radio; window 1 binds it
                    ' again after its ports are set up.
                    ct = AlleRelCommon.Station.CurrentContact(RadioNr)

                    ' Wipes the entry fields so that both windows start from an empty contact.
                    mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs)

                    aNIMB =
                        New NonIntrusiveMsgBox(Me, 0, 10000, False)

                    ' A fixed default size and position; the saved values restored in the Finally
                    ' block replace them.
                    Me.Height = 306
                    Me.Width = 500
                    Me.Top = 300
                    Me.Left = 0

                    ' The CW interface is started once, by window 1.
                    If RadioNr = 1 Then CWIFStart()
                    AppStyler_ColorsChanged()

                    ConfigureControls()

                    ' The ticks of the settings; the call-history tick before the contest's call
                    ' history turns it on or off below, since its click handler toggles the tick.
                    mnu_ConfigCallHistoryLookup.Checked = AlleRelCommon.IsCallHistoryLookup
                    mnu_ConfigSpotAllQs.Checked = AlleRelCommon.IsSpotAllNonRunQSOs

                    ' Function keys and the call-history lookup are loaded once, by window 1, for
                    ' both windows.
                    If RadioNr = 1 Then
                        LoadFunctionKeysAndFiles(False)

                        EnableDisableCallHistoryLookup()
                    End If

                    Me.Hide()


                    GMTTimer = New Timer
                    RepeatTimer = New Timer

                    ScheduleTimer = New Timer
                    ScheduleTimer.Enabled = False

                    LoggerAudioTimer = New Timer
                    LoggerAudioTimer.Enabled = False
                    LoggerAudioTimer.Interval = 50

                    RepeatTimer.Interval = 1800
                    ' The repeat timer's Tag holds a string, starting at "-1".
                    RepeatTimer.Tag = "-1" 'timer.tag is an object, we need a string

                    CurrentCQCounter = 1
                    MaxCQEndTime = 0

                    GMTTimer.Interval = 1000
                    ScheduleTimer.Interval = 100

                    QSYHighlighterTimer = New Timer
                    QSYHighlighterTimer.Interval = 1000
                    QSYHighlighterTimer.Enabled = False

                    MorseRunnerStartTimer = New Timer

                    mnu_EditCurrentContact.Visible = False
                    IsRecordQSOs = False    'Setting default value here since Train menu was moved to a main menu item

                    windowsdown = False

                    SaveCYRETECSetting("Record QSOs", IsRecordQSOs)

                    ' The layout and band-button settings are stored per radio, with a key suffix
                    ' such as "EntryWinLayout_2"; CInt accepts the &H hex form of the default
                    ' string.
                    EntryWinLayout = CInt(GetCYRETECSetting("EntryWinLayout_" & CStr(RadioNr), "&Hf"))
                    Me.IsBandButtonLeftClickEnabled = UCase(GetCYRETECSetting("BandPanelButtonLeftClickEnabled_" & CStr(RadioNr), "False")) = "TRUE"
                    AlleRelCommon.IsSaveSpotsToDatabase = UCase(GetCYRETECSetting("IsSaveSpotsToDatabase", CStr(False))) = "TRUE"
                    AlleRelCommon.IsRemoveBustedSpots = UCase(GetCYRETECSetting("IsRemoveBustedSpots", CStr(False))) = "TRUE"
                    AlleRelCommon.IsStringDistanceTwo = UCase(GetCYRETECSetting("IsStringDistanceTwo", CStr(False))) = "TRUE"
                    ' CByte throws on text that is not a number from 0 to 255, and the Catch below
                    ' then sends the error to HandleError.
                    AlleRelCommon.ScpTelnetCallThreshold = CByte(GetCYRETECSetting("ScpTelnetCallThreshold", CStr(1)))


                    BandButtonLeftClickEnabled.Checked = Me.IsBandButtonLeftClickEnabled

                    If RadioNr = 0 Then
                        RadioNr = 1
                    End If

                    SetUpSecondEntryWindow()

                    InitializeMenusAndOptions()

                    'Let's turn this off for now...
                    If AlleRelCommon.IsSO2R Then
                        ' In SO2R, dual receive is forced off and the off value is saved, so it
                        ' also stays off on the next start.
                        AlleRelCommon.IsDualRx = False
                        SaveCYRETECSetting("Dual Rx", AlleRelCommon.IsDualRx)
                    End If

                    mnu_ConfigRun2.Checked = AlleRelCommon.IsRun2
                    mnu_ConfigDontAutoSP.Checked = AlleRelCommon.IsDontAutoSP
                    mnu_ConfigDoNotRunCq.Checked = AlleRelCommon.IsDontRunCQ
                    IsVFOBWarn = False                  'Reset here until a better solution is found
                    mnu_ConfigDontWorkNonMults.Checked = AlleRelCommon.IsDontWorkNonMults

                    ' RepeatMode's font is fetched twice through CreateOrGetFont, and RunLabel
                    ' then takes RepeatMode's size in points.
                    RepeatMode.Font = AppStyles.CreateOrGetFont(RepeatMode.Font, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
                    RepeatMode.Font = AppStyles.CreateOrGetFont(RepeatMode.Font, CType(-1, FontStyle))
                    RunLabel.Font = AppStyles.CreateOrGetFont(RunLabel.Font, RepeatMode.Font.SizeInPoints)
                    RepeatMode.Visible = False

                    If RadioNr = 1 Then
                        GMTTimer.Enabled = True

                        DeleteSpotTimer.Enabled = True
                        StatsTimer.Enabled = True

                        If CWIFMain.IsShuttingDown Then
                            Exit Sub
                        End If

                        ' The port manager instance and its settings must be ready before the CW
                        ' setup below, which reads CWAdjPortAddress and CWPortFor from it.
                        AlleRelCommon.CYRETECPorts = CYRETECPortManager.GetInstance()

                        AlleRelCommon.CYRETECPorts.GetSettings()

                        ct = AlleRelCommon.Station.CurrentContact(RadioNr)

                        ' Handles pending window messages so that the form can repaint before the
                        ' slower port and radio work.
                        System.Windows.Forms.Application.DoEvents()

                        AlleRelCommon.Station.SetXmit(False, "")

                        ShowStatus(AlleRelCommon.Station.MyCall & " - " & AlleRelCommon.Station.Name, False, False, RadioNr, False)

                        ' When two-window mode is on and no second window exists yet, window 1
                        ' creates it; it is shown further down, and its own load then counts two
                        ' windows and takes the window-2 path.
                        If AlleRelCommon.IsTwoWindow AndAlso IsNotObject(AlleRelCommon.SO2RWindow) Then
                            AlleRelCommon.SO2RWindow = New EntryWindow
                        End If

                        ' Contest word spacing sets a gap of 6 instead of 7.
                        If AlleRelCommon.IsContestWordSpacing Then
                            CW.CWPort.ContestWordSpacing = 6
                        Else
                            CW.CWPort.ContestWordSpacing = 7
                        End If

                        CW.CWPort.CWWindowOpen(False)

                        CW.CWPort.CWPort = AlleRelCommon.Station.leftRadio.CWPortSelection()
                        CW.CWPort.CWPortAddress = AlleRelCommon.CYRETECPorts.CWAdjPortAddress(AlleRelCommon.Station.leftRadio.RadioNr)

                        ' The PTT delay is copied only when a port object exists for this radio;
                        ' otherwise the CW port keeps its current delay.
                        If IsNotObject(AlleRelCommon.CYRETECPorts.CWPortFor(RadioNr)) = False Then
                            CW.CWPort.PTTDelay = AlleRelCommon.CYRETECPorts.CWPortFor(RadioNr).PTTDelay
                        End If

                        CW.CWPort.Initialize(0)
                        AlleRelCommon.CYRETECPorts.SetRTSDTR()

                        ' The weight setting is a percentage, so a CWWeight of 50 gives 0.5.
                        CW.CWPort.Weight = CWWeight / 100
                        ' The CW speed is saved under "CW Speed 1" with a default of 30, kept on
                        ' the left radio, and then pushed to both the CW port and the keyer.
                        AlleRelCommon.Station.leftRadio.CWSpeed = CShort(GetCYRETECSetting("CW Speed 1", CStr(30)))
                        CW.CWPort.wpm = AlleRelCommon.Station.leftRadio.CWSpeed
                        CW.CWPort.WinkeyObj.SetManualSpeed(AlleRelCommon.Station.leftRadio.CWSpeed)

                        LoadWindows()

                        AlleRelCommon.Station.rightRadio.InitializeParallelPort()
                        AlleRelCommon.Station.leftRadio.InitializeParallelPort()

                        AlleRelCommon.Station.ClearPTT()
                        ShowStatus(Me("DBFOR") & AlleRelCommon.Station.MyCall, False, False, RadioNr, False)

                        ' With the station call equal to this literal and no matching marker text
                        ' file next to the program, the change-station dialog opens at startup.
                        If IsFilePathValid(My.Application.Info.DirectoryPath & "\I am WZ1ZZZ.txt") = False And AlleRelCommon.Station.MyCall = "WZ1ZZZ" Then
                            mnu_ToolsChangeStation_Click(mnu_ToolsChangeStation, New System.EventArgs)
                        End If
                        mnuToolTune.Checked = False

                        ' Multi-op setup is skipped when shutdown has already begun.
                        If IsMultiUser = True And CWIFMain.IsShuttingDown = False Then
                            SetUpMultiOp()  'Go config multi-op options if configured
                        End If

                        ScheduleTimer.Enabled = True

                        'Need to fix these for Non-Duelling CQ mode...
                        If AlleRelCommon.IsDuelingCQs = True Then
                            ' Dueling CQs win over CQ repeat when both are on; with neither on,
                            ' both indicators are blank.
                            RepeatMode.Text = "D"
                            RepeatIcon1.Text = "P"
                        ElseIf AlleRelCommon.IsCQRepeat = True Then
                            RepeatMode.Text = "R"
                            RepeatIcon1.Text = "P"
                        Else
                            RepeatMode.Text = ""
                            RepeatIcon1.Text = ""
                        End If

                        PlaceWindowControls()

                        If AlleRelCommon.IsTwoWindow = True Then
                            ' The second window is shown only after this window's controls are
                            ' placed, so its own load runs after window 1's setup.
                            AlleRelCommon.SO2RWindow.Show()
                            ' Showing it selected its first box, which made it the focus window; the start's
                            ' keyboard stays with this window, which SetFocusMain below gives it to.
                            AlleRelCommon.Station.FocusWindowNr = RadioNr
                        End If

                        mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs)

                        ' The rotor manager is created once, by window 1.
                        AlleRelCommon.RotorMgr = New RotorManager
                        SetCutNumberStyle()
                        ' CTY data is not loaded for the four contests named here.
                        If Not (stn.CurrentContest.Name = "DZCUP" OrElse stn.CurrentContest.Name = "GCUP" OrElse stn.CurrentContest.Name = "CQM" OrElse stn.CurrentContest.Name = "RRTCT") Then
                            If IsLoadCTYDATVersion() Then
                                LoadCtyData(True)
                            End If
                        End If

                        ' These flags ask for a log database to be created or opened at startup;
                        ' each is cleared after use so the request runs once, and creating a new
                        ' one is followed by the change-station dialog.
                        If AlleRelCommon.CreateNewDXLogDB = True Then
                            mnu_FileCreate_Click(New System.Object, New System.EventArgs)
                            AlleRelCommon.CreateNewDXLogDB = False
                            mnu_ToolsChangeStation_Click(New System.Object, New System.EventArgs)
                        End If

                        If AlleRelCommon.OpenExistingDXLogDB = True Then
                            mnu_FileOpen_Click(New System.Object, New System.EventArgs)
                            AlleRelCommon.OpenExistingDXLogDB = False
                        End If

                    Else
                        ' Window 2 enables only the stats and GMT timers, and places its controls
                        ' across the width that window 1's placing gave it.
                        StatsTimer.Enabled = True
                        SetUpSecondEntryWindow()
                        ' Its rows across the width the first placing gave it, as window 1 places them above.
                        PlaceWindowControls()
                        LoadRecentContests()
                        AlleRelCommon.Station.SetXmit(False, "")

                        If MyRadio().IsNoRadio Then RadioInterrupt() 'setup interrupt driven when no radio

                        'Start the clocks
                        GMTTimer.Enabled = True
                    End If

                    ' Need to load Digital Reader's default ports now.  Prior loading didn't work well...
                    If AlleRelCommon.IsSO2R Then
                        ' In SO2R each window reads its own reader settings, with the second
                        ' window's keys ending in "2", and keeps its own WSJTCode form; otherwise
                        ' only reader 1 is set up.
                        Select Case RadioNr
                            Case 1
                                EnableWSJTJTDXUDPReader1 = GetCYRETECSetting("EnableWSJTJTDXUDPReader", "False")
                                EnableExternaLogginglTCP1 = GetCYRETECSetting("EnableExternalLoggingTCP", "False")
                                If EnableWSJTJTDXUDPReader1 = True Or EnableExternaLogginglTCP1 = True Then
                                    ' A reader form is created only when none exists; Show and
                                    ' then Visible = False builds the form without leaving it on
                                    ' screen.
                                    If WSJTCode1 Is Nothing Then
                                        WSJTCode1 = New WSJTCode()
                                        WSJTCode1.Initialize(1)
                                        WSJTCode1.Show()
                                        WSJTCode1.Visible = False
                                    End If
                                End If
                            Case 2
                                EnableWSJTJTDXUDPReader2 = GetCYRETECSetting("EnableWSJTJTDXUDPReader2", "False")
                                EnableExternaLogginglTCP2 = GetCYRETECSetting("EnableExternalLoggingTCP2", "False")
                                If EnableWSJTJTDXUDPReader2 = True Or EnableExternaLogginglTCP2 = True Then
                                    If WSJTCode2 Is Nothing Then
                                        WSJTCode2 = New WSJTCode()
                                        WSJTCode2.Initialize(2)
                                        WSJTCode2.Show()
                                        WSJTCode2.Visible = False
                                    End If
                                End If
                        End Select
                    Else
                        EnableWSJTJTDXUDPReader1 = GetCYRETECSetting("EnableWSJTJTDXUDPReader", "False")
                        EnableExternaLogginglTCP1 = GetCYRETECSetting("EnableExternalLoggingTCP", "False")
                        If EnableWSJTJTDXUDPReader1 = True Or EnableExternaLogginglTCP1 = True Then
                            If WSJTCode1 Is Nothing Then
                                WSJTCode1 = New WSJTCode()
                                WSJTCode1.Initialize(1)
                                WSJTCode1.Show()
                                WSJTCode1.Visible = False
                            End If
                        End If
                    End If

                    DevTools.Visible = AlleRelCommon.CYRETECDeveloper
                    RedrawBandLabels()

                    StatusStrip1.Items(0).Text = ""

                    btnRun.Checked = RunBox.Checked
                    btnSP.Checked = Not btnRun.Checked
                    btnSP.TabStop = False

                    ' errTriggered starts True, so the key handler is attached in Finally only
                    ' when the RawInput constructor returned without an error.
                    Dim errTriggered As Boolean = True
                    Try
                        _rawinput = New RawInput_dll.RawInput(Me.Handle, False)
                        errTriggered = False
                    Catch ex As ApplicationException
                        errTriggered = True
                        ' Failing to open raw input is silent unless two keyboards are configured,
                        ' in which case the user is warned.
                        If AlleRelCommon.IsTwoKeyboardsConfiged Then
                            MsgBox(Me("NO2KEYBOARDS"), vbExclamation)
                        End If
                    Finally
                        If Not errTriggered Then
                            AddHandler _rawinput.KeyPressed, AddressOf RawKeyPressed
                        End If
                    End Try

                    TogglePaintFakeCaretFunctionality(AlleRelCommon.IsPaintFakeCaretMode)

                    IsFormloadComplete = True

                    EntryWindow_Resize(Me, New System.EventArgs)

                    BearingInfo.Text = Me("HDINHEREWHENENA")
                    UserInfo.Text = Me("CALLHISTHERE")

                    LoadCallStack()
                    udp = CWIFMain.UDPListener
                    ScheduleTimer.Enabled = True

                    CWSpeed.Increment = CwSpeedKeyIncr

                    ' Each window load adds its own mouse-wheel message filter for the
                    ' application.
                    System.Windows.Forms.Application.AddMessageFilter(New MouseWheelMessageFilter) 'this fixes scroll wheel crossover mixing with logger which caused weird results with open windows, one of which being the band map

                    EntryWindowIdentifier.Text = "EntryWindow" & CStr(RadioNr)

                    ' The load-complete flag is set by the last window expected: window 1 when
                    ' only one window is used, otherwise window 2.
                    If AlleRelCommon.IsSO1V Then
                        AlleRelCommon.IsEntryWindowLoadComplete = True
                    ElseIf RadioNr = 2 Then
                        AlleRelCommon.IsEntryWindowLoadComplete = True
                    End If

                    ' Operator settings, special calls, and the version and call-history checks
                    ' run once, from window 1.
                    If RadioNr = 1 Then
                        AlleRelCommon.LoadOperatorSettings(AlleRelCommon.CurrentOperator)
                        ReadSpecialCalls()
                    End If

                    CW.CWPort.IsLeadingZeroFilled = AlleRelCommon.IsLeadingZeroFilled

                    SetRepeatTime()

                    If RadioNr = 1 Then
                        CheckForNewVersion()
                        CheckForNewCallHistory()
                    End If

                    EnableDXpeditionModeToolStripMenuItem.Enabled = False
                    EnableDXpeditionModeToolStripMenuItem.Visible = False
                    mnu_MoveMultipliers.Visible = True

                    ' The window takes its first keys in the call box, as a wipe leaves it.
                    ActiveControl = CallSign
                    ' The call box is made the active control first, so SetFocusMain leaves the
                    ' keyboard there.
                    Call SetFocusMain(True)
                    Call SafeNativeMethods.PreventShutdown() 'Stop Windows 10 automatic shutdown when idle

                Catch ex As Exception
                    HandleError(ex, "", "", "")
                Finally
                    ' Runs even after an error above, so the window is always shown and its saved
                    ' placement restored.
                    MyBase.Show()
                    If IsMorseRunnerOpen() AndAlso Not IsMorseRunnerMode AndAlso RadioNr = 1 Then
                        MsgBox(Me("MORESERUNNNOTENABLED") & vbCrLf & Me("MORSERUNHDR"))
                    End If

                    ' With the simulator mode on, both radios are set to CW and the run box is
                    ' ticked.
                    If IsMorseRunnerMode = True Then
                        ' We are hitting the MorseRunner
                        'Setting modes to defaults automatically...
                        Station.leftRadio.SetMode("CW", False, True)
                        Station.rightRadio.SetMode("CW", False, True)
                        NIMBAppendTextInvoke(Me("MORESERUNNERENABLED"), Color.Black, True)
                        RunBox.CheckState = CheckState.Checked
                    End If

                    If IsMorseRunnerMode = True AndAlso RadioNr = 1 Then
                        ' frm is reused here for the simulator parameters dialog, which is modal
                        ' and shown only by window 1.
                        frm = New MorseRunnerParams
                        frm.ShowDialog()
                    End If


                    'Restore previous window position, size and state
                    RestoreFormPosition(Me, CStr(RadioNr), "")
                    ' Restored last, keyed by radio number, so the saved position, size and state
                    ' replace the fixed defaults set earlier.
                    RestoreFormSize(Me, CStr(RadioNr), "")
                    RestoreFormWindowState(Me, CStr(RadioNr), "")

                    Cursor.Current = Cursors.Default
                End Try

            End Using

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Reapplies the localized strings when the station's language changes; this call passes True,
    ''' while the load passes False.
    ''' </summary>
    Private Sub Station_LanguageChanged() Handles stn.LanguageChanged

        Localization.SetLocalStrings(Me, True)

    End Sub

    ''' <summary>
    ''' Starts a one-second highlight of the status strip, but only when the tuning indicator is on
    ''' and the station is not in SO1V mode.
    ''' </summary>
    Friend Sub HighlightThisEntryWindowForQSY()

        If AlleRelCommon.EWFreqTuningIndicator AndAlso AlleRelCommon.IsSO1V = False Then
            OnHighlightQSY(True)
            ' Stopping and starting again restarts the 1000 ms interval, so a second call 600 ms
            ' after the first moves the end of the flash to 1.6 s after the first call.
            QSYHighlighterTimer.Stop()
            QSYHighlighterTimer.Enabled = True
            QSYHighlighterTimer.Start()
        End If

    End Sub

    ''' <summary>
    ''' Puts the normal strip colour back and stops the timer, so each highlight flashes once
    ''' instead of repeating.
    ''' </summary>
    Private Sub QSYHighlighterTimer_Tick(sender As Object, e As EventArgs) Handles QSYHighlighterTimer.Tick

        If AlleRelCommon.EWFreqTuningIndicator AndAlso AlleRelCommon.IsSO1V = False Then
            OnHighlightQSY(False)
            QSYHighlighterTimer.Stop()
            QSYHighlighterTimer.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Sets the status strip to the style's highlight colour for true, or to the form back colour
    ''' for false, under the same indicator and SO1V check as its callers.
    ''' </summary>
    Private Sub OnHighlightQSY(onQsy As Boolean)

        If AlleRelCommon.EWFreqTuningIndicator AndAlso AlleRelCommon.IsSO1V = False Then
            If onQsy Then
                StatusStrip1.BackColor = AppStyler.HighlightColor
            Else
                StatusStrip1.BackColor = AppStyler.FormBackColor
            End If
        End If

    End Sub

End Class
End Namespace
