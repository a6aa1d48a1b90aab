' Sends one Entry Window message, or two button messages joined, on behalf of a macro, and treats
' any CQ button or {CQ} text as a real CQ. SendInfo2 decodes the button index and builds the
' message text. It swaps radios when this window's radio is not active, then does the CQ
' bookkeeping: spot, Run state, multi-op status, dueling CQs and the repeat timer. Finally it
' dispatches on the contact mode to SendCW, SendSSB, SendRTTY or a Morse Runner instance. It reads
' and updates many shared form and station flags, so the order of these steps matters.
Imports System.Numerics
Imports AlleRel.Net.AlleRelCommon
Imports AlleRel.Net.SharedCode
Imports RawInput_dll
Imports System.Threading.Thread
Imports AlleRel.Net.Mode
Imports System.Runtime.Caching
Imports Microsoft
Imports NorveNix
Imports System.Net.Mail


Namespace AlleRel.Net

Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Index packs up to two buttons: Index Mod 120 is the first button and (Index \ 120) - 1 the
    ''' second, so 243 gives buttons 3 and 1, and 5 gives button 5 with -1 meaning no second. A
    ''' non-empty aStr replaces the first button's tag as the message text.
    ''' </summary>
    Public Sub SendInfo2(ByRef Index As Short, Optional ByRef aStr As String = "")
        'Separate routine for situations where a macro sends
        'Entry Window data.  In these cases - the CQ lit was not pressed,
        'so dontrepeatcq will be set.  We don't want that..
        'In SendInfo, no buttons are treated a CQ, but this routine
        'must treat any CQ buttons as if CQ was pressed.

        Dim MessageNoPoints As Short
        Dim MessageNr As Short
        Dim NewLabel As String
        ' When set, RepeatTimer.Tag later receives Index instead of "-1". It is taken from
        ' IsCQRepeat only on the CQ path.
        Dim LocalDontRepeatCQ As Boolean
        Dim LocalDoingCQ As Boolean
        ' Records whether a Ctrl-Fx send was under way on entry, because IsSendingCTRLFx is
        ' cleared right away. It later stops RunBoxClick from toggling Run.
        Dim WasF1Sent As Boolean = False

        ' Worked out once for this window's radio before anything is sent. It decides whether the
        ' focus may move to the other window in ESM.
        Dim IsESMMode As Boolean = ESMbyMode(ModeClass.ContactMode(RadioNr, -1))

        Try

            DoNotAdvance = False

            If IsSendingCTRLFx Then WasF1Sent = True
            IsSendingCTRLFx = False

            ' Example: Index 130 gives MessageNoPoints 10 and MessageNr 0. Any first button of 12
            ' or more is rejected just below.
            MessageNoPoints = Index Mod 120
            MessageNr = CType((Index \ 120) - 1, Short)

            ' F1Pressed follows only the first button. A CQ given as the second button or through
            ' {CQ} does not set it.
            If MessageNoPoints = CQButton Then F1Pressed = True Else F1Pressed = False

            If MessageNoPoints >= 12 Then Exit Sub
            ' The serial number is set up before sending if either half is the exchange button.
            If MessageNoPoints = ExchangeButton Or MessageNr = ExchangeButton Then SetSerialNumber()
            ' A lone His Call message sets DoNotAdvance. His Call combined with another button
            ' does not.
            If MessageNoPoints = HisCallButton And MessageNr = -1 Then DoNotAdvance = True

            dispmsg = SendBtn(MessageNoPoints).Text
            ' Indexes 12 to 119 have already left, so any Index above 100 here carries a second
            ' button with MessageNr of at least 0.
            If Index > 100 Then dispmsg = dispmsg & "+" & SendBtn(MessageNr).Text
            ' A multi-op mult station working only mults may not CQ. It shows the MULTNOCQ text in
            ' the NIMB window and sends nothing.
            If IsMultiUserAndMultiOpMgr() Then
                If IsDontWorkNonMults Then
                    If Station.CurrentContestInstance.IsMultiOne() Then
                        If MessageNoPoints = CQButton Then
                            aNIMB.Title.Text = ""
                            NIMBAppendTextInvoke(Me("MULTNOCQ"), ForeColor, True)
                            Exit Sub
                        End If
                    End If
                End If
            End If

            Dim MessageBase As String
            Dim originalmessage As String = ""
            ' originalmessage stays empty when the text comes from aStr. It is passed on only to
            ' SendSSB.
            If Len(aStr) > 0 Then
                MessageBase = aStr
            Else
                MessageBase = SendBtn(MessageNoPoints).Tag
                originalmessage = SendBtn(MessageNoPoints).Text
            End If

            If MessageNr >= 0 Then
                ' On voice (non-digital phone) the messages are comma-joined wave files and
                ' Empty.Wav placeholders are dropped. Example: "Empty.Wav" plus "tu.wav" becomes
                ' ",tu.wav", and the leading comma is then stripped to give "tu.wav".
                If Not IsDigital() AndAlso ModeClass.IsPhone(RadioNr, -1) Then
                    If InStr(MessageBase, "Empty.Wav", CompareMethod.Text) > 0 Then
                        MessageBase = ""
                    End If
                    If InStr(SendBtn(MessageNr).Tag, "Empty.Wav", CompareMethod.Text) = 0 Then
                        MessageBase = MessageBase & "," & SendBtn(MessageNr).Tag
                    End If

                    If Strings.Left(MessageBase, 1) = "," Then
                        MessageBase = Mid(MessageBase, 2)
                    End If
                ElseIf ModeClass.IsCW(RadioNr, -1) Then
                    ' CW joins the two messages with CallExchSeparator. Every other mode uses a
                    ' single space.
                    MessageBase = MessageBase & CallExchSeparator & SendBtn(MessageNr).Tag
                Else
                    MessageBase = MessageBase & " " & SendBtn(MessageNr).Tag
                End If

            End If

            ' A message made only of {RX} or {ESC} is acted on only in digital modes. Elsewhere
            ' nothing is sent.
            If MessageBase.ToUpper() = "{RX}" Or MessageBase.ToUpper() = "{ESC}" Then
                If Not IsDigital() Then
                    Exit Sub
                End If
            End If

            ' On phone with an LPT port object that is a DVK, a blank message becomes Empty.Wav so
            ' the DVK path below still fires. Blank messages in other modes, or with no port
            ' object, send nothing.
            If Len(Trim(MessageBase)) = 0 Then
                If ModeClass.IsPhone(RadioNr, -1) AndAlso Not IsNotObject(CYRETECPorts.LPTPortFor(RadioNr)) Then
                    If CYRETECPorts.LPTPortFor(RadioNr).IsDVK Then
                        MessageBase = "Empty.Wav"
                    End If
                Else
                    Exit Sub
                End If
            End If
            ' Recorded before the radio swap. It is overwritten with CQButton if the text holds
            ' {CQ}.
            LastButton = Index


            If Index = -1 Then Exit Sub  'ESC pressed
            IsLastMessageCQ = False
            SwappedRadios = False
            ' A macro may target the window of the inactive radio. Any transmission in progress is
            ' stopped first (Escape to Morse Runner if used), and on SO2R the minimum switch time
            ' is waited out before swapping.
            If Not (Station.ActiveRadio.RadioNr = RadioNr) And Not (IsSO1V) Then
                If IsSending Or IsSSBSending Or RTTYIsSending Then
                    If IsMorseRunnerMode Then
                        If IsMorseRunnerOpen() Then
                            MRInstance(RadioNr).SendKeyDown(Keys.Escape)
                        End If
                    End If
                    StopSending(False, True)
                    Application.DoEvents()
                    If IsSO2R Then
                        sSleep(SO2RMinimumSwitchTime)
                    End If
                End If
                Station.SwapRadios()
                SwappedRadios = True
                ' On SO2V the radio is polled and given time to settle after the swap. Example:
                ' with OutputMinDelay 20 the wait is KillTime(160), or KillTime(230) for an Icom.
                If IsSO2V Then
                    Station.RadioFor(1).TimerPop()
                    If Not (Station.RadioFor(1).IsIcom()) Then
                        KillTime(100 + 3 * Station.RadioFor(1).OutputMinDelay)
                    Else
                        KillTime(150 + 4 * Station.RadioFor(1).OutputMinDelay)
                    End If
                End If
            End If

            ' {CQ} inside the text marks the macro as a CQ even when it is not on the CQ button.
            ' The tag is removed case-insensitively so it is never sent.
            If InStr(1, MessageBase, "{CQ}", vbTextCompare) > 0 Then
                LocalDoingCQ = True
                LastButton = CQButton
                MessageBase = Replace(MessageBase, "{CQ}", "", , , CompareMethod.Text)
            Else
                LocalDoingCQ = False
            End If


            ' CQ handling: post a local spot, note whether CQ repeat is on, and mark the last
            ' message as a CQ.
            If MessageNoPoints = CQButton Or LocalDoingCQ Then
                Packet.AddCQLiteralRowAndSpot(ActiveRadio.Frequency, "Local spot " & ModeClass.ContactMode(RadioNr, -1), ActiveRadio.SplitFrequency, Station.MyCall, True, True)
                LocalDontRepeatCQ = IsCQRepeat
                IsLastMessageCQ = True
                ' Only the SCQ timer of radio 1 or 2 is stopped. Other radio numbers match no
                ' case.
                If SCQ Then
                    Select Case RadioNr
                        Case 1
                            DigitalInterface1.SCQTimer.Enabled = False
                        Case 2
                            DigitalInterface2.SCQTimer.Enabled = False
                    End Select
                End If

                ' Multi-op partners get this station's CQ frequency and Run state before the Run
                ' box is forced on below. MultiOpMgr is skipped when Nothing.
                If (IsMultiUser) Then
                    If MultiOpMgr IsNot Nothing Then
                        MultiOpMgr.MyStation().CQFrequency = ActiveRadio.SplitFrequency
                        MultiOpMgr.SendStatus(RunBox.CheckState)
                    End If
                End If

                ' A CQ always puts this window into Run. Open graphical bandmaps are repainted so
                ' they show the change.
                If RunBox.CheckState = CheckState.Unchecked Then
                    RunBox.CheckState = CheckState.Checked
                    If IsWindowOpen("GraphicalBandmap 1", "") Then

                        If TypeName(LeftBandMap) <> "Nothing" Then LeftBandMap.Invalidate()
                    End If
                    If IsWindowOpen("GraphicalBandmap 2", "") Then
                        If TypeName(RightBandmap) <> "Nothing" Then RightBandmap.Invalidate()
                    End If
                End If


                ' Dueling CQs on two radios: the other window is also put into Run. If a contact
                ' was logged within the last 15 seconds, the same button is sent once from the
                ' other radio's window and this call ends. IsPostQSODuelingCQDone keeps that
                ' hand-off from repeating.
                If IsDuelingCQs And (IsSO2R Or IsSO2V) Then
                    If Station.OtherEntryWindow(RadioNr).RunBox.Checked = False Then
                        Station.OtherEntryWindow(RadioNr).RunBox.Checked = True
                    End If
                    If DateDiff(DateInterval.Second, LogRecentContactTime, GMTNow()) <= 15 Then
                        If Not IsPostQSODuelingCQDone Then  'Don't re-enter here after we just sent a CQ for this guy..
                            IsPostQSODuelingCQDone = True
                            If RadioNr = 1 Then
                                Station.rightRadio.MakeActiveRadio()
                                MainEntryWindow.Activate()
                                ' SO2V shares one radio, so on it the UI is pumped around a 350
                                ' pause before the other window sends.
                                If Not IsSO2R Then
                                    Application.DoEvents()
                                    sSleep(350)
                                    Application.DoEvents()
                                End If
                                Station.EntryWindowFor(2).SendInfo(MessageNoPoints, "")
                            Else
                                Station.leftRadio.MakeActiveRadio()
                                SO2RWindow.Activate()
                                If Not IsSO2R Then
                                    Application.DoEvents()
                                    sSleep(350)
                                    Application.DoEvents()
                                End If
                                Station.EntryWindowFor(1).SendInfo(MessageNoPoints, "")
                            End If
                            Exit Sub
                        End If
                    End If
                End If

                CalFrame.ForeColor = AppStyler.CQColor
                RunBox.ForeColor = AppStyler.HighlightColor
                ' With IsDontRunCQ set and no dueling, RunBoxClick toggles Run back. It is skipped
                ' when a Ctrl-Fx send was pending on entry.
                If IsDontRunCQ And Not IsDuelingCQs Then
                    If Not WasF1Sent Then RunBoxClick()
                End If

                If (IsMultiUser) Then
                    If MultiOpMgr IsNot Nothing Then
                        MultiOpMgr.SendCQFrequency(ActiveRadio.SplitFrequency)
                    End If
                End If

                ' LastCQFrequency is saved, and the call frame reads "CQ-Frequency", which the
                ' focus rules below treat as a blank call.
                LastCQFrequency = ActiveRadio.SplitFrequency
                SetCallFrame("CQ-Frequency", Nothing, False, False)
            End If
            RepeatTimer.Enabled = False
            'Repeat for CQ MIGHT be still turned on. If DontRepeatCQ has been set
            'current CQ completes, and RepeatTimer event turns it off.

            If RepeatTime <= 0 Then
                RepeatTime = 5000
            End If

            RepeatTimer.Interval = RepeatTime

            ' The tag holds the full packed Index when LocalDontRepeatCQ is set, and "-1"
            ' otherwise. A non-repeating send also resets CurrentCQCounter and MaxCQEndTime unless
            ' dueling CQs.
            If LocalDontRepeatCQ Then
                RepeatTimer.Tag = CType(Index, String)
            Else 'POTENTIAL CQ
                RepeatTimer.Tag = "-1"
                If Not IsDuelingCQs Then
                    CurrentCQCounter = 1
                    MaxCQEndTime = 0
                End If
            End If

            ' This radio is made active before sending. SendingRadioNr records which radio the
            ' text went out on.
            Station.MakeRadioActive(RadioNr)
            SendingRadioNr = ActiveRadio.RadioNr
            Select Case ModeClass.ContactMode(RadioNr, -1)
                Case "CW", "CW-R"
                    If LocalDontRepeatCQ And IsSending Then Exit Sub   'Stop repeating current CQ
                    ' The focus moves to the other window when either IsFocusOther is on and both
                    ' calls are blank, or IsFocusOtherAlwaysSwap is on and this call is blank.
                    ' Ctrl-F1 and short repeats never qualify. The message must hold text beyond
                    ' macros, and the focus must be on the active radio's window.
                    If (IsFocusOther AndAlso Not CTRLF1 AndAlso Not RepeatShort AndAlso Station.AreBothCallsBlank()) _
                        OrElse (IsFocusOtherAlwaysSwap AndAlso (Not CTRLF1) AndAlso (Not RepeatShort) AndAlso Len(CallSign.Text) = 0) Then
                        If RemoveAllMacros(MessageBase) <> "" _
                            AndAlso Station.FocusWindowNr = Station.ActiveRadio.RadioNr Then
                            ' Outside ESM the move always happens. In ESM it needs Fill Exchange,
                            ' or else a call frame that is blank, shows CQ-Frequency or is in the
                            ' dupe colour.
                            If Not IsESMMode Or (IsFillExchange And IsESMMode) Then
                                SetFocusOther()

                            ElseIf CalFrame.Text = "" Or CalFrame.Text = "CQ-Frequency" Or CalFrame.ForeColor = AppStyler.DupeColor Then
                                SetFocusOther()
                            End If
                        End If
                    End If

                    ' A {CTRLF macro sets the short-repeat flags when the Ctrl-Fx toggle option is
                    ' on. These are checked after SendCW returns.
                    If (IsCTRLFx_Toggle AndAlso InStr(1, MessageBase, "{CTRLF", vbTextCompare) > 0) Then
                        RepeatShort = True
                        RepeatTime = 9
                    End If

                    ' Morse Runner simulation replaces SendCW. A radio with zero frequency gets
                    ' 14000.1 (radio 1) or 21000.1 (any other) so the simulator has a frequency.
                    ' The callsign, number and message text go to this radio's instance, and a
                    ' thread is started for the button.
                    If IsMorseRunnerMode And IsMorseRunnerOpen() Then
                        If Station.ActiveRadio.Frequency() = 0 Then
                            If RadioNr = 1 Then
                                Station.ActiveRadio.VFOAFrequency = (14000.1)
                            Else
                                Station.ActiveRadio.VFOAFrequency = (21000.1)
                            End If
                        End If

                        Select Case MessageNoPoints

                            Case HisCallButton

                                ' His Call followed by Exchange sends both through one "F5+F2"
                                ' thread and records LastCallSent. In CQWPXCW the sent number is
                                ' set as "5NN " plus SentNR.
                                If MessageNr = ExchangeButton Then
                                    LastCallSent = ct.CallSign
                                    MRInstance(RadioNr).SetText(ct.CallSign, String.Empty, String.Empty)
                                    If Station.CurrentContest.Name = "CQWPXCW" Then
                                        MRInstance(RadioNr).SetMSGNR("5NN " & ct.SentNR.ToString())
                                    End If
                                    StartMorseRunnerThread("F5+F2")
                                Else
                                    MRInstance(RadioNr).SetText(ct.CallSign, String.Empty, String.Empty)
                                    StartMorseRunnerThread("HisCallButton")
                                End If
                            Case TUButton
                                ' The TU call comes from the entry box, then the contact, then
                                ' LastCallSent. The call is resent only when it differs from
                                ' LastCallSent, while CQWPXCW always resends it with the received
                                ' number.
                                If CallSign.Text <> "" Then
                                    NewLabel = CallSign.Text
                                ElseIf ct.CallSign <> "" Then
                                    NewLabel = ct.CallSign
                                Else
                                    NewLabel = LastCallSent
                                End If
                                If LastCallSent <> NewLabel Then MRInstance(RadioNr).SetText(NewLabel, "599", String.Empty)
                                If Station.CurrentContest.Name = "CQWPXCW" Then MRInstance(RadioNr).SetText(NewLabel, "599", ct.NR)
                                ' tumsg and cqmsg are read from settings only while empty,
                                ' defaulting to "TU" and "CQ". Later sends reuse the cached text.
                                If tumsg = "" Then tumsg = GetCYRETECSetting("MRTU", "TU")
                                MRInstance(RadioNr).SetMSGTU(tumsg)
                                StartMorseRunnerThread("TU")

                                sSleep(500)

                            Case CQButton
                                If cqmsg = "" Then cqmsg = GetCYRETECSetting("MRCQ", "CQ")
                                MRInstance(RadioNr).SetMSGCQ(cqmsg)
                                StartMorseRunnerThread("CQ")
                            Case ExchangeButton
                                If Station.CurrentContest.Name = "CQWPXCW" Then MRInstance(RadioNr).SetMSGNR("5NN " & ct.SentNR.ToString())
                                StartMorseRunnerThread("ExchangeButton")
                            Case HisCallButton
                                MRInstance(RadioNr).SetText(ct.CallSign, String.Empty, String.Empty)
                                StartMorseRunnerThread("HisCallButton")
                            Case AgainButton
                                StartMorseRunnerThread("AgainButton")
                            Case DupeButton
                                StartMorseRunnerThread("DupeButton")
                            Case MyCallButton
                                StartMorseRunnerThread("MyCallButton")
                        End Select

                        ' The same flag logic runs after normal sends. IsTUAlreadySent is set only
                        ' once the exchange has gone out for a call in progress.
                        If Len(ct.CallSign) > 0 Then
                            If MessageNoPoints = ExchangeButton Then IsExchangeAlreadySent = True
                            If MessageNr = ExchangeButton Then IsExchangeAlreadySent = True
                            If IsExchangeAlreadySent Then
                                If MessageNoPoints = TUButton Then IsTUAlreadySent = True
                                If MessageNr = TUButton Then IsTUAlreadySent = True
                            End If
                        End If
                        ' The simulator path ends here, so the Run and dot-colour bookkeeping
                        ' below is not done for it.
                        Exit Sub
                    End If

                    If CTRLF1 Then IsSendingCTRLF1 = True
                    '*** SENDING CW *** HERE
                    SendCW(MessageBase, Index, dispmsg)
                    ' After a short repeat, the timer is restarted through SetRepeatTime and MaxCQ
                    ' is reloaded from MaxRepeatCQ, defaulting to 0.
                    If RepeatTime = 9 Then  'Means that it was a short repeat
                        RepeatTimer.Enabled = True
                        SetRepeatTime()
                        MaxCQ = GetCYRETECSetting("MaxRepeatCQ", 0)
                    End If
                    CTRLF1 = False
                ' Phone: a message naming Empty.Wav on a DVK port drives the DVK pin for this
                ' Index. The repeat timer is enabled right away when repeating.
                Case "USB", "LSB", "AM", "FM"

                    If Not IsNotObject(CYRETECPorts.LPTPortFor(RadioNr)) Then
                        If CYRETECPorts.LPTPortFor(RadioNr).IsDVK Then
                            If InStr(1, MessageBase, "Empty.Wav", CompareMethod.Text) > 0 Then
                                SetDVKPin(Index, True)
                                If LocalDontRepeatCQ Then RepeatTimer.Enabled = True
                            End If
                        End If
                    End If
                    If (IsFocusOther AndAlso Not CTRLF1 AndAlso Not RepeatShort AndAlso Station.AreBothCallsBlank()) _
                        OrElse (IsFocusOtherAlwaysSwap AndAlso (Not CTRLF1) AndAlso (Not RepeatShort) AndAlso Len(CallSign.Text) = 0) Then
                        If RemoveAllMacros(MessageBase) <> "" _
                            AndAlso Station.FocusWindowNr = Station.ActiveRadio.RadioNr Then
                            If Not IsESMMode Or (IsFillExchange And IsESMMode) Then
                                SetFocusOther()

                            ElseIf CalFrame.Text = "" Or CalFrame.Text = "CQ-Frequency" Or CalFrame.ForeColor = AppStyler.DupeColor Then
                                SetFocusOther()
                            End If
                        End If
                    End If

                    If (IsCTRLFx_Toggle AndAlso InStr(1, MessageBase, "{CTRLF", vbTextCompare) > 0) Then
                        RepeatShort = True
                        RepeatTime = 9
                    End If
                    If CTRLF1 Then IsSendingCTRLF1 = True
                    SendSSB(MessageBase, False, False, Index, dispmsg, originalmessage)
                    CTRLF1 = False

                ' Digital modes refuse to send unless digital operation is active. They then obey
                ' the SO2R single-transmitter rule before sending.
                Case "RTTY", "PSK31", "PSK63", "PSK125", "PSK250", "QPSK31", "QPSK63", "QPSK125", "QPSK250", "FSK", "GMSK",
                      "DOMINO", "HELL", "FMHELL", "HELL80", "MT63", "THOR", "THRB", "THRBX", "OLIVIA", "MFSK8", "MFSK16", "JTTY"

                    If Not IsSO2R Then
                        ' Outside SO2R, a repeating send arriving while RTTY is still transmitting
                        ' ends the current repeat and sends nothing.
                        If LocalDontRepeatCQ Then   'Next message, could be anything
                            If RTTYIsSending Then Exit Sub   'Stop repeating current CQ
                        End If
                    End If

                    If Not IsDigital() Then
                        MsgBox(Me("XMITDIGSUBP1") & vbCrLf & vbCrLf & Me("XMITDIGSUBP2"), vbExclamation)
                        Exit Sub
                    End If

                    ' When the other radio is transmitting, FirstOneWins drops this send.
                    ' LastOneWins aborts both digital interfaces and pumps the UI until each one
                    ' reports it has stopped.
                    If IsSO2R AndAlso Not OtherRadio().isRX Then
                        Select Case SingleTxLockout
                            Case SingleTxLockoutType.FirstOneWins
                                If OtherRadio().isRX = False Then Exit Sub

                            Case SingleTxLockoutType.LastOneWins
                                If DigitalInterface1 IsNot Nothing Then
                                    DigitalInterface1.AbortXmit()
                                    While RTTY1isSending
                                        Application.DoEvents()
                                    End While
                                End If

                                If DigitalInterface2 IsNot Nothing Then
                                    DigitalInterface2.AbortXmit()
                                    While RTTY2isSending
                                        Application.DoEvents()
                                    End While
                                End If

                            Case Else
                                ' Nothing at present

                        End Select
                    End If

                    If (IsFocusOther AndAlso Not CTRLF1 AndAlso Not RepeatShort AndAlso Station.AreBothCallsBlank()) _
                        OrElse (IsFocusOtherAlwaysSwap AndAlso (Not CTRLF1) AndAlso (Not RepeatShort) AndAlso Len(CallSign.Text) = 0) Then
                        If RemoveAllMacros(MessageBase) <> "" _
                            AndAlso Station.FocusWindowNr = Station.ActiveRadio.RadioNr Then
                            If Not IsESMMode Or (IsFillExchange And IsESMMode) Then
                                SetFocusOther()

                            ElseIf CalFrame.Text = "" Or CalFrame.Text = "CQ-Frequency" Or CalFrame.ForeColor = AppStyler.DupeColor Then
                                SetFocusOther()
                            End If
                        End If
                    End If


                    Application.DoEvents()
                    ' In digital modes a CQ on the first button never becomes a short repeat,
                    ' unlike CW and phone.
                    If Not (MessageNoPoints = CQButton) Then
                        If (IsCTRLFx_Toggle AndAlso InStr(1, MessageBase, "{CTRLF", vbTextCompare) > 0) Then
                            RepeatShort = True
                            RepeatTime = 9
                        End If
                    End If
                    If CTRLF1 Then IsSendingCTRLF1 = True
                    '*** SEND RTTY HERE ***
                    SendRTTY(MessageBase, dispmsg, Index)
                    If RepeatTime = 9 Then  'Means that it was a short repeat
                        RepeatTimer.Enabled = True
                        SetRepeatTime()
                        MaxCQ = GetCYRETECSetting("MaxRepeatCQ", 0)
                    End If
                    CTRLF1 = False
            End Select

            ' Sets Run with the "Ru" label, blue text and white boxes, then clears RunMacroEnabled
            ' so the next send is not affected.
            If RunMacroEnabled Then  'This macro ended in F2 or similar. Now continue with run
                If RunBox.CheckState = CheckState.Unchecked Then
                    RunBox.CheckState = CheckState.Checked
                    RunLabel.Text = "Ru"
                    RunBox.ForeColor = Color.Blue
                    SetTextBoxesBackColor(Color.White)
                End If
                RunMacroEnabled = False
            End If

            ' These are updated only for sends that reach this point, not for early exits.
            IsDontStartAnotherCQ = False
            LastMessageNumber = Index
            SetDotColors(False)
            If Len(ct.CallSign) > 0 Then
                If MessageNoPoints = ExchangeButton Then IsExchangeAlreadySent = True
                If MessageNr = ExchangeButton Then IsExchangeAlreadySent = True
                If IsExchangeAlreadySent Then
                    If MessageNoPoints = TUButton Then IsTUAlreadySent = True
                    If MessageNr = TUButton Then IsTUAlreadySent = True
                End If
            End If

            ' The repeat icon shows while a CQ repeat is pending or dueling CQs are on.
            RepeatIcon1.Visible = LocalDontRepeatCQ Or IsDuelingCQs

        Catch ex As Exception
            ' Any failure is passed to HandleError. Flags already changed earlier in the send stay
            ' as they are.
            HandleError(ex, "", "", "")
        End Try

    End Sub


End Class

End Namespace
