' Loads the program's persisted settings into shared module-level variables, and resolves the
' NAudio sound devices along the way. Audio comes first. The stored SO2R audio mode is mapped to
' an index, and that index then decides how the second output device, the second mic input and the
' right-channel volume are chosen. Each device setting is matched against the device lists that
' NAudioPlayer enumerates, and where the "Default" fallback path is taken the chosen device name
' is written back. The rest reads DVK and radio-port numbers, timing values with floors and
' clamps, and many True/False flags, and it runs one-time migrations of older settings keys.
' Everything sits inside one Try, so the first exception skips every setting after the failing
' line.
Imports System.Data.SQLite
Imports System.Diagnostics.Eventing.Reader
Imports System.IO.Ports
Imports System.Runtime.Caching
Imports System.Security.AccessControl
Imports System.Threading
Imports NAudio.Wave
Imports VB = Microsoft.VisualBasic
Imports System.Net.Sockets
Imports System.Collections.Concurrent


Namespace AlleRel.Net
Partial Module AlleRelCommon
    Public Sub ReadSettings()

        Dim Temp As String
        Dim AudioDevices() As String
        Dim iLen As Short
        Dim audioDevice As String
        Dim outputDevice1 As String
        Dim outputDevice2 As String
        Dim inputDevice1 As String
        Dim ahkFileSetting As String = ""


        ' A single handler wraps the whole routine. A bad value, such as non-numeric text reaching
        ' CDbl or CShort, sends control to HandleError, and every variable assigned after that
        ' point keeps whatever value it held before this call.
        Try

            MaxSpotAge = Val(PacketTimeout)

            Temp = GetCYRETECSetting("IsRandomizeSpots", "True")
            ' This is the flag pattern used throughout: the stored text is upper-cased and
            ' compared with "TRUE". Any other text, including an empty value or "yes", gives
            ' False, so a value like "true" still counts as True.
            IsRandomizeSpots = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("SO2R Sound Control", "False")
            IsSO2RSoundControl = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("DontWorkNonMults", "False")
            IsDontWorkNonMults = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsQsoPartySpecialCalls", "False")
            IsQsoPartySpecialCalls = UCase(Temp) = "TRUE"


            audioDevice = ""
            outputDevice1 = ""
            outputDevice2 = ""
            inputDevice1 = ""

            DupeCWString = GetDupeString()
            QSOErrorCWString = GetQSOErrorString()
            MultCWString = GetMultString()
            MultiMultCWString = GetMultiMultString()
            IsSplitCWString = GetIsSplitString()

            ' These four flags, and a few later ones, take the returned text directly through VB's
            ' implicit String-to-Boolean conversion. Text that is not a boolean literal throws and
            ' ends the routine through the outer Catch.
            IsPlayDupeEnabled = GetCYRETECSetting("Play Dupe Sound", "False")
            IsPlayQSOErrorEnabled = GetCYRETECSetting("Play QSOError Sound", "False")
            IsPlayMultEnabled = GetCYRETECSetting("Play Mult Sound", "False")
            IsPlayMultiMultEnabled = GetCYRETECSetting("Play MultiMult Sound", "False")

            CWSound.IsEchoCW = GetCYRETECSetting("Echo CW", "False").ToUpper = "TRUE"
            ' Val parses the leading digits and gives 0 for non-numeric text, so "600Hz" becomes
            ' 600 and "abc" becomes 0.
            CWSound.Frequency = Val(GetCYRETECSetting("CW Sound Freq", "550"))
            '
            ' Sound card options via NAudio
            '
            audioDevice = "SO1V / SO2V,Soundcard Mono,Soundcard L/R,SO2R: Two"
            ' This fixed list defines the SO2RNaudioOption indices 0 to 3, which later code
            ' compares against numerically (< 2, < 3, = 3). Changing the order or count of these
            ' entries changes the meaning of every later test.
            AudioDevices = Split(audioDevice, ",")

            ' The value is trimmed before matching because the legacy-label cases below compare
            ' whole strings.
            audioDevice = GetCYRETECSetting("Audio Type Option", "SO1V / SO2V").Trim()

            ' Settings saved with the older numbered labels ("1 - ", "2 - ", "3 - ") are renamed
            ' to text that the substring search below can match. Any other value passes through
            ' unchanged.
            Select Case True
                Case audioDevice = "1 - SO1V / SO2V: Single Soundcard"
                    audioDevice = "SO1V / SO2V: Single Soundcard"
                Case audioDevice = "2 - SO2R: Single Soundcard"
                    audioDevice = "SO2R: Single Soundcard L/R"
                Case audioDevice = "3 - SO2R: Two Soundcards"
                    audioDevice = "SO2R: Two Soundcards Mono"
            End Select
            ' The index starts at 0 so that a stored value matching no entry falls back to the
            ' first mode.
            SO2RNaudioOption = 0

            For iLen = 0 To UBound(AudioDevices)
                ' This is a case-insensitive substring test, and the first entry found wins. For
                ' example, "SO2R: Single Soundcard L/R" matches only "Soundcard L/R", giving 2.
                ' "SO2R: Two Soundcards Mono" does not contain "Soundcard Mono", because of the
                ' extra "s", so it reaches "SO2R: Two" and gives 3.
                If InStr(audioDevice, AudioDevices(iLen).ToString.Trim, CompareMethod.Text) > 0 Then
                    SO2RNaudioOption = iLen
                    Exit For
                End If
            Next iLen

            ' The flag is forced to False on every load and then saved, so the persisted value
            ' always ends up False regardless of what was stored.
            NeverChangeAudioLevels = False

            SaveCYRETECSetting("NeverChangeLevels", NeverChangeAudioLevels)

            ' The comma-separated output device list is split into the array shared by the
            ' announcement, TX1 and TX2 lookups that follow. An index found in it is the position
            ' of the device in that list.
            audioDevice = NAudioPlayer.GetOutputDevices("WaveOut")

            AudioDevices = Split(audioDevice, ",")

            audioDevice = GetCYRETECSetting("Announcement Sound Card String", "Default")
            AnnounceAudioCard = 0

            For iLen = 0 To UBound(AudioDevices)
                ' An entry is chosen either by an exact match on its trimmed name, or, when the
                ' setting is "Default" in any letter case, by taking entry 0. outputDevice1
                ' receives the untrimmed entry text, so it stays empty if nothing matched.
                If (AudioDevices(iLen).ToString.Trim = audioDevice) Or
                        (UCase(audioDevice) = "DEFAULT" AndAlso iLen = 0) Then
                    AnnounceAudioCard = iLen
                    outputDevice1 = AudioDevices(iLen).ToString()
                    Exit For
                End If
            Next iLen

            ' The else branch runs only when the chosen entry's text is exactly "Default". It then
            ' uses the trimmed first entry and saves that name, so later loads find a concrete
            ' device name. Otherwise whatever text outputDevice1 holds, even an empty one, is
            ' passed to the mixer.
            If outputDevice1 <> "Default" Then
                NAudioPlayer.SetAnnounceMixerDevice(outputDevice1)
            Else
                If UBound(AudioDevices) >= 0 Then
                    NAudioPlayer.SetAnnounceMixerDevice(AudioDevices(0).ToString.Trim)
                    SaveCYRETECSetting("Announcement Sound Card String", AudioDevices(0).ToString.Trim)
                End If
            End If

            ' The TX1 lookup repeats the announcement lookup against the same output list. Its
            ' match leaves the device name in outputDevice2, which the TX2 step below also relies
            ' on.
            audioDevice = Trim(GetCYRETECSetting("TX Sound Card 1 String", "Default"))


            TXNaudioCard1 = 0

            For iLen = 0 To UBound(AudioDevices)
                If (AudioDevices(iLen).ToString.Trim = audioDevice) Or
                        (UCase(audioDevice) = "DEFAULT" AndAlso iLen = 0) Then
                    TXNaudioCard1 = iLen
                    outputDevice2 = AudioDevices(iLen).ToString()
                    Exit For
                End If
            Next iLen

            ' The second argument selects mixer output 1. Output 2 is configured further down.
            If outputDevice2 <> "Default" Then
                NAudioPlayer.SetOutputMixerDevice(outputDevice2, 1)

            Else
                If UBound(AudioDevices) >= 0 Then
                    NAudioPlayer.SetOutputMixerDevice(AudioDevices(0).ToString.Trim, 1)
                    SaveCYRETECSetting("TX Sound Card 1 String", AudioDevices(0).ToString.Trim)
                End If
            End If

            ' get sound card 2
            If SO2RNaudioOption < 3 Then
                ' Modes 0 to 2 use one sound card for both radios. TX2 copies TX1's index, and
                ' outputDevice2 keeps TX1's name, so the call on the else path below routes output
                ' 2 to the same device.
                TXNaudioCard2 = TXNaudioCard1
            Else
                audioDevice = Trim(GetCYRETECSetting("TX Sound Card 2 String", "Default"))


                TXNaudioCard2 = 0

                For iLen = 0 To UBound(AudioDevices)
                    ' Unlike the other lookups, the "Default" test here is an exact,
                    ' case-sensitive comparison.
                    If (AudioDevices(iLen).ToString.Trim = audioDevice) Or
                            (audioDevice = "Default" AndAlso iLen = 0) Then
                        TXNaudioCard2 = iLen
                        outputDevice2 = AudioDevices(iLen).ToString()
                        Exit For
                    End If
                Next iLen

            End If

            ' Output 2 gets the first enumerated device, saved back, only in two-card mode when
            ' the resolved name is "Default". In every other case it gets outputDevice2, which in
            ' modes 0 to 2 is TX1's device.
            If SO2RNaudioOption > 2 AndAlso outputDevice2 = "Default" Then
                If UBound(AudioDevices) >= 0 Then
                    NAudioPlayer.SetOutputMixerDevice(AudioDevices(0).ToString.Trim, 2)
                    SaveCYRETECSetting("TX Sound Card 2 String", AudioDevices(0).ToString.Trim)
                End If
            Else
                NAudioPlayer.SetOutputMixerDevice(outputDevice2, 2)
            End If

            ' get audio input (mic) device
            audioDevice = NAudioPlayer.GetInputDevices("WaveOut")

            ' The input list is split separately from the output list, so the mic device numbers
            ' below index into the enumerated input devices rather than the outputs.
            AudioDevices = Split(audioDevice, ",")

            audioDevice = GetCYRETECSetting("Message Recording1 String", "Default")

            ' The number resets to 0 first, so with no match mic recorder 1 uses the first input
            ' device. The "Default" rule is the same as for the outputs.
            NAudioPlayer.MicRecorder1DeviceNumber = 0
            For iLen = 0 To UBound(AudioDevices)
                If (AudioDevices(iLen).ToString.Trim = audioDevice) Or
                        (UCase(audioDevice) = "DEFAULT" AndAlso iLen = 0) Then
                    NAudioPlayer.MicRecorder1DeviceNumber = iLen
                    inputDevice1 = AudioDevices(iLen).ToString()
                    Exit For
                End If
            Next iLen
            ' Input 1 is always configured, whatever the SO2R mode. The third argument is 0 for
            ' both inputs.
            If inputDevice1 <> "Default" Then
                NAudioPlayer.SetInputMixerDevice(inputDevice1, 1, 0)
            Else
                If UBound(AudioDevices) >= 0 Then
                    NAudioPlayer.SetInputMixerDevice(AudioDevices(0).ToString.Trim, 1, 0)
                    SaveCYRETECSetting("Message Recording1 String", AudioDevices(0).ToString.Trim)
                End If
            End If

            ' Get input 2
            audioDevice = NAudioPlayer.GetInputDevices("WaveOut")

            AudioDevices = Split(audioDevice, ",")

            audioDevice = GetCYRETECSetting("Message Recording2 String", "Default")

            NAudioPlayer.MicRecorder2DeviceNumber = 0
            For iLen = 0 To UBound(AudioDevices)
                If (AudioDevices(iLen).ToString.Trim = audioDevice) Or
                        (UCase(audioDevice) = "DEFAULT" AndAlso iLen = 0) Then
                    NAudioPlayer.MicRecorder2DeviceNumber = iLen
                    ' inputDevice1 is reused for the second recorder's chosen name, which
                    ' overwrites recorder 1's name. Recorder 1 has already been configured above,
                    ' so nothing reads the old value after this.
                    inputDevice1 = AudioDevices(iLen).ToString()
                    Exit For
                End If
            Next iLen
            ' The second mic input is set up only in the two-card mode (index 3). In other modes,
            ' MicRecorder2DeviceNumber is still assigned above, but no mixer input 2 is
            ' configured.
            If SO2RNaudioOption = 3 Then
                If inputDevice1 <> "Default" Then
                    NAudioPlayer.SetInputMixerDevice(inputDevice1, 2, 0)
                Else
                    If UBound(AudioDevices) >= 0 Then
                        NAudioPlayer.SetInputMixerDevice(AudioDevices(0).ToString.Trim, 2, 0)
                        SaveCYRETECSetting("Message Recording2 String", AudioDevices(0).ToString.Trim)
                    End If
                End If
            End If

            audioDevice = "6000,8000,12000"

            ' Only these three rates are accepted. A stored value must equal one of them exactly
            ' as text, so "11025" or " 8000" leaves the 8000 default in place.
            AudioDevices = Split(audioDevice, ",")

            audioDevice = GetCYRETECSetting("Sample Rate1 String", "8000")

            NaudioSampleRate = 8000

            For iLen = 0 To UBound(AudioDevices)
                If AudioDevices(iLen).ToString.Trim = audioDevice Then
                    ' The matched string is implicitly converted to the numeric rate.
                    NaudioSampleRate = audioDevice  'convert variable
                    Exit For
                End If
            Next

            NAudioPlayer.LeftVolumeScaler = Val(GetCYRETECSetting("Left Output Volume", "0.5"))
            ' In modes 0 and 1 the right channel mirrors the left volume, and any stored right
            ' volume is ignored. From mode 2 upward, meaning separate L/R or two cards, it is read
            ' on its own.
            If SO2RNaudioOption < 2 Then
                NAudioPlayer.RightVolumeScaler = NAudioPlayer.LeftVolumeScaler
            Else
                NAudioPlayer.RightVolumeScaler = Val(GetCYRETECSetting("Right Output Volume", "0.5"))
            End If

            NAudioPlayer.MicVolumeScaler1 = Val(GetCYRETECSetting("Recording Mic1 Level", "0.5"))
            NAudioPlayer.MicVolumeScaler2 = Val(GetCYRETECSetting("Recording Mic2 Level", "0.5"))
            NAudioPlayer.IsRadio1MicMute = GetCYRETECSetting("Radio1 MuteMic", "False")
            NAudioPlayer.IsRadio2MicMute = GetCYRETECSetting("Radio2 MuteMic", "False")
            NAudioPlayer.IsConcatenateWavFiles = GetCYRETECSetting("Concatenate WaveFiles", "False")

            ' Both recording channel counts are fixed at 1 on every load rather than read from
            ' settings.
            NAudioPlayer.NumRecordingChan1 = 1
            NAudioPlayer.NumRecordingChan2 = 1


            DVKSoundCard = GetCYRETECSetting("DVK Sound Card", 0)
            DVKInputLine = GetCYRETECSetting("DVK InputLine", 0)

            ' sanity check.  This will be for old settings files.
            If GetPrivateProfileString("Other", "TX Sound Card", "", INIFileName).Length = 0 Then
                ' This branch runs when the "Other" section of the INI file has no "TX Sound Card"
                ' key, which is the case for older settings files. The TX, message and QSO cards
                ' are seeded from the DVK card, and the QSO line from the DVK input line, so the
                ' reads below return the old values instead of 0.
                SaveCYRETECSetting("TX Sound Card", DVKSoundCard)
                SaveCYRETECSetting("Message Sound Card", DVKSoundCard)
                SaveCYRETECSetting("QSO Sound Card", DVKSoundCard)
                SaveCYRETECSetting("DVK QSOLine", DVKInputLine)
            End If
            TXSoundCard = GetCYRETECSetting("TX Sound Card", 0)
            MessageRecordingSoundCard = GetCYRETECSetting("Message Sound Card", 0)
            QSORecordingSoundCard = GetCYRETECSetting("QSO Sound Card", 0)
            SO2RSoundCard = GetCYRETECSetting("SO2R Sound Card", 0)
            DVKQSOLine = GetCYRETECSetting("DVK QSOLine", 0)
            DVKMuteLine = GetCYRETECSetting("DVK MuteLine", 0)
            DVKRecordingBits = GetCYRETECSetting("DVK RecordingBits", 1)
            ' The sample-rate index is capped at 3 by Min. No lower bound is applied.
            DVKSampleRate = Min(GetCYRETECSetting("DVK SampleRate", 0), 3)
            DVKRecordLength = GetCYRETECSetting("DVK RecordLength", MaxSizeAbbreviationLen)

            ' TX sound card 2

            ' sanity check.  This will be for old settings files.
            If GetPrivateProfileString("Other", "TX Sound Card 2", "", INIFileName).Length = 0 Then
                SaveCYRETECSetting("TX Sound Card 2", TXSoundCard)
                SaveCYRETECSetting("DVK MuteLine 2", DVKMuteLine)
            End If
            TXSoundCard2 = GetCYRETECSetting("TX Sound Card 2", 0)
            DVKMuteLine2 = GetCYRETECSetting("DVK MuteLine 2", 0)

            SO2RLeftRadioPort = GetCYRETECSetting("SO2R LeftRadioPort", 0)
            SO2RRightRadioPort = GetCYRETECSetting("SO2R RightRadioPort", 0)
            SO2RRadioPort = GetCYRETECSetting("SO2R RadioPort", 0)
            SO2ROption = GetCYRETECSetting("SO2R Option", 1)
            Temp = GetCYRETECSetting("IsSO2RFollowSpot Option", "False")
            IsSO2RFollowSpot = UCase(Temp) = "TRUE"
            SingleTxLockout = GetCYRETECSetting("SO2R SingleTxLockout", 0)

            LogType = GetCYRETECSetting("Contest Type", "DX")
            ' The stored number is divided by 1000, so the default "300" becomes 0.3. A stored 0
            ' would disable the tolerance, so it is replaced with the same 0.3.
            SSBTuningTolerance = CDbl(GetCYRETECSetting("SSB Tuning Tolerance", "300")) / 1000
            If SSBTuningTolerance = 0 Then
                SSBTuningTolerance = 0.3
            End If
            CWTuningTolerance = CDbl(GetCYRETECSetting("CW Tuning Tolerance", "300")) / 1000
            If CWTuningTolerance = 0 Then
                CWTuningTolerance = 0.3
            End If
            RTTYTuningTolerance = CDbl(GetCYRETECSetting("RTTY Tuning Tolerance", "300")) / 1000
            If RTTYTuningTolerance = 0 Then
                RTTYTuningTolerance = 0.3
            End If
            ' Each stored value goes through CvtToLocalNumberString before CDbl, because CDbl
            ' parses using the current culture's decimal separator. The defaults are built with
            ' Format, which also uses that culture.
            CWUpDownIncrement = CDbl(CvtToLocalNumberString(GetCYRETECSetting("CW Up Down Increment", Format(0.02, "0.00"))))
            SSBUpDownIncrement = CDbl(CvtToLocalNumberString(GetCYRETECSetting("SSB Up Down Increment", Format(0.1, "0.00"))))
            PgUpPgDnIncrement = CDbl(CvtToLocalNumberString(GetCYRETECSetting("PageUp PageDn Increment", "10")))
            ' A negative or fractional value is normalised: Val("-2.7") gives -2.7, Math.Abs gives
            ' 2.7, and Int gives 2.
            CwSpeedKeyIncr = CInt(Int(Math.Abs(Val(GetCYRETECSetting("CW PgUpDn Keybd Incr", "2")))))
            CwSpeedKeyIncr2 = CInt(Int(Math.Abs(Val(GetCYRETECSetting("CW PgUpDn Keybd Incr2", "4")))))


            '
            RepeatTime = CInt(GetCYRETECSetting("Repeat Time", CStr(EntryRepeatTimerVal)))
            ' CShort throws on values above 32767, and that aborts the rest of the load through
            ' the outer Catch.
            RepeatTimeCW = CShort(GetCYRETECSetting("Repeat Time CW", CStr(EntryRepeatTimerVal)))
            RepeatTimeSSB = CShort(GetCYRETECSetting("Repeat Time SSB", CStr(EntryRepeatTimerVal)))
            RepeatTimeDigi = CShort(GetCYRETECSetting("Repeat Time Digi", CStr(EntryRepeatTimerVal)))
            MaxCQ = CShort(GetCYRETECSetting("MaxRepeatCQ", "0"))
            SO2RMinimumSwitchTime = GetCYRETECSetting("SO2RMinSwitchTime", 0)
            SO2RMinimumRadioSwapTransmitLeadTime = GetCYRETECSetting("SO2RMinimumRadioSwapTransmitLeadTime", 0)

            ' A zero or negative repeat interval from a bad setting becomes 5000 rather than being
            ' kept.
            If RepeatTime <= 0 Then RepeatTime = 5000
            If RepeatTimeCW <= 0 Then RepeatTimeCW = 5000
            If RepeatTimeSSB <= 0 Then RepeatTimeSSB = 5000
            If RepeatTimeDigi <= 0 Then RepeatTimeDigi = 5000

            DuelingCQTime = GetCYRETECSetting("Dueling CQ Time", "0")
            ' Two floors apply in sequence. For example, with a stored 50 and a switch time of
            ' 250, the first line raises 50 to 100, and the Max then raises it to 250.
            If DuelingCQTime < 100 Then DuelingCQTime = 100 'make sure we don't go too low to get any work done.
            DuelingCQTime = Max(DuelingCQTime, SO2RMinimumSwitchTime)

            DefaultNrSpots = GetCYRETECSetting("Default NR Spots", MaxSizeAbbreviationLen)
            CWWeight = CInt(GetCYRETECSetting("CW Weight", "50"))
            Temp = GetCYRETECSetting("Send Corrected Call", "True")
            IsSendCorrectedCall = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Send Partial Calls", "True")
            IsSendPartialCalls = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Show Question Mark", "True")
            IsShowQuestionMark = UCase(Temp) = "TRUE"

            AutoSendChars = GetCYRETECSetting("AutoSend Threshold", "0")

            Temp = GetCYRETECSetting("Dual Rx", "False")
            IsDualRx = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsRun2", "False")
            IsRun2 = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Dont Auto SP", "False")
            IsDontAutoSP = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Dont Run CQ", "False")
            IsDontRunCQ = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Dueling CQs", "False")
            IsDuelingCQs = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Resume CQ on Run Radio", "False")
            IsResumeCQOnRunRadio = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("MorseRunner Mode", "False")
            IsMorseRunnerMode = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("PaintFakeCaret Mode", "True")
            IsPaintFakeCaretMode = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Overwrite SN Mode", "True")
            IsOverwriteSN = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Per Operator FKey Messages", "False")
            IsPerOperatorFKeyMessages = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSilentClose", "False")
            IsSilentClose = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("ReverseCWModeRadio1", "False")
            IsReverseCw(1) = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("ReverseCWModeRadio2", "False")
            IsReverseCw(2) = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("EWFreqTuningIndicator", "False")
            EWFreqTuningIndicator = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("DXSpider", "False")
            IsDXSpider = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("AllowUserDataCollection", "True")
            IsAllowUserDataCollection = UCase(Temp) = "TRUE"

            IsKeepTransactionLog = True

            Temp = GetCYRETECSetting("Leading Zero Filled", "False")
            IsLeadingZeroFilled = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Stop Sending CQ", "True")
            IsStopSendingCQ = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Fill Exchange", "True")
            IsFillExchange = UCase(Temp) = "TRUE"

            IsTwoRadioDualReceive = False

            ScoreReportServer = GetCYRETECSetting("Running Score Server", "")
            ScoreReportUserName = GetCYRETECSetting("Score Reporting Username", "")
            ScoreReportPassword = GetCYRETECSetting("Score Reporting Password", "")

            ' The password is processed only when it is non-blank. Numeric text is kept as stored,
            ' and anything else goes through DecryptString. The inner Try means a decryption
            ' failure only clears this value and warns the user, so the remaining settings are
            ' still read.
            If ScoreReportPassword.Trim <> "" Then
                Try

                    If Not IsNumeric(ScoreReportPassword) Then
                        ScoreReportPassword = DecryptString(ScoreReportPassword)
                    End If
                Catch ex As Exception
                    MsgBox("Invalid RTC PIN.  Setting to empty string", MsgBoxStyle.Exclamation, "RTC PIN Error")
                    ScoreReportPassword = ""
                End Try

            End If

            ' Val of the empty default gives 0, so a missing interval becomes 0.
            ScoreReportInterval = CInt(Val(GetCYRETECSetting("Score Reporting Interval", "")))

            ' The running-score location is computed here from the server and username just read,
            ' so it must come after both.
            RunningScoreLocation = SetRunningScoreURL(ScoreReportServer, ScoreReportUserName)

            Temp = GetCYRETECSetting("IsScoreSumTotalsOnly", "False")
            IsScoreSumTotalsOnly = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Work Dupes", "True")
            IsWorkDupes = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("StartStopAHK", "False")
            IsStartStopAHK = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Check for updates", "True")
            IsCheckForUpdates = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("DisableSO1VStereoKey", "True")
            IsDisableStereoKey = UCase(Temp) = "TRUE"

            '
            ' Winkey settings
            '

            Temp = GetCYRETECSetting("Contest Word Spacing", "True")
            ' For this block and the other flags read the same way, a missing setting takes the
            ' default given in the call.
            IsContestWordSpacing = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Cut Numbers", "False")
            IsCutNumbers = UCase(Temp) = "TRUE"

            CutNumbersStyle = GetCYRETECSetting("Cut Number Style", 0)

            KeyingMode = GetCYRETECSetting("Winkey Keying Mode", 1)

            Temp = GetCYRETECSetting("Winkey Two Lead Pot", "FALSE")
            IsWinkeyTwoLeadPot = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Winkey Autospace", "FALSE")
            IsWinkeyAutospace = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Winkey SideTone", "TRUE")
            IsWinkeySidetone = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Winkey Use2ndOutput", "FALSE")
            IsWinkeyUse2ndOutput = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Winkey PaddleOnlySideTone", "TRUE")
            IsWinkeyPaddleOnlySidetone = UCase(Temp) = "TRUE"

            WinkeyPin5Func = CInt(GetCYRETECSetting("Winkey Pin 5 Function", "0"))

            WinkeyToneFreq = CInt(GetCYRETECSetting("Winkey Tone Frequency", "7"))

            Temp = GetCYRETECSetting("ReversePaddles", "False")
            IsReversePaddles = UCase(Temp) = "TRUE"

            WinkeyLeadTime = CInt(GetCYRETECSetting("Winkey LeadTime", "0"))
            WinkeyTailTime = CInt(GetCYRETECSetting("Winkey TailTime", "0"))
            WinkeyCharExtension = CInt(GetCYRETECSetting("Winkey CharExtension", "0"))
            WinkeyKeyCompensation = CInt(GetCYRETECSetting("Winkey KeyingCompensation", "0"))
            WinkeyHangTime = CInt(GetCYRETECSetting("Winkey HangTime", "0"))

            Temp = GetCYRETECSetting("Winkey IgnorePot", "False")
            IgnoreWinkeyPot = UCase(Temp) = "TRUE"
            Temp = GetCYRETECSetting("Winkey UsePot", "False")
            UseWinkeyPot = UCase(Temp) = "TRUE"
            Temp = GetCYRETECSetting("Winkey IndependentPot", "False")
            UseIndependentPot = UCase(Temp) = "TRUE"

            ' If none of the three pot modes is set, the Winkey pot is enabled, so at least one is
            ' always True. Nothing here prevents more than one from being True.
            If IgnoreWinkeyPot = False AndAlso UseWinkeyPot = False AndAlso UseIndependentPot = False Then UseWinkeyPot = True

            Temp = GetCYRETECSetting("CQ Repeat", "False")
            IsCQRepeat = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("SO2R", "True")
            IsSO2R = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsNeverShow2ndWindow", "True")
            IsNeverShow2ndWindow = UCase(Temp) = "TRUE"
            ' SO2R overrides the stored value, so in SO2R mode the second window is never
            ' suppressed.
            If IsSO2R Then IsNeverShow2ndWindow = False

            Temp = GetCYRETECSetting("IsNPlus1", "True")
            IsNPlus1 = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSCPShowLog", "True")
            IsSCPShowLog = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSCPShowMaster", "True")
            IsSCPShowMaster = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSCPShowTelnet", "True")
            IsSCPShowTelnet = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSCPShowExch", "True")
            IsSCPShowExch = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSCPShowCallHistory", "True")
            IsSCPShowCallHistory = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSCPShowReverseLookup", "True")
            IsSCPShowReverseLookup = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSCPSortingFavorEndCharDifferences", "False")
            IsSCPSortingFavorEndCharDifferences = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsSCPAllowYankOfDupes", "False")
            IsSCPAllowYankOfDupes = UCase(Temp) = "TRUE"

            YankConfigString = GetCYRETECSetting("YankConfigString", "LMT")

            SCPReverseLookupThreshold = GetCYRETECSetting("SCPReverseLookupThreshold", "2")

            Temp = GetCYRETECSetting("IsSCPReverseLookupWithLeadingWildcard", "False")
            IsSCPReverseLookupWithLeadingWildcard = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsMuteMic", "False")
            IsMuteMic = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("ClearPopulatedExch", "False")
            IsClearPopulatedExch = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("TwoWindow", "False")
            IsTwoWindow = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("IsShowFontSizers", "True")
            IsShowFontSizers = UCase(Temp) = "TRUE"

            ToolTipStyle = GetCYRETECSetting("ToolTipStyle", "Balloon")
            EntryTextBoxColorStyle = GetCYRETECSetting("EntryTextBoxColorStyle", "Alternating Color")

            Temp = GetCYRETECSetting("IsSnapWindows", "False")
            IsSnapWindows = UCase(Temp) = "TRUE"


            Temp = GetCYRETECSetting("Call History Lookup", "False")
            IsCallHistoryLookup = UCase(Temp) = "TRUE"


            Temp = GetCYRETECSetting("Show NonWorkable Spots", "True")
            IsShowNonWorkableSpots = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Spot All S&P QSOs", "False")
            IsSpotAllNonRunQSOs = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Spot all calls locally", "True")
            IsSpotAllCallsLocally = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Record QSOs", "False")
            IsRecordQSOs = UCase(Temp) = "TRUE"

            ' The trailing comments on these defaults describe what the numeric values select.
            MultBandDisplay(1) = GetCYRETECSetting("Show Bands Option 1", 2732) 'All bands
            MultBandDisplay(2) = GetCYRETECSetting("Show Bands Option 2", 2732) 'All bands

            ShowModeOption(1) = GetCYRETECSetting("Show Mode Option 1", 32) 'All modes
            ShowModeOption(2) = GetCYRETECSetting("Show Mode Option 2", 32) 'All modes

            Temp = GetCYRETECSetting("Log Qs at All Stations", "True")
            IsLogQsAtAllStations = UCase(Temp) = "TRUE"

            Transceiver1Timeout = Val(GetCYRETECSetting("Transceiver 1 Timeout", LOCALE_SDECIMAL))
            Transceiver2Timeout = Val(GetCYRETECSetting("Transceiver 2 Timeout", LOCALE_SDECIMAL))

            LettersFilePath = GetCYRETECSetting("Letters File Path", "{WAVDIR}\")

            ' A stored path containing that folder marker, matched case-insensitively, is
            ' rewritten to a placeholder form and saved back. A path with "OPERATOR" becomes
            ' "{OPERATOR}\", one with "WAVDIR" becomes "{WAVDIR}\", and anything else becomes "\".
            ' Paths without the marker are left as they are.
            If InStr(LettersFilePath, "\CYRETEC Logger+\", CompareMethod.Text) > 0 Then
                If InStr(LettersFilePath, "OPERATOR", CompareMethod.Text) > 0 Then
                    LettersFilePath = "{OPERATOR}\"
                ElseIf InStr(LettersFilePath, "WAVDIR", CompareMethod.Text) > 0 Then
                    LettersFilePath = "{WAVDIR}\"
                Else
                    LettersFilePath = "\"
                End If
                SaveCYRETECSetting("Letters File Path", LettersFilePath)
            End If
            SO2VSwitchover = GetCYRETECSetting("SO2V Switchover", "350")

            Temp = GetCYRETECSetting("Focus Other", "False")
            IsFocusOther = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Focus Other Always Swap", "False")
            IsFocusOtherAlwaysSwap = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Two Keyboards", "False")
            IsTwoKeyboardsConfiged = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Display My Rotors", "False")
            IsDisplayMyRotors = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("Display All Rotors", "False")
            IsDisplayNetworkRotors = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("CTRLFX Toggle", "False")
            IsCTRLFx_Toggle = UCase(Temp) = "TRUE"

            Temp = GetCYRETECSetting("StereoMode Toggle", "True")
            IsStereoToggleMode = UCase(Temp) = "TRUE"

            ' This runs after both toggles have been read, so without SO2R the Ctrl+Fx toggle is
            ' off whatever was stored.
            If IsSO2R = False Then
                IsCTRLFx_Toggle = False
            End If
            Temp = GetCYRETECSetting("IsGivePreferenceToPacketSpotMode", "False")
            IsGivePreferenceToPacketSpotMode = UCase(Temp) = "TRUE"

            IsSo2vDualRxRepeatingCqEndsWithEwText = GetCYRETECSetting("SO2VDualRxCqEndsOnTextEntry", "True")

            Temp = GetCYRETECSetting("Telnet Allow", "False")
            IsTelnetDirectAllowed = UCase(Temp)

            Temp = GetCYRETECSetting("Telnet No Send", "False")
            IsDontSendTelnet = UCase(Temp)

            Temp = GetCYRETECSetting("Packet Telnet Auto Logon", True)
            IsTelnetAutoLogon = UCase(Temp) = "TRUE"

            ahkFileSetting = GetCYRETECSetting("AHKFile", "Not Set")
            ' "Not Set" acts as the marker for no file configured, and it is turned into an empty
            ' name.
            If ahkFileSetting = "Not Set" Then
                AHK_File_Name = ""
            Else
                AHK_File_Name = Trim(ahkFileSetting)
            End If

            'Transition to New Setting screen
            Temp = GetCYRETECSetting("AHKSettingSetOnce", "False")
            ' This migration runs only until "AHKSettingSetOnce" has been saved as "True". On that
            ' first pass, the start/stop flag read earlier is overwritten with whether an AHK file
            ' name exists, and the result is persisted. Later loads skip this block and keep the
            ' user's own setting.
            If UCase(Temp) = "FALSE" Then
                IsStartStopAHK = AHK_File_Name <> ""
                SaveCYRETECSetting("StartStopAHK", IsStartStopAHK)
                SaveCYRETECSetting("AHKSettingSetOnce", "True")
            End If

            PiperModelName = GetCYRETECSetting("Piper Model", "None")

        Catch ex As Exception
            ' The error goes to HandleError, and the routine returns without reading the settings
            ' that come after the failing line.
            HandleError(ex, "", "", "")
        End Try

    End Sub


End Module

End Namespace
