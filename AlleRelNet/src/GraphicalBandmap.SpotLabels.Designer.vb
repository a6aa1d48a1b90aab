Namespace AlleRel.Net
Partial Class GraphicalBandmap
    Inherits CYRETECBaseForm

    Public WithEvents _FreqLbl_0 As Label
    Public WithEvents _Callsign_0 As Label
End Class
End Namespace
