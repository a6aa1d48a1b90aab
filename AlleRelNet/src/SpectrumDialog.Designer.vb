Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpectrumDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ExtIOButton = New System.Windows.Forms.RadioButton()
        Me.Radio2Button = New System.Windows.Forms.RadioButton()
        Me.Radio1Button = New System.Windows.Forms.RadioButton()
        Me.IC7610Button = New System.Windows.Forms.RadioButton()
        Me.AirspyButton = New System.Windows.Forms.RadioButton()
        Me.WaterfallBandmapButton = New System.Windows.Forms.RadioButton()
        Me.SDRServerButton = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SourceOptionsGroupBox = New GroupBoxEx()
        Me.InputSourceComboBox = New System.Windows.Forms.ComboBox()
        Me.SampleRate = New System.Windows.Forms.Label()
        Me.ExternalSourceLabel = New System.Windows.Forms.Label()
        Me.FreqBinsLabel = New System.Windows.Forms.Label()
        Me.FrequencyBins = New System.Windows.Forms.ComboBox()
        Me.ExtIODLLLabel = New System.Windows.Forms.Label()
        Me.DLLComboBox = New System.Windows.Forms.ComboBox()
        Me.StoppedLabel = New System.Windows.Forms.Label()
        Me.SampleRateLabel = New System.Windows.Forms.Label()
        Me.ShowHideGUIButton = New System.Windows.Forms.Button()
        Me.ReverseIQCheckBox = New System.Windows.Forms.CheckBox()
        Me.SDRServerSectionLabel = New System.Windows.Forms.Label()
        Me.SDRServerConnAddrLabel = New System.Windows.Forms.Label()
        Me.SDRServerConnectionAddress = New System.Windows.Forms.TextBox()
        Me.UseSDRServerCheckbox = New System.Windows.Forms.CheckBox()
        Me.IFFrequencyTextBox = New System.Windows.Forms.TextBox()
        Me.AirspyIFFreqLabel = New System.Windows.Forms.Label()
        Me.AirspySourceLabel = New System.Windows.Forms.Label()
        Me.AirspyConnectionAddress = New System.Windows.Forms.TextBox()
        Me.GroupBoxEx2 = New GroupBoxEx()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RedMarkersToShow = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SpotsYouCanHearCheckbox = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SpotsToShow = New System.Windows.Forms.ComboBox()
        Me.RadioGroupBox = New System.Windows.Forms.GroupBox()
        Me.AssociatedRadioIs2 = New System.Windows.Forms.RadioButton()
        Me.AssociatedRadioIs1 = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DisplayBinsComboBox = New System.Windows.Forms.ComboBox()
        Me.BarOrColumn = New System.Windows.Forms.ComboBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SourceOptionsGroupBox.SuspendLayout()
        Me.GroupBoxEx2.SuspendLayout()
        Me.RadioGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1046, 616)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.SourceOptionsGroupBox, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBoxEx2, 2, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1204, 657)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(294, 33)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Spectrum Source"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(726, 1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(474, 33)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "General Options"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(305, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(414, 33)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Source Options"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.Controls.Add(Me.ExtIOButton)
        Me.GroupBox1.Controls.Add(Me.Radio2Button)
        Me.GroupBox1.Controls.Add(Me.Radio1Button)
        Me.GroupBox1.Controls.Add(Me.IC7610Button)
        Me.GroupBox1.Controls.Add(Me.AirspyButton)
        Me.GroupBox1.Controls.Add(Me.WaterfallBandmapButton)
        Me.GroupBox1.Controls.Add(Me.SDRServerButton)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(294, 615)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'ExtIOButton
        '
        Me.ExtIOButton.AutoSize = True
        Me.ExtIOButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExtIOButton.Location = New System.Drawing.Point(9, 199)
        Me.ExtIOButton.Name = "ExtIOButton"
        Me.ExtIOButton.Size = New System.Drawing.Size(230, 22)
        Me.ExtIOButton.TabIndex = 6
        Me.ExtIOButton.Text = "I/Q via extio*.dll (don't use)"
        Me.ExtIOButton.UseVisualStyleBackColor = True
        '
        'Radio2Button
        '
        Me.Radio2Button.AutoSize = True
        Me.Radio2Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Radio2Button.Location = New System.Drawing.Point(9, 170)
        Me.Radio2Button.Name = "Radio2Button"
        Me.Radio2Button.Size = New System.Drawing.Size(221, 22)
        Me.Radio2Button.TabIndex = 5
        Me.Radio2Button.Text = "Icom Level Data - Radio 2"
        Me.Radio2Button.UseVisualStyleBackColor = True
        '
        'Radio1Button
        '
        Me.Radio1Button.AutoSize = True
        Me.Radio1Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Radio1Button.Location = New System.Drawing.Point(9, 141)
        Me.Radio1Button.Name = "Radio1Button"
        Me.Radio1Button.Size = New System.Drawing.Size(221, 22)
        Me.Radio1Button.TabIndex = 4
        Me.Radio1Button.Text = "Icom Level Data - Radio 1"
        Me.Radio1Button.UseVisualStyleBackColor = True
        '
        'IC7610Button
        '
        Me.IC7610Button.AutoSize = True
        Me.IC7610Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IC7610Button.Location = New System.Drawing.Point(9, 112)
        Me.IC7610Button.Name = "IC7610Button"
        Me.IC7610Button.Size = New System.Drawing.Size(200, 22)
        Me.IC7610Button.TabIndex = 3
        Me.IC7610Button.Text = "IC-7610 I/Q via FTDI dll"
        Me.IC7610Button.UseVisualStyleBackColor = True
        '
        'AirspyButton
        '
        Me.AirspyButton.AutoSize = True
        Me.AirspyButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AirspyButton.Location = New System.Drawing.Point(9, 83)
        Me.AirspyButton.Name = "AirspyButton"
        Me.AirspyButton.Size = New System.Drawing.Size(191, 22)
        Me.AirspyButton.TabIndex = 2
        Me.AirspyButton.Text = "Airspy HF+ SpyServer"
        Me.AirspyButton.UseVisualStyleBackColor = True
        '
        'WaterfallBandmapButton
        '
        Me.WaterfallBandmapButton.AutoSize = True
        Me.WaterfallBandmapButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WaterfallBandmapButton.Location = New System.Drawing.Point(9, 54)
        Me.WaterfallBandmapButton.Name = "WaterfallBandmapButton"
        Me.WaterfallBandmapButton.Size = New System.Drawing.Size(205, 22)
        Me.WaterfallBandmapButton.TabIndex = 1
        Me.WaterfallBandmapButton.Text = "External (WB, Flex, etc)"
        Me.WaterfallBandmapButton.UseVisualStyleBackColor = True
        '
        'SDRServerButton
        '
        Me.SDRServerButton.AutoSize = True
        Me.SDRServerButton.Checked = True
        Me.SDRServerButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SDRServerButton.Location = New System.Drawing.Point(9, 25)
        Me.SDRServerButton.Name = "SDRServerButton"
        Me.SDRServerButton.Size = New System.Drawing.Size(169, 22)
        Me.SDRServerButton.TabIndex = 0
        Me.SDRServerButton.TabStop = True
        Me.SDRServerButton.Text = "CYRETEC SDR Server"
        Me.SDRServerButton.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'SourceOptionsGroupBox
        '
        Me.SourceOptionsGroupBox.Controls.Add(Me.InputSourceComboBox)
        Me.SourceOptionsGroupBox.Controls.Add(Me.SampleRate)
        Me.SourceOptionsGroupBox.Controls.Add(Me.ExternalSourceLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.FreqBinsLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.FrequencyBins)
        Me.SourceOptionsGroupBox.Controls.Add(Me.ExtIODLLLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.DLLComboBox)
        Me.SourceOptionsGroupBox.Controls.Add(Me.StoppedLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.SampleRateLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.ShowHideGUIButton)
        Me.SourceOptionsGroupBox.Controls.Add(Me.ReverseIQCheckBox)
        Me.SourceOptionsGroupBox.Controls.Add(Me.SDRServerSectionLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.SDRServerConnAddrLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.SDRServerConnectionAddress)
        Me.SourceOptionsGroupBox.Controls.Add(Me.UseSDRServerCheckbox)
        Me.SourceOptionsGroupBox.Controls.Add(Me.IFFrequencyTextBox)
        Me.SourceOptionsGroupBox.Controls.Add(Me.AirspyIFFreqLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.AirspySourceLabel)
        Me.SourceOptionsGroupBox.Controls.Add(Me.AirspyConnectionAddress)
        Me.SourceOptionsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceOptionsGroupBox.Location = New System.Drawing.Point(305, 38)
        Me.SourceOptionsGroupBox.Name = "SourceOptionsGroupBox"
        Me.SourceOptionsGroupBox.Size = New System.Drawing.Size(414, 615)
        Me.SourceOptionsGroupBox.TabIndex = 4
        Me.SourceOptionsGroupBox.TabStop = False
        '
        'InputSourceComboBox
        '
        Me.InputSourceComboBox.FormattingEnabled = True
        Me.InputSourceComboBox.Location = New System.Drawing.Point(15, 94)
        Me.InputSourceComboBox.Name = "InputSourceComboBox"
        Me.InputSourceComboBox.Size = New System.Drawing.Size(368, 21)
        Me.InputSourceComboBox.TabIndex = 36
        '
        'SampleRate
        '
        Me.SampleRate.AutoSize = True
        Me.SampleRate.Location = New System.Drawing.Point(168, 258)
        Me.SampleRate.Name = "SampleRate"
        Me.SampleRate.Size = New System.Drawing.Size(31, 13)
        Me.SampleRate.TabIndex = 35
        Me.SampleRate.Text = "1000"
        '
        'ExternalSourceLabel
        '
        Me.ExternalSourceLabel.AutoSize = True
        Me.ExternalSourceLabel.Location = New System.Drawing.Point(17, 67)
        Me.ExternalSourceLabel.Name = "ExternalSourceLabel"
        Me.ExternalSourceLabel.Size = New System.Drawing.Size(160, 13)
        Me.ExternalSourceLabel.TabIndex = 33
        Me.ExternalSourceLabel.Text = "External Source Name (or blank)"
        '
        'FreqBinsLabel
        '
        Me.FreqBinsLabel.AutoSize = True
        Me.FreqBinsLabel.Location = New System.Drawing.Point(15, 193)
        Me.FreqBinsLabel.Name = "FreqBinsLabel"
        Me.FreqBinsLabel.Size = New System.Drawing.Size(51, 13)
        Me.FreqBinsLabel.TabIndex = 29
        Me.FreqBinsLabel.Text = "Freq Bins"
        '
        'FrequencyBins
        '
        Me.FrequencyBins.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FrequencyBins.FormattingEnabled = True
        Me.FrequencyBins.Items.AddRange(New Object() {"8192", "16384", "32768", "65536", "131072", "262144"})
        Me.FrequencyBins.Location = New System.Drawing.Point(168, 190)
        Me.FrequencyBins.Name = "FrequencyBins"
        Me.FrequencyBins.Size = New System.Drawing.Size(151, 21)
        Me.FrequencyBins.TabIndex = 28
        '
        'ExtIODLLLabel
        '
        Me.ExtIODLLLabel.AutoSize = True
        Me.ExtIODLLLabel.Location = New System.Drawing.Point(15, 3)
        Me.ExtIODLLLabel.Name = "ExtIODLLLabel"
        Me.ExtIODLLLabel.Size = New System.Drawing.Size(75, 13)
        Me.ExtIODLLLabel.TabIndex = 27
        Me.ExtIODLLLabel.Text = "ExtIO dll name"
        '
        'DLLComboBox
        '
        Me.DLLComboBox.FormattingEnabled = True
        Me.DLLComboBox.Location = New System.Drawing.Point(21, 31)
        Me.DLLComboBox.Name = "DLLComboBox"
        Me.DLLComboBox.Size = New System.Drawing.Size(368, 21)
        Me.DLLComboBox.TabIndex = 26
        '
        'StoppedLabel
        '
        Me.StoppedLabel.Location = New System.Drawing.Point(17, 318)
        Me.StoppedLabel.Name = "StoppedLabel"
        Me.StoppedLabel.Size = New System.Drawing.Size(163, 26)
        Me.StoppedLabel.TabIndex = 25
        Me.StoppedLabel.Text = "Spectrum paused click CLOSE this SDR's own UI to resume"
        Me.StoppedLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.StoppedLabel.Visible = False
        '
        'SampleRateLabel
        '
        Me.SampleRateLabel.AutoSize = True
        Me.SampleRateLabel.Location = New System.Drawing.Point(15, 258)
        Me.SampleRateLabel.Name = "SampleRateLabel"
        Me.SampleRateLabel.Size = New System.Drawing.Size(68, 13)
        Me.SampleRateLabel.TabIndex = 24
        Me.SampleRateLabel.Text = "Sample Rate"
        '
        'ShowHideGUIButton
        '
        Me.ShowHideGUIButton.AutoSize = True
        Me.ShowHideGUIButton.Location = New System.Drawing.Point(18, 283)
        Me.ShowHideGUIButton.Name = "ShowHideGUIButton"
        Me.ShowHideGUIButton.Size = New System.Drawing.Size(164, 23)
        Me.ShowHideGUIButton.TabIndex = 23
        Me.ShowHideGUIButton.Text = "OPEN this SDR's own UI"
        Me.ShowHideGUIButton.UseVisualStyleBackColor = True
        '
        'ReverseIQCheckBox
        '
        Me.ReverseIQCheckBox.AutoSize = True
        Me.ReverseIQCheckBox.Location = New System.Drawing.Point(15, 208)
        Me.ReverseIQCheckBox.Name = "ReverseIQCheckBox"
        Me.ReverseIQCheckBox.Size = New System.Drawing.Size(85, 17)
        Me.ReverseIQCheckBox.TabIndex = 22
        Me.ReverseIQCheckBox.Text = "Reverse I/Q"
        Me.ReverseIQCheckBox.UseVisualStyleBackColor = True
        '
        'SDRServerSectionLabel
        '
        Me.SDRServerSectionLabel.AutoSize = True
        Me.SDRServerSectionLabel.Location = New System.Drawing.Point(15, 373)
        Me.SDRServerSectionLabel.Name = "SDRServerSectionLabel"
        Me.SDRServerSectionLabel.Size = New System.Drawing.Size(95, 13)
        Me.SDRServerSectionLabel.TabIndex = 21
        Me.SDRServerSectionLabel.Text = "SDR Server Setup"
        '
        'SDRServerConnAddrLabel
        '
        Me.SDRServerConnAddrLabel.AutoSize = True
        Me.SDRServerConnAddrLabel.Location = New System.Drawing.Point(15, 130)
        Me.SDRServerConnAddrLabel.Name = "SDRServerConnAddrLabel"
        Me.SDRServerConnAddrLabel.Size = New System.Drawing.Size(162, 13)
        Me.SDRServerConnAddrLabel.TabIndex = 20
        Me.SDRServerConnAddrLabel.Text = "SDR Server Connection Address"
        '
        'SDRServerConnectionAddress
        '
        Me.SDRServerConnectionAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SDRServerConnectionAddress.Location = New System.Drawing.Point(21, 158)
        Me.SDRServerConnectionAddress.Name = "SDRServerConnectionAddress"
        Me.SDRServerConnectionAddress.Size = New System.Drawing.Size(368, 20)
        Me.SDRServerConnectionAddress.TabIndex = 19
        Me.SDRServerConnectionAddress.Text = "127.0.0.1"
        '
        'UseSDRServerCheckbox
        '
        Me.UseSDRServerCheckbox.AutoSize = True
        Me.UseSDRServerCheckbox.Location = New System.Drawing.Point(15, 396)
        Me.UseSDRServerCheckbox.Name = "UseSDRServerCheckbox"
        Me.UseSDRServerCheckbox.Size = New System.Drawing.Size(105, 17)
        Me.UseSDRServerCheckbox.TabIndex = 18
        Me.UseSDRServerCheckbox.Text = "Use SDR Server"
        Me.UseSDRServerCheckbox.UseVisualStyleBackColor = True
        '
        'IFFrequencyTextBox
        '
        Me.IFFrequencyTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IFFrequencyTextBox.Location = New System.Drawing.Point(15, 524)
        Me.IFFrequencyTextBox.Name = "IFFrequencyTextBox"
        Me.IFFrequencyTextBox.ShortcutsEnabled = False
        Me.IFFrequencyTextBox.Size = New System.Drawing.Size(184, 20)
        Me.IFFrequencyTextBox.TabIndex = 8
        Me.IFFrequencyTextBox.Text = "0"
        '
        'AirspyIFFreqLabel
        '
        Me.AirspyIFFreqLabel.AutoSize = True
        Me.AirspyIFFreqLabel.Location = New System.Drawing.Point(15, 503)
        Me.AirspyIFFreqLabel.Name = "AirspyIFFreqLabel"
        Me.AirspyIFFreqLabel.Size = New System.Drawing.Size(131, 13)
        Me.AirspyIFFreqLabel.TabIndex = 7
        Me.AirspyIFFreqLabel.Text = "Airspy IF Freq in kHz (or 0)"
        '
        'AirspySourceLabel
        '
        Me.AirspySourceLabel.AutoSize = True
        Me.AirspySourceLabel.Location = New System.Drawing.Point(15, 461)
        Me.AirspySourceLabel.Name = "AirspySourceLabel"
        Me.AirspySourceLabel.Size = New System.Drawing.Size(151, 13)
        Me.AirspySourceLabel.TabIndex = 6
        Me.AirspySourceLabel.Text = "Airspy spectum source (ip:port)"
        '
        'AirspyConnectionAddress
        '
        Me.AirspyConnectionAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AirspyConnectionAddress.Location = New System.Drawing.Point(15, 480)
        Me.AirspyConnectionAddress.Name = "AirspyConnectionAddress"
        Me.AirspyConnectionAddress.Size = New System.Drawing.Size(368, 20)
        Me.AirspyConnectionAddress.TabIndex = 5
        Me.AirspyConnectionAddress.Text = "127.0.0.1:5555"
        '
        'GroupBoxEx2
        '
        Me.GroupBoxEx2.Controls.Add(Me.Label5)
        Me.GroupBoxEx2.Controls.Add(Me.RedMarkersToShow)
        Me.GroupBoxEx2.Controls.Add(Me.Label8)
        Me.GroupBoxEx2.Controls.Add(Me.Label6)
        Me.GroupBoxEx2.Controls.Add(Me.SpotsYouCanHearCheckbox)
        Me.GroupBoxEx2.Controls.Add(Me.Label7)
        Me.GroupBoxEx2.Controls.Add(Me.SpotsToShow)
        Me.GroupBoxEx2.Controls.Add(Me.RadioGroupBox)
        Me.GroupBoxEx2.Controls.Add(Me.Label4)
        Me.GroupBoxEx2.Controls.Add(Me.DisplayBinsComboBox)
        Me.GroupBoxEx2.Controls.Add(Me.BarOrColumn)
        Me.GroupBoxEx2.Controls.Add(Me.OK_Button)
        Me.GroupBoxEx2.Controls.Add(Me.Cancel_Button)
        Me.GroupBoxEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxEx2.Location = New System.Drawing.Point(726, 38)
        Me.GroupBoxEx2.Name = "GroupBoxEx2"
        Me.GroupBoxEx2.Size = New System.Drawing.Size(474, 615)
        Me.GroupBoxEx2.TabIndex = 5
        Me.GroupBoxEx2.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 244)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(130, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Show Red Signal Markers"
        '
        'RedMarkersToShow
        '
        Me.RedMarkersToShow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RedMarkersToShow.FormattingEnabled = True
        Me.RedMarkersToShow.Items.AddRange(New Object() {"All", "Mults Only", "Mults+Unknown", "Mults+Qs+Unknown", "Only Unknown Signals"})
        Me.RedMarkersToShow.Location = New System.Drawing.Point(255, 240)
        Me.RedMarkersToShow.Name = "RedMarkersToShow"
        Me.RedMarkersToShow.Size = New System.Drawing.Size(214, 21)
        Me.RedMarkersToShow.TabIndex = 41
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 125)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(106, 13)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "Spectum Orientation:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 125)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 13)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "Spectum Orientation:"
        '
        'SpotsYouCanHearCheckbox
        '
        Me.SpotsYouCanHearCheckbox.AutoSize = True
        Me.SpotsYouCanHearCheckbox.Location = New System.Drawing.Point(12, 202)
        Me.SpotsYouCanHearCheckbox.Name = "SpotsYouCanHearCheckbox"
        Me.SpotsYouCanHearCheckbox.Size = New System.Drawing.Size(168, 17)
        Me.SpotsYouCanHearCheckbox.TabIndex = 39
        Me.SpotsYouCanHearCheckbox.Text = "Show only spots you can hear"
        Me.SpotsYouCanHearCheckbox.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 163)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 13)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "Show these spots:"
        '
        'SpotsToShow
        '
        Me.SpotsToShow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SpotsToShow.FormattingEnabled = True
        Me.SpotsToShow.Items.AddRange(New Object() {"All", "Mults", "Mults+Qs", "None"})
        Me.SpotsToShow.Location = New System.Drawing.Point(255, 159)
        Me.SpotsToShow.Name = "SpotsToShow"
        Me.SpotsToShow.Size = New System.Drawing.Size(214, 21)
        Me.SpotsToShow.TabIndex = 37
        '
        'RadioGroupBox
        '
        Me.RadioGroupBox.Controls.Add(Me.AssociatedRadioIs2)
        Me.RadioGroupBox.Controls.Add(Me.AssociatedRadioIs1)
        Me.RadioGroupBox.Location = New System.Drawing.Point(6, 44)
        Me.RadioGroupBox.Name = "RadioGroupBox"
        Me.RadioGroupBox.Size = New System.Drawing.Size(462, 71)
        Me.RadioGroupBox.TabIndex = 36
        Me.RadioGroupBox.TabStop = False
        Me.RadioGroupBox.Text = "Show frequencies based on:"
        '
        'AssociatedRadioIs2
        '
        Me.AssociatedRadioIs2.AutoSize = True
        Me.AssociatedRadioIs2.Location = New System.Drawing.Point(29, 46)
        Me.AssociatedRadioIs2.Name = "AssociatedRadioIs2"
        Me.AssociatedRadioIs2.Size = New System.Drawing.Size(62, 17)
        Me.AssociatedRadioIs2.TabIndex = 1
        Me.AssociatedRadioIs2.Text = "Radio 2"
        Me.AssociatedRadioIs2.UseVisualStyleBackColor = True
        '
        'AssociatedRadioIs1
        '
        Me.AssociatedRadioIs1.AutoSize = True
        Me.AssociatedRadioIs1.Checked = True
        Me.AssociatedRadioIs1.Location = New System.Drawing.Point(29, 23)
        Me.AssociatedRadioIs1.Name = "AssociatedRadioIs1"
        Me.AssociatedRadioIs1.Size = New System.Drawing.Size(62, 17)
        Me.AssociatedRadioIs1.TabIndex = 0
        Me.AssociatedRadioIs1.TabStop = True
        Me.AssociatedRadioIs1.Text = "Radio 1"
        Me.AssociatedRadioIs1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Display Bins"
        '
        'DisplayBinsComboBox
        '
        Me.DisplayBinsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DisplayBinsComboBox.FormattingEnabled = True
        Me.DisplayBinsComboBox.Items.AddRange(New Object() {"512", "1024", "2048", "4096"})
        Me.DisplayBinsComboBox.Location = New System.Drawing.Point(137, 7)
        Me.DisplayBinsComboBox.Name = "DisplayBinsComboBox"
        Me.DisplayBinsComboBox.Size = New System.Drawing.Size(101, 21)
        Me.DisplayBinsComboBox.TabIndex = 34
        '
        'BarOrColumn
        '
        Me.BarOrColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BarOrColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BarOrColumn.FormattingEnabled = True
        Me.BarOrColumn.Items.AddRange(New Object() {"Auto", "Bar", "Column"})
        Me.BarOrColumn.Location = New System.Drawing.Point(255, 122)
        Me.BarOrColumn.Name = "BarOrColumn"
        Me.BarOrColumn.Size = New System.Drawing.Size(92, 21)
        Me.BarOrColumn.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.BarOrColumn, "Determines the spectrum orientation.  Bar = Portrait, Column = Landscape. Auto sw" & _
        "itches based on window proportions.")
        '
        'OK_Button
        '
        Me.OK_Button.AutoSize = True
        Me.OK_Button.Location = New System.Drawing.Point(15, 313)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(103, 313)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Cancel"
        '
        'SpectrumDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(1204, 657)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpectrumDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dialog1"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SourceOptionsGroupBox.ResumeLayout(False)
        Me.SourceOptionsGroupBox.PerformLayout()
        Me.GroupBoxEx2.ResumeLayout(False)
        Me.GroupBoxEx2.PerformLayout()
        Me.RadioGroupBox.ResumeLayout(False)
        Me.RadioGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ExtIOButton As System.Windows.Forms.RadioButton
    Friend WithEvents Radio2Button As System.Windows.Forms.RadioButton
    Friend WithEvents Radio1Button As System.Windows.Forms.RadioButton
    Friend WithEvents IC7610Button As System.Windows.Forms.RadioButton
    Friend WithEvents AirspyButton As System.Windows.Forms.RadioButton
    Friend WithEvents WaterfallBandmapButton As System.Windows.Forms.RadioButton
    Friend WithEvents SDRServerButton As System.Windows.Forms.RadioButton
    Friend WithEvents SourceOptionsGroupBox As GroupBoxEx
    Friend WithEvents GroupBoxEx2 As GroupBoxEx
    Friend WithEvents AirspyIFFreqLabel As System.Windows.Forms.Label
    Friend WithEvents AirspySourceLabel As Label
    Friend WithEvents AirspyConnectionAddress As TextBox
    Friend WithEvents SDRServerSectionLabel As Label
    Friend WithEvents SDRServerConnAddrLabel As Label
    Friend WithEvents SDRServerConnectionAddress As TextBox
    Friend WithEvents UseSDRServerCheckbox As CheckBox
    Friend WithEvents StoppedLabel As Label
    Friend WithEvents SampleRateLabel As Label
    Friend WithEvents ShowHideGUIButton As Button
    Friend WithEvents ReverseIQCheckBox As CheckBox
    Friend WithEvents FreqBinsLabel As Label
    Friend WithEvents FrequencyBins As ComboBox
    Friend WithEvents ExtIODLLLabel As Label
    Friend WithEvents DLLComboBox As ComboBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents IFFrequencyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BarOrColumn As ComboBox
    Friend WithEvents ExternalSourceLabel As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents DisplayBinsComboBox As ComboBox
    Friend WithEvents RadioGroupBox As GroupBox
    Friend WithEvents AssociatedRadioIs2 As RadioButton
    Friend WithEvents AssociatedRadioIs1 As RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SpotsYouCanHearCheckbox As CheckBox
    Friend WithEvents SampleRate As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents RedMarkersToShow As ComboBox
    Friend WithEvents SpotsToShow As ComboBox
    Friend WithEvents InputSourceComboBox As ComboBox
    Friend WithEvents AppStyler As ApplicationStyles
End Class
End Namespace
