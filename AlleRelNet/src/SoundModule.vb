' Configures one shared wave control for message playback and recording, based on sound card,
' sample rate, bit depth and line settings held elsewhere. SetWaveParms applies the full setup and
' clears the cached radio. SetRecordingParms reapplies only the recording format. SetWavePlay
' routes playback to the card for the chosen radio, and skips the work when that radio is already
' routed. WaveControl must be assigned before any of these methods are called.
Imports AxDorveLor

Namespace AlleRel.Net
Module SoundModule
    Public WaveControl As AxDorveLor.AxN1MMV12Wave

    Enum SoundSwitch
        soundcenter
        soundleft
        SoundRight
        SoundMute
    End Enum

    ''' <summary>
    ''' Radio whose playback routing was last applied; 0 means none, so the next SetWavePlay call
    ''' routes again.
    ''' </summary>
    Private LastSoundRadio As Int16
    Public Sub SetWaveParms()

        WaveControl.PlayAuto = False
        With WaveControl
            ' Card settings are 1-based and the control's indexes are 0-based, so card 1 becomes
            ' index 0.
            .PlayDeviceIndex = TXSoundCard - 1
            ' The playback device was just overwritten, so the cache is cleared to make
            ' SetWavePlay apply the routing again.
            LastSoundRadio = 0

            ' A setting of 1 gives 16 bits and 2 gives 24 bits; 0 or any other value gives 8 bits.
            Select Case DVKRecordingBits
                Case 1
                    .RecordBitsPerSample = 16
                Case 2
                    .RecordBitsPerSample = 24
                Case Else
                    .RecordBitsPerSample = 8
            End Select
            .PlayMuteDeviceSourceIndex = DVKMuteLine
            ' Settings 0 to 3 each pick a rate; any other value falls back to 22050, the same as
            ' 3.
            Select Case DVKSampleRate
                Case 0
                    .RecordSamplesPerSecond = 8000
                Case 1
                    .RecordSamplesPerSecond = 11025
                Case 2
                    .RecordSamplesPerSecond = 16000
                Case 3
                    .RecordSamplesPerSecond = 22050
                Case Else
                    .RecordSamplesPerSecond = 22050
            End Select
            .RecordMaxLengthSeconds = DVKRecordLength
            .RecordChannels = 1
        End With

    End Sub

    ''' <summary>
    ''' Unlike SetWaveParms, this caps recordings at a fixed 60 seconds and leaves the playback
    ''' device and cached radio unchanged.
    ''' </summary>
    Public Sub SetRecordingParms()
        With WaveControl
            Select Case DVKSampleRate
                Case 0
                    .RecordSamplesPerSecond = 8000
                Case 1
                    .RecordSamplesPerSecond = 11025
                Case 2
                    .RecordSamplesPerSecond = 16000
                Case 3
                    .RecordSamplesPerSecond = 22050
                Case Else
                    .RecordSamplesPerSecond = 22050
            End Select
            Select Case DVKRecordingBits
                Case 1
                    .RecordBitsPerSample = 16
                Case 2
                    .RecordBitsPerSample = 24
                Case Else
                    .RecordBitsPerSample = 8
            End Select

            .RecordChannels = 1
            .RecordMaxLengthSeconds = 60
        End With
    End Sub

    Public Sub SetWavePlay(ByRef RadioNr As Int16)
        Try
            If UseLoggerPlusAudio Then
                Exit Sub
            End If
            ' Playback routing is cached per radio, so repeated calls for the same radio leave the
            ' control alone until another radio is selected or the wave parameters are reapplied.
            If LastSoundRadio = RadioNr Then Exit Sub
            ' With this SO2R setting, every radio plays through the first TX card with output mode
            ' 0.
            If SO2ROption = 1 Then
                If IsNotObject(WaveControl) Then Exit Sub
                WaveControl.PlayDeviceIndex = TXSoundCard - 1
                WaveControl.SetSoundOut(TXSoundCard - 1, 0)
                LastSoundRadio = RadioNr
                Exit Sub
            End If

            ' Radio 2 uses the second card and the right radio; any other number uses the first
            ' card and the left radio.
            If RadioNr = 2 Then
                WaveControl.PlayDeviceIndex = TXSoundCard2 - 1
                If Station.rightRadio.IsRadioCodec Then
                    WaveControl.SetSoundOut(TXSoundCard2 - 1, 0)
                Else
                    WaveControl.SetSoundOut(TXSoundCard2 - 1, 2)
                End If
            Else
                WaveControl.PlayDeviceIndex = TXSoundCard - 1
                If Station.leftRadio.IsRadioCodec Then
                    WaveControl.SetSoundOut(TXSoundCard - 1, 0)
                Else
                    WaveControl.SetSoundOut(TXSoundCard - 1, 1)
                End If
            End If
            ' The cache is updated only after routing succeeds, so a call that fails is retried
            ' next time.
            LastSoundRadio = RadioNr

        Catch ex As Exception
            ' Any failure is shown as a configuration error and then swallowed.
            MsgBox("The audio device selection in the Configuration dialog is incorrect.", MsgBoxStyle.Critical, "Error Configuring Audio")
        End Try
    End Sub

    Public Sub SetMicRecordCard()
        WaveControl.RecordDeviceIndex = MessageRecordingSoundCard - 1
        WaveControl.RecordDeviceSourceIndex = DVKInputLine
    End Sub

    Function NumSoundCards() As Int16
        ' The device list is comma-separated, so "A,B,C" gives UBound 2, plus 1 = 3 cards.
        NumSoundCards = UBound(Split(WaveControl.GetDeviceList(), ",")) + 1
    End Function

End Module
End Namespace
