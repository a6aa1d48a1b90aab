Namespace AlleRel.Net
Partial Class ControlLabels
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ControlLabels))
        Me.lvForms = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmd_SelectAll = New System.Windows.Forms.Button()
        Me.cmd_ClearAll = New System.Windows.Forms.Button()
        Me.cmd_Process = New System.Windows.Forms.Button()
        Me.txtCurrentForm = New System.Windows.Forms.TextBox()
        Me.txtCurrentControl = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpMaintenance = New System.Windows.Forms.TabPage()
        Me.chkDispUnhandledControls = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdExportDistrib = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmdExportMissing = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdGXlate = New System.Windows.Forms.Button()
        Me.cbo_XlateBehavior = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdExportSelected = New System.Windows.Forms.Button()
        Me.cbo_Languages3 = New System.Windows.Forms.ComboBox()
        Me.tpImport = New System.Windows.Forms.TabPage()
        Me.cmdEmptyTable = New System.Windows.Forms.Button()
        Me.gbAction = New System.Windows.Forms.GroupBox()
        Me.rbImportDistribution = New System.Windows.Forms.RadioButton()
        Me.rbAddNew = New System.Windows.Forms.RadioButton()
        Me.rbReplace = New System.Windows.Forms.RadioButton()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbo_Languages = New System.Windows.Forms.ComboBox()
        Me.chkHeaders = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboTrnCol = New System.Windows.Forms.ComboBox()
        Me.cmdSelFile = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSelectedFile = New System.Windows.Forms.TextBox()
        Me.tpDiagnostics = New System.Windows.Forms.TabPage()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbo_Languages2 = New System.Windows.Forms.ComboBox()
        Me.lvIntegrityProbs = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdCheck = New System.Windows.Forms.Button()
        Me.tpEdit = New System.Windows.Forms.TabPage()
        Me.cmdDeleteFilter = New System.Windows.Forms.Button()
        Me.cmdApplyFilter = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cboControl = New System.Windows.Forms.ComboBox()
        Me.cboForm = New System.Windows.Forms.ComboBox()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.slStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.AdminDatabaseBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tpMaintenance.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpImport.SuspendLayout()
        Me.gbAction.SuspendLayout()
        Me.tpDiagnostics.SuspendLayout()
        Me.tpEdit.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.AdminDatabaseBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvForms
        '
        Me.lvForms.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.lvForms.CheckBoxes = True
        Me.lvForms.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader6})
        Me.lvForms.FullRowSelect = True
        Me.lvForms.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvForms.HideSelection = False
        Me.lvForms.Location = New System.Drawing.Point(6, 8)
        Me.lvForms.Name = "lvForms"
        Me.lvForms.Size = New System.Drawing.Size(415, 240)
        Me.lvForms.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvForms.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.lvForms, "Select forms from CYRETEC to perform selected action")
        Me.lvForms.UseCompatibleStateImageBehavior = False
        Me.lvForms.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Form"
        Me.ColumnHeader1.Width = 200
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Friendly Name"
        Me.ColumnHeader6.Width = 200
        '
        'cmd_SelectAll
        '
        Me.cmd_SelectAll.Location = New System.Drawing.Point(442, 9)
        Me.cmd_SelectAll.Name = "cmd_SelectAll"
        Me.cmd_SelectAll.Size = New System.Drawing.Size(103, 23)
        Me.cmd_SelectAll.TabIndex = 1
        Me.cmd_SelectAll.Text = "Select All"
        Me.ToolTip1.SetToolTip(Me.cmd_SelectAll, "Select all forms")
        Me.cmd_SelectAll.UseVisualStyleBackColor = True
        '
        'cmd_ClearAll
        '
        Me.cmd_ClearAll.Location = New System.Drawing.Point(442, 38)
        Me.cmd_ClearAll.Name = "cmd_ClearAll"
        Me.cmd_ClearAll.Size = New System.Drawing.Size(103, 23)
        Me.cmd_ClearAll.TabIndex = 2
        Me.cmd_ClearAll.Text = "Clear All"
        Me.ToolTip1.SetToolTip(Me.cmd_ClearAll, "Clear all selections")
        Me.cmd_ClearAll.UseVisualStyleBackColor = True
        '
        'cmd_Process
        '
        Me.cmd_Process.Location = New System.Drawing.Point(442, 89)
        Me.cmd_Process.Name = "cmd_Process"
        Me.cmd_Process.Size = New System.Drawing.Size(103, 23)
        Me.cmd_Process.TabIndex = 3
        Me.cmd_Process.Text = "Create English"
        Me.ToolTip1.SetToolTip(Me.cmd_Process, "Create English rows in translations table. Deletes any existing rows for each sel" &
        "ected form.")
        Me.cmd_Process.UseVisualStyleBackColor = True
        '
        'txtCurrentForm
        '
        Me.txtCurrentForm.Location = New System.Drawing.Point(9, 299)
        Me.txtCurrentForm.Name = "txtCurrentForm"
        Me.txtCurrentForm.ReadOnly = True
        Me.txtCurrentForm.Size = New System.Drawing.Size(324, 20)
        Me.txtCurrentForm.TabIndex = 4
        '
        'txtCurrentControl
        '
        Me.txtCurrentControl.Location = New System.Drawing.Point(9, 344)
        Me.txtCurrentControl.Name = "txtCurrentControl"
        Me.txtCurrentControl.ReadOnly = True
        Me.txtCurrentControl.Size = New System.Drawing.Size(324, 20)
        Me.txtCurrentControl.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 283)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Current Form"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 326)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Current Control"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpMaintenance)
        Me.TabControl1.Controls.Add(Me.tpImport)
        Me.TabControl1.Controls.Add(Me.tpDiagnostics)
        Me.TabControl1.Controls.Add(Me.tpEdit)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(908, 401)
        Me.TabControl1.TabIndex = 11
        '
        'tpMaintenance
        '
        Me.tpMaintenance.BackColor = System.Drawing.SystemColors.Control
        Me.tpMaintenance.Controls.Add(Me.chkDispUnhandledControls)
        Me.tpMaintenance.Controls.Add(Me.Label10)
        Me.tpMaintenance.Controls.Add(Me.GroupBox2)
        Me.tpMaintenance.Controls.Add(Me.lvForms)
        Me.tpMaintenance.Controls.Add(Me.Label2)
        Me.tpMaintenance.Controls.Add(Me.Label1)
        Me.tpMaintenance.Controls.Add(Me.cmd_Process)
        Me.tpMaintenance.Controls.Add(Me.cmd_ClearAll)
        Me.tpMaintenance.Controls.Add(Me.txtCurrentControl)
        Me.tpMaintenance.Controls.Add(Me.cmd_SelectAll)
        Me.tpMaintenance.Controls.Add(Me.txtCurrentForm)
        Me.tpMaintenance.Location = New System.Drawing.Point(4, 22)
        Me.tpMaintenance.Name = "tpMaintenance"
        Me.tpMaintenance.Padding = New System.Windows.Forms.Padding(3)
        Me.tpMaintenance.Size = New System.Drawing.Size(900, 375)
        Me.tpMaintenance.TabIndex = 0
        Me.tpMaintenance.Text = "Translation Table Maint."
        '
        'chkDispUnhandledControls
        '
        Me.chkDispUnhandledControls.AutoSize = True
        Me.chkDispUnhandledControls.Location = New System.Drawing.Point(442, 123)
        Me.chkDispUnhandledControls.Name = "chkDispUnhandledControls"
        Me.chkDispUnhandledControls.Size = New System.Drawing.Size(181, 17)
        Me.chkDispUnhandledControls.TabIndex = 19
        Me.chkDispUnhandledControls.Text = "Display Unhandled Control Errors"
        Me.chkDispUnhandledControls.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(439, 181)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(187, 90)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Use these controls to create English 'placeholders' in the translations table. Yo" &
    "u will then be able to export these to an Excel or CSV file to add translations " &
    "for any language."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdExportDistrib)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.cmdExportMissing)
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmdExportSelected)
        Me.GroupBox2.Controls.Add(Me.cbo_Languages3)
        Me.GroupBox2.Location = New System.Drawing.Point(632, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(262, 363)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Translation Tools"
        '
        'cmdExportDistrib
        '
        Me.cmdExportDistrib.Location = New System.Drawing.Point(6, 120)
        Me.cmdExportDistrib.Name = "cmdExportDistrib"
        Me.cmdExportDistrib.Size = New System.Drawing.Size(132, 23)
        Me.cmdExportDistrib.TabIndex = 20
        Me.cmdExportDistrib.Text = "Export for Distribution"
        Me.ToolTip1.SetToolTip(Me.cmdExportDistrib, "Exports a file to be imported by others. Contains both English and the target lan" &
        "guage for the selected forms.")
        Me.cmdExportDistrib.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(15, 161)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(244, 88)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = resources.GetString("Label11.Text")
        '
        'cmdExportMissing
        '
        Me.cmdExportMissing.Enabled = False
        Me.cmdExportMissing.Location = New System.Drawing.Point(6, 91)
        Me.cmdExportMissing.Name = "cmdExportMissing"
        Me.cmdExportMissing.Size = New System.Drawing.Size(132, 23)
        Me.cmdExportMissing.TabIndex = 19
        Me.cmdExportMissing.Text = "Export Untranslated"
        Me.ToolTip1.SetToolTip(Me.cmdExportMissing, "Exports English rows missing from selected forms and language. Not valid for Engl" &
        "ish.")
        Me.cmdExportMissing.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdGXlate)
        Me.GroupBox1.Controls.Add(Me.cbo_XlateBehavior)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 252)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(164, 100)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Google Translate"
        '
        'cmdGXlate
        '
        Me.cmdGXlate.Location = New System.Drawing.Point(11, 56)
        Me.cmdGXlate.Name = "cmdGXlate"
        Me.cmdGXlate.Size = New System.Drawing.Size(103, 23)
        Me.cmdGXlate.TabIndex = 18
        Me.cmdGXlate.Text = "Google XLate"
        Me.ToolTip1.SetToolTip(Me.cmdGXlate, "Start Google Translate process. Note that you are limited to approximately 200 t" &
        "ranslations per hour.")
        Me.cmdGXlate.UseVisualStyleBackColor = True
        '
        'cbo_XlateBehavior
        '
        Me.cbo_XlateBehavior.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbo_XlateBehavior.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbo_XlateBehavior.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_XlateBehavior.FormattingEnabled = True
        Me.cbo_XlateBehavior.Items.AddRange(New Object() {"Refresh All", "Add Untranslated"})
        Me.cbo_XlateBehavior.Location = New System.Drawing.Point(11, 30)
        Me.cbo_XlateBehavior.Name = "cbo_XlateBehavior"
        Me.cbo_XlateBehavior.Size = New System.Drawing.Size(121, 21)
        Me.cbo_XlateBehavior.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.cbo_XlateBehavior, "Method to be used for Google Translate. Replace all or only insert missing rows t" &
        "ranslated from English.")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Behavior"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Language Picker"
        '
        'cmdExportSelected
        '
        Me.cmdExportSelected.Location = New System.Drawing.Point(6, 62)
        Me.cmdExportSelected.Name = "cmdExportSelected"
        Me.cmdExportSelected.Size = New System.Drawing.Size(132, 23)
        Me.cmdExportSelected.TabIndex = 9
        Me.cmdExportSelected.Text = "Export All"
        Me.ToolTip1.SetToolTip(Me.cmdExportSelected, "Exports translations for selected form in language picked above.")
        Me.cmdExportSelected.UseVisualStyleBackColor = True
        '
        'cbo_Languages3
        '
        Me.cbo_Languages3.FormattingEnabled = True
        Me.cbo_Languages3.Location = New System.Drawing.Point(6, 34)
        Me.cbo_Languages3.Name = "cbo_Languages3"
        Me.cbo_Languages3.Size = New System.Drawing.Size(155, 21)
        Me.cbo_Languages3.Sorted = True
        Me.cbo_Languages3.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.cbo_Languages3, "Pick laguage to be used for below operations.")
        '
        'tpImport
        '
        Me.tpImport.BackColor = System.Drawing.SystemColors.Control
        Me.tpImport.Controls.Add(Me.cmdEmptyTable)
        Me.tpImport.Controls.Add(Me.gbAction)
        Me.tpImport.Controls.Add(Me.Label3)
        Me.tpImport.Controls.Add(Me.cbo_Languages)
        Me.tpImport.Controls.Add(Me.chkHeaders)
        Me.tpImport.Controls.Add(Me.Label5)
        Me.tpImport.Controls.Add(Me.cboTrnCol)
        Me.tpImport.Controls.Add(Me.cmdSelFile)
        Me.tpImport.Controls.Add(Me.Label4)
        Me.tpImport.Controls.Add(Me.txtSelectedFile)
        Me.tpImport.Location = New System.Drawing.Point(4, 22)
        Me.tpImport.Name = "tpImport"
        Me.tpImport.Padding = New System.Windows.Forms.Padding(3)
        Me.tpImport.Size = New System.Drawing.Size(900, 375)
        Me.tpImport.TabIndex = 1
        Me.tpImport.Text = "Import Translation"
        '
        'cmdEmptyTable
        '
        Me.cmdEmptyTable.Location = New System.Drawing.Point(649, 40)
        Me.cmdEmptyTable.Name = "cmdEmptyTable"
        Me.cmdEmptyTable.Size = New System.Drawing.Size(137, 23)
        Me.cmdEmptyTable.TabIndex = 20
        Me.cmdEmptyTable.Text = "Empty Translation Table"
        Me.cmdEmptyTable.UseVisualStyleBackColor = True
        '
        'gbAction
        '
        Me.gbAction.Controls.Add(Me.rbImportDistribution)
        Me.gbAction.Controls.Add(Me.rbAddNew)
        Me.gbAction.Controls.Add(Me.rbReplace)
        Me.gbAction.Controls.Add(Me.cmdImport)
        Me.gbAction.Location = New System.Drawing.Point(468, 20)
        Me.gbAction.Name = "gbAction"
        Me.gbAction.Size = New System.Drawing.Size(139, 154)
        Me.gbAction.TabIndex = 19
        Me.gbAction.TabStop = False
        Me.gbAction.Text = "Import Action"
        '
        'rbImportDistribution
        '
        Me.rbImportDistribution.AutoSize = True
        Me.rbImportDistribution.Checked = True
        Me.rbImportDistribution.Location = New System.Drawing.Point(6, 23)
        Me.rbImportDistribution.Name = "rbImportDistribution"
        Me.rbImportDistribution.Size = New System.Drawing.Size(109, 17)
        Me.rbImportDistribution.TabIndex = 18
        Me.rbImportDistribution.TabStop = True
        Me.rbImportDistribution.Text = "Import Distribution"
        Me.rbImportDistribution.UseVisualStyleBackColor = True
        '
        'rbAddNew
        '
        Me.rbAddNew.AutoSize = True
        Me.rbAddNew.Location = New System.Drawing.Point(6, 69)
        Me.rbAddNew.Name = "rbAddNew"
        Me.rbAddNew.Size = New System.Drawing.Size(107, 17)
        Me.rbAddNew.TabIndex = 1
        Me.rbAddNew.Text = "Add Untranslated"
        Me.ToolTip1.SetToolTip(Me.rbAddNew, "Retain existing translations and only add new. Text on existing translations is N" &
        "OT updated.")
        Me.rbAddNew.UseVisualStyleBackColor = True
        '
        'rbReplace
        '
        Me.rbReplace.AutoSize = True
        Me.rbReplace.Location = New System.Drawing.Point(6, 46)
        Me.rbReplace.Name = "rbReplace"
        Me.rbReplace.Size = New System.Drawing.Size(79, 17)
        Me.rbReplace.TabIndex = 0
        Me.rbReplace.Text = "Replace All"
        Me.ToolTip1.SetToolTip(Me.rbReplace, "Delete existing translations and replace them with those from import.")
        Me.rbReplace.UseVisualStyleBackColor = True
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(6, 105)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(104, 21)
        Me.cmdImport.TabIndex = 17
        Me.cmdImport.Text = "Import"
        Me.ToolTip1.SetToolTip(Me.cmdImport, "Start import process.")
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Language"
        '
        'cbo_Languages
        '
        Me.cbo_Languages.Enabled = False
        Me.cbo_Languages.FormattingEnabled = True
        Me.cbo_Languages.Location = New System.Drawing.Point(20, 42)
        Me.cbo_Languages.Name = "cbo_Languages"
        Me.cbo_Languages.Size = New System.Drawing.Size(155, 21)
        Me.cbo_Languages.Sorted = True
        Me.cbo_Languages.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.cbo_Languages, "Pick language to be used for import.")
        '
        'chkHeaders
        '
        Me.chkHeaders.AutoSize = True
        Me.chkHeaders.Checked = True
        Me.chkHeaders.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHeaders.Enabled = False
        Me.chkHeaders.Location = New System.Drawing.Point(129, 129)
        Me.chkHeaders.Name = "chkHeaders"
        Me.chkHeaders.Size = New System.Drawing.Size(186, 17)
        Me.chkHeaders.TabIndex = 18
        Me.chkHeaders.Text = "First row contains column headers"
        Me.chkHeaders.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 110)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(97, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Translation Column"
        '
        'cboTrnCol
        '
        Me.cboTrnCol.Enabled = False
        Me.cboTrnCol.FormattingEnabled = True
        Me.cboTrnCol.Items.AddRange(New Object() {"J", "K", "L", "M", "N"})
        Me.cboTrnCol.Location = New System.Drawing.Point(20, 126)
        Me.cboTrnCol.Name = "cboTrnCol"
        Me.cboTrnCol.Size = New System.Drawing.Size(37, 21)
        Me.cboTrnCol.TabIndex = 15
        Me.cboTrnCol.Text = "J"
        Me.ToolTip1.SetToolTip(Me.cboTrnCol, "Excel column containing tranbslated text.")
        '
        'cmdSelFile
        '
        Me.cmdSelFile.Location = New System.Drawing.Point(420, 81)
        Me.cmdSelFile.Name = "cmdSelFile"
        Me.cmdSelFile.Size = New System.Drawing.Size(25, 23)
        Me.cmdSelFile.TabIndex = 14
        Me.cmdSelFile.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdSelFile, "Browse file to be imported.")
        Me.cmdSelFile.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "File to Import"
        '
        'txtSelectedFile
        '
        Me.txtSelectedFile.Location = New System.Drawing.Point(21, 83)
        Me.txtSelectedFile.Name = "txtSelectedFile"
        Me.txtSelectedFile.Size = New System.Drawing.Size(395, 20)
        Me.txtSelectedFile.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.txtSelectedFile, "File to Import")
        '
        'tpDiagnostics
        '
        Me.tpDiagnostics.BackColor = System.Drawing.SystemColors.Control
        Me.tpDiagnostics.Controls.Add(Me.Label7)
        Me.tpDiagnostics.Controls.Add(Me.Label6)
        Me.tpDiagnostics.Controls.Add(Me.cbo_Languages2)
        Me.tpDiagnostics.Controls.Add(Me.lvIntegrityProbs)
        Me.tpDiagnostics.Controls.Add(Me.cmdCheck)
        Me.tpDiagnostics.Location = New System.Drawing.Point(4, 22)
        Me.tpDiagnostics.Name = "tpDiagnostics"
        Me.tpDiagnostics.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDiagnostics.Size = New System.Drawing.Size(900, 375)
        Me.tpDiagnostics.TabIndex = 2
        Me.tpDiagnostics.Text = "Diagnostics"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(213, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(298, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Select form(s) to be checked on Translations Table Maint tab."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Language"
        '
        'cbo_Languages2
        '
        Me.cbo_Languages2.FormattingEnabled = True
        Me.cbo_Languages2.Location = New System.Drawing.Point(6, 25)
        Me.cbo_Languages2.Name = "cbo_Languages2"
        Me.cbo_Languages2.Size = New System.Drawing.Size(155, 21)
        Me.cbo_Languages2.Sorted = True
        Me.cbo_Languages2.TabIndex = 14
        '
        'lvIntegrityProbs
        '
        Me.lvIntegrityProbs.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.lvIntegrityProbs.CheckBoxes = True
        Me.lvIntegrityProbs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader3})
        Me.lvIntegrityProbs.FullRowSelect = True
        Me.lvIntegrityProbs.HideSelection = False
        Me.lvIntegrityProbs.Location = New System.Drawing.Point(6, 52)
        Me.lvIntegrityProbs.Name = "lvIntegrityProbs"
        Me.lvIntegrityProbs.Size = New System.Drawing.Size(888, 301)
        Me.lvIntegrityProbs.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvIntegrityProbs.TabIndex = 1
        Me.lvIntegrityProbs.UseCompatibleStateImageBehavior = False
        Me.lvIntegrityProbs.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Control"
        Me.ColumnHeader2.Width = 220
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Type"
        Me.ColumnHeader4.Width = 80
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Text"
        Me.ColumnHeader5.Width = 80
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Issue"
        Me.ColumnHeader3.Width = 500
        '
        'cmdCheck
        '
        Me.cmdCheck.Location = New System.Drawing.Point(580, 15)
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Size = New System.Drawing.Size(106, 23)
        Me.cmdCheck.TabIndex = 0
        Me.cmdCheck.Text = "Check Integrity"
        Me.cmdCheck.UseVisualStyleBackColor = True
        '
        'tpEdit
        '
        Me.tpEdit.BackColor = System.Drawing.SystemColors.Control
        Me.tpEdit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.tpEdit.Controls.Add(Me.cmdDeleteFilter)
        Me.tpEdit.Controls.Add(Me.cmdApplyFilter)
        Me.tpEdit.Controls.Add(Me.Label14)
        Me.tpEdit.Controls.Add(Me.Label13)
        Me.tpEdit.Controls.Add(Me.Label15)
        Me.tpEdit.Controls.Add(Me.cboControl)
        Me.tpEdit.Controls.Add(Me.cboForm)
        Me.tpEdit.Controls.Add(Me.cboLanguage)
        Me.tpEdit.Controls.Add(Me.DataGridView1)
        Me.tpEdit.Location = New System.Drawing.Point(4, 22)
        Me.tpEdit.Name = "tpEdit"
        Me.tpEdit.Size = New System.Drawing.Size(900, 375)
        Me.tpEdit.TabIndex = 3
        Me.tpEdit.Text = "Edit Translations"
        '
        'cmdDeleteFilter
        '
        Me.cmdDeleteFilter.BackgroundImage = CType(resources.GetObject("cmdDeleteFilter.BackgroundImage"), System.Drawing.Image)
        Me.cmdDeleteFilter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdDeleteFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDeleteFilter.Location = New System.Drawing.Point(416, 34)
        Me.cmdDeleteFilter.Name = "cmdDeleteFilter"
        Me.cmdDeleteFilter.Size = New System.Drawing.Size(25, 25)
        Me.cmdDeleteFilter.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cmdDeleteFilter, "Remove filter")
        Me.cmdDeleteFilter.UseVisualStyleBackColor = True
        '
        'cmdApplyFilter
        '
        Me.cmdApplyFilter.BackgroundImage = CType(resources.GetObject("cmdApplyFilter.BackgroundImage"), System.Drawing.Image)
        Me.cmdApplyFilter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdApplyFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdApplyFilter.Location = New System.Drawing.Point(385, 34)
        Me.cmdApplyFilter.Name = "cmdApplyFilter"
        Me.cmdApplyFilter.Size = New System.Drawing.Size(25, 25)
        Me.cmdApplyFilter.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cmdApplyFilter, "Apply filter")
        Me.cmdApplyFilter.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(211, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(40, 13)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "Control"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(108, 15)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(30, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Form"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(0, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(55, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Language"
        '
        'cboControl
        '
        Me.cboControl.FormattingEnabled = True
        Me.cboControl.Location = New System.Drawing.Point(214, 34)
        Me.cboControl.Name = "cboControl"
        Me.cboControl.Size = New System.Drawing.Size(164, 21)
        Me.cboControl.Sorted = True
        Me.cboControl.TabIndex = 3
        '
        'cboForm
        '
        Me.cboForm.FormattingEnabled = True
        Me.cboForm.Location = New System.Drawing.Point(111, 34)
        Me.cboForm.Name = "cboForm"
        Me.cboForm.Size = New System.Drawing.Size(97, 21)
        Me.cboForm.Sorted = True
        Me.cboForm.TabIndex = 2
        '
        'cboLanguage
        '
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(3, 34)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(102, 21)
        Me.cboLanguage.Sorted = True
        Me.cboLanguage.TabIndex = 1
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(0, 61)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(897, 311)
        Me.DataGridView1.TabIndex = 6
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 456)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(943, 22)
        Me.StatusStrip1.TabIndex = 12
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'slStatus
        '
        Me.slStatus.Name = "slStatus"
        Me.slStatus.Size = New System.Drawing.Size(0, 17)
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(351, 422)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(466, 422)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 23)
        Me.cmdHelp.TabIndex = 8
        Me.cmdHelp.Text = "Help"
        Me.ToolTip1.SetToolTip(Me.cmdHelp, "Not currently working")
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'AdminDatabaseBindingSource
        '
        Me.AdminDatabaseBindingSource.DataSource = GetType(AdminDatabase)
        '
        'ControlLabels
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(943, 478)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ControlLabels"
        Me.Text = "Manage Translations"
        Me.TabControl1.ResumeLayout(False)
        Me.tpMaintenance.ResumeLayout(False)
        Me.tpMaintenance.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpImport.ResumeLayout(False)
        Me.tpImport.PerformLayout()
        Me.gbAction.ResumeLayout(False)
        Me.gbAction.PerformLayout()
        Me.tpDiagnostics.ResumeLayout(False)
        Me.tpDiagnostics.PerformLayout()
        Me.tpEdit.ResumeLayout(False)
        Me.tpEdit.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.AdminDatabaseBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
