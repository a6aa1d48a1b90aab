Namespace AlleRel.Net
Partial Class QTCWindow
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QTCWindow))
        Me.FraQTC = New System.Windows.Forms.GroupBox()
        Me.HdrCfm = New System.Windows.Forms.Button()
        Me.OpenSetup = New System.Windows.Forms.Button()
        Me.QTCPanel = New System.Windows.Forms.Panel()
        Me.QTCHeader = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnAllAgn = New System.Windows.Forms.Button()
        Me.BtnRXReady = New System.Windows.Forms.Button()
        Me.FontSizer = New System.Windows.Forms.NumericUpDown()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.lblKeysMessage = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnClear = New System.Windows.Forms.Button()
        Me.BtnSaveQTC = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Play3 = New System.Windows.Forms.Button()
        Me.Play2 = New System.Windows.Forms.Button()
        Me.Play1 = New System.Windows.Forms.Button()
        Me.Play0 = New System.Windows.Forms.Button()
        Me.Record3 = New System.Windows.Forms.Button()
        Me.Record2 = New System.Windows.Forms.Button()
        Me.Record1 = New System.Windows.Forms.Button()
        Me.Record0 = New System.Windows.Forms.Button()
        Me.CloseSetup = New System.Windows.Forms.Button()
        Me.CloseSetup2 = New System.Windows.Forms.Button()
        Me.CloseSetup1 = New System.Windows.Forms.Button()
        Me.chkUseVoiceMsgs = New System.Windows.Forms.CheckBox()
        Me.SetupControl = New System.Windows.Forms.TabControl()
        Me.CWSetup = New System.Windows.Forms.TabPage()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.CWqtcFieldSpacing = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CW2Msg = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CW3Msg = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CW1Msg = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CWTuMsg = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkClearafterAgn = New System.Windows.Forms.CheckBox()
        Me.chkClrHeader = New System.Windows.Forms.CheckBox()
        Me.chkByPassQRV = New System.Windows.Forms.CheckBox()
        Me.chkBypassCfm = New System.Windows.Forms.CheckBox()
        Me.SSBSetup = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WAETuPath = New System.Windows.Forms.TextBox()
        Me.WAETuSignal = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.WAEConfirmPath = New System.Windows.Forms.TextBox()
        Me.WAEAgainPath = New System.Windows.Forms.TextBox()
        Me.WAEConfirmSignal = New System.Windows.Forms.Label()
        Me.WAEAgainSignal = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.WAEQRVPath = New System.Windows.Forms.TextBox()
        Me.WAEQRVSignal = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RTTYSetup = New System.Windows.Forms.TabPage()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Combo5 = New System.Windows.Forms.ComboBox()
        Me.GroupBox32 = New System.Windows.Forms.GroupBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.SQTCtxt4 = New System.Windows.Forms.TextBox()
        Me.SQTCtxt3 = New System.Windows.Forms.TextBox()
        Me.SQTCtxt2 = New System.Windows.Forms.TextBox()
        Me.SQTCtxt1 = New System.Windows.Forms.TextBox()
        Me.SQTCtxt0 = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.GroupBox31 = New System.Windows.Forms.GroupBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.RQTCtxt3 = New System.Windows.Forms.TextBox()
        Me.RQTCtxt2 = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.RQTCtxt1 = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.RQTCtxt0 = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FraQTC.SuspendLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FooterPanel.SuspendLayout()
        Me.SetupControl.SuspendLayout()
        Me.CWSetup.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SSBSetup.SuspendLayout()
        Me.RTTYSetup.SuspendLayout()
        Me.GroupBox32.SuspendLayout()
        Me.GroupBox31.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraQTC
        '
        Me.FraQTC.AutoSize = True
        Me.FraQTC.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FraQTC.Controls.Add(Me.HdrCfm)
        Me.FraQTC.Controls.Add(Me.OpenSetup)
        Me.FraQTC.Controls.Add(Me.QTCPanel)
        Me.FraQTC.Controls.Add(Me.QTCHeader)
        Me.FraQTC.Controls.Add(Me.Label2)
        Me.FraQTC.Controls.Add(Me.BtnAllAgn)
        Me.FraQTC.Controls.Add(Me.BtnRXReady)
        Me.FraQTC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraQTC.Location = New System.Drawing.Point(3, 21)
        Me.FraQTC.Margin = New System.Windows.Forms.Padding(0)
        Me.FraQTC.Name = "FraQTC"
        Me.FraQTC.Padding = New System.Windows.Forms.Padding(0)
        Me.FraQTC.Size = New System.Drawing.Size(296, 93)
        Me.FraQTC.TabIndex = 1
        Me.FraQTC.TabStop = False
        Me.FraQTC.Text = "Receive QTC"
        '
        'HdrCfm
        '
        Me.HdrCfm.AutoSize = True
        Me.HdrCfm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.HdrCfm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HdrCfm.Location = New System.Drawing.Point(261, 43)
        Me.HdrCfm.Margin = New System.Windows.Forms.Padding(0)
        Me.HdrCfm.Name = "HdrCfm"
        Me.HdrCfm.Size = New System.Drawing.Size(35, 23)
        Me.HdrCfm.TabIndex = 26
        Me.HdrCfm.Text = "Cfm"
        Me.HdrCfm.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.HdrCfm.UseVisualStyleBackColor = True
        '
        'OpenSetup
        '
        Me.OpenSetup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpenSetup.Location = New System.Drawing.Point(4, 16)
        Me.OpenSetup.Margin = New System.Windows.Forms.Padding(0)
        Me.OpenSetup.Name = "OpenSetup"
        Me.OpenSetup.Size = New System.Drawing.Size(50, 20)
        Me.OpenSetup.TabIndex = 25
        Me.OpenSetup.Text = "Setup"
        Me.OpenSetup.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.OpenSetup.UseVisualStyleBackColor = True
        '
        'QTCPanel
        '
        Me.QTCPanel.AutoSize = True
        Me.QTCPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.QTCPanel.BackColor = System.Drawing.SystemColors.Control
        Me.QTCPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QTCPanel.Location = New System.Drawing.Point(3, 78)
        Me.QTCPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.QTCPanel.Name = "QTCPanel"
        Me.QTCPanel.Size = New System.Drawing.Size(0, 0)
        Me.QTCPanel.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.QTCPanel, "Shift,Tab,Enter Moves Focus")
        '
        'QTCHeader
        '
        Me.QTCHeader.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.QTCHeader.Location = New System.Drawing.Point(5, 43)
        Me.QTCHeader.Name = "QTCHeader"
        Me.QTCHeader.Size = New System.Drawing.Size(188, 22)
        Me.QTCHeader.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(83, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "QTC Header :"
        '
        'BtnAllAgn
        '
        Me.BtnAllAgn.AutoSize = True
        Me.BtnAllAgn.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnAllAgn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAllAgn.Location = New System.Drawing.Point(202, 43)
        Me.BtnAllAgn.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnAllAgn.Name = "BtnAllAgn"
        Me.BtnAllAgn.Size = New System.Drawing.Size(59, 23)
        Me.BtnAllAgn.TabIndex = 18
        Me.BtnAllAgn.Text = " Hdr Agn"
        Me.BtnAllAgn.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnAllAgn.UseVisualStyleBackColor = True
        '
        'BtnRXReady
        '
        Me.BtnRXReady.AutoSize = True
        Me.BtnRXReady.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnRXReady.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRXReady.Location = New System.Drawing.Point(202, 14)
        Me.BtnRXReady.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnRXReady.Name = "BtnRXReady"
        Me.BtnRXReady.Size = New System.Drawing.Size(66, 23)
        Me.BtnRXReady.TabIndex = 17
        Me.BtnRXReady.Text = "RX Ready"
        Me.BtnRXReady.UseVisualStyleBackColor = True
        '
        'FontSizer
        '
        Me.FontSizer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FontSizer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSizer.Location = New System.Drawing.Point(248, 134)
        Me.FontSizer.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.FontSizer.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.FontSizer.Name = "FontSizer"
        Me.FontSizer.Size = New System.Drawing.Size(16, 26)
        Me.FontSizer.TabIndex = 129
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.lblKeysMessage)
        Me.FooterPanel.Controls.Add(Me.Label1)
        Me.FooterPanel.Controls.Add(Me.BtnClear)
        Me.FooterPanel.Controls.Add(Me.BtnSaveQTC)
        Me.FooterPanel.Controls.Add(Me.BtnCancel)
        Me.FooterPanel.Location = New System.Drawing.Point(5, 364)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(348, 91)
        Me.FooterPanel.TabIndex = 130
        '
        'lblKeysMessage
        '
        Me.lblKeysMessage.AutoSize = True
        Me.lblKeysMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKeysMessage.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblKeysMessage.Location = New System.Drawing.Point(8, 33)
        Me.lblKeysMessage.Name = "lblKeysMessage"
        Me.lblKeysMessage.Size = New System.Drawing.Size(330, 13)
        Me.lblKeysMessage.TabIndex = 33
        Me.lblKeysMessage.Text = "CW SQTC: 1=Time Field  2=Call Field  3=Serial Field  4=QTC Header"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label1.Location = New System.Drawing.Point(5, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(342, 29)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Enter,Tab Moves Focus Forward - Space key moves within QTC lines Green = Saved , R" &
    "ed = Not filled/Saved , Yellow = Format Error"
        '
        'BtnClear
        '
        Me.BtnClear.AutoSize = True
        Me.BtnClear.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnClear.Location = New System.Drawing.Point(259, 50)
        Me.BtnClear.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(41, 23)
        Me.BtnClear.TabIndex = 31
        Me.BtnClear.Text = "Clear"
        Me.BtnClear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.BtnClear, "Clears all fields of the QTC Window")
        Me.BtnClear.UseVisualStyleBackColor = True
        '
        'BtnSaveQTC
        '
        Me.BtnSaveQTC.AutoSize = True
        Me.BtnSaveQTC.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnSaveQTC.Location = New System.Drawing.Point(152, 50)
        Me.BtnSaveQTC.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnSaveQTC.Name = "BtnSaveQTC"
        Me.BtnSaveQTC.Size = New System.Drawing.Size(43, 23)
        Me.BtnSaveQTC.TabIndex = 29
        Me.BtnSaveQTC.Text = "Close"
        Me.BtnSaveQTC.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnSaveQTC.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.AutoSize = True
        Me.BtnCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnCancel.Location = New System.Drawing.Point(21, 50)
        Me.BtnCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(50, 23)
        Me.BtnCancel.TabIndex = 30
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.BtnCancel, "Clears and Closes the QTC Window")
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'Play3
        '
        Me.Play3.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Play3.Location = New System.Drawing.Point(331, 319)
        Me.Play3.Margin = New System.Windows.Forms.Padding(0)
        Me.Play3.Name = "Play3"
        Me.Play3.Size = New System.Drawing.Size(22, 22)
        Me.Play3.TabIndex = 17
        Me.Play3.Tag = "3"
        Me.Play3.Text = "P"
        Me.ToolTip1.SetToolTip(Me.Play3, "Play WAETu.wav file.")
        Me.Play3.UseVisualStyleBackColor = False
        '
        'Play2
        '
        Me.Play2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Play2.Location = New System.Drawing.Point(331, 268)
        Me.Play2.Margin = New System.Windows.Forms.Padding(0)
        Me.Play2.Name = "Play2"
        Me.Play2.Size = New System.Drawing.Size(22, 22)
        Me.Play2.TabIndex = 16
        Me.Play2.Tag = "2"
        Me.Play2.Text = "P"
        Me.ToolTip1.SetToolTip(Me.Play2, "Play WAEAgain.wav file.")
        Me.Play2.UseVisualStyleBackColor = False
        '
        'Play1
        '
        Me.Play1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Play1.Location = New System.Drawing.Point(331, 217)
        Me.Play1.Margin = New System.Windows.Forms.Padding(0)
        Me.Play1.Name = "Play1"
        Me.Play1.Size = New System.Drawing.Size(22, 22)
        Me.Play1.TabIndex = 15
        Me.Play1.Tag = "1"
        Me.Play1.Text = "P"
        Me.ToolTip1.SetToolTip(Me.Play1, "Play WAEConfirm.wav file.")
        Me.Play1.UseVisualStyleBackColor = False
        '
        'Play0
        '
        Me.Play0.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Play0.Location = New System.Drawing.Point(331, 171)
        Me.Play0.Margin = New System.Windows.Forms.Padding(0)
        Me.Play0.Name = "Play0"
        Me.Play0.Size = New System.Drawing.Size(22, 22)
        Me.Play0.TabIndex = 14
        Me.Play0.Tag = "0"
        Me.Play0.Text = "P"
        Me.ToolTip1.SetToolTip(Me.Play0, "Play WAEQRV.wav file.")
        Me.Play0.UseVisualStyleBackColor = False
        '
        'Record3
        '
        Me.Record3.BackColor = System.Drawing.Color.LightGreen
        Me.Record3.Location = New System.Drawing.Point(308, 319)
        Me.Record3.Margin = New System.Windows.Forms.Padding(0)
        Me.Record3.Name = "Record3"
        Me.Record3.Size = New System.Drawing.Size(22, 22)
        Me.Record3.TabIndex = 13
        Me.Record3.Tag = "3"
        Me.Record3.Text = "R"
        Me.ToolTip1.SetToolTip(Me.Record3, "Press to record wav file. Press again to stop recording.")
        Me.Record3.UseVisualStyleBackColor = False
        '
        'Record2
        '
        Me.Record2.BackColor = System.Drawing.Color.LightGreen
        Me.Record2.Location = New System.Drawing.Point(308, 268)
        Me.Record2.Margin = New System.Windows.Forms.Padding(0)
        Me.Record2.Name = "Record2"
        Me.Record2.Size = New System.Drawing.Size(22, 22)
        Me.Record2.TabIndex = 12
        Me.Record2.Tag = "2"
        Me.Record2.Text = "R"
        Me.ToolTip1.SetToolTip(Me.Record2, "Press to record wav file. Press again to stop recording.")
        Me.Record2.UseVisualStyleBackColor = False
        '
        'Record1
        '
        Me.Record1.BackColor = System.Drawing.Color.LightGreen
        Me.Record1.Location = New System.Drawing.Point(308, 217)
        Me.Record1.Margin = New System.Windows.Forms.Padding(0)
        Me.Record1.Name = "Record1"
        Me.Record1.Size = New System.Drawing.Size(22, 22)
        Me.Record1.TabIndex = 11
        Me.Record1.Tag = "1"
        Me.Record1.Text = "R"
        Me.ToolTip1.SetToolTip(Me.Record1, "Press to record wav file. Press again to stop recording.")
        Me.Record1.UseVisualStyleBackColor = False
        '
        'Record0
        '
        Me.Record0.BackColor = System.Drawing.Color.LightGreen
        Me.Record0.Location = New System.Drawing.Point(308, 171)
        Me.Record0.Margin = New System.Windows.Forms.Padding(0)
        Me.Record0.Name = "Record0"
        Me.Record0.Size = New System.Drawing.Size(22, 22)
        Me.Record0.TabIndex = 10
        Me.Record0.Tag = "0"
        Me.Record0.Text = "R"
        Me.ToolTip1.SetToolTip(Me.Record0, "Press to record wav file. Press again to stop recording.")
        Me.Record0.UseVisualStyleBackColor = False
        '
        'CloseSetup
        '
        Me.CloseSetup.Location = New System.Drawing.Point(139, 338)
        Me.CloseSetup.Name = "CloseSetup"
        Me.CloseSetup.Size = New System.Drawing.Size(71, 22)
        Me.CloseSetup.TabIndex = 5
        Me.CloseSetup.Text = "Close"
        Me.ToolTip1.SetToolTip(Me.CloseSetup, "Pressing Close will save settings that were changed and close the setup window. O" &
        "therwise it will just close the Setup window.")
        Me.CloseSetup.UseVisualStyleBackColor = True
        '
        'CloseSetup2
        '
        Me.CloseSetup2.Location = New System.Drawing.Point(281, 342)
        Me.CloseSetup2.Name = "CloseSetup2"
        Me.CloseSetup2.Size = New System.Drawing.Size(71, 22)
        Me.CloseSetup2.TabIndex = 19
        Me.CloseSetup2.Text = "Close"
        Me.ToolTip1.SetToolTip(Me.CloseSetup2, "Pressing Close will save settings that were changed and close the setup window. O" &
        "therwise it will just close the Setup window.")
        Me.CloseSetup2.UseVisualStyleBackColor = True
        '
        'CloseSetup1
        '
        Me.CloseSetup1.Location = New System.Drawing.Point(276, 336)
        Me.CloseSetup1.Name = "CloseSetup1"
        Me.CloseSetup1.Size = New System.Drawing.Size(71, 22)
        Me.CloseSetup1.TabIndex = 7
        Me.CloseSetup1.Text = "Close"
        Me.ToolTip1.SetToolTip(Me.CloseSetup1, "Pressing Close will save settings that were changed and close the setup window. O" &
        "therwise it will just close the Setup window.")
        Me.CloseSetup1.UseVisualStyleBackColor = True
        '
        'chkUseVoiceMsgs
        '
        Me.chkUseVoiceMsgs.AutoSize = True
        Me.chkUseVoiceMsgs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseVoiceMsgs.Location = New System.Drawing.Point(204, 4)
        Me.chkUseVoiceMsgs.Margin = New System.Windows.Forms.Padding(0)
        Me.chkUseVoiceMsgs.Name = "chkUseVoiceMsgs"
        Me.chkUseVoiceMsgs.Size = New System.Drawing.Size(144, 17)
        Me.chkUseVoiceMsgs.TabIndex = 3
        Me.chkUseVoiceMsgs.Text = "Use Voice Messages"
        Me.chkUseVoiceMsgs.UseVisualStyleBackColor = True
        '
        'SetupControl
        '
        Me.SetupControl.Controls.Add(Me.CWSetup)
        Me.SetupControl.Controls.Add(Me.SSBSetup)
        Me.SetupControl.Controls.Add(Me.RTTYSetup)
        Me.SetupControl.Location = New System.Drawing.Point(384, 4)
        Me.SetupControl.Name = "SetupControl"
        Me.SetupControl.SelectedIndex = 0
        Me.SetupControl.Size = New System.Drawing.Size(373, 392)
        Me.SetupControl.TabIndex = 4
        '
        'CWSetup
        '
        Me.CWSetup.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.CWSetup.Controls.Add(Me.Label21)
        Me.CWSetup.Controls.Add(Me.Label20)
        Me.CWSetup.Controls.Add(Me.CWqtcFieldSpacing)
        Me.CWSetup.Controls.Add(Me.Label19)
        Me.CWSetup.Controls.Add(Me.Label15)
        Me.CWSetup.Controls.Add(Me.GroupBox2)
        Me.CWSetup.Controls.Add(Me.GroupBox1)
        Me.CWSetup.Controls.Add(Me.CWTuMsg)
        Me.CWSetup.Controls.Add(Me.Label3)
        Me.CWSetup.Controls.Add(Me.chkClearafterAgn)
        Me.CWSetup.Controls.Add(Me.chkClrHeader)
        Me.CWSetup.Controls.Add(Me.chkByPassQRV)
        Me.CWSetup.Controls.Add(Me.chkBypassCfm)
        Me.CWSetup.Controls.Add(Me.CloseSetup)
        Me.CWSetup.Location = New System.Drawing.Point(4, 22)
        Me.CWSetup.Name = "CWSetup"
        Me.CWSetup.Padding = New System.Windows.Forms.Padding(3)
        Me.CWSetup.Size = New System.Drawing.Size(365, 366)
        Me.CWSetup.TabIndex = 0
        Me.CWSetup.Text = "CW Setup"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.Red
        Me.Label21.Location = New System.Drawing.Point(81, 188)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(138, 13)
        Me.Label21.TabIndex = 28
        Me.Label21.Text = "Use S to represent a Space"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(178, 168)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(103, 13)
        Me.Label20.TabIndex = 27
        Me.Label20.Text = "(Default: one space)"
        '
        'CWqtcFieldSpacing
        '
        Me.CWqtcFieldSpacing.Location = New System.Drawing.Point(123, 165)
        Me.CWqtcFieldSpacing.Name = "CWqtcFieldSpacing"
        Me.CWqtcFieldSpacing.Size = New System.Drawing.Size(50, 20)
        Me.CWqtcFieldSpacing.TabIndex = 26
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(13, 168)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(106, 13)
        Me.Label19.TabIndex = 25
        Me.Label19.Text = "SQTC Field Spacing:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(31, 203)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(285, 13)
        Me.Label15.TabIndex = 24
        Me.Label15.Tag = ""
        Me.Label15.Text = "The settings below pertain to the current selected QTC row"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Location = New System.Drawing.Point(216, 223)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(143, 110)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "During SQTC"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 81)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 13)
        Me.Label18.TabIndex = 24
        Me.Label18.Text = "Sends QTC Header"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 62)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Sends Serial field"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 39)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(79, 13)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Sends Call field"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Sends Time field"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.CW2Msg)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.CW3Msg)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.CW1Msg)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 223)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 110)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "During RQTC"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(102, 82)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(67, 13)
        Me.Label17.TabIndex = 23
        Me.Label17.Text = "QTC Header"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 81)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(90, 13)
        Me.Label16.TabIndex = 22
        Me.Label16.Text = "Pressing 4 sends:"
        '
        'CW2Msg
        '
        Me.CW2Msg.Location = New System.Drawing.Point(102, 36)
        Me.CW2Msg.Name = "CW2Msg"
        Me.CW2Msg.Size = New System.Drawing.Size(84, 20)
        Me.CW2Msg.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 39)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(90, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Pressing 2 sends:"
        '
        'CW3Msg
        '
        Me.CW3Msg.Location = New System.Drawing.Point(102, 59)
        Me.CW3Msg.Name = "CW3Msg"
        Me.CW3Msg.Size = New System.Drawing.Size(84, 20)
        Me.CW3Msg.TabIndex = 19
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 62)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(90, 13)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Pressing 3 sends:"
        '
        'CW1Msg
        '
        Me.CW1Msg.Location = New System.Drawing.Point(102, 13)
        Me.CW1Msg.Name = "CW1Msg"
        Me.CW1Msg.Size = New System.Drawing.Size(84, 20)
        Me.CW1Msg.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(90, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Pressing 1 sends:"
        '
        'CWTuMsg
        '
        Me.CWTuMsg.Location = New System.Drawing.Point(166, 138)
        Me.CWTuMsg.Name = "CWTuMsg"
        Me.CWTuMsg.Size = New System.Drawing.Size(187, 20)
        Me.CWTuMsg.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 141)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(147, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "TU Message to send on Exit :"
        '
        'chkClearafterAgn
        '
        Me.chkClearafterAgn.Location = New System.Drawing.Point(16, 106)
        Me.chkClearafterAgn.Name = "chkClearafterAgn"
        Me.chkClearafterAgn.Size = New System.Drawing.Size(300, 32)
        Me.chkClearafterAgn.TabIndex = 9
        Me.chkClearafterAgn.Text = "In CW pressing Agn clears all QTC textboxes for that row. (EU only)"
        Me.chkClearafterAgn.UseVisualStyleBackColor = True
        '
        'chkClrHeader
        '
        Me.chkClrHeader.Location = New System.Drawing.Point(16, 80)
        Me.chkClrHeader.Name = "chkClrHeader"
        Me.chkClrHeader.Size = New System.Drawing.Size(300, 30)
        Me.chkClrHeader.TabIndex = 8
        Me.chkClrHeader.Text = "In CW pressing Hdr Agn clears the QTC Header Window. (EU only)"
        Me.chkClrHeader.UseVisualStyleBackColor = True
        '
        'chkByPassQRV
        '
        Me.chkByPassQRV.Location = New System.Drawing.Point(16, 42)
        Me.chkByPassQRV.Name = "chkByPassQRV"
        Me.chkByPassQRV.Size = New System.Drawing.Size(328, 45)
        Me.chkByPassQRV.TabIndex = 7
        Me.chkByPassQRV.Text = "In CW when moving from QTC Header send QRV string and move to first QTC entry lin" &
    "e. (EU only)"
        Me.chkByPassQRV.UseVisualStyleBackColor = True
        '
        'chkBypassCfm
        '
        Me.chkBypassCfm.Location = New System.Drawing.Point(16, 8)
        Me.chkBypassCfm.Name = "chkBypassCfm"
        Me.chkBypassCfm.Size = New System.Drawing.Size(328, 45)
        Me.chkBypassCfm.TabIndex = 6
        Me.chkBypassCfm.Text = "In CW when moving out of Serial QTC window Send CFM String and move to next line " &
    "bypassing CFM button. (EU only)"
        Me.chkBypassCfm.UseVisualStyleBackColor = True
        '
        'SSBSetup
        '
        Me.SSBSetup.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SSBSetup.Controls.Add(Me.CloseSetup2)
        Me.SSBSetup.Controls.Add(Me.Label5)
        Me.SSBSetup.Controls.Add(Me.Play3)
        Me.SSBSetup.Controls.Add(Me.Play2)
        Me.SSBSetup.Controls.Add(Me.Play1)
        Me.SSBSetup.Controls.Add(Me.Play0)
        Me.SSBSetup.Controls.Add(Me.Record3)
        Me.SSBSetup.Controls.Add(Me.Record2)
        Me.SSBSetup.Controls.Add(Me.Record1)
        Me.SSBSetup.Controls.Add(Me.Record0)
        Me.SSBSetup.Controls.Add(Me.WAETuPath)
        Me.SSBSetup.Controls.Add(Me.WAETuSignal)
        Me.SSBSetup.Controls.Add(Me.Label10)
        Me.SSBSetup.Controls.Add(Me.WAEConfirmPath)
        Me.SSBSetup.Controls.Add(Me.WAEAgainPath)
        Me.SSBSetup.Controls.Add(Me.WAEConfirmSignal)
        Me.SSBSetup.Controls.Add(Me.WAEAgainSignal)
        Me.SSBSetup.Controls.Add(Me.Label7)
        Me.SSBSetup.Controls.Add(Me.Label6)
        Me.SSBSetup.Controls.Add(Me.WAEQRVPath)
        Me.SSBSetup.Controls.Add(Me.WAEQRVSignal)
        Me.SSBSetup.Controls.Add(Me.Label4)
        Me.SSBSetup.Location = New System.Drawing.Point(4, 22)
        Me.SSBSetup.Name = "SSBSetup"
        Me.SSBSetup.Padding = New System.Windows.Forms.Padding(3)
        Me.SSBSetup.Size = New System.Drawing.Size(365, 366)
        Me.SSBSetup.TabIndex = 1
        Me.SSBSetup.Text = "SSB Setup"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(347, 148)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'WAETuPath
        '
        Me.WAETuPath.Location = New System.Drawing.Point(3, 320)
        Me.WAETuPath.Name = "WAETuPath"
        Me.WAETuPath.ReadOnly = True
        Me.WAETuPath.Size = New System.Drawing.Size(284, 20)
        Me.WAETuPath.TabIndex = 9
        '
        'WAETuSignal
        '
        Me.WAETuSignal.Location = New System.Drawing.Point(290, 320)
        Me.WAETuSignal.Name = "WAETuSignal"
        Me.WAETuSignal.Size = New System.Drawing.Size(15, 20)
        Me.WAETuSignal.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label10.Location = New System.Drawing.Point(8, 302)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 15)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "WAETu.wav"
        '
        'WAEConfirmPath
        '
        Me.WAEConfirmPath.Location = New System.Drawing.Point(3, 218)
        Me.WAEConfirmPath.Name = "WAEConfirmPath"
        Me.WAEConfirmPath.ReadOnly = True
        Me.WAEConfirmPath.Size = New System.Drawing.Size(284, 20)
        Me.WAEConfirmPath.TabIndex = 6
        '
        'WAEAgainPath
        '
        Me.WAEAgainPath.Location = New System.Drawing.Point(3, 269)
        Me.WAEAgainPath.Name = "WAEAgainPath"
        Me.WAEAgainPath.ReadOnly = True
        Me.WAEAgainPath.Size = New System.Drawing.Size(284, 20)
        Me.WAEAgainPath.TabIndex = 6
        '
        'WAEConfirmSignal
        '
        Me.WAEConfirmSignal.Location = New System.Drawing.Point(291, 218)
        Me.WAEConfirmSignal.Name = "WAEConfirmSignal"
        Me.WAEConfirmSignal.Size = New System.Drawing.Size(15, 20)
        Me.WAEConfirmSignal.TabIndex = 5
        '
        'WAEAgainSignal
        '
        Me.WAEAgainSignal.Location = New System.Drawing.Point(291, 269)
        Me.WAEAgainSignal.Name = "WAEAgainSignal"
        Me.WAEAgainSignal.Size = New System.Drawing.Size(15, 20)
        Me.WAEAgainSignal.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label7.Location = New System.Drawing.Point(8, 200)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(114, 15)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "WAEConfirm.wav"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label6.Location = New System.Drawing.Point(8, 251)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(102, 15)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "WAEAgain.wav"
        '
        'WAEQRVPath
        '
        Me.WAEQRVPath.Location = New System.Drawing.Point(3, 172)
        Me.WAEQRVPath.Name = "WAEQRVPath"
        Me.WAEQRVPath.ReadOnly = True
        Me.WAEQRVPath.Size = New System.Drawing.Size(284, 20)
        Me.WAEQRVPath.TabIndex = 3
        '
        'WAEQRVSignal
        '
        Me.WAEQRVSignal.Location = New System.Drawing.Point(291, 172)
        Me.WAEQRVSignal.Name = "WAEQRVSignal"
        Me.WAEQRVSignal.Size = New System.Drawing.Size(15, 20)
        Me.WAEQRVSignal.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label4.Location = New System.Drawing.Point(8, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 15)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "WAEQRV.wav"
        '
        'RTTYSetup
        '
        Me.RTTYSetup.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.RTTYSetup.Controls.Add(Me.CloseSetup1)
        Me.RTTYSetup.Controls.Add(Me.Label67)
        Me.RTTYSetup.Controls.Add(Me.Combo5)
        Me.RTTYSetup.Controls.Add(Me.GroupBox32)
        Me.RTTYSetup.Controls.Add(Me.GroupBox31)
        Me.RTTYSetup.Location = New System.Drawing.Point(4, 22)
        Me.RTTYSetup.Name = "RTTYSetup"
        Me.RTTYSetup.Size = New System.Drawing.Size(365, 366)
        Me.RTTYSetup.TabIndex = 2
        Me.RTTYSetup.Text = "RTTY Setup"
        '
        'Label67
        '
        Me.Label67.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.Location = New System.Drawing.Point(3, 330)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(190, 21)
        Me.Label67.TabIndex = 6
        Me.Label67.Text = "Default Number of QTC to Send"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Combo5
        '
        Me.Combo5.FormattingEnabled = True
        Me.Combo5.Items.AddRange(New Object() {"Ask", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.Combo5.Location = New System.Drawing.Point(195, 331)
        Me.Combo5.Name = "Combo5"
        Me.Combo5.Size = New System.Drawing.Size(65, 21)
        Me.Combo5.TabIndex = 5
        '
        'GroupBox32
        '
        Me.GroupBox32.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox32.Controls.Add(Me.Label66)
        Me.GroupBox32.Controls.Add(Me.Label65)
        Me.GroupBox32.Controls.Add(Me.SQTCtxt4)
        Me.GroupBox32.Controls.Add(Me.SQTCtxt3)
        Me.GroupBox32.Controls.Add(Me.SQTCtxt2)
        Me.GroupBox32.Controls.Add(Me.SQTCtxt1)
        Me.GroupBox32.Controls.Add(Me.SQTCtxt0)
        Me.GroupBox32.Controls.Add(Me.Label64)
        Me.GroupBox32.Controls.Add(Me.Label63)
        Me.GroupBox32.Controls.Add(Me.Label62)
        Me.GroupBox32.Controls.Add(Me.Label61)
        Me.GroupBox32.Controls.Add(Me.Label60)
        Me.GroupBox32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox32.ForeColor = System.Drawing.Color.DarkGreen
        Me.GroupBox32.Location = New System.Drawing.Point(25, 140)
        Me.GroupBox32.Name = "GroupBox32"
        Me.GroupBox32.Size = New System.Drawing.Size(309, 185)
        Me.GroupBox32.TabIndex = 2
        Me.GroupBox32.TabStop = False
        Me.GroupBox32.Text = "SQTC Messages"
        '
        'Label66
        '
        Me.Label66.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.ForeColor = System.Drawing.Color.Red
        Me.Label66.Location = New System.Drawing.Point(109, 163)
        Me.Label66.Margin = New System.Windows.Forms.Padding(0)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(152, 19)
        Me.Label66.TabIndex = 12
        Me.Label66.Text = "Use {ENTER} or {ENTERLF}"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label65
        '
        Me.Label65.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.ForeColor = System.Drawing.Color.Red
        Me.Label65.Location = New System.Drawing.Point(90, 67)
        Me.Label65.Margin = New System.Windows.Forms.Padding(0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(201, 18)
        Me.Label65.TabIndex = 11
        Me.Label65.Text = "Use {QTC} for location of QTC Numbers"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SQTCtxt4
        '
        Me.SQTCtxt4.Location = New System.Drawing.Point(100, 142)
        Me.SQTCtxt4.Name = "SQTCtxt4"
        Me.SQTCtxt4.Size = New System.Drawing.Size(191, 20)
        Me.SQTCtxt4.TabIndex = 10
        Me.SQTCtxt4.Tag = "4"
        '
        'SQTCtxt3
        '
        Me.SQTCtxt3.Location = New System.Drawing.Point(100, 115)
        Me.SQTCtxt3.Name = "SQTCtxt3"
        Me.SQTCtxt3.Size = New System.Drawing.Size(191, 20)
        Me.SQTCtxt3.TabIndex = 9
        Me.SQTCtxt3.Tag = "3"
        '
        'SQTCtxt2
        '
        Me.SQTCtxt2.Location = New System.Drawing.Point(100, 88)
        Me.SQTCtxt2.Name = "SQTCtxt2"
        Me.SQTCtxt2.Size = New System.Drawing.Size(191, 20)
        Me.SQTCtxt2.TabIndex = 8
        Me.SQTCtxt2.Tag = "2"
        '
        'SQTCtxt1
        '
        Me.SQTCtxt1.Location = New System.Drawing.Point(100, 44)
        Me.SQTCtxt1.Name = "SQTCtxt1"
        Me.SQTCtxt1.Size = New System.Drawing.Size(191, 20)
        Me.SQTCtxt1.TabIndex = 7
        Me.SQTCtxt1.Tag = "1"
        '
        'SQTCtxt0
        '
        Me.SQTCtxt0.Location = New System.Drawing.Point(100, 18)
        Me.SQTCtxt0.Name = "SQTCtxt0"
        Me.SQTCtxt0.Size = New System.Drawing.Size(191, 20)
        Me.SQTCtxt0.TabIndex = 6
        Me.SQTCtxt0.Tag = "0"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.ForeColor = System.Drawing.Color.Black
        Me.Label64.Location = New System.Drawing.Point(6, 145)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(71, 13)
        Me.Label64.TabIndex = 5
        Me.Label64.Text = "QTC Spacing"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.ForeColor = System.Drawing.Color.Black
        Me.Label63.Location = New System.Drawing.Point(6, 118)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(57, 13)
        Me.Label63.TabIndex = 4
        Me.Label63.Text = "Save QTC"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.ForeColor = System.Drawing.Color.Black
        Me.Label62.Location = New System.Drawing.Point(6, 91)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(82, 13)
        Me.Label62.TabIndex = 3
        Me.Label62.Text = "Send All Ending"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.ForeColor = System.Drawing.Color.Black
        Me.Label61.Location = New System.Drawing.Point(6, 47)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(89, 13)
        Me.Label61.TabIndex = 2
        Me.Label61.Text = "Send All Heading"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label60.ForeColor = System.Drawing.Color.Black
        Me.Label60.Location = New System.Drawing.Point(6, 21)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(49, 13)
        Me.Label60.TabIndex = 1
        Me.Label60.Text = "RU QRV"
        '
        'GroupBox31
        '
        Me.GroupBox31.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox31.Controls.Add(Me.Label59)
        Me.GroupBox31.Controls.Add(Me.RQTCtxt3)
        Me.GroupBox31.Controls.Add(Me.RQTCtxt2)
        Me.GroupBox31.Controls.Add(Me.Label58)
        Me.GroupBox31.Controls.Add(Me.Label57)
        Me.GroupBox31.Controls.Add(Me.RQTCtxt1)
        Me.GroupBox31.Controls.Add(Me.Label56)
        Me.GroupBox31.Controls.Add(Me.RQTCtxt0)
        Me.GroupBox31.Controls.Add(Me.Label55)
        Me.GroupBox31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox31.ForeColor = System.Drawing.Color.MediumBlue
        Me.GroupBox31.Location = New System.Drawing.Point(25, 3)
        Me.GroupBox31.Name = "GroupBox31"
        Me.GroupBox31.Size = New System.Drawing.Size(309, 133)
        Me.GroupBox31.TabIndex = 1
        Me.GroupBox31.TabStop = False
        Me.GroupBox31.Text = "RQTC Messages"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.Red
        Me.Label59.Location = New System.Drawing.Point(109, 91)
        Me.Label59.Margin = New System.Windows.Forms.Padding(0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(142, 13)
        Me.Label59.TabIndex = 8
        Me.Label59.Text = "Use $ for location of Number"
        '
        'RQTCtxt3
        '
        Me.RQTCtxt3.Location = New System.Drawing.Point(102, 107)
        Me.RQTCtxt3.Name = "RQTCtxt3"
        Me.RQTCtxt3.Size = New System.Drawing.Size(189, 20)
        Me.RQTCtxt3.TabIndex = 7
        Me.RQTCtxt3.Tag = "3"
        '
        'RQTCtxt2
        '
        Me.RQTCtxt2.Location = New System.Drawing.Point(102, 68)
        Me.RQTCtxt2.Name = "RQTCtxt2"
        Me.RQTCtxt2.Size = New System.Drawing.Size(189, 20)
        Me.RQTCtxt2.TabIndex = 6
        Me.RQTCtxt2.Tag = "2"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.ForeColor = System.Drawing.Color.Black
        Me.Label58.Location = New System.Drawing.Point(8, 110)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(57, 13)
        Me.Label58.TabIndex = 5
        Me.Label58.Text = "Save QTC"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.ForeColor = System.Drawing.Color.Black
        Me.Label57.Location = New System.Drawing.Point(8, 71)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(26, 13)
        Me.Label57.TabIndex = 4
        Me.Label57.Text = "Agn"
        '
        'RQTCtxt1
        '
        Me.RQTCtxt1.Location = New System.Drawing.Point(102, 43)
        Me.RQTCtxt1.Name = "RQTCtxt1"
        Me.RQTCtxt1.Size = New System.Drawing.Size(189, 20)
        Me.RQTCtxt1.TabIndex = 3
        Me.RQTCtxt1.Tag = "1"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.Black
        Me.Label56.Location = New System.Drawing.Point(8, 43)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(40, 13)
        Me.Label56.TabIndex = 2
        Me.Label56.Text = "All Agn"
        '
        'RQTCtxt0
        '
        Me.RQTCtxt0.Location = New System.Drawing.Point(102, 17)
        Me.RQTCtxt0.Name = "RQTCtxt0"
        Me.RQTCtxt0.Size = New System.Drawing.Size(189, 20)
        Me.RQTCtxt0.TabIndex = 1
        Me.RQTCtxt0.Tag = "0"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.Black
        Me.Label55.Location = New System.Drawing.Point(8, 20)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(56, 13)
        Me.Label55.TabIndex = 0
        Me.Label55.Text = "RX Ready"
        '
        'QTCWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.ClientSize = New System.Drawing.Size(949, 467)
        Me.Controls.Add(Me.FontSizer)
        Me.Controls.Add(Me.FooterPanel)
        Me.Controls.Add(Me.SetupControl)
        Me.Controls.Add(Me.chkUseVoiceMsgs)
        Me.Controls.Add(Me.FraQTC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QTCWindow"
        Me.Text = "QTCWindow"
        Me.FraQTC.ResumeLayout(False)
        Me.FraQTC.PerformLayout()
        CType(Me.FontSizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FooterPanel.ResumeLayout(False)
        Me.FooterPanel.PerformLayout()
        Me.SetupControl.ResumeLayout(False)
        Me.CWSetup.ResumeLayout(False)
        Me.CWSetup.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SSBSetup.ResumeLayout(False)
        Me.SSBSetup.PerformLayout()
        Me.RTTYSetup.ResumeLayout(False)
        Me.GroupBox32.ResumeLayout(False)
        Me.GroupBox32.PerformLayout()
        Me.GroupBox31.ResumeLayout(False)
        Me.GroupBox31.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
