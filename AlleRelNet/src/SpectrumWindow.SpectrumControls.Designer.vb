Namespace AlleRel.Net
Partial Class SpectrumWindow
    Inherits CYRETECBaseForm

    Friend WithEvents HelpMenuItem As ToolStripMenuItem
    Friend WithEvents SnapToSignalMenuItem As ToolStripMenuItem
    Friend WithEvents IsRecentSignalsOnlyMenuItem As ToolStripMenuItem
    Friend WithEvents RemoveThisSpotMenuItem As ToolStripMenuItem
    Friend WithEvents ToolTip2 As ToolTip
    Friend WithEvents ShowWaterfallMenuItem As ToolStripMenuItem
    Friend WithEvents Splitter As SplitContainer
    Friend WithEvents StaticSensitivityWarning As TextBox
    Friend WithEvents NoiseFloorLabel As Label
    Friend WithEvents Spectrum As DataVisualization.Charting.Chart
    Friend WithEvents SizeToggle As Label
    Friend WithEvents Waterfall As PictureBox
    Friend WithEvents ContrastSlider As TrackBar
    Friend WithEvents ZoomIn As Label
    Friend WithEvents ZoomOut As Label
    Friend WithEvents FontSizer As NumericUpDown
    Friend WithEvents StaticSenstivitySlider As TrackBar
    Friend WithEvents ShowNoiseFloorAsLine As ToolStripMenuItem
    Friend WithEvents StaticLabel As Label
    Friend WithEvents ContrastLabel As Label
    Friend WithEvents AlternateSignalDetectorMenuItem As ToolStripMenuItem
    Friend WithEvents RoundSSBSigsToNearest05KHzMenuItem As ToolStripMenuItem
    Friend WithEvents UseAlternateSSBSignalDetectorMenuItem As ToolStripMenuItem
    Friend WithEvents SpectrumBandwidthWarning As TextBox
    Friend WithEvents AllowSettingFixedEdgesMenuItem As ToolStripMenuItem
    Friend WithEvents AirspySourceMenuItem As ToolStripMenuItem
    Friend WithEvents ScrollingOptionsMenuItem As ToolStripMenuItem
    Friend WithEvents CenterModeMenuItem As ToolStripMenuItem
    Friend WithEvents FixedModeScrollingMenuItem As ToolStripMenuItem
    Friend WithEvents FixedModeMenuItem As ToolStripMenuItem
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents SpectrumTab As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents SpectrumControlsTLP As TableLayoutPanel
    Friend WithEvents SelfSpotSignals As CheckBox
    Friend WithEvents BarOrColumn As ComboBox
    Friend WithEvents SignalGroupBox As GroupBox
    Friend WithEvents WarningMessage As Label
    Friend WithEvents ShowNonDupeSignals As CheckBox
    Friend WithEvents ShowOnlyUnknownSignals As CheckBox
    Friend WithEvents ShowDupeSignals As CheckBox
    Friend WithEvents ShowSignalsCheckBox As CheckBox
    Friend WithEvents SpotGroupBox As GroupBox
    Friend WithEvents ShowSpotsCheckBox As CheckBox
    Friend WithEvents ShowOnlyHeard As CheckBox
End Class
End Namespace
