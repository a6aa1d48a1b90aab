' A contest plug-in for the King of Spain CW and SSB contests: Initialize registers both contest
' definitions with the host API and stores it in api, which most later methods read, so it must
' run first. Nearly every answer branches on two tests, IsMeEA for the operator and IsEA for the
' contact, each checking the prefix against EA, EA6, EA8 and EA9. Spanish contacts carry a section
' in Sect, checked against the "CNCW" lookup; other contacts carry a numeric serial in Exchange1.
' The score is the point total times the sum of the province and country multipliers.
Option Explicit On
Option Compare Binary

Namespace AlleRel.Net
Friend Class CKINGEA
    Inherits IContest
#Region "ContestInfo"
    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            ' The same "CNCW" key names the lookup used by QsoErrorString and Exchange1Changed.
            MultWindowType = "CNCW"
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' IsMeEA, SentExch and QsoErrorString all call through api, so this assignment has to come
        ' before any of them.
        api = interface_Renamed
        ' Both modes are registered with the same arguments except for their identifiers and mode.
        api.AddChgContest("KINGEACW", "King of Spain contest - CW", "KING-OF-SPAIN-CW", "CW", 2, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")
        api.AddChgContest("KINGEASSB", "King of Spain contest -SSB", "KING-OF-SPAIN-SSB", "SSB", 2, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False

    End Sub
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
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
    ''' Two multipliers match MultSqlString (provinces) and MultSqlString2 (countries);
    ''' MultSqlString3 never supplies a third.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Spanish to Spanish scores
        ' 2, foreign to Spanish scores 3, and everything else scores 1, including a Spanish
        ' station working a foreign one.
        If IsMeEA() And IsEA(c) Then
            ComputePoints = 2
        ElseIf Not IsMeEA() And IsEA(c) Then
            ComputePoints = 3
        Else
            ComputePoints = 1
        End If
    End Function

    ''' <summary>
    ''' The field is chosen by the contact's prefix, not the operator's, and RcvdExch reads back
    ''' from the same field.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        If IsEA(c) Then
            c.Sect = aStr
        Else
            c.Exchange1 = aStr
        End If
    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsEA(c) Then
            RcvdExch = c.Sect
        Else
            RcvdExch = c.Exchange1
        End If
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsMeEA() Then
            SentExch = api.ContestSentExch
        Else
            ' A non-Spanish operator sends a serial padded to at least three digits: SentNR 7
            ' gives "007", while 1234 stays "1234".
            SentExch = Format(c.SentNR, "000")
        End If
    End Function
    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "SECTION"
    End Function
    ''' <summary>
    ''' Empty Sect gives an empty string. A Spanish contact gives a Sect clause with single quotes
    ''' doubled. Any other contact gives the sentinel "EXIT" in place of a clause.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim strSQL As String = ""
        MultSqlString = ""
        If c.Sect <> "" Then
            If IsEA(c) Then
                strSQL = strSQL & "Sect = '" & Replace(c.Sect, "'", "''") & "'"
            Else
                strSQL = "EXIT"
            End If
            MultSqlString = strSQL
        End If
    End Function
    ''' <summary>
    ''' This mirrors MultSqlString: a non-Spanish contact gets a CountryPrefix clause, and a Spanish
    ''' one gets "EXIT". This keeps provinces and countries in separate multiplier columns.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim strSQL As String = ""
        MultSqlString2 = ""
        If IsEA(c) Then
            strSQL = "EXIT"
        Else
            strSQL = strSQL & " CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
        End If
        MultSqlString2 = strSQL
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If IsEA(c) Then
            ' The local copy is written back to c.Sect before the result is tested, so any change
            ' the lookup makes to its argument reaches the contact. A non-empty result then
            ' replaces Sect outright.
            Dim temp As String = c.Sect
            Dim tmp As String = api.ValidateViaLookup("CNCW", temp)
            c.Sect = temp
            If Len(tmp) = 0 Then QsoErrorString = "Missing/Invalid Section!" Else c.Sect = tmp
        ElseIf Len(c.Exchange1) = 0 Then
            QsoErrorString = "Serial number needed"
        ElseIf Not IsNumeric(c.Exchange1) Then
            QsoErrorString = "Only numbers allowed"
        End If
    End Function
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogItems As LogItems = CType(CObj_Renamed, LogItems)
        ' Both layouts list the same items in the same order. The non-Spanish operator's layout
        ' adds SentNR after SentReport, matching the serial number that SentExch sends in that
        ' case.
        If IsMeEA() Then
            With LogItems
                .Add(LogItem.LogItemNameType.Timestamp, 1500)
                .Add(LogItem.LogItemNameType.CallSign, 1200)
                .Add(LogItem.LogItemNameType.Frequency, 900)
                .Add(LogItem.LogItemNameType.Mode, 500)
                .Add(LogItem.LogItemNameType.SentReport, 500)
                .Add(LogItem.LogItemNameType.ReceiveReport, 500)
                .Add(LogItem.LogItemNameType.Exchange1, 600)
                .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
                .Add(LogItem.LogItemNameType.CountryPrefix, 500)
                .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
                .Add(LogItem.LogItemNameType.Points, 500)
            End With
        Else
            With LogItems
                .Add(LogItem.LogItemNameType.Timestamp, 1500)
                .Add(LogItem.LogItemNameType.CallSign, 1200)
                .Add(LogItem.LogItemNameType.Frequency, 900)
                .Add(LogItem.LogItemNameType.Mode, 400)
                .Add(LogItem.LogItemNameType.SentReport, 500)
                .Add(LogItem.LogItemNameType.SentNR, 400)
                .Add(LogItem.LogItemNameType.ReceiveReport, 500)
                .Add(LogItem.LogItemNameType.Exchange1, 600)
                .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
                .Add(LogItem.LogItemNameType.CountryPrefix, 500)
                .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
                .Add(LogItem.LogItemNameType.Points, 500)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Kept in step with EntryWindowInfo: the extra "SntNr" heading appears exactly when the
    ''' SntNrText field is added.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If IsMeEA() Then
            FrameText = "Snt    Rcv    Exch"
        Else
            FrameText = "Snt   SntNr    Rcv    Exch"
        End If
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim LogItems As LogItems = CType(CObj_Renamed, LogItems)
        If IsMeEA() Then
            With LogItems
                .Add(LogItem.LogItemNameType.SNTText, 450)
                .Add(LogItem.LogItemNameType.RCVText, 450)
                .Add(LogItem.LogItemNameType.Exchange1Text, 700)
            End With
        Else
            With LogItems
                .Add(LogItem.LogItemNameType.SNTText, 450)
                .Add(LogItem.LogItemNameType.SntNrText, 600)
                .Add(LogItem.LogItemNameType.RCVText, 450)
                .Add(LogItem.LogItemNameType.Exchange1Text, 700)
            End With
        End If
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsEA(c) Then
            ' The typed text is passed through the "CNCW" lookup before it reaches Sect, so Sect
            ' holds whatever value ValidateInLookup returns.
            Dim temp As String = DBSupport.ValidateInLookup("CNCW", ExchTextBox.Text, "", False)
            c.Sect = temp
        Else
            c.Exchange1 = ExchTextBox.Text
        End If
    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Acts only for a Spanish contact with an empty exchange box. It first fills the box with
        ' the Sect stored for this callsign. IsDupe leaves the result unchanged, because both
        ' branches make the same call.
        If IsEA(c) And Len(ExchTextBox.Text) = 0 Then
            If IsDupe Then
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")
            Else
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")
            End If
            ' The contact's own Sect is the fallback when the stored lookup gives nothing.
            If (Len(ExchTextBox.Text) = 0) And (c.Sect <> "") Then ' if no exchange...
                ExchTextBox.Text = c.Sect
            End If
        End If
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ' This is the reverse of Exchange1Changed and SetRcvdExch: the box shows Sect for Spanish
        ' contacts and Exchange1 for all others.
        If IsEA(c) Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.Exchange1
        End If

    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    Friend Overrides Function Version() As String
        ' The version is built from the Major, Minor and Revision parts; the Build part is left
        ' out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        'For ARRL Contest log processing
        '  1 = generic
        '  2 = ARRL 10
        '  3 = ARRL RTTY
        CabrilloFormat = 1
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The default follows the same operator test as SentExch: a province for Spanish
        ' operators, a number for everyone else.
        If IsMeEA() Then
            DefaultContestExchange = "Province"
        Else
            DefaultContestExchange = "#"
        End If
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function
    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' The round trip through Format drops the time of day. Weekday with a Saturday start
        ' returns 1 for Saturday up to 7 for Friday, and the 1899 literal adds 1.5 days. For a
        ' Sunday date this gives midnight Sunday minus 2 plus 1.5, which is noon on the Saturday
        ' before. The result is always noon on the latest Saturday on or before dte.
        StartOfContest = Date.FromOADate(CType(Format(dte, "yyyy-MM-dd"), Date).ToOADate _
                                    - Weekday(dte, FirstDayOfWeek.Saturday) + #12/31/1899 12:00:00 PM#.ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The end is exactly one day after the start, which is Sunday noon.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Each multiplier counts once on each band.
        IsMultPer = IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = True
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Example: 300 points with 40 provinces, 25 countries and no third multiplier gives 300 ×
        ' 65 = 19500.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' This mirrors ComputeScore in SQL with only two multiplier sums, which is consistent
        ' because MultSqlString3 never yields a third.
        ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        ' The labels are given in multiplier order: provinces first, then countries.
        ScoreSummaryMultNames = "Pro,DXC"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' Serial numbering follows the current instance's category: per band only for multi-multi
        ' or multi-two entries.
        IsQsoNumbersByBand = Station.CurrentContestInstance.IsMultiMultiOrMultiTwo()
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function
    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function
#End Region

    ''' <summary>
    ''' The comparison is exact and, under Option Compare Binary, case-sensitive, so a prefix such
    ''' as "ea" or "EA5" does not count as Spanish.
    ''' </summary>
    Friend Function IsEA(ByRef c As Object) As Boolean
        Dim t As Object
        IsEA = False
        t = c.CountryPrefix
        If ((t = "EA") OrElse (t = "EA6") OrElse (t = "EA8") OrElse (t = "EA9")) Then IsEA = True

    End Function
    ''' <summary>
    ''' The prefix set matches IsEA exactly, but it is tested against the operator's own prefix from
    ''' api. Each call queries the host again rather than caching the result.
    ''' </summary>
    Friend Function IsMeEA() As Boolean
        Dim CountryPrefix As String
        IsMeEA = False
        CountryPrefix = api.MyCountryPrefix()
        If ((CountryPrefix = "EA") OrElse (CountryPrefix = "EA6") OrElse (CountryPrefix = "EA8") OrElse (CountryPrefix = "EA9")) Then IsMeEA = True

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function
End Class
End Namespace
