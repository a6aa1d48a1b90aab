Namespace AlleRel.Net
Partial Class Configurer
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configurer))
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(109, 14)
        Me.Label4.TabIndex = 271
        Me.Label4.Text = "MMVARI RTTY Mode:"
        '
        'MMVARI1SetupFrame
        '
        Me.MMVARI1SetupFrame.BackColor = System.Drawing.SystemColors.Control
        Me.MMVARI1SetupFrame.Controls.Add(Me.cmbMMVARI1FSKPortType)
        Me.MMVARI1SetupFrame.Controls.Add(Me.MMVARI1Mode1)
        Me.MMVARI1SetupFrame.Controls.Add(Me.MMVARI1Mode0)
        Me.MMVARI1SetupFrame.Controls.Add(Me.Label5)
        Me.MMVARI1SetupFrame.Controls.Add(Me.lblMMVARIMode)
        Me.MMVARI1SetupFrame.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMVARI1SetupFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMVARI1SetupFrame.Location = New System.Drawing.Point(8, 331)
        Me.MMVARI1SetupFrame.Name = "MMVARI1SetupFrame"
        Me.MMVARI1SetupFrame.Padding = New System.Windows.Forms.Padding(0)
        Me.MMVARI1SetupFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMVARI1SetupFrame.Size = New System.Drawing.Size(201, 57)
        Me.MMVARI1SetupFrame.TabIndex = 264
        Me.MMVARI1SetupFrame.TabStop = False
        Me.MMVARI1SetupFrame.Text = "DI-1 MMVARI Setup"
        Me.ToolTip1.SetToolTip(Me.MMVARI1SetupFrame, "This section is for configuring MMVARI's RTTY Mode Keying Type. All Other modes w" &
        "ill use AFSK Keying.")
        '
        'cmbMMVARI1FSKPortType
        '
        Me.cmbMMVARI1FSKPortType.AccessibleName = "DI-1 FSK Port"
        Me.cmbMMVARI1FSKPortType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMMVARI1FSKPortType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMMVARI1FSKPortType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMMVARI1FSKPortType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMMVARI1FSKPortType.Items.AddRange(New Object() {"FSK8250", "EXTFSK", "EXTFSK64", "TinyFSK"})
        Me.cmbMMVARI1FSKPortType.Location = New System.Drawing.Point(124, 30)
        Me.cmbMMVARI1FSKPortType.Name = "cmbMMVARI1FSKPortType"
        Me.cmbMMVARI1FSKPortType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMMVARI1FSKPortType.Size = New System.Drawing.Size(73, 22)
        Me.cmbMMVARI1FSKPortType.TabIndex = 268
        Me.cmbMMVARI1FSKPortType.Text = "Select"
        Me.ToolTip1.SetToolTip(Me.cmbMMVARI1FSKPortType, resources.GetString("cmbMMVARI1FSKPortType.ToolTip"))
        '
        'MMVARI1Mode1
        '
        Me.MMVARI1Mode1.AccessibleName = "DI-1 FSK"
        Me.MMVARI1Mode1.BackColor = System.Drawing.SystemColors.Control
        Me.MMVARI1Mode1.Cursor = System.Windows.Forms.Cursors.Default
        Me.MMVARI1Mode1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMVARI1Mode1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMVARI1Mode1.Location = New System.Drawing.Point(68, 32)
        Me.MMVARI1Mode1.Name = "MMVARI1Mode1"
        Me.MMVARI1Mode1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMVARI1Mode1.Size = New System.Drawing.Size(49, 17)
        Me.MMVARI1Mode1.TabIndex = 267
        Me.MMVARI1Mode1.TabStop = True
        Me.MMVARI1Mode1.Tag = "1"
        Me.MMVARI1Mode1.Text = "FSK"
        Me.MMVARI1Mode1.UseVisualStyleBackColor = False
        '
        'MMVARI1Mode0
        '
        Me.MMVARI1Mode0.AccessibleName = "DI-1 AFSK"
        Me.MMVARI1Mode0.BackColor = System.Drawing.SystemColors.Control
        Me.MMVARI1Mode0.Cursor = System.Windows.Forms.Cursors.Default
        Me.MMVARI1Mode0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMVARI1Mode0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMVARI1Mode0.Location = New System.Drawing.Point(8, 32)
        Me.MMVARI1Mode0.Name = "MMVARI1Mode0"
        Me.MMVARI1Mode0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMVARI1Mode0.Size = New System.Drawing.Size(54, 17)
        Me.MMVARI1Mode0.TabIndex = 266
        Me.MMVARI1Mode0.TabStop = True
        Me.MMVARI1Mode0.Tag = "0"
        Me.MMVARI1Mode0.Text = "AFSK"
        Me.MMVARI1Mode0.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(139, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(46, 14)
        Me.Label5.TabIndex = 269
        Me.Label5.Text = "FSKPort"
        '
        'lblMMVARIMode
        '
        Me.lblMMVARIMode.AutoSize = True
        Me.lblMMVARIMode.BackColor = System.Drawing.Color.Transparent
        Me.lblMMVARIMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMMVARIMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMMVARIMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMMVARIMode.Location = New System.Drawing.Point(8, 16)
        Me.lblMMVARIMode.Name = "lblMMVARIMode"
        Me.lblMMVARIMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMMVARIMode.Size = New System.Drawing.Size(109, 14)
        Me.lblMMVARIMode.TabIndex = 265
        Me.lblMMVARIMode.Text = "MMVARI RTTY Mode:"
        '
        'FraFldigiSetup1
        '
        Me.FraFldigiSetup1.BackColor = System.Drawing.SystemColors.Control
        Me.FraFldigiSetup1.Controls.Add(Me.cbFldigiPath2)
        Me.FraFldigiSetup1.Controls.Add(Me.txtFldigiPath1)
        Me.FraFldigiSetup1.Controls.Add(Me.lblFldigiPath1)
        Me.FraFldigiSetup1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraFldigiSetup1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraFldigiSetup1.Location = New System.Drawing.Point(216, 272)
        Me.FraFldigiSetup1.Name = "FraFldigiSetup1"
        Me.FraFldigiSetup1.Padding = New System.Windows.Forms.Padding(0)
        Me.FraFldigiSetup1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraFldigiSetup1.Size = New System.Drawing.Size(300, 57)
        Me.FraFldigiSetup1.TabIndex = 258
        Me.FraFldigiSetup1.TabStop = False
        Me.FraFldigiSetup1.Text = "DI2 Fldigi Setup (If used)"
        Me.ToolTip1.SetToolTip(Me.FraFldigiSetup1, "If you plan on using Fldigi as your Digital Engine for DI2 then you will need to " &
        "set the path to Fldig Here.")
        '
        'cbFldigiPath2
        '
        Me.cbFldigiPath2.BackColor = System.Drawing.SystemColors.Control
        Me.cbFldigiPath2.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.cbFldigiPath2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFldigiPath2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbFldigiPath2.Location = New System.Drawing.Point(239, 32)
        Me.cbFldigiPath2.Name = "cbFldigiPath2"
        Me.cbFldigiPath2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbFldigiPath2.Size = New System.Drawing.Size(56, 20)
        Me.cbFldigiPath2.TabIndex = 260
        Me.cbFldigiPath2.Tag = "3"
        Me.cbFldigiPath2.Text = "Select"
        Me.cbFldigiPath2.UseVisualStyleBackColor = False
        '
        'txtFldigiPath1
        '
        Me.txtFldigiPath1.AcceptsReturn = True
        Me.txtFldigiPath1.AccessibleName = "DI-2 FLDIGI Path"
        Me.txtFldigiPath1.BackColor = System.Drawing.SystemColors.Window
        Me.txtFldigiPath1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFldigiPath1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFldigiPath1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFldigiPath1.Location = New System.Drawing.Point(8, 32)
        Me.txtFldigiPath1.MaxLength = 0
        Me.txtFldigiPath1.Name = "txtFldigiPath1"
        Me.txtFldigiPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFldigiPath1.Size = New System.Drawing.Size(225, 20)
        Me.txtFldigiPath1.TabIndex = 259
        Me.ToolTip1.SetToolTip(Me.txtFldigiPath1, "This is the path to where Fldigi.exe is located. Fldigi Configuration files will " &
        "be created in this directory also.")
        '
        'lblFldigiPath1
        '
        Me.lblFldigiPath1.AutoSize = True
        Me.lblFldigiPath1.BackColor = System.Drawing.Color.Transparent
        Me.lblFldigiPath1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldigiPath1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFldigiPath1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldigiPath1.Location = New System.Drawing.Point(8, 16)
        Me.lblFldigiPath1.Name = "lblFldigiPath1"
        Me.lblFldigiPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldigiPath1.Size = New System.Drawing.Size(58, 14)
        Me.lblFldigiPath1.TabIndex = 261
        Me.lblFldigiPath1.Text = "Fldigi Path:"
        '
        'FraFldigiSetup0
        '
        Me.FraFldigiSetup0.BackColor = System.Drawing.SystemColors.Control
        Me.FraFldigiSetup0.Controls.Add(Me.txtFldigiPath0)
        Me.FraFldigiSetup0.Controls.Add(Me.cbFldigiPath1)
        Me.FraFldigiSetup0.Controls.Add(Me.lblFldigiPath0)
        Me.FraFldigiSetup0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraFldigiSetup0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraFldigiSetup0.Location = New System.Drawing.Point(216, 216)
        Me.FraFldigiSetup0.Name = "FraFldigiSetup0"
        Me.FraFldigiSetup0.Padding = New System.Windows.Forms.Padding(0)
        Me.FraFldigiSetup0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraFldigiSetup0.Size = New System.Drawing.Size(300, 57)
        Me.FraFldigiSetup0.TabIndex = 254
        Me.FraFldigiSetup0.TabStop = False
        Me.FraFldigiSetup0.Text = "DI-1 Fldigi Setup (If used)"
        Me.ToolTip1.SetToolTip(Me.FraFldigiSetup0, "If you plan on using Fldigi as your Digital Engine for DI1 then you will need to " &
        "set the path to Fldig Here.")
        '
        'txtFldigiPath0
        '
        Me.txtFldigiPath0.AcceptsReturn = True
        Me.txtFldigiPath0.AccessibleName = "DI-1 FLDIGI Path"
        Me.txtFldigiPath0.BackColor = System.Drawing.SystemColors.Window
        Me.txtFldigiPath0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFldigiPath0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFldigiPath0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFldigiPath0.Location = New System.Drawing.Point(8, 32)
        Me.txtFldigiPath0.MaxLength = 0
        Me.txtFldigiPath0.Name = "txtFldigiPath0"
        Me.txtFldigiPath0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFldigiPath0.Size = New System.Drawing.Size(225, 20)
        Me.txtFldigiPath0.TabIndex = 256
        Me.ToolTip1.SetToolTip(Me.txtFldigiPath0, "This is the path to where Fldigi.exe is located. Fldigi Configuration files will " &
        "be created in this directory also.")
        '
        'cbFldigiPath1
        '
        Me.cbFldigiPath1.BackColor = System.Drawing.SystemColors.Control
        Me.cbFldigiPath1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbFldigiPath1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFldigiPath1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbFldigiPath1.Location = New System.Drawing.Point(239, 33)
        Me.cbFldigiPath1.Name = "cbFldigiPath1"
        Me.cbFldigiPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbFldigiPath1.Size = New System.Drawing.Size(56, 22)
        Me.cbFldigiPath1.TabIndex = 255
        Me.cbFldigiPath1.Tag = "2"
        Me.cbFldigiPath1.Text = "Select"
        Me.cbFldigiPath1.UseVisualStyleBackColor = False
        '
        'lblFldigiPath0
        '
        Me.lblFldigiPath0.AutoSize = True
        Me.lblFldigiPath0.BackColor = System.Drawing.Color.Transparent
        Me.lblFldigiPath0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldigiPath0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFldigiPath0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldigiPath0.Location = New System.Drawing.Point(8, 16)
        Me.lblFldigiPath0.Name = "lblFldigiPath0"
        Me.lblFldigiPath0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldigiPath0.Size = New System.Drawing.Size(58, 14)
        Me.lblFldigiPath0.TabIndex = 257
        Me.lblFldigiPath0.Text = "Fldigi Path:"
        '
        'Mmtty1PathFrame1
        '
        Me.Mmtty1PathFrame1.BackColor = System.Drawing.SystemColors.Control
        Me.Mmtty1PathFrame1.Controls.Add(Me.cbMMTTY1Path1)
        Me.Mmtty1PathFrame1.Controls.Add(Me.txtMmtty1Path1)
        Me.Mmtty1PathFrame1.Controls.Add(Me.MMTTY2Mode0)
        Me.Mmtty1PathFrame1.Controls.Add(Me.MMTTY2Mode1)
        Me.Mmtty1PathFrame1.Controls.Add(Me.lblMMTTYPath1)
        Me.Mmtty1PathFrame1.Controls.Add(Me.lblMMTTYMode1)
        Me.Mmtty1PathFrame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mmtty1PathFrame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Mmtty1PathFrame1.Location = New System.Drawing.Point(216, 128)
        Me.Mmtty1PathFrame1.Name = "Mmtty1PathFrame1"
        Me.Mmtty1PathFrame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Mmtty1PathFrame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mmtty1PathFrame1.Size = New System.Drawing.Size(300, 81)
        Me.Mmtty1PathFrame1.TabIndex = 247
        Me.Mmtty1PathFrame1.TabStop = False
        Me.Mmtty1PathFrame1.Text = "DI-2 MMTTY Setup (If used)"
        Me.ToolTip1.SetToolTip(Me.Mmtty1PathFrame1, "This section is used for setting the Mode and location of MMTTY for the second dig" &
        "ital window")
        '
        'cbMMTTY1Path1
        '
        Me.cbMMTTY1Path1.BackColor = System.Drawing.SystemColors.Control
        Me.cbMMTTY1Path1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbMMTTY1Path1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbMMTTY1Path1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbMMTTY1Path1.Location = New System.Drawing.Point(239, 56)
        Me.cbMMTTY1Path1.Name = "cbMMTTY1Path1"
        Me.cbMMTTY1Path1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbMMTTY1Path1.Size = New System.Drawing.Size(56, 22)
        Me.cbMMTTY1Path1.TabIndex = 251
        Me.cbMMTTY1Path1.Tag = "1"
        Me.cbMMTTY1Path1.Text = "Select"
        Me.cbMMTTY1Path1.UseVisualStyleBackColor = False
        '
        'txtMmtty1Path1
        '
        Me.txtMmtty1Path1.AcceptsReturn = True
        Me.txtMmtty1Path1.AccessibleName = "DI-2 MMTTY Path"
        Me.txtMmtty1Path1.BackColor = System.Drawing.SystemColors.Window
        Me.txtMmtty1Path1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMmtty1Path1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMmtty1Path1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMmtty1Path1.Location = New System.Drawing.Point(8, 56)
        Me.txtMmtty1Path1.MaxLength = 0
        Me.txtMmtty1Path1.Name = "txtMmtty1Path1"
        Me.txtMmtty1Path1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMmtty1Path1.Size = New System.Drawing.Size(225, 20)
        Me.txtMmtty1Path1.TabIndex = 250
        Me.ToolTip1.SetToolTip(Me.txtMmtty1Path1, "Second Digital Interface -- Local disk directory and filename where you installed" &
        " MMTTY or 2Tone")
        '
        'MMTTY2Mode0
        '
        Me.MMTTY2Mode0.BackColor = System.Drawing.SystemColors.Control
        Me.MMTTY2Mode0.Cursor = System.Windows.Forms.Cursors.Default
        Me.MMTTY2Mode0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMTTY2Mode0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMTTY2Mode0.Location = New System.Drawing.Point(104, 16)
        Me.MMTTY2Mode0.Name = "MMTTY2Mode0"
        Me.MMTTY2Mode0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMTTY2Mode0.Size = New System.Drawing.Size(57, 17)
        Me.MMTTY2Mode0.TabIndex = 249
        Me.MMTTY2Mode0.TabStop = True
        Me.MMTTY2Mode0.Tag = "0"
        Me.MMTTY2Mode0.Text = "AFSK"
        Me.ToolTip1.SetToolTip(Me.MMTTY2Mode0, "Click if using soundcard tones for RTTY signals (Audio Frequency Shift Keying)")
        Me.MMTTY2Mode0.UseVisualStyleBackColor = False
        '
        'MMTTY2Mode1
        '
        Me.MMTTY2Mode1.BackColor = System.Drawing.SystemColors.Control
        Me.MMTTY2Mode1.Cursor = System.Windows.Forms.Cursors.Default
        Me.MMTTY2Mode1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMTTY2Mode1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMTTY2Mode1.Location = New System.Drawing.Point(180, 15)
        Me.MMTTY2Mode1.Name = "MMTTY2Mode1"
        Me.MMTTY2Mode1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMTTY2Mode1.Size = New System.Drawing.Size(53, 17)
        Me.MMTTY2Mode1.TabIndex = 248
        Me.MMTTY2Mode1.TabStop = True
        Me.MMTTY2Mode1.Tag = "1"
        Me.MMTTY2Mode1.Text = "FSK"
        Me.ToolTip1.SetToolTip(Me.MMTTY2Mode1, "Click if using serial port pins to key RTTY signals (Frequency Shift Keying)")
        Me.MMTTY2Mode1.UseVisualStyleBackColor = False
        '
        'lblMMTTYPath1
        '
        Me.lblMMTTYPath1.AutoSize = True
        Me.lblMMTTYPath1.BackColor = System.Drawing.Color.Transparent
        Me.lblMMTTYPath1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMMTTYPath1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMMTTYPath1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMMTTYPath1.Location = New System.Drawing.Point(8, 40)
        Me.lblMMTTYPath1.Name = "lblMMTTYPath1"
        Me.lblMMTTYPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMMTTYPath1.Size = New System.Drawing.Size(70, 14)
        Me.lblMMTTYPath1.TabIndex = 253
        Me.lblMMTTYPath1.Text = "MMTTY Path:"
        '
        'lblMMTTYMode1
        '
        Me.lblMMTTYMode1.AutoSize = True
        Me.lblMMTTYMode1.BackColor = System.Drawing.Color.Transparent
        Me.lblMMTTYMode1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMMTTYMode1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMMTTYMode1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMMTTYMode1.Location = New System.Drawing.Point(8, 16)
        Me.lblMMTTYMode1.Name = "lblMMTTYMode1"
        Me.lblMMTTYMode1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMMTTYMode1.Size = New System.Drawing.Size(75, 14)
        Me.lblMMTTYMode1.TabIndex = 252
        Me.lblMMTTYMode1.Text = "MMTTY Mode:"
        '
        'Mmtty1PathFrame0
        '
        Me.Mmtty1PathFrame0.BackColor = System.Drawing.SystemColors.Control
        Me.Mmtty1PathFrame0.Controls.Add(Me.txtMmtty1Path0)
        Me.Mmtty1PathFrame0.Controls.Add(Me.cbMMTTY1Path0)
        Me.Mmtty1PathFrame0.Controls.Add(Me.MMTTY1Mode0)
        Me.Mmtty1PathFrame0.Controls.Add(Me.MMTTY1Mode1)
        Me.Mmtty1PathFrame0.Controls.Add(Me.lblMMTTYPath0)
        Me.Mmtty1PathFrame0.Controls.Add(Me.lblMMTTYMode0)
        Me.Mmtty1PathFrame0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mmtty1PathFrame0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Mmtty1PathFrame0.Location = New System.Drawing.Point(216, 39)
        Me.Mmtty1PathFrame0.Name = "Mmtty1PathFrame0"
        Me.Mmtty1PathFrame0.Padding = New System.Windows.Forms.Padding(0)
        Me.Mmtty1PathFrame0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mmtty1PathFrame0.Size = New System.Drawing.Size(300, 90)
        Me.Mmtty1PathFrame0.TabIndex = 240
        Me.Mmtty1PathFrame0.TabStop = False
        Me.Mmtty1PathFrame0.Text = "DI-1 MMTTY Setup (If used)"
        Me.ToolTip1.SetToolTip(Me.Mmtty1PathFrame0, "This section is used for setting the Mode and location of MMTTY for the first dig" &
        "ital window")
        '
        'txtMmtty1Path0
        '
        Me.txtMmtty1Path0.AcceptsReturn = True
        Me.txtMmtty1Path0.AccessibleName = "DI-1 MMTTY Path"
        Me.txtMmtty1Path0.BackColor = System.Drawing.SystemColors.Window
        Me.txtMmtty1Path0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMmtty1Path0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMmtty1Path0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMmtty1Path0.Location = New System.Drawing.Point(8, 56)
        Me.txtMmtty1Path0.MaxLength = 0
        Me.txtMmtty1Path0.Name = "txtMmtty1Path0"
        Me.txtMmtty1Path0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMmtty1Path0.Size = New System.Drawing.Size(225, 20)
        Me.txtMmtty1Path0.TabIndex = 244
        Me.ToolTip1.SetToolTip(Me.txtMmtty1Path0, "First Digital Interface -- Local disk directory and filename where you installed M" &
        "MTTY or 2Tone")
        '
        'cbMMTTY1Path0
        '
        Me.cbMMTTY1Path0.BackColor = System.Drawing.SystemColors.Control
        Me.cbMMTTY1Path0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbMMTTY1Path0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbMMTTY1Path0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbMMTTY1Path0.Location = New System.Drawing.Point(239, 56)
        Me.cbMMTTY1Path0.Name = "cbMMTTY1Path0"
        Me.cbMMTTY1Path0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbMMTTY1Path0.Size = New System.Drawing.Size(56, 20)
        Me.cbMMTTY1Path0.TabIndex = 243
        Me.cbMMTTY1Path0.Tag = "0"
        Me.cbMMTTY1Path0.Text = "Select"
        Me.cbMMTTY1Path0.UseVisualStyleBackColor = False
        '
        'MMTTY1Mode0
        '
        Me.MMTTY1Mode0.BackColor = System.Drawing.SystemColors.Control
        Me.MMTTY1Mode0.Cursor = System.Windows.Forms.Cursors.Default
        Me.MMTTY1Mode0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMTTY1Mode0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMTTY1Mode0.Location = New System.Drawing.Point(104, 14)
        Me.MMTTY1Mode0.Name = "MMTTY1Mode0"
        Me.MMTTY1Mode0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMTTY1Mode0.Size = New System.Drawing.Size(70, 21)
        Me.MMTTY1Mode0.TabIndex = 242
        Me.MMTTY1Mode0.TabStop = True
        Me.MMTTY1Mode0.Tag = "0"
        Me.MMTTY1Mode0.Text = "AFSK"
        Me.ToolTip1.SetToolTip(Me.MMTTY1Mode0, "Click if using soundcard tones for RTTY signals (Audio Frequency Shift Keying)")
        Me.MMTTY1Mode0.UseVisualStyleBackColor = False
        '
        'MMTTY1Mode1
        '
        Me.MMTTY1Mode1.BackColor = System.Drawing.SystemColors.Control
        Me.MMTTY1Mode1.Cursor = System.Windows.Forms.Cursors.Default
        Me.MMTTY1Mode1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MMTTY1Mode1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MMTTY1Mode1.Location = New System.Drawing.Point(180, 16)
        Me.MMTTY1Mode1.Name = "MMTTY1Mode1"
        Me.MMTTY1Mode1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MMTTY1Mode1.Size = New System.Drawing.Size(66, 17)
        Me.MMTTY1Mode1.TabIndex = 241
        Me.MMTTY1Mode1.TabStop = True
        Me.MMTTY1Mode1.Tag = "1"
        Me.MMTTY1Mode1.Text = "FSK"
        Me.ToolTip1.SetToolTip(Me.MMTTY1Mode1, "Click if using serial port pins to key RTTY signals (Frequency Shift Keying)")
        Me.MMTTY1Mode1.UseVisualStyleBackColor = False
        '
        'lblMMTTYPath0
        '
        Me.lblMMTTYPath0.AutoSize = True
        Me.lblMMTTYPath0.BackColor = System.Drawing.Color.Transparent
        Me.lblMMTTYPath0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMMTTYPath0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMMTTYPath0.ForeColor = System.Drawing.Color.Black
        Me.lblMMTTYPath0.Location = New System.Drawing.Point(8, 40)
        Me.lblMMTTYPath0.Name = "lblMMTTYPath0"
        Me.lblMMTTYPath0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMMTTYPath0.Size = New System.Drawing.Size(70, 14)
        Me.lblMMTTYPath0.TabIndex = 246
        Me.lblMMTTYPath0.Text = "MMTTY Path:"
        '
        'lblMMTTYMode0
        '
        Me.lblMMTTYMode0.AutoSize = True
        Me.lblMMTTYMode0.BackColor = System.Drawing.Color.Transparent
        Me.lblMMTTYMode0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMMTTYMode0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMMTTYMode0.ForeColor = System.Drawing.Color.Black
        Me.lblMMTTYMode0.Location = New System.Drawing.Point(8, 16)
        Me.lblMMTTYMode0.Name = "lblMMTTYMode0"
        Me.lblMMTTYMode0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMMTTYMode0.Size = New System.Drawing.Size(75, 14)
        Me.lblMMTTYMode0.TabIndex = 245
        Me.lblMMTTYMode0.Text = "MMTTY Mode:"
        '
        'NextCallKeyBox
        '
        Me.NextCallKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.NextCallKeyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.NextCallKeyBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NextCallKeyBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NextCallKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NextCallKeyBox.Items.AddRange(New Object() {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12", "Disabled"})
        Me.NextCallKeyBox.Location = New System.Drawing.Point(8, 16)
        Me.NextCallKeyBox.Name = "NextCallKeyBox"
        Me.NextCallKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NextCallKeyBox.Size = New System.Drawing.Size(65, 22)
        Me.NextCallKeyBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.NextCallKeyBox, "This is used to tell the logger what Function Key  the LOGThenPOP macro is locate" &
        "d if you are using SO Callstacking.")
        '
        'CutNumbers
        '
        Me.CutNumbers.BackColor = System.Drawing.SystemColors.Control
        Me.CutNumbers.Cursor = System.Windows.Forms.Cursors.Default
        Me.CutNumbers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CutNumbers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CutNumbers.Location = New System.Drawing.Point(16, 70)
        Me.CutNumbers.Name = "CutNumbers"
        Me.CutNumbers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CutNumbers.Size = New System.Drawing.Size(161, 27)
        Me.CutNumbers.TabIndex = 2
        Me.CutNumbers.Text = "Send cut numbers"
        Me.ToolTip1.SetToolTip(Me.CutNumbers, "On CW, sends short form of numbers - see Cut Number Style below")
        Me.CutNumbers.UseVisualStyleBackColor = False
        '
        'TULogKeycodeText
        '
        Me.TULogKeycodeText.AcceptsReturn = True
        Me.TULogKeycodeText.AccessibleName = "Key Code of TU or Log key Substitute"
        Me.TULogKeycodeText.BackColor = System.Drawing.SystemColors.Window
        Me.TULogKeycodeText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TULogKeycodeText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TULogKeycodeText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TULogKeycodeText.Location = New System.Drawing.Point(270, 227)
        Me.TULogKeycodeText.MaxLength = 0
        Me.TULogKeycodeText.Name = "TULogKeycodeText"
        Me.TULogKeycodeText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TULogKeycodeText.Size = New System.Drawing.Size(58, 20)
        Me.TULogKeycodeText.TabIndex = 14
        Me.TULogKeycodeText.Text = "TULogKeycodeText"
        Me.ToolTip1.SetToolTip(Me.TULogKeycodeText, "If you want to choose a key to to be used to sending TU & log the contact, specif" &
        "y its keycode here.  Use 0 to disable this function. Default is 222 (' key).")
        '
        'InsKeycodeText
        '
        Me.InsKeycodeText.AcceptsReturn = True
        Me.InsKeycodeText.AccessibleName = "Key code of insert key"
        Me.InsKeycodeText.BackColor = System.Drawing.SystemColors.Window
        Me.InsKeycodeText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InsKeycodeText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InsKeycodeText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InsKeycodeText.Location = New System.Drawing.Point(270, 197)
        Me.InsKeycodeText.MaxLength = 0
        Me.InsKeycodeText.Name = "InsKeycodeText"
        Me.InsKeycodeText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsKeycodeText.Size = New System.Drawing.Size(58, 20)
        Me.InsKeycodeText.TabIndex = 10
        Me.InsKeycodeText.Text = "InsKeycodeText"
        Me.ToolTip1.SetToolTip(Me.InsKeycodeText, "If you want to choose a key to to be used to sending call & exchange, specify it" &
        "s keycode here.  Use 0 to disable this function. Default is 186 (; key).")
        '
        'SendPartialCalls
        '
        Me.SendPartialCalls.BackColor = System.Drawing.SystemColors.Control
        Me.SendPartialCalls.Cursor = System.Windows.Forms.Cursors.Default
        Me.SendPartialCalls.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendPartialCalls.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SendPartialCalls.Location = New System.Drawing.Point(16, 130)
        Me.SendPartialCalls.Name = "SendPartialCalls"
        Me.SendPartialCalls.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SendPartialCalls.Size = New System.Drawing.Size(145, 27)
        Me.SendPartialCalls.TabIndex = 6
        Me.SendPartialCalls.Text = "Send partial calls "
        Me.ToolTip1.SetToolTip(Me.SendPartialCalls, "If selected, the corrected part of a call will be sent, not the whole call.")
        Me.SendPartialCalls.UseVisualStyleBackColor = False
        '
        'ContestSpacing
        '
        Me.ContestSpacing.BackColor = System.Drawing.SystemColors.Control
        Me.ContestSpacing.Cursor = System.Windows.Forms.Cursors.Default
        Me.ContestSpacing.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContestSpacing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ContestSpacing.Location = New System.Drawing.Point(16, 160)
        Me.ContestSpacing.Name = "ContestSpacing"
        Me.ContestSpacing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContestSpacing.Size = New System.Drawing.Size(185, 27)
        Me.ContestSpacing.TabIndex = 9
        Me.ContestSpacing.Text = "Use CW contest word spacing"
        Me.ToolTip1.SetToolTip(Me.ContestSpacing, "Contest word spacing is 6 bits between words.  If unchecked, 7 bits will be place" &
        "d between words.")
        Me.ContestSpacing.UseVisualStyleBackColor = False
        '
        'WorkDupes
        '
        Me.WorkDupes.BackColor = System.Drawing.SystemColors.Control
        Me.WorkDupes.Cursor = System.Windows.Forms.Cursors.Default
        Me.WorkDupes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WorkDupes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WorkDupes.Location = New System.Drawing.Point(270, 120)
        Me.WorkDupes.Name = "WorkDupes"
        Me.WorkDupes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WorkDupes.Size = New System.Drawing.Size(157, 27)
        Me.WorkDupes.TabIndex = 5
        Me.WorkDupes.Text = "Work dupes when running"
        Me.ToolTip1.SetToolTip(Me.WorkDupes, "If this box is checked, ESM mode will let you work duplicate contacts when runnin" &
        "g")
        Me.WorkDupes.UseVisualStyleBackColor = False
        '
        'FillExchange
        '
        Me.FillExchange.BackColor = System.Drawing.SystemColors.Control
        Me.FillExchange.Cursor = System.Windows.Forms.Cursors.Default
        Me.FillExchange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FillExchange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FillExchange.Location = New System.Drawing.Point(270, 75)
        Me.FillExchange.Name = "FillExchange"
        Me.FillExchange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FillExchange.Size = New System.Drawing.Size(237, 37)
        Me.FillExchange.TabIndex = 3
        Me.FillExchange.Text = "ESM sends your call once in S&&P, then ready to copy received exchange"
        Me.ToolTip1.SetToolTip(Me.FillExchange, "Uncheck this box if you typically don't get a station on the first call.")
        Me.FillExchange.UseVisualStyleBackColor = False
        '
        'StopSendingCQ
        '
        Me.StopSendingCQ.BackColor = System.Drawing.SystemColors.Control
        Me.StopSendingCQ.Cursor = System.Windows.Forms.Cursors.Default
        Me.StopSendingCQ.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StopSendingCQ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StopSendingCQ.Location = New System.Drawing.Point(270, 38)
        Me.StopSendingCQ.Name = "StopSendingCQ"
        Me.StopSendingCQ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StopSendingCQ.Size = New System.Drawing.Size(230, 32)
        Me.StopSendingCQ.TabIndex = 1
        Me.StopSendingCQ.Text = "Stop sending CQ when callsign is changed"
        Me.ToolTip1.SetToolTip(Me.StopSendingCQ, "If checked, typing a character in the callsign will stop a CQ.")
        Me.StopSendingCQ.UseVisualStyleBackColor = False
        '
        'SendLeadingZeros
        '
        Me.SendLeadingZeros.BackColor = System.Drawing.SystemColors.Control
        Me.SendLeadingZeros.Cursor = System.Windows.Forms.Cursors.Default
        Me.SendLeadingZeros.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendLeadingZeros.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SendLeadingZeros.Location = New System.Drawing.Point(16, 40)
        Me.SendLeadingZeros.Name = "SendLeadingZeros"
        Me.SendLeadingZeros.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SendLeadingZeros.Size = New System.Drawing.Size(208, 27)
        Me.SendLeadingZeros.TabIndex = 0
        Me.SendLeadingZeros.Text = "Send leading zeros in serial numbers"
        Me.ToolTip1.SetToolTip(Me.SendLeadingZeros, "Send leading zeros to make into 3 digit number. Select leading T with the Cut Num" &
        "ber Style selector.")
        Me.SendLeadingZeros.UseVisualStyleBackColor = False
        '
        'EndofQSOKeyBox
        '
        Me.EndofQSOKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.EndofQSOKeyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.EndofQSOKeyBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EndofQSOKeyBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EndofQSOKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EndofQSOKeyBox.Items.AddRange(New Object() {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12"})
        Me.EndofQSOKeyBox.Location = New System.Drawing.Point(8, 16)
        Me.EndofQSOKeyBox.Name = "EndofQSOKeyBox"
        Me.EndofQSOKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EndofQSOKeyBox.Size = New System.Drawing.Size(81, 22)
        Me.EndofQSOKeyBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.EndofQSOKeyBox, "Make sure that this key is set to be the End of QSO Key (like TU)!")
        '
        'AgainKeyBox
        '
        Me.AgainKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.AgainKeyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.AgainKeyBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AgainKeyBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AgainKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AgainKeyBox.Items.AddRange(New Object() {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12", "Disabled"})
        Me.AgainKeyBox.Location = New System.Drawing.Point(8, 16)
        Me.AgainKeyBox.Name = "AgainKeyBox"
        Me.AgainKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AgainKeyBox.Size = New System.Drawing.Size(65, 22)
        Me.AgainKeyBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.AgainKeyBox, "Make sure that this key is set to be the Again Key!")
        '
        'QSOB4KeyBox
        '
        Me.QSOB4KeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.QSOB4KeyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.QSOB4KeyBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QSOB4KeyBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QSOB4KeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QSOB4KeyBox.Items.AddRange(New Object() {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12", "Disabled"})
        Me.QSOB4KeyBox.Location = New System.Drawing.Point(8, 16)
        Me.QSOB4KeyBox.Name = "QSOB4KeyBox"
        Me.QSOB4KeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QSOB4KeyBox.Size = New System.Drawing.Size(81, 22)
        Me.QSOB4KeyBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.QSOB4KeyBox, "Make sure that this key is set to be the QSO B4 Key!")
        '
        'MyCallKeyBox
        '
        Me.MyCallKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.MyCallKeyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.MyCallKeyBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MyCallKeyBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyCallKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MyCallKeyBox.Items.AddRange(New Object() {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12"})
        Me.MyCallKeyBox.Location = New System.Drawing.Point(8, 16)
        Me.MyCallKeyBox.Name = "MyCallKeyBox"
        Me.MyCallKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MyCallKeyBox.Size = New System.Drawing.Size(81, 22)
        Me.MyCallKeyBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.MyCallKeyBox, "Make sure that this key is set to be the My Call Key (* in CW).")
        '
        'CQKeyBox
        '
        Me.CQKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.CQKeyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.CQKeyBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CQKeyBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CQKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CQKeyBox.Items.AddRange(New Object() {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12"})
        Me.CQKeyBox.Location = New System.Drawing.Point(8, 16)
        Me.CQKeyBox.Name = "CQKeyBox"
        Me.CQKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CQKeyBox.Size = New System.Drawing.Size(81, 22)
        Me.CQKeyBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.CQKeyBox, "Make sure that this key is set to be the CQ Key!")
        '
        'HisCallKeyBox
        '
        Me.HisCallKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.HisCallKeyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.HisCallKeyBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HisCallKeyBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HisCallKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.HisCallKeyBox.Items.AddRange(New Object() {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12"})
        Me.HisCallKeyBox.Location = New System.Drawing.Point(10, 16)
        Me.HisCallKeyBox.Name = "HisCallKeyBox"
        Me.HisCallKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HisCallKeyBox.Size = New System.Drawing.Size(81, 22)
        Me.HisCallKeyBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.HisCallKeyBox, "Make sure that this key is set to be the His Call Key (! in CW).")
        '
        'ExchangeKeyBox
        '
        Me.ExchangeKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.ExchangeKeyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExchangeKeyBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExchangeKeyBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExchangeKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ExchangeKeyBox.Items.AddRange(New Object() {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9", "F10", "F11", "F12"})
        Me.ExchangeKeyBox.Location = New System.Drawing.Point(6, 16)
        Me.ExchangeKeyBox.Name = "ExchangeKeyBox"
        Me.ExchangeKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExchangeKeyBox.Size = New System.Drawing.Size(81, 22)
        Me.ExchangeKeyBox.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ExchangeKeyBox, "Make sure that this key is set to be the Exchange Key!")
        '
        'SendCorrectedCallCheckBox
        '
        Me.SendCorrectedCallCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.SendCorrectedCallCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.SendCorrectedCallCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendCorrectedCallCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SendCorrectedCallCheckBox.Location = New System.Drawing.Point(16, 100)
        Me.SendCorrectedCallCheckBox.Name = "SendCorrectedCallCheckBox"
        Me.SendCorrectedCallCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SendCorrectedCallCheckBox.Size = New System.Drawing.Size(217, 27)
        Me.SendCorrectedCallCheckBox.TabIndex = 4
        Me.SendCorrectedCallCheckBox.Text = "Send corrected call before end of QSO"
        Me.ToolTip1.SetToolTip(Me.SendCorrectedCallCheckBox, "If selected, a changed callsign will be resent first when the End of QSO key is p" &
        "ressed.")
        Me.SendCorrectedCallCheckBox.UseVisualStyleBackColor = False
        '
        '_so2r_0
        '
        Me._so2r_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._so2r_0.AutoSize = True
        Me._so2r_0.BackColor = System.Drawing.SystemColors.Control
        Me._so2r_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._so2r_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._so2r_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._so2r_0.Location = New System.Drawing.Point(484, 3)
        Me._so2r_0.Name = "_so2r_0"
        Me._so2r_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._so2r_0.Size = New System.Drawing.Size(54, 18)
        Me._so2r_0.TabIndex = 401
        Me._so2r_0.Text = "SO2V"
        Me.ToolTip1.SetToolTip(Me._so2r_0, "Choose SO2V (Single op, 2 vfos) if you do not have a second radio set up for SO2R" &
        ".")
        Me._so2r_0.UseVisualStyleBackColor = False
        '
        '_so2r_1
        '
        Me._so2r_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._so2r_1.AutoSize = True
        Me._so2r_1.BackColor = System.Drawing.SystemColors.Control
        Me._so2r_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._so2r_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._so2r_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._so2r_1.Location = New System.Drawing.Point(536, 3)
        Me._so2r_1.Name = "_so2r_1"
        Me._so2r_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._so2r_1.Size = New System.Drawing.Size(53, 18)
        Me._so2r_1.TabIndex = 402
        Me._so2r_1.Text = "SO2R"
        Me.ToolTip1.SetToolTip(Me._so2r_1, "Choose SO2R (Single op, 2 radio) if you have a second computer-controlled or manu" &
        "al radio and are set up for SO2R operation.")
        Me._so2r_1.UseVisualStyleBackColor = False
        '
        '_so2r_2
        '
        Me._so2r_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._so2r_2.AutoSize = True
        Me._so2r_2.BackColor = System.Drawing.SystemColors.Control
        Me._so2r_2.Checked = True
        Me._so2r_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._so2r_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._so2r_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._so2r_2.Location = New System.Drawing.Point(424, 3)
        Me._so2r_2.Name = "_so2r_2"
        Me._so2r_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._so2r_2.Size = New System.Drawing.Size(54, 18)
        Me._so2r_2.TabIndex = 400
        Me._so2r_2.TabStop = True
        Me._so2r_2.Text = "SO1V"
        Me.ToolTip1.SetToolTip(Me._so2r_2, "SO1V (Single op, 1 vfo)")
        Me._so2r_2.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.LettersFilePathText)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(8, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(305, 49)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Letters Wav File Path"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "Do not include the user WAV directory. The path can include the {WAVDIR} or {OPER" &
        "ATOR} macro.")
        '
        'ScoreSumTotalsOnly
        '
        Me.ScoreSumTotalsOnly.AutoSize = True
        Me.ScoreSumTotalsOnly.BackColor = System.Drawing.SystemColors.Control
        Me.ScoreSumTotalsOnly.Checked = True
        Me.ScoreSumTotalsOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ScoreSumTotalsOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScoreSumTotalsOnly.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScoreSumTotalsOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScoreSumTotalsOnly.Location = New System.Drawing.Point(347, 19)
        Me.ScoreSumTotalsOnly.Name = "ScoreSumTotalsOnly"
        Me.ScoreSumTotalsOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScoreSumTotalsOnly.Size = New System.Drawing.Size(149, 18)
        Me.ScoreSumTotalsOnly.TabIndex = 1
        Me.ScoreSumTotalsOnly.Text = "Exclude band breakdown"
        Me.ToolTip1.SetToolTip(Me.ScoreSumTotalsOnly, "Select when band breakdowns should not be sent to the scores site.")
        Me.ScoreSumTotalsOnly.UseVisualStyleBackColor = False
        '
        'IsStartReportingApp
        '
        Me.IsStartReportingApp.AutoSize = True
        Me.IsStartReportingApp.BackColor = System.Drawing.SystemColors.Control
        Me.IsStartReportingApp.Checked = True
        Me.IsStartReportingApp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsStartReportingApp.Cursor = System.Windows.Forms.Cursors.Default
        Me.IsStartReportingApp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsStartReportingApp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IsStartReportingApp.Location = New System.Drawing.Point(13, 19)
        Me.IsStartReportingApp.Name = "IsStartReportingApp"
        Me.IsStartReportingApp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IsStartReportingApp.Size = New System.Drawing.Size(188, 18)
        Me.IsStartReportingApp.TabIndex = 0
        Me.IsStartReportingApp.Text = "Report Real-Time Score to Server"
        Me.ToolTip1.SetToolTip(Me.IsStartReportingApp, "Updated Score is Reported to Server Periodically")
        Me.IsStartReportingApp.UseVisualStyleBackColor = False
        '
        'PerOperatorFKeyMessages
        '
        Me.PerOperatorFKeyMessages.BackColor = System.Drawing.SystemColors.Control
        Me.PerOperatorFKeyMessages.Cursor = System.Windows.Forms.Cursors.Default
        Me.PerOperatorFKeyMessages.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PerOperatorFKeyMessages.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PerOperatorFKeyMessages.Location = New System.Drawing.Point(16, 284)
        Me.PerOperatorFKeyMessages.Name = "PerOperatorFKeyMessages"
        Me.PerOperatorFKeyMessages.Size = New System.Drawing.Size(233, 25)
        Me.PerOperatorFKeyMessages.TabIndex = 14
        Me.PerOperatorFKeyMessages.Text = "Per Operator Function Key Messages"
        Me.ToolTip1.SetToolTip(Me.PerOperatorFKeyMessages, "Check to enable per operator function key messages")
        Me.PerOperatorFKeyMessages.UseVisualStyleBackColor = False
        '
        'Ahk_file
        '
        Me.Ahk_file.AccessibleName = "Auto Hot Key File"
        Me.Ahk_file.Location = New System.Drawing.Point(15, 227)
        Me.Ahk_file.Name = "Ahk_file"
        Me.Ahk_file.Size = New System.Drawing.Size(140, 20)
        Me.Ahk_file.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.Ahk_file, "File name for AutoHotKey file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Place this file in your SupportFiles folder, or specify a f" &
        "ull path name to the file.")
        '
        'BroadcastAllQSOsCheckBox
        '
        Me.BroadcastAllQSOsCheckBox.AutoSize = True
        Me.BroadcastAllQSOsCheckBox.Location = New System.Drawing.Point(75, 109)
        Me.BroadcastAllQSOsCheckBox.Name = "BroadcastAllQSOsCheckBox"
        Me.BroadcastAllQSOsCheckBox.Size = New System.Drawing.Size(93, 18)
        Me.BroadcastAllQSOsCheckBox.TabIndex = 7
        Me.BroadcastAllQSOsCheckBox.Text = "All Computers" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ToolTip1.SetToolTip(Me.BroadcastAllQSOsCheckBox, "Checking this will send the QSOs for other stations on the network, not just this " &
        "one. ")
        Me.BroadcastAllQSOsCheckBox.UseVisualStyleBackColor = True
        '
        'BroadcastRadioCheckBox
        '
        Me.BroadcastRadioCheckBox.AutoSize = True
        Me.BroadcastRadioCheckBox.Location = New System.Drawing.Point(6, 70)
        Me.BroadcastRadioCheckBox.Name = "BroadcastRadioCheckBox"
        Me.BroadcastRadioCheckBox.Size = New System.Drawing.Size(53, 18)
        Me.BroadcastRadioCheckBox.TabIndex = 3
        Me.BroadcastRadioCheckBox.Text = "Radio"
        Me.ToolTip1.SetToolTip(Me.BroadcastRadioCheckBox, "RadioNr, Freq, EntryWindow  handle,etc.")
        Me.BroadcastRadioCheckBox.UseVisualStyleBackColor = True
        '
        'BroadcastContactCheckBox
        '
        Me.BroadcastContactCheckBox.AutoSize = True
        Me.BroadcastContactCheckBox.Location = New System.Drawing.Point(6, 109)
        Me.BroadcastContactCheckBox.Name = "BroadcastContactCheckBox"
        Me.BroadcastContactCheckBox.Size = New System.Drawing.Size(69, 18)
        Me.BroadcastContactCheckBox.TabIndex = 6
        Me.BroadcastContactCheckBox.Text = "Contacts"
        Me.ToolTip1.SetToolTip(Me.BroadcastContactCheckBox, "QSO Time, Call, Freq, etc.")
        Me.BroadcastContactCheckBox.UseVisualStyleBackColor = True
        '
        'BroadcastAppInfoCheckBox
        '
        Me.BroadcastAppInfoCheckBox.AutoSize = True
        Me.BroadcastAppInfoCheckBox.Location = New System.Drawing.Point(6, 31)
        Me.BroadcastAppInfoCheckBox.Name = "BroadcastAppInfoCheckBox"
        Me.BroadcastAppInfoCheckBox.Size = New System.Drawing.Size(100, 18)
        Me.BroadcastAppInfoCheckBox.TabIndex = 0
        Me.BroadcastAppInfoCheckBox.Text = "Application Info"
        Me.ToolTip1.SetToolTip(Me.BroadcastAppInfoCheckBox, "Dbname, ContestNr, ContestName")
        Me.BroadcastAppInfoCheckBox.UseVisualStyleBackColor = True
        '
        'Rtty2TuType
        '
        Me.Rtty2TuType.AccessibleName = "DI-2 TU Type"
        Me.Rtty2TuType.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty2TuType.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty2TuType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty2TuType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty2TuType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty2TuType.Items.AddRange(New Object() {"None", "Soundcard", "Other", "Dxp38", "TinyFSK", "Winkey", "nanoIO"})
        Me.Rtty2TuType.Location = New System.Drawing.Point(8, 32)
        Me.Rtty2TuType.Name = "Rtty2TuType"
        Me.Rtty2TuType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty2TuType.Size = New System.Drawing.Size(80, 22)
        Me.Rtty2TuType.TabIndex = 44
        Me.ToolTip1.SetToolTip(Me.Rtty2TuType, "Select ""Soundcard"" for PC interfaces like FLDIGI, MMTTY, and 2Tone" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If using a Mortty Device v1-5 select TinyFSK. ")
        '
        'Rtty1TuType
        '
        Me.Rtty1TuType.AccessibleName = "DI-1 TU Type"
        Me.Rtty1TuType.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty1TuType.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty1TuType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty1TuType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty1TuType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty1TuType.Items.AddRange(New Object() {"None", "Soundcard", "Other", "Dxp38", "TinyFSK", "Winkey", "nanoIO", "Mortty2R"})
        Me.Rtty1TuType.Location = New System.Drawing.Point(10, 32)
        Me.Rtty1TuType.Name = "Rtty1TuType"
        Me.Rtty1TuType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty1TuType.Size = New System.Drawing.Size(80, 22)
        Me.Rtty1TuType.TabIndex = 51
        Me.ToolTip1.SetToolTip(Me.Rtty1TuType, "Select ""Soundcard"" for PC interfaces like FLDIGI, MMTTY, and 2Tone" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If using a Mortty Device 1-5 select TinyFSK. If using Mortty v5 for SO2R" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " then select Mortty2R." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Rtty2FlowCtrl
        '
        Me.Rtty2FlowCtrl.AccessibleName = "DI-2 Flow"
        Me.Rtty2FlowCtrl.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty2FlowCtrl.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtty2FlowCtrl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rtty2FlowCtrl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtty2FlowCtrl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rtty2FlowCtrl.Items.AddRange(New Object() {"None", "Xon/Xoff", "RTS", "Xon/RTS"})
        Me.Rtty2FlowCtrl.Location = New System.Drawing.Point(8, 218)
        Me.Rtty2FlowCtrl.Name = "Rtty2FlowCtrl"
        Me.Rtty2FlowCtrl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rtty2FlowCtrl.Size = New System.Drawing.Size(80, 22)
        Me.Rtty2FlowCtrl.TabIndex = 66
        Me.ToolTip1.SetToolTip(Me.Rtty2FlowCtrl, "Com port Flow control (not needed for Soundcard interface)")
        '
        'Rtty2BaudRate
        '
        Me.Rtty2BaudRate.AccessibleName = "DI-2 Speed"
        Me.Rtty2BaudRate.BackColor = System.Drawing.SystemColors.Window
        Me.Rtty2BaudRate.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
End Namespace
