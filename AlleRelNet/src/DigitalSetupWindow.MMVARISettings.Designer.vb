Namespace AlleRel.Net
Partial Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents DI2Combo30 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents TXOffset1 As System.Windows.Forms.TextBox
    Friend WithEvents List30 As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents DI1Combo31 As System.Windows.Forms.ComboBox
    Friend WithEvents Option12 As System.Windows.Forms.RadioButton
    Friend WithEvents Option11 As System.Windows.Forms.RadioButton
    Friend WithEvents Option10 As System.Windows.Forms.RadioButton
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents HScrollBar10 As System.Windows.Forms.HScrollBar
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents HScrollBar20 As System.Windows.Forms.HScrollBar
    Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents HScrollBar21 As System.Windows.Forms.HScrollBar
    Friend WithEvents HScrollBar11 As System.Windows.Forms.HScrollBar
    Friend WithEvents TXOffset2 As System.Windows.Forms.TextBox
    Friend WithEvents List31 As System.Windows.Forms.ComboBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents cmdSave2 As System.Windows.Forms.Button
    Friend WithEvents cmdSave3 As System.Windows.Forms.Button
    Friend WithEvents List21 As System.Windows.Forms.ComboBox
    Friend WithEvents List11 As System.Windows.Forms.ComboBox
    Friend WithEvents List20 As System.Windows.Forms.ComboBox
    Friend WithEvents List10 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
    Friend WithEvents Combo4 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents SquelchLev As System.Windows.Forms.TrackBar
    Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
    Friend WithEvents Check9 As System.Windows.Forms.CheckBox
    Friend WithEvents Check8 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox30 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Text3 As System.Windows.Forms.TextBox
    Friend WithEvents Slider1 As System.Windows.Forms.TrackBar
    Friend WithEvents GroupBox26 As System.Windows.Forms.GroupBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents Text2 As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents AFCSlider As System.Windows.Forms.TrackBar
End Class
End Namespace
