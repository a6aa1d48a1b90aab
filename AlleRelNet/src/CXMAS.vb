' Defines the rules for a contest whose two multipliers are WPX prefixes and DOKs (German club
' district codes). The host calls Initialize first to register the contest and keep the plug-in
' API in api, and later overrides read api and the station's current sent exchange. Several
' overrides (the sent exchange, the log and entry columns, the Cabrillo line and the printed line)
' branch on whether the operator sends a DOK or a serial number and on whether the own country
' prefix is DL. Scoring multiplies QSO points by the combined prefix and DOK counts.
Namespace AlleRel.Net
Friend Class CXMAS

    Inherits IContest

    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "DOK"
        End Get
    End Property

    ''' <summary>
    ''' Stores the API first because IsModeCatgryMixed and later overrides depend on api. The two
    ''' registrations differ only in one numeric argument, which is chosen by whether the mode
    ''' category is mixed.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        If IsModeCatgryMixed() Then
            api.AddChgContest("XMAS", "German Amateur Radio Club, DARC - Christmas", "XMAS", "BOTH", 3, "WPXprefix", "Sect", "N/A", 1, 1, "3.0")
        Else
            api.AddChgContest("XMAS", "German Amateur Radio Club, DARC - Christmas", "XMAS", "BOTH", 2, "WPXprefix", "Sect", "N/A", 1, 1, "3.0")
        End If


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
    ''' <summary>
    ''' Returns the proposed sent exchange unchanged, with no validation.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 1
    End Function


    ''' <summary>
    ''' Stores the whole received text in Exchange1, while RcvdExch reads Sect instead.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Exchange1 = aStr
    End Sub

    ''' <summary>
    ''' The numeric test runs on the empty string assigned just before it, so IsNumeric gives False
    ''' and the contact's Sect is returned.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = ""
        If IsNumeric(RcvdExch) Then
            RcvdExch = Format(c.NR, "000")
        Else
            RcvdExch = c.Sect
        End If
    End Function

    ''' <summary>
    ''' A DOK sender returns the configured exchange text. Otherwise the serial number is padded to
    ''' three digits, so 7 becomes "007" and 1234 stays "1234".
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsendDOK() Then
            SentExch = api.ContestSentExch
        Else
            SentExch = Format(c.SentNR, "000")
        End If
    End Function
    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "DOK"
    End Function
    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' Builds a SQL equality filter on the WPX prefix. Each apostrophe is doubled so that a prefix
    ''' containing one still forms a valid SQL literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "WPXprefix = '" & Replace(CStr(c.WPXPrefix), "'", "''") & "'"
    End Function

    ''' <summary>
    ''' For a Contact from DL whose Sect is set to anything other than "NM", this returns a Sect
    ''' filter. A non-DL contact, or a DL contact with "NM", returns the marker "EXIT". An empty
    ''' Sect or a non-Contact object returns an empty string.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = ""
        If TypeName(c) = "Contact" Then
            If c.Sect <> "" Then
                If c.CountryPrefix = "DL" Then
                    If c.sect <> "NM" Then
                        MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                    Else
                        MultSqlString2 = "EXIT"
                    End If
                Else
                    MultSqlString2 = "EXIT"
                End If
            End If
        End If
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    ''' <summary>
    ''' Checks only DL contacts and raises at most one status message: a missing DOK, a
    ''' one-character DOK or an all-digit DOK. The result is an empty string on every path, so these
    ''' checks never produce an error string.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If c.CountryPrefix = "DL" Then
            If Len(c.Sect) = 0 Then
                ShowStatus("DL station non DARC member", False, False, 1, False)
                Return QsoErrorString
            End If
            If Len(c.Sect) = 1 Then
                ShowStatus("DL station with DOK length 1", False, False, 1, False)
                Return QsoErrorString
            End If
            If IsNumeric(c.Sect) Then
                ShowStatus("DOK with only numbers", False, False, 1, False)
            End If
        End If

    End Function

    ''' <summary>
    ''' The SentNR column is added only when the own country prefix is not DL. This matches
    ''' FrameText and EntryWindowInfo, which show the sent-number field under the same condition.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim Items As LogItems = CObj_Renamed
        Items.Add(LogItem.LogItemNameType.Timestamp, 1600)
        Items.Add(LogItem.LogItemNameType.CallSign, 1200)
        Items.Add(LogItem.LogItemNameType.Frequency, 900)
        Items.Add(LogItem.LogItemNameType.Mode, 500)
        Items.Add(LogItem.LogItemNameType.SentReport, 500)
        If api.MyCountryPrefix <> "DL" Then Items.Add(LogItem.LogItemNameType.SentNR, 650)
        Items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        Items.Add(LogItem.LogItemNameType.WPXPrefix, 500)
        Items.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        Items.Add(LogItem.LogItemNameType.Section, 600)
        Items.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        Items.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.MyCountryPrefix = "DL" Then
            FrameText = "Snt        Rcv        Nr/DOK "
        Else
            FrameText = "Snt        Rcv        SentNr    Nr/DOK "
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim Items As LogItems = CObj_Renamed
        Items.Add(LogItem.LogItemNameType.SNTText, 600)
        Items.Add(LogItem.LogItemNameType.RCVText, 600)
        If api.MyCountryPrefix <> "DL" Then Items.Add(LogItem.LogItemNameType.SntNrText, 650)
        Items.Add(LogItem.LogItemNameType.SectionText, 1000)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    ''' <summary>
    ''' Builds Major.Minor.Revision, so the Build part of the assembly version is left out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & _
            "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    ''' <summary>
    ''' Weekday counted from Saturday gives 1 for Saturday through 7 for Friday. Subtracting it and
    ''' adding 1 steps back to the Saturday on or before the value from uDate, and 13/24 then adds
    ''' 13:00. Example: a Monday gives 3, so the start moves back 2 days to Saturday 13:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        StartOfContest = Date.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 13 / 24)
    End Function

    ''' <summary>
    ''' The contest runs exactly one OLE-date day (24 hours) from its start.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
        If TypeName(c) = "Contact" Then
            DupeSqlString = ""
        End If
    End Function

    ''' <summary>
    ''' Non-DL operators default to "#", which IsendDOK treats as a serial-number exchange.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If IamDL() Then
            Return "DOK"
        End If
        Return "#"
    End Function


    ''' <summary>
    ''' In mixed mode the same multiplier counts again on each mode; otherwise it counts once per
    ''' band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        If IsModeCatgryMixed() Then
            Return MultPer.OncePerBandAndMode
        Else
            Return MultPer.Onceperband
        End If
    End Function


    Friend Overrides Function UsesWAECountries() As Boolean

        Return True
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' Points are multiplied by the sum of all multiplier counts. Example: 300 points with 40
    ''' prefixes and 25 DOKs gives 300 × 65 = 19500.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    ''' <summary>
    ''' Computes the same product as ComputeScore, but in SQL over the logged flags and points.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "Prf,DOK"
    End Function


    ''' <summary>
    ''' Builds fixed-width Cabrillo fields: own call in 13 characters and sent RST in 3. A DOK takes
    ''' 4 characters, while a serial takes 7 in both branches, so 5 becomes "  005  " and 1234
    ''' becomes " 1234  ".
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim l_Renamed As String

        l_Renamed = api.StrPad(api.MyCall, 13) & api.StrPad(c.SNT, 3)

        If IsendDOK() Then
            l_Renamed = l_Renamed & api.StrPad(api.ContestSentExch, 4)
        Else
            If c.SentNR < 1000 Then
                l_Renamed = l_Renamed & "  " & Format(c.SentNR, "000") & "  "
            Else
                l_Renamed = l_Renamed & " " & Format(c.SentNR, "0000") & "  "
            End If
        End If


        ' Received call, RST and DOK are padded to 13, 3 and 8 characters.
        l_Renamed = l_Renamed & api.StrPad(c.Callsign, 13) & api.StrPad(c.RCV, 3) & api.StrPad(c.Sect, 8)

        ' Only multi-operator logs get a trailing transmitter field. Multi-two writes Run1Run2
        ' minus one (so 1 becomes 0), and multi-multi writes the networked computer number. If
        ' both flags are set, both values are appended.
        Select Case api.OperatorCategory
            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    l_Renamed = l_Renamed & (c.Run1Run2 - 1)
                End If
                If api.IsMultiMulti Then
                    l_Renamed = l_Renamed & c.ContactNetworkedCompNr
                End If
        End Select

        CabrilloString = l_Renamed
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim l_Renamed As String

        l_Renamed = ""
        l_Renamed = l_Renamed & Format(c.Timestamp, "yyyyMMdd")
        l_Renamed = l_Renamed & " " & Format(c.Timestamp, "HHmm")
        ' Right-aligns the frequency in nine characters, for example 14025.3 becomes "  14025.3".
        l_Renamed = l_Renamed & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        l_Renamed = l_Renamed & " " & Left$(c.Mode & Space(4), 4)
        l_Renamed = l_Renamed & "  " & Station.MyCall & Space(12 - Len(Station.MyCall))
        l_Renamed = l_Renamed & Space(4 - Len(Left$(c.SNT, 3))) & Left$(c.SNT, 3)
        If IsendDOK() Then
            l_Renamed = l_Renamed & " " & Left$(Station.CurrentContestInstance.SentExchange & Space(6), 6)
        Else
            If c.SentNR < 1000 Then
                l_Renamed = l_Renamed & "  " & Format(c.SentNR, "000")
            Else
                l_Renamed = l_Renamed & " " & Format(c.SentNR, "0000")
            End If
        End If

        l_Renamed = l_Renamed & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        l_Renamed = l_Renamed & Space(4 - Len(Left$(c.RCV, 3))) & Left$(c.RCV, 3)
        ' A numeric DOK is zero-padded to three digits before right-alignment in six characters,
        ' so "12" becomes "   012". Any other DOK is right-aligned as it stands.
        If IsNumeric(c.Sect) Then
            l_Renamed = l_Renamed & Right$(Space(6) & Format(CInt(c.Sect), "000"), 6)
        Else
            l_Renamed = l_Renamed & Right$(Space(6) & c.Sect, 6)
        End If

        ' The prefix and DOK columns are filled only when that contact set the matching multiplier
        ' flag; otherwise blanks keep the column widths.
        If c.IsMultiplier1 Then
            l_Renamed = l_Renamed & "   " & c.WPXPrefix & Space(6 - Len(Left$(c.WPXPrefix, 6)))
        Else
            l_Renamed = l_Renamed & "   " & Space(6)
        End If

        If c.IsMultiplier2 Then
            l_Renamed = l_Renamed & " " & c.Sect & Space(6 - Len(Left$(c.Sect, 6)))
        Else
            l_Renamed = l_Renamed & " " & Space(6)
        End If
        l_Renamed = l_Renamed & " " & c.Points

        GenericPrintString = l_Renamed
    End Function

    Private Function IamDL() As Boolean
        If api.MyCountryPrefix = "DL" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The sent exchange counts as a DOK unless its trimmed text is "#" or numeric. This one test
    ''' selects between DOK and serial output in SentExch, CabrilloString and GenericPrintString.
    ''' </summary>
    Private Function IsendDOK() As Boolean
        If AlleRelCommon.Station.CurrentContestInstance.SentExchange.Trim = "#" OrElse IsNumeric(AlleRelCommon.Station.CurrentContestInstance.SentExchange.Trim) Then
            Return False
        Else
            Return True
        End If

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        Return ""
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
