' Handles two events raised by the CW interface for an entry window: a footswitch changing state
' and the end of a transmission. The footswitch handler keeps the new and previous state string
' per port in FSNow and FSPrev to detect presses and releases, then acts according to the port's
' configured function. The stopped-sending handler clears sending flags and acts on the control
' tokens left in EndSubstitutions. It also moves focus and repeats CQs on two-radio setups, sends
' stacked CW or drops transmit, and re-arms RepeatTimer. Both handlers read and write form state
' shared with other handlers, so the order of steps inside each matters.
Option Explicit On
Imports System.Threading
Imports AlleRel.AlleRelGlobals
Imports AlleRel.RadioInterfaces
Imports System.Math

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' The port number doubles as the radio number, so the band lockout, push-to-talk, Esc and
    ''' first-one-wins functions act only for port 1. FSNow is written first so every branch
    ''' compares the new state with FSPrev, and each branch updates FSPrev itself.
    ''' </summary>
    Public Sub cwprt_FootswitchChanged(portnum As Integer, state As String) Handles CWIFInt.FootswitchChanged

        Dim Port As CYRETECPort
        Port = CYRETECPorts.CYRETECPortForPortNum(portnum)
        FSNow(portnum) = state
        Dim RadioNr As Int16 = portnum
        Select Case Port.FSFunction
            Case "Band Lockout"
                If RadioNr = 1 Then
                    FSFunctStr = Port.FSFunction

                    ' Only an ON that follows an OFF engages the lockout; any other pair releases
                    ' it. For example, OFF then ON gives True, and a second ON event (FSPrev now
                    ' ON) gives False.
                    If FSNow(portnum) = "ON" AndAlso FSPrev(portnum) = "OFF" Then
                        FSBandLockout = True
                    Else
                        FSBandLockout = False
                    End If
                    ' BandLockOut runs on a thread-pool task, so this handler returns without
                    ' waiting for it.
                    Task.Run(Sub()
                                 BandLockOut(FSBandLockout)

                             End Sub)
                    FSPrev(portnum) = FSNow(portnum)
                End If
            Case "Normal"
                If RadioNr = 1 Then
                    Dim RunLoop As Boolean = False
                    ' A repeated ON or repeated OFF is ignored and leaves FSPrev unchanged, so
                    ' push-to-talk reacts only to real edges.
                    If FSNow(portnum) = "ON" AndAlso FSPrev(portnum) = "ON" Then
                        Exit Select
                    End If
                    If FSNow(portnum) = "OFF" AndAlso FSPrev(portnum) = "OFF" Then
                        Exit Select
                    End If
                    ' RunLoop is True for a press (OFF to ON) and stays False for a release (ON to
                    ' OFF), which tells StartFootSwitchPtt the direction.
                    If FSNow(portnum) = "ON" AndAlso FSPrev(portnum) = "OFF" Then
                        RunLoop = True
                    End If

                    FSPrev(portnum) = FSNow(portnum)
                    StartFootSwitchPtt(RunLoop)
                End If
            Case "Esc"
                If RadioNr = 1 Then
                    If FSNow(portnum) = "ON" AndAlso FSPrev(portnum) = "ON" Then
                        Exit Select
                    End If
                    If FSNow(portnum) = "OFF" AndAlso FSPrev(portnum) = "OFF" Then
                        Exit Select
                    End If

                    ' A press acts like clicking the stop button, while a release only records the
                    ' new state.
                    If FSNow(portnum) = "ON" AndAlso FSPrev(portnum) = "OFF" Then
                        btn_stop_Click(btn_stop, New EventArgs)
                    End If

                    FSPrev(portnum) = FSNow(portnum)
                End If
            Case "First One Wins"
                If RadioNr = 1 Then
                    FSFunctStr = Port.FSFunction
                    ' The lockout follows the switch level while held rather than an edge. On ON
                    ' it also clears the status bar if it shows the text looked up under
                    ' ANOTHERSTASEND.
                    If FSNow(portnum) = "ON" Then
                        If ToolStripStatusLabel1.Text = Me("ANOTHERSTASEND") Then
                            ToolStripStatusLabel1.Image = Nothing
                            ToolStripStatusLabel1.Text = ""
                        End If
                        FSBandLockout = True
                    Else
                        FSBandLockout = False
                    End If
                End If
            Case Else
                ' The remaining functions act only on a press, and only when this port number
                ' equals the active radio's number. FSPrev is still updated for every port after
                ' the check.
                If FSNow(portnum) = "ON" AndAlso FSPrev(portnum) = "OFF" Then
                    If ActiveRadio.RadioNr = RadioNr Then
                        Select Case Port.FSFunction
                            Case "ESM Enter"
                                HandleKey(Keys.Return, False, False, False, True)
                            Case "Typing Focus"
                                SendKeys.Send(" ")
                            Case "Switch Radios"
                                ' Switching is refused while sending. On SO1V setups an F10 key is
                                ' passed to HandleKey; otherwise Left is used when the active
                                ' radio is not the left radio, and Right when it is.
                                If IsSending Then Exit Select
                                If IsSO1V Then
                                    HandleKey(Keys.F10, False, False, True, True)
                                    Exit Select
                                End If
                                If (ActiveRadio.RadioNr <> Station.leftRadio.RadioNr) Then
                                    HandleKey(Keys.Left, False, True, False, True)
                                Else
                                    HandleKey(Keys.Right, False, True, False, True)
                                End If
                            ' These functions emulate the named function key through SendKeys
                            ' brace syntax, which goes to the window that has input focus.
                            Case "F1"
                                SendKeys.Send("{F1}")
                            Case "F2"
                                SendKeys.Send("{F2}")
                            Case "F3"
                                SendKeys.Send("{F3}")
                            Case "F4"
                                SendKeys.Send("{F4}")
                            Case "F11"
                                SendKeys.Send("{F11}")
                            Case "F12"
                                SendKeys.Send("{F12}")
                        End Select

                    End If
                End If
                FSPrev(portnum) = FSNow(portnum)

        End Select

    End Sub
    ''' <summary>
    ''' The steps run in a fixed order: flags are cleared, then end-of-message tokens are consumed,
    ''' then focus and repeat handling follow, with several early exits. RadioNr here is this
    ''' window's radio. When the radio that stopped is not the active one, Exit Try skips the
    ''' stacked CW, {LOG} and timer steps.
    ''' </summary>
    Public Sub cwprt_StoppedSending(Optional SO2RV As Boolean = False) Handles CWIFInt.StoppedSending
        Dim TempStr As String = ""

        Dim DoCondJump As Boolean = False

        Try
            ' The mic is reset unless SO2RV is True and this window belongs to a radio other than
            ' 1.
            If Not SO2RV OrElse (SO2RV And RadioNr = 1) Then
                ResetRadioMic()
            End If
            CWIFInt.IsSending = False

            IsSendingCTRLF1 = False

            ' {JUMPRXTX} is removed at once, with every occurrence matched case-insensitively. It
            ' is remembered in jumprxtx_flag so a Pause key can be sent later for radio 2.
            If InStr(1, EndSubstitutions, "{JUMPRXTX}", CompareMethod.Text) > 0 Then
                jumprxtx_flag = True
                EndSubstitutions = Replace(EndSubstitutions, "{JUMPRXTX}", "", 1, -1, CompareMethod.Text)
            End If

            ' This is a one-shot skip armed by the waiting branch below when radio 1 stops. If the
            ' expanded end substitutions contain {CONDJUMP}, the handler returns and leaves
            ' EndSubstitutions untouched.
            If RadioNr = 2 And SO2RIgnoreNextStop Then
                SO2RIgnoreNextStop = False
                If Len(EndSubstitutions) > 0 Then
                    TempStr = StringSubstitutions(EndSubstitutions, SendBtn(0).Tag, SendBtn(1).Tag, SendBtn(2).Tag, SendBtn(3).Tag, SendBtn(4).Tag, SendBtn(5).Tag, SendBtn(6).Tag, SendBtn(7).Tag, SendBtn(8).Tag, SendBtn(9).Tag, SendBtn(10).Tag, SendBtn(11).Tag, False, RadioNr)
                    If InStr(1, TempStr, "{CONDJUMP}", CompareMethod.Text) > 0 Then
                        Exit Sub
                    End If
                End If

            End If

            ' A stop while waiting sends the queued wait message instead of doing the usual
            ' cleanup. On radio 1 it first arms the skip for radio 2's next stop, and on SO2R it
            ' sleeps SO2RMinimumSwitchTime before sending.
            If IsWaitingForStop Then
                IsWaitingForStop = False
                If RadioNr = 1 Then SO2RIgnoreNextStop = True
                If IsSO2R Then sSleep(SO2RMinimumSwitchTime)
                SendInfo2(Index_Wait, aStr_Wait)
                Exit Sub
            End If

            If IsSO2R Then
                If Station.ActiveRadio.IsCWMode AndAlso RadioNr = 1 Then
                    CWBeingSent = ""

                    ShowStatusBoth("", False)
                End If
            End If

            If Not CTRLF1 Then

                ' Focus returns to the active window only when it is enabled and visible, both
                ' calls are blank, focus-other is off and the CW window lacks focus. On SO2V the
                ' active radio must also own the focus window.
                If IsTwoWindow AndAlso Station.ActiveWindow.Enabled _
                        AndAlso Station.AreBothCallsBlank _
                        AndAlso Not IsFocusOther AndAlso Station.ActiveWindow.Visible AndAlso Not cwwindow_hasfocus Then
                    If Not IsSo2VRadio Then
                        If Not MIVEVEX_special Then
                            Station.ActiveWindow.SetFocus()
                        End If
                    ElseIf Not MIVEVEX_special AndAlso Station.ActiveRadio.RadioNr = Station.FocusWindowNr Then
                        Station.ActiveWindow.SetFocus()
                    End If

                End If

                ' After another radio's message, focus is swapped in three cases: the always-swap
                ' option is set, both calls are blank, or the current contact is a dupe.
                If IsFocusOther AndAlso IsFocusOtherAlwaysSwap AndAlso SendingRadioNr <> RadioNr AndAlso Not IsCWWindowOpen Then
                    SwapFocus()
                Else

                    If IsFocusOther AndAlso Station.AreBothCallsBlank AndAlso SendingRadioNr <> RadioNr AndAlso Not IsCWWindowOpen Then
                        SwapFocus()
                    End If
                    If IsFocusOther Then
                        If ct IsNot Nothing Then
                            If ct.IsDupe AndAlso SendingRadioNr <> RadioNr Then SwapFocus()
                        End If
                    End If
                End If

            Else
                If Station.ActiveRadio.RadioNr = RadioNr Then
                    CTRLF1 = False
                End If
            End If


            ' With dueling CQs, the end of radio 2's CQ schedules the next CQ through RepeatTimer.
            ' The Tag is 32 plus CQButton when radio 1 is active, otherwise 64 plus CQButton; for
            ' example, CQButton 1 gives "33" or "65". The handler then returns before any other
            ' step.
            If IsDuelingCQs AndAlso RadioNr = 2 AndAlso LastMessageNumber = CQButton AndAlso Not IsCWWindowOpen Then
                If Not IsDontStartAnotherCQ Then
                    Station.SetXmit(False)

                    If Station.ActiveRadio.RadioNr = 1 Then
                        RepeatTimer.Tag = CStr(32 + CQButton)
                    Else
                        RepeatTimer.Tag = CStr(64 + CQButton)
                    End If
                    RepeatTimer.Interval = DuelingCQTime
                    RepeatTimer.Enabled = True
                    Exit Sub
                Else

                    ' When another CQ is suppressed, a Tag of "-1" cancels the repeat, because the
                    ' re-arm check below disables the timer for negative tags.
                    If Station.ActiveRadio.IsCWMode OrElse Station.ActiveRadio.IsSSBMode Then
                        RepeatTimer.Tag = "-1"
                        CurrentCQCounter = 1
                        MaxCQEndTime = 0
                    End If

                    Station.SwapRadios()
                End If
            End If

            ' Transmit is dropped before expansion unless the CW window is loaded, stacked CW is
            ' waiting, or sending continues. The expanded text replaces EndSubstitutions, so the
            ' tokens checked below are those left after substitution.
            If Len(EndSubstitutions) > 0 Then
                If Not IsLoaded("CWWindow") AndAlso Len(LTrim(StackedCW)) = 0 AndAlso Not IsSending Then
                    Station.SetXmit(False)
                End If
                EndSubstitutions = StringSubstitutions(EndSubstitutions, SendBtn(0).Tag, SendBtn(1).Tag, SendBtn(2).Tag, SendBtn(3).Tag, SendBtn(4).Tag, SendBtn(5).Tag, SendBtn(6).Tag, SendBtn(7).Tag, SendBtn(8).Tag, SendBtn(9).Tag, SendBtn(10).Tag, SendBtn(11).Tag, False, RadioNr)
                ' SendMessage receives the string with the {MESSAGE} token still in it; the token
                ' is stripped only afterwards.
                If InStr(1, EndSubstitutions, "{MESSAGE}", CompareMethod.Text) > 0 Then
                    SendMessage(EndSubstitutions)
                    EndSubstitutions = Replace(EndSubstitutions, "{MESSAGE}", "", 1, -1, CompareMethod.Text)
                End If
                ' DoCondJump makes the frequency steps below move the inactive radio instead of
                ' the active one.
                If InStr(1, EndSubstitutions, "{CONDJUMP}", CompareMethod.Text) > 0 Then
                    EndSubstitutions = Replace(EndSubstitutions, "{CONDJUMP}", "", 1, -1, CompareMethod.Text)

                    DoCondJump = True
                    HandleKey(Keys.Pause, False, False, False, True)
                End If
            End If

            ' When the radio that stopped is not the active one, only the radio-2 jump and the
            ' frequency steps run here before leaving the Try block.
            If Station.ActiveRadio.RadioNr <> RadioNr Then
                If Station.ActiveRadio.RadioNr = 2 And IsDuelingCQs Then
                    Station.SetXmit(False)
                End If

                If RadioNr = 2 Then
                    If jumprxtx_flag Then
                        HandleKey(Keys.Pause, False, False, False, True)
                        jumprxtx_flag = False
                    End If
                End If
                SendCTRLFx = True

                ' Replace strips every {FREQUP}, so the frequency moves by exactly one
                ' PgUpPgDnIncrement however many tokens were present; {FREQDN} works the same way
                ' downward.
                If InStr(1, EndSubstitutions, "{FREQUP}", CompareMethod.Text) > 0 Then
                    EndSubstitutions = Replace(EndSubstitutions, "{FREQUP}", "", 1, -1, CompareMethod.Text)
                    If DoCondJump Then
                        Station.InActiveRadio.SetFrequency(Station.InActiveRadio.Frequency + PgUpPgDnIncrement, False, False, False, True)
                    Else
                        Station.ActiveRadio.SetFrequency(Station.ActiveRadio.Frequency + PgUpPgDnIncrement, False, False, False, True)
                    End If

                End If
                If InStr(1, EndSubstitutions, "{FREQDN}", CompareMethod.Text) > 0 Then
                    EndSubstitutions = Replace(EndSubstitutions, "{FREQDN}", "", 1, -1, CompareMethod.Text)
                    If DoCondJump Then
                        Station.InActiveRadio.SetFrequency(Station.InActiveRadio.Frequency - PgUpPgDnIncrement, False, False, False, True)
                    Else
                        Station.ActiveRadio.SetFrequency(Station.ActiveRadio.Frequency - PgUpPgDnIncrement, False, False, False, True)
                    End If

                End If

                Exit Try

            End If

            ' Stacked CW is sent next and cancels any pending repeat. Otherwise transmit is
            ' dropped only when nothing is left to send: the CW window is closed and sending has
            ' stopped, or the CW window's SendString is empty.
            If Len(LTrim(StackedCW)) > 0 Then
                SendCW(StackedCW, 0, StackedCW)
                RepeatTimer.Enabled = False
                RepeatTimer.Tag = "-1"
                StackedCW = ""
            Else
                If Not IsLoaded("CWWindow") Then
                    If Not IsSending Then
                        Station.SetXmit(False)
                        If RadioNr = 2 Then
                            If jumprxtx_flag Then
                                HandleKey(Keys.Pause, False, False, False, True)
                                jumprxtx_flag = False
                            End If
                        End If
                    End If
                Else
                    If Len(My.Forms.CWWindow.SendString) = 0 Then
                        Station.SetXmit(False)
                    End If
                End If
            End If
            SetDotColors(False)

            ' The same frequency tokens are handled here for the active-radio path. Each token is
            ' removed when used, so it cannot act twice.
            If InStr(1, EndSubstitutions, "{FREQUP}", CompareMethod.Text) > 0 Then
                EndSubstitutions = Replace(EndSubstitutions, "{FREQUP}", "", 1, -1, CompareMethod.Text)
                If DoCondJump Then
                    Station.InActiveRadio.SetFrequency(Station.InActiveRadio.Frequency + PgUpPgDnIncrement, False, False, False, True)
                Else
                    Station.ActiveRadio.SetFrequency(Station.ActiveRadio.Frequency + PgUpPgDnIncrement, False, False, False, True)
                End If
            End If
            If InStr(1, EndSubstitutions, "{FREQDN}", CompareMethod.Text) > 0 Then
                EndSubstitutions = Replace(EndSubstitutions, "{FREQDN}", "", 1, -1, CompareMethod.Text)
                If DoCondJump Then
                    Station.InActiveRadio.SetFrequency(Station.InActiveRadio.Frequency - PgUpPgDnIncrement, False, False, False, True)
                Else
                    Station.ActiveRadio.SetFrequency(Station.ActiveRadio.Frequency - PgUpPgDnIncrement, False, False, False, True)
                End If
            End If
            ' {LOG} logs the contact once the message has finished.
            If InStr(1, EndSubstitutions, "{LOG}", CompareMethod.Text) > 0 Then
                EndSubstitutions = Replace(EndSubstitutions, "{LOG}", "", 1, -1, CompareMethod.Text)
                LogContact(True, True)
            End If

            ' Val turns the Tag into a number, so "-1" disables the timer and "33" or "65" re-arms
            ' it, but only while the CW window is closed.
            If Val(RepeatTimer.Tag) >= 0 And Not IsCWWindowOpen Then
                RepeatTimer.Enabled = True
            Else
                RepeatTimer.Enabled = False
            End If

            ' RepeatShort is a one-shot. If the focused call is blank, focus moves to the other
            ' radio's entry window, and DoEvents lets that focus change happen before SendInfo
            ' runs there with Key_Nr.
            If IsSO2R Then
                If IsCTRLFx_Toggle And SendCTRLFx Then
                    If RepeatShort Then
                        RepeatShort = False
                        If Station.FocusContact.CallSign = "" Then
                            Station.OtherEntryWindow(RadioNr).SetFocus()
                            Application.DoEvents()
                        End If
                        IsSendingCTRLFx = True
                        Station.OtherEntryWindow(RadioNr).SendInfo(Key_Nr, "")
                    End If
                End If
            End If
            SendCTRLFx = True


        Catch ex As Exception
            ' Any exception goes to HandleError, so it does not escape the event handler.
            HandleError(ex)
        End Try
    End Sub

End Class
End Namespace
