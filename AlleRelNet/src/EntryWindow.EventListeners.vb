' Event handlers for one radio's entry window. They handle keying-interface events, edits and
' focus in the call and exchange boxes, and the Log It and stop buttons. Every stop path goes
' through StopSending, which clears queued CW and voice text and stops repeats. It also passes the
' stop to the other radio's window when that radio is transmitting, aborts digital sending and
' ends transmit state. LastControl, RadioNr and Station.FocusWindowNr are shared across handlers:
' they decide which window acts and where focus returns. SetSerialNumber reserves a serial number
' once a call is present, and SetSentNr shows either that reserved number or the last logged one.
Imports AlleRel.MultiOpMessageClass
Imports AlleRel.DBSupport
Imports AlleRel.SharedCode
Imports AlleRel.AlleRelCommon
Imports AlleRel.RadioCodes
Imports AlleRel.CW
Imports AlleRel.CheckWindowClass
Imports AlleRel.KenwoodCATClass
Imports AlleRel.CWIFInterfaceClass
Imports FTD3XX_NET
Imports System.Runtime.InteropServices

Namespace AlleRel.Net

Partial Public Class EntryWindow
    Inherits AlleRel.Net.CYRETECBaseForm
#Region "Eventlisteners"
    ''' <summary>
    ''' Touching the paddle only cancels a repeating CQ through StopRepeat; sending already under
    ''' way is not stopped here.
    ''' </summary>
    Private Sub CWPrt_PaddleInterrupt() Handles CWIFInt.PaddleInterrupt
        StopRepeat()
    End Sub

''' <summary>
''' Runs inside DoWhileSuspendLayout, so all field and layout changes made here are drawn once at
''' the end.
''' </summary>
Private Sub CallSign_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CallSign.TextChanged

    DoWhileSuspendLayout(Me, Sub()
                                 If stn.CurrentOp.LogExchangeInCallSign Then
                                     ' With LogExchangeInCallSign, text after the first space is
                                     ' copied into the exchange box, e.g. "K1ABC 599" gives "599".
                                     ' That assignment raises Exchange1Text_TextChanged in turn.
                                     If Me.CallSign.Text.IndexOf(" "c) >= 0 Then
                                         Exchange1Text.Text = Me.CallSign.Text.Substring(Me.CallSign.Text.IndexOf(" "c) + 1)
                                     End If
                                 End If
                                 ' A call entered belongs to the frequency it is entered on; the
                                 ' radio moving off it wipes the call (RadioInterrupt's QSY wipe).
                                 If Len(CallSign.Text) > 0 Then SpotLocalCallFreq = MyRadio.Frequency

                                 DecideJSON()
                                 ' Name/state fill-in needs the BigStates data loaded, and runs
                                 ' only when the latest change came from the call sign box.
                                 If BigStates IsNot Nothing Then
                                     If LastChgWasCallSign Then
                                         FillInNamestate()
                                     End If
                                 End If
                             End Sub)

End Sub

''' <summary>
''' Recolors the exchange box and OKExch to match it. With two keyboards, this only happens when
''' this radio's window holds focus (FocusWindowNr equals RadioNr).
''' </summary>
Private Sub Exchange1Text_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exchange1Text.LostFocus
    If Not Two_Keyboards Then
        SetTextBoxBackColor(Me, Exchange1Text)
        OKExch.BackColor = Exchange1Text.BackColor

    Else
        ' A window that lost focus to the other radio's window keeps its current colors.
        If Station.FocusWindowNr <> RadioNr Then

            Exit Sub
        End If
        SetTextBoxBackColor(Me, Exchange1Text)
        OKExch.BackColor = Exchange1Text.BackColor
    End If
End Sub

Private Sub Exchange1Text_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exchange1Text.TextChanged
    ' The typed exchange goes to the contact and the contest, which also feeds the check window.
    DoWhileSuspendLayout(Me, AddressOf ProcessExchange1Change)
End Sub

Private Sub Exchange1Text_gotfocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exchange1Text.GotFocus
    ' Claims keyboard focus for this radio, so other handlers checking FocusWindowNr treat this
    ' window as the one being typed in.
    Station.FocusWindowNr = RadioNr

    SetTextBoxBackColor(Me, Exchange1Text)

    OKExch.BackColor = Exchange1Text.BackColor
    ' Reserves or refreshes the sent serial number as soon as the exchange is entered, before the
    ' contact is logged.
    SetSerialNumber()

    ' LastControl is where LogIt_Click, btn_stop_Click and CWPrt_CallFinished send focus back or
    ' compare text.
    LastControl = Exchange1Text
    ' Selecting the whole text means the first key typed replaces the old exchange.
    Exchange1Text.SelectionStart = 0
    Exchange1Text.SelectionLength = Len(Exchange1Text.Text)
    HighlightNextButton()

End Sub

Private Sub Exchange1Text_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Exchange1Text.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    ' Every key is upper-cased first, e.g. "a" becomes "A", so later checks and the box see only
    ' capitals.
    KeyAscii = CShort(Asc(UCase(Chr(KeyAscii))))
    ' Space is never inserted; it moves to the next field instead.
    If KeyAscii = 32 Then
        Call NextTab(Exchange1Text, False) 'Space char so go to next tab
        KeyAscii = 0
    Else
        If IsBasicBadChar(Chr(KeyAscii)) Then
            KeyAscii = 0
        Else
            ' Marks the exchange as entered by hand, as opposed to filled in by the program.
            IsTypedExchange = True

        End If
    End If

    ' A KeyAscii of 0 both blanks the character and sets Handled, so the key never reaches the
    ' box.
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then eventArgs.Handled = True


End Sub

Private Sub EntryWindow_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000
    ' Function-key toggling and the windowsdown reset happen on every key release, before the
    ' PrintScreen check.
    ToggleFunctionKeys(eventArgs)
    windowsdown = False

    If eventArgs.KeyCode = KeyForName("PrintScreen") Then
        ' PrintScreen is remapped on key release with its modifier state; the final False argument
        ' separates this call from other RemapKeyCode uses.
        With eventArgs : RemapKeyCode(.KeyCode, .Shift, .Control, .Alt, False) : End With
    End If

End Sub
Private Sub EntryWindow_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ' Until form load completes, mouse moves leave the cursor and tooltip alone.
    If IsFormloadComplete Then
        Cursor.Current = Cursors.Default
        ToolTip1.Active = False
        SetToolTipStyle(ToolTip1)

    End If

End Sub

Private Sub LogIt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LogIt.Click

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    If IsMultiUser Then
        If MultiOpMgr IsNot Nothing Then
            If MultiOpMgr.IsStackingForOtherStations And Not IsPartnerLogging Then
                LastControl.focus()
                Exit Sub
            End If
        End If
    End If
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    If ReEditRadioNr > 0 Then
        LastControl.focus()
        Exit Sub
    End If

    LogContact(False, True)
End Sub


    ''' <summary>
    ''' After a call finishes sending, this moves the cursor ahead automatically, provided every
    ''' guard below passes.
    ''' </summary>
    Private Sub CWPrt_CallFinished() Handles CWIFInt.CallFinished

        ' Only acts when the last focused field holds the same text as the call sign box.
        If Not LastControl.Text = CallSign.Text Then Exit Sub
        If IsNothing(Form.ActiveForm) Then Exit Sub

        If Me Is Form.ActiveForm Then

            ' A "?" in the call means a partial call. The window goes back through the call-sign
            ' focus handler instead of advancing.
            If InStr(CallSign.Text, "?") > 0 Then
                Call Callsign_Gotfocus(CallSign, New System.EventArgs())
                Exit Sub
            End If
        End If

        ' Advancing also requires the mode's option to be on, this radio to be the active one, and
        ' running or fill-exchange to be set. The call must also be at least MinCallSignLen long.
        If Not ESMbyMode(ModeClass.ContactMode(RadioNr)) Then Exit Sub

        If Not Station.ActiveRadio.RadioNr = RadioNr Then Exit Sub
        If RunBox.CheckState = CheckState.Unchecked And Not IsFillExchange Then Exit Sub
        If Len(CallSign.Text) < MinCallSignLen Then Exit Sub

        ' sendingQTCcorrectedcall is a one-shot flag: it blocks one advance and is then cleared.
        If sendingQTCcorrectedcall Then
            sendingQTCcorrectedcall = False
        Else
            If LastControl.Text = CallSign.Text Then
                Select Case RadioNr
                    Case 1
                        ' In a digital mode with a digital interface mode set for this radio, the
                        ' cursor is never advanced.
                        If IsDigital() And DigitalMode > 0 Then
                            Exit Sub
                        End If
                    Case 2
                        If IsDigital() And DigitalMode2 > 0 Then
                            Exit Sub
                        End If
                End Select
                ' DoNotAdvance is also one-shot: it is cleared when consumed.
                If DoNotAdvance Then
                    DoNotAdvance = False
                    Exit Sub
                End If
                ' With two keyboards, advance happens regardless of focus. With one keyboard, only
                ' the window holding focus advances.
                If Two_Keyboards Then
                    ' A count of 0 means nothing follows the digits, e.g. "K1", so the cursor
                    ' stays put.
                    If CursorAdvanceCount(CallSign.Text) > 0 Then
                        Call SpacePressed(False) : Exit Sub
                    End If
                Else

                    If Station.FocusWindowNr = RadioNr Then
                        If CursorAdvanceCount(CallSign.Text) > 0 Then
                            Call SpacePressed(False)

                        End If
                    End If
                End If
            End If

        End If
    End Sub


    Private Sub CWPrt_SendWinkeySpeed() Handles CWIFInt.SendWinkeySpeed
        ' Only the focused window pushes the active radio's CWSpeed to the keyer; True selects
        ' this path's mode of SetActiveCWSpeed.
        If Station.FocusWindowNr = RadioNr Then
            With Station.ActiveRadio
                SetActiveCWSpeed(.CWSpeed, True)
            End With
        End If
    End Sub


    Private Sub CWPrt_WinkeyManualSpeed(ByRef Speed As Short) Handles CWIFInt.WinkeyManualSpeed
        If Station.FocusWindowNr = RadioNr Then

            ' Speed changes of 1 wpm or less are ignored. LastWinkeyManualSpeed keeps the last speed
            ' applied, and anything below 8 is raised to 8.
            If Not Math.Abs(LastWinkeyManualSpeed - Speed) > 1 Then Exit Sub
            ' The raw speed is stored before raising it to 8, so the next comparison uses the
            ' value the keyer reported. With a stored 20, a reading of 21 is ignored and 22 is
            ' applied.
            LastWinkeyManualSpeed = Speed
            SetActiveCWSpeed(Max(Speed, 8), False)
        End If
    End Sub

    Private Sub btn_stop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btn_stop.Click
        ' Stop during a quick edit on this radio abandons it. The fields are wiped, the contact
        ' being entered before the edit is restored, and log selections are cleared.
        If ReEditRadioNr = RadioNr Then

            Call Wipe_Click(Wipe, New System.EventArgs())

            RestoreCurrentContact()
            Station.RaiseClearSelectedContacts()

        End If

        ' Resets LastQuickEditTS to its far-past value, so no quick edit counts as recent.
        LastQuickEditTS = #1/1/1900#

        ' A message recording in progress is passed back to RecordMessage with its number.
        If IsRecordingMessage > 0 Then

            RecordMessage(IsRecordingMessage)
        End If

        If CalFrame.Text = "QuickEdit" Then
            SetCallFrame("", Nothing, False, False)
        End If
        EditBtn.Enabled = True

        ' Focus returns before sending is stopped. For contests whose name starts with "WAE", an
        ' open QTC window takes focus instead.
        If LastControl.Visible Then LastControl.Focus()
        If Strings.Left(Station.CurrentContest.Name, 3) = "WAE" And QTCWindow1 IsNot Nothing Then
            QTCWindow1.Focus()
        End If
        StopSending(False, True)
        ' A transmit-only session is closed by clearing the flag and running the stopped-sending
        ' handler directly.
        If IsTXOnly Then
            IsTXOnly = False
            cwprt_StoppedSending(False)

        End If

    End Sub

    ''' <summary>
    ''' Stops all transmission for this window. KeepRepeat True leaves the repeat timer running;
    ''' EscPressed False skips the radio's stop-voice command.
    ''' </summary>
    Public Sub StopSending(Optional ByRef KeepRepeat As Boolean = False, Optional EscPressed As Boolean = True)

        ' Clearing the CW and stacked texts and setting IsDontStartAnotherCQ keeps queued or
        ' repeating messages from restarting once stopped.
        CWSound.CWToSend = ""
        IsDontStartAnotherCQ = True
        StackedSSB = ""
        StackedCW = ""

        If ModeClass.IsPhone(RadioNr) Then CYRETECPorts.SetDVK(RadioNr, 0)
        If Not IsNotObject(ActiveRadio) Then
            If Not IsNotObject(CYRETECPorts.LPTPortFor(ActiveRadio.RadioNr)) Then
                ' On a DVK port, pin 2 is raised for 100 ms and dropped again, as a stop pulse.
                If CYRETECPorts.LPTPortFor(ActiveRadio.RadioNr).IsDVK Then
                    ActiveRadio.RadioControlPort.PinSet(2, True)
                    sSleep(100)
                    ActiveRadio.RadioControlPort.PinSet(2, False)
                End If
            End If
        End If

        So2VStopRepeat()

        ' When the other radio (a non-zero RadioNr) is active, that radio's entry window is also
        ' stopped. Its call reaches this same test with its own RadioNr.
        If Station.ActiveRadio.RadioNr <> RadioNr Then
            If Station.ActiveRadio.RadioNr <> 0 Then
                ForcedSO2RWindow()
                If Station.OtherEntryWindow(RadioNr) IsNot Nothing Then
                    Station.OtherEntryWindow(RadioNr).StopSending(False, True)
                End If
            End If
        End If


        If Not KeepRepeat Then StopRepeat()
        '
        If IsDigital() Then
            ' When dueling CQs are on and set to stop with digital, the menu handler is invoked as
            ' if clicked.
            If IsDuelingCQs And DigitalDuelingCQStop Then
                mnu_DuelingCQs_Click(_mnu_DuelingCQs_0, New System.EventArgs())
            End If
            ' Aborts digital transmit on the active radio. It also disables the CQ timer of the
            ' interface that belongs to the focused window.
            If (DigitalInterface1 IsNot Nothing And DigitalMode <> 0) Or (DigitalInterface2 IsNot Nothing And DigitalMode2 <> 0) Then
                DigitalLoggerIf.DIO_AbortRttyXmit(Station.ActiveRadio.RadioNr)
                Select Case Station.FocusWindowNr
                    Case 1
                        If DigitalInterface1 Is Nothing Then Exit Select
                        DigitalInterface1.SCQTimer.Enabled = False
                    Case 2
                        If DigitalInterface2 Is Nothing Then Exit Select
                        DigitalInterface2.SCQTimer.Enabled = False

                End Select
            End If
            Select Case Station.ActiveContact.RadioNr
                Case 1
                    ' For the three listed sType values, the prompt flag and sending indicators
                    ' are reset directly.
                    If sType(1) = "Other" Or sType(1) = "TinyFSK" Or sType(1) = "nanoIO" Then
                        CommandPrompt1 = True
                        RTTYIsSending = False
                        IsSending = False
                        SetDotColors(False)
                    End If
                Case 2
                    If sType(2) = "Other" Or sType(2) = "TinyFSK" Or sType(2) = "nanoIO" Then
                        CommandPrompt2 = True
                        RTTYIsSending = False
                        IsSending = False
                        SetDotColors(False)
                    End If
            End Select
        End If

        If CW.CWPort IsNot Nothing Then
            ' Resets the CW control string with the current calls and speed. A port with IsWinKey
            ' false that is still sending then gets 150 ms to finish.
            CW.CWPort.SetCWControlString(Station.MyCall, Station.ActiveContact.CallSign, Station.ActiveRadio.CWSpeed, 0, True, Nothing)

            If Not IsNotObject(CYRETECPorts.CWPortFor(ActiveRadio.RadioNr)) Then
                If Not CYRETECPorts.CWPortFor(ActiveRadio.RadioNr).IsWinKey Then
                    If CW.CWPort.IsSending Then

                        sSleep(150)
                    End If
                End If
            End If
        End If

        If Not IsNotObject(ActiveRadio) Then
            If Not IsNotObject(CYRETECPorts.CWPortFor(ActiveRadio.RadioNr)) Then
                ' Ports with IsWinKey true are told to stop explicitly instead.
                If CYRETECPorts.CWPortFor(ActiveRadio.RadioNr).IsWinKey Then
                    If CW.CWPort IsNot Nothing Then CW.CWPort.StopSending()
                End If
            End If
            Select Case ModeClass.ContactMode(ActiveRadio.RadioNr)
                Case "LSB", "USB", "FM"
                    CYRETECStopPlay()

                    ' The radio's own stop command goes out only when Esc triggered the stop and a
                    ' radio port exists.
                    If Not IsNotObject(MyRadio.Port) And EscPressed Then
                        Select Case MyRadio.Port.RadioType

                            ' These types send the command and jump past the shared send, so it
                            ' goes out once. Types in the empty cases reach the shared send below;
                            ' any other type sends nothing.
                            Case 181, 182, 183 'TS-2000, TS-480 variant 2, TS-2000 Variant 2
                                Station.ActiveRadio.Output(sStopDvk(RadioNr))
                                GoTo leave3
                            Case 120 'FT757GX
                            Case 125 'FT747
                            Case 145 'FT757GXII
                            Case 201, 202, 203 'Orion 1,2 v2
                            Case 206 'FT950
                            Case 240 'FT9000
                            Case 250 'Orion 1
                            Case 270 'pre TS590
                            Case 272 'pre IC7000
                            Case 283 'IC7300
                            Case 285 'IC9000
                            Case 290 'FT2000
                            Case 311 'DDUtil
                            Case 335, 336 'FTdx3000, TS-590S!
                            Case 351 'IC9100
                            Case 399, 400 'FTdx9000 x, z
                            Case 410 'FT891
                            Case 460  'FTDX101
                            Case Else
                                GoTo leave3
                        End Select
                        Station.ActiveRadio.Output(sStopDvk(RadioNr))
leave3:
                    End If
            End Select
        End If
        ' Reached on every path, so transmit state always ends, whatever was stopped above.
        Station.SetXmit(False, "")

    End Sub

    Private Sub ResetRadioMic()
        ' Only in a sideband mode (mode ending "SB") with no DVK active: the voice codec is
        ' disabled, and the mic is reset if muting is on.
        If Not IsDVKActive(RadioNr) Then
            If Strings.Right(ModeClass.ContactMode(RadioNr), 2) = "SB" Then
                ActiveRadio.DisableVoiceCodec()
                If AlleRelCommon.IsMuteMic Then ActiveRadio.ResetMic()
            End If
        End If

    End Sub

    Public Sub StopRepeat()
        ' Does nothing if the repeat timer was never created. Otherwise the timer is stopped, the
        ' Tag set to "-1", the CQ counter set back to 1, the end time cleared and the icon hidden.
        If Not RepeatTimer Is Nothing Then
            RepeatTimer.Enabled = False
            RepeatTimer.Tag = "-1"
            CurrentCQCounter = 1
            MaxCQEndTime = 0
            RepeatIcon1.Visible = False
        End If
    End Sub

    Private Sub RaiseReadyForSuperCheckPartialEvent()
        ' IgnoreScpCalls returns early and leaves IsDontUpdateCheckWindow set for the next call.
        If IgnoreScpCalls Then Return
        ' IsDontUpdateCheckWindow suppresses exactly one raise and is cleared afterwards either
        ' way.
        If Not IsDontUpdateCheckWindow Then
            Dim scpe As SuperCheckPartialEventArgs = Nothing
            ' The field name sent is the first visible, non-empty field, in the order Exchange1,
            ' Sect, GridSquare, Name, MiscText. All texts are passed regardless, e.g. a hidden
            ' exchange box with section "ON" yields "Sect".
            Select Case True
                Case Exchange1Text.Visible And (Exchange1Text.Text.Length > 0) = True
                    scpe = New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text, SectionText.Text, MiscText.Text, NameText.Text, "Exchange1", CallSign.ForeColor)
                Case SectionText.Visible And (SectionText.Text.Length > 0) = True
                    scpe = New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text, SectionText.Text, MiscText.Text, NameText.Text, "Sect", CallSign.ForeColor)
                Case GridSquareText.Visible And (GridSquareText.Text.Length > 0) = True
                    scpe = New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text, SectionText.Text, MiscText.Text, NameText.Text, "GridSquare", CallSign.ForeColor)
                Case NameText.Visible And (NameText.Text.Length > 0) = True
                    scpe = New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text, SectionText.Text, MiscText.Text, NameText.Text, "Name", CallSign.ForeColor)
                Case MiscText.Visible And (MiscText.Text.Length > 0) = True
                    scpe = New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text, SectionText.Text, MiscText.Text, NameText.Text, "MiscText", CallSign.ForeColor)
                Case Else
                    scpe = New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text, SectionText.Text, MiscText.Text, NameText.Text, "", CallSign.ForeColor)
            End Select
            stn.RaiseReadyForSuperCheckPartial(scpe, RadioNr)
        End If
        IsDontUpdateCheckWindow = False
    End Sub

    ''' <summary>
    ''' Counts the characters after the digit group of the call's main part, e.g. "K1ABC" gives 3
    ''' and "W1/K1ABC/P" also gives 3.
    ''' </summary>
    Private Function CursorAdvanceCount(ByRef aCall As String) As Short

        Dim Pstart As Short, Pend As Short
        Dim x As Short
        Dim xP As String
        Dim bits() As String

        CursorAdvanceCount = 0
        Pstart = 0 : Pend = 0

        If Len(aCall) = 0 Then Exit Function
        x = 0

        bits = Split(aCall, "/", -1, CompareMethod.Binary)

        ' With at most one slash, the last part is used. With two or more, the next-to-last part
        ' is. A first part longer than 3 characters is used instead, but the scan stays bounded by
        ' Pend.
        If UBound(bits) < 2 Then
            Pend = CShort(Len(bits(UBound(bits))))
            If Pend = 0 Then Exit Function
            xP = bits(UBound(bits))
            If Len(bits(0)) > 3 Then
                xP = bits(0)
            End If
        Else
            Pend = CShort(Len(bits(UBound(bits) - 1)))
            If Pend = 0 Then Exit Function
            xP = bits(UBound(bits) - 1)
            If Len(bits(0)) > 3 Then
                xP = bits(0)

            End If
        End If
        ' Three scans: skip leading digits, skip letters up to the next digit, then skip that
        ' digit run. For "2E0ABC" x stops at 2, 3 and 4, leaving "ABC".
        For x = 1 To Pend
            If Not IsNumeric(Mid(xP, x, 1)) Then Exit For
        Next
        For x = x To Pend
            If IsNumeric(Mid(xP, x, 1)) Then Exit For
        Next
        For x = x To Pend
            If Not IsNumeric(Mid(xP, x, 1)) Then Exit For
        Next
        CursorAdvanceCount = CShort(Len(Mid(xP, x)))

    End Function

#End Region

#Region "LostFoundFocus"


    Public Sub SetSerialNumber()
        Try
            ' No numbers are assigned while this radio re-edits a contact or while in a QTC mode.
            If ReEditRadioNr = RadioNr Or Strings.Right(QTCMode, 3) = "QTC" Then Exit Sub

            If Len(CallSign.Text) <> 0 Then
                ' A number is reserved once per contact, only after a call is present; later calls
                ' reuse it.
                If ReservedQSONumber(RadioNr) = 0 Then
                    SetReservedQsoNumber(RadioNr)
                End If
            End If
            SetSentNr()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SetSentNr()
        Try
            If Len(CallSign.Text) >= 1 Then
                ' With a call but no reserved number, the field is left unchanged.
                If ReservedQSONumber(RadioNr) = 0 Then
                    Exit Sub
                End If

                SntNrText.Text = CStr(ReservedQSONumber(RadioNr))
                ct.SentNR = CInt(Val(SntNrText.Text))
                Select Case Station.CurrentContest.Name
                    Case "LZOPEN", "LZFIELD60", "LZBALCHIK", "LZDOMESTIC", "POP_YTHCUP"

                        ' The status preview shows the number padded to three digits, e.g. 7 as
                        ' "007". This is limited to 1 to 999 and only while not sending.
                        If Val(SntNrText.Text) > 0 And Val(SntNrText.Text) < 1000 And Not IsSending Then

                            ShowStatus(Me("SENTEXCHWILLB") & Strings.Right("00" & SntNrText.Text, 3) & LastQSOExchange(), False, False, RadioNr, False)

                        End If
                    Case "SAMOVAR", "RFCHAMPCW"

                        ' The preview appears only when the exchange holds exactly one character.
                        ' It shows four digits above 999, otherwise three.
                        If ct.SentNR > 0 And Len(Exchange1Text.Text) = 1 And Not IsSending Then
                            If ct.SentNR > 999 Then
                                ShowStatus(Me("SENTEXCHWILLB") & Station.CurrentContestInstance.SentExchange & Format(CInt(SntNrText.Text), ("0000")), False, False, RadioNr, False)
                            Else
                                ShowStatus(Me("SENTEXCHWILLB") & Station.CurrentContestInstance.SentExchange & Format(CInt(SntNrText.Text), ("000")), False, False, RadioNr, False)
                            End If
                        End If
                End Select
                ' QColor marks a freshly reserved number; the else branch uses DupeColor for the
                ' last logged one.
                SntNrText.ForeColor = AppStyler.QColor

            Else
                ' With no call, the last logged contact's number is shown. If it is 0, it is
                ' filled in first from LastQSONr.
                If LastContactLogged(RadioNr).SentNR = 0 Then
                    ' Networked, the counts (with the numbers the other stations reserved) come from them.
                    If Not IsMultiUserAndMultiOpMgr() Then GetQSONrsByBand(False)
                    LastContactLogged(RadioNr).SentNR = CInt(LastQSONr(RadioNr))
                End If
                SntNrText.Text = CStr(LastContactLogged(RadioNr).SentNR)
                ct.SentNR = CInt(Val(SntNrText.Text))
                SntNrText.ForeColor = AppStyles.DupeColor
            End If


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

#End Region
    '---------------------------------------------------------------------------------------------------------------------------------------------------

    Public Sub EntryWindow_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' AlreadyHandled is set elsewhere; here it blanks the character and sets Handled, so the
        ' key reaches no control.
        If AlreadyHandled Then KeyAscii = 0

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub

    ''' <summary>
    ''' The character of an Alt key already acted on (Alt+R, Alt+P, Alt+W) is swallowed here too.
    ''' Windows drops it with the key down (SuppressKeyPress); under Mono it still comes, and
    ''' unclaimed it is taken as a button's mnemonic (Spot It and Wipe ran a second time) or puts
    ''' the menu strip in keyboard mode, which then takes the next keys (F1).
    ''' </summary>
    Protected Overrides Function ProcessDialogChar(ByVal charCode As Char) As Boolean
        ' Uses the same AlreadyHandled flag as the KeyPress handler, so both paths drop the same
        ' character.
        If AlreadyHandled Then Return True
        Return MyBase.ProcessDialogChar(charCode)
    End Function

End Class
End Namespace
