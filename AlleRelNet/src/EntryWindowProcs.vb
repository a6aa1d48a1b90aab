' Macro text for digital-mode sending on an entry window is processed here, along with the
' handlers that react to radio events and the Config menu. SendRTTY works through brace tokens in
' a fixed order. It acts on each token and strips it, substitutes the callsign and the other
' buttons' macro texts, may log the contact, and hands whatever text remains to DigitalLoggerIf
' for transmission. The Ctrl-F repeat path in SendRTTY and ActiveRadio_DigitalXmitStopped share
' the same focus-swap and repeat logic. The menu handlers flip module flags, mirror them in menu
' check marks and persist them through SaveCYRETECSetting.
Imports AlleRel.Net.Osd
Imports AlleRel
Imports AlleRel.CW
Imports AlleRel.DBSupport

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm


    ''' <summary>
    ''' aString is ByRef and is set to "" at the end, so the caller's macro text is consumed. Some
    ''' early exits (MESSAGE, ALIGN, the Ctrl-F repeat and a macro logging error) return before
    ''' anything reaches DigitalLoggerIf.DIO_SendRTTYString.
    ''' </summary>
    Public Sub SendRTTY(ByRef aString As String, ByRef msg As String, ByRef Index As Short)
        ' Static, so it keeps its value between calls. It is set only by the {CTRLF check below
        ' and is always reset before the repeat branch exits.
        Static ctrlQrepeat As Boolean

        ' Both error flags are cleared at the start, so the check after substitution sees only
        ' errors raised during this call.
        IsMacroLoggingError = False
        IsSOCallStackError = False

        ' With a call typed, a serial number is reserved once per radio, and only while
        ' ReservedQSONumber is still 0. With an empty call box, the my-call button can fill it
        ' instead.
        If Len(CallSign.Text) > 0 Then
            If ReservedQSONumber(RadioNr) = 0 Then SetSerialNumber()
        Else
            Select Case DigitalLoggerIf.intInterface
                Case 1
                    ' The call box is filled from CallOrSpot only when the frame is not in the
                    ' dupe colour, does not already show the stack call, and no right-click is
                    ' pending on this interface.
                    If Index = MyCallButton AndAlso CalFrame.ForeColor <> AppStyler.DupeColor AndAlso CalFrame.Text <> Station.Stack.DisplayCall And DigitalMMTYIo.DI1RtClicked = False Then
                        CallSign.Text = CallOrSpot()
                        Me.Activate()
                    End If
                    ' A pending right-click suppresses exactly one fill and is then consumed.
                    If DigitalMMTYIo.DI1RtClicked Then
                        DigitalMMTYIo.DI1RtClicked = False
                    End If
                Case 2
                    If Index = MyCallButton AndAlso CalFrame.ForeColor <> AppStyler.DupeColor AndAlso CalFrame.Text <> Station.Stack.DisplayCall And DigitalMMTYIo.DI2RtClicked = False Then
                        CallSign.Text = CallOrSpot()
                        Me.Activate()
                    End If
                    If DigitalMMTYIo.DI2RtClicked Then
                        DigitalMMTYIo.DI2RtClicked = False
                    End If
            End Select
        End If
        ' Each token is matched case-insensitively and every occurrence is removed after its
        ' action runs, so it is never transmitted.
        If InStr(1, aString, "{GRAB}", CompareMethod.Text) > 0 Then
            DIO_GrabCallsign(False, False)
            aString = Replace(aString, "{GRAB}", "", 1, -1, CompareMethod.Text)
        End If

        If InStr(1, aString, "{ALT-T}", CompareMethod.Text) > 0 Then
            AltTRoutine()
            aString = Replace(aString, "{ALT-T}", "", 1, -1, CompareMethod.Text)
        End If

        ' TypeName returns "PacketSpot" only when the lookup returned a spot object. Without a
        ' stored CQ frequency on this band, nothing happens except the token being removed.
        If InStr(1, aString, "{ALT-Q}", CompareMethod.Text) > 0 Then
            Dim cqSpot As PacketSpot
            cqSpot = PacketManager.FindspotOnThisBand("CQ-Frequency", MyRadio.Frequency, ct.Mode)
            If TypeName(cqSpot) = "PacketSpot" Then
                ' The current call is stored in the spot table and the entry is wiped before the
                ' main receiver moves back to the CQ frequency.
                UpdateSpotTable(CallSign.Text, ct.Freq, ct.XmitFrequency, ct, False)
                mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs())
                IsAltQPressed = True
                MyRadio.QsyMainReceiver(cqSpot, True)
            End If
            aString = Replace(aString, "{ALT-Q}", "", 1, -1, CompareMethod.Text)
        End If

        ' "!" becomes the typed callsign here and again after StringSubstitutions, so a "!"
        ' produced by substitution is also replaced.
        aString = Replace(aString, "!", CallSign.Text, 1, -1, CompareMethod.Text)

        ' The corrected call is resent only in run mode, when not already sending, and only for
        ' the TU button or a bare "QTC?" macro.
        If IsSendCorrectedCall AndAlso (Index = TUButton Or aString = "QTC?") Then
            If RunBox.CheckState = CheckState.Checked Then
                If Not IsSending Then
                    ' Example: the last call sent was one callsign and the operator then edited
                    ' it. The two differ, so a carriage return plus ResendString is put in front
                    ' of the macro.
                    If DigitalLoggerIf.DigitalLastCallSent(RadioNr) <> ct.CallSign Then
                        aString = ControlChars.Cr & ResendString(ct.CallSent, ct.CallSign) & " " & aString
                    End If
                End If
            End If
        End If

        ' The sent time is stamped at most once per contact, because MiscText must still be empty.
        ' The call must be longer than 2 characters. A nonzero InStr result for {TIME2} counts as
        ' true inside the Or.
        If UsesDigitalTimeRoutine AndAlso ((Index = ExchangeButton Or Index = HisCallButton + (120 * (ExchangeButton + 1))) Or InStr(1, aString, "{TIME2}", CompareMethod.Text)) AndAlso Len(Me.CallSign.Text) > 2 AndAlso ct.MiscText = "" Then
            ct.MiscText = Station.CurrentContest.SetSentTimeForContact(ct)
        End If


        If InStr(1, aString, "{CTRLF", CompareMethod.Text) > 0 Then
            ' Only a macro starting with "{CTRLF" whose first "}" sits at position 8 or 9 counts
            ' as a repeat. "{CTRLF2}" has it at 8, "{CTRLF12}" at 9.
            If (InStr(1, aString, "{CTRLF", CompareMethod.Text) = 1 AndAlso InStr(1, aString, "}", CompareMethod.Text) = 7 + 1) Or (InStr(1, aString, "{CTRLF", CompareMethod.Text) = 1 And InStr(1, aString, "}", CompareMethod.Text) = 8 + 1) Then
                ctrlQrepeat = True
            End If
        End If

        ' All twelve button tags are passed so the macro can expand references to other buttons.
        ' RadioNr selects the radio whose data is substituted.
        aString = StringSubstitutions(aString, SendBtn.Item(0).Tag, SendBtn.Item(1).Tag, SendBtn.Item(2).Tag, SendBtn.Item(3).Tag, SendBtn.Item(4).Tag,
                                      SendBtn.Item(5).Tag, SendBtn.Item(6).Tag, SendBtn.Item(7).Tag, SendBtn.Item(8).Tag, SendBtn.Item(9).Tag,
                                      SendBtn.Item(10).Tag, SendBtn.Item(11).Tag.ToString, False, RadioNr, 0)

        ' The repeat path mirrors ActiveRadio_DigitalXmitStopped and returns without transmitting
        ' anything.
        If (ctrlQrepeat) Then

            ' With the always-swap option, focus moves to the other radio whenever it is not the
            ' one sending. Otherwise it moves only when both calls are blank or this contact is a
            ' dupe.
            If IsFocusOther AndAlso IsFocusOtherAlwaysSwap AndAlso (SendingRadioNr) <> RadioNr Then
                SwapFocus(True, -1)
            Else
                If IsFocusOther AndAlso Station.AreBothCallsBlank() AndAlso (SendingRadioNr) <> RadioNr Then
                    SwapFocus(True, -1)
                End If
                If IsFocusOther AndAlso ct.IsDupe() And (SendingRadioNr) <> RadioNr Then
                    SwapFocus(True, -1)
                End If
            End If
            Me.SetDotColors(False)
            If RepeatShort Then
                RepeatShort = False
                ' In SO2R with the Ctrl-F toggle, an empty focused call first moves focus to the
                ' sending radio's window. DoEvents lets that focus change settle before the Key_Nr
                ' keystroke is sent to that window.
                If IsSO2R And IsCTRLFx_Toggle = True Then
                    If Station.FocusContact.CallSign = "" Then
                        Station.OtherEntryWindow(SendingRadioNr).SetFocus()
                        Application.DoEvents()
                    End If
                    Station.OtherEntryWindow(SendingRadioNr).SendInfo(Key_Nr, "")
                End If

            End If
            ctrlQrepeat = False
            Exit Sub
        End If


        ' The whole string, tokens included, goes to SendMessage. Later steps such as logging and
        ' digital sending are skipped.
        If InStr(1, aString, "{MESSAGE}", CompareMethod.Text) > 0 Then
            SendMessage(aString)
            Exit Sub
        End If

        ' Alignment is dispatched on the focused window and on that interface's type string. Other
        ' type strings do nothing, and the macro is never transmitted.
        If InStr(1, aString, "{ALIGN}", CompareMethod.Text) > 0 Then
            Select Case Station.FocusWindowNr
                Case 1
                    Select Case DigitalMMTYIo.DigitalInterface1.InterfaceType
                        Case "MMTTY", "Fldigi"
                            DigitalLoggerIf.DIO_AlignSignal(RadioNr)
                        Case "MMVARI"
                            DigitalMMTYIo.PSKEngine1.Alignbtn_OnLButtonClickBase(DigitalMMTYIo.PSKEngine1, New System.EventArgs())
                    End Select
                Case 2
                    Select Case DigitalMMTYIo.DigitalInterface2.InterfaceType
                        Case "MMTTY", "Fldigi"
                            DigitalLoggerIf.DIO_AlignSignal(RadioNr)
                        Case "MMVARI"
                            If IsTwoWindow Then
                                DigitalMMTYIo.PSKEngine2.Alignbtn_OnLButtonClickBase(DigitalMMTYIo.PSKEngine2, New System.EventArgs())
                            Else
                                DigitalMMTYIo.PSKEngine2.Alignbtn_OnLButtonClickBase(DigitalMMTYIo.PSKEngine2, New System.EventArgs())
                            End If
                    End Select
            End Select
            Exit Sub
        End If

        aString = Replace(aString, "!", CallSign.Text, 1, -1, CompareMethod.Text)

        ' On a call-stack error a non-empty macro is replaced by the fully substituted TU button
        ' macro. A macro logging error discards the text and ends the call.
        If IsMacroLoggingError Or IsSOCallStackError Then
            If IsSOCallStackError = True AndAlso Len(aString) > 0 Then
                aString = SendBtn.Item(TUButton).Tag
                aString = StringSubstitutions(aString, SendBtn.Item(0).Tag, SendBtn.Item(1).Tag, SendBtn.Item(2).Tag, SendBtn.Item(3).Tag, SendBtn.Item(4).Tag,
                                              SendBtn.Item(5).Tag, SendBtn.Item(6).Tag, SendBtn.Item(7).Tag, SendBtn.Item(8).Tag, SendBtn.Item(9).Tag,
                                              SendBtn.Item(10).Tag, SendBtn.Item(11).Tag, False, RadioNr, 0)
                IsSOCallStackError = False
            End If
            If IsMacroLoggingError Then
                aString = ""
                IsMacroLoggingError = False
                Exit Sub
            End If
        End If

        ' The current call is recorded as last sent for this radio, which is what the
        ' corrected-call comparison above checks on the next call.
        DigitalLoggerIf.DIO_DigLastCallSent(CallSign.Text, RadioNr)


        ' Logging is skipped while this radio's contact is being re-edited. The "{FORCELOG" prefix
        ' also matches "{FORCELOGNOTE}".
        If (InStr(1, aString, "{LOG}", CompareMethod.Text) > 0 Or InStr(1, aString, "{FORCELOG", CompareMethod.Text) > 0) AndAlso ReEditRadioNr <> RadioNr Then
            Dim ForceLog As Boolean = False
            Dim ForceLogNote As Boolean = False

            If InStr(1, aString, "{FORCELOG}", CompareMethod.Text) > 0 Then ForceLog = True
            If InStr(1, aString, "{FORCELOGNOTE}", CompareMethod.Text) > 0 Then ForceLogNote = True
            aString = Replace(aString, "{LOG}", "", 1, -1, CompareMethod.Text)
            If ForceLog Then aString = Replace(aString, "{FORCELOG}", "", 1, -1, CompareMethod.Text)
            If ForceLogNote Then aString = Replace(aString, "{FORCELOGNOTE}", "", 1, -1, CompareMethod.Text)
            ' FORCELOGNOTE adds a default comment only when the comment is empty, opens the note
            ' editor, then logs with forcing. Plain {LOG} calls LogContact with ForceLog False.
            If ForceLogNote Then
                If Len(ct.Comment) = 0 Then ct.Comment = "Forced logging with macro"
                Call mnu_EditNote_Click(mnu_EditNote, New System.EventArgs())
                LogContact(True, True)
            Else
                If ForceLog AndAlso Len(ct.Comment) = 0 Then ct.Comment = "Forced logging with macro"
                LogContact(ForceLog, True)
            End If
        End If

        ' The token is removed using the rate text that was extracted from it. "45" becomes
        ' "4545", and any other value gets "00" appended, so "75" becomes 7500 for ChangeBaudRate.
        If InStr(1, aString, "{Baud:", CompareMethod.Text) > 0 Then
            Dim baudrate As String
            baudrate = ExtractbaudRate(aString)
            aString = Replace(aString, "{Baud:" & baudrate & "}", "", 1, -1, CompareMethod.Text)
            If baudrate = "45" Then
                baudrate = baudrate & "45"
            Else
                baudrate = baudrate & "00"
            End If

            Select Case DigitalLoggerIf.intInterface
                Case 1
                    DigitalMMTYIo.DigitalInterface1.ChangeBaudRate(Val(baudrate))
                Case 2
                    DigitalMMTYIo.DigitalInterface2.ChangeBaudRate(Val(baudrate))
            End Select
        End If

        ' {SCQ} only raises a flag on the digital I/O module. The token itself is stripped.
        If InStr(1, aString, "{SCQ}", CompareMethod.Text) > 0 Then
            DigitalMMTYIo.SCQ = True
            aString = Replace(aString, "{SCQ}", "", 1, -1, CompareMethod.Text)
        End If
        ' When nothing sendable remains, pending end substitutions are expanded now against the
        ' same button tags and radio.
        If Trim(aString) = "" AndAlso Len(EndSubstitutions) > 0 Then
            EndSubstitutions = StringSubstitutions(EndSubstitutions, SendBtn.Item(0).Tag, SendBtn.Item(1).Tag, SendBtn.Item(2).Tag, SendBtn.Item(3).Tag, SendBtn.Item(4).Tag, SendBtn.Item(5).Tag, SendBtn.Item(6).Tag, SendBtn.Item(7).Tag, SendBtn.Item(8).Tag, SendBtn.Item(9).Tag, SendBtn.Item(10).Tag, SendBtn.Item(11).Tag, False, RadioNr, 0)
        End If

        ' Blank or whitespace-only text is never passed to the digital interface.
        If Trim(aString) <> "" Then
            DigitalLoggerIf.DIO_SendRTTYString(aString, msg, Index)
        End If
        aString = ""
    End Sub

    ''' <summary>
    ''' Runs when digital transmit ends and applies the same focus-swap rules and SO2R repeat as the
    ''' Ctrl-F path in SendRTTY. RepeatShort is cleared before the repeat, so each request fires at
    ''' most once.
    ''' </summary>
    Private Sub ActiveRadio_DigitalXmitStopped() Handles ActiveRadio.DigitalXmitStopped
        If IsFocusOther AndAlso IsFocusOtherAlwaysSwap AndAlso (SendingRadioNr) <> RadioNr Then
            SwapFocus(True, -1)
        Else
            If IsFocusOther AndAlso Station.AreBothCallsBlank() AndAlso (SendingRadioNr) <> RadioNr Then
                SwapFocus(True, -1)
            End If
            If IsFocusOther AndAlso ct.IsDupe() AndAlso (SendingRadioNr) <> RadioNr Then
                SwapFocus(True, -1)
            End If
        End If
        Me.SetDotColors(False)
        If RepeatShort Then
            RepeatShort = False
            If IsSO2R And IsCTRLFx_Toggle = True Then
                If Station.FocusContact.CallSign = "" Then
                    Station.OtherEntryWindow(SendingRadioNr).SetFocus()
                    Application.DoEvents()
                End If
                Station.OtherEntryWindow(SendingRadioNr).SendInfo(Key_Nr, "")
            End If

        End If
    End Sub

    Private Sub ActiveRadio_RadioInterrupt() Handles ActiveRadio.RadioInterrupt
        ' Events raised before the form has finished loading, or for another window's radio, are
        ' ignored.
        If IsFormloadComplete AndAlso ActiveRadio.RadioNr = Me.RadioNr Then
            RadioInterrupt()
            ShowHideInDiversity()
        End If
    End Sub

    Private Sub CallSign_ForeColorChanged(sender As Object, e As EventArgs) Handles CallSign.ForeColorChanged
        ' The OK indicator follows the call colour. The event lets other listeners react to the
        ' newly calculated colour.
        OKCall.ForeColor = CallSign.ForeColor

        stn.RaiseCallFrameOrCallSignForeColorCalculated(Me, CallSign.Text, CallSign.ForeColor, RadioNr)
    End Sub

    Private Sub Exchange1text_ForeColorChanged(sender As Object, e As EventArgs) Handles Exchange1Text.ForeColorChanged
        OKExch.ForeColor = Exchange1Text.ForeColor
    End Sub

    Private Sub CallSign_Leave(eventSender As Object, eventArgs As EventArgs) Handles CallSign.Leave
        ' The contest is told about the call change only when no re-edit is in progress, i.e.
        ' ReEditRadioNr is below 1.
        If (ReEditRadioNr < 1) Then
            Station.CurrentContest.CallsignChanged(ct)
        End If

    End Sub
    Public Sub mnu_ChangeSubBands_Click(eventSender As Object, eventArgs As EventArgs) Handles _mnu_ChangeSubBands_0.Click,
                _mnu_ChangeSubBands_1.Click,
                _mnu_ChangeSubBands_2.Click
        ' The sender is identified by its control name through late binding. Clearing the cached
        ' mode afterwards makes new sub-band edges apply to spot mode lookups.
        If eventSender.Name = "_mnu_ChangeSubBands_0" Then
            EditBandsCW()
        ElseIf eventSender.Name = "_mnu_ChangeSubBands_1" Then
            EditBandsSSB()
        ElseIf eventSender.Name = "_mnu_ChangeSubBands_2" Then
            EditBandsDigi()
        End If
        PacketManager.ClearCachedMode()
    End Sub

    ''' <summary>
    ''' Handles DropDownOpening, so the check and enabled states are refreshed from current settings
    ''' each time the menu opens.
    ''' </summary>
    Public Sub mnu_Config_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_Config.DropDownOpening
        mnu_ToolsMultiOp.Enabled = False
        mnu_ToolsMultiOp.Enabled = IsMultiUser
        ' Spotting all QSOs is offered only when both radios have a radio type configured.
        mnu_ConfigSpotAllQs.Enabled = Station.leftRadio.RadioType <> RadioType.None And Station.rightRadio.RadioType <> RadioType.None
        ' A threshold of 0 means AutoSend is off, so the check mark reflects whether it is
        ' nonzero.
        If (AutoSendChars = 0) Then
            mnu_ConfigAutoSendThreshold.Checked = False
        Else
            mnu_ConfigAutoSendThreshold.Checked = True
        End If
        mnu_ConfigShowNonWorkableSpots.Checked = IsShowNonWorkableSpots
        mnu_ConfigSpotAllCallsLocally.Checked = IsSpotAllCallsLocally
        mnu_AudioSetup.Visible = True
    End Sub

    Public Sub mnu_ConfigAutoSendThreshold_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ConfigAutoSendThreshold.Click
        IsResetRadios = True
        ' IsResetRadios is set before the prompt, even if the user cancels.
        Dim strAutoSendChars As String = InputBoxWSrc.InputBoxW(Me("NUMCHARSSEND"), "AutoSend Threshold", AutoSendChars, 0, 0, True, True)

        ' Cancelled or non-numeric input leaves the stored threshold unchanged.
        If Not IsNothing(strAutoSendChars) AndAlso IsNumeric(strAutoSendChars) Then
            AutoSendChars = Val(strAutoSendChars)
            SaveCYRETECSetting("AutoSend Threshold", AutoSendChars)
        End If
    End Sub

    Public Sub mnu_ConfigQTC_Number_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ConfigQTC_Number.Click
        Dim strQTCNum As String = InputBoxWSrc.InputBoxW(Me("NUMQTCCOLOR"), "QTC Number", QTCNumberForBandMap, 0, 0, True, True)

        ' Only whole values 1 through 10 are accepted. For example "0", "11" or text keep the
        ' previous QTC number.
        If Val(strQTCNum) > 0 And Val(strQTCNum) < 11 Then
            QTCNumberForBandMap = Val(strQTCNum)
        End If
    End Sub
    Public Sub mnu_ConfigClearSettings_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ConfigClearSettings.Click
        ' The settings file is first renamed to a unique backup name, settings are cleared, and
        ' End then terminates the application at once.
        If MsgBox(Me("CLEARCONGISETTINGS?"), vbYesNo + vbDefaultButton2, Me("CLEARSETTINGS")) = vbYes Then
            RenameFileToUniqueName(INIFileName)
            MsgBox(Me("BKUPMADEP1"), MsgBoxStyle.Information, Me("BKUPMADEP2"))
            ClearSettings()
            End
        End If
    End Sub

    Public Sub mnu_ConfigDoNotRunCq_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ConfigDoNotRunCq.Click
        ' The menu check mark is the source of truth. The flag is copied from it, then reported
        ' and saved.
        mnu_ConfigDoNotRunCq.Checked = Not mnu_ConfigDoNotRunCq.Checked
        IsDontRunCQ = mnu_ConfigDoNotRunCq.Checked
        If IsDontRunCQ Then
            ShowStatus(Me("NOSHIFTRUNCQ"), False, False, RadioNr, False)
        Else
            ShowStatus(Me("SHIFTRUNCQ"), False, False, RadioNr, False)
        End If
        SaveCYRETECSetting("Dont Run CQ", IsDontRunCQ)
    End Sub

    Public Sub mnu_ConfigDontAutoSP_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ConfigDontAutoSP.Click
        mnu_ConfigDontAutoSP.Checked = Not mnu_ConfigDontAutoSP.Checked
        IsDontAutoSP = mnu_ConfigDontAutoSP.Checked
        If IsDontAutoSP Then
            ShowStatus(Me("NOSHHIFTSP"), False, False, RadioNr, False)
        Else
            ShowStatus(Me("SHHIFTSP"), False, False, RadioNr, False)
        End If
        SaveCYRETECSetting("Dont Auto SP", IsDontAutoSP)
    End Sub

    Public Sub mnu_ConfigRun2_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ConfigRun2.Click
        mnu_ConfigRun2.Checked = Not mnu_ConfigRun2.Checked
        IsRun2 = mnu_ConfigRun2.Checked
        ConfigRun2(IsRun2)
    End Sub

    ''' <summary>
    ''' run2 is an Object and is converted to Boolean when assigned to IsRun2 and when tested.
    ''' </summary>
    Public Sub ConfigRun2(run2 As Object)
        IsRun2 = run2
        If run2 Then
            ' In multi-one contests the don't-work-non-mults option is set only when the contest
            ' supports both run and mult. Otherwise both menu checks are cleared. Other contests
            ' just report run 1 or run 2.
            If Station.CurrentContestInstance.IsMultiOne Then
                If IsContestMult1HaveRunAndMult() = True Then
                    mnu_ConfigDontWorkNonMults.Checked = True
                    ShowStatus(Me("LOGMULT"), False, False, RadioNr, False)
                Else
                    mnu_ConfigRun2.Checked = False
                    mnu_ConfigDontWorkNonMults.Checked = False
                End If
                IsDontWorkNonMults = mnu_ConfigDontWorkNonMults.Checked
                SaveCYRETECSetting("DontWorkNonMults", IsDontWorkNonMults)
            Else
                ShowStatus(Me("LOGRUN") & " 2", False, False, RadioNr, False)
            End If
        Else
            If Station.CurrentContestInstance.IsMultiOne Then
                If IsContestMult1HaveRunAndMult() = True Then
                    mnu_ConfigDontWorkNonMults.Checked = False
                    ShowStatus(Me("LOGRUN"), False, False, RadioNr, False)
                Else
                    mnu_ConfigRun2.Checked = False
                    mnu_ConfigDontWorkNonMults.Checked = False
                End If
                IsDontWorkNonMults = mnu_ConfigDontWorkNonMults.Checked
                SaveCYRETECSetting("DontWorkNonMults", IsDontWorkNonMults)
            Else
                ShowStatus(Me("LOGRUN") & " 1", False, False, RadioNr, False)
            End If
        End If
        ' The setting is saved and the change event is raised on every path, including when the
        ' menu checks were cleared.
        SaveCYRETECSetting("IsRun2", run2)
        Station.RaiseRun1Run2Changed()
    End Sub

    ''' <summary>
    ''' Shows the message on radio 1's status line, then waits about 2 seconds (20 passes of 100 ms)
    ''' while pumping window messages so the UI stays responsive.
    ''' </summary>
    Private Sub WaitForRadio(ByRef msg As String)
        ShowStatus(msg, False, False, 1, False)
        For Count As Short = 1 To 20
            Application.DoEvents()
            CW.sSleep(100)
        Next

    End Sub

End Class

End Namespace
