Namespace AlleRel.Net
Partial Class Configurer
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configurer))
        Me.BroadcastRadioTextbox.Location = New System.Drawing.Point(177, 68)
        Me.BroadcastRadioTextbox.Name = "BroadcastRadioTextbox"
        Me.BroadcastRadioTextbox.Size = New System.Drawing.Size(431, 20)
        Me.BroadcastRadioTextbox.TabIndex = 4
        Me.ApplicationInfoTextbox.AccessibleName = "Application Info IP Address:Port..."
        Me.ApplicationInfoTextbox.Location = New System.Drawing.Point(177, 29)
        Me.ApplicationInfoTextbox.Name = "ApplicationInfoTextbox"
        Me.ApplicationInfoTextbox.Size = New System.Drawing.Size(431, 20)
        Me.ApplicationInfoTextbox.TabIndex = 1
        Me.WSJTJTDXSetup.Controls.Add(Me.GroupBox15)
        Me.WSJTJTDXSetup.Controls.Add(Me.Label43)
        Me.WSJTJTDXSetup.Controls.Add(Me.fraWSJTJTDXPath1)
        Me.WSJTJTDXSetup.Controls.Add(Me.GroupBox13)
        Me.WSJTJTDXSetup.Controls.Add(Me.GroupBox12)
        Me.WSJTJTDXSetup.Controls.Add(Me.Label29)
        Me.WSJTJTDXSetup.Location = New System.Drawing.Point(4, 22)
        Me.WSJTJTDXSetup.Name = "WSJTJTDXSetup"
        Me.WSJTJTDXSetup.Size = New System.Drawing.Size(694, 461)
        Me.WSJTJTDXSetup.TabIndex = 11
        Me.WSJTJTDXSetup.Text = "WSJT/JTDX Setup"
        Me.WSJTJTDXSetup.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.chkWSJTAutoLodBL2)
        Me.GroupBox15.Controls.Add(Me.Label52)
        Me.GroupBox15.Controls.Add(Me.chkWSJTAutoLodBL1)
        Me.GroupBox15.Controls.Add(Me.Label53)
        Me.GroupBox15.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox15.Location = New System.Drawing.Point(26, 417)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(397, 40)
        Me.GroupBox15.TabIndex = 276
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Auto Load the WSJT Decode List Window when WSJT-X/JTDX Loads."
        '
        'chkWSJTAutoLodBL2
        '
        Me.chkWSJTAutoLodBL2.AutoSize = True
        Me.chkWSJTAutoLodBL2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWSJTAutoLodBL2.Location = New System.Drawing.Point(229, 16)
        Me.chkWSJTAutoLodBL2.Name = "chkWSJTAutoLodBL2"
        Me.chkWSJTAutoLodBL2.Size = New System.Drawing.Size(62, 18)
        Me.chkWSJTAutoLodBL2.TabIndex = 279
        Me.chkWSJTAutoLodBL2.Text = "Enable"
        Me.chkWSJTAutoLodBL2.UseVisualStyleBackColor = True
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(171, 17)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(52, 14)
        Me.Label52.TabIndex = 278
        Me.Label52.Text = "Radio #2"
        '
        'chkWSJTAutoLodBL1
        '
        Me.chkWSJTAutoLodBL1.AutoSize = True
        Me.chkWSJTAutoLodBL1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWSJTAutoLodBL1.Location = New System.Drawing.Point(76, 15)
        Me.chkWSJTAutoLodBL1.Name = "chkWSJTAutoLodBL1"
        Me.chkWSJTAutoLodBL1.Size = New System.Drawing.Size(62, 18)
        Me.chkWSJTAutoLodBL1.TabIndex = 277
        Me.chkWSJTAutoLodBL1.Text = "Enable"
        Me.chkWSJTAutoLodBL1.UseVisualStyleBackColor = True
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(18, 16)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(52, 14)
        Me.Label53.TabIndex = 276
        Me.Label53.Text = "Radio #1"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(107, 497)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(433, 30)
        Me.Label43.TabIndex = 273
        Me.Label43.Text = "CYRETEC+ also uses TCP ports for Radio Communications with WSJT-X/JTDX. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Radio #1 Default:52002 - Radio #2 Default: 52004)"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fraWSJTJTDXPath1
        '
        Me.fraWSJTJTDXPath1.Controls.Add(Me.Label44)
        Me.fraWSJTJTDXPath1.Controls.Add(Me.WSJTJTDXCommandLineParams2)
        Me.fraWSJTJTDXPath1.Controls.Add(Me.WSJTJTDXCommandLineParams1)
        Me.fraWSJTJTDXPath1.Controls.Add(Me.cbWSJTJTDXPath2)
        Me.fraWSJTJTDXPath1.Controls.Add(Me.lblWSJTJTDXPath2)
        Me.fraWSJTJTDXPath1.Controls.Add(Me.txtWSJTJTDXPath2)
        Me.fraWSJTJTDXPath1.Controls.Add(Me.cbWSJTJTDXPath1)
        Me.fraWSJTJTDXPath1.Controls.Add(Me.txtWSJTJTDXPath1)
        Me.fraWSJTJTDXPath1.Controls.Add(Me.lblWSJTJTDXPath1)
        Me.fraWSJTJTDXPath1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraWSJTJTDXPath1.Location = New System.Drawing.Point(26, 306)
        Me.fraWSJTJTDXPath1.Name = "fraWSJTJTDXPath1"
        Me.fraWSJTJTDXPath1.Size = New System.Drawing.Size(596, 105)
        Me.fraWSJTJTDXPath1.TabIndex = 272
        Me.fraWSJTJTDXPath1.TabStop = False
        Me.fraWSJTJTDXPath1.Text = "Path to WSJT/JTDX"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(442, 58)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(136, 14)
        Me.Label44.TabIndex = 270
        Me.Label44.Text = "Command Line Params"
        '
        'cbWSJTJTDXPath2
        '
        Me.cbWSJTJTDXPath2.BackColor = System.Drawing.SystemColors.Control
        Me.cbWSJTJTDXPath2.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.cbWSJTJTDXPath2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbWSJTJTDXPath2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbWSJTJTDXPath2.Location = New System.Drawing.Point(333, 75)
        Me.cbWSJTJTDXPath2.Name = "cbWSJTJTDXPath2"
        Me.cbWSJTJTDXPath2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbWSJTJTDXPath2.Size = New System.Drawing.Size(56, 20)
        Me.cbWSJTJTDXPath2.TabIndex = 267
        Me.cbWSJTJTDXPath2.Tag = "5"
        Me.cbWSJTJTDXPath2.Text = "Select"
        Me.cbWSJTJTDXPath2.UseVisualStyleBackColor = False
        '
        'lblWSJTJTDXPath2
        '
        Me.lblWSJTJTDXPath2.AutoSize = True
        Me.lblWSJTJTDXPath2.BackColor = System.Drawing.Color.Transparent
        Me.lblWSJTJTDXPath2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWSJTJTDXPath2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWSJTJTDXPath2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWSJTJTDXPath2.Location = New System.Drawing.Point(8, 58)
        Me.lblWSJTJTDXPath2.Name = "lblWSJTJTDXPath2"
        Me.lblWSJTJTDXPath2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWSJTJTDXPath2.Size = New System.Drawing.Size(217, 14)
        Me.lblWSJTJTDXPath2.TabIndex = 265
        Me.lblWSJTJTDXPath2.Tag = "0"
        Me.lblWSJTJTDXPath2.Text = "WSJT/JTDX Path Used for SO2R Radio 2"
        '
        'txtWSJTJTDXPath2
        '
        Me.txtWSJTJTDXPath2.AcceptsReturn = True
        Me.txtWSJTJTDXPath2.AccessibleName = "DI-1 WSJT/JTDX Path"
        Me.txtWSJTJTDXPath2.BackColor = System.Drawing.SystemColors.Window
        Me.txtWSJTJTDXPath2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWSJTJTDXPath2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWSJTJTDXPath2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWSJTJTDXPath2.Location = New System.Drawing.Point(8, 75)
        Me.txtWSJTJTDXPath2.MaxLength = 0
        Me.txtWSJTJTDXPath2.Name = "txtWSJTJTDXPath2"
        Me.txtWSJTJTDXPath2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWSJTJTDXPath2.Size = New System.Drawing.Size(319, 20)
        Me.txtWSJTJTDXPath2.TabIndex = 266
        Me.txtWSJTJTDXPath2.Tag = "1"
        '
        'cbWSJTJTDXPath1
        '
        Me.cbWSJTJTDXPath1.BackColor = System.Drawing.SystemColors.Control
        Me.cbWSJTJTDXPath1.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.cbWSJTJTDXPath1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbWSJTJTDXPath1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbWSJTJTDXPath1.Location = New System.Drawing.Point(333, 33)
        Me.cbWSJTJTDXPath1.Name = "cbWSJTJTDXPath1"
        Me.cbWSJTJTDXPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbWSJTJTDXPath1.Size = New System.Drawing.Size(56, 20)
        Me.cbWSJTJTDXPath1.TabIndex = 264
        Me.cbWSJTJTDXPath1.Tag = "4"
        Me.cbWSJTJTDXPath1.Text = "Select"
        Me.cbWSJTJTDXPath1.UseVisualStyleBackColor = False
        '
        'lblWSJTJTDXPath1
        '
        Me.lblWSJTJTDXPath1.AutoSize = True
        Me.lblWSJTJTDXPath1.BackColor = System.Drawing.Color.Transparent
        Me.lblWSJTJTDXPath1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWSJTJTDXPath1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWSJTJTDXPath1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWSJTJTDXPath1.Location = New System.Drawing.Point(7, 16)
        Me.lblWSJTJTDXPath1.Name = "lblWSJTJTDXPath1"
        Me.lblWSJTJTDXPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWSJTJTDXPath1.Size = New System.Drawing.Size(573, 14)
        Me.lblWSJTJTDXPath1.TabIndex = 262
        Me.lblWSJTJTDXPath1.Tag = "0"
        Me.lblWSJTJTDXPath1.Text = "WSJT/JTDX Path Used for SO1V,SO2V mode and Radio1 in SO2R.                               Command Line Params"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label51)
        Me.GroupBox13.Controls.Add(Me.Label50)
        Me.GroupBox13.Controls.Add(Me.GroupBox14)
        Me.GroupBox13.Controls.Add(Me.ExternalTCPSetup)
        Me.GroupBox13.Controls.Add(Me.Label47)
        Me.GroupBox13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox13.Location = New System.Drawing.Point(26, 181)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(596, 119)
        Me.GroupBox13.TabIndex = 166
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "JTDX / Others TCP Settings"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(386, 53)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(101, 14)
        Me.Label51.TabIndex = 167
        Me.Label51.Text = "Radio #2 Settings"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(98, 53)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(101, 14)
        Me.Label50.TabIndex = 166
        Me.Label50.Text = "Radio #1 Settings"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.EnableExternalLoggingTCP2)
        Me.GroupBox14.Controls.Add(Me.ExternalLoggingTCPPort2)
        Me.GroupBox14.Controls.Add(Me.ExternalLoggingTCPIP2)
        Me.GroupBox14.Location = New System.Drawing.Point(316, 70)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(246, 39)
        Me.GroupBox14.TabIndex = 163
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "   Enable        IP Address               TCP Port"
        '
        'EnableExternalLoggingTCP2
        '
        Me.EnableExternalLoggingTCP2.AutoSize = True
        Me.EnableExternalLoggingTCP2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnableExternalLoggingTCP2.Location = New System.Drawing.Point(6, 17)
        Me.EnableExternalLoggingTCP2.Name = "EnableExternalLoggingTCP2"
        Me.EnableExternalLoggingTCP2.Size = New System.Drawing.Size(62, 18)
        Me.EnableExternalLoggingTCP2.TabIndex = 2
        Me.EnableExternalLoggingTCP2.Text = "Enable"
        Me.EnableExternalLoggingTCP2.UseVisualStyleBackColor = True
        '
        'ExternalLoggingTCPPort2
        '
        Me.ExternalLoggingTCPPort2.Location = New System.Drawing.Point(169, 15)
        Me.ExternalLoggingTCPPort2.Name = "ExternalLoggingTCPPort2"
        Me.ExternalLoggingTCPPort2.Size = New System.Drawing.Size(67, 20)
        Me.ExternalLoggingTCPPort2.TabIndex = 1
        Me.ExternalLoggingTCPPort2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ExternalLoggingTCPIP2
        '
        Me.ExternalLoggingTCPIP2.Location = New System.Drawing.Point(72, 15)
        Me.ExternalLoggingTCPIP2.Name = "ExternalLoggingTCPIP2"
        Me.ExternalLoggingTCPIP2.Size = New System.Drawing.Size(91, 20)
        Me.ExternalLoggingTCPIP2.TabIndex = 0
        Me.ExternalLoggingTCPIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ExternalTCPSetup
        '
        Me.ExternalTCPSetup.Controls.Add(Me.EnableExternalLoggingTCP1)
        Me.ExternalTCPSetup.Controls.Add(Me.ExternalLoggingTCPPort1)
        Me.ExternalTCPSetup.Controls.Add(Me.ExternalLoggingTCPIP1)
        Me.ExternalTCPSetup.Location = New System.Drawing.Point(29, 70)
        Me.ExternalTCPSetup.Name = "ExternalTCPSetup"
        Me.ExternalTCPSetup.Size = New System.Drawing.Size(246, 39)
        Me.ExternalTCPSetup.TabIndex = 162
        Me.ExternalTCPSetup.TabStop = False
        Me.ExternalTCPSetup.Text = "   Enable        IP Address               TCP Port"
        '
        'EnableExternalLoggingTCP1
        '
        Me.EnableExternalLoggingTCP1.AutoSize = True
        Me.EnableExternalLoggingTCP1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnableExternalLoggingTCP1.Location = New System.Drawing.Point(6, 17)
        Me.EnableExternalLoggingTCP1.Name = "EnableExternalLoggingTCP1"
        Me.EnableExternalLoggingTCP1.Size = New System.Drawing.Size(62, 18)
        Me.EnableExternalLoggingTCP1.TabIndex = 2
        Me.EnableExternalLoggingTCP1.Text = "Enable"
        Me.EnableExternalLoggingTCP1.UseVisualStyleBackColor = True
        '
        'ExternalLoggingTCPPort1
        '
        Me.ExternalLoggingTCPPort1.Location = New System.Drawing.Point(169, 15)
        Me.ExternalLoggingTCPPort1.Name = "ExternalLoggingTCPPort1"
        Me.ExternalLoggingTCPPort1.Size = New System.Drawing.Size(67, 20)
        Me.ExternalLoggingTCPPort1.TabIndex = 1
        Me.ExternalLoggingTCPPort1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ExternalLoggingTCPIP1
        '
        Me.ExternalLoggingTCPIP1.Location = New System.Drawing.Point(72, 15)
        Me.ExternalLoggingTCPIP1.Name = "ExternalLoggingTCPIP1"
        Me.ExternalLoggingTCPIP1.Size = New System.Drawing.Size(91, 20)
        Me.ExternalLoggingTCPIP1.TabIndex = 0
        Me.ExternalLoggingTCPIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(18, 18)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(563, 34)
        Me.Label47.TabIndex = 161
        Me.Label47.Text = resources.GetString("Label47.Text")
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label49)
        Me.GroupBox12.Controls.Add(Me.Label48)
        Me.GroupBox12.Controls.Add(Me.GroupBox11)
        Me.GroupBox12.Controls.Add(Me.JTAlertUDPSetup)
        Me.GroupBox12.Controls.Add(Me.Label46)
        Me.GroupBox12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox12.Location = New System.Drawing.Point(26, 49)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(596, 126)
        Me.GroupBox12.TabIndex = 165
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "WSJT-X and JTDX UDP Settings"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(396, 61)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(101, 14)
        Me.Label49.TabIndex = 166
        Me.Label49.Text = "Radio #2 Settings"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(107, 61)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(101, 14)
        Me.Label48.TabIndex = 165
        Me.Label48.Text = "Radio #1 Settings"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.EnableWSJTJTDXUDP2)
        Me.GroupBox11.Controls.Add(Me.WSJTJTDXUDPPort2)
        Me.GroupBox11.Controls.Add(Me.WSJTJTDXUDPIP2)
        Me.GroupBox11.Location = New System.Drawing.Point(316, 78)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(246, 39)
        Me.GroupBox11.TabIndex = 164
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "   Enable            IP Address        UDP Port"
        '
        'EnableWSJTJTDXUDP2
        '
        Me.EnableWSJTJTDXUDP2.AutoSize = True
        Me.EnableWSJTJTDXUDP2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnableWSJTJTDXUDP2.Location = New System.Drawing.Point(6, 17)
        Me.EnableWSJTJTDXUDP2.Name = "EnableWSJTJTDXUDP2"
        Me.EnableWSJTJTDXUDP2.Size = New System.Drawing.Size(62, 18)
        Me.EnableWSJTJTDXUDP2.TabIndex = 2
        Me.EnableWSJTJTDXUDP2.Text = "Enable"
        Me.EnableWSJTJTDXUDP2.UseVisualStyleBackColor = True
        '
        'WSJTJTDXUDPPort2
        '
        Me.WSJTJTDXUDPPort2.Location = New System.Drawing.Point(161, 15)
        Me.WSJTJTDXUDPPort2.Name = "WSJTJTDXUDPPort2"
        Me.WSJTJTDXUDPPort2.Size = New System.Drawing.Size(81, 20)
        Me.WSJTJTDXUDPPort2.TabIndex = 1
        Me.WSJTJTDXUDPPort2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'WSJTJTDXUDPIP2
        '
        Me.WSJTJTDXUDPIP2.Location = New System.Drawing.Point(83, 15)
        Me.WSJTJTDXUDPIP2.Name = "WSJTJTDXUDPIP2"
        Me.WSJTJTDXUDPIP2.Size = New System.Drawing.Size(72, 20)
        Me.WSJTJTDXUDPIP2.TabIndex = 0
        Me.WSJTJTDXUDPIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'JTAlertUDPSetup
        '
        Me.JTAlertUDPSetup.Controls.Add(Me.EnableWSJTJTDXUDP1)
        Me.JTAlertUDPSetup.Controls.Add(Me.WSJTJTDXUDPPort1)
        Me.JTAlertUDPSetup.Controls.Add(Me.WSJTJTDXUDPIP1)
        Me.JTAlertUDPSetup.Location = New System.Drawing.Point(29, 78)
        Me.JTAlertUDPSetup.Name = "JTAlertUDPSetup"
        Me.JTAlertUDPSetup.Size = New System.Drawing.Size(246, 39)
        Me.JTAlertUDPSetup.TabIndex = 163
        Me.JTAlertUDPSetup.TabStop = False
        Me.JTAlertUDPSetup.Text = "   Enable           IP Address         UDP Port"
        '
        'EnableWSJTJTDXUDP1
        '
        Me.EnableWSJTJTDXUDP1.AutoSize = True
        Me.EnableWSJTJTDXUDP1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnableWSJTJTDXUDP1.Location = New System.Drawing.Point(6, 17)
        Me.EnableWSJTJTDXUDP1.Name = "EnableWSJTJTDXUDP1"
        Me.EnableWSJTJTDXUDP1.Size = New System.Drawing.Size(62, 18)
        Me.EnableWSJTJTDXUDP1.TabIndex = 2
        Me.EnableWSJTJTDXUDP1.Text = "Enable"
        Me.EnableWSJTJTDXUDP1.UseVisualStyleBackColor = True
        '
        'WSJTJTDXUDPPort1
        '
        Me.WSJTJTDXUDPPort1.Location = New System.Drawing.Point(159, 15)
        Me.WSJTJTDXUDPPort1.Name = "WSJTJTDXUDPPort1"
        Me.WSJTJTDXUDPPort1.Size = New System.Drawing.Size(81, 20)
        Me.WSJTJTDXUDPPort1.TabIndex = 1
        Me.WSJTJTDXUDPPort1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'WSJTJTDXUDPIP1
        '
        Me.WSJTJTDXUDPIP1.Location = New System.Drawing.Point(81, 15)
        Me.WSJTJTDXUDPIP1.Name = "WSJTJTDXUDPIP1"
        Me.WSJTJTDXUDPIP1.Size = New System.Drawing.Size(72, 20)
        Me.WSJTJTDXUDPIP1.TabIndex = 0
        Me.WSJTJTDXUDPIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(26, 16)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(550, 45)
        Me.Label46.TabIndex = 162
        Me.Label46.Text = resources.GetString("Label46.Text")
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.Red
        Me.Label29.Location = New System.Drawing.Point(90, 19)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(498, 18)
        Me.Label29.TabIndex = 159
        Me.Label29.Text = "CYRETEC+ Logger needs to be restarted for changes made below to take effect."
        '
        'Configurer
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(729, 561)
        Me.Controls.Add(Me.HelpBtn)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(198, 167)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Configurer"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Configurer"
        Me.Frame26.ResumeLayout(False)
        Me.Frame26.PerformLayout()
        Me.MMVARI1SetupFrame.ResumeLayout(False)
        Me.MMVARI1SetupFrame.PerformLayout()
        Me.FraFldigiSetup1.ResumeLayout(False)
        Me.FraFldigiSetup1.PerformLayout()
        Me.FraFldigiSetup0.ResumeLayout(False)
        Me.FraFldigiSetup0.PerformLayout()
        Me.Mmtty1PathFrame1.ResumeLayout(False)
        Me.Mmtty1PathFrame1.PerformLayout()
        Me.Mmtty1PathFrame0.ResumeLayout(False)
        Me.Mmtty1PathFrame0.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me._SSTab1_TabPage7.ResumeLayout(False)
        CType(Me.AntennaDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage6.ResumeLayout(False)
        Me._SSTab1_TabPage6.PerformLayout()
        Me.Frame14.ResumeLayout(False)
        Me.Frame14.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me._SSTab1_TabPage5.ResumeLayout(False)
        Me._SSTab1_TabPage5.PerformLayout()
        Me.GBWinkeyRTTY.ResumeLayout(False)
        Me.GBWinkeyRTTY.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.Frame32.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me._SSTab1_TabPage4.ResumeLayout(False)
        Me._SSTab1_TabPage4.PerformLayout()
        Me.Frame27.ResumeLayout(False)
        Me.Frame27.PerformLayout()
        Me.Frame25.ResumeLayout(False)
        Me.Frame25.PerformLayout()
        Me.Frame22.ResumeLayout(False)
        Me.Frame22.PerformLayout()
        Me.Frame21.ResumeLayout(False)
        Me.Frame21.PerformLayout()
        Me.Frame18.ResumeLayout(False)
        Me.Frame18.PerformLayout()
        Me.Frame13.ResumeLayout(False)
        Me.Frame13.PerformLayout()
        Me.Frame12.ResumeLayout(False)
        Me.Frame12.PerformLayout()
        Me.Frame11.ResumeLayout(False)
        Me.Frame11.PerformLayout()
        Me.Frame10.ResumeLayout(False)
        Me.Frame10.PerformLayout()
        Me.Frame9.ResumeLayout(False)
        Me.Frame9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me._SSTab1_TabPage3.ResumeLayout(False)
        Me.Frame16.ResumeLayout(False)
        Me.Frame15.ResumeLayout(False)
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me._SSTab1_TabPage2.PerformLayout()
        Me.Frame96.ResumeLayout(False)
        Me.Frame98.ResumeLayout(False)
        Me.Frame17.ResumeLayout(False)
        Me.frame99.ResumeLayout(False)
        Me.Frame19.ResumeLayout(False)
        Me.Frame20.ResumeLayout(False)
        Me.Frame97.ResumeLayout(False)
        Me.Frame24.ResumeLayout(False)
        Me.Frame31.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.SSTab1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.ScoreInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.BroadcastDataTab.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.WSJTJTDXSetup.ResumeLayout(False)
        Me.WSJTJTDXSetup.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.fraWSJTJTDXPath1.ResumeLayout(False)
        Me.fraWSJTJTDXPath1.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.ExternalTCPSetup.ResumeLayout(False)
        Me.ExternalTCPSetup.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.JTAlertUDPSetup.ResumeLayout(False)
        Me.JTAlertUDPSetup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
End Namespace
