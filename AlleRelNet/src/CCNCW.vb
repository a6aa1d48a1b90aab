' Plugs a Spanish-stations-only CW contest into the host logger. It registers with the host API,
' accepts only Spanish (EA) stations and checks their section against the "CNCW_HQ" lookup, scores
' them, and builds SQL filter fragments for two multipliers. The first multiplier is the province
' held in Sect. The second is the call district that District derives from the province, written
' into Exchange1. IsEA decides which stations get points, pass validation, count as workable and
' get their exchange prefilled. The mult builders return "EXIT" when a contact should not count.
Namespace AlleRel.Net
Friend Class CCNCW
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            MultWindowType = "CNCW_HQ"
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest with the host under the name "CNCW" in CW mode.
        api.AddChgContest("CNCW", "Spanish (only) contest - CW", "CNCW", "CW", 3, "Sect", "MiscText", "N/A", 1, 1, "3.0")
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
        ' Passes the sent exchange through unchanged, only converted to a string.
        SetSentExch = CStr(aStr)

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        ' Two multipliers, matching the Sect filter from MultSqlString and the Exchange1 filter
        ' from MultSqlString2; MultSqlString3 always returns "EXIT".
        Nummults = 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Scores 1 point for an EA contact or for any callsign ending in "/M", and 0 otherwise;
        ' "DL1ABC" scores 0 and "EA1XX/M" scores 1.
        ComputePoints = 0
        If IsEA(c) Then
            ComputePoints = 1
        End If

        If Right(c.CallSign, 2) = "/M" Then
            ComputePoints = 1
        End If
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Sect = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch()
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "STATE"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Returns "EXIT" for /M calls, for an empty Sect, or when Sect equals our own trimmed sent
        ' exchange; otherwise returns a clause such as "Sect = 'M'", with single quotes doubled so
        ' the SQL literal stays intact.
        Dim tmp As String = ""
        MultSqlString = "EXIT"
        If Right(c.CallSign, 2) <> "/M" Then
            If c.Sect <> "" Then
                If c.Sect <> Trim$(api.ContestSentExch()) Then
                    tmp = tmp & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                    MultSqlString = tmp
                End If
            End If
        End If
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim tmp As String = ""
        Dim dmult As Object
        MultSqlString2 = "EXIT"
        ' Runs only for objects whose type name is "Contact". Unless the call ends in "/M", it
        ' stores the district in c.Exchange1 even when it then returns "EXIT". For example, Sect
        ' "BU" with our exchange "M" gives EA1 versus EA4, so it returns "Exchange1 = 'EA1'". A
        ' province in our own district, or one District does not know (which gives ""), returns
        ' "EXIT".
        If (TypeName(c) = "Contact") Then
            If Right(c.CallSign, 2) <> "/M" Then
                dmult = District(Trim$(api.ContestSentExch()))
                c.Exchange1 = District(c.Sect)
                If c.Exchange1 <> dmult AndAlso c.Exchange1 <> "" Then
                    tmp = tmp & "Exchange1 = '" & c.Exchange1 & "'"
                    MultSqlString2 = tmp
                End If
            End If
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        ' An empty result means the QSO is accepted. A valid EA contact has its Sect replaced by
        ' the lookup's value, so later mult filters compare that returned form.
        Dim tmp As String = ""
        Dim tstr As String
        If IsEA(c) Then
            tstr = api.ValidateViaLookup("CNCW_HQ", CStr(c.Sect))
            If Len(tstr) = 0 Then
                tmp = "Missing/Invalid Section!"
            Else
                c.Sect = tstr
            End If
        Else
            tmp = "Only EA stations allowed!"
        End If
        QsoErrorString = tmp
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Column widths for the log grid; Section and IsMultiplier1 cover the province mult, and
        ' Exchange1 and IsMultiplier2 cover the district mult.
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.Section, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 450)
            .Add(LogItem.LogItemNameType.Exchange1, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 450)
            .Add(LogItem.LogItemNameType.Points, 500)
        End With
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt    Rcv    Exch"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim Sqlstr As String
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.SNTText, 450)
            .Add(LogItem.LogItemNameType.RCVText, 450)
            .Add(LogItem.LogItemNameType.SectionText, 600)
            ' #12/30/1899# is the zero date of OLE Automation. Only while ResetDupesTime still
            ' holds it, this picks a dupe-reset schedule based on whether DayOfWeek reports the
            ' current GMT day as "Sun", and turns off per-session multipliers.
            If ResetDupesTime = #12/30/1899# Then
                If DayOfWeek(GMTNow()) = "Sun" Then
                    Sqlstr = "0500/0700"
                Else
                    Sqlstr = "1200/1100"
                End If
                EntryWindow.ResetDupes(Sqlstr)
                UserDefContest.CIsMultPerSession = False
            End If
        End With
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' Prefills an empty exchange box for EA stations with the Sect stored for this callsign;
        ' `And` evaluates both operands.
        If IsEA(c) And Len(ExchTextBox.Text) = 0 Then
            GetColumn(c.CallSign, "Sect")
            If IsDupe Then
                ExchTextBox.Text = GetColumn(c.CallSign, "Sect")
            Else
                ExchTextBox.Text = GetColumn(c.CallSign, "Sect")
            End If
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ExchTextBox.Text = c.Sect
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Builds the version as Major.Minor.Revision, leaving out the Build number.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = ""
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' Only stations that IsEA accepts are workable, the same test that ComputePoints and
        ' QsoErrorString use.
        If IsEA(c) Then
            IsWorkable = True
        Else
            IsWorkable = False
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Takes the date part of dte, subtracts Weekday(dte, vbSaturday) (1 for Saturday up to 7
        ' for Friday), then adds 1.5 days. The result is noon of the Saturday on or before dte. A
        ' Sunday gives Friday plus 1.5, which is Saturday 12:00. A Friday goes back seven days to
        ' the previous Friday, so it gives the previous Saturday 12:00.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + Date.FromOADate(1.5).ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest runs exactly 24 hours from that start, ending Sunday 12:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Each multiplier counts once per band.
        Return MultPer.Onceperband
    End Function
    Friend Function IsEA(ByRef c As Object) As Boolean
        ' True when the country prefix starts with "EA", Sect is "SU", or the callsign contains
        ' any of the listed portable suffixes. InStr returns a position, so any match counts as
        ' True, and "/EA" also matches "/EA8".
        IsEA = False
        If Left(c.CountryPrefix, 2) = "EA" Then
            IsEA = True
        ElseIf c.Sect = "SU" Then
            IsEA = True
        ElseIf InStr(c.callsign, "/EA") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/AM") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/AN") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/AO") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/EB") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/EC") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/EE") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/EF") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/EG") Then
            IsEA = True
        ElseIf InStr(c.callsign, "/EH") Then
            IsEA = True
        End If
    End Function
    Friend Function District(ByRef Province As String) As String
        ' Maps a province code to its call district, EA1 through EA9; an unknown or empty code
        ' gives "", which MultSqlString2 treats as no multiplier.
        Select Case Province
            Case "O", "AV", "BU", "S", "C", "LE", "LU", "OU", "P", "PO", "SA", "SG", "SO", "VA", "ZA"
                District = "EA1"
            Case "VI", "SS", "HU", "NA", "TE", "BI", "Z", "LO"
                District = "EA2"
            Case "B", "GI", "L", "T"
                District = "EA3"
            Case "BA", "CC", "CR", "CU", "GU", "M", "TO"
                District = "EA4"
            Case "AB", "A", "CS", "MU", "V"
                District = "EA5"
            Case "IB"
                District = "EA6"
            Case "AL", "CA", "CO", "GR", "H", "J", "MA", "SE"
                District = "EA7"
            Case "GC", "TF"
                District = "EA8"
            Case "CE", "ML"
                District = "EA9"
            Case Else
                District = ""
        End Select
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points times the sum of the multiplier counts; for example, 100 points with 20 provinces
        ' and 6 districts gives 2600.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' Labels in multiplier order: province first, then district.
        ScoreSummaryMultNames = "Pro,Dis"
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

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        ' Multipliers apply across every band in kAllHFContestBands.
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
