Namespace AlleRel.Net
Partial Class InfoWindow
    Inherits SingletonWinform

    Public WithEvents BandChanges As TextBox
    Public WithEvents Run1Run2 As Label
    Public WithEvents TimeOnBandFrame As GroupBox
    Public WithEvents TimeOnBand As Label
    Public WithEvents LastQSOTimeFrame As GroupBox
    Public WithEvents LastQsoTime As Label
End Class
End Namespace
