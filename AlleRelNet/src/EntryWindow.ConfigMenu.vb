' Handles the entry window's Config menu toggles and prompts, the misc-text box events, the busy
' marker, voice-message recording and log resync requests. Most toggles flip their menu check,
' copy it into a shared flag, show a status line, and persist it with SaveCYRETECSetting under a
' fixed key. Where two entry windows exist, several handlers mirror the check onto the other
' window through Station.OtherEntryWindow or EntryWindowFor. Some modes exclude others, so
' handlers switch them off by calling that mode's click handler. Numeric settings are read through
' InputBoxW, normalised, clamped and saved per key.
Imports System.Collections.Concurrent
Imports System.Data.SQLite
Imports System.IO
Imports AlleRel.Net.SharedCode

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits AlleRel.Net.CYRETECBaseForm

    Private Sub Mark_Click(eventSender As Object, eventArgs As EventArgs) Handles Mark.Click
        ' Logs a "Busy@HH:mm:ss" row as a non-counting station under the operator's own call,
        ' using the radio's current and split frequencies.
        Packet.AddRowForImmediateProcessing("Busy@" & Format(GMTNow(), "HH:mm:ss"),
            CDate(CStr(GMTNow())), MyRadio.Frequency, "Non-Counting Station",
            MyRadio.SplitFrequency, Station.MyCall, True, True, Nothing, False)
        ' Returns focus to the last edited control so typing can continue after the click.
        LastControl.Focus()
    End Sub

    Private Sub MiscText_LostFocus(sender As Object, e As EventArgs) Handles MiscText.LostFocus
        ' With a single keyboard the box is always recoloured; with two keyboards only the window
        ' whose radio number holds keyboard focus recolours it.
        If Not Two_Keyboards Then
            AlleRelCommon.SetTextBoxBackColor(Me, MiscText)
        Else
            If Station.FocusWindowNr = RadioNr Then AlleRelCommon.SetTextBoxBackColor(Me, MiscText)
        End If
    End Sub

    Private Sub MiscText_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles MiscText.TextChanged
        ' All work runs with layout suspended so the visibility and text updates below redraw
        ' once.
        DoWhileSuspendLayout(Me, Sub()
                                     Dim trimmedText = Trim(MiscText.Text)

                                     ' When the contest uses this box for partial-call checks, the
                                     ' OK exchange marker is hidden on every edit.
                                     If Station.CurrentContest.SCPTextBoxName = "MISCTEXT" Then
                                         OKExch.Visible = False
                                     End If

                                     ' Only a change in trimmed text goes further, so adding or
                                     ' removing surrounding spaces triggers no contact update or
                                     ' lookup.
                                     If trimmedText <> ct.MiscText Then
                                         ct.MiscText = trimmedText
                                         Dim Multi1 As Boolean = False
                                         Dim Multi2 As Boolean = False
                                         UpdateContactInfo(Multi1, Multi2)

                                         If IgnoreScpCalls = False Then
                                             ' IsDontUpdateCheckWindow suppresses a single
                                             ' check-window request; it is cleared after each
                                             ' change whether or not it blocked one. An empty box
                                             ' raises no request.
                                             If IsDontUpdateCheckWindow = False And Len(MiscText.Text) > 0 Then
                                                 ' The request carries all current entry fields plus
                                                 ' the originating box name and callsign colour,
                                                 ' tagged with this window's radio number.
                                                 stn.RaiseReadyForSuperCheckPartial(
                                     New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text,
                SectionText.Text, MiscText.Text, NameText.Text, "MiscText", CallSign.ForeColor), RadioNr)
                                             End If
                                             IsDontUpdateCheckWindow = False
                                         End If

                                         ' Needed multipliers are only shown once the callsign has
                                         ' at least three characters.
                                         If Len(CallSign.Text) > 2 Then
                                             ShowNeededMultsForContest()
                                         End If
                                     End If
                                 End Sub)
    End Sub

    ''' <summary>
    ''' Turning the lookup on is refused when the stored call history is not marked for the current
    ''' contest; turning it off is always allowed. Window 1's menu check holds the state, and window
    ''' 2 copies it.
    ''' </summary>
    Sub mnu_ConfigCallHistoryLookup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigCallHistoryLookup.Click
        ' If the user chooses to turn on the CallHistoryLookup, check to see if the data was loaded for the current contest.
        ' If we're already using CallHistoryLookup, the user is simply turning it off.
        If Not IsCallHistoryLookup AndAlso Not IsCallHistoryLookupOK() Then
            NIMBAppendTextInvoke("The call history data stored in the database is not designated for this contest." & vbCr &
                "Call History Lookup turned Off.",
                                 ForeColorFor(AppStyles.GridAlternateColor), True
                                )
            Return
        End If

        Station.EntryWindowFor(1).mnu_ConfigCallHistoryLookup.Checked = Not Station.EntryWindowFor(1).mnu_ConfigCallHistoryLookup.Checked

        ' Also update the second radio if present...
        If Not IsSO1V AndAlso Station.EntryWindowFor(2) IsNot Nothing Then
            Station.EntryWindowFor(2).mnu_ConfigCallHistoryLookup.Checked = Station.EntryWindowFor(1).mnu_ConfigCallHistoryLookup.Checked
        End If

        IsCallHistoryLookup = Station.EntryWindowFor(1).mnu_ConfigCallHistoryLookup.Checked

        SaveCYRETECSetting("Call History Lookup", IsCallHistoryLookup)
    End Sub


    ''' <summary>
    ''' Turning repeat on shows "R" and "P" in the repeat indicators, and turning it off clears
    ''' them.
    ''' </summary>
    Sub mnu_ConfigCQRepeat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigCQRepeat.Click
        mnu_ConfigCQRepeat.Checked = Not mnu_ConfigCQRepeat.Checked
        IsCQRepeat = mnu_ConfigCQRepeat.Checked

        If IsCQRepeat Then
            ShowStatusBoth(Me("CQREPEATON"), False, False)
            RepeatMode.Text = "R"
            RepeatIcon1.Text = "P"
        Else
            ShowStatusBoth(Me("CQREPEATOFF"), False, False)
            RepeatMode.Text = ""
            RepeatIcon1.Text = ""
        End If

        SaveCYRETECSetting("CQ Repeat", IsCQRepeat)

        ' Repeat and dueling CQs are not left on together: if dueling is active, its own click
        ' handler is run to switch it off.
        If IsCQRepeat Then
            If IsDuelingCQs Then mnu_DuelingCQs_Click(_mnu_DuelingCQs_0, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Focus Other cannot stay on in single-radio one-window mode; the check is forced back off
    ''' there even right after being set.
    ''' </summary>
    Sub mnu_ConfigFocusOther_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigFocusOther.Click
        mnu_ConfigFocusOther.Checked = Not mnu_ConfigFocusOther.Checked
        IsFocusOther = mnu_ConfigFocusOther.Checked

        If IsSO1V And IsFocusOther Then
            mnu_ConfigFocusOther.Checked = False
            IsFocusOther = False
        End If

        If IsFocusOther Then
            If IsDuelingCQs Then mnu_DuelingCQs_Click(_mnu_DuelingCQs_0, New System.EventArgs())
        End If

        ' In two-window mode the other window's Focus Other item is checked and its dueling CQ
        ' item cleared; in every other case its Focus Other item is unchecked.
        If IsTwoWindow And IsFocusOther Then
            Station.OtherEntryWindow(RadioNr).mnu_ConfigFocusOther.Checked = True
            Station.OtherEntryWindow(RadioNr)._mnu_DuelingCQs_0.Checked = False
        Else
            Station.OtherEntryWindow(RadioNr).mnu_ConfigFocusOther.Checked = False
        End If

        If IsFocusOther Then
            ShowStatusBoth("Focus Other is on", False, False)
            RepeatMode.Text = "R"
            RepeatIcon1.Text = "P"
        Else
            ' Switching Focus Other off also turns off Always Swap by running its handler, since
            ' that option only applies while Focus Other is on.
            If IsFocusOtherAlwaysSwap Then mnu_FocusOtherAlwaysSwap_Click(mnu_FocusOtherAlwaysSwap, New System.EventArgs())

            ShowStatusBoth("Focus Other is off", False, False)
            RepeatMode.Text = ""
            RepeatIcon1.Text = ""
        End If

        SaveCYRETECSetting("Focus Other", IsFocusOther)
    End Sub

    ''' <summary>
    ''' The toggle only stays checked in SO2R; outside it the check is forced off before the flag is
    ''' read. Both branches clear RepeatShort and mirror the state to the other window in two-window
    ''' mode.
    ''' </summary>
    Sub mnuCTRLFx_Toggle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCTRLFx_Toggle.Click
        mnuCTRLFx_Toggle.Checked = Not mnuCTRLFx_Toggle.Checked
        If Not IsSO2R Then mnuCTRLFx_Toggle.Checked = False
        IsCTRLFx_Toggle = mnuCTRLFx_Toggle.Checked
        If IsCTRLFx_Toggle Then
            ShowStatus(Me("CTRLFMACON"), False, False, RadioNr)
            mnuCTRLFx_Toggle.Checked = True
            RepeatShort = False
            If IsTwoWindow Then
                ShowStatusBoth(Me("CTRLFMACON"), False, False)
                Station.OtherEntryWindow(RadioNr).mnuCTRLFx_Toggle.Checked = True
            End If
        End If

        If mnuCTRLFx_Toggle.Checked = False Then
            mnuCTRLFx_Toggle.Checked = False
            RepeatShort = False
            ShowStatus(Me("CTRLFMACOFF"), False, False, RadioNr)
            If IsTwoWindow Then
                Station.OtherEntryWindow(RadioNr).mnuCTRLFx_Toggle.Checked = False
                ShowStatusBoth(Me("CTRLFMACOFF"), False, False)
            End If
        End If
        SaveCYRETECSetting("CTRLFX Toggle", IsCTRLFx_Toggle)
    End Sub


    ''' <summary>
    ''' Flips stereo toggle mode, reports the new state on both windows and persists it.
    ''' </summary>
    Sub mnuStereoMode_Toggle_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuStereoMode_Toggle.Click
        mnuStereoMode_Toggle.Checked = Not mnuStereoMode_Toggle.Checked
        IsStereoToggleMode = mnuStereoMode_Toggle.Checked
        If IsStereoToggleMode Then
            ShowStatusBoth(Me("STEREOTOGON"), False, False)
        Else
            ShowStatusBoth(Me("STEREOTOGOFF"), False, False)
        End If
        SaveCYRETECSetting("StereoMode Toggle", IsStereoToggleMode)
    End Sub

    ''' <summary>
    ''' Both branches re-issue the radio's current frequency through SetFrequency after the flag
    ''' changes. In SO2V the other window's menu check is mirrored and the status shown on both
    ''' windows.
    ''' </summary>
    Sub mnu_ConfigDualRx_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigDualRx.Click
        mnu_ConfigDualRx.Checked = Not mnu_ConfigDualRx.Checked
        IsDualRx = mnu_ConfigDualRx.Checked

        If IsDualRx Then
            ShowStatus(Me("DUALRXENABLED"), False, False, RadioNr)
            MyRadio.SetFrequency(MyRadio.Frequency, True, False, False, True)
            If IsSO2V Then
                Station.OtherEntryWindow(RadioNr).mnu_ConfigDualRx.Checked = True
                ShowStatusBoth(Me("DUALRXENABLED"), False, False)
            End If
        Else
            ShowStatus(Me("DUALRXDISABLED"), False, False, RadioNr)
            MyRadio.SetFrequency(MyRadio.Frequency, True, False, False, True)
            If IsSO2V Then
                Station.OtherEntryWindow(RadioNr).mnu_ConfigDualRx.Checked = False
                ShowStatusBoth(Me("DUALRXDISABLED"), False, False)
            End If
        End If

        SaveCYRETECSetting("Dual Rx", IsDualRx)
    End Sub

    Sub mnu_ConfigOperator_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigOperator.Click
        ' Does nothing while the main window is shutting down.
        If CWIFMain.IsShuttingDown Then Return

        Dim currentForm = Me

        Dim BusyControl As Control = LastControl
        Dim NewSkin = ""

        ' IsFormloadComplete stays False while the operator is swapped. The Finally block also
        ' runs on the early returns (sending in progress, or disposed), so focus, the load flag
        ' and the resize pass are always restored.
        Try
            IsFormloadComplete = False
            If IsSSBSending OrElse IsSending OrElse RTTYIsSending Then Return

            If IsDisposed() Then
                Exit Sub
            End If

            ' The previous operator's settings are saved and the new one's (with key maps) read.
            DoWhileSuspendLayoutAndDrawing(Me, Sub()
                                                   ' The entry is trimmed and uppercased. It is
                                                   ' accepted only with three or more characters, all
                                                   ' letters or digits: "k1ab" becomes "K1AB", while
                                                   ' "K1/P" or "AB" leaves the operator unchanged.
                                                   Dim newOp As String = UCase(Trim(InputBoxWSrc.InputBoxW(Me("ENTEROPERCALL"), Me("OPERCHANGE"), CurrentOperator, 0, 0, True, True)))
                                                   If newOp.Length < 3 OrElse Not newOp.All(Function(ch As Char) Char.IsLetterOrDigit(ch)) Then
                                                       MsgBox(Me("OPERUNCHANGED"), MsgBoxStyle.Information, Me("OPERCHANGE"))
                                                       Return
                                                   End If
                                                   ' The old operator's settings must be saved before
                                                   ' CurrentOperator is reassigned; otherwise they
                                                   ' would be stored under the new name.
                                                   SaveOperatorSettings(CurrentOperator)
                                                   CurrentOperator = newOp
                                                   LoadOperatorSettings(CurrentOperator)
                                               End Sub)
        Finally

            If Not IsDisposed Then
                If IsFilePathValid(NewSkin) Then
                    AppStyler.ReadFontSizeAdjustments(NewSkin)
                    AppStyler.LoadSkin(NewSkin, "Both")
                End If

                BusyControl.Focus()

                IsFormloadComplete = True
                ' Re-runs the resize logic so the layout reflects any settings the new operator
                ' loaded.
                EntryWindow_Resize(Me, New System.EventArgs())

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Toggles recording for the message on button Index: the first call starts recording into a
    ''' file derived from the button's Tag, and the next call stops it. IsRecordingMessage holds the
    ''' recording button's index, with 0 meaning idle.
    ''' </summary>
    Private Sub RecordMessage(ByRef Index As Short)
        Try
            ' Static so the stop call can report the same file name chosen by the start call.
            Static wavFileName As String
            If IsRecordingMessage > 0 Then
                NAudioPlayer.Stop_RecordingWaveMessage()
                IsRecordingMessage = 0
                ShowStatus(Me("RECORDSAVED") & ReplaceWithStringComparison(wavFileName, FilePathMgr.FolderPathUserWav & "\", "", StringComparison.InvariantCultureIgnoreCase), False, , 1)
                ErrorMsgDisplayedClearIt = True
                Station.ActiveRadio.VoiceCodecEndRecording()
            Else
                wavFileName = CStr(SendBtn(Index - 1).Tag)
                ' Tags that drive text-to-speech or stacking actions have no single recordable
                ' file and are refused.
                If wavFileName.Contains("{TTS") OrElse wavFileName.Contains("{StackAnother") OrElse wavFileName.Contains("{LogThenPop") Then
                    ShowStatus(Me("INVALIDRECORDFNAME"), False, , 1)
                    Exit Sub
                End If

                ' Substitutes the operator or station call and the wav folder placeholders before
                ' any further placeholders are removed.
                wavFileName = Replace(wavFileName, "{OPERATOR}", OpOrStationCall, , , CompareMethod.Text)
                wavFileName = Replace(wavFileName, "{WAVDIR}", WavDir, , , CompareMethod.Text)
                ' Playback names the message file in capitals (SendSSB), so the recording
                ' is named the same way; "tu.wav" records TU.WAV.
                wavFileName = UCase(wavFileName)
                ' Strips the control characters #, @, * and ! from the name.
                wavFileName = ReplaceAll(wavFileName, "#", "")
                wavFileName = ReplaceAll(wavFileName, "@", "")
                wavFileName = ReplaceAll(wavFileName, "*", "")
                wavFileName = ReplaceAll(wavFileName, "!", "")
                ' Removes every remaining {...} block, left to right. Example: "CQ{X}.WAV" has "{"
                ' at 3 and "}" at 5, so Remove(2, 3) leaves "CQ.WAV". The loop stops when no "{"
                ' remains or the next "}" is not after it.
                Dim CQLen As Short = InStr(wavFileName, "{", CompareMethod.Text)
                Dim DxLen As Short
                If CQLen > 0 Then
                    DxLen = InStr(wavFileName, "}", CompareMethod.Text)
                    Do Until CQLen <= 0 Or DxLen - CQLen <= 0
                        wavFileName = wavFileName.Remove(CQLen - 1, DxLen - CQLen + 1)
                        CQLen = InStr(wavFileName, "{", CompareMethod.Text)
                        DxLen = InStr(wavFileName, "}", CompareMethod.Text)
                    Loop
                End If
                ' A name made only of placeholders is empty at this point and cannot be recorded.
                If Trim(wavFileName).Length = 0 Then
                    ShowStatus(Me("INVALIDRECORDFNAME"), False, , 1)
                    Exit Sub
                End If
                ' Only the first comma-separated entry is used: "CQ.WAV,TU.WAV" records "CQ.WAV".
                If InStr(wavFileName, ",", CompareMethod.Text) > 0 Then wavFileName = Strings.Left(wavFileName, InStr(wavFileName, ",", CompareMethod.Text) - 1)
                wavFileName = ReplaceAll(wavFileName, "/", "\")
                wavFileName = wavFileName.Trim
                ' Resolves the target path. A name already inside the user wav folder has its
                ' directory created as given. Every other form is placed under the user wav
                ' folder, and any subfolders are created first.
                Select Case True
                    Case InStr(wavFileName, FilePathMgr.FolderPathUserWav, CompareMethod.Text) > 0
                        MkDirErrCk(Strings.Left(wavFileName, InStrRev(wavFileName, "\", Len(wavFileName)) - 1))
                    ' Example: ".\SUB\A.WAV" loses its dot, becoming "\SUB\A.WAV"; the last
                    ' backslash is at 5, so folder "SUB" is created and the file becomes the user
                    ' wav folder plus "\SUB\A.WAV".
                    Case Strings.Left(wavFileName, 2) = ".\"
                        'Allow a relative path starting at the directory where CYRETEC is installed
                        wavFileName = Mid(wavFileName, 2, Len(wavFileName))

                        If Len(wavFileName) > 1 Then
                            If InStr(Mid(wavFileName, 2, Len(wavFileName)), "\", CompareMethod.Text) > 0 Then
                                MkDirErrCk(FilePathMgr.FolderPathUserWav & "\" & Mid(wavFileName, 2, InStrRev(wavFileName, "\", Len(wavFileName)) - 2))
                            End If
                            wavFileName = FilePathMgr.FolderPathUserWav & Mid(wavFileName, 1, Len(wavFileName))
                        End If
                    ' A leading backslash is resolved the same way as ".\" after its dot is
                    ' dropped; a bare "\A.WAV" goes straight into the user wav folder.
                    Case Strings.Left(wavFileName, 1) = "\"
                        'Allow paths that start with a backslash - if path is only a filename place it in the user wav folder
                        If Len(wavFileName) > 1 Then
                            If InStr(Mid(wavFileName, 2, Len(wavFileName)), "\", CompareMethod.Text) > 0 Then
                                MkDirErrCk(FilePathMgr.FolderPathUserWav & "\" & Mid(wavFileName, 2, InStrRev(wavFileName, "\", Len(wavFileName)) - 2))
                            End If
                            wavFileName = FilePathMgr.FolderPathUserWav & Mid(wavFileName, 1, Len(wavFileName))
                        End If
                    ' A relative "SUB\A.WAV" has its last backslash at 4, so "SUB" is created
                    ' under the user wav folder and the file is placed inside it.
                    Case InStr(wavFileName, "\", CompareMethod.Text) > 0
                        If Len(wavFileName) > 1 Then
                            MkDirErrCk(FilePathMgr.FolderPathUserWav & "\" & Mid(wavFileName, 1, InStrRev(wavFileName, "\", Len(wavFileName)) - 1))
                            wavFileName = FilePathMgr.FolderPathUserWav & "\" & Mid(wavFileName, 1, Len(wavFileName))
                        End If
                    ' A plain file name goes directly into the user wav folder.
                    Case Else
                        wavFileName = FilePathMgr.FolderPathUserWav & "\" & wavFileName
                End Select
                ' Any playing message is stopped, with a short KillTime pause, before recording
                ' starts.
                If NAudioPlayer.IsNAudioPlaying Then
                    NAudioPlayer.WavePlayerStop()
                    KillTime(60)
                End If
                Station.ActiveRadio.VoiceCodecStartRecording()
                NAudioPlayer.RecordWaveMessage(wavFileName)
                IsRecordingMessage = Index
                ' The start message is skipped when the status bar already shows an error, so that
                ' error stays visible.
                If Strings.Left(ToolStripStatusLabel1.Text, 3) <> "Err" Then
                    ShowStatus(Me("RECORDINGSTARTED") & ReplaceWithStringComparison(wavFileName, FilePathMgr.FolderPathUserWav & "\", "", StringComparison.InvariantCultureIgnoreCase), False, , 1)
                    ErrorMsgDisplayedClearIt = True
                End If
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Sub mnu_ConfigRepeatTime_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigRepeatTime.Click
        StartConfigRepeatTimeThread()
    End Sub

    ''' <summary>
    ''' When a window whose title contains the repeat-time caption is already open, it is brought to
    ''' the front instead of opening a second prompt. Otherwise the prompt runs on a thread-pool
    ''' task.
    ''' </summary>
    Private Sub StartConfigRepeatTimeThread()
        Dim titleText As String = Me("REPTTIME")

        Dim hWndExistingDialog As IntPtr = FindWindowContaining(titleText)
        If hWndExistingDialog <> IntPtr.Zero Then
            DigitalMMTYIo.SetForegroundWindow(hWndExistingDialog)
        Else

            Task.Run(Sub()
                         PromptForRepeatTime()
                     End Sub)
        End If
    End Sub

    Private Sub PromptForRepeatTime()
        IsResetRadios = True
        SetRepeatTime()

        ' Entries below 32 are seconds and larger ones milliseconds: 2.5 gives 2500 ms and 500
        ' stays 500 ms. A result below 100 ms is raised to 100, so 0.05 gives 100. Zero or
        ' non-numeric input (Val gives 0) cancels with nothing saved.
        Dim sRpt As Double = Val(
        InputBoxWSrc.InputBoxW(Me("ENTERCQREPTIME") & " " & ModeClass.ContactMode(RadioNr), Me("REPTTIME"), CStr(RepeatTime / 1000), , , True, True))
        If sRpt = 0 Then Exit Sub

        If sRpt < 32 Then
            RepeatTime = CInt(sRpt * 1000)
        Else
            RepeatTime = CInt(sRpt)
        End If

        If RepeatTime < 100 Then
            RepeatTime = 100
        End If
        SetFocusMainInvoker()

        ' The value is stored per mode group: CW and CW-R, the voice modes (USB, LSB, FM, AM), and
        ' all other modes as digital. Each group has its own setting key and field.
        Select Case ModeClass.ContactMode(RadioNr)
            Case "CW", "CW-R"
                SaveCYRETECSetting("Repeat Time CW", RepeatTime)
                RepeatTimeCW = RepeatTime

            Case "USB", "LSB", "FM", "AM"
                SaveCYRETECSetting("Repeat Time SSB", RepeatTime)
                RepeatTimeSSB = RepeatTime

            Case Else
                SaveCYRETECSetting("Repeat Time Digi", RepeatTime)
                RepeatTimeDigi = RepeatTime
        End Select

        ' Refreshes menu captions that display the current times.
        RefreshDynamicMenuLabels()
    End Sub
    ''' <summary>
    ''' Does nothing unless the active radio reports isRX.
    ''' </summary>
    Private Sub ConfigDuelingCQTime()
        If Not Station.ActiveRadio.isRX Then Return

        ' Uses the same seconds-or-milliseconds rule as the repeat time, without a cancel on zero.
        ' Zero becomes 0 ms and is raised to 100, and the result is then raised to at least
        ' SO2RMinimumSwitchTime.
        Dim sDual As Double = Val(InputBoxWSrc.InputBoxW(Me("DUELCQTIME"), Me("DUELCQ"), CStr(DuelingCQTime / 1000), , , True, True))

        If sDual < 32 Then
            DuelingCQTime = CInt(sDual * 1000)
        Else
            DuelingCQTime = CInt(sDual)
        End If

        If DuelingCQTime <= 100 Then
            DuelingCQTime = 100
        End If

        DuelingCQTime = Max(DuelingCQTime, SO2RMinimumSwitchTime)
        SaveCYRETECSetting("Dueling CQ Time", DuelingCQTime)
        RefreshDynamicMenuLabels()
    End Sub

    ''' <summary>
    ''' The value is kept only when the reply is numeric, and values above 30 are capped at 30.
    ''' Cancel or non-numeric input leaves MaxCQ unchanged.
    ''' </summary>
    Private Sub mnu_ConfigMaxCQ_Click(sender As Object, e As EventArgs) Handles mnu_ConfigMaxCQ.Click
        IsResetRadios = True
        Dim MaxCQstring As String

        MaxCQstring = InputBoxWSrc.InputBoxW(Me("MAXREPEATCQ"), "Repeat/Dueling CQ Duration (0 = unlimited)", MaxCQ, 0, 0, True, True)
        If Not IsNothing(MaxCQstring) AndAlso IsNumeric(MaxCQstring) Then
            MaxCQ = CInt(Val(MaxCQstring))
            If MaxCQ > 30 Then MaxCQ = 30

            SaveCYRETECSetting("MaxRepeatCQ", MaxCQ)
        End If
    End Sub

    ''' <summary>
    ''' Only the menu check and its saved setting change here.
    ''' </summary>
    Sub mnu_ConfigResetRx_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigResetRx.Click
        mnu_ConfigResetRx.Checked = Not mnu_ConfigResetRx.Checked
        SaveCYRETECSetting("ResetRx", mnu_ConfigResetRx.Checked)
    End Sub

    ''' <summary>
    ''' Resync covers a two-day window starting at the chosen date and time. Cancelling the picker,
    ''' or a selection that formats to an empty string, ends without a resync.
    ''' </summary>
    Sub mnu_ConfigResyncLogs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigResyncLogs.Click
        Try
            IsResetRadios = True
            Dim ss As String
            Dim dt As DateTime

            dt = Station.CurrentContestInstance.StartDate
            Using DateTimePicker = New DateTimePickerForm
                DateTimePicker.SetInitialTS(dt)
                DateTimePicker.SetLabel(Me("RESYNCENTER"))
                DateTimePicker.SetPositionFrom(Me)
                DateTimePicker.ShowDialog()
                If DateTimePicker.DialogResult = DialogResult.Cancel Then
                    Exit Sub
                End If

                ss = uTS(DateTimePicker.SelectedTS)
            End Using
            If Len(ss) = 0 Then
                Exit Sub
            End If
            ' The formatted timestamp is parsed back to a date and used for both the network
            ' notice and the checksum comparison range.
            dt = CDate(ss)
            Station.RaiseNetworkMessageArrived("Resync period: " & uTS(dt) &
                                               "  to  " &
                                               uTS(DateAdd(DateInterval.Day, 2, dt)), Color.Black)

            ' Compares log checksums over the chosen window to start the resync with the other
            ' stations.
            MultiOpMgr.CheckSums(dt, DateAdd(DateInterval.Day, 2, dt), MultiOpMgr.ResyncPeriod, False, False)

            ' Clears the status bar once the request has been issued.
            ShowStatus("")
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Resyncs the last N hours up to now. LastNHours defaults to 4 when unset and remembers the
    ''' last entry as the next prompt's default. Zero or non-numeric input cancels.
    ''' </summary>
    Sub mnu_ConfigResyncLogsNumHours_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigResyncLogsNumHours.Click
        Try
            IsResetRadios = True
            Dim ss As String
            Dim dt As DateTime
            If LastNHours = 0 Then
                LastNHours = 4
            End If
            ss = InputBoxWSrc.InputBoxW(Me("HOURSTORESYNC"), Me("Resync"), LastNHours, , , True, True)
            If Val(ss) = 0 Then
                Exit Sub
            End If
            LastNHours = CShort(Val(ss))

            ' The window starts N hours before the current GMT time: an entry of 6 at 12:00 covers
            ' 06:00 to 12:00.
            dt = DateAdd(DateInterval.Hour, -1 * Val(ss), GMTNow)

            ShowStatus(Me("RESYNCPERIOD") & uTS(dt) & "  to  " & uTS(GMTNow))

            Station.RaiseNetworkMessageArrived("Resync period: " & uTS(dt) & "  to  " & uTS(GMTNow()), Color.Black)
            MultiOpMgr.CheckSums(dt, GMTNow(), MultiOpMgr.ResyncPeriod, False, False)

            ' The status line set above is cleared once the checksum request has been sent.
            ShowStatus("")

        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub
End Class
End Namespace
