Namespace AlleRel.Net
Partial Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents SFCFrequency2 As System.Windows.Forms.TextBox
    Friend WithEvents SFC2Enabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents SFCFrequency1 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents SFC1Enabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmdSave1 As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MMVARIPanes As System.Windows.Forms.TabControl
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents DI1Combo30 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents DefaultColors As System.Windows.Forms.Button
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents MColor3 As System.Windows.Forms.Label
    Friend WithEvents MColor2 As System.Windows.Forms.Label
    Friend WithEvents MColor1 As System.Windows.Forms.Label
    Friend WithEvents MColor0 As System.Windows.Forms.Label
    Friend WithEvents SColor5 As System.Windows.Forms.Label
    Friend WithEvents SColor4 As System.Windows.Forms.Label
    Friend WithEvents SColor3 As System.Windows.Forms.Label
    Friend WithEvents SColor2 As System.Windows.Forms.Label
    Friend WithEvents SColor1 As System.Windows.Forms.Label
    Friend WithEvents SColor0 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents WColor7 As System.Windows.Forms.Label
    Friend WithEvents WColor6 As System.Windows.Forms.Label
    Friend WithEvents WColor5 As System.Windows.Forms.Label
    Friend WithEvents WColor4 As System.Windows.Forms.Label
    Friend WithEvents WColor3 As System.Windows.Forms.Label
    Friend WithEvents WColor2 As System.Windows.Forms.Label
    Friend WithEvents WColor1 As System.Windows.Forms.Label
    Friend WithEvents WColor0 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents pictlevel As System.Windows.Forms.PictureBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents DI2Combo31 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents Option22 As System.Windows.Forms.RadioButton
    Friend WithEvents Option21 As System.Windows.Forms.RadioButton
    Friend WithEvents Option20 As System.Windows.Forms.RadioButton
    Friend WithEvents Label24 As System.Windows.Forms.Label
End Class
End Namespace
