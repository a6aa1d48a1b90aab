' Provides the host with the rules of the OK DX RTTY contest as a plug-in that implements
' IContest. Initialize must run first: it stores the host API in api, which the scoring, exchange
' and zone-lookup methods call later. Each contact earns points from its frequency and whether it
' is on the same continent. The received exchange is a CQ zone, which SpacePressed fills in from
' the country when the box is empty. Two multipliers, each counted once per band, are combined
' with the point total in both ComputeScore and ScoreSqlString.
Namespace AlleRel.Net
Class COKDXRTTY
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest with the host under its name and exchange layout; Nummults returns
        ' 2 to match the two multiplier columns used here.
        api.AddChgContest("OKDXRTTY", "Czech Amateur Radio, OK DX RTTY", "OK-DX-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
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

    Friend Overrides Function SetSentExch(ByRef aStr) As String
        SetSentExch = aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = True
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' A contact at or above 14000 earns 1 point on the same continent and 2 otherwise; below that
    ''' it earns 3 or 6. For example, a contact at 7035 with another continent scores 6. The
    ''' contact's sect field is cleared each time it is scored.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim Freq As Object

        Freq = c.Freq
        If Freq >= 14000.0 Then
            If True = api.IsSameContinent(c) Then
                ComputePoints = 1
            Else
                ComputePoints = 2
            End If
        ElseIf Freq < 14000.0 Then
            If True = api.IsSameContinent(c) Then
                ComputePoints = 3
            Else
                ComputePoints = 6
            End If
        End If
        c.sect = ""

    End Function

    ''' <summary>
    ''' Pads the zone to two digits, so zone 5 becomes "05".
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = Format(c.ZN, "00")
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch()
    End Function
    Friend Overrides Function SectionADIFName() As String
 
        SectionADIFName = "COMMENT"
    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' Doubling any single quote keeps a prefix that contains one inside the SQL string
        ' literal.
        MultSqlString = " CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' Zone 0 means no zone was entered; any value above 40 is outside the CQ zone range.
        If c.ZN = 0 Or c.ZN > 40 Then QsoErrorString = "Missing/Invalid Zone"
    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    ''' <summary>
    ''' Adds the log columns in display order, each with its width.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Timestamp, 1500)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.CallSign, 1200)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Frequency, 900)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.SentReport, 500)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.ReceiveReport, 500)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Zone, 500)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.CountryPrefix, 600)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Points, 500)
    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt        Rcv       CQ-Zone"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.SNTText, 600)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.RCVText, 600)
        CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.CQZoneText, 600)
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    ''' <summary>
    ''' Fills the CQ zone only when the zone box is empty and a callsign has been entered; it starts
    ''' from the country's default zone, and a zone of 0 leaves the box empty.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim sect As Short
        If Len(CQZoneTextBox.Text) = 0 And Len(c.Callsign) <> 0 Then
            sect = c.Country.CQZone
            If sect <> 0 Then
                CQZoneTextBox.Text = sect
                ' For K stations without a specific zone, the last character of the WPX prefix
                ' chooses the zone. For example, K1 gives 5, W9 gives 4, and W6 falls to the
                ' default of 3. The early exit keeps this value.
                If c.CountryPrefix = "K" And Not c.Country.IsSpecificCQZone Then
                    Select Case Mid$(c.WPXPrefix, Len(c.WPXPrefix))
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

                    ' An unknown VE prefix returns "", which empties the zone box that was just
                    ' filled.
                    CQZoneTextBox.Text = GetVeZoneFromCall(c.Callsign)
                    Exit Sub

                End If
            End If
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
 
    End Sub

    Friend Overrides Function Version() As String
        ' Joins the major, minor and revision numbers with dots, so 3.0.12 appears as "3.0.12";
        ' the build number is not included.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Str puts a leading space before a positive number, so zone 15 becomes " 15".
        DefaultContestExchange = Str(CDbl(api.MyZone))
    End Function

    ''' <summary>
    ''' Multipliers 1 and 2 each count once per band; any other index has no multipliers.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Select Case m
            Case 1
                IsMultPer = MultPer.Onceperband
            Case 2
                IsMultPer = MultPer.Onceperband
            Case Else
                IsMultPer = MultPer.NoMults
        End Select
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
      
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Formatting to a date string drops the time of day. Weekday with Saturday as the first
        ' day returns 1 for Saturday up to 7 for Friday. For a Monday it returns 3, so subtracting
        ' 3 and adding 1 gives the Saturday on or before dte.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is exactly one day after that Saturday midnight, so the window covers the whole
        ' Saturday.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    ''' <summary>
    ''' Only OK stations get a condition for the second multiplier; every other contact gets the
    ''' marker "EXIT" instead. The prefix needs no quote escaping here because it can only be "OK".
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        If c.CountryPrefix = "OK" Then
            MultSqlString2 = "Sect = '" & c.CountryPrefix & "'"
        Else
            MultSqlString2 = "EXIT"
        End If
       
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of the two multiplier counts. For example, 120 points
        ' with 30 countries and 5 OK stations gives 120 × 35 = 4200. ScoreSqlString computes the
        ' same formula in SQL.
        ComputeScore = PointTotal * (Mult1Count + mult2Count)
    End Function
    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "(sum(IsMultiplier1) + sum(IsMultiplier2))  * sum(points) as TotalScore"
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
     
        ' The labels follow the order of multiplier 1 and multiplier 2.
        ScoreSummaryMultNames = "DXC,OKs"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function
    ''' <summary>
    ''' Reduces the call to its WPX prefix and then to the host's base VE prefix, and returns that
    ''' prefix's CQ zone as text. Several prefixes share a zone, such as VE2 and VE1, which both
    ''' give 5.
    ''' </summary>
    Friend Function GetVeZoneFromCall(ByRef szCall As String) As String
        Dim szPrefix As String
        szPrefix = api.VEBasePrefix(AlleRelCommon.WpxPrefixFromCall(szCall))
        Select Case szPrefix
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
	Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
       
    End Function
    Friend Overrides Function MultiplierBands() As Short
        ' Multipliers may count on every HF contest band in kAllHFContestBands.
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
