' Defines the scoring, exchange, multiplier, logging and Cabrillo rules for the Helvetia contest
' as an IContest plug-in. Initialize stores the host API, and most other members call back into it
' for the operator's prefix, continent, sent exchange and canton lookup, so it must run first.
' Nearly every rule branches on prefix "HB": either the operator's own (which sets what is sent
' and which columns show) or the contacted station's (which sets points, the received exchange,
' validation and the second multiplier). Multipliers and score are given both as SQL fragments and
' as in-code arithmetic.
Namespace AlleRel.Net
Friend Class CHelvetia
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "HELVETIA"
        End Get
    End Property
    Friend Overrides ReadOnly Property MultType() As String
        Get
            Return "Exchange1"
        End Get
    End Property
    ''' <summary>
    ''' Keeps the host reference in api for every later call, registers the contest with the host,
    ''' and turns off the shared digital-time routine for this contest.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("HELVETIA", "Helvetia", "HELVETIA", "Both", 3, "CountryPrefix", "Exchange1", "N/A", 1, 1, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function
    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function
    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function
    ''' <summary>
    ''' Scores one contact: 10 points for an HB station, 1 for a station on the operator's own
    ''' continent, 3 for any other station, checked in that order.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If (c.CountryPrefix = "HB") Then
            ComputePoints = 10
        ElseIf (c.Country.Continent = api.MyContinent()) Then
            ComputePoints = 1
        Else
            ComputePoints = 3
        End If
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Exchange1 = aStr
    End Sub
    ''' <summary>
    ''' HB stations show the four-digit serial followed by their canton, and others show only the
    ''' serial; for example NR 7 with canton "ZH" gives "0007 ZH".
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If (c.Country.CountryPrefix = "HB") Then
            RcvdExch = Format$(c.NR, "0000") & " " & c.Exchange1
        Else
            RcvdExch = Format$(c.NR, "0000")
        End If
    End Function
    ''' <summary>
    ''' An HB operator adds the last two characters of the configured sent exchange (the canton)
    ''' after the zero-padded serial, and other operators send the serial alone.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If (api.MyCountryPrefix() = "HB") Then
            SentExch = Format$(c.SentNR, "0000") & " " & Right$(api.ContestSentExch(), 2)
        Else
            SentExch = Format$(c.SentNR, "0000")
        End If

    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    ''' <summary>
    ''' First multiplier is the country; doubling single quotes keeps the prefix a valid SQL string
    ''' literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function
    ''' <summary>
    ''' An empty return means the contact passed. HB contacts need a canton that the host's HELVETIA
    ''' lookup recognises, while other contacts must have no canton and a non-zero serial.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        If (c.Country.CountryPrefix = "HB") Then
            Dim l As String
            l = api.ValidateViaLookup("HELVETIA", c.Exchange1)
            If Len(l) = 0 Then
                Return "Missing/Invalid canton!!"
            End If
        Else
            If c.exchange1.length > 0 Then
                Return "No canton allowed"
            End If

            If c.nr = 0 Then Return "Invalid Serial Nr"
        End If

        Return ""
    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""

    End Function
    ''' <summary>
    ''' Column layout for the log view with a width for each column; the sent-serial column appears
    ''' only when the operator is outside HB, in line with FrameText and EntryWindowInfo.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim l As LogItems = CObj_Renamed

        l.Add(LogItem.LogItemNameType.Timestamp, 1600)
        l.Add(LogItem.LogItemNameType.CallSign, 1200)
        l.Add(LogItem.LogItemNameType.Frequency, 900)
        l.Add(LogItem.LogItemNameType.Mode, 600)
        l.Add(LogItem.LogItemNameType.SentReport, 500)
        If api.MyCountryPrefix <> "HB" Then l.Add(LogItem.LogItemNameType.SentNR, 600)
        l.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        l.Add(LogItem.LogItemNameType.NR, 600)
        l.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        l.Add(LogItem.LogItemNameType.Exchange1, 400)
        l.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        l.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        l.Add(LogItem.LogItemNameType.Points, 200)

    End Sub
    ''' <summary>
    ''' Header text for the entry frame; the HB version leaves out the SntNR heading because an HB
    ''' operator has no sent-serial field.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.MyCountryPrefix = "HB" Then
            Return "Snt        Rcv         RcvNR    Canton"
        Else
            Return "Snt        SntNR      Rcv         RcvNR    Canton"
        End If

    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim l As LogItems = CObj_Renamed
        l.Add(LogItem.LogItemNameType.SNTText, 500)
        If api.MyCountryPrefix <> "HB" Then l.Add(LogItem.LogItemNameType.SntNrText, 600)
        l.Add(LogItem.LogItemNameType.RCVText, 500)
        l.Add(LogItem.LogItemNameType.RcvNrText, 600)
        l.Add(LogItem.LogItemNameType.Exchange1Text, 400)

    End Sub
    ''' <summary>
    ''' Returns True for an entry field the current contact does not use, after first resolving the
    ''' contact's country from its callsign.
    ''' </summary>
    Friend Overrides Function SkipItem(ByRef c As Contact, l As LogItem) As Boolean
        'Returns true if item not used in this contest
        c.Country.FindCountry(c.CallSign)

        'validity check
        If Not isTWValidCall(c.CallSign) And Left$(c.CallSign, 2) <> "HB" And Left$(c.CallSign, 2) <> "HE" Then
            ' Calls that fail the validity check and do not start with HB or HE keep every entry
            ' field.
            Return False
        End If

        ' HB contacts drop the received-serial field, and all others drop the canton field.
        If (c.CountryPrefix = "HB") Then
            Return l.ItemNameText = "RcvNrText"
        Else
            Return l.ItemNameText = "Exchange1Text"
        End If

    End Function
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String
        ' Builds the version as Major.Minor.Revision, leaving out the build number.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function
    Friend Overrides Function CabrilloFormat() As Short
        'this is the formatting instruction for the common generic cabrillo format in
        'commoncontestroutines
        CabrilloFormat = 99
    End Function
    ''' <summary>
    ''' HB operators start with the text URCANTON as their exchange, and everyone else starts with
    ''' "#".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If api.MyCountryPrefix = "HB" Then
            Return "URCANTON"
        Else
            Return "#"
        End If
    End Function
    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Strips the time, then steps back to the most recent Saturday and adds 13/24 of a day.
        ' Weekday counts Saturday as 1, so a Monday gives 3 and date - 3 + 1 is two days earlier,
        ' Saturday at 13:00; a Saturday date stays on that day.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 13 / 24)

    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The contest runs exactly 24 hours from the start, ending Sunday at 13:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function
    ''' <summary>
    ''' Multipliers count once per band whatever m is.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        'if m is 0 then current mode else m is 160m..10M
        Return MultPer.Onceperband
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 60
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Second multiplier is the canton, and only for HB contacts; any other contact gets "EXIT"
    ''' instead of a clause.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        If (c.CountryPrefix = "HB") Then
            MultSqlString2 = "Exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "'"
        Else
            MultSqlString2 = "EXIT"
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Points times the total of all multipliers: for example 150 points with 40 countries and 20
    ''' cantons gives 150 * 60 = 9000. ScoreSqlString applies the same formula in SQL over the first
    ''' two multiplier columns.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,Can"
    End Function
    ''' <summary>
    ''' Puts together one QSO line: own call, sent report, then canton for an HB operator or
    ''' four-digit serial otherwise, then the other station's call and report, then its canton if it
    ''' is an HB station or its serial if not.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim S As String
        If (api.MyCountryPrefix = "HB") Then
            S = StrPad(api.MyCall(), 13) & " " _
                               & StrPad(c.SNT, 3) & " " _
                               & Right$(api.ContestSentExch(), 2) & " " _
                               & StrPad(c.CallSign, 13) & " " _
                               & StrPad(c.RCV, 3) & " "
        Else
            S = StrPad(api.MyCall(), 13) & " " _
                               & StrPad(c.SNT, 3) & " " _
                               & Format$(c.SentNR, "0000") & " " _
                               & StrPad(c.CallSign, 13) & " " _
                               & StrPad(c.RCV, 3) & " "
        End If
        If c.Country.CountryPrefix = "HB" Then
            S = S & c.Exchange1
        Else
            S = S & Format$(c.NR, "0000")
        End If
        CabrilloString = S

    End Function

    ''' <summary>
    ''' Pads with spaces or cuts to exactly length characters, then adds one space, so that with the
    ''' separators above each field is followed by two spaces; "HB9X" with length 13 becomes 14
    ''' characters.
    ''' </summary>
    Private Function StrPad(ByRef aStr As String, ByRef length As Short) As String
        StrPad = Left$(aStr & Space(length), length) & " "
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""
    End Function
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub


End Class
End Namespace
