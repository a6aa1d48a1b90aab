Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits CYRETECBaseForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EntryWindow))
        Me.mnu_ToolResetSerialNumbers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dash993 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ToolsShowMultiopConnections = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigResyncLogs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dash994 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ConfigResyncLogsNumHours = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsLogQsAtAllStations = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsRescoreLastNHours2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsSetPassFrequency = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsTimeSync = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigTraceMultiUserMessages = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsChangeQSOParty = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ConfigForceStopTransmitting_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SO2R = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_DuelingCQs_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_DuelingCQs_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigSO2RSwitchover = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigSO2RSwitchoverLeadTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigFocusOther = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FocusOtherAlwaysSwap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCTRLFx_Toggle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStereoMode_Toggle = New System.Windows.Forms.ToolStripMenuItem()
        Me.TwoKeyboards_Toggle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TxLockout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TxLockoutMultiTx = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TxLockoutFirstOneWins = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TxLockoutLastOneWins = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsChangeSection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsAbbreviations = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Dash8 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnu_ConfigForceStopTransmitting_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigOperator = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigDontAutoSP = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ConfigForceStopTransmitting_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigRun2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditStationIPAddresses = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigDontWorkNonMults = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigFindAllWindows = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigClearSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EnterSendsMessages = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigDoNotRunCq = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigSpotAllQs = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ChangeSubBands_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ChangeSubBands_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsSaveWindowPositions = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ChangeSubBands_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsRestoreWindowPositions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Config = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsConfigure = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsChangeStation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AudioSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TransMaint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ConfigSpotAllCallsLocally = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_GrabFocus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigShowNonWorkableSpots = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigResetRx = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigDualRx = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigCQRepeat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigRepeatTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigMaxCQ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigAutoSendThreshold = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigCallHistoryLookup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsDash2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ToolsButtons = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_EditSendButtons_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_EditSendButtons_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_EditSendButtons_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigChangeSubBands = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SetSkin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_MultiOpMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsMultiOp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_MultiCallStackOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_CallStackOptions_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WAE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WAEQTCMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WAEQTCConfirm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfigQTC_Number = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SendQTCRequest_Auto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenQTCWindowSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableDXpeditionModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_So2vDualRxSubMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_So2vDualRxCq = New System.Windows.Forms.ToolStripMenuItem()
        Me.CPULoadTimer = New System.Windows.Forms.Timer(Me.components)
        Me.WipelogTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CommPortEventTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Radio2Timer = New System.Windows.Forms.Timer(Me.components)
        Me.RotorInterface = New System.Windows.Forms.TextBox()
        Me.mnu_HelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatsTimer = New System.Windows.Forms.Timer(Me.components)
        Me.mnu_HelpDash3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_HelpDownloadManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Help3830 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpYahoo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_DownloadLatestVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpBug = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpShowErrorLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpFeature = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpDash2 = New System.Windows.Forms.ToolStripSeparator()
        Me.UserInfo = New System.Windows.Forms.Label()
        Me.DeleteSpotTimer = New System.Windows.Forms.Timer(Me.components)
        Me.QTCinfo = New System.Windows.Forms.Label()
        Me.LogCommonDialogPrint = New System.Windows.Forms.PrintDialog()
        Me.lbl_QTC = New System.Windows.Forms.Label()
        Me.LogCommonDialogColor = New System.Windows.Forms.ColorDialog()
        Me.RunLabel = New System.Windows.Forms.Label()
        Me.LogCommonDialogFont = New System.Windows.Forms.FontDialog()
        Me.lbl_Dupe = New System.Windows.Forms.Label()
        Me.Radio1Timer = New System.Windows.Forms.Timer(Me.components)
        Me.BearingInfo = New System.Windows.Forms.Label()
        Me.Prompt = New System.Windows.Forms.Label()
        Me.LogCommonDialogSave = New System.Windows.Forms.SaveFileDialog()
        Me.LogCommonDialogOpen = New System.Windows.Forms.OpenFileDialog()
        Me.mnu_HelpDash1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_WindowBandmap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpHomePage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowAvailableMultsAndQs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowCWKey = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowGrayLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowDigitalInterface1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Window = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowCWReader = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowEntryWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_MoveMultipliers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewMultsByBand = New System.Windows.Forms.ToolStripMenuItem()
        Me.CountriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridSquaresToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridFieldMapMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridSquaresMapMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SectionsStatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZonesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CountiesOtherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdditionalCountiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NetworkStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Rotors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsTalk = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewScoreSummary = New System.Windows.Forms.ToolStripMenuItem()
        Me.SkedsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpectrumWindowDisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_WindowTelnet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_VisibleDupesheet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_OpenWSJTBandList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoadWSJT_JTDX = New System.Windows.Forms.ToolStripMenuItem()
        Me.DummyHalfHeight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpShowRevisions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpKeyAssignments = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpContestCalendar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpDash4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_HelpSupportedContests = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpContestRules = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HelpDash5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_HelpHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_PerplexitySearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_GoogleSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowUserDir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileImportTransactionLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportADIFNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportADIF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportADIFByDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportADIFAllByDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportADIFByMultiUserNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportToFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportToFileByTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportToFileByBand = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportREG1TESTByBand = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FilePrintScoreSummary = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Export_CallHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FunctionKeyExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ExportFunctionkeystoFile_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ExportFunctionkeystoFile_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ExportFunctionkeystoFile_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileImportStateAndProvince = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LayoutOptionFkeyPanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutOptionButtonPanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutOptionBearingInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutOptionUserInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutOptionBandPanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.BandButtonLeftClickEnabled = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeBandPanelBands = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowGMTTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplaySentCWToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileImportADIF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Import_CallHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileExportCabrillo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileDash3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_FileCreate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileCopyDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ExportLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileDash = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_FileOpenLog = New System.Windows.Forms.ToolStripMenuItem()
        Me._sendBtn_0 = New System.Windows.Forms.Button()
        Me._sendBtn_1 = New System.Windows.Forms.Button()
        Me._sendBtn_2 = New System.Windows.Forms.Button()
        Me._sendBtn_3 = New System.Windows.Forms.Button()
        Me._sendBtn_4 = New System.Windows.Forms.Button()
        Me._sendBtn_5 = New System.Windows.Forms.Button()
        Me._sendBtn_6 = New System.Windows.Forms.Button()
        Me._sendBtn_7 = New System.Windows.Forms.Button()
        Me._sendBtn_10 = New System.Windows.Forms.Button()
        Me._sendBtn_11 = New System.Windows.Forms.Button()
        Me._sendBtn_8 = New System.Windows.Forms.Button()
        Me._sendBtn_9 = New System.Windows.Forms.Button()
        Me.Store = New System.Windows.Forms.Button()
        Me.EditBtn = New System.Windows.Forms.Button()
        Me.Wipe = New System.Windows.Forms.Button()
        Me.SpotIt = New System.Windows.Forms.Button()
        Me.LogIt = New System.Windows.Forms.Button()
        Me.Mark = New System.Windows.Forms.Button()
        Me.QRZ = New System.Windows.Forms.Button()
        Me.btn_stop = New System.Windows.Forms.Button()
        Me.Greendot = New System.Windows.Forms.Label()
        Me.RunBox = New System.Windows.Forms.CheckBox()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnu_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetLogType = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileConvertDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_CopyAllContestsToAnotherDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dash9 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnu_FileContests_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileContests_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileContests_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileContests_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileContests_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileContests_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileContests_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileContests_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_FileContests_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_FileDash2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_FileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Edit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditWipe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Separator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_EditLastContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditNote = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditCurrentContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditQuickEditBack = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditQuickEditFwd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsBumpNR = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_EditFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_View = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewMaxRates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewOffTimes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewRuns = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewSuspectCalls = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewSuspectZones = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewVaryingZones = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewPassedQSOs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewCrossCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_UniqueCalls = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewNotes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Statistics = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dash = New System.Windows.Forms.ToolStripSeparator()
        Me._mnu_ShowArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ShowArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ShowArray_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ShowArray_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ShowArray_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ShowArray_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Dash2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ViewBuckInternet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ViewGoogle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Dash16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowQuestionMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Tools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsRescoreContest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsRescoreLastNHours = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ReloadMasterDTA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolTune = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsDash1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_DownloadManualPdf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_DownloadCTYDAT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_LanguagePack = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ReloadCTYDAT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsAddCallToCountry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsBeacon = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dashT3 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnu_ToolsUpdateCallHistory_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ToolsUpdateCallHistory_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dashT2 = New System.Windows.Forms.ToolStripSeparator()
        Me.UDCEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsKeyStrokeRemapper = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_TurnRotor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_StopRotor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_RebroadcastContestQsos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsPacketWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ProgExecLogging = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_TracingDisableAll = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_ExecutionTracing = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_PerformanceTracing = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_SqlitePerformanceTracing = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_SqliteQueryAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnu_NetworkTracing = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_CheckForNewProgramVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ToolsInstallSpecificVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ShowVersionInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpecificVersion10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_RadioCommandLogging = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DevTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdminDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DXLogDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PacketDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SerialPortMonitor = New System.Windows.Forms.ToolStripMenuItem()
        Me.PauseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateNewDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuperPartialCheckTestFormToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestQSOEntryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestRuntimeErrorFormToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableSqliteDBProfilingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExperimentalDIWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestForAsyncTCPClientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestForMAPIClientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableCQMySpotGeneratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopMyCQSpotGeneratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowWSJTJTDXUDPMMessages = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestADIF = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbl_Split = New System.Windows.Forms.Label()
        Me.FunctionKeyLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonsLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Dot_Running_CW_LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Reddot = New System.Windows.Forms.Label()
        Me.RepeatIcon1 = New System.Windows.Forms.Label()
        Me.btnRun = New System.Windows.Forms.RadioButton()
        Me.btnSP = New System.Windows.Forms.RadioButton()
        Me.CWSpeed = New CYRETECNumericUpDown()
        Me.lbl_SplitDupeQtc = New System.Windows.Forms.Label()
        Me.RepeatMode = New System.Windows.Forms.Label()
        Me.OKCall = New System.Windows.Forms.Label()
        Me.OKExch = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ScoreReportingTimer = New System.Windows.Forms.Timer(Me.components)
        Me.EntryWindowIdentifier = New System.Windows.Forms.Label()
        Me.TimeBox = New System.Windows.Forms.Label()
        Me.CalFrame = New GroupBoxEx()
        Me.CallSign = New System.Windows.Forms.TextBox()
        Me.DXLOGFrame = New GroupBoxEx()
        Me.GridSquareText = New System.Windows.Forms.TextBox()
        Me.RCVText = New System.Windows.Forms.TextBox()
        Me.SNTText = New System.Windows.Forms.TextBox()
        Me.RcvNrText = New System.Windows.Forms.TextBox()
        Me.SSExchange = New System.Windows.Forms.TextBox()
        Me.SectionText = New System.Windows.Forms.TextBox()
        Me.Exchange1Text = New System.Windows.Forms.TextBox()
        Me.SntNrText = New System.Windows.Forms.TextBox()
        Me.CQZoneText = New System.Windows.Forms.TextBox()
        Me.NameText = New System.Windows.Forms.TextBox()
        Me.PowerText = New System.Windows.Forms.TextBox()
        Me.CommentText = New System.Windows.Forms.TextBox()
        Me.MiscText = New System.Windows.Forms.TextBox()
        Me.EntryWindowRadioInfo = New System.Windows.Forms.Label()
        Me.AntBox = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LayoutMenuStrip.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.FunctionKeyLayoutPanel.SuspendLayout()
        Me.ButtonsLayoutPanel.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Dot_Running_CW_LayoutPanel.SuspendLayout()
        CType(Me.CWSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CalFrame.SuspendLayout()
        Me.DXLOGFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu_ToolResetSerialNumbers
        '
        Me.mnu_ToolResetSerialNumbers.Name = "mnu_ToolResetSerialNumbers"
        Me.mnu_ToolResetSerialNumbers.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ToolResetSerialNumbers.Text = "Reset Serial Numbers on all Stations"
        '
        'mnu_dash993
        '
        Me.mnu_dash993.Name = "mnu_dash993"
        Me.mnu_dash993.Size = New System.Drawing.Size(481, 6)
        '
        'mnu_ToolsShowMultiopConnections
        '
        Me.mnu_ToolsShowMultiopConnections.Name = "mnu_ToolsShowMultiopConnections"
        Me.mnu_ToolsShowMultiopConnections.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ToolsShowMultiopConnections.Text = "Show Connections"
        '
        'mnu_ConfigResyncLogs
        '
        Me.mnu_ConfigResyncLogs.Name = "mnu_ConfigResyncLogs"
        Me.mnu_ConfigResyncLogs.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ConfigResyncLogs.Text = "Resync Logs by Date (retrieve other stations' QSOs)"
        '
        'mnu_dash994
        '
        Me.mnu_dash994.Name = "mnu_dash994"
        Me.mnu_dash994.Size = New System.Drawing.Size(481, 6)
        '
        'mnu_ConfigResyncLogsNumHours
        '
        Me.mnu_ConfigResyncLogsNumHours.Name = "mnu_ConfigResyncLogsNumHours"
        Me.mnu_ConfigResyncLogsNumHours.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ConfigResyncLogsNumHours.Text = "Resync Last n Hours (retrieve other stations' QSOs)"
        '
        'mnu_ToolsLogQsAtAllStations
        '
        Me.mnu_ToolsLogQsAtAllStations.Checked = True
        Me.mnu_ToolsLogQsAtAllStations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ToolsLogQsAtAllStations.Name = "mnu_ToolsLogQsAtAllStations"
        Me.mnu_ToolsLogQsAtAllStations.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ToolsLogQsAtAllStations.Text = "Log QSOs at all stations"
        '
        'mnu_ToolsRescoreLastNHours2
        '
        Me.mnu_ToolsRescoreLastNHours2.Name = "mnu_ToolsRescoreLastNHours2"
        Me.mnu_ToolsRescoreLastNHours2.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ToolsRescoreLastNHours2.Text = "Rescore Last n Hours"
        '
        'mnu_ToolsSetPassFrequency
        '
        Me.mnu_ToolsSetPassFrequency.Name = "mnu_ToolsSetPassFrequency"
        Me.mnu_ToolsSetPassFrequency.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ToolsSetPassFrequency.Text = "Set your pass frequency                Alt+Z"
        '
        '_mnu_CallStackOptions_5
        '
        Me._mnu_CallStackOptions_5.Name = "_mnu_CallStackOptions_5"
        Me._mnu_CallStackOptions_5.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_5.Text = "Stack Target Frequency Check - Enabled"
        Me._mnu_CallStackOptions_5.Visible = False
        '
        'mnu_ToolsTimeSync
        '
        Me.mnu_ToolsTimeSync.Name = "mnu_ToolsTimeSync"
        Me.mnu_ToolsTimeSync.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ToolsTimeSync.Text = "Force Time Sync Now"
        '
        '_mnu_CallStackOptions_6
        '
        Me._mnu_CallStackOptions_6.Name = "_mnu_CallStackOptions_6"
        Me._mnu_CallStackOptions_6.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_6.Text = "Wipe Partner Call if Logged By Stack Target - Disabled"
        '
        '_mnu_CallStackOptions_4
        '
        Me._mnu_CallStackOptions_4.Name = "_mnu_CallStackOptions_4"
        Me._mnu_CallStackOptions_4.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_4.Text = "Stack Target Frequency Check - Disabled"
        Me._mnu_CallStackOptions_4.Visible = False
        '
        '_mnu_CallStackOptions_7
        '
        Me._mnu_CallStackOptions_7.Name = "_mnu_CallStackOptions_7"
        Me._mnu_CallStackOptions_7.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_7.Text = "Wipe Partner Call if Logged by Stack Target - Enabled"
        '
        '_mnu_CallStackOptions_8
        '
        Me._mnu_CallStackOptions_8.Name = "_mnu_CallStackOptions_8"
        Me._mnu_CallStackOptions_8.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_8.Text = "Partner Logging - Disabled"
        '
        'mnu_ConfigTraceMultiUserMessages
        '
        Me.mnu_ConfigTraceMultiUserMessages.Checked = True
        Me.mnu_ConfigTraceMultiUserMessages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ConfigTraceMultiUserMessages.Name = "mnu_ConfigTraceMultiUserMessages"
        Me.mnu_ConfigTraceMultiUserMessages.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ConfigTraceMultiUserMessages.Text = "Trace Networked-Computer Messages"
        '
        '_mnu_CallStackOptions_9
        '
        Me._mnu_CallStackOptions_9.Name = "_mnu_CallStackOptions_9"
        Me._mnu_CallStackOptions_9.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_9.Text = "Partner Logging - Enabled"
        '
        'mnu_ToolsChangeQSOParty
        '
        Me.mnu_ToolsChangeQSOParty.Name = "mnu_ToolsChangeQSOParty"
        Me.mnu_ToolsChangeQSOParty.Size = New System.Drawing.Size(264, 22)
        Me.mnu_ToolsChangeQSOParty.Text = "Change QSO Party  Abbreviations"
        '
        '_mnu_ConfigForceStopTransmitting_0
        '
        Me._mnu_ConfigForceStopTransmitting_0.Checked = True
        Me._mnu_ConfigForceStopTransmitting_0.CheckState = System.Windows.Forms.CheckState.Checked
        Me._mnu_ConfigForceStopTransmitting_0.Name = "_mnu_ConfigForceStopTransmitting_0"
        Me._mnu_ConfigForceStopTransmitting_0.Size = New System.Drawing.Size(484, 22)
        Me._mnu_ConfigForceStopTransmitting_0.Text = "Force Other Station to Stop Transmitting When I Transmit"
        '
        'mnu_SO2R
        '
        Me.mnu_SO2R.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_DuelingCQs_0, Me._mnu_DuelingCQs_1, Me.mnu_ConfigSO2RSwitchover, Me.mnu_ConfigSO2RSwitchoverLeadTime, Me.mnu_ConfigFocusOther, Me.mnu_FocusOtherAlwaysSwap, Me.mnuCTRLFx_Toggle, Me.mnuStereoMode_Toggle, Me.TwoKeyboards_Toggle, Me.mnu_TxLockout})
        Me.mnu_SO2R.Name = "mnu_SO2R"
        Me.mnu_SO2R.Size = New System.Drawing.Size(405, 22)
        Me.mnu_SO2R.Text = "SO2R"
        '
        '_mnu_DuelingCQs_0
        '
        Me._mnu_DuelingCQs_0.Name = "_mnu_DuelingCQs_0"
        Me._mnu_DuelingCQs_0.Size = New System.Drawing.Size(345, 22)
        Me._mnu_DuelingCQs_0.Text = "Dueling CQ's       Ctrl+B"
        '
        '_mnu_DuelingCQs_1
        '
        Me._mnu_DuelingCQs_1.Name = "_mnu_DuelingCQs_1"
        Me._mnu_DuelingCQs_1.Size = New System.Drawing.Size(345, 22)
        Me._mnu_DuelingCQs_1.Text = "Set Dueling CQ Repeat Time"
        '
        'mnu_ConfigSO2RSwitchover
        '
        Me.mnu_ConfigSO2RSwitchover.Name = "mnu_ConfigSO2RSwitchover"
        Me.mnu_ConfigSO2RSwitchover.Size = New System.Drawing.Size(345, 22)
        Me.mnu_ConfigSO2RSwitchover.Text = "Set Radio Swap Transmit Tail Time (msec)"
        Me.mnu_ConfigSO2RSwitchover.ToolTipText = "Time to wait before switching to other radio while transmitting."
        '
        'mnu_ConfigSO2RSwitchoverLeadTime
        '
        Me.mnu_ConfigSO2RSwitchoverLeadTime.Name = "mnu_ConfigSO2RSwitchoverLeadTime"
        Me.mnu_ConfigSO2RSwitchoverLeadTime.Size = New System.Drawing.Size(345, 22)
        Me.mnu_ConfigSO2RSwitchoverLeadTime.Text = "Set Radio Swap Transmit Lead Time (msec)"
        Me.mnu_ConfigSO2RSwitchoverLeadTime.ToolTipText = "Time to wait after switching to other radio before transmitting."
        '
        'mnu_ConfigFocusOther
        '
        Me.mnu_ConfigFocusOther.Name = "mnu_ConfigFocusOther"
        Me.mnu_ConfigFocusOther.Size = New System.Drawing.Size(345, 22)
        Me.mnu_ConfigFocusOther.Text = "Focus on Other Radio                          Ctrl+Shift+K"
        '
        'mnu_FocusOtherAlwaysSwap
        '
        Me.mnu_FocusOtherAlwaysSwap.Name = "mnu_FocusOtherAlwaysSwap"
        Me.mnu_FocusOtherAlwaysSwap.Size = New System.Drawing.Size(345, 22)
        Me.mnu_FocusOtherAlwaysSwap.Text = "FocusOther Always Swap"
        '
        'mnuCTRLFx_Toggle
        '
        Me.mnuCTRLFx_Toggle.Name = "mnuCTRLFx_Toggle"
        Me.mnuCTRLFx_Toggle.Size = New System.Drawing.Size(345, 22)
        Me.mnuCTRLFx_Toggle.Text = "Toggle CTRLFx Macro                          Ctrl+Shift+L"
        '
        'mnuStereoMode_Toggle
        '
        Me.mnuStereoMode_Toggle.Name = "mnuStereoMode_Toggle"
        Me.mnuStereoMode_Toggle.Size = New System.Drawing.Size(345, 22)
        Me.mnuStereoMode_Toggle.Text = "Toggle Stereo/OTRSP Macro                             Ctrl+~"
        '
        'TwoKeyboards_Toggle
        '
        Me.TwoKeyboards_Toggle.Name = "TwoKeyboards_Toggle"
        Me.TwoKeyboards_Toggle.Size = New System.Drawing.Size(345, 22)
        Me.TwoKeyboards_Toggle.Text = "Two Keyboards"
        '
        'mnu_TxLockout
        '
        Me.mnu_TxLockout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_TxLockoutMultiTx, Me.mnu_TxLockoutFirstOneWins, Me.mnu_TxLockoutLastOneWins})
        Me.mnu_TxLockout.Name = "mnu_TxLockout"
        Me.mnu_TxLockout.Size = New System.Drawing.Size(345, 22)
        Me.mnu_TxLockout.Text = "TX Lockout  (Digital)"
        '
        'mnu_TxLockoutMultiTx
        '
        Me.mnu_TxLockoutMultiTx.Checked = True
        Me.mnu_TxLockoutMultiTx.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_TxLockoutMultiTx.Name = "mnu_TxLockoutMultiTx"
        Me.mnu_TxLockoutMultiTx.Size = New System.Drawing.Size(150, 22)
        Me.mnu_TxLockoutMultiTx.Text = "Multi-TX"
        '
        'mnu_TxLockoutFirstOneWins
        '
        Me.mnu_TxLockoutFirstOneWins.Name = "mnu_TxLockoutFirstOneWins"
        Me.mnu_TxLockoutFirstOneWins.Size = New System.Drawing.Size(150, 22)
        Me.mnu_TxLockoutFirstOneWins.Text = "First One Wins"
        '
        'mnu_TxLockoutLastOneWins
        '
        Me.mnu_TxLockoutLastOneWins.Name = "mnu_TxLockoutLastOneWins"
        Me.mnu_TxLockoutLastOneWins.Size = New System.Drawing.Size(150, 22)
        Me.mnu_TxLockoutLastOneWins.Text = "Last One Wins"
        '
        'mnu_ToolsChangeSection
        '
        Me.mnu_ToolsChangeSection.Name = "mnu_ToolsChangeSection"
        Me.mnu_ToolsChangeSection.Size = New System.Drawing.Size(264, 22)
        Me.mnu_ToolsChangeSection.Text = "Change ARRL Section Abbreviations"
        '
        'mnu_ToolsAbbreviations
        '
        Me.mnu_ToolsAbbreviations.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ToolsChangeSection, Me.mnu_ToolsChangeQSOParty})
        Me.mnu_ToolsAbbreviations.Name = "mnu_ToolsAbbreviations"
        Me.mnu_ToolsAbbreviations.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ToolsAbbreviations.Text = "Change Exchange Abbreviations"
        Me.mnu_ToolsAbbreviations.ToolTipText = "Obsolete"
        '
        'mnu_Dash8
        '
        Me.mnu_Dash8.Name = "mnu_Dash8"
        Me.mnu_Dash8.Size = New System.Drawing.Size(402, 6)
        '
        '_mnu_ConfigForceStopTransmitting_2
        '
        Me._mnu_ConfigForceStopTransmitting_2.Name = "_mnu_ConfigForceStopTransmitting_2"
        Me._mnu_ConfigForceStopTransmitting_2.Size = New System.Drawing.Size(484, 22)
        Me._mnu_ConfigForceStopTransmitting_2.Text = "Disable all Transmit Interlocks"
        '
        'mnu_ConfigOperator
        '
        Me.mnu_ConfigOperator.Name = "mnu_ConfigOperator"
        Me.mnu_ConfigOperator.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigOperator.Text = "Change Operator Callsign Stored in Log   Ctl+O"
        Me.mnu_ConfigOperator.ToolTipText = "Set the current operator. Use to track operator performance with Tools/Statistics."
        '
        'mnu_ConfigDontAutoSP
        '
        Me.mnu_ConfigDontAutoSP.Name = "mnu_ConfigDontAutoSP"
        Me.mnu_ConfigDontAutoSP.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ConfigDontAutoSP.Text = "Don't automatically change to S&&P mode"
        '
        '_mnu_ConfigForceStopTransmitting_1
        '
        Me._mnu_ConfigForceStopTransmitting_1.Name = "_mnu_ConfigForceStopTransmitting_1"
        Me._mnu_ConfigForceStopTransmitting_1.Size = New System.Drawing.Size(484, 22)
        Me._mnu_ConfigForceStopTransmitting_1.Text = "Block my Tx Only if Other Stn Transmitting on Same Band&&Mode (Multi-One)"
        '
        'mnu_ConfigRun2
        '
        Me.mnu_ConfigRun2.Checked = True
        Me.mnu_ConfigRun2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ConfigRun2.Name = "mnu_ConfigRun2"
        Me.mnu_ConfigRun2.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ConfigRun2.Text = "Set station as Run 2                      Ctl+Alt+M"
        '
        'mnu_EditStationIPAddresses
        '
        Me.mnu_EditStationIPAddresses.Name = "mnu_EditStationIPAddresses"
        Me.mnu_EditStationIPAddresses.Size = New System.Drawing.Size(405, 22)
        Me.mnu_EditStationIPAddresses.Text = "Edit Networked-Computer Names..."
        Me.mnu_EditStationIPAddresses.Visible = False
        '
        'mnu_ConfigDontWorkNonMults
        '
        Me.mnu_ConfigDontWorkNonMults.Checked = True
        Me.mnu_ConfigDontWorkNonMults.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ConfigDontWorkNonMults.Name = "mnu_ConfigDontWorkNonMults"
        Me.mnu_ConfigDontWorkNonMults.Size = New System.Drawing.Size(484, 22)
        Me.mnu_ConfigDontWorkNonMults.Text = "Don't work non-mults"
        '
        '_mnu_CallStackOptions_3
        '
        Me._mnu_CallStackOptions_3.Name = "_mnu_CallStackOptions_3"
        Me._mnu_CallStackOptions_3.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_3.Text = "Send Partner F-Keys to Stack Target - Disabled"
        '
        'mnu_ConfigFindAllWindows
        '
        Me.mnu_ConfigFindAllWindows.Name = "mnu_ConfigFindAllWindows"
        Me.mnu_ConfigFindAllWindows.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigFindAllWindows.Text = "Find All Windows, Move to Within 800 x 600"
        Me.mnu_ConfigFindAllWindows.ToolTipText = "Force all windows to fit on a small monitor."
        Me.mnu_ConfigFindAllWindows.Visible = False
        '
        '_mnu_CallStackOptions_2
        '
        Me._mnu_CallStackOptions_2.Name = "_mnu_CallStackOptions_2"
        Me._mnu_CallStackOptions_2.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_2.Text = "Send Partner F-Keys to Stack Target VFOB/Radio 2"
        '
        'mnu_ConfigClearSettings
        '
        Me.mnu_ConfigClearSettings.Name = "mnu_ConfigClearSettings"
        Me.mnu_ConfigClearSettings.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigClearSettings.Text = "Clear *.ini File Settings"
        Me.mnu_ConfigClearSettings.ToolTipText = "Clear all user setttings to start over.  You can recover ini files. They are saved as CYRETEC Logger.iniXXX.bak where xxx is the day of the week."
        '
        'mnu_EnterSendsMessages
        '
        Me.mnu_EnterSendsMessages.Checked = True
        Me.mnu_EnterSendsMessages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_EnterSendsMessages.Name = "mnu_EnterSendsMessages"
        Me.mnu_EnterSendsMessages.Size = New System.Drawing.Size(405, 22)
        Me.mnu_EnterSendsMessages.Text = "Enter Sends Message (current mode)  Ctl+M"
        Me.mnu_EnterSendsMessages.ToolTipText = "Use enter to send both run & s&p messages. You can use ""="" in this mode to send last message for corrections"
        '
        'mnu_ConfigDoNotRunCq
        '
        Me.mnu_ConfigDoNotRunCq.Name = "mnu_ConfigDoNotRunCq"
        Me.mnu_ConfigDoNotRunCq.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigDoNotRunCq.Text = "Do Not Automatically Switch to Run on CQ Frequency"
        Me.mnu_ConfigDoNotRunCq.ToolTipText = resources.GetString("mnu_ConfigDoNotRunCq.ToolTipText")
        '
        'mnu_ConfigSpotAllQs
        '
        Me.mnu_ConfigSpotAllQs.Checked = True
        Me.mnu_ConfigSpotAllQs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ConfigSpotAllQs.Name = "mnu_ConfigSpotAllQs"
        Me.mnu_ConfigSpotAllQs.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigSpotAllQs.Text = "Automatically Spot New S&&P QSO's"
        Me.mnu_ConfigSpotAllQs.ToolTipText = "Send new S&P QSOs to Telnet. This is turned off each time you start to prevent unintentional spotting."
        '
        '_mnu_ChangeSubBands_2
        '
        Me._mnu_ChangeSubBands_2.Name = "_mnu_ChangeSubBands_2"
        Me._mnu_ChangeSubBands_2.Size = New System.Drawing.Size(166, 22)
        Me._mnu_ChangeSubBands_2.Text = "Digital Sub Bands"
        '
        '_mnu_ChangeSubBands_1
        '
        Me._mnu_ChangeSubBands_1.Name = "_mnu_ChangeSubBands_1"
        Me._mnu_ChangeSubBands_1.Size = New System.Drawing.Size(166, 22)
        Me._mnu_ChangeSubBands_1.Text = "SSB Sub Bands"
        Me._mnu_ChangeSubBands_1.Visible = False
        '
        'mnu_ToolsSaveWindowPositions
        '
        Me.mnu_ToolsSaveWindowPositions.Name = "mnu_ToolsSaveWindowPositions"
        Me.mnu_ToolsSaveWindowPositions.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsSaveWindowPositions.Text = "Save Window Positions"
        Me.mnu_ToolsSaveWindowPositions.ToolTipText = "Save the positions and skin  of the windows with the current operators callsign."
        '
        '_mnu_ChangeSubBands_0
        '
        Me._mnu_ChangeSubBands_0.Name = "_mnu_ChangeSubBands_0"
        Me._mnu_ChangeSubBands_0.Size = New System.Drawing.Size(166, 22)
        Me._mnu_ChangeSubBands_0.Text = "CW Sub Bands"
        '
        'mnu_ToolsRestoreWindowPositions
        '
        Me.mnu_ToolsRestoreWindowPositions.Name = "mnu_ToolsRestoreWindowPositions"
        Me.mnu_ToolsRestoreWindowPositions.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsRestoreWindowPositions.Text = "Restore Window Positions"
        Me.mnu_ToolsRestoreWindowPositions.ToolTipText = "Restore window positions."
        '
        'mnu_Config
        '
        Me.mnu_Config.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ToolsConfigure, Me.mnu_ToolsChangeStation, Me.mnu_AudioSetup, Me.mnu_TransMaint, Me.ConfigSeparator1, Me.mnu_EnterSendsMessages, Me.mnu_ConfigSpotAllQs, Me.mnu_ConfigSpotAllCallsLocally, Me.mnu_GrabFocus, Me.mnu_ConfigDoNotRunCq, Me.mnu_ConfigShowNonWorkableSpots, Me.mnu_ConfigResetRx, Me.mnu_ConfigDualRx, Me.mnu_ConfigCQRepeat, Me.mnu_ConfigRepeatTime, Me.mnu_ConfigMaxCQ, Me.mnu_ConfigAutoSendThreshold, Me.mnu_ConfigCallHistoryLookup, Me.mnu_ToolsDash2, Me.mnu_ToolsButtons, Me.mnu_ConfigChangeSubBands, Me.mnu_SetSkin, Me.mnu_MultiOpMode, Me.mnu_ToolsMultiOp, Me.mnu_EditStationIPAddresses, Me.mnu_ConfigOperator, Me.mnu_Dash8, Me.mnu_ToolsAbbreviations, Me.mnu_SO2R, Me.mnu_WAE, Me.mnu_ConfigFindAllWindows, Me.mnu_ConfigClearSettings, Me.EnableDXpeditionModeToolStripMenuItem, Me.mnu_So2vDualRxSubMenu})
        Me.mnu_Config.Name = "mnu_Config"
        Me.mnu_Config.Size = New System.Drawing.Size(55, 20)
        Me.mnu_Config.Text = "&Config"
        '
        'mnu_ToolsConfigure
        '
        Me.mnu_ToolsConfigure.Name = "mnu_ToolsConfigure"
        Me.mnu_ToolsConfigure.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ToolsConfigure.Text = "Configure Ports, Mode Control, Winkey, etc..."
        Me.mnu_ToolsConfigure.ToolTipText = "Set up Hardware, Function Keys, Digital Modes, Winkey, Mode Control, Antennas, Score Reporting, Broadcast Data"
        '
        'mnu_ToolsChangeStation
        '
        Me.mnu_ToolsChangeStation.Name = "mnu_ToolsChangeStation"
        Me.mnu_ToolsChangeStation.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ToolsChangeStation.Text = "Change Your Station Data..."
        Me.mnu_ToolsChangeStation.ToolTipText = "Set up Callsign, Name & Addr, Grid, Lat/Long, etc."
        '
        'mnu_AudioSetup
        '
        Me.mnu_AudioSetup.Name = "mnu_AudioSetup"
        Me.mnu_AudioSetup.Size = New System.Drawing.Size(405, 22)
        Me.mnu_AudioSetup.Text = "Logger+ Audio Setup..."
        Me.mnu_AudioSetup.ToolTipText = "Audio (DVK via sound card or codec) setup."
        '
        'mnu_TransMaint
        '
        Me.mnu_TransMaint.Name = "mnu_TransMaint"
        Me.mnu_TransMaint.Size = New System.Drawing.Size(405, 22)
        Me.mnu_TransMaint.Text = "Manage translations..."
        '
        'ConfigSeparator1
        '
        Me.ConfigSeparator1.Name = "ConfigSeparator1"
        Me.ConfigSeparator1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConfigSeparator1.Size = New System.Drawing.Size(402, 6)
        '
        'mnu_ConfigSpotAllCallsLocally
        '
        Me.mnu_ConfigSpotAllCallsLocally.Name = "mnu_ConfigSpotAllCallsLocally"
        Me.mnu_ConfigSpotAllCallsLocally.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigSpotAllCallsLocally.Text = "QSYing Wipes the Call && Spots QSO in Bandmap (S&&P)"
        Me.mnu_ConfigSpotAllCallsLocally.ToolTipText = "If you log or tune off a station, it's callsign will be spotted in the bandmap, but not to Telnet.  Shoiuld only be turned off for Sprint type contests."
        '
        'mnu_GrabFocus
        '
        Me.mnu_GrabFocus.Checked = True
        Me.mnu_GrabFocus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_GrabFocus.Name = "mnu_GrabFocus"
        Me.mnu_GrabFocus.Size = New System.Drawing.Size(405, 22)
        Me.mnu_GrabFocus.Text = "Grab Focus From Other Apps When Radio is Tuned"
        Me.mnu_GrabFocus.ToolTipText = "Brings CYRETEC+ to the front over any other app when you tune a radio that is interfaced with the program."
        '
        'mnu_ConfigShowNonWorkableSpots
        '
        Me.mnu_ConfigShowNonWorkableSpots.Name = "mnu_ConfigShowNonWorkableSpots"
        Me.mnu_ConfigShowNonWorkableSpots.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigShowNonWorkableSpots.Text = "Show Non-Workable Spots and Dupes in Bandmap"
        Me.mnu_ConfigShowNonWorkableSpots.ToolTipText = resources.GetString("mnu_ConfigShowNonWorkableSpots.ToolTipText")
        '
        'mnu_ConfigResetRx
        '
        Me.mnu_ConfigResetRx.Name = "mnu_ConfigResetRx"
        Me.mnu_ConfigResetRx.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigResetRx.Text = "Reset RX Freq to TX when QSO is Logged (Run && Split)"
        Me.mnu_ConfigResetRx.ToolTipText = "When using the main VFO to transmit and the other to receive (split mode) after each logged QSO the RX frequency will be made equal to the TX (main VFO) frequency. It resets after every RUNNING QSO."
        '
        'mnu_ConfigDualRx
        '
        Me.mnu_ConfigDualRx.Checked = True
        Me.mnu_ConfigDualRx.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ConfigDualRx.Name = "mnu_ConfigDualRx"
        Me.mnu_ConfigDualRx.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigDualRx.Text = "Sub Receiver Always On                                                 Ctrl+Alt+D"
        '
        'mnu_ConfigCQRepeat
        '
        Me.mnu_ConfigCQRepeat.Checked = True
        Me.mnu_ConfigCQRepeat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ConfigCQRepeat.Name = "mnu_ConfigCQRepeat"
        Me.mnu_ConfigCQRepeat.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigCQRepeat.Text = "CQ Repeat                                                                                Alt+R"
        Me.mnu_ConfigCQRepeat.ToolTipText = resources.GetString("mnu_ConfigCQRepeat.ToolTipText")
        '
        'mnu_ConfigRepeatTime
        '
        Me.mnu_ConfigRepeatTime.Name = "mnu_ConfigRepeatTime"
        Me.mnu_ConfigRepeatTime.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigRepeatTime.Text = "Set CQ Repeat Time...    Ctl+R"
        Me.mnu_ConfigRepeatTime.ToolTipText = "Set interval for CQ repeat. Use Alt-R to toggle on/off"
        '
        'mnu_ConfigMaxCQ
        '
        Me.mnu_ConfigMaxCQ.Name = "mnu_ConfigMaxCQ"
        Me.mnu_ConfigMaxCQ.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigMaxCQ.Text = "Maximum Repeat/Dueling CQ Duration (0 = unlimited)"
        Me.mnu_ConfigMaxCQ.ToolTipText = "Set Maximum Duration of Repeat or Dueling CQ"
        '
        'mnu_ConfigAutoSendThreshold
        '
        Me.mnu_ConfigAutoSendThreshold.Name = "mnu_ConfigAutoSendThreshold"
        Me.mnu_ConfigAutoSendThreshold.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigAutoSendThreshold.Text = "CW / PH AutoSend Threshold..."
        Me.mnu_ConfigAutoSendThreshold.ToolTipText = resources.GetString("mnu_ConfigAutoSendThreshold.ToolTipText")
        '
        'mnu_ConfigCallHistoryLookup
        '
        Me.mnu_ConfigCallHistoryLookup.Checked = True
        Me.mnu_ConfigCallHistoryLookup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu_ConfigCallHistoryLookup.Name = "mnu_ConfigCallHistoryLookup"
        Me.mnu_ConfigCallHistoryLookup.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigCallHistoryLookup.Text = "Enable Call History Lookup"
        Me.mnu_ConfigCallHistoryLookup.ToolTipText = "When enabled, Call History Lookup can be used to pre-fill the exchange during a contest to save typing, or to display user comments or notes for specific call-signs"
        '
        'mnu_ToolsDash2
        '
        Me.mnu_ToolsDash2.Name = "mnu_ToolsDash2"
        Me.mnu_ToolsDash2.Size = New System.Drawing.Size(402, 6)
        '
        'mnu_ToolsButtons
        '
        Me.mnu_ToolsButtons.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_EditSendButtons_0, Me._mnu_EditSendButtons_1, Me._mnu_EditSendButtons_2})
        Me.mnu_ToolsButtons.Name = "mnu_ToolsButtons"
        Me.mnu_ToolsButtons.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ToolsButtons.Text = "Change CW/SSB/Digital Function Key Definitions"
        '
        '_mnu_EditSendButtons_0
        '
        Me._mnu_EditSendButtons_0.Name = "_mnu_EditSendButtons_0"
        Me._mnu_EditSendButtons_0.Size = New System.Drawing.Size(284, 22)
        Me._mnu_EditSendButtons_0.Text = "Change &CW Function Key Definitions"
        '
        '_mnu_EditSendButtons_1
        '
        Me._mnu_EditSendButtons_1.Name = "_mnu_EditSendButtons_1"
        Me._mnu_EditSendButtons_1.Size = New System.Drawing.Size(284, 22)
        Me._mnu_EditSendButtons_1.Text = "Change &SSB Function Key Definitions"
        '
        '_mnu_EditSendButtons_2
        '
        Me._mnu_EditSendButtons_2.Name = "_mnu_EditSendButtons_2"
        Me._mnu_EditSendButtons_2.Size = New System.Drawing.Size(284, 22)
        Me._mnu_EditSendButtons_2.Text = "Change Digital Function Key Definitions"
        '
        'mnu_ConfigChangeSubBands
        '
        Me.mnu_ConfigChangeSubBands.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_ChangeSubBands_0, Me._mnu_ChangeSubBands_1, Me._mnu_ChangeSubBands_2})
        Me.mnu_ConfigChangeSubBands.Name = "mnu_ConfigChangeSubBands"
        Me.mnu_ConfigChangeSubBands.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ConfigChangeSubBands.Text = "Change Band Plan"
        '
        'mnu_SetSkin
        '
        Me.mnu_SetSkin.Name = "mnu_SetSkin"
        Me.mnu_SetSkin.Size = New System.Drawing.Size(405, 22)
        Me.mnu_SetSkin.Text = "Manage Skins, Colors and Fonts..."
        Me.mnu_SetSkin.ToolTipText = "Set fonts, colors for windows. Use font sizers to adjust  main font size in windows. Turn on/off tool tips, snap  windows."
        '
        'mnu_MultiOpMode
        '
        Me.mnu_MultiOpMode.Name = "mnu_MultiOpMode"
        Me.mnu_MultiOpMode.Size = New System.Drawing.Size(405, 22)
        Me.mnu_MultiOpMode.Text = "Enable Networked-Computer Mode"
        Me.mnu_MultiOpMode.ToolTipText = "Turn on Networked Computer mode. Use Network Status window to control network"
        Me.mnu_MultiOpMode.Visible = False
        '
        'mnu_ToolsMultiOp
        '
        Me.mnu_ToolsMultiOp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_MultiCallStackOptions, Me.mnu_ToolsTimeSync, Me.mnu_ToolsSetPassFrequency, Me.mnu_ToolsLogQsAtAllStations, Me.mnu_ToolsShowMultiopConnections, Me.mnu_ToolResetSerialNumbers, Me.mnu_dash993, Me.mnu_ConfigResyncLogs, Me.mnu_ConfigResyncLogsNumHours, Me.mnu_ToolsRescoreLastNHours2, Me.mnu_dash994, Me.mnu_ConfigTraceMultiUserMessages, Me._mnu_ConfigForceStopTransmitting_0, Me._mnu_ConfigForceStopTransmitting_1, Me._mnu_ConfigForceStopTransmitting_2, Me.mnu_ConfigDontAutoSP, Me.mnu_ConfigRun2, Me.mnu_ConfigDontWorkNonMults})
        Me.mnu_ToolsMultiOp.Name = "mnu_ToolsMultiOp"
        Me.mnu_ToolsMultiOp.Size = New System.Drawing.Size(405, 22)
        Me.mnu_ToolsMultiOp.Text = "Networked-Computer Tools..."
        Me.mnu_ToolsMultiOp.Visible = False
        '
        'mnu_MultiCallStackOptions
        '
        Me.mnu_MultiCallStackOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_CallStackOptions_0, Me._mnu_CallStackOptions_1, Me._mnu_CallStackOptions_2, Me._mnu_CallStackOptions_3, Me._mnu_CallStackOptions_4, Me._mnu_CallStackOptions_5, Me._mnu_CallStackOptions_6, Me._mnu_CallStackOptions_7, Me._mnu_CallStackOptions_8, Me._mnu_CallStackOptions_9})
        Me.mnu_MultiCallStackOptions.Name = "mnu_MultiCallStackOptions"
        Me.mnu_MultiCallStackOptions.Size = New System.Drawing.Size(484, 22)
        Me.mnu_MultiCallStackOptions.Text = "Multi Call Stacking Options"
        '
        '_mnu_CallStackOptions_0
        '
        Me._mnu_CallStackOptions_0.Name = "_mnu_CallStackOptions_0"
        Me._mnu_CallStackOptions_0.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_0.Text = "Send Freq/Mode to Call Stack Target Station Alt+I"
        '
        '_mnu_CallStackOptions_1
        '
        Me._mnu_CallStackOptions_1.Name = "_mnu_CallStackOptions_1"
        Me._mnu_CallStackOptions_1.Size = New System.Drawing.Size(357, 22)
        Me._mnu_CallStackOptions_1.Text = "Send Partner F-Keys to Stack Target VFOA/Radio 1"
        '
        'mnu_WAE
        '
        Me.mnu_WAE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_WAEQTCMode, Me.mnu_WAEQTCConfirm, Me.mnu_ConfigQTC_Number, Me.mnu_SendQTCRequest_Auto, Me.mnuOpenQTCWindowSetup})
        Me.mnu_WAE.Name = "mnu_WAE"
        Me.mnu_WAE.Size = New System.Drawing.Size(405, 22)
        Me.mnu_WAE.Text = "WAE"
        '
        'mnu_WAEQTCMode
        '
        Me.mnu_WAEQTCMode.Name = "mnu_WAEQTCMode"
        Me.mnu_WAEQTCMode.Size = New System.Drawing.Size(399, 22)
        Me.mnu_WAEQTCMode.Text = "Toggle WAE QTC Mode  Ctrl+Z"
        '
        'mnu_WAEQTCConfirm
        '
        Me.mnu_WAEQTCConfirm.Name = "mnu_WAEQTCConfirm"
        Me.mnu_WAEQTCConfirm.Size = New System.Drawing.Size(399, 22)
        Me.mnu_WAEQTCConfirm.Text = "WAE Received QTC Confirmation"
        '
        'mnu_ConfigQTC_Number
        '
        Me.mnu_ConfigQTC_Number.Name = "mnu_ConfigQTC_Number"
        Me.mnu_ConfigQTC_Number.Size = New System.Drawing.Size(399, 22)
        Me.mnu_ConfigQTC_Number.Text = "Max QTC Number for callsign colors in Band Map"
        '
        'mnu_SendQTCRequest_Auto
        '
        Me.mnu_SendQTCRequest_Auto.Name = "mnu_SendQTCRequest_Auto"
        Me.mnu_SendQTCRequest_Auto.Size = New System.Drawing.Size(399, 22)
        Me.mnu_SendQTCRequest_Auto.Text = "Ctrl-Z sends QTC? " & ChrW(&H9D) & "automatically (EU stations, Run mode only)"
        '
        'mnuOpenQTCWindowSetup
        '
        Me.mnuOpenQTCWindowSetup.Name = "mnuOpenQTCWindowSetup"
        Me.mnuOpenQTCWindowSetup.Size = New System.Drawing.Size(399, 22)
        Me.mnuOpenQTCWindowSetup.Text = "Open QTC Window setup area "
        '
        'EnableDXpeditionModeToolStripMenuItem
        '
        Me.EnableDXpeditionModeToolStripMenuItem.Name = "EnableDXpeditionModeToolStripMenuItem"
        Me.EnableDXpeditionModeToolStripMenuItem.Size = New System.Drawing.Size(405, 22)
        Me.EnableDXpeditionModeToolStripMenuItem.Text = "Enable DXpedition Mode"
        '
        'mnu_So2vDualRxSubMenu
        '
        Me.mnu_So2vDualRxSubMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_So2vDualRxCq})
        Me.mnu_So2vDualRxSubMenu.Name = "mnu_So2vDualRxSubMenu"
        Me.mnu_So2vDualRxSubMenu.Size = New System.Drawing.Size(405, 22)
        Me.mnu_So2vDualRxSubMenu.Text = "SO2V Dual Receive..."
        '
        'mnu_So2vDualRxCq
        '
        Me.mnu_So2vDualRxCq.CheckOnClick = True
        Me.mnu_So2vDualRxCq.Name = "mnu_So2vDualRxCq"
        Me.mnu_So2vDualRxCq.Size = New System.Drawing.Size(312, 22)
        Me.mnu_So2vDualRxCq.Text = "Repeating CQ Ends With VFOB Window Entry"
        '
        'CPULoadTimer
        '
        Me.CPULoadTimer.Interval = 10000
        '
        'WipelogTimer
        '
        Me.WipelogTimer.Interval = 60000
        '
        'CommPortEventTimer
        '
        Me.CommPortEventTimer.Interval = 1
        '
        'Radio2Timer
        '
        Me.Radio2Timer.Interval = 200
        '
        'RotorInterface
        '
        Me.RotorInterface.AcceptsReturn = True
        Me.RotorInterface.BackColor = System.Drawing.SystemColors.Window
        Me.RotorInterface.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RotorInterface.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RotorInterface.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RotorInterface.Location = New System.Drawing.Point(450, 269)
        Me.RotorInterface.MaxLength = 0
        Me.RotorInterface.Name = "RotorInterface"
        Me.RotorInterface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RotorInterface.Size = New System.Drawing.Size(89, 20)
        Me.RotorInterface.TabIndex = 90
        Me.RotorInterface.Text = "RotorInterface"
        Me.RotorInterface.Visible = False
        '
        'mnu_HelpAbout
        '
        Me.mnu_HelpAbout.Name = "mnu_HelpAbout"
        Me.mnu_HelpAbout.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpAbout.Text = "&About"
        '
        'StatsTimer
        '
        Me.StatsTimer.Interval = 10000
        '
        'mnu_HelpDash3
        '
        Me.mnu_HelpDash3.Name = "mnu_HelpDash3"
        Me.mnu_HelpDash3.Size = New System.Drawing.Size(345, 6)
        '
        'mnu_HelpDownloadManual
        '
        Me.mnu_HelpDownloadManual.Name = "mnu_HelpDownloadManual"
        Me.mnu_HelpDownloadManual.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpDownloadManual.Text = "Download Manual"
        Me.mnu_HelpDownloadManual.Visible = False
        '
        'mnu_Help3830
        '
        Me.mnu_Help3830.Name = "mnu_Help3830"
        Me.mnu_Help3830.Size = New System.Drawing.Size(348, 22)
        Me.mnu_Help3830.Text = "Report Score to 3830"
        '
        'mnu_HelpYahoo
        '
        Me.mnu_HelpYahoo.Name = "mnu_HelpYahoo"
        Me.mnu_HelpYahoo.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpYahoo.Text = "User Questions && Discussion Group"
        '
        'mnu_DownloadLatestVersion
        '
        Me.mnu_DownloadLatestVersion.Name = "mnu_DownloadLatestVersion"
        Me.mnu_DownloadLatestVersion.Size = New System.Drawing.Size(348, 22)
        Me.mnu_DownloadLatestVersion.Text = "Download latest program version"
        Me.mnu_DownloadLatestVersion.Visible = False
        '
        'mnu_HelpBug
        '
        Me.mnu_HelpBug.Name = "mnu_HelpBug"
        Me.mnu_HelpBug.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpBug.Text = "Bug Report Form"
        '
        'mnu_HelpShowErrorLog
        '
        Me.mnu_HelpShowErrorLog.Name = "mnu_HelpShowErrorLog"
        Me.mnu_HelpShowErrorLog.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpShowErrorLog.Text = "View Error Log for Debugging"
        '
        'mnu_HelpFeature
        '
        Me.mnu_HelpFeature.Name = "mnu_HelpFeature"
        Me.mnu_HelpFeature.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpFeature.Text = "Feature Request Form"
        '
        'mnu_HelpDash2
        '
        Me.mnu_HelpDash2.Name = "mnu_HelpDash2"
        Me.mnu_HelpDash2.Size = New System.Drawing.Size(345, 6)
        '
        'UserInfo
        '
        Me.UserInfo.AutoSize = True
        Me.UserInfo.BackColor = System.Drawing.SystemColors.Control
        Me.UserInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserInfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UserInfo.Location = New System.Drawing.Point(5, 224)
        Me.UserInfo.Name = "UserInfo"
        Me.UserInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserInfo.Size = New System.Drawing.Size(50, 14)
        Me.UserInfo.TabIndex = 92
        Me.UserInfo.Text = "UserText"
        '
        'DeleteSpotTimer
        '
        Me.DeleteSpotTimer.Interval = 59950
        '
        'QTCinfo
        '
        Me.QTCinfo.AutoSize = True
        Me.QTCinfo.BackColor = System.Drawing.SystemColors.Control
        Me.QTCinfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.QTCinfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QTCinfo.ForeColor = System.Drawing.Color.Blue
        Me.QTCinfo.Location = New System.Drawing.Point(450, 297)
        Me.QTCinfo.Name = "QTCinfo"
        Me.QTCinfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QTCinfo.Size = New System.Drawing.Size(49, 14)
        Me.QTCinfo.TabIndex = 91
        Me.QTCinfo.Text = "QTC Info"
        Me.QTCinfo.Visible = False
        '
        'lbl_QTC
        '
        Me.lbl_QTC.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_QTC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_QTC.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_QTC.ForeColor = System.Drawing.Color.Red
        Me.lbl_QTC.Location = New System.Drawing.Point(366, 102)
        Me.lbl_QTC.Name = "lbl_QTC"
        Me.lbl_QTC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_QTC.Size = New System.Drawing.Size(56, 27)
        Me.lbl_QTC.TabIndex = 84
        Me.lbl_QTC.Text = "QTC"
        Me.lbl_QTC.Visible = False
        '
        'RunLabel
        '
        Me.RunLabel.AutoSize = True
        Me.RunLabel.BackColor = System.Drawing.Color.Transparent
        Me.RunLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.RunLabel.ForeColor = System.Drawing.Color.Black
        Me.RunLabel.Location = New System.Drawing.Point(450, 359)
        Me.RunLabel.Name = "RunLabel"
        Me.RunLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RunLabel.Size = New System.Drawing.Size(53, 13)
        Me.RunLabel.TabIndex = 83
        Me.RunLabel.Text = "RunLabel"
        Me.RunLabel.Visible = False
        '
        'lbl_Dupe
        '
        Me.lbl_Dupe.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Dupe.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Dupe.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Dupe.ForeColor = System.Drawing.Color.Red
        Me.lbl_Dupe.Location = New System.Drawing.Point(599, 345)
        Me.lbl_Dupe.Name = "lbl_Dupe"
        Me.lbl_Dupe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Dupe.Size = New System.Drawing.Size(56, 34)
        Me.lbl_Dupe.TabIndex = 70
        Me.lbl_Dupe.Text = "Dupe!"
        Me.lbl_Dupe.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lbl_Dupe.Visible = False
        '
        'Radio1Timer
        '
        Me.Radio1Timer.Interval = 200
        '
        'BearingInfo
        '
        Me.BearingInfo.BackColor = System.Drawing.SystemColors.Control
        Me.BearingInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.BearingInfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BearingInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BearingInfo.Location = New System.Drawing.Point(5, 198)
        Me.BearingInfo.Name = "BearingInfo"
        Me.BearingInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BearingInfo.Size = New System.Drawing.Size(400, 22)
        Me.BearingInfo.TabIndex = 73
        Me.BearingInfo.Text = "BearingInfo"
        Me.ToolTip1.SetToolTip(Me.BearingInfo, "Short path & long path bearing to call  in call textbox or call frame.")
        '
        'Prompt
        '
        Me.Prompt.BackColor = System.Drawing.SystemColors.Control
        Me.Prompt.Cursor = System.Windows.Forms.Cursors.Default
        Me.Prompt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Prompt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Prompt.Location = New System.Drawing.Point(450, 339)
        Me.Prompt.Name = "Prompt"
        Me.Prompt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Prompt.Size = New System.Drawing.Size(88, 20)
        Me.Prompt.TabIndex = 76
        Me.Prompt.Text = "1442B 99 WPA"
        Me.Prompt.Visible = False
        '
        'LogCommonDialogOpen
        '
        Me.LogCommonDialogOpen.InitialDirectory = "."
        Me.LogCommonDialogOpen.Title = "Choose a File"
        '
        'mnu_HelpDash1
        '
        Me.mnu_HelpDash1.Name = "mnu_HelpDash1"
        Me.mnu_HelpDash1.Size = New System.Drawing.Size(345, 6)
        '
        'mnu_WindowBandmap
        '
        Me.mnu_WindowBandmap.Name = "mnu_WindowBandmap"
        Me.mnu_WindowBandmap.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowBandmap.Text = "&Bandmap"
        Me.mnu_WindowBandmap.ToolTipText = "Displays Telnet spots in frequency order on a graphical bandmap (reset radios is here too)"
        '
        'mnu_HelpHomePage
        '
        Me.mnu_HelpHomePage.Name = "mnu_HelpHomePage"
        Me.mnu_HelpHomePage.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpHomePage.Text = "CYRETEC Logger Home Page"
        Me.mnu_HelpHomePage.Visible = False
        '
        'mnu_WindowCheck
        '
        Me.mnu_WindowCheck.Name = "mnu_WindowCheck"
        Me.mnu_WindowCheck.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowCheck.Text = "Check"
        Me.mnu_WindowCheck.ToolTipText = "Look up matches and near matches from master.dta, log, Telnet and call history"
        '
        'mnu_WindowAvailableMultsAndQs
        '
        Me.mnu_WindowAvailableMultsAndQs.Name = "mnu_WindowAvailableMultsAndQs"
        Me.mnu_WindowAvailableMultsAndQs.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowAvailableMultsAndQs.Text = "Available Mult's && Q's"
        Me.mnu_WindowAvailableMultsAndQs.ToolTipText = "List of available mults and QSOs from Telnet or RBN"
        '
        'mnu_WindowCWKey
        '
        Me.mnu_WindowCWKey.Name = "mnu_WindowCWKey"
        Me.mnu_WindowCWKey.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowCWKey.Text = "CW Key       Ctl+K"
        Me.mnu_WindowCWKey.ToolTipText = "Send CW from the keyboard"
        '
        'mnu_WindowGrayLine
        '
        Me.mnu_WindowGrayLine.Name = "mnu_WindowGrayLine"
        Me.mnu_WindowGrayLine.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowGrayLine.Text = "Gray Line "
        Me.mnu_WindowGrayLine.ToolTipText = "Map of the world showing gray line  and current spots"
        '
        'mnu_WindowDigitalInterface1
        '
        Me.mnu_WindowDigitalInterface1.Name = "mnu_WindowDigitalInterface1"
        Me.mnu_WindowDigitalInterface1.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowDigitalInterface1.Text = "Digital Interface"
        Me.mnu_WindowDigitalInterface1.ToolTipText = "For RTTY, PSK operation"
        '
        'mnu_Window
        '
        Me.mnu_Window.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_WindowAvailableMultsAndQs, Me.mnu_WindowBandmap, Me.mnu_WindowCheck, Me.mnu_WindowCWKey, Me.mnu_WindowCWReader, Me.mnu_WindowDigitalInterface1, Me.mnu_WindowEntryWindow, Me.mnu_WindowGrayLine, Me.mnu_WindowInfo, Me.mnu_WindowLog, Me.mnu_MoveMultipliers, Me.mnu_ViewMultsByBand, Me.mnu_NetworkStatus, Me.mnu_Rotors, Me.mnu_ToolsTalk, Me.mnu_ViewScoreSummary, Me.SkedsToolStripMenuItem, Me.SpectrumWindowDisplayToolStripMenuItem, Me.mnu_WindowTelnet, Me.mnu_VisibleDupesheet, Me.mnu_OpenWSJTBandList, Me.mnuLoadWSJT_JTDX, Me.DummyHalfHeight})
        Me.mnu_Window.Name = "mnu_Window"
        Me.mnu_Window.Size = New System.Drawing.Size(63, 20)
        Me.mnu_Window.Text = "Wi&ndow"
        '
        'mnu_WindowCWReader
        '
        Me.mnu_WindowCWReader.Name = "mnu_WindowCWReader"
        Me.mnu_WindowCWReader.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowCWReader.Text = "CW Reader"
        Me.mnu_WindowCWReader.ToolTipText = "Open a CW reader"
        '
        'mnu_WindowEntryWindow
        '
        Me.mnu_WindowEntryWindow.Name = "mnu_WindowEntryWindow"
        Me.mnu_WindowEntryWindow.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowEntryWindow.Text = "Entry Window "
        Me.mnu_WindowEntryWindow.ToolTipText = "QSOs are entered here"
        '
        'mnu_WindowInfo
        '
        Me.mnu_WindowInfo.Name = "mnu_WindowInfo"
        Me.mnu_WindowInfo.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowInfo.Text = "Info"
        Me.mnu_WindowInfo.ToolTipText = "Window containing current rate info, special messages, current operator and contest band timers/counters"
        '
        'mnu_WindowLog
        '
        Me.mnu_WindowLog.Name = "mnu_WindowLog"
        Me.mnu_WindowLog.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowLog.Text = "Log      Ctl+L"
        Me.mnu_WindowLog.ToolTipText = "List of stations worked"
        '
        'mnu_MoveMultipliers
        '
        Me.mnu_MoveMultipliers.Name = "mnu_MoveMultipliers"
        Me.mnu_MoveMultipliers.Size = New System.Drawing.Size(242, 22)
        Me.mnu_MoveMultipliers.Text = "Move Multipliers"
        Me.mnu_MoveMultipliers.ToolTipText = "Window to assist in moving multipililers in multi-operator contests"
        '
        'mnu_ViewMultsByBand
        '
        Me.mnu_ViewMultsByBand.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CountriesToolStripMenuItem, Me.GridSquaresToolStripMenuItem, Me.GridFieldMapMenuItem, Me.GridSquaresMapMenuItem, Me.SectionsStatesToolStripMenuItem, Me.ZonesToolStripMenuItem, Me.CountiesOtherToolStripMenuItem, Me.AdditionalCountiesToolStripMenuItem})
        Me.mnu_ViewMultsByBand.Name = "mnu_ViewMultsByBand"
        Me.mnu_ViewMultsByBand.Size = New System.Drawing.Size(242, 22)
        Me.mnu_ViewMultsByBand.Text = "Multipliers"
        Me.mnu_ViewMultsByBand.ToolTipText = "Multipliers by Country, Section, State, etc. Defaults to show only worked mults."
        '
        'CountriesToolStripMenuItem
        '
        Me.CountriesToolStripMenuItem.Name = "CountriesToolStripMenuItem"
        Me.CountriesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.CountriesToolStripMenuItem.Text = "Countries"
        '
        'GridSquaresToolStripMenuItem
        '
        Me.GridSquaresToolStripMenuItem.Name = "GridSquaresToolStripMenuItem"
        Me.GridSquaresToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.GridSquaresToolStripMenuItem.Text = "Grid Squares"
        '
        'GridFieldMapMenuItem
        '
        Me.GridFieldMapMenuItem.Name = "GridFieldMapMenuItem"
        Me.GridFieldMapMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.GridFieldMapMenuItem.Text = "Grid Field Map"
        '
        'GridSquaresMapMenuItem
        '
        Me.GridSquaresMapMenuItem.Name = "GridSquaresMapMenuItem"
        Me.GridSquaresMapMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.GridSquaresMapMenuItem.Text = "Grid Square Map"
        '
        'SectionsStatesToolStripMenuItem
        '
        Me.SectionsStatesToolStripMenuItem.Name = "SectionsStatesToolStripMenuItem"
        Me.SectionsStatesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.SectionsStatesToolStripMenuItem.Text = "Sections/States/HQ"
        '
        'ZonesToolStripMenuItem
        '
        Me.ZonesToolStripMenuItem.Name = "ZonesToolStripMenuItem"
        Me.ZonesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ZonesToolStripMenuItem.Text = "Zones"
        '
        'CountiesOtherToolStripMenuItem
        '
        Me.CountiesOtherToolStripMenuItem.Name = "CountiesOtherToolStripMenuItem"
        Me.CountiesOtherToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.CountiesOtherToolStripMenuItem.Text = "Counties/Other"
        '
        'AdditionalCountiesToolStripMenuItem
        '
        Me.AdditionalCountiesToolStripMenuItem.Name = "AdditionalCountiesToolStripMenuItem"
        Me.AdditionalCountiesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.AdditionalCountiesToolStripMenuItem.Text = "Additional Counties"
        '
        'mnu_NetworkStatus
        '
        Me.mnu_NetworkStatus.Name = "mnu_NetworkStatus"
        Me.mnu_NetworkStatus.Size = New System.Drawing.Size(242, 22)
        Me.mnu_NetworkStatus.Text = "Network Status"
        Me.mnu_NetworkStatus.ToolTipText = "Manage multiple stations in a multi-operator network."
        '
        'mnu_Rotors
        '
        Me.mnu_Rotors.Name = "mnu_Rotors"
        Me.mnu_Rotors.Size = New System.Drawing.Size(242, 22)
        Me.mnu_Rotors.Text = "Rotor Windows"
        Me.mnu_Rotors.ToolTipText = "Displays rotors being used by this station in a multi-operator operation"
        '
        'mnu_ToolsTalk
        '
        Me.mnu_ToolsTalk.Enabled = False
        Me.mnu_ToolsTalk.Name = "mnu_ToolsTalk"
        Me.mnu_ToolsTalk.Size = New System.Drawing.Size(242, 22)
        Me.mnu_ToolsTalk.Text = "Talk to Another Station  (Ctrl+E)"
        Me.mnu_ToolsTalk.ToolTipText = "Used to communicate with other operators in a multi-operator operation"
        '
        'mnu_ViewScoreSummary
        '
        Me.mnu_ViewScoreSummary.Name = "mnu_ViewScoreSummary"
        Me.mnu_ViewScoreSummary.Size = New System.Drawing.Size(242, 22)
        Me.mnu_ViewScoreSummary.Text = "Score Summary"
        Me.mnu_ViewScoreSummary.ToolTipText = "Score including Qs and mults. Dupes are omitted."
        '
        'SkedsToolStripMenuItem
        '
        Me.SkedsToolStripMenuItem.Name = "SkedsToolStripMenuItem"
        Me.SkedsToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.SkedsToolStripMenuItem.Text = "Skeds"
        '
        'SpectrumWindowDisplayToolStripMenuItem
        '
        Me.SpectrumWindowDisplayToolStripMenuItem.Name = "SpectrumWindowDisplayToolStripMenuItem"
        Me.SpectrumWindowDisplayToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.SpectrumWindowDisplayToolStripMenuItem.Text = "Spectrum Display"
        '
        'mnu_WindowTelnet
        '
        Me.mnu_WindowTelnet.Name = "mnu_WindowTelnet"
        Me.mnu_WindowTelnet.Size = New System.Drawing.Size(242, 22)
        Me.mnu_WindowTelnet.Text = "Telnet"
        Me.mnu_WindowTelnet.ToolTipText = "Connect to Telnet clusters to gather spots for bandmap and available window. "
        '
        'mnu_VisibleDupesheet
        '
        Me.mnu_VisibleDupesheet.Name = "mnu_VisibleDupesheet"
        Me.mnu_VisibleDupesheet.Size = New System.Drawing.Size(242, 22)
        Me.mnu_VisibleDupesheet.Text = "Visible Dupesheet"
        Me.mnu_VisibleDupesheet.ToolTipText = "Old-school style dupesheet for low-QSO count contests like Sprint"
        '
        'mnu_OpenWSJTBandList
        '
        Me.mnu_OpenWSJTBandList.Name = "mnu_OpenWSJTBandList"
        Me.mnu_OpenWSJTBandList.Size = New System.Drawing.Size(242, 22)
        Me.mnu_OpenWSJTBandList.Text = "WSJT Decode List"
        '
        'mnuLoadWSJT_JTDX
        '
        Me.mnuLoadWSJT_JTDX.Name = "mnuLoadWSJT_JTDX"
        Me.mnuLoadWSJT_JTDX.Size = New System.Drawing.Size(242, 22)
        Me.mnuLoadWSJT_JTDX.Text = "Load WSJT/JTDX"
        '
        'DummyHalfHeight
        '
        Me.DummyHalfHeight.AutoSize = False
        Me.DummyHalfHeight.Font = New System.Drawing.Font("Segoe UI", 3.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DummyHalfHeight.Name = "DummyHalfHeight"
        Me.DummyHalfHeight.Size = New System.Drawing.Size(235, 10)
        '
        'mnu_HelpShowRevisions
        '
        Me.mnu_HelpShowRevisions.Name = "mnu_HelpShowRevisions"
        Me.mnu_HelpShowRevisions.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpShowRevisions.Text = "Revision History"
        '
        'mnu_HelpManual
        '
        Me.mnu_HelpManual.Name = "mnu_HelpManual"
        Me.mnu_HelpManual.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpManual.Text = "CYRETEC Logger Manual (User installed *pdf required)"
        '
        'mnu_HelpKeyAssignments
        '
        Me.mnu_HelpKeyAssignments.Name = "mnu_HelpKeyAssignments"
        Me.mnu_HelpKeyAssignments.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpKeyAssignments.Text = "Key Assignments"
        '
        'mnu_HelpContestCalendar
        '
        Me.mnu_HelpContestCalendar.Name = "mnu_HelpContestCalendar"
        Me.mnu_HelpContestCalendar.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpContestCalendar.Text = "WA7BNM Contest Calendar"
        '
        'mnu_HelpDash4
        '
        Me.mnu_HelpDash4.Name = "mnu_HelpDash4"
        Me.mnu_HelpDash4.Size = New System.Drawing.Size(345, 6)
        '
        'mnu_HelpSupportedContests
        '
        Me.mnu_HelpSupportedContests.Name = "mnu_HelpSupportedContests"
        Me.mnu_HelpSupportedContests.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpSupportedContests.Text = "Supported Contests && Setup "
        '
        'mnu_HelpContestRules
        '
        Me.mnu_HelpContestRules.Name = "mnu_HelpContestRules"
        Me.mnu_HelpContestRules.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpContestRules.Text = "Contest Rules for this Contest "
        '
        'mnu_HelpDash5
        '
        Me.mnu_HelpDash5.Name = "mnu_HelpDash5"
        Me.mnu_HelpDash5.Size = New System.Drawing.Size(345, 6)
        '
        'mnu_HelpHelp
        '
        Me.mnu_HelpHelp.Name = "mnu_HelpHelp"
        Me.mnu_HelpHelp.Size = New System.Drawing.Size(348, 22)
        Me.mnu_HelpHelp.Text = "EntryWindow Specific Help               Alt+H  "
        '
        'mnu_Help
        '
        Me.mnu_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_HelpHelp, Me.mnu_HelpDash5, Me.mnu_HelpSupportedContests, Me.mnu_HelpKeyAssignments, Me.mnu_HelpShowRevisions, Me.mnu_HelpManual, Me.mnu_HelpDash4, Me.mnu_HelpContestRules, Me.mnu_HelpContestCalendar, Me.mnu_HelpHomePage, Me.mnu_HelpDash1, Me.mnu_PerplexitySearch, Me.mnu_GoogleSearch, Me.mnu_DownloadLatestVersion, Me.mnu_HelpDownloadManual, Me.mnu_HelpYahoo, Me.mnu_HelpBug, Me.mnu_HelpFeature, Me.mnu_HelpDash2, Me.mnu_HelpShowErrorLog, Me.mnuShowUserDir, Me.mnu_Help3830, Me.mnu_HelpDash3, Me.mnu_HelpAbout})
        Me.mnu_Help.Name = "mnu_Help"
        Me.mnu_Help.Size = New System.Drawing.Size(44, 20)
        Me.mnu_Help.Text = "Help"
        '
        'mnu_PerplexitySearch
        '
        Me.mnu_PerplexitySearch.Name = "mnu_PerplexitySearch"
        Me.mnu_PerplexitySearch.Size = New System.Drawing.Size(348, 22)
        Me.mnu_PerplexitySearch.Text = "Search Doc && Groups.io using Perplexity.AI"
        '
        'mnu_GoogleSearch
        '
        Me.mnu_GoogleSearch.Name = "mnu_GoogleSearch"
        Me.mnu_GoogleSearch.Size = New System.Drawing.Size(348, 22)
        Me.mnu_GoogleSearch.Text = "Search Doc && Groups.io using Google.com"
        '
        'mnuShowUserDir
        '
        Me.mnuShowUserDir.Name = "mnuShowUserDir"
        Me.mnuShowUserDir.Size = New System.Drawing.Size(348, 22)
        Me.mnuShowUserDir.Text = "Open Explorer on User Files Directory"
        '
        'mnu_FileImportTransactionLog
        '
        Me.mnu_FileImportTransactionLog.Name = "mnu_FileImportTransactionLog"
        Me.mnu_FileImportTransactionLog.Size = New System.Drawing.Size(296, 22)
        Me.mnu_FileImportTransactionLog.Text = "Recover QSOs from a Transaction Log..."
        '
        'mnu_FileExport
        '
        Me.mnu_FileExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_FileExportADIFNone, Me.mnu_FileExportToFile, Me.mnu_FileExportREG1TESTByBand, Me.mnu_FilePrintScoreSummary, Me.mnu_Export_CallHistory, Me.mnu_FunctionKeyExport})
        Me.mnu_FileExport.Name = "mnu_FileExport"
        Me.mnu_FileExport.Size = New System.Drawing.Size(298, 22)
        Me.mnu_FileExport.Text = "Export"
        Me.mnu_FileExport.ToolTipText = "Export ADIF files "
        '
        'mnu_FileExportADIFNone
        '
        Me.mnu_FileExportADIFNone.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_FileExportADIF, Me.mnu_FileExportADIFByDate, Me.mnu_FileExportADIFAllByDate, Me.mnu_FileExportADIFByMultiUserNumber})
        Me.mnu_FileExportADIFNone.Name = "mnu_FileExportADIFNone"
        Me.mnu_FileExportADIFNone.Size = New System.Drawing.Size(229, 22)
        Me.mnu_FileExportADIFNone.Text = "Export ADIF to file"
        '
        'mnu_FileExportADIF
        '
        Me.mnu_FileExportADIF.Name = "mnu_FileExportADIF"
        Me.mnu_FileExportADIF.Size = New System.Drawing.Size(318, 22)
        Me.mnu_FileExportADIF.Text = "Export ADIF to file..."
        '
        'mnu_FileExportADIFByDate
        '
        Me.mnu_FileExportADIFByDate.Name = "mnu_FileExportADIFByDate"
        Me.mnu_FileExportADIFByDate.Size = New System.Drawing.Size(318, 22)
        Me.mnu_FileExportADIFByDate.Text = "Export ADIF to file by date..."
        '
        'mnu_FileExportADIFAllByDate
        '
        Me.mnu_FileExportADIFAllByDate.Name = "mnu_FileExportADIFAllByDate"
        Me.mnu_FileExportADIFAllByDate.Size = New System.Drawing.Size(318, 22)
        Me.mnu_FileExportADIFAllByDate.Text = "Export ADIF to file by date from ALL contests..."
        '
        'mnu_FileExportADIFByMultiUserNumber
        '
        Me.mnu_FileExportADIFByMultiUserNumber.Name = "mnu_FileExportADIFByMultiUserNumber"
        Me.mnu_FileExportADIFByMultiUserNumber.Size = New System.Drawing.Size(318, 22)
        Me.mnu_FileExportADIFByMultiUserNumber.Text = "Export ADIF by Multi-User Station Name..."
        '
        'mnu_FileExportToFile
        '
        Me.mnu_FileExportToFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_FileExportToFileByTime, Me.mnu_FileExportToFileByBand})
        Me.mnu_FileExportToFile.Name = "mnu_FileExportToFile"
        Me.mnu_FileExportToFile.Size = New System.Drawing.Size(229, 22)
        Me.mnu_FileExportToFile.Text = "Export to File (Generic)"
        '
        'mnu_FileExportToFileByTime
        '
        Me.mnu_FileExportToFileByTime.Name = "mnu_FileExportToFileByTime"
        Me.mnu_FileExportToFileByTime.Size = New System.Drawing.Size(358, 22)
        Me.mnu_FileExportToFileByTime.Text = "Export to File (Generic), order by QSO Time (normal)..."
        '
        'mnu_FileExportToFileByBand
        '
        Me.mnu_FileExportToFileByBand.Name = "mnu_FileExportToFileByBand"
        Me.mnu_FileExportToFileByBand.Size = New System.Drawing.Size(358, 22)
        Me.mnu_FileExportToFileByBand.Text = "Export to File (Generic), order by Band..."
        '
        'mnu_FileExportREG1TESTByBand
        '
        Me.mnu_FileExportREG1TESTByBand.Name = "mnu_FileExportREG1TESTByBand"
        Me.mnu_FileExportREG1TESTByBand.Size = New System.Drawing.Size(229, 22)
        Me.mnu_FileExportREG1TESTByBand.Text = "Export EDI to file by band..."
        '
        'mnu_FilePrintScoreSummary
        '
        Me.mnu_FilePrintScoreSummary.Name = "mnu_FilePrintScoreSummary"
        Me.mnu_FilePrintScoreSummary.Size = New System.Drawing.Size(229, 22)
        Me.mnu_FilePrintScoreSummary.Text = "Print Score Summary to File..."
        '
        'mnu_Export_CallHistory
        '
        Me.mnu_Export_CallHistory.Name = "mnu_Export_CallHistory"
        Me.mnu_Export_CallHistory.Size = New System.Drawing.Size(229, 22)
        Me.mnu_Export_CallHistory.Text = "Export Call History..."
        '
        'mnu_FunctionKeyExport
        '
        Me.mnu_FunctionKeyExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ExportFunctionkeystoFile_0, Me.mnu_ExportFunctionkeystoFile_1, Me.mnu_ExportFunctionkeystoFile_2})
        Me.mnu_FunctionKeyExport.Name = "mnu_FunctionKeyExport"
        Me.mnu_FunctionKeyExport.Size = New System.Drawing.Size(229, 22)
        Me.mnu_FunctionKeyExport.Text = "Export Function Keys to File"
        '
        'mnu_ExportFunctionkeystoFile_0
        '
        Me.mnu_ExportFunctionkeystoFile_0.Name = "mnu_ExportFunctionkeystoFile_0"
        Me.mnu_ExportFunctionkeystoFile_0.Size = New System.Drawing.Size(194, 22)
        Me.mnu_ExportFunctionkeystoFile_0.Tag = "0"
        Me.mnu_ExportFunctionkeystoFile_0.Text = "SSB Function Keys..."
        '
        'mnu_ExportFunctionkeystoFile_1
        '
        Me.mnu_ExportFunctionkeystoFile_1.Name = "mnu_ExportFunctionkeystoFile_1"
        Me.mnu_ExportFunctionkeystoFile_1.Size = New System.Drawing.Size(194, 22)
        Me.mnu_ExportFunctionkeystoFile_1.Tag = "1"
        Me.mnu_ExportFunctionkeystoFile_1.Text = "CW Function Keys..."
        '
        'mnu_ExportFunctionkeystoFile_2
        '
        Me.mnu_ExportFunctionkeystoFile_2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnu_ExportFunctionkeystoFile_2.Name = "mnu_ExportFunctionkeystoFile_2"
        Me.mnu_ExportFunctionkeystoFile_2.Size = New System.Drawing.Size(194, 22)
        Me.mnu_ExportFunctionkeystoFile_2.Tag = "2"
        Me.mnu_ExportFunctionkeystoFile_2.Text = "Digital Function Keys..."
        '
        'mnu_FileImportStateAndProvince
        '
        Me.mnu_FileImportStateAndProvince.Name = "mnu_FileImportStateAndProvince"
        Me.mnu_FileImportStateAndProvince.Size = New System.Drawing.Size(296, 22)
        Me.mnu_FileImportStateAndProvince.Text = "Import State and Province Abbreviations..."
        '
        'LayoutMenuStrip
        '
        Me.LayoutMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayoutOptionFkeyPanel, Me.LayoutOptionButtonPanel, Me.LayoutOptionBearingInfo, Me.LayoutOptionUserInfo, Me.LayoutOptionBandPanel, Me.BandButtonLeftClickEnabled, Me.ChangeBandPanelBands, Me.ShowGMTTime, Me.DisplaySentCWToolStripMenuItem})
        Me.LayoutMenuStrip.Name = "ContextMenuStrip1"
        Me.LayoutMenuStrip.Size = New System.Drawing.Size(305, 202)
        '
        'LayoutOptionFkeyPanel
        '
        Me.LayoutOptionFkeyPanel.CheckOnClick = True
        Me.LayoutOptionFkeyPanel.Name = "LayoutOptionFkeyPanel"
        Me.LayoutOptionFkeyPanel.Size = New System.Drawing.Size(304, 22)
        Me.LayoutOptionFkeyPanel.Text = "Show Function Key Panel"
        '
        'LayoutOptionButtonPanel
        '
        Me.LayoutOptionButtonPanel.CheckOnClick = True
        Me.LayoutOptionButtonPanel.Name = "LayoutOptionButtonPanel"
        Me.LayoutOptionButtonPanel.Size = New System.Drawing.Size(304, 22)
        Me.LayoutOptionButtonPanel.Text = "Show Action Button Row (Esc, Wipe...)"
        '
        'LayoutOptionBearingInfo
        '
        Me.LayoutOptionBearingInfo.CheckOnClick = True
        Me.LayoutOptionBearingInfo.Name = "LayoutOptionBearingInfo"
        Me.LayoutOptionBearingInfo.Size = New System.Drawing.Size(304, 22)
        Me.LayoutOptionBearingInfo.Text = "Show Bearing Information"
        '
        'LayoutOptionUserInfo
        '
        Me.LayoutOptionUserInfo.CheckOnClick = True
        Me.LayoutOptionUserInfo.Name = "LayoutOptionUserInfo"
        Me.LayoutOptionUserInfo.Size = New System.Drawing.Size(304, 22)
        Me.LayoutOptionUserInfo.Text = "Show User Information"
        '
        'LayoutOptionBandPanel
        '
        Me.LayoutOptionBandPanel.CheckOnClick = True
        Me.LayoutOptionBandPanel.Name = "LayoutOptionBandPanel"
        Me.LayoutOptionBandPanel.Size = New System.Drawing.Size(304, 22)
        Me.LayoutOptionBandPanel.Text = "Show Band Panel"
        '
        'BandButtonLeftClickEnabled
        '
        Me.BandButtonLeftClickEnabled.CheckOnClick = True
        Me.BandButtonLeftClickEnabled.Name = "BandButtonLeftClickEnabled"
        Me.BandButtonLeftClickEnabled.Size = New System.Drawing.Size(304, 22)
        Me.BandButtonLeftClickEnabled.Text = "Band Button Left Click Enabled"
        '
        'ChangeBandPanelBands
        '
        Me.ChangeBandPanelBands.Name = "ChangeBandPanelBands"
        Me.ChangeBandPanelBands.Size = New System.Drawing.Size(304, 22)
        Me.ChangeBandPanelBands.Text = "Change Band Panel Display...."
        '
        'ShowGMTTime
        '
        Me.ShowGMTTime.Name = "ShowGMTTime"
        Me.ShowGMTTime.Size = New System.Drawing.Size(304, 22)
        Me.ShowGMTTime.Text = "Show GMT Time"
        '
        'DisplaySentCWToolStripMenuItem
        '
        Me.DisplaySentCWToolStripMenuItem.Name = "DisplaySentCWToolStripMenuItem"
        Me.DisplaySentCWToolStripMenuItem.Size = New System.Drawing.Size(304, 22)
        Me.DisplaySentCWToolStripMenuItem.Text = "Display Sent CW and TTS in SO1R and SO2V"
        '
        'mnu_FileImportADIF
        '
        Me.mnu_FileImportADIF.Name = "mnu_FileImportADIF"
        Me.mnu_FileImportADIF.Size = New System.Drawing.Size(296, 22)
        Me.mnu_FileImportADIF.Text = "Import ADIF from file..."
        '
        'mnu_FileImport
        '
        Me.mnu_FileImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_FileImportADIF, Me.mnu_Import_CallHistory, Me.mnu_FileImportStateAndProvince, Me.mnu_FileImportTransactionLog})
        Me.mnu_FileImport.Name = "mnu_FileImport"
        Me.mnu_FileImport.Size = New System.Drawing.Size(298, 22)
        Me.mnu_FileImport.Text = "Import"
        Me.mnu_FileImport.ToolTipText = "Import ADIF files"
        '
        'mnu_Import_CallHistory
        '
        Me.mnu_Import_CallHistory.Name = "mnu_Import_CallHistory"
        Me.mnu_Import_CallHistory.Size = New System.Drawing.Size(296, 22)
        Me.mnu_Import_CallHistory.Text = "Import Call History..."
        '
        'mnu_FileExportCabrillo
        '
        Me.mnu_FileExportCabrillo.Name = "mnu_FileExportCabrillo"
        Me.mnu_FileExportCabrillo.Size = New System.Drawing.Size(298, 22)
        Me.mnu_FileExportCabrillo.Text = "Generate Cabrillo File"
        Me.mnu_FileExportCabrillo.ToolTipText = "Create a Cabrillo file for submission to contest sponsor for scoring and awards"
        '
        'mnu_FileDash3
        '
        Me.mnu_FileDash3.Name = "mnu_FileDash3"
        Me.mnu_FileDash3.Size = New System.Drawing.Size(295, 6)
        '
        'mnu_FileCreate
        '
        Me.mnu_FileCreate.Name = "mnu_FileCreate"
        Me.mnu_FileCreate.Size = New System.Drawing.Size(298, 22)
        Me.mnu_FileCreate.Text = "New Database..."
        Me.mnu_FileCreate.ToolTipText = "Create a new database to store new contest logs"
        '
        'mnu_FileOpen
        '
        Me.mnu_FileOpen.Name = "mnu_FileOpen"
        Me.mnu_FileOpen.Size = New System.Drawing.Size(298, 22)
        Me.mnu_FileOpen.Text = "&Open Database..."
        Me.mnu_FileOpen.ToolTipText = "Open a different database"
        '
        'mnu_FileCopyDatabase
        '
        Me.mnu_FileCopyDatabase.Name = "mnu_FileCopyDatabase"
        Me.mnu_FileCopyDatabase.Size = New System.Drawing.Size(298, 22)
        Me.mnu_FileCopyDatabase.Text = "Copy (and Compact) Database..."
        Me.mnu_FileCopyDatabase.ToolTipText = "Copy the current contest log to a different database "
        Me.mnu_FileCopyDatabase.Visible = False
        '
        'mnu_ExportLog
        '
        Me.mnu_ExportLog.Name = "mnu_ExportLog"
        Me.mnu_ExportLog.Size = New System.Drawing.Size(298, 22)
        Me.mnu_ExportLog.Text = "Copy This Contest to Another Database..."
        Me.mnu_ExportLog.ToolTipText = "Copy this contest log to another database"
        '
        'mnu_FileDash
        '
        Me.mnu_FileDash.BackColor = System.Drawing.SystemColors.Control
        Me.mnu_FileDash.Name = "mnu_FileDash"
        Me.mnu_FileDash.Size = New System.Drawing.Size(295, 6)
        '
        'mnu_FileOpenLog
        '
        Me.mnu_FileOpenLog.Name = "mnu_FileOpenLog"
        Me.mnu_FileOpenLog.Size = New System.Drawing.Size(298, 22)
        Me.mnu_FileOpenLog.Text = "Open Log in Database (add DB name here)"
        Me.mnu_FileOpenLog.ToolTipText = "Open an existing log in the current database (a collection of logs) "
        '
        '_sendBtn_0
        '
        Me._sendBtn_0.AutoSize = True
        Me._sendBtn_0.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_0.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_0.Location = New System.Drawing.Point(0, 0)
        Me._sendBtn_0.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_0.Name = "_sendBtn_0"
        Me._sendBtn_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_0.Size = New System.Drawing.Size(58, 22)
        Me._sendBtn_0.TabIndex = 57
        Me._sendBtn_0.TabStop = False
        Me._sendBtn_0.UseVisualStyleBackColor = False
        '
        '_sendBtn_1
        '
        Me._sendBtn_1.AutoSize = True
        Me._sendBtn_1.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_1.Location = New System.Drawing.Point(58, 0)
        Me._sendBtn_1.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_1.Name = "_sendBtn_1"
        Me._sendBtn_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_1.Size = New System.Drawing.Size(58, 22)
        Me._sendBtn_1.TabIndex = 66
        Me._sendBtn_1.TabStop = False
        Me._sendBtn_1.UseVisualStyleBackColor = False
        '
        '_sendBtn_2
        '
        Me._sendBtn_2.AutoSize = True
        Me._sendBtn_2.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_2.Location = New System.Drawing.Point(116, 0)
        Me._sendBtn_2.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_2.Name = "_sendBtn_2"
        Me._sendBtn_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_2.Size = New System.Drawing.Size(58, 22)
        Me._sendBtn_2.TabIndex = 67
        Me._sendBtn_2.TabStop = False
        Me._sendBtn_2.UseVisualStyleBackColor = False
        '
        '_sendBtn_3
        '
        Me._sendBtn_3.AutoSize = True
        Me._sendBtn_3.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_3.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_3.Location = New System.Drawing.Point(174, 0)
        Me._sendBtn_3.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_3.Name = "_sendBtn_3"
        Me._sendBtn_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_3.Size = New System.Drawing.Size(58, 22)
        Me._sendBtn_3.TabIndex = 68
        Me._sendBtn_3.TabStop = False
        Me._sendBtn_3.UseVisualStyleBackColor = False
        '
        '_sendBtn_4
        '
        Me._sendBtn_4.AutoSize = True
        Me._sendBtn_4.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_4.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_4.Location = New System.Drawing.Point(232, 0)
        Me._sendBtn_4.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_4.Name = "_sendBtn_4"
        Me._sendBtn_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_4.Size = New System.Drawing.Size(58, 22)
        Me._sendBtn_4.TabIndex = 69
        Me._sendBtn_4.TabStop = False
        Me._sendBtn_4.UseVisualStyleBackColor = False
        '
        '_sendBtn_5
        '
        Me._sendBtn_5.AutoSize = True
        Me._sendBtn_5.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_5.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_5.Location = New System.Drawing.Point(290, 0)
        Me._sendBtn_5.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_5.Name = "_sendBtn_5"
        Me._sendBtn_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_5.Size = New System.Drawing.Size(60, 22)
        Me._sendBtn_5.TabIndex = 70
        Me._sendBtn_5.TabStop = False
        Me._sendBtn_5.UseVisualStyleBackColor = False
        '
        '_sendBtn_6
        '
        Me._sendBtn_6.AutoSize = True
        Me._sendBtn_6.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_6.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_6.Location = New System.Drawing.Point(0, 22)
        Me._sendBtn_6.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_6.Name = "_sendBtn_6"
        Me._sendBtn_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_6.Size = New System.Drawing.Size(58, 24)
        Me._sendBtn_6.TabIndex = 78
        Me._sendBtn_6.TabStop = False
        Me._sendBtn_6.UseVisualStyleBackColor = False
        '
        '_sendBtn_7
        '
        Me._sendBtn_7.AutoSize = True
        Me._sendBtn_7.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_7.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_7.Location = New System.Drawing.Point(58, 22)
        Me._sendBtn_7.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_7.Name = "_sendBtn_7"
        Me._sendBtn_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_7.Size = New System.Drawing.Size(58, 24)
        Me._sendBtn_7.TabIndex = 79
        Me._sendBtn_7.TabStop = False
        Me._sendBtn_7.UseVisualStyleBackColor = False
        '
        '_sendBtn_10
        '
        Me._sendBtn_10.AutoSize = True
        Me._sendBtn_10.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_10.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_10.Location = New System.Drawing.Point(232, 22)
        Me._sendBtn_10.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_10.Name = "_sendBtn_10"
        Me._sendBtn_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_10.Size = New System.Drawing.Size(58, 24)
        Me._sendBtn_10.TabIndex = 86
        Me._sendBtn_10.TabStop = False
        Me._sendBtn_10.UseVisualStyleBackColor = False
        '
        '_sendBtn_11
        '
        Me._sendBtn_11.AutoSize = True
        Me._sendBtn_11.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_11.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_11.Location = New System.Drawing.Point(290, 22)
        Me._sendBtn_11.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_11.Name = "_sendBtn_11"
        Me._sendBtn_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_11.Size = New System.Drawing.Size(60, 24)
        Me._sendBtn_11.TabIndex = 87
        Me._sendBtn_11.TabStop = False
        Me._sendBtn_11.UseVisualStyleBackColor = False
        '
        '_sendBtn_8
        '
        Me._sendBtn_8.AutoSize = True
        Me._sendBtn_8.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_8.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_8.Location = New System.Drawing.Point(116, 22)
        Me._sendBtn_8.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_8.Name = "_sendBtn_8"
        Me._sendBtn_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_8.Size = New System.Drawing.Size(58, 24)
        Me._sendBtn_8.TabIndex = 88
        Me._sendBtn_8.TabStop = False
        Me._sendBtn_8.UseVisualStyleBackColor = False
        '
        '_sendBtn_9
        '
        Me._sendBtn_9.AutoSize = True
        Me._sendBtn_9.BackColor = System.Drawing.SystemColors.Control
        Me._sendBtn_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._sendBtn_9.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sendBtn_9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._sendBtn_9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sendBtn_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._sendBtn_9.Location = New System.Drawing.Point(174, 22)
        Me._sendBtn_9.Margin = New System.Windows.Forms.Padding(0)
        Me._sendBtn_9.Name = "_sendBtn_9"
        Me._sendBtn_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._sendBtn_9.Size = New System.Drawing.Size(58, 24)
        Me._sendBtn_9.TabIndex = 89
        Me._sendBtn_9.TabStop = False
        Me._sendBtn_9.UseVisualStyleBackColor = False
        '
        'Store
        '
        Me.Store.AutoSize = True
        Me.Store.BackColor = System.Drawing.SystemColors.Control
        Me.Store.Cursor = System.Windows.Forms.Cursors.Default
        Me.Store.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Store.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Store.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Store.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Store.Location = New System.Drawing.Point(232, 0)
        Me.Store.Margin = New System.Windows.Forms.Padding(0)
        Me.Store.Name = "Store"
        Me.Store.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Store.Size = New System.Drawing.Size(38, 24)
        Me.Store.TabIndex = 75
        Me.Store.TabStop = False
        Me.Store.Text = "St&ore"
        Me.ToolTip1.SetToolTip(Me.Store, "Store this callsign as a spot in the Bandmap and Available windows")
        Me.Store.UseVisualStyleBackColor = False
        '
        'EditBtn
        '
        Me.EditBtn.AutoSize = True
        Me.EditBtn.BackColor = System.Drawing.SystemColors.Control
        Me.EditBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditBtn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditBtn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.EditBtn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditBtn.Location = New System.Drawing.Point(156, 0)
        Me.EditBtn.Margin = New System.Windows.Forms.Padding(0)
        Me.EditBtn.Name = "EditBtn"
        Me.EditBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditBtn.Size = New System.Drawing.Size(38, 24)
        Me.EditBtn.TabIndex = 76
        Me.EditBtn.TabStop = False
        Me.EditBtn.Text = "Edit"
        Me.ToolTip1.SetToolTip(Me.EditBtn, "For Quick edit, use Ctl-Q.  This edit button opens the full QSO edtor.")
        Me.EditBtn.UseVisualStyleBackColor = False
        '
        'Wipe
        '
        Me.Wipe.AutoSize = True
        Me.Wipe.BackColor = System.Drawing.SystemColors.Control
        Me.Wipe.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wipe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wipe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Wipe.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wipe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wipe.Location = New System.Drawing.Point(80, 0)
        Me.Wipe.Margin = New System.Windows.Forms.Padding(0)
        Me.Wipe.Name = "Wipe"
        Me.Wipe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Wipe.Size = New System.Drawing.Size(38, 24)
        Me.Wipe.TabIndex = 77
        Me.Wipe.TabStop = False
        Me.Wipe.Text = "&Wipe"
        Me.ToolTip1.SetToolTip(Me.Wipe, "Wipe/Unwipe call & exchange data from window")
        Me.Wipe.UseVisualStyleBackColor = False
        '
        'SpotIt
        '
        Me.SpotIt.AutoSize = True
        Me.SpotIt.BackColor = System.Drawing.SystemColors.Control
        Me.SpotIt.Cursor = System.Windows.Forms.Cursors.Default
        Me.SpotIt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpotIt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SpotIt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpotIt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SpotIt.Location = New System.Drawing.Point(270, 0)
        Me.SpotIt.Margin = New System.Windows.Forms.Padding(0)
        Me.SpotIt.Name = "SpotIt"
        Me.SpotIt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpotIt.Size = New System.Drawing.Size(38, 24)
        Me.SpotIt.TabIndex = 78
        Me.SpotIt.TabStop = False
        Me.SpotIt.Text = "S&pot It"
        Me.ToolTip1.SetToolTip(Me.SpotIt, "Spot this QSO/Last QSO on the current Telnet connection.")
        Me.SpotIt.UseVisualStyleBackColor = False
        '
        'LogIt
        '
        Me.LogIt.AutoSize = True
        Me.LogIt.BackColor = System.Drawing.SystemColors.Control
        Me.LogIt.Cursor = System.Windows.Forms.Cursors.Default
        Me.LogIt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogIt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LogIt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogIt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LogIt.Location = New System.Drawing.Point(118, 0)
        Me.LogIt.Margin = New System.Windows.Forms.Padding(0)
        Me.LogIt.Name = "LogIt"
        Me.LogIt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LogIt.Size = New System.Drawing.Size(38, 24)
        Me.LogIt.TabIndex = 79
        Me.LogIt.TabStop = False
        Me.LogIt.Text = "Log It"
        Me.ToolTip1.SetToolTip(Me.LogIt, "Log the QSO to the database")
        Me.LogIt.UseVisualStyleBackColor = False
        '
        'Mark
        '
        Me.Mark.AutoSize = True
        Me.Mark.BackColor = System.Drawing.SystemColors.Control
        Me.Mark.Cursor = System.Windows.Forms.Cursors.Default
        Me.Mark.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Mark.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Mark.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mark.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Mark.Location = New System.Drawing.Point(194, 0)
        Me.Mark.Margin = New System.Windows.Forms.Padding(0)
        Me.Mark.Name = "Mark"
        Me.Mark.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mark.Size = New System.Drawing.Size(38, 24)
        Me.Mark.TabIndex = 80
        Me.Mark.TabStop = False
        Me.Mark.Text = "&Mark"
        Me.ToolTip1.SetToolTip(Me.Mark, "Put a marker in the bandmap for an unknown station.")
        Me.Mark.UseVisualStyleBackColor = False
        '
        'QRZ
        '
        Me.QRZ.AutoSize = True
        Me.QRZ.BackColor = System.Drawing.SystemColors.Control
        Me.QRZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.QRZ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QRZ.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.QRZ.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QRZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.QRZ.Location = New System.Drawing.Point(308, 0)
        Me.QRZ.Margin = New System.Windows.Forms.Padding(0)
        Me.QRZ.Name = "QRZ"
        Me.QRZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QRZ.Size = New System.Drawing.Size(41, 24)
        Me.QRZ.TabIndex = 81
        Me.QRZ.TabStop = False
        Me.QRZ.Text = "QRZ"
        Me.ToolTip1.SetToolTip(Me.QRZ, "Look up this call/callframe call/last call on QRZ.com")
        Me.QRZ.UseVisualStyleBackColor = False
        '
        'btn_stop
        '
        Me.btn_stop.AutoSize = True
        Me.btn_stop.BackColor = System.Drawing.SystemColors.Control
        Me.btn_stop.Cursor = System.Windows.Forms.Cursors.Default
        Me.btn_stop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_stop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_stop.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_stop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_stop.Location = New System.Drawing.Point(0, 0)
        Me.btn_stop.Margin = New System.Windows.Forms.Padding(0)
        Me.btn_stop.Name = "btn_stop"
        Me.btn_stop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btn_stop.Size = New System.Drawing.Size(80, 24)
        Me.btn_stop.TabIndex = 102
        Me.btn_stop.TabStop = False
        Me.btn_stop.Text = "Esc: Stop"
        Me.ToolTip1.SetToolTip(Me.btn_stop, " Stop sending. Click or press the Esc button")
        Me.btn_stop.UseMnemonic = False
        Me.btn_stop.UseVisualStyleBackColor = False
        '
        'Greendot
        '
        Me.Greendot.BackColor = System.Drawing.SystemColors.Control
        Me.Greendot.Cursor = System.Windows.Forms.Cursors.Default
        Me.Greendot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Greendot.Font = New System.Drawing.Font("Wingdings", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Greendot.ForeColor = System.Drawing.Color.FromArgb(0, 192, 0)
        Me.Greendot.Location = New System.Drawing.Point(30, 0)
        Me.Greendot.Name = "Greendot"
        Me.Greendot.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Greendot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Greendot.Size = New System.Drawing.Size(29, 26)
        Me.Greendot.TabIndex = 103
        Me.Greendot.Text = "l"
        Me.ToolTip1.SetToolTip(Me.Greendot, "RX focus")
        '
        'RunBox
        '
        Me.RunBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.RunBox.BackColor = System.Drawing.SystemColors.Control
        Me.RunBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.RunBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RunBox.Location = New System.Drawing.Point(512, 111)
        Me.RunBox.Name = "RunBox"
        Me.RunBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RunBox.Size = New System.Drawing.Size(90, 6)
        Me.RunBox.TabIndex = 103
        Me.RunBox.TabStop = False
        Me.RunBox.Text = "Running"
        Me.RunBox.UseVisualStyleBackColor = False
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_File, Me.mnu_Edit, Me.mnu_View, Me.mnu_Tools, Me.mnu_Config, Me.mnu_Window, Me.mnu_Help, Me.DevTools})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(680, 24)
        Me.MainMenu1.TabIndex = 93
        '
        'mnu_File
        '
        Me.mnu_File.BackColor = System.Drawing.SystemColors.Control
        Me.mnu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetLogType, Me.mnu_FileOpenLog, Me.mnu_FileDash, Me.mnu_FileCreate, Me.mnu_FileOpen, Me.mnu_FileCopyDatabase, Me._mnu_FileConvertDatabase, Me.mnu_ExportLog, Me.mnu_CopyAllContestsToAnotherDatabase, Me.mnu_FileDash3, Me.mnu_FileExportCabrillo, Me.mnu_FileImport, Me.mnu_FileExport, Me.mnu_dash9, Me._mnu_FileContests_0, Me._mnu_FileContests_1, Me._mnu_FileContests_2, Me._mnu_FileContests_3, Me._mnu_FileContests_4, Me._mnu_FileContests_5, Me._mnu_FileContests_6, Me._mnu_FileContests_7, Me._mnu_FileContests_8, Me.mnu_FileDash2, Me.mnu_FileExit})
        Me.mnu_File.Name = "mnu_File"
        Me.mnu_File.ShortcutKeyDisplayString = ""
        Me.mnu_File.Size = New System.Drawing.Size(37, 20)
        Me.mnu_File.Text = "&File"
        '
        'mnuSetLogType
        '
        Me.mnuSetLogType.Name = "mnuSetLogType"
        Me.mnuSetLogType.Size = New System.Drawing.Size(298, 22)
        Me.mnuSetLogType.Text = "New Log in Database (add DB name here)"
        Me.mnuSetLogType.ToolTipText = "Create a new instance of a contest in the current database (a collection of logs)"
        '
        '_mnu_FileConvertDatabase
        '
        Me._mnu_FileConvertDatabase.Name = "_mnu_FileConvertDatabase"
        Me._mnu_FileConvertDatabase.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileConvertDatabase.Text = "Convert CYRETEC Database to CYRETEC+"
        Me._mnu_FileConvertDatabase.ToolTipText = "Convert a CYRETEC Classic database to CYRETEC Logger+"
        '
        'mnu_CopyAllContestsToAnotherDatabase
        '
        Me.mnu_CopyAllContestsToAnotherDatabase.Name = "mnu_CopyAllContestsToAnotherDatabase"
        Me.mnu_CopyAllContestsToAnotherDatabase.Size = New System.Drawing.Size(298, 22)
        Me.mnu_CopyAllContestsToAnotherDatabase.Text = "Copy All Contests to Another Database..."
        '
        'mnu_dash9
        '
        Me.mnu_dash9.Name = "mnu_dash9"
        Me.mnu_dash9.Size = New System.Drawing.Size(295, 6)
        '
        '_mnu_FileContests_0
        '
        Me._mnu_FileContests_0.Enabled = False
        Me._mnu_FileContests_0.Name = "_mnu_FileContests_0"
        Me._mnu_FileContests_0.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_0.Text = "1"
        '
        '_mnu_FileContests_1
        '
        Me._mnu_FileContests_1.Enabled = False
        Me._mnu_FileContests_1.Name = "_mnu_FileContests_1"
        Me._mnu_FileContests_1.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_1.Text = "2"
        Me._mnu_FileContests_1.Visible = False
        '
        '_mnu_FileContests_2
        '
        Me._mnu_FileContests_2.Enabled = False
        Me._mnu_FileContests_2.Name = "_mnu_FileContests_2"
        Me._mnu_FileContests_2.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_2.Text = "3"
        Me._mnu_FileContests_2.Visible = False
        '
        '_mnu_FileContests_3
        '
        Me._mnu_FileContests_3.Enabled = False
        Me._mnu_FileContests_3.Name = "_mnu_FileContests_3"
        Me._mnu_FileContests_3.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_3.Text = "4"
        Me._mnu_FileContests_3.Visible = False
        '
        '_mnu_FileContests_4
        '
        Me._mnu_FileContests_4.Enabled = False
        Me._mnu_FileContests_4.Name = "_mnu_FileContests_4"
        Me._mnu_FileContests_4.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_4.Text = "5"
        Me._mnu_FileContests_4.Visible = False
        '
        '_mnu_FileContests_5
        '
        Me._mnu_FileContests_5.Enabled = False
        Me._mnu_FileContests_5.Name = "_mnu_FileContests_5"
        Me._mnu_FileContests_5.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_5.Text = "6"
        Me._mnu_FileContests_5.Visible = False
        '
        '_mnu_FileContests_6
        '
        Me._mnu_FileContests_6.Enabled = False
        Me._mnu_FileContests_6.Name = "_mnu_FileContests_6"
        Me._mnu_FileContests_6.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_6.Text = "7"
        Me._mnu_FileContests_6.Visible = False
        '
        '_mnu_FileContests_7
        '
        Me._mnu_FileContests_7.Enabled = False
        Me._mnu_FileContests_7.Name = "_mnu_FileContests_7"
        Me._mnu_FileContests_7.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_7.Text = "8"
        Me._mnu_FileContests_7.Visible = False
        '
        '_mnu_FileContests_8
        '
        Me._mnu_FileContests_8.Enabled = False
        Me._mnu_FileContests_8.Name = "_mnu_FileContests_8"
        Me._mnu_FileContests_8.Size = New System.Drawing.Size(298, 22)
        Me._mnu_FileContests_8.Text = "9"
        Me._mnu_FileContests_8.Visible = False
        '
        'mnu_FileDash2
        '
        Me.mnu_FileDash2.Name = "mnu_FileDash2"
        Me.mnu_FileDash2.Size = New System.Drawing.Size(295, 6)
        '
        'mnu_FileExit
        '
        Me.mnu_FileExit.Name = "mnu_FileExit"
        Me.mnu_FileExit.Size = New System.Drawing.Size(298, 22)
        Me.mnu_FileExit.Text = "&Exit                  Alt+F4"
        '
        'mnu_Edit
        '
        Me.mnu_Edit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_EditWipe, Me.mnu_Separator, Me.mnu_EditLastContact, Me.mnu_EditNote, Me.mnu_EditCurrentContact, Me.mnu_EditQuickEditBack, Me.mnu_EditQuickEditFwd, Me.mnu_ToolsBumpNR, Me.mnu_Separator2, Me.mnu_EditFind})
        Me.mnu_Edit.Name = "mnu_Edit"
        Me.mnu_Edit.Size = New System.Drawing.Size(39, 20)
        Me.mnu_Edit.Text = "&Edit"
        '
        'mnu_EditWipe
        '
        Me.mnu_EditWipe.Name = "mnu_EditWipe"
        Me.mnu_EditWipe.Size = New System.Drawing.Size(317, 22)
        Me.mnu_EditWipe.Text = "Wipe Out Entry Fields    Ctl+W"
        Me.mnu_EditWipe.ToolTipText = "Clear fields in Entry Window. Use Alt-W to restore them "
        '
        'mnu_Separator
        '
        Me.mnu_Separator.Name = "mnu_Separator"
        Me.mnu_Separator.Size = New System.Drawing.Size(314, 6)
        '
        'mnu_EditLastContact
        '
        Me.mnu_EditLastContact.Name = "mnu_EditLastContact"
        Me.mnu_EditLastContact.ShowShortcutKeys = False
        Me.mnu_EditLastContact.Size = New System.Drawing.Size(317, 22)
        Me.mnu_EditLastContact.Text = "Edit Last Contact   Ctl+Y"
        Me.mnu_EditLastContact.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.mnu_EditLastContact.ToolTipText = "Edit the last contact logged."
        '
        'mnu_EditNote
        '
        Me.mnu_EditNote.Name = "mnu_EditNote"
        Me.mnu_EditNote.Size = New System.Drawing.Size(317, 22)
        Me.mnu_EditNote.Text = "Add a Note to Last/Current Contact Ctl+N"
        Me.mnu_EditNote.ToolTipText = "Add a note to a contact - Use View/Notes to review at the end of the contest"
        '
        'mnu_EditCurrentContact
        '
        Me.mnu_EditCurrentContact.Name = "mnu_EditCurrentContact"
        Me.mnu_EditCurrentContact.Size = New System.Drawing.Size(317, 22)
        Me.mnu_EditCurrentContact.Text = "Edit Current Contact"
        '
        'mnu_EditQuickEditBack
        '
        Me.mnu_EditQuickEditBack.Name = "mnu_EditQuickEditBack"
        Me.mnu_EditQuickEditBack.Size = New System.Drawing.Size(317, 22)
        Me.mnu_EditQuickEditBack.Text = "Quick Edit Previous Contacts (Back)  Ctl+Q"
        Me.mnu_EditQuickEditBack.ToolTipText = "Edit the last contact logged. Press again to edit the one prior to that"
        '
        'mnu_EditQuickEditFwd
        '
        Me.mnu_EditQuickEditFwd.Name = "mnu_EditQuickEditFwd"
        Me.mnu_EditQuickEditFwd.Size = New System.Drawing.Size(317, 22)
        Me.mnu_EditQuickEditFwd.Text = "Quick Edit Previous  Contacts (Forward) Ctl+A"
        Me.mnu_EditQuickEditFwd.ToolTipText = "Opposite of Ctrl+Q"
        '
        'mnu_ToolsBumpNR
        '
        Me.mnu_ToolsBumpNR.Name = "mnu_ToolsBumpNR"
        Me.mnu_ToolsBumpNR.Size = New System.Drawing.Size(317, 22)
        Me.mnu_ToolsBumpNR.Text = "Increase Received NR by 1  Ctl+U"
        Me.mnu_ToolsBumpNR.ToolTipText = "Use in serial number contests to increment serial number when you don't work a station first try. "
        '
        'mnu_Separator2
        '
        Me.mnu_Separator2.Name = "mnu_Separator2"
        Me.mnu_Separator2.Size = New System.Drawing.Size(314, 6)
        '
        'mnu_EditFind
        '
        Me.mnu_EditFind.Name = "mnu_EditFind"
        Me.mnu_EditFind.Size = New System.Drawing.Size(317, 22)
        Me.mnu_EditFind.Text = "Find/Find Again    Ctl+F"
        Me.mnu_EditFind.ToolTipText = "Enter the callsign in the call field of the entry window. Press F to find the first occurance. Press again to find the next one."
        '
        'mnu_View
        '
        Me.mnu_View.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ViewMaxRates, Me.mnu_ViewOffTimes, Me.mnu_ViewRuns, Me.mnu_ViewSuspectCalls, Me.mnu_ViewSuspectZones, Me.mnu_ViewVaryingZones, Me.mnu_ViewPassedQSOs, Me.mnu_ViewCrossCheck, Me.mnu_UniqueCalls, Me.mnu_ViewNotes, Me.mnu_Statistics, Me.mnu_dash, Me._mnu_ShowArray_0, Me._mnu_ShowArray_1, Me._mnu_ShowArray_2, Me._mnu_ShowArray_3, Me._mnu_ShowArray_4, Me._mnu_ShowArray_5, Me.mnu_Dash2, Me.mnu_ViewBuckInternet, Me.mnu_ViewGoogle, Me.mnu_Dash16, Me.ShowQuestionMark})
        Me.mnu_View.Name = "mnu_View"
        Me.mnu_View.Size = New System.Drawing.Size(44, 20)
        Me.mnu_View.Text = "&View"
        '
        'mnu_ViewMaxRates
        '
        Me.mnu_ViewMaxRates.Name = "mnu_ViewMaxRates"
        Me.mnu_ViewMaxRates.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewMaxRates.Text = "Max Rates"
        '
        'mnu_ViewOffTimes
        '
        Me.mnu_ViewOffTimes.Name = "mnu_ViewOffTimes"
        Me.mnu_ViewOffTimes.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewOffTimes.Text = "Off Times"
        '
        'mnu_ViewRuns
        '
        Me.mnu_ViewRuns.Name = "mnu_ViewRuns"
        Me.mnu_ViewRuns.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewRuns.Text = "Runs"
        '
        'mnu_ViewSuspectCalls
        '
        Me.mnu_ViewSuspectCalls.Enabled = False
        Me.mnu_ViewSuspectCalls.Name = "mnu_ViewSuspectCalls"
        Me.mnu_ViewSuspectCalls.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewSuspectCalls.Text = "Suspect Calls"
        Me.mnu_ViewSuspectCalls.Visible = False
        '
        'mnu_ViewSuspectZones
        '
        Me.mnu_ViewSuspectZones.Enabled = False
        Me.mnu_ViewSuspectZones.Name = "mnu_ViewSuspectZones"
        Me.mnu_ViewSuspectZones.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewSuspectZones.Text = "Suspect Zones"
        Me.mnu_ViewSuspectZones.Visible = False
        '
        'mnu_ViewVaryingZones
        '
        Me.mnu_ViewVaryingZones.Enabled = False
        Me.mnu_ViewVaryingZones.Name = "mnu_ViewVaryingZones"
        Me.mnu_ViewVaryingZones.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewVaryingZones.Text = "Varying Zones"
        Me.mnu_ViewVaryingZones.Visible = False
        '
        'mnu_ViewPassedQSOs
        '
        Me.mnu_ViewPassedQSOs.Name = "mnu_ViewPassedQSOs"
        Me.mnu_ViewPassedQSOs.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewPassedQSOs.Text = "Passed QSOs"
        '
        'mnu_ViewCrossCheck
        '
        Me.mnu_ViewCrossCheck.Enabled = False
        Me.mnu_ViewCrossCheck.Name = "mnu_ViewCrossCheck"
        Me.mnu_ViewCrossCheck.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewCrossCheck.Text = "Cross Check Exchanges"
        Me.mnu_ViewCrossCheck.Visible = False
        '
        'mnu_UniqueCalls
        '
        Me.mnu_UniqueCalls.Enabled = False
        Me.mnu_UniqueCalls.Name = "mnu_UniqueCalls"
        Me.mnu_UniqueCalls.Size = New System.Drawing.Size(233, 22)
        Me.mnu_UniqueCalls.Text = "Unique Calls not in master.dta"
        Me.mnu_UniqueCalls.Visible = False
        '
        'mnu_ViewNotes
        '
        Me.mnu_ViewNotes.Name = "mnu_ViewNotes"
        Me.mnu_ViewNotes.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewNotes.Text = "Notes"
        '
        'mnu_Statistics
        '
        Me.mnu_Statistics.Name = "mnu_Statistics"
        Me.mnu_Statistics.Size = New System.Drawing.Size(233, 22)
        Me.mnu_Statistics.Text = "Statistics"
        '
        'mnu_dash
        '
        Me.mnu_dash.Name = "mnu_dash"
        Me.mnu_dash.Size = New System.Drawing.Size(230, 6)
        '
        '_mnu_ShowArray_0
        '
        Me._mnu_ShowArray_0.Name = "_mnu_ShowArray_0"
        Me._mnu_ShowArray_0.Size = New System.Drawing.Size(233, 22)
        Me._mnu_ShowArray_0.Text = "Show Last 10 Spots"
        '
        '_mnu_ShowArray_1
        '
        Me._mnu_ShowArray_1.Name = "_mnu_ShowArray_1"
        Me._mnu_ShowArray_1.Size = New System.Drawing.Size(233, 22)
        Me._mnu_ShowArray_1.Text = "Show Buck/Telnet"
        '
        '_mnu_ShowArray_2
        '
        Me._mnu_ShowArray_2.Name = "_mnu_ShowArray_2"
        Me._mnu_ShowArray_2.Size = New System.Drawing.Size(233, 22)
        Me._mnu_ShowArray_2.Text = "Show Station"
        '
        '_mnu_ShowArray_3
        '
        Me._mnu_ShowArray_3.Name = "_mnu_ShowArray_3"
        Me._mnu_ShowArray_3.Size = New System.Drawing.Size(233, 22)
        Me._mnu_ShowArray_3.Text = "Show QSL/Telnet"
        '
        '_mnu_ShowArray_4
        '
        Me._mnu_ShowArray_4.Name = "_mnu_ShowArray_4"
        Me._mnu_ShowArray_4.Size = New System.Drawing.Size(233, 22)
        Me._mnu_ShowArray_4.Text = "Show Sunrise/Sunset"
        '
        '_mnu_ShowArray_5
        '
        Me._mnu_ShowArray_5.Name = "_mnu_ShowArray_5"
        Me._mnu_ShowArray_5.Size = New System.Drawing.Size(233, 22)
        Me._mnu_ShowArray_5.Text = "SH/DX Current Call or Spot"
        '
        'mnu_Dash2
        '
        Me.mnu_Dash2.Name = "mnu_Dash2"
        Me.mnu_Dash2.Size = New System.Drawing.Size(230, 6)
        '
        'mnu_ViewBuckInternet
        '
        Me.mnu_ViewBuckInternet.Name = "mnu_ViewBuckInternet"
        Me.mnu_ViewBuckInternet.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewBuckInternet.Text = "Show QRZ"
        '
        'mnu_ViewGoogle
        '
        Me.mnu_ViewGoogle.Name = "mnu_ViewGoogle"
        Me.mnu_ViewGoogle.Size = New System.Drawing.Size(233, 22)
        Me.mnu_ViewGoogle.Text = "Show Google"
        '
        'mnu_Dash16
        '
        Me.mnu_Dash16.Name = "mnu_Dash16"
        Me.mnu_Dash16.Size = New System.Drawing.Size(230, 6)
        '
        'ShowQuestionMark
        '
        Me.ShowQuestionMark.Checked = True
        Me.ShowQuestionMark.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowQuestionMark.Name = "ShowQuestionMark"
        Me.ShowQuestionMark.Size = New System.Drawing.Size(233, 22)
        Me.ShowQuestionMark.Text = "Show ? on Unmatched Calls"
        '
        'mnu_Tools
        '
        Me.mnu_Tools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ToolsRescoreContest, Me.mnu_ToolsRescoreLastNHours, Me.mnu_ReloadMasterDTA, Me.mnuToolTune, Me.mnu_ToolsDash1, Me.mnu_DownloadManualPdf, Me.mnu_DownloadCTYDAT, Me.mnu_LanguagePack, Me.mnu_ReloadCTYDAT, Me.mnu_ToolsAddCallToCountry, Me.mnu_ToolsBeacon, Me.mnu_dashT3, Me._mnu_ToolsUpdateCallHistory_0, Me._mnu_ToolsUpdateCallHistory_1, Me.mnu_dashT2, Me.UDCEditorToolStripMenuItem, Me.mnu_ToolsKeyStrokeRemapper, Me.ToolStripSeparator1, Me.mnu_TurnRotor, Me.mnu_StopRotor, Me.mnu_RebroadcastContestQsos, Me.mnu_ToolsPacketWindow, Me.mnu_ProgExecLogging, Me.mnu_ToolsSaveWindowPositions, Me.mnu_ToolsRestoreWindowPositions, Me.mnu_CheckForNewProgramVersion, Me.mnu_ToolsInstallSpecificVersion, Me.mnu_RadioCommandLogging, Me.SystemInformationToolStripMenuItem})
        Me.mnu_Tools.Name = "mnu_Tools"
        Me.mnu_Tools.Size = New System.Drawing.Size(47, 20)
        Me.mnu_Tools.Text = "Tools"
        '
        'mnu_ToolsRescoreContest
        '
        Me.mnu_ToolsRescoreContest.Name = "mnu_ToolsRescoreContest"
        Me.mnu_ToolsRescoreContest.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsRescoreContest.Text = "Rescore Current Contest"
        Me.mnu_ToolsRescoreContest.ToolTipText = "If you change or delete a contact use this to rescore the entire contest"
        '
        'mnu_ToolsRescoreLastNHours
        '
        Me.mnu_ToolsRescoreLastNHours.Name = "mnu_ToolsRescoreLastNHours"
        Me.mnu_ToolsRescoreLastNHours.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsRescoreLastNHours.Text = "Rescore last N Hours"
        Me.mnu_ToolsRescoreLastNHours.ToolTipText = "If you change or delete a contact, use this to rescore all the QSOs after that contact"
        '
        'mnu_ReloadMasterDTA
        '
        Me.mnu_ReloadMasterDTA.Name = "mnu_ReloadMasterDTA"
        Me.mnu_ReloadMasterDTA.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ReloadMasterDTA.Text = "Download and Install Latest Check Partial file (master.scp) (Internet)"
        Me.mnu_ReloadMasterDTA.ToolTipText = "Load master.dta from a file to the Admin database where it can be used by the Check window"
        '
        'mnuToolTune
        '
        Me.mnuToolTune.Checked = True
        Me.mnuToolTune.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToolTune.Name = "mnuToolTune"
        Me.mnuToolTune.Size = New System.Drawing.Size(430, 22)
        Me.mnuToolTune.Text = "Toggle Tune (CW mode)  Ctl+T"
        Me.mnuToolTune.ToolTipText = "Set your transmitter to tune mode.  Toggle or esc to exit tune mode. (not all radios)"
        '
        'mnu_ToolsDash1
        '
        Me.mnu_ToolsDash1.Name = "mnu_ToolsDash1"
        Me.mnu_ToolsDash1.Size = New System.Drawing.Size(427, 6)
        '
        'mnu_DownloadManualPdf
        '
        Me.mnu_DownloadManualPdf.Name = "mnu_DownloadManualPdf"
        Me.mnu_DownloadManualPdf.Size = New System.Drawing.Size(430, 22)
        Me.mnu_DownloadManualPdf.Text = "Download and install latest CYRETEC Logger pdf manual (Internet)"
        Me.mnu_DownloadManualPdf.ToolTipText = "Download the latest pdf version of the manual. We recommend reading documentation from the web site."
        '
        'mnu_DownloadCTYDAT
        '
        Me.mnu_DownloadCTYDAT.Name = "mnu_DownloadCTYDAT"
        Me.mnu_DownloadCTYDAT.Size = New System.Drawing.Size(430, 22)
        Me.mnu_DownloadCTYDAT.Text = "Download and install latest country file (wl_cty.dat) (Internet)"
        Me.mnu_DownloadCTYDAT.ToolTipText = "Automatically" & ChrW(&H200C) & " download cty.dat and import into the Admin database where it can be used to check the country for a callsign."
        '
        'mnu_LanguagePack
        '
        Me.mnu_LanguagePack.Name = "mnu_LanguagePack"
        Me.mnu_LanguagePack.Size = New System.Drawing.Size(430, 22)
        Me.mnu_LanguagePack.Text = "Download and install language pack (Internet)"
        '
        'mnu_ReloadCTYDAT
        '
        Me.mnu_ReloadCTYDAT.Name = "mnu_ReloadCTYDAT"
        Me.mnu_ReloadCTYDAT.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ReloadCTYDAT.Text = "Import country list from downloaded file"
        Me.mnu_ReloadCTYDAT.ToolTipText = "Import a local cty.dat file to the Admin database where it can be used to check the country for a callsign"
        '
        'mnu_ToolsAddCallToCountry
        '
        Me.mnu_ToolsAddCallToCountry.Name = "mnu_ToolsAddCallToCountry"
        Me.mnu_ToolsAddCallToCountry.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsAddCallToCountry.Text = "Add call to country"
        Me.mnu_ToolsAddCallToCountry.ToolTipText = "Used most often for ""TO"" callsigns.  Lets you make a particular call be treated as a certain country."
        '
        'mnu_ToolsBeacon
        '
        Me.mnu_ToolsBeacon.Name = "mnu_ToolsBeacon"
        Me.mnu_ToolsBeacon.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsBeacon.Text = "Tune to beacon for this band  (20m - 10m)"
        Me.mnu_ToolsBeacon.ToolTipText = "Toggles whether to show beacon callsigns in the status bar. Needs accurate time to be effective."
        '
        'mnu_dashT3
        '
        Me.mnu_dashT3.Name = "mnu_dashT3"
        Me.mnu_dashT3.Size = New System.Drawing.Size(427, 6)
        '
        '_mnu_ToolsUpdateCallHistory_0
        '
        Me._mnu_ToolsUpdateCallHistory_0.Name = "_mnu_ToolsUpdateCallHistory_0"
        Me._mnu_ToolsUpdateCallHistory_0.Size = New System.Drawing.Size(430, 22)
        Me._mnu_ToolsUpdateCallHistory_0.Text = "Update Call History with Current Log"
        Me._mnu_ToolsUpdateCallHistory_0.ToolTipText = "Put all the calls in your current log into the Admin database copy of call history."
        '
        '_mnu_ToolsUpdateCallHistory_1
        '
        Me._mnu_ToolsUpdateCallHistory_1.Name = "_mnu_ToolsUpdateCallHistory_1"
        Me._mnu_ToolsUpdateCallHistory_1.Size = New System.Drawing.Size(430, 22)
        Me._mnu_ToolsUpdateCallHistory_1.Text = "Clear Call History then Update with Current Log"
        Me._mnu_ToolsUpdateCallHistory_1.ToolTipText = "Same as above, but clear Admin call history first."
        '
        'mnu_dashT2
        '
        Me.mnu_dashT2.Name = "mnu_dashT2"
        Me.mnu_dashT2.Size = New System.Drawing.Size(427, 6)
        '
        'UDCEditorToolStripMenuItem
        '
        Me.UDCEditorToolStripMenuItem.Name = "UDCEditorToolStripMenuItem"
        Me.UDCEditorToolStripMenuItem.Size = New System.Drawing.Size(430, 22)
        Me.UDCEditorToolStripMenuItem.Text = "UDC Editor"
        Me.UDCEditorToolStripMenuItem.Visible = False
        '
        'mnu_ToolsKeyStrokeRemapper
        '
        Me.mnu_ToolsKeyStrokeRemapper.Name = "mnu_ToolsKeyStrokeRemapper"
        Me.mnu_ToolsKeyStrokeRemapper.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsKeyStrokeRemapper.Text = "Keyboard Key Remapper"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(427, 6)
        '
        'mnu_TurnRotor
        '
        Me.mnu_TurnRotor.Name = "mnu_TurnRotor"
        Me.mnu_TurnRotor.Size = New System.Drawing.Size(430, 22)
        Me.mnu_TurnRotor.Text = "Turn Rotor                                             Alt+J"
        Me.mnu_TurnRotor.ToolTipText = "Turn the rotor to the direction as computed by the program (country, grid, etc). Use Alt-L for long path."
        '
        'mnu_StopRotor
        '
        Me.mnu_StopRotor.Name = "mnu_StopRotor"
        Me.mnu_StopRotor.Size = New System.Drawing.Size(430, 22)
        Me.mnu_StopRotor.Text = "Stop Rotor                                             Ctrl+Alt+J"
        Me.mnu_StopRotor.ToolTipText = "Halt the rotor from turning."
        '
        'mnu_RebroadcastContestQsos
        '
        Me.mnu_RebroadcastContestQsos.Name = "mnu_RebroadcastContestQsos"
        Me.mnu_RebroadcastContestQsos.Size = New System.Drawing.Size(430, 22)
        Me.mnu_RebroadcastContestQsos.Text = "Rebroadcast all Contest QSO's to other Apps"
        '
        'mnu_ToolsPacketWindow
        '
        Me.mnu_ToolsPacketWindow.Name = "mnu_ToolsPacketWindow"
        Me.mnu_ToolsPacketWindow.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsPacketWindow.Text = "Telnet Window Tools"
        Me.mnu_ToolsPacketWindow.ToolTipText = "Opens the Filters tab of the Telnet window. "
        '
        'mnu_ProgExecLogging
        '
        Me.mnu_ProgExecLogging.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_TracingDisableAll, Me._mnu_ExecutionTracing, Me._mnu_PerformanceTracing, Me._mnu_SqlitePerformanceTracing, Me._mnu_SqliteQueryAnalysis, Me._mnu_NetworkTracing})
        Me.mnu_ProgExecLogging.Name = "mnu_ProgExecLogging"
        Me.mnu_ProgExecLogging.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ProgExecLogging.Text = "Program Execution Logging (Diagnostics folder)"
        Me.mnu_ProgExecLogging.ToolTipText = "Diagnostic tool. Only turn on upon direction of an CYRETEC+ developer. Serverely affects program performance when on."
        '
        '_mnu_TracingDisableAll
        '
        Me._mnu_TracingDisableAll.Name = "_mnu_TracingDisableAll"
        Me._mnu_TracingDisableAll.Size = New System.Drawing.Size(228, 22)
        Me._mnu_TracingDisableAll.Text = "Disable All"
        '
        '_mnu_ExecutionTracing
        '
        Me._mnu_ExecutionTracing.Name = "_mnu_ExecutionTracing"
        Me._mnu_ExecutionTracing.Size = New System.Drawing.Size(228, 22)
        Me._mnu_ExecutionTracing.Text = "Execution tracing"
        '
        '_mnu_PerformanceTracing
        '
        Me._mnu_PerformanceTracing.Name = "_mnu_PerformanceTracing"
        Me._mnu_PerformanceTracing.Size = New System.Drawing.Size(228, 22)
        Me._mnu_PerformanceTracing.Text = "Performance tracing"
        '
        '_mnu_SqlitePerformanceTracing
        '
        Me._mnu_SqlitePerformanceTracing.Name = "_mnu_SqlitePerformanceTracing"
        Me._mnu_SqlitePerformanceTracing.Size = New System.Drawing.Size(228, 22)
        Me._mnu_SqlitePerformanceTracing.Text = "Sqlite Performance tracing"
        '
        '_mnu_SqliteQueryAnalysis
        '
        Me._mnu_SqliteQueryAnalysis.Name = "_mnu_SqliteQueryAnalysis"
        Me._mnu_SqliteQueryAnalysis.Size = New System.Drawing.Size(228, 22)
        Me._mnu_SqliteQueryAnalysis.Text = "Sqlite Query analysis"
        '
        '_mnu_NetworkTracing
        '
        Me._mnu_NetworkTracing.Name = "_mnu_NetworkTracing"
        Me._mnu_NetworkTracing.Size = New System.Drawing.Size(228, 22)
        Me._mnu_NetworkTracing.Text = "Network tracing (UDP + TCP)"
        '
        'mnu_CheckForNewProgramVersion
        '
        Me.mnu_CheckForNewProgramVersion.Name = "mnu_CheckForNewProgramVersion"
        Me.mnu_CheckForNewProgramVersion.Size = New System.Drawing.Size(430, 22)
        Me.mnu_CheckForNewProgramVersion.Text = "Check for New Program Version and Install"
        Me.mnu_CheckForNewProgramVersion.ToolTipText = "Goes to the CYRETEC+ website to see if there is a new version"
        '
        'mnu_ToolsInstallSpecificVersion
        '
        Me.mnu_ToolsInstallSpecificVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ShowVersionInfo, Me.mnu_SpecificVersion1, Me.mnu_SpecificVersion2, Me.mnu_SpecificVersion3, Me.mnu_SpecificVersion4, Me.mnu_SpecificVersion5, Me.mnu_SpecificVersion6, Me.mnu_SpecificVersion7, Me.mnu_SpecificVersion8, Me.mnu_SpecificVersion9, Me.mnu_SpecificVersion10})
        Me.mnu_ToolsInstallSpecificVersion.Name = "mnu_ToolsInstallSpecificVersion"
        Me.mnu_ToolsInstallSpecificVersion.Size = New System.Drawing.Size(430, 22)
        Me.mnu_ToolsInstallSpecificVersion.Text = "Install Specific Program Version"
        '
        'mnu_ShowVersionInfo
        '
        Me.mnu_ShowVersionInfo.Name = "mnu_ShowVersionInfo"
        Me.mnu_ShowVersionInfo.Size = New System.Drawing.Size(211, 22)
        Me.mnu_ShowVersionInfo.Text = "Show Release Information"
        '
        'mnu_SpecificVersion1
        '
        Me.mnu_SpecificVersion1.Name = "mnu_SpecificVersion1"
        Me.mnu_SpecificVersion1.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion1.Text = "1:"
        '
        'mnu_SpecificVersion2
        '
        Me.mnu_SpecificVersion2.Name = "mnu_SpecificVersion2"
        Me.mnu_SpecificVersion2.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion2.Text = "2:"
        '
        'mnu_SpecificVersion3
        '
        Me.mnu_SpecificVersion3.Name = "mnu_SpecificVersion3"
        Me.mnu_SpecificVersion3.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion3.Text = "3:"
        '
        'mnu_SpecificVersion4
        '
        Me.mnu_SpecificVersion4.Name = "mnu_SpecificVersion4"
        Me.mnu_SpecificVersion4.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion4.Text = "4:"
        '
        'mnu_SpecificVersion5
        '
        Me.mnu_SpecificVersion5.Name = "mnu_SpecificVersion5"
        Me.mnu_SpecificVersion5.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion5.Text = "5:"
        '
        'mnu_SpecificVersion6
        '
        Me.mnu_SpecificVersion6.Name = "mnu_SpecificVersion6"
        Me.mnu_SpecificVersion6.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion6.Text = "6:"
        '
        'mnu_SpecificVersion7
        '
        Me.mnu_SpecificVersion7.Name = "mnu_SpecificVersion7"
        Me.mnu_SpecificVersion7.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion7.Text = "7:"
        '
        'mnu_SpecificVersion8
        '
        Me.mnu_SpecificVersion8.Name = "mnu_SpecificVersion8"
        Me.mnu_SpecificVersion8.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion8.Text = "8:"
        '
        'mnu_SpecificVersion9
        '
        Me.mnu_SpecificVersion9.Name = "mnu_SpecificVersion9"
        Me.mnu_SpecificVersion9.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion9.Text = "9:"
        '
        'mnu_SpecificVersion10
        '
        Me.mnu_SpecificVersion10.Name = "mnu_SpecificVersion10"
        Me.mnu_SpecificVersion10.Size = New System.Drawing.Size(211, 22)
        Me.mnu_SpecificVersion10.Text = "10:"
        '
        'mnu_RadioCommandLogging
        '
        Me.mnu_RadioCommandLogging.AutoSize = False
        Me.mnu_RadioCommandLogging.CheckOnClick = True
        Me.mnu_RadioCommandLogging.Name = "mnu_RadioCommandLogging"
        Me.mnu_RadioCommandLogging.Size = New System.Drawing.Size(430, 22)
        Me.mnu_RadioCommandLogging.Text = "Radio Command Logging  (Developer Debugging)"
        '
        'SystemInformationToolStripMenuItem
        '
        Me.SystemInformationToolStripMenuItem.Name = "SystemInformationToolStripMenuItem"
        Me.SystemInformationToolStripMenuItem.Size = New System.Drawing.Size(430, 22)
        Me.SystemInformationToolStripMenuItem.Text = "System Information"
        '
        'DevTools
        '
        Me.DevTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdminDBToolStripMenuItem, Me.DXLogDBToolStripMenuItem, Me.PacketDBToolStripMenuItem, Me.SerialPortMonitor, Me.PauseToolStripMenuItem, Me.CreateNewDBToolStripMenuItem, Me.SuperPartialCheckTestFormToolStripMenuItem, Me.TestQSOEntryToolStripMenuItem, Me.TestRuntimeErrorFormToolStripMenuItem, Me.EnableSqliteDBProfilingToolStripMenuItem, Me.ExperimentalDIWindowToolStripMenuItem, Me.TestForAsyncTCPClientToolStripMenuItem, Me.TestForMAPIClientToolStripMenuItem, Me.EnableCQMySpotGeneratorToolStripMenuItem, Me.StopMyCQSpotGeneratorToolStripMenuItem, Me.ShowWSJTJTDXUDPMMessages, Me.TestADIF})
        Me.DevTools.Name = "DevTools"
        Me.DevTools.Size = New System.Drawing.Size(121, 20)
        Me.DevTools.Text = "Development Tools"
        '
        'AdminDBToolStripMenuItem
        '
        Me.AdminDBToolStripMenuItem.Name = "AdminDBToolStripMenuItem"
        Me.AdminDBToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.AdminDBToolStripMenuItem.Text = "Admin DB"
        '
        'DXLogDBToolStripMenuItem
        '
        Me.DXLogDBToolStripMenuItem.Name = "DXLogDBToolStripMenuItem"
        Me.DXLogDBToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.DXLogDBToolStripMenuItem.Text = "DXLog DB"
        '
        'PacketDBToolStripMenuItem
        '
        Me.PacketDBToolStripMenuItem.Name = "PacketDBToolStripMenuItem"
        Me.PacketDBToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.PacketDBToolStripMenuItem.Text = "Packet DB"
        '
        'SerialPortMonitor
        '
        Me.SerialPortMonitor.Name = "SerialPortMonitor"
        Me.SerialPortMonitor.Size = New System.Drawing.Size(275, 22)
        Me.SerialPortMonitor.Text = "Serial Port Monitor"
        '
        'PauseToolStripMenuItem
        '
        Me.PauseToolStripMenuItem.Name = "PauseToolStripMenuItem"
        Me.PauseToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.PauseToolStripMenuItem.Text = "Pause"
        '
        'CreateNewDBToolStripMenuItem
        '
        Me.CreateNewDBToolStripMenuItem.Name = "CreateNewDBToolStripMenuItem"
        Me.CreateNewDBToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.CreateNewDBToolStripMenuItem.Text = "Create New Databases from ham.mdb"
        '
        'SuperPartialCheckTestFormToolStripMenuItem
        '
        Me.SuperPartialCheckTestFormToolStripMenuItem.Name = "SuperPartialCheckTestFormToolStripMenuItem"
        Me.SuperPartialCheckTestFormToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.SuperPartialCheckTestFormToolStripMenuItem.Text = "SCP performance test form"
        '
        'TestQSOEntryToolStripMenuItem
        '
        Me.TestQSOEntryToolStripMenuItem.Name = "TestQSOEntryToolStripMenuItem"
        Me.TestQSOEntryToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.TestQSOEntryToolStripMenuItem.Text = "Test QSO Entry"
        '
        'TestRuntimeErrorFormToolStripMenuItem
        '
        Me.TestRuntimeErrorFormToolStripMenuItem.Name = "TestRuntimeErrorFormToolStripMenuItem"
        Me.TestRuntimeErrorFormToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.TestRuntimeErrorFormToolStripMenuItem.Text = "Test Runtime Error Form"
        '
        'EnableSqliteDBProfilingToolStripMenuItem
        '
        Me.EnableSqliteDBProfilingToolStripMenuItem.Name = "EnableSqliteDBProfilingToolStripMenuItem"
        Me.EnableSqliteDBProfilingToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.EnableSqliteDBProfilingToolStripMenuItem.Text = "Toggle Sqlite DB profiling"
        '
        'ExperimentalDIWindowToolStripMenuItem
        '
        Me.ExperimentalDIWindowToolStripMenuItem.Name = "ExperimentalDIWindowToolStripMenuItem"
        Me.ExperimentalDIWindowToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.ExperimentalDIWindowToolStripMenuItem.Text = "Experimental DI Window"
        '
        'TestForAsyncTCPClientToolStripMenuItem
        '
        Me.TestForAsyncTCPClientToolStripMenuItem.Name = "TestForAsyncTCPClientToolStripMenuItem"
        Me.TestForAsyncTCPClientToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.TestForAsyncTCPClientToolStripMenuItem.Text = "Test for async TCPClient"
        '
        'TestForMAPIClientToolStripMenuItem
        '
        Me.TestForMAPIClientToolStripMenuItem.Name = "TestForMAPIClientToolStripMenuItem"
        Me.TestForMAPIClientToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.TestForMAPIClientToolStripMenuItem.Text = "Test for MAPI client"
        '
        'EnableCQMySpotGeneratorToolStripMenuItem
        '
        Me.EnableCQMySpotGeneratorToolStripMenuItem.Name = "EnableCQMySpotGeneratorToolStripMenuItem"
        Me.EnableCQMySpotGeneratorToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.EnableCQMySpotGeneratorToolStripMenuItem.Text = "Start My CQ Spots Generator"
        '
        'StopMyCQSpotGeneratorToolStripMenuItem
        '
        Me.StopMyCQSpotGeneratorToolStripMenuItem.Name = "StopMyCQSpotGeneratorToolStripMenuItem"
        Me.StopMyCQSpotGeneratorToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.StopMyCQSpotGeneratorToolStripMenuItem.Text = "Stop My CQ Spots Generator"
        '
        'ShowWSJTJTDXUDPMMessages
        '
        Me.ShowWSJTJTDXUDPMMessages.Name = "ShowWSJTJTDXUDPMMessages"
        Me.ShowWSJTJTDXUDPMMessages.Size = New System.Drawing.Size(275, 22)
        Me.ShowWSJTJTDXUDPMMessages.Text = "Show WSJT/JTDX UDP Messages"
        '
        'TestADIF
        '
        Me.TestADIF.Name = "TestADIF"
        Me.TestADIF.Size = New System.Drawing.Size(275, 22)
        Me.TestADIF.Text = "Test ADIF Import"
        '
        'lbl_Split
        '
        Me.lbl_Split.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Split.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Split.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Split.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_Split.Location = New System.Drawing.Point(366, 68)
        Me.lbl_Split.Name = "lbl_Split"
        Me.lbl_Split.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Split.Size = New System.Drawing.Size(39, 34)
        Me.lbl_Split.TabIndex = 89
        Me.lbl_Split.Text = "Split"
        Me.lbl_Split.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lbl_Split.Visible = False
        '
        'FunctionKeyLayoutPanel
        '
        Me.FunctionKeyLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FunctionKeyLayoutPanel.ColumnCount = 6
        Me.FunctionKeyLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.FunctionKeyLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.FunctionKeyLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.FunctionKeyLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.FunctionKeyLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.FunctionKeyLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_9, 3, 1)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_8, 2, 1)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_11, 5, 1)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_10, 4, 1)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_7, 1, 1)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_6, 0, 1)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_5, 5, 0)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_4, 4, 0)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_3, 3, 0)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_2, 2, 0)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_1, 1, 0)
        Me.FunctionKeyLayoutPanel.Controls.Add(Me._sendBtn_0, 0, 0)
        Me.FunctionKeyLayoutPanel.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.FunctionKeyLayoutPanel.Location = New System.Drawing.Point(5, 111)
        Me.FunctionKeyLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.FunctionKeyLayoutPanel.Name = "FunctionKeyLayoutPanel"
        Me.FunctionKeyLayoutPanel.RowCount = 2
        Me.FunctionKeyLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 49.99999!))
        Me.FunctionKeyLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.00001!))
        Me.FunctionKeyLayoutPanel.Size = New System.Drawing.Size(350, 46)
        Me.FunctionKeyLayoutPanel.TabIndex = 95
        '
        'ButtonsLayoutPanel
        '
        Me.ButtonsLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ButtonsLayoutPanel.ColumnCount = 8
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 23.0!))
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ButtonsLayoutPanel.Controls.Add(Me.btn_stop, 0, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.Store, 5, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.EditBtn, 3, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.Wipe, 1, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.QRZ, 7, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.SpotIt, 6, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.LogIt, 2, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.Mark, 4, 0)
        Me.ButtonsLayoutPanel.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.ButtonsLayoutPanel.Location = New System.Drawing.Point(5, 170)
        Me.ButtonsLayoutPanel.Name = "ButtonsLayoutPanel"
        Me.ButtonsLayoutPanel.RowCount = 1
        Me.ButtonsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonsLayoutPanel.Size = New System.Drawing.Size(349, 24)
        Me.ButtonsLayoutPanel.TabIndex = 96
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 369)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(680, 37)
        Me.StatusStrip1.TabIndex = 97
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 32)
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.AutoSize = False
        Me.ToolStripStatusLabel2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(119, 32)
        Me.ToolStripStatusLabel2.Text = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(546, 32)
        Me.ToolStripStatusLabel3.Spring = True
        Me.ToolStripStatusLabel3.Text = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Dot_Running_CW_LayoutPanel
        '
        Me.Dot_Running_CW_LayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Dot_Running_CW_LayoutPanel.ColumnCount = 7
        Me.Dot_Running_CW_LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.Dot_Running_CW_LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.Dot_Running_CW_LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.Dot_Running_CW_LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.Dot_Running_CW_LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.Dot_Running_CW_LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.Dot_Running_CW_LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.Dot_Running_CW_LayoutPanel.Controls.Add(Me.Reddot, 0, 0)
        Me.Dot_Running_CW_LayoutPanel.Controls.Add(Me.Greendot, 0, 0)
        Me.Dot_Running_CW_LayoutPanel.Controls.Add(Me.RepeatIcon1, 5, 0)
        Me.Dot_Running_CW_LayoutPanel.Controls.Add(Me.btnRun, 2, 0)
        Me.Dot_Running_CW_LayoutPanel.Controls.Add(Me.btnSP, 3, 0)
        Me.Dot_Running_CW_LayoutPanel.Controls.Add(Me.CWSpeed, 4, 0)
        Me.Dot_Running_CW_LayoutPanel.Controls.Add(Me.lbl_SplitDupeQtc, 6, 0)
        Me.Dot_Running_CW_LayoutPanel.Location = New System.Drawing.Point(5, 76)
        Me.Dot_Running_CW_LayoutPanel.Name = "Dot_Running_CW_LayoutPanel"
        Me.Dot_Running_CW_LayoutPanel.RowCount = 2
        Me.Dot_Running_CW_LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Dot_Running_CW_LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Dot_Running_CW_LayoutPanel.Size = New System.Drawing.Size(318, 26)
        Me.Dot_Running_CW_LayoutPanel.TabIndex = 99
        '
        'Reddot
        '
        Me.Reddot.BackColor = System.Drawing.SystemColors.Control
        Me.Reddot.Cursor = System.Windows.Forms.Cursors.Default
        Me.Reddot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Reddot.Font = New System.Drawing.Font("Wingdings", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Reddot.ForeColor = System.Drawing.Color.Red
        Me.Reddot.Location = New System.Drawing.Point(3, 0)
        Me.Reddot.Name = "Reddot"
        Me.Reddot.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Reddot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Reddot.Size = New System.Drawing.Size(21, 26)
        Me.Reddot.TabIndex = 104
        Me.Reddot.Text = "l"
        Me.ToolTip1.SetToolTip(Me.Reddot, "TX Focus")
        '
        'RepeatIcon1
        '
        Me.RepeatIcon1.AutoSize = True
        Me.RepeatIcon1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.RepeatIcon1.ForeColor = System.Drawing.Color.Blue
        Me.RepeatIcon1.Location = New System.Drawing.Point(214, 0)
        Me.RepeatIcon1.Name = "RepeatIcon1"
        Me.RepeatIcon1.Size = New System.Drawing.Size(39, 26)
        Me.RepeatIcon1.TabIndex = 102
        Me.RepeatIcon1.Text = "P"
        Me.ToolTip1.SetToolTip(Me.RepeatIcon1, "If visible, indicates you are in repeat CQ mode.")
        '
        'btnRun
        '
        Me.btnRun.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.btnRun.AutoCheck = False
        Me.btnRun.AutoSize = True
        Me.btnRun.Location = New System.Drawing.Point(65, 3)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(45, 20)
        Me.btnRun.TabIndex = 105
        Me.btnRun.Text = "Run"
        Me.ToolTip1.SetToolTip(Me.btnRun, "Running mode, affects ESM & local spotting behavior")
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'btnSP
        '
        Me.btnSP.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnSP.AutoCheck = False
        Me.btnSP.AutoSize = True
        Me.btnSP.Location = New System.Drawing.Point(116, 3)
        Me.btnSP.Name = "btnSP"
        Me.btnSP.Size = New System.Drawing.Size(45, 20)
        Me.btnSP.TabIndex = 106
        Me.btnSP.Text = "S&&P"
        Me.ToolTip1.SetToolTip(Me.btnSP, "S&P mode, affects ESM & local spotting behavior")
        Me.btnSP.UseVisualStyleBackColor = True
        '
        'CWSpeed
        '
        Me.CWSpeed.AccessibleName = "CW Speed"
        Me.CWSpeed.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CWSpeed.AutoSize = True
        Me.CWSpeed.Location = New System.Drawing.Point(167, 3)
        Me.CWSpeed.Name = "CWSpeed"
        Me.CWSpeed.Size = New System.Drawing.Size(41, 20)
        Me.CWSpeed.TabIndex = 107
        Me.CWSpeed.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CWSpeed, "CW Speed")
        '
        'lbl_SplitDupeQtc
        '
        Me.lbl_SplitDupeQtc.AutoSize = True
        Me.lbl_SplitDupeQtc.Location = New System.Drawing.Point(256, 0)
        Me.lbl_SplitDupeQtc.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_SplitDupeQtc.Name = "lbl_SplitDupeQtc"
        Me.lbl_SplitDupeQtc.Size = New System.Drawing.Size(62, 13)
        Me.lbl_SplitDupeQtc.TabIndex = 87
        Me.lbl_SplitDupeQtc.Text = "DUPE/Split"
        '
        'RepeatMode
        '
        Me.RepeatMode.BackColor = System.Drawing.Color.Transparent
        Me.RepeatMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.RepeatMode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RepeatMode.ForeColor = System.Drawing.Color.White
        Me.RepeatMode.Location = New System.Drawing.Point(324, 208)
        Me.RepeatMode.Name = "RepeatMode"
        Me.RepeatMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RepeatMode.Size = New System.Drawing.Size(7, 14)
        Me.RepeatMode.TabIndex = 101
        Me.RepeatMode.Text = "R"
        Me.RepeatMode.Visible = False
        '
        'OKCall
        '
        Me.OKCall.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OKCall.BackColor = System.Drawing.Color.White
        Me.OKCall.Font = New System.Drawing.Font("Wingdings", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.OKCall.Location = New System.Drawing.Point(19, 47)
        Me.OKCall.Margin = New System.Windows.Forms.Padding(0)
        Me.OKCall.Name = "OKCall"
        Me.OKCall.Size = New System.Drawing.Size(30, 20)
        Me.OKCall.TabIndex = 104
        Me.OKCall.Text = "ü"
        Me.OKCall.Visible = False
        '
        'OKExch
        '
        Me.OKExch.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OKExch.BackColor = System.Drawing.Color.White
        Me.OKExch.Font = New System.Drawing.Font("Wingdings", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.OKExch.Location = New System.Drawing.Point(19, 47)
        Me.OKExch.Margin = New System.Windows.Forms.Padding(0)
        Me.OKExch.Name = "OKExch"
        Me.OKExch.Size = New System.Drawing.Size(30, 20)
        Me.OKExch.TabIndex = 104
        Me.OKExch.Text = "ü"
        Me.OKExch.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 3000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'EntryWindowIdentifier
        '
        Me.EntryWindowIdentifier.AutoSize = True
        Me.EntryWindowIdentifier.Location = New System.Drawing.Point(600, 43)
        Me.EntryWindowIdentifier.Name = "EntryWindowIdentifier"
        Me.EntryWindowIdentifier.Size = New System.Drawing.Size(76, 13)
        Me.EntryWindowIdentifier.TabIndex = 105
        Me.EntryWindowIdentifier.Text = "EntryWindow1"
        '
        'TimeBox
        '
        Me.TimeBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.TimeBox.AutoSize = True
        Me.TimeBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TimeBox.Location = New System.Drawing.Point(580, 25)
        Me.TimeBox.Margin = New System.Windows.Forms.Padding(0)
        Me.TimeBox.MinimumSize = New System.Drawing.Size(100, 19)
        Me.TimeBox.Name = "TimeBox"
        Me.TimeBox.Size = New System.Drawing.Size(100, 19)
        Me.TimeBox.TabIndex = 106
        Me.TimeBox.Text = "GMT TIME"
        Me.TimeBox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CalFrame
        '
        Me.CalFrame.Controls.Add(Me.CallSign)
        Me.CalFrame.Location = New System.Drawing.Point(8, 33)
        Me.CalFrame.Name = "CalFrame"
        Me.CalFrame.Size = New System.Drawing.Size(112, 28)
        Me.CalFrame.TabIndex = 100
        Me.CalFrame.TabStop = False
        '
        'CallSign
        '
        Me.CallSign.AcceptsReturn = True
        Me.CallSign.AccessibleDescription = ""
        Me.CallSign.AccessibleName = "Call"
        Me.CallSign.BackColor = System.Drawing.SystemColors.Window
        Me.CallSign.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CallSign.ContextMenuStrip = Me.LayoutMenuStrip
        Me.CallSign.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CallSign.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CallSign.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CallSign.Location = New System.Drawing.Point(4, 3)
        Me.CallSign.MaxLength = 15
        Me.CallSign.Name = "CallSign"
        Me.CallSign.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CallSign.Size = New System.Drawing.Size(111, 18)
        Me.CallSign.TabIndex = 77
        '
        'DXLOGFrame
        '
        Me.DXLOGFrame.BackColor = System.Drawing.SystemColors.Control
        Me.DXLOGFrame.ContextMenuStrip = Me.LayoutMenuStrip
        Me.DXLOGFrame.Controls.Add(Me.GridSquareText)
        Me.DXLOGFrame.Controls.Add(Me.RCVText)
        Me.DXLOGFrame.Controls.Add(Me.SNTText)
        Me.DXLOGFrame.Controls.Add(Me.RcvNrText)
        Me.DXLOGFrame.Controls.Add(Me.SSExchange)
        Me.DXLOGFrame.Controls.Add(Me.SectionText)
        Me.DXLOGFrame.Controls.Add(Me.Exchange1Text)
        Me.DXLOGFrame.Controls.Add(Me.SntNrText)
        Me.DXLOGFrame.Controls.Add(Me.CQZoneText)
        Me.DXLOGFrame.Controls.Add(Me.NameText)
        Me.DXLOGFrame.Controls.Add(Me.PowerText)
        Me.DXLOGFrame.Controls.Add(Me.CommentText)
        Me.DXLOGFrame.Controls.Add(Me.MiscText)
        Me.DXLOGFrame.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DXLOGFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DXLOGFrame.Location = New System.Drawing.Point(123, 25)
        Me.DXLOGFrame.Name = "DXLOGFrame"
        Me.DXLOGFrame.Padding = New System.Windows.Forms.Padding(0)
        Me.DXLOGFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DXLOGFrame.Size = New System.Drawing.Size(237, 45)
        Me.DXLOGFrame.TabIndex = 58
        Me.DXLOGFrame.TabStop = False
        '
        'GridSquareText
        '
        Me.GridSquareText.AcceptsReturn = True
        Me.GridSquareText.AccessibleName = "Grid Square"
        Me.GridSquareText.BackColor = System.Drawing.SystemColors.Window
        Me.GridSquareText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GridSquareText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GridSquareText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GridSquareText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridSquareText.Location = New System.Drawing.Point(131, 173)
        Me.GridSquareText.MaxLength = 6
        Me.GridSquareText.Name = "GridSquareText"
        Me.GridSquareText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GridSquareText.Size = New System.Drawing.Size(54, 18)
        Me.GridSquareText.TabIndex = 39
        Me.GridSquareText.Visible = False
        '
        'RCVText
        '
        Me.RCVText.AcceptsReturn = True
        Me.RCVText.AccessibleName = "Received RST"
        Me.RCVText.BackColor = System.Drawing.SystemColors.Window
        Me.RCVText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RCVText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.RCVText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RCVText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RCVText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RCVText.Location = New System.Drawing.Point(43, -20)
        Me.RCVText.MaxLength = 15
        Me.RCVText.Name = "RCVText"
        Me.RCVText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RCVText.Size = New System.Drawing.Size(30, 18)
        Me.RCVText.TabIndex = 4
        Me.RCVText.Visible = False
        '
        'SNTText
        '
        Me.SNTText.AcceptsReturn = True
        Me.SNTText.AccessibleName = "Sent RST"
        Me.SNTText.BackColor = System.Drawing.SystemColors.Window
        Me.SNTText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SNTText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.SNTText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SNTText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SNTText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SNTText.Location = New System.Drawing.Point(8, 11)
        Me.SNTText.MaxLength = 0
        Me.SNTText.Name = "SNTText"
        Me.SNTText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SNTText.Size = New System.Drawing.Size(30, 18)
        Me.SNTText.TabIndex = 3
        Me.SNTText.Visible = False
        '
        'RcvNrText
        '
        Me.RcvNrText.AcceptsReturn = True
        Me.RcvNrText.AccessibleName = "Received Number"
        Me.RcvNrText.BackColor = System.Drawing.SystemColors.Window
        Me.RcvNrText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RcvNrText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.RcvNrText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RcvNrText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RcvNrText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RcvNrText.Location = New System.Drawing.Point(122, 98)
        Me.RcvNrText.MaxLength = 5
        Me.RcvNrText.Name = "RcvNrText"
        Me.RcvNrText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RcvNrText.Size = New System.Drawing.Size(42, 18)
        Me.RcvNrText.TabIndex = 22
        Me.RcvNrText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SSExchange
        '
        Me.SSExchange.AcceptsReturn = True
        Me.SSExchange.AccessibleName = "SS Exchange"
        Me.SSExchange.BackColor = System.Drawing.SystemColors.Window
        Me.SSExchange.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SSExchange.ContextMenuStrip = Me.LayoutMenuStrip
        Me.SSExchange.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SSExchange.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSExchange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SSExchange.Location = New System.Drawing.Point(35, 76)
        Me.SSExchange.MaxLength = 0
        Me.SSExchange.Name = "SSExchange"
        Me.SSExchange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SSExchange.Size = New System.Drawing.Size(153, 18)
        Me.SSExchange.TabIndex = 31
        Me.SSExchange.Visible = False
        '
        'SectionText
        '
        Me.SectionText.AcceptsReturn = True
        Me.SectionText.AccessibleName = "Section"
        Me.SectionText.BackColor = System.Drawing.SystemColors.Window
        Me.SectionText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SectionText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.SectionText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SectionText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SectionText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SectionText.Location = New System.Drawing.Point(51, 128)
        Me.SectionText.MaxLength = 8
        Me.SectionText.Name = "SectionText"
        Me.SectionText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SectionText.Size = New System.Drawing.Size(41, 18)
        Me.SectionText.TabIndex = 30
        '
        'Exchange1Text
        '
        Me.Exchange1Text.AcceptsReturn = True
        Me.Exchange1Text.AccessibleName = "Exchange"
        Me.Exchange1Text.BackColor = System.Drawing.SystemColors.Window
        Me.Exchange1Text.ContextMenuStrip = Me.LayoutMenuStrip
        Me.Exchange1Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Exchange1Text.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exchange1Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Exchange1Text.Location = New System.Drawing.Point(7, 128)
        Me.Exchange1Text.MaxLength = 30
        Me.Exchange1Text.Name = "Exchange1Text"
        Me.Exchange1Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exchange1Text.Size = New System.Drawing.Size(41, 25)
        Me.Exchange1Text.TabIndex = 29
        '
        'SntNrText
        '
        Me.SntNrText.AcceptsReturn = True
        Me.SntNrText.BackColor = System.Drawing.SystemColors.Window
        Me.SntNrText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SntNrText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SntNrText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SntNrText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SntNrText.Location = New System.Drawing.Point(77, 98)
        Me.SntNrText.MaxLength = 5
        Me.SntNrText.Name = "SntNrText"
        Me.SntNrText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SntNrText.Size = New System.Drawing.Size(42, 18)
        Me.SntNrText.TabIndex = 24
        Me.SntNrText.TabStop = False
        Me.SntNrText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CQZoneText
        '
        Me.CQZoneText.AcceptsReturn = True
        Me.CQZoneText.AccessibleName = "Zone"
        Me.CQZoneText.BackColor = System.Drawing.SystemColors.Window
        Me.CQZoneText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CQZoneText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.CQZoneText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CQZoneText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CQZoneText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CQZoneText.Location = New System.Drawing.Point(61, 11)
        Me.CQZoneText.MaxLength = 0
        Me.CQZoneText.Name = "CQZoneText"
        Me.CQZoneText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CQZoneText.Size = New System.Drawing.Size(29, 18)
        Me.CQZoneText.TabIndex = 32
        Me.CQZoneText.Visible = False
        '
        'NameText
        '
        Me.NameText.AcceptsReturn = True
        Me.NameText.AccessibleName = "Name"
        Me.NameText.BackColor = System.Drawing.SystemColors.Window
        Me.NameText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NameText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.NameText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NameText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NameText.Location = New System.Drawing.Point(107, 11)
        Me.NameText.MaxLength = 20
        Me.NameText.Name = "NameText"
        Me.NameText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NameText.Size = New System.Drawing.Size(57, 18)
        Me.NameText.TabIndex = 26
        Me.NameText.Visible = False
        '
        'PowerText
        '
        Me.PowerText.AcceptsReturn = True
        Me.PowerText.AccessibleName = "Power"
        Me.PowerText.BackColor = System.Drawing.SystemColors.Window
        Me.PowerText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PowerText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.PowerText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PowerText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PowerText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PowerText.Location = New System.Drawing.Point(67, 173)
        Me.PowerText.MaxLength = 0
        Me.PowerText.Name = "PowerText"
        Me.PowerText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PowerText.Size = New System.Drawing.Size(40, 18)
        Me.PowerText.TabIndex = 5
        '
        'CommentText
        '
        Me.CommentText.AcceptsReturn = True
        Me.CommentText.AccessibleName = "Comment"
        Me.CommentText.BackColor = System.Drawing.SystemColors.Window
        Me.CommentText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CommentText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.CommentText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CommentText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommentText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CommentText.Location = New System.Drawing.Point(123, -20)
        Me.CommentText.MaxLength = 60
        Me.CommentText.Name = "CommentText"
        Me.CommentText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommentText.Size = New System.Drawing.Size(113, 18)
        Me.CommentText.TabIndex = 40
        Me.CommentText.Visible = False
        '
        'MiscText
        '
        Me.MiscText.AcceptsReturn = True
        Me.MiscText.AccessibleName = "Miscellaneous"
        Me.MiscText.BackColor = System.Drawing.SystemColors.Window
        Me.MiscText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MiscText.ContextMenuStrip = Me.LayoutMenuStrip
        Me.MiscText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MiscText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MiscText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MiscText.Location = New System.Drawing.Point(123, -20)
        Me.MiscText.MaxLength = 20
        Me.MiscText.Name = "MiscText"
        Me.MiscText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MiscText.Size = New System.Drawing.Size(113, 18)
        Me.MiscText.TabIndex = 2
        Me.MiscText.Visible = False
        '
        'EntryWindowRadioInfo
        '
        Me.EntryWindowRadioInfo.AutoSize = True
        Me.EntryWindowRadioInfo.Location = New System.Drawing.Point(600, 61)
        Me.EntryWindowRadioInfo.Name = "EntryWindowRadioInfo"
        Me.EntryWindowRadioInfo.Size = New System.Drawing.Size(128, 13)
        Me.EntryWindowRadioInfo.TabIndex = 107
        Me.EntryWindowRadioInfo.Text = "<RadioInfo></RadioInfo>"
        '
        'AntBox
        '
        Me.AntBox.AutoSize = True
        Me.AntBox.Location = New System.Drawing.Point(515, 146)
        Me.AntBox.Name = "AntBox"
        Me.AntBox.Size = New System.Drawing.Size(23, 13)
        Me.AntBox.TabIndex = 108
        Me.AntBox.Text = "Ant"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(129, 287)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 23)
        Me.ProgressBar1.TabIndex = 109
        Me.ProgressBar1.Visible = False
        '
        'EntryWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 406)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.AntBox)
        Me.Controls.Add(Me.EntryWindowRadioInfo)
        Me.Controls.Add(Me.TimeBox)
        Me.Controls.Add(Me.EntryWindowIdentifier)
        Me.Controls.Add(Me.OKCall)
        Me.Controls.Add(Me.OKExch)
        Me.Controls.Add(Me.RunBox)
        Me.Controls.Add(Me.RepeatMode)
        Me.Controls.Add(Me.CalFrame)
        Me.Controls.Add(Me.Dot_Running_CW_LayoutPanel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ButtonsLayoutPanel)
        Me.Controls.Add(Me.FunctionKeyLayoutPanel)
        Me.Controls.Add(Me.RotorInterface)
        Me.Controls.Add(Me.UserInfo)
        Me.Controls.Add(Me.QTCinfo)
        Me.Controls.Add(Me.lbl_QTC)
        Me.Controls.Add(Me.RunLabel)
        Me.Controls.Add(Me.lbl_Dupe)
        Me.Controls.Add(Me.BearingInfo)
        Me.Controls.Add(Me.Prompt)
        Me.Controls.Add(Me.DXLOGFrame)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.lbl_Split)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "EntryWindow"
        Me.Text = "CYRETEC Logger"
        Me.LayoutMenuStrip.ResumeLayout(False)
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.FunctionKeyLayoutPanel.ResumeLayout(False)
        Me.FunctionKeyLayoutPanel.PerformLayout()
        Me.ButtonsLayoutPanel.ResumeLayout(False)
        Me.ButtonsLayoutPanel.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Dot_Running_CW_LayoutPanel.ResumeLayout(False)
        Me.Dot_Running_CW_LayoutPanel.PerformLayout()
        CType(Me.CWSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CalFrame.ResumeLayout(False)
        Me.CalFrame.PerformLayout()
        Me.DXLOGFrame.ResumeLayout(False)
        Me.DXLOGFrame.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents mnu_ToolResetSerialNumbers As ToolStripMenuItem
    Private WithEvents mnu_dash993 As ToolStripSeparator
    Private WithEvents mnu_ToolsShowMultiopConnections As ToolStripMenuItem
    Private WithEvents mnu_ConfigResyncLogs As ToolStripMenuItem
    Private WithEvents mnu_dash994 As ToolStripSeparator
    Private WithEvents mnu_ConfigResyncLogsNumHours As ToolStripMenuItem
    Private WithEvents mnu_ToolsLogQsAtAllStations As ToolStripMenuItem
    Private WithEvents mnu_ToolsRescoreLastNHours2 As ToolStripMenuItem
    Private WithEvents mnu_ToolsSetPassFrequency As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_5 As ToolStripMenuItem
    Private WithEvents mnu_ToolsTimeSync As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_6 As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_4 As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_7 As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_8 As ToolStripMenuItem
    Private WithEvents mnu_ConfigTraceMultiUserMessages As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_9 As ToolStripMenuItem
    Private WithEvents mnu_ToolsChangeQSOParty As ToolStripMenuItem
    Private WithEvents _mnu_ConfigForceStopTransmitting_0 As ToolStripMenuItem
    Private WithEvents mnu_SO2R As ToolStripMenuItem
    Private WithEvents _mnu_DuelingCQs_0 As ToolStripMenuItem
    Private WithEvents _mnu_DuelingCQs_1 As ToolStripMenuItem
    Private WithEvents mnu_ConfigSO2RSwitchover As ToolStripMenuItem
    Private WithEvents mnu_ConfigSO2RSwitchoverLeadTime As ToolStripMenuItem
    Private WithEvents mnu_ConfigFocusOther As ToolStripMenuItem
    Private WithEvents mnu_FocusOtherAlwaysSwap As ToolStripMenuItem
    Private WithEvents mnuCTRLFx_Toggle As ToolStripMenuItem
    Private WithEvents mnuStereoMode_Toggle As ToolStripMenuItem
    Private WithEvents TwoKeyboards_Toggle As ToolStripMenuItem
    Private WithEvents mnu_TxLockout As ToolStripMenuItem
    Private WithEvents mnu_TxLockoutMultiTx As ToolStripMenuItem
    Private WithEvents mnu_TxLockoutFirstOneWins As ToolStripMenuItem
    Private WithEvents mnu_TxLockoutLastOneWins As ToolStripMenuItem
    Private WithEvents mnu_ToolsChangeSection As ToolStripMenuItem
    Private WithEvents mnu_ToolsAbbreviations As ToolStripMenuItem
    Private WithEvents mnu_Dash8 As ToolStripSeparator
    Private WithEvents _mnu_ConfigForceStopTransmitting_2 As ToolStripMenuItem
    Private WithEvents mnu_ConfigOperator As ToolStripMenuItem
    Private WithEvents mnu_ConfigDontAutoSP As ToolStripMenuItem
    Private WithEvents _mnu_ConfigForceStopTransmitting_1 As ToolStripMenuItem
    Private WithEvents mnu_ConfigRun2 As ToolStripMenuItem
    Private WithEvents mnu_EditStationIPAddresses As ToolStripMenuItem
    Private WithEvents mnu_ConfigDontWorkNonMults As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_3 As ToolStripMenuItem
    Private WithEvents mnu_ConfigFindAllWindows As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_2 As ToolStripMenuItem
    Private WithEvents mnu_ConfigClearSettings As ToolStripMenuItem
    Private WithEvents mnu_EnterSendsMessages As ToolStripMenuItem
    Private WithEvents mnu_ConfigDoNotRunCq As ToolStripMenuItem
    Private WithEvents mnu_ConfigSpotAllQs As ToolStripMenuItem
    Private WithEvents _mnu_ChangeSubBands_2 As ToolStripMenuItem
    Private WithEvents _mnu_ChangeSubBands_1 As ToolStripMenuItem
    Private WithEvents mnu_ToolsSaveWindowPositions As ToolStripMenuItem
    Private WithEvents _mnu_ChangeSubBands_0 As ToolStripMenuItem
    Private WithEvents mnu_ToolsRestoreWindowPositions As ToolStripMenuItem
    Private WithEvents mnu_Config As ToolStripMenuItem
    Private WithEvents mnu_ToolsConfigure As ToolStripMenuItem
    Private WithEvents mnu_ToolsChangeStation As ToolStripMenuItem
    Private WithEvents mnu_AudioSetup As ToolStripMenuItem
    Private WithEvents mnu_TransMaint As ToolStripMenuItem
    Private WithEvents ConfigSeparator1 As ToolStripSeparator
    Private WithEvents mnu_ConfigSpotAllCallsLocally As ToolStripMenuItem
    Private WithEvents mnu_GrabFocus As ToolStripMenuItem
    Private WithEvents mnu_ConfigShowNonWorkableSpots As ToolStripMenuItem
    Private WithEvents mnu_ConfigResetRx As ToolStripMenuItem
    Private WithEvents mnu_ConfigDualRx As ToolStripMenuItem
    Private WithEvents mnu_ConfigCQRepeat As ToolStripMenuItem
    Private WithEvents mnu_ConfigRepeatTime As ToolStripMenuItem
    Private WithEvents mnu_ConfigMaxCQ As ToolStripMenuItem
    Private WithEvents mnu_ConfigAutoSendThreshold As ToolStripMenuItem
    Friend WithEvents mnu_ConfigCallHistoryLookup As ToolStripMenuItem
    Private WithEvents mnu_ToolsDash2 As ToolStripSeparator
    Private WithEvents mnu_ToolsButtons As ToolStripMenuItem
    Private WithEvents _mnu_EditSendButtons_0 As ToolStripMenuItem
    Private WithEvents _mnu_EditSendButtons_1 As ToolStripMenuItem
    Private WithEvents _mnu_EditSendButtons_2 As ToolStripMenuItem
    Private WithEvents mnu_ConfigChangeSubBands As ToolStripMenuItem
    Private WithEvents mnu_SetSkin As ToolStripMenuItem
    Private WithEvents mnu_MultiOpMode As ToolStripMenuItem
    Private WithEvents mnu_ToolsMultiOp As ToolStripMenuItem
    Private WithEvents mnu_MultiCallStackOptions As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_0 As ToolStripMenuItem
    Private WithEvents _mnu_CallStackOptions_1 As ToolStripMenuItem
    Private WithEvents mnu_WAE As ToolStripMenuItem
    Private WithEvents mnu_WAEQTCMode As ToolStripMenuItem
    Private WithEvents mnu_WAEQTCConfirm As ToolStripMenuItem
    Private WithEvents mnu_ConfigQTC_Number As ToolStripMenuItem
    Private WithEvents mnu_SendQTCRequest_Auto As ToolStripMenuItem
    Private WithEvents mnuOpenQTCWindowSetup As ToolStripMenuItem
    Private WithEvents EnableDXpeditionModeToolStripMenuItem As ToolStripMenuItem
    Private WithEvents mnu_So2vDualRxSubMenu As ToolStripMenuItem
    Private WithEvents mnu_So2vDualRxCq As ToolStripMenuItem

    Private WithEvents mnu_ToolsDash1 As ToolStripSeparator
    Private WithEvents mnu_DownloadManualPdf As ToolStripMenuItem
    Private WithEvents mnu_dashT3 As ToolStripSeparator
    Private WithEvents mnu_dashT2 As ToolStripSeparator
    Private WithEvents mnu_ToolsPacketWindow As ToolStripMenuItem
    Private WithEvents mnu_MoveMultipliers As ToolStripMenuItem
    Private WithEvents mnu_ViewMultsByBand As ToolStripMenuItem
    Private WithEvents CountriesToolStripMenuItem As ToolStripMenuItem
    Private WithEvents GridSquaresToolStripMenuItem As ToolStripMenuItem
    Private WithEvents GridFieldMapMenuItem As ToolStripMenuItem
    Private WithEvents GridSquaresMapMenuItem As ToolStripMenuItem
    Private WithEvents SectionsStatesToolStripMenuItem As ToolStripMenuItem
    Private WithEvents ZonesToolStripMenuItem As ToolStripMenuItem
    Private WithEvents CountiesOtherToolStripMenuItem As ToolStripMenuItem
    Private WithEvents AdditionalCountiesToolStripMenuItem As ToolStripMenuItem
    Private WithEvents mnu_AddCallToCountry As ToolStripMenuItem
    Private WithEvents mnu_ToolsBeacon As ToolStripMenuItem
    Private WithEvents TestADIF As ToolStripMenuItem
    Private WithEvents mnu_ExportLog As ToolStripMenuItem

    Private WithEvents CPULoadTimer As Timer
    Private WithEvents WipelogTimer As Timer
    Private WithEvents CommPortEventTimer As Timer
    Private WithEvents Radio2Timer As Timer
    Private WithEvents StatsTimer As Timer
    Private WithEvents DeleteSpotTimer As Timer
    Friend WithEvents QTCinfo As Label
    Private WithEvents RunLabel As Label
    Private WithEvents lbl_Dupe As Label
    Private WithEvents lbl_QTC As Label
    Private WithEvents lbl_Split As Label
    Private WithEvents mnu_HelpDash1 As ToolStripSeparator
    Private WithEvents Radio1Timer As Timer
    Friend WithEvents BearingInfo As Label
    Private WithEvents Prompt As Label

#Region "Global Menus"

    Private WithEvents mnu_File As ToolStripMenuItem
    Private WithEvents mnu_FileOpenLog As ToolStripMenuItem
    Private WithEvents mnu_FileDash As ToolStripSeparator
    Private WithEvents mnu_FileCreate As ToolStripMenuItem
    Private WithEvents mnu_FileOpen As ToolStripMenuItem
    Private WithEvents mnu_FileCopyDatabase As ToolStripMenuItem
    Private WithEvents mnu_ExportFunctionkeystoFile_2 As ToolStripMenuItem
    Private WithEvents mnu_ExportFunctionkeystoFile_1 As ToolStripMenuItem
    Private WithEvents mnu_ExportFunctionkeystoFile_0 As ToolStripMenuItem
    Private WithEvents mnu_FunctionKeyExport As ToolStripMenuItem
    Private WithEvents mnu_Export_CallHistory As ToolStripMenuItem
    Private WithEvents mnu_FilePrintScoreSummary As ToolStripMenuItem
    Private WithEvents mnu_FileExportREG1TESTByBand As ToolStripMenuItem
    Private WithEvents mnu_FileExportToFileByBand As ToolStripMenuItem
    Private WithEvents mnu_FileExportToFileByTime As ToolStripMenuItem
    Private WithEvents mnu_FileExportToFile As ToolStripMenuItem
    Private WithEvents mnu_FileExportADIFByMultiUserNumber As ToolStripMenuItem
    Private WithEvents mnu_FileExportADIFAllByDate As ToolStripMenuItem
    Private WithEvents mnu_FileExportADIFByDate As ToolStripMenuItem
    Private WithEvents mnu_FileExportADIF As ToolStripMenuItem
    Private WithEvents mnu_FileExportADIFNone As ToolStripMenuItem
    Private WithEvents mnu_FileExport As ToolStripMenuItem
    Private WithEvents mnu_FileExportCabrillo As ToolStripMenuItem
    Private WithEvents mnu_FileImportADIF As ToolStripMenuItem
    Private WithEvents mnu_FileImportTransactionLog As ToolStripMenuItem
    Private WithEvents mnu_dash9 As ToolStripSeparator
    Private WithEvents mnu_FileDash3 As ToolStripSeparator
    Private WithEvents mnu_FileDash2 As ToolStripSeparator
    Private WithEvents mnu_FileExit As ToolStripMenuItem
    Private WithEvents mnu_Edit As ToolStripMenuItem
    Private WithEvents mnu_EditWipe As ToolStripMenuItem
    Private WithEvents mnu_Separator As ToolStripSeparator
    Private WithEvents mnu_EditLastContact As ToolStripMenuItem
    Private WithEvents mnu_EditNote As ToolStripMenuItem
    Private WithEvents mnu_EditCurrentContact As ToolStripMenuItem
    Private WithEvents mnu_EditQuickEditBack As ToolStripMenuItem
    Private WithEvents mnu_EditQuickEditFwd As ToolStripMenuItem
    Private WithEvents mnu_ToolsBumpNR As ToolStripMenuItem
    Private WithEvents mnu_Separator2 As ToolStripSeparator
    Private WithEvents mnu_EditFind As ToolStripMenuItem
    Private WithEvents mnu_View As ToolStripMenuItem
    Private WithEvents mnu_ViewMaxRates As ToolStripMenuItem
    Private WithEvents mnu_ViewOffTimes As ToolStripMenuItem
    Private WithEvents mnu_ViewRuns As ToolStripMenuItem
    Private WithEvents mnu_ViewSuspectCalls As ToolStripMenuItem
    Private WithEvents mnu_ViewSuspectZones As ToolStripMenuItem
    Private WithEvents mnu_ViewVaryingZones As ToolStripMenuItem
    Private WithEvents mnu_ViewPassedQSOs As ToolStripMenuItem
    Private WithEvents mnu_ViewCrossCheck As ToolStripMenuItem
    Private WithEvents mnu_UniqueCalls As ToolStripMenuItem
    Private WithEvents mnu_ViewNotes As ToolStripMenuItem
    Private WithEvents mnu_Statistics As ToolStripMenuItem
    Private WithEvents mnu_dash As ToolStripSeparator
    Private WithEvents _mnu_ShowArray_0 As ToolStripMenuItem
    Private WithEvents _mnu_ShowArray_1 As ToolStripMenuItem
    Private WithEvents _mnu_ShowArray_2 As ToolStripMenuItem
    Private WithEvents _mnu_ShowArray_3 As ToolStripMenuItem
    Private WithEvents _mnu_ShowArray_4 As ToolStripMenuItem
    Private WithEvents _mnu_ShowArray_5 As ToolStripMenuItem
    Private WithEvents mnu_Dash2 As ToolStripSeparator
    Private WithEvents mnu_ViewBuckInternet As ToolStripMenuItem
    Private WithEvents mnu_ViewGoogle As ToolStripMenuItem
    Private WithEvents mnu_Dash16 As ToolStripSeparator
    Private WithEvents ShowQuestionMark As ToolStripMenuItem
    Private WithEvents mnu_Tools As ToolStripMenuItem
    Private WithEvents mnu_ToolsRescoreContest As ToolStripMenuItem
    Private WithEvents mnu_ToolsRescoreLastNHours As ToolStripMenuItem
    Private WithEvents mnu_ReloadMasterDTA As ToolStripMenuItem
    Private WithEvents mnuToolTune As ToolStripMenuItem
    Private WithEvents mnu_DownloadCTYDAT As ToolStripMenuItem
    Private WithEvents mnu_LanguagePack As ToolStripMenuItem
    Private WithEvents mnu_ReloadCTYDAT As ToolStripMenuItem
    Private WithEvents mnu_ToolsAddCallToCountry As ToolStripMenuItem
    Private WithEvents _mnu_ToolsUpdateCallHistory_0 As ToolStripMenuItem
    Private WithEvents _mnu_ToolsUpdateCallHistory_1 As ToolStripMenuItem
    Private WithEvents UDCEditorToolStripMenuItem As ToolStripMenuItem
    Private WithEvents mnu_ToolsKeyStrokeRemapper As ToolStripMenuItem
    Private WithEvents ToolStripSeparator1 As ToolStripSeparator
    Private WithEvents mnu_TurnRotor As ToolStripMenuItem
    Private WithEvents mnu_StopRotor As ToolStripMenuItem
    Private WithEvents mnu_RebroadcastContestQsos As ToolStripMenuItem
    Private WithEvents mnu_ProgExecLogging As ToolStripMenuItem
    Private WithEvents _mnu_TracingDisableAll As ToolStripMenuItem
    Private WithEvents _mnu_ExecutionTracing As ToolStripMenuItem
    Private WithEvents _mnu_PerformanceTracing As ToolStripMenuItem
    Private WithEvents _mnu_SqlitePerformanceTracing As ToolStripMenuItem
    Private WithEvents _mnu_SqliteQueryAnalysis As ToolStripMenuItem
    Private WithEvents _mnu_NetworkTracing As ToolStripMenuItem
    Private WithEvents mnu_CheckForNewProgramVersion As ToolStripMenuItem
    Private WithEvents mnu_ToolsInstallSpecificVersion As ToolStripMenuItem
    Private WithEvents mnu_ShowVersionInfo As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion1 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion2 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion3 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion4 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion5 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion6 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion7 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion8 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion9 As ToolStripMenuItem
    Private WithEvents mnu_SpecificVersion10 As ToolStripMenuItem
    Private WithEvents mnu_RadioCommandLogging As ToolStripMenuItem
    Private WithEvents SystemInformationToolStripMenuItem As ToolStripMenuItem
    Private WithEvents mnu_HelpShowRevisions As ToolStripMenuItem
    Private WithEvents mnu_HelpManual As ToolStripMenuItem
    Private WithEvents mnu_HelpKeyAssignments As ToolStripMenuItem
    Private WithEvents mnu_HelpContestCalendar As ToolStripMenuItem
    Private WithEvents mnu_HelpDash4 As ToolStripSeparator
    Private WithEvents mnu_HelpSupportedContests As ToolStripMenuItem
    Private WithEvents mnu_HelpContestRules As ToolStripMenuItem
    Private WithEvents mnu_HelpDash5 As ToolStripSeparator
    Private WithEvents mnu_HelpHelp As ToolStripMenuItem
    Private WithEvents mnu_Help As ToolStripMenuItem
    Private WithEvents mnu_PerplexitySearch As ToolStripMenuItem
    Private WithEvents mnu_GoogleSearch As ToolStripMenuItem
    Private WithEvents mnuShowUserDir As ToolStripMenuItem
#End Region

#Region "Dev_Tools"
    Private WithEvents DevTools As ToolStripMenuItem
    Private WithEvents DXLogDBToolStripMenuItem As ToolStripMenuItem
    Private WithEvents PacketDBToolStripMenuItem As ToolStripMenuItem
    Private WithEvents AdminDBToolStripMenuItem As ToolStripMenuItem
    Private WithEvents SerialPortMonitor As ToolStripMenuItem
    Private WithEvents PauseToolStripMenuItem As ToolStripMenuItem
    Private WithEvents CreateNewDBToolStripMenuItem As ToolStripMenuItem
    Private WithEvents SuperPartialCheckTestFormToolStripMenuItem As ToolStripMenuItem
    Private WithEvents TestQSOEntryToolStripMenuItem As ToolStripMenuItem
    Private WithEvents TestRuntimeErrorFormToolStripMenuItem As ToolStripMenuItem
    Private WithEvents EnableSqliteDBProfilingToolStripMenuItem As ToolStripMenuItem
    Private WithEvents ExperimentalDIWindowToolStripMenuItem As ToolStripMenuItem
    Private WithEvents TestForAsyncTCPClientToolStripMenuItem As ToolStripMenuItem
    Private WithEvents TestForMAPIClientToolStripMenuItem As ToolStripMenuItem
    Private WithEvents EnableCQMySpotGeneratorToolStripMenuItem As ToolStripMenuItem
    Private WithEvents StopMyCQSpotGeneratorToolStripMenuItem As ToolStripMenuItem
    Private WithEvents ShowWSJTJTDXUDPMMessages As ToolStripMenuItem
#End Region

#Region "Private_Windows"
        Private WithEvents mnuLoadWSJT_JTDX As ToolStripMenuItem
        Private WithEvents DummyHalfHeight As ToolStripMenuItem
        Friend WithEvents CallSign As System.Windows.Forms.TextBox

    Private WithEvents FunctionKeyLayoutPanel As TableLayoutPanel
    Private WithEvents _sendBtn_7 As Button
    Private WithEvents _sendBtn_6 As Button
    Private WithEvents _sendBtn_5 As Button
    Private WithEvents _sendBtn_4 As Button
    Private WithEvents _sendBtn_3 As Button
    Private WithEvents _sendBtn_2 As Button
    Private WithEvents _sendBtn_1 As Button
    Private WithEvents _sendBtn_0 As Button
    Private WithEvents _sendBtn_10 As Button
    Private WithEvents _sendBtn_11 As Button
    Private WithEvents _sendBtn_8 As Button
    Private WithEvents _sendBtn_9 As Button

    Private WithEvents ButtonsLayoutPanel As TableLayoutPanel
    Private WithEvents btn_stop As Button
    Private WithEvents Store As Button
    Private WithEvents EditBtn As Button
    Private WithEvents Wipe As Button
    Private WithEvents SpotIt As Button
    Private WithEvents LogIt As Button
    Private WithEvents Mark As Button
    Private WithEvents QRZ As Button


    Private WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Private WithEvents ToolStripStatusLabel2 As ToolStripStatusLabel
    Private WithEvents ToolStripStatusLabel3 As ToolStripStatusLabel

    Private WithEvents Dot_Running_CW_LayoutPanel As TableLayoutPanel
    Friend WithEvents btnRun As RadioButton
    Private WithEvents btnSP As RadioButton
    Private WithEvents RepeatIcon1 As Label
    Friend WithEvents Reddot As Label
    Private WithEvents Greendot As Label
    Private WithEvents CWSpeed As CYRETECNumericUpDown
    Private WithEvents lbl_SplitDupeQtc As Label
    Friend WithEvents RepeatMode As Label
    Private WithEvents OKCall As Label
    Private WithEvents OKExch As Label
    Friend WithEvents RunBox As CheckBox

#End Region

End Class
End Namespace
