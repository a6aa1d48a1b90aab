Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UDCEditor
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Name")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Callsign")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Email")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Last Update")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Author", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4})
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Revision")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("File", New System.Windows.Forms.TreeNode() {TreeNode6})
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Name")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Display Name")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Cabrillo Name")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mode")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Default Exchange")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Contest URL")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Special Instructions")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Description")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Info", New System.Windows.Forms.TreeNode() {TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14, TreeNode15})
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode(" Mult 1 Name")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode(" Mult 2 Name")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode(" Mult 3 Name")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mult Window Type")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Number of Mults")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mult Sql String 1")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mult Sql String 2")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mult Sql String 3")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mult Per")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Multi Per 1")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Multi Per 2")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Multi Per 3")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Multiplier Bands")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Summary Mult Names")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Power Mult")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Multipliers", New System.Windows.Forms.TreeNode() {TreeNode17, TreeNode18, TreeNode19, TreeNode20, TreeNode21, TreeNode22, TreeNode23, TreeNode24, TreeNode25, TreeNode26, TreeNode27, TreeNode28, TreeNode29, TreeNode30, TreeNode31})
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Show My Country?")
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Show Warc Bands?")
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Frame Text")
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Entry Window Info")
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Display", New System.Windows.Forms.TreeNode() {TreeNode33, TreeNode34, TreeNode35, TreeNode36})
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Points/QSO")
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Pts Mult @ Local Time")
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Pts Mult @ GMT")
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Points Mult By Band")
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Points Mult By Mode")
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Points Mult By Continent")
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Points Mult By Country")
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Points Mult By Category")
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Bonus Points")
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Bonus Points 2")
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Scoring", New System.Windows.Forms.TreeNode() {TreeNode38, TreeNode39, TreeNode40, TreeNode41, TreeNode42, TreeNode43, TreeNode44, TreeNode45, TreeNode46, TreeNode47})
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Dupe Type")
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Period")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Zone Type")
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("CQ Zones?")
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Contest Start")
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Contest End")
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Minimum Off Time")
        Dim TreeNode56 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Uses WAE Countries?")
        Dim TreeNode57 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Multiple Sessions")
        Dim TreeNode58 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Workable")
        Dim TreeNode59 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("MO Band Change Timer Duration")
        Dim TreeNode60 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SO Band Change Timer Duration")
        Dim TreeNode61 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Don't Count Me 1")
        Dim TreeNode62 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Don't Count Me 2")
        Dim TreeNode63 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Don't Count Me 3")
        Dim TreeNode64 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Only For 1")
        Dim TreeNode65 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Only For 2")
        Dim TreeNode66 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Only For 3")
        Dim TreeNode67 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Don't Count Only For 1")
        Dim TreeNode68 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Don't Count Only For 2")
        Dim TreeNode69 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Don't Count Only For 3")
        Dim TreeNode70 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Mult Only For Sec 1")
        Dim TreeNode71 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Mult Only For Sec 2")
        Dim TreeNode72 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Mult Only For Sec 3")
        Dim TreeNode73 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Is Workable")
        Dim TreeNode74 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Max SO Band Change")
        Dim TreeNode75 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SO Band Change")
        Dim TreeNode76 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("MO Band Change")
        Dim TreeNode77 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Max MO Band Change")
        Dim TreeNode78 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mult Mult")
        Dim TreeNode79 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mult Mult 2")
        Dim TreeNode80 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mult Mult 3")
        Dim TreeNode81 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Self Spot Allowed")
        Dim TreeNode82 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Rules", New System.Windows.Forms.TreeNode() {TreeNode49, TreeNode50, TreeNode51, TreeNode52, TreeNode53, TreeNode54, TreeNode55, TreeNode56, TreeNode57, TreeNode58, TreeNode59, TreeNode60, TreeNode61, TreeNode62, TreeNode63, TreeNode64, TreeNode65, TreeNode66, TreeNode67, TreeNode68, TreeNode69, TreeNode70, TreeNode71, TreeNode72, TreeNode73, TreeNode74, TreeNode75, TreeNode76, TreeNode77, TreeNode78, TreeNode79, TreeNode80, TreeNode81})
        Dim TreeNode83 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Qso Error String")
        Dim TreeNode84 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Log Info")
        Dim TreeNode85 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Cabrillo Version")
        Dim TreeNode86 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Cabrillo Format")
        Dim TreeNode87 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Cabrillo String")
        Dim TreeNode88 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Dupe Sql Type")
        Dim TreeNode89 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Set Sent Time?")
        Dim TreeNode90 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Generic Print String")
        Dim TreeNode91 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Generic Print Header")
        Dim TreeNode92 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Digital Mode Sql?")
        Dim TreeNode93 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("QSO Numbers By Band")
        Dim TreeNode94 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Reset Mults Every Session")
        Dim TreeNode95 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Reset SN Every Session")
        Dim TreeNode96 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Uses LASTEXCH macro")
        Dim TreeNode97 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Dupe QSO Minutes Ago")
        Dim TreeNode98 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Band/Mode Change")
        Dim TreeNode99 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Band Changes Per Contest")
        Dim TreeNode100 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Count Band Changes Per Period")
        Dim TreeNode101 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Processing", New System.Windows.Forms.TreeNode() {TreeNode83, TreeNode84, TreeNode85, TreeNode86, TreeNode87, TreeNode88, TreeNode89, TreeNode90, TreeNode91, TreeNode92, TreeNode93, TreeNode94, TreeNode95, TreeNode96, TreeNode97, TreeNode98, TreeNode99, TreeNode100})
        Dim TreeNode102 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Contest", New System.Windows.Forms.TreeNode() {TreeNode16, TreeNode32, TreeNode37, TreeNode48, TreeNode82, TreeNode101})
        Me.TV1 = New System.Windows.Forms.TreeView()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.lblHelpText = New System.Windows.Forms.Label()
        Me.txtString = New System.Windows.Forms.TextBox()
        Me.txtNumeric = New System.Windows.Forms.TextBox()
        Me.cboSelection = New System.Windows.Forms.ComboBox()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenUDCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewUDCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseUDCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContestWizardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TV1
        '
        Me.TV1.Location = New System.Drawing.Point(12, 27)
        Me.TV1.Name = "TV1"
        TreeNode1.Name = "AuthorName"
        TreeNode1.Text = "Name"
        TreeNode2.Name = "Callsign"
        TreeNode2.Text = "Callsign"
        TreeNode3.Name = "Email"
        TreeNode3.Text = "Email"
        TreeNode4.Name = "LastUpdate"
        TreeNode4.Text = "Last Update"
        TreeNode5.Name = "Author"
        TreeNode5.Text = "Author"
        TreeNode6.Name = "Revision"
        TreeNode6.Text = "Revision"
        TreeNode7.Name = "File"
        TreeNode7.Text = "File"
        TreeNode8.Name = "Name"
        TreeNode8.Text = "Name"
        TreeNode9.Name = "DisplayName"
        TreeNode9.Text = "Display Name"
        TreeNode10.Name = "CabrilloName"
        TreeNode10.Text = "Cabrillo Name"
        TreeNode11.Name = "Mode"
        TreeNode11.Text = "Mode"
        TreeNode12.Name = "DefaultContestExchange"
        TreeNode12.Text = "Default Exchange"
        TreeNode13.Name = "WebAddress"
        TreeNode13.Text = "Contest URL"
        TreeNode14.Name = "SpecialInstructions"
        TreeNode14.Text = "Special Instructions"
        TreeNode15.Name = "Description"
        TreeNode15.Text = "Description"
        TreeNode16.Name = "Info"
        TreeNode16.Text = "Info"
        TreeNode17.Name = "Multiplier1Name"
        TreeNode17.Text = " Mult 1 Name"
        TreeNode18.Name = "Multiplier2Name"
        TreeNode18.Text = " Mult 2 Name"
        TreeNode19.Name = "Multiplier3Name"
        TreeNode19.Text = " Mult 3 Name"
        TreeNode20.Name = "MultWindowType"
        TreeNode20.Text = "Mult Window Type"
        TreeNode21.Name = "NumMults"
        TreeNode21.Text = "Number of Mults"
        TreeNode22.Name = "MultSqlString"
        TreeNode22.Text = "Mult Sql String 1"
        TreeNode23.Name = "MultSqlString2"
        TreeNode23.Text = "Mult Sql String 2"
        TreeNode24.Name = "MultSqlString3"
        TreeNode24.Text = "Mult Sql String 3"
        TreeNode25.Name = "IsMultPer"
        TreeNode25.Text = "Mult Per"
        TreeNode26.Name = "IsMult1Per"
        TreeNode26.Text = "Multi Per 1"
        TreeNode27.Name = "IsMult2Per"
        TreeNode27.Text = "Multi Per 2"
        TreeNode28.Name = "IsMult3Per"
        TreeNode28.Text = "Multi Per 3"
        TreeNode29.Name = "MultiplierBands"
        TreeNode29.Text = "Multiplier Bands"
        TreeNode30.Name = "ScoreSummaryMultNames"
        TreeNode30.Text = "Summary Mult Names"
        TreeNode31.Name = "PowerMult"
        TreeNode31.Text = "Power Mult"
        TreeNode32.Name = "Multipliers"
        TreeNode32.Text = "Multipliers"
        TreeNode33.Name = "ShowMyCountryStations"
        TreeNode33.Text = "Show My Country?"
        TreeNode34.Name = "ShowWarcBands"
        TreeNode34.Text = "Show Warc Bands?"
        TreeNode35.Name = "FrameText"
        TreeNode35.Text = "Frame Text"
        TreeNode36.Name = "EntryWindowInfo"
        TreeNode36.Text = "Entry Window Info"
        TreeNode37.Name = "Display"
        TreeNode37.Text = "Display"
        TreeNode38.Name = "PointsPerContact"
        TreeNode38.Text = "Points/QSO"
        TreeNode39.Name = "PointsMultAtTimeLocal"
        TreeNode39.Text = "Pts Mult @ Local Time"
        TreeNode40.Name = "PointsMultAtTimeGMT"
        TreeNode40.Text = "Pts Mult @ GMT"
        TreeNode41.Name = "PointsMultByBand"
        TreeNode41.Text = "Points Mult By Band"
        TreeNode42.Name = "PointsMultByMode"
        TreeNode42.Text = "Points Mult By Mode"
        TreeNode43.Name = "PointsMultByContinent"
        TreeNode43.Text = "Points Mult By Continent"
        TreeNode44.Name = "PointsMultByCountry"
        TreeNode44.Text = "Points Mult By Country"
        TreeNode45.Name = "PointsMultByCategory"
        TreeNode45.Text = "Points Mult By Category"
        TreeNode46.Name = "BonusPoints"
        TreeNode46.Text = "Bonus Points"
        TreeNode47.Name = "BonusPoints2"
        TreeNode47.Text = "Bonus Points 2"
        TreeNode48.Name = "Scoring"
        TreeNode48.Text = "Scoring"
        TreeNode49.Name = "DupeType"
        TreeNode49.Text = "Dupe Type"
        TreeNode50.Name = "Period"
        TreeNode50.Text = "Period"
        TreeNode51.Name = "ZoneType"
        TreeNode51.Text = "Zone Type"
        TreeNode52.Name = "CQZoneMultContest"
        TreeNode52.Text = "CQ Zones?"
        TreeNode53.Name = "StartOfContest"
        TreeNode53.Text = "Contest Start"
        TreeNode54.Name = "EndOfContest"
        TreeNode54.Text = "Contest End"
        TreeNode55.Name = "MinimumOffTime"
        TreeNode55.Text = "Minimum Off Time"
        TreeNode56.Name = "UsesWAECountries"
        TreeNode56.Text = "Uses WAE Countries?"
        TreeNode57.Name = "MultipleSessions"
        TreeNode57.Text = "Multiple Sessions"
        TreeNode58.Name = "IsWorkable"
        TreeNode58.Text = "Workable"
        TreeNode59.Name = "MOBandChangeTimerDuration"
        TreeNode59.Text = "MO Band Change Timer Duration"
        TreeNode60.Name = "SOBandChangeTimerDuration"
        TreeNode60.Text = "SO Band Change Timer Duration"
        TreeNode61.Name = "DoNotCountMeAsMult"
        TreeNode61.Text = "Don't Count Me 1"
        TreeNode62.Name = "DoNotCountMeAsMult2"
        TreeNode62.Text = "Don't Count Me 2"
        TreeNode63.Name = "DoNotCountMeAsMult3"
        TreeNode63.Text = "Don't Count Me 3"
        TreeNode64.Name = "CountMultOnlyFor"
        TreeNode64.Text = "Count Only For 1"
        TreeNode65.Name = "CountMultOnlyFor2"
        TreeNode65.Text = "Count Only For 2"
        TreeNode66.Name = "CountMultOnlyFor3"
        TreeNode66.Text = "Count Only For 3"
        TreeNode67.Name = "DoNotCountMultOnlyFor"
        TreeNode67.Text = "Don't Count Only For 1"
        TreeNode68.Name = "DoNotCountMultOnlyFor2"
        TreeNode68.Text = "Don't Count Only For 2"
        TreeNode69.Name = "DoNotCountMultOnlyFor3"
        TreeNode69.Text = "Don't Count Only For 3"
        TreeNode70.Name = "CountMultOnlyForSec"
        TreeNode70.Text = "Count Mult Only For Sec 1"
        TreeNode71.Name = "CountMultOnlyForSec2"
        TreeNode71.Text = "Count Mult Only For Sec 2"
        TreeNode72.Name = "CountMultOnlyForSec3"
        TreeNode72.Text = "Count Mult Only For Sec 3"
        TreeNode73.Name = "IsWorkable"
        TreeNode73.Text = "Is Workable"
        TreeNode74.Name = "SOBandChangeCountMax"
        TreeNode74.Text = "Max SO Band Change"
        TreeNode75.Name = "SingleOpCountableBandChange"
        TreeNode75.Text = "SO Band Change"
        TreeNode76.Name = "MultiOpCountableBandChange"
        TreeNode76.Text = "MO Band Change"
        TreeNode77.Name = "MOBandChangeCountMax"
        TreeNode77.Text = "Max MO Band Change"
        TreeNode78.Name = "MultMult"
        TreeNode78.Text = "Mult Mult"
        TreeNode79.Name = "MultMult2"
        TreeNode79.Text = "Mult Mult 2"
        TreeNode80.Name = "MultMult3"
        TreeNode80.Text = "Mult Mult 3"
        TreeNode81.Name = "SelfSpotAllowed"
        TreeNode81.Text = "Self Spot Allowed"
        TreeNode82.Name = "Rules"
        TreeNode82.Text = "Rules"
        TreeNode83.Name = "QsoErrorString"
        TreeNode83.Text = "Qso Error String"
        TreeNode84.Name = "LogInfo"
        TreeNode84.Text = "Log Info"
        TreeNode85.Name = "CabrilloVersion"
        TreeNode85.Text = "Cabrillo Version"
        TreeNode86.Name = "CabrilloFormat"
        TreeNode86.Text = "Cabrillo Format"
        TreeNode87.Name = "CabrilloString"
        TreeNode87.Text = "Cabrillo String"
        TreeNode88.Name = "DupeSqlString"
        TreeNode88.Text = "Dupe Sql Type"
        TreeNode89.Name = "SetSentTimeForContact"
        TreeNode89.Text = "Set Sent Time?"
        TreeNode90.Name = "GenericPrintString"
        TreeNode90.Text = "Generic Print String"
        TreeNode91.Name = "GenericPrintStringHeader"
        TreeNode91.Text = "Generic Print Header"
        TreeNode92.Name = "DigitalModeSqlString"
        TreeNode92.Text = "Digital Mode Sql?"
        TreeNode93.Name = "QsoNumbersByBand"
        TreeNode93.Text = "QSO Numbers By Band"
        TreeNode94.Name = "ResetMultsEverySession"
        TreeNode94.Text = "Reset Mults Every Session"
        TreeNode95.Name = "ResetSNEverySession"
        TreeNode95.Text = "Reset SN Every Session"
        TreeNode96.Name = "UsesLASTEXCHmacro"
        TreeNode96.Text = "Uses LASTEXCH macro"
        TreeNode97.Name = "DupeQSOMinutesAgo"
        TreeNode97.Text = "Dupe QSO Minutes Ago"
        TreeNode98.Name = "CountBandOrModeChange"
        TreeNode98.Text = "Count Band/Mode Change"
        TreeNode99.Name = "CountBandChangesPerContest"
        TreeNode99.Text = "Count Band Changes Per Contest"
        TreeNode100.Name = "CountBandChangesPerPeriod"
        TreeNode100.Text = "Count Band Changes Per Period"
        TreeNode101.Name = "Processing"
        TreeNode101.Text = "Processing"
        TreeNode102.Name = "Contest"
        TreeNode102.Text = "Contest"
        Me.TV1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode7, TreeNode102})
        Me.TV1.Size = New System.Drawing.Size(261, 425)
        Me.TV1.TabIndex = 0
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(280, 69)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(39, 13)
        Me.lblValue.TabIndex = 1
        Me.lblValue.Text = "Label1"
        Me.lblValue.Visible = False
        '
        'lblHelpText
        '
        Me.lblHelpText.AutoSize = True
        Me.lblHelpText.Location = New System.Drawing.Point(280, 147)
        Me.lblHelpText.MaximumSize = New System.Drawing.Size(800, 0)
        Me.lblHelpText.Name = "lblHelpText"
        Me.lblHelpText.Size = New System.Drawing.Size(0, 13)
        Me.lblHelpText.TabIndex = 2
        '
        'txtString
        '
        Me.txtString.Location = New System.Drawing.Point(446, 69)
        Me.txtString.Name = "txtString"
        Me.txtString.Size = New System.Drawing.Size(640, 20)
        Me.txtString.TabIndex = 3
        Me.txtString.Visible = False
        '
        'txtNumeric
        '
        Me.txtNumeric.Location = New System.Drawing.Point(446, 69)
        Me.txtNumeric.Name = "txtNumeric"
        Me.txtNumeric.Size = New System.Drawing.Size(100, 20)
        Me.txtNumeric.TabIndex = 4
        Me.txtNumeric.Visible = False
        '
        'cboSelection
        '
        Me.cboSelection.FormattingEnabled = True
        Me.cboSelection.Location = New System.Drawing.Point(446, 69)
        Me.cboSelection.Name = "cboSelection"
        Me.cboSelection.Size = New System.Drawing.Size(121, 21)
        Me.cboSelection.Sorted = True
        Me.cboSelection.TabIndex = 5
        Me.cboSelection.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1115, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenUDCToolStripMenuItem, Me.NewUDCToolStripMenuItem, Me.CloseUDCToolStripMenuItem, Me.ToolStripSeparator1, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenUDCToolStripMenuItem
        '
        Me.OpenUDCToolStripMenuItem.Name = "OpenUDCToolStripMenuItem"
        Me.OpenUDCToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.OpenUDCToolStripMenuItem.Text = "Open UDC ..."
        '
        'NewUDCToolStripMenuItem
        '
        Me.NewUDCToolStripMenuItem.Name = "NewUDCToolStripMenuItem"
        Me.NewUDCToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.NewUDCToolStripMenuItem.Text = "New UDC ..."
        '
        'CloseUDCToolStripMenuItem
        '
        Me.CloseUDCToolStripMenuItem.Name = "CloseUDCToolStripMenuItem"
        Me.CloseUDCToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.CloseUDCToolStripMenuItem.Text = "Close UDC"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(139, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save as ..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(139, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadTemplateToolStripMenuItem, Me.ContestWizardToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'LoadTemplateToolStripMenuItem
        '
        Me.LoadTemplateToolStripMenuItem.Name = "LoadTemplateToolStripMenuItem"
        Me.LoadTemplateToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.LoadTemplateToolStripMenuItem.Text = "Load Template"
        '
        'ContestWizardToolStripMenuItem
        '
        Me.ContestWizardToolStripMenuItem.Name = "ContestWizardToolStripMenuItem"
        Me.ContestWizardToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ContestWizardToolStripMenuItem.Text = "Contest Wizard"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'UDCEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1115, 463)
        Me.Controls.Add(Me.cboSelection)
        Me.Controls.Add(Me.txtNumeric)
        Me.Controls.Add(Me.txtString)
        Me.Controls.Add(Me.lblHelpText)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.TV1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "UDCEditor"
        Me.Text = "UDC Editor"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TV1 As TreeView
    Friend WithEvents lblValue As Label
    Friend WithEvents lblHelpText As Label
    Friend WithEvents txtString As TextBox
    Friend WithEvents txtNumeric As TextBox
    Friend WithEvents cboSelection As ComboBox
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenUDCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewUDCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadTemplateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContestWizardToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CloseUDCToolStripMenuItem As ToolStripMenuItem
End Class
End Namespace
