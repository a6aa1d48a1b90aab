' Drives the entry window's periodic work, its CW speed changes and its reactions to station
' events. GMTTimer_Timer is the main loop: it waits for the databases and then does per-tick
' upkeep. Only the window for radio 1 does the once-only window opening, the all-forms-loaded
' signal, the workable checks and the delayed telnet actions. The CW speed methods store a speed
' on a radio, rebuild the CW control string, update WinKey and mirror the value into the speed
' control. Station event handlers run on the UI thread through InvokeIfRequired and filter on
' RadioNr, so only the matching window reacts.
Imports NorveNix.ContextExtensions
Imports NorveNix.SharedLib
Imports NorveNix
Imports System.Runtime.CompilerServices

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "WindowsControlEvents"

    ''' <summary>
    ''' Runs on every GMTTimer tick. An exception skips the rest of this tick and goes to
    ''' HandleError, and the next tick starts again from the top.
    ''' </summary>
    Public Sub GMTTimer_Timer(ByVal sender As Object, ByVal e As EventArgs) Handles GMTTimer.Tick
        Try

            ' Until every database reports ready, nothing else runs, including opening the windows
            ' and the beacon display.
            If DBInterface.AreAllDatabasesReady = False Then Exit Sub

            ' SkedCheck fires on any tick whose local clock reads second 00, so how often it runs
            ' per minute depends on the timer interval.
            If Format(DateTime.Now, "ss") = "00" And AreWindowsLoaded Then SkedCheck()

            ' A Static local in an instance method keeps its value per form instance between
            ' ticks.
            Static WorkableCheckTicks As Integer
            If RadioNr = 1 Then
                ShowLastSpot()

                ' WorkableCheckTicks counts up to 30 and is reset on the following tick, so this
                ' block runs once every 31 ticks. Static keeps the count between ticks.
                If WorkableCheckTicks > 29 Then
                    WorkableCheckTicks = 0
                    ' Only the listed contests get the periodic check; the empty Case Else leaves
                    ' every other contest alone.
                    Select Case Station.CurrentContest.Name
                        Case "LZOPEN", "LZFIELD60", "LZDOMESTIC", "ECLIPSE", "LZBALCHIK"
                            Dim tempcontact As New Contact()
                            tempcontact.IsWorkable()

                        Case Else

                    End Select

                Else
                    WorkableCheckTicks += 1
                End If
                ' AreWindowsLoading is raised before OpenWindows and never lowered here. MsgBox in
                ' NotifyAboutCloudStorage pumps messages, so further ticks can arrive before
                ' AreWindowsLoaded is set, and the flag keeps them from opening the windows a
                ' second time.
                If AreWindowsLoaded = False Then
                    If AreWindowsLoading = False Then
                        AreWindowsLoading = True
                        OpenWindows()
                        NotifyAboutCloudStorage()
                        AreWindowsLoaded = True
                    End If
                End If

                ' Until the common flag reports completion, each tick counts the open base forms
                ' whose load has finished. The signal is raised and window 1 gets focus only when
                ' that count equals the expected total.
                If AreWindowsLoaded AndAlso (AlleRelCommon.IsAllFormsFirstLoadCompleted = False) Then
                    Dim openFormsWithCompletedLoad = Application.OpenForms.OfType(Of CYRETECBaseForm).Where(Function(form) form.IsLoadCompleted)

                    If AlleRelCommon.AllCYRETECBaseFromsLoadedCount = openFormsWithCompletedLoad.Count Then
                        stn.RaiseAllFormsFirstLoadCompleted()
                        AlleRelCommon.Station.FocusWindowNr = 1
                    End If
                End If

                ' executing any delayed actions if runnning telnet in the Entry Window's GMTTimer
                For Each executor As DelayedFormExecutor(Of TelnetClient) In {
                   AlleRelCommon.ShowTelnetBandsModesTabDelayedExecutor,
                   AlleRelCommon.ShowTelnetFiltersTabDelayedExecutor,
                   AlleRelCommon.ShowTelnetFocusPacketEntryDelayedExecutor,
                   AlleRelCommon.ShowTelnetRestoreAWindowDelayedExecutor}

                    ' An executor may be Nothing or not yet ready. A ready one runs only when a
                    ' TelnetClient form is open; otherwise it is looked at again on a later tick.
                    If executor IsNot Nothing AndAlso executor.IsReadyForExecution Then
                        Dim form As TelnetClient = Nothing
                        If TryGetFormIfOpen(form) = True Then
                            executor.Execute(form)
                        End If
                    End If

                Next
            End If


            ' The sent number is refreshed on every tick unless this radio's QSO is being
            ' re-edited or a QTC is being received or sent.
            If AlleRelCommon.ReEditRadioNr <> RadioNr And AlleRelCommon.QTCMode <> "RQTC" And AlleRelCommon.QTCMode <> "SQTC" Then SetSentNr()

            ' When the radio has no rig attached, RadioInterrupt is called each tick. In SO1V mode
            ' only the window whose radio is active calls it; the others refresh their run box and
            ' buttons instead.
            If MyRadio() IsNot Nothing Then
                If MyRadio.IsNoRadio Then
                    If AlleRelCommon.IsSO1V Then
                        If Station.ActiveRadio.RadioNr = RadioNr Then
                            RadioInterrupt()
                        Else
                            SetRunBox()
                            LoadButtons(False, False, True)
                        End If
                    Else
                        RadioInterrupt()
                    End If
                End If

            End If

            'Do not let RadioNr 2 change these.
            If RadioNr <> 2 Then mnu_ConfigCQRepeat.Checked = AlleRelCommon.IsCQRepeat
            ' These menu checks only mirror the shared flags, so letting both windows write them
            ' would make them flip back and forth.
            If RadioNr <> 2 Then _mnu_DuelingCQs_0.Checked = AlleRelCommon.IsDuelingCQs

            Station.RaiseGMTTimer()
            ShowBeacons()

            ' Any value other than the sentinel default date counts as a pending reset, and
            ' InitNewTour is called on every tick while it stays set.
            If AlleRelCommon.ResetDupesTime <> New Date(1900, 1, 1) Then InitNewTour()

            ' This is a countdown. Positive values drop by one per tick, zero clears the band
            ' panel colors once and parks the value at -1, and negative values do nothing.
            ' Example: set to 3, it goes 3→2→1→0, and the clear happens on the fourth tick.
            Select Case ClearBandPanelColorsWithTimerTickValue
                Case Is > 0
                    ClearBandPanelColorsWithTimerTickValue -= 1
                Case 0
                    ClearBandPanelColorsWithTimerTickValue = -1
                    ClearBandPanelLabelColors(False)
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs once, from the window-opening step. The warning goes to InfoWindow when it is open;
    ''' otherwise it uses a system-modal box, which blocks until dismissed.
    ''' </summary>
    Private Sub NotifyAboutCloudStorage()
        If IsLocationInCloudFolder(FilePathMgr.FolderPathUser) Then
            Dim WarningMsg = "You are storing your CYRETEC+ files in a OneDrive, 
Google Drive or Dropbox folder.
This can lead to database file corruption.  
You should run the FULL INSTALLER and reinstall CYRETEC+ outside of those folders.
No uninstall is required.  You will have to copy any .s3db (database)
files that you want to preserve to the new location.
"
            If IsWindowOpen(Of InfoWindow)() Then
                ShowMessage(WarningMsg, Color.Red)
            Else
                MsgBox(WarningMsg, MsgBoxStyle.SystemModal, "Important!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows which beacon is sending on the focus radio's frequency. Beacons rotate through 18
    ''' ten-second slots, making a three-minute cycle. When Freq is given, the focus radio is first
    ''' tuned there in CW and the display is forced regardless of the second.
    ''' </summary>
    Private Sub ShowBeacons(Optional ByRef Freq As Double = 0)
        Dim dt As DateTime = GMTNow()


        Dim sec = CShort(Second(dt))
        ' This is the slot within the three-minute cycle, from 0 to 17. Example: minute 4, second
        ' 25 gives (1*60+25)/10 = 8.5, and Int makes it slot 8.
        Dim Index = CShort(Int(((CShort(Minute(dt)) Mod 3) * 60 + sec) / 10))


        ' Without a frequency argument, work happens only on ten-second boundaries, when the slot
        ' has just changed.
        If sec Mod 10 = 0 Or Freq > 0 Then
            Dim Call7 As String
            Dim tf As Double
            If Freq > 0 Then
                tf = Freq
                ' Some radios must get the mode before the frequency and others after. This
                ' decides which of the two SetMode calls runs.
                If Station.FocusRadio.IsModeB4FrequencyRadio Then
                    Station.FocusRadio.SetMode("CW", False, True)
                End If
                Station.FocusRadio.SetFrequency(Freq, True, False, False, True)
                If Not Station.FocusRadio.IsModeB4FrequencyRadio Then
                    Station.FocusRadio.SetMode("CW", False, True)
                End If
            Else
                ' The match is exact on a Double. Any frequency other than the five listed leaves
                ' through Case Else without touching the status line.
                tf = Station.FocusRadio.Frequency
            End If
            'We need to map the freqs
            Select Case tf
                Case Is = 14100
                    Call7 = BeaconForIndex(Index)
                Case Is = 18110
                    ' Each higher frequency is one slot behind the previous one, so the same slot
                    ' shows different beacons per band. Example: slot 2 on 28200 gives 2-4 = -2,
                    ' which wraps to table entry 16, OA4B.
                    Call7 = BeaconForIndex(CShort(Index - 1))
                Case Is = 21150
                    Call7 = BeaconForIndex(CShort(Index - 2))
                Case Is = 24930
                    Call7 = BeaconForIndex(CShort(Index - 3))
                Case Is = 28200
                    Call7 = BeaconForIndex(CShort(Index - 4))
                Case Else
                    Exit Sub
            End Select

            AlleRelCommon.ShowStatus(Call7 & " " & tf & " 100w/10w/1w/100mw", False, False, RadioNr, False)
            ' A throwaway Contact is built only to get a bearing description from the beacon's
            ' call.
            Dim c As New Contact
            c.CallSign = Call7
            AlleRelCommon.ShowBearing(Call7 & " Beacon " & c.BearingDescription(), False, 0)
        End If
    End Sub

    ''' <summary>
    ''' Maps a slot to a beacon call from the 18-entry table. Negative slots wrap by adding 18, so
    ''' inputs from -18 to 17 are valid. ShowBeacons passes at most -4 to 17, and anything outside
    ''' -18..17 would throw IndexOutOfRangeException. Index is ByRef but is never modified.
    ''' </summary>
    Private Function BeaconForIndex(ByRef Index As Short) As String
        Dim BeaconIdx As Short

        If Index < 0 Then
            BeaconIdx = CShort(18 + Index)
        Else
            BeaconIdx = Index
        End If

        Return New String() {
              "4U1UN",
              "VE8AT",
              "W6WX",
              "KH6RS",
              "ZL6B",
              "VK6RBP",
              "JA2IGY",
              "RR9O",
              "VR2B",
              "4S7B",
              "ZS6DN",
              "5Z4B",
              "4X6TU",
              "OH2B",
              "CS3B",
              "LU4AA",
              "OA4B",
              "YV5B"
              }(BeaconIdx)
    End Function

    ''' <summary>
    ''' On each tick this drops spots older than MaxSpotAge. In multi-user mode it also calls
    ''' SendTime on the multi-op manager, unless the application is shutting down.
    ''' </summary>
    Private Sub DeleteSpotTimer_Tick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DeleteSpotTimer.Tick
        Try
            AlleRelCommon.PacketManager.DeleteOldSpots(AlleRelCommon.MaxSpotAge, False)

            If AlleRelCommon.IsMultiUser AndAlso AlleRelCommon.MultiOpMgr IsNot Nothing AndAlso (CWIFMain.IsShuttingDown = False) Then
                AlleRelCommon.MultiOpMgr.SendTime()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region 'Events

#Region "CW Speed"
    ''' <summary>
    ''' Lowers the CW speed by Step1. In MorseRunner mode with MorseRunner open, the active radio's
    ''' speed drops with no lower bound and is forwarded as text. Otherwise the result is clamped to
    ''' at least 8, and UseRadioNr takes precedence over ActvRadio. Example: speed 10, step 5 gives
    ''' Max(5, 8) = 8.
    ''' </summary>
    Public Sub CWPgDown(ByRef Step1 As Short, Optional ByRef ActvRadio As Boolean = True, Optional UseRadioNr As Boolean = False)
        If AlleRelCommon.IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
            Station.ActiveRadio.CWSpeed -= Step1
            CWSpeed.Value = Station.ActiveRadio.CWSpeed
            AlleRelCommon.MRInstance(RadioNr).SetCWSpeed(Station.ActiveRadio.CWSpeed.ToString)
        Else
            If UseRadioNr Then
                SetCWSpeed(Max(CShort(Station.RadioFor(RadioNr).CWSpeed - Step1), 8), True)
                Exit Sub
            End If

            If ActvRadio Then
                SetActiveCWSpeed(Max(CShort(Station.ActiveRadio.CWSpeed - Step1), 8), True)
            Else
                SetInActiveCWSpeed(Max(CShort(Station.InActiveRadio.CWSpeed - Step1), 8), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mirror of CWPgDown, capped at 98 outside MorseRunner mode. Example: speed 95, step 5
    ''' gives Min(100, 98) = 98.
    ''' </summary>
    Public Sub CWPgUp(ByRef Step1 As Short, Optional ByRef ActvRadio As Boolean = True, Optional UseRadioNr As Boolean = False)
        If AlleRelCommon.IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
            Station.ActiveRadio.CWSpeed += Step1
            CWSpeed.Value = Station.ActiveRadio.CWSpeed
            AlleRelCommon.MRInstance(RadioNr).SetCWSpeed(Station.ActiveRadio.CWSpeed.ToString)
        Else
            If UseRadioNr Then
                SetCWSpeed(Min(CShort(Station.RadioFor(RadioNr).CWSpeed + Step1), 98), True)
                Exit Sub
            End If

            If ActvRadio Then
                SetActiveCWSpeed(Min(CShort(Station.ActiveRadio.CWSpeed + Step1), 98), True)
            Else
                SetInActiveCWSpeed(Min(CShort(Station.InActiveRadio.CWSpeed + Step1), 98), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the speed of this window's radio. Only when that radio is active is the CW control
    ''' string rebuilt and WinKey updated. The string uses the typed call and reserved number, or,
    ''' with an empty call field, the last logged contact's call and sent number.
    ''' </summary>
    Public Sub SetCWSpeed(ByRef anInteger As Short, Optional ByRef ResetFocus As Boolean = True)
        Station.RadioFor(RadioNr).CWSpeed = anInteger

        If Station.ActiveRadio.RadioNr = RadioNr Then
            If Len(CallSign.Text) > 0 Then
                CWPort.SetCWControlString(Station.MyCall,
                                          Station.ActiveContact.CallSign,
                                          Station.RadioFor(RadioNr).CWSpeed,
                                          ReservedQSONumber(RadioNr), Nothing, Nothing)
            Else
                ' Inside this branch the active radio is this window's radio, so both indices name
                ' the same last contact.
                CWPort.SetCWControlString(Station.MyCall,
                                          LastContactLogged(Station.ActiveRadio.RadioNr).CallSign,
                                          Station.RadioFor(RadioNr).CWSpeed,
                                          LastContactLogged(RadioNr).SentNR, Nothing, Nothing)
            End If
        End If

        If Station.RadioFor(RadioNr).IsWinKey And Not IsNotObject(CWPort) Then If Station.ActiveRadio.RadioNr = RadioNr Then CWPort.WinkeyObj.SetWPM(anInteger)
        On Error GoTo 0

        Station.EntryWindowFor(RadioNr).CWSpeed.Value = anInteger
        If ResetFocus Then
            If Enabled Then LastControl.Focus()
        End If
        ShowStatus("CW Speed = " & CStr(Station.RadioFor(RadioNr).CWSpeed), False, False, RadioNr, False)
    End Sub

    ''' <summary>
    ''' Always targets the active radio, whichever window calls it. The control string is rebuilt
    ''' only when the active radio is also the focus radio, but the reserved number comes from this
    ''' window's RadioNr. WinKey is updated whenever the active radio uses one, without the focus
    ''' check.
    ''' </summary>
    Public Sub SetActiveCWSpeed(ByRef anInteger As Short, Optional ByRef ResetFocus As Boolean = True)
        Station.ActiveRadio.CWSpeed = anInteger

        If Station.ActiveRadio.RadioNr = Station.FocusRadio.RadioNr Then
            If Len(CallSign.Text) > 0 Then
                CWPort.SetCWControlString(Station.MyCall,
                                          Station.ActiveContact.CallSign,
                                          Station.ActiveRadio.CWSpeed,
                                          ReservedQSONumber(RadioNr), Nothing, Nothing)
            Else
                CWPort.SetCWControlString(Station.MyCall,
                                          LastContactLogged(Station.ActiveRadio.RadioNr).CallSign,
                                          Station.ActiveRadio.CWSpeed,
                                          LastContactLogged(Station.ActiveRadio.RadioNr).SentNR, Nothing, Nothing)
            End If
        End If

        If Station.ActiveRadio.IsWinKey And Not IsNotObject(CWPort) Then CWPort.WinkeyObj.SetWPM(anInteger)
        On Error GoTo 0

        Station.EntryWindowFor(Station.ActiveRadio.RadioNr).CWSpeed.Value = anInteger
        If ResetFocus AndAlso Enabled Then LastControl.Focus()

        ShowStatus("CW Speed = " & CStr(Station.ActiveRadio.CWSpeed), False, False, RadioNr, False)
    End Sub

    ''' <summary>
    ''' In SO1V mode this does nothing. Otherwise it only stores the speed and mirrors it into the
    ''' inactive radio's window; no CW port or WinKey update happens, and ResetFocus is ignored.
    ''' </summary>
    Public Sub SetInActiveCWSpeed(ByRef anInteger As Short, Optional ByRef ResetFocus As Boolean = True)
        If Not IsSO1V Then
            Station.InActiveRadio.CWSpeed = anInteger

            Station.EntryWindowFor(Station.InActiveRadio.RadioNr).CWSpeed.Value = anInteger

        End If
    End Sub

    ''' <summary>
    ''' Stores the speed on this window's own radio. The control string, WinKey call and status line
    ''' all use the active radio's speed, which matches the new value only when MyRadio is the
    ''' active radio.
    ''' </summary>
    Public Sub SetMyCWSpeed(ByRef anInteger As Short, Optional ByRef ResetFocus As Boolean = True)
        MyRadio().CWSpeed = anInteger

        If Station.ActiveRadio.RadioNr = Station.FocusRadio.RadioNr Then
            If Len(CallSign.Text) > 0 Then
                CWPort.SetCWControlString(Station.MyCall,
                                          Station.ActiveContact.CallSign,
                                          Station.ActiveRadio.CWSpeed,
                                          ReservedQSONumber(RadioNr), Nothing, Nothing)
            Else
                CWPort.SetCWControlString(Station.MyCall,
                                          LastContactLogged(Station.ActiveRadio.RadioNr).CallSign,
                                          Station.ActiveRadio.CWSpeed,
                                          LastContactLogged(Station.ActiveRadio.RadioNr).SentNR, Nothing, Nothing)
            End If
        End If

        ' Errors from the WinKey call are skipped until On Error GoTo 0 restores normal handling.
        On Error Resume Next
        If Station.ActiveRadio.RadioNr = Station.FocusRadio.RadioNr Then
            If Station.ActiveRadio.IsWinKey And Not IsNotObject(CWPort) Then CWPort.WinkeyObj.SetWPM(anInteger)
        End If
        On Error GoTo 0


        CWSpeed.Value = anInteger
        If ResetFocus Then
            If Enabled Then LastControl.Focus()
        End If
        ShowStatus("CW Speed = " & CStr(Station.ActiveRadio.CWSpeed), False, False, RadioNr, False)
    End Sub

#End Region

    ''' <summary>
    ''' Works as a toggle. With an empty entry, no stacked calls and no QTC window, it restores the
    ''' contact saved by the previous wipe. Otherwise it saves the current contact into WipedContact
    ''' and then wipes. Example: the first press clears a filled entry, and a second press brings it
    ''' back.
    ''' </summary>
    Public Sub Wipe_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Wipe.Click
        If IsNothing(ct) Then Exit Sub
        If (ct.IsEmpty And Not CallsStacked) And QTCWindow1 Is Nothing Then
            ct.CopyFrom(WipedContact)
            LoadFromContact(ct)
            SetFocusMain(True)
        Else
            WipedContact.CopyFrom(ct)
            mnu_EditWipe_Click(mnu_EditWipe, New EventArgs)

            ClearBandPanelLabelColors(True)
        End If

        ShowStatus("", False, False, RadioNr, False)
        LastControl.focus()
    End Sub

#Region "Stn Events"

    ''' <summary>
    ''' Loads a selected spot into this window on the UI thread. Only the window whose radio is the
    ''' spot's sender or primary radio reacts. Sending stops, the call and RST are prepared, the
    ''' radio switches and its mode is set, the user's partial call is restored, lookups run, and
    ''' the radio tunes only when the entry was empty.
    ''' </summary>
    Public Sub stn_SpotSelected(ByVal p As PacketSpot, radio As Integer, MakeActive As Boolean) Handles stn.SpotSelected

        InvokeIfRequired(Me, Sub()

                                 Dim FocusedRadioIsSO2RAux As Boolean
                                 Dim b4cursor As String
                                 Dim cur As Integer = 0
                                 Dim CallingCQ As Boolean = False
                                 Dim aContext As New EntryWindowContext

                                 Dim p1 As PacketSpot = p

                                 ' The SO2R state is read before ChangeOperatingRadio moves the
                                 ' focus.
                                 If AlleRelCommon.IsSO2R Then
                                     FocusedRadioIsSO2RAux = AlleRelCommon.FocusedRadioIsSO2R()
                                 End If

                                 If RadioNr <> p1.SenderOrPrimaryRadioNr Then Exit Sub
                                 EffectDueToAnyKey()
                                 ' Any CW in progress is stopped so the old message does not
                                 ' continue over the new call.
                                 CWIF.StopSending()
                                 CWIF.StopTrace()

                                 extractRSTAsNeeded(p1)

                                 aContext.MakeActive = MakeActive
                                 ' b4cursor keeps the call-field text as it was before the spot
                                 ' was applied; aContext collects flags (empty, dupe, call set
                                 ' from spot) that are used below.
                                 b4cursor = PrepareCallForQsoAsIfSpottedFromContextAndGet(p1, aContext)
                                 ' The call is the spot's: the radio going to the spot is no QSY away from it.
                                 SpotLocalCallFreq = p1.Freq

                                 ' currentCallLetters was already mangled by PrepareCallbeforeqso, we have to check callsign
                                 If IsValidCall(_inputs.CurrentCallLetters) AndAlso Not aContext.ActiveIsEmpty AndAlso Not aContext.IsDupe Then
                                     ' set RST, as spotter may know, even if we do not.
                                     aContext.SetRSTAccordingToSpotMode(Me)
                                 Else
                                     'Spot from input window
                                     If InStr(p1.SpotComment.ToUpper, "CQ") = 1 Then
                                         ' A comment starting with CQ makes the spot's CQ form
                                         ' preferred and later triggers the run-box and button
                                         ' refresh.
                                         CallingCQ = True
                                         aContext.PacketManager.PreferCqSpotOverSp(p1.CallSign)

                                         ' For radios that take mode before frequency, the spot
                                         ' call goes into the inputs only when the active entry is
                                         ' not empty and this window has focus.
                                         If Station.FocusRadio.IsModeB4FrequencyRadio Then
                                             If Not aContext.ActiveIsEmpty AndAlso Station.FocusWindowNr = RadioNr Then
                                                 Station.Inputs().CurrentCallLetters = p1.CallSign
                                             End If
                                         End If
                                     End If
                                     aContext.SetRSTAccordingToMode(Me)
                                 End If

                                 WindowsManager.ChangeOperatingRadio(RadioNr, MakeActive, FocusedRadioIsSO2RAux, True, 1)


                                 ' SSB spots get the sideband for the current band. Every other
                                 ' mode is treated as CW, and the active radio is switched too
                                 ' when it is being made active.
                                 If p1.Mode = "SSB" Then
                                     Station.FocusRadio.SetMode(BandSSB(CInt(Band())))
                                 Else
                                     Station.FocusRadio.SetMode("CW")

                                     If MakeActive Then
                                         Station.ActiveRadio.SetMode("CW")
                                     End If

                                 End If

                                 If CallingCQ Then
                                     SetRunBox()
                                     LoadButtons(False, False)
                                 End If

                                 If RadioNr = 1 Then ShowLastSpot()

                                 ' When the call field did not end up with the spot call and the
                                 ' context did not set it, the user's earlier text is put back. If
                                 ' that text is a prefix of the spot call and longer than the
                                 ' field text, the cursor is placed after it. Example: typed LZ1,
                                 ' spot LZ1ABC.
                                 If Station.Inputs(RadioNr).CurrentCallLetters <> p1.CallSign AndAlso aContext.CallDomainSetFromSpot = False Then
                                     If Station.Inputs(RadioNr).CurrentCallLetters <> b4cursor Then
                                         Station.Inputs(RadioNr).CurrentCallLetters = b4cursor
                                     End If

                                     If InStr(p1.CallSign, b4cursor) = 1 And b4cursor.Length > CallSign.Text.Length Then
                                         CallSign.Select(b4cursor.Length, 0)
                                     End If
                                 End If

                                 LoadButtons(False, False)
                                 Station.Beam = p1.Beam
                                 TakeSpots(RadioNr)
                                 DisplayBearing()

                                 LookForDupe(p1.CallSign)
                                 TakeSpots(RadioNr)
                                 DisplayBearing()

                                 CallSign.SelectionStart = CallSign.Text.Length
                                 ShowStatus($"Spot selected via {p.Source}")
                                 ShowNum()
                                 LookForDupe(p1.CallSign)
                                 ShowGridDistance()
                                 ManualPacketCmds("LOOKUP")

                                 ShowBandMap()
                                 ShowBandScope()


                                 If WindowsManager.WindowsList.Count > 0 Then
                                     WindowsManager.ChangeOperatingRadio(RadioNr, MakeActive)
                                 End If


                                 ShowCards()

                                 ' Check-window refresh is skipped once when a check preload
                                 ' raised IsDontUpdateCheckWindow. The flag is cleared right
                                 ' after, so the suppression lasts for a single spot.
                                 CallSignFilter = p1.CallSign
                                 If CheckWindow IsNot Nothing AndAlso IsDontUpdateCheckWindow = False AndAlso aContext.ActiveIsEmpty = False Then
                                     CheckWindow.UpdateCheckWindow(CallSignFilter)
                                 End If
                                 IsDontUpdateCheckWindow = False

                                 If RadioNr = LastFocusRadioNr Then ShowCQCounter()

                                 ' Only an empty entry takes the spot's frequency and tunes the
                                 ' focus radio; a filled entry keeps the radio where it is.
                                 If aContext.ActiveIsEmpty Then
                                     p1.FrequencyText = p1.Frequency
                                     Station.ActiveRadio.FrequencyText = p1.FrequencyText
                                     Station.FocusRadio.SetFrequency(p1.Frequency, True, False, False, True)
                                 End If
                             End Sub)

        End Sub

        ''' <summary>
        ''' If this is the active radio's window, the current data is saved first. Then the
        ''' operation moves to the spot's radio, and the spot is loaded as a contact with its
        ''' frequency recorded.
        ''' </summary>
        Private Sub stn_SpotSelectedForPreload(p As PacketSpot, radio As Integer) Handles stn.SpotSelectedForPreload
        InvokeIfRequired(Me, Sub()
                                 If RadioNr = AlleRelCommon.Station.ActiveRadio.RadioNr Then
                                     SaveDataToDatase()
                                 End If
                                 WindowsManager.ChangeOperatingRadio(radio, True)
                                 LoadFromContact(p.ToContact)
                                 SpotLocalCallFreq = p.Freq

                             End Sub)
    End Sub

    ''' <summary>
    ''' Only the focused window reacts. It wipes the entry, types the call and runs the same
    ''' handling as pressing space.
    ''' </summary>
    Private Sub stn_CallSelectedForPreload(S As String) Handles stn.CallSelectedForPreload
        If AlleRelCommon.Station.FocusWindowNr <> RadioNr Then Exit Sub
        mnu_EditWipe_Click(mnu_EditWipe, New EventArgs)
        CallSign.Text = S
        SpacePressed(False)
    End Sub

    Private Sub stn_CheckCallSelectedForPreload(S As String) Handles stn.CheckCallSelectedForPreload
        If AlleRelCommon.Station.FocusWindowNr <> RadioNr Then Exit Sub
        ' Raised before the text changes, so the next check-window update in stn_SpotSelected is
        ' skipped and the flag is cleared there.
        IsDontUpdateCheckWindow = True
        CallSign.Text = S
    End Sub

    Private Sub stn_CheckExchSelectedForPreload(S As String) Handles stn.CheckExchSelectedForPreload
        If AlleRelCommon.Station.FocusWindowNr <> RadioNr Then Exit Sub

        IsDontUpdateCheckWindow = True
        ' The contest's SCP box name picks which field gets the text; an unmatched name changes
        ' nothing.
        Select Case Station.CurrentContest.SCPTextBoxName
            Case "EXCHANGE1"
                Exchange1Text.Text = S
            Case "SECT"
                SectionText.Text = S
            Case "MISCTEXT"
                MiscText.Text = S
        End Select

    End Sub

    ''' <summary>
    ''' Only the window whose radio matches the event updates its call frame, starts the band panel
    ''' color countdown and checks the frequency against the license.
    ''' </summary>
    Private Sub stn_SpotAtFrequency(ByVal p As PacketSpot, radio As Integer, noSCP As Boolean, useCachedMultCount As Boolean) Handles stn.SpotAtFrequency
        InvokeIfRequired(Me, Sub()
                                 Dim p1 As PacketSpot = p
                                 If RadioNr <> radio Then Exit Sub

                                 SetCallFrameTextAndColor(p1, noSCP, useCachedMultCount)

                                 ClearBandPanelLabelColorsPerTimer()

                                 AlleRelCommon.CheckUnlicensedFrequency()
                             End Sub)
    End Sub

    ''' <summary>
    ''' Colors and fills the call frame for the spot at the frequency. Nothing clears the frame and
    ''' returns early, without raising the color event. Dupes get the dupe color. Otherwise the
    ''' first true case wins: more than one mult, one mult, not workable, then the plain color.
    ''' Example: a mult count of 2 shows the multi-mult color even when the spot is not workable.
    ''' </summary>
    Public Sub SetCallFrameTextAndColor(ByRef p As PacketSpot, noSCP As Boolean, Optional useCachedMultCount As Boolean = True)
        Dim ctmp As Short
        ' No spot at the frequency: the frame empties.
        If p Is Nothing Then
            SetCallFrame("", Nothing, False, noSCP)
            Return
        End If
        If p.IsDupe Then
            CalFrame.ForeColor = AppStyler.DupeColor
            SetCallFrame(p.CallSign, p, False, noSCP)
        Else

            If useCachedMultCount Then
                ctmp = CShort(p.CachedMultCount)
            Else
                ctmp = CShort(p.MultCount)
            End If

            Select Case True
                Case ctmp > 1
                    CalFrame.ForeColor = AppStyler.MultiMultColor
                Case ctmp = 1
                    CalFrame.ForeColor = AppStyler.MultColor
                Case Not p.IsWorkable
                    CalFrame.ForeColor = AppStyler.DupeColor
                Case p.IsDupe
                    CalFrame.ForeColor = AppStyler.DupeColor
                Case Else
                    CalFrame.ForeColor = AppStyler.QColor
            End Select
            SetCallFrame(p.CallSign, p, False, noSCP)
        End If

        stn.RaiseCallFrameOrCallSignForeColorCalculated(Me, p.CallSign, CalFrame.ForeColor, RadioNr)
    End Sub

#End Region

#Region "CW Stuf"

    ''' <summary>
    ''' Keeps the latest text reported by the CW interface.
    ''' </summary>
    Public Sub cwprt_SentCharacters(aStr As String) Handles CWIFInt.SentCharacters
        SentCharacters = aStr
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool task, with each UI step marshalled through Invoke, which waits for the
    ''' UI thread. On release, sending stops and AltT_False runs; on press, AltT_True runs; in both
    ''' cases the dot colors are reset last. FootSwitch_OnOff is written from the worker thread.
    ''' </summary>
    Public Sub StartFootSwitchPtt(FootSwitchState As Boolean)
        Task.Run(Sub()
                     Dim normfoot As New SetDotColorsDelegate(Sub() SetDotColors(False))

                     FootSwitch_OnOff = FootSwitchState
                     If FootSwitch_OnOff = False Then
                         Dim s1 As New StopSendingDelegate(AddressOf StopSending)
                         Dim aT As New AltT(AddressOf AltT_False)
                         Invoke(s1, New Object() {False, False})
                         Invoke(aT)
                     Else
                         Dim aT As New AltT(AddressOf AltT_True)
                         Invoke(aT)
                     End If

                     Invoke(normfoot)
                 End Sub)

    End Sub

    ''' <summary>
    ''' Does the same as StartFootSwitchPtt, but runs on the calling thread and takes the state from
    ''' an Object through CBool.
    ''' </summary>
    Private Sub NormFootSwitch(obj As Object)

        Dim normfoot As New SetDotColorsDelegate(Sub() SetDotColors(False))

        FootSwitch_OnOff = CBool(obj)
        If FootSwitch_OnOff = False Then
            Dim s1 As New StopSendingDelegate(AddressOf StopSending)
            Dim aT As New AltT(AddressOf AltT_False)
            Invoke(s1, New Object() {False, False})
            Invoke(aT)
        Else
            Dim aT As New AltT(AddressOf AltT_True)
            Invoke(aT)
        End If

        Invoke(normfoot)
    End Sub

#End Region


End Class
End Namespace
