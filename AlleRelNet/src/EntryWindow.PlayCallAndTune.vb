' Loads the contest's support files into the entry window and handles tune, wave-file playback and
' several exchange fields. LoadFunctionKeysAndFiles reads the function-key macros, then the
' master, goals and call-history files named for the current contest and sub-type, and asks before
' importing a large call-history file. The tune handler keys the radio in CW and saves the
' previous mode in ModeBeforeTune so the off toggle can restore it. PlayPiper and Playcall resolve
' wave file names against the user folders and hand them to NAudioPlayer. The text box handlers
' copy typed values into ct and keep focus, colors and selection in step with RadioNr.
Imports System.Math
Imports System.Threading
Imports System.Data.SQLite
Imports System.IO
Imports System.Windows.Forms
Imports NAudio.Wave
Imports Microsoft.Win32
Imports AlleRel.Net.SharedCode
Imports NorveNix.SharedLib
Imports AlleRel.Net.AlleRelCommon
Imports AlleRel.Net.ContestPlugin

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Written when tune is turned on and read when it is turned off; an off toggle with no earlier
    ''' on toggle reads whatever value it already holds.
    ''' </summary>
    Private ModeBeforeTune As String
    ''' <summary>
    ''' Set to Now at the end of every tune toggle that gets past the CW port check.
    ''' </summary>
    Private LastTuneToggleTime As Date

    Sub LoadFunctionKeysAndFiles(Optional ByRef LoadMasterFile As Boolean = True)
        Dim path As String
        Dim CallHistFiles() As String = Nothing
        Dim i As Integer = 0
        Dim IsBigFile As Boolean = False
        ' Size threshold in KB; a call-history file above it needs the user's confirmation before
        ' import.
        Dim BigFileLimitKB As Integer = 20000

        Try

            LoadFunctionKeyMacros()

            If LoadMasterFile Then
                '4.6.1 change to use the MasterDTAFor
                path = Trim(FilePathMgr.FolderPathUserSupportFiles & "\" & DBSupport.MasterDTAFor(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType))
                '4.6.0 Only load the master file that is associated with the current contest.
                If AlleRelCommon.IsFilePathValid(path) Then
                    Dim SuperCheckForm As SuperCheckPartial = Nothing
                    If NorveNix.SharedLib.TryGetFormIfOpen(Of SuperCheckPartial)(SuperCheckForm) Then
                        ' The master data is reinitialized only while a SuperCheckPartial form is
                        ' open; with no such form, a valid path loads nothing here.
                        MasterDtaCallsArray.GetInstance.InitializeData()
                    End If
                Else
                    MsgBox(vbNewLine & Me.Item("MASTERSCPMISSING") & path & vbNewLine)
                End If
            End If


            '4.6.1 change to use the GoalsFor dbFunction
            path = DBSupport.GoalsFor(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType)
            ' An empty name from GoalsFor means the contest has no goals file, so nothing is
            ' imported and no message is shown.
            If Len(path) > 0 Then
                path = FilePathMgr.FolderPathUserGoalFiles & "\" & path
                If AlleRelCommon.IsFilePathValid(path) Then
                    ImportGoals.ImportGoalsFile(path)
                Else
                    MsgBox(vbNewLine & Me.Item("GOALSMISSING") & path & vbNewLine & vbNewLine & "No changes were made to the Goals database.")
                End If
            End If

            '4.6.1 Only add files when called for.
            '4.6.1 change to use the CallHistFor dbFunction
            path = DBSupport.CallHistFor(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType)
            If Len(path) > 0 Then
                ' A comma means several call-history files are listed, and each name needs the
                ' folder prefix, not just the first.
                If InStr(path, ",", CompareMethod.Text) > 0 Then
                    ' Adds the folder to the first name, and the two ReplaceAll calls add it after
                    ' every comma. For example, "a.txt,b.txt" becomes
                    ' "<folder>\a.txt,<folder>\b.txt". The commas pass through a temporary marker
                    ' on the way.
                    path = FilePathMgr.FolderPathUserCallHistoryFiles & "\" & path
                    path = ReplaceAll(path, ",", "!@#$%^" & FilePathMgr.FolderPathUserCallHistoryFiles & "\")
                    path = ReplaceAll(path, "!@#$%^", ",")

                    CallHistFiles = Split(path, ",", , CompareMethod.Text)
                    For i = 0 To UBound(CallHistFiles)
                        If AlleRelCommon.IsFilePathValid(CallHistFiles(i)) Then
                            ' IsBigFile is set by the first oversized file, so only that one file
                            ' asks the user; any later oversized files load without a prompt.
                            If GetSizeKB(CallHistFiles(i)) > BigFileLimitKB And IsBigFile = False Then
                                IsBigFile = True
                                ' Any answer but No moves on to the next file. No leaves the whole
                                ' method, so none of the listed files are imported.
                                If MsgBox(vbNewLine & Me.Item("IMPORTCALLHIST") & vbNewLine & CallHistFiles(i) & vbNewLine & vbNewLine, MsgBoxStyle.YesNo, "Load Associated Call History File") <> MsgBoxResult.No Then
                                    Continue For
                                End If
                                Exit Sub
                            End If
                        Else
                            ' A missing file only shows a message. The loop goes on, and the full
                            ' comma-joined path, missing name included, is still passed to
                            ' ImportCallHistFromFile.
                            MsgBox(vbNewLine & Me.Item("CALLHISTFILEMISSING") & CallHistFiles(i) & vbNewLine & vbNewLine & "No changes were made to the Call History database.")
                        End If
                    Next i
                    ' IsResetRadios is raised before each import, in both the list branch and the
                    ' single-file branch.
                    IsResetRadios = True
                    ImportCallHistFromFile(path)
                    ct.CallHist.Lookup("X0XXXX")
                Else
                    path = FilePathMgr.FolderPathUserCallHistoryFiles & "\" & path
                    If AlleRelCommon.IsFilePathValid(path) Then
                        ' A single file above the limit is imported unless the user answers No.
                        If GetSizeKB(path) > BigFileLimitKB Then
                            If MsgBox(vbNewLine & Me.Item("IMPORTCALLHIST") & vbNewLine & path & vbNewLine & vbNewLine, MsgBoxStyle.YesNo, "Load Associated Call History File") = MsgBoxResult.No Then
                                Exit Sub
                            End If

                        End If
                        IsResetRadios = True
                        ImportCallHistFromFile(path)
                        ct.CallHist.Lookup("X0XXXX")
                    Else
                        MsgBox(vbNewLine & Me.Item("CALLHISTFILEMISSING") & path & vbNewLine & vbNewLine & "No changes were made to the Call History database.")
                    End If
                End If

            End If

        Catch ex As Exception
            ' Any exception from the loading steps goes to HandleError, and the steps after the
            ' failing one are skipped.
            HandleError(ex)
        End Try
    End Sub

    Private Sub mnuToolTune_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuToolTune.Click

        '*******************************************************************************
        '
        ' Toggles tune.
        '
        '*******************************************************************************

        mnuToolTune.Checked = Not mnuToolTune.Checked
        ' With no CW port for this window's radio, the mark is cleared and the method returns
        ' before IsTune, the mode or the transmitter change.
        If IsNotObject(AlleRelCommon.CYRETECPorts.CWPortFor(RadioNr)) = True Then
            mnuToolTune.Checked = False
            MsgBox(Item("NOCWPORT"), MsgBoxStyle.Exclamation, "No CW Port")
            Exit Sub
        End If

        ' In two-keyboard mode the radios are swapped, so Station.ActiveRadio becomes this
        ' window's radio before it is keyed.
        If Two_Keyboards And Station.ActiveRadio.RadioNr <> RadioNr Then
            Station.SwapRadios()
        End If

        If mnuToolTune.Checked Then   ' toggles tune on
            IsTune = True
            ' The mode before tuning is kept in ModeBeforeTune so it can be set back when tune is turned off.
            ModeBeforeTune = Station.ActiveRadio.Mode

            ' A radio not in CW is switched to CW, and its Mode is set to match. The KillTime
            ' pause gives the radio time before keying starts.
            If Station.ActiveRadio.IsCWMode = False Then
                Station.ActiveRadio.SetMode("CW", True, True)
                Station.ActiveRadio.Mode = "CW"
                KillTime(700)
            End If

            ' The CW port is set up from the active radio's WinKey and port settings before tuning
            ' starts or stops, so Tune and TuneStop reach the right keyer.
            With CW.CWPort
                .IsWinKey = Station.ActiveRadio.IsWinKey
                .CWPort = ActiveRadio.CWPortSelection
                .SetCWport(AlleRelCommon.CYRETECPorts.CWPortFor(RadioNr).PortNumber)
                .CWPortAddress = AlleRelCommon.CYRETECPorts.CWAdjPortAddress(RadioNr)
            End With
            ' The transmitter is keyed, and the radio's PTTDelay passes before the tune carrier
            ' starts.
            Station.SetXmit(True)
            sSleep(Station.ActiveRadio.PTTDelay)
            ' This check uses the active radio's number, while the check at the top uses RadioNr;
            ' after the swap above these match in two-keyboard mode.
            If IsNotObject(AlleRelCommon.CYRETECPorts.CWPortFor(Station.ActiveRadio.RadioNr)) = False Then
                CW.CWPort.Tune()
            End If
        Else   'toggles tune off
            With CW.CWPort
                .IsWinKey = Station.ActiveRadio.IsWinKey
                .CWPort = ActiveRadio.CWPortSelection
                .SetCWport(AlleRelCommon.CYRETECPorts.CWPortFor(RadioNr).PortNumber)
                .CWPortAddress = AlleRelCommon.CYRETECPorts.CWAdjPortAddress(RadioNr)
            End With

            If IsNotObject(AlleRelCommon.CYRETECPorts.CWPortFor(Station.ActiveRadio.RadioNr)) = False Then
                CW.CWPort.TuneStop()
            End If

            ' The transmitter is released after TuneStop, so the carrier is not stopped by
            ' unkeying alone.
            Station.SetXmit(False)

            ' The saved mode is restored only if it does not begin with "CW"; a saved "CW" or
            ' "CWR" stays as it is and needs no mode change.
            If Strings.Left(ModeBeforeTune, 2) <> "CW" Then
                KillTime(700)
                Station.ActiveRadio.SetMode(ModeBeforeTune, True, True)
                Station.ActiveRadio.Mode = ModeBeforeTune
            End If
            IsTune = False
        End If

        ' The dot colors are refreshed and the toggle time is stamped on both the on path and the
        ' off path.
        SetDotColors(False)
        ' Save the time when we last toggled tune.
        LastTuneToggleTime = Now

    End Sub

    Private Sub NameText_GotFocus(eventSender As Object, eventArgs As EventArgs) Handles NameText.GotFocus

        Station.FocusWindowNr = RadioNr
        SetTextBoxBackColor(Me, NameText)
        SetSerialNumber()
        LastControl = NameText
        If Two_Keyboards Then
            If RadioNr = 1 Then
                If Station.RadioFor(2).isRX Then
                End If
            End If
            If RadioNr = 2 Then
                If Station.RadioFor(1).isRX = False Then
                End If
            End If
        Else
            ' With a single keyboard, gaining focus selects the whole name, so typing replaces it.
            NameText.SelectionStart = 0
            NameText.SelectionLength = Len(NameText.Text)
        End If
        HighlightNextButton()
    End Sub

    ''' <summary>
    ''' Plays wave files for a send button: it keys the radio, waits out the PTT delay, enables
    ''' voice audio and starts playback. Index selects the button whose text becomes the transmit
    ''' label.
    ''' </summary>
    Sub PlayPiper(aString As String, Index As Short)

        Try


            ' A blank string plays nothing and leaves the radio unkeyed.
            If aString.Trim = "" Then
                Exit Sub
            End If

            ' Check to see if we are already playing. If so play this.
            If NAudioPlayer.IsNAudioPlaying Then
                ' While audio is already playing, the string goes straight to the player, and the
                ' radio selection, keying and PTT wait below are skipped.
                NAudioPlayer.BeginWavePlayback(aString, "Piper Play", RadioNr)
                Exit Sub
            End If

            ' The active radio follows this window: radio 1 uses the left radio, any other number
            ' the right one.
            If RadioNr = 1 Then
                Station.ActiveRadio = Station.leftRadio
            Else
                Station.ActiveRadio = Station.rightRadio
            End If


            ' Pressing the my-call button with an empty call field fills the field from
            ' CallOrSpot, unless the frame shows the dupe color. If the frame already shows the
            ' stack's display call, the fill is skipped, but playback still goes ahead.
            If Len(CallSign.Text) = 0 And Index = MyCallButton Then
                If CalFrame.ForeColor <> AppStyler.DupeColor Then
                    If CalFrame.Text = Station.Stack.DisplayCall Then
                        GoTo Label100
                    End If

                    CallSign.Text = CallOrSpot()
                    Activate()
                End If
            End If

Label100:

            IsSending = True

            ' The transmit label is the button's text when Index is within SendBtn; otherwise
            ' "Play Piper" is used.
            If SendBtn.Count >= Index + 1 Then
                Station.SetXmit(True, SendBtn(Index).Text)
            Else
                Station.SetXmit(True, "Play Piper")
            End If

            ' The PTT delay is waited only when the port has a positive delay. With an OtherPort
            ' it always waits; without one it waits only when PTT goes through the radio in SSB.
            If Not IsNotObject(ActiveRadio.Port) AndAlso ActiveRadio.Port.PTTDelay > 0 Then
                If IsNotObject(AlleRelCommon.CYRETECPorts.OtherPort(RadioNr)) = False Then
                    sSleep(ActiveRadio.Port.PTTDelay)
                Else
                    If MyRadio.Port.IsPTTviaRadioSsb Then
                        sSleep(ActiveRadio.Port.PTTDelay)
                    End If

                End If
            End If

            ' The radio's voice codec is enabled only when no DVK is active for this radio.
            If IsDVKActive(RadioNr) = False Then
                ActiveRadio.EnableVoiceCodec()
            End If
            SetWavePlayerDeviceNr()
            NAudioPlayer.BeginWavePlayback(aString, "Piper Play", RadioNr)

            ' LoggerAudioTimer is started after playback begins.
            LoggerAudioTimer.Enabled = True

            If IsMuteMic Then
                ActiveRadio.MuteMic()
            End If

        Catch ex As Exception
            ' On any error the wave-file state is checked with CheckOnWavFile(True) before the
            ' error is reported.
            CheckOnWavFile(True)
            HandleError(ex)
        End Try


    End Sub
    ' Logger playing the Hisorical macro.
    Friend Sub Playcall(ByRef aString As String, Optional label As String = "")

        Dim WorkString As String
        Dim pos As Integer = 0
        Dim s() As String
        Dim IsOK As Boolean = True
        Dim IsRecHasError As Boolean = False
        Dim s2 As String

        Try

            '####################################################################
            '4.26.2 change to make the path for lettersfiles and wav files universal
            s2 = GetLettersPath()
            '####################################################################

            WorkString = aString

            ' A "!" macro with an empty call field is refused before anything is parsed, and the
            ' radio microphone is reset.
            If Len(CallSign.Text) = 0 And InStr(WorkString, "!") <> 0 Then  'Pressing ! with no callsign.
                cwprt_StoppedSending(False)
                CheckOnWavFile(True)

                InvalidError("No call entered", "Can't log contact!", False)  'why send the letters file and files list?
                ShowAudioMonitorMessage("Error: No call entered." & s2, Color.Black)
                ErrorMsgDisplayedClearIt = True
                ResetRadioMic()
                Exit Sub
            End If

            ' The summed InStr values are non-zero when any of "!", "#" or "@" appears. Such
            ' macros need files in the letters folder, so an empty folder ends playback before
            ' parsing.
            If (InStr(1, WorkString, "!", CompareMethod.Text) + InStr(1, WorkString, "#", CompareMethod.Text) + InStr(1, WorkString, "@", CompareMethod.Text)) > 0 And Len(Dir(s2 & "*.*")) = 0 Then
                cwprt_StoppedSending(False)
                CheckOnWavFile(True)
                LogError("User programmable LettersPath directory is empty, LettersPath = " & s2, "", True)

                InvalidError("User programmable letters path is empty: " & s2, "Can't log contact!", False)  'why send the letters file and files list?
                ShowAudioMonitorMessage("Error: User programmable letters path is empty: " & s2, Color.Black)
                ErrorMsgDisplayedClearIt = True
                ResetRadioMic()
                Exit Sub
            End If

            ' "#" and "@" are expanded using the entered call and NumberToSend, which gives the
            ' reserved number or the last number sent.
            WorkString = ParseUpSSB(WorkString, "#", CallSign.Text, NumberToSend())
            WorkString = ParseUpSSB(WorkString, "@", CallSign.Text, NumberToSend())

            WorkString = CleanUpAfterParseUp(WorkString)

            ' If nothing is left to play after parsing, sending is stopped quietly with no error
            ' message.
            If Len(WorkString) = 0 Then
                cwprt_StoppedSending(False)
                CheckOnWavFile(True)
                Exit Sub
            End If


            ' Each comma-separated piece except "!" gets the user wave folder prefixed, unless it
            ' already contains that folder text. For example, "cq.wav,!" becomes "<wav
            ' folder>\cq.wav,!". The string is then rebuilt from the pieces.
            s = Split(WorkString, ",", , CompareMethod.Text)

            For pos = 0 To UBound(s)
                ' The comparison trims the piece, but the piece kept in the rebuilt string is not
                ' trimmed.
                If s(pos).Trim <> "!" Then
                    If InStr(s(pos), FilePathMgr.FolderPathUserWav, CompareMethod.Text) = 0 Then
                        s(pos) = FilePathMgr.FolderPathUserWav & "\" & s(pos)
                    End If
                    If IsFilePathValid(s(pos)) Then
                    Else
                        ' A single missing file marks the whole macro as not playable; nothing is
                        ' played, even the files that do exist.
                        IsOK = False
                    End If
                End If
                If pos = 0 Then
                    WorkString = s(pos)
                Else
                    WorkString = WorkString & "," & s(pos)
                End If

            Next

            If IsOK = False Then
                StopSending(False, True)
                CheckOnWavFile(True)
                LogError("SSB Message Error: File not found. ", "", False)
                LogError("Correct Configurer, Letters File Path, add a comma between wav files or remove the unexpected macro from the function key.", "", True)
                LogError("Operator, station call - " & OpOrStationCall(False), True, False)
                LogError("User programmable Letters File Path - " & LettersFilePath, "", True)
                LogError("Parsed Letters Path - " & s2, "", True)
                LogError("Unparsed function key string - " & aString, "", True)
                LogError("Parsed function key string - " & WorkString, "", True)

                'this is the second check for parse errors. This one is uses the parsed string and thus checks the actual result.
                'Comparing this to the first check leads to the first check being useless.
                'This check reports the negative results in two ways, in both a message box and the audio monitor window.
                s = Split(WorkString, ",", , CompareMethod.Text)

                ' The rebuilt string is checked again piece by piece. Every missing file is logged
                ' and shown on the audio monitor, but only the first one raises a message box.
                For pos = 0 To UBound(s)
                    If s(pos).Trim <> "!" AndAlso IsFilePathValid(s(pos)) = False Then
                        If IsRecHasError = False Then
                            InvalidError("File not found: " & s(pos) & vbCr & vbCr & "Correct Configurer, Letters File Path, " &
                           "add a comma between wav files, or remove the unexpected macro from the function key." & vbCr &
                           vbCr & "** See the ErrorLog.txt file for additional information. **", "File Not Found", False)
                        End If
                        IsRecHasError = True
                        LogError("Can't find this file - " & s(pos), "", True)
                        ShowAudioMonitorMessage("Error: Can not find this file - " & s(pos), Color.Black)
                    End If
                    ' Catches a file whose name has an extra ".WAV" added, for example "cq.wav"
                    ' stored on disk as "cq.wav.WAV".
                    If IsFilePathValid(s(pos) & ".WAV") Then
                        IsRecHasError = True
                        LogError("Found an incorrectly named file! - " & s(pos) & ".WAV", "", True)
                        ShowAudioMonitorMessage("Error: Found an incorrectly named file - " & s(pos) & ".WAV", Color.Black)
                    End If
                Next

                If IsRecHasError = True Then
                    ErrorMsgDisplayedClearIt = True
                End If
                ' The microphone is reset and the method returns without playing anything.
                ResetRadioMic()

                Exit Sub
            End If

            SetWavePlayerDeviceNr()
            ' The label passed by the caller is used as the playback label; the default is an
            ' empty string.
            NAudioPlayer.BeginWavePlayback(WorkString, label, RadioNr)

            LoggerAudioTimer.Enabled = True

        Catch ex As Exception
            CheckOnWavFile(True)
            HandleError(ex)
        End Try

    End Sub

    Private Function NumberToSend() As Integer
        Dim ReturnValue As Integer
        ' With a call entered, the number is the one reserved for this radio. With the field
        ' empty, it is the number sent in the last contact logged on this radio.
        If Len(CallSign.Text) > 0 Then
            ReturnValue = ReservedQSONumber(RadioNr)
        Else
            ReturnValue = LastContactLogged(RadioNr).SentNR

        End If
        Return ReturnValue
    End Function

    Private Sub PowerText_GotFocus(eventSender As Object, eventArgs As EventArgs) Handles PowerText.GotFocus

        Station.FocusWindowNr = RadioNr

        SetTextBoxBackColor(Me, PowerText)
        SetSerialNumber()
        LastControl = PowerText
        ' The whole field is selected only in single-keyboard mode.
        If Not Two_Keyboards Then
            PowerText.SelectionStart = 0
            PowerText.SelectionLength = Len(PowerText.Text)
        End If

        HighlightNextButton()

    End Sub

    Private Sub PowerText_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles PowerText.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim s As String

        ' A bad character becomes 0 at once, and 0 later marks the key as handled.
        If IsBadChar(Chr(KeyAscii)) = True Then KeyAscii = 0

        ' Keys.Space is 32, the same as the ASCII space. Space moves to the next field and is
        ' swallowed, and an empty power field is filled from the stored "Power" column for the
        ' entered call.
        If KeyAscii = Keys.Space Then
            NextTab(PowerText, False)
            KeyAscii = 0
            If PowerText.Text = "" Then PowerText.Text = DBSupport.GetColumn(CallSign.Text, "Power")
        Else
            ' Every key other than space, a blocked one included, marks the exchange as typed.
            IsTypedExchange = True

        End If

        s = Chr(KeyAscii)
        ' The character is uppercased; a 0 stays 0, so a blocked key stays blocked.
        KeyAscii = Asc(SharedCode.UCase(s))

        If IsBasicBadChar(Chr(KeyAscii)) Then KeyAscii = 0

        eventArgs.KeyChar = Chr(KeyAscii)
        ' Returning 0 with Handled set keeps the character out of the text box.
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub

    Private Sub RCVText_LostFocus(sender As Object, e As EventArgs) Handles RCVText.LostFocus

        ' In two-keyboard mode the color is reset only when this window's radio holds focus.
        If Not Two_Keyboards Then
            SetTextBoxBackColor(Me, RCVText)
        Else
            If Station.FocusWindowNr = RadioNr Then
                SetTextBoxBackColor(Me, RCVText)
            End If
        End If

    End Sub

    Private Sub RCVText_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles RCVText.TextChanged
        Dim NewValue As String

        NewValue = Trim(RCVText.Text)
        ' Trimmed text is compared with ct.RCV, so whitespace-only edits do not trigger
        ' UpdateContactInfo.
        If NewValue <> ct.RCV Then
            ct.RCV = NewValue
            UpdateContactInfo(False, True)
        End If
    End Sub

    Private Sub RCVText_GotFocus(eventSender As Object, eventArgs As EventArgs) Handles RCVText.GotFocus

        Station.FocusWindowNr = RadioNr
        SetTextBoxBackColor(Me, RCVText)
        SetSerialNumber()

        LastControl = RCVText

        ' Outside "RQTC" mode, only the second character is selected, so in "59" the "9" is
        ' selected and can be typed over.
        If QTCMode <> "RQTC" Then
            RCVText.SelectionStart = 1
            RCVText.SelectionLength = 1
        End If

        HighlightNextButton()
    End Sub


    Private Sub RcvNrText_LostFocus(sender As Object, e As EventArgs) Handles RcvNrText.LostFocus

        If Not Two_Keyboards Then
            SetTextBoxBackColor(Me, RcvNrText)
        Else
            If Station.FocusWindowNr = RadioNr Then
                SetTextBoxBackColor(Me, RcvNrText)
            End If
        End If

    End Sub

    Private Sub RcvNrText_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles RcvNrText.TextChanged

        Dim NewValue As Integer

        ' Val reads the leading number, so "40000" shows the invalid-number status and "12a"
        ' counts as 12.
        If Val(RcvNrText.Text) > 32767 Then
            ShowStatus(Item("INVNUMBER"), False, False, RadioNr, False)
        End If
        ' The value is clamped to 32767, so "40000" is stored as 32767. The clamp is done
        ' before CInt, so a number too large for Integer is capped too.
        NewValue = CInt(Math.Min(32767, Val(RcvNrText.Text)))
        ' Empty text gives 0 from Val; negative values are not clamped.
        ct.NR = NewValue

        ' The raw text is kept next to the clamped number, so the typed form is not lost.
        ct.EnteredSerialNrText = RcvNrText.Text
        If Strings.Left(Station.CurrentContest.Name, 3) = "WAE" Then
            ' In contests whose name begins with "WAE", an empty field stores -1 instead of 0.
            If RcvNrText.Text = "" Then ct.NR = -1
        End If
        ' In digital mode the InsertUsed flag is used up here: LastControl points at this field
        ' once and the flag is cleared.
        If IsDigital() And DigitalMMTYIo.InsertUsed Then
            LastControl = RcvNrText
            DigitalMMTYIo.InsertUsed = False
        End If

        UpdateContactInfo(False, False)

    End Sub

    Private Sub RcvNrText_Gotfocus(eventSender As Object, eventArgs As EventArgs) Handles RcvNrText.GotFocus

        Station.FocusWindowNr = RadioNr

        SetTextBoxBackColor(Me, RcvNrText)
        SetSerialNumber()
        ' While a digital insert is pending, LastControl is left unchanged; the TextChanged
        ' handler sets it when the flag is cleared.
        If Not (IsDigital() And DigitalMMTYIo.InsertUsed) Then
            LastControl = RcvNrText
        End If

        If Not Two_Keyboards Then
            ' The number is selected for overwrite only in single-keyboard mode with IsOverwriteSN
            ' set.
            If IsOverwriteSN Then
                RcvNrText.SelectionStart = 0
                RcvNrText.SelectionLength = Len(RcvNrText.Text)
            End If
        End If

        HighlightNextButton()

    End Sub
End Class
End Namespace
