' Scoring and entry rules for the Volta RTTY contest as a plug-in over IContest, driven through
' the ContestPlugInAPI handed to Initialize and stored in api. ComputePoints looks up base points
' from the two CQ zones, doubles some bands for other-continent QSOs, and fills c.Sect, which
' MultSqlString2 then turns into a multiplier predicate. IsVolta splits stations into five listed
' country prefixes and everyone else, and most rules branch on it. ComputeScore calls DXMult
' first, because DXMult recomputes the VoltaICM field that the score formula reads.
Imports System.Data.SQLite
Namespace AlleRel.Net
Friend Class CVoltaRTTY
    Inherits IContest

    Public a1 As Integer

    ''' <summary>
    ''' Base points from the last ComputePoints lookup, before the band doubling and zeroing rules
    ''' are applied.
    ''' </summary>
    Dim ctPoints As Integer
    ''' <summary>
    ''' Count of intercontinental country multipliers; only DXMult writes it and ComputeScore reads
    ''' it right after calling DXMult.
    ''' </summary>
    Dim VoltaICM As Integer

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "Volta"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest with the host; CountryPrefix and Sect name the two multiplier
        ' fields that MultSqlString and MultSqlString2 filter on.
        api.AddChgContest("VOLTARTTY", "Volta RTTY Contest", "VOLTA-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "N/A", 2, 1, "3.0")

        ctPoints = 0
        VoltaICM = 0
        UsesDigitalTimeRoutine = False
    End Sub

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
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim thisentry As String
        Dim x As String
        Dim z As String

        ' The lookup key is own zone then the other zone, each padded to two digits, e.g. own 14
        ' and received 3 give "1403"; a key missing from ExchPoint yields Val("") = 0 points.
        thisentry = Format(api.CQZone, "00") & Format(c.ZN, "00")
        ctPoints = Val(ValidateInLookup("ExchPoint", thisentry, "", False))

        ComputePoints = ctPoints

        ' Doubling applies only off-continent and only when c.Freq falls in 3500-4000 or
        ' 28000-29999; e.g. 3 base points on 3550 become 6.
        If Not api.IsSameContinent(c) Then
            Select Case c.Freq
                Case 3500 To 4000
                    ComputePoints = ComputePoints * 2

                Case 28000 To 29999
                    ComputePoints = ComputePoints * 2
                Case Else
                    ComputePoints = ComputePoints
            End Select
        End If

        ' For the five listed prefixes, both calls are mapped through the Volta table, and a
        ' matching area scores nothing; the same area test blocks the QSO in QsoErrorString.
        If IsVolta(c) Then
            x = ValidateInLookup("Volta", api.MyCallArea, "", False)
            z = ValidateInLookup("Volta", c.WPXPrefix, "", False)
            If x = z Then
                ComputePoints = 0
            End If
        End If

        ' Any other station in your own country scores zero, matching the IsWorkable and
        ' QsoErrorString rules.
        If Not IsVolta(c) AndAlso c.CountryPrefix = api.MyCountryPrefix Then
            ComputePoints = 0
        End If


        ' Sect is set here for the second multiplier: the Volta area for listed prefixes, empty
        ' otherwise; calls of two characters or fewer leave it as it was.
        If Len(c.Callsign) > 2 Then
            If IsVolta(c) Then
                x = ValidateInLookup("Volta", c.WPXPrefix, "", False)
                c.Sect = x
            Else
                c.Sect = ""
            End If
        End If


    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub


    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Serial and Exchange1 are each padded to four digits, e.g. 7 and 25 give "0007 0025".
        RcvdExch = Format(c.NR, "0000") & " " & Format(c.Exchange1, "0000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = Format(c.SentNR, "0000") & " " & Format(c.MiscText, "0000")
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "COMMENT"
    End Function

    ''' <summary>
    ''' The sentinel "EXIT" is returned in place of a predicate for the five listed prefixes and for
    ''' your own country, so only other countries produce a CountryPrefix filter; embedded quotes
    ''' are doubled for SQL.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Select Case c.CountryPrefix
            Case "K", "VE", "JA", "VK", "ZL"
                Return "EXIT"
            ' A Case value may be a runtime call, so the own-country test uses the current
            ' api.MyCountryPrefix at each call.
            Case api.MyCountryPrefix()
                Return "EXIT"
            Case Else
                Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End Select

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim isValid As Boolean = True

        Dim tmp As String = ""

        ' Later checks overwrite tmp, so only the last failing rule is reported; NR = 0 with ZN =
        ' 0 returns the zone message.
        If c.NR = 0 Then tmp = "Missing/Invalid Serial Number"
        If c.ZN = 0 Or c.ZN > 40 Then
            tmp = "Missing/Invalid Zone"
        Else
            Select Case IsVolta(c)
                Case True
                    If isValid = True Then
                        Dim x As String
                        Dim z As String
                        x = ValidateInLookup("Volta", api.MyCallArea, "", False)
                        z = ValidateInLookup("Volta", c.WPXPrefix, "", False)
                        ' The own-call-area block does not apply when your own prefix is K.
                        If x = z And api.MyCountryPrefix() <> "K" Then
                            tmp = "Can't work your own call area"
                        End If
                    End If
                Case False
                    If c.CountryPrefix = api.MyCountryPrefix Then tmp = "Can't work your own country"
            End Select
        End If

        QsoErrorString = tmp

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim ci As LogItems

        ci = CObj_Renamed

        ' Items are added in display order with their widths; both multiplier flags and Section
        ' are included so the Volta area shows beside the country.
        ci.Add(LogItem.LogItemNameType.Timestamp, 1500)
        ci.Add(LogItem.LogItemNameType.CallSign, 1200)
        ci.Add(LogItem.LogItemNameType.Frequency, 900)
        ci.Add(LogItem.LogItemNameType.SentReport, 500)
        ci.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        ci.Add(LogItem.LogItemNameType.SentNR, 600)
        ci.Add(LogItem.LogItemNameType.NR, 600)
        ci.Add(LogItem.LogItemNameType.Zone, 500)
        ci.Add(LogItem.LogItemNameType.CountryPrefix, 600)
        ci.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        ci.Add(LogItem.LogItemNameType.Section, 500)
        ci.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        ci.Add(LogItem.LogItemNameType.Points, 500)


    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt      Rcv    SentNR  RcvdNR    Zone"
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim ci As LogItems

        ci = CObj_Renamed

        ci.Add(LogItem.LogItemNameType.SNTText, 450)
        ci.Add(LogItem.LogItemNameType.RCVText, 450)
        ci.Add(LogItem.LogItemNameType.SntNrText, 700)
        ci.Add(LogItem.LogItemNameType.RcvNrText, 700)
        ci.Add(LogItem.LogItemNameType.CQZoneText, 600)


    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        Dim tmp As String
        Dim x As Short
        ' Only an empty zone box is filled, so a zone the operator typed is kept.
        If Len(CQZoneTextBox.Text) = 0 Then
            If Len(c.Callsign) Then
                x = c.Country.CQZone
                If x Then
                    CQZoneTextBox.Text = x

                    ' For K calls without a specific zone, the last character of the WPX prefix
                    ' picks the zone, e.g. W6 gives "3", W9 gives "4", W1 gives "5".
                    If c.CountryPrefix = "K" And Not c.Country.IsSpecificCQZone Then
                        tmp = Mid(c.WPXPrefix, Len(c.WPXPrefix))
                        Select Case tmp
                            Case "1", "2", "3", "4"
                                CQZoneTextBox.Text = "5"
                            Case "5", "8", "9", "0"
                                CQZoneTextBox.Text = "4"
                            Case Else
                                CQZoneTextBox.Text = "3"
                        End Select
                    ElseIf c.CountryPrefix = "VE" And Not c.Country.IsSpecificCQZone Then
                        ' VE calls without a specific zone get their zone from the prefix table in
                        ' GetVeZoneFromCall, which may return an empty string.
                        CQZoneTextBox.Text = GetVeZoneFromCall(c.Callsign)
                    End If
                End If
            End If
        End If
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As Windows.Forms.TextBox)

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
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Default exchange is "# " followed by your own CQ zone.
        Return "# " & api.CQZone
    End Function

    ''' <summary>
    ''' Multiplier indexes 0, 1 and 2 count once per band; any other index counts for no multiplier.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        IsMultPer = IContest.MultPer.NoMults

        Select Case m
            Case 0, 1, 2
                IsMultPer = IContest.MultPer.Onceperband
        End Select
    End Function

    ''' <summary>
    ''' Listed-prefix stations are always workable here, even in your own call area; that case is
    ''' left to QsoErrorString and the zero-point rule.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Dim tmp As Boolean = False


        Select Case IsVolta(c)
            Case True
                tmp = True
            Case False
                If c.CountryPrefix = api.MyCountryPrefix Then
                    tmp = False
                Else
                    tmp = True
                End If
        End Select
        Return tmp

    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Format drops the time of day. Weekday with Saturday as day 1 gives the days back to the
        ' last Saturday, e.g. a Monday gives 3, so the date minus 3 plus 1 is Saturday, and +0.5
        ' sets 12:00.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window is exactly one day, from Saturday 12:00 to Sunday 12:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim tmp As String
        Dim check2 As String

        ' An empty Sect is filled the same way ComputePoints does, so the multiplier test works on
        ' records that never went through it.
        If Len(c.Sect) = 0 Then
            If IsVolta(c) Then
                check2 = ValidateInLookup("Volta", c.WPXPrefix, "", False)
                c.Sect = check2
            Else
                c.Sect = ""
            End If
        End If

        If IsVolta(c) Then
            ' Your own area comes from Station.MyCall through WpxPrefixFromCall, not from
            ' api.MyCallArea as in ComputePoints.
            check2 = ValidateInLookup("Volta", WpxPrefixFromCall(Station.MyCall), "", False)

            ' A QSO in your own Volta area gives no area multiplier unless your prefix is K; other
            ' matches filter on Sect with quotes doubled.
            If check2 = c.Sect And api.MyCountryPrefix <> "K" Then
                tmp = "EXIT"
            Else
                tmp = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If

        Else
            tmp = "EXIT"
        End If


        MultSqlString2 = tmp
    End Function

    Friend Function IsVolta(ByRef c As Object) As Boolean

        IsVolta = False

        ' Only these five country prefixes count as Volta stations; every other prefix returns
        ' False.
        Select Case c.CountryPrefix
            Case "K", "VE", "JA", "VK", "ZL"
                IsVolta = True
            Case Else
                IsVolta = False
        End Select

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "MiscText = '" & Replace(CStr(c.MiscText), "'", "''") & "'"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Dim thisReader As SQLiteDataReader = Nothing
        Dim qsoCount As Decimal = 0
        Dim sqlstring As String
        Dim omitString As String = "D"
        Dim omitString2 As String = "N"
        Try


            ComputeScore = 0.0

            ' Counts claimed QSOs in the current contest, excluding ContactType "D" and "N"; the
            ' reader loop keeps the last row, and count(*) returns one row.
            sqlstring = "select count(*) as rowcnt from DXLOG where ContactType<>'" & omitString & "'and ContactType <> '" & omitString2 & "' and ClaimedQSO = 1 and ContestNR = " & Station.CurrentContestInstance.ContestNR
            thisReader = DXLogDb.ExecuteQuery(sqlstring)

            Do While thisReader.Read
                qsoCount = CDec(thisReader.Item("rowcnt"))
            Loop

            ' With no counted QSOs the score is zero, and DXMult is not run.
            If qsoCount = 0 Then
                ComputeScore = 0.0
                Exit Function
            End If

            DXMult()

            ShowInfoStatus("Intercontinental Country Multipliers = " & VoltaICM)

            ' Points times the sum of multipliers times the QSO count, e.g. 100 points, 10 + 5
            ' multipliers and 2 intercontinental multipliers over 50 QSOs give 100 * 17 * 50 =
            ' 85000.
            ComputeScore = PointTotal * (Mult1Count + mult2Count + VoltaICM) * qsoCount
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(thisReader)
        End Try
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' Same shape as ComputeScore but without the intercontinental multipliers, which only
        ' DXMult can count.
        Return "((sum(IsMultiplier1)  + sum(IsMultiplier2) ) * sum(points)) * Count(*) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,Are"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Fixed-width fields in sent-then-received order: call padded to 13, report to 4,
        ' four-digit serial, two-digit zone, then the same for the other station and three-digit
        ' points.
        CabrilloString = api.StrPad(api.MyCall, 13)
        CabrilloString = CabrilloString & api.StrPad(c.SNT, 4)
        CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "0000"), 4)
        CabrilloString = CabrilloString & api.StrPad(Format(api.CQZone, "00"), 2)
        If CabrilloString Is Nothing Then CabrilloString = ""
        CabrilloString = CabrilloString & api.StrPad(c.Callsign, 13)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 4)
        CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "0000"), 4)
        CabrilloString = CabrilloString & Format(c.ZN, "00") & "  "
        CabrilloString = CabrilloString & Format(c.Points, "000")
    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function


    Friend Function GetVeZoneFromCall(ByRef szCall As String) As String
        ' The WPX prefix is reduced to a VE base prefix and mapped to a zone string; any prefix
        ' not listed gives "".
        Select Case api.VEBasePrefix(WpxPrefixFromCall(szCall))
            Case "VY1"
                Return "1"
            Case "VE2"
                Return "5"
            Case "VO2"
                Return "2"
            Case "VE7", "VC7"
                Return "3"
            Case "VE3", "VE4", "VE5", "VE6", "VA3"
                Return "4"
            Case "VO1", "VE1", "XJ1", "VY2"
                Return "5"
            Case Else
                Return ""
        End Select
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""
    End Function
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Rebuilds VoltaICM from the log, giving one multiplier for each claimed country that was
    ''' worked on at least four distinct bands and whose continent differs from yours.
    ''' </summary>
    Friend Sub DXMult()
        Dim sqlstring As String
        Dim sqlstring2 As String
        Dim sqlstring3 As String
        Dim thisCall As String
        Dim ThisReader As SQLiteDataReader = Nothing
        Dim BandReader As SQLiteDataReader = Nothing
        Dim ICMReader As SQLiteDataReader = Nothing
        Dim Bands(6) As String
        Dim bcount As Int16
        Dim continent As String

        continent = 0
        Try
            ' Reset first so repeated score calls do not add to the earlier count.
            VoltaICM = 0
            bcount = 0
            sqlstring = "select DISTINCT Countryprefix from DXLOG where ClaimedQSO = 1 and ContestNR = " & Station.CurrentContestInstance.ContestNR
            ThisReader = DXLogDb.ExecuteQuery(sqlstring)
            Do While ThisReader.Read
                thisCall = CStr(ThisReader.Item("CountryPrefix"))
                bcount = 0
                sqlstring3 = "select DISTINCT continent from CTYDAT where Masterprefix='" & Replace(thisCall, "'", "''") & "'"
                ' Continent comes from CTYDAT in the admin database; with several rows the last
                ' one read is used.
                ICMReader = AdminDb.ExecuteQuery(sqlstring3)
                Do While ICMReader.Read
                    continent = CStr(ICMReader.Item("Continent"))
                Loop
                CloseSQLiteDataReader(ICMReader)
                ICMReader = Nothing

                ' Distinct bands for this country; bcount counts them, e.g. 80, 40, 20 and 15
                ' metres give 4 and qualify.
                sqlstring2 = "select DISTINCT Band from DXLOG where Countryprefix='" & Replace(thisCall, "'", "''") & "' and ClaimedQSO = 1 and ContestNR = " & Station.CurrentContestInstance.ContestNR
                BandReader = DXLogDb.ExecuteQuery(sqlstring2)
                Do While BandReader.Read
                    Bands(bcount) = BandReader.Item("Band")
                    bcount = bcount + 1
                Loop
                CloseSQLiteDataReader(BandReader)
                BandReader = Nothing
                If bcount >= 4 Then
                    If Station.MyCountry.Continent <> continent Then
                        VoltaICM = VoltaICM + 1
                    End If
                End If

            Loop

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' All three readers are closed here too, so an exception inside the loop leaves none
            ' open.
            CloseSQLiteDataReader(ThisReader)
            CloseSQLiteDataReader(BandReader)
            CloseSQLiteDataReader(ICMReader)
        End Try
    End Sub


    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
