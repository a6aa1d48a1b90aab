' Implements the CQ South America SSB contest rules as a plug-in on the IContest base. Initialize
' must run first, because it registers the contest with the host and stores the API in api, which
' the scoring and multiplier methods later query. For each contact, SpacePressed fills in the
' continent, ComputePoints gives its QSO points, and MultSqlString and MultSqlString2 build
' WHERE-clause fragments for the two multipliers: South American country prefix and continent.
' ComputeScore and the SQL from ScoreSqlString both score total points times the sum of the
' multiplier counts.
Namespace AlleRel.Net
Friend Class CCQSA
    Inherits IContest

    Public Sub New()

    End Sub

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ""
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest with CountryPrefix and Continent as its two multiplier fields, in
        ' the same order as the "SA,Con" names from ScoreSummaryMultNames and the count of 2 from
        ' Nummults.
        api.AddChgContest("CQSASSB", "CQ South America SSB Contest (October)", "CQSA-SSB", "SSB", 2, "CountryPrefix", "Continent", "N/A", 2, 2, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' A callsign ending in "/MM" gets 3 points and jumps straight to the return, so it also skips
    ''' the 10-point rule below.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim Points As Integer = 0
        If Strings.Right(c.Callsign, 3) = "/MM" Then
            Points = 3
            GoTo GetOut
        End If

        ' Points come from distance: 1 for my own country, 2 for another country on my continent,
        ' otherwise 3.
        If api.IsSameCountry(c) = True Then
            Points = 1
        ElseIf api.IsSameContinent(c) = True Then
            Points = 2
        ElseIf api.IsSameContinent(c) = Not True Then
            Points = 3
        End If

        ' A station outside South America gets 10 points for any South American contact, replacing
        ' the value above. For example, a European working a Brazilian first gets 3 points, then
        ' 10. A South American working another South American country keeps 2.
        If IsMeSA() = False And IsSA(c) = True Then
            Points = 10
        End If
GetOut:
        Return Points
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The "000" format pads the serial to at least three digits, so 7 becomes "007" and 1234
        ' stays "1234".
        Return Format(c.NR, "000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Format(c.SentNR, "000")
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "STATE"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim strError As String = ""

        ' Only a zero serial is flagged as an error, and any nonzero number passes.
        If c.NR = 0 Then
            strError = "Missing/Invalid Serial Number"
        End If

        Return strError
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [cObj] As LogItems = DirectCast(CObj_Renamed, LogItems)
        [cObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [cObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [cObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [cObj].Add(LogItem.LogItemNameType.Mode, 500)
        [cObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [cObj].Add(LogItem.LogItemNameType.SentNR, 500)
        [cObj].Add(LogItem.LogItemNameType.NR, 500)
        [cObj].Add(LogItem.LogItemNameType.MiscText, 500)
        [cObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [cObj].Add(LogItem.LogItemNameType.CountryPrefix, 600)
        [cObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [cObj].Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt    Rcv    SntNR     RcvNR"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [cObj] As LogItems = DirectCast(CObj_Renamed, LogItems)

        ' The four entry fields match the labels in FrameText, in the same order: Snt, Rcv, SntNR,
        ' RcvNR.
        [cObj].Add(LogItem.LogItemNameType.SNTText, 470)
        [cObj].Add(LogItem.LogItemNameType.RCVText, 470)
        [cObj].Add(LogItem.LogItemNameType.SntNrText, 500)
        [cObj].Add(LogItem.LogItemNameType.RcvNrText, 500)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Fills the continent from the country lookup. MiscText shows it in the log, and Continent
        ' is the field MultSqlString2 compares.
        c.MiscText = c.Country.Continent
        c.Continent = c.Country.Continent
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' The Build part of the assembly version is left out, so the result is
        ' Major.Minor.Revision.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        Return Version
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function


    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "#"
        Return DefaultContestExchange
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function
    Friend Overrides Function SpecialInstructions() As String
        Return "Please make sure that information in the header of the log file is correct."
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Formatting to yyyy-MM-dd drops the time of day. Weekday with vbSaturday returns 1 for
        ' Saturday, so the result is the most recent Saturday on or before dte. For example, a
        ' Monday gives 3, and the date minus 2 days is Saturday at midnight.
        StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest ends two days after that Saturday midnight, which is Monday at midnight.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Each multiplier counts once in the whole contest, not once per band.
        Return IContest.MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Return string to go in WHERE clause for multiplier test.
        ' IsMult1, IsMult2, Ismult3 are updated with the result.
        If Strings.Len(c.Continent) = 0 Then
            ' Contacts that never went through SpacePressed get their continent filled here, so
            ' the clause below does not compare against an empty string.
            c.Continent = c.Country.Continent
        End If
        ' Any single quote is doubled so the continent can sit inside the SQL string literal.
        MultSqlString2 = "Continent = '" & Replace(CStr(c.Continent), "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' "EXIT" is returned for "/MM" callsigns and for contacts outside South America, so only
        ' South American countries are tested as the first multiplier. MultSqlString3 always
        ' returns "EXIT", so only two multiplier tests are built.
        Dim SqlString As String = "EXIT"

        If Strings.Right(c.Callsign, 3) = "/MM" Then GoTo ExitSub

        If IsSA(c) = True Then
            ' IsMult1, IsMult2, Ismult3 are updated with the result and 
            ' returned to the calling sub in c.
            SqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End If

ExitSub:
        Return SqlString
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' For example, 100 points with 5 South American countries and 3 continents gives 100 × (5
        ' + 3 + 0) = 800.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Dim TotalScoreString As String
        ' Summing the per-contact IsMultiplier flags counts the multipliers. This gives the same
        ' formula as ComputeScore, but computed in the query.
        TotalScoreString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
        ScoreSqlString = TotalScoreString
        Return ScoreSqlString
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "SA,Con"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Private Function IsMeSA() As Boolean
        ' Return True if my country is in South America, false otherwise
        IsMeSA = False
        ' The test is true only when the host reports exactly "SA" as my continent.
        If api.MyContinent() = "SA" Then
            IsMeSA = True
        End If
    End Function

    Private Function IsSA(ByRef c As Object) As Boolean
        ' Given a contact c, return true if station is in South America, otherwise false
        IsSA = False
        ' Reads the continent from the country lookup, not from c.Continent, so it works before
        ' SpacePressed has filled that field.
        If c.Country.Continent = "SA" Then
            IsSA = True
        End If
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
