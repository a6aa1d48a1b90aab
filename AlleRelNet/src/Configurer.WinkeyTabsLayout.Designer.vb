Namespace AlleRel.Net
Partial Class Configurer
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configurer))
        '
        'Rtty2BaudRate
        '
        Me.Rtty2BaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty2BaudRate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty2BaudRate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty2BaudRate.Items.AddRange(New Object() {"110", "300", "1200", "2400", "4800", "9600", "19200", "38400", "56000", "128000", "256000"})
        Me.Rtty2BaudRate.Location = New System.Drawing.Point(8, 68)
        Me.Rtty2BaudRate.Name = "Rtty2BaudRate"
        Me.Rtty2BaudRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty2BaudRate.Size = New System.Drawing.Size(80, 22)
        Me.Rtty2BaudRate.TabIndex = 43
        Me.ToolTip1.SetToolTip(Me.Rtty2BaudRate, "Com port speed (not needed for Soundcard interface)")
        '
        'Rtty2Parity
        '
        Me.Rtty2Parity.AccessibleName = "Di-2 Parity"
        Me.Rtty2Parity.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty2Parity.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty2Parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty2Parity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty2Parity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty2Parity.Items.AddRange(New Object() {"E", "M", "N", "O", "S"})
        Me.Rtty2Parity.Location = New System.Drawing.Point(8, 106)
        Me.Rtty2Parity.Name = "Rtty2Parity"
        Me.Rtty2Parity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty2Parity.Size = New System.Drawing.Size(80, 22)
        Me.Rtty2Parity.TabIndex = 42
        Me.ToolTip1.SetToolTip(Me.Rtty2Parity, "Com port parity (not needed for Soundcard interface)")
        '
        'Rtty2StopBits
        '
        Me.Rtty2StopBits.AccessibleName = "DI-2 Stop Bits"
        Me.Rtty2StopBits.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty2StopBits.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty2StopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty2StopBits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty2StopBits.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty2StopBits.Items.AddRange(New Object() {"1", "1.5", "2"})
        Me.Rtty2StopBits.Location = New System.Drawing.Point(8, 181)
        Me.Rtty2StopBits.Name = "Rtty2StopBits"
        Me.Rtty2StopBits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty2StopBits.Size = New System.Drawing.Size(80, 22)
        Me.Rtty2StopBits.TabIndex = 41
        Me.ToolTip1.SetToolTip(Me.Rtty2StopBits, "Com port Stop bits (not needed for Soundcard interface)")
        '
        'Rtty2DataBits
        '
        Me.Rtty2DataBits.AccessibleName = "Di-2 Data Bits"
        Me.Rtty2DataBits.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty2DataBits.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty2DataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty2DataBits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty2DataBits.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty2DataBits.Items.AddRange(New Object() {"4", "5", "6", "7", "8"})
        Me.Rtty2DataBits.Location = New System.Drawing.Point(8, 144)
        Me.Rtty2DataBits.Name = "Rtty2DataBits"
        Me.Rtty2DataBits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty2DataBits.Size = New System.Drawing.Size(80, 22)
        Me.Rtty2DataBits.TabIndex = 40
        Me.ToolTip1.SetToolTip(Me.Rtty2DataBits, "Com port data bits (not needed for Soundcard interface)")
        '
        'Rtty1FlowCtrl
        '
        Me.Rtty1FlowCtrl.AccessibleName = "DI-1 Flow"
        Me.Rtty1FlowCtrl.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty1FlowCtrl.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty1FlowCtrl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty1FlowCtrl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty1FlowCtrl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty1FlowCtrl.Items.AddRange(New Object() {"None", "Xon/Xoff", "RTS", "Xon/RTS"})
        Me.Rtty1FlowCtrl.Location = New System.Drawing.Point(10, 218)
        Me.Rtty1FlowCtrl.Name = "Rtty1FlowCtrl"
        Me.Rtty1FlowCtrl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty1FlowCtrl.Size = New System.Drawing.Size(80, 22)
        Me.Rtty1FlowCtrl.TabIndex = 64
        Me.ToolTip1.SetToolTip(Me.Rtty1FlowCtrl, "Com port Flow control (not needed for Soundcard interface)")
        '
        'Rtty1DataBits
        '
        Me.Rtty1DataBits.AccessibleName = "DI-1 Data Bits"
        Me.Rtty1DataBits.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty1DataBits.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty1DataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty1DataBits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty1DataBits.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty1DataBits.Items.AddRange(New Object() {"4", "5", "6", "7", "8"})
        Me.Rtty1DataBits.Location = New System.Drawing.Point(10, 144)
        Me.Rtty1DataBits.Name = "Rtty1DataBits"
        Me.Rtty1DataBits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty1DataBits.Size = New System.Drawing.Size(80, 22)
        Me.Rtty1DataBits.TabIndex = 55
        Me.ToolTip1.SetToolTip(Me.Rtty1DataBits, "Com port data bits (not needed for Soundcard interface)")
        '
        'Rtty1StopBits
        '
        Me.Rtty1StopBits.AccessibleName = "Di-1 Stop Bits"
        Me.Rtty1StopBits.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty1StopBits.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty1StopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty1StopBits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty1StopBits.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty1StopBits.Items.AddRange(New Object() {"1", "1.5", "2"})
        Me.Rtty1StopBits.Location = New System.Drawing.Point(10, 181)
        Me.Rtty1StopBits.Name = "Rtty1StopBits"
        Me.Rtty1StopBits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty1StopBits.Size = New System.Drawing.Size(80, 22)
        Me.Rtty1StopBits.TabIndex = 54
        Me.ToolTip1.SetToolTip(Me.Rtty1StopBits, "Com port Stop bits (not needed for Soundcard interface)")
        '
        'Rtty1Parity
        '
        Me.Rtty1Parity.AccessibleName = "DI-1 Parity"
        Me.Rtty1Parity.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty1Parity.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty1Parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty1Parity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty1Parity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty1Parity.Items.AddRange(New Object() {"E", "M", "N", "O", "S"})
        Me.Rtty1Parity.Location = New System.Drawing.Point(10, 106)
        Me.Rtty1Parity.Name = "Rtty1Parity"
        Me.Rtty1Parity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty1Parity.Size = New System.Drawing.Size(80, 22)
        Me.Rtty1Parity.TabIndex = 53
        Me.ToolTip1.SetToolTip(Me.Rtty1Parity, "Com port parity (not needed for Soundcard interface)")
        '
        'Rtty1BaudRate
        '
        Me.Rtty1BaudRate.AccessibleName = "DI-1 Speed"
        Me.Rtty1BaudRate.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty1BaudRate.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty1BaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty1BaudRate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty1BaudRate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty1BaudRate.Items.AddRange(New Object() {"110", "300", "1200", "2400", "4800", "9600", "19200", "38400", "56000", "128000", "256000"})
        Me.Rtty1BaudRate.Location = New System.Drawing.Point(10, 68)
        Me.Rtty1BaudRate.Name = "Rtty1BaudRate"
        Me.Rtty1BaudRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty1BaudRate.Size = New System.Drawing.Size(80, 22)
        Me.Rtty1BaudRate.TabIndex = 52
        Me.ToolTip1.SetToolTip(Me.Rtty1BaudRate, "Com port speed (not needed for Soundcard interface)")
        '
        'PaintFakeCaretMode
        '
        Me.PaintFakeCaretMode.BackColor = System.Drawing.SystemColors.Control
        Me.PaintFakeCaretMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.PaintFakeCaretMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaintFakeCaretMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PaintFakeCaretMode.Location = New System.Drawing.Point(16, 329)
        Me.PaintFakeCaretMode.Name = "PaintFakeCaretMode"
        Me.PaintFakeCaretMode.Size = New System.Drawing.Size(305, 25)
        Me.PaintFakeCaretMode.TabIndex = 21
        Me.PaintFakeCaretMode.Text = "Show text cursor position in inactive EntryWindow"
        Me.ToolTip1.SetToolTip(Me.PaintFakeCaretMode, resources.GetString("PaintFakeCaretMode.ToolTip"))
        Me.PaintFakeCaretMode.UseVisualStyleBackColor = False
        '
        'BroadcastExternalLookupCheckBox
        '
        Me.BroadcastExternalLookupCheckBox.AutoSize = True
        Me.BroadcastExternalLookupCheckBox.Location = New System.Drawing.Point(6, 272)
        Me.BroadcastExternalLookupCheckBox.Name = "BroadcastExternalLookupCheckBox"
        Me.BroadcastExternalLookupCheckBox.Size = New System.Drawing.Size(143, 18)
        Me.BroadcastExternalLookupCheckBox.TabIndex = 19
        Me.BroadcastExternalLookupCheckBox.Text = "External Callsign Lookup"
        Me.ToolTip1.SetToolTip(Me.BroadcastExternalLookupCheckBox, "QSO Time, Call, Freq, etc.")
        Me.BroadcastExternalLookupCheckBox.UseVisualStyleBackColor = True
        '
        'EnableWinkeyRTTY1
        '
        Me.EnableWinkeyRTTY1.AutoSize = True
        Me.EnableWinkeyRTTY1.Location = New System.Drawing.Point(17, 23)
        Me.EnableWinkeyRTTY1.Name = "EnableWinkeyRTTY1"
        Me.EnableWinkeyRTTY1.Size = New System.Drawing.Size(187, 18)
        Me.EnableWinkeyRTTY1.TabIndex = 0
        Me.EnableWinkeyRTTY1.Text = "Enable RTTY Mode using Winkey "
        Me.ToolTip1.SetToolTip(Me.EnableWinkeyRTTY1, "For use on Winkey's with versions higher than 3.1.11c")
        Me.EnableWinkeyRTTY1.UseVisualStyleBackColor = True
        '
        'EnableWinkeyRTTY2
        '
        Me.EnableWinkeyRTTY2.AutoSize = True
        Me.EnableWinkeyRTTY2.Location = New System.Drawing.Point(13, 69)
        Me.EnableWinkeyRTTY2.Name = "EnableWinkeyRTTY2"
        Me.EnableWinkeyRTTY2.Size = New System.Drawing.Size(230, 18)
        Me.EnableWinkeyRTTY2.TabIndex = 5
        Me.EnableWinkeyRTTY2.Text = "Enable RTTY Mode using Winkey on Port 2"
        Me.ToolTip1.SetToolTip(Me.EnableWinkeyRTTY2, "For use on Winkey's with versions higher than 3.1.11c")
        Me.EnableWinkeyRTTY2.UseVisualStyleBackColor = True
        Me.EnableWinkeyRTTY2.Visible = False
        '
        'WSJTJTDXCommandLineParams2
        '
        Me.WSJTJTDXCommandLineParams2.AcceptsReturn = True
        Me.WSJTJTDXCommandLineParams2.AccessibleName = "DI-1 WSJT/JTDX Path"
        Me.WSJTJTDXCommandLineParams2.BackColor = System.Drawing.SystemColors.Window
        Me.WSJTJTDXCommandLineParams2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WSJTJTDXCommandLineParams2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WSJTJTDXCommandLineParams2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WSJTJTDXCommandLineParams2.Location = New System.Drawing.Point(417, 75)
        Me.WSJTJTDXCommandLineParams2.MaxLength = 0
        Me.WSJTJTDXCommandLineParams2.Name = "WSJTJTDXCommandLineParams2"
        Me.WSJTJTDXCommandLineParams2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WSJTJTDXCommandLineParams2.Size = New System.Drawing.Size(164, 20)
        Me.WSJTJTDXCommandLineParams2.TabIndex = 269
        Me.WSJTJTDXCommandLineParams2.Tag = "0"
        Me.ToolTip1.SetToolTip(Me.WSJTJTDXCommandLineParams2, "This field it to allow users enter in their own command line params when loading" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "WSJT or JTDX u" & _
                "sed on Radio 2. If none are entered the Default of forEW2 will be used.")
        '
        'WSJTJTDXCommandLineParams1
        '
        Me.WSJTJTDXCommandLineParams1.AcceptsReturn = True
        Me.WSJTJTDXCommandLineParams1.AccessibleName = "DI-1 WSJT/JTDX Path"
        Me.WSJTJTDXCommandLineParams1.BackColor = System.Drawing.SystemColors.Window
        Me.WSJTJTDXCommandLineParams1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WSJTJTDXCommandLineParams1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WSJTJTDXCommandLineParams1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WSJTJTDXCommandLineParams1.Location = New System.Drawing.Point(417, 33)
        Me.WSJTJTDXCommandLineParams1.MaxLength = 0
        Me.WSJTJTDXCommandLineParams1.Name = "WSJTJTDXCommandLineParams1"
        Me.WSJTJTDXCommandLineParams1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WSJTJTDXCommandLineParams1.Size = New System.Drawing.Size(164, 20)
        Me.WSJTJTDXCommandLineParams1.TabIndex = 268
        Me.WSJTJTDXCommandLineParams1.Tag = "0"
        Me.ToolTip1.SetToolTip(Me.WSJTJTDXCommandLineParams1, "This field it to allow users enter in their own command line params when loading" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "WSJT or JTDX. If n" & _
                "one are entered the Default of forEW1 will be used.")
        '
        'txtWSJTJTDXPath1
        '
        Me.txtWSJTJTDXPath1.AcceptsReturn = True
        Me.txtWSJTJTDXPath1.AccessibleName = "DI-1 WSJT/JTDX Path"
        Me.txtWSJTJTDXPath1.BackColor = System.Drawing.SystemColors.Window
        Me.txtWSJTJTDXPath1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWSJTJTDXPath1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWSJTJTDXPath1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWSJTJTDXPath1.Location = New System.Drawing.Point(8, 33)
        Me.txtWSJTJTDXPath1.MaxLength = 0
        Me.txtWSJTJTDXPath1.Name = "txtWSJTJTDXPath1"
        Me.txtWSJTJTDXPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWSJTJTDXPath1.Size = New System.Drawing.Size(319, 20)
        Me.txtWSJTJTDXPath1.TabIndex = 263
        Me.txtWSJTJTDXPath1.Tag = "0"
        Me.ToolTip1.SetToolTip(Me.txtWSJTJTDXPath1, "This is the path to where WSJT.exe is located. Configuration files will be create" & _
                "d in this directory also.")
        '
        'cbEWFreqTuningIndicator
        '
        Me.cbEWFreqTuningIndicator.BackColor = System.Drawing.SystemColors.Control
        Me.cbEWFreqTuningIndicator.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbEWFreqTuningIndicator.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbEWFreqTuningIndicator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbEWFreqTuningIndicator.Location = New System.Drawing.Point(336, 329)
        Me.cbEWFreqTuningIndicator.Name = "cbEWFreqTuningIndicator"
        Me.cbEWFreqTuningIndicator.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbEWFreqTuningIndicator.Size = New System.Drawing.Size(251, 25)
        Me.cbEWFreqTuningIndicator.TabIndex = 25
        Me.cbEWFreqTuningIndicator.Text = "Dual-EntryWindow Frequency Tuning Indicator"
        Me.ToolTip1.SetToolTip(Me.cbEWFreqTuningIndicator, "Enables a visual indication when the frequency of a radio has changed. Helps in S" & _
                "O2V or SO2R scenarios as it is easier to see what which radio has QSYed.")
        Me.cbEWFreqTuningIndicator.UseVisualStyleBackColor = False
        '
        'StartStopAHK
        '
        Me.StartStopAHK.BackColor = System.Drawing.SystemColors.Control
        Me.StartStopAHK.Cursor = System.Windows.Forms.Cursors.Default
        Me.StartStopAHK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartStopAHK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StartStopAHK.Location = New System.Drawing.Point(15, 203)
        Me.StartStopAHK.Name = "StartStopAHK"
        Me.StartStopAHK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartStopAHK.Size = New System.Drawing.Size(209, 24)
        Me.StartStopAHK.TabIndex = 26
        Me.StartStopAHK.Text = "Start + Stop AutoHotKey Program"
        Me.ToolTip1.SetToolTip(Me.StartStopAHK, "Unchecked means AHK is never started & the AHK script filename is ignored")
        Me.StartStopAHK.UseVisualStyleBackColor = False
        '
        'RealTimeScoringCheckBox
        '
        Me.RealTimeScoringCheckBox.AutoSize = True
        Me.RealTimeScoringCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.RealTimeScoringCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.RealTimeScoringCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RealTimeScoringCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RealTimeScoringCheckBox.Location = New System.Drawing.Point(13, 43)
        Me.RealTimeScoringCheckBox.Name = "RealTimeScoringCheckBox"
        Me.RealTimeScoringCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RealTimeScoringCheckBox.Size = New System.Drawing.Size(252, 18)
        Me.RealTimeScoringCheckBox.TabIndex = 7
        Me.RealTimeScoringCheckBox.Text = "Include real time QSO data for real time scoring"
        Me.ToolTip1.SetToolTip(Me.RealTimeScoringCheckBox, "Check this ONLY if you are participating in a contest that is supporting real-tim" & _
                "e contest adjudication (scoring).")
        Me.RealTimeScoringCheckBox.UseVisualStyleBackColor = False
        '
        'cbo_Languages
        '
        Me.cbo_Languages.AccessibleName = "DI-2 TU Type"
        Me.cbo_Languages.BackColor = System.Drawing.SystemColors.Window
        Me.cbo_Languages.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbo_Languages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Languages.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Languages.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbo_Languages.Items.AddRange(New Object() {"Dxp38", "nanoIO", "None", "Other", "Soundcard", "TinyFSK", "Winkey"})
        Me.cbo_Languages.Location = New System.Drawing.Point(8, 16)
        Me.cbo_Languages.Name = "cbo_Languages"
        Me.cbo_Languages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbo_Languages.Size = New System.Drawing.Size(169, 22)
        Me.cbo_Languages.Sorted = True
        Me.cbo_Languages.TabIndex = 45
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_SO2R, Me.mnu_HelpMenu})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(729, 24)
        Me.MainMenu1.TabIndex = 153
        '
        'mnu_SO2R
        '
        Me.mnu_SO2R.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_SO2RManualManual, Me.mnu_Dash21, Me.mnu_SO2RLeftManualRightAuto, Me.mnu_SO2RLeftAutoRightManual, Me.mnu_Dash22, Me.mnu_SO2RLeftAuto1RightAuto2, Me.mnu_SO2RLeftAuto2RightAuto1})
        Me.mnu_SO2R.Name = "mnu_SO2R"
        Me.mnu_SO2R.Size = New System.Drawing.Size(47, 20)
        Me.mnu_SO2R.Text = "SO2R"
        Me.mnu_SO2R.Visible = False
        '
        'mnu_SO2RManualManual
        '
        Me.mnu_SO2RManualManual.Checked = True
        Me.mnu_SO2RManualManual.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_SO2RManualManual.Name = "mnu_SO2RManualManual"
        Me.mnu_SO2RManualManual.Size = New System.Drawing.Size(263, 22)
        Me.mnu_SO2RManualManual.Text = "SO2R - Left Manual, Right Manual"
        '
        'mnu_Dash21
        '
        Me.mnu_Dash21.Name = "mnu_Dash21"
        Me.mnu_Dash21.Size = New System.Drawing.Size(260, 6)
        '
        'mnu_SO2RLeftManualRightAuto
        '
        Me.mnu_SO2RLeftManualRightAuto.Checked = True
        Me.mnu_SO2RLeftManualRightAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_SO2RLeftManualRightAuto.Name = "mnu_SO2RLeftManualRightAuto"
        Me.mnu_SO2RLeftManualRightAuto.Size = New System.Drawing.Size(263, 22)
        Me.mnu_SO2RLeftManualRightAuto.Text = "SO2R - Left Manual, Right Kenwood"
        '
        'mnu_SO2RLeftAutoRightManual
        '
        Me.mnu_SO2RLeftAutoRightManual.Checked = True
        Me.mnu_SO2RLeftAutoRightManual.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_SO2RLeftAutoRightManual.Name = "mnu_SO2RLeftAutoRightManual"
        Me.mnu_SO2RLeftAutoRightManual.Size = New System.Drawing.Size(263, 22)
        Me.mnu_SO2RLeftAutoRightManual.Text = "SO2R - Left Kenwood, Right Manual"
        '
        'mnu_Dash22
        '
        Me.mnu_Dash22.Name = "mnu_Dash22"
        Me.mnu_Dash22.Size = New System.Drawing.Size(260, 6)
        '
        'mnu_SO2RLeftAuto1RightAuto2
        '
        Me.mnu_SO2RLeftAuto1RightAuto2.Checked = True
        Me.mnu_SO2RLeftAuto1RightAuto2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_SO2RLeftAuto1RightAuto2.Name = "mnu_SO2RLeftAuto1RightAuto2"
        Me.mnu_SO2RLeftAuto1RightAuto2.Size = New System.Drawing.Size(263, 22)
        Me.mnu_SO2RLeftAuto1RightAuto2.Text = "SO2R - Left Kenwood, Right Yaesu"
        '
        'mnu_SO2RLeftAuto2RightAuto1
        '
        Me.mnu_SO2RLeftAuto2RightAuto1.Checked = True
        Me.mnu_SO2RLeftAuto2RightAuto1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_SO2RLeftAuto2RightAuto1.Name = "mnu_SO2RLeftAuto2RightAuto1"
        Me.mnu_SO2RLeftAuto2RightAuto1.Size = New System.Drawing.Size(263, 22)
        Me.mnu_SO2RLeftAuto2RightAuto1.Text = "SO2R - Left Yaesu, Right Kenwood"
        '
        'mnu_HelpMenu
        '
        Me.mnu_HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Help})
        Me.mnu_HelpMenu.Name = "mnu_HelpMenu"
        Me.mnu_HelpMenu.Size = New System.Drawing.Size(44, 20)
        Me.mnu_HelpMenu.Text = "Help"
        Me.mnu_HelpMenu.Visible = False
        '
        'mnu_Help
        '
        Me.mnu_Help.Name = "mnu_Help"
        Me.mnu_Help.Size = New System.Drawing.Size(99, 22)
        Me.mnu_Help.Text = "Help"
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(237, 520)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 28)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.AutoSize = True
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(143, 520)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(73, 28)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(224, 240)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(81, 33)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Label10"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        '
        '_SSTab1_TabPage7
        '
        Me._SSTab1_TabPage7.Controls.Add(Me.FixedDirectionalAutoSelect)
        Me._SSTab1_TabPage7.Controls.Add(Me.AntennaDataGridView)
        Me._SSTab1_TabPage7.Controls.Add(Me.StartRotorProgram)
        Me._SSTab1_TabPage7.Controls.Add(Me.DisplayMyRotors)
        Me._SSTab1_TabPage7.Controls.Add(Me.DisplayNetworkRotors)
        Me._SSTab1_TabPage7.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage7.Name = "_SSTab1_TabPage7"
        Me._SSTab1_TabPage7.Size = New System.Drawing.Size(694, 461)
        Me._SSTab1_TabPage7.TabIndex = 7
        Me._SSTab1_TabPage7.Text = "Antennas"
        '
        'FixedDirectionalAutoSelect
        '
        Me.FixedDirectionalAutoSelect.BackColor = System.Drawing.SystemColors.Control
        Me.FixedDirectionalAutoSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.FixedDirectionalAutoSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FixedDirectionalAutoSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FixedDirectionalAutoSelect.Location = New System.Drawing.Point(10, 425)
        Me.FixedDirectionalAutoSelect.Name = "FixedDirectionalAutoSelect"
        Me.FixedDirectionalAutoSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FixedDirectionalAutoSelect.Size = New System.Drawing.Size(190, 33)
        Me.FixedDirectionalAutoSelect.TabIndex = 4
        Me.FixedDirectionalAutoSelect.Text = "Auto-select Antenna Based on Azimuth to Station"
        Me.FixedDirectionalAutoSelect.UseVisualStyleBackColor = False
        '
        'AntennaDataGridView
        '
        Me.AntennaDataGridView.AccessibleName = "Code, Antenna, Bands, Rotor Description, Offset, Bidirectional, Sector"
        Me.AntennaDataGridView.AllowUserToAddRows = False
        Me.AntennaDataGridView.AllowUserToDeleteRows = False
        Me.AntennaDataGridView.AllowUserToResizeColumns = False
        Me.AntennaDataGridView.AllowUserToResizeRows = False
        Me.AntennaDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.AntennaDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AntennaDataGridView.Location = New System.Drawing.Point(8, 8)
        Me.AntennaDataGridView.Name = "AntennaDataGridView"
        Me.AntennaDataGridView.Size = New System.Drawing.Size(593, 365)
        Me.AntennaDataGridView.TabIndex = 0
        '
        'StartRotorProgram
        '
        Me.StartRotorProgram.BackColor = System.Drawing.SystemColors.Control
        Me.StartRotorProgram.Cursor = System.Windows.Forms.Cursors.Default
        Me.StartRotorProgram.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartRotorProgram.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StartRotorProgram.Location = New System.Drawing.Point(10, 394)
        Me.StartRotorProgram.Name = "StartRotorProgram"
        Me.StartRotorProgram.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartRotorProgram.Size = New System.Drawing.Size(160, 25)
        Me.StartRotorProgram.TabIndex = 1
        Me.StartRotorProgram.Text = "Start CYRETEC Rotor Program"
        Me.StartRotorProgram.UseVisualStyleBackColor = False
        '
        'DisplayMyRotors
        '
        Me.DisplayMyRotors.BackColor = System.Drawing.SystemColors.Control
        Me.DisplayMyRotors.Cursor = System.Windows.Forms.Cursors.Default
        Me.DisplayMyRotors.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayMyRotors.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DisplayMyRotors.Location = New System.Drawing.Point(176, 394)
        Me.DisplayMyRotors.Name = "DisplayMyRotors"
        Me.DisplayMyRotors.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DisplayMyRotors.Size = New System.Drawing.Size(199, 21)
        Me.DisplayMyRotors.TabIndex = 2
        Me.DisplayMyRotors.Text = "Display Rotors Used By This Station"
        Me.DisplayMyRotors.UseVisualStyleBackColor = False
        '
        'DisplayNetworkRotors
        '
        Me.DisplayNetworkRotors.BackColor = System.Drawing.SystemColors.Control
        Me.DisplayNetworkRotors.Cursor = System.Windows.Forms.Cursors.Default
        Me.DisplayNetworkRotors.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayNetworkRotors.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DisplayNetworkRotors.Location = New System.Drawing.Point(381, 394)
        Me.DisplayNetworkRotors.Name = "DisplayNetworkRotors"
        Me.DisplayNetworkRotors.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DisplayNetworkRotors.Size = New System.Drawing.Size(257, 25)
        Me.DisplayNetworkRotors.TabIndex = 3
        Me.DisplayNetworkRotors.Text = "Display Rotors Responding From Network"
        Me.DisplayNetworkRotors.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage6
        '
        Me._SSTab1_TabPage6.Controls.Add(Me.IsGivePreferenceToPacketSpotModeCheckbox)
        Me._SSTab1_TabPage6.Controls.Add(Me.Frame14)
        Me._SSTab1_TabPage6.Controls.Add(Me.Frame4)
        Me._SSTab1_TabPage6.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage6.Name = "_SSTab1_TabPage6"
        Me._SSTab1_TabPage6.Size = New System.Drawing.Size(694, 461)
        Me._SSTab1_TabPage6.TabIndex = 6
        Me._SSTab1_TabPage6.Text = "Mode Control"
        '
        'IsGivePreferenceToPacketSpotModeCheckbox
        '
        Me.IsGivePreferenceToPacketSpotModeCheckbox.AutoSize = True
        Me.IsGivePreferenceToPacketSpotModeCheckbox.Location = New System.Drawing.Point(216, 217)
        Me.IsGivePreferenceToPacketSpotModeCheckbox.Name = "IsGivePreferenceToPacketSpotModeCheckbox"
        Me.IsGivePreferenceToPacketSpotModeCheckbox.Size = New System.Drawing.Size(173, 18)
        Me.IsGivePreferenceToPacketSpotModeCheckbox.TabIndex = 2
        Me.IsGivePreferenceToPacketSpotModeCheckbox.Text = "Always use packet spot mode"
        Me.IsGivePreferenceToPacketSpotModeCheckbox.UseVisualStyleBackColor = True
        '
        'Frame14
        '
        Me.Frame14.BackColor = System.Drawing.SystemColors.Control
        Me.Frame14.Controls.Add(Me.Label23)
        Me.Frame14.Controls.Add(Me.LogModeCombo)
        Me.Frame14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame14.Location = New System.Drawing.Point(16, 56)
        Me.Frame14.Name = "Frame14"
        Me.Frame14.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame14.Size = New System.Drawing.Size(198, 144)
        Me.Frame14.TabIndex = 0
        Me.Frame14.TabStop = False
        Me.Frame14.Text = " Mode recorded in log "
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(20, 51)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(174, 14)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Mode Buttons Created Dynamically"
        Me.Label23.Visible = False
        '
        'LogModeCombo
        '
        Me.LogModeCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LogModeCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LogModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LogModeCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogModeCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LogModeCombo.Items.AddRange(New Object() {"CW", "SSB", "RTTY", "PSK31", "PSK63", "PSK125"})
        Me.LogModeCombo.Location = New System.Drawing.Point(96, 102)
        Me.LogModeCombo.Name = "LogModeCombo"
        Me.LogModeCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LogModeCombo.Size = New System.Drawing.Size(67, 22)
        Me.LogModeCombo.TabIndex = 100
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.RadioModeCombo4)
        Me.Frame4.Controls.Add(Me.RadioModeCombo3)
        Me.Frame4.Controls.Add(Me.RadioModeCombo1)
        Me.Frame4.Controls.Add(Me.RadioModeCombo2)
        Me.Frame4.Controls.Add(Me._Label1_11)
        Me.Frame4.Controls.Add(Me.Label13)
        Me.Frame4.Controls.Add(Me.Label12)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(216, 56)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(271, 144)
        Me.Frame4.TabIndex = 1
        Me.Frame4.TabStop = False
        Me.Frame4.Text = " Mode sent to radio "
        '
        '_Label1_11
        '
        Me._Label1_11.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_11.Location = New System.Drawing.Point(16, 44)
        Me._Label1_11.Name = "_Label1_11"
        Me._Label1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_11.Size = New System.Drawing.Size(49, 21)
        Me._Label1_11.TabIndex = 1
        Me._Label1_11.Text = "RTTY:"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(16, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(237, 19)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Mode          Radio 1 / VFOA      Radio 2 / VFOB"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(17, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(49, 19)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "DIGI:"
        '
        '_SSTab1_TabPage5
        '
        Me._SSTab1_TabPage5.Controls.Add(Me.GBWinkeyRTTY)
        Me._SSTab1_TabPage5.Controls.Add(Me.GroupBox8)
        Me._SSTab1_TabPage5.Controls.Add(Me.GroupBox6)
        Me._SSTab1_TabPage5.Controls.Add(Me.Frame32)
        Me._SSTab1_TabPage5.Controls.Add(Me.Frame8)
        Me._SSTab1_TabPage5.Controls.Add(Me.Frame2)
        Me._SSTab1_TabPage5.Controls.Add(Me.WinkeyKeyComp)
        Me._SSTab1_TabPage5.Controls.Add(Me.WinkeyCharExtensionText)
        Me._SSTab1_TabPage5.Controls.Add(Me.WinkeyTailTimeText)
        Me._SSTab1_TabPage5.Controls.Add(Me.WinkeyLeadTimeText)
        Me._SSTab1_TabPage5.Controls.Add(Me.ReversePaddles)
        Me._SSTab1_TabPage5.Controls.Add(Me.HangTime)
        Me._SSTab1_TabPage5.Controls.Add(Me.WinkeyToneFrequency)
        Me._SSTab1_TabPage5.Controls.Add(Me.WinkeyAutospace)
        Me._SSTab1_TabPage5.Controls.Add(Me.Winkey2PinPot)
        Me._SSTab1_TabPage5.Controls.Add(Me.WinkeyKeyingMode)
        Me._SSTab1_TabPage5.Controls.Add(Me.Label16)
        Me._SSTab1_TabPage5.Controls.Add(Me.Label42)
        Me._SSTab1_TabPage5.Controls.Add(Me.Label41)
        Me._SSTab1_TabPage5.Controls.Add(Me.Label40)
        Me._SSTab1_TabPage5.Controls.Add(Me.Label32)
        Me._SSTab1_TabPage5.Controls.Add(Me.Label11)
        Me._SSTab1_TabPage5.Controls.Add(Me.Label8)
        Me._SSTab1_TabPage5.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage5.Name = "_SSTab1_TabPage5"
        Me._SSTab1_TabPage5.Size = New System.Drawing.Size(694, 461)
        Me._SSTab1_TabPage5.TabIndex = 5
        Me._SSTab1_TabPage5.Text = "Winkey"
        '
        'GBWinkeyRTTY
        '
        Me.GBWinkeyRTTY.Controls.Add(Me.EnableWinkeyRTTY2)
        Me.GBWinkeyRTTY.Controls.Add(Me.Winkeylbl2)
        Me.GBWinkeyRTTY.Controls.Add(Me.WinkeyRttyKeyPort2)
        Me.GBWinkeyRTTY.Controls.Add(Me.Winkeylbl1)
        Me.GBWinkeyRTTY.Controls.Add(Me.WinkeyRttyKeyPort1)
        Me.GBWinkeyRTTY.Controls.Add(Me.EnableWinkeyRTTY1)
        Me.GBWinkeyRTTY.Location = New System.Drawing.Point(352, 226)
        Me.GBWinkeyRTTY.Name = "GBWinkeyRTTY"
        Me.GBWinkeyRTTY.Size = New System.Drawing.Size(339, 131)
        Me.GBWinkeyRTTY.TabIndex = 296
        Me.GBWinkeyRTTY.TabStop = False
        Me.GBWinkeyRTTY.Text = "Winkey RTTY"
        '
        'Winkeylbl2
        '
        Me.Winkeylbl2.AutoSize = True
        Me.Winkeylbl2.Location = New System.Drawing.Point(8, 90)
        Me.Winkeylbl2.Name = "Winkeylbl2"
        Me.Winkeylbl2.Size = New System.Drawing.Size(164, 14)
        Me.Winkeylbl2.TabIndex = 4
        Me.Winkeylbl2.Text = "Select Winkey RTTY keying port:"
        Me.Winkeylbl2.Visible = False
        '
        'WinkeyRttyKeyPort2
        '
        Me.WinkeyRttyKeyPort2.FormattingEnabled = True
        Me.WinkeyRttyKeyPort2.Items.AddRange(New Object() {"KEY2", "PTT2"})
        Me.WinkeyRttyKeyPort2.Location = New System.Drawing.Point(184, 87)
        Me.WinkeyRttyKeyPort2.Name = "WinkeyRttyKeyPort2"
        Me.WinkeyRttyKeyPort2.Size = New System.Drawing.Size(147, 22)
        Me.WinkeyRttyKeyPort2.TabIndex = 3
        Me.WinkeyRttyKeyPort2.Visible = False
        '
        'Winkeylbl1
        '
        Me.Winkeylbl1.AutoSize = True
        Me.Winkeylbl1.Location = New System.Drawing.Point(10, 44)
        Me.Winkeylbl1.Name = "Winkeylbl1"
        Me.Winkeylbl1.Size = New System.Drawing.Size(164, 14)
        Me.Winkeylbl1.TabIndex = 2
        Me.Winkeylbl1.Text = "Select Winkey RTTY keying port:"
        '
        'WinkeyRttyKeyPort1
        '
        Me.WinkeyRttyKeyPort1.FormattingEnabled = True
        Me.WinkeyRttyKeyPort1.Items.AddRange(New Object() {"KEY1 (SO1R/SO2V only)", "PTT1 (SO1R/SO2V only)", "KEY2 (SO1R/SO2V only)", "PTT2 (SO1R/SO2V only)"})
        Me.WinkeyRttyKeyPort1.Location = New System.Drawing.Point(184, 41)
        Me.WinkeyRttyKeyPort1.Name = "WinkeyRttyKeyPort1"
        Me.WinkeyRttyKeyPort1.Size = New System.Drawing.Size(147, 22)
        Me.WinkeyRttyKeyPort1.TabIndex = 1
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.IndependentPot)
        Me.GroupBox8.Controls.Add(Me.UseSpeedPot)
        Me.GroupBox8.Controls.Add(Me.IgnoreSpeedPot)
        Me.GroupBox8.Location = New System.Drawing.Point(8, 215)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(337, 85)
        Me.GroupBox8.TabIndex = 11
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Winkey Speed Pot Control"
        '
        'IndependentPot
        '
        Me.IndependentPot.AutoSize = True
        Me.IndependentPot.Checked = True
        Me.IndependentPot.Location = New System.Drawing.Point(16, 61)
        Me.IndependentPot.Name = "IndependentPot"
        Me.IndependentPot.Size = New System.Drawing.Size(302, 18)
        Me.IndependentPot.TabIndex = 2
        Me.IndependentPot.TabStop = True
        Me.IndependentPot.Text = "Use Winkey Speed Pot for Paddle and Keyboard CW Only"
        Me.IndependentPot.UseVisualStyleBackColor = True
        '
        'UseSpeedPot
        '
        Me.UseSpeedPot.AutoSize = True
        Me.UseSpeedPot.Location = New System.Drawing.Point(16, 37)
        Me.UseSpeedPot.Name = "UseSpeedPot"
        Me.UseSpeedPot.Size = New System.Drawing.Size(134, 18)
        Me.UseSpeedPot.TabIndex = 1
        Me.UseSpeedPot.TabStop = True
        Me.UseSpeedPot.Text = "Use Winkey Speed Pot"
        Me.UseSpeedPot.UseVisualStyleBackColor = True
        '
        'IgnoreSpeedPot
        '
        Me.IgnoreSpeedPot.AutoSize = True
        Me.IgnoreSpeedPot.Location = New System.Drawing.Point(16, 13)
        Me.IgnoreSpeedPot.Name = "IgnoreSpeedPot"
        Me.IgnoreSpeedPot.Size = New System.Drawing.Size(145, 18)
        Me.IgnoreSpeedPot.TabIndex = 0
        Me.IgnoreSpeedPot.TabStop = True
        Me.IgnoreSpeedPot.Text = "Ignore Winkey Speed Pot"
        Me.IgnoreSpeedPot.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.GroupBox7)
        Me.GroupBox6.Location = New System.Drawing.Point(-27, -95)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox6.TabIndex = 295
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "GroupBox6"
        '
        'GroupBox7
        '
        Me.GroupBox7.Location = New System.Drawing.Point(3, 16)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "GroupBox7"
        '
        'Frame32
        '
        Me.Frame32.BackColor = System.Drawing.SystemColors.Control
        Me.Frame32.Controls.Add(Me.Label18)
        Me.Frame32.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame32.Location = New System.Drawing.Point(440, 120)
        Me.Frame32.Name = "Frame32"
        Me.Frame32.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame32.Size = New System.Drawing.Size(186, 89)
        Me.Frame32.TabIndex = 6
        Me.Frame32.TabStop = False
        Me.Frame32.Text = "Winkey Lite"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(8, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(159, 61)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "For WKLite, J1 tip is set to CW, ring is set to PTT"
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me.WinkeySidetone)
        Me.Frame8.Controls.Add(Me.WinkeyUse2ndOutput)
        Me.Frame8.Controls.Add(Me.WinkeyPaddleOnlySidetone)
        Me.Frame8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame8.Location = New System.Drawing.Point(224, 120)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame8.Size = New System.Drawing.Size(196, 89)
        Me.Frame8.TabIndex = 10
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "Winkey 2/3"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.WinkeyPin5Function)
        Me.Frame2.Controls.Add(Me.Label9)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(5, 120)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(185, 37)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Winkey"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(88, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(80, 14)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Pin 5 Function"
        '
        'WinkeyKeyComp
        '
        Me.WinkeyKeyComp.AcceptsReturn = True
        Me.WinkeyKeyComp.AccessibleName = "Keying Compensation"
        Me.WinkeyKeyComp.BackColor = System.Drawing.SystemColors.Window
        Me.WinkeyKeyComp.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WinkeyKeyComp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyKeyComp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WinkeyKeyComp.Location = New System.Drawing.Point(9, 398)
        Me.WinkeyKeyComp.MaxLength = 0
        Me.WinkeyKeyComp.Name = "WinkeyKeyComp"
        Me.WinkeyKeyComp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyKeyComp.Size = New System.Drawing.Size(65, 20)
        Me.WinkeyKeyComp.TabIndex = 18
        Me.WinkeyKeyComp.Text = "0"
        '
        'WinkeyCharExtensionText
        '
        Me.WinkeyCharExtensionText.AcceptsReturn = True
        Me.WinkeyCharExtensionText.AccessibleName = "First Character Extension"
        Me.WinkeyCharExtensionText.BackColor = System.Drawing.SystemColors.Window
        Me.WinkeyCharExtensionText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WinkeyCharExtensionText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyCharExtensionText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WinkeyCharExtensionText.Location = New System.Drawing.Point(9, 372)
        Me.WinkeyCharExtensionText.MaxLength = 0
        Me.WinkeyCharExtensionText.Name = "WinkeyCharExtensionText"
        Me.WinkeyCharExtensionText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyCharExtensionText.Size = New System.Drawing.Size(65, 20)
        Me.WinkeyCharExtensionText.TabIndex = 16
        Me.WinkeyCharExtensionText.Text = "1"
        '
        'WinkeyTailTimeText
        '
        Me.WinkeyTailTimeText.AcceptsReturn = True
        Me.WinkeyTailTimeText.AccessibleName = "Tail Time"
        Me.WinkeyTailTimeText.BackColor = System.Drawing.SystemColors.Window
        Me.WinkeyTailTimeText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WinkeyTailTimeText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyTailTimeText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WinkeyTailTimeText.Location = New System.Drawing.Point(9, 343)
        Me.WinkeyTailTimeText.MaxLength = 0
        Me.WinkeyTailTimeText.Name = "WinkeyTailTimeText"
        Me.WinkeyTailTimeText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyTailTimeText.Size = New System.Drawing.Size(65, 20)
        Me.WinkeyTailTimeText.TabIndex = 14
        Me.WinkeyTailTimeText.Text = "1"
        '
        'WinkeyLeadTimeText
        '
        Me.WinkeyLeadTimeText.AcceptsReturn = True
        Me.WinkeyLeadTimeText.AccessibleName = "Lead Time"
        Me.WinkeyLeadTimeText.BackColor = System.Drawing.SystemColors.Window
        Me.WinkeyLeadTimeText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WinkeyLeadTimeText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WinkeyLeadTimeText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WinkeyLeadTimeText.Location = New System.Drawing.Point(9, 316)
        Me.WinkeyLeadTimeText.MaxLength = 0
        Me.WinkeyLeadTimeText.Name = "WinkeyLeadTimeText"
        Me.WinkeyLeadTimeText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WinkeyLeadTimeText.Size = New System.Drawing.Size(65, 20)
        Me.WinkeyLeadTimeText.TabIndex = 12
        Me.WinkeyLeadTimeText.Text = "1"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(80, 398)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(209, 17)
        Me.Label16.TabIndex = 19
        Me.Label16.Text = "Keying Compensation (0-250) in msec"
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.SystemColors.Control
        Me.Label42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label42.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label42.Location = New System.Drawing.Point(80, 372)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(209, 14)
        Me.Label42.TabIndex = 17
        Me.Label42.Text = "First Character Extension (0-250) in msec"
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label41.Location = New System.Drawing.Point(80, 343)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(145, 14)
        Me.Label41.TabIndex = 15
        Me.Label41.Text = "Tail Time (0-250) x 10 msec"
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label40.Location = New System.Drawing.Point(80, 316)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(145, 14)
        Me.Label40.TabIndex = 13
        Me.Label40.Text = "Lead Time (0-250) x 10 msec"
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(96, 424)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(145, 14)
        Me.Label32.TabIndex = 21
        Me.Label32.Text = "Hang Time"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(93, 164)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(145, 14)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Sidetone Frequency"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(96, 67)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(145, 14)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Keying Mode"
        '
        '_SSTab1_TabPage4
        '
        Me._SSTab1_TabPage4.Controls.Add(Me.DisableStereoKey)
        Me._SSTab1_TabPage4.Controls.Add(Me.cbEWFreqTuningIndicator)
        Me._SSTab1_TabPage4.Controls.Add(Me.OverwriteSN)
        Me._SSTab1_TabPage4.Controls.Add(Me.PaintFakeCaretMode)
        Me._SSTab1_TabPage4.Controls.Add(Me.MorseRunnerMode)
        Me._SSTab1_TabPage4.Controls.Add(Me.chkEmailCabrilloFile)
        Me._SSTab1_TabPage4.Controls.Add(Me.PerOperatorFKeyMessages)
        Me._SSTab1_TabPage4.Controls.Add(Me.CheckForUpdates)
        Me._SSTab1_TabPage4.Controls.Add(Me.GroupBox1)
        Me._SSTab1_TabPage4.Controls.Add(Me.RevCWModeRadio2)
        Me._SSTab1_TabPage4.Controls.Add(Me.ClearPopulatedExch)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame27)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame25)
        Me._SSTab1_TabPage4.Controls.Add(Me.MuteMic)
        Me._SSTab1_TabPage4.Controls.Add(Me.RevCWModeRadio1)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame22)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame21)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame18)
        Me._SSTab1_TabPage4.Controls.Add(Me.AutoCompletionMode)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame13)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame12)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame11)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame10)
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame9)
        Me._SSTab1_TabPage4.Controls.Add(Me.GroupBox10)
        Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
        Me._SSTab1_TabPage4.Size = New System.Drawing.Size(694, 461)
        Me._SSTab1_TabPage4.TabIndex = 4
        Me._SSTab1_TabPage4.Text = "Other"
        '
        'DisableStereoKey
        '
        Me.DisableStereoKey.AutoSize = True
        Me.DisableStereoKey.Location = New System.Drawing.Point(16, 380)
        Me.DisableStereoKey.Name = "DisableStereoKey"
        Me.DisableStereoKey.Size = New System.Drawing.Size(187, 18)
        Me.DisableStereoKey.TabIndex = 26
        Me.DisableStereoKey.Text = "Disable stereo key in SO1V mode"
        Me.DisableStereoKey.UseVisualStyleBackColor = True
        '
        'OverwriteSN
        '
        Me.OverwriteSN.AutoSize = True
        Me.OverwriteSN.Location = New System.Drawing.Point(16, 355)
        Me.OverwriteSN.Name = "OverwriteSN"
        Me.OverwriteSN.Size = New System.Drawing.Size(225, 18)
        Me.OverwriteSN.TabIndex = 22
    End Sub

End Class
End Namespace
