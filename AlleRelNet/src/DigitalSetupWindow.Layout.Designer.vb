Namespace AlleRel.Net
Partial Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Check13 = New System.Windows.Forms.CheckBox()
        Me.Check14 = New System.Windows.Forms.CheckBox()
        Me.chkGrabMasterandPrevCalls = New System.Windows.Forms.CheckBox()
        Me.chkClearGrabonCQ = New System.Windows.Forms.CheckBox()
        Me.chkRXWindowtoGrab = New System.Windows.Forms.CheckBox()
        Me.chkIfQSYwipesthenClear = New System.Windows.Forms.CheckBox()
        Me.chkQSYWillAlwaysClear = New System.Windows.Forms.CheckBox()
        Me.chkStackAnotherGrabs = New System.Windows.Forms.CheckBox()
        Me.Check16 = New System.Windows.Forms.CheckBox()
        Me.chkHighlighInsertion = New System.Windows.Forms.CheckBox()
        Me.Check6 = New System.Windows.Forms.CheckBox()
        Me.Check12 = New System.Windows.Forms.CheckBox()
        Me.chkDuelingCQStop = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.SFC1Enabled = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.SFCFrequency1 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.SFC2Enabled = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.SFCFrequency2 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.DefaultRTTYInt = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.DefaultPSKInt = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DefaultMMTTYWindow = New System.Windows.Forms.ComboBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Check4 = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.MMTTYTOP = New System.Windows.Forms.CheckBox()
        Me.MMVARITOP = New System.Windows.Forms.CheckBox()
        Me.FLDIGITOP = New System.Windows.Forms.CheckBox()
        Me.GroupBox34 = New System.Windows.Forms.GroupBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.DefaultWindowScroll = New System.Windows.Forms.ComboBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.GroupBox46 = New System.Windows.Forms.GroupBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.RTTYSpectLowerFrq = New System.Windows.Forms.TextBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.RTTYSpectUpperFrq = New System.Windows.Forms.TextBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.OtherSpectLowerFrq = New System.Windows.Forms.TextBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.OtherSpectUpperFrq = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Option40 = New System.Windows.Forms.RadioButton()
        Me.Option41 = New System.Windows.Forms.RadioButton()
        Me.Option42 = New System.Windows.Forms.RadioButton()
        Me.UseMasterscp = New System.Windows.Forms.CheckBox()
        Me.UseCallHistory = New System.Windows.Forms.CheckBox()
        Me.UseTelnet = New System.Windows.Forms.CheckBox()
        Me.UseLoggedCalls = New System.Windows.Forms.CheckBox()
        Me.HighlightSelection1 = New System.Windows.Forms.CheckBox()
        Me.HighlightSelection2 = New System.Windows.Forms.CheckBox()
        Me.cmdMasterDtaHighlightColor = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RTTYAlignfreq = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.MMVARIAlignFreqRtty = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.MMVARIAlignFreqOther = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.FldigiAlignFreqRtty = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.FldigiAlignFreqOther = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmdSave1 = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.MMVARIPanes = New System.Windows.Forms.TabControl()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.DI1Combo30 = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.DI1Combo31 = New System.Windows.Forms.ComboBox()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.List30 = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.HScrollBar10 = New System.Windows.Forms.HScrollBar()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TXOffset1 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.HScrollBar20 = New System.Windows.Forms.HScrollBar()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.List10 = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.List20 = New System.Windows.Forms.ComboBox()
        Me.cmdSave2 = New System.Windows.Forms.Button()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.DI2Combo30 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.DI2Combo31 = New System.Windows.Forms.ComboBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.Option20 = New System.Windows.Forms.RadioButton()
        Me.Option21 = New System.Windows.Forms.RadioButton()
        Me.Option22 = New System.Windows.Forms.RadioButton()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.List31 = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.HScrollBar11 = New System.Windows.Forms.HScrollBar()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TXOffset2 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.HScrollBar21 = New System.Windows.Forms.HScrollBar()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.List11 = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.List21 = New System.Windows.Forms.ComboBox()
        Me.cmdSave3 = New System.Windows.Forms.Button()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.GroupBox24 = New System.Windows.Forms.GroupBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.SquelchLev = New System.Windows.Forms.TrackBar()
        Me.GroupBox26 = New System.Windows.Forms.GroupBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.AFCSlider = New System.Windows.Forms.TrackBar()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.GroupBox27 = New System.Windows.Forms.GroupBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Slider1 = New System.Windows.Forms.TrackBar()
        Me.Text3 = New System.Windows.Forms.TextBox()
        Me.GroupBox25 = New System.Windows.Forms.GroupBox()
        Me.HPF = New System.Windows.Forms.CheckBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Check7 = New System.Windows.Forms.CheckBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.WColor0 = New System.Windows.Forms.Label()
        Me.WColor1 = New System.Windows.Forms.Label()
        Me.WColor2 = New System.Windows.Forms.Label()
        Me.WColor3 = New System.Windows.Forms.Label()
        Me.WColor4 = New System.Windows.Forms.Label()
        Me.WColor5 = New System.Windows.Forms.Label()
        Me.WColor6 = New System.Windows.Forms.Label()
        Me.WColor7 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.SColor0 = New System.Windows.Forms.Label()
        Me.SColor1 = New System.Windows.Forms.Label()
        Me.SColor2 = New System.Windows.Forms.Label()
        Me.SColor3 = New System.Windows.Forms.Label()
        Me.SColor4 = New System.Windows.Forms.Label()
        Me.SColor5 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.MColor0 = New System.Windows.Forms.Label()
        Me.MColor1 = New System.Windows.Forms.Label()
        Me.MColor2 = New System.Windows.Forms.Label()
        Me.MColor3 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.pictlevel = New System.Windows.Forms.PictureBox()
        Me.DefaultColors = New System.Windows.Forms.Button()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.Check8 = New System.Windows.Forms.CheckBox()
        Me.Check9 = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Macrotype = New System.Windows.Forms.ComboBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.cmbIOMacros0 = New System.Windows.Forms.Button()
        Me.cmbIOMacros1 = New System.Windows.Forms.Button()
        Me.Macroframe1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Macro0 = New System.Windows.Forms.Button()
        Me.Macro1 = New System.Windows.Forms.Button()
        Me.Macro2 = New System.Windows.Forms.Button()
        Me.Macro3 = New System.Windows.Forms.Button()
        Me.Macro4 = New System.Windows.Forms.Button()
        Me.Macro5 = New System.Windows.Forms.Button()
        Me.Macro6 = New System.Windows.Forms.Button()
        Me.Macro7 = New System.Windows.Forms.Button()
        Me.Macroframe2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Macro8 = New System.Windows.Forms.Button()
        Me.Macro9 = New System.Windows.Forms.Button()
        Me.Macro10 = New System.Windows.Forms.Button()
        Me.Macro11 = New System.Windows.Forms.Button()
        Me.Macro12 = New System.Windows.Forms.Button()
        Me.Macro13 = New System.Windows.Forms.Button()
        Me.Macro14 = New System.Windows.Forms.Button()
        Me.Macro15 = New System.Windows.Forms.Button()
        Me.Macroframe3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Macro16 = New System.Windows.Forms.Button()
        Me.Macro17 = New System.Windows.Forms.Button()
        Me.Macro18 = New System.Windows.Forms.Button()
        Me.Macro19 = New System.Windows.Forms.Button()
        Me.Macro20 = New System.Windows.Forms.Button()
        Me.Macro21 = New System.Windows.Forms.Button()
        Me.Macro22 = New System.Windows.Forms.Button()
        Me.Macro23 = New System.Windows.Forms.Button()
        Me.TNCButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.Macro24 = New System.Windows.Forms.Button()
        Me.Macro25 = New System.Windows.Forms.Button()
        Me.Macro26 = New System.Windows.Forms.Button()
        Me.macroframe = New System.Windows.Forms.GroupBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.MacroCaption = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Macrotext = New System.Windows.Forms.TextBox()
        Me.Macrosave = New System.Windows.Forms.Button()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Combo1 = New System.Windows.Forms.ListBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.cmdSave4 = New System.Windows.Forms.Button()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Frame14 = New System.Windows.Forms.GroupBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.txtPTTDelay = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.GroupBox35 = New System.Windows.Forms.GroupBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.txtPTTOffDelay = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.GroupBox36 = New System.Windows.Forms.GroupBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.txtSquelchLevel = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.GroupBox37 = New System.Windows.Forms.GroupBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.DXP38MarkFreq = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.DXP38SpaceFreq = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.DXP38Shift = New System.Windows.Forms.TextBox()
        Me.DXP38NorInvTones0 = New System.Windows.Forms.RadioButton()
        Me.DXP38NorInvTones1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox39 = New System.Windows.Forms.GroupBox()
        Me.cmbFilterWidth = New System.Windows.Forms.ComboBox()
        Me.GroupBox38 = New System.Windows.Forms.GroupBox()
        Me.cmbDXP38BaudRate = New System.Windows.Forms.ComboBox()
        Me.GroupBox40 = New System.Windows.Forms.GroupBox()
        Me.cmbDXP38RFGain = New System.Windows.Forms.ComboBox()
        Me.GroupBox41 = New System.Windows.Forms.GroupBox()
        Me.cmbDXP38USOS = New System.Windows.Forms.ComboBox()
        Me.GroupBox42 = New System.Windows.Forms.GroupBox()
        Me.cmbDXP38FSKPolarity = New System.Windows.Forms.ComboBox()
        Me.GroupBox43 = New System.Windows.Forms.GroupBox()
        Me.cmbDXP38Echo = New System.Windows.Forms.ComboBox()
        Me.GroupBox44 = New System.Windows.Forms.GroupBox()
        Me.cmbDXP38TuningInd = New System.Windows.Forms.ComboBox()
        Me.cmbDXP38TuningindCenter = New System.Windows.Forms.ComboBox()
        Me.cmdSave6 = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.SSTab1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox34.SuspendLayout()
        Me.GroupBox46.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.MMVARIPanes.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        Me.GroupBox24.SuspendLayout()
        Me.GroupBox26.SuspendLayout()
        Me.GroupBox27.SuspendLayout()
        Me.GroupBox25.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox23.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Macroframe1.SuspendLayout()
        Me.Macroframe2.SuspendLayout()
        Me.Macroframe3.SuspendLayout()
        Me.TNCButtons.SuspendLayout()
        Me.macroframe.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.Frame14.SuspendLayout()
        Me.GroupBox35.SuspendLayout()
        Me.GroupBox36.SuspendLayout()
        Me.GroupBox37.SuspendLayout()
        Me.GroupBox39.SuspendLayout()
        Me.GroupBox38.SuspendLayout()
        Me.GroupBox40.SuspendLayout()
        Me.GroupBox41.SuspendLayout()
        Me.GroupBox42.SuspendLayout()
        Me.GroupBox43.SuspendLayout()
        Me.GroupBox44.SuspendLayout()
        CType(Me.SquelchLev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AFCSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Slider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictlevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.TabPage1)
        Me.SSTab1.Controls.Add(Me.TabPage2)
        Me.SSTab1.Controls.Add(Me.TabPage3)
        Me.SSTab1.Controls.Add(Me.TabPage5)
        Me.SSTab1.Location = New System.Drawing.Point(4, 4)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(1000, 532)
        Me.SSTab1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox10)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.GroupBox34)
        Me.TabPage1.Controls.Add(Me.GroupBox46)
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Controls.Add(Me.cmdSave1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(992, 506)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Check2
        '
        Me.Check2.Location = New System.Drawing.Point(8, 18)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(300, 20)
        Me.Check2.TabIndex = 1
        Me.Check2.Text = "Send a space when a call is clicked"
        Me.Check2.UseVisualStyleBackColor = True
        '
        'Check13
        '
        Me.Check13.Location = New System.Drawing.Point(8, 43)
        Me.Check13.Name = "Check13"
        Me.Check13.Size = New System.Drawing.Size(300, 20)
        Me.Check13.TabIndex = 2
        Me.Check13.Text = "Send a space when a call is grabbed"
        Me.Check13.UseVisualStyleBackColor = True
        '
        'Check14
        '
        Me.Check14.Location = New System.Drawing.Point(8, 68)
        Me.Check14.Name = "Check14"
        Me.Check14.Size = New System.Drawing.Size(300, 20)
        Me.Check14.TabIndex = 3
        Me.Check14.Text = "Don't grab dupes"
        Me.Check14.UseVisualStyleBackColor = True
        '
        'chkGrabMasterandPrevCalls
        '
        Me.chkGrabMasterandPrevCalls.Location = New System.Drawing.Point(8, 93)
        Me.chkGrabMasterandPrevCalls.Name = "chkGrabMasterandPrevCalls"
        Me.chkGrabMasterandPrevCalls.Size = New System.Drawing.Size(300, 20)
        Me.chkGrabMasterandPrevCalls.TabIndex = 4
        Me.chkGrabMasterandPrevCalls.Text = "Grab only calls in Master.scp or worked before"
        Me.chkGrabMasterandPrevCalls.UseVisualStyleBackColor = True
        '
        'chkClearGrabonCQ
        '
        Me.chkClearGrabonCQ.Location = New System.Drawing.Point(8, 118)
        Me.chkClearGrabonCQ.Name = "chkClearGrabonCQ"
        Me.chkClearGrabonCQ.Size = New System.Drawing.Size(300, 20)
        Me.chkClearGrabonCQ.TabIndex = 5
        Me.chkClearGrabonCQ.Text = "Clear the grab window on CQ"
        Me.chkClearGrabonCQ.UseVisualStyleBackColor = True
        '
        'chkRXWindowtoGrab
        '
        Me.chkRXWindowtoGrab.Location = New System.Drawing.Point(8, 143)
        Me.chkRXWindowtoGrab.Name = "chkRXWindowtoGrab"
        Me.chkRXWindowtoGrab.Size = New System.Drawing.Size(300, 20)
        Me.chkRXWindowtoGrab.TabIndex = 6
        Me.chkRXWindowtoGrab.Text = "RX windows add calls to the grab window"
        Me.chkRXWindowtoGrab.UseVisualStyleBackColor = True
        '
        'chkIfQSYwipesthenClear
        '
        Me.chkIfQSYwipesthenClear.Location = New System.Drawing.Point(8, 168)
        Me.chkIfQSYwipesthenClear.Name = "chkIfQSYwipesthenClear"
        Me.chkIfQSYwipesthenClear.Size = New System.Drawing.Size(300, 20)
        Me.chkIfQSYwipesthenClear.TabIndex = 7
        Me.chkIfQSYwipesthenClear.Text = "Clear the grab window when a QSY wipes the call"
        Me.chkIfQSYwipesthenClear.UseVisualStyleBackColor = True
        '
        'chkQSYWillAlwaysClear
        '
        Me.chkQSYWillAlwaysClear.Location = New System.Drawing.Point(8, 193)
        Me.chkQSYWillAlwaysClear.Name = "chkQSYWillAlwaysClear"
        Me.chkQSYWillAlwaysClear.Size = New System.Drawing.Size(300, 20)
        Me.chkQSYWillAlwaysClear.TabIndex = 8
        Me.chkQSYWillAlwaysClear.Text = "Always clear the grab window on a QSY"
        Me.chkQSYWillAlwaysClear.UseVisualStyleBackColor = True
        '
        'chkStackAnotherGrabs
        '
        Me.chkStackAnotherGrabs.Location = New System.Drawing.Point(8, 218)
        Me.chkStackAnotherGrabs.Name = "chkStackAnotherGrabs"
        Me.chkStackAnotherGrabs.Size = New System.Drawing.Size(300, 20)
        Me.chkStackAnotherGrabs.TabIndex = 9
        Me.chkStackAnotherGrabs.Text = "Stack Another grabs the next call"
        Me.chkStackAnotherGrabs.UseVisualStyleBackColor = True
        '
        'Check16
        '
        Me.Check16.Location = New System.Drawing.Point(8, 243)
        Me.Check16.Name = "Check16"
        Me.Check16.Size = New System.Drawing.Size(300, 20)
        Me.Check16.TabIndex = 10
        Me.Check16.Text = "Find calls in garbage"
        Me.Check16.UseVisualStyleBackColor = True
        '
        'chkHighlighInsertion
        '
        Me.chkHighlighInsertion.Location = New System.Drawing.Point(8, 268)
        Me.chkHighlighInsertion.Name = "chkHighlighInsertion"
        Me.chkHighlighInsertion.Size = New System.Drawing.Size(300, 20)
        Me.chkHighlighInsertion.TabIndex = 11
        Me.chkHighlighInsertion.Text = "Grey insertion line"
        Me.chkHighlighInsertion.UseVisualStyleBackColor = True
        '
        'Check6
        '
        Me.Check6.Location = New System.Drawing.Point(8, 293)
        Me.Check6.Name = "Check6"
        Me.Check6.Size = New System.Drawing.Size(300, 20)
        Me.Check6.TabIndex = 12
        Me.Check6.Text = "Send Alt-O with Alt-G"
        Me.Check6.UseVisualStyleBackColor = True
        '
        'Check12
        '
        Me.Check12.Location = New System.Drawing.Point(8, 318)
        Me.Check12.Name = "Check12"
        Me.Check12.Size = New System.Drawing.Size(300, 20)
        Me.Check12.TabIndex = 13
        Me.Check12.Text = "Caption shows the radio frequency"
        Me.Check12.UseVisualStyleBackColor = True
        '
        'chkDuelingCQStop
        '
        Me.chkDuelingCQStop.Location = New System.Drawing.Point(8, 343)
        Me.chkDuelingCQStop.Name = "chkDuelingCQStop"
        Me.chkDuelingCQStop.Size = New System.Drawing.Size(300, 20)
        Me.chkDuelingCQStop.TabIndex = 14
        Me.chkDuelingCQStop.Text = "Stop dueling CQs when a call is entered"
        Me.chkDuelingCQStop.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Check2)
        Me.GroupBox1.Controls.Add(Me.Check13)
        Me.GroupBox1.Controls.Add(Me.Check14)
        Me.GroupBox1.Controls.Add(Me.chkGrabMasterandPrevCalls)
        Me.GroupBox1.Controls.Add(Me.chkClearGrabonCQ)
        Me.GroupBox1.Controls.Add(Me.chkRXWindowtoGrab)
        Me.GroupBox1.Controls.Add(Me.chkIfQSYwipesthenClear)
        Me.GroupBox1.Controls.Add(Me.chkQSYWillAlwaysClear)
        Me.GroupBox1.Controls.Add(Me.chkStackAnotherGrabs)
        Me.GroupBox1.Controls.Add(Me.Check16)
        Me.GroupBox1.Controls.Add(Me.chkHighlighInsertion)
        Me.GroupBox1.Controls.Add(Me.Check6)
        Me.GroupBox1.Controls.Add(Me.Check12)
        Me.GroupBox1.Controls.Add(Me.chkDuelingCQStop)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(330, 374)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Grab Window"
        '
        'SFC1Enabled
        '
        Me.SFC1Enabled.Location = New System.Drawing.Point(8, 18)
        Me.SFC1Enabled.Name = "SFC1Enabled"
        Me.SFC1Enabled.Size = New System.Drawing.Size(60, 20)
        Me.SFC1Enabled.TabIndex = 16
        Me.SFC1Enabled.Text = "DI-1"
        Me.SFC1Enabled.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(74, 18)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(50, 20)
        Me.Label17.TabIndex = 17
        Me.Label17.Text = "Offset"
        '
        'SFCFrequency1
        '
        Me.SFCFrequency1.Location = New System.Drawing.Point(130, 18)
        Me.SFCFrequency1.Name = "SFCFrequency1"
        Me.SFCFrequency1.Size = New System.Drawing.Size(70, 20)
        Me.SFCFrequency1.TabIndex = 18
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(206, 18)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(30, 20)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "Hz"
        '
        'SFC2Enabled
        '
        Me.SFC2Enabled.Location = New System.Drawing.Point(8, 43)
        Me.SFC2Enabled.Name = "SFC2Enabled"
        Me.SFC2Enabled.Size = New System.Drawing.Size(60, 20)
        Me.SFC2Enabled.TabIndex = 20
        Me.SFC2Enabled.Text = "DI-2"
        Me.SFC2Enabled.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(74, 43)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 20)
        Me.Label19.TabIndex = 21
        Me.Label19.Text = "Offset"
        '
        'SFCFrequency2
        '
        Me.SFCFrequency2.Location = New System.Drawing.Point(130, 43)
        Me.SFCFrequency2.Name = "SFCFrequency2"
        Me.SFCFrequency2.Size = New System.Drawing.Size(70, 20)
        Me.SFCFrequency2.TabIndex = 22
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(206, 43)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(30, 20)
        Me.Label20.TabIndex = 23
        Me.Label20.Text = "Hz"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.SFC1Enabled)
        Me.GroupBox10.Controls.Add(Me.Label17)
        Me.GroupBox10.Controls.Add(Me.SFCFrequency1)
        Me.GroupBox10.Controls.Add(Me.Label18)
        Me.GroupBox10.Controls.Add(Me.SFC2Enabled)
        Me.GroupBox10.Controls.Add(Me.Label19)
        Me.GroupBox10.Controls.Add(Me.SFCFrequency2)
        Me.GroupBox10.Controls.Add(Me.Label20)
        Me.GroupBox10.Location = New System.Drawing.Point(6, 386)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(330, 74)
        Me.GroupBox10.TabIndex = 24
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Single Frequency CQ"
        '
        'DefaultRTTYInt
        '
        Me.DefaultRTTYInt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DefaultRTTYInt.Items.AddRange(New Object() {"MMTTY", "MMVARI", "FLDIGI", "Other", "Dxp38", "TinyFSK", "Winkey", "nanoIO", "Mortty2R"})
        Me.DefaultRTTYInt.Location = New System.Drawing.Point(8, 18)
        Me.DefaultRTTYInt.Name = "DefaultRTTYInt"
        Me.DefaultRTTYInt.Size = New System.Drawing.Size(200, 21)
        Me.DefaultRTTYInt.TabIndex = 25
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.DefaultRTTYInt)
        Me.GroupBox4.Location = New System.Drawing.Point(342, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Preferred RTTY Interface"
        '
        'DefaultPSKInt
        '
        Me.DefaultPSKInt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DefaultPSKInt.Items.AddRange(New Object() {"MMVARI", "FLDIGI"})
        Me.DefaultPSKInt.Location = New System.Drawing.Point(8, 18)
        Me.DefaultPSKInt.Name = "DefaultPSKInt"
        Me.DefaultPSKInt.Size = New System.Drawing.Size(200, 21)
        Me.DefaultPSKInt.TabIndex = 27
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.DefaultPSKInt)
        Me.GroupBox5.Location = New System.Drawing.Point(342, 62)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox5.TabIndex = 28
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Preferred PSK Interface"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Window"
        '
        'DefaultMMTTYWindow
        '
        Me.DefaultMMTTYWindow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DefaultMMTTYWindow.Items.AddRange(New Object() {"Normal", "Small", "Control Menus", "Control Buttons"})
        Me.DefaultMMTTYWindow.Location = New System.Drawing.Point(74, 18)
        Me.DefaultMMTTYWindow.Name = "DefaultMMTTYWindow"
        Me.DefaultMMTTYWindow.Size = New System.Drawing.Size(150, 21)
        Me.DefaultMMTTYWindow.TabIndex = 30
        '
        'Check3
        '
        Me.Check3.Location = New System.Drawing.Point(8, 44)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(270, 20)
        Me.Check3.TabIndex = 31
        Me.Check3.Text = "Send HAM default with CQ"
        Me.Check3.UseVisualStyleBackColor = True
        '
        'Check4
        '
        Me.Check4.Location = New System.Drawing.Point(8, 69)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(270, 20)
        Me.Check4.TabIndex = 32
        Me.Check4.Text = "Turn AFC off in S&&P"
        Me.Check4.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label5)
        Me.GroupBox6.Controls.Add(Me.DefaultMMTTYWindow)
        Me.GroupBox6.Controls.Add(Me.Check3)
        Me.GroupBox6.Controls.Add(Me.Check4)
        Me.GroupBox6.Location = New System.Drawing.Point(342, 118)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(300, 100)
        Me.GroupBox6.TabIndex = 33
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "MMTTY"
        '
        'MMTTYTOP
        '
        Me.MMTTYTOP.Location = New System.Drawing.Point(8, 18)
        Me.MMTTYTOP.Name = "MMTTYTOP"
        Me.MMTTYTOP.Size = New System.Drawing.Size(80, 20)
        Me.MMTTYTOP.TabIndex = 34
        Me.MMTTYTOP.Text = "MMTTY"
        Me.MMTTYTOP.UseVisualStyleBackColor = True
        '
        'MMVARITOP
        '
        Me.MMVARITOP.Location = New System.Drawing.Point(94, 18)
        Me.MMVARITOP.Name = "MMVARITOP"
        Me.MMVARITOP.Size = New System.Drawing.Size(80, 20)
        Me.MMVARITOP.TabIndex = 35
        Me.MMVARITOP.Text = "MMVARI"
        Me.MMVARITOP.UseVisualStyleBackColor = True
        '
        'FLDIGITOP
        '
        Me.FLDIGITOP.Location = New System.Drawing.Point(180, 18)
        Me.FLDIGITOP.Name = "FLDIGITOP"
        Me.FLDIGITOP.Size = New System.Drawing.Size(80, 20)
        Me.FLDIGITOP.TabIndex = 36
        Me.FLDIGITOP.Text = "Fldigi"
        Me.FLDIGITOP.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.MMTTYTOP)
        Me.GroupBox7.Controls.Add(Me.MMVARITOP)
        Me.GroupBox7.Controls.Add(Me.FLDIGITOP)
        Me.GroupBox7.Location = New System.Drawing.Point(342, 224)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(300, 49)
        Me.GroupBox7.TabIndex = 37
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Keep on Top"
        '
        'Label77
        '
        Me.Label77.Location = New System.Drawing.Point(8, 18)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(90, 20)
        Me.Label77.TabIndex = 38
        Me.Label77.Text = "Window scroll"
        '
        'DefaultWindowScroll
        '
        Me.DefaultWindowScroll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DefaultWindowScroll.Items.AddRange(New Object() {"Scrolling", "NonScrolling"})
        Me.DefaultWindowScroll.Location = New System.Drawing.Point(104, 18)
        Me.DefaultWindowScroll.Name = "DefaultWindowScroll"
        Me.DefaultWindowScroll.Size = New System.Drawing.Size(150, 21)
        Me.DefaultWindowScroll.TabIndex = 39
        '
        'Label78
        '
        Me.Label78.Location = New System.Drawing.Point(8, 44)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(270, 30)
        Me.Label78.TabIndex = 40
        Me.Label78.Text = "NonScrolling keeps the text still; the scroll-back pane holds the rest."
        '
        'GroupBox34
        '
        Me.GroupBox34.Controls.Add(Me.Label77)
        Me.GroupBox34.Controls.Add(Me.DefaultWindowScroll)
        Me.GroupBox34.Controls.Add(Me.Label78)
        Me.GroupBox34.Location = New System.Drawing.Point(342, 279)
        Me.GroupBox34.Name = "GroupBox34"
        Me.GroupBox34.Size = New System.Drawing.Size(300, 85)
        Me.GroupBox34.TabIndex = 41
        Me.GroupBox34.TabStop = False
        Me.GroupBox34.Text = "Receive Windows"
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(8, 18)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(75, 20)
        Me.Label79.TabIndex = 42
        Me.Label79.Text = "RTTY from"
        '
        'RTTYSpectLowerFrq
        '
        Me.RTTYSpectLowerFrq.Location = New System.Drawing.Point(89, 18)
        Me.RTTYSpectLowerFrq.Name = "RTTYSpectLowerFrq"
        Me.RTTYSpectLowerFrq.Size = New System.Drawing.Size(55, 20)
        Me.RTTYSpectLowerFrq.TabIndex = 43
        '
        'Label80
        '
        Me.Label80.Location = New System.Drawing.Point(150, 18)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(25, 20)
        Me.Label80.TabIndex = 44
        Me.Label80.Text = "to"
        '
        'RTTYSpectUpperFrq
        '
        Me.RTTYSpectUpperFrq.Location = New System.Drawing.Point(181, 18)
        Me.RTTYSpectUpperFrq.Name = "RTTYSpectUpperFrq"
        Me.RTTYSpectUpperFrq.Size = New System.Drawing.Size(55, 20)
        Me.RTTYSpectUpperFrq.TabIndex = 45
        '
        'Label81
        '
        Me.Label81.Location = New System.Drawing.Point(8, 43)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(75, 20)
        Me.Label81.TabIndex = 46
        Me.Label81.Text = "Others from"
        '
        'OtherSpectLowerFrq
        '
        Me.OtherSpectLowerFrq.Location = New System.Drawing.Point(89, 43)
        Me.OtherSpectLowerFrq.Name = "OtherSpectLowerFrq"
        Me.OtherSpectLowerFrq.Size = New System.Drawing.Size(55, 20)
        Me.OtherSpectLowerFrq.TabIndex = 47
        '
        'Label82
        '
        Me.Label82.Location = New System.Drawing.Point(150, 43)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(25, 20)
        Me.Label82.TabIndex = 48
        Me.Label82.Text = "to"
        '
        'OtherSpectUpperFrq
        '
        Me.OtherSpectUpperFrq.Location = New System.Drawing.Point(181, 43)
        Me.OtherSpectUpperFrq.Name = "OtherSpectUpperFrq"
        Me.OtherSpectUpperFrq.Size = New System.Drawing.Size(55, 20)
        Me.OtherSpectUpperFrq.TabIndex = 49
        '
        'GroupBox46
        '
        Me.GroupBox46.Controls.Add(Me.Label79)
        Me.GroupBox46.Controls.Add(Me.RTTYSpectLowerFrq)
        Me.GroupBox46.Controls.Add(Me.Label80)
        Me.GroupBox46.Controls.Add(Me.RTTYSpectUpperFrq)
        Me.GroupBox46.Controls.Add(Me.Label81)
        Me.GroupBox46.Controls.Add(Me.OtherSpectLowerFrq)
        Me.GroupBox46.Controls.Add(Me.Label82)
        Me.GroupBox46.Controls.Add(Me.OtherSpectUpperFrq)
        Me.GroupBox46.Location = New System.Drawing.Point(342, 370)
        Me.GroupBox46.Name = "GroupBox46"
        Me.GroupBox46.Size = New System.Drawing.Size(300, 74)
        Me.GroupBox46.TabIndex = 50
        Me.GroupBox46.TabStop = False
        Me.GroupBox46.Text = "Spectrum Search"
        '
        'Option40
        '
        Me.Option40.Location = New System.Drawing.Point(8, 18)
        Me.Option40.Name = "Option40"
        Me.Option40.Size = New System.Drawing.Size(300, 20)
        Me.Option40.TabIndex = 51
        Me.Option40.Text = "Generic routines"
        Me.Option40.UseVisualStyleBackColor = True
        '
        'Option41
        '
        Me.Option41.Location = New System.Drawing.Point(8, 43)
        Me.Option41.Name = "Option41"
        Me.Option41.Size = New System.Drawing.Size(300, 20)
        Me.Option41.TabIndex = 52
        Me.Option41.Text = "Only calls in the checked resources"
        Me.Option41.UseVisualStyleBackColor = True
        '
        'Option42
        '
        Me.Option42.Location = New System.Drawing.Point(8, 68)
        Me.Option42.Name = "Option42"
        Me.Option42.Size = New System.Drawing.Size(300, 20)
        Me.Option42.TabIndex = 53
        Me.Option42.Text = "Combination"
        Me.Option42.UseVisualStyleBackColor = True
        '
        'UseMasterscp
        '
        Me.UseMasterscp.Location = New System.Drawing.Point(8, 93)
        Me.UseMasterscp.Name = "UseMasterscp"
        Me.UseMasterscp.Size = New System.Drawing.Size(140, 20)
        Me.UseMasterscp.TabIndex = 54
        Me.UseMasterscp.Text = "Master.scp"
        Me.UseMasterscp.UseVisualStyleBackColor = True
        '
        'UseCallHistory
        '
        Me.UseCallHistory.Location = New System.Drawing.Point(154, 93)
        Me.UseCallHistory.Name = "UseCallHistory"
        Me.UseCallHistory.Size = New System.Drawing.Size(140, 20)
        Me.UseCallHistory.TabIndex = 55
        Me.UseCallHistory.Text = "Call history"
        Me.UseCallHistory.UseVisualStyleBackColor = True
        '
        'UseTelnet
        '
        Me.UseTelnet.Location = New System.Drawing.Point(8, 118)
        Me.UseTelnet.Name = "UseTelnet"
        Me.UseTelnet.Size = New System.Drawing.Size(140, 20)
        Me.UseTelnet.TabIndex = 56
        Me.UseTelnet.Text = "Telnet spots"
        Me.UseTelnet.UseVisualStyleBackColor = True
        '
        'UseLoggedCalls
        '
        Me.UseLoggedCalls.Location = New System.Drawing.Point(154, 118)
        Me.UseLoggedCalls.Name = "UseLoggedCalls"
        Me.UseLoggedCalls.Size = New System.Drawing.Size(140, 20)
        Me.UseLoggedCalls.TabIndex = 57
        Me.UseLoggedCalls.Text = "Logged calls"
        Me.UseLoggedCalls.UseVisualStyleBackColor = True
        '
        'HighlightSelection1
        '
        Me.HighlightSelection1.Location = New System.Drawing.Point(8, 143)
        Me.HighlightSelection1.Name = "HighlightSelection1"
        Me.HighlightSelection1.Size = New System.Drawing.Size(140, 20)
        Me.HighlightSelection1.TabIndex = 58
        Me.HighlightSelection1.Text = "Foreground"
        Me.HighlightSelection1.UseVisualStyleBackColor = True
        '
        'HighlightSelection2
        '
        Me.HighlightSelection2.Location = New System.Drawing.Point(154, 143)
        Me.HighlightSelection2.Name = "HighlightSelection2"
        Me.HighlightSelection2.Size = New System.Drawing.Size(140, 20)
        Me.HighlightSelection2.TabIndex = 59
        Me.HighlightSelection2.Text = "Background"
        Me.HighlightSelection2.UseVisualStyleBackColor = True
        '
        'cmdMasterDtaHighlightColor
        '
        Me.cmdMasterDtaHighlightColor.Location = New System.Drawing.Point(8, 168)
        Me.cmdMasterDtaHighlightColor.Name = "cmdMasterDtaHighlightColor"
        Me.cmdMasterDtaHighlightColor.Size = New System.Drawing.Size(150, 24)
        Me.cmdMasterDtaHighlightColor.TabIndex = 60
        Me.cmdMasterDtaHighlightColor.Text = "Highlight Colour..."
        Me.cmdMasterDtaHighlightColor.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 197)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(300, 60)
        Me.Label6.TabIndex = 61
        Me.Label6.Text = ""
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Option40)
        Me.GroupBox8.Controls.Add(Me.Option41)
        Me.GroupBox8.Controls.Add(Me.Option42)
        Me.GroupBox8.Controls.Add(Me.UseMasterscp)
        Me.GroupBox8.Controls.Add(Me.UseCallHistory)
        Me.GroupBox8.Controls.Add(Me.UseTelnet)
        Me.GroupBox8.Controls.Add(Me.UseLoggedCalls)
        Me.GroupBox8.Controls.Add(Me.HighlightSelection1)
        Me.GroupBox8.Controls.Add(Me.HighlightSelection2)
        Me.GroupBox8.Controls.Add(Me.cmdMasterDtaHighlightColor)
        Me.GroupBox8.Controls.Add(Me.Label6)
        Me.GroupBox8.Location = New System.Drawing.Point(648, 6)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(330, 268)
        Me.GroupBox8.TabIndex = 62
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Call Highlighting"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 20)
        Me.Label7.TabIndex = 63
        Me.Label7.Text = "MMTTY"
        '
        'RTTYAlignfreq
        '
        Me.RTTYAlignfreq.Location = New System.Drawing.Point(134, 18)
        Me.RTTYAlignfreq.Name = "RTTYAlignfreq"
        Me.RTTYAlignfreq.Size = New System.Drawing.Size(60, 20)
        Me.RTTYAlignfreq.TabIndex = 64
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(200, 18)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(30, 20)
        Me.Label12.TabIndex = 65
        Me.Label12.Text = "Hz"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 43)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 20)
        Me.Label8.TabIndex = 66
        Me.Label8.Text = "MMVARI RTTY"
        '
        'MMVARIAlignFreqRtty
        '
        Me.MMVARIAlignFreqRtty.Location = New System.Drawing.Point(134, 43)
        Me.MMVARIAlignFreqRtty.Name = "MMVARIAlignFreqRtty"
        Me.MMVARIAlignFreqRtty.Size = New System.Drawing.Size(60, 20)
        Me.MMVARIAlignFreqRtty.TabIndex = 67
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(200, 43)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(30, 20)
        Me.Label13.TabIndex = 68
        Me.Label13.Text = "Hz"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 68)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 20)
        Me.Label9.TabIndex = 69
        Me.Label9.Text = "MMVARI other modes"
        '
        'MMVARIAlignFreqOther
        '
        Me.MMVARIAlignFreqOther.Location = New System.Drawing.Point(134, 68)
        Me.MMVARIAlignFreqOther.Name = "MMVARIAlignFreqOther"
        Me.MMVARIAlignFreqOther.Size = New System.Drawing.Size(60, 20)
        Me.MMVARIAlignFreqOther.TabIndex = 70
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(200, 68)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(30, 20)
        Me.Label14.TabIndex = 71
        Me.Label14.Text = "Hz"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 93)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 20)
        Me.Label10.TabIndex = 72
        Me.Label10.Text = "Fldigi RTTY"
        '
        'FldigiAlignFreqRtty
        '
        Me.FldigiAlignFreqRtty.Location = New System.Drawing.Point(134, 93)
        Me.FldigiAlignFreqRtty.Name = "FldigiAlignFreqRtty"
        Me.FldigiAlignFreqRtty.Size = New System.Drawing.Size(60, 20)
        Me.FldigiAlignFreqRtty.TabIndex = 73
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(200, 93)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(30, 20)
        Me.Label15.TabIndex = 74
        Me.Label15.Text = "Hz"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 118)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 20)
        Me.Label11.TabIndex = 75
        Me.Label11.Text = "Fldigi other modes"
        '
        'FldigiAlignFreqOther
        '
        Me.FldigiAlignFreqOther.Location = New System.Drawing.Point(134, 118)
        Me.FldigiAlignFreqOther.Name = "FldigiAlignFreqOther"
        Me.FldigiAlignFreqOther.Size = New System.Drawing.Size(60, 20)
        Me.FldigiAlignFreqOther.TabIndex = 76
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(200, 118)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(30, 20)
        Me.Label16.TabIndex = 77
        Me.Label16.Text = "Hz"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label7)
        Me.GroupBox9.Controls.Add(Me.RTTYAlignfreq)
        Me.GroupBox9.Controls.Add(Me.Label12)
        Me.GroupBox9.Controls.Add(Me.Label8)
        Me.GroupBox9.Controls.Add(Me.MMVARIAlignFreqRtty)
        Me.GroupBox9.Controls.Add(Me.Label13)
        Me.GroupBox9.Controls.Add(Me.Label9)
        Me.GroupBox9.Controls.Add(Me.MMVARIAlignFreqOther)
        Me.GroupBox9.Controls.Add(Me.Label14)
        Me.GroupBox9.Controls.Add(Me.Label10)
        Me.GroupBox9.Controls.Add(Me.FldigiAlignFreqRtty)
        Me.GroupBox9.Controls.Add(Me.Label15)
        Me.GroupBox9.Controls.Add(Me.Label11)
        Me.GroupBox9.Controls.Add(Me.FldigiAlignFreqOther)
        Me.GroupBox9.Controls.Add(Me.Label16)
        Me.GroupBox9.Location = New System.Drawing.Point(648, 280)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(330, 149)
        Me.GroupBox9.TabIndex = 78
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Align Frequencies"
        '
        'cmdSave1
        '
        Me.cmdSave1.Location = New System.Drawing.Point(880, 476)
        Me.cmdSave1.Name = "cmdSave1"
        Me.cmdSave1.Size = New System.Drawing.Size(90, 24)
        Me.cmdSave1.TabIndex = 79
        Me.cmdSave1.Text = "Save"
        Me.cmdSave1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.MMVARIPanes)
        Me.TabPage2.Controls.Add(Me.GroupBox22)
        Me.TabPage2.Controls.Add(Me.GroupBox24)
        Me.TabPage2.Controls.Add(Me.GroupBox26)
        Me.TabPage2.Controls.Add(Me.GroupBox27)
        Me.TabPage2.Controls.Add(Me.GroupBox25)
        Me.TabPage2.Controls.Add(Me.GroupBox11)
        Me.TabPage2.Controls.Add(Me.GroupBox23)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(992, 506)
        Me.TabPage2.TabIndex = 80
        Me.TabPage2.Text = "MMVARI"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'MMVARIPanes
        '
        Me.MMVARIPanes.Controls.Add(Me.TabPage6)
        Me.MMVARIPanes.Controls.Add(Me.TabPage7)
        Me.MMVARIPanes.Location = New System.Drawing.Point(6, 6)
        Me.MMVARIPanes.Name = "MMVARIPanes"
        Me.MMVARIPanes.SelectedIndex = 0
        Me.MMVARIPanes.Size = New System.Drawing.Size(330, 470)
        Me.MMVARIPanes.TabIndex = 81
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox12)
        Me.TabPage6.Controls.Add(Me.GroupBox16)
        Me.TabPage6.Controls.Add(Me.GroupBox20)
        Me.TabPage6.Controls.Add(Me.GroupBox13)
        Me.TabPage6.Controls.Add(Me.cmdSave2)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(322, 444)
        Me.TabPage6.TabIndex = 82
        Me.TabPage6.Text = "DI-1"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(8, 18)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(50, 20)
        Me.Label23.TabIndex = 83
        Me.Label23.Text = "Output"
        '
        'DI1Combo30
        '
        Me.DI1Combo30.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DI1Combo30.Location = New System.Drawing.Point(64, 18)
        Me.DI1Combo30.Name = "DI1Combo30"
        Me.DI1Combo30.Size = New System.Drawing.Size(230, 21)
        Me.DI1Combo30.TabIndex = 84
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(8, 44)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(50, 20)
        Me.Label25.TabIndex = 85
        Me.Label25.Text = "Input"
        '
        'DI1Combo31
        '
        Me.DI1Combo31.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DI1Combo31.Location = New System.Drawing.Point(64, 44)
        Me.DI1Combo31.Name = "DI1Combo31"
        Me.DI1Combo31.Size = New System.Drawing.Size(230, 21)
        Me.DI1Combo31.TabIndex = 86
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label23)
        Me.GroupBox12.Controls.Add(Me.DI1Combo30)
        Me.GroupBox12.Controls.Add(Me.Label25)
        Me.GroupBox12.Controls.Add(Me.DI1Combo31)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(304, 76)
        Me.GroupBox12.TabIndex = 87
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Sound Card"
        '
        'Option10
        '
        Me.Option10.Location = New System.Drawing.Point(8, 18)
        Me.Option10.Name = "Option10"
        Me.Option10.Size = New System.Drawing.Size(80, 20)
        Me.Option10.TabIndex = 88
        Me.Option10.Text = "Left"
        Me.Option10.UseVisualStyleBackColor = True
        '
        'Option11
        '
        Me.Option11.Location = New System.Drawing.Point(94, 18)
        Me.Option11.Name = "Option11"
        Me.Option11.Size = New System.Drawing.Size(80, 20)
        Me.Option11.TabIndex = 89
        Me.Option11.Text = "Right"
        Me.Option11.UseVisualStyleBackColor = True
        '
        'Option12
        '
        Me.Option12.Location = New System.Drawing.Point(180, 18)
        Me.Option12.Name = "Option12"
        Me.Option12.Size = New System.Drawing.Size(80, 20)
        Me.Option12.TabIndex = 90
        Me.Option12.Text = "Both"
        Me.Option12.UseVisualStyleBackColor = True
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.Option10)
        Me.GroupBox16.Controls.Add(Me.Option11)
        Me.GroupBox16.Controls.Add(Me.Option12)
        Me.GroupBox16.Location = New System.Drawing.Point(6, 88)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(304, 49)
        Me.GroupBox16.TabIndex = 91
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Channel"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(8, 18)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(70, 20)
        Me.Label26.TabIndex = 92
        Me.Label26.Text = "RX clock"
        '
        'List30
        '
        Me.List30.Location = New System.Drawing.Point(84, 18)
        Me.List30.Name = "List30"
        Me.List30.Size = New System.Drawing.Size(90, 21)
        Me.List30.TabIndex = 93
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(180, 18)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(30, 20)
        Me.Label29.TabIndex = 94
        Me.Label29.Text = "Hz"
        '
        'HScrollBar10
        '
        Me.HScrollBar10.Location = New System.Drawing.Point(8, 44)
        Me.HScrollBar10.LargeChange = 10
        Me.HScrollBar10.Maximum = 1009
        Me.HScrollBar10.Name = "HScrollBar10"
        Me.HScrollBar10.Size = New System.Drawing.Size(280, 17)
        Me.HScrollBar10.TabIndex = 95
        Me.HScrollBar10.Value = 500
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(8, 66)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(70, 20)
        Me.Label31.TabIndex = 96
        Me.Label31.Text = "TX offset"
        '
        'TXOffset1
        '
        Me.TXOffset1.Location = New System.Drawing.Point(84, 66)
        Me.TXOffset1.Name = "TXOffset1"
        Me.TXOffset1.Size = New System.Drawing.Size(90, 20)
        Me.TXOffset1.TabIndex = 97
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(180, 66)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(30, 20)
        Me.Label32.TabIndex = 98
        Me.Label32.Text = "Hz"
        '
        'HScrollBar20
        '
        Me.HScrollBar20.Location = New System.Drawing.Point(8, 91)
        Me.HScrollBar20.LargeChange = 10
        Me.HScrollBar20.Maximum = 1009
        Me.HScrollBar20.Name = "HScrollBar20"
        Me.HScrollBar20.Size = New System.Drawing.Size(280, 17)
        Me.HScrollBar20.TabIndex = 99
        Me.HScrollBar20.Value = 500
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.Label26)
        Me.GroupBox20.Controls.Add(Me.List30)
        Me.GroupBox20.Controls.Add(Me.Label29)
        Me.GroupBox20.Controls.Add(Me.HScrollBar10)
        Me.GroupBox20.Controls.Add(Me.Label31)
        Me.GroupBox20.Controls.Add(Me.TXOffset1)
        Me.GroupBox20.Controls.Add(Me.Label32)
        Me.GroupBox20.Controls.Add(Me.HScrollBar20)
        Me.GroupBox20.Location = New System.Drawing.Point(6, 143)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(304, 119)
        Me.GroupBox20.TabIndex = 100
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Clock"
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(8, 18)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(30, 20)
        Me.Label33.TabIndex = 101
        Me.Label33.Text = "RX"
        '
        'List10
        '
        Me.List10.Location = New System.Drawing.Point(44, 18)
        Me.List10.Name = "List10"
        Me.List10.Size = New System.Drawing.Size(60, 21)
        Me.List10.TabIndex = 102
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(110, 18)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(30, 20)
        Me.Label34.TabIndex = 103
        Me.Label34.Text = "TX"
        '
        'List20
        '
        Me.List20.Location = New System.Drawing.Point(146, 18)
        Me.List20.Name = "List20"
        Me.List20.Size = New System.Drawing.Size(60, 21)
        Me.List20.TabIndex = 104
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label33)
        Me.GroupBox13.Controls.Add(Me.List10)
        Me.GroupBox13.Controls.Add(Me.Label34)
        Me.GroupBox13.Controls.Add(Me.List20)
        Me.GroupBox13.Location = New System.Drawing.Point(6, 268)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(304, 50)
        Me.GroupBox13.TabIndex = 105
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "FIFO"
        '
        'cmdSave2
        '
        Me.cmdSave2.Location = New System.Drawing.Point(220, 324)
        Me.cmdSave2.Name = "cmdSave2"
        Me.cmdSave2.Size = New System.Drawing.Size(90, 24)
        Me.cmdSave2.TabIndex = 106
        Me.cmdSave2.Text = "Save"
        Me.cmdSave2.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.GroupBox17)
        Me.TabPage7.Controls.Add(Me.GroupBox15)
        Me.TabPage7.Controls.Add(Me.GroupBox21)
        Me.TabPage7.Controls.Add(Me.GroupBox14)
        Me.TabPage7.Controls.Add(Me.cmdSave3)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(322, 444)
        Me.TabPage7.TabIndex = 107
        Me.TabPage7.Text = "DI-2"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(8, 18)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(50, 20)
        Me.Label27.TabIndex = 108
        Me.Label27.Text = "Output"
        '
        'DI2Combo30
        '
        Me.DI2Combo30.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DI2Combo30.Location = New System.Drawing.Point(64, 18)
        Me.DI2Combo30.Name = "DI2Combo30"
        Me.DI2Combo30.Size = New System.Drawing.Size(230, 21)
        Me.DI2Combo30.TabIndex = 109
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(8, 44)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(50, 20)
        Me.Label28.TabIndex = 110
        Me.Label28.Text = "Input"
        '
        'DI2Combo31
        '
        Me.DI2Combo31.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DI2Combo31.Location = New System.Drawing.Point(64, 44)
        Me.DI2Combo31.Name = "DI2Combo31"
        Me.DI2Combo31.Size = New System.Drawing.Size(230, 21)
        Me.DI2Combo31.TabIndex = 111
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.Label27)
        Me.GroupBox17.Controls.Add(Me.DI2Combo30)
        Me.GroupBox17.Controls.Add(Me.Label28)
        Me.GroupBox17.Controls.Add(Me.DI2Combo31)
        Me.GroupBox17.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(304, 76)
        Me.GroupBox17.TabIndex = 112
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Sound Card"
        '
        'Option20
        '
        Me.Option20.Location = New System.Drawing.Point(8, 18)
        Me.Option20.Name = "Option20"
        Me.Option20.Size = New System.Drawing.Size(80, 20)
        Me.Option20.TabIndex = 113
        Me.Option20.Text = "Left"
        Me.Option20.UseVisualStyleBackColor = True
        '
        'Option21
        '
        Me.Option21.Location = New System.Drawing.Point(94, 18)
        Me.Option21.Name = "Option21"
        Me.Option21.Size = New System.Drawing.Size(80, 20)
        Me.Option21.TabIndex = 114
        Me.Option21.Text = "Right"
        Me.Option21.UseVisualStyleBackColor = True
        '
        'Option22
        '
        Me.Option22.Location = New System.Drawing.Point(180, 18)
        Me.Option22.Name = "Option22"
        Me.Option22.Size = New System.Drawing.Size(80, 20)
        Me.Option22.TabIndex = 115
        Me.Option22.Text = "Both"
        Me.Option22.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Option20)
        Me.GroupBox15.Controls.Add(Me.Option21)
        Me.GroupBox15.Controls.Add(Me.Option22)
        Me.GroupBox15.Location = New System.Drawing.Point(6, 88)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(304, 49)
        Me.GroupBox15.TabIndex = 116
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Channel"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(8, 18)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(70, 20)
        Me.Label35.TabIndex = 117
        Me.Label35.Text = "RX clock"
        '
        'List31
        '
        Me.List31.Location = New System.Drawing.Point(84, 18)
        Me.List31.Name = "List31"
        Me.List31.Size = New System.Drawing.Size(90, 21)
        Me.List31.TabIndex = 118
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(180, 18)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(30, 20)
        Me.Label36.TabIndex = 119
        Me.Label36.Text = "Hz"
        '
        'HScrollBar11
        '
        Me.HScrollBar11.Location = New System.Drawing.Point(8, 44)
        Me.HScrollBar11.LargeChange = 10
        Me.HScrollBar11.Maximum = 1009
        Me.HScrollBar11.Name = "HScrollBar11"
        Me.HScrollBar11.Size = New System.Drawing.Size(280, 17)
        Me.HScrollBar11.TabIndex = 120
        Me.HScrollBar11.Value = 500
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(8, 66)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(70, 20)
        Me.Label38.TabIndex = 121
        Me.Label38.Text = "TX offset"
        '
        'TXOffset2
        '
        Me.TXOffset2.Location = New System.Drawing.Point(84, 66)
        Me.TXOffset2.Name = "TXOffset2"
        Me.TXOffset2.Size = New System.Drawing.Size(90, 20)
        Me.TXOffset2.TabIndex = 122
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(180, 66)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(30, 20)
        Me.Label24.TabIndex = 123
        Me.Label24.Text = "Hz"
        '
        'HScrollBar21
        '
        Me.HScrollBar21.Location = New System.Drawing.Point(8, 91)
        Me.HScrollBar21.LargeChange = 10
        Me.HScrollBar21.Maximum = 1009
        Me.HScrollBar21.Name = "HScrollBar21"
        Me.HScrollBar21.Size = New System.Drawing.Size(280, 17)
        Me.HScrollBar21.TabIndex = 124
        Me.HScrollBar21.Value = 500
        '
        'GroupBox21
        '
        Me.GroupBox21.Controls.Add(Me.Label35)
        Me.GroupBox21.Controls.Add(Me.List31)
        Me.GroupBox21.Controls.Add(Me.Label36)
        Me.GroupBox21.Controls.Add(Me.HScrollBar11)
        Me.GroupBox21.Controls.Add(Me.Label38)
        Me.GroupBox21.Controls.Add(Me.TXOffset2)
        Me.GroupBox21.Controls.Add(Me.Label24)
        Me.GroupBox21.Controls.Add(Me.HScrollBar21)
        Me.GroupBox21.Location = New System.Drawing.Point(6, 143)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Size = New System.Drawing.Size(304, 119)
        Me.GroupBox21.TabIndex = 125
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "Clock"
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(8, 18)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(30, 20)
        Me.Label42.TabIndex = 126
        Me.Label42.Text = "RX"
        '
        'List11
        '
        Me.List11.Location = New System.Drawing.Point(44, 18)
        Me.List11.Name = "List11"
        Me.List11.Size = New System.Drawing.Size(60, 21)
        Me.List11.TabIndex = 127
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(110, 18)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(30, 20)
        Me.Label43.TabIndex = 128
        Me.Label43.Text = "TX"
        '
        'List21
        '
        Me.List21.Location = New System.Drawing.Point(146, 18)
        Me.List21.Name = "List21"
        Me.List21.Size = New System.Drawing.Size(60, 21)
        Me.List21.TabIndex = 129
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label42)
        Me.GroupBox14.Controls.Add(Me.List11)
        Me.GroupBox14.Controls.Add(Me.Label43)
        Me.GroupBox14.Controls.Add(Me.List21)
        Me.GroupBox14.Location = New System.Drawing.Point(6, 268)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(304, 50)
        Me.GroupBox14.TabIndex = 130
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "FIFO"
        '
        'cmdSave3
        '
        Me.cmdSave3.Location = New System.Drawing.Point(220, 324)
        Me.cmdSave3.Name = "cmdSave3"
        Me.cmdSave3.Size = New System.Drawing.Size(90, 24)
        Me.cmdSave3.TabIndex = 131
        Me.cmdSave3.Text = "Save"
        Me.cmdSave3.UseVisualStyleBackColor = True
        '
        'Combo4
        '
        Me.Combo4.Items.AddRange(New Object() {"1", "2", "3", "4"})
        Me.Combo4.Location = New System.Drawing.Point(8, 18)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.Size = New System.Drawing.Size(80, 21)
        Me.Combo4.TabIndex = 132
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.Combo4)
        Me.GroupBox22.Location = New System.Drawing.Point(342, 6)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox22.TabIndex = 133
        Me.GroupBox22.TabStop = False
        Me.GroupBox22.Text = "Number of Channels"
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(8, 18)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(50, 20)
        Me.Label39.TabIndex = 134
        Me.Label39.Text = "Level"
        '
        'SquelchLev
        '
        Me.SquelchLev.Location = New System.Drawing.Point(64, 18)
        Me.SquelchLev.Maximum = 1000
        Me.SquelchLev.Minimum = 0
        Me.SquelchLev.TickFrequency = 100
        Me.SquelchLev.Name = "SquelchLev"
        Me.SquelchLev.Size = New System.Drawing.Size(220, 45)
        Me.SquelchLev.TabIndex = 135
        '
        'GroupBox24
        '
        Me.GroupBox24.Controls.Add(Me.Label39)
        Me.GroupBox24.Controls.Add(Me.SquelchLev)
        Me.GroupBox24.Location = New System.Drawing.Point(342, 62)
        Me.GroupBox24.Name = "GroupBox24"
        Me.GroupBox24.Size = New System.Drawing.Size(300, 74)
        Me.GroupBox24.TabIndex = 136
        Me.GroupBox24.TabStop = False
        Me.GroupBox24.Text = "Squelch"
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(8, 18)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(50, 20)
        Me.Label41.TabIndex = 137
        Me.Label41.Text = "Search"
        '
        'AFCSlider
        '
        Me.AFCSlider.Location = New System.Drawing.Point(64, 18)
        Me.AFCSlider.Maximum = 200
        Me.AFCSlider.Minimum = 0
        Me.AFCSlider.TickFrequency = 20
        Me.AFCSlider.Name = "AFCSlider"
        Me.AFCSlider.Size = New System.Drawing.Size(220, 45)
        Me.AFCSlider.TabIndex = 138
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(8, 68)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(50, 20)
        Me.Label44.TabIndex = 139
        Me.Label44.Text = "Level"
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(64, 68)
        Me.HScrollBar1.LargeChange = 10
        Me.HScrollBar1.Maximum = 59
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(160, 17)
        Me.HScrollBar1.TabIndex = 140
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(230, 68)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(40, 20)
        Me.Text2.TabIndex = 141
        '
        'GroupBox26
        '
        Me.GroupBox26.Controls.Add(Me.Label41)
        Me.GroupBox26.Controls.Add(Me.AFCSlider)
        Me.GroupBox26.Controls.Add(Me.Label44)
        Me.GroupBox26.Controls.Add(Me.HScrollBar1)
        Me.GroupBox26.Controls.Add(Me.Text2)
        Me.GroupBox26.Location = New System.Drawing.Point(342, 142)
        Me.GroupBox26.Name = "GroupBox26"
        Me.GroupBox26.Size = New System.Drawing.Size(300, 99)
        Me.GroupBox26.TabIndex = 142
        Me.GroupBox26.TabStop = False
        Me.GroupBox26.Text = "AFC"
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(8, 18)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(50, 20)
        Me.Label45.TabIndex = 143
        Me.Label45.Text = "Level"
        '
        'Slider1
        '
        Me.Slider1.Location = New System.Drawing.Point(64, 18)
        Me.Slider1.Maximum = 32768
        Me.Slider1.Minimum = 0
        Me.Slider1.TickFrequency = 4096
        Me.Slider1.Name = "Slider1"
        Me.Slider1.Size = New System.Drawing.Size(160, 45)
        Me.Slider1.TabIndex = 144
        '
        'Text3
        '
        Me.Text3.Location = New System.Drawing.Point(230, 18)
        Me.Text3.Name = "Text3"
        Me.Text3.Size = New System.Drawing.Size(50, 20)
        Me.Text3.TabIndex = 145
        '
        'GroupBox27
        '
        Me.GroupBox27.Controls.Add(Me.Label45)
        Me.GroupBox27.Controls.Add(Me.Slider1)
        Me.GroupBox27.Controls.Add(Me.Text3)
        Me.GroupBox27.Location = New System.Drawing.Point(342, 247)
        Me.GroupBox27.Name = "GroupBox27"
        Me.GroupBox27.Size = New System.Drawing.Size(300, 74)
        Me.GroupBox27.TabIndex = 146
        Me.GroupBox27.TabStop = False
        Me.GroupBox27.Text = "Output Level"
        '
        'HPF
        '
        Me.HPF.Location = New System.Drawing.Point(8, 18)
        Me.HPF.Name = "HPF"
        Me.HPF.Size = New System.Drawing.Size(270, 20)
        Me.HPF.TabIndex = 147
        Me.HPF.Text = "High-pass filter"
        Me.HPF.UseVisualStyleBackColor = True
        '
        'Check1
        '
        Me.Check1.Location = New System.Drawing.Point(8, 43)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(70, 20)
        Me.Check1.TabIndex = 148
        Me.Check1.Text = "CW ID"
        Me.Check1.UseVisualStyleBackColor = True
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(84, 43)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(190, 20)
        Me.Text1.TabIndex = 149
        '
        'Check7
        '
        Me.Check7.Location = New System.Drawing.Point(8, 68)
        Me.Check7.Name = "Check7"
        Me.Check7.Size = New System.Drawing.Size(270, 20)
        Me.Check7.TabIndex = 150
        Me.Check7.Text = "TNC software control"
        Me.Check7.UseVisualStyleBackColor = True
        '
        'GroupBox25
        '
        Me.GroupBox25.Controls.Add(Me.HPF)
        Me.GroupBox25.Controls.Add(Me.Check1)
        Me.GroupBox25.Controls.Add(Me.Text1)
        Me.GroupBox25.Controls.Add(Me.Check7)
        Me.GroupBox25.Location = New System.Drawing.Point(342, 327)
        Me.GroupBox25.Name = "GroupBox25"
        Me.GroupBox25.Size = New System.Drawing.Size(300, 99)
        Me.GroupBox25.TabIndex = 151
        Me.GroupBox25.TabStop = False
        Me.GroupBox25.Text = "Options"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 18)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(70, 20)
        Me.Label21.TabIndex = 152
        Me.Label21.Text = "Waterfall"
        '
        'WColor0
        '
        Me.WColor0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WColor0.Location = New System.Drawing.Point(84, 18)
        Me.WColor0.Name = "WColor0"
        Me.WColor0.Size = New System.Drawing.Size(22, 22)
        Me.WColor0.TabIndex = 153
        '
        'WColor1
        '
        Me.WColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WColor1.Location = New System.Drawing.Point(112, 18)
        Me.WColor1.Name = "WColor1"
        Me.WColor1.Size = New System.Drawing.Size(22, 22)
        Me.WColor1.TabIndex = 154
        '
        'WColor2
        '
        Me.WColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WColor2.Location = New System.Drawing.Point(140, 18)
        Me.WColor2.Name = "WColor2"
        Me.WColor2.Size = New System.Drawing.Size(22, 22)
        Me.WColor2.TabIndex = 155
        '
        'WColor3
        '
        Me.WColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WColor3.Location = New System.Drawing.Point(168, 18)
        Me.WColor3.Name = "WColor3"
        Me.WColor3.Size = New System.Drawing.Size(22, 22)
        Me.WColor3.TabIndex = 156
        '
        'WColor4
        '
        Me.WColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WColor4.Location = New System.Drawing.Point(196, 18)
        Me.WColor4.Name = "WColor4"
        Me.WColor4.Size = New System.Drawing.Size(22, 22)
        Me.WColor4.TabIndex = 157
        '
        'WColor5
        '
        Me.WColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WColor5.Location = New System.Drawing.Point(224, 18)
        Me.WColor5.Name = "WColor5"
        Me.WColor5.Size = New System.Drawing.Size(22, 22)
        Me.WColor5.TabIndex = 158
        '
        'WColor6
        '
        Me.WColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WColor6.Location = New System.Drawing.Point(252, 18)
        Me.WColor6.Name = "WColor6"
        Me.WColor6.Size = New System.Drawing.Size(22, 22)
        Me.WColor6.TabIndex = 159
        '
        'WColor7
        '
        Me.WColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WColor7.Location = New System.Drawing.Point(280, 18)
        Me.WColor7.Name = "WColor7"
        Me.WColor7.Size = New System.Drawing.Size(22, 22)
        Me.WColor7.TabIndex = 160
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 45)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(70, 20)
        Me.Label22.TabIndex = 161
        Me.Label22.Text = "Spectrum"
        '
        'SColor0
        '
        Me.SColor0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SColor0.Location = New System.Drawing.Point(84, 45)
        Me.SColor0.Name = "SColor0"
        Me.SColor0.Size = New System.Drawing.Size(22, 22)
        Me.SColor0.TabIndex = 162
        '
        'SColor1
        '
        Me.SColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SColor1.Location = New System.Drawing.Point(112, 45)
        Me.SColor1.Name = "SColor1"
        Me.SColor1.Size = New System.Drawing.Size(22, 22)
        Me.SColor1.TabIndex = 163
        '
        'SColor2
        '
        Me.SColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SColor2.Location = New System.Drawing.Point(140, 45)
        Me.SColor2.Name = "SColor2"
        Me.SColor2.Size = New System.Drawing.Size(22, 22)
        Me.SColor2.TabIndex = 164
        '
        'SColor3
        '
        Me.SColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SColor3.Location = New System.Drawing.Point(168, 45)
        Me.SColor3.Name = "SColor3"
        Me.SColor3.Size = New System.Drawing.Size(22, 22)
        Me.SColor3.TabIndex = 165
        '
        'SColor4
        '
        Me.SColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SColor4.Location = New System.Drawing.Point(196, 45)
        Me.SColor4.Name = "SColor4"
        Me.SColor4.Size = New System.Drawing.Size(22, 22)
        Me.SColor4.TabIndex = 166
        '
        'SColor5
        '
        Me.SColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SColor5.Location = New System.Drawing.Point(224, 45)
        Me.SColor5.Name = "SColor5"
        Me.SColor5.Size = New System.Drawing.Size(22, 22)
        Me.SColor5.TabIndex = 167
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(8, 72)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(70, 20)
        Me.Label30.TabIndex = 168
        Me.Label30.Text = "Markers"
        '
        'MColor0
        '
        Me.MColor0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MColor0.Location = New System.Drawing.Point(84, 72)
        Me.MColor0.Name = "MColor0"
        Me.MColor0.Size = New System.Drawing.Size(22, 22)
        Me.MColor0.TabIndex = 169
        '
        'MColor1
        '
        Me.MColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MColor1.Location = New System.Drawing.Point(112, 72)
        Me.MColor1.Name = "MColor1"
        Me.MColor1.Size = New System.Drawing.Size(22, 22)
        Me.MColor1.TabIndex = 170
        '
        'MColor2
        '
        Me.MColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MColor2.Location = New System.Drawing.Point(140, 72)
        Me.MColor2.Name = "MColor2"
        Me.MColor2.Size = New System.Drawing.Size(22, 22)
        Me.MColor2.TabIndex = 171
        '
        'MColor3
        '
        Me.MColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MColor3.Location = New System.Drawing.Point(168, 72)
        Me.MColor3.Name = "MColor3"
        Me.MColor3.Size = New System.Drawing.Size(22, 22)
        Me.MColor3.TabIndex = 172
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(8, 99)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(300, 20)
        Me.Label37.TabIndex = 173
        Me.Label37.Text = "Levels (drag)"
        '
        'pictlevel
        '
        Me.pictlevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictlevel.Location = New System.Drawing.Point(8, 124)
        Me.pictlevel.Name = "pictlevel"
        Me.pictlevel.Size = New System.Drawing.Size(300, 30)
        Me.pictlevel.TabStop = False
        '
        'DefaultColors
        '
        Me.DefaultColors.Location = New System.Drawing.Point(8, 159)
        Me.DefaultColors.Name = "DefaultColors"
        Me.DefaultColors.Size = New System.Drawing.Size(90, 24)
        Me.DefaultColors.TabIndex = 174
        Me.DefaultColors.Text = "Defaults"
        Me.DefaultColors.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label21)
        Me.GroupBox11.Controls.Add(Me.WColor0)
        Me.GroupBox11.Controls.Add(Me.WColor1)
        Me.GroupBox11.Controls.Add(Me.WColor2)
        Me.GroupBox11.Controls.Add(Me.WColor3)
        Me.GroupBox11.Controls.Add(Me.WColor4)
        Me.GroupBox11.Controls.Add(Me.WColor5)
        Me.GroupBox11.Controls.Add(Me.WColor6)
        Me.GroupBox11.Controls.Add(Me.WColor7)
        Me.GroupBox11.Controls.Add(Me.Label22)
        Me.GroupBox11.Controls.Add(Me.SColor0)
        Me.GroupBox11.Controls.Add(Me.SColor1)
        Me.GroupBox11.Controls.Add(Me.SColor2)
        Me.GroupBox11.Controls.Add(Me.SColor3)
        Me.GroupBox11.Controls.Add(Me.SColor4)
        Me.GroupBox11.Controls.Add(Me.SColor5)
        Me.GroupBox11.Controls.Add(Me.Label30)
        Me.GroupBox11.Controls.Add(Me.MColor0)
        Me.GroupBox11.Controls.Add(Me.MColor1)
        Me.GroupBox11.Controls.Add(Me.MColor2)
        Me.GroupBox11.Controls.Add(Me.MColor3)
        Me.GroupBox11.Controls.Add(Me.Label37)
        Me.GroupBox11.Controls.Add(Me.pictlevel)
        Me.GroupBox11.Controls.Add(Me.DefaultColors)
        Me.GroupBox11.Location = New System.Drawing.Point(648, 6)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(330, 194)
        Me.GroupBox11.TabIndex = 175
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Waterfall Colours"
        '
        'Check8
        '
        Me.Check8.Location = New System.Drawing.Point(8, 18)
        Me.Check8.Name = "Check8"
        Me.Check8.Size = New System.Drawing.Size(270, 20)
        Me.Check8.TabIndex = 176
        Me.Check8.Text = "Handle the centre frequency"
        Me.Check8.UseVisualStyleBackColor = True
        '
        'Check9
        '
        Me.Check9.Location = New System.Drawing.Point(8, 43)
        Me.Check9.Name = "Check9"
        Me.Check9.Size = New System.Drawing.Size(270, 20)
        Me.Check9.TabIndex = 177
        Me.Check9.Text = "Metric squelch"
        Me.Check9.UseVisualStyleBackColor = True
        '
        'GroupBox23
        '
        Me.GroupBox23.Controls.Add(Me.Check8)
        Me.GroupBox23.Controls.Add(Me.Check9)
        Me.GroupBox23.Location = New System.Drawing.Point(648, 206)
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.Size = New System.Drawing.Size(330, 74)
        Me.GroupBox23.TabIndex = 178
        Me.GroupBox23.TabStop = False
        Me.GroupBox23.Text = "MFSK"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label48)
        Me.TabPage3.Controls.Add(Me.Macrotype)
        Me.TabPage3.Controls.Add(Me.Label49)
        Me.TabPage3.Controls.Add(Me.Combo2)
        Me.TabPage3.Controls.Add(Me.Label50)
        Me.TabPage3.Controls.Add(Me.cmbIOMacros0)
        Me.TabPage3.Controls.Add(Me.cmbIOMacros1)
        Me.TabPage3.Controls.Add(Me.Macroframe1)
        Me.TabPage3.Controls.Add(Me.Macroframe2)
        Me.TabPage3.Controls.Add(Me.Macroframe3)
        Me.TabPage3.Controls.Add(Me.TNCButtons)
        Me.TabPage3.Controls.Add(Me.macroframe)
        Me.TabPage3.Controls.Add(Me.Label53)
        Me.TabPage3.Controls.Add(Me.Combo1)
        Me.TabPage3.Controls.Add(Me.Label54)
        Me.TabPage3.Controls.Add(Me.cmdSave4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(992, 506)
        Me.TabPage3.TabIndex = 179
        Me.TabPage3.Text = "Macros"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(6, 6)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(70, 20)
        Me.Label48.TabIndex = 180
        Me.Label48.Text = "Macro set"
        '
        'Macrotype
        '
        Me.Macrotype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Macrotype.Items.AddRange(New Object() {"Select", "MMVARI", "MMTTY,Fldigi", "Other,TinyFSK,Winkey,nanoIO,Morttyv5", "Dxp38"})
        Me.Macrotype.Location = New System.Drawing.Point(82, 6)
        Me.Macrotype.Name = "Macrotype"
        Me.Macrotype.Size = New System.Drawing.Size(260, 21)
        Me.Macrotype.TabIndex = 181
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(348, 6)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(60, 20)
        Me.Label49.TabIndex = 182
        Me.Label49.Text = "Buttons"
        '
        'Combo2
        '
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo2.Items.AddRange(New Object() {"0", "8", "16", "24"})
        Me.Combo2.Location = New System.Drawing.Point(414, 6)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Size = New System.Drawing.Size(60, 21)
        Me.Combo2.TabIndex = 183
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(480, 6)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(70, 20)
        Me.Label50.TabIndex = 184
        Me.Label50.Text = "Macro file"
        '
        'cmbIOMacros0
        '
        Me.cmbIOMacros0.Location = New System.Drawing.Point(556, 6)
        Me.cmbIOMacros0.Name = "cmbIOMacros0"
        Me.cmbIOMacros0.Size = New System.Drawing.Size(90, 24)
        Me.cmbIOMacros0.TabIndex = 185
        Me.cmbIOMacros0.Text = "Import..."
        Me.cmbIOMacros0.UseVisualStyleBackColor = True
        '
        'cmbIOMacros1
        '
        Me.cmbIOMacros1.Location = New System.Drawing.Point(652, 6)
        Me.cmbIOMacros1.Name = "cmbIOMacros1"
        Me.cmbIOMacros1.Size = New System.Drawing.Size(90, 24)
        Me.cmbIOMacros1.TabIndex = 186
        Me.cmbIOMacros1.Text = "Export..."
        Me.cmbIOMacros1.UseVisualStyleBackColor = True
        '
        'Macroframe1
        '
        Me.Macroframe1.ColumnCount = 8
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe1.Controls.Add(Me.Macro0, 0, 0)
        Me.Macroframe1.Controls.Add(Me.Macro1, 1, 0)
        Me.Macroframe1.Controls.Add(Me.Macro2, 2, 0)
        Me.Macroframe1.Controls.Add(Me.Macro3, 3, 0)
        Me.Macroframe1.Controls.Add(Me.Macro4, 4, 0)
        Me.Macroframe1.Controls.Add(Me.Macro5, 5, 0)
        Me.Macroframe1.Controls.Add(Me.Macro6, 6, 0)
        Me.Macroframe1.Controls.Add(Me.Macro7, 7, 0)
        Me.Macroframe1.Location = New System.Drawing.Point(6, 40)
        Me.Macroframe1.Name = "Macroframe1"
        Me.Macroframe1.RowCount = 1
        Me.Macroframe1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Macroframe1.Size = New System.Drawing.Size(640, 28)
        Me.Macroframe1.TabIndex = 187
        '
        'Macro0
        '
        Me.Macro0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro0.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro0.Name = "Macro0"
        Me.Macro0.TabIndex = 188
        Me.Macro0.Tag = "0"
        Me.Macro0.Text = ""
        Me.Macro0.UseVisualStyleBackColor = True
        '
        'Macro1
        '
        Me.Macro1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro1.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro1.Name = "Macro1"
        Me.Macro1.TabIndex = 189
        Me.Macro1.Tag = "1"
        Me.Macro1.Text = ""
        Me.Macro1.UseVisualStyleBackColor = True
        '
        'Macro2
        '
        Me.Macro2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro2.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro2.Name = "Macro2"
        Me.Macro2.TabIndex = 190
        Me.Macro2.Tag = "2"
        Me.Macro2.Text = ""
        Me.Macro2.UseVisualStyleBackColor = True
        '
        'Macro3
        '
        Me.Macro3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro3.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro3.Name = "Macro3"
        Me.Macro3.TabIndex = 191
        Me.Macro3.Tag = "3"
        Me.Macro3.Text = ""
        Me.Macro3.UseVisualStyleBackColor = True
        '
        'Macro4
        '
        Me.Macro4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro4.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro4.Name = "Macro4"
        Me.Macro4.TabIndex = 192
        Me.Macro4.Tag = "4"
        Me.Macro4.Text = ""
        Me.Macro4.UseVisualStyleBackColor = True
        '
        'Macro5
        '
        Me.Macro5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro5.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro5.Name = "Macro5"
        Me.Macro5.TabIndex = 193
        Me.Macro5.Tag = "5"
        Me.Macro5.Text = ""
        Me.Macro5.UseVisualStyleBackColor = True
        '
        'Macro6
        '
        Me.Macro6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro6.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro6.Name = "Macro6"
        Me.Macro6.TabIndex = 194
        Me.Macro6.Tag = "6"
        Me.Macro6.Text = ""
        Me.Macro6.UseVisualStyleBackColor = True
        '
        'Macro7
        '
        Me.Macro7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro7.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro7.Name = "Macro7"
        Me.Macro7.TabIndex = 195
        Me.Macro7.Tag = "7"
        Me.Macro7.Text = ""
        Me.Macro7.UseVisualStyleBackColor = True
        '
        'Macroframe2
        '
        Me.Macroframe2.ColumnCount = 8
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe2.Controls.Add(Me.Macro8, 0, 0)
        Me.Macroframe2.Controls.Add(Me.Macro9, 1, 0)
        Me.Macroframe2.Controls.Add(Me.Macro10, 2, 0)
        Me.Macroframe2.Controls.Add(Me.Macro11, 3, 0)
        Me.Macroframe2.Controls.Add(Me.Macro12, 4, 0)
        Me.Macroframe2.Controls.Add(Me.Macro13, 5, 0)
        Me.Macroframe2.Controls.Add(Me.Macro14, 6, 0)
        Me.Macroframe2.Controls.Add(Me.Macro15, 7, 0)
        Me.Macroframe2.Location = New System.Drawing.Point(6, 70)
        Me.Macroframe2.Name = "Macroframe2"
        Me.Macroframe2.RowCount = 1
        Me.Macroframe2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Macroframe2.Size = New System.Drawing.Size(640, 28)
        Me.Macroframe2.TabIndex = 196
        '
        'Macro8
        '
        Me.Macro8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro8.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro8.Name = "Macro8"
        Me.Macro8.TabIndex = 197
        Me.Macro8.Tag = "8"
        Me.Macro8.Text = ""
        Me.Macro8.UseVisualStyleBackColor = True
        '
        'Macro9
        '
        Me.Macro9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro9.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro9.Name = "Macro9"
        Me.Macro9.TabIndex = 198
        Me.Macro9.Tag = "9"
        Me.Macro9.Text = ""
        Me.Macro9.UseVisualStyleBackColor = True
        '
        'Macro10
        '
        Me.Macro10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro10.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro10.Name = "Macro10"
        Me.Macro10.TabIndex = 199
        Me.Macro10.Tag = "10"
        Me.Macro10.Text = ""
        Me.Macro10.UseVisualStyleBackColor = True
        '
        'Macro11
        '
        Me.Macro11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro11.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro11.Name = "Macro11"
        Me.Macro11.TabIndex = 200
        Me.Macro11.Tag = "11"
        Me.Macro11.Text = ""
        Me.Macro11.UseVisualStyleBackColor = True
        '
        'Macro12
        '
        Me.Macro12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro12.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro12.Name = "Macro12"
        Me.Macro12.TabIndex = 201
        Me.Macro12.Tag = "12"
        Me.Macro12.Text = ""
        Me.Macro12.UseVisualStyleBackColor = True
        '
        'Macro13
        '
        Me.Macro13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro13.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro13.Name = "Macro13"
        Me.Macro13.TabIndex = 202
        Me.Macro13.Tag = "13"
        Me.Macro13.Text = ""
        Me.Macro13.UseVisualStyleBackColor = True
        '
        'Macro14
        '
        Me.Macro14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro14.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro14.Name = "Macro14"
        Me.Macro14.TabIndex = 203
        Me.Macro14.Tag = "14"
        Me.Macro14.Text = ""
        Me.Macro14.UseVisualStyleBackColor = True
        '
        'Macro15
        '
        Me.Macro15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro15.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro15.Name = "Macro15"
        Me.Macro15.TabIndex = 204
        Me.Macro15.Tag = "15"
        Me.Macro15.Text = ""
        Me.Macro15.UseVisualStyleBackColor = True
        '
        'Macroframe3
        '
        Me.Macroframe3.ColumnCount = 8
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.Macroframe3.Controls.Add(Me.Macro16, 0, 0)
        Me.Macroframe3.Controls.Add(Me.Macro17, 1, 0)
        Me.Macroframe3.Controls.Add(Me.Macro18, 2, 0)
        Me.Macroframe3.Controls.Add(Me.Macro19, 3, 0)
        Me.Macroframe3.Controls.Add(Me.Macro20, 4, 0)
        Me.Macroframe3.Controls.Add(Me.Macro21, 5, 0)
        Me.Macroframe3.Controls.Add(Me.Macro22, 6, 0)
        Me.Macroframe3.Controls.Add(Me.Macro23, 7, 0)
        Me.Macroframe3.Location = New System.Drawing.Point(6, 100)
        Me.Macroframe3.Name = "Macroframe3"
        Me.Macroframe3.RowCount = 1
        Me.Macroframe3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Macroframe3.Size = New System.Drawing.Size(640, 28)
        Me.Macroframe3.TabIndex = 205
        '
        'Macro16
        '
        Me.Macro16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro16.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro16.Name = "Macro16"
        Me.Macro16.TabIndex = 206
        Me.Macro16.Tag = "16"
        Me.Macro16.Text = ""
        Me.Macro16.UseVisualStyleBackColor = True
        '
        'Macro17
        '
        Me.Macro17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro17.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro17.Name = "Macro17"
        Me.Macro17.TabIndex = 207
        Me.Macro17.Tag = "17"
        Me.Macro17.Text = ""
        Me.Macro17.UseVisualStyleBackColor = True
        '
        'Macro18
        '
        Me.Macro18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro18.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro18.Name = "Macro18"
        Me.Macro18.TabIndex = 208
        Me.Macro18.Tag = "18"
        Me.Macro18.Text = ""
        Me.Macro18.UseVisualStyleBackColor = True
        '
        'Macro19
        '
        Me.Macro19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro19.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro19.Name = "Macro19"
        Me.Macro19.TabIndex = 209
        Me.Macro19.Tag = "19"
        Me.Macro19.Text = ""
        Me.Macro19.UseVisualStyleBackColor = True
        '
        'Macro20
        '
        Me.Macro20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro20.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro20.Name = "Macro20"
        Me.Macro20.TabIndex = 210
        Me.Macro20.Tag = "20"
        Me.Macro20.Text = ""
        Me.Macro20.UseVisualStyleBackColor = True
        '
        'Macro21
        '
        Me.Macro21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro21.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro21.Name = "Macro21"
        Me.Macro21.TabIndex = 211
        Me.Macro21.Tag = "21"
        Me.Macro21.Text = ""
        Me.Macro21.UseVisualStyleBackColor = True
        '
        'Macro22
        '
        Me.Macro22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro22.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro22.Name = "Macro22"
        Me.Macro22.TabIndex = 212
        Me.Macro22.Tag = "22"
        Me.Macro22.Text = ""
        Me.Macro22.UseVisualStyleBackColor = True
        '
        'Macro23
        '
        Me.Macro23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro23.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro23.Name = "Macro23"
        Me.Macro23.TabIndex = 213
        Me.Macro23.Tag = "23"
        Me.Macro23.Text = ""
        Me.Macro23.UseVisualStyleBackColor = True
        '
        'TNCButtons
        '
        Me.TNCButtons.ColumnCount = 3
        Me.TNCButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TNCButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TNCButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TNCButtons.Controls.Add(Me.Macro24, 0, 0)
        Me.TNCButtons.Controls.Add(Me.Macro25, 1, 0)
        Me.TNCButtons.Controls.Add(Me.Macro26, 2, 0)
        Me.TNCButtons.Location = New System.Drawing.Point(6, 130)
        Me.TNCButtons.Name = "TNCButtons"
        Me.TNCButtons.RowCount = 1
        Me.TNCButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TNCButtons.Size = New System.Drawing.Size(240, 28)
        Me.TNCButtons.TabIndex = 214
        '
        'Macro24
        '
        Me.Macro24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro24.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro24.Name = "Macro24"
        Me.Macro24.TabIndex = 215
        Me.Macro24.Tag = "24"
        Me.Macro24.Text = "TX"
        Me.Macro24.UseVisualStyleBackColor = True
        '
        'Macro25
        '
        Me.Macro25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro25.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro25.Name = "Macro25"
        Me.Macro25.TabIndex = 216
        Me.Macro25.Tag = "25"
        Me.Macro25.Text = "RX"
        Me.Macro25.UseVisualStyleBackColor = True
        '
        'Macro26
        '
        Me.Macro26.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Macro26.Margin = New System.Windows.Forms.Padding(1)
        Me.Macro26.Name = "Macro26"
        Me.Macro26.TabIndex = 217
        Me.Macro26.Tag = "26"
        Me.Macro26.Text = "ESC"
        Me.Macro26.UseVisualStyleBackColor = True
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(8, 18)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(60, 20)
        Me.Label51.TabIndex = 218
        Me.Label51.Text = "Caption"
        '
        'MacroCaption
        '
        Me.MacroCaption.Location = New System.Drawing.Point(74, 18)
        Me.MacroCaption.Name = "MacroCaption"
        Me.MacroCaption.Size = New System.Drawing.Size(120, 20)
        Me.MacroCaption.TabIndex = 219
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(8, 43)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(60, 20)
        Me.Label52.TabIndex = 220
        Me.Label52.Text = "Macro"
        '
        'Macrotext
        '
        Me.Macrotext.Location = New System.Drawing.Point(74, 43)
        Me.Macrotext.Multiline = True
        Me.Macrotext.Name = "Macrotext"
        Me.Macrotext.Size = New System.Drawing.Size(560, 60)
        Me.Macrotext.TabIndex = 221
        '
        'Macrosave
        '
        Me.Macrosave.Location = New System.Drawing.Point(8, 108)
        Me.Macrosave.Name = "Macrosave"
        Me.Macrosave.Size = New System.Drawing.Size(100, 24)
        Me.Macrosave.TabIndex = 222
        Me.Macrosave.Text = "Save Macro"
        Me.Macrosave.UseVisualStyleBackColor = True
        '
        'macroframe
        '
        Me.macroframe.Controls.Add(Me.Label51)
        Me.macroframe.Controls.Add(Me.MacroCaption)
        Me.macroframe.Controls.Add(Me.Label52)
        Me.macroframe.Controls.Add(Me.Macrotext)
        Me.macroframe.Controls.Add(Me.Macrosave)
        Me.macroframe.Location = New System.Drawing.Point(6, 165)
        Me.macroframe.Name = "macroframe"
        Me.macroframe.Size = New System.Drawing.Size(660, 143)
        Me.macroframe.TabIndex = 223
        Me.macroframe.TabStop = False
        Me.macroframe.Text = "Edit Macro"
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(690, 165)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(250, 20)
        Me.Label53.TabIndex = 224
        Me.Label53.Text = "Keywords (double-click to insert)"
        '
        'Combo1
        '
        Me.Combo1.Location = New System.Drawing.Point(690, 187)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(250, 240)
        Me.Combo1.TabIndex = 225
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(6, 316)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(600, 20)
        Me.Label54.TabIndex = 226
        Me.Label54.Text = "Right-click a macro button on the Digital Interface to edit it here."
        '
        'cmdSave4
        '
        Me.cmdSave4.Location = New System.Drawing.Point(880, 476)
        Me.cmdSave4.Name = "cmdSave4"
        Me.cmdSave4.Size = New System.Drawing.Size(90, 24)
        Me.cmdSave4.TabIndex = 227
        Me.cmdSave4.Text = "Save"
        Me.cmdSave4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Frame14)
        Me.TabPage5.Controls.Add(Me.GroupBox35)
        Me.TabPage5.Controls.Add(Me.GroupBox36)
        Me.TabPage5.Controls.Add(Me.GroupBox37)
        Me.TabPage5.Controls.Add(Me.GroupBox39)
        Me.TabPage5.Controls.Add(Me.GroupBox38)
        Me.TabPage5.Controls.Add(Me.GroupBox40)
        Me.TabPage5.Controls.Add(Me.GroupBox41)
        Me.TabPage5.Controls.Add(Me.GroupBox42)
        Me.TabPage5.Controls.Add(Me.GroupBox43)
        Me.TabPage5.Controls.Add(Me.GroupBox44)
        Me.TabPage5.Controls.Add(Me.cmdSave6)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(992, 506)
        Me.TabPage5.TabIndex = 228
        Me.TabPage5.Text = "DXP38"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Label68
        '
        Me.Label68.Location = New System.Drawing.Point(8, 18)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(60, 20)
        Me.Label68.TabIndex = 229
        Me.Label68.Text = "Delay"
        '
        'txtPTTDelay
        '
        Me.txtPTTDelay.Location = New System.Drawing.Point(74, 18)
        Me.txtPTTDelay.Name = "txtPTTDelay"
        Me.txtPTTDelay.Size = New System.Drawing.Size(50, 20)
        Me.txtPTTDelay.TabIndex = 230
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(130, 18)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(60, 20)
        Me.Label71.TabIndex = 231
        Me.Label71.Text = "x 10 ms"
        '
        'Frame14
        '
        Me.Frame14.Controls.Add(Me.Label68)
        Me.Frame14.Controls.Add(Me.txtPTTDelay)
        Me.Frame14.Controls.Add(Me.Label71)
        Me.Frame14.Location = New System.Drawing.Point(6, 6)
        Me.Frame14.Name = "Frame14"
        Me.Frame14.Size = New System.Drawing.Size(300, 49)
        Me.Frame14.TabIndex = 232
        Me.Frame14.TabStop = False
        Me.Frame14.Text = "PTT Delay"
        '
        'Label69
        '
        Me.Label69.Location = New System.Drawing.Point(8, 18)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(60, 20)
        Me.Label69.TabIndex = 233
        Me.Label69.Text = "Delay"
        '
        'txtPTTOffDelay
        '
        Me.txtPTTOffDelay.Location = New System.Drawing.Point(74, 18)
        Me.txtPTTOffDelay.Name = "txtPTTOffDelay"
        Me.txtPTTOffDelay.Size = New System.Drawing.Size(50, 20)
        Me.txtPTTOffDelay.TabIndex = 234
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(130, 18)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(60, 20)
        Me.Label72.TabIndex = 235
        Me.Label72.Text = "x 10 ms"
        '
        'GroupBox35
        '
        Me.GroupBox35.Controls.Add(Me.Label69)
        Me.GroupBox35.Controls.Add(Me.txtPTTOffDelay)
        Me.GroupBox35.Controls.Add(Me.Label72)
        Me.GroupBox35.Location = New System.Drawing.Point(6, 61)
        Me.GroupBox35.Name = "GroupBox35"
        Me.GroupBox35.Size = New System.Drawing.Size(300, 49)
        Me.GroupBox35.TabIndex = 236
        Me.GroupBox35.TabStop = False
        Me.GroupBox35.Text = "PTT Off Delay"
        '
        'Label70
        '
        Me.Label70.Location = New System.Drawing.Point(8, 18)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(60, 20)
        Me.Label70.TabIndex = 237
        Me.Label70.Text = "Level"
        '
        'txtSquelchLevel
        '
        Me.txtSquelchLevel.Location = New System.Drawing.Point(74, 18)
        Me.txtSquelchLevel.Name = "txtSquelchLevel"
        Me.txtSquelchLevel.Size = New System.Drawing.Size(50, 20)
        Me.txtSquelchLevel.TabIndex = 238
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(130, 18)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(60, 20)
        Me.Label73.TabIndex = 239
        Me.Label73.Text = "0 - 99"
        '
        'GroupBox36
        '
        Me.GroupBox36.Controls.Add(Me.Label70)
        Me.GroupBox36.Controls.Add(Me.txtSquelchLevel)
        Me.GroupBox36.Controls.Add(Me.Label73)
        Me.GroupBox36.Location = New System.Drawing.Point(6, 116)
        Me.GroupBox36.Name = "GroupBox36"
        Me.GroupBox36.Size = New System.Drawing.Size(300, 49)
        Me.GroupBox36.TabIndex = 240
        Me.GroupBox36.TabStop = False
        Me.GroupBox36.Text = "Squelch"
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(8, 18)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(60, 20)
        Me.Label74.TabIndex = 241
        Me.Label74.Text = "Mark"
        '
        'DXP38MarkFreq
        '
        Me.DXP38MarkFreq.Location = New System.Drawing.Point(74, 18)
        Me.DXP38MarkFreq.Name = "DXP38MarkFreq"
        Me.DXP38MarkFreq.Size = New System.Drawing.Size(60, 20)
        Me.DXP38MarkFreq.TabIndex = 242
        '
        'Label75
        '
        Me.Label75.Location = New System.Drawing.Point(8, 43)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(60, 20)
        Me.Label75.TabIndex = 243
        Me.Label75.Text = "Space"
        '
        'DXP38SpaceFreq
        '
        Me.DXP38SpaceFreq.Location = New System.Drawing.Point(74, 43)
        Me.DXP38SpaceFreq.Name = "DXP38SpaceFreq"
        Me.DXP38SpaceFreq.Size = New System.Drawing.Size(60, 20)
        Me.DXP38SpaceFreq.TabIndex = 244
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(8, 68)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(60, 20)
        Me.Label76.TabIndex = 245
        Me.Label76.Text = "Shift"
        '
        'DXP38Shift
        '
        Me.DXP38Shift.Location = New System.Drawing.Point(74, 68)
        Me.DXP38Shift.Name = "DXP38Shift"
        Me.DXP38Shift.Size = New System.Drawing.Size(60, 20)
        Me.DXP38Shift.TabIndex = 246
        '
        'DXP38NorInvTones0
        '
        Me.DXP38NorInvTones0.Location = New System.Drawing.Point(8, 93)
        Me.DXP38NorInvTones0.Name = "DXP38NorInvTones0"
        Me.DXP38NorInvTones0.Size = New System.Drawing.Size(90, 20)
        Me.DXP38NorInvTones0.TabIndex = 247
        Me.DXP38NorInvTones0.Text = "Normal"
        Me.DXP38NorInvTones0.UseVisualStyleBackColor = True
        '
        'DXP38NorInvTones1
        '
        Me.DXP38NorInvTones1.Location = New System.Drawing.Point(104, 93)
        Me.DXP38NorInvTones1.Name = "DXP38NorInvTones1"
        Me.DXP38NorInvTones1.Size = New System.Drawing.Size(90, 20)
        Me.DXP38NorInvTones1.TabIndex = 248
        Me.DXP38NorInvTones1.Text = "Inverted"
        Me.DXP38NorInvTones1.UseVisualStyleBackColor = True
        '
        'GroupBox37
        '
        Me.GroupBox37.Controls.Add(Me.Label74)
        Me.GroupBox37.Controls.Add(Me.DXP38MarkFreq)
        Me.GroupBox37.Controls.Add(Me.Label75)
        Me.GroupBox37.Controls.Add(Me.DXP38SpaceFreq)
        Me.GroupBox37.Controls.Add(Me.Label76)
        Me.GroupBox37.Controls.Add(Me.DXP38Shift)
        Me.GroupBox37.Controls.Add(Me.DXP38NorInvTones0)
        Me.GroupBox37.Controls.Add(Me.DXP38NorInvTones1)
        Me.GroupBox37.Location = New System.Drawing.Point(6, 171)
        Me.GroupBox37.Name = "GroupBox37"
        Me.GroupBox37.Size = New System.Drawing.Size(300, 124)
        Me.GroupBox37.TabIndex = 249
        Me.GroupBox37.TabStop = False
        Me.GroupBox37.Text = "Tones"
        '
        'cmbFilterWidth
        '
        Me.cmbFilterWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterWidth.Items.AddRange(New Object() {"Narrow 55 Hz", "Mid 75 Hz", "Wide 100 Hz"})
        Me.cmbFilterWidth.Location = New System.Drawing.Point(8, 18)
        Me.cmbFilterWidth.Name = "cmbFilterWidth"
        Me.cmbFilterWidth.Size = New System.Drawing.Size(200, 21)
        Me.cmbFilterWidth.TabIndex = 250
        '
        'GroupBox39
        '
        Me.GroupBox39.Controls.Add(Me.cmbFilterWidth)
        Me.GroupBox39.Location = New System.Drawing.Point(320, 6)
        Me.GroupBox39.Name = "GroupBox39"
        Me.GroupBox39.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox39.TabIndex = 251
        Me.GroupBox39.TabStop = False
        Me.GroupBox39.Text = "Filter Width"
        '
        'cmbDXP38BaudRate
        '
        Me.cmbDXP38BaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDXP38BaudRate.Items.AddRange(New Object() {"45.45", "50", "56.88", "74.2", "100", "110"})
        Me.cmbDXP38BaudRate.Location = New System.Drawing.Point(8, 18)
        Me.cmbDXP38BaudRate.Name = "cmbDXP38BaudRate"
        Me.cmbDXP38BaudRate.Size = New System.Drawing.Size(200, 21)
        Me.cmbDXP38BaudRate.TabIndex = 252
        '
        'GroupBox38
        '
        Me.GroupBox38.Controls.Add(Me.cmbDXP38BaudRate)
        Me.GroupBox38.Location = New System.Drawing.Point(320, 62)
        Me.GroupBox38.Name = "GroupBox38"
        Me.GroupBox38.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox38.TabIndex = 253
        Me.GroupBox38.TabStop = False
        Me.GroupBox38.Text = "Baud Rate"
        '
        'cmbDXP38RFGain
        '
        Me.cmbDXP38RFGain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDXP38RFGain.Items.AddRange(New Object() {"0 dB", "+6 dB", "+12 dB"})
        Me.cmbDXP38RFGain.Location = New System.Drawing.Point(8, 18)
        Me.cmbDXP38RFGain.Name = "cmbDXP38RFGain"
        Me.cmbDXP38RFGain.Size = New System.Drawing.Size(200, 21)
        Me.cmbDXP38RFGain.TabIndex = 254
        '
        'GroupBox40
        '
        Me.GroupBox40.Controls.Add(Me.cmbDXP38RFGain)
        Me.GroupBox40.Location = New System.Drawing.Point(320, 118)
        Me.GroupBox40.Name = "GroupBox40"
        Me.GroupBox40.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox40.TabIndex = 255
        Me.GroupBox40.TabStop = False
        Me.GroupBox40.Text = "RF Gain"
        '
        'cmbDXP38USOS
        '
        Me.cmbDXP38USOS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDXP38USOS.Items.AddRange(New Object() {"On", "Off"})
        Me.cmbDXP38USOS.Location = New System.Drawing.Point(8, 18)
        Me.cmbDXP38USOS.Name = "cmbDXP38USOS"
        Me.cmbDXP38USOS.Size = New System.Drawing.Size(200, 21)
        Me.cmbDXP38USOS.TabIndex = 256
        '
        'GroupBox41
        '
        Me.GroupBox41.Controls.Add(Me.cmbDXP38USOS)
        Me.GroupBox41.Location = New System.Drawing.Point(320, 174)
        Me.GroupBox41.Name = "GroupBox41"
        Me.GroupBox41.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox41.TabIndex = 257
        Me.GroupBox41.TabStop = False
        Me.GroupBox41.Text = "Unshift on Space"
        '
        'cmbDXP38FSKPolarity
        '
        Me.cmbDXP38FSKPolarity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDXP38FSKPolarity.Items.AddRange(New Object() {"Normal", "Reverse"})
        Me.cmbDXP38FSKPolarity.Location = New System.Drawing.Point(8, 18)
        Me.cmbDXP38FSKPolarity.Name = "cmbDXP38FSKPolarity"
        Me.cmbDXP38FSKPolarity.Size = New System.Drawing.Size(200, 21)
        Me.cmbDXP38FSKPolarity.TabIndex = 258
        '
        'GroupBox42
        '
        Me.GroupBox42.Controls.Add(Me.cmbDXP38FSKPolarity)
        Me.GroupBox42.Location = New System.Drawing.Point(634, 6)
        Me.GroupBox42.Name = "GroupBox42"
        Me.GroupBox42.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox42.TabIndex = 259
        Me.GroupBox42.TabStop = False
        Me.GroupBox42.Text = "FSK Polarity"
        '
        'cmbDXP38Echo
        '
        Me.cmbDXP38Echo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDXP38Echo.Items.AddRange(New Object() {"On", "Off"})
        Me.cmbDXP38Echo.Location = New System.Drawing.Point(8, 18)
        Me.cmbDXP38Echo.Name = "cmbDXP38Echo"
        Me.cmbDXP38Echo.Size = New System.Drawing.Size(200, 21)
        Me.cmbDXP38Echo.TabIndex = 260
        '
        'GroupBox43
        '
        Me.GroupBox43.Controls.Add(Me.cmbDXP38Echo)
        Me.GroupBox43.Location = New System.Drawing.Point(634, 62)
        Me.GroupBox43.Name = "GroupBox43"
        Me.GroupBox43.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox43.TabIndex = 261
        Me.GroupBox43.TabStop = False
        Me.GroupBox43.Text = "Echo"
        '
        'cmbDXP38TuningInd
        '
        Me.cmbDXP38TuningInd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDXP38TuningInd.Items.AddRange(New Object() {"On", "Off"})
        Me.cmbDXP38TuningInd.Location = New System.Drawing.Point(8, 18)
        Me.cmbDXP38TuningInd.Name = "cmbDXP38TuningInd"
        Me.cmbDXP38TuningInd.Size = New System.Drawing.Size(100, 21)
        Me.cmbDXP38TuningInd.TabIndex = 262
        '
        'cmbDXP38TuningindCenter
        '
        Me.cmbDXP38TuningindCenter.Location = New System.Drawing.Point(114, 18)
        Me.cmbDXP38TuningindCenter.Name = "cmbDXP38TuningindCenter"
        Me.cmbDXP38TuningindCenter.Size = New System.Drawing.Size(70, 21)
        Me.cmbDXP38TuningindCenter.TabIndex = 263
        '
        'GroupBox44
        '
        Me.GroupBox44.Controls.Add(Me.cmbDXP38TuningInd)
        Me.GroupBox44.Controls.Add(Me.cmbDXP38TuningindCenter)
        Me.GroupBox44.Location = New System.Drawing.Point(634, 118)
        Me.GroupBox44.Name = "GroupBox44"
        Me.GroupBox44.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox44.TabIndex = 264
        Me.GroupBox44.TabStop = False
        Me.GroupBox44.Text = "Tuning Indicator"
        '
        'cmdSave6
        '
        Me.cmdSave6.Location = New System.Drawing.Point(880, 476)
        Me.cmdSave6.Name = "cmdSave6"
        Me.cmdSave6.Size = New System.Drawing.Size(90, 24)
        Me.cmdSave6.TabIndex = 265
        Me.cmdSave6.Text = "Save"
        Me.cmdSave6.UseVisualStyleBackColor = True
        '
        'DigitalSetupWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 540)
        Me.Controls.Add(Me.SSTab1)
        Me.Name = "DigitalSetupWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Digital Setup"
        CType(Me.SquelchLev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AFCSlider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Slider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictlevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox44.ResumeLayout(False)
        Me.GroupBox44.PerformLayout()
        Me.GroupBox43.ResumeLayout(False)
        Me.GroupBox43.PerformLayout()
        Me.GroupBox42.ResumeLayout(False)
        Me.GroupBox42.PerformLayout()
        Me.GroupBox41.ResumeLayout(False)
        Me.GroupBox41.PerformLayout()
        Me.GroupBox40.ResumeLayout(False)
        Me.GroupBox40.PerformLayout()
        Me.GroupBox38.ResumeLayout(False)
        Me.GroupBox38.PerformLayout()
        Me.GroupBox39.ResumeLayout(False)
        Me.GroupBox39.PerformLayout()
        Me.GroupBox37.ResumeLayout(False)
        Me.GroupBox37.PerformLayout()
        Me.GroupBox36.ResumeLayout(False)
        Me.GroupBox36.PerformLayout()
        Me.GroupBox35.ResumeLayout(False)
        Me.GroupBox35.PerformLayout()
        Me.Frame14.ResumeLayout(False)
        Me.Frame14.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.macroframe.ResumeLayout(False)
        Me.macroframe.PerformLayout()
        Me.TNCButtons.ResumeLayout(False)
        Me.Macroframe3.ResumeLayout(False)
        Me.Macroframe2.ResumeLayout(False)
        Me.Macroframe1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox23.ResumeLayout(False)
        Me.GroupBox23.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox25.ResumeLayout(False)
        Me.GroupBox25.PerformLayout()
        Me.GroupBox27.ResumeLayout(False)
        Me.GroupBox27.PerformLayout()
        Me.GroupBox26.ResumeLayout(False)
        Me.GroupBox26.PerformLayout()
        Me.GroupBox24.ResumeLayout(False)
        Me.GroupBox24.PerformLayout()
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox21.ResumeLayout(False)
        Me.GroupBox21.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.MMVARIPanes.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox46.ResumeLayout(False)
        Me.GroupBox46.PerformLayout()
        Me.GroupBox34.ResumeLayout(False)
        Me.GroupBox34.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.SSTab1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
