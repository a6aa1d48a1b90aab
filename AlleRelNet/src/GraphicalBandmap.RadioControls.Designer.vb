Namespace AlleRel.Net
Partial Class GraphicalBandmap
    Inherits CYRETECBaseForm

    Public WithEvents lbl_RITFrequency As Label
    Public WithEvents _RadioButton_3 As Button
    Public WithEvents _RadioButton_2 As Button
    Public WithEvents _RadioButton_1 As Button
    Public WithEvents _RadioButton_0 As Button
    Public WithEvents GetSpots As Button
    Public WithEvents btn_Bandwidth As Button
    Public WithEvents lbl_RIT As Label
    Public WithEvents lbl_XIT As Label
    Public WithEvents lbl_Mode As Label
    Public WithEvents lbl_SplitFrequency As Label
    Public WithEvents lbl_Frequency As Label
    Public WithEvents GoCQFrequency As Button
    Public WithEvents TuningToleranceLabel As Label
    Private WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
End Class
End Namespace
