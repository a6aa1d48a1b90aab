' Holds the scoring and logging rules for the three CQWPX contest modes and SASPRINT, as an
' IContest override. Initialize must run first: it stores the api object that IsSASPRINT reads,
' and most other methods branch on IsSASPRINT. ComputePoints gives each contact's points,
' MultSqlString and MultSqlString2 give the SQL filters used to find multipliers, and ComputeScore
' combines the totals. The LOGFORM region sets the log and entry columns and the exchange text,
' and the LOGSTUFFCODE region sets the contest time window.
Namespace AlleRel.Net
Friend Class CCqWpx
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' api must be assigned before anything calls IsSASPRINT, because that check reads
        ' api.ContestName.
        api = interface_Renamed

        ' Registers four contest entries, one per mode plus SASPRINT. SASPRINT differs in its mode
        ' "BOTH" and in its fifth argument, 3 instead of 2.
        api.AddChgContest("CQWPXRTTY", "CQ WPX RTTY", "CQ-WPX-RTTY", "RTTY", 2, "WPXPrefix", "N/A", "N/A", 2, 2, "3.0")
        api.AddChgContest("CQWPXCW", "CQ WPX  CW", "CQ-WPX-CW", "CW", 2, "WPXPrefix", "N/A", "N/A", 2, 2, "3.0")
        api.AddChgContest("CQWPXSSB", "CQ WPX SSB", "CQ-WPX-SSB", "SSB", 2, "WPXPrefix", "N/A", "N/A", 2, 2, "3.0")
        api.AddChgContest("SASPRINT", "SA SPRINT", "SA-SPRINT", "BOTH", 3, "WPXPrefix", "N/A", "N/A", 2, 2, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides ReadOnly Property CabrilloSubmissionEmailAddress As String
        Get
            ' Chooses the submission address from the current instance's contest name. SASPRINT
            ' and any unlisted name fall back to the base class value.
            Select Case Station.CurrentContestInstance.ContestName
                Case "CQWPXCW"
                    Return "Contest Sponsor <cw@cqwpx.com>"
                Case "CQWPXSSB"
                    Return "Contest sponsor <ssb@cqwpx.com>"
                Case "CQWPXRTTY"
                    Return "Contest sponsor <rtty@cqwpx.com>"
                Case Else
                    Return MyBase.CabrilloSubmissionEmailAddress
            End Select
        End Get
    End Property

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return True
    End Function

    Friend Overrides Function Nummults() As Short
        ' SASPRINT counts two multipliers, prefix and country, which matches MultSqlString2, the
        ' IsMultiplier2 log column and the "WPX,Cty" summary names.
        If IsSASPRINT() Then
            Return 2
        End If

        Return 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Every SASPRINT contact scores 1. For the other contests, Select Case True takes the
        ' first true case, so the order below decides the result. A contact on another continent
        ' scores 3 at 14000 or above and 6 below, in any mode. For example, an RTTY contact with
        ' another continent at 7080 matches the third case and scores 6 before the RTTY case is
        ' reached. The result stays 0 if no case matches.
        ComputePoints = 0
        If IsSASPRINT() Then
            Return 1
        End If

        Select Case True
            Case api.IsSameCountry(c)
                ComputePoints = 1

                If IsRTTY() And c.Freq >= 14000 Then ComputePoints = 1
                If IsRTTY() And c.Freq < 14000 Then ComputePoints = 2

            Case Not api.IsSameContinent(c) And c.Freq >= 14000
                ComputePoints = 3

            Case Not api.IsSameContinent(c) And c.Freq < 14000
                ComputePoints = 6

            ' Only same-continent, different-country contacts reach here. RTTY gives 2 or 4
            ' whatever the continent; otherwise NA stations score double the other continents.
            Case api.IsSameContinent(c) And IsRTTY()
                If c.Freq >= 14000 Then ComputePoints = 2
                If c.Freq < 14000 Then ComputePoints = 4

            Case api.IsSameContinent(c) And (c.Country.Continent <> "NA") And (c.Freq >= 14000)
                ComputePoints = 1

            Case api.IsSameContinent(c) And (c.Country.Continent <> "NA") And (c.Freq < 14000)
                ComputePoints = 2

            Case api.IsSameContinent(c) And (c.Country.Continent = "NA") And (c.Freq >= 14000)
                ComputePoints = 2

            Case api.IsSameContinent(c) And (c.Country.Continent = "NA") And (c.Freq < 14000)
                ComputePoints = 4
        End Select

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Pads the serial number to at least four digits: 7 becomes "0007", and 12345 keeps all
        ' five digits.
        Return Format(c.NR, "0000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Format(c.SentNR, "0000")
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        If IsSASPRINT() Then
            ' In SASPRINT only stations in SA give a prefix multiplier; for everyone else the
            ' sentinel "EXIT" is returned instead of a condition.
            If c.country.continent = "SA" Then
                ' Appending "" turns a Nothing prefix into an empty string, and doubling single
                ' quotes keeps the value a valid SQL literal.
                Return "WPXPrefix = '" & Replace(c.WPXPrefix & "", "'", "''") & "'"
            End If

            Return "EXIT"
        End If

        Return "WPXPrefix = '" & Replace(c.WPXPrefix & "", "'", "''") & "'"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        ' The checks run in order and each one overwrites the last, so a wrong-band SASPRINT
        ' contact reports the band error even when its serial number is also missing.
        QsoErrorString = ""
        If c.NR = 0 Then QsoErrorString = "Missing/Invalid Serial Number"
        ' The range excludes 7000 itself and includes 14300: a contact at 7000 is flagged, one at
        ' 14300 is not.
        If IsSASPRINT() AndAlso (c.Freq <= 7000 Or c.Freq > 14300) Then QsoErrorString = "QSO on wrong band"
    End Function

#Region "LOGFORM"

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim itm As LogItems = CObj_Renamed
        ' Columns are added with their widths. SASPRINT inserts its country prefix and second
        ' multiplier columns just before Points.
        itm.Add(LogItem.LogItemNameType.Timestamp, 1500)
        itm.Add(LogItem.LogItemNameType.CallSign, 1200)
        itm.Add(LogItem.LogItemNameType.Frequency, 900)
        itm.Add(LogItem.LogItemNameType.SentReport, 500)
        itm.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        itm.Add(LogItem.LogItemNameType.SentNR, 600)
        itm.Add(LogItem.LogItemNameType.NR, 600)
        itm.Add(LogItem.LogItemNameType.WPXPrefix, 600)
        itm.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        If IsSASPRINT() Then
            itm.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            itm.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        End If
        itm.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv    SntNR     RcvNR"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim itm As LogItems = CObj_Renamed
        ' The four fields follow the label order in FrameText: sent report, received report, sent
        ' number, received number.
        itm.Add(LogItem.LogItemNameType.SNTText, 450)
        itm.Add(LogItem.LogItemNameType.RCVText, 450)
        itm.Add(LogItem.LogItemNameType.SntNrText, 700)
        itm.Add(LogItem.LogItemNameType.RcvNrText, 700)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function

#End Region

#Region "LOGSTUFFCODE"
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        If IsSASPRINT() Then
            ' Formatting as yyyy-MM-dd and converting back drops the time of day. Weekday with
            ' Saturday as the first day gives Saturday 1, Sunday 2, Monday 3, so subtracting it
            ' and adding 1 lands on the Saturday on or before dte. Adding 21/24 of a day sets
            ' 21:00 for SASPRINT. For example, a Monday date goes back 3 days and forward 1, to
            ' Saturday.
            Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate _
                - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + (21 / 24))
        Else
            Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate _
                - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
        End If
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        If IsSASPRINT() Then
            ' SASPRINT ends at 23:00 on the same Saturday, two hours after its start.
            Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate _
                - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + (23 / 24))

        Else
            ' The other contests run two full days from Saturday 00:00, ending at Monday 00:00.
            Return Date.FromOADate(StartOfContest(dte).ToOADate + 2)
        End If
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 60
    End Function
#End Region
    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        If IsSASPRINT() Then
            ' In SASPRINT the second multiplier is the country prefix, quoted in the same way as
            ' the WPX prefix. Other contests get the "EXIT" sentinel.
            Return "CountryPrefix = '" & Replace(c.CountryPrefix & "", "'", "''") & "'"
        End If

        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function


    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of all multiplier counts. For example, 400 points with
        ' 40 prefixes and 10 countries gives 400 × 50 = 20000.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        If IsSASPRINT() Then
            Return "WPX,Cty"
        Else
            Return "WPX"
        End If
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' Follows the current instance's IsMultiMultiOrMultiTwo flag, so serial numbers run per
        ' band only for those entry types.
        IsQsoNumbersByBand = Station.CurrentContestInstance.IsMultiMultiOrMultiTwo
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""
    End Function

    Friend Overrides Overloads Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    Friend Function IsSASPRINT() As Boolean
        ' The plain string compare is case-sensitive and needs api to be set by Initialize.
        Return api.ContestName = "SASPRINT"
    End Function

End Class
End Namespace
