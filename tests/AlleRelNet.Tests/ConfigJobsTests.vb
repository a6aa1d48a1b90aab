Imports System.Data.SQLite
Imports System.Windows.Forms

''' <summary>The settings, support-file, diagnostics and help jobs, driven through the program's own windows and handlers.</summary>
<Collection("Logger")>
Public Class ConfigJobsTests
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
    End Sub

    ''' <summary>Clicks the main window's menu item of that name, as the user does.</summary>
    Private Sub Click(ByVal name As String)
        logger.OnUi(Sub() logger.MenuItem(name).PerformClick())
    End Sub

    ''' <summary>The first column of the first row the query gives.</summary>
    Private Function TextOf(ByVal db As DBInterface, ByVal sql As String) As String
        Return logger.OnUi(Function()
                               Using rdr As SQLiteDataReader = db.ExecuteQuery(sql, New List(Of SQLiteParameter))
                                   Return If(rdr.Read(), CStr(rdr(0)), Nothing)
                               End Using
                           End Function)
    End Function

    ''' <summary>The one open window of type T, once it is open.</summary>
    Private Function OpenWindow(Of T As Form)() As T
        Assert.True(logger.WaitFor(Function() Application.OpenForms.OfType(Of T).Any), GetType(T).Name & " did not open")
        Return logger.OnUi(Function() Application.OpenForms.OfType(Of T).First)
    End Function

    <Fact>
    Public Sub ConfigurerOkKeepsTheSettingsForTheNextStart()
        Dim oldLead As Integer = WinkeyLeadTime
        Dim oldWeight As String = GetCYRETECSetting("CW Weight", "50")
        Try
            logger.OnUi(Sub()
                            Dim cfg As New Configurer
                            cfg.Show(w)
                            cfg.WinkeyLeadTimeText.Text = "7"
                            cfg.CWWeightText.Text = "57"
                            cfg.cmdOk.PerformClick()
                            Assert.True(cfg.IsDisposed)
                        End Sub)
            ' What the next start reads back.
            WinkeyLeadTime = 0
            logger.OnUi(Sub() ReadSettings())
            Assert.Equal(7, WinkeyLeadTime)
            Assert.Equal("57", GetCYRETECSetting("CW Weight", "50"))
        Finally
            logger.OnUi(Sub()
                            SaveCYRETECSetting("Winkey LeadTime", oldLead)
                            SaveCYRETECSetting("CW Weight", oldWeight)
                            ReadSettings()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub StationDialogStoresTheNameAsTextInTheStationRow()
        Dim oldName As String = Station.Name
        Try
            logger.OnUi(Sub()
                            Dim dlg As New StationDialog
                            dlg.Show(w)
                            dlg.FieldTable.Controls("NameText").Text = "Quentin Zed"
                            dlg.OKButton.PerformClick()
                        End Sub)
            Assert.Equal("Quentin Zed", TextOf(DXLogDb, "Select Name from Station"))
        Finally
            logger.OnUi(Sub()
                            Station.Name = oldName
                            Station.ToRow()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub StationDialogGivesALogWithoutOperatorsTheStationsCall()
        ' The first start makes its log before the station dialog asks for the call.
        Dim ci As ContestInstance = Station.CurrentContestInstance
        Dim oldOps As String = ci.Operators
        Try
            logger.OnUi(Sub()
                            ci.Operators = ""
                            ci.ToRow()
                            Dim dlg As New StationDialog
                            dlg.Show(w)
                            dlg.OKButton.PerformClick()
                        End Sub)
            Dim ops As String = logger.OnUi(Function()
                                                Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select Operators from ContestInstance where ContestNR = @NR", New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", CInt(ci.ContestNR))})
                                                    Return If(rdr.Read(), CStr(rdr(0)), Nothing)
                                                End Using
                                            End Function)
            Assert.Equal(Station.MyCall, ops)
        Finally
            logger.OnUi(Sub()
                            ci.Operators = oldOps
                            ci.ToRow()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub FunctionKeyEditorSavesTheSetIntoTheContestsMcFile()
        Dim mcFile As String = logger.OnUi(Function() GetAddNameOfFile(0))
        Dim oldText As String = File.ReadAllText(mcFile)
        Try
            logger.OnUi(Sub()
                            Dim editor As New FunctionKeyEditor("SSBBUTTON", "SSB Function Keys")
                            editor.Show(w)
                            editor.Grid.Rows(0).Cells(0).Value = "F1 Qzq"
                            editor.SaveButton.PerformClick()
                        End Sub)
            Assert.StartsWith("F1 Qzq,", File.ReadAllLines(mcFile)(0))
            ' The next start loads the file back into the set.
            logger.OnUi(Sub() LoadFunctionKeyMacros())
            Assert.Equal("F1 Qzq", TextOf(AdminDb, "Select Abbreviation from lookup where Type = 'SSBBUTTON' order by AutoNR limit 1"))
        Finally
            File.WriteAllText(mcFile, oldText)
            logger.OnUi(Sub()
                            LoadFunctionKeyMacros()
                            w.LoadButtons(False, True, False)
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub BandPlanEditorMovesTheCwSubBandEdge()
        Dim oldLow As Double = CWBands(1, 0)
        w.BeginInvoke(New Action(Sub() logger.MenuItem("_mnu_ChangeSubBands_0").PerformClick()))
        Dim editor As EditLookupTable = OpenWindow(Of EditLookupTable)()
        Try
            logger.OnUi(Sub()
                            editor.Grid.Rows.Add("1811", "1840")
                            editor.SaveButton.PerformClick()
                        End Sub)
            Assert.True(logger.WaitFor(Function() CWBands(1, 0) = 1811), "CW band 1 starts at " & CWBands(1, 0))
        Finally
            logger.OnUi(Sub()
                            If Not editor.IsDisposed Then editor.Close()
                            AdminDb.ExecuteNonQuery("Delete from lookup where Type = 'CWBANDS' and Abbreviation = @Low", New List(Of SQLiteParameter) From {New SQLiteParameter("@Low", "1811")})
                            LoadBands()
                        End Sub)
        End Try
        Assert.Equal(oldLow, CWBands(1, 0))
    End Sub

    <Fact>
    Public Sub TranslationToolStoresTheEnglishTextsOfATickedWindow()
        Dim count = Function() CInt(AdminDb.ExecuteScalar("Select count(*) from Translations where ContainerName = 'About' and LanguageID = 'en'", New List(Of SQLiteParameter)))
        Dim before As Integer = logger.OnUi(count)
        Click("mnu_TransMaint")
        Dim tool As ControlLabels = OpenWindow(Of ControlLabels)()
        Try
            logger.OnUi(Sub()
                            For Each item As ListViewItem In tool.lvForms.Items
                                item.Checked = (item.Text = "About")
                            Next
                            tool.cmd_Process.PerformClick()
                        End Sub)
            Assert.True(logger.OnUi(count) >= 2, "no English texts of About were stored")
        Finally
            logger.OnUi(Sub()
                            tool.Close()
                            If before = 0 Then AdminDb.ExecuteNonQuery("Delete from Translations where ContainerName = 'About'", New List(Of SQLiteParameter))
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub OptionToggleIsKeptAndTheAudioWindowListsTheSoundCards()
        Dim was As Boolean = IsDontRunCQ
        Try
            Click("mnu_ConfigDoNotRunCq")
            Assert.Equal(Not was, IsDontRunCQ)
            Assert.Equal(Not was, CBool(GetCYRETECSetting("Dont Run CQ", "False")))
        Finally
            Click("mnu_ConfigDoNotRunCq")
        End Try
        Assert.Equal(was, IsDontRunCQ)

        Click("mnu_AudioSetup")
        Dim audio As Audio = OpenWindow(Of Audio)()
        Try
            Assert.Equal("Default", logger.OnUi(Function() CStr(audio.Radio1OutputDevice.Items(0))))
        Finally
            logger.OnUi(Sub() audio.Close())
        End Try
    End Sub

    <Fact>
    Public Sub CountryFileReloadsFromTheLocalFile()
        Dim importedAt = Function() TextOf(AdminDb, "Select Abbreviation from lookup where Type = 'CTYDAT'")
        logger.OnUi(Sub() AdminDb.ExecuteNonQuery("Update lookup set Abbreviation = '2000-01-01 00:00:00' where Type = 'CTYDAT'", New List(Of SQLiteParameter)))
        ' The file dialog offers the country file of the support folder; its Open is what the user presses.
        w.BeginInvoke(New Action(Sub() logger.MenuItem("mnu_ReloadCTYDAT").PerformClick()))
        Dim until As Date = Date.UtcNow.AddSeconds(20)
        While importedAt() = "2000-01-01 00:00:00" AndAlso Date.UtcNow < until
            Threading.Thread.Sleep(200)
        End While
        Assert.NotEqual("2000-01-01 00:00:00", importedAt())
        Assert.True(logger.OnUi(Function() CInt(AdminDb.ExecuteScalar("Select count(*) from ctydat", New List(Of SQLiteParameter)))) > 0)
    End Sub

    <Fact>
    Public Sub UpdateCheckAgainstTheUnreachableHostFailsCleanly()
        Dim version As String = "", url As String = ""
        Dim before As Integer = logger.LoggedExceptions().Length
        Assert.False(logger.OnUi(Function() Utility.LatestVersion(version, url)))
        Assert.Equal(before, logger.LoggedExceptions().Length)
    End Sub

    <Fact>
    Public Sub ManualDownloadThatFailsLeavesNoEmptyManual()
        Dim manual As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserSupportFiles, "manual.pdf")
        logger.OnUi(Sub()
                        w.ToolStripStatusLabel1.Text = "-"
                        w.mnu_HelpDownloadManual.PerformClick()
                    End Sub)
        ' The download's failure is reported in the status bar once the begun file is deleted (another
        ' status may come first).
        Assert.True(logger.WaitFor(Function() w.ToolStripStatusLabel1.Text <> "-" AndAlso Not File.Exists(manual)), "the download left its file")
    End Sub

    <Fact>
    Public Sub ErrorLogViewerShowsTheErrorLog()
        logger.OnUi(Sub() w.mnu_HelpShowErrorLog.PerformClick())
        Dim viewer As MsgForm = OpenWindow(Of MsgForm)()
        Try
            Dim logFile As String = SharedCode.FilePathMgr.LogErrorTxt.FilePath
            Assert.Equal(logFile, logger.OnUi(Function() viewer.Text))
            Assert.Contains(File.ReadAllLines(logFile).First, logger.OnUi(Function() viewer.MessageText.Text))
        Finally
            logger.OnUi(Sub() viewer.Close())
        End Try
    End Sub

    <Fact>
    Public Sub HelpAboutShowsTheProgramVersion()
        logger.OnUi(Sub() w.mnu_HelpAbout.PerformClick())
        Dim about As About = OpenWindow(Of About)()
        Assert.Contains("Version", logger.OnUi(Function() about.VersionLabel.Text))
        logger.OnUi(Sub() about.Close())
    End Sub
End Class
