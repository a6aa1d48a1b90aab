Namespace AlleRel.Net
Partial Class LogTypeSelectionDialog
    Inherits System.Windows.Forms.Form

    Public WithEvents ModeCategory As System.Windows.Forms.ComboBox
    Public WithEvents EditSectionList As System.Windows.Forms.Button
    Public WithEvents ImportSectionList As System.Windows.Forms.Button
    Public WithEvents OverlayCategory As System.Windows.Forms.ComboBox
    Public WithEvents ShowRules As System.Windows.Forms.Button
    Public WithEvents SentExchange As System.Windows.Forms.TextBox
    Public WithEvents FindOperators As System.Windows.Forms.Button
    Public WithEvents TransmitterLabel As System.Windows.Forms.Label
    Public WithEvents TimeLabel As System.Windows.Forms.Label
    Public WithEvents AssistedLabel As System.Windows.Forms.Label
    Public WithEvents StationLabel As System.Windows.Forms.Label
    Public WithEvents lblContacts As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents ClaimedScore As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents CWFile As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents SSBFile As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents DigiFile As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents CallHistFile As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents CWBtn As System.Windows.Forms.Button
    Public WithEvents SSBBtn As System.Windows.Forms.Button
    Public WithEvents DigiBtn As System.Windows.Forms.Button
    Public WithEvents ChangeCallHist As System.Windows.Forms.Button
    Public WithEvents MasterFileName As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents ChangeMaster As System.Windows.Forms.Button
    Public WithEvents CallHistClear As System.Windows.Forms.Button
    Public WithEvents _ClearFile_0 As System.Windows.Forms.Button
    Public WithEvents _ClearFile_1 As System.Windows.Forms.Button
    Public WithEvents _ClearFile_2 As System.Windows.Forms.Button
    Public WithEvents DownloadSamples As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents ContestGrid As System.Windows.Forms.DataGridView
    Public WithEvents PreviousContest As System.Windows.Forms.GroupBox
    Public WithEvents MissingUDC As System.Windows.Forms.Label
    Public WithEvents ClearFile As System.Windows.Forms.Button
    Public WithEvents Option1 As System.Windows.Forms.Button
End Class
End Namespace
