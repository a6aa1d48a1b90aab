' Dispatches each keystroke that reaches a contest entry window to a logging, radio,
' spot-navigation or message action. HandleKey first deals with a few cases that ignore modifiers:
' a zero code, the left Windows key and the '=' resend. It then picks one modifier combination
' with Select Case True, testing the combinations with the most modifiers first, and within that
' combination selects on the key code. The form-level AlreadyHandled flag starts as handled; Case
' Else branches and a few pass-through keys clear it, and only branches that fall through, rather
' than Exit Sub, reach the closing step that highlights the next send button. Several keys act on
' the other radio or the other entry window, and Ctrl+Return and Ctrl+F-keys call HandleKey again
' on that other window.
Option Strict Off
Option Explicit On



Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits AlleRel.Net.CYRETECBaseForm

    ''' <summary>
    ''' KeyCode and ShiftDown are ByRef. Several branches set KeyCode to 0, so the caller receives 0
    ''' in place of the key, and the Ctrl forwarding branch passes both on to the other window's
    ''' HandleKey. HandleAll gates the last step of the plain Enter handling, which runs Enter Sends
    ''' Messages or plain logging. When HandleAll is False, an Enter that matches no typed command
    ''' does nothing beyond keeping the key marked as handled.
    ''' </summary>
    Public Sub HandleKey(ByRef KeyCode As Short, ByRef ShiftDown As Boolean, ByVal CtrlDown As Boolean, ByVal AltDown As Boolean, ByRef HandleAll As Boolean)

        Const Handled As Boolean = True 'Inhibits further processing
        Const NotHandled As Boolean = False

        ' As a Static local in an instance method, it keeps its value between calls on the same
        ' window. This lets Ctrl+S return to the frequency it left when it jumped to the split
        ' frequency. It holds 0 until the first such jump saves a value.
        Static SavedSplitFreq As Double

        ' Never changes from True, so comparing ESMstatus with it below gives the same result as
        ' testing ESMstatus itself.
        Dim WantDoESM As Boolean = True
        ' Holds whatever the latest spot search returned. TypeName of a Nothing reference is the
        ' string "Nothing", so the TypeName(SearchSpot) = "PacketSpot" tests below also act as
        ' null checks before any member of the spot is read.
        Dim SearchSpot As PacketSpot
        Dim NewFreq As Double
        ' Alt+Q uses it for whether an available-mults window has a selected spot. The re-edit
        ' path reuses it to remember whether the edited contact counted as a multiplier before it
        ' was saved.
        Dim IsInHaveSpot As Boolean = False
        Dim CallStr As String
        Dim NextButton As Short
        Dim OldFreq As Double
        Dim OldMode As String
        Dim UpArrowCode As Keys = Keys.Up
        Dim DnArrowCode As Keys = Keys.Down
        ' Holds frequency text typed into the call sign box. In the received-QTC re-edit path it
        ' holds the re-edited call sign instead. It starts as an empty string.
        Dim OldFreq2 As String = ""
        Dim aOtherCALL As String

        ' Computed once, before any branch runs, from the contact mode of this window's radio. It
        ' reflects the mode at the moment the key arrived, even if a branch changes the mode later
        ' in the same call.
        Dim ESMstatus As Boolean = ESMbyMode(ModeClass.ContactMode(RadioNr, -1))
        ' Selects which AvailableMultsAndQs window Alt+Q consults. While it stays 0, every lookup
        ' of such a window below is skipped.
        Dim WhichRadio As Short = 0

        Try
            ' AlreadyHandled is a form-level field, so its final value is still visible to other
            ' code after this method returns. The closing HighlightNextButton call also runs only
            ' while it is still True.
            AlreadyHandled = Handled 'assume handling the key is successful; unless someone sets it to False later
            ' Returning on a zero code also makes the Boolean-guarded Case expressions below
            ' sound. A guard that collapses a Case to 0 can then never match a real key.
            If KeyCode = 0 Then Exit Sub 'can't do anything

            ' The left Windows key only raises the windowsdown flag and returns; no code in this
            ' method clears that flag.
            If KeyCode = Keys.LWin Then
                windowsdown = True
                Exit Sub
            End If

            ' With one AvailableMultsAndQs window, Alt+Q uses window 1 if it is open and window 2
            ' otherwise. With two, it uses the window numbered like this entry window's radio. Any
            ' other NumAMQ leaves WhichRadio at 0.
            If NumAMQ = 1 Then
                If AMQOpen(1) = True Then
                    WhichRadio = 1
                Else
                    WhichRadio = 2
                End If
            ElseIf NumAMQ = 2 Then
                WhichRadio = RadioNr
            End If

            ' Swapping the two codes reverses every Case that tests UpArrowCode or DnArrowCode at
            ' once. For example, with reversal on, pressing Down matches UpArrowCode and runs the
            ' branches written for Up.
            If IsReverseUpDown Then
                UpArrowCode = Keys.Down
                DnArrowCode = Keys.Up
            End If

            ' Captured before any branch runs, so Ctrl+Left and Ctrl+Right compare against the
            ' radio that was active when the key arrived, even after a swap. It is set to Nothing
            ' again near the end.
            Dim ActiveRadioInterface As RadioInterface
            ActiveRadioInterface = ActiveRadio

            ' An error message stays on the status bar until the next keystroke. That keystroke
            ' clears it here, before the key itself is processed.
            If ErrorMsgDisplayedClearIt = True Then
                ErrorMsgDisplayedClearIt = False
                ShowStatus("", False, False, 1, False)
            End If

            ' Converted to text so the '=' test below works on the character produced rather than
            ' on one particular key code.
            Dim key As String = KeyCodeToUnicode(CType(KeyCode, System.Windows.Forms.Keys))

            ' '=' pressed while the CW window is not shown resends the last message
            If key = "=" AndAlso IsVisible("CWWindow") = False Then
                ' The '=' test runs before any modifier test, so no other branch in the method
                ' sees this key. In SQTC mode the resend goes through AgainButton with the last
                ' WAE string; otherwise the last message number is sent again with an empty
                ' string.
                If QTCMode = "SQTC" Then
                    SendInfo(AgainButton, LastWAEString)
                Else
                    SendInfo(LastMsg, "")
                End If
                Exit Sub
            End If

            ' Select Case True runs the first Case whose expression is True, so the order matters.
            ' Alt+Ctrl+Shift must come before Alt+Ctrl, Alt+Shift and Ctrl+Shift, and those must
            ' come before the single-modifier cases. For example, Alt+Ctrl+Down matches the
            ' Alt+Ctrl case even though AltDown alone would also be True.
            Select Case True
                Case AltDown AndAlso CtrlDown AndAlso ShiftDown
                    Select Case KeyCode
                        ' Any digit or letter is passed as its character to the bandmap of the
                        ' currently active radio. Radio numbers 0 and 1 use the left bandmap and
                        ' higher numbers the right one. If that bandmap does not exist, the key is
                        ' ignored but still counts as handled.
                        Case Keys.D0 To Keys.D9, Keys.A To Keys.Z
                            If Station.ActiveRadio.RadioNr <= 1 Then 'Bandmap QSY on keypress
                                If LeftBandMap IsNot Nothing Then
                                    LeftBandMap.RadButton_Click(ChrW(KeyCode))
                                End If
                            Else
                                If RightBandmap IsNot Nothing Then
                                    RightBandmap.RadButton_Click(ChrW(KeyCode))
                                End If
                            End If
                            Exit Sub

                        Case Keys.Home
                            MeasurePerformance()
                            Exit Sub

                        Case Keys.End
                            ' Shows audio device information from the NAudio player, passing -1 as
                            ' the device argument.
                            ShowMessage(NAudioPlayer.GetDeviceInformation(-1))
                            Exit Sub

                        ' With Option Strict Off, a Keys value And a Boolean is a bitwise And in
                        ' which True is -1 and False is 0. While IsSO1V is not True this Case
                        ' evaluates to DnArrowCode; otherwise it evaluates to 0, which never
                        ' matches because a zero KeyCode has already returned. The same guard
                        ' pattern appears on many Case lines below.
                        Case DnArrowCode And (IsSO1V <> True)
                            ' A "No more spots." message left by an earlier search is cleared
                            ' first, so any message shown afterwards belongs to this search.
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, RadioNr, False)
                            End If
                            ' Searches upward from the other radio's frequency for the next
                            ' multiplier spot, passing the other entry window's SpotOrCQ value as
                            ' the reference.
                            SearchSpot = PacketManager.MultAbove(OtherRadio.Frequency, Station.OtherEntryWindow(RadioNr).SpotOrCQ)
                            ' When both radios are on the same band and the spot found is the
                            ' CQ-Frequency marker, the search steps once more, starting from that
                            ' marker's frequency. The plain And still evaluates both comparisons,
                            ' but only after the TypeName guard has confirmed that a spot exists.
                            If (TypeName(SearchSpot) = "PacketSpot") AndAlso (BandFor(MyRadio.Frequency) = BandFor(OtherRadio.Frequency) And SearchSpot.CallSign = "CQ-Frequency") Then
                                SearchSpot = PacketManager.MultAbove(SearchSpot.Freq, "CQ-Frequency")
                            End If

                            ' If a spot is found, the other window's call frame shows its call and
                            ' the other radio's main receiver moves to it. If not, only an SO2R
                            ' setup moves the other radio to the top edge of its band for the
                            ' contest mode; the message is shown either way.
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                Station.OtherEntryWindow(RadioNr).SetCallFrame(SearchSpot.CallSign, Nothing, True, False)
                                OtherRadio.QsyMainReceiver(SearchSpot, False)
                            Else
                                If IsSO2R Then
                                    OtherRadio.SetFrequency(BandTop(OtherRadio.Frequency, Station.CurrentContest.Mode), True, False, False, True)
                                End If
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case UpArrowCode And (IsSO1V <> True)
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, RadioNr, False)
                            End If
                            ' Mirror of the Down branch, searching downward with MultBelow.
                            SearchSpot = PacketManager.MultBelow(OtherRadio.Frequency, Station.OtherEntryWindow(RadioNr).SpotOrCQ)
                            If (TypeName(SearchSpot) = "PacketSpot") AndAlso (BandFor(MyRadio.Frequency) = BandFor(OtherRadio.Frequency) And SearchSpot.CallSign = "CQ-Frequency") Then
                                SearchSpot = PacketManager.MultBelow(SearchSpot.Freq, "CQ-Frequency")
                            End If

                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                Station.OtherEntryWindow(RadioNr).SetCallFrame(SearchSpot.CallSign, Nothing, True, False)
                                OtherRadio.QsyMainReceiver(SearchSpot, False)
                            Else
                                If IsSO2R Then
                                    ' On the 3.5 and 7.0 bands in an SSB contest, the lower edge
                                    ' comes from the CW band plan instead of the SSB one. Every
                                    ' other case uses the contest mode. For example, an SSB
                                    ' contest on 7.0 with no spot below moves the other radio to
                                    ' BandBottom(frequency, "CW").
                                    If (Station.CurrentContest.Mode = "SSB") And (BandFor(OtherRadio.Frequency) = 3.5 Or BandFor(OtherRadio.Frequency) = 7.0) Then
                                        OtherRadio.SetFrequency(BandBottom(OtherRadio.Frequency, "CW"), True, False, False, True)
                                    Else
                                        OtherRadio.SetFrequency(BandBottom(OtherRadio.Frequency, Station.CurrentContest.Mode), True, False, False, True)
                                    End If
                                End If
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case Else
                            ' Any other key held with all three modifiers is left unhandled for
                            ' later processing.
                            AlreadyHandled = NotHandled
                    End Select

                Case AltDown And CtrlDown
                    Select Case KeyCode
                        Case Keys.D  'Ctrl-Alt-D allows a dump
                            CtrlAltD()

                        Case Keys.J
                            mnu_StopRotor_Click(mnu_StopRotor, New System.EventArgs())

                        Case Keys.R
                            ' Reverse CW is toggled only when the radio has a port object. The
                            ' radio codes are then rebuilt for that radio type. The radio is
                            ' switched to CW afterwards in every case, even without a port.
                            If Not IsNotObject(MyRadio.Port) Then
                                IsReverseCw(RadioNr) = Not IsReverseCw(RadioNr)
                                RadioCodes.SetUpRadioCodes(MyRadio.Port.RadioType, RadioNr)
                                If IsReverseCw(RadioNr) Then
                                    ShowStatus(Me("REVCWSEL"), False, False, RadioNr, False)
                                Else
                                    ShowStatus(Me("STDCWSEL"), False, False, RadioNr, False)
                                End If
                            End If
                            MyRadio.SetMode("CW", True, True)
                            Exit Sub

                        Case Keys.S
                            ' Toggles split on this window's radio, based on its current split
                            ' state.
                            MyRadio.SetSplit(Not MyRadio.IsSplit)
                            Exit Sub

                        Case Keys.Y
                            ' Builds a text of the left and right radios' status descriptions
                            ' separated by a blank line, reusing CallStr as a scratch string, and
                            ' shows it in the message form.
                            CallStr = Station.leftRadio.StatusDescription & ControlChars.NewLine & ControlChars.NewLine
                            CallStr = CallStr & Station.rightRadio.StatusDescription
                            MsgForm.MessageText.Text = CallStr
                            MsgForm.Show()
                            Exit Sub

                        Case Keys.F1
                            ' Ctrl+Alt+F1 to F4 map directly to DVK pulse numbers 1 to 4.
                            RecDVKPulse(1)
                            Exit Sub
                        Case Keys.F2
                            RecDVKPulse(2)
                            Exit Sub
                        Case Keys.F3
                            RecDVKPulse(3)
                            Exit Sub
                        Case Keys.F4
                            RecDVKPulse(4)
                            Exit Sub

                        Case Keys.M
                            mnu_ConfigRun2_Click(mnu_ConfigRun2, New System.EventArgs())
                            Exit Sub

                        Case Keys.OemBackslash
                            ' Moves keyboard focus to the other entry window unless
                            ' IsNeverShow2ndWindow is set. FocusWindowNr is updated before
                            ' Activate, so it already names the window being brought forward.
                            If Not IsNeverShow2ndWindow Then
                                If Me.RadioNr = 1 Then
                                    Station.FocusWindowNr = 1
                                    ForcedSO2RWindow.Activate()
                                Else
                                    Station.FocusWindowNr = 2
                                    MainEntryWindow.Activate()
                                End If
                            End If
                            Exit Sub

                        ' Matches Return only when this window is not the one re-editing a
                        ' contact; otherwise the guard evaluates to 0. The contact is
                        ' force-logged: an empty call sign does nothing, an empty comment becomes
                        ' "Forced QSO", the note editor opens, and then the contact is logged.
                        Case Keys.Return And Not (ReEditRadioNr = RadioNr)
                            If Len(CallSign.Text) = 0 Then Exit Sub
                            If Len(ct.Comment) = 0 Then ct.Comment = "Forced QSO"
                            mnu_EditNote_Click(mnu_EditNote, New System.EventArgs())
                            LogContact(True, True)
                            Exit Sub

                        Case Keys.Q
                            ' Returns to the last CQ frequency. If SO1V is off and the other radio
                            ' is already on that band, the other radio goes there. Otherwise this
                            ' radio goes there, its frame is marked CQ-Frequency if the radio
                            ' reports a CQ frequency, and outside SO2R the call sign box is
                            ' cleared. IsAltQPressed is set in both cases.
                            If Not IsSO1V AndAlso BandFor(OtherRadio.Frequency) = BandFor(LastCQFrequency) Then
                                OtherRadio.SetFrequency(LastCQFrequency, True, False, False, True)
                            Else
                                MyRadio.SetFrequency(LastCQFrequency, True, False, False, True)
                                If MyRadio.IsCQFrequency() Then
                                    SetCallFrame("CQ-Frequency", Nothing, False, False)
                                End If
                                If Not IsSO2R Then
                                    ClearCallsign()
                                End If
                            End If
                            IsAltQPressed = True

                        ' Ctrl+Alt+Down steps this radio to the next multiplier spot above, using
                        ' the call shown in the call frame as the reference.
                        Case DnArrowCode
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, 1, False)
                            End If
                            CallStr = CallFrameCall()
                            SearchSpot = PacketManager.MultAbove(MyRadio.Frequency, CallStr)
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                If SearchSpot.CallSign = CallStr Then 'We want the next logical spot in a multi/qso so remove this spot if the reference call hasn't changed
                                    SearchSpot = PacketManager.MultAbove(SearchSpot.Freq, CallStr)
                                End If
                                ' The repeated search can come back empty, so the result is
                                ' checked again before use. If nothing remains, the radio stays
                                ' where it is and only the message is shown.
                                If SearchSpot IsNot Nothing Then
                                    SetCallFrame(SearchSpot.CallSign, SearchSpot, True, False)
                                    MyRadio.QsyMainReceiver(SearchSpot, True)
                                Else
                                    Call ShowStatus("No more spots.", True, False, RadioNr, False)
                                End If
                            Else
                                ' When even the first search finds nothing, the radio is moved to
                                ' the top edge of its band for the contest mode.
                                MyRadio.SetFrequency(BandTop(MyRadio.Frequency, Station.CurrentContest.Mode), True, False, False, True)
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case UpArrowCode
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, RadioNr, False)
                            End If
                            ' Mirror of Ctrl+Alt+Down, looking for the next multiplier spot below.
                            CallStr = CallFrameCall()
                            SearchSpot = PacketManager.MultBelow(MyRadio.Frequency, CallStr)
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                If SearchSpot.CallSign = CallStr Then 'We want the next logical spot in a multi/qso so remove this spot if the reference call hasn't changed
                                    SearchSpot = PacketManager.MultBelow(SearchSpot.Freq, CallStr)
                                End If
                                If SearchSpot IsNot Nothing Then
                                    SetCallFrame(SearchSpot.CallSign, SearchSpot, True, False)
                                    MyRadio.QsyMainReceiver(SearchSpot, True)
                                Else
                                    Call ShowStatus("No more spots.", True, False, RadioNr, False)
                                End If
                            Else
                                If (Station.CurrentContest.Mode = "SSB") And (BandFor(MyRadio.Frequency) = 3.5 Or BandFor(MyRadio.Frequency) = 7.0) Then
                                    MyRadio.SetFrequency(BandBottom(MyRadio.Frequency, "CW"), True, False, False, True)
                                Else
                                    MyRadio.SetFrequency(BandBottom(MyRadio.Frequency, Station.CurrentContest.Mode), True, False, False, True)
                                End If
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case Keys.PageUp
                            ' Ctrl+Alt+PageUp and PageDown change the volume of this radio's
                            ' MRInstance, but only when IsMorseRunnerMode is set and
                            ' IsMorseRunnerOpen returns True. Otherwise the key still counts as
                            ' handled.
                            If IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
                                MRInstance(RadioNr).SetVolumeUp()
                            End If

                        Case Keys.PageDown
                            If IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
                                MRInstance(RadioNr).SetVolumeDown()
                            End If

                        Case Keys.Home
                            ' Besides focusing the call sign box, this records it as LastControl.
                            CallSign.Focus()
                            LastControl = CallSign

                        Case Keys.G
                            ' Ctrl+Alt+A and B grab from available-mults windows 1 and 2.
                            ' Alt+Shift and plain Alt use the same call with different flag
                            ' combinations.
                            StackAnother()
                        Case Keys.A
                            GrabSpotFromAMQ(False, 1, True)
                        Case Keys.B
                            GrabSpotFromAMQ(False, 2, True)
                        Case Else
                            AlreadyHandled = NotHandled
                    End Select

                Case AltDown And ShiftDown
                    Select Case KeyCode
                        Case Keys.A
                            GrabSpotFromAMQ(False, 1, False)

                        Case Keys.B
                            ' In SO1V, Alt+Shift+B returns without grabbing anything.
                            If IsSO1V Then Exit Sub
                            GrabSpotFromAMQ(False, 2, False)

                        Case Keys.J
                            ShowAWindow(Of CountryMults)(Nothing, True)
                            Exit Sub

                        Case Keys.Y
                            ' Passes True where plain Alt+Y passes False, together with this
                            ' window's radio number and the name of the last focused control.
                            Station.RaiseLoadNextCheckCall(True, RadioNr, LastControl.name)
                            Exit Sub

                        Case Keys.Q
                            ' Looks for the CQ-Frequency marker on the other radio's band in this
                            ' window's contact mode. Outside SO2R the other radio always moves to
                            ' it; in SO2R it moves only when the marker's band differs from this
                            ' radio's band. IsAltQPressed is set only when a marker is found.
                            SearchSpot = PacketManager.FindspotOnThisBand("CQ-Frequency", OtherRadio.Frequency, ModeClass.ContactMode(RadioNr, -1))
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                IsAltQPressed = True
                                If Not IsSO2R Then
                                    OtherRadio.QsyMainReceiver(SearchSpot, True)
                                Else
                                    If BandFor(SearchSpot.Freq) <> MyRadio.Band Then
                                        OtherRadio.QsyMainReceiver(SearchSpot, True)
                                    End If
                                End If
                            End If

                        Case DnArrowCode
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, 1, False)
                            End If
                            ' Unlike the Ctrl+arrow search, this uses CallOrSpot as the reference
                            ' and passes True as the third argument. The band-edge fallback passes
                            ' False as SetFrequency's second argument, where the Ctrl versions
                            ' pass True.
                            SearchSpot = PacketManager.SpotAbove(MyRadio.Frequency, CallOrSpot(), True)
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                SetCallFrame(SearchSpot.CallSign, SearchSpot, True, False)
                                MyRadio.QsyMainReceiver(SearchSpot, True)
                            Else
                                MyRadio.SetFrequency(BandTop(MyRadio.Frequency, Station.CurrentContest.Mode), False, False, False, True)
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case UpArrowCode
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, RadioNr, False)
                            End If
                            SearchSpot = PacketManager.SpotBelow(MyRadio.Frequency, CallOrSpot(), True)
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                SetCallFrame(SearchSpot.CallSign, SearchSpot, True, False)
                                MyRadio.QsyMainReceiver(SearchSpot, True)
                            Else
                                MyRadio.SetFrequency(BandBottom(MyRadio.Frequency, Station.CurrentContest.Mode), False, False, False, True)
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case Keys.PageUp
                            If IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
                                MRInstance(RadioNr).SetPitchUp()
                            End If

                        Case Keys.PageDown
                            If IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
                                MRInstance(RadioNr).SetPitchDown()
                            End If

                        Case Keys.S
                            ShowAWindow(Of Skeds)(Nothing, True)
                            Exit Sub

                        Case Keys.D
                            'Blacklists the spot in the callsign/callframe boxes
                            CallStr = CallOrSpot()
                            ' With an empty call, the CQ-Frequency marker shown in the frame
                            ' becomes the call to act on.
                            If Len(CallStr) = 0 And CType(CalFrame, GroupBox).Text = "CQ-Frequency" Then CallStr = "CQ-Frequency"
                            SearchSpot = PacketManager.FindspotOnThisBand(CallStr, MyRadio.Frequency, ct.Mode)

                            ' Acts only on a spot found on this band in the contact's mode. After
                            ' blacklisting, the frame is cleared and a new check for a spot at the
                            ' current frequency is raised. The status text depends on whether
                            ' blacklisting is switched on in the spotting filter.
                            If Not (IsNotObject(SearchSpot)) Then
                                BlacklistSpot(SearchSpot)
                                SetCallFrame("", Nothing, True, False)
                                Station.RaiseCheckForSpotAtFrequency(MyRadio.Frequency, RadioNr, False, True)
                                If SpottingFilter.IsBlacklistSpots Then
                                    ShowStatus(SearchSpot.CallSign & Me("ADDEDBLACKLIST"), False, False, RadioNr, False)
                                Else ' Blacklisting not activated.
                                    ShowStatus(Me("BLACKLISTOFF") & SearchSpot.CallSign & Me("ADDED"), False, False, RadioNr, False)
                                End If
                            End If

                        Case Else
                            AlreadyHandled = NotHandled
                    End Select

                Case CtrlDown And ShiftDown
                    Select Case KeyCode
                        ' Ctrl+Shift+F1 to F12 record messages 1 to 12, numbered from one, whereas
                        ' unmodified F-keys send messages 0 to 11. Only F10 also zeroes KeyCode
                        ' before returning.
                        Case Keys.F1
                            RecordMessage(1)
                            Exit Sub
                        Case Keys.F2
                            RecordMessage(2)
                            Exit Sub
                        Case Keys.F3
                            RecordMessage(3)
                            Exit Sub
                        Case Keys.F4
                            RecordMessage(4)
                            Exit Sub
                        Case Keys.F5
                            RecordMessage(5)
                            Exit Sub
                        Case Keys.F6
                            RecordMessage(6)
                            Exit Sub
                        Case Keys.F7
                            RecordMessage(7)
                            Exit Sub
                        Case Keys.F8
                            RecordMessage(8)
                            Exit Sub
                        Case Keys.F9
                            RecordMessage(9)
                            Exit Sub
                        Case Keys.F10
                            RecordMessage(10)
                            KeyCode = 0
                            Exit Sub
                        Case Keys.F11
                            RecordMessage(11)
                            Exit Sub
                        Case Keys.F12
                            RecordMessage(12)
                            Exit Sub
                        Case Keys.J
                        Case Keys.I
                            Exit Sub
                        Case Keys.N
                            Exit Sub
                        Case Keys.K
                            mnu_ConfigFocusOther_Click(mnu_ConfigFocusOther, New System.EventArgs())
                            Exit Sub
                        Case Keys.L
                            mnuCTRLFx_Toggle_Click(mnuCTRLFx_Toggle, New System.EventArgs())
                            Exit Sub
                        Case Keys.M
                            mnu_ConfigAutoSendThreshold_Click(mnu_ConfigAutoSendThreshold, New System.EventArgs())
                            Exit Sub
                        Case Keys.W
                            ' Wipes the other entry window's contact, not this window's.
                            Station.OtherEntryWindow(RadioNr).Wipe_Click(New Object, New System.EventArgs())
                            Exit Sub
                        Case Keys.D 'Undelete last deleted
                            DBSupport.UnDeleteContact()

                        Case DnArrowCode And (IsSO1V <> True)
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, RadioNr, False)
                            End If
                            ' Same spot stepping on the other radio as the Alt+Ctrl+Shift arrows,
                            ' but using SpotAbove and SpotBelow with False in place of MultAbove
                            ' and MultBelow.
                            SearchSpot = PacketManager.SpotAbove(OtherRadio.Frequency, Station.OtherEntryWindow(RadioNr).SpotOrCQ, False)
                            If (TypeName(SearchSpot) = "PacketSpot") AndAlso (BandFor(MyRadio.Frequency) = BandFor(OtherRadio.Frequency) And SearchSpot.CallSign = "CQ-Frequency") Then
                                SearchSpot = PacketManager.SpotAbove(SearchSpot.Freq, "CQ-Frequency", False)
                            End If
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                Station.OtherEntryWindow(RadioNr).SetCallFrame(SearchSpot.CallSign, Nothing, True, False)
                                OtherRadio.QsyMainReceiver(SearchSpot, False)
                            Else
                                If IsSO2R Then
                                    OtherRadio.SetFrequency(BandTop(OtherRadio.Frequency, Station.CurrentContest.Mode), False, False, False, True)
                                End If
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case UpArrowCode And (IsSO1V <> True)
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, RadioNr, False)
                            End If
                            ' Mirror of Ctrl+Shift+Down, searching downward.
                            SearchSpot = PacketManager.SpotBelow(OtherRadio.Frequency, Station.OtherEntryWindow(RadioNr).SpotOrCQ, False)
                            If (TypeName(SearchSpot) = "PacketSpot") AndAlso (BandFor(MyRadio.Frequency) = BandFor(OtherRadio.Frequency) And SearchSpot.CallSign = "CQ-Frequency") Then
                                SearchSpot = PacketManager.SpotBelow(SearchSpot.Freq, "CQ-Frequency", False)
                            End If
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                Station.OtherEntryWindow(RadioNr).SetCallFrame(SearchSpot.CallSign, Nothing, True, False)
                                OtherRadio.QsyMainReceiver(SearchSpot, False)
                            Else
                                If IsSO2R Then
                                    If (Station.CurrentContest.Mode = "SSB") And (BandFor(OtherRadio.Frequency) = 3.5 Or BandFor(OtherRadio.Frequency) = 7.0) Then
                                        OtherRadio.SetFrequency(BandBottom(OtherRadio.Frequency, "CW"), True, False, False, True)
                                    Else
                                        OtherRadio.SetFrequency(BandBottom(OtherRadio.Frequency, Station.CurrentContest.Mode), False, False, False, True)
                                    End If
                                End If
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                            ' Only this Up branch zeroes KeyCode afterwards; the Down branch
                            ' leaves it unchanged.
                            KeyCode = 0

                        Case Keys.PageUp
                            ' Band-button stepping is used for the other radio when bit 16 of
                            ' EntryWinLayout is set and ButtonTags has more than one entry (UBound
                            ' above 0). Otherwise the other radio steps one band. For example, a
                            ' layout of 17 gives 17 And 16 = 16, so buttons are used, while 15
                            ' gives 0. The other radio's status line is cleared either way.
                            If (EntryWinLayout And 16) <> 0 AndAlso UBound(ButtonTags) > 0 Then
                                SetOtherRadioBandButton(True)
                            Else
                                OtherRadio.BandUp(False)
                            End If
                            ShowStatus("", False, False, OtherRadio.RadioNr, False)
                        Case Keys.PageDown
                            If (EntryWinLayout And 16) <> 0 AndAlso UBound(ButtonTags) > 0 Then
                                SetOtherRadioBandButton(False)
                            Else
                                OtherRadio.BandDown(False)
                            End If
                            ShowStatus("", False, False, OtherRadio.RadioNr, False)

                        Case Else
                            AlreadyHandled = NotHandled
                    End Select

                Case AltDown
                    Select Case KeyCode
                        ' With a spectrum window open, Alt+Up and Alt+Down jump the other radio to
                        ' the next spot in that display. With none open, the guard collapses these
                        ' Cases to 0. The arrows then reach no other Alt branch except the Case 0
                        ' To 1000 catch-all below.
                        Case UpArrowCode And IsASpectrumWindowOpen()
                            SpectrumWindowJumpToNextSpot(OtherRadio, True, False, False)

                        Case DnArrowCode And IsASpectrumWindowOpen()
                            SpectrumWindowJumpToNextSpot(OtherRadio, False, False, False)

                        ' The key is consumed with no action, and returning here also skips the
                        ' closing highlight step.
                        Case Keys.OemPipe
                            Exit Sub

                        ' These Alt letters are marked unhandled for other processing. Listing
                        ' them here keeps them out of the catch-all range below.
                        Case Keys.F, Keys.E, Keys.V, Keys.C, Keys.N
                            AlreadyHandled = NotHandled

                        ' Exchanges frequency and mode between this radio and the other one and
                        ' moves the call sign across. F6 is accepted only in SO2R, and KeyCode is
                        ' zeroed when it is refused. Both keys return in SO1V. In SO2V, the radios
                        ' are swapped first if the active radio is not this window's radio.
                        Case Keys.F5, Keys.F6
                            If KeyCode = Keys.F6 And Not IsSO2R Then
                                KeyCode = 0
                                Exit Sub
                            End If
                            If IsSO1V Then Exit Sub
                            If IsSO2V And Not (Station.ActiveRadio.RadioNr = RadioNr) Then
                                Station.SwapRadios()
                            End If
                            ' The other radio's frequency, call and mode are saved before anything
                            ' changes, because this radio takes them over at the end. For example,
                            ' with this radio on 14025 CW and the other on 7010 SSB, the other
                            ' radio ends on 14025 CW and this one on 7010 SSB.
                            OldFreq = OtherRadio.Frequency
                            aOtherCALL = OtherEntryWindow.CallSign.Text
                            OldMode = OtherRadio.Mode
                            If IsSO2R Then
                                ' Radios for which IsModeB4FrequencyRadio returns True get SetMode
                                ' before SetFrequency, and the rest get it after. In SO2R the call
                                ' moves to the other window, and F5 also moves focus there.
                                If OtherRadio.IsModeB4FrequencyRadio() Then
                                    OtherRadio.SetMode(MyRadio.Mode, False, True)
                                End If
                                OtherRadio.SetFrequency(MyRadio.Frequency, True, False, False, True)
                                If Not OtherRadio.IsModeB4FrequencyRadio() Then
                                    OtherRadio.SetMode(MyRadio.Mode, False, True)
                                End If
                                Station.OtherEntryWindow(RadioNr).CallSign.Text = CallSign.Text
                                If KeyCode = Keys.F5 Then
                                    SwapFocus(True, -1)
                                End If
                            Else
                                ' Outside SO2R the mode is not copied at all when the other
                                ' radio's IsIcom returns True; only its frequency is set.
                                If OtherRadio.IsModeB4FrequencyRadio() AndAlso Not OtherRadio.IsIcom() Then
                                    OtherRadio.SetMode(MyRadio.Mode, False, True)
                                End If
                                OtherRadio.SetFrequency(MyRadio.Frequency, False, False, False, True)
                                If Not OtherRadio.IsModeB4FrequencyRadio() AndAlso Not OtherRadio.IsIcom() Then
                                    OtherRadio.SetMode(MyRadio.Mode, False, True)
                                End If
                                Station.OtherEntryWindow(RadioNr).CallSign.Text = CallSign.Text
                            End If
                            ' This window's call sign is cleared. In SO2R it is then replaced by
                            ' the other window's previous call if that call was not empty; outside
                            ' SO2R it stays empty.
                            CallSign.Text = ""
                            If MyRadio.IsModeB4FrequencyRadio() Then
                                MyRadio.SetMode(OldMode, False, True)
                            End If
                            If IsSO2R Then
                                MyRadio.SetFrequency(OldFreq, True, False, False, True)
                                If aOtherCALL <> "" Then
                                    CallSign.Text = aOtherCALL
                                End If
                            Else
                                ' Outside SO2R there is a CW.sSleep(200) pause between setting the
                                ' other radio and restoring this one, and this SetFrequency call
                                ' passes False as its last argument instead of True.
                                CW.sSleep(200)
                                MyRadio.SetFrequency(OldFreq, True, False, False, False)
                            End If
                            If Not MyRadio.IsModeB4FrequencyRadio() Then
                                MyRadio.SetMode(OldMode, False, True)
                            End If

                        Case Keys.F10
                            ' Refused while sending. After the VFO frequencies are swapped, the
                            ' window reactivates itself only if it is enabled, and KeyCode is
                            ' zeroed.
                            If IsSending Then Exit Sub
                            Station.SwapVFOFreqs(True)
                            If Me.Enabled Then
                                Activate()
                            End If
                            KeyCode = 0
                            Exit Sub

                        Case Keys.I
                            mnu_ToolsSendFreqToCallStackTarget_Click()
                            Exit Sub

                        Case Keys.J
                            TurnRotor(False)
                            Exit Sub

                        Case Keys.L
                            TurnRotor(True)
                            Exit Sub

                        Case Keys.K
                            FunctionKeyEditor()

                        Case Keys.M
                            Mark_Click(Me, New System.EventArgs())

                        Case Keys.O
                            Store_Click(Me, New System.EventArgs())

                        Case Keys.S
                            ' Moves this radio to its split frequency. If the radio then reports a
                            ' CQ frequency, a local CQ spot is added with the split frequency and
                            ' the station's call.
                            MyRadio.SetFrequency(MyRadio.SplitFrequency, False, True, False, True)
                            If MyRadio.IsCQFrequency() Then
                                Packet.AddCQLiteralRowAndSpot(MyRadio.Frequency, "Local spot " & ModeClass.ContactMode(RadioNr, -1), MyRadio.SplitFrequency, Station.MyCall, True, True)
                            End If
                            Exit Sub

                        Case Keys.U
                            ' Flips the Run box, then runs its click logic, highlights the next
                            ' button and removes the CQ spot if needed, in that order.
                            If RunBox.CheckState = CheckState.Checked Then
                                RunBox.CheckState = CheckState.Unchecked
                            Else
                                RunBox.CheckState = CheckState.Checked
                            End If
                            RunBoxClick()
                            HighlightNextButton()
                            DeleteCQIfNecessary()
                            Exit Sub

                        Case Keys.W
                            Wipe_Click(New Object, New System.EventArgs())
                            Exit Sub

                        Case Keys.X
                            If IsCallHistoryLookup Then
                                ' Val reads the leading number from the box, and CStr turns it
                                ' back into text. For example, "123AB" gives "123", and text with
                                ' no leading digits gives "0". The box is then replaced with the
                                ' name found by the lookup.
                                ct.CallHist.Lookup(CStr(Val(CallSign.Text)))
                                CallSign.Text = ct.CallHist.name
                            End If
                            Exit Sub

                        Case Keys.Y
                            Station.RaiseLoadNextCheckCall(False, RadioNr, LastControl.name)
                            Exit Sub

                        ' Alt+F4 is reported as unhandled and returns at once.
                        Case Keys.F4
                            AlreadyHandled = NotHandled
                            Exit Sub

                        Case Keys.F7
                            SetFrequency(True, "", Nothing)
                            Exit Sub

                        Case Keys.Oemplus
                            Exit Sub

                        Case Keys.OemMinus
                            ToggleGrid()
                            Exit Sub

                        ' Toggles this radio's bandwidth and reports the new width, which is read
                        ' back from the radio object rather than assumed.
                        Case Keys.OemQuotes
                            MyRadio.ToggleBandwidth()
                            If MyRadio.IsBandwidthNarrow Then
                                ShowStatus(Me("BANDWIDTHNARROW"), False, False, RadioNr, False)
                            Else
                                ShowStatus(Me("BANDWIDTHWIDE"), False, False, RadioNr, False)
                            End If
                            Exit Sub

                        Case Keys.PageDown
                            ' Alt+PageDown and PageUp change CW speed by CwSpeedKeyIncr with both
                            ' flags False. The unmodified and Shift versions pass True and can
                            ' route the change to another window when two keyboards are in use.
                            CWPgDown(CwSpeedKeyIncr, False, False)
                            Exit Sub

                        Case Keys.PageUp
                            CWPgUp(CwSpeedKeyIncr, False, False)
                            Exit Sub

                        Case Keys.Z
                            mnu_ToolsSetPassFrequency_Click(mnu_ToolsSetPassFrequency, New System.EventArgs())

                        Case Keys.D
                            ' With calls on the stack, the top one is removed. Otherwise the spot
                            ' for the current call is deleted at this frequency; when the box is
                            ' empty and the frame shows CQ-Frequency, that marker is used as the
                            ' call. The frame is then cleared and a spot check is raised again.
                            If CallsStacked Then
                                Callstack.DeletefromTop()
                            Else
                                CallStr = CallOrSpot()
                                If Len(CallStr) = 0 And CType(CalFrame, GroupBox).Text = "CQ-Frequency" Then CallStr = "CQ-Frequency"
                                PacketManager.DeleteSpot(CallStr, MyRadio.Frequency)
                                SetCallFrame("", Nothing, True, False)
                                Station.RaiseCheckForSpotAtFrequency(MyRadio.Frequency, RadioNr, False, True)
                            End If

                        Case Keys.R
                            mnu_ConfigCQRepeat_Click(mnu_ConfigCQRepeat, New System.EventArgs())

                        Case Keys.Q
                            ' Alt+Q switches between the CQ frequency and a spot. The CQ-Frequency
                            ' marker on this band is looked up first. If this radio is within
                            ' IsNear tolerance 1 of it, the radio leaves for a spot; if the radio
                            ' is elsewhere, it returns to the marker; if there is no marker, it
                            ' goes to a spot.
                            SearchSpot = PacketManager.FindspotOnThisBand("CQ-Frequency", MyRadio.Frequency, ModeClass.ContactMode(RadioNr, -1))
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                If IsNear(SearchSpot.Freq, MyRadio.Frequency, 1) Then
                                    ' An available-mults window is used only when one was chosen,
                                    ' it is loaded, and IsReadyToProcessInvokeCalls is set.
                                    ' AMQWinNamed is refreshed as a side effect each time.
                                    If (WhichRadio <> 0) AndAlso IsLoaded("AvailableMultsAndQs " & WhichRadio) AndAlso IsReadyToProcessInvokeCalls Then
                                        AMQWinNamed = CType(WindowNamed("AvailableMultsAndQs " & WhichRadio), AvailableMultsAndQs)
                                        IsInHaveSpot = CType(WindowNamed("AvailableMultsAndQs " & WhichRadio), AvailableMultsAndQs).IsASpotSelected()
                                    End If
                                    If (IsInHaveSpot) Then 'QSY to the selected spot
                                        If (WhichRadio <> 0) AndAlso IsLoaded("AvailableMultsAndQs " & WhichRadio) AndAlso IsReadyToProcessInvokeCalls Then
                                            AMQWinNamed = CType(WindowNamed("AvailableMultsAndQs " & WhichRadio), AvailableMultsAndQs)
                                            SearchSpot = CType(WindowNamed("AvailableMultsAndQs " & WhichRadio), AvailableMultsAndQs).GrabSelectedMultListSpot()
                                        End If
                                        ' In SO2R the selected spot is used only if it is on this
                                        ' radio's band. Otherwise, as when nothing is selected,
                                        ' the latest spot for the current band is used if one
                                        ' exists.
                                        If Not IsNotObject(SearchSpot) Then
                                            If Not IsSO2R Then
                                                MyRadio.QsyMainReceiver(SearchSpot, True)
                                            Else
                                                If BandFor(SearchSpot.Freq) = MyRadio.Band() Then
                                                    MyRadio.QsyMainReceiver(SearchSpot, True)
                                                Else
                                                    SearchSpot = PacketManager.LatestSpotForAFreqBand(MyRadio.Frequency)
                                                    If Not IsNotObject(SearchSpot) Then MyRadio.QsyMainReceiver(SearchSpot, True)
                                                End If
                                            End If
                                        End If
                                    Else 'nothing in the multilist window is selected
                                        SearchSpot = PacketManager.LatestSpotForAFreqBand(MyRadio.Frequency)
                                        If Not IsNotObject(SearchSpot) Then MyRadio.QsyMainReceiver(SearchSpot, True)
                                    End If
                                Else 'the CQ spot is not near, so QSY to it
                                    ' Before returning to the CQ frequency, the current contact's
                                    ' call and frequencies are written to the spot table and the
                                    ' entry is wiped.
                                    UpdateSpotTable(CallSign.Text, ct.Freq, ct.XmitFrequency, ct, False)
                                    mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs())
                                    IsAltQPressed = True
                                    MyRadio.QsyMainReceiver(SearchSpot, True)
                                End If
                            Else
                                ' Without a CQ marker, a spot selected in the window is used
                                ' first. If no window was consulted, SearchSpot still holds the
                                ' result of the failed marker lookup, and the latest spot for the
                                ' band is the fallback.
                                If (WhichRadio <> 0) AndAlso IsLoaded("AvailableMultsAndQs " & WhichRadio) AndAlso IsReadyToProcessInvokeCalls Then
                                    AMQWinNamed = CType(WindowNamed("AvailableMultsAndQs " & WhichRadio), AvailableMultsAndQs)
                                    SearchSpot = CType(WindowNamed("AvailableMultsAndQs " & WhichRadio), AvailableMultsAndQs).GrabSelectedMultListSpot()
                                End If
                                If SearchSpot IsNot Nothing Then
                                    MyRadio.QsyMainReceiver(SearchSpot, True)
                                Else
                                    SearchSpot = PacketManager.LatestSpotForAFreqBand(MyRadio.Frequency)
                                    If Not IsNotObject(SearchSpot) Then MyRadio.QsyMainReceiver(SearchSpot, True)
                                End If
                            End If

                        Case Keys.A
                            GrabSpotFromAMQ(True, 1, False)

                        Case Keys.B
                            If IsSO1V Then Exit Sub
                            GrabSpotFromAMQ(True, 2, False)

                        Case Keys.F9
                            If IsSO2R Then
                                ' In SO2R the other radio's antenna code is passed to NextAntenna;
                                ' otherwise -2 is passed. The returned text is shown on the status
                                ' bar.
                                ShowStatus(MyRadio.NextAntenna(OtherRadio.AntennaCode), False, False, RadioNr, False)
                            Else
                                ShowStatus(MyRadio.NextAntenna(-2), False, False, RadioNr, False)
                            End If

                        Case Keys.F11
                            ' Enabling the flag also forces the Run box on and runs its click
                            ' logic. Disabling it only reports the change.
                            IsDontSetRunBox = Not IsDontSetRunBox
                            If IsDontSetRunBox Then
                                RunBox.CheckState = CheckState.Checked
                                RunBoxClick()
                                ShowStatus("Run/S&P auto-toggle disabled", False, False, RadioNr, False)
                            Else
                                ShowStatus("S&P and Run Mode enabled", False, False, RadioNr, False)
                            End If

                        Case Keys.F8
                            ' Swaps with the last changed frequency. For example, with this radio
                            ' on 14025 and LastChangedRadioFreq at 21030, the active radio is set
                            ' to 21030 and 14025 becomes the new LastChangedRadioFreq.
                            NewFreq = MyRadio.Frequency
                            Station.ActiveRadio.SetFrequency(LastChangedRadioFreq, True, False, False, True)
                            LastChangedRadioFreq = NewFreq

                        Case Keys.H
                            mnu_HelpHelp_Click(Me, New System.EventArgs())
                            ' KeyCode is zeroed and the handled flag is set again explicitly.
                            KeyCode = 0
                            AlreadyHandled = Handled

                        Case Keys.G
                            ' A stacked call comes first: the entry is wiped and the next call
                            ' from the stack is loaded. Otherwise, in digital modes, the call is
                            ' grabbed from the digital interface and the call-finished event is
                            ' raised.
                            If CallsStacked Then
                                Wipe_Click(Wipe, New System.EventArgs())
                                CallSign.Text = Callstack.GetNextCallFromStack()
                            ElseIf IsDigital() Then
                                DigitalLoggerIf.DIO_GrabCallsign(False, False)
                                CW.CWPort.RaiseCallFinished()
                            End If

                        Case Keys.T
                            ' Toggles transmit based on this radio's isRX state. Switching to
                            ' transmit is refused with a status message when multi-op rules
                            ' prohibit sending. In multi-user setups the local operator name is
                            ' passed to SetXmit.
                            If MyRadio.isRX Then
                                If IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso MultiOpMgr.IsSendingProhibited() Then
                                    ShowStatus(Me("ANOTHERSTATIONSEND"), True, True, RadioNr, False)
                                    Exit Sub
                                End If
                                If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then
                                    Station.SetXmit(True, MultiOpMgr.MyStation().Operator_Renamed)
                                Else
                                    Station.SetXmit(True, "")
                                End If
                                DigitalLoggerIf.DIO_SetTX()
                                Station.ActiveRadio.isRX = False
                            ElseIf Not MyRadio.isRX Then
                                If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then
                                    Station.SetXmit(False, MultiOpMgr.MyStation().Operator_Renamed)
                                Else
                                    Station.SetXmit(False, "")
                                End If
                                DigitalLoggerIf.DIO_SetRX()
                                MyRadio.isRX = True
                            End If

                        ' With Enter Sends Messages active for this mode, Alt+Enter logs at once.
                        ' Without it, Alt+Enter sends the TU message and logs, but only for a call
                        ' of three or more characters. Neither branch matches while this window is
                        ' re-editing.
                        Case Keys.Return And ESMstatus And Not (ReEditRadioNr = RadioNr)
                            LogContact(False, True)

                        Case Keys.Return And Not ESMstatus And Not (ReEditRadioNr = RadioNr)
                            If KeyCode = Keys.OemQuotes And IsLoaded("CWWindow") Then
                                AlreadyHandled = NotHandled
                            ElseIf Len(CallSign.Text) > 2 Then
                                EWSendBtn_OnClick(SendBtn(TUButton), New System.EventArgs())
                                LogContact(False, True)
                            End If

                        Case Keys.F12
                            ' Outside SO2R the SO2V stereo routine runs; in SO2R this radio's dual
                            ' receive is toggled.
                            If Not IsSO2R Then
                                So2vStereo()
                            Else
                                MyRadio.ToggleDualReceive()
                            End If

                        Case Keys.P
                            SpotContact(False, "")

                        ' Catch-all for other Alt keys with codes from 0 to 1000. They stay
                        ' handled, and when IsRuntime returns False the status bar reports them,
                        ' except for the Alt, Ctrl and Shift keys themselves. Only codes above
                        ' 1000 reach Case Else.
                        Case 0 To 1000
                            If Not IsRuntime() And (Not (KeyCode = Keys.Menu) And Not (KeyCode = Keys.ControlKey) And Not (KeyCode = Keys.ShiftKey)) Then
                                ShowStatus("Unhandled key " & TimeOfDay & " " & KeyCode & " " & Chr(KeyCode), False, False, RadioNr, False)
                            End If

                        Case Else
                            AlreadyHandled = NotHandled
                    End Select

                Case CtrlDown
                    Select Case KeyCode
                        ' Ctrl+Space acts only while the call sign box has focus. Otherwise the
                        ' guard collapses the Case to 0 and the key falls to Case Else.
                        Case Keys.Space And CallSign.Focused
                            HighlightCallsignParts()

                        Case Keys.B
                            ' A new MenuItem named like the first dueling-CQ menu item is passed
                            ' to the menu handler as the sender.
                            Dim DuelMenu As New MenuItem
                            DuelMenu.Name = "_mnu_DuelingCQs_0"
                            mnu_DuelingCQs_Click(DuelMenu, New System.EventArgs())

                        Case Keys.C
                            ' Copies only when the focused control has the same type as the call
                            ' sign box, so the cast to TextBox is valid.
                            If MyBase.ActiveControl IsNot Nothing AndAlso MyBase.ActiveControl.GetType() Is CallSign.GetType() Then
                                CType(MyBase.ActiveControl, TextBox).Copy()
                            End If

                        Case Keys.V
                            MyBase.ActiveControl.Text = RemoveBadChar(Clipboard.GetText())

                        ' Matches Return only when the call sign box holds digits only. The digits
                        ' are applied as this radio's frequency. The box is cleared unless the
                        ' status bar now contains "is not"; in that case the cursor moves to the
                        ' start of the box.
                        Case Keys.Return And IsAllNumeric(CallSign.Text)
                            SetFrequency(True, (CallSign.Text), MyRadio)
                            If InStr(StatusStrip1.Items(1).Text, "is not") = 0 Then
                                CallSign.Text = ""
                            Else
                                CallSign.SelectionStart = 0
                            End If
                            Exit Sub

                        ' In two-window mode, Return and the F-keys are passed on to the other
                        ' entry window with Ctrl and Alt cleared, so that window treats them as
                        ' unmodified or Shift keys. In digital modes an interface is selected
                        ' first: from radio 1, interface 2 if it exists, else 1; from radio 2,
                        ' interface 1. The branch returns even when two-window mode is off.
                        Case Keys.Return, Keys.F1 To Keys.F12
                            If IsTwoWindow Then
                                If IsDigital() Then
                                    Select Case RadioNr
                                        Case 1
                                            If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                                                DigitalLoggerIf.intnum = 2
                                                DigitalLoggerIf.DIO_InterfaceVariable(DigitalLoggerIf.intnum)
                                            Else
                                                DigitalLoggerIf.intnum = 1
                                                DigitalLoggerIf.DIO_InterfaceVariable(DigitalLoggerIf.intnum)
                                            End If
                                        Case 2
                                            DigitalLoggerIf.intnum = 1
                                            DigitalLoggerIf.DIO_InterfaceVariable(DigitalLoggerIf.intnum)
                                    End Select
                                End If
                                ' CTRLF1 is raised before forwarding. With an SO2V radio, focus is
                                ' swapped when the active radio is the focused one.
                                ' IsDontStartAnotherCQ is set only after the other window has
                                ' processed the key.
                                CTRLF1 = True
                                If RadioCodes.IsSo2VRadio And Station.ActiveRadio.RadioNr = Station.FocusWindowNr Then
                                    SwapFocus(True, -1)
                                End If
                                Station.OtherEntryWindow(RadioNr).HandleKey(KeyCode, ShiftDown, False, False, HandleAll)
                                IsDontStartAnotherCQ = True
                            End If
                            Exit Sub

                        Case Keys.A
                            mnu_EditQuickEditFwd_Click(Me, New System.EventArgs())
                        Case Keys.F
                            mnu_EditFind_Click(Me, New System.EventArgs())
                        Case Keys.K
                            mnu_WindowCWKey_Click(Me, New System.EventArgs())
                        Case Keys.L
                            mnu_WindowLog_Click(Me, New System.EventArgs())
                        Case Keys.M
                            mnu_EnterSendsMessages_Click(Me, New System.EventArgs())
                        Case Keys.N
                            mnu_EditNote_Click(Me, New System.EventArgs())
                        Case Keys.O
                            mnu_ConfigOperator_Click(Me, New System.EventArgs())
                        Case Keys.Q
                            mnu_EditQuickEditBack_Click(Me, New System.EventArgs())
                        Case Keys.R
                            mnu_ConfigRepeatTime_Click(Me, New System.EventArgs())
                        Case Keys.T
                            mnuToolTune_Click(Me, New System.EventArgs())
                        Case Keys.U
                            mnu_ToolsBumpNR_Click(Me, New System.EventArgs())
                        Case Keys.W
                            mnu_EditWipe_Click(Me, New System.EventArgs())
                        Case Keys.Y
                            mnu_EditLastContact_Click(Me, New System.EventArgs())
                        Case Keys.Z
                            mnu_WAEQTCMode_Click(Me, New System.EventArgs())

                        Case Keys.G
                            ' Flips cut-number sending, reports the new state, then reapplies the
                            ' cut-number style.
                            IsCutNumbers = Not IsCutNumbers
                            If IsCutNumbers Then
                                ShowStatus(Me("CUTNUMON"), False, False, RadioNr, False)
                            Else
                                ShowStatus(Me("CUTNUMOFF"), False, False, RadioNr, False)
                            End If
                            SetCutNumberStyle()

                        Case Keys.S
                            ' The first press turns split on and returns. Later presses switch
                            ' between the split frequency and the saved one: if the radio sits on
                            ' the split frequency and the saved value differs, it goes back to the
                            ' saved value; otherwise it saves the current frequency and jumps to
                            ' split. For example, from 14025 with split at 14027, one press saves
                            ' 14025 and moves to 14027, and the next press returns to 14025.
                            If Not MyRadio.IsSplit Then
                                MyRadio.SetSplit(True)
                                Exit Sub
                            End If
                            If Not IsNear(SavedSplitFreq, MyRadio.Frequency, 1) And IsNear(MyRadio.Frequency, MyRadio.SplitFrequency, 1) Then
                                MyRadio.SetFrequency(SavedSplitFreq, False, True, False, True)
                            Else
                                SavedSplitFreq = MyRadio.Frequency
                                MyRadio.SetFrequency(MyRadio.SplitFrequency, False, True, False, True)
                            End If
                            Exit Sub

                        Case Keys.J
                            Exit Sub

                        Case Keys.H
                            If Station.CurrentContestInstance.IsRoverMode() Then
                                ChangeRoverQTH()
                            Else
                                ShowStatus(Me("IGNOREDNOTROVER"), False, False, RadioNr, False)
                            End If
                            Exit Sub

                        Case Keys.D
                            ' The deletion event is raised only when DeleteContact reports
                            ' success, using the deleted contact's call, frequency and mode.
                            If DBSupport.LastContact.DeleteContact() Then
                                Station.RaiseContactDeleted(DBSupport.LastContact.CallSign, DBSupport.LastContact.Freq, DBSupport.LastContact.Mode)
                            End If

                        Case Keys.P
                            SpotContact(True, "")

                        Case Keys.Left
                            ' Ctrl+Left selects the left radio and is ignored while CW or SSB
                            ' sending is under way. In SO2R the radios are swapped if the left one
                            ' was not active. In SO2V they are swapped in the same case; if the
                            ' left radio is already active but is not this window's radio, its own
                            ' frequency is set again.
                            If IsSending Or IsSSBSending Then Exit Sub
                            If IsSO2R AndAlso ActiveRadioInterface.RadioNr <> Station.leftRadio.RadioNr Then
                                Station.SwapRadios()
                            ElseIf IsSO2V Then
                                If ActiveRadioInterface.RadioNr <> Station.leftRadio.RadioNr Then
                                    Station.SwapRadios()
                                ElseIf Station.ActiveRadio.RadioNr <> RadioNr Then
                                    If Station.ActiveRadio.RadioNr = Station.leftRadio.RadioNr Then
                                        ActiveRadio.SetFrequency(ActiveRadio.Frequency, True, False, False, True)
                                    End If
                                End If
                            End If

                            ' If the left contact has no call yet, a check for a spot at the left
                            ' radio's frequency is raised.
                            If Len(Station.LeftContact.CallSign) = 0 Then
                                Station.RaiseCheckForSpotAtFrequency(Station.leftRadio.Frequency, 1, False, True)
                            End If

                            ' The first digital interface is selected whenever it exists, without
                            ' the IsDigital test that Ctrl+Right uses.
                            If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                                DigitalLoggerIf.intnum = 1
                                DigitalLoggerIf.DIO_InterfaceVariable(DigitalLoggerIf.intnum)
                            End If
                            'Keep focus on left callsign box.
                            Station.FocusWindowNr = 1
                            SetFocusMain(True)
                            UpdateNoRadio()

                        ' Mirror of Ctrl+Left for the right radio. The guard blocks it entirely in
                        ' SO1V, and it calls ForcedSO2RWindow first.
                        Case Keys.Right And (IsSO1V <> True)
                            If IsSending Or IsSSBSending Then Exit Sub
                            ForcedSO2RWindow()
                            If IsSO2R AndAlso ActiveRadioInterface.RadioNr <> Station.rightRadio.RadioNr Then
                                Station.SwapRadios()
                            ElseIf IsSO2V Then
                                If ActiveRadioInterface.RadioNr <> Station.rightRadio.RadioNr Then
                                    Station.SwapRadios()
                                ElseIf Station.ActiveRadio.RadioNr <> RadioNr Then
                                    If Station.ActiveRadio.RadioNr = Station.rightRadio.RadioNr Then
                                        ActiveRadio.SetFrequency(ActiveRadio.Frequency, True, False, False, True)
                                    End If
                                End If
                            End If

                            If Len(Station.RightContact.CallSign) = 0 Then
                                Station.RaiseCheckForSpotAtFrequency(Station.rightRadio.Frequency, 2, False, True)
                            End If

                            If IsDigital() Then
                                If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                                    DigitalLoggerIf.intnum = 2
                                    DigitalLoggerIf.DIO_InterfaceVariable(DigitalLoggerIf.intnum)
                                Else
                                    DigitalLoggerIf.intnum = 1
                                    DigitalLoggerIf.DIO_InterfaceVariable(DigitalLoggerIf.intnum)
                                End If
                            End If

                            'Keep focus on right callsign box.
                            Station.FocusWindowNr = 2
                            SetFocusMain(True)
                            UpdateNoRadio()

                        Case DnArrowCode
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, RadioNr, False)
                            End If
                            ' Ctrl+arrows step through spots on this radio, using SpotOrCQ as the
                            ' reference. When the search finds nothing, the band edge is used,
                            ' with the CW lower edge on 3.5 and 7.0 in SSB contests. The Up branch
                            ' moves the receiver before updating the frame, the reverse of the
                            ' Down branch.
                            SearchSpot = PacketManager.SpotAbove(MyRadio.Frequency, SpotOrCQ(), False)
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                SetCallFrame(SearchSpot.CallSign, SearchSpot, True, False)
                                MyRadio.QsyMainReceiver(SearchSpot, True)
                            Else
                                MyRadio.SetFrequency(BandTop(MyRadio.Frequency, Station.CurrentContest.Mode), True, False, False, True)
                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case UpArrowCode
                            If (StatusStrip1.Items(1).Text = "No more spots.") Then
                                Call ShowStatus("", False, False, RadioNr, False)
                            End If
                            SearchSpot = PacketManager.SpotBelow(MyRadio.Frequency, SpotOrCQ(), False)
                            If (TypeName(SearchSpot) = "PacketSpot") Then
                                MyRadio.QsyMainReceiver(SearchSpot, True)
                                SetCallFrame(SearchSpot.CallSign, SearchSpot, True, False)
                            Else
                                If (Station.CurrentContest.Mode = "SSB") And (BandFor(MyRadio.Frequency) = 3.5 Or BandFor(MyRadio.Frequency) = 7.0) Then
                                    MyRadio.SetFrequency(BandBottom(MyRadio.Frequency, "CW"), True, False, False, True)
                                Else
                                    MyRadio.SetFrequency(BandBottom(MyRadio.Frequency, Station.CurrentContest.Mode), True, False, False, True)
                                End If

                                Call ShowStatus("No more spots.", True, False, RadioNr, False)
                            End If

                        Case Keys.Tab
                            ' If ShowAWindow returns no window, focusing is handed to a
                            ' DelayedFormExecutor stored in a field. Once IsWindowOpen reports a
                            ' TelnetClient window, it calls that window's FocusPacketEntry.
                            If IsWindowOpen("TelnetClient", "") Then
                                Dim w As TelnetClient = ShowAWindow(Of TelnetClient)(Nothing, True)
                                If w IsNot Nothing Then
                                    w.FocusPacketEntry()
                                Else
                                    ShowTelnetFocusPacketEntryDelayedExecutor _
                                        = New DelayedFormExecutor(Of TelnetClient) _
                                            (Function() IsWindowOpen(Of TelnetClient)(),
                                             Sub(frm As TelnetClient) frm.FocusPacketEntry())
                                End If
                            End If

                        Case Keys.Home
                            ' SelectEntireCallsign is set before NextTab moves to the call sign
                            ' box, which then also receives focus and becomes LastControl.
                            SelectEntireCallsign = True
                            NextTab(CallSign, False)
                            CallSign.Focus()
                            LastControl = CallSign

                        Case Keys.PageUp
                            ' Same layout test as Ctrl+Shift+PageUp and PageDown, applied to this
                            ' radio: SetButtonFreq when band buttons are in use, otherwise BandUp
                            ' or BandDown with True.
                            If (EntryWinLayout And 16) <> 0 AndAlso UBound(ButtonTags) > 0 Then
                                SetButtonFreq(True, True)
                            Else
                                MyRadio.BandUp(True)
                            End If
                            ShowStatus("", False, False, RadioNr, False)

                        Case Keys.PageDown
                            If (EntryWinLayout And 16) <> 0 AndAlso UBound(ButtonTags) > 0 Then
                                SetButtonFreq(False, True)
                            Else
                                MyRadio.BandDown(True)
                            End If
                            ShowStatus("", False, False, RadioNr, False)

                        Case Keys.E
                            ' Opens the talk tool only when IsMultiUserAndMultiOpMgrMyStation
                            ' returns True.
                            If (IsMultiUserAndMultiOpMgrMyStation() = True) Then
                                mnu_ToolsTalk_Click(Me, New System.EventArgs())
                            End If

                        Case Keys.Oemtilde
                            mnuStereoMode_Toggle_Click(mnuStereoMode_Toggle, New System.EventArgs())
                            Exit Sub

                        Case Else
                            AlreadyHandled = NotHandled
                    End Select

                Case ShiftDown
                    Select Case KeyCode
                        ' Shift+arrows with a spectrum window open jump this radio to the next
                        ' spot, passing Not IsSO2R as the third argument. Without a spectrum
                        ' window they tune the other radio: Up calls TuneDown and Down calls
                        ' TuneUp, as the unmodified arrows do for this radio.
                        Case UpArrowCode And IsASpectrumWindowOpen()
                            SpectrumWindowJumpToNextSpot(MyRadio, True, Not IsSO2R, False)

                        Case DnArrowCode And IsASpectrumWindowOpen()
                            SpectrumWindowJumpToNextSpot(MyRadio, False, Not IsSO2R, False)

                        Case UpArrowCode
                            OtherRadio.TuneDown()
                            Exit Sub

                        Case DnArrowCode
                            OtherRadio.TuneUp()
                            Exit Sub

                        Case Keys.Return
                            ' Shift+Enter with a call that is not all digits stacks the current
                            ' contact. In multi-user setups that stack for other stations it goes
                            ' through MultiOpMgr; otherwise it goes onto the local stack. The
                            ' frame then shows the stack's display call, and the entry is cleared
                            ' and wiped.
                            If Not IsAllNumeric(CallSign.Text) Then
                                If IsMultiUser And Not CWIFMain.IsShuttingDown Then
                                    If MultiOpMgr.IsStackingForOtherStations() Then
                                        MultiOpMgr.StackCall(Station.CurrentContact(RadioNr))
                                    Else
                                        Station.Stack.StackContact(Station.CurrentContact(RadioNr))
                                    End If
                                Else
                                    Station.Stack.StackContact(Station.CurrentContact(RadioNr))
                                End If
                                SetCallFrame(Station.Stack.DisplayCall(), Nothing, False, False)
                                CallSign.Text = ""
                                Wipe_Click(Me, New System.EventArgs())
                                Exit Sub
                            End If
                            ' An entry shorter than two characters is ignored unless the current
                            ' operator is one specific name.
                            If Len(CallSign.Text) < 2 AndAlso CurrentOperator <> "CYRETEC" Then
                                Exit Sub
                            End If
                            ' For radios that need the mode before the frequency, the frequency is
                            ' applied once to get its value, the contest mode is set from that
                            ' value, and the value is reformatted with two decimals before it is
                            ' applied again; for example, 14025 becomes "14025.00". Other radios
                            ' get the frequency first and the mode afterwards.
                            OldFreq2 = GetFreqFromCallsign(MyRadio.Frequency, False)
                            If (MyRadio.IsModeB4FrequencyRadio) Then
                                NewFreq = SetFrequency(False, OldFreq2, MyRadio)
                                Station.CurrentContest.SetMode(NewFreq, RadioNr)
                                OldFreq2 = NewFreq.ToString("F2")
                            End If
                            CallSign.Text = ""
                            NewFreq = SetFrequency(False, OldFreq2, MyRadio)
                            If Not MyRadio.IsModeB4FrequencyRadio Then
                                Station.CurrentContest.SetMode(NewFreq, RadioNr)
                            End If
                            Exit Sub

                        Case Keys.PageDown
                            ' With two keyboards, the speed change goes to the entry window whose
                            ' keyboard produced the key, judged by comparing Current_Keyboard with
                            ' Keyboard_Source(1). Otherwise it goes to this window. Shift uses the
                            ' second increment, CwSpeedKeyIncr2.
                            If Two_Keyboards Then
                                If Current_Keyboard = Keyboard_Source(1) Then
                                    Station.EntryWindowFor(1).CWPgDown(CwSpeedKeyIncr2, True, True)
                                Else
                                    Station.EntryWindowFor(2).CWPgDown(CwSpeedKeyIncr2, True, True)
                                End If
                            Else
                                CWPgDown(CwSpeedKeyIncr2, True, False)
                            End If
                            Exit Sub

                        Case Keys.PageUp
                            If Two_Keyboards Then
                                If Current_Keyboard = Keyboard_Source(1) Then
                                    Station.EntryWindowFor(1).CWPgUp(CwSpeedKeyIncr2, True, True)
                                Else
                                    Station.EntryWindowFor(2).CWPgUp(CwSpeedKeyIncr2, True, True)
                                End If
                            Else
                                CWPgUp(CwSpeedKeyIncr2, True, False)
                            End If
                            Exit Sub

                        Case Keys.OemQuotes
                            ' Left unhandled while the CW window is loaded; otherwise consumed
                            ' with no action.
                            If IsLoaded("CWWindow") Then
                                AlreadyHandled = NotHandled
                            End If

                        Case Keys.Add
                            ' Shift+Add and Shift+Subtract zoom the opposite bandmap: the right
                            ' one from the left radio's window, and the left one otherwise. If
                            ' that bandmap is missing, the method returns.
                            If RadioNr = Station.leftRadio.RadioNr Then
                                If IsNotObject(RightBandmap) Then Exit Sub
                                RightBandmap.mnu_ZoomIn_Click(Nothing, New System.EventArgs())
                            Else
                                If IsNotObject(LeftBandMap) Then Exit Sub
                                LeftBandMap.mnu_ZoomIn_Click(Nothing, New System.EventArgs())
                            End If

                        Case Keys.Subtract
                            If RadioNr = Station.leftRadio.RadioNr Then
                                If IsNotObject(RightBandmap) Then Exit Sub
                                RightBandmap.mnu_ZoomOut_Click(Nothing, New System.EventArgs())
                            Else
                                If IsNotObject(LeftBandMap) Then Exit Sub
                                LeftBandMap.mnu_ZoomOut_Click(Nothing, New System.EventArgs())
                            End If

                        ' Shift+F-keys send the same message numbers as unmodified F-keys, from 0
                        ' for F1 to 11 for F12.
                        Case Keys.F1 : SendInfo(0, "")
                        Case Keys.F2 : SendInfo(1, "")
                        Case Keys.F3 : SendInfo(2, "")
                        Case Keys.F4 : SendInfo(3, "")
                        Case Keys.F5 : SendInfo(4, "")
                        Case Keys.F6 : SendInfo(5, "")
                        Case Keys.F7 : SendInfo(6, "")
                        Case Keys.F8 : SendInfo(7, "")
                        Case Keys.F9 : SendInfo(8, "")
                        Case Keys.F10 : SendInfo(9, "")
                        Case Keys.F11 : SendInfo(10, "")
                        Case Keys.F12 : SendInfo(11, "")

                        Case Keys.Insert
                            ' Replaces the focused control's whole text with the clipboard text,
                            ' filtered through RemoveBadChar.
                            MyBase.ActiveControl.Text = RemoveBadChar(Clipboard.GetText())

                        Case Else
                            AlreadyHandled = NotHandled
                    End Select

                Case Else
                    Select Case KeyCode
                        ' Escape first ends an active message recording or DVK recording. Only
                        ' when neither is in progress does it reach the general Escape branch
                        ' further down.
                        Case Keys.Escape And (IsRecordingMessage > 0)
                            RecordMessage(IsRecordingMessage)
                            Exit Sub

                        Case Keys.Escape And CBool(DvkRecording)
                            RecDVKPulse(1)
                            Exit Sub

                        ' F1 to F12 send message numbers 0 to 11.
                        Case Keys.F1 : SendInfo(0, "")
                        Case Keys.F2 : SendInfo(1, "")
                        Case Keys.F3 : SendInfo(2, "")
                        Case Keys.F4 : SendInfo(3, "")
                        Case Keys.F5 : SendInfo(4, "")
                        Case Keys.F6 : SendInfo(5, "")
                        Case Keys.F7 : SendInfo(6, "")
                        Case Keys.F8 : SendInfo(7, "")
                        Case Keys.F9 : SendInfo(8, "")
                        Case Keys.F10 : SendInfo(9, "")
                        Case Keys.F11 : SendInfo(10, "")
                        Case Keys.F12 : SendInfo(11, "")

                        ' A configurable key that sends the TU message; the guard makes this Case
                        ' 0 when no key is configured, so it cannot match then. Because it is
                        ' tested before Keys.Return, a configured key equal to Return takes
                        ' priority over the typed commands below. A quote key is left unhandled
                        ' while the CW window is loaded.
                        Case TULogKeycode And (TULogKeycode > 0)
                            If KeyCode = Keys.OemQuotes And IsLoaded("CWWindow") Then
                                AlreadyHandled = NotHandled
                            Else
                                ' The TU message is always sent here; only the logging step that
                                ' follows depends on the call length.
                                EWSendBtn_OnClick(SendBtn(TUButton), New System.EventArgs())

                                If Len(CallSign.Text) > 2 Then ' and don't log if there is no call.
                                    LogContact(False, True) ' provides a way to send an RST without logging.
                                End If
                            End If

                        Case Keys.Return
                            ' Enter acts on commands typed in the call sign box, tested in this
                            ' order. A "T" followed by four digits, such as "T1234", sets the last
                            ' QSO time and wipes the entry.
                            If (Strings.Left(CallSign.Text, 1) = "T") And IsNumeric(Mid(CallSign.Text, 2)) And (Len(CallSign.Text) = 5) Then
                                SetLastQSOTime(CallSign.Text)
                                Wipe_Click(Wipe, New System.EventArgs())

                            ElseIf IsAllNumeric(CallSign.Text) Then
                                ' An all-digit entry is a frequency and is handled the same way as
                                ' in Shift+Enter.
                                If Len(CallSign.Text) < 2 AndAlso CurrentOperator <> "CYRETEC" Then
                                    Exit Sub
                                End If
                                OldFreq2 = GetFreqFromCallsign(MyRadio.Frequency, False)
                                If (MyRadio.IsModeB4FrequencyRadio) Then
                                    NewFreq = SetFrequency(False, OldFreq2, MyRadio)
                                    Station.CurrentContest.SetMode(NewFreq, RadioNr)
                                    OldFreq2 = NewFreq.ToString("F2")
                                End If

                                CallSign.Text = ""
                                NewFreq = SetFrequency(False, OldFreq2, MyRadio)

                                If Not MyRadio.IsModeB4FrequencyRadio Then
                                    Station.CurrentContest.SetMode(NewFreq, RadioNr)
                                End If
                                Exit Sub

                            ElseIf Len(CallSign.Text) > 2 AndAlso Strings.Left(CallSign.Text, 1) = "/" AndAlso IsAllNumeric(Mid(CallSign.Text, 2)) Then
                                ' A slash followed by digits sets the other radio's frequency:
                                ' radio 2 from radio 1's window, radio 1 otherwise. The text is
                                ' read through GetFreqFromCallsign with the other radio's current
                                ' frequency.
                                If (RadioNr = 1) Then
                                    SetFrequency(False, GetFreqFromCallsign(OtherRadio.Frequency, True), Station.RadioFor(2))
                                Else
                                    SetFrequency(False, GetFreqFromCallsign(OtherRadio.Frequency, True), Station.RadioFor(1))
                                End If
                                CallSign.Text = ""
                                Exit Sub

                            ElseIf (CallSign.Text = "LIGHT") Then
                                ' LIGHT sets this radio to a fixed frequency value. The contest
                                ' mode is set before or after it, following the radio's
                                ' mode-before-frequency rule.
                                NewFreq = 400000000000.0
                                If (MyRadio.IsModeB4FrequencyRadio) Then
                                    Station.CurrentContest.SetMode(NewFreq, RadioNr)
                                End If

                                SetFrequency(False, NewFreq.ToString(), MyRadio)

                                If Not MyRadio.IsModeB4FrequencyRadio Then
                                    Station.CurrentContest.SetMode(NewFreq, RadioNr)
                                End If

                                CallSign.Text = ""
                                Exit Sub

                            ElseIf (CallSign.Text = "TOUR") Then
                                ' TOUR looks for two to four digits, a slash and two to four more
                                ' digits (for example "12/345") in the SNT, Misc, Exchange1,
                                ' Section and Name fields, in that order. The first match is
                                ' passed to ResetDupes and its field is cleared. If no field
                                ' matches, ResetDupes receives an empty string.
                                If System.Text.RegularExpressions.Regex.IsMatch(SNTText.Text, "^\d{2,4}/\d{2,4}$") = True Then
                                    ResetDupes(SNTText.Text)
                                    SNTText.Text = ""
                                ElseIf System.Text.RegularExpressions.Regex.IsMatch(MiscText.Text, "^\d{2,4}/\d{2,4}$") = True Then
                                    ResetDupes(MiscText.Text)
                                    MiscText.Text = ""
                                ElseIf System.Text.RegularExpressions.Regex.IsMatch(Exchange1Text.Text, "^\d{2,4}/\d{2,4}$") = True Then
                                    ResetDupes(Exchange1Text.Text)
                                    Exchange1Text.Text = ""
                                ElseIf System.Text.RegularExpressions.Regex.IsMatch(SectionText.Text, "^\d{2,4}/\d{2,4}$") = True Then
                                    ResetDupes(SectionText.Text)
                                    SectionText.Text = ""
                                ElseIf System.Text.RegularExpressions.Regex.IsMatch(NameText.Text, "^\d{2,4}/\d{2,4}$") = True Then
                                    ResetDupes(NameText.Text)
                                    NameText.Text = ""
                                Else
                                    ResetDupes("")
                                End If
                                CallSign.Text = ""
                                Exit Sub

                            ElseIf (CallSign.Text = "OPON") Then
                                ' OPON clears the box and opens the operator dialog.
                                CallSign.Text = ""
                                mnu_ConfigOperator_Click(mnu_ConfigOperator, New System.EventArgs())
                                Exit Sub

                            ElseIf (CallSign.Text = "BONUS") Then
                                CallSign.Text = ""
                                ' BONUS updates the bonus station calls only in the QSOPARTY
                                ' contest with a non-empty bonus list; the box is cleared either
                                ' way.
                                If Station.CurrentContest.Name = "QSOPARTY" And Len(BonusStationQsos) > 0 Then
                                    UpdateBonusStationCalls()
                                End If
                                Exit Sub

                            ElseIf (CallSign.Text = "ROVERQTH") Then
                                ' ROVERQTH clears the box only when ChangeRoverQTH reports
                                ' success; the buttons are reloaded in every case.
                                If Station.CurrentContestInstance.IsRoverMode() Then
                                    If ChangeRoverQTH() Then
                                        CallSign.Text = ""
                                    End If
                                Else
                                    ShowStatus(Me("NOROVERCHANGECAT"), False, False, RadioNr, False)
                                End If
                                LoadButtons(False, True, False)
                                Exit Sub

                            ElseIf (CallSign.Text = "COUNTYLINE") Then
                                CallSign.Text = ""
                                ' COUNTYLINE passes whether the received-number field is visible.
                                ChangeCountyLine(RcvNrText.Visible)
                                LoadButtons(False, True, False)
                                Exit Sub

                            ElseIf QTCMode = "RQTC" And Not (ReEditRadioNr = RadioNr) Then

                            ElseIf QTCMode = "RQTC" And ReEditRadioNr = RadioNr Then
                                ' In RQTC mode, an Enter on a window that is not re-editing stops
                                ' at the empty branch above. No later command, mode name or ESM
                                ' step runs then. When re-editing, the edited row is written back
                                ' and the reader is closed even if that fails. The call is then
                                ' added again, other multi-op stations are told if configured, and
                                ' the window leaves re-edit.
                                Try
                                    ct.ToRow((ct.RS), True, False, True, Nothing, False, False)
                                Finally
                                    DBSupport.CloseSQLiteDataReader(ct.RS)
                                End Try
                                DBSupport.AddACall(ct.CallSign)
                                If IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso Not CWIFMain.IsShuttingDown AndAlso IsLogQsAtAllStations Then
                                    MultiOpMgr.SendReEditQSO(ct, ct.Timestamp, OldCallsign)
                                End If
                                Wipe_Click(Wipe, New System.EventArgs())
                                ReEditRadioNr = 0
                                OldCallsign = ""
                                EditBtn.Enabled = True
                                SetCallFrame("", Nothing, False, False)
                                ' OldFreq2 is reused here to hold the call passed to
                                ' ShowTotalQTCs.
                                OldFreq2 = ct.CallSign
                                DBSupport.ShowTotalQTCs(OldFreq2, "")
                                RestoreCurrentContact()
                                Station.CurrentContest.EntryWindowInfo()
                                Station.CurrentContest.FrameText()
                                Station.RaiseClearSelectedContacts()

                            ElseIf QTCMode = "SQTC" And Not (ReEditRadioNr = RadioNr) Then

                            ElseIf (CallSign.Text = "CW" Or CallSign.Text = "USB" Or CallSign.Text = "LSB" Or CallSign.Text = "SSB" Or CallSign.Text = "AM" Or CallSign.Text = "FM" Or CallSign.Text = "SSTV") Then
                                ' In SQTC mode, a window that is not re-editing stops at the empty
                                ' branch above, so these mode names take effect only outside that
                                ' case. Analog mode names switch this radio's mode unless the
                                ' contest category is RTTY, PSK or DIGITAL. Before the switch, the
                                ' digital port is closed or the digital mode values are reset to
                                ' 0.
                                CallStr = SharedCode.UCase(Station.CurrentContestInstance.ModeCategory)
                                If CallStr <> "RTTY" And CallStr <> "PSK" And CallStr <> "DIGITAL" Then
                                    If IsDigital() Then
                                        CloseDigitalPortforModeChange()
                                    Else
                                        DigitalMMTYIo.DigitalMode = 0
                                        DigitalMMTYIo.DigitalMode2 = 0
                                    End If

                                    MyRadio.SetMode(CallSign.Text, False, True)
                                    SetRepeatTime()
                                    CallSign.Text = ""
                                Else
                                    MsgBox(Me("DIGIMODEONLY"), MsgBoxStyle.OkOnly, "Mode Disabled")
                                End If
                                Exit Sub

                            ElseIf (CallSign.Text = "RTTY" Or CallSign.Text = "PSK31" Or CallSign.Text = "PSK63" Or CallSign.Text = "PSK125" Or CallSign.Text = "PSK250" Or CallSign.Text = "JTTY") Then
                                ' Digital mode names are accepted when the category is mixed or
                                ' digital, RTTY or PSK. The digital port is reinitialised for the
                                ' typed name, and the radio mode is then taken from the mode
                                ' class. The repeat time is reset whether or not the change was
                                ' allowed.
                                CallStr = SharedCode.UCase(Station.CurrentContestInstance.ModeCategory)
                                If IsModeCatgryMixedOrDigital() Or CallStr = "RTTY" Or CallStr = "PSK" Then
                                    CallStr = CallSign.Text
                                    CallSign.Text = ""

                                    ReInitializeDigitalPortorLoad(CallStr)

                                    MyRadio.SetMode(ModeClass.RadioMode(RadioNr, -1), False, True)
                                Else
                                    MsgBox(Me("NODIGIMODES"), MsgBoxStyle.OkOnly, "Mode Disabled")
                                End If

                                SetRepeatTime()
                                Exit Sub

                            ElseIf (CallSign.Text = "FT8" Or CallSign.Text = "FT4" Or CallSign.Text = "FT2") Then
                                ' FT8, FT4 and FT2 clear the box and run the loader behind
                                ' mnuLoadWSJT_JTDX_Click, then reset the repeat time.
                                CallSign.Text = ""
                                mnuLoadWSJT_JTDX_Click(Me, New System.EventArgs())
                                SetRepeatTime()
                                Exit Sub

                            ElseIf (ReEditRadioNr = RadioNr) Then
                                ' Finishing a re-edit: a non-empty ErrorCheckData names the field
                                ' in error and stops the save with a message box.
                                If Len(ct.ErrorCheckData) > 0 Then
                                    MsgBox("This contact cannot be logged because the " & ct.ErrorCheckData & " field contains an error. ", MsgBoxStyle.Critical, "Contact Data Error")
                                    Exit Sub
                                End If
                                ' Whether the contact was a multiplier is recorded before saving.
                                ' The spot at the record's stored call and frequency is then
                                ' removed and the row is written. The reader is closed in Finally
                                ' even if either step throws.
                                IsInHaveSpot = ct.IsMultiplier1 Or ct.IsMultiplier2 Or ct.IsMultiplier3
                                Try
                                    PacketManager.DeleteExactSpot(ct.RS("Call"), ct.RS("Freq"))
                                    ct.ToRow((ct.RS), True, False, True, Nothing, False, False)
                                Finally
                                    DBSupport.CloseSQLiteDataReader(ct.RS)
                                End Try
                                DBSupport.AddACall(ct.CallSign)
                                ct.SpotContact(True)
                                If IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso Not CWIFMain.IsShuttingDown AndAlso IsLogQsAtAllStations Then
                                    MultiOpMgr.SendReEditQSO(ct, ct.Timestamp, OldCallsign)
                                End If
                                ' For a contact that was a multiplier, a deletion event is raised
                                ' with a fixed literal call rather than the contact's own call,
                                ' along with its frequency and mode.
                                If IsInHaveSpot Then
                                    Station.RaiseContactDeleted("XYZZY$", ct.Freq, ct.Mode)
                                End If

                                ' After the save, the spot list marks the station as worked, and
                                ' the last logged call for this radio is updated. The window then
                                ' leaves re-edit and restores the current contact.
                                PacketManager.StationWorked(ct)
                                LastContactLogged(RadioNr).CallSign = ct.CallSign
                                Wipe_Click(Wipe, New System.EventArgs())
                                ReEditRadioNr = 0
                                OldCallsign = ""
                                EditBtn.Enabled = True
                                SetCallFrame("", Nothing, False, False)

                                RestoreCurrentContact()
                                Station.RaiseClearSelectedContacts()
                                ' If a QTC window exists, it is asked to find an empty text field.
                                If DigitalMMTYIo.QTCWindow1 IsNot Nothing Then
                                    DigitalMMTYIo.QTCWindow1.FindEmptyTextField()
                                End If

                            ElseIf HandleAll Then
                                If IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso (MultiOpMgr.IsStackingForOtherStations() And Not IsPartnerLogging) Then
                                    'Only stacking QSOs so don't respond to ESM on this entry window...it will handle the ESM in response to the stack key from the dupesheet
                                    Exit Sub
                                End If

                                ' With ESM active for this mode, a multi-op send prohibition stops
                                ' the key with a status message before anything is sent.
                                If ESMstatus Then
                                    If ESMstatus = WantDoESM Then
                                        If IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso MultiOpMgr.IsSendingProhibited() Then
                                            ShowStatus(Me("ANOTHERSTATIONSEND"), True, True, RadioNr, False)
                                            Exit Sub
                                        End If

                                        ' In S&P mode (Run box unchecked) an empty call box can be
                                        ' filled from the frame. This needs a usable call drawn in
                                        ' the dupe colour, different from the stack's display
                                        ' call, outside digital modes. The call is then copied
                                        ' into the box and selected.
                                        If RunBox.CheckState = CheckState.Unchecked AndAlso Len(CallSign.Text) = 0 AndAlso IsUsableCallStr(CType(CalFrame, GroupBox).Text) AndAlso CalFrame.ForeColor = AppStyler.DupeColor And CType(CalFrame, GroupBox).Text <> Station.Stack.DisplayCall() And Not IsDigital() Then
                                            CallSign.Text = CType(CalFrame, GroupBox).Text
                                            CallSign.SelectionLength = Len(CallSign.Text)
                                        End If

                                        ' NextButtonToSend picks the message. The rest of this
                                        ' branch sends it and then advances the cursor or logs
                                        ' based on that same number.
                                        NextButton = NextButtonToSend()

                                        Select Case QTCMode
                                            Case "QSO", ""
                                                ' And binds tighter than Or, so this reads: the next
                                                ' button is the exchange, or it is the combined
                                                ' value HisCallButton + 120 * (ExchangeButton + 1)
                                                ' while UsesDigitalTimeRoutine is set. In either
                                                ' case MiscText receives the sent time, but only for
                                                ' a call of three or more characters with no
                                                ' MiscText yet.
                                                If (NextButton = ExchangeButton Or NextButton = (HisCallButton + 120 * (ExchangeButton + 1)) And UsesDigitalTimeRoutine) AndAlso (Len(CallSign.Text) > 2 And ct.MiscText = "") Then
                                                    ct.MiscText = Station.CurrentContest.SetSentTimeForContact(ct)
                                                End If
                                                ' With dueling CQs, if a CQ is being sent and the
                                                ' box is empty, the key returns without sending
                                                ' anything.
                                                If IsDuelingCQs AndAlso IsSending AndAlso LastMessageNumber = CQButton AndAlso Len(CallSign.Text) = 0 Then Exit Sub
                                                If Not CtrlDown Then
                                                    SendInfo(NextButton, "")
                                                End If
                                        End Select

                                        Select Case RunBox.CheckState

                                            Case CheckState.Checked

                                                ' In Run mode, the step after sending depends on the
                                                ' button. The combined value advances only in a
                                                ' digital mode with fill exchange and no "?" in the
                                                ' call. TU and the exchange log the contact.
                                                ' MyCallButton, and HisCallButton when cursor
                                                ' advances are pending, move on with SpacePressed. A
                                                ' button number equal to Keys.Return (13) logs only
                                                ' after both the exchange and TU have been sent.
                                                Select Case NextButton
                                                    Case HisCallButton + 120 * (ExchangeButton + 1)
                                                        If IsDigital() And DigitalMMTYIo.DigitalMode > 0 And IsFillExchange And InStr(CallSign.Text, "?") = 0 Then SpacePressed(False)
                                                    Case TUButton
                                                        LogContact(False, True)
                                                    Case MyCallButton ' I have sent His Call...
                                                        SpacePressed(False)
                                                    Case HisCallButton
                                                        If CursorAdvanceCount((CallSign.Text)) > 0 Then SpacePressed(False)
                                                    Case ExchangeButton
                                                        LogContact(False, True)
                                                    Case Keys.Return
                                                        If IsExchangeAlreadySent And IsTUAlreadySent Then
                                                            LogContact(False, True)
                                                        End If
                                                End Select

                                            Case Else

                                                ' In S&P mode the first Case value is (MyCallButton
                                                ' And IsFillExchange) And (cursor advance count >
                                                ' 0), which equals MyCallButton when both conditions
                                                ' hold and 0 otherwise. The exchange button advances
                                                ' and logs unless QSY-to-top is checked. The dupe
                                                ' button advances only when it is not the disabled
                                                ' button. Any other button logs once the exchange
                                                ' has been sent.
                                                Select Case NextButton
                                                    Case (MyCallButton And IsFillExchange) And (CursorAdvanceCount((CallSign.Text)) > 0)
                                                        If Len(CallSign.Text) > 2 Then SpacePressed(False)
                                                    Case ExchangeButton
                                                        If Len(CallSign.Text) > 2 Then
                                                            SpacePressed(False)
                                                            If Not IsQSYToTopChecked() Then LogContact(False, True)
                                                        End If
                                                    Case DupeButton
                                                        'this prevents the duplication of messages when a dupe sequence is completed and logged.
                                                        If Len(CallSign.Text) > 2 And Not (DupeButton = DisableButton) Then SpacePressed(False)
                                                    Case Else
                                                        If IsExchangeAlreadySent Then
                                                            ' When the TU button's tooltip contains {RUN}, a
                                                            ' local CQ spot is added at the active radio's
                                                            ' frequency before the contact is logged.
                                                            If InStr(ToolTip1.GetToolTip(SendBtn(TUButton)), "{RUN}") > 0 Then Packet.AddCQLiteralRowAndSpot(Station.ActiveRadio.Frequency, "Local spot " & ModeClass.ContactMode(RadioNr, -1), Station.ActiveRadio.SplitFrequency, Station.MyCall, True, True)
                                                            LogContact(False, True)
                                                        End If
                                                End Select
                                        End Select
                                    End If

                                Else 'Not ESM so simply log the contact...
                                    LogContact(False, True)
                                End If
                            End If

                        ' Matches Insert, or a configured insert key, whose guard makes that
                        ' second value 0 when none is set. A semicolon key is left unhandled while
                        ' the CW window is visible.
                        Case Keys.Insert, InsKeycode And (InsKeycode > 0)
                            If KeyCode = Keys.OemSemicolon And IsVisible("CWWindow") Then
                                AlreadyHandled = NotHandled
                            Else
                                Select Case True
                                    Case IsDigital()
                                        ' NoErrorString is True when QsoErrorString returns empty
                                        ' text for the current contact; it selects between the
                                        ' sub-branches that follow.
                                        Dim NoErrorString As Boolean = Len(Station.CurrentContest.contestobj.QsoErrorString(ct)) = 0
                                        ' Digital mode without ESM: an empty box is first filled
                                        ' from the digital interface, with InsertUsed set. The
                                        ' combined value is then sent unless the call is a dupe
                                        ' and IsWorkDupes is off.
                                        If ESMstatus = False Then
                                            If Len(CallSign.Text) = 0 And ESMstatus = False Then
                                                DigitalMMTYIo.InsertUsed = True
                                                DigitalLoggerIf.DIO_GrabCallsign(True, False)
                                                If Not (ct.IsDupe() And IsWorkDupes = False) Then
                                                    Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                End If
                                            Else
                                                If Not (ct.IsDupe() And IsWorkDupes = False) Then
                                                    Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                End If
                                            End If
                                        ElseIf ESMstatus = WantDoESM Then

                                            ' Digital mode with ESM, Run mode: an empty box is
                                            ' filled from the digital interface first. In each
                                            ' sub-case a dupe sends DupeButton unless IsWorkDupes
                                            ' is set, and anything else sends the combined value.
                                            ' InsertUsed is set in every case except a box that
                                            ' already holds a call with an empty error string.
                                            If btnRun.Checked = True Then
                                                If Len(CallSign.Text) = 0 Then
                                                    DigitalMMTYIo.InsertUsed = True
                                                    DigitalLoggerIf.DIO_GrabCallsign(True, False)

                                                    If ct.IsDupe() Then
                                                        If IsWorkDupes Then
                                                            Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                        Else
                                                            Call SendInfo(DupeButton, "")
                                                        End If
                                                    Else
                                                        Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                    End If
                                                ElseIf (Len(CallSign.Text) > 0) And (Not NoErrorString) Then
                                                    DigitalMMTYIo.InsertUsed = True
                                                    If ct.IsDupe() Then
                                                        If IsWorkDupes Then
                                                            Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                        Else
                                                            Call SendInfo(DupeButton, "")
                                                        End If
                                                    Else
                                                        Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                    End If
                                                Else
                                                    If ct.IsDupe() Then
                                                        If IsWorkDupes Then
                                                            Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                        Else
                                                            Call SendInfo(DupeButton, "")
                                                        End If
                                                    Else
                                                        Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                    End If
                                                End If

                                            ElseIf btnSP.Checked = True Then
                                                ' Digital mode with ESM, S&P mode: after an empty
                                                ' box is filled, SpacePressed advances and a
                                                ' non-dupe sends MyCallButton. A filled box with a
                                                ' non-empty error string also sends MyCallButton for
                                                ' a non-dupe. A filled box with an empty error
                                                ' string sends the combined value.
                                                If Len(CallSign.Text) = 0 Then
                                                    DigitalMMTYIo.InsertUsed = True
                                                    DigitalLoggerIf.DIO_GrabCallsign(True, False)
                                                    SpacePressed(False)
                                                    If ct.IsDupe() Then
                                                        If IsWorkDupes Then
                                                            Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                        Else
                                                            Call SendInfo(DupeButton, "")
                                                        End If
                                                    Else
                                                        Call SendInfo(MyCallButton, "")
                                                    End If

                                                ElseIf (Len(CallSign.Text) > 0) And Not NoErrorString Then
                                                    DigitalMMTYIo.InsertUsed = True
                                                    If ct.IsDupe() Then
                                                        If IsWorkDupes Then
                                                            Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                        Else
                                                            Call SendInfo(DupeButton, "")
                                                        End If
                                                    Else
                                                        Call SendInfo(MyCallButton, "")
                                                    End If
                                                Else
                                                    If ct.IsDupe() Then
                                                        If IsWorkDupes Then
                                                            Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                        Else
                                                            Call SendInfo(DupeButton, "")
                                                        End If
                                                    Else
                                                        Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                                    End If
                                                End If
                                            End If

                                        End If

                                    Case IsDigital() And Len(CallSign.Text) = 0 And ESMstatus
                                        DigitalMMTYIo.InsertUsed = True
                                        DigitalLoggerIf.DIO_GrabCallsign(True, False)
                                        SpacePressed(False)
                                        Call SendInfo(MyCallButton, "")

                                    Case IsDigital() And Not IsExchangeAlreadySent And ESMstatus
                                        DigitalMMTYIo.InsertUsed = True
                                        EntryWindow_KeyDown(Me, New System.Windows.Forms.KeyEventArgs(Keys.Return))

                                    Case Else
                                        ' Outside digital modes, Insert sends the combined value
                                        ' HisCallButton + 120 * (ExchangeButton + 1).
                                        Call SendInfo(HisCallButton + 120 * (ExchangeButton + 1), "")
                                End Select
                            End If

                        Case Keys.Escape
                            ' Escape is forwarded to this radio's MRInstance when MorseRunner mode
                            ' is active. It then turns tuning off if the tune menu is checked, and
                            ' stops sending through the stop button's handler.
                            If IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
                                MRInstance(RadioNr).SendKeyDown(Keys.Escape)
                            End If
                            If mnuToolTune.Checked = True Then mnuToolTune_Click(mnuToolTune, New System.EventArgs())
                            btn_stop_Click(btn_stop, New System.EventArgs())
                            Exit Sub

                        Case UpArrowCode
                            ' In MorseRunner mode the arrows adjust RIT instead of tuning.
                            ' Otherwise Up tunes down and Down tunes up. IsReverseUpDown affects
                            ' this branch twice: once in the swapped arrow codes and again in the
                            ' RIT direction chosen here.
                            If IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
                                If IsReverseUpDown Then
                                    MRInstance(RadioNr).SetRITUP()
                                Else
                                    MRInstance(RadioNr).SetRITDOWN()
                                End If
                                Exit Sub
                            End If
                            MyRadio.TuneDown()
                            Exit Sub

                        Case DnArrowCode
                            If IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
                                If IsReverseUpDown Then
                                    MRInstance(RadioNr).SetRITDOWN()
                                Else
                                    MRInstance(RadioNr).SetRITUP()
                                End If
                                Exit Sub
                            End If
                            MyRadio.TuneUp()
                            Exit Sub

                        Case Keys.F13
                            ' F13 and F14 run accelerated tuning, and IsReverseUpDown swaps the
                            ' direction.
                            If IsReverseUpDown Then
                                MyRadio.AcceleratedTuneUp()
                            Else
                                MyRadio.AcceleratedTuneDown()
                            End If
                            Exit Sub

                        Case Keys.F14
                            If IsReverseUpDown Then
                                MyRadio.AcceleratedTuneDown()
                            Else
                                MyRadio.AcceleratedTuneUp()
                            End If
                            Exit Sub

                        Case Keys.Pause And (IsSO1V <> True)
                            ' Pause swaps the transmitting radio. With dueling CQs,
                            ' IsDontStartAnotherCQ is set even if the swap is then refused because
                            ' sending is under way or the inactive radio's WinKey has not finished
                            ' initialising.
                            If IsDuelingCQs Then IsDontStartAnotherCQ = True
                            If IsSending Or IsSSBSending Or RTTYIsSending Then Exit Sub
                            If Station.InActiveRadio.IsWinKey AndAlso Not CW.IsWinkeyInitComplete Then Exit Sub

                            ForcedSO2RWindow()
                            ' In SO2R the radios are always swapped. In SO2V they are swapped when
                            ' the active radio is the focus radio; otherwise the focus radio's
                            ' frequency is set again.
                            If IsSO2R Then
                                Station.SwapRadios()
                            ElseIf IsSO2V Then
                                If Station.ActiveRadio.RadioNr = Station.FocusRadio.RadioNr Then
                                    Station.SwapRadios()
                                Else
                                    Station.FocusRadio.SetFrequency(Station.FocusRadio.Frequency, True, False, False, True)
                                End If
                            End If

                            ' The entry window of the radio that is now active is restored if
                            ' minimized, made visible, and given focus in its call sign box.
                            If (Station.EntryWindowFor(Station.ActiveRadio.RadioNr).WindowState = FormWindowState.Minimized) Then
                                Station.EntryWindowFor(Station.ActiveRadio.RadioNr).WindowState = FormWindowState.Normal
                                Station.EntryWindowFor(Station.ActiveRadio.RadioNr).Visible = True
                            End If
                            Station.EntryWindowFor(Station.ActiveRadio.RadioNr).CallSign.Focus()

                            SetFocusMainInvoker() 'this allow win 10 to bring the proper entry window to the front.

                            ' In SO2V, an empty call on the focus radio's side raises a spot check
                            ' at that radio's frequency.
                            If IsSO2V Then
                                If Station.FocusRadio.RadioNr = 1 Then
                                    If Len(Station.LeftContact.CallSign) = 0 Then
                                        Station.RaiseCheckForSpotAtFrequency(Station.leftRadio.Frequency, 1, False, True)
                                    End If
                                Else
                                    If Len(Station.RightContact.CallSign) = 0 Then
                                        Station.RaiseCheckForSpotAtFrequency(Station.rightRadio.Frequency, 2, False, True)
                                    End If
                                End If
                            End If
                            UpdateNoRadio()
                            Exit Sub

                        Case Keys.PageDown
                            ' With two keyboards, the speed change goes to the window whose
                            ' keyboard source matches. The unmodified key uses CwSpeedKeyIncr.
                            If Two_Keyboards Then
                                If Current_Keyboard = Keyboard_Source(1) Then
                                    Station.EntryWindowFor(1).CWPgDown(CwSpeedKeyIncr, True, True)
                                Else
                                    Station.EntryWindowFor(2).CWPgDown(CwSpeedKeyIncr, True, True)
                                End If
                            Else
                                CWPgDown(CwSpeedKeyIncr, True, False)
                            End If
                            Exit Sub

                        Case Keys.PageUp
                            If Two_Keyboards Then
                                If Current_Keyboard = Keyboard_Source(1) Then
                                    Station.EntryWindowFor(1).CWPgUp(CwSpeedKeyIncr, True, True)
                                Else
                                    Station.EntryWindowFor(2).CWPgUp(CwSpeedKeyIncr, True, True)
                                End If
                            Else
                                CWPgUp(CwSpeedKeyIncr, True, False)
                            End If
                            Exit Sub

                        Case Keys.Oemtilde
                            ' In SO1V with IsDisableStereoKey set, nothing happens. Outside SO2R
                            ' this radio's dual receive toggles. In SO2R the two-radio flag flips
                            ' and stereo is set for the focused window. When the DVK is not
                            ' active, pin 5 of the active radio's control port is also set to
                            ' match the flag.
                            If IsSO1V AndAlso IsDisableStereoKey Then Exit Sub

                            If Not IsSO2R Then
                                MyRadio.ToggleDualReceive()
                            Else
                                IsTwoRadioDualReceive = Not IsTwoRadioDualReceive
                                CYRETECPorts.SetStereo(Station.FocusWindowNr, IsTwoRadioDualReceive)
                                If Not IsDVKActive(RadioNr) Then
                                    If Not IsNotObject(Station.ActiveRadio.RadioControlPort) Then
                                        Station.ActiveRadio.RadioControlPort.PinSet(5, IsTwoRadioDualReceive)
                                    End If
                                End If
                            End If
                            Exit Sub

                        Case Keys.OemPipe
                            ' In SO2V, for the three listed radio types in CW: without dual
                            ' receive, the focus swap is refused while sending. With dual receive,
                            ' no WinKey and this radio's port selected for CW, the focus is
                            ' swapped with False and the method returns while sending. In other
                            ' modes without dual receive, any kind of sending refuses the swap.
                            If IsSO2V Then
                                If Not IsNotObject(MyRadio.Port) Then
                                    If MyRadio.Port.RadioType = RadioCodes.kK3 OrElse MyRadio.Port.RadioType = RadioCodes.kK4 OrElse MyRadio.Port.RadioType = RadioCodes.kKX3 Then
                                        If ActiveRadio.IsCWMode() Then
                                            If Not Station.ActiveRadio.IsDualReceive Then
                                                ' Normal mode - can change radio focus when not sending.
                                                If IsSending Then
                                                    Exit Sub
                                                End If
                                            ElseIf Not Station.ActiveRadio.IsWinKey AndAlso ActiveRadio.CWPortSelection = MyRadio.Port.PortNumber AndAlso IsSending Then
                                                SwapFocus(False, -1)
                                                Exit Sub
                                            End If
                                        ElseIf Not Station.ActiveRadio.IsDualReceive AndAlso (IsSending Or IsSSBSending Or RTTYIsSending) Then
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If

                            ' Focus is swapped here only when two keyboards are not in use. In
                            ' digital dueling-CQ mode, the swap is also recorded as made by the
                            ' user.
                            If Not Two_Keyboards Then
                                SwapFocus(True, -1)
                            End If

                            If IsDuelingCQs And IsDigital() Then
                                DigitalMMTYIo.DigitalUserSwappedFocus = True
                            End If

                            Exit Sub

                        Case Keys.Add
                            ' Unmodified Add and Subtract zoom this radio's own bandmap, the
                            ' reverse of the Shift versions.
                            If RadioNr = Station.leftRadio.RadioNr Then
                                If IsNotObject(LeftBandMap) Then Exit Sub
                                LeftBandMap.mnu_ZoomIn_Click(Nothing, New System.EventArgs())
                            Else
                                If IsNotObject(RightBandmap) Then Exit Sub
                                RightBandmap.mnu_ZoomIn_Click(Nothing, New System.EventArgs())
                            End If
                            Exit Sub

                        Case Keys.Subtract
                            If RadioNr = Station.leftRadio.RadioNr Then
                                If IsNotObject(LeftBandMap) Then Exit Sub
                                LeftBandMap.mnu_ZoomOut_Click(Nothing, New System.EventArgs())
                            Else
                                If IsNotObject(RightBandmap) Then Exit Sub
                                RightBandmap.mnu_ZoomOut_Click(Nothing, New System.EventArgs())
                            End If
                            Exit Sub

                        Case Else
                            AlreadyHandled = NotHandled
                    End Select
            End Select

            ' Reached only by branches that did not return early.
            ActiveRadioInterface = Nothing
            ' An Alt key code is replaced with 0, so the caller receives 0 through the ByRef
            ' parameter.
            If KeyCode = Keys.Menu Then KeyCode = 0
            ' The next send button is highlighted only when the key is still marked as handled.
            If AlreadyHandled Then HighlightNextButton()

        Catch ex As Exception
            ' Any exception is passed to HandleError and not rethrown. AlreadyHandled keeps
            ' whatever value it had when the exception occurred.
            HandleError(ex, "", "", "")
        End Try
    End Sub


End Class
End Namespace
