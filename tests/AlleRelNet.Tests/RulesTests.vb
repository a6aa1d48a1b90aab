Imports System.Data.SQLite
Imports System.Globalization
Imports System.Threading

''' <summary>
''' The rules the jobs rest on: band lookups (spots, contacts, band maps), the tokenizers of the
''' network messages and exchanges, the culture-free forms of dates and numbers the databases, the
''' settings and the network carry.
''' </summary>
<Collection("Logger")>
Public Class RulesTests
    Private ReadOnly logger As StartedLogger

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
    End Sub

    <Fact>
    Public Sub BandsIncludeTheirEdgesAndNothingBeside()
        Dim edges As (Low As Double, High As Double, Band As Single)() = {
            (1800, 2000, 1.8!), (3500, 4000, 3.5!), (7000, 7300, 7), (10100, 10150, 10), (14000, 14350, 14),
            (18068, 18168, 18), (21000, 21450, 21), (24890, 24990, 24), (28000, 29700, 28), (50000, 54000, 50), (144000, 148000, 144)}
        For Each e In edges
            Assert.Equal(e.Band, BandFor(e.Low))
            Assert.Equal(e.Band, BandFor(e.High))
            Assert.Equal(0!, BandFor(e.Low - 0.01))
            Assert.Equal(0!, BandFor(e.High + 0.01))
        Next
        Assert.Equal(0.136!, BandFor(135.7))
        Assert.Equal(400000000.0!, BandFor(400000000000.0))
        Assert.Equal((1, 160), (BandIndexFor(1800), MeterBandFor(1800)))
        Assert.Equal((13, 2), (BandIndexFor(144000), MeterBandFor(144000)))
        ' A round name below the band's edge is no frequency of it.
        Assert.Equal((0, 0), (BandIndexFor(10000), MeterBandFor(10000)))
    End Sub

    <Fact>
    Public Sub ModeSegmentsOfABandComeFromTheLoadedBandTables()
        ' The started program has loaded the standard segments (80 m: CW 3500-3600, SSB 3600-4000).
        Assert.Equal((3500.0, 3600.0), (BandBottom(3550, "CW"), BandTop(3550, "CW")))
        Assert.Equal((3600.0, 4000.0), (BandBottom(3550, "LSB"), BandTop(3550, "LSB")))
        ' A digital mode without a segment of its own takes the CW one; no mode, the whole band.
        Assert.Equal(3600.0, BandTop(3550, "RTTY"))
        Assert.Equal((3500.0, 4000.0), (BandBottom(3550), BandTop(3550)))
        ' The band's name times 1000 (BandFor(f) * 1000) names the band too; outside the bands, 0.
        Assert.Equal(10100.0, BandBottom(10000, "CW"))
        Assert.Equal(0.0, BandBottom(9000, "CW"))
    End Sub

    <Fact>
    Public Sub TokenizersSplitMessagesAndExchanges()
        Dim msg As String = "05%K1ABC%QSO%"
        Assert.Equal("05", NextToken(msg))
        Assert.Equal("K1ABC%QSO%", msg)
        msg = "abc"
        Assert.Equal("abc", NextToken(msg))
        Assert.Equal("", msg)
        Assert.Equal("5NN", FirstToken("  5NN  14 ", " "))
        Assert.Equal("14", LastToken("  5NN  14 ", " "))
        Assert.Equal("A 1", AllButLastToken("A 1  B", " "))
        Assert.Equal("", AllButLastToken("B", " "))
    End Sub

    <Fact>
    Public Sub DatesAndNumbersRoundTripUnderACommaDecimalCulture()
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim ts As Date = #2024-03-05 14:07:09#
            Assert.Equal("2024-03-05 14:07:09", uTS(ts))
            Assert.Equal(ts, CDate(uTS(ts)))
            Assert.Equal("14025.50", uNum(14025.5))
            Assert.Equal(14025.5, LocalNum(uNum(14025.5)))
            Assert.Equal(14025.5D, uDecimal("14025.5"))
            ' The user's own form is still read.
            Assert.Equal(14025.5D, uDecimal("14025,5"))
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub CqWwContactWithoutZoneIsReportedMissing()
        Dim c As New Contact
        Assert.Equal("Missing/Invalid Zone", New CCqWw().QsoErrorString(c))
        c.ZN = 14
        Assert.Equal("", New CCqWw().QsoErrorString(c))
    End Sub

    <Fact>
    Public Sub RookieRoundupCountsChecksOfTheLastThreeYearsOnly()
        ' The station (N1TST, the default check) is no rookie; a rookie contact scores 2, any other 0.
        Dim rr As New CArrlRR With {.api = New ContestPlugInAPI}
        Dim y As Integer = Year(Station.CurrentContestInstance.StartDate) - 2000
        Dim c As New Contact With {.CK = y - 2}
        Assert.Equal(2, rr.ComputePoints(c))
        c.CK = y - 3
        Assert.Equal(0, rr.ComputePoints(c))
    End Sub

    <Fact>
    Public Sub AContactOnTheFirstDayOfAContestFallsInThatWeekendsContest()
        ' Friday 2024-03-08 and Saturday 2024-03-09: the contest runs that weekend, not the one before.
        Assert.Equal(#2024-03-08 21:00:00#, New CHOLYLAND().StartOfContest(#2024-03-08 22:00:00#))
        Assert.Equal(#2024-03-08 13:00:00#, New CNRRL().StartOfContest(#2024-03-08 14:00:00#))
        Assert.Equal(#2024-03-09 06:00:00#, New CREF().StartOfContest(#2024-03-09 07:00:00#))
        ' The other days of the weekend keep their start.
        Assert.Equal(#2024-03-08 21:00:00#, New CHOLYLAND().StartOfContest(#2024-03-09 10:00:00#))
        Assert.Equal(#2024-03-09 06:00:00#, New CREF().StartOfContest(#2024-03-10 10:00:00#))
    End Sub

    <Fact>
    Public Sub ARussianContactWithoutAZoneTakesTheZoneOfItsCall()
        Dim c As New Contact With {.CallSign = "R1ANA"}
        Assert.Equal("MiscText = '1'", New CRUCupRTTY().MultSqlString2(c))
    End Sub

    <Fact>
    Public Sub AUsCallInAHamSpiritContestTakesTheItuZoneOfItsCallArea()
        ' The country file gives the United States ITU zone 8; a W6 call is in zone 6.
        Assert.Equal(6S, New CHamSpirit().ConvertZone(New Contact With {.CallSign = "W6ABC"}))
    End Sub

    <Fact>
    Public Sub AContestWithoutMultipliersScoresItsPoints()
        ' Outside RUSYLOM this class runs contests with no multiplier: the score is the point total.
        Assert.NotEqual("RUSYLOM", Station.CurrentContest.Name)
        Dim rules As New CRusYLOM With {.api = New ContestPlugInAPI}
        Assert.Equal(0S, rules.Nummults())
        Assert.Equal(40D, rules.ComputeScore(40, 0, 0, 0))
    End Sub

    <Fact>
    Public Sub AUserDefinedSerialContestTakesATypedNumberAsTheSerial()
        Dim savedExchange As String = UserDefContest.CDefaultcontestexchange
        Dim savedName As String = UserDefContest.CName
        UserDefContest.CDefaultcontestexchange = "001"
        UserDefContest.CName = "MYSERIAL"
        Try
            Dim c As Object = New Contact
            ' A control is made on the window's thread, as the program makes its boxes.
            Dim box As Object = logger.OnUi(Function() New TextBox With {.Text = "15"})
            Call New CUserChoice().Exchange1Changed(c, box)
            Assert.Equal(15, CInt(c.NR))
            Assert.NotEqual("15", c.Sect)
        Finally
            UserDefContest.CDefaultcontestexchange = savedExchange
            UserDefContest.CName = savedName
        End Try
    End Sub

    <Fact>
    Public Sub ARussianChampionshipExchangeWithALetterForItsZoneIsReportedAsABadZone()
        Dim rules As New CRFChamp With {.api = New ContestPlugInAPI}
        Dim c As Object = New Contact With {.CountryPrefix = "UA", .Exchange1 = "A123"}
        Assert.Equal("Zone number should be from 1 to 7!", rules.QsoErrorString(c))
    End Sub

    <Fact>
    Public Sub ARussianChampionshipPortableCallKeepsTheOblastOfItsCall()
        ' No oblast list is bundled: the user's imported list says 3A is Moscow (MA).
        AdminDb.LookupTable.InsertInto("OBLAST", "3A", "MA")
        Try
            Dim rules As New CRFChamp With {.api = New ContestPlugInAPI}
            Dim home As Object = New Contact With {.CallSign = "RA3AA", .CountryPrefix = "UA"}
            Dim portable As Object = New Contact With {.CallSign = "RA3AA/P", .CountryPrefix = "UA"}
            Assert.Equal("MA", rules.OblastFor(home))
            Assert.Equal("MA", CStr(home.Sect))
            Assert.Equal("MA", rules.OblastFor(portable))
            Assert.Equal("MA", CStr(portable.Sect))
        Finally
            AdminDb.LookupTable.DeleteByTypeAndAbbreviation("OBLAST", "3A")
        End Try
    End Sub

    <Fact>
    Public Sub ThePhoneDigContestIsRegisteredAsAPhoneContest()
        Dim savedDigital As Boolean = AlleRelCommon.UsesDigitalTimeRoutine
        Try
            Call New CDIG().Initialize(New ContestPlugInAPI)
        Finally
            AlleRelCommon.UsesDigitalTimeRoutine = savedDigital
        End Try
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select Mode, CabrilloName from Contest where Name = @Name", New List(Of SQLiteParameter) From {New SQLiteParameter("@Name", "DIGSSB")})
            Assert.True(rdr.Read())
            Assert.Equal(("SSB", "DIG-SSB"), (CStr(rdr("Mode")), CStr(rdr("CabrilloName"))))
        End Using
    End Sub

    <Fact>
    Public Sub AnRccFieldDayOperatorOfAnyCountryScoresCountriesAndDistricts()
        ' The station (N1TST) is in a country the national field day rules don't list.
        Dim rules As New CFdReg1 With {.api = New ContestPlugInAPI}
        Assert.False(rules.IsValidCty())
        Dim result = logger.OnUi(Function()
                                     Dim saved As String = Station.CurrentContest.Name
                                     Station.CurrentContest.Name = "FD-RCC-CW"
                                     Try
                                         Return (rules.MultSqlString(New Contact With {.CountryPrefix = "DL"}), rules.ComputeScore(100, 3, 5, 0))
                                     Finally
                                         Station.CurrentContest.Name = saved
                                     End Try
                                 End Function)
        ' 100 points times 3 countries plus 5 districts.
        Assert.Equal(("CountryPrefix = 'DL'", 800D), result)
    End Sub

    <Fact>
    Public Sub ALogLineWithTheOwnCallIsSearchedByColumnName()
        Dim line As New LogItems
        line.Add(LogItem.LogItemNameType.CallSign, 1100)
        line.Add(LogItem.LogItemNameType.MyCall, 1100)
        Assert.True(line.Contains("MyCall"))
        Assert.False(line.Contains("SNTText"))
    End Sub
End Class
