' Defines the scoring, exchange parsing, log layout and schedule rules for one contest as a
' subclass of IContest, which the host calls through its overridden members. Initialize must run
' first: it stores the plug-in API in the inherited api field, registers the contest and clears
' the shared AlleRelCommon.UsesDigitalTimeRoutine flag. ComputePoints and the private helpers then
' read the operator's own prefix and continent from api, and compare them with each contact's
' Country. Many overrides return fixed values or empty strings.
Namespace AlleRel.Net
Friend Class CBaltic
    Inherits IContest

    Public Sub New()
    End Sub

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest with the host through the API; this runs before anything else in
        ' the class reads api.
        api.AddChgContest("BALTIC", "BALTIC", "BALTIC-CONTEST", "Both", 3, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False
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
        ' Takes the sent exchange from one-based characters 49 to 54 of the line, untrimmed.
        SetSentExch = Mid(aStr, 49, 6)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Reads the received call from characters 56 to 68 and the serial from characters 74 to
        ' 79, trimming both.
        c.CallSign = Trim$(Mid$(aStr, 56, 13))
        c.NR = Trim$(Mid$(aStr, 74, 6))
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 1
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' The "000" format pads to at least three digits, so serial 7 gives "007" and 1234 stays
        ' "1234".
        SentExch = Format(c.SentNR, "000")
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = Format(c.NR, "000")
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Points depend first on whether the operator's own prefix is one of the three listed in
        ' IsMeBaltic, then on continent and the contact's prefix.
        If IsMeBaltic() Then
            ' From one of those prefixes, a contact on the operator's own continent scores 1 and
            ' any other scores 2.
            If True = (c.Country.Continent = api.MyContinent) Then
                ComputePoints = 1
            Else

                ComputePoints = 2
            End If
        Else

            'Baltic don't count for baltics!
            If api.MyContinent() = "EU" = True Then
                ' From inside EU, a contact with one of the three prefixes scores 10 and any other
                ' scores 1.
                If True = IsBaltic(c) Then
                    ComputePoints = 10
                Else
                    ComputePoints = 1
                End If
            Else

                'baltic don't count for baltics!
                If True = IsBaltic(c) Then
                    ' From outside EU the same contact is worth 20, while all others still score
                    ' 1.
                    ComputePoints = 20
                Else
                    ComputePoints = 1
                End If
            End If
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = ""
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' "EXIT" is returned unless the contact has one of the three prefixes, so only those
        ' contacts yield a multiplier query.
        MultSqlString = "EXIT"
        If True = IsBaltic(c) Then
            ' Single quotes in the call are doubled, so a call holding O'X becomes the clause Call
            ' = 'O''X'.
            MultSqlString = "Call = '" & Replace(CStr(c.CallSign), "'", "''") & "'"

        End If
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' OrElse short-circuits, so the zero test is only reached once NR is numeric; serials of
        ' 0, of non-numbers, or of five or more characters such as "12345" are flagged.
        If Not IsNumeric(c.NR) OrElse c.NR = 0 OrElse Len(c.NR) > 4 Then
            QsoErrorString = "Missing/Invalid Serial Number"
        End If
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function


    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "#"
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt     Rcv     SentNr    RcvNr"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim LI As LogItems
        LI = CObj_Renamed
        ' Entry window fields with their widths, in the order added: sent and received text, then
        ' sent and received numbers.
        LI.Add(LogItem.LogItemNameType.SNTText, 450)
        LI.Add(LogItem.LogItemNameType.RCVText, 450)
        LI.Add(LogItem.LogItemNameType.SntNrText, 700)
        LI.Add(LogItem.LogItemNameType.RcvNrText, 700)
    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LI As LogItems
        LI = CObj_Renamed
        ' Log columns and their widths, added in display order.
        LI.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LI.Add(LogItem.LogItemNameType.CallSign, 1200)
        LI.Add(LogItem.LogItemNameType.Frequency, 900)
        LI.Add(LogItem.LogItemNameType.Mode, 500)
        LI.Add(LogItem.LogItemNameType.SentReport, 500)
        LI.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        LI.Add(LogItem.LogItemNameType.SentNR, 600)
        LI.Add(LogItem.LogItemNameType.NR, 600)
        LI.Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Builds major.minor.revision from the application version and leaves the build number
        ' out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' The date is cut back to midnight, then Weekday counted from Saturday (Saturday 1 up to
        ' Friday 7) moves it back to the latest Saturday; for a Monday, Weekday is 3, so the date
        ' moves back two days to Saturday, and 21/24 of a day gives 21:00.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + (21 / 24.0#))
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Ends five hours after the start, so a Saturday 21:00 start ends at 02:00 on Sunday.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + (5 / 24))
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        IsMultPer = IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function


    Private Function IsMeBaltic() As Boolean
        IsMeBaltic = True
        ' The operator counts as one of the three prefixes only on an exact match with
        ' api.MyCountryPrefix.
        Select Case api.MyCountryPrefix
            Case "ES", "LY", "YL"
            Case Else
                IsMeBaltic = False
        End Select
    End Function

    Private Function IsBaltic(ByRef c As Object) As Boolean
        IsBaltic = True
        ' The same three prefixes are matched against the contact's country prefix, which
        ' ComputePoints and MultSqlString rely on.
        Select Case c.Country.CountryPrefix
            Case "ES", "LY", "YL"
            Case Else
                IsBaltic = False
        End Select
    End Function


    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The score is the point total alone; all three multiplier counts are ignored.
        ComputeScore = PointTotal
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = ""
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
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub


End Class
End Namespace
