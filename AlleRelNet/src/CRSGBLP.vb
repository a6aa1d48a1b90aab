' Defines the rules of a low-power CW contest for the host program: registering the contest,
' formatting exchanges, scoring each contact, checking entries, finding the contest window and
' building Cabrillo and printed log lines. Initialize must run first, because it stores the host
' API object in api, which CabrilloString and GenericPrintString later read for the operator's
' call, the sent exchange and the multi-operator flags. Every multiplier hook returns "EXIT", zero
' or an empty string, so the final score is simply the sum of per-contact points from
' ComputePoints.
Namespace AlleRel.Net
Friend Class CRSGBLP
    Inherits IContest

#Region "Internal Routines"
    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = ""
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Store the API before registering, since later formatting methods read the call and sent
        ' exchange through it.
        api = interface_Renamed
        api.AddChgContest("RSGBLP", "RSGB Low Power", "RSGB-LOW-POWER", "CW", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        SelfSpotAllowed = True
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function


    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function
    Friend Overrides Function ZoneType() As String
        ZoneType = "CQ"
    End Function 'CQ  'Examples are "CQ" "ITU" "WAZ" "MORSE"

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String '021114
        ' Mid is 1-based: this takes up to six characters from position 49, giving a shorter or
        ' empty result when the string is shorter.
        SetSentExch = Mid(CStr(aStr), 49, 6)
    End Function


    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object) '021114
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 0
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' The "000" format pads to at least three digits, so 7 becomes "007" while 1234 stays
        ' "1234".
        SentExch = Format(c.SentNR, "000")
    End Function
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = Format(c.NR, "000")
    End Function

    ''' <summary>
    ''' Starts at 5 points, which spots, "QRO" power and power above 10 W keep. Replacing "W" with
    ''' "." reads the power notation as a decimal: "1W5" gives 1.5, "W5" gives .5 and "10W" gives
    ''' 10. Any text that does not parse counts as 100 W and earns 5. At 10 W or less a callsign
    ''' ending "/P" or "/M" earns 15 and any other earns 10; for example "1W5" from a "/P" station
    ''' scores 15.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 5
        If TypeOf c Is PacketSpot Then
            ComputePoints = 5
        Else
            If c.Power <> "QRO" Then
                Dim PowerValue As Double
                If IsNumeric(Replace(c.Power, "W", ".")) Then
                    PowerValue = Val(Replace(c.Power, "W", "."))
                Else
                    PowerValue = 100
                End If
                If (Right(c.Callsign, 2) = "/P" Or Right(c.Callsign, 2) = "/M") And PowerValue <= 10 Then ComputePoints = 15 : Exit Function
                If PowerValue <= 10 Then ComputePoints = 10 : Exit Function
            End If
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = ""
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' The checks run in order and each overwrites the one before, so only the last failing
        ' check is reported and a bad serial number takes precedence. An empty power also fails
        ' the numeric test on the next line.
        If Len(c.Power) = 0 Then QsoErrorString = "Missing power exchange"
        If Not (IsNumeric(Replace(c.Power, "W", ".")) Or c.Power = "QRO") Then QsoErrorString = "Wrong format for Power. Use W5, 1W5, 10W or QRO."
        ' A serial number of zero or longer than four characters is rejected.
        If c.NR = 0 Or Len(CStr(c.NR)) > 4 Or Not IsNumeric(c.NR) Then QsoErrorString = "Missing/Invalid Serial Number"
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The default exchange is a serial number plus a power in the "10W" form that
        ' QsoErrorString accepts.
        DefaultContestExchange = "001 10W"
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt     SentNr      Rcv     RcvNr   Power"
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Registers the log grid columns with their widths, covering the same exchange fields that
        ' CabrilloString writes plus time, frequency, mode and points.
        Dim Items As LogItems = CType(CObj_Renamed, LogItems)
        Items.Add(LogItem.LogItemNameType.Timestamp, 1500)
        Items.Add(LogItem.LogItemNameType.CallSign, 1200)
        Items.Add(LogItem.LogItemNameType.Frequency, 900)
        Items.Add(LogItem.LogItemNameType.Mode, 500)
        Items.Add(LogItem.LogItemNameType.SentReport, 500)
        Items.Add(LogItem.LogItemNameType.SentNR, 600)
        Items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        Items.Add(LogItem.LogItemNameType.NR, 600)
        Items.Add(LogItem.LogItemNameType.Power, 600)
        Items.Add(LogItem.LogItemNameType.Points, 500)
    End Sub
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim Items As LogItems = CType(CObj_Renamed, LogItems)
        Items.Add(LogItem.LogItemNameType.SNTText, 500)
        Items.Add(LogItem.LogItemNameType.SntNrText, 600)
        Items.Add(LogItem.LogItemNameType.RCVText, 500)
        Items.Add(LogItem.LogItemNameType.RcvNrText, 600)
        Items.Add(LogItem.LogItemNameType.PowerText, 600)

    End Sub

#End Region

#Region "Call Backs"
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
    ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    Friend Overrides Function Version() As String
        ' Joins Major, Minor and Revision; the Build part is left out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date ' AS UCT
        ' Weekday with vbMonday counts Monday as 1 through Sunday as 7, so subtracting it and
        ' adding 2 lands on the Tuesday of the Monday-based week that holds dte. A Wednesday goes
        ' back one day, and a Monday moves forward one. Adding 9/24 of a day sets 09:00.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbMonday) + 2 + (9 / 24))
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date ' AS UCT
        ' The contest runs three hours from the start above, so it ends at 12:00 on the same
        ' Tuesday.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + (3 / 24))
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

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' With no multipliers, the score is just the point total.
        ComputeScore = New Decimal(PointTotal)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = ""
    End Function


    Friend Overrides Function CabrilloFormat() As Short '022014
        CabrilloFormat = 99
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String '022014
        ' Builds fixed-width fields padded by StrPad to widths 13, 3, 4, 6, 13, 3, 4 and 4. The
        ' sent power is the last space-separated token of the sent exchange, so the default "001
        ' 10W" gives "10W".
        CabrilloString = api.StrPad(api.MyCall, 13)
        CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
        CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
        CabrilloString = CabrilloString & api.StrPad(Trim(LastToken(api.ContestSentExch, " ")), 6)
        CabrilloString = CabrilloString & api.StrPad(c.Callsign, 13)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
        CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)
        CabrilloString = CabrilloString & api.StrPad(c.Power, 4)

        'Cabrillo V3 demands a leading '0' in front of the 2nd run & muli multi senders
        If api.OperatorCategory() = "MULTI-OP" Then
            If api.IsMultiTwo Then
                ' A Run1Run2 of 1 writes 0 and 2 writes 1.
                CabrilloString = CabrilloString & (c.Run1Run2 - 1)
            End If
            If api.IsMultiMulti Then
                CabrilloString = CabrilloString & c.ContactNetworkedCompNr
            End If
        End If


    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
        ' Builds a printed line that lines up under GenericPrintStringHeader. Frequency is
        ' right-aligned to nine characters with one decimal, mode is cut or padded to four, the
        ' operator's call is padded to twelve, and reports are cut to three characters and
        ' right-aligned in four. Received calls are padded to fifteen and points are right-aligned
        ' in four. Like CabrilloString, the sent power is the last token of the sent exchange.
        GenericPrintString = GenericPrintString & Format(c.Timestamp, "yyyyMMdd") & " " & Format(c.Timestamp, "HHmm") &
            Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0") & " " & Left(c.Mode & Space(4), 4) & "  " &
            Station.MyCall & Space(12 - Len(Station.MyCall)) & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3) & "  " & Format(c.SentNR, "000") &
            Space(6 - Len(Trim(LastToken(api.ContestSentExch, " ")))) & Trim(LastToken(api.ContestSentExch, " ")) & "  " & c.Callsign & Space(15 - Len(c.Callsign)) &
            Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3) & "  " & Format(c.NR, "000") &
            Space(4 - Len(Trim(Format(c.Power, "000")))) & Format(c.Power, "000") & Space(4 - Len(CStr(c.Points))) & c.Points

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = "Date     Time   Freq   Mode  MyCall        RST Exch       Call            RST  Exch    Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function


    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
#End Region

End Class
End Namespace
