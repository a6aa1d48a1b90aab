Namespace AlleRel.Net
    Partial Class Audio
        Inherits SingletonWinform

        Friend WithEvents AudioTabControl As TabControl
        Friend WithEvents Monitor As TabPage
        Friend WithEvents RightLevelBar As NorveNix.VerticalProgressBar
        Friend WithEvents LeftLevelBar As NorveNix.VerticalProgressBar
        Friend WithEvents LeftVolumeControl As TrackBar
        Friend WithEvents RightVolumeControl As TrackBar
        Friend WithEvents PlaybackSetup As TabPage
        Public WithEvents RadioCodecCheck1 As CheckBox
        Public WithEvents RadioCodecCheck2 As CheckBox
        Public WithEvents Radio2OutputDevice As ComboBox
        Public WithEvents Radio1OutputDevice As ComboBox
        Public WithEvents PlayBackRadio2Label As Label
        Public WithEvents PlayBackRadio1Label As Label
        Friend WithEvents RecordSetup As TabPage
        Public WithEvents MessageRecordingCombo1 As ComboBox
        Public WithEvents RecordSamplesPerSecond As ComboBox
        Public WithEvents RecordRadio1Label As Label
        Friend WithEvents QSORecording As TabPage
        Public WithEvents QSORecordingPortCombo As ComboBox
        Public WithEvents QSORecordingCombo As ComboBox
        Public WithEvents _Label1_18 As Label
        Public WithEvents _Label1_17 As Label
        Friend WithEvents MonitorTableLayoutPanel As TableLayoutPanel
        Friend WithEvents RecordLevelBar As NorveNix.VerticalProgressBar
        Friend WithEvents RecordVolumeControl As TrackBar
        Friend WithEvents LeftLabel As Label
        Friend WithEvents RecordLabel As Label
        Friend WithEvents RightLabel As Label
        Friend WithEvents PlaybackLayoutPanel As TableLayoutPanel
        Friend WithEvents RecordingTextbox As TextBox
        Friend WithEvents VuMeterTimer As Timer
        Friend WithEvents RightOutputLeveler As NorveNix.VerticalProgressBar
        Friend WithEvents LeftOutputLeveler As NorveNix.VerticalProgressBar
        Friend WithEvents LeftWavLabel As Label
        Friend WithEvents LeftOutputLabel As Label
        Friend WithEvents RightWavLabel As Label
        Friend WithEvents RightOutputLabel As Label
        Friend WithEvents MonitorTextBox As TextBox
        Friend WithEvents RightSetLabel As Label
        Friend WithEvents LeftSetLabel As Label
        Public WithEvents SoundcardType As ComboBox
        Friend WithEvents PlaybackTextBox As TextBox
        Friend WithEvents Label1 As Label
        Friend WithEvents NeverChangeLevels As CheckBox
        Friend WithEvents Panel1 As Panel
        Friend WithEvents MonitorTestButton As Button
        Friend WithEvents MessageRecordLayoutPanel As TableLayoutPanel
        Public WithEvents SampleRateLabel As Label
        Public WithEvents MessageRecordingCombo2 As ComboBox
        Public WithEvents RecordRadio2Label As Label
        Friend WithEvents Radio2MicMute As CheckBox
        Friend WithEvents Radio1MicMute As CheckBox
        Public WithEvents RecordingChanLabel As Label
        Public WithEvents RecordingChanComboBox As ComboBox
        Public WithEvents ConcatenateWavFiles As CheckBox
        Private WithEvents ToolTip1 As ToolTip
        Friend WithEvents AnnouncementSetup As TabPage
    End Class
End Namespace
