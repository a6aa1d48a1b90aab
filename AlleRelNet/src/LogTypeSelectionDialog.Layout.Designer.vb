Namespace AlleRel.Net
Partial Class LogTypeSelectionDialog
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogTypeSelectionDialog))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContestGrid = New System.Windows.Forms.DataGridView()
        Me.NewContest = New System.Windows.Forms.GroupBox()
        Me.LogTypeCombo = New System.Windows.Forms.ComboBox()
        Me.StartDateText = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MissingUDC = New System.Windows.Forms.Label()
        Me.CanceledButton = New System.Windows.Forms.Button()
        Me.HelpBtn = New System.Windows.Forms.Button()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.PopulateContestDialog = New System.Windows.Forms.Button()
        Me.LostQSOsCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.ShowSetup = New System.Windows.Forms.Button()
        Me.EditOffTimesButton = New System.Windows.Forms.Button()
        Me.TransmitterCategory = New System.Windows.Forms.ComboBox()
        Me.TimeCategory = New System.Windows.Forms.ComboBox()
        Me.AssistedCategory = New System.Windows.Forms.ComboBox()
        Me.StationCategory = New System.Windows.Forms.ComboBox()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.SectionCombo = New System.Windows.Forms.ComboBox()
        Me.Soapbox = New System.Windows.Forms.TextBox()
        Me.BandCategory = New System.Windows.Forms.ComboBox()
        Me.PowerCategory = New System.Windows.Forms.ComboBox()
        Me.Operators = New System.Windows.Forms.TextBox()
        Me.OperatorCategory = New System.Windows.Forms.ComboBox()
        Me.ModeCategory = New System.Windows.Forms.ComboBox()
        Me.EditSectionList = New System.Windows.Forms.Button()
        Me.ImportSectionList = New System.Windows.Forms.Button()
        Me.OverlayCategory = New System.Windows.Forms.ComboBox()
        Me.ShowRules = New System.Windows.Forms.Button()
        Me.SentExchange = New System.Windows.Forms.TextBox()
        Me.FindOperators = New System.Windows.Forms.Button()
        Me.TransmitterLabel = New System.Windows.Forms.Label()
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.AssistedLabel = New System.Windows.Forms.Label()
        Me.StationLabel = New System.Windows.Forms.Label()
        Me.lblContacts = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ClaimedScore = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.MasterDefault = New System.Windows.Forms.Button()
        Me.GoalsClear = New System.Windows.Forms.Button()
        Me.ChangeGoalFile = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GoalFile = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Cancel_Assoc = New System.Windows.Forms.Button()
        Me.Help_Assoc = New System.Windows.Forms.Button()
        Me.OK_Assoc = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.CWFile = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.SSBFile = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.DigiFile = New System.Windows.Forms.Label()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.CallHistFile = New System.Windows.Forms.Label()
        Me.CWBtn = New System.Windows.Forms.Button()
        Me.SSBBtn = New System.Windows.Forms.Button()
        Me.DigiBtn = New System.Windows.Forms.Button()
        Me.ChangeCallHist = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.MasterFileName = New System.Windows.Forms.Label()
        Me.ChangeMaster = New System.Windows.Forms.Button()
        Me.CallHistClear = New System.Windows.Forms.Button()
        Me._ClearFile_0 = New System.Windows.Forms.Button()
        Me._ClearFile_1 = New System.Windows.Forms.Button()
        Me._ClearFile_2 = New System.Windows.Forms.Button()
        Me.DownloadSamples = New System.Windows.Forms.Button()
        Me.LogCommonDialogOpen = New System.Windows.Forms.OpenFileDialog()
        Me.LogCommonDialogSave = New System.Windows.Forms.SaveFileDialog()
        Me.LogCommonDialogFont = New System.Windows.Forms.FontDialog()
        Me.LogCommonDialogColor = New System.Windows.Forms.ColorDialog()
        Me.LogCommonDialogPrint = New System.Windows.Forms.PrintDialog()
        Me.PreviousContest = New System.Windows.Forms.GroupBox()
        Me.ClearFile = New System.Windows.Forms.Button()
        Me.Option1 = New System.Windows.Forms.Button()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TotContacts = New System.Windows.Forms.Label()
        CType(Me.ContestGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NewContest.SuspendLayout()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.PreviousContest.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContestGrid
        '
        Me.ContestGrid.AllowUserToAddRows = False
        Me.ContestGrid.AllowUserToDeleteRows = False
        Me.ContestGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ContestGrid.Location = New System.Drawing.Point(8, 16)
        Me.ContestGrid.MultiSelect = False
        Me.ContestGrid.Name = "ContestGrid"
        Me.ContestGrid.ReadOnly = True
        Me.ContestGrid.ShowCellToolTips = False
        Me.ContestGrid.Size = New System.Drawing.Size(565, 115)
        Me.ContestGrid.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ContestGrid, "Press the delete key to PERMANENTLY delete a contest and its QSOs.")
        '
        'NewContest
        '
        Me.NewContest.BackColor = System.Drawing.SystemColors.Control
        Me.NewContest.Controls.Add(Me.LogTypeCombo)
        Me.NewContest.Controls.Add(Me.StartDateText)
        Me.NewContest.Controls.Add(Me.Label1)
        Me.NewContest.Controls.Add(Me.Label2)
        Me.NewContest.Controls.Add(Me.MissingUDC)
        Me.NewContest.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NewContest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NewContest.Location = New System.Drawing.Point(16, 8)
        Me.NewContest.Name = "NewContest"
        Me.NewContest.Padding = New System.Windows.Forms.Padding(0)
        Me.NewContest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NewContest.Size = New System.Drawing.Size(573, 114)
        Me.NewContest.TabIndex = 0
        Me.NewContest.TabStop = False
        Me.NewContest.Text = "Select Contest Type for New Log"
        Me.NewContest.Visible = False
        '
        'LogTypeCombo
        '
        Me.LogTypeCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LogTypeCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LogTypeCombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.LogTypeCombo.DropDownHeight = 500
        Me.LogTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LogTypeCombo.DropDownWidth = 80
        Me.LogTypeCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogTypeCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LogTypeCombo.IntegralHeight = False
        Me.LogTypeCombo.ItemHeight = 14
        Me.LogTypeCombo.Location = New System.Drawing.Point(63, 24)
        Me.LogTypeCombo.Name = "LogTypeCombo"
        Me.LogTypeCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LogTypeCombo.Size = New System.Drawing.Size(507, 20)
        Me.LogTypeCombo.TabIndex = 1
        '
        'StartDateText
        '
        Me.StartDateText.AcceptsReturn = True
        Me.StartDateText.AccessibleName = "Start Date"
        Me.StartDateText.BackColor = System.Drawing.SystemColors.Window
        Me.StartDateText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StartDateText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartDateText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StartDateText.Location = New System.Drawing.Point(63, 55)
        Me.StartDateText.MaxLength = 0
        Me.StartDateText.Name = "StartDateText"
        Me.StartDateText.ReadOnly = True
        Me.StartDateText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartDateText.Size = New System.Drawing.Size(229, 20)
        Me.StartDateText.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Log Type"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Start Date"
        '
        'MissingUDC
        '
        Me.MissingUDC.BackColor = System.Drawing.SystemColors.Control
        Me.MissingUDC.Cursor = System.Windows.Forms.Cursors.Default
        Me.MissingUDC.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MissingUDC.ForeColor = System.Drawing.Color.Red
        Me.MissingUDC.Location = New System.Drawing.Point(298, 55)
        Me.MissingUDC.Name = "MissingUDC"
        Me.MissingUDC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MissingUDC.Size = New System.Drawing.Size(275, 56)
        Me.MissingUDC.TabIndex = 26
        Me.MissingUDC.Text = "Missing UDC"
        Me.MissingUDC.Visible = False
        '
        'CanceledButton
        '
        Me.CanceledButton.BackColor = System.Drawing.SystemColors.Control
        Me.CanceledButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CanceledButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CanceledButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CanceledButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CanceledButton.Location = New System.Drawing.Point(505, 358)
        Me.CanceledButton.Name = "CanceledButton"
        Me.CanceledButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CanceledButton.Size = New System.Drawing.Size(50, 25)
        Me.CanceledButton.TabIndex = 40
        Me.CanceledButton.Text = "Cancel"
        Me.CanceledButton.UseVisualStyleBackColor = False
        '
        'HelpBtn
        '
        Me.HelpBtn.BackColor = System.Drawing.SystemColors.Control
        Me.HelpBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.HelpBtn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpBtn.Location = New System.Drawing.Point(462, 358)
        Me.HelpBtn.Name = "HelpBtn"
        Me.HelpBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpBtn.Size = New System.Drawing.Size(37, 25)
        Me.HelpBtn.TabIndex = 39
        Me.HelpBtn.Text = "Help"
        Me.HelpBtn.UseVisualStyleBackColor = False
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(4, 170)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 1
        Me.SSTab1.Size = New System.Drawing.Size(585, 433)
        Me.SSTab1.TabIndex = 0
        Me.SSTab1.Visible = False
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.PopulateContestDialog)
        Me._SSTab1_TabPage0.Controls.Add(Me.LostQSOsCheckBox)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label20)
        Me._SSTab1_TabPage0.Controls.Add(Me.OKButton)
        Me._SSTab1_TabPage0.Controls.Add(Me.ShowSetup)
        Me._SSTab1_TabPage0.Controls.Add(Me.EditOffTimesButton)
        Me._SSTab1_TabPage0.Controls.Add(Me.TransmitterCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.HelpBtn)
        Me._SSTab1_TabPage0.Controls.Add(Me.CanceledButton)
        Me._SSTab1_TabPage0.Controls.Add(Me.TimeCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.AssistedCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.StationCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.Frame6)
        Me._SSTab1_TabPage0.Controls.Add(Me.Soapbox)
        Me._SSTab1_TabPage0.Controls.Add(Me.BandCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.PowerCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.Operators)
        Me._SSTab1_TabPage0.Controls.Add(Me.OperatorCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.ModeCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.EditSectionList)
        Me._SSTab1_TabPage0.Controls.Add(Me.ImportSectionList)
        Me._SSTab1_TabPage0.Controls.Add(Me.OverlayCategory)
        Me._SSTab1_TabPage0.Controls.Add(Me.ShowRules)
        Me._SSTab1_TabPage0.Controls.Add(Me.SentExchange)
        Me._SSTab1_TabPage0.Controls.Add(Me.FindOperators)
        Me._SSTab1_TabPage0.Controls.Add(Me.TransmitterLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.TimeLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.AssistedLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.StationLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblContacts)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label12)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label5)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label6)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label11)
        Me._SSTab1_TabPage0.Controls.Add(Me.ClaimedScore)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label4)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label7)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label3)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label10)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label14)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label8)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(577, 407)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Contest"
        '
        'PopulateContestDialog
        '
        Me.PopulateContestDialog.BackColor = System.Drawing.SystemColors.Control
        Me.PopulateContestDialog.Cursor = System.Windows.Forms.Cursors.Default
        Me.PopulateContestDialog.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PopulateContestDialog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PopulateContestDialog.Location = New System.Drawing.Point(48, 9)
        Me.PopulateContestDialog.Name = "PopulateContestDialog"
        Me.PopulateContestDialog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PopulateContestDialog.Size = New System.Drawing.Size(151, 24)
        Me.PopulateContestDialog.TabIndex = 41
        Me.PopulateContestDialog.Text = "Populate All From Last Log"
        Me.PopulateContestDialog.UseVisualStyleBackColor = False
        '
        'LostQSOsCheckBox
        '
        Me.LostQSOsCheckBox.AutoSize = True
        Me.LostQSOsCheckBox.Location = New System.Drawing.Point(101, 363)
        Me.LostQSOsCheckBox.Name = "LostQSOsCheckBox"
        Me.LostQSOsCheckBox.Size = New System.Drawing.Size(184, 18)
        Me.LostQSOsCheckBox.TabIndex = 37
        Me.LostQSOsCheckBox.Text = "Recover Lost QSOs into this Log"
        Me.LostQSOsCheckBox.UseVisualStyleBackColor = True
        Me.LostQSOsCheckBox.Visible = False
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(6, 42)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(89, 17)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = " Category"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(402, 360)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(54, 23)
        Me.OKButton.TabIndex = 38
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        Me.OKButton.Visible = False
        '
        'ShowSetup
        '
        Me.ShowSetup.BackColor = System.Drawing.SystemColors.Control
        Me.ShowSetup.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShowSetup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowSetup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShowSetup.Location = New System.Drawing.Point(222, 9)
        Me.ShowSetup.Name = "ShowSetup"
        Me.ShowSetup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowSetup.Size = New System.Drawing.Size(81, 24)
        Me.ShowSetup.TabIndex = 17
        Me.ShowSetup.Text = "Show Setup"
        Me.ShowSetup.UseVisualStyleBackColor = False
        '
        'EditOffTimesButton
        '
        Me.EditOffTimesButton.BackColor = System.Drawing.SystemColors.Control
        Me.EditOffTimesButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditOffTimesButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditOffTimesButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditOffTimesButton.Location = New System.Drawing.Point(294, 230)
        Me.EditOffTimesButton.Name = "EditOffTimesButton"
        Me.EditOffTimesButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditOffTimesButton.Size = New System.Drawing.Size(89, 22)
        Me.EditOffTimesButton.TabIndex = 26
        Me.EditOffTimesButton.Text = "Edit Off Times"
        Me.EditOffTimesButton.UseVisualStyleBackColor = False
        Me.EditOffTimesButton.Visible = False
        '
        'TransmitterCategory
        '
        Me.TransmitterCategory.BackColor = System.Drawing.SystemColors.Window
        Me.TransmitterCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.TransmitterCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TransmitterCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransmitterCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TransmitterCategory.Items.AddRange(New Object() {"ONE", "TWO", "LIMITED", "UNLIMITED", "SWL"})
        Me.TransmitterCategory.Location = New System.Drawing.Point(101, 230)
        Me.TransmitterCategory.Name = "TransmitterCategory"
        Me.TransmitterCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TransmitterCategory.Size = New System.Drawing.Size(113, 22)
        Me.TransmitterCategory.TabIndex = 25
        '
        'TimeCategory
        '
        Me.TimeCategory.AccessibleName = "Time Category"
        Me.TimeCategory.BackColor = System.Drawing.SystemColors.Window
        Me.TimeCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.TimeCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TimeCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TimeCategory.Items.AddRange(New Object() {"N/A", "6-HOURS", "8-HOURS", "12-HOURS", "24-HOURS"})
        Me.TimeCategory.Location = New System.Drawing.Point(294, 205)
        Me.TimeCategory.Name = "TimeCategory"
        Me.TimeCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TimeCategory.Size = New System.Drawing.Size(89, 22)
        Me.TimeCategory.TabIndex = 23
        '
        'AssistedCategory
        '
        Me.AssistedCategory.AccessibleName = "Assisted Category"
        Me.AssistedCategory.BackColor = System.Drawing.SystemColors.Window
        Me.AssistedCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.AssistedCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AssistedCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AssistedCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AssistedCategory.Items.AddRange(New Object() {"ASSISTED", "NON-ASSISTED"})
        Me.AssistedCategory.Location = New System.Drawing.Point(101, 206)
        Me.AssistedCategory.Name = "AssistedCategory"
        Me.AssistedCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AssistedCategory.Size = New System.Drawing.Size(113, 22)
        Me.AssistedCategory.TabIndex = 21
        '
        'StationCategory
        '
        Me.StationCategory.AccessibleName = "Station Category"
        Me.StationCategory.BackColor = System.Drawing.SystemColors.Window
        Me.StationCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.StationCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StationCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StationCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StationCategory.Items.AddRange(New Object() {"DISTRIBUTED", "EXPEDITION", "EXPLORER", "FIXED", "HQ", "MOBILE", "PORTABLE", "ROVER", "ROVER-LIMITED", "ROVER-UNLIMITED", "SCHOOL"})
        Me.StationCategory.Location = New System.Drawing.Point(101, 182)
        Me.StationCategory.Name = "StationCategory"
        Me.StationCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StationCategory.Size = New System.Drawing.Size(114, 22)
        Me.StationCategory.TabIndex = 19
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me.SectionCombo)
        Me.Frame6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(381, 62)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(174, 41)
        Me.Frame6.TabIndex = 7
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "State for Log Type QSOPARTY"
        '
        'SectionCombo
        '
        Me.SectionCombo.AccessibleName = "QSO Party State"
        Me.SectionCombo.BackColor = System.Drawing.SystemColors.Window
        Me.SectionCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.SectionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SectionCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SectionCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SectionCombo.Location = New System.Drawing.Point(4, 14)
        Me.SectionCombo.Name = "SectionCombo"
        Me.SectionCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SectionCombo.Size = New System.Drawing.Size(153, 22)
        Me.SectionCombo.TabIndex = 0
        '
        'Soapbox
        '
        Me.Soapbox.AcceptsReturn = True
        Me.Soapbox.AccessibleName = "Soapbox"
        Me.Soapbox.BackColor = System.Drawing.SystemColors.Window
        Me.Soapbox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Soapbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Soapbox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Soapbox.Location = New System.Drawing.Point(101, 302)
        Me.Soapbox.MaxLength = 0
        Me.Soapbox.Multiline = True
        Me.Soapbox.Name = "Soapbox"
        Me.Soapbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Soapbox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Soapbox.Size = New System.Drawing.Size(454, 49)
        Me.Soapbox.TabIndex = 36
        '
        'BandCategory
        '
        Me.BandCategory.AccessibleName = "Band Category"
        Me.BandCategory.BackColor = System.Drawing.SystemColors.Window
        Me.BandCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.BandCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BandCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BandCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BandCategory.Items.AddRange(New Object() {"ALL", "160M", "80M", "40M", "20M", "15M", "10M", "LIMITED", "CHECKLOG"})
        Me.BandCategory.Location = New System.Drawing.Point(101, 86)
        Me.BandCategory.Name = "BandCategory"
        Me.BandCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BandCategory.Size = New System.Drawing.Size(89, 22)
        Me.BandCategory.TabIndex = 5
        '
        'PowerCategory
        '
        Me.PowerCategory.AccessibleName = "Power Category"
        Me.PowerCategory.BackColor = System.Drawing.SystemColors.Window
        Me.PowerCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.PowerCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PowerCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PowerCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PowerCategory.Items.AddRange(New Object() {"HIGH", "LOW", "QRP"})
        Me.PowerCategory.Location = New System.Drawing.Point(101, 110)
        Me.PowerCategory.Name = "PowerCategory"
        Me.PowerCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PowerCategory.Size = New System.Drawing.Size(89, 22)
        Me.PowerCategory.TabIndex = 9
        '
        'Operators
        '
        Me.Operators.AcceptsReturn = True
        Me.Operators.AccessibleName = "Operators"
        Me.Operators.BackColor = System.Drawing.SystemColors.Window
        Me.Operators.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Operators.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Operators.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Operators.Location = New System.Drawing.Point(101, 280)
        Me.Operators.MaxLength = 0
        Me.Operators.Name = "Operators"
        Me.Operators.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Operators.Size = New System.Drawing.Size(297, 20)
        Me.Operators.TabIndex = 34
        '
        'OperatorCategory
        '
        Me.OperatorCategory.AccessibleName = "Operator Category"
        Me.OperatorCategory.BackColor = System.Drawing.SystemColors.Window
        Me.OperatorCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.OperatorCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OperatorCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OperatorCategory.Items.AddRange(New Object() {"SINGLE-OP", "SINGLE-OP-ASSISTED", "MULTI-ONE", "MULTI-TWO", "MULTI-MULTI", "SCHOOL-CLUB", "CHECKLOG", "SINGLE-OP-PORTABLE", "ROVER", "MULTI-UNLIMITED", "MULTI-LIMITED"})
        Me.OperatorCategory.Location = New System.Drawing.Point(101, 62)
        Me.OperatorCategory.Name = "OperatorCategory"
        Me.OperatorCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OperatorCategory.Size = New System.Drawing.Size(169, 22)
        Me.OperatorCategory.TabIndex = 2
        '
        'ModeCategory
        '
        Me.ModeCategory.AccessibleName = "Mode Category"
        Me.ModeCategory.BackColor = System.Drawing.SystemColors.Window
        Me.ModeCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.ModeCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ModeCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModeCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ModeCategory.Items.AddRange(New Object() {"CW", "SSB", "RTTY", "PSK", "SSB+CW", "DIGITAL", "SSB+CW+DIGITAL", "FM"})
        Me.ModeCategory.Location = New System.Drawing.Point(101, 134)
        Me.ModeCategory.Name = "ModeCategory"
        Me.ModeCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ModeCategory.Size = New System.Drawing.Size(113, 22)
        Me.ModeCategory.TabIndex = 12
        '
        'EditSectionList
        '
        Me.EditSectionList.BackColor = System.Drawing.SystemColors.Control
        Me.EditSectionList.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditSectionList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditSectionList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditSectionList.Location = New System.Drawing.Point(449, 230)
        Me.EditSectionList.Name = "EditSectionList"
        Me.EditSectionList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditSectionList.Size = New System.Drawing.Size(105, 24)
        Me.EditSectionList.TabIndex = 10
        Me.EditSectionList.Text = "Edit Section List"
        Me.EditSectionList.UseVisualStyleBackColor = False
        '
        'ImportSectionList
        '
        Me.ImportSectionList.BackColor = System.Drawing.SystemColors.Control
        Me.ImportSectionList.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImportSectionList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportSectionList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ImportSectionList.Location = New System.Drawing.Point(449, 203)
        Me.ImportSectionList.Name = "ImportSectionList"
        Me.ImportSectionList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportSectionList.Size = New System.Drawing.Size(105, 24)
        Me.ImportSectionList.TabIndex = 13
        Me.ImportSectionList.Text = "Import Section List"
        Me.ImportSectionList.UseVisualStyleBackColor = False
        '
        'OverlayCategory
        '
        Me.OverlayCategory.AccessibleName = "Overlay Category"
        Me.OverlayCategory.BackColor = System.Drawing.SystemColors.Window
        Me.OverlayCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.OverlayCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OverlayCategory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OverlayCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OverlayCategory.Items.AddRange(New Object() {"N/A", "ROOKIE", "BAND-LIMITED", "TB-WIRES", "OVER-50", "HQ", "NOVICE-TECH", "EXPERT", "YL", "YOUTH"})
        Me.OverlayCategory.Location = New System.Drawing.Point(101, 158)
        Me.OverlayCategory.Name = "OverlayCategory"
        Me.OverlayCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OverlayCategory.Size = New System.Drawing.Size(169, 22)
        Me.OverlayCategory.TabIndex = 15
        '
        'ShowRules
        '
        Me.ShowRules.BackColor = System.Drawing.SystemColors.Control
        Me.ShowRules.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShowRules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowRules.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShowRules.Location = New System.Drawing.Point(316, 9)
        Me.ShowRules.Name = "ShowRules"
        Me.ShowRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowRules.Size = New System.Drawing.Size(81, 24)
        Me.ShowRules.TabIndex = 16
        Me.ShowRules.Text = "Show Rules"
        Me.ShowRules.UseVisualStyleBackColor = False
        '
        'SentExchange
        '
        Me.SentExchange.AcceptsReturn = True
        Me.SentExchange.AccessibleName = "Sent Exchange"
        Me.SentExchange.BackColor = System.Drawing.SystemColors.Window
        Me.SentExchange.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SentExchange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SentExchange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SentExchange.Location = New System.Drawing.Point(101, 257)
        Me.SentExchange.MaxLength = 50
        Me.SentExchange.Name = "SentExchange"
        Me.SentExchange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SentExchange.Size = New System.Drawing.Size(127, 20)
        Me.SentExchange.TabIndex = 30
        '
        'FindOperators
        '
        Me.FindOperators.BackColor = System.Drawing.SystemColors.Control
        Me.FindOperators.Cursor = System.Windows.Forms.Cursors.Default
        Me.FindOperators.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FindOperators.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FindOperators.Location = New System.Drawing.Point(419, 280)
        Me.FindOperators.Name = "FindOperators"
        Me.FindOperators.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FindOperators.Size = New System.Drawing.Size(136, 23)
        Me.FindOperators.TabIndex = 32
        Me.FindOperators.Tag = "Click to update with the calls of all operators entered for this contest. "
        Me.FindOperators.Text = "Update Ops from Log"
        Me.FindOperators.UseVisualStyleBackColor = False
        '
        'TransmitterLabel
        '
        Me.TransmitterLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TransmitterLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TransmitterLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransmitterLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TransmitterLabel.Location = New System.Drawing.Point(5, 233)
        Me.TransmitterLabel.Name = "TransmitterLabel"
        Me.TransmitterLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TransmitterLabel.Size = New System.Drawing.Size(89, 17)
        Me.TransmitterLabel.TabIndex = 24
        Me.TransmitterLabel.Text = "Transmitter"
        Me.TransmitterLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TimeLabel
        '
        Me.TimeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TimeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TimeLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TimeLabel.Location = New System.Drawing.Point(204, 206)
        Me.TimeLabel.Name = "TimeLabel"
        Me.TimeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TimeLabel.Size = New System.Drawing.Size(89, 17)
        Me.TimeLabel.TabIndex = 22
        Me.TimeLabel.Text = "Time Category"
        Me.TimeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'AssistedLabel
        '
        Me.AssistedLabel.BackColor = System.Drawing.SystemColors.Control
        Me.AssistedLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AssistedLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AssistedLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AssistedLabel.Location = New System.Drawing.Point(5, 209)
        Me.AssistedLabel.Name = "AssistedLabel"
        Me.AssistedLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AssistedLabel.Size = New System.Drawing.Size(89, 17)
        Me.AssistedLabel.TabIndex = 20
        Me.AssistedLabel.Text = "Assisted Category"
        Me.AssistedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'StationLabel
        '
        Me.StationLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StationLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StationLabel.Location = New System.Drawing.Point(5, 185)
        Me.StationLabel.Name = "StationLabel"
        Me.StationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StationLabel.Size = New System.Drawing.Size(89, 17)
        Me.StationLabel.TabIndex = 18
        Me.StationLabel.Text = "Station"
        Me.StationLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblContacts
        '
        Me.lblContacts.BackColor = System.Drawing.SystemColors.Control
        Me.lblContacts.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContacts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContacts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContacts.Location = New System.Drawing.Point(430, 14)
        Me.lblContacts.Name = "lblContacts"
        Me.lblContacts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContacts.Size = New System.Drawing.Size(97, 20)
        Me.lblContacts.TabIndex = 3
        Me.lblContacts.Text = "Num Contacts Text"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(5, 314)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(89, 25)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "Soapbox Comments"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(5, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(89, 17)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Band"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(5, 113)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(89, 17)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Power"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(5, 282)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(89, 17)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "Operators"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ClaimedScore
        '
        Me.ClaimedScore.BackColor = System.Drawing.SystemColors.Control
        Me.ClaimedScore.Cursor = System.Windows.Forms.Cursors.Default
        Me.ClaimedScore.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClaimedScore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ClaimedScore.Location = New System.Drawing.Point(429, 222)
        Me.ClaimedScore.Name = "ClaimedScore"
        Me.ClaimedScore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ClaimedScore.Size = New System.Drawing.Size(81, 17)
        Me.ClaimedScore.TabIndex = 28
        Me.ClaimedScore.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ClaimedScore.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(5, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(89, 17)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Operator Category"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(5, 137)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(89, 17)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Mode"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(5, 259)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Sent Exchange"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(240, 257)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(189, 17)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "Omit RST:  CQWW: 05  SS: A 56 EMA"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(219, 86)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(128, 70)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "Note -  the program does not validate categories. Check the contest rules for val" &
    "id categories."
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(5, 161)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(89, 17)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Overlay Category"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.MasterDefault)
        Me._SSTab1_TabPage1.Controls.Add(Me.GoalsClear)
        Me._SSTab1_TabPage1.Controls.Add(Me.ChangeGoalFile)
        Me._SSTab1_TabPage1.Controls.Add(Me.GroupBox1)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label15)
        Me._SSTab1_TabPage1.Controls.Add(Me.Cancel_Assoc)
        Me._SSTab1_TabPage1.Controls.Add(Me.Help_Assoc)
        Me._SSTab1_TabPage1.Controls.Add(Me.OK_Assoc)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label13)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label17)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label18)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label19)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label16)
        Me._SSTab1_TabPage1.Controls.Add(Me.Frame1)
        Me._SSTab1_TabPage1.Controls.Add(Me.Frame3)
        Me._SSTab1_TabPage1.Controls.Add(Me.Frame4)
        Me._SSTab1_TabPage1.Controls.Add(Me.Frame5)
        Me._SSTab1_TabPage1.Controls.Add(Me.CWBtn)
        Me._SSTab1_TabPage1.Controls.Add(Me.SSBBtn)
        Me._SSTab1_TabPage1.Controls.Add(Me.DigiBtn)
        Me._SSTab1_TabPage1.Controls.Add(Me.ChangeCallHist)
        Me._SSTab1_TabPage1.Controls.Add(Me.Frame2)
        Me._SSTab1_TabPage1.Controls.Add(Me.ChangeMaster)
        Me._SSTab1_TabPage1.Controls.Add(Me.CallHistClear)
        Me._SSTab1_TabPage1.Controls.Add(Me._ClearFile_0)
        Me._SSTab1_TabPage1.Controls.Add(Me._ClearFile_1)
        Me._SSTab1_TabPage1.Controls.Add(Me._ClearFile_2)
        Me._SSTab1_TabPage1.Controls.Add(Me.DownloadSamples)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(577, 364)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Associated Files"
        '
        'MasterDefault
        '
        Me.MasterDefault.AccessibleName = "Set Master.scp file to default"
        Me.MasterDefault.BackColor = System.Drawing.SystemColors.Control
        Me.MasterDefault.Cursor = System.Windows.Forms.Cursors.Default
        Me.MasterDefault.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MasterDefault.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MasterDefault.Location = New System.Drawing.Point(442, 200)
        Me.MasterDefault.Name = "MasterDefault"
        Me.MasterDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MasterDefault.Size = New System.Drawing.Size(49, 24)
        Me.MasterDefault.TabIndex = 16
        Me.MasterDefault.Text = "Default"
        Me.MasterDefault.UseVisualStyleBackColor = False
        '
        'GoalsClear
        '
        Me.GoalsClear.AccessibleName = "Clear Goal File Name"
        Me.GoalsClear.BackColor = System.Drawing.SystemColors.Control
        Me.GoalsClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.GoalsClear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GoalsClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GoalsClear.Location = New System.Drawing.Point(442, 301)
        Me.GoalsClear.Name = "GoalsClear"
        Me.GoalsClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GoalsClear.Size = New System.Drawing.Size(49, 24)
        Me.GoalsClear.TabIndex = 24
        Me.GoalsClear.Text = "Clear"
        Me.GoalsClear.UseVisualStyleBackColor = False
        '
        'ChangeGoalFile
        '
        Me.ChangeGoalFile.AccessibleName = "Change Goal File Name"
        Me.ChangeGoalFile.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeGoalFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeGoalFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChangeGoalFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeGoalFile.Location = New System.Drawing.Point(368, 301)
        Me.ChangeGoalFile.Name = "ChangeGoalFile"
        Me.ChangeGoalFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeGoalFile.Size = New System.Drawing.Size(61, 24)
        Me.ChangeGoalFile.TabIndex = 23
        Me.ChangeGoalFile.Text = "Change"
        Me.ChangeGoalFile.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.GoalFile)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(128, 287)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(234, 49)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        '
        'GoalFile
        '
        Me.GoalFile.AccessibleName = "Goal File Name"
        Me.GoalFile.BackColor = System.Drawing.SystemColors.Control
        Me.GoalFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.GoalFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GoalFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GoalFile.Location = New System.Drawing.Point(8, 12)
        Me.GoalFile.Name = "GoalFile"
        Me.GoalFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GoalFile.Size = New System.Drawing.Size(217, 28)
        Me.GoalFile.TabIndex = 0
        Me.GoalFile.Text = "GoalFile"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(16, 297)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(105, 29)
        Me.Label15.TabIndex = 21
        Me.Label15.Text = "Goal Filename"
        '
        'Cancel_Assoc
        '
        Me.Cancel_Assoc.Location = New System.Drawing.Point(507, 337)
        Me.Cancel_Assoc.Name = "Cancel_Assoc"
        Me.Cancel_Assoc.Size = New System.Drawing.Size(54, 24)
        Me.Cancel_Assoc.TabIndex = 80
        Me.Cancel_Assoc.Text = "Cancel"
        Me.Cancel_Assoc.UseVisualStyleBackColor = True
        '
        'Help_Assoc
        '
        Me.Help_Assoc.Location = New System.Drawing.Point(437, 337)
        Me.Help_Assoc.Name = "Help_Assoc"
        Me.Help_Assoc.Size = New System.Drawing.Size(54, 24)
        Me.Help_Assoc.TabIndex = 79
        Me.Help_Assoc.Text = "Help"
        Me.Help_Assoc.UseVisualStyleBackColor = True
        '
        'OK_Assoc
        '
        Me.OK_Assoc.Location = New System.Drawing.Point(368, 337)
        Me.OK_Assoc.Name = "OK_Assoc"
        Me.OK_Assoc.Size = New System.Drawing.Size(54, 24)
        Me.OK_Assoc.TabIndex = 78
        Me.OK_Assoc.Text = "OK"
        Me.OK_Assoc.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(16, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(105, 29)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "CW Function Key Filename"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(17, 91)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(97, 29)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "SSB Function Key Filename"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(17, 139)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(89, 29)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "Digital Function Key Filename"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(16, 243)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(105, 29)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Call History Filename"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(17, 194)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(104, 29)
        Me.Label16.TabIndex = 13
        Me.Label16.Text = "Master.scp Filename"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.CWFile)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(128, 31)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(234, 49)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        '
        'CWFile
        '
        Me.CWFile.AccessibleName = "CW Function Key File name"
        Me.CWFile.BackColor = System.Drawing.SystemColors.Control
        Me.CWFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.CWFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CWFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CWFile.Location = New System.Drawing.Point(8, 12)
        Me.CWFile.Name = "CWFile"
        Me.CWFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CWFile.Size = New System.Drawing.Size(217, 28)
        Me.CWFile.TabIndex = 0
        Me.CWFile.Text = "CWFile"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.SSBFile)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(129, 81)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(234, 49)
        Me.Frame3.TabIndex = 6
        Me.Frame3.TabStop = False
        '
        'SSBFile
        '
        Me.SSBFile.AccessibleName = "SSB Function Key File name"
        Me.SSBFile.BackColor = System.Drawing.SystemColors.Control
        Me.SSBFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.SSBFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSBFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SSBFile.Location = New System.Drawing.Point(8, 12)
        Me.SSBFile.Name = "SSBFile"
        Me.SSBFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SSBFile.Size = New System.Drawing.Size(217, 28)
        Me.SSBFile.TabIndex = 0
        Me.SSBFile.Text = "SSBFile"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.DigiFile)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(129, 129)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(234, 49)
        Me.Frame4.TabIndex = 10
        Me.Frame4.TabStop = False
        '
        'DigiFile
        '
        Me.DigiFile.AccessibleName = "Digi Function Key File name"
        Me.DigiFile.BackColor = System.Drawing.SystemColors.Control
        Me.DigiFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.DigiFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DigiFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DigiFile.Location = New System.Drawing.Point(8, 12)
        Me.DigiFile.Name = "DigiFile"
        Me.DigiFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DigiFile.Size = New System.Drawing.Size(217, 28)
        Me.DigiFile.TabIndex = 0
        Me.DigiFile.Text = "DigiFile"
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.CallHistFile)
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(128, 232)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(234, 49)
        Me.Frame5.TabIndex = 18
        Me.Frame5.TabStop = False
        '
        'CallHistFile
        '
        Me.CallHistFile.AccessibleName = "Call History File Name"
        Me.CallHistFile.BackColor = System.Drawing.SystemColors.Control
        Me.CallHistFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.CallHistFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CallHistFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CallHistFile.Location = New System.Drawing.Point(8, 12)
        Me.CallHistFile.Name = "CallHistFile"
        Me.CallHistFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CallHistFile.Size = New System.Drawing.Size(217, 28)
        Me.CallHistFile.TabIndex = 0
        Me.CallHistFile.Text = "CallHistFile"
        '
        'CWBtn
        '
        Me.CWBtn.AccessibleName = "Change CW Function Key File"
        Me.CWBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CWBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CWBtn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CWBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CWBtn.Location = New System.Drawing.Point(368, 46)
        Me.CWBtn.Name = "CWBtn"
        Me.CWBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CWBtn.Size = New System.Drawing.Size(61, 24)
        Me.CWBtn.TabIndex = 3
        Me.CWBtn.Text = "Change"
        Me.CWBtn.UseVisualStyleBackColor = False
        '
        'SSBBtn
        '
        Me.SSBBtn.AccessibleName = "Change SSB Function Key File"
        Me.SSBBtn.BackColor = System.Drawing.SystemColors.Control
        Me.SSBBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.SSBBtn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSBBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SSBBtn.Location = New System.Drawing.Point(369, 97)
        Me.SSBBtn.Name = "SSBBtn"
        Me.SSBBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SSBBtn.Size = New System.Drawing.Size(61, 24)
        Me.SSBBtn.TabIndex = 7
        Me.SSBBtn.Text = "Change"
        Me.SSBBtn.UseVisualStyleBackColor = False
        '
        'DigiBtn
        '
        Me.DigiBtn.AccessibleName = "Change Digi Function Key File"
        Me.DigiBtn.BackColor = System.Drawing.SystemColors.Control
        Me.DigiBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.DigiBtn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DigiBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DigiBtn.Location = New System.Drawing.Point(369, 145)
        Me.DigiBtn.Name = "DigiBtn"
        Me.DigiBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DigiBtn.Size = New System.Drawing.Size(61, 24)
        Me.DigiBtn.TabIndex = 11
        Me.DigiBtn.Text = "Change"
        Me.DigiBtn.UseVisualStyleBackColor = False
        '
        'ChangeCallHist
        '
        Me.ChangeCallHist.AccessibleName = "Change Call History File name"
        Me.ChangeCallHist.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeCallHist.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeCallHist.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChangeCallHist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeCallHist.Location = New System.Drawing.Point(368, 248)
        Me.ChangeCallHist.Name = "ChangeCallHist"
        Me.ChangeCallHist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeCallHist.Size = New System.Drawing.Size(61, 24)
        Me.ChangeCallHist.TabIndex = 19
        Me.ChangeCallHist.Text = "Change"
        Me.ChangeCallHist.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.MasterFileName)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(129, 184)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(234, 49)
        Me.Frame2.TabIndex = 14
        Me.Frame2.TabStop = False
        '
        'MasterFileName
        '
        Me.MasterFileName.AccessibleName = "Master.scp file name"
        Me.MasterFileName.BackColor = System.Drawing.SystemColors.Control
        Me.MasterFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.MasterFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MasterFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MasterFileName.Location = New System.Drawing.Point(8, 12)
        Me.MasterFileName.Name = "MasterFileName"
        Me.MasterFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MasterFileName.Size = New System.Drawing.Size(217, 28)
        Me.MasterFileName.TabIndex = 0
        Me.MasterFileName.Text = "MasterFileName"
        '
        'ChangeMaster
        '
        Me.ChangeMaster.AccessibleName = "Change Master.scp File"
        Me.ChangeMaster.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeMaster.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeMaster.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChangeMaster.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeMaster.Location = New System.Drawing.Point(369, 200)
        Me.ChangeMaster.Name = "ChangeMaster"
        Me.ChangeMaster.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeMaster.Size = New System.Drawing.Size(61, 24)
        Me.ChangeMaster.TabIndex = 15
        Me.ChangeMaster.Text = "Change"
        Me.ChangeMaster.UseVisualStyleBackColor = False
        '
        'CallHistClear
        '
        Me.CallHistClear.AccessibleName = "Clear Call History File Name"
        Me.CallHistClear.BackColor = System.Drawing.SystemColors.Control
        Me.CallHistClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.CallHistClear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CallHistClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CallHistClear.Location = New System.Drawing.Point(442, 248)
        Me.CallHistClear.Name = "CallHistClear"
        Me.CallHistClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CallHistClear.Size = New System.Drawing.Size(49, 24)
        Me.CallHistClear.TabIndex = 20
        Me.CallHistClear.Text = "Clear"
        Me.CallHistClear.UseVisualStyleBackColor = False
        '
        '_ClearFile_0
        '
        Me._ClearFile_0.AccessibleName = "Clear SSB Function Key File"
        Me._ClearFile_0.BackColor = System.Drawing.SystemColors.Control
        Me._ClearFile_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._ClearFile_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ClearFile_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ClearFile_0.Location = New System.Drawing.Point(443, 97)
        Me._ClearFile_0.Name = "_ClearFile_0"
        Me._ClearFile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ClearFile_0.Size = New System.Drawing.Size(49, 24)
        Me._ClearFile_0.TabIndex = 8
        Me._ClearFile_0.Tag = "0"
        Me._ClearFile_0.Text = "Clear"
        Me._ClearFile_0.UseVisualStyleBackColor = False
        Me._ClearFile_0.Visible = False
        '
        '_ClearFile_1
        '
        Me._ClearFile_1.AccessibleName = "Clear CW Function Key File"
        Me._ClearFile_1.BackColor = System.Drawing.SystemColors.Control
        Me._ClearFile_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._ClearFile_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ClearFile_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ClearFile_1.Location = New System.Drawing.Point(443, 46)
        Me._ClearFile_1.Name = "_ClearFile_1"
        Me._ClearFile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ClearFile_1.Size = New System.Drawing.Size(49, 24)
        Me._ClearFile_1.TabIndex = 4
        Me._ClearFile_1.Tag = "1"
        Me._ClearFile_1.Text = "Clear"
        Me._ClearFile_1.UseVisualStyleBackColor = False
        Me._ClearFile_1.Visible = False
        '
        '_ClearFile_2
        '
        Me._ClearFile_2.AccessibleName = "Clear Digi Function Key File"
        Me._ClearFile_2.BackColor = System.Drawing.SystemColors.Control
        Me._ClearFile_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._ClearFile_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ClearFile_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ClearFile_2.Location = New System.Drawing.Point(443, 145)
        Me._ClearFile_2.Name = "_ClearFile_2"
        Me._ClearFile_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ClearFile_2.Size = New System.Drawing.Size(49, 24)
        Me._ClearFile_2.TabIndex = 12
        Me._ClearFile_2.Tag = "2"
        Me._ClearFile_2.Text = "Clear"
        Me._ClearFile_2.UseVisualStyleBackColor = False
        Me._ClearFile_2.Visible = False
        '
        'DownloadSamples
        '
        Me.DownloadSamples.BackColor = System.Drawing.SystemColors.Control
        Me.DownloadSamples.Cursor = System.Windows.Forms.Cursors.Default
        Me.DownloadSamples.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DownloadSamples.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DownloadSamples.Location = New System.Drawing.Point(185, 3)
        Me.DownloadSamples.Name = "DownloadSamples"
        Me.DownloadSamples.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DownloadSamples.Size = New System.Drawing.Size(125, 24)
        Me.DownloadSamples.TabIndex = 0
        Me.DownloadSamples.Text = "Sample Function Keys"
        Me.DownloadSamples.UseVisualStyleBackColor = False
        '
        'LogCommonDialogOpen
        '
        Me.LogCommonDialogOpen.InitialDirectory = "."
        Me.LogCommonDialogOpen.Title = "Choose a File"
        '
        'PreviousContest
        '
        Me.PreviousContest.BackColor = System.Drawing.SystemColors.Control
        Me.PreviousContest.Controls.Add(Me.ContestGrid)
        Me.PreviousContest.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PreviousContest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PreviousContest.Location = New System.Drawing.Point(16, 8)
        Me.PreviousContest.Name = "PreviousContest"
        Me.PreviousContest.Padding = New System.Windows.Forms.Padding(0)
        Me.PreviousContest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PreviousContest.Size = New System.Drawing.Size(380, 140)
        Me.PreviousContest.TabIndex = 16
        Me.PreviousContest.TabStop = False
        Me.PreviousContest.Text = "Select Existing Log"
        Me.PreviousContest.Visible = False
        '
        'ClearFile
        '
        Me.ClearFile.Location = New System.Drawing.Point(0, 0)
        Me.ClearFile.Name = "ClearFile"
        Me.ClearFile.Size = New System.Drawing.Size(75, 23)
        Me.ClearFile.TabIndex = 0
        '
        'Option1
        '
        Me.Option1.Location = New System.Drawing.Point(0, 0)
        Me.Option1.Name = "Option1"
        Me.Option1.Size = New System.Drawing.Size(75, 23)
        Me.Option1.TabIndex = 0
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(21, 151)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(220, 16)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Total number of contacts in database"
        '
        'TotContacts
        '
        Me.TotContacts.AutoSize = True
        Me.TotContacts.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotContacts.Location = New System.Drawing.Point(266, 151)
        Me.TotContacts.Name = "TotContacts"
        Me.TotContacts.Size = New System.Drawing.Size(34, 16)
        Me.TotContacts.TabIndex = 18
        Me.TotContacts.Text = "Total"
        '
        'LogTypeSelectionDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CanceledButton
        Me.ClientSize = New System.Drawing.Size(616, 630)
        Me.ControlBox = False
        Me.Controls.Add(Me.TotContacts)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.NewContest)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.PreviousContest)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 21)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LogTypeSelectionDialog"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Select a New or Existing Contest Log"
        CType(Me.ContestGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NewContest.ResumeLayout(False)
        Me.NewContest.PerformLayout()
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        Me.Frame6.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.PreviousContest.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
