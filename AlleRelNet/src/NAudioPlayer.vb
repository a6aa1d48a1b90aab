Imports NAudio.Wave
Imports NAudio.Wave.SampleProviders

Namespace AlleRel.Net
''' <summary>
''' The program's audio (NAudioPlayer): voice messages played from wav files to the sound card of
''' the transmitting radio, left, right or centre and at the set levels; messages recorded from
''' the radio's microphone input; and announcements (CW sound) on the announcement card. Where
''' NAudio's Windows devices cannot be opened, the stand-in devices of stubs/AudioOut take their
''' place.
''' </summary>
Public NotInheritable Class NAudioPlayer

    Private Sub New()
    End Sub

    Public Shared Property SsbCallSignSent As String = ""
    Public Shared Property IsConcatenateWavFiles As Boolean
    Public Shared Property IsRadio1MicMute As Boolean
    Public Shared Property IsRadio2MicMute As Boolean
    Public Shared Property IsAudioFormOpen As Boolean
    Public Shared Property LeftVolumeScaler As Single = 0.5!
    Public Shared Property RightVolumeScaler As Single = 0.5!
    Public Shared Property MicVolumeScaler1 As Single = 0.5!
    Public Shared Property MicVolumeScaler2 As Single = 0.5!
    Public Shared Property MicRecorder1DeviceNumber As Integer
    Public Shared Property MicRecorder2DeviceNumber As Integer
    Public Shared Property NumRecordingChan1 As Integer = 1
    Public Shared Property NumRecordingChan2 As Integer = 1
    Public Shared Property WaveOutputDeviceNumber As Integer
    ''' <summary>The levels in effect on the sound playing; SetVolume takes them from the set levels.</summary>
    Public Shared Property CurrentLeftVolumeScaler As Single = 0.5!
    Public Shared Property CurrentRightVolumeScaler As Single = 0.5!
    ''' <summary>Peak level (0 to 1) of the left and right channel of the sound playing, before the levels.</summary>
    Public Shared Property OutputLeftMeter As Single
    Public Shared Property OutputRightMeter As Single
    ''' <summary>Peak level (0 to 1) recorded from radio 1's and radio 2's microphone, after the recording level.</summary>
    Public Shared Property Mic1Meter As Single
    Public Shared Property Mic2Meter As Single

    Private Shared ReadOnly outputDeviceForRadio(2) As Integer
    Private Shared announceDevice As Integer
    Private Shared pan As Single
    Private Shared player As IWavePlayer
    Private Shared announcer As IWavePlayer
    Private Shared recorder As IWaveIn
    Private Shared recordingFile As WaveFileWriter
    Private Shared recordingScaler As Single = 1.0!
    Private Shared ReadOnly audioLock As New Object

#Region "Devices"
    Private Shared Function OutputDeviceCount() As Integer
        Return DeviceCount(Function() WaveOut.DeviceCount)
    End Function

    Private Shared Function InputDeviceCount() As Integer
        Return DeviceCount(Function() WaveIn.DeviceCount)
    End Function

    ''' <summary>The count the sound library gives, 0 where the system has none.</summary>
    Private Shared Function DeviceCount(ByVal count As Func(Of Integer)) As Integer
        Try
            Return count()
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Return 0
        End Try
    End Function

    ''' <summary>The output devices, comma-separated ("Default" when there is no sound card).</summary>
    Public Shared Function GetOutputDevices(ByVal kind As String) As String
        Return DeviceNames(OutputDeviceCount(), Function(i) WaveOut.GetCapabilities(i).ProductName)
    End Function

    Public Shared Function GetInputDevices(ByVal kind As String) As String
        Return DeviceNames(InputDeviceCount(), Function(i) WaveIn.GetCapabilities(i).ProductName)
    End Function

    Private Shared Function DeviceNames(ByVal count As Integer, ByVal productName As Func(Of Integer, String)) As String
        Dim names As New List(Of String)
        For i As Integer = 0 To count - 1
            names.Add(productName(i).Replace(",", " "))
        Next
        If names.Count = 0 Then names.Add("Default")
        Return String.Join(",", names)
    End Function

    Private Shared Function IndexOfDevice(ByVal devices As String, ByVal name As String) As Integer
        Dim list() As String = devices.Split(","c)
        For i As Integer = 0 To list.Length - 1
            If list(i).Trim = Trim(name) Then Return i
        Next
        Return 0
    End Function

    Public Shared Sub SetAnnounceMixerDevice(ByVal deviceName As String)
        announceDevice = IndexOfDevice(GetOutputDevices("WaveOut"), deviceName)
    End Sub

    Public Shared Sub SetOutputMixerDevice(ByVal deviceName As String, ByVal radioNr As Integer)
        If radioNr >= 1 AndAlso radioNr <= 2 Then outputDeviceForRadio(radioNr) = IndexOfDevice(GetOutputDevices("WaveOut"), deviceName)
    End Sub

    Public Shared Sub SetInputMixerDevice(ByVal deviceName As String, ByVal radioNr As Integer, ByVal unused As Integer)
        Dim index As Integer = IndexOfDevice(GetInputDevices("WaveOut"), deviceName)
        If radioNr = 2 Then MicRecorder2DeviceNumber = index Else MicRecorder1DeviceNumber = index
    End Sub

    ''' <summary>The sound cards and what is set for each radio; -1 lists every card.</summary>
    Public Shared Function GetDeviceInformation(ByVal deviceNumber As Integer) As String
        Dim sb As New Text.StringBuilder
        Dim outputs() As String = GetOutputDevices("WaveOut").Split(","c)
        Dim inputs() As String = GetInputDevices("WaveOut").Split(","c)
        For i As Integer = 0 To outputs.Length - 1
            If deviceNumber = -1 OrElse deviceNumber = i Then sb.AppendLine("Output " & i & ": " & outputs(i))
        Next
        For i As Integer = 0 To inputs.Length - 1
            If deviceNumber = -1 OrElse deviceNumber = i Then sb.AppendLine("Input " & i & ": " & inputs(i))
        Next
        sb.AppendLine(String.Format("Radio 1 out {0}, mic {1}; radio 2 out {2}, mic {3}; announcements {4}",
                                    outputDeviceForRadio(1), MicRecorder1DeviceNumber, outputDeviceForRadio(2), MicRecorder2DeviceNumber, announceDevice))
        If OutputDeviceCount() = 0 Then sb.AppendLine("No sound card: the stand-in devices are used.")
        Return sb.ToString()
    End Function

    Private Shared Function NewPlayer(ByVal deviceNumber As Integer) As IWavePlayer
        If OutputDeviceCount() > 0 Then Return New WaveOutEvent With {.DeviceNumber = Math.Min(deviceNumber, OutputDeviceCount() - 1)}
        Return New AudioOut.StandInWaveOut()
    End Function

    Private Shared Function NewRecorder(ByVal deviceNumber As Integer, ByVal channels As Integer) As IWaveIn
        Dim format As New WaveFormat(44100, 16, Math.Max(1, channels))
        If InputDeviceCount() > 0 Then Return New WaveInEvent With {.DeviceNumber = Math.Min(deviceNumber, InputDeviceCount() - 1), .WaveFormat = format}
        Return New AudioOut.StandInWaveIn With {.WaveFormat = format}
    End Function
#End Region

#Region "Playing"
    Public Shared ReadOnly Property IsNAudioPlaying As Boolean
        Get
            SyncLock audioLock
                Return player IsNot Nothing AndAlso player.PlaybackState = PlaybackState.Playing
            End SyncLock
        End Get
    End Property

    Public Shared Sub PlayLeft()
        pan = -1
    End Sub

    Public Shared Sub PlayRight()
        pan = 1
    End Sub

    Public Shared Sub PlayCenter()
        pan = 0
    End Sub

    ''' <summary>The set levels take effect on the sound playing at once.</summary>
    Public Shared Sub SetVolume()
        CurrentLeftVolumeScaler = LeftVolumeScaler
        CurrentRightVolumeScaler = RightVolumeScaler
    End Sub

    ''' <summary>
    ''' Plays the wav files of a message (a comma-separated list: all of them one after the other
    ''' when IsConcatenateWavFiles, else the first) on WaveOutputDeviceNumber.
    ''' </summary>
    Public Shared Sub BeginWavePlayback(ByVal files As String, ByVal label As String, ByVal radioNr As Integer)
        WavePlayerStop()
        Dim paths As New List(Of String)
        For Each f As String In files.Split(","c)
            If Len(Trim(f)) > 0 AndAlso IO.File.Exists(Trim(f)) Then paths.Add(Trim(f))
        Next
        If paths.Count = 0 Then Return
        If Not IsConcatenateWavFiles Then paths.RemoveRange(1, paths.Count - 1)
        SetVolume()
        Try
            Dim readers As New List(Of WaveFileReader)
            Dim sources As New List(Of ISampleProvider)
            For Each p As String In paths
                Dim reader As New WaveFileReader(p)
                readers.Add(reader)
                sources.Add(ToStereo(reader.ToSampleProvider()))
            Next
            Dim sound As ISampleProvider = If(sources.Count = 1, sources(0), New ConcatenatingSampleProvider(sources))
            Dim p1 As IWavePlayer = NewPlayer(WaveOutputDeviceNumber)
            p1.Init(New SampleToWaveProvider16(New ChannelLevels(sound)))
            AddHandler p1.PlaybackStopped, Sub(sender, e)
                                               For Each r As WaveFileReader In readers
                                                   r.Dispose()
                                               Next
                                               If Station IsNot Nothing Then Station.RaiseAudioPlayBackTimerStartStop(False)
                                           End Sub
            SyncLock audioLock
                player = p1
            End SyncLock
            If Station IsNot Nothing Then
                Station.RaiseAudioPlayerMessageArrived(label, Drawing.Color.Green)
                Station.RaiseAudioPlayBackTimerStartStop(True)
            End If
            p1.Play()
        Catch ex As Exception
            HandleError(ex, "", "BeginWavePlayback " & files, "")
        End Try
    End Sub

    Private Shared Function ToStereo(ByVal source As ISampleProvider) As ISampleProvider
        If source.WaveFormat.Channels = 1 Then Return New PanningSampleProvider(source) With {.Pan = pan}
        Return source
    End Function

    Public Shared Sub WavePlayerStop()
        Dim p As IWavePlayer
        SyncLock audioLock
            p = player
            player = Nothing
        End SyncLock
        If p IsNot Nothing Then
            p.Stop()
            p.Dispose()
        End If
        OutputLeftMeter = 0
        OutputRightMeter = 0
    End Sub

    ''' <summary>Plays an announcement (e.g. CW sound) on the announcement card.</summary>
    Friend Shared Sub PlayAnnouncement(ByVal sound As ISampleProvider)
        Dim a As IWavePlayer = NewPlayer(announceDevice)
        a.Init(New SampleToWaveProvider16(sound))
        SyncLock audioLock
            If announcer IsNot Nothing Then announcer.Stop()
            announcer = a
        End SyncLock
        a.Play()
    End Sub

    Friend Shared Sub StopAnnouncement()
        SyncLock audioLock
            If announcer IsNot Nothing Then announcer.Stop()
            announcer = Nothing
        End SyncLock
    End Sub

    ''' <summary>Scales the left and right channel of a stereo sound by the set levels (0.5 = unchanged).</summary>
    Private Class ChannelLevels
        Implements ISampleProvider

        Private ReadOnly source As ISampleProvider

        Public Sub New(ByVal aSource As ISampleProvider)
            source = aSource
        End Sub

        Public ReadOnly Property WaveFormat As WaveFormat Implements ISampleProvider.WaveFormat
            Get
                Return source.WaveFormat
            End Get
        End Property

        Public Function Read(ByVal buffer() As Single, ByVal offset As Integer, ByVal count As Integer) As Integer Implements ISampleProvider.Read
            Dim n As Integer = source.Read(buffer, offset, count)
            Dim channels As Integer = source.WaveFormat.Channels
            Dim peak(1) As Single
            For i As Integer = 0 To n - 1
                Dim right As Boolean = channels = 2 AndAlso i Mod 2 = 1
                Dim level As Single = If(right, CurrentRightVolumeScaler, CurrentLeftVolumeScaler) * 2
                peak(If(right, 1, 0)) = Math.Max(peak(If(right, 1, 0)), Math.Abs(buffer(offset + i)))
                buffer(offset + i) = Math.Max(-1.0!, Math.Min(1.0!, buffer(offset + i) * level))
            Next
            OutputLeftMeter = Math.Min(1.0!, peak(0))
            OutputRightMeter = Math.Min(1.0!, If(channels = 2, peak(1), peak(0)))
            Return n
        End Function
    End Class
#End Region

#Region "Recording"
    ''' <summary>Records the active radio's microphone into a wav file until Stop_RecordingWaveMessage.</summary>
    Public Shared ReadOnly Property IsNaudioRecording As Boolean
        Get
            SyncLock audioLock
                Return recorder IsNot Nothing
            End SyncLock
        End Get
    End Property

    Public Shared Sub RecordWaveMessage(ByVal fileName As String)
        Stop_RecordingWaveMessage()
        Dim radioNr As Integer = If(Station IsNot Nothing AndAlso Station.ActiveRadio IsNot Nothing, CInt(Station.ActiveRadio.RadioNr), 1)
        Dim r As IWaveIn = NewRecorder(If(radioNr = 2, MicRecorder2DeviceNumber, MicRecorder1DeviceNumber),
                                       If(radioNr = 2, NumRecordingChan2, NumRecordingChan1))
        recordingScaler = If(radioNr = 2, MicVolumeScaler2, MicVolumeScaler1) * 2
        Dim writer As New WaveFileWriter(fileName, r.WaveFormat)
        AddHandler r.DataAvailable, Sub(sender, e)
                                        Dim samples(e.BytesRecorded - 1) As Byte
                                        Dim peak As Integer = 0
                                        For i As Integer = 0 To e.BytesRecorded - 2 Step 2
                                            Dim v As Integer = CInt(BitConverter.ToInt16(e.Buffer, i) * recordingScaler)
                                            v = Math.Max(Short.MinValue, Math.Min(Short.MaxValue, v))
                                            peak = Math.Max(peak, Math.Abs(v))
                                            BitConverter.GetBytes(CShort(v)).CopyTo(samples, i)
                                        Next
                                        If radioNr = 2 Then Mic2Meter = peak / 32768.0! Else Mic1Meter = peak / 32768.0!
                                        SyncLock audioLock
                                            If recordingFile IsNot Nothing Then recordingFile.Write(samples, 0, samples.Length)
                                        End SyncLock
                                    End Sub
        SyncLock audioLock
            recorder = r
            recordingFile = writer
        End SyncLock
        If Station IsNot Nothing Then Station.RaiseAudioRecorderMessageArrived("Recording " & IO.Path.GetFileName(fileName), Drawing.Color.Red)
        r.StartRecording()
    End Sub

    Public Shared Sub Stop_RecordingWaveMessage()
        Dim r As IWaveIn
        Dim w As WaveFileWriter
        SyncLock audioLock
            r = recorder
            recorder = Nothing
        End SyncLock
        If r IsNot Nothing Then
            r.StopRecording()
            r.Dispose()
        End If
        SyncLock audioLock
            w = recordingFile
            recordingFile = Nothing
        End SyncLock
        If w IsNot Nothing Then w.Dispose()
        Mic1Meter = 0
        Mic2Meter = 0
    End Sub
#End Region

    ''' <summary>At shutdown: stops playing, recording and announcements.</summary>
    Public Shared Sub ShutDownRestoreInitialVolume()
        WavePlayerStop()
        Stop_RecordingWaveMessage()
        StopAnnouncement()
    End Sub

End Class
End Namespace
