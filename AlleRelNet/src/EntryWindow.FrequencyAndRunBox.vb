' Drives one entry window's status indicators, radio frequency entry, run/search-and-pounce mode,
' call-sign shortcuts and choice of the next send button. SetDotColors sets colour and visibility
' of Reddot (transmit or receive) and Greendot (focus) and hides the other window's Reddot.
' SetRunBox switches run mode on or off by whether the radio sits on a CQ frequency and reports
' changes to the multi-op manager. SetFrequency turns typed or prompted text into an absolute,
' offset or shorthand frequency and refuses SO2R moves onto the other radio's band.
' NextButtonToSend picks a send button from run state, dupe status and which exchange fields are
' filled.
Imports System.Threading
Imports AlleRel.AlleRelCommon

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm


    ''' <summary>
    ''' Reddot colour: XmitColor while transmitting, otherwise MultColor for receive and XmitColor
    ''' for transmit. In two-window mode that colour goes to the focus window's dot, which may not
    ''' be this one. The isRX argument is only read; when set, it also triggers the
    ''' digital-interface update at the end.
    ''' </summary>
    Sub SetDotColors(Optional ByRef isRX As Boolean = False)


        ' These hold the MultiMultColor channels and are used only to build BaseColor.
        Dim sourceAlpha As Byte
        Dim sourceBlue As Byte
        Dim sourceGreen As Byte
        Dim sourceRed As Byte
        Dim BaseColor As Color
        Dim Temp As Color

        sourceAlpha = AppStyles.MultiMultColor.A
        sourceBlue = AppStyles.MultiMultColor.B
        sourceGreen = AppStyles.MultiMultColor.G
        sourceRed = AppStyles.MultiMultColor.R

        Try

            ' Red is always 0. Green is the source green less 100, kept within 1 to 255, so 60
            ' gives 1 and 200 gives 100. Blue and alpha are the source's.
            BaseColor = Color.FromArgb(sourceAlpha, Min(255, 0), Max(1, Min(255, sourceGreen - 100)), Min(255, sourceBlue))

            ' Transmitting takes priority over the radio's receive state.
            If (IsSending = True Or RTTYIsSending = True) Then   ' Are we transmitting?
                Reddot.ForeColor = AppStyles.XmitColor
            Else
                ' In two-window mode the focus window's dot is forced visible here. This window's
                ' own visibility is settled in the next block.
                If (IsTwoWindow = True) Then

                    If (Station.ActiveRadio.isRX) Then
                        Station.EntryWindowFor(Station.FocusWindowNr).Reddot.ForeColor = AppStyles.MultColor
                    Else
                        Station.EntryWindowFor(Station.FocusWindowNr).Reddot.ForeColor = AppStyles.XmitColor
                    End If
                    Station.EntryWindowFor(Station.FocusWindowNr).Reddot.Visible = True

                Else
                    If Not (MyRadio.isRX) Then
                        Reddot.ForeColor = AppStyles.XmitColor
                    Else
                        Reddot.ForeColor = AppStyles.MultColor
                    End If
                End If
            End If

            If (IsTwoWindow = True) Then

                ' A non-focus window's dot is hidden outright only when dueling CQs, focus-other,
                ' always-swap and Ctrl-F1 sending are all off. In every other case, including the
                ' focus window and single-window mode, it shows exactly when the active radio is
                ' this window's radio.
                If (Station.FocusWindowNr <> RadioNr) Then
                    If (IsDuelingCQs = False) Then
                        If (IsFocusOther = False) Then
                            If (IsFocusOtherAlwaysSwap = False) Then
                                If (IsSendingCTRLF1 = False) Then
                                    Reddot.Visible = False
                                Else
                                    Reddot.Visible = (Station.ActiveRadio.RadioNr = RadioNr)
                                End If
                            Else
                                Reddot.Visible = (Station.ActiveRadio.RadioNr = RadioNr)
                            End If
                        Else
                            Reddot.Visible = (Station.ActiveRadio.RadioNr = RadioNr)
                        End If
                    Else
                        Reddot.Visible = (Station.ActiveRadio.RadioNr = RadioNr)
                    End If
                Else
                    Reddot.Visible = (Station.ActiveRadio.RadioNr = RadioNr)
                End If
            Else
                Reddot.Visible = (Station.ActiveRadio.RadioNr = RadioNr)
            End If

            ' Unless IsSO1V, at most one Reddot shows: making this one visible hides the other
            ' window's, if that window exists.
            If (Reddot.Visible = True) Then
                If Not IsSO1V Then
                    If Not Station.OtherEntryWindow(RadioNr) Is Nothing Then
                        Station.OtherEntryWindow(RadioNr).Reddot.Visible = False
                    End If
                End If
            End If

            CalFrame.Invalidate()

            ' This window's Greendot always takes the full multiplier colour. Only the other
            ' window's Greendot is recoloured below.
            Greendot.ForeColor = AppStyles.MultiMultColor
            Greendot.Visible = True

            ' The non-focus window's Greendot gets BaseColor, a darkened shade, in stereo, or the
            ' form background so it blends in otherwise. When window 1 has focus, window 2 is
            ' checked for existence first; the else branch addresses window 1 directly.
            If (Station.FocusWindowNr = 1) Then
                If (IsTwoWindow And Not Station.EntryWindowFor(2) Is Nothing) Then
                    If ((IsStereo = True)) Then
                        Station.EntryWindowFor(2).Greendot.ForeColor = BaseColor
                    Else

                        Station.EntryWindowFor(2).Greendot.ForeColor = AppStyles.FormBackColor
                    End If
                End If

                ' The two branches guard the digital-interface update differently: an existing
                ' DigitalInterface1 plus two-window mode here, IsDigital() in the other branch.
                If (isRX And Not DigitalInterface1 Is Nothing And IsTwoWindow) Then
                    Call DIO_InterfaceVariable(Station.ActiveRadio.RadioNr)
                End If
            Else
                If ((IsStereo = True)) Then
                    Station.EntryWindowFor(1).Greendot.ForeColor = BaseColor
                Else
                    Station.EntryWindowFor(1).Greendot.ForeColor = AppStyles.FormBackColor
                End If

                If (isRX And IsDigital()) Then
                    Call DIO_InterfaceVariable(Station.ActiveRadio.RadioNr)
                End If
            End If

        Catch ex As Exception
            ' Errors are reported through HandleError and the dots keep whatever state they
            ' reached.
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the frequency applied or requested as split. On the early exits and on error it
    ''' returns Nothing, since no value is set. aRadio is r, or the focus radio when r is absent.
    ''' </summary>
    Function SetFrequency(ByRef SplitArg As Boolean, Optional ByRef freqstr As String = "", Optional ByRef r As RadioInterface = Nothing)
        Dim aRadio As RadioInterface

        Dim d As Double
        Try
            If (IsNotObject(r) = True) Then   ' Was no Radio object passed to us?
                aRadio = Station.FocusRadio()
            Else
                aRadio = r
            End If

            ' A non-empty entry worth zero, such as "0", with SplitArg turns split off on MyRadio,
            ' not necessarily aRadio, and returns without retuning.
            If (Len(freqstr) > 0 And Val(freqstr) = 0 And SplitArg = True) Then  'only turn split off if freq is ""
                Call MyRadio().SetSplit(False)
                Exit Function
            End If

            Dim aFreq As String

            aFreq = freqstr

            ' An empty freqstr prompts the user and sets IsResetRadios before the prompt. The
            ' split prompt text comes from Me.Item keys. A Nothing reply ends the function.
            If (Len(freqstr) = 0) Then
                IsResetRadios = True
                If (SplitArg = True) Then
                    aFreq = InputBoxW(Me.Item("SPLITFREQP1") + CStr(aRadio.MHz()) + Me.Item("SPLITGREQP2"), "Set Split Frequency", , Me.Left, Me.Top)
                Else
                    aFreq = InputBoxW("Enter frequency or " + vbCrLf + "offset from " + CStr(aRadio.MHz()) + "000 kHz or" + vbCrLf + "offset from current frequency as +offset or -offset", "Set Frequency (use CTL-f9 to set split)", , Me.Left, Me.Top)
                End If
                If (IsNothing(aFreq) = True) Then
                    Exit Function
                End If
            End If
            If (aFreq = "" And SplitArg = True) Then  'only turn split off if freq is ""
                Call MyRadio().SetSplit(False)
            End If
            ' Any non-numeric reply, including an empty one, retunes aRadio to MyRadio's current
            ' frequency and returns Nothing.
            If (Not IsNumeric(aFreq)) Then
                aRadio.SetFrequency(MyRadio.Frequency(), True)
                Exit Function
            End If

            d = CDbl(aFreq)

            ' A leading sign makes the entry an offset from aRadio's frequency, so "+2" on 14025
            ' gives 14027 and "-5" gives 14020.
            If (Mid(Trim(aFreq), 1, 1) = "+" Or Mid(Trim(aFreq), 1, 1) = "-") Then
                d = aRadio.Frequency() + CDbl(aFreq)
            Else

                Dim myband As Single

                myband = BandFor(aRadio.Frequency)
                ' On band 24 short entries expand: 891 gives 24891, and 91 gives 24891 via the
                ' 24800 base. A full 24891 matches no case and is kept. CInt rounds decimals only
                ' for the case test.
                If (myband = 24) Then
                    Select Case CInt(aFreq)
                        Case 890 To 990 '24891
                            d = d + 24000
                        Case 0 To 199 '24091
                            d = d + 24800
                    End Select
                ElseIf myband = 10 Then
                    ' On band 10, 5 gives 10105 and 120 gives 10120. Entries of 1000 or more pass
                    ' unchanged.
                    Select Case CInt(aFreq)
                        Case 0 To 99 '10XXX
                            d = d + 10100
                        Case 100 To 999
                            d = d + 10000
                    End Select
                Else
                    ' Below 1000 the entry replaces the last three digits of the current
                    ' frequency, so 30 on 14025.3 gives 14030. The two range shifts then apply in
                    ' order. On 3525, typing 10 gives 3010, then 3510. On 1825, typing 50 gives
                    ' 1050, then 1850.
                    If d < 1000 Then
                        d = ((CLng(aRadio.Frequency) \ 1000) * 1000) + d
                    End If
                    If d >= 3000 And d < 3500 Then
                        d = d + 500
                    End If
                    If d >= 1000 And d < 1800 Then
                        d = d + 800
                    End If
                End If
            End If

            ' Split requests skip the SO2R band check below.
            If SplitArg Then
                aRadio.SetSplitFrequency(d)
            Else
                ' Holding Shift bypasses the SO2R same-band guard. From the left radio's window
                ' the change is allowed when both radios already share a band or the right radio
                ' is not on the target band. From the other window it is refused when the radios
                ' differ and the left radio already sits on the target band.
                If (IsSO2R = True) Then ' this logic prevents CYRETEC from going to same band with 2 radios
                    If Control.ModifierKeys <> Keys.Shift Then
                        If (RadioNr = Station.leftRadio.RadioNr) Then        ' are we making this change on the active radio?
                            If ((Station.rightRadio.Band = Station.leftRadio.Band) Or (Station.rightRadio.Band <> BandFor(CSng(d)))) Then        ' is the inactive radio the same band using CYRETEC ?
                                GoTo aLRG
                            Else
                                ' The refusal clears the message box title, shows the warning and
                                ' returns Nothing without retuning.
                                aNIMB.Title.Text = ""
                                NIMBAppendTextInvoke("Can not set both radios to the same band using CYRETEC Logger !" & vbCrLf &
                                                     "To set both radios to the same band you must use radio controls.", ForeColor, True)
                                Exit Function
                            End If

                        Else
                            ' turning R on ? see if its going to the same band as L
                            If Not Station.rightRadio.Band = Station.leftRadio.Band Then
                                If Station.leftRadio.Band = BandFor(CSng(d)) Then        ' is the inactive radio the same band using CYRETEC ?
                                    aNIMB.Title.Text = ""
                                    NIMBAppendTextInvoke("Can not set both radios to the same band using CYRETEC Logger !" & vbCrLf &
                                                         "To set both radios to the same band you must use radio controls.", ForeColor, True)
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                End If
aLRG:
                aRadio.SetFrequency(d, True)
            End If

            Return d

        Catch ex As Exception
            ' On error the radio keeps whatever was applied before the exception.
            HandleError(ex)
        End Try

    End Function

    ''' <summary>
    ''' Falls back from the typed call to the call in CalFrame, but only when that text passes
    ''' IsUsableCallStr.
    ''' </summary>
    Public Function CallOrSpot() As String
        CallOrSpot = CallSign.Text
        If (CallSign.Text = "") Then
            If (IsUsableCallStr(CalFrame.Text)) Then
                CallOrSpot = CallFrameCall()
            End If
        End If
    End Function

    Public Function SpotOrCQ() As String
        ' Takes the first space-separated token of CalFrame, so a spot line yields its leading
        ' word.
        SpotOrCQ = Trim(FirstToken(CalFrame.Text, " "))
    End Function

    ''' <summary>
    ''' Fallback chain: typed call, then the whole CalFrame text unless it is the "CQ-Frequency"
    ''' placeholder, then the last call logged on this radio.
    ''' </summary>
    Private Function CallOrSpotOrLastCall() As String
        Dim Cs As String

        Cs = CallSign.Text

        If (Len(Cs) = 0 And CalFrame.Text <> "CQ-Frequency") Then
            Cs = CalFrame.Text
        End If
        If (Len(Cs) = 0) Then
            Cs = LastContactLogged(RadioNr).CallSign
        End If
        CallOrSpotOrLastCall = Cs

    End Function
    ''' <summary>
    ''' Same as CallOrSpotOrLastCall without the CalFrame step.
    ''' </summary>
    Public Function CallOrLastCall() As String
        Dim Cs As String

        Cs = CallSign.Text

        If (Len(Cs) = 0) Then
            Cs = LastContactLogged(RadioNr).CallSign
        End If
        CallOrLastCall = Cs

    End Function


    ''' <summary>
    ''' Stops NAudio playback only if something is playing, so calling it when idle does nothing.
    ''' </summary>
    Private Sub CYRETECStopPlay()

        Try

            If (NAudioPlayer.IsNAudioPlaying) Then
                NAudioPlayer.WavePlayerStop()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Sub SetRunBox()

        ' altQCount is Static, so it persists across calls and counts how long an Alt-Q press
        ' keeps run mode forced. The first press lasts four passes, because the counter starts at
        ' 0 and is cleared at 3. Later presses last three, because the reset sets it to 0 and the
        ' increment then makes it 1.
        Static altQCount As Short
        Dim wasMultBox As Short

        Try

            ' The state before any change, compared at the end to decide whether to send status.
            wasMultBox = RunBox.CheckState

            ' IsDontSetRunBox skips only the mode switch. Repeat labels, re-edit colour, status
            ' and call-stack handling still run.
            If Not IsDontSetRunBox Then
                ' On a CQ frequency run mode is set, unless IsDontRunCQ is on without a pending
                ' Alt-Q.
                If (PacketManager.IsCQFrequency(MyRadio().Frequency()) = True) Then ' CQ mode!
                    If (IsDontRunCQ = False Or IsAltQPressed = True) Then
                        If (IsAltQPressed = True) Then
                            If (altQCount >= 3) Then
                                IsAltQPressed = False
                                altQCount = 0
                            End If
                            altQCount += 1
                        End If

                        If RunBox.CheckState = CheckState.Unchecked Then
                            RunBox.CheckState = CheckState.Checked
                        End If
                        RunLabel.Text = "Ru"
                        RunBox.ForeColor = Color.Blue
                        SetTextBoxesBackColor(Color.White)
                        If (IsMultiUser = True) Then
                            If Not MultiOpMgr Is Nothing Then
                                If Not IsNotObject(MultiOpMgr.MyStation()) Then
                                    ' Only a positive CQ frequency for the transmit frequency and
                                    ' mode is posted to this station's multi-op record.
                                    If PacketManager.CQFrequencyFor(MyRadio().TXFreq(), ct.Mode) > 0.0 Then
                                        MultiOpMgr.MyStation().CQFrequency = PacketManager.CQFrequencyFor(MyRadio().TXFreq(), ct.Mode)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Off a CQ frequency, search-and-pounce is set unless both IsDontAutoSP and
                    ' IsMultiUser are true. A leftover "CQ-Frequency" placeholder is cleared, and
                    ' the repeat timer and its icon are stopped.
                    If (IsDontAutoSP = False) Or (IsMultiUser = False) Then

                        If RunBox.CheckState = CheckState.Checked Then
                            RunBox.CheckState = CheckState.Unchecked
                        End If

                        If (RunBox.CheckState = CheckState.Unchecked) And CalFrame.Text = "CQ-Frequency" Then
                            SetCallFrame("", Nothing, False, False)
                        End If

                        RunLabel.Text = "SP"
                        RunBox.ForeColor = Color.Black
                        SetTextBoxesBackColor(AppStyles.GridMainColor)
                        RepeatTimer.Enabled = False
                        RepeatIcon1.Visible = False
                    End If
                End If
            End If

            ' Dueling CQs takes precedence over CQ repeat for the mode letters.
            If (IsDuelingCQs = True) Then
                RepeatMode.Text = "D"
                RepeatIcon1.Text = "D"
            Else
                If (IsCQRepeat = True) Then
                    RepeatMode.Text = "R"
                    RepeatIcon1.Text = "P"
                Else
                    RepeatMode.Text = ""
                    RepeatIcon1.Text = ""
                End If
            End If

            ' Re-editing on this radio overrides the background colour set above.
            If (ReEditRadioNr = RadioNr) Then
                SetTextBoxesBackColor(Color.LightBlue)
            End If

            ' Status goes out only when the check state actually changed during this call.
            If (IsMultiUser = True And wasMultBox <> RunBox.CheckState) Then
                If Not IsNotObject(MultiOpMgr) Then
                    MultiOpMgr.SendStatus(RunBox.CheckState)
                End If
            End If

            ' Leaving run mode drops any stacked calls and closes the stack.
            If RunLabel.Text = "SP" Then
                If CallsStacked Then
                    CallsStacked = False
                    If Not Callstack Is Nothing Then
                        Callstack.ClearStackandClose()
                    End If
                End If

            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Autocompletes CallSign when exactly one known call starts with aString. lastMatchLength
    ''' remembers the last completion's length. If the user has deleted below it, for example
    ''' backspacing "K1ABC" to "K1AB", the function returns False and lowers the mark, so the
    ''' deletion is not undone at once.
    ''' </summary>
    Public Function TrySetUniqueProspectiveCall(ByVal aString As String) As Boolean
        Static lastMatchLength As Short
        Dim prospectiveCall As String
        Dim typedLength As Short
        prospectiveCall = ""
        typedLength = aString.Length
        If lastMatchLength > typedLength Then
            lastMatchLength = typedLength
            prospectiveCall = aString
            Return False
        Else
            ' prospectiveCall is reset to "" on every call, so this returns False only for an empty string.
            If aString = prospectiveCall Then
                Return False
            End If
        End If
        ' Only a unique partial match completes. Zero or several matches leave CallSign untouched.
        Dim arr As String() = SuperCheckPartialManager.GetStartsWithPartialMatchCalls(DBSupport.Calls.ToArray, aString)
        If arr.Length = 1 Then
            ' The flag stays raised while the text is replaced and CallSign_TextChanged is invoked
            ' directly. Finally lowers it even if either step throws.
            IsIgnoreCallsignChange = True
            Try
                prospectiveCall = arr(0)
                lastMatchLength = arr(0).Length
                CallSign.Text = arr(0)
                ' Selects the part beyond what was typed, so further typing overwrites the
                ' suggested remainder.
                CallSign.SelectionStart = typedLength
                CallSign.SelectionLength = arr(0).Length
                CallSign_TextChanged(CallSign, New System.EventArgs())
                Return True
            Finally
                IsIgnoreCallsignChange = False
            End Try
        Else
            Return False
        End If
    End Function

    ' figure out which button should next send
    Private Function NextButtonToSend() As Short

        ' Returns 0 when no control has been recorded. CallFieldFilled is true when
        ' CheckForIsFilled returns an empty string. Select Case True takes the first true case, so
        ' case order is precedence. If no case matches, the result stays 0.
        Dim CallFieldFilled As Boolean
        NextButtonToSend = 0

        If (TypeName(LastControl) <> "Nothing") Then
            CallFieldFilled = (Len(Station.CurrentContest.contestobj.CheckForIsFilled(ct, Me)) = 0)
            Select Case RunBox.CheckState
                Case CheckState.Checked
                    Select Case True
                        Case LastControl.name = CallSign.Name And Len(CallSign.Text) = 0
                            NextButtonToSend = CQButton
                        Case InStr(CallSign.Text, "?") > 0
                            ' Packs two button numbers into one value: HisCallButton in the units
                            ' digit and ExchangeButton plus one in the tens. A his-call button of
                            ' 2 and an exchange button of 1 give 22.
                            NextButtonToSend = HisCallButton + (ExchangeButton + 1) * 10
                        Case Len(CallSign.Text) > 0 And IsExchangeAlreadySent = False _
                            And (lbl_Dupe.Visible = False Or IsWorkDupes = True) _
                            And (Len(Trim(SendBtn.Item(HisCallButton).Tag)) > 0 Or Station.ActiveRadio.IsSSBMode)
                            NextButtonToSend = HisCallButton + (ExchangeButton + 1) * 10
                        Case Len(CallSign.Text) > 0 And IsExchangeAlreadySent = False _
                            And (lbl_Dupe.Visible = False Or IsWorkDupes = True) _
                            And Len(Trim(SendBtn.Item(HisCallButton).Tag)) = 0
                            NextButtonToSend = ExchangeButton
                        Case CallsStacked = True And IsSOCallStackError = False _
                            And NextCallButton < DisableButton And Len(CallSign.Text) > 0 _
                            And CallFieldFilled And (IsExchangeAlreadySent Or Len(Trim(SendBtn.Item(HisCallButton).Tag)) = 0)
                            ' A stacked next-call button is chosen only if its tag contains
                            ' LOGTHENPOP, compared without case. Otherwise the thank-you button is
                            ' sent.
                            If InStr(1, SendBtn.Item(NextCallButton).Tag, "LOGTHENPOP", CompareMethod.Text) Then
                                NextButtonToSend = NextCallButton
                            Else
                                NextButtonToSend = TUButton
                            End If

                        Case Len(CallSign.Text) > 0 And CallFieldFilled _
                            And (IsExchangeAlreadySent Or Len(Trim(SendBtn.Item(HisCallButton).Tag)) = 0) _
                            And IsTUAlreadySent = False
                            NextButtonToSend = TUButton
                        Case Len(CallSign.Text) > 0 And lbl_Dupe.Visible = True And (IsWorkDupes = False) And DupeButton <> DisableButton
                            NextButtonToSend = DupeButton
                        ' Reached only when no earlier case matched and fields are still missing.
                        ' From the call field it sends call plus exchange; elsewhere it sends
                        ' Again if that button is enabled.
                        Case Not CallFieldFilled
                            If (LastControl.Name = "CallSign") Then
                                NextButtonToSend = HisCallButton + (ExchangeButton + 1) * 10
                            Else
                                If (AgainButton <> DisableButton) Then
                                    NextButtonToSend = AgainButton
                                Else
                                    NextButtonToSend = HisCallButton + (ExchangeButton + 1) * 10
                                End If
                            End If
                        Case CallFieldFilled And Not IsTUAlreadySent
                            NextButtonToSend = ExchangeButton
                        Case Len(CallSign.Text) > 0 And CallFieldFilled And IsExchangeAlreadySent And IsTUAlreadySent
                            NextButtonToSend = NoButton
                    End Select


                ' Search-and-pounce rules: a dupe with complete fields, or a dupe while in the
                ' call field, sends nothing. From the call field otherwise it sends my call.
                Case CheckState.Unchecked
                    Select Case True
                        Case Len(CallSign.Text) > 0 And lbl_Dupe.Visible = True And CallFieldFilled = True
                            NextButtonToSend = NoButton
                        Case LastControl.name <> CallSign.Name And CallFieldFilled = False
                            If (AgainButton <> DisableButton) Then
                                NextButtonToSend = AgainButton
                            Else
                                NextButtonToSend = ExchangeButton
                            End If
                        Case LastControl.name = CallSign.Name And lbl_Dupe.Visible = True
                            NextButtonToSend = NoButton
                        Case LastControl.name = CallSign.Name
                            NextButtonToSend = MyCallButton
                        ' Sends nothing when fields filled and exchange sent agree, both true or
                        ' both false. Otherwise it falls to the exchange button.
                        Case CallFieldFilled = IsExchangeAlreadySent
                            NextButtonToSend = NoButton
                        Case Else
                            NextButtonToSend = ExchangeButton
                    End Select
            End Select

        End If

    End Function

End Class
End Namespace
