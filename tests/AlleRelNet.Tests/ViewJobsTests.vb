Imports System.Data.SQLite
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The view jobs (reports, statistics, score, multiplier, info and log windows), rescoring, a few
''' contests' scores against their published rules and WAE QTC traffic, each in a contest of its own
''' that the test makes and leaves again.
''' </summary>
<Collection("Logger")>
Public Class ViewJobsTests
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
    End Sub

    ''' <summary>Clicks the menu item and returns the window it opened.</summary>
    Private Function Opened(Of T As Form)(ByVal item As String) As T
        Dim before As List(Of Form) = logger.OnUi(Function() Application.OpenForms.Cast(Of Form).ToList)
        Dim mi As ToolStripMenuItem = logger.MenuItem(item)
        logger.OnUi(Sub() mi.PerformClick())
        Return logger.OnUi(Function() Application.OpenForms.OfType(Of T).Single(Function(f) Not before.Contains(f)))
    End Function

    ''' <summary>
    ''' Runs the action in a new contest of that name, made as the log-type dialog makes one and
    ''' loaded as the {SwapContests} macro loads one; the contest before is loaded again after.
    ''' </summary>
    Private Sub InContest(ByVal name As String, ByVal action As Action(Of Integer), Optional ByVal subType As String = "")
        Dim oldNr As Integer = Station.CurrentContestInstance.ContestNR
        Dim nr As Integer = logger.OnUi(Function()
                                            Dim ci As New ContestInstance With {.ContestName = name, .StartDate = SharedCode.GMTNow.Date,
                                                .OperatorCategory = "SINGLE-OP", .BandCategory = "ALL", .PowerCategory = "HIGH",
                                                .ModeCategory = "MIXED", .OverlayCategory = "N/A", .Operators = Station.MyCall, .SubType = subType}
                                            ci.ContestNR = CShort(NextContestNR())
                                            ci.ToRow()
                                            LoadSwappedContest({CStr(oldNr), CStr(ci.ContestNR)})
                                            Return CInt(ci.ContestNR)
                                        End Function)
        Try
            Assert.Equal(name, Station.CurrentContest.Name)
            action(nr)
        Finally
            logger.OnUi(Sub()
                            w.CallSign.Text = ""
                            LoadSwappedContest({CStr(nr), CStr(oldNr)})
                        End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Logs the call with the exchange boxes given ("Box=value") as Enter does; two seconds apart, as
    ''' the multiplier check counts only contacts logged a second before.
    ''' </summary>
    Private Sub LogCall(ByVal aCall As String, ParamArray boxes As String())
        logger.OnUi(Sub()
                        w.CallSign.Text = aCall
                        For Each b As String In boxes
                            w.Controls.Find(b.Split("="c)(0), True).Single.Text = b.Split("="c)(1)
                        Next
                        w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                    End Sub)
        Assert.Equal("", logger.OnUi(Function() w.CallSign.Text))
        Thread.Sleep(2100)
    End Sub

    Private Shared Function Scalar(ByVal sql As String, ByVal nr As Integer) As Object
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(sql, New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", nr)})
            Return If(rdr.Read(), rdr(0), Nothing)
        End Using
    End Function

    <Fact>
    Public Sub TheTextReportsAndStatisticsDescribeTheContestsLog()
        InContest("DX", Sub(nr)
                            LogCall("VK9VWX")
                            LogCall("ZS6VWX")
                            Dim report = Function(item As String)
                                             Dim f As MsgForm = Opened(Of MsgForm)(item)
                                             Return logger.OnUi(Function()
                                                                    Dim text As String = f.MessageText.Text
                                                                    f.Close()
                                                                    Return text
                                                                End Function)
                                         End Function
                            Assert.Contains(Station.MyCall & " - Off Times >= ", report("mnu_ViewOffTimes"))
                            ' The runs of this computer, where its contacts were logged.
                            Assert.Contains(Station.MyCall & " Runs >10 QSOs: for computer named: " & Utility.LocalHostName(), report("mnu_ViewRuns"))
                            Assert.Contains("2 QSOs", report("mnu_ViewMaxRates"))
                            Dim stats As StatsGrid = Opened(Of StatsGrid)("mnu_Statistics")
                            Try
                                Assert.Equal({"Total", "2", "2"}, logger.OnUi(Function() stats.Grid.Rows.Cast(Of DataGridViewRow).Last.Cells.Cast(Of DataGridViewCell).Take(3).Select(Function(c) CStr(c.Value)).ToArray))
                            Finally
                                logger.OnUi(Sub() stats.Close())
                            End Try
                        End Sub)
    End Sub

    <Fact>
    Public Sub ACqwwScoreCountsContinentPointsZonesAndCountries()
        InContest("CQWWSSB", Sub(nr)
                                 ' A new contest starts with a score of its own, whatever the one before had.
                                 Assert.Equal("0/0/0", logger.OnUi(Function() Score.ScoreBreakdown()))
                                 ' From a US station: another continent 3 points, North America 2,
                                 ' the own country 0 but a zone and country multiplier all the same.
                                 LogCall("ZL2VWX", "CQZoneText=32")
                                 LogCall("JA1VWX", "CQZoneText=25")
                                 LogCall("VE3VWX", "CQZoneText=4")
                                 LogCall("K0VWX", "CQZoneText=4")
                                 Assert.Equal((8L, 3L, 4L), (CLng(Scalar("Select sum(Points) from DXLog where ContestNR = @NR", nr)),
                                     CLng(Scalar("Select sum(IsMultiplier1) from DXLog where ContestNR = @NR", nr)), CLng(Scalar("Select sum(IsMultiplier2) from DXLog where ContestNR = @NR", nr))))
                                 Assert.True(logger.WaitFor(Function() Score.ScoreBreakdown() = "4/3/4" AndAlso Score.ScoreString = "56"))
                                 Dim summary As ScoreSummary = Opened(Of ScoreSummary)("mnu_ViewScoreSummary")
                                 Dim zones As ZoneMults = Opened(Of ZoneMults)("ZonesToolStripMenuItem")
                                 Try
                                     Assert.EndsWith("Score : 56", logger.OnUi(Function() summary.SummaryText.Text.Trim))
                                     Assert.StartsWith("Zones - 3 worked", logger.OnUi(Function() zones.Text))
                                 Finally
                                     logger.OnUi(Sub()
                                                     summary.Close()
                                                     zones.Close()
                                                 End Sub)
                                 End Try
                             End Sub)
    End Sub

    <Fact>
    Public Sub AWpxScoreCountsPrefixesAndARescoreRestoresThePoints()
        InContest("CQWPXSSB", Sub(nr)
                                  ' 20 m from a US station: other continents 3, North America 2,
                                  ' the own country 1; each prefix once.
                                  LogCall("ZL2VWX", "RcvNrText=5")
                                  LogCall("JA1VWX", "RcvNrText=6")
                                  LogCall("VE3VWX", "RcvNrText=7")
                                  LogCall("K0VWX", "RcvNrText=8")
                                  LogCall("K0VWY", "RcvNrText=9")
                                  Assert.True(logger.WaitFor(Function() Score.ScoreBreakdown() = "5/4" AndAlso Score.ScoreString = "40"), Score.ScoreBreakdown() & " " & Score.ScoreString)
                                  DXLogDb.ExecuteNonQuery("Update DXLog set Points = 0 where ContestNR = " & nr)
                                  logger.OnUi(Sub() logger.MenuItem("mnu_ToolsRescoreContest").PerformClick())
                                  Assert.True(logger.WaitFor(Function() CLng(Scalar("Select sum(Points) from DXLog where ContestNR = @NR", nr)) = 10))
                                  ' The rescore ends before the contest is left (one asked for while another runs is refused).
                                  logger.OnUi(Sub() WaitForRescore())
                              End Sub)
    End Sub

    ''' <summary>The points of the contest's contacts in time order, "3 0" for two.</summary>
    Private Shared Function PointsInOrder(ByVal nr As Integer) As String
        Return CStr(Scalar("Select group_concat(Points, ' ') from (Select Points from DXLog where ContestNR = @NR order by TS)", nr))
    End Function

    <Fact>
    Public Sub ACallLoggedBeforeARestartIsADupeAfterItAndAfterARescore()
        InContest("CQWWCW", Sub(nr)
                                LogCall("DL1VWX", "CQZoneText=14")
                                ' A restart's dupe list is empty; the start's opening of the contest fills it from the log.
                                logger.OnUi(Sub()
                                                Calls.Clear()
                                                Station.RaiseContestChanged(Station.CurrentContest.Name, nr)
                                            End Sub)
                                LogCall("DL1VWX", "CQZoneText=14")
                                Assert.Equal("3 0", PointsInOrder(nr))
                                Assert.Equal("D", CStr(Scalar("Select ContactType from DXLog where ContestNR = @NR order by TS desc", nr)))
                                ' So does a rescore of the log (an imported one has no calls in the list either).
                                logger.OnUi(Sub()
                                                Calls.Clear()
                                                logger.MenuItem("mnu_ToolsRescoreContest").PerformClick()
                                                WaitForRescore()
                                            End Sub)
                                Assert.Equal("3 0", PointsInOrder(nr))
                            End Sub)
    End Sub

    <Fact>
    Public Sub AnOwnCountryContactThatIsANewMultiplierIsStoredWorkableAsARescoreStoresIt()
        InContest("CQWWCW", Sub(nr)
                                ' From the US in CQ WW the own country is workable only as a new multiplier ("N" when not).
                                LogCall("W1VWX", "CQZoneText=5")
                                LogCall("W1VWY", "CQZoneText=5")
                                Dim types As Func(Of String) = Function() CStr(Scalar("Select group_concat(trim(ContactType), ',') from (Select ContactType from DXLog where ContestNR = @NR order by TS)", nr))
                                Assert.Equal(",N", types())
                                logger.OnUi(Sub()
                                                logger.MenuItem("mnu_ToolsRescoreContest").PerformClick()
                                                WaitForRescore()
                                            End Sub)
                                Assert.Equal(",N", types())
                            End Sub)
    End Sub

    <Fact>
    Public Sub TheCallGivenInTheStationDialogIsTheOwnCountryOfTheScores()
        Dim myCall As String = Station.MyCall
        ' A first start reads the country file before the station has a call.
        logger.OnUi(Sub()
                        Station.MyCall = ""
                        Station.InitCountry()
                        Dim d As New StationDialog
                        d.Show()
                        d.Controls.Find("MyCallText", True).Single.Text = "K1VWX"
                        CType(d.Controls.Find("OKButton", True).Single, Button).PerformClick()
                    End Sub)
        Try
            ' From the US in CQ WW: the own country 0 points, North America 2.
            InContest("CQWWCW", Sub(nr)
                                    LogCall("W1VWX", "CQZoneText=5")
                                    LogCall("VE3VWX", "CQZoneText=4")
                                    Assert.Equal("0 2", PointsInOrder(nr))
                                End Sub)
        Finally
            logger.OnUi(Sub()
                            Station.MyCall = myCall
                            Station.InitCountry()
                            Station.ToRow()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TheCabrilloClaimedScoreIsTheRescoredScoreOfTheSummary()
        InContest("CQWPXSSB", Sub(nr)
                                  ' Imported contacts have no points until the rescore the export asks for.
                                  Dim adi As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserAdifCabrilloFiles, "rescore-test.adi")
                                  File.WriteAllText(adi, "<EOH>" & vbCrLf &
                                      "<CALL:6>ZL2VWX <QSO_DATE:8>20240301 <TIME_ON:4>1200 <FREQ:6>14.200 <MODE:3>SSB <RST_SENT:2>59 <RST_RCVD:2>59 <SRX:1>5 <EOR>" & vbCrLf &
                                      "<CALL:6>JA1VWX <QSO_DATE:8>20240301 <TIME_ON:4>1201 <FREQ:6>14.200 <MODE:3>SSB <RST_SENT:2>59 <RST_RCVD:2>59 <SRX:1>6 <EOR>" & vbCrLf)
                                  logger.OnUi(Sub() ImportADIF(adi))
                                  Dim cabrillo As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserAdifCabrilloFiles, Station.MyCallAsFileName & ".log")
                                  File.Delete(cabrillo)
                                  ' The rescore question is answered Yes.
                                  logger.OnUi(Sub() logger.MenuItem("mnu_FileExportCabrillo").PerformClick())
                                  Dim summary As ScoreSummary = Opened(Of ScoreSummary)("mnu_ViewScoreSummary")
                                  Try
                                      ' Two contacts of 3 points, two prefixes.
                                      Assert.EndsWith("Score : 12", logger.OnUi(Function() summary.SummaryText.Text.Trim))
                                      Assert.Contains("CLAIMED-SCORE: 12", File.ReadAllLines(cabrillo))
                                  Finally
                                      logger.OnUi(Sub() summary.Close())
                                  End Try
                              End Sub)
    End Sub

    ''' <summary>Logs the contacts ("CALL&Box=value&...") in a new contest and reads the status bar's score.</summary>
    Private Function ScoreOf(ByVal contest As String, ByVal subType As String, ParamArray contacts As String()) As String
        Dim shown As String = Nothing
        InContest(contest, Sub(nr)
                               For Each c As String In contacts
                                   LogCall(c.Split("&"c)(0), c.Split("&"c).Skip(1).ToArray)
                               Next
                               logger.WaitFor(Function() Score.TotalRow.ValidQs = contacts.Length)
                               shown = logger.OnUi(Function() Score.ScoreBreakdown() & " " & Score.ScoreString)
                           End Sub, subType)
        Return shown
    End Function

    <Fact>
    Public Sub ASweepstakesScoreIsTwoPointsAContactTimesTheSections()
        Assert.Equal("4/3 24", ScoreOf("SSSSB", "", "W1VWX&SSExchange=5 A 99 CT", "K2VWX&SSExchange=7 B 88 ENY", "W6VWX&SSExchange=9 A 77 SCV", "W1VWY&SSExchange=12 A 66 CT"))
    End Sub

    <Fact>
    Public Sub ACaliforniaQsoPartyScoresPhoneTwoPointsTimesTheCounties()
        ' From outside California: phone 2 points (CW 3), the counties once.
        Assert.Equal("3/2 12", ScoreOf("QSOPARTY", "CA", "W6VWX&RcvNrText=5&Exchange1Text=ALAM", "K6VWX&RcvNrText=12&Exchange1Text=KERN", "N6VWX&RcvNrText=3&Exchange1Text=ALAM"))
    End Sub

    <Fact>
    Public Sub TheGridSquareMapCentresOnTheStationsSquare()
        Dim grid As String = Station.GridSquare
        Dim errors As Integer = logger.LoggedExceptions.Length
        logger.OnUi(Sub() Station.GridSquare = "FN31")
        Dim map As GridSquareMap = Opened(Of GridSquareMap)("GridSquaresMapMenuItem")
        Try
            Assert.Empty(logger.LoggedExceptions.Skip(errors))
            ' The squares around the station's are on the map, its own among them.
            Assert.True(logger.OnUi(Function() map.Mults.ContainsKey("FN31") AndAlso map.Mults.ContainsKey("FN20") AndAlso map.Mults.Count > 9))
        Finally
            logger.OnUi(Sub()
                            map.Close()
                            Station.GridSquare = grid
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub AUserDefinedContestScoresByTheRulesOfItsFile()
        ' Two points a contact, each country once per band, score points times countries.
        File.WriteAllLines(Path.Combine(SharedCode.FilePathMgr.FolderPathUserUdc, "VWXTEST.udc"),
            {"[Contest]", "Name=VWXTEST", "Mode=MIXED", "PointsPerContact=2", "NumMults=1", "MultSqlString=COUNTRY", "IsMultPer=1", "MultMult=1"})
        logger.OnUi(Sub() UserDefContest.LoadUserChoiceContest())
        Assert.Equal("3/2 12", ScoreOf("VWXTEST", "", "ZL2VWX", "JA1VWX", "JA2VWX"))
    End Sub

    <Fact>
    Public Sub AVhfScoreCountsOnePointOnSixMetresTimesTheGridsPerBand()
        Dim freq As Double = logger.OnUi(Function() Station.RadioFor(1).Frequency())
        Try
            ' The frequency typed in the call box tunes the radio.
            logger.OnUi(Sub()
                            w.CallSign.Text = "50125"
                            w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                        End Sub)
            Assert.Equal("3/2 6", ScoreOf("ARRLVHFJAN", "", "W1VWX&GridSquareText=FN31", "K2VWX&GridSquareText=FN20", "W1VWY&GridSquareText=FN31"))
        Finally
            logger.OnUi(Sub()
                            w.CallSign.Text = CStr(freq)
                            w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TheInfoAndLogWindowsShowTheLogWhichChangesAndDeletesContacts()
        InContest("DX", Sub(nr)
                            LogCall("VK9VWY")
                            Dim freq As Double = logger.OnUi(Function() Station.RadioFor(1).Frequency())
                            Dim errors As Integer = logger.LoggedExceptions.Length
                            Dim info As InfoWindow = Opened(Of InfoWindow)("mnu_WindowInfo")
                            Dim log As Log = Opened(Of Log)("mnu_WindowLog")
                            Try
                                ' The rate graph steps by the saved interval (an hour by default).
                                Assert.Empty(logger.LoggedExceptions.Skip(errors))
                                Dim c As Contact = logger.OnUi(Function() log.grd_log.Objects.Cast(Of Contact).Single(Function(x) x.CallSign = "VK9VWY"))
                                logger.OnUi(Sub()
                                                log.grd_log.SelectedObject = c
                                                log.ChangeData(1, "vw1op")
                                            End Sub)
                                Assert.Equal("VW1OP", CStr(Scalar("Select Operator from DXLog where ContestNR = @NR", nr)))
                                ' A changed frequency moves the contact to its band; the radio jumps to it.
                                logger.OnUi(Sub()
                                                log.grd_log.SelectedObject = log.grd_log.Objects.Cast(Of Contact).Single(Function(x) x.CallSign = "VK9VWY")
                                                log.ChangeData(3, "7025")
                                            End Sub)
                                Assert.Equal("7025.0 7.0", CStr(Scalar("Select printf('%.1f %.1f', Freq, Band) from DXLog where ContestNR = @NR", nr)))
                                logger.OnUi(Sub() log.mnu_ToolsJumpToFrequency_Click(log, EventArgs.Empty))
                                Assert.Equal(7025.0, logger.OnUi(Function() Station.RadioFor(1).Frequency()))
                                ' Delete (its question answered Yes) moves the contact out of the contest.
                                logger.OnUi(Sub()
                                                log.grd_log.SelectedObject = log.grd_log.Objects.Cast(Of Contact).Single(Function(x) x.CallSign = "VK9VWY")
                                                log.mnu_EditDelete.PerformClick()
                                            End Sub)
                                Assert.Equal(0L, CLng(Scalar("Select count(*) from DXLog where ContestNR = @NR", nr)))
                            Finally
                                logger.OnUi(Sub()
                                                info.Close()
                                                log.Close()
                                                w.CallSign.Text = CStr(freq)
                                                w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                                            End Sub)
                            End Try
                        End Sub)
    End Sub

    <Fact>
    Public Sub AReceivedQtcIsLoggedWhenItsRowIsConfirmed()
        Dim myCall As String = Station.MyCall
        ' Only European stations receive QTCs.
        logger.OnUi(Sub()
                        Station.MyCall = "DL5VWX"
                        Station.InitCountry()
                    End Sub)
        Try
            InContest("WAECW", Sub(nr)
                                   Dim qtc As QTCWindow = logger.OnUi(Function()
                                                                          w.CallSign.Text = "K1VWX"
                                                                          w.mnu_WAEQTCMode_Click(w, EventArgs.Empty)
                                                                          Return QTCWindow1
                                                                      End Function)
                                   Try
                                       logger.OnUi(Sub()
                                                       qtc.QTCHeader.Text = "3/2"
                                                       qtc.QTCLinesA(0).Text = "1234"
                                                       qtc.QTCLinesB(0).Text = "W2VWX"
                                                       qtc.QTCLinesC(0).Text = "5"
                                                       qtc.CfmBtn(0).PerformClick()
                                                   End Sub)
                                       Assert.Equal("K1VWX RQTC 3/2 1234 W2VWX 5", CStr(Scalar("Select Call || ' ' || Exchange1 || ' ' || MiscText || ' ' || SNT || ' ' || RCV || ' ' || NR from DXLog where ContestNR = @NR", nr)))
                                       Assert.False(logger.OnUi(Function() qtc.CfmBtn(0).Enabled))
                                   Finally
                                       logger.OnUi(Sub() w.mnu_WAEQTCMode_Click(w, EventArgs.Empty))
                                   End Try
                               End Sub)
        Finally
            logger.OnUi(Sub()
                            Station.MyCall = myCall
                            Station.InitCountry()
                        End Sub)
        End Try
    End Sub
    <Fact>
    Public Sub TheLogWindowListsTheContactsUnderItsHeaders()
        InContest("DX", Sub(nr)
                            LogCall("VK9VWZ")
                            LogCall("ZS6VWZ")
                            Dim log As Log = Opened(Of Log)("mnu_WindowLog")
                            Try
                                ' The list shows one row per contact, its cells under the contest's columns.
                                Dim shown = logger.OnUi(Function() (log.grd_log.Visible, log.grd_log.View,
                                                                    String.Join("|", log.grd_log.Columns.Cast(Of ColumnHeader).Take(3).Select(Function(c) c.Text)),
                                                                    log.grd_log.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(0).Text & " " & i.SubItems(1).Text).ToArray))
                                Assert.Equal((True, View.Details, "Time|Call|Freq"), (shown.Item1, shown.Item2, shown.Item3))
                                Dim t As String = CDate(Scalar("Select TS from DXLog where ContestNR = @NR order by TS", nr)).ToString("yyyy-MM-dd HH:mm")
                                Assert.Equal({t & " VK9VWZ", "ZS6VWZ"}, {shown.Item4(0), shown.Item4(1).Split(" "c).Last})
                            Finally
                                logger.OnUi(Sub() log.Close())
                            End Try
                        End Sub)
    End Sub

    <Fact>
    Public Sub TheScoreSummaryShowsTheScoreOfARescore()
        InContest("CQWPXSSB", Sub(nr)
                                  ' 20 m from a US station: other continents 3 points, each prefix once.
                                  LogCall("ZL2VWZ", "RcvNrText=5")
                                  LogCall("JA1VWZ", "RcvNrText=6")
                                  DXLogDb.ExecuteNonQuery("Update DXLog set Points = 0 where ContestNR = @NR", New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", nr)})
                                  Dim summary As ScoreSummary = Opened(Of ScoreSummary)("mnu_ViewScoreSummary")
                                  Try
                                      Assert.EndsWith("Score : 0", logger.OnUi(Function() summary.SummaryText.Text.Trim))
                                      logger.OnUi(Sub() logger.MenuItem("mnu_ToolsRescoreContest").PerformClick())
                                      Assert.True(logger.WaitFor(Function() summary.SummaryText.Text.Trim.EndsWith("Score : 12")), logger.OnUi(Function() summary.SummaryText.Text))
                                      logger.OnUi(Sub() WaitForRescore())
                                  Finally
                                      logger.OnUi(Sub() summary.Close())
                                  End Try
                              End Sub)
    End Sub

    <Fact>
    Public Sub TheSendQtcLinesAreTheLoggedContactsAndSendLogsThem()
        ' A station outside Europe sends QTCs of its contacts to a European station (Ctrl+Z); a row
        ' goes out on the Again key, a new user's F8 (on the TU key the window would save and close).
        Dim mode As String = logger.OnUi(Function() Station.RadioFor(1).Mode)
        logger.OnUi(Sub()
                        w.CallSign.Text = "CW"
                        w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                    End Sub)
        InContest("WAECW", Sub(nr)
                               LogCall("DL1VWZ", "RcvNrText=11")
                               LogCall("G3VWZ", "RcvNrText=12")
                               Dim qtc As QTCWindow = logger.OnUi(Function()
                                                                      w.CallSign.Text = "OK1VWZ"
                                                                      w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Control Or Keys.Z))
                                                                      Return QTCWindow1
                                                                  End Function)
                               Try
                                   Dim t As String = CDate(Scalar("Select TS from DXLog where ContestNR = @NR order by TS", nr)).ToString("HHmm")
                                   Assert.Equal({"1/2", t & " DL1VWZ 11", "G3VWZ 12", ""},
                                                logger.OnUi(Function() {qtc.QTCHeader.Text, qtc.QTCLinesA(0).Text & " " & qtc.QTCLinesB(0).Text & " " & qtc.QTCLinesC(0).Text,
                                                                        qtc.QTCLinesB(1).Text & " " & qtc.QTCLinesC(1).Text, qtc.QTCLinesB(2).Text}))
                                   logger.OnUi(Sub() qtc.QTCBtn(0).PerformClick())
                                   logger.OnUi(Sub() qtc.QTCBtn(1).PerformClick())
                                   Assert.Equal("OK1VWZ SQTC 1/2 " & t & " DL1VWZ 11", CStr(Scalar("Select Call || ' ' || Exchange1 || ' ' || MiscText || ' ' || SNT || ' ' || RCV || ' ' || NR from DXLog where ContestNR = @NR and Exchange1 = 'SQTC' order by TS", nr)))
                                   Assert.Equal("G3VWZ 12", CStr(Scalar("Select RCV || ' ' || NR from DXLog where ContestNR = @NR and Exchange1 = 'SQTC' order by TS desc", nr)))
                               Finally
                                   logger.OnUi(Sub()
                                                   If QTCWindow1 IsNot Nothing Then w.mnu_WAEQTCMode_Click(w, EventArgs.Empty)
                                                   w.CallSign.Text = mode
                                                   w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                                               End Sub)
                               End Try
                           End Sub)
    End Sub

    <Fact>
    Public Sub GridFieldShowsTheWorldMapPutInTheUserFolder()
        ' A map of over 300000 bytes, as the download writes it (noise, so that its PNG stays that big).
        Dim map As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserSupportFiles, "WorldLoRes.png")
        Dim rnd As New Random(1)
        Using bmp As New Drawing.Bitmap(600, 400)
            For x As Integer = 0 To 599
                For y As Integer = 0 To 399
                    bmp.SetPixel(x, y, Drawing.Color.FromArgb(rnd.Next(256), rnd.Next(256), rnd.Next(256)))
                Next
            Next
            bmp.Save(map, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim field As GridField = Opened(Of GridField)("GridFieldMapMenuItem")
        Try
            Assert.True(logger.WaitFor(Function() field.Panels.Length > 0 AndAlso field.Panels(0).BackgroundImage IsNot Nothing), "no world map behind the grid")
        Finally
            logger.OnUi(Sub() field.Close())
            File.Delete(map)
        End Try
    End Sub

    <Fact>
    Public Sub TheGridSquareMultsWindowOfAHamSpiritContestShowsItsSectors()
        ' Every Ham Spirit contest (CW, SSB or both) keeps its sector in MiscText.
        InContest("HAMSPIRCW", Sub(nr)
                                   Dim mults As GridSquareMults = logger.OnUi(Function() GridSquareMults.GetInstance())
                                   logger.OnUi(Sub() mults.FormLoad())
                                   Assert.Equal("Sectors MiscText", mults.WindowName & " " & mults.MultType)
                               End Sub)
    End Sub

    <Fact>
    Public Sub GridFieldMarksTheFieldsOfTheLocatorsLoggedOnTheBand()
        Dim freq As Double = logger.OnUi(Function() Station.RadioFor(1).Frequency())
        Try
            logger.OnUi(Sub()
                            w.CallSign.Text = "50125"
                            w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                        End Sub)
            InContest("ARRLVHFJAN", Sub(nr)
                                        LogCall("W1VWG", "GridSquareText=FN31")
                                        ' Opened after the contact, the window reads the worked fields from the log.
                                        Dim field As GridField = Opened(Of GridField)("GridFieldMapMenuItem")
                                        Try
                                            Assert.True(logger.WaitFor(Function() field.Mults.ContainsKey("FN") AndAlso CInt(field.Mults("FN").GetValue(0)) = 1), "FN is not marked worked")
                                        Finally
                                            logger.OnUi(Sub() field.Close())
                                        End Try
                                    End Sub)
        Finally
            logger.OnUi(Sub()
                            w.CallSign.Text = CStr(freq)
                            w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                        End Sub)
        End Try
    End Sub
End Class
