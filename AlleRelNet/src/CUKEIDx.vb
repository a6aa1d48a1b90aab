' Implements the rules for the United Kingdom and Ireland DX contest in its CW and SSB variants
' for the host logging program. Initialize registers both variants with the plug-in API, and the
' host then calls the overrides to parse, validate, score and format each contact. Most branches
' turn on two prefix checks against the same list: IsMeUKEI for the operator and IsUKEI for the
' worked station. Listed stations exchange a two-letter district, and the rest exchange a serial
' number. Countries outside the list and districts inside it are the two multipliers, counted once
' per band.
Namespace AlleRel.Net
Class CUKEIDx
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "UKEI"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The two registrations differ only in identifiers, names and mode, so a change to the
        ' shared arguments must be made in both.
        api.AddChgContest("UKEIDXCW", "United Kingdom and Ireland - DX CW", "UKEIDX-CW", "CW", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("UKEIDXSSB", "United Kingdom and Ireland - DX SSB", "UKEIDX-SSB", "SSB", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        SelfSpotAllowed = False
    End Function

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
        ' Takes the six characters starting at column 49 of the same fixed-column line whose
        ' received fields SetRcvdExch parses.
        SetSentExch = Mid(aStr, 49, 6)
    End Function

    ''' <summary>
    ''' Parses a fixed-column line. The call is in columns 56 to 68 and the exchange in columns 74
    ''' to 79. Which field gets the exchange depends on the other station's country.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Callsign = Trim$(Mid$(aStr, 56, 13))
        If IsUKEI(c) = True Then
            c.Exchange1 = Trim$(Mid$(aStr, 74, 6))
            c.Sect = c.Exchange1
        ElseIf IsRTTY() = True Then
            c.Exchange1 = Trim$(Mid$(aStr, 74, 6))
            c.ZN = Val(c.Exchange1)
        Else
            c.Exchange1 = Trim$(Mid$(aStr, 74, 6))
            c.NR = Val(c.Exchange1)
        End If
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' Listed operators send their configured exchange string. Others send a four-digit serial,
        ' so SentNR 7 becomes "0007".
        If IsMeUKEI() Then
            SentExch = api.ContestSentExch
        Else
            SentExch = Format(c.SentNR, "0000")
        End If
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Mirrors SentExch from the other side: a listed station's district, otherwise its NR
        ' padded to four digits.
        If IsUKEI(c) Then
            RcvdExch = c.Sect
        Else
            RcvdExch = Format(c.NR, "0000")
        End If
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ComputePoints = 0
        ' Base points come from where both ends are. A listed operator scores 2 for EU and 4
        ' elsewhere. An EU operator outside the list scores 2 for a listed station, 1 for EU and 2
        ' elsewhere. A non-EU operator outside the list scores 4, 2 and 1.
        If IsMeUKEI() Then
            If c.Country.Continent = "EU" Then
                ComputePoints = 2
            Else
                ComputePoints = 4
            End If
        Else
            If api.MyContinent = "EU" Then
                If IsUKEI(c) Then
                    ComputePoints = 2
                Else
                    If c.Country.Continent = "EU" Then
                        ComputePoints = 1
                    Else
                        ComputePoints = 2
                    End If
                End If
            Else
                If IsUKEI(c) Then
                    ComputePoints = 4
                Else
                    If c.Country.Continent = "EU" Then
                        ComputePoints = 2
                    Else
                        ComputePoints = 1
                    End If
                End If
            End If
        End If
        ' The 80 and 40 m doubling applies to everyone. A listed operator working a non-EU station
        ' on 80 m at 02:30 gets 4, then 8, then 16 from the night bonus below.
        If MeterBandFor(c.Freq) = 80 Or MeterBandFor(c.Freq) = 40 Then ComputePoints *= 2
        If IsMeUKEI() Then
            ' The night bonus covers hours 1 to 4, that is 01:00 up to 04:59, and only for listed
            ' operators.
            If c.timestamp.timeofday.hours >= 1 AndAlso c.timestamp.timeofday.hours < 5 Then ComputePoints *= 2
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "UKEI"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' "EXIT" is the result returned when the contact gives no country multiplier. Maritime
        ' mobile and listed stations return it, and apostrophes are doubled so the prefix stays a
        ' valid SQL literal.
        MultSqlString = "EXIT"
        If Right(c.Callsign, 3) = "/MM" Then Exit Function
        If IsUKEI(c) Then Exit Function
        MultSqlString = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
        If Right(c.Callsign, 3) = "/MM" Then Exit Function
        ' The district multiplier exists only for listed stations that are not maritime mobile.
        If IsUKEI(c) = False Then Exit Function
        ' Only Contact objects copy a two-letter, non-numeric Exchange1 into Sect before the query
        ' is built.
        If TypeName(c) = "Contact" And (Len(c.Exchange1) = 2 And Not IsNumeric(c.Exchange1)) Then
            c.Sect = c.Exchange1
        End If
        ' With no district yet and a callsign suffix present, the last two characters of the
        ' stored Exchange1 column are used. An empty result leaves "EXIT", so no district
        ' multiplier is counted.
        If Len(suffix(c.Callsign)) > 0 And c.Sect = "" Then
            Dim DBSection As String
            DBSection = ""
            DBSection = Right(DBSupport.GetColumn(c.Callsign, "Exchange1"), 2)
            If DBSection = "" Then Exit Function
            c.Sect = DBSection
        End If
        MultSqlString2 = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""
        ' This message survives only if none of the checks below replaces it.
        If MeterBandFor(c.Freq) = 160 Then QsoErrorString = "No contest on 160 meters!"
        If IsUKEI(c) = False Or Right(c.Callsign, 3) = "/MM" Then
            ' Stations outside the list, and maritime mobile ones, need a numeric NR that is
            ' nonzero and at most four characters long.
            If c.NR = 0 Or Len(CStr(c.NR)) > 4 Or Not IsNumeric(c.NR) Then
                QsoErrorString = "Missing/Invalid NR"
                Exit Function
            End If
        Else
            ' Listed stations need exactly two characters that are not numeric, so "12" or "K"
            ' fails.
            If Not Len(c.Exchange1) = 2 Or IsNumeric(c.Exchange1) Then
                QsoErrorString = "Missing/Invalid #/District"
                Exit Function
            End If
        End If
        If IsUKEI(c) And Len(c.Exchange1) = 2 And Not IsNumeric(c.Exchange1) Then
            ' The district must be found in the "UKEI" lookup. On success it is copied to Sect, so
            ' that MultSqlString2 sees it.
            If Len(api.ValidateViaLookup("UKEI", Right(c.Exchange1, 2))) = 0 Then
                QsoErrorString = "Incorrect district."
                Exit Function
            Else
                c.Sect = c.Exchange1
            End If
        End If
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Gives a serial plus district placeholder for listed operators, and a bare number for
        ' everyone else.
        If IsMeUKEI() = True Then
            DefaultContestExchange = "001 ??"
        Else
            DefaultContestExchange = "#"
        End If
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = " Snt       SentNr     Rcv    RcvNr  District "
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [cObj] As LogItems
        [cObj] = CObj_Renamed
        ' These five entry fields match, in order, the five labels in FrameText.
        [cObj].Add(LogItem.LogItemNameType.SNTText, 600)
        [cObj].Add(LogItem.LogItemNameType.SntNrText, 600)
        [cObj].Add(LogItem.LogItemNameType.RCVText, 600)
        [cObj].Add(LogItem.LogItemNameType.RcvNrText, 600)
        [cObj].Add(LogItem.LogItemNameType.Exchange1Text, 600)
    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [cObj] As LogItems
        [cObj] = CObj_Renamed
        [cObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [cObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [cObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [cObj].Add(LogItem.LogItemNameType.Mode, 600)
        [cObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [cObj].Add(LogItem.LogItemNameType.SentNR, 600)

        [cObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [cObj].Add(LogItem.LogItemNameType.NR, 600)
        [cObj].Add(LogItem.LogItemNameType.Exchange1, 500)
        ' Both multiplier flags are logged per contact, and ScoreSqlString sums them.
        [cObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        [cObj].Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        [cObj].Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsUKEI(c) Then
            ' Keeps Sect in step with the typed district, so later multiplier queries use the
            ' current text.
            c.Sect = ExchTextBox.Text
        End If
    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Right(c.Callsign, 3) = "/MM" Then Exit Sub
        If IsUKEI(c) Then

            ' The stored Exchange1 column takes priority. Call history is used only when nothing
            ' is stored, the box is empty and call-history lookup is on.
            Dim district As String = DBSupport.GetColumn(c.Callsign, "Exchange1")

            If district <> "" Then
                ExchTextBox.Text = district
            Else
                If Len(ExchTextBox.Text) = 0 And IsCallHistoryLookup Then
                    ExchTextBox.Text = Station.ActiveContact.CallHist.Sect
                    If Len(ExchTextBox.Text) > 0 Then
                        ' A district filled in from call history is handed to SetForOverwrite.
                        SetForOverwrite(ExchTextBox, "")
                    End If
                End If
            End If
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String
        ' Joins the Major, Minor and Revision parts of the assembly version with dots; the Build
        ' part is left out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' With Saturday as the first day of the week, Weekday returns 1 for Saturday, so
        ' subtracting it and adding 1 steps back to the Saturday on or before dte. The added half
        ' day sets 12:00. A Monday gives Weekday 3, which goes back two days to Saturday noon.
        StartOfContest = System.DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest runs 24 hours, ending at Sunday noon.
        EndOfContest = System.DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        ' The 12-HOURS time category requires a 60-minute minimum off period, and every other
        ' category requires 30.
        If Station.CurrentContestInstance.TimeCategory = "12-HOURS" Then
            MinimumOffTime = 60
        Else
            MinimumOffTime = 30
        End If
    End Function


    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function


    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of all multiplier counts. For example, 100 points with
        ' 20 countries and 15 districts gives 3500.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function
    Friend Overrides Function ScoreSqlString() As String
        ' This is the SQL form of ComputeScore: the summed multiplier flags times the summed
        ' points.
        ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "DXC, DIS"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Builds a fixed-width Cabrillo line from the call padded to 13 and the report padded to
        ' 3. A listed operator then adds a three-digit serial and the last space-separated word of
        ' the sent exchange. Others get only the serial, padded to 5 so the columns still line up.
        CabrilloString = api.StrPad(api.MyCall, 13) & api.StrPad(c.SNT, 3)
        If IsMeUKEI() = True Then
            CabrilloString = CabrilloString & api.StrPad(Format(Val(c.SentNR), "000"), 4) & api.StrPad(LastToken(api.ContestSentExch, " "), 5)
        Else
            CabrilloString = CabrilloString & api.StrPad(Format(Val(c.SentNR), "000"), 5)
        End If
        CabrilloString = CabrilloString & " "
        CabrilloString = CabrilloString & api.StrPad(c.Callsign, 13) & api.StrPad(c.RCV, 3) & api.StrPad(Format(c.NR, "000"), 5) & api.StrPad(c.Exchange1, 5)
        ' Multi-multi entries append the networked computer number, and multi-two entries append
        ' the run marker. Other categories append nothing.
        Select Case True
            Case api.IsMultiMulti = True
                CabrilloString = CabrilloString & c.ContactNetworkedCompNr
            Case api.IsMultiTwo = True
                CabrilloString = CabrilloString & c.Run1Run2
        End Select
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Private Function IsMeUKEI() As Boolean
        IsMeUKEI = True
        ' This list must match the one in IsUKEI. IsMeUKEI checks the operator's own prefix, and
        ' IsUKEI checks the worked station's country.
        Select Case api.MyCountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW", "EI"
            Case Else
                IsMeUKEI = False
        End Select
    End Function

    Private Function IsUKEI(ByRef c As Object) As Boolean
        IsUKEI = True
        Select Case c.Country.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW", "EI"
            Case Else
                IsUKEI = False
        End Select
    End Function
    Friend Function IsPortable1(ByRef c As Object) As Boolean
        Dim CallSuffix As String
        ' Only the last two characters are compared, so "/MM" ends in "MM" and is not treated as
        ' portable.
        CallSuffix = Right(c.Callsign, 2)
        If CallSuffix = "/P" Or CallSuffix = "/M" Or CallSuffix = "/A" Then
            IsPortable1 = True
        Else
            IsPortable1 = False
        End If
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

End Class
End Namespace
