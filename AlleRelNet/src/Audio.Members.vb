Imports System.IO

Namespace AlleRel.Net
''' <summary>
''' The audio window's start, the members its pieces call (announcement buttons, playback labels,
''' the monitor text, the wave-file audit) and the audio engine's settings it shows by their
''' short names (kept in NAudioPlayer).
''' </summary>
Partial Friend Class Audio

#Region "The audio engine's settings by the names the window uses"

    Private Property LeftVolumeScaler As Single
        Get
            Return NAudioPlayer.LeftVolumeScaler
        End Get
        Set(value As Single)
            NAudioPlayer.LeftVolumeScaler = value
        End Set
    End Property

    Private Property RightVolumeScaler As Single
        Get
            Return NAudioPlayer.RightVolumeScaler
        End Get
        Set(value As Single)
            NAudioPlayer.RightVolumeScaler = value
        End Set
    End Property

    Private Property MicVolumeScaler1 As Single
        Get
            Return NAudioPlayer.MicVolumeScaler1
        End Get
        Set(value As Single)
            NAudioPlayer.MicVolumeScaler1 = value
        End Set
    End Property

    Private Property MicVolumeScaler2 As Single
        Get
            Return NAudioPlayer.MicVolumeScaler2
        End Get
        Set(value As Single)
            NAudioPlayer.MicVolumeScaler2 = value
        End Set
    End Property

    Private Property MicRecorder1DeviceNumber As Integer
        Get
            Return NAudioPlayer.MicRecorder1DeviceNumber
        End Get
        Set(value As Integer)
            NAudioPlayer.MicRecorder1DeviceNumber = value
        End Set
    End Property

    Private Property MicRecorder2DeviceNumber As Integer
        Get
            Return NAudioPlayer.MicRecorder2DeviceNumber
        End Get
        Set(value As Integer)
            NAudioPlayer.MicRecorder2DeviceNumber = value
        End Set
    End Property

    Private Property NumRecordingChan1 As Integer
        Get
            Return NAudioPlayer.NumRecordingChan1
        End Get
        Set(value As Integer)
            NAudioPlayer.NumRecordingChan1 = value
        End Set
    End Property

    Private Property NumRecordingChan2 As Integer
        Get
            Return NAudioPlayer.NumRecordingChan2
        End Get
        Set(value As Integer)
            NAudioPlayer.NumRecordingChan2 = value
        End Set
    End Property

    Private ReadOnly Property IsNAudioPlaying As Boolean
        Get
            Return NAudioPlayer.IsNAudioPlaying
        End Get
    End Property

    Private ReadOnly Property IsNaudioRecording As Boolean
        Get
            Return NAudioPlayer.IsNaudioRecording
        End Get
    End Property

    Private Property CurrentLeftVolumeScaler As Single
        Get
            Return NAudioPlayer.CurrentLeftVolumeScaler
        End Get
        Set(value As Single)
            NAudioPlayer.CurrentLeftVolumeScaler = value
        End Set
    End Property

    Private Property CurrentRightVolumeScaler As Single
        Get
            Return NAudioPlayer.CurrentRightVolumeScaler
        End Get
        Set(value As Single)
            NAudioPlayer.CurrentRightVolumeScaler = value
        End Set
    End Property

    Private ReadOnly Property OutputLeftMeter As Single
        Get
            Return NAudioPlayer.OutputLeftMeter
        End Get
    End Property

    Private ReadOnly Property OutputRightMeter As Single
        Get
            Return NAudioPlayer.OutputRightMeter
        End Get
    End Property

    Private ReadOnly Property Mic1Meter As Single
        Get
            Return NAudioPlayer.Mic1Meter
        End Get
    End Property

    Private ReadOnly Property Mic2Meter As Single
        Get
            Return NAudioPlayer.Mic2Meter
        End Get
    End Property

    Private Shared Sub SetVolume()
        NAudioPlayer.SetVolume()
    End Sub

    Private Shared Function GetOutputDevices(ByVal kind As String) As String
        Return NAudioPlayer.GetOutputDevices(kind)
    End Function

    Private Shared Sub BeginWavePlayback(ByVal files As String, ByVal label As String, ByVal radioNr As Integer)
        NAudioPlayer.BeginWavePlayback(files, label, radioNr)
    End Sub

    ''' <summary>Sets the card a radio plays on; False when the card is not there.</summary>
    Private Shared Function SetOutputMixerDevice(ByVal deviceName As String, ByVal radioNr As Integer) As Boolean
        If Not NAudioPlayer.GetOutputDevices("WaveOut").Split(","c).Any(Function(d) d.Trim = Trim(deviceName)) AndAlso deviceName <> "Default" Then Return False
        NAudioPlayer.SetOutputMixerDevice(deviceName, radioNr)
        Return True
    End Function

    Private Shared Function SetInputMixerDevice(ByVal deviceName As String, ByVal radioNr As Integer, ByVal unused As Integer) As Boolean
        If Not NAudioPlayer.GetInputDevices("WaveIn").Split(","c).Any(Function(d) d.Trim = Trim(deviceName)) AndAlso deviceName <> "Default" Then Return False
        NAudioPlayer.SetInputMixerDevice(deviceName, radioNr, unused)
        Return True
    End Function

#End Region

#Region "Start"

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Audio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            AppStyler = AppStyles
            NAudioPlayer.IsAudioFormOpen = True
            RestoreFormPosition(Me)
            Dim outputs As String() = GetOutputDevices("WaveOut").Split(","c)
            For Each combo As ComboBox In {Radio1OutputDevice, Radio2OutputDevice, AnnouncementsOutputDevice}
                combo.Items.Clear()
                combo.Items.Add("Default")
                combo.Items.AddRange(outputs)
            Next
            SelectItem(Radio1OutputDevice, GetCYRETECSetting("TX Sound Card 1 String", "Default"))
            SelectItem(Radio2OutputDevice, GetCYRETECSetting("TX Sound Card 2 String", "Default"))
            SelectItem(AnnouncementsOutputDevice, GetCYRETECSetting("Announcement Sound Card String", "Default"))
            If SO2RNaudioOption >= 0 AndAlso SO2RNaudioOption < SoundcardType.Items.Count Then SoundcardType.SelectedIndex = SO2RNaudioOption
            Radio1MicMute.Checked = NAudioPlayer.IsRadio1MicMute
            Radio2MicMute.Checked = NAudioPlayer.IsRadio2MicMute
            ConcatenateWavFiles.Checked = NAudioPlayer.IsConcatenateWavFiles
            SetAnnounceButton()
            SetPlaybackLabels()
            Radio2DisplayItemsEnable()
            IsFormLoaded = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Shared Sub SelectItem(ByVal combo As ComboBox, ByVal value As String)
        Dim i As Integer = combo.FindStringExact(value)
        combo.SelectedIndex = If(i >= 0, i, If(combo.Items.Count > 0, 0, -1))
    End Sub

    Private Sub Audio_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        NAudioPlayer.IsAudioFormOpen = False
        SaveFormPosition(Me)
    End Sub

#End Region

#Region "Members the pieces call"

    ''' <summary>Each announcement's button reads Enabled or Disabled as its setting is.</summary>
    Private Sub SetAnnounceButton()
        PlayDupeEnabled.Text = If(AlleRelCommon.IsPlayDupeEnabled, "Enabled", "Disabled")
        PlayQSOErrorEnabled.Text = If(AlleRelCommon.IsPlayQSOErrorEnabled, "Enabled", "Disabled")
        PlayMultEnabled.Text = If(AlleRelCommon.IsPlayMultEnabled, "Enabled", "Disabled")
        PlayMultiMultEnabled.Text = If(AlleRelCommon.IsPlayMultiMultEnabled, "Enabled", "Disabled")
        PlayIsSplitEnabled.Text = If(AlleRelCommon.IsPlayIsSplitEnabled, "Enabled", "Disabled")
    End Sub

    ''' <summary>Says which card and channel each radio's messages play on for the sound card option.</summary>
    Private Sub SetPlaybackLabels()
        Dim card1 As String = If(Radio1OutputDevice.SelectedItem, "Default").ToString
        Dim card2 As String = If(Radio2OutputDevice.SelectedItem, "Default").ToString
        Select Case SO2RNaudioOption
            Case 2
                PlayBackRadio1Label.Text = "Radio 1: " & card1 & " (left)"
                PlayBackRadio2Label.Text = "Radio 2: " & card1 & " (right)"
            Case 3
                PlayBackRadio1Label.Text = "Radio 1: " & card1
                PlayBackRadio2Label.Text = "Radio 2: " & card2
            Case Else
                PlayBackRadio1Label.Text = "Radio 1 and 2: " & card1
                PlayBackRadio2Label.Text = ""
        End Select
    End Sub

    ''' <summary>Radio 2's own card and codec choices apply only with two sound cards.</summary>
    Private Sub Radio2DisplayItemsEnable()
        Dim twoCards As Boolean = (SO2RNaudioOption = 3)
        Radio2OutputDevice.Enabled = twoCards
        RadioCodecCheck2.Enabled = twoCards
        MessageRecordingCombo2.Enabled = twoCards
        PlayBackRadio2Label.Enabled = twoCards OrElse SO2RNaudioOption = 2
    End Sub

    ''' <summary>Warns when a muted microphone would leave a radio codec recording silence.</summary>
    Private Sub RadioCodecMicMuteMessageRecordMonitor()
        If Station Is Nothing Then Exit Sub
        If NAudioPlayer.IsRadio1MicMute AndAlso Station.leftRadio IsNot Nothing AndAlso Station.leftRadio.IsRadioCodec Then
            stn_AudioMonitorMessageArrived("Radio 1 uses its codec and its microphone is muted: recorded messages will be silent.", Color.Red)
        End If
        If NAudioPlayer.IsRadio2MicMute AndAlso Station.rightRadio IsNot Nothing AndAlso Station.rightRadio.IsRadioCodec Then
            stn_AudioMonitorMessageArrived("Radio 2 uses its codec and its microphone is muted: recorded messages will be silent.", Color.Red)
        End If
        SetFocusMain(True)
    End Sub

    ''' <summary>Adds a line to the monitor text; ESC (27) clears it.</summary>
    Private Sub stn_AudioMonitorMessageArrived(ByVal S As String, ByVal Col As Color)
        If InvokeRequired Then
            BeginInvoke(Sub() stn_AudioMonitorMessageArrived(S, Col))
            Exit Sub
        End If
        If S = ChrW(27) Then
            MonitorTextBox.Clear()
        Else
            MonitorTextBox.AppendText(S & vbCrLf)
        End If
    End Sub

    ''' <summary>The level meters run while a message plays or records.</summary>
    Private Sub stn_AudioPlayBackTimerStartStopArrived(ByVal B As Boolean)
        VuMeterTimer.Enabled = B
    End Sub

    ''' <summary>
    ''' Lists the wave files the message files name that are missing from the wave folder.
    ''' </summary>
    Private Sub AuditWavDirectories()
        Try
            Dim missing As Integer = 0
            Dim wavFolder As String = FilePathMgr.FolderPathUserWav
            For Each macroFile As String In Directory.GetFiles(FilePathMgr.FolderPathUserFunctionKeyMacros, "*.mc", SearchOption.AllDirectories)
                For Each line As String In File.ReadAllLines(macroFile)
                    For Each token As String In line.Split({","c, " "c, "{"c, "}"c}, StringSplitOptions.RemoveEmptyEntries)
                        If Not token.EndsWith(".wav", StringComparison.OrdinalIgnoreCase) Then Continue For
                        Dim wav As String = If(Path.IsPathRooted(token), token, Path.Combine(wavFolder, token))
                        If Not File.Exists(wav) Then
                            missing += 1
                            stn_AudioMonitorMessageArrived(Path.GetFileName(macroFile) & ": " & token & " is missing", Color.Red)
                        End If
                    Next
                Next
            Next
            stn_AudioMonitorMessageArrived(If(missing = 0, "All wave files named in the message files are present.", missing & " wave file(s) missing."), Color.Black)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks whether to download the next model file (of count): 1 yes, 2 yes to all, 3 stop.
    ''' </summary>
    Private Function GetResponse(ByVal fileNr As Integer, ByVal count As Integer) As Integer
        Select Case New CustomMessageBox("Download Model Files", "Download the next voice model (" & fileNr \ 2 & " of " & count & ")?",
                                         "Yes", "Yes to All", "Stop", Me).ShowDialog
            Case MsgBoxResult.Yes : Return 1
            Case MsgBoxResult.No : Return 2
            Case Else : Return 3
        End Select
    End Function

#End Region

End Class
End Namespace
