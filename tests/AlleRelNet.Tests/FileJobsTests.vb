Imports System.Data.SQLite
Imports System.Windows.Forms

''' <summary>
''' The File menu's jobs: databases, logs, exports and imports. The file dialogs and questions
''' are answered as the started logger answers them (the default file name, the first button).
''' </summary>
<Collection("Logger")>
Public Class FileJobsTests
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
    End Sub

    ''' <summary>How often the call is in the log of the contest of that number.</summary>
    Private Shared Function Logged(ByVal aCall As String, ByVal contestNr As Integer) As Integer
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", aCall), New SQLiteParameter("@NR", contestNr)}
        Return CInt(DXLogDb.ExecuteScalar("Select count(*) from DXLOG where Call = @Call and ContestNr = @NR", p))
    End Function

    ''' <summary>Logs the call in the current contest (Enter in the call box) unless it is there already.</summary>
    Private Sub EnsureLogged(ByVal aCall As String)
        If Logged(aCall, Station.CurrentContestInstance.ContestNR) > 0 Then Return
        logger.OnUi(Sub()
                        w.CallSign.Text = aCall
                        w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                    End Sub)
    End Sub

    ''' <summary>The file the export dialog offers (its default name in the ADIF/Cabrillo folder), removed first.</summary>
    Private Function ExportFile(ByVal suffix As String) As String
        Dim f As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserAdifCabrilloFiles, Station.MyCallAsFileName & suffix)
        File.Delete(f)
        Return f
    End Function

    <Fact>
    Public Sub CabrilloExportWritesTheHeaderAndAQsoLinePerContact()
        EnsureLogged("VK9XFJ")
        Dim contacts As Integer = Logged("VK9XFJ", Station.CurrentContestInstance.ContestNR)
        Dim f As String = ExportFile(".log")
        ' The rescore question is answered Yes: the contacts are rescored in place first.
        logger.OnUi(Sub() logger.MenuItem("mnu_FileExportCabrillo").PerformClick())
        Dim lines As String() = File.ReadAllLines(f)
        Assert.Equal("START-OF-LOG: 3.0", lines(0))
        Assert.Contains("CALLSIGN: N1TST", lines)
        Dim qso As New Text.RegularExpressions.Regex("^QSO: +14200 PH \d{4}-\d\d-\d\d \d{4} N1TST +59 +VK9XFJ +59\b")
        Assert.Equal(contacts, lines.Count(Function(l) qso.IsMatch(l)))
        Assert.Equal("END-OF-LOG:", lines.Last)
    End Sub

    <Fact>
    Public Sub AdifExportWritesARecordPerContact()
        EnsureLogged("VK9XFJ")
        Dim f As String = ExportFile(".adi")
        logger.OnUi(Sub() logger.MenuItem("mnu_FileExportADIF").PerformClick())
        Dim text As String = File.ReadAllText(f)
        Assert.Contains("<EOH>", text)
        Assert.Contains("<CALL:6>VK9XFJ", text)
        Assert.Contains("<EOR>", text)
        ' By station: the name offered is the computer's as the contacts carry it.
        File.Delete(f)
        logger.OnUi(Sub() logger.MenuItem("mnu_FileExportADIFByMultiUserNumber").PerformClick())
        Assert.Contains("<CALL:6>VK9XFJ", File.ReadAllText(f))
    End Sub

    <Fact>
    Public Sub GenericExportByBandWritesAHeaderAndALinePerContact()
        EnsureLogged("VK9XFJ")
        Dim f As String = ExportFile(".txt")
        logger.OnUi(Sub() logger.MenuItem("mnu_FileExportToFileByBand").PerformClick())
        Dim lines As String() = File.ReadAllLines(f)
        Assert.StartsWith("Date     Time   Freq", lines(0))
        Assert.Contains(lines, Function(l) l.Contains(" N1TST ") AndAlso l.Contains(" VK9XFJ "))
    End Sub

    <Fact>
    Public Sub EdiExportWritesABandHeaderAndItsQsoRecords()
        EnsureLogged("VK9XFJ")
        logger.OnUi(Sub() logger.MenuItem("mnu_FileExportREG1TESTByBand").PerformClick())
        Dim files As String() = Directory.GetFiles(SharedCode.FilePathMgr.FolderPathUserAdifCabrilloFiles, "*.edi")
        Assert.NotEmpty(files)
        Dim lines As String() = File.ReadAllLines(files(0))
        Assert.Equal("[REG1TEST;1]", lines(0))
        ' A band the format doesn't name is given in MHz.
        Assert.Contains("PBand=14 MHz", lines)
        Assert.Contains(lines, Function(l) l.StartsWith("[QSORecords;"))
        Assert.Contains(lines, Function(l) l.Split(";"c).Length = 15 AndAlso l.Split(";"c)(2) = "VK9XFJ")
    End Sub

    <Fact>
    Public Sub ScoreSummaryIsWrittenToAFile()
        EnsureLogged("VK9XFJ")
        Dim f As String = ExportFile("ScoreSummary.txt")
        logger.OnUi(Sub() logger.MenuItem("mnu_FilePrintScoreSummary").PerformClick())
        Dim text As String = File.ReadAllText(f)
        Assert.Contains("CallSign Used : N1TST", text)
        Assert.Matches("Total +Both +\d+ ", text)
    End Sub

    <Fact>
    Public Sub FunctionKeysAreExportedOneKeyALine()
        logger.OnUi(Sub() ExportMacrosToFile(0, "TestExport.mc"))
        Dim lines As String() = File.ReadAllLines(Path.Combine(SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros, "TestExport.mc"))
        Assert.NotEmpty(lines)
        Assert.StartsWith("F1 ", lines(0))
        Assert.All(lines, Sub(l) Assert.Contains(",", l))
    End Sub

    <Fact>
    Public Sub AdifExportByDateOffersTheLastExportsTimeNextTime()
        EnsureLogged("VK9XFJ")
        Dim f As String = ExportFile(".adi")
        ' The time offered (1900 at first) and the file dialog's name are taken as offered.
        logger.OnUi(Sub() logger.MenuItem("mnu_FileExportADIFByDate").PerformClick())
        Assert.Contains("<CALL:6>VK9XFJ", File.ReadAllText(f))
        ' What the next export by date offers: this export's time.
        Dim offered As Date = CDate(GetCYRETECSetting("Last ADIF Export", "1900-01-01 00:00:00"))
        Assert.InRange((GMTNow() - offered).TotalMinutes, 0, 5)
    End Sub

    <Fact>
    Public Sub CwFunctionKeysAreExportedToAndImportedFromTheFunctionKeysFolder()
        Dim f As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros, "cwkeys.mc")
        File.Delete(f)
        ' Export > Function Keys > CW: the name typed in the dialog, which opens in that folder.
        logger.TypedAnswer = "cwkeys.mc"
        logger.OnUi(Sub() logger.MenuItem("mnu_ExportFunctionkeystoFile_1").PerformClick())
        Dim lines As String() = File.ReadAllLines(f)
        Assert.StartsWith("F1 ", lines(0))
        Try
            ' The file with F1's message changed, imported through the same dialog.
            File.WriteAllLines(f, {lines(0).Split(","c)(0) & ",CQ QZQ TEST"}.Concat(lines.Skip(1)))
            logger.TypedAnswer = "cwkeys.mc"
            logger.OnUi(Sub() LoadMacrosFromFile(1))
            Using rdr As SQLiteDataReader = AdminDb.ExecuteQuery("Select [Key] from lookup where Type = 'CWBUTTON' order by AutoNR limit 1", New List(Of SQLiteParameter))
                Assert.True(rdr.Read())
                Assert.Equal("CQ QZQ TEST", CStr(rdr(0)))
            End Using
        Finally
            logger.OnUi(Sub() LoadFunctionKeyMacros())
            File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub AFailedCountryFileDownloadLeavesTheOldFile()
        Dim f As String = SharedCode.FilePathMgr.Wl_cty_Dat.FilePath
        Dim old As Byte() = File.ReadAllBytes(f)
        ' The download goes through a proxy on this machine, which answers with an error.
        Dim proxy As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        proxy.Start()
        Dim oldProxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        Try
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & CType(proxy.LocalEndpoint, Net.IPEndPoint).Port)
            logger.OnUi(Sub() logger.MenuItem("mnu_DownloadCTYDAT").PerformClick())
            Dim accept = proxy.AcceptTcpClientAsync()
            Assert.True(accept.Wait(TimeSpan.FromSeconds(10)), "the download did not start")
            Using client As Net.Sockets.TcpClient = accept.Result, s As Net.Sockets.NetworkStream = client.GetStream(), r As New StreamReader(s)
                While Len(r.ReadLine()) > 0
                End While
                Dim answer As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.1 503 Service Unavailable" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                s.Write(answer, 0, answer.Length)
            End Using
            ' The failure is reported (its box answered) and the old file is whole.
            Threading.Thread.Sleep(1000)
            Assert.Equal(old, File.ReadAllBytes(f))
        Finally
            Net.WebRequest.DefaultWebProxy = oldProxy
            proxy.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ACountryFileThatFailsToLoadLeavesTheCountriesLoadedBefore()
        Dim f As String = SharedCode.FilePathMgr.Wl_cty_Dat.FilePath
        Dim good As String = File.ReadAllText(f)
        logger.OnUi(Sub() LoadCtyData(True))
        Try
            ' A call area's zone bracket is left open: the file stops loading there (its error answered).
            File.WriteAllText(f, good.Replace("K6(3)[6]", "K6(3[6]"))
            logger.OnUi(Sub() LoadCtyData(True))
            Dim c As New CountryClass
            Assert.True(c.FindCountry("EA8XX"))
            Assert.Equal(("EA8", 33), (c.CountryPrefix, c.CQZone))
        Finally
            File.WriteAllText(f, good)
            logger.OnUi(Sub() LoadCtyData(True))
        End Try
    End Sub

    <Fact>
    Public Sub AdifImportLogsTheRecordsInTheCurrentContest()
        Dim f As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserAdifCabrilloFiles, "import-test.adi")
        File.WriteAllText(f, "made by hand" & vbCrLf & "<EOH>" & vbCrLf &
                          "<CALL:6>ZD8XFJ <QSO_DATE:8>20240301 <TIME_ON:4>1234 <BAND:3>40M <FREQ:5>7.012 <MODE:2>CW <RST_SENT:3>599 <RST_RCVD:3>579 <EOR>" & vbCrLf)
        logger.OnUi(Sub() ImportADIF(f))
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", "ZD8XFJ"), New SQLiteParameter("@NR", Station.CurrentContestInstance.ContestNR)}
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select * from DXLOG where Call = @Call and ContestNr = @NR", p)
            Assert.True(rdr.Read())
            Assert.Equal((7012.0, 7.0), (CDbl(rdr("Freq")), CDbl(rdr("Band"))))
            Assert.Equal("CW", CStr(rdr("Mode")))
            Assert.Equal("579", CStr(rdr("RCV")))
        End Using
    End Sub

    <Fact>
    Public Sub CallHistoryImportStoresTheFieldsInTheFilesOrder()
        Dim f As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserCallHistoryFiles, "import-test.txt")
        File.WriteAllLines(f, {"# test", "!!Order!!,Call,Name,State", "KH0XFJ,Wilma,GU"})
        logger.OnUi(Sub() w.GetType().GetMethod("ImportCallHistFromFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w, {f}))
        Dim h As New CallHistory
        Assert.True(h.Lookup("KH0XFJ"))
        Assert.Equal(("WILMA", "GU"), (h.name.ToUpperInvariant, h.State))
    End Sub

    <Fact>
    Public Sub StatesAndProvincesImportRefillsTheLookupTable()
        AdminDb.LookupTable.DeleteByType("50S13P")
        logger.OnUi(Sub() logger.MenuItem("mnu_FileImportStateAndProvince").PerformClick())
        Using rdr As SQLiteDataReader = AdminDb.LookupTable.SelectByType("50S13P", "Abbreviation", "")
            Dim abbrevs As New List(Of String)
            While rdr.Read()
                abbrevs.Add(CStr(rdr("Abbreviation")))
            End While
            Assert.Contains("AK", abbrevs)
        End Using
    End Sub

    ''' <summary>The recent-contest item for the contest of that number in this database, clicked: the contest made current again.</summary>
    Private Sub BackToContest(ByVal contestNr As Integer)
        Dim item As ToolStripItem = Enumerable.Range(0, 9).Select(Function(i) logger.MenuItem("_mnu_FileContests_" & i)).First(Function(m) m.Tag IsNot Nothing AndAlso CTestNumber(CStr(m.Tag)) = CStr(contestNr) AndAlso
                                                                                                   CTestDatabase(CStr(m.Tag)).EndsWith(SharedCode.FilePathMgr.DxLogDb.FileName))
        Dim kind As String = CTestName(CStr(item.Tag))
        logger.OnUi(Sub() item.PerformClick())
        Assert.Equal(contestNr, CInt(Station.CurrentContestInstance.ContestNR))
        ' Its kind of contest is the current one too (a new log's dialog starts from it).
        Assert.Equal(kind, LogType)
    End Sub

    ''' <summary>File > New Log with the contest dialog's OK: a new log of the same contest becomes current.</summary>
    Private Function NewLog() As Integer
        Dim before As Integer = Station.CurrentContestInstance.ContestNR
        logger.OnUi(Sub() logger.MenuItem("mnuSetLogType").PerformClick())
        Dim nr As Integer = Station.CurrentContestInstance.ContestNR
        Assert.NotEqual(before, nr)
        Return nr
    End Function

    <Fact>
    Public Sub NewLogThenBackThroughTheRecentList()
        EnsureLogged("VK9XFJ")
        Dim orig As Integer = Station.CurrentContestInstance.ContestNR
        Try
            Dim nr As Integer = NewLog()
            Assert.Equal("DX", Station.CurrentContest.Name)
            Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", nr)}
            Assert.Equal(0, CInt(DXLogDb.ExecuteScalar("Select count(*) from DXLOG where ContestNr = @NR", p)))
        Finally
            BackToContest(orig)
        End Try
    End Sub

    <Fact>
    Public Sub RecoverQsosFromTheTransactionLog()
        EnsureLogged("VK9XFJ")
        Dim orig As Integer = Station.CurrentContestInstance.ContestNR
        ' This contest's transaction log, cut to the test's call (a recovered contact leaves the contest it was in).
        Dim trn As String = Path.Combine(Path.GetTempPath(), "FileJobsTests.TRN")
        File.WriteAllLines(trn, File.ReadAllLines(SharedCode.FilePathMgr.TransactionLog.FilePath).Where(Function(l) l.Contains("%VK9XFJ%")))
        Try
            Dim nr As Integer = NewLog()
            logger.OnUi(Sub() ImportTransactionLog(trn))
            Assert.True(Logged("VK9XFJ", nr) > 0)
        Finally
            BackToContest(orig)
            File.Delete(trn)
        End Try
    End Sub

    <Fact>
    Public Sub CopyThisContestToAnotherDatabase()
        EnsureLogged("VK9XFJ")
        Dim target As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserDatabases, "copy-target.s3db")
        Dim nr As Integer = Station.CurrentContestInstance.ContestNR
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", nr)}
        Dim count As Integer = CInt(DXLogDb.ExecuteScalar("Select count(*) from DXLOG where ContestNr = @NR", p))
        StartedLogger.CopyOfLogWithoutContacts(target)
        Assert.Equal(count, logger.OnUi(Function() w.CopyContestToDatabase(nr, target)))
        ' The contacts are in the target's new contest, which is of this contest's kind.
        Using conn As New SQLiteConnection("Data Source=" & target)
            conn.Open()
            Using cmd As New SQLiteCommand("Select ContestName, (Select count(*) from DXLOG d where d.ContestNr = c.ContestNR) from ContestInstance c order by ContestNR desc limit 1", conn), rdr As SQLiteDataReader = cmd.ExecuteReader()
                Assert.True(rdr.Read())
                Assert.Equal((Station.CurrentContest.Name, count), (rdr.GetString(0), rdr.GetInt32(1)))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub NewDatabaseThenTheOldOneOpenedAgain()
        Dim orig As String = SharedCode.FilePathMgr.DxLogDb.FilePath
        Dim origNr As Integer = Station.CurrentContestInstance.ContestNR
        Dim created As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserDatabases, "FileJobsNew.s3db")
        Try
            ' The first start made the offered ham.s3db: the user names another.
            logger.TypedAnswer = Path.GetFileName(created)
            logger.OnUi(Sub() logger.MenuItem("mnu_FileCreate").PerformClick())
            Assert.Equal(created, SharedCode.FilePathMgr.DxLogDb.FilePath)
            Assert.Equal("DX", Station.CurrentContest.Name)
            Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", Station.CurrentContestInstance.ContestNR)}
            Assert.Equal(0, CInt(DXLogDb.ExecuteScalar("Select count(*) from DXLOG where ContestNr = @NR", p)))
        Finally
            ' File > Open Database, past its dialog.
            SaveCYRETECSetting("Contest NR", origNr)
            logger.OnUi(Sub()
                            DXLogDatabase.CloseOldAndOpenOrCreateNewDb(orig)
                            w.GetType().GetMethod("ChooseADatabase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w, {orig, True, True, True})
                        End Sub)
        End Try
        Assert.Equal(orig, SharedCode.FilePathMgr.DxLogDb.FilePath)
        Assert.Equal(origNr, CInt(Station.CurrentContestInstance.ContestNR))
    End Sub

    <Fact>
    Public Sub ALegacyDatabaseIsNotConvertedWithoutOleDbAndTheProgramGoesOn()
        Dim mdb As String = Path.Combine(Path.GetTempPath(), "FileJobsTests.mdb")
        File.WriteAllText(mdb, "not an Access file")
        ' The routine File > Convert runs after its file and name questions.
        Assert.False(logger.OnUi(Function() MSAccessConversion.TryMigrateAllTablesFromMdbFile(mdb)))
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Assert.Contains("OLE DB (Microsoft Access) is not available", File.ReadAllText(SharedCode.FilePathMgr.LogErrorTxt.FilePath))
        File.Delete(mdb)
    End Sub
    <Fact>
    Public Sub OpenLogMakesTheChosenLogAndItsContestCurrent()
        Dim orig As Integer = Station.CurrentContestInstance.ContestNR
        Dim other As New ContestInstance With {.ContestName = "ARRLDXCW", .StartDate = #2/21/2026#, .ContestNR = CShort(NextContestNR()),
            .OperatorCategory = "SINGLE-OP", .BandCategory = "ALL", .PowerCategory = "HIGH", .ModeCategory = "CW", .OverlayCategory = "N/A",
            .StationCategory = "FIXED", .AssistedCategory = "NON-ASSISTED", .TransmitterCategory = "ONE", .TimeCategory = "N/A", .SentExchange = "KW", .Operators = "N1TST"}
        logger.OnUi(Sub() other.ToRow())
        ' The program's contest dialog (its default instance); when it has listed the logs, the
        ' other log is picked as a click in the list picks it. The dialog's OK is then pressed.
        Dim dlg As Form = logger.OnUi(Function()
                                          Dim myProject As Type = GetType(EntryWindow).Assembly.GetType("My.MyProject")
                                          Dim forms As Object = myProject.GetProperty("Forms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
                                          Return DirectCast(forms.GetType().GetProperty("LogTypeSelectionDialog").GetValue(forms), Form)
                                      End Function)
        Dim field = Function(name As String) dlg.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim pick As EventHandler = Sub(sender, e)
                                       Dim rows = DirectCast(field("previous_contest_rows").GetValue(dlg), DataRow())
                                       Dim i As Integer = Array.FindIndex(rows, Function(r) CInt(r("ContestNR")) = other.ContestNR)
                                       dlg.GetType().GetMethod("UpdateContestGrid", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg, {i})
                                   End Sub
        AddHandler dlg.Load, pick
        Try
            logger.OnUi(Sub() logger.MenuItem("mnu_FileOpenLog").PerformClick())
            Assert.Equal(("ARRLDXCW", CInt(other.ContestNR)), (Station.CurrentContest.Name, CInt(Station.CurrentContestInstance.ContestNR)))
            Assert.Equal("ARRLDXCW", GetCYRETECSetting("Contest Type", ""))
        Finally
            BackToContest(orig)
        End Try
    End Sub

    <Fact>
    Public Sub AdifImportStartsTheRecordAfterASkippedOneAfresh()
        Dim f As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserAdifCabrilloFiles, "import-skip-test.adi")
        ' The first record has no date, so it is skipped; the second has no report of its own.
        File.WriteAllText(f, "made by hand" & vbCrLf & "<EOH>" & vbCrLf &
                          "<CALL:6>ZD8XFK <TIME_ON:4>0100 <RST_RCVD:3>339 <EOR>" & vbCrLf &
                          "<CALL:6>ZD8XFM <QSO_DATE:8>20240301 <TIME_ON:4>1236 <BAND:3>40M <FREQ:5>7.014 <MODE:2>CW <RST_SENT:3>599 <EOR>" & vbCrLf)
        logger.OnUi(Sub() ImportADIF(f))
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", "ZD8XFM"), New SQLiteParameter("@NR", Station.CurrentContestInstance.ContestNR)}
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select * from DXLOG where Call = @Call and ContestNr = @NR", p)
            Assert.True(rdr.Read())
            Assert.Equal("2024-03-01 12:36:00", uTS(CDate(rdr("TS"))))
            Assert.NotEqual("339", CStr(rdr("RCV")))
        End Using
    End Sub

    <Fact>
    Public Sub ALogSavedWithoutAnOperatorCategoryKeepsItsSentExchangeAndItsEmptyOperators()
        ' The contest dialog saves a log whose operator category was left empty.
        Dim ci As New ContestInstance With {.ContestName = "ARRLDXCW", .StartDate = #2/21/2026#, .ContestNR = CShort(NextContestNR()),
            .OperatorCategory = "", .SentExchange = "KW", .Operators = ""}
        Dim p = Function() New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", CInt(ci.ContestNR))}
        Try
            logger.OnUi(Sub() ci.ToRow())
            Dim back As New ContestInstance
            logger.OnUi(Sub()
                            Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select * from ContestInstance where ContestNR = @NR", p())
                                back.FromRow(rdr)
                            End Using
                        End Sub)
            Assert.Equal(("KW", ""), (back.SentExchange, back.Operators))
        Finally
            logger.OnUi(Sub() DXLogDb.ExecuteNonQuery("Delete from ContestInstance where ContestNR = @NR", p()))
        End Try
    End Sub
End Class
