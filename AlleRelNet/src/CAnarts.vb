' Implements the contest rules for two RTTY contests: the Anarts WW RTTY and the German DRCG WW
' RTTY, and the behaviour switches between them through IsDRCGWWRTTY, which compares the API's
' active contest name. ComputePoints takes QSO points from the ExchPoint lookup keyed by both CQ
' zones, and fills the contact's continent and, for K, VE, JA and VK stations, its BARTG area. The
' three MultSqlString functions turn those values into country, area and continent filters, and
' ComputeScore and ScoreSqlString combine the resulting counts. The DRCG variant drops the time
' exchange and the continent multiplier throughout the entry window, log columns, error checks and
' Cabrillo lines.
Option Explicit On

Namespace AlleRel.Net
Friend Class CAnarts
    Inherits IContest

    Private mMultiWindowType As String
    ''' <summary>
    ''' Set together with CallSgn by SetSentTimeForContact, as the GMT time in HHmm form.
    ''' </summary>
    Dim Time As String
    Dim CallSgn As String

    ''' <summary>
    ''' Holds the raw ExchPoint lookup result of the latest ComputePoints call, before any DRCG band
    ''' factor is applied; Initialize resets it to 0.
    ''' </summary>
    Dim ctPoints As Integer

    Dim VKTest As Integer


    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "BARTG"
        End Get
    End Property
    ''' <summary>
    ''' Registers both contest definitions with the API and keeps the API reference in api, which
    ''' every later call reads, so this must run before any other member.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        api.AddChgContest("ANARTSRTTY", "Anarts WW RTTY Contest", "Anarts-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "Continent", 2, 1, "3.0")
        api.AddChgContest("DRCGWWRTTY", "German DRCG WW RTTY Contest", "DRCG-WW-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "Continent", 2, 1, "3.0")
        ctPoints = 0

        AlleRelCommon.UsesDigitalTimeRoutine = True

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function
    Friend Overrides Function ZoneType() As String

        ZoneType = "CQ"

    End Function
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        SetSentExch = aStr

    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function
    ''' <summary>
    ''' The Anarts variant counts countries, areas and continents; the DRCG variant has no continent
    ''' multiplier.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If IsDRCGWWRTTY() <> True Then
            Nummults = 3
        Else
            Nummults = 2
        End If
    End Function
    ''' <summary>
    ''' The point value comes from the zone-pair table: with our CQ zone 14 and the contact's zone 5
    ''' the key is "1405". On DRCG only, it is then scaled by frequency, so 2 points at 3550 become
    ''' 6 and at 7050 become 4. Outside both ranges it stays unchanged.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim cqz As String = Format(AlleRelCommon.Station.CQZone, "00")
        Dim qqz As String = Format(CInt(c.ZN), "00")
        Dim key As String = (cqz & qqz)

        Dim P As Integer = 0

        ctPoints = Val(DBSupport.ValidateInLookup("ExchPoint", key))
        P = ctPoints


        ' Continent and Sect are written here as side effects, so the multiplier queries that
        ' follow can read them from the contact.
        c.Continent = c.Country.Continent

        ' Callsigns of two characters or fewer leave Sect untouched.
        If Len(c.CallSign) > 2 Then

            If IsBARTG(c) Then
                c.Sect = DBSupport.ValidateInLookup("BARTG", c.WPXPrefix)
            Else
                c.Sect = ""
            End If
        End If

        If IsDRCGWWRTTY() = True Then
            Dim Freq = c.Freq
            If Freq >= 3500.0 AndAlso Freq <= 4000.0 Then
                P *= 3
            ElseIf Freq >= 7000.0 AndAlso Freq <= 7400.0 Then
                P *= 2
            End If
        End If

        ComputePoints = P
        Return ComputePoints
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' Both parts are zero-padded to four digits, so a received number 7 with time "930" shows
        ' as "0007 0930".
        RcvdExch = Format(c.NR, "0000") & " " & Format(Val(c.Exchange1), "0000")

    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String

        SentExch = Format(c.SentNR, "0000") & " " & Format(Val(c.MiscText), "0000")

    End Function
    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "COMMENT"
    End Function
    ''' <summary>
    ''' K, VE, JA and VK stations count by BARTG area through MultSqlString2 instead, so they return
    ''' the literal EXIT here rather than a country filter. Single quotes are doubled so the prefix
    ''' stays a valid SQL string.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim sPrefix As Object
        sPrefix = c.CountryPrefix

        If sPrefix = "K" OrElse sPrefix = "VE" OrElse sPrefix = "JA" OrElse sPrefix = "VK" Then
            MultSqlString = "EXIT"
        Else
            MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End If

    End Function
    ''' <summary>
    ''' Only the Anarts time exchange is checked, and Exchange1 is rewritten in place. "12:30Z"
    ''' becomes "1230". The first test sees only leading digits, because Val stops at ":". So
    ''' "25:00" passes it as 25 and fails the second test as 2500. An error set by either test is
    ''' kept.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""

        If IsDRCGWWRTTY() <> True Then
            If Val(c.Exchange1) > 2400 Then
                QsoErrorString = "Invalid Time"
            End If
            c.Exchange1 = Replace(c.Exchange1, ":", "")
            c.Exchange1 = Replace(c.Exchange1, "Z", "")
            If Len(c.Exchange1) > 4 Then
                c.Exchange1 = Left(c.Exchange1, 4)
            End If

            If Val(c.Exchange1) > 2400 Then
                QsoErrorString = "Invalid Time"
            End If

        End If

    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function
    ''' <summary>
    ''' Columns are added in the order shown with the given widths; DRCG omits the time and misc
    ''' columns plus the continent and its multiplier flag.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)

        If IsDRCGWWRTTY() <> True Then
            [CObj].Add(LogItem.LogItemNameType.Exchange1, 600)
            [CObj].Add(LogItem.LogItemNameType.MiscText, 500)
        End If
        [CObj].Add(LogItem.LogItemNameType.Zone, 500)
        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 600)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        [CObj].Add(LogItem.LogItemNameType.Section, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        If IsDRCGWWRTTY() <> True Then
            [CObj].Add(LogItem.LogItemNameType.Continent, 500)
            [CObj].Add(LogItem.LogItemNameType.IsMultiplier3, 500)
        End If
        [CObj].Add(LogItem.LogItemNameType.Points, 500)

    End Sub
    ''' <summary>
    ''' The labels line up with the boxes that EntryWindowInfo adds, including the time box that
    ''' only Anarts shows.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String


        If IsDRCGWWRTTY() <> True Then
            FrameText = "Snt      Rcv     CQ-Zone      Time"
        Else
            FrameText = "Snt      Rcv     CQ-Zone"
        End If

    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.SNTText, 450)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 450)
        [CObj].Add(LogItem.LogItemNameType.CQZoneText, 600)
        If IsDRCGWWRTTY() <> True Then
            [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 700)
        End If

    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    ''' <summary>
    ''' The CQ zone box is filled only when it is empty and the country has a non-zero zone. For K
    ''' entries with no specific zone, the last character of the WPX prefix picks the zone: W6 gives
    ''' 3, W9 gives 4, W2 gives 5. VE entries with no specific zone are resolved by call area.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        If Len(CQZoneTextBox.Text) = 0 Then
            If Len(c.CallSign) Then
                Dim Zone As Short = c.Country.CQZone
                If Zone Then
                    CQZoneTextBox.Text = Zone

                    If c.CountryPrefix = "K" And Not c.Country.IsSpecificCQZone Then
                        Select Case Mid(c.WPXPrefix, Len(c.WPXPrefix))

                            Case "1", "2", "3", "4"
                                CQZoneTextBox.Text = "5"
                            Case "5", "8", "9", "0"
                                CQZoneTextBox.Text = "4"
                            Case Else
                                CQZoneTextBox.Text = "3"

                        End Select
                        Exit Sub
                    End If
                    If c.CountryPrefix = "VE" And Not c.Country.IsSpecificCQZone Then
                        CQZoneTextBox.Text = GetVeZoneFromCall(c.CallSign)
                        Exit Sub
                    End If
                End If
            End If
        End If

    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    ''' <summary>
    ''' The build number is left out: version 3.1 with revision 7 yields "3.1.7".
    ''' </summary>
    Friend Overrides Function Version() As String

        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short

        CabrilloFormat = 99

    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = api.MyZone
    End Function

    ''' <summary>
    ''' Multiplier indexes 0 to 2 (country, area, continent) count once per band; any other index
    ''' counts once per contest.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        Select Case m

            Case 0
                IsMultPer = IContest.MultPer.Onceperband
            Case 1
                IsMultPer = IContest.MultPer.Onceperband
            Case 2
                IsMultPer = IContest.MultPer.Onceperband
            Case Else

                IsMultPer = IContest.MultPer.OncePerContest

        End Select

    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        IsWorkable = True

    End Function
    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as the first day returns 1 for Saturday, so subtracting it minus
        ' one goes back to the Saturday on or before dte, at midnight. For a Monday, Weekday is 3
        ' and the result is two days earlier.
        StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Ends 48 hours after that Saturday midnight, at the start of Monday.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 2.0)
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    ''' <summary>
    ''' If Sect was not yet filled by ComputePoints, it is looked up here so the area filter always
    ''' reflects the WPX prefix. Non-BARTG countries return EXIT.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        Dim MultQuery As String = "EXIT"
        If Len(c.Sect) = 0 Then
            If IsBARTG(c) Then
                c.Sect = DBSupport.ValidateInLookup("BARTG", c.WPXPrefix)
            Else
                c.Sect = ""
            End If
        End If

        If IsBARTG(c) Then
            MultQuery = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        Else
            MultQuery = "EXIT"
        End If
        MultSqlString2 = MultQuery
        Return MultSqlString2
    End Function
    Friend Function IsBARTG(ByRef c As Object) As Boolean

        IsBARTG = False
        Dim sPrefix As Object
        sPrefix = c.CountryPrefix

        If sPrefix = "K" OrElse sPrefix = "VE" OrElse sPrefix = "JA" OrElse sPrefix = "VK" Then
            IsBARTG = True
        Else
            IsBARTG = False
        End If

    End Function
    ''' <summary>
    ''' Continent is the third multiplier only for Anarts; DRCG returns EXIT. A missing continent is
    ''' taken from the country first.
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Dim MultQuery As String = "EXIT"

        If IsDRCGWWRTTY() <> True Then
            If Len(c.Continent) = 0 Then
                c.Continent = c.Country.Continent
            End If
            MultQuery = " Continent = '" & Replace(CStr(c.Continent), "'", "''") & "'"
        End If
        MultSqlString3 = MultQuery
        Return MultSqlString3
    End Function
    ''' <summary>
    ''' The same HHmm string is returned as the sent time and stored as a Short for the focused
    ''' entry window, so 09:05 becomes "0905" and 905.
    ''' </summary>
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Dim GMT2 As String = Format$(SharedCode.GMTNow, "HHmm")
        CallSgn = c.CallSign
        Time = Format(SharedCode.GMTNow, "HHmm")
        AlleRelCommon.LastTimeLogged(AlleRelCommon.Station.FocusWindowNr) = CShort(Time)
        SetSentTimeForContact = Time
    End Function


    ''' <summary>
    ''' For example, 100 points, 20 countries, 5 areas and 4 continents give 100 × 25 × 4 = 10000
    ''' for Anarts, and 2500 for DRCG, where continents are not counted.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If IsDRCGWWRTTY() <> True Then
            Return PointTotal * (Mult1Count + mult2Count) * Mult3Count
        Else
            Return PointTotal * (Mult1Count + mult2Count)
        End If

    End Function
    ''' <summary>
    ''' Must compute the same formula as ComputeScore, since both report the total.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String
        If IsDRCGWWRTTY() <> True Then
            ScoreSqlString = "(sum(IsMultiplier1) + sum(IsMultiplier2)) * sum(IsMultiplier3) * sum(points) as TotalScore"
        Else
            ScoreSqlString = "(sum(IsMultiplier1) + sum(IsMultiplier2))  * sum(points) as TotalScore"
        End If
    End Function
    ''' <summary>
    ''' The names follow the multiplier order: countries, areas, continents.
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String
        If IsDRCGWWRTTY() <> True Then
            Return "DXC,Are,Con"
        Else
            Return "DXC,Are"
        End If

    End Function

    ''' <summary>
    ''' Builds the QSO line as fixed-width fields: our call padded to 12, report padded to 3, and
    ''' the sent exchange, two-digit if numeric. On Anarts only, our four-digit time follows. Then
    ''' come their call padded to 12, their report padded to 3, and their two-digit zone. On Anarts,
    ''' their time padded to 5 ends the line.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = api.StrPad(api.MyCall, 12) & api.StrPad(c.SNT, 3)
        If IsNumeric(api.ContestSentExch) Then
            CabrilloString &= Format(CInt(api.ContestSentExch), "00") & " "
        Else
            CabrilloString &= api.ContestSentExch & " "
        End If

        If IsDRCGWWRTTY() <> True Then
            CabrilloString &= api.StrPad(Format(Val(c.MiscText), "0000"), 4)
        End If

        CabrilloString = (CabrilloString & api.StrPad((c.CallSign), 12) & api.StrPad((c.RCV), 3))
        CabrilloString = CabrilloString & Format(c.ZN, "00")

        If IsDRCGWWRTTY() <> True Then
            CabrilloString = CabrilloString & " " & api.StrPad(Format(Val(c.Exchange1), "0000"), 5)
        End If

        Return CabrilloString
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        GenericPrintString = ""

    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        IsQsoNumbersByBand = False

    End Function
    ''' <summary>
    ''' Maps the base VE prefix of the call to a CQ zone; unlisted prefixes return an empty string,
    ''' which leaves the zone box blank.
    ''' </summary>
    Friend Function GetVeZoneFromCall(ByRef szCall As String) As String


        Select Case api.VEBasePrefix(AlleRelCommon.WpxPrefixFromCall(szCall))

            Case "VY1"
                GetVeZoneFromCall = "1"
            Case "VE2"
                GetVeZoneFromCall = "5"
            Case "VO2"
                GetVeZoneFromCall = "2"
            Case "VE7", "VC7"
                GetVeZoneFromCall = "3"
            Case "VE3", "VE4", "VE5", "VE6", "VA3"
                GetVeZoneFromCall = "4"
            Case "VO1", "VE1", "XJ1", "VY2"
                GetVeZoneFromCall = "5"
            Case Else
                GetVeZoneFromCall = ""
        End Select
    End Function
    ''' <summary>
    ''' The contest name registered in Initialize selects the variant; any other name is treated as
    ''' Anarts.
    ''' </summary>
    Public Function IsDRCGWWRTTY()

        Return api.ContestName = "DRCGWWRTTY"
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String

        GenericPrintStringHeader = ""

    End Function
    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    ''' <summary>
    ''' Keeps the continent in step with the country whenever the callsign is edited.
    ''' </summary>
    Friend Overrides Sub CallsignChanged(ByRef c As Object)
        c.Continent = c.Country.Continent
    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
End Class
End Namespace
