Namespace AlleRel.Net
Partial Class Configurer
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configurer))
        Me.OverwriteSN.Text = "Overwrite serial number in Entry Window"
        Me.OverwriteSN.UseVisualStyleBackColor = True
        Me.MorseRunnerMode.AutoSize = True
        Me.MorseRunnerMode.Location = New System.Drawing.Point(16, 309)
        Me.MorseRunnerMode.Name = "MorseRunnerMode"
        Me.MorseRunnerMode.Size = New System.Drawing.Size(120, 18)
        Me.MorseRunnerMode.TabIndex = 16
        Me.MorseRunnerMode.Text = "MorseRunner Mode"
        Me.MorseRunnerMode.UseVisualStyleBackColor = True
        Me.chkEmailCabrilloFile.AutoSize = True
        Me.chkEmailCabrilloFile.Location = New System.Drawing.Point(336, 309)
        Me.chkEmailCabrilloFile.Name = "chkEmailCabrilloFile"
        Me.chkEmailCabrilloFile.Size = New System.Drawing.Size(233, 18)
        Me.chkEmailCabrilloFile.TabIndex = 17
        Me.chkEmailCabrilloFile.Text = "CC Cabrillo to logs@supercheckpartial.com"
        Me.chkEmailCabrilloFile.UseVisualStyleBackColor = True
        Me.CheckForUpdates.AutoSize = True
        Me.CheckForUpdates.Location = New System.Drawing.Point(336, 287)
        Me.CheckForUpdates.Name = "CheckForUpdates"
        Me.CheckForUpdates.Size = New System.Drawing.Size(186, 18)
        Me.CheckForUpdates.TabIndex = 15
        Me.CheckForUpdates.Text = "Check for new program versions"
        Me.CheckForUpdates.UseVisualStyleBackColor = True
        Me.Frame27.BackColor = System.Drawing.SystemColors.Control
        Me.Frame27.Controls.Add(Me.CwSpeedKeyIncrement2)
        Me.Frame27.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame27.Location = New System.Drawing.Point(8, 118)
        Me.Frame27.Name = "Frame27"
        Me.Frame27.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame27.Size = New System.Drawing.Size(145, 42)
        Me.Frame27.TabIndex = 4
        Me.Frame27.TabStop = False
        Me.Frame27.Text = "Secondary CW Speed Step"
        Me.Frame25.BackColor = System.Drawing.SystemColors.Control
        Me.Frame25.Controls.Add(Me.CwSpeedKeyIncrement)
        Me.Frame25.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame25.Location = New System.Drawing.Point(8, 76)
        Me.Frame25.Name = "Frame25"
        Me.Frame25.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame25.Size = New System.Drawing.Size(145, 42)
        Me.Frame25.TabIndex = 1
        Me.Frame25.TabStop = False
        Me.Frame25.Text = "Primary CW Speed Step"
        Me.Frame22.BackColor = System.Drawing.SystemColors.Control
        Me.Frame22.Controls.Add(Me.CWUpDownIncrementText)
        Me.Frame22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame22.Location = New System.Drawing.Point(336, 118)
        Me.Frame22.Name = "Frame22"
        Me.Frame22.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame22.Size = New System.Drawing.Size(180, 42)
        Me.Frame22.TabIndex = 6
        Me.Frame22.TabStop = False
        Me.Frame22.Text = "CW && Dig Up/Down Arrow Incr"
        Me.Frame21.BackColor = System.Drawing.SystemColors.Control
        Me.Frame21.Controls.Add(Me.PgUpPgDnIncrementText)
        Me.Frame21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame21.Location = New System.Drawing.Point(336, 160)
        Me.Frame21.Name = "Frame21"
        Me.Frame21.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame21.Size = New System.Drawing.Size(251, 42)
        Me.Frame21.TabIndex = 9
        Me.Frame21.TabStop = False
        Me.Frame21.Text = "{PGUP}{FREQUP}/{PGDN}{FREQDN} Tuning Incr (kHz)"
        Me.Frame18.BackColor = System.Drawing.SystemColors.Control
        Me.Frame18.Controls.Add(Me.SSBUpDownIncrementText)
        Me.Frame18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame18.Location = New System.Drawing.Point(336, 76)
        Me.Frame18.Name = "Frame18"
        Me.Frame18.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame18.Size = New System.Drawing.Size(180, 42)
        Me.Frame18.TabIndex = 3
        Me.Frame18.TabStop = False
        Me.Frame18.Text = "SSB Up/Down Arrow Incr (kHz)"
        Me.Frame13.BackColor = System.Drawing.SystemColors.Control
        Me.Frame13.Controls.Add(Me.CWWeightText)
        Me.Frame13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame13.Location = New System.Drawing.Point(161, 202)
        Me.Frame13.Name = "Frame13"
        Me.Frame13.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame13.Size = New System.Drawing.Size(153, 42)
        Me.Frame13.TabIndex = 11
        Me.Frame13.TabStop = False
        Me.Frame13.Text = "CW Weight"
        Me.Frame12.BackColor = System.Drawing.SystemColors.Control
        Me.Frame12.Controls.Add(Me.DefaultNrSpotsText)
        Me.Frame12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame12.Location = New System.Drawing.Point(8, 161)
        Me.Frame12.Name = "Frame12"
        Me.Frame12.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame12.Size = New System.Drawing.Size(145, 42)
        Me.Frame12.TabIndex = 10
        Me.Frame12.TabStop = False
        Me.Frame12.Text = "Default # Spots in SH/DX/"
        Me.Frame11.BackColor = System.Drawing.SystemColors.Control
        Me.Frame11.Controls.Add(Me.RTTYTuningToleranceText)
        Me.Frame11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame11.Location = New System.Drawing.Point(160, 160)
        Me.Frame11.Name = "Frame11"
        Me.Frame11.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame11.Size = New System.Drawing.Size(153, 42)
        Me.Frame11.TabIndex = 8
        Me.Frame11.TabStop = False
        Me.Frame11.Text = "RTTY Tuning Tolerance (Hz)"
        Me.Frame10.BackColor = System.Drawing.SystemColors.Control
        Me.Frame10.Controls.Add(Me.CWTuningToleranceText)
        Me.Frame10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame10.Location = New System.Drawing.Point(160, 118)
        Me.Frame10.Name = "Frame10"
        Me.Frame10.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame10.Size = New System.Drawing.Size(153, 42)
        Me.Frame10.TabIndex = 5
        Me.Frame10.TabStop = False
        Me.Frame10.Text = "CW Tuning Tolerance (Hz)"
        Me.Frame9.BackColor = System.Drawing.SystemColors.Control
        Me.Frame9.Controls.Add(Me.SSBTuningToleranceText)
        Me.Frame9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame9.Location = New System.Drawing.Point(160, 76)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame9.Size = New System.Drawing.Size(153, 42)
        Me.Frame9.TabIndex = 2
        Me.Frame9.TabStop = False
        Me.Frame9.Text = "SSB Tuning Tolerance (Hz)"
        Me.GroupBox10.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox10.Controls.Add(Me.cbo_Languages)
        Me.GroupBox10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox10.Location = New System.Drawing.Point(336, 21)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox10.Size = New System.Drawing.Size(186, 49)
        Me.GroupBox10.TabIndex = 24
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Language"
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame16)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame15)
        Me._SSTab1_TabPage3.Controls.Add(Me.Mmtty1PathFrame0)
        Me._SSTab1_TabPage3.Controls.Add(Me.Mmtty1PathFrame1)
        Me._SSTab1_TabPage3.Controls.Add(Me.FraFldigiSetup0)
        Me._SSTab1_TabPage3.Controls.Add(Me.FraFldigiSetup1)
        Me._SSTab1_TabPage3.Controls.Add(Me.MMVARI1SetupFrame)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame26)
        Me._SSTab1_TabPage3.Controls.Add(Me.lblNoteAny)
        Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
        Me._SSTab1_TabPage3.Size = New System.Drawing.Size(694, 461)
        Me._SSTab1_TabPage3.TabIndex = 3
        Me._SSTab1_TabPage3.Text = "Digital Modes"
        Me.Frame16.BackColor = System.Drawing.SystemColors.Control
        Me.Frame16.Controls.Add(Me.Rtty2FlowCtrl)
        Me.Frame16.Controls.Add(Me.Rtty2TuType)
        Me.Frame16.Controls.Add(Me.Rtty2BaudRate)
        Me.Frame16.Controls.Add(Me.Rtty2Parity)
        Me.Frame16.Controls.Add(Me.Rtty2StopBits)
        Me.Frame16.Controls.Add(Me.Rtty2DataBits)
        Me.Frame16.Controls.Add(Me.Label39)
        Me.Frame16.Controls.Add(Me.Label31)
        Me.Frame16.Controls.Add(Me.Label33)
        Me.Frame16.Controls.Add(Me.Label34)
        Me.Frame16.Controls.Add(Me.Label35)
        Me.Frame16.Controls.Add(Me.Label36)
        Me.Frame16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame16.Location = New System.Drawing.Point(112, 48)
        Me.Frame16.Name = "Frame16"
        Me.Frame16.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame16.Size = New System.Drawing.Size(106, 244)
        Me.Frame16.TabIndex = 39
        Me.Frame16.TabStop = False
        Me.Frame16.Text = "Digital Interface 2"
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label39.Location = New System.Drawing.Point(16, 202)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(61, 21)
        Me.Label39.TabIndex = 67
        Me.Label39.Text = "Flow Control"
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(16, 16)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(65, 17)
        Me.Label31.TabIndex = 49
        Me.Label31.Text = "TU Type"
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label33.Location = New System.Drawing.Point(16, 54)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(61, 21)
        Me.Label33.TabIndex = 48
        Me.Label33.Text = "Speed"
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(16, 91)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(61, 21)
        Me.Label34.TabIndex = 47
        Me.Label34.Text = "Parity"
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label35.Location = New System.Drawing.Point(16, 165)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(61, 21)
        Me.Label35.TabIndex = 46
        Me.Label35.Text = "Stop Bits"
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label36.Location = New System.Drawing.Point(16, 128)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(61, 21)
        Me.Label36.TabIndex = 45
        Me.Label36.Text = "Data Bits"
        Me.Frame15.BackColor = System.Drawing.SystemColors.Control
        Me.Frame15.Controls.Add(Me.Rtty1FlowCtrl)
        Me.Frame15.Controls.Add(Me.Rtty1DataBits)
        Me.Frame15.Controls.Add(Me.Rtty1StopBits)
        Me.Frame15.Controls.Add(Me.Rtty1Parity)
        Me.Frame15.Controls.Add(Me.Rtty1BaudRate)
        Me.Frame15.Controls.Add(Me.Rtty1TuType)
        Me.Frame15.Controls.Add(Me.Label38)
        Me.Frame15.Controls.Add(Me.Label25)
        Me.Frame15.Controls.Add(Me.Label26)
        Me.Frame15.Controls.Add(Me.Label27)
        Me.Frame15.Controls.Add(Me.Label28)
        Me.Frame15.Controls.Add(Me.Label30)
        Me.Frame15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame15.Location = New System.Drawing.Point(8, 48)
        Me.Frame15.Name = "Frame15"
        Me.Frame15.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame15.Size = New System.Drawing.Size(114, 244)
        Me.Frame15.TabIndex = 50
        Me.Frame15.TabStop = False
        Me.Frame15.Text = "Digital Interface 1"
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label38.Location = New System.Drawing.Point(16, 202)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(61, 21)
        Me.Label38.TabIndex = 65
        Me.Label38.Text = "Flow Control"
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(16, 128)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(61, 21)
        Me.Label25.TabIndex = 60
        Me.Label25.Text = "Data Bits"
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(16, 165)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(61, 21)
        Me.Label26.TabIndex = 59
        Me.Label26.Text = "Stop Bits"
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(16, 91)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(61, 21)
        Me.Label27.TabIndex = 58
        Me.Label27.Text = "Parity"
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(16, 54)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(61, 21)
        Me.Label28.TabIndex = 57
        Me.Label28.Text = "Speed"
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label30.Location = New System.Drawing.Point(16, 16)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(65, 17)
        Me.Label30.TabIndex = 56
        Me.Label30.Text = "TU Type"
        Me.lblNoteAny.BackColor = System.Drawing.Color.Transparent
        Me.lblNoteAny.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNoteAny.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoteAny.ForeColor = System.Drawing.Color.Red
        Me.lblNoteAny.Location = New System.Drawing.Point(447, 331)
        Me.lblNoteAny.Name = "lblNoteAny"
        Me.lblNoteAny.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNoteAny.Size = New System.Drawing.Size(224, 57)
        Me.lblNoteAny.TabIndex = 262
        Me.lblNoteAny.Text = "Note: Any Changes made in this section will require the digital windows to be clo" &
    "sed and re-opened before changes take effect."
        Me._SSTab1_TabPage2.Controls.Add(Me.StartStopAHK)
        Me._SSTab1_TabPage2.Controls.Add(Me.Label24)
        Me._SSTab1_TabPage2.Controls.Add(Me.Ahk_file)
        Me._SSTab1_TabPage2.Controls.Add(Me.Label37)
        Me._SSTab1_TabPage2.Controls.Add(Me.Label2)
        Me._SSTab1_TabPage2.Controls.Add(Me.Label6)
        Me._SSTab1_TabPage2.Controls.Add(Me.Label7)
        Me._SSTab1_TabPage2.Controls.Add(Me.SendCorrectedCallCheckBox)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame96)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame98)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame17)
        Me._SSTab1_TabPage2.Controls.Add(Me.frame99)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame19)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame20)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame97)
        Me._SSTab1_TabPage2.Controls.Add(Me.SendLeadingZeros)
        Me._SSTab1_TabPage2.Controls.Add(Me.StopSendingCQ)
        Me._SSTab1_TabPage2.Controls.Add(Me.FillExchange)
        Me._SSTab1_TabPage2.Controls.Add(Me.WorkDupes)
        Me._SSTab1_TabPage2.Controls.Add(Me.ContestSpacing)
        Me._SSTab1_TabPage2.Controls.Add(Me.CallExchSeparatorText)
        Me._SSTab1_TabPage2.Controls.Add(Me.InsKeycodeText)
        Me._SSTab1_TabPage2.Controls.Add(Me.TULogKeycodeText)
        Me._SSTab1_TabPage2.Controls.Add(Me.SendPartialCalls)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame24)
        Me._SSTab1_TabPage2.Controls.Add(Me.CutNumbers)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame31)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(694, 461)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Function Keys"
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(159, 230)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(60, 14)
        Me.Label24.TabIndex = 13
        Me.Label24.Text = "AHK Script"
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.Red
        Me.Label37.Location = New System.Drawing.Point(16, 277)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(630, 33)
        Me.Label37.TabIndex = 16
        Me.Label37.Text = "Make sure that the key mappings defined below match the contents of the keys as d" &
    "efined in Config/Change CW buttons, Config/Change SSB Buttons and Config/Change " &
    "Digital Buttons. "
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(340, 156)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(206, 31)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "String to use on cw between his call key and exchange key (default is one space)"
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(340, 201)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(145, 22)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Keycode of Ins Key Substitute"
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(340, 230)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(175, 22)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Keycode of TU/Log Key Substitute"
        Me.Frame96.BackColor = System.Drawing.SystemColors.Control
        Me.Frame96.Controls.Add(Me.ExchangeKeyBox)
        Me.Frame96.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame96.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame96.Location = New System.Drawing.Point(16, 359)
        Me.Frame96.Name = "Frame96"
        Me.Frame96.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame96.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame96.Size = New System.Drawing.Size(99, 49)
        Me.Frame96.TabIndex = 22
        Me.Frame96.TabStop = False
        Me.Frame96.Text = "Exchange  Key"
        Me.Frame98.BackColor = System.Drawing.SystemColors.Control
        Me.Frame98.Controls.Add(Me.HisCallKeyBox)
        Me.Frame98.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame98.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame98.Location = New System.Drawing.Point(123, 360)
        Me.Frame98.Name = "Frame98"
        Me.Frame98.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame98.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame98.Size = New System.Drawing.Size(99, 49)
        Me.Frame98.TabIndex = 23
        Me.Frame98.TabStop = False
        Me.Frame98.Text = "His Call Key"
        Me.Frame17.BackColor = System.Drawing.SystemColors.Control
        Me.Frame17.Controls.Add(Me.CQKeyBox)
        Me.Frame17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame17.Location = New System.Drawing.Point(16, 311)
        Me.Frame17.Name = "Frame17"
        Me.Frame17.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame17.Size = New System.Drawing.Size(99, 49)
        Me.Frame17.TabIndex = 17
        Me.Frame17.TabStop = False
        Me.Frame17.Text = "CQ Key"
        Me.frame99.BackColor = System.Drawing.SystemColors.Control
        Me.frame99.Controls.Add(Me.MyCallKeyBox)
        Me.frame99.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frame99.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frame99.Location = New System.Drawing.Point(230, 311)
        Me.frame99.Name = "frame99"
        Me.frame99.Padding = New System.Windows.Forms.Padding(0)
        Me.frame99.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frame99.Size = New System.Drawing.Size(99, 49)
        Me.frame99.TabIndex = 19
        Me.frame99.TabStop = False
        Me.frame99.Text = "My Call Key"
        Me.Frame19.BackColor = System.Drawing.SystemColors.Control
        Me.Frame19.Controls.Add(Me.QSOB4KeyBox)
        Me.Frame19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame19.Location = New System.Drawing.Point(230, 360)
        Me.Frame19.Name = "Frame19"
        Me.Frame19.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame19.Size = New System.Drawing.Size(99, 49)
        Me.Frame19.TabIndex = 24
        Me.Frame19.TabStop = False
        Me.Frame19.Text = "QSO B4 Key"
        Me.Frame20.BackColor = System.Drawing.SystemColors.Control
        Me.Frame20.Controls.Add(Me.AgainKeyBox)
        Me.Frame20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame20.Location = New System.Drawing.Point(337, 310)
        Me.Frame20.Name = "Frame20"
        Me.Frame20.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame20.Size = New System.Drawing.Size(75, 49)
        Me.Frame20.TabIndex = 20
        Me.Frame20.TabStop = False
        Me.Frame20.Text = "Again  Key"
        Me.Frame97.BackColor = System.Drawing.SystemColors.Control
        Me.Frame97.Controls.Add(Me.EndofQSOKeyBox)
        Me.Frame97.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame97.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame97.Location = New System.Drawing.Point(123, 311)
        Me.Frame97.Name = "Frame97"
        Me.Frame97.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame97.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame97.Size = New System.Drawing.Size(99, 49)
        Me.Frame97.TabIndex = 18
        Me.Frame97.TabStop = False
        Me.Frame97.Text = "End of QSO Key"
        Me.CallExchSeparatorText.AcceptsReturn = True
        Me.CallExchSeparatorText.AccessibleName = "CW string between call and exchange"
        Me.CallExchSeparatorText.BackColor = System.Drawing.SystemColors.Window
        Me.CallExchSeparatorText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CallExchSeparatorText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CallExchSeparatorText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CallExchSeparatorText.Location = New System.Drawing.Point(270, 160)
        Me.CallExchSeparatorText.MaxLength = 0
        Me.CallExchSeparatorText.Name = "CallExchSeparatorText"
        Me.CallExchSeparatorText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CallExchSeparatorText.Size = New System.Drawing.Size(58, 20)
        Me.CallExchSeparatorText.TabIndex = 7
        Me.CallExchSeparatorText.Text = "CallExchSeparator"
        Me.Frame24.BackColor = System.Drawing.SystemColors.Control
        Me.Frame24.Controls.Add(Me.CutNumberStyle)
        Me.Frame24.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame24.Location = New System.Drawing.Point(337, 359)
        Me.Frame24.Name = "Frame24"
        Me.Frame24.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame24.Size = New System.Drawing.Size(182, 49)
        Me.Frame24.TabIndex = 25
        Me.Frame24.TabStop = False
        Me.Frame24.Text = "Cut Number Style (if enabled)"
        Me.CutNumberStyle.BackColor = System.Drawing.SystemColors.Window
        Me.CutNumberStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.CutNumberStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CutNumberStyle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CutNumberStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CutNumberStyle.Items.AddRange(New Object() {"T1234567890 (leading T)", "O1234567890 (leading O)", "T123456789T (all T)", "O123456789O (all O)", "T12345678NT (TN)", "O12345678NO (ON)", "TA2345678NT (TAN)", "TA234E678NT (TAEN)", "TAU34E67DNT"})
        Me.CutNumberStyle.Location = New System.Drawing.Point(8, 16)
        Me.CutNumberStyle.Name = "CutNumberStyle"
        Me.CutNumberStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CutNumberStyle.Size = New System.Drawing.Size(145, 22)
        Me.CutNumberStyle.TabIndex = 0
        Me.Frame31.BackColor = System.Drawing.SystemColors.Control
        Me.Frame31.Controls.Add(Me.NextCallKeyBox)
        Me.Frame31.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame31.Location = New System.Drawing.Point(419, 311)
        Me.Frame31.Name = "Frame31"
        Me.Frame31.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame31.Size = New System.Drawing.Size(81, 49)
        Me.Frame31.TabIndex = 21
        Me.Frame31.TabStop = False
        Me.Frame31.Text = "Next Call Key"
        Me._SSTab1_TabPage0.Controls.Add(Me.ErrorLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.TCPAddrLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label3)
        Me._SSTab1_TabPage0.Controls.Add(Me.DetailsLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.CWOtherLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.DigitalLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.RadioLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.PortLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me._so2r_2)
        Me._SSTab1_TabPage0.Controls.Add(Me._so2r_1)
        Me._SSTab1_TabPage0.Controls.Add(Me._so2r_0)
        Me._SSTab1_TabPage0.Controls.Add(Me.Frame1)
        Me._SSTab1_TabPage0.Controls.Add(Me.WarningMessage)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(694, 461)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Hardware"
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.ErrorLabel.Location = New System.Drawing.Point(105, 5)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(0, 14)
        Me.ErrorLabel.TabIndex = 1014
        Me.TCPAddrLabel.AutoSize = True
        Me.TCPAddrLabel.Location = New System.Drawing.Point(424, 347)
        Me.TCPAddrLabel.Name = "TCPAddrLabel"
        Me.TCPAddrLabel.Size = New System.Drawing.Size(63, 14)
        Me.TCPAddrLabel.TabIndex = 1013
        Me.TCPAddrLabel.Text = "IP Addr:Port"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(312, 438)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(277, 14)
        Me.Label3.TabIndex = 1012
        Me.Label3.Text = "Port                 Radio              Digital   CW/Other     Details"
        Me.Label3.Visible = False
        Me.DetailsLabel.AutoSize = True
        Me.DetailsLabel.Location = New System.Drawing.Point(497, 422)
        Me.DetailsLabel.Name = "DetailsLabel"
        Me.DetailsLabel.Size = New System.Drawing.Size(39, 14)
        Me.DetailsLabel.TabIndex = 1011
        Me.DetailsLabel.Text = "Details"
        Me.CWOtherLabel.AutoSize = True
        Me.CWOtherLabel.Location = New System.Drawing.Point(497, 406)
        Me.CWOtherLabel.Name = "CWOtherLabel"
        Me.CWOtherLabel.Size = New System.Drawing.Size(54, 14)
        Me.CWOtherLabel.TabIndex = 1010
        Me.CWOtherLabel.Text = "CW/Other"
        Me.DigitalLabel.AutoSize = True
        Me.DigitalLabel.Location = New System.Drawing.Point(497, 390)
        Me.DigitalLabel.Name = "DigitalLabel"
        Me.DigitalLabel.Size = New System.Drawing.Size(24, 14)
        Me.DigitalLabel.TabIndex = 1009
        Me.DigitalLabel.Text = "Digi"
        Me.RadioLabel.AutoSize = True
        Me.RadioLabel.Location = New System.Drawing.Point(497, 373)
        Me.RadioLabel.Name = "RadioLabel"
        Me.RadioLabel.Size = New System.Drawing.Size(34, 14)
        Me.RadioLabel.TabIndex = 1007
        Me.RadioLabel.Text = "Radio"
        Me.PortLabel.AutoSize = True
        Me.PortLabel.Location = New System.Drawing.Point(497, 356)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Size = New System.Drawing.Size(26, 14)
        Me.PortLabel.TabIndex = 1006
        Me.PortLabel.Text = "Port"
        Me.Frame1.AutoSize = True
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me._Label1_10)
        Me.Frame1.Controls.Add(Me._Label1_9)
        Me.Frame1.Controls.Add(Me._Label1_8)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(6, 18)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(300, 404)
        Me.Frame1.TabIndex = 74
        Me.Frame1.TabStop = False
        Me.Label1.Location = New System.Drawing.Point(31, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(201, 104)
        Me.Label1.TabIndex = 1004
        Me.Label1.Text = "Radio and port combo boxes added dynamically"
        Me.Label1.Visible = False
        Me._Label1_10.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_10.Location = New System.Drawing.Point(6, 279)
        Me._Label1_10.Name = "_Label1_10"
        Me._Label1_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_10.Size = New System.Drawing.Size(40, 17)
        Me._Label1_10.TabIndex = 1002
        Me._Label1_10.Text = "LPT3"
        Me._Label1_10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_9.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_9.Location = New System.Drawing.Point(6, 255)
        Me._Label1_9.Name = "_Label1_9"
        Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_9.Size = New System.Drawing.Size(40, 17)
        Me._Label1_9.TabIndex = 1001
        Me._Label1_9.Text = "LPT2"
        Me._Label1_9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_8.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_8.Location = New System.Drawing.Point(6, 231)
        Me._Label1_8.Name = "_Label1_8"
        Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_8.Size = New System.Drawing.Size(40, 17)
        Me._Label1_8.TabIndex = 1000
        Me._Label1_8.Text = "LPT1"
        Me._Label1_8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.WarningMessage.BackColor = System.Drawing.SystemColors.Control
        Me.WarningMessage.Cursor = System.Windows.Forms.Cursors.Default
        Me.WarningMessage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WarningMessage.ForeColor = System.Drawing.Color.Red
        Me.WarningMessage.Location = New System.Drawing.Point(222, 347)
        Me.WarningMessage.Name = "WarningMessage"
        Me.WarningMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WarningMessage.Size = New System.Drawing.Size(269, 42)
        Me.WarningMessage.TabIndex = 73
        Me.WarningMessage.Visible = False
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage5)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage6)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage7)
        Me.SSTab1.Controls.Add(Me.TabPage1)
        Me.SSTab1.Controls.Add(Me.BroadcastDataTab)
        Me.SSTab1.Controls.Add(Me.WSJTJTDXSetup)
        Me.SSTab1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(52, 18)
        Me.SSTab1.Location = New System.Drawing.Point(0, 27)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 2
        Me.SSTab1.Size = New System.Drawing.Size(702, 487)
        Me.SSTab1.TabIndex = 1
        Me.TabPage1.Controls.Add(Me.RealTimeScoringCheckBox)
        Me.TabPage1.Controls.Add(Me.lblScoreReportingNotes)
        Me.TabPage1.Controls.Add(Me.ScoreSumTotalsOnly)
        Me.TabPage1.Controls.Add(Me.IsStartReportingApp)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(694, 461)
        Me.TabPage1.TabIndex = 9
        Me.TabPage1.Text = "Score Reporting"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.lblScoreReportingNotes.Location = New System.Drawing.Point(35, 212)
        Me.lblScoreReportingNotes.Name = "lblScoreReportingNotes"
        Me.lblScoreReportingNotes.Size = New System.Drawing.Size(564, 52)
        Me.lblScoreReportingNotes.TabIndex = 6
        Me.lblScoreReportingNotes.Text = resources.GetString("lblScoreReportingNotes.Text")
        Me.GroupBox4.Controls.Add(Me.ScoreInterval)
        Me.GroupBox4.Location = New System.Drawing.Point(435, 132)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(215, 53)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Update Interval (mins)"
        Me.ScoreInterval.Location = New System.Drawing.Point(16, 19)
        Me.ScoreInterval.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.ScoreInterval.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.ScoreInterval.Name = "ScoreInterval"
        Me.ScoreInterval.Size = New System.Drawing.Size(43, 20)
        Me.ScoreInterval.TabIndex = 0
        Me.ScoreInterval.Value = New Decimal(New Integer() {5, 0, 0, 0})
        Me.GroupBox5.Controls.Add(Me.ScorePassword)
        Me.GroupBox5.Location = New System.Drawing.Point(209, 132)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(209, 53)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Real Time QSO  Reporting PIN"
        Me.ScorePassword.Location = New System.Drawing.Point(3, 19)
        Me.ScorePassword.Name = "ScorePassword"
        Me.ScorePassword.Size = New System.Drawing.Size(147, 20)
        Me.ScorePassword.TabIndex = 0
        Me.GroupBox3.Controls.Add(Me.ScoreUsername)
        Me.GroupBox3.Location = New System.Drawing.Point(35, 132)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(156, 53)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Score Reporting Username"
        Me.ScoreUsername.Location = New System.Drawing.Point(3, 19)
        Me.ScoreUsername.Name = "ScoreUsername"
        Me.ScoreUsername.Size = New System.Drawing.Size(147, 20)
        Me.ScoreUsername.TabIndex = 0
        Me.GroupBox2.Controls.Add(Me.ScoreReportingServer)
        Me.GroupBox2.Location = New System.Drawing.Point(35, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(287, 46)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Score Reporting Server"
        Me.ScoreReportingServer.FormattingEnabled = True
        Me.ScoreReportingServer.Items.AddRange(New Object() {"score distributor server", "cqcontest.net", "https://Contestonlinescore.com/post/"})
        Me.ScoreReportingServer.Location = New System.Drawing.Point(3, 16)
        Me.ScoreReportingServer.Name = "ScoreReportingServer"
        Me.ScoreReportingServer.Size = New System.Drawing.Size(278, 22)
        Me.ScoreReportingServer.TabIndex = 0
        Me.BroadcastDataTab.Controls.Add(Me.Label45)
        Me.BroadcastDataTab.Controls.Add(Me.GroupBox9)
        Me.BroadcastDataTab.Location = New System.Drawing.Point(4, 22)
        Me.BroadcastDataTab.Name = "BroadcastDataTab"
        Me.BroadcastDataTab.Size = New System.Drawing.Size(694, 461)
        Me.BroadcastDataTab.TabIndex = 10
        Me.BroadcastDataTab.Text = "Broadcast Data"
        Me.BroadcastDataTab.UseVisualStyleBackColor = True
        Me.Label45.Location = New System.Drawing.Point(25, 13)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(587, 49)
        Me.Label45.TabIndex = 154
        Me.Label45.Text = resources.GetString("Label45.Text")
        Me.GroupBox9.Controls.Add(Me.ExternalLookupError)
        Me.GroupBox9.Controls.Add(Me.BroadcastExternalLookupTextBox)
        Me.GroupBox9.Controls.Add(Me.BroadcastExternalLookupCheckBox)
        Me.GroupBox9.Controls.Add(Me.ScoreError)
        Me.GroupBox9.Controls.Add(Me.BroadcastScoreTextbox)
        Me.GroupBox9.Controls.Add(Me.BroadcastScoreCheckBox)
        Me.GroupBox9.Controls.Add(Me.RotorLabel)
        Me.GroupBox9.Controls.Add(Me.RotorError)
        Me.GroupBox9.Controls.Add(Me.SpotsError)
        Me.GroupBox9.Controls.Add(Me.BroadcastRotorTextbox)
        Me.GroupBox9.Controls.Add(Me.BroadcastSpotsTextbox)
        Me.GroupBox9.Controls.Add(Me.BroadcastSpotsCheckBox)
        Me.GroupBox9.Controls.Add(Me.ContactError)
        Me.GroupBox9.Controls.Add(Me.RadioError)
        Me.GroupBox9.Controls.Add(Me.DestinationError)
        Me.GroupBox9.Controls.Add(Me.BroadcastContactTextbox)
        Me.GroupBox9.Controls.Add(Me.BroadcastAllQSOsCheckBox)
        Me.GroupBox9.Controls.Add(Me.BroadcastRadioCheckBox)
        Me.GroupBox9.Controls.Add(Me.BroadcastContactCheckBox)
        Me.GroupBox9.Controls.Add(Me.BroadcastAppInfoCheckBox)
        Me.GroupBox9.Controls.Add(Me.BroadcastRadioTextbox)
        Me.GroupBox9.Controls.Add(Me.ApplicationInfoTextbox)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 65)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(624, 312)
        Me.GroupBox9.TabIndex = 1
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Type of data                                    IP Addr:Port IP Addr:Port..." &
    ""
        Me.ExternalLookupError.AutoSize = True
        Me.ExternalLookupError.Location = New System.Drawing.Point(174, 295)
        Me.ExternalLookupError.Name = "ExternalLookupError"
        Me.ExternalLookupError.Size = New System.Drawing.Size(105, 14)
        Me.ExternalLookupError.TabIndex = 21
        Me.ExternalLookupError.Text = "ExternalLookupError"
        Me.BroadcastExternalLookupTextBox.AccessibleName = "External Lookup Info IP Address:Port..."
        Me.BroadcastExternalLookupTextBox.Location = New System.Drawing.Point(177, 272)
        Me.BroadcastExternalLookupTextBox.Name = "BroadcastExternalLookupTextBox"
        Me.BroadcastExternalLookupTextBox.Size = New System.Drawing.Size(431, 20)
        Me.BroadcastExternalLookupTextBox.TabIndex = 20
        Me.ScoreError.AutoSize = True
        Me.ScoreError.Location = New System.Drawing.Point(174, 255)
        Me.ScoreError.Name = "ScoreError"
        Me.ScoreError.Size = New System.Drawing.Size(60, 14)
        Me.ScoreError.TabIndex = 18
        Me.ScoreError.Text = "ScoreError"
        Me.BroadcastScoreTextbox.AccessibleName = "Rotor Info IP Address:Port..."
        Me.BroadcastScoreTextbox.Location = New System.Drawing.Point(177, 232)
        Me.BroadcastScoreTextbox.Name = "BroadcastScoreTextbox"
        Me.BroadcastScoreTextbox.Size = New System.Drawing.Size(431, 20)
        Me.BroadcastScoreTextbox.TabIndex = 17
        Me.BroadcastScoreCheckBox.AutoSize = True
        Me.BroadcastScoreCheckBox.Location = New System.Drawing.Point(6, 232)
        Me.BroadcastScoreCheckBox.Name = "BroadcastScoreCheckBox"
        Me.BroadcastScoreCheckBox.Size = New System.Drawing.Size(55, 18)
        Me.BroadcastScoreCheckBox.TabIndex = 16
        Me.BroadcastScoreCheckBox.Text = "Score"
        Me.BroadcastScoreCheckBox.UseVisualStyleBackColor = True
        Me.RotorLabel.AutoSize = True
        Me.RotorLabel.Location = New System.Drawing.Point(21, 196)
        Me.RotorLabel.Name = "RotorLabel"
        Me.RotorLabel.Size = New System.Drawing.Size(33, 14)
        Me.RotorLabel.TabIndex = 12
        Me.RotorLabel.Text = "Rotor"
        Me.RotorError.AutoSize = True
        Me.RotorError.Location = New System.Drawing.Point(174, 213)
        Me.RotorError.Name = "RotorError"
        Me.RotorError.Size = New System.Drawing.Size(57, 14)
        Me.RotorError.TabIndex = 15
        Me.RotorError.Text = "RotorError"
        Me.SpotsError.AutoSize = True
        Me.SpotsError.Location = New System.Drawing.Point(174, 173)
        Me.SpotsError.Name = "SpotsError"
        Me.SpotsError.Size = New System.Drawing.Size(59, 14)
        Me.SpotsError.TabIndex = 13
        Me.SpotsError.Text = "SpotsError"
        Me.BroadcastRotorTextbox.AccessibleName = "Rotor Info IP Address:Port..."
        Me.BroadcastRotorTextbox.Location = New System.Drawing.Point(177, 190)
        Me.BroadcastRotorTextbox.Name = "BroadcastRotorTextbox"
        Me.BroadcastRotorTextbox.Size = New System.Drawing.Size(431, 20)
        Me.BroadcastRotorTextbox.TabIndex = 14
        Me.BroadcastSpotsTextbox.AccessibleName = "Spot Info IP Address:Port..."
        Me.BroadcastSpotsTextbox.Location = New System.Drawing.Point(177, 152)
        Me.BroadcastSpotsTextbox.Name = "BroadcastSpotsTextbox"
        Me.BroadcastSpotsTextbox.Size = New System.Drawing.Size(431, 20)
        Me.BroadcastSpotsTextbox.TabIndex = 11
        Me.BroadcastSpotsCheckBox.AutoSize = True
        Me.BroadcastSpotsCheckBox.Location = New System.Drawing.Point(6, 152)
        Me.BroadcastSpotsCheckBox.Name = "BroadcastSpotsCheckBox"
        Me.BroadcastSpotsCheckBox.Size = New System.Drawing.Size(54, 18)
        Me.BroadcastSpotsCheckBox.TabIndex = 9
        Me.BroadcastSpotsCheckBox.Text = "Spots"
        Me.BroadcastSpotsCheckBox.UseVisualStyleBackColor = True
        Me.ContactError.AutoSize = True
        Me.ContactError.Location = New System.Drawing.Point(174, 133)
        Me.ContactError.Name = "ContactError"
        Me.ContactError.Size = New System.Drawing.Size(68, 14)
        Me.ContactError.TabIndex = 10
        Me.ContactError.Text = "ContactError"
        Me.RadioError.AutoSize = True
        Me.RadioError.Location = New System.Drawing.Point(174, 91)
        Me.RadioError.Name = "RadioError"
        Me.RadioError.Size = New System.Drawing.Size(58, 14)
        Me.RadioError.TabIndex = 5
        Me.RadioError.Text = "RadioError"
        Me.DestinationError.AutoSize = True
        Me.DestinationError.Location = New System.Drawing.Point(174, 52)
        Me.DestinationError.Name = "DestinationError"
        Me.DestinationError.Size = New System.Drawing.Size(84, 14)
        Me.DestinationError.TabIndex = 2
        Me.DestinationError.Text = "DestinationError"
        Me.BroadcastContactTextbox.AccessibleName = "Contact Info IP Address:Port..."
        Me.BroadcastContactTextbox.Location = New System.Drawing.Point(177, 108)
        Me.BroadcastContactTextbox.Name = "BroadcastContactTextbox"
        Me.BroadcastContactTextbox.Size = New System.Drawing.Size(431, 20)
        Me.BroadcastContactTextbox.TabIndex = 8
        Me.BroadcastRadioTextbox.AccessibleName = "Radio Info IP Address:Port..."

    End Sub

End Class
End Namespace
