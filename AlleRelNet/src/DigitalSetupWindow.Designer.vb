Namespace AlleRel.Net
Partial Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage5 As TabPage
    Public WithEvents SSTab1 As TabControl
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Check6 As CheckBox
    Friend WithEvents Check12 As CheckBox
    Friend WithEvents chkRXWindowtoGrab As CheckBox
    Friend WithEvents chkClearGrabonCQ As CheckBox
    Friend WithEvents chkQSYWillAlwaysClear As CheckBox
    Friend WithEvents chkIfQSYwipesthenClear As CheckBox
    Friend WithEvents Check13 As CheckBox
    Friend WithEvents Check14 As CheckBox
    Friend WithEvents Check4 As CheckBox
    Friend WithEvents Check3 As CheckBox
    Friend WithEvents Check2 As CheckBox
    Friend WithEvents FontDialog As FontDialog
    Friend WithEvents ColorDialog As ColorDialog
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents DefaultPSKInt As ComboBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents DefaultRTTYInt As ComboBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents FLDIGITOP As CheckBox
    Friend WithEvents MMVARITOP As CheckBox
    Friend WithEvents MMTTYTOP As CheckBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents DefaultMMTTYWindow As ComboBox
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents Label6 As Label
    Friend WithEvents HighlightSelection2 As CheckBox
    Friend WithEvents HighlightSelection1 As CheckBox
    Friend WithEvents Check16 As CheckBox
    Friend WithEvents cmdMasterDtaHighlightColor As Button
    Friend WithEvents Option41 As RadioButton
    Friend WithEvents Option40 As RadioButton
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents FldigiAlignFreqOther As TextBox
    Friend WithEvents FldigiAlignFreqRtty As TextBox
    Friend WithEvents MMVARIAlignFreqOther As TextBox
    Friend WithEvents MMVARIAlignFreqRtty As TextBox
    Friend WithEvents RTTYAlignfreq As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
End Class
End Namespace
