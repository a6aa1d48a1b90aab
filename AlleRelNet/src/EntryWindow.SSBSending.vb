' Sends a voice (SSB) function-key message on the active radio. The key text gets an optional
' corrected-call prefix, is checked, and has its macros expanded. It is then either played as
' audio with the transmitter keyed, or handed to a DVK when nothing playable is left. Logging
' tokens are removed before playback and acted on after it. TTSCallSent and
' NAudioPlayer.SsbCallSignSent hold the last call spoken, so a correction is prefixed just when
' the entered call differs from it. IsMacroLoggingError and IsSOCallStackError are cleared at the
' start and read after StringSubstitutions runs.
Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Index is the pressed key's slot and msg is passed to Station.SetXmit. Every exception is
    ''' caught and handed to HandleError, so a failed send never reaches the caller.
    ''' </summary>
    Private Sub SendSSB(ByRef aString As String, ByRef Wait As Boolean, ByRef force As Boolean, ByRef Index As Short, ByRef msg As String, Optional label As String = "")
        Try
            ' Recording runs before the empty-text exit, so it happens even when aString is empty.
            If IsRecordingMessage > 0 Then
                RecordMessage(IsRecordingMessage)
            End If
            If Len(aString) = 0 Then Exit Sub
            ' Both flags are cleared here because StringSubstitutions may set them, and they are
            ' tested right after expansion.
            IsMacroLoggingError = False
            IsSOCallStackError = False

            Dim SendString As String = aString

            If IsSendCorrectedCall Then
                If RunBox.CheckState = Windows.Forms.CheckState.Checked Then
                    ' InStr returns a position, so any nonzero result counts as True. The prefix
                    ' is added for the TU key or for text containing {LOGTHEN}.
                    If aString.Contains("{TTS") AndAlso (Index = TUButton OrElse InStr(1, SendString, "{LOGTHEN", CompareMethod.Text)) Then
                        ' An empty TTSCallSent means no call has been spoken yet, so no correction
                        ' is added.
                        If TTSCallSent.Length > 0 Then
                            If TTSCallSent <> CallSign.Text Then
                                If IsSendPartialCalls = False Then
                                    ' For example, with TTSCallSent "DL1AB" and CallSign "DL1ABC",
                                    ' the text becomes "{TTS {ICAO DL1ABC}},". followed by the
                                    ' original key text.
                                    SendString = "{TTS {ICAO " & CallSign.Text & "}}," & SendString
                                Else
                                    Dim part As String = ResendString(TTSCallSent, CallSign.Text)
                                    SendString = "{TTS {ICAO " & part & "}}," & SendString
                                End If

                                ' Storing the call means the next send does not repeat the
                                ' correction unless the call changes again.
                                TTSCallSent = CallSign.Text
                                If DALRONOR_special Then
                                    NAudioPlayer.SsbCallSignSent = CallSign.Text
                                End If
                            End If
                        End If
                    Else
                        ' This branch applies when the his-call key tag contains "!" and the text
                        ' has no {TTS macro.
                        If InStr(Trim(SendBtn(HisCallButton).Tag), "!", CompareMethod.Text) > 0 Then
                            If Not aString.Contains("{TTS ") Then
                                If Not NAudioPlayer.IsNAudioPlaying Then
                                    If Index = TUButton Or InStr(1, SendString, "{LOGTHEN", CompareMethod.Text) Then
                                        ' STROKE words in the stored call are turned back into
                                        ' slashes so it can be compared with ct.CallSign.
                                        If NAudioPlayer.SsbCallSignSent.Contains("STROKE") Then
                                            NAudioPlayer.SsbCallSignSent = ReplaceAll(NAudioPlayer.SsbCallSignSent, "STROKEP", "/P")
                                            NAudioPlayer.SsbCallSignSent = ReplaceAll(NAudioPlayer.SsbCallSignSent, "STROKE", "/")
                                        End If
                                        If ct.CallSign.Length > 0 Then
                                            If NAudioPlayer.SsbCallSignSent <> ct.CallSign Then
                                                If IsSendPartialCalls = False Then
                                                    ' Without partial calls the "!" token is put in
                                                    ' front, so the his-call key content is sent before
                                                    ' the rest.
                                                    SendString = "!," & SendString
                                                Else
                                                    SendString = ParseUpSSB("!", "!", ResendString(NAudioPlayer.SsbCallSignSent, ct.CallSign), 0) & "," & SendString
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If


            ' Key text is validated before substitution, and an invalid macro stops the send after
            ' reporting it.
            If IsValidFuncKeyText(SendString) = False Then
                InvalidError("Invalid Use of the {WAVDIR} or {OPERATOR} macro, see LogError.txt file", "Function Key Text Error", False)
                Exit Sub
            End If

            SendString = StringSubstitutions(SendString, SendBtn(0).Tag, SendBtn(1).Tag, SendBtn(2).Tag, SendBtn(3).Tag, SendBtn(4).Tag, SendBtn(5).Tag, SendBtn(6).Tag, SendBtn(7).Tag, SendBtn(8).Tag, SendBtn(9).Tag, SendBtn(10).Tag, SendBtn(11).Tag, False, RadioNr, Index)

            If IsMacroLoggingError Or IsSOCallStackError Then
                If IsSOCallStackError = True And Len(SendString) > 0 Then
                    ' On a call-stack error with a non-empty result, the TU key text is expanded
                    ' instead of the pressed key's text.
                    SendString = SendBtn(TUButton).Tag
                    SendString = StringSubstitutions(SendString, SendBtn(0).Tag, SendBtn(1).Tag, SendBtn(2).Tag, SendBtn(3).Tag, SendBtn(4).Tag, SendBtn(5).Tag, SendBtn(6).Tag, SendBtn(7).Tag, SendBtn(8).Tag, SendBtn(9).Tag, SendBtn(10).Tag, SendBtn(11).Tag, False, RadioNr, Index)
                    IsSOCallStackError = False
                End If
                ' A macro logging error abandons the send completely.
                If IsMacroLoggingError = True Then
                    SendString = ""
                    IsMacroLoggingError = False
                    Exit Sub
                End If
            End If

            ' Text containing {MESSAGE} goes to SendMessage instead, and the radio is not keyed.
            If InStr(1, SendString, "{MESSAGE}", CompareMethod.Text) > 0 Then
                SendMessage(SendString)
                Exit Sub
            End If

            If Trim(SendString) = "" Then
                ' EndSubstitutions is still expanded with index 0 even though nothing will be
                ' sent.
                If Len(EndSubstitutions) > 0 Then
                    EndSubstitutions = StringSubstitutions(EndSubstitutions, SendBtn(0).Tag, SendBtn(1).Tag, SendBtn(2).Tag, SendBtn(3).Tag, SendBtn(4).Tag, SendBtn(5).Tag, SendBtn(6).Tag, SendBtn(7).Tag, SendBtn(8).Tag, SendBtn(9).Tag, SendBtn(10).Tag, SendBtn(11).Tag, False, RadioNr, 0)
                End If
            End If
            ' "ttshandled" from substitution means no further audio is needed here.
            If SendString = "ttshandled" Then
                SendString = ""
            End If
            If Trim(SendString) = "" Then
                ' In SO2R repeat mode with the CTRL toggle, the stopped-sending event is still
                ' raised even though nothing is transmitted.
                If RepeatShort AndAlso IsSO2R AndAlso IsCTRLFx_Toggle Then
                    CWPort.RaiseStoppedSending()
                End If
                Exit Sub

            End If
            ' Radio 1 selects the left radio, and any other number selects the right one.
            If RadioNr = 1 Then
                Station.ActiveRadio = Station.leftRadio
            Else
                Station.ActiveRadio = Station.rightRadio
            End If
            If Len(CallSign.Text) > 0 Then
                ' A reserved number of 0 means none is held yet, so one is assigned before the
                ' control string uses it.
                If ReservedQSONumber(RadioNr) = 0 Then
                    SetSerialNumber()
                End If
                CWPort.SetCWControlString(Station.MyCall, Station.ActiveContact.CallSign, Station.ActiveRadio.CWSpeed, ReservedQSONumber(RadioNr), True, Nothing)
            Else
                ' With no call entered, the my-call key fills CallSign from the stack or spot.
                ' This is skipped if the frame shows the dupe color or already shows that call.
                If Index = MyCallButton Then
                    If CalFrame.ForeColor <> AppStyler.DupeColor Then
                        If CalFrame.Text <> Station.Stack.DisplayCall() Then
                            CallSign.Text = CallOrSpot()
                            Me.Activate()
                        End If
                    End If
                End If
                ' With no call entered, the last logged contact's sent number is used.
                CWPort.SetCWControlString(Station.MyCall, Station.ActiveContact.CallSign, Station.ActiveRadio.CWSpeed, LastContactLogged(RadioNr).SentNR, True, Nothing)
            End If
            Dim bLog As Boolean = False
            Dim cLog As Boolean = False
            Dim dLog As Boolean = False

            ' A cheap check for "LOG" runs first. The tokens are then removed, all occurrences and
            ' ignoring case, but not while the same radio is being re-edited.
            If InStr(1, SendString, "LOG", CompareMethod.Text) > 0 Then
                If ReEditRadioNr <> RadioNr Then
                    If InStr(1, SendString, "{FORCELOG}", CompareMethod.Text) > 0 Then
                        cLog = True
                        SendString = Replace(SendString, "{FORCELOG}", "", 1, -1, CompareMethod.Text)
                    End If
                    If InStr(1, SendString, "{LOG}", CompareMethod.Text) > 0 Then
                        bLog = True
                        SendString = Replace(SendString, "{LOG}", "", 1, -1, CompareMethod.Text)
                    End If
                    If InStr(1, SendString, "{FORCELOGNOTE}", CompareMethod.Text) > 0 Then
                        dLog = True
                        SendString = Replace(SendString, "{FORCELOGNOTE}", "", 1, -1, CompareMethod.Text)
                    End If
                End If
            End If

            SendString = Trim(UCase(SendString))

            ' For example, "," becomes "" once commas are removed, so bPlay is False. Text
            ' containing Empty.Wav is also never played.
            Dim bPlay As Boolean = InStr(SendString, "Empty.Wav", CompareMethod.Text) = 0 AndAlso Replace(SendString, ",", "") <> "" AndAlso Len(SendString) > 0

            If bPlay Then
                IsSending = True
                Station.SetXmit(True, msg)
                ' When the other port is a DVK, the PTT wait is at least 100 ms, so a PTTDelay of
                ' 40 gives a 100 ms sleep.
                If Not IsNotObject(ActiveRadio.Port) AndAlso ActiveRadio.Port.PTTDelay > 0 Then
                    If Not IsNotObject(CYRETECPorts.OtherPort(RadioNr)) Then
                        If CYRETECPorts.OtherPort(ActiveRadio.RadioNr).IsDVK Then
                            sSleep(Max(100, ActiveRadio.Port.PTTDelay))
                        Else
                            sSleep(ActiveRadio.Port.PTTDelay)
                        End If
                    Else
                        If MyRadio.Port.IsPTTviaRadioSsb Then
                            sSleep(ActiveRadio.Port.PTTDelay)
                        End If
                    End If
                End If
                If IsDVKActive(RadioNr) = False Then
                    ActiveRadio.EnableVoiceCodec()
                End If
                PlaySSB(SendString, label)
                If IsMuteMic Then
                    ActiveRadio.MuteMic()
                End If
            Else
                ' DVK messages are numbered from 1, hence Index + 1. If SetDVK fails and the LPT
                ' port is a DVK, its pin is released after 100 ms.
                If CYRETECPorts.SetDVK(RadioNr, Index + 1) = False Then
                    If Not IsNotObject(CYRETECPorts.LPTPortFor(RadioNr)) Then
                        sSleep(100)
                        If CYRETECPorts.LPTPortFor(RadioNr).IsDVK Then
                            SetDVKPin(Index, False)
                        End If
                    End If
                End If
            End If
            ' Logging happens after playback has started. {FORCELOGNOTE} takes precedence, opening
            ' the note editor before a forced log.
            If cLog Or dLog Or bLog Then
                If dLog Then
                    If Len(ct.Comment) = 0 Then
                        ct.Comment = "Forced logging with macro"
                    End If
                    mnu_EditNote_Click(mnu_EditNote, New System.EventArgs)
                    LogContact(True, True)
                Else

                    If cLog = True And Len(ct.Comment) = 0 Then
                        ct.Comment = "Forced logging with macro"
                    End If
                    ' A plain {LOG} passes cLog as False, so it is not logged as forced.
                    LogContact(cLog, True)
                End If
            End If
            ' When nothing was played, the send is finished immediately here.
            If Not bPlay Then CWPrt_CallFinished()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the expanded text and label unchanged to Playcall.
    ''' </summary>
    Private Sub PlaySSB(ByRef aString As String, Optional label As String = "")
        Playcall(aString, label)
    End Sub

End Class
End Namespace
