' Wires the audio settings form's controls to shared audio state and saved settings. Combo, slider
' and checkbox handlers copy the chosen value into shared audio variables, persist it through
' SaveCYRETECSetting and hand keyboard focus back with SetFocusMain. SetMixerDevices shows or
' hides the mixer controls depending on whether the chosen device's mixer could be bound. Two
' handlers share VuMeterTimer's tick: one drives the output meters and one drives the record
' meter, and each asks for the timer to stop only when the other activity is also idle. Most
' handlers return early until IsFormLoaded is set, so filling the controls during load saves
' nothing.
Imports NAudio.CoreAudioApi
Imports NorveNix
Imports AlleRel.SharedCode

Namespace AlleRel.Net
Partial Friend Class Audio
    Inherits SingletonWinform

    Friend WithEvents AuditWavFiles As Button
    Friend WithEvents CWFreqTextBox As TextBox
    Friend WithEvents EchoCWCB As CheckBox
    ''' <summary>
    ''' Declared WithEvents so the ColorsChanged and FontsChanged handlers below are attached to
    ''' this styler instance.
    ''' </summary>
    Private WithEvents AppStyler As ApplicationStyles

    ''' <summary>
    ''' Binds the mixer for a device and shows its controls only if binding succeeds. The output
    ''' path covers the ten left/right output controls, and the input path covers the three record
    ''' controls. On failure a notice goes to the monitor box and that group is hidden.
    ''' </summary>
    Private Sub SetMixerDevices(ByVal DeviceStr As String, ByVal IsOutputMixer As Boolean, ByVal RadioNr As Short)
        If IsOutputMixer Then
            If Not SetOutputMixerDevice(DeviceStr, RadioNr) Then
                stn_AudioMonitorMessageArrived("** Radio" & RadioNr & " output mixer is not supported. Mixer controls disabled.", Color.Black)
                LeftVolumeControl.Visible = False
                LeftLevelBar.Visible = False
                LeftOutputLeveler.Visible = False
                RightVolumeControl.Visible = False
                RightLevelBar.Visible = False
                RightOutputLeveler.Visible = False
                LeftSetLabel.Visible = False
                LeftWavLabel.Visible = False
                RightSetLabel.Visible = False
                RightWavLabel.Visible = False
                Exit Sub
            End If
            LeftVolumeControl.Visible = True
            LeftLevelBar.Visible = True
            LeftOutputLeveler.Visible = True
            RightVolumeControl.Visible = True
            RightLevelBar.Visible = True
            RightOutputLeveler.Visible = True
            LeftSetLabel.Visible = True
            LeftWavLabel.Visible = True
            RightSetLabel.Visible = True
            RightWavLabel.Visible = True

            Exit Sub
        End If

        ' The input path ends here with the record controls shown or hidden; the output controls
        ' are left as they were.
        If Not SetInputMixerDevice(DeviceStr, RadioNr, 0) Then
            stn_AudioMonitorMessageArrived("** Radio" & RadioNr & " input mixer is not supported. Mixer controls disabled.", Color.Black)
            RecordVolumeControl.Visible = False
            RecordLevelBar.Visible = False
            RecordLabel.Visible = False
            Exit Sub
        End If
        RecordVolumeControl.Visible = True
        RecordLevelBar.Visible = True
        RecordLabel.Visible = True
    End Sub

    ''' <summary>
    ''' Derives the text colour from the new back colour, then pushes both through the child control
    ''' tree.
    ''' </summary>
    Private Sub AppStyler_ColorsChanged() Handles AppStyler.ColorsChanged
        With AppStyler
            Me.BackColor = .FormBackColor
            Me.ForeColor = ForeColorFor(Me.BackColor)

            SetFormColors(Me, Me.Controls)
        End With
    End Sub

    ''' <summary>
    ''' Reuses the resize handler because it already reapplies fonts and recomputes every size that
    ''' depends on them.
    ''' </summary>
    Private Sub AppStyler_FontsChanged() Handles AppStyler.FontsChanged
        Audio_Resize(Me, New System.EventArgs)
    End Sub

    Private Sub SetControlsHeight()
        ' The same fixed height goes to every slider and meter, so the level bars line up with the
        ' volume controls beside them.
        Dim ctlheight As Integer = 170

        Me.LeftVolumeControl.Height = ctlheight
        Me.RightVolumeControl.Height = ctlheight
        Me.RecordVolumeControl.Height = ctlheight
        Me.LeftLevelBar.Height = ctlheight
        Me.LeftOutputLeveler.Height = ctlheight
        Me.RightLevelBar.Height = ctlheight
        Me.RightOutputLeveler.Height = ctlheight
        Me.RecordLevelBar.Height = ctlheight
    End Sub

    Private Sub Audio_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Skipped until the form is loaded, so resizes that happen while controls are being
        ' created do nothing.
        If IsFormLoaded Then
            SetFormFonts2(Me.Controls)
            SetControlsHeight()

            SetComboWidth(Me.SoundcardType, 15)
            SetComboWidth(Me.Radio1OutputDevice, 15)
            SetComboWidth(Me.Radio2OutputDevice, 15)
            SetComboWidth(Me.MessageRecordingCombo1, 15)
            SetComboWidth(Me.MessageRecordingCombo2, 15)
            SetComboWidth(Me.RecordSamplesPerSecond, 10)

            Me.AutoScroll = False

            ' Each log text box grows to fill the client area, stopping 70 pixels above the bottom
            ' edge and 29 pixels inside the right edge of the form.
            MonitorTextBox.Height = Me.Height - MonitorTextBox.Top - 70
            MonitorTextBox.Width = Me.Width - MonitorTextBox.Left - 29

            RecordingTextbox.Height = Me.Height - RecordingTextbox.Top - 70
            RecordingTextbox.Width = Me.Width - RecordingTextbox.Left - 29

            PlaybackTextBox.Height = Me.Height - PlaybackTextBox.Top - 70
            PlaybackTextBox.Width = Me.Width - PlaybackTextBox.Left - 29

            Call AlleRelCommon.SetFocusMain(True)
        End If
    End Sub

    Private Sub MessageRecordingCombo1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageRecordingCombo1.SelectedIndexChanged
        If Not IsFormLoaded Then Exit Sub
        If MessageRecordingCombo1.SelectedIndex < 0 Then Exit Sub
        ' Item 0 and item 1 both map to recorder device 0, and later items shift down by one. For
        ' example, index 0 gives 0, index 1 gives 0 and index 3 gives 2.
        MicRecorder1DeviceNumber = Max(MessageRecordingCombo1.SelectedIndex - 1, 0)

        'now set the volume controls for this device
        'gui controls for message recording(mixer?) device '

        If MessageRecordingCombo1.SelectedIndex = 0 Then
            If MessageRecordingCombo1.Items.Count > 1 Then SetMixerDevices(MessageRecordingCombo1.Items(1).ToString, False, 1)
        Else
            SetMixerDevices(MessageRecordingCombo1.SelectedItem.ToString, False, 1)
        End If

        SaveCYRETECSetting("Message Recording1 String", MessageRecordingCombo1.SelectedItem.ToString)
        Call SetFocusMain(True)
    End Sub

    Private Sub MessageRecordingCombo2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageRecordingCombo2.SelectedIndexChanged
        If Not IsFormLoaded Then Exit Sub
        If MessageRecordingCombo2.SelectedIndex < 0 Then Exit Sub
        ' Same index mapping as recorder 1: Max(index - 1, 0).
        MicRecorder2DeviceNumber = Max(MessageRecordingCombo2.SelectedIndex - 1, 0)

        'gui controls for message recording(mixer?) device 2'
        If MessageRecordingCombo2.SelectedIndex = 0 Then
            If MessageRecordingCombo2.Items.Count > 1 Then SetMixerDevices(MessageRecordingCombo2.Items(1).ToString, False, 2)
        Else
            SetMixerDevices(MessageRecordingCombo2.SelectedItem.ToString, False, 2)
        End If

        SaveCYRETECSetting("Message Recording2 String", Me.MessageRecordingCombo2.SelectedItem.ToString)
        Call SetFocusMain(True)
    End Sub

    Private Sub RecordSamplesPerSecond_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecordSamplesPerSecond.SelectedIndexChanged
        If Not IsFormLoaded Then Exit Sub
        If RecordSamplesPerSecond.SelectedIndex < 0 Then Exit Sub
        ' The list item text is parsed as a number, so an item such as "48000" sets that sample
        ' rate.
        NaudioSampleRate = CLng(RecordSamplesPerSecond.SelectedItem.ToString)

        SaveCYRETECSetting("Sample Rate1 String", Me.RecordSamplesPerSecond.SelectedItem.ToString)
        Call SetFocusMain(True)
    End Sub

    Private Sub RecordingChanComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RecordingChanComboBox.SelectedIndexChanged
        If Not IsFormLoaded Then Exit Sub
        If RecordingChanComboBox.SelectedIndex < 0 Then Exit Sub
        ' One channel count is applied to both recorders, but only the first setting name is
        ' saved.
        NumRecordingChan1 = CInt(RecordingChanComboBox.SelectedItem.ToString)
        NumRecordingChan2 = CInt(RecordingChanComboBox.SelectedItem.ToString)

        SaveCYRETECSetting("NumRecording Channels1", NumRecordingChan1.ToString)
        Call SetFocusMain(True)
    End Sub

    Private Sub SoundcardType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoundcardType.SelectedIndexChanged
        If Not IsFormLoaded Then Exit Sub
        If Me.SoundcardType.SelectedIndex < 0 Then Exit Sub
        ' The selected index itself becomes the mode number. Later code compares it with 1, 2 and
        ' 3: below 2 the channels are linked, above 1 the right meters run, and 3 keeps a separate
        ' mic level per radio.
        SO2RNaudioOption = SoundcardType.SelectedIndex
        SaveCYRETECSetting("Audio Type Option", Me.SoundcardType.SelectedItem.ToString)

        ' Sends ChrW(27) to the monitor message handler, as the audit button also does before it
        ' starts its work.
        stn_AudioMonitorMessageArrived(ChrW(27), Color.Black)

        Radio2DisplayItemsEnable()
        SetPlaybackLabels()

        ' In the two lowest modes right follows left, so right's scalers and slider are copied
        ' from left before the wave player device is picked again.
        If SO2RNaudioOption < 2 Then
            RightVolumeScaler = LeftVolumeScaler
            CurrentRightVolumeScaler = CurrentLeftVolumeScaler
            RightVolumeControl.Value = LeftVolumeControl.Value
        End If
        Call Station.ActiveWindow.SetWavePlayerDeviceNr()

        SetFocusMain(True)
    End Sub

    Private Sub LeftVolumeControl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftVolumeControl.MouseEnter
        Me.ToolTip1.SetToolTip(Me.LeftVolumeControl, LeftVolumeControl.Value & "%")
    End Sub

    Private Sub RightVolumeControl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightVolumeControl.MouseEnter
        Me.ToolTip1.SetToolTip(Me.RightVolumeControl, RightVolumeControl.Value & "%")
    End Sub

    Private Sub RecordVolumeControl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecordVolumeControl.MouseEnter
        Me.ToolTip1.SetToolTip(Me.RecordVolumeControl, RecordVolumeControl.Value & "%")
    End Sub

    Private Sub LeftVolumeControl_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftVolumeControl.ValueChanged
        ' The slider percentage becomes a 0 to 1 scaler; for example, 75 gives 0.75.
        LeftVolumeScaler = CSng(LeftVolumeControl.Value / 100)
        Me.ToolTip1.SetToolTip(Me.LeftVolumeControl, LeftVolumeControl.Value & "%")
        SaveCYRETECSetting("Left Output Volume", uNum(LeftVolumeScaler))
        ' In the linked modes the right slider is moved to match, and its scaler is saved too, so
        ' both channels stay equal.
        If SO2RNaudioOption < 2 Then
            RightVolumeControl.Value = LeftVolumeControl.Value
            RightVolumeScaler = CSng(RightVolumeControl.Value / 100)
            SaveCYRETECSetting("Right Output Volume", uNum(RightVolumeScaler))

        End If
        ' SetVolume is called after both scalers are updated, so it sees the final values for both
        ' channels.
        SetVolume()
        Call SetFocusMain(True)
    End Sub

    Private Sub RightVolumeControl_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightVolumeControl.ValueChanged
        ' Mirror of the left handler: right drives left in the linked modes.
        RightVolumeScaler = CSng(RightVolumeControl.Value / 100)
        Me.ToolTip1.SetToolTip(Me.RightVolumeControl, RightVolumeControl.Value & "%")
        SaveCYRETECSetting("Right Output Volume", uNum(RightVolumeScaler))
        If SO2RNaudioOption < 2 Then
            LeftVolumeControl.Value = RightVolumeControl.Value
            LeftVolumeScaler = CSng(LeftVolumeControl.Value / 100)
            SaveCYRETECSetting("Left Output Volume", uNum(LeftVolumeScaler))

        End If
        SetVolume()
        Call SetFocusMain(True)
    End Sub

    Private Sub RecordVolumeControl_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecordVolumeControl.ValueChanged
        Me.ToolTip1.SetToolTip(Me.RecordVolumeControl, RecordVolumeControl.Value & "%")
        ' Only mode 3 keeps a mic level per radio. There the focused radio decides whether mic 1
        ' or mic 2 is changed; every other mode always writes mic 1.
        If SO2RNaudioOption <> 3 Then
            MicVolumeScaler1 = CSng(RecordVolumeControl.Value / 100)
            SaveCYRETECSetting("Recording Mic1 Level", uNum(MicVolumeScaler1))
        Else
            If Station.FocusRadio.RadioNr = 1 Then
                MicVolumeScaler1 = CSng(RecordVolumeControl.Value / 100)
                SaveCYRETECSetting("Recording Mic1 Level", uNum(MicVolumeScaler1))
            Else
                MicVolumeScaler2 = CSng(RecordVolumeControl.Value / 100)
                SaveCYRETECSetting("Recording Mic2 Level", uNum(MicVolumeScaler2))
            End If
        End If

        Call SetFocusMain(True)
    End Sub

    ''' <summary>
    ''' Clicking the tab area also refreshes the announce button state before focus returns to the
    ''' main window.
    ''' </summary>
    Private Sub SetFocusClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AudioTabControl.Click
        Call SetAnnounceButton()
        Call SetFocusMain(True)
    End Sub

    Private Sub SetDefaultsOutputs()
        Dim i As Short
        Dim j As Short

        ' j is the combo index, which starts after the "Default" entry. The device number passed
        ' alongside it is i - 1, the position in the device list.
        j = 0

        Radio1OutputDevice.Items.Clear()
        Radio2OutputDevice.Items.Clear()

        ' "Default" goes at index 0 with device number -1, and both saved TX choices are reset to
        ' it. Calling this therefore discards any earlier selection.
        Call ComboBoxAddChange(0, Radio1OutputDevice, "Default", -1)
        Call ComboBoxAddChange(0, Radio2OutputDevice, "Default", -1)

        SaveCYRETECSetting("TX Sound Card 1 String", "Default")
        SaveCYRETECSetting("TX Sound Card 2 String", "Default")


        Dim devices() As String = Split(GetOutputDevices("WaveOut"), ",")


        ' Entries are added until the first blank one. For example, "A,B," gives A at index 1
        ' (device 0) and B at index 2 (device 1), then stops at the trailing empty string.
        For i = 1 To UBound(devices) + 1
            If devices(i - 1).Trim.Length = 0 Then Exit For
            j += 1
            Call ComboBoxAddChange(j, Radio1OutputDevice, devices(i - 1), i - 1)
        Next

        j = 0

        ' The same list is built again for radio 2, with j restarted so its indices also begin at
        ' 1.
        For i = 1 To UBound(devices) + 1
            If devices(i - 1).Trim.Length = 0 Then Exit For
            j += 1
            Call ComboBoxAddChange(j, Radio2OutputDevice, devices(i - 1), i - 1)
        Next
        Radio1OutputDevice.SelectedIndex = 0
        Radio2OutputDevice.SelectedIndex = 0

        Audio_Resize(Me, New System.EventArgs)
    End Sub

    Private Sub MonitorTestButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MonitorTestButton.Click

        ' The device number is refreshed first, so the test file plays on whatever output is now
        ' selected.
        Call Station.ActiveWindow.SetWavePlayerDeviceNr()

        BeginWavePlayback(FilePathMgr.FolderPathApplicationWav & "\" & FilePathMgr.Assist_wav.FileName, "", 1)
        Call SetFocusMain(True)
    End Sub

    Private Sub AuditWavFiles_Click(sender As Object, e As EventArgs) Handles AuditWavFiles.Click
        ' The button stays disabled while the audit runs, so it cannot be started a second time
        ' until the call returns.
        AuditWavFiles.Enabled = False
        stn_AudioMonitorMessageArrived(ChrW(27), Color.Black)
        AuditWavDirectories()
        AuditWavFiles.Enabled = True
        Call SetFocusMain(True)
    End Sub

    ''' <summary>
    ''' Meter values are fractions shown as percentages. For example, OutputLeftMeter 0.42 shows 42
    ''' on the level bar, and with a current scaler of 0.5 the leveler shows 21. Right meters update
    ''' only in modes above 1.
    ''' </summary>
    Private Sub PlayBackTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VuMeterTimer.Tick
        If IsNAudioPlaying Then
            LeftLevelBar.Value = CInt(OutputLeftMeter * 100)
            If Not NeverChangeAudioLevels Then LeftOutputLeveler.Value = CInt(OutputLeftMeter * CurrentLeftVolumeScaler * 100)
            If SO2RNaudioOption > 1 Then
                RightLevelBar.Value = CInt(OutputRightMeter * 100)
                If Not NeverChangeAudioLevels Then RightOutputLeveler.Value = CInt(OutputRightMeter * CurrentRightVolumeScaler * 100)
            End If
        Else
            LeftLevelBar.Value = 0
            RightLevelBar.Value = 0
            LeftOutputLeveler.Value = 0
            RightOutputLeveler.Value = 0
            ' Idle output zeroes all four meters. The timer is asked to stop only if recording is
            ' idle too, because the record handler below shares this tick.
            If Not IsNaudioRecording Then stn_AudioPlayBackTimerStartStopArrived(False)
        End If
    End Sub

    Private Sub RecordTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VuMeterTimer.Tick
        If IsNaudioRecording Then
            ' In mode 3 the slider is also set from the focused radio's stored mic scaler, so
            ' switching radios while recording shows that radio's level.
            If SO2RNaudioOption = 3 Then
                If Station.FocusRadio.RadioNr = 1 Then
                    RecordLevelBar.Value = CInt(Mic1Meter * 100)
                    RecordVolumeControl.Value = CInt(MicVolumeScaler1 * 100)
                Else
                    RecordLevelBar.Value = CInt(Mic2Meter * 100)
                    RecordVolumeControl.Value = CInt(MicVolumeScaler2 * 100)
                End If
            Else
                RecordLevelBar.Value = CInt(Mic1Meter * 100)
            End If

        Else
            RecordLevelBar.Value = 0
            ' Mirrors the playback handler: the shared timer stops only when neither recording nor
            ' playback is active.
            If Not IsNAudioPlaying Then stn_AudioPlayBackTimerStartStopArrived(False)

        End If
    End Sub

    Private Sub CWFreq_TextChanged(sender As Object, e As EventArgs)
        ' Val reads the leading number, so text such as "700x" sets 700 and non-numeric text sets
        ' 0.
        AlleRelCommon.CWSound.Frequency = CSng(Val(CWFreqTextBox.Text))
    End Sub

    Private Sub EchoCWCB_CheckedChanged(sender As Object, e As EventArgs) Handles EchoCWCB.CheckedChanged
        AlleRelCommon.CWSound.IsEchoCW = EchoCWCB.Checked
        ' Saved as the Boolean's text, "True" or "False".
        SaveCYRETECSetting("Echo CW", EchoCWCB.Checked.ToString)
    End Sub

    Private Sub CWFreqTextBox_LostFocus(sender As Object, e As EventArgs) Handles CWFreqTextBox.LostFocus
        ' Clamps the typed frequency to 100–2000. "50" and non-numeric text both become "100", and
        ' "2500" becomes "2000". The saved value is Val of the text, so trailing characters are
        ' dropped.
        If Val(CWFreqTextBox.Text) < 100 Then CWFreqTextBox.Text = "100"
        If Val(CWFreqTextBox.Text) > 2000 Then CWFreqTextBox.Text = "2000"
        SaveCYRETECSetting("CW Sound Freq", CStr(Val(CWFreqTextBox.Text)))
    End Sub

    Private Sub EditPhonetics_Click(sender As Object, e As EventArgs) Handles EditPhonetics.Click
        Dim query As String = "Select abbreviation from lookup where type='ALTPHONET'"
        Try
            Using conn = AdminDb.ExecuteQuery(query)
            End Using

            ' Opens the lookup editor for the PHONETICS type and then reloads the phonetics, so
            ' edits take effect at once. Any exception goes to HandleError instead of escaping the
            ' click.
            EditALookUpTable("Edit Standard Phonetics", "PHONETICS", "A-Z,0-9,/", "Phonetic", "", False)

            Call LoadPhonetics()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub EditAltPhonetics_Click(sender As Object, e As EventArgs) Handles EditAltPhonetics.Click
        Dim query As String = "Select abbreviation from lookup where type='ALTPHONET'"
        Try
            Using conn = AdminDb.ExecuteQuery(query)
            End Using

            ' Same pattern for the ALTPHONET type, followed by reloading the alternate phonetics.
            EditALookUpTable("Edit Alternate Phonetics", "ALTPHONET", "A-Z,0-9,/", "Alt Phonetic", "", False)

            Call LoadAltPhonetics()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub EditLetters_Click(sender As Object, e As EventArgs) Handles EditLetters.Click
        Dim query As String = "Select abbreviation from lookup where type='ALTLETTER'"
        Try
            Using conn = AdminDb.ExecuteQuery(query)
            End Using

            ' Same pattern for ALTLETTER. Its key set leaves out the "/" that the two phonetic
            ' editors allow.
            EditALookUpTable("Edit Letter Pronunciations", "ALTLETTER", "A-Z,0-9", "Letter Pronunciation", "", False)

            Call LoadAltLetters()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
End Class
End Namespace
