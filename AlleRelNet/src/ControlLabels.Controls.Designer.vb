Namespace AlleRel.Net
Partial Class ControlLabels
    Inherits System.Windows.Forms.Form

    Friend WithEvents lvForms As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmd_SelectAll As System.Windows.Forms.Button
    Friend WithEvents cmd_ClearAll As System.Windows.Forms.Button
    Friend WithEvents cmd_Process As System.Windows.Forms.Button
    Friend WithEvents txtCurrentForm As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentControl As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpMaintenance As System.Windows.Forms.TabPage
    Friend WithEvents tpImport As System.Windows.Forms.TabPage
    Friend WithEvents cmdSelFile As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSelectedFile As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboTrnCol As System.Windows.Forms.ComboBox
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents chkHeaders As System.Windows.Forms.CheckBox
    Friend WithEvents tpDiagnostics As System.Windows.Forms.TabPage
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdCheck As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbo_Languages As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbo_Languages2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lvIntegrityProbs As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents slStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbAction As System.Windows.Forms.GroupBox
    Friend WithEvents rbAddNew As System.Windows.Forms.RadioButton
    Friend WithEvents rbReplace As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdExportSelected As System.Windows.Forms.Button
    Friend WithEvents cbo_Languages3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cbo_XlateBehavior As System.Windows.Forms.ComboBox
    Friend WithEvents cmdGXlate As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdExportMissing As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents chkDispUnhandledControls As System.Windows.Forms.CheckBox
    Friend WithEvents rbImportDistribution As System.Windows.Forms.RadioButton
    Friend WithEvents cmdExportDistrib As System.Windows.Forms.Button
    Friend WithEvents cmdEmptyTable As System.Windows.Forms.Button
    Friend WithEvents tpEdit As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents AdminDatabaseBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents cboForm As System.Windows.Forms.ComboBox
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents cboControl As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
End Class
End Namespace
