' Contest plug-in that scores, checks and formats contacts for an RSGB DX contest, switching
' behaviour on whether the operator's own country prefix is in the G-prefix list tested by
' IsMeRSGB. IsRSGB applies the same list to the worked station, and ComputePoints, MultSqlString
' and GenericPrintString all branch on these two tests. MultSqlString also writes the contact's
' Exchange1 as a side effect, and GenericPrintString later prints that value in the multiplier
' column for operators outside the list. Initialize must run first because CabrilloString reads
' the stored api.
Namespace AlleRel.Net
Class CRSGBDX
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "RSGB"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_api As ContestPlugInAPI)
        ' The API reference is kept so CabrilloString can later call api.StrPad, api.MyCall and
        ' the multi-operator flags.
        api = interface_api
        api.AddChgContest("RSGBDX", "RSGB International DX", "RSGB-DX", "Both", 3, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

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
        ' The incoming object is returned unchanged, converted implicitly to String.
        SetSentExch = aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    ''' <summary>
    ''' Operators in the G list score 1 for another G-list station, 2 for any other European station
    ''' and 6 otherwise. Everyone else scores 1 for their own country, 2 for their own continent and
    ''' 6 otherwise. For example, a non-G station working a station on its own continent but in
    ''' another country gets 2.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0
        If IsMeRSGB() Then
            If IsRSGB(c) Then
                Return 1
            End If
            If c.Country.Continent = "EU" Then
                Return 2
            End If
            Return 6
        End If

        If Station.MyCountry.CountryPrefix = c.Country.CountryPrefix Then
            Return 1
        End If
        If Station.MyCountry.Continent = c.Country.Continent Then
            Return 2
        End If
        Return 6
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Pads to at least three digits: 7 gives "007", while 1234 stays "1234".
        Return (Format(c.RcvNr, "000"))
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return (Format(c.SentNR, "000"))
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns a SQL condition used to look up the multiplier, or "EXIT" when the contact cannot be
    ''' one. A G-list operator gets call-area multipliers for K, VE, VK, ZL, ZS and JA, country
    ''' multipliers for other non-G stations, and none for G stations. Any other operator gets
    ''' multipliers only from G-list stations, keyed by call area. Single quotes are doubled so the
    ''' value stays inside the SQL string literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        Dim strCountry As String
        If IsMeRSGB() Then
            If Not IsRSGB(c) Then
                ' This reads c.CountryPrefix directly, while IsRSGB reads c.Country.CountryPrefix.
                Select Case c.CountryPrefix
                    Case "K", "VE", "VK", "ZL", "ZS", "JA"
                        c.Exchange1 = c.Callarea
                        MultSqlString = "Exchange1 = '" & Replace(c.Exchange1, "'", "''") & "'"
                    Case Else
                        ' Clearing Exchange1 keeps a call area stored by an earlier call from
                        ' remaining on a country-multiplier contact.
                        c.Exchange1 = ""
                        strCountry = c.CountryPrefix
                        MultSqlString = "CountryPrefix = '" & Replace(strCountry, "'", "''") & "'"
                End Select
            End If
            Return MultSqlString
        End If

        If IsRSGB(c) Then
            c.Exchange1 = c.Callarea
            MultSqlString = "Exchange1 = '" & Replace(c.Exchange1, "'", "''") & "'"
        End If

        Return MultSqlString
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    ''' <summary>
    ''' The band check runs after the number check and overwrites its message. NR = 0 on 14 gives
    ''' "Invalid Number!!", but NR = 0 on 1.8 gives "Invalid Band!!". The band list must stay the
    ''' same as the one in IsWorkable.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If c.NR = 0 Then
            QsoErrorString = "Invalid Number!!"
        End If

        Select Case c.band
            Case 14, 21, 28, 3.5, 7.0
            Case Else
                QsoErrorString = "Invalid Band!!"
        End Select
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return " "
    End Function

    ''' <summary>
    ''' Builds the log columns, including Exchange1, which MultSqlString fills with the call area,
    ''' and the IsMultiplier1 flag.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogInfoObject As LogItems
        LogInfoObject = CObj_Renamed
        LogInfoObject.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogInfoObject.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogInfoObject.Add(LogItem.LogItemNameType.Frequency, 900)
        LogInfoObject.Add(LogItem.LogItemNameType.Mode, 500)
        LogInfoObject.Add(LogItem.LogItemNameType.SentReport, 500)
        LogInfoObject.Add(LogItem.LogItemNameType.SentNR, 400)
        LogInfoObject.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        LogInfoObject.Add(LogItem.LogItemNameType.NR, 400)
        LogInfoObject.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        LogInfoObject.Add(LogItem.LogItemNameType.Exchange1, 500)
        LogInfoObject.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        LogInfoObject.Add(LogItem.LogItemNameType.Points, 500)
    End Sub


    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' The four labels follow the order of the four entry items added in EntryWindowInfo.
        Return "Snt    SentNr        Rcv       RcvNR"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryWindowInfoObject As LogItems
        EntryWindowInfoObject = CObj_Renamed
        EntryWindowInfoObject.Add(LogItem.LogItemNameType.SNTText, 500)
        EntryWindowInfoObject.Add(LogItem.LogItemNameType.SntNrText, 600)
        EntryWindowInfoObject.Add(LogItem.LogItemNameType.RCVText, 500)
        EntryWindowInfoObject.Add(LogItem.LogItemNameType.RcvNrText, 600)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Builds Major.Minor.Revision from the application's version and leaves out Build.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function

    ''' <summary>
    ''' Only 3.5, 7, 14, 21 and 28 are workable; this is the same set QsoErrorString accepts.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Select Case c.band
            Case 14, 21, 28, 3.5, 7.0
                Return True
            Case Else
                Return False
        End Select
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' The time of day is removed, then the Saturday-based weekday (Saturday = 1 … Friday = 7)
        ' is subtracted. Adding the OADate of 31 Dec 1899 noon (1.5) gives the latest Saturday at
        ' 12:00 on or before the date. A Sunday gives Sunday − 2 + 1.5, the Saturday noon before
        ' it; a Friday gives Friday − 7 + 1.5, the Saturday noon six days earlier.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + (#12/31/1899 12:00:00 PM#).ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is exactly one day after the start, so it falls on Sunday at 12:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.OncePerBandAndMode
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of all three multiplier counts; for example, 300 points
        ' with counts of 20, 0 and 0 gives 6000.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Mlt"
    End Function

    ''' <summary>
    ''' Builds the Cabrillo line by passing, in order, my call (13), the sent report (3), the sent
    ''' number (5), the call (13), the received report (3) and the received number (5) through
    ''' api.StrPad. In multi-multi it then appends the networked computer number. In multi-one or
    ''' multi-two it appends Run1Run2 minus one.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim strLoc As String
        strLoc = api.StrPad(api.MyCall, 13)
        strLoc = strLoc & api.StrPad(c.SNT, 3)
        ' Numbers below 1000 use three digits (42 gives "042"); larger ones use four.
        If c.SentNR < 1000 Then
            strLoc = strLoc & api.StrPad(Format(c.SentNR, "000"), 5)
        Else
            strLoc = strLoc & api.StrPad(Format(c.SentNR, "0000"), 5)
        End If
        strLoc = strLoc & api.StrPad(c.Callsign, 13)
        strLoc = strLoc & api.StrPad(c.RCV, 3)
        If c.NR < 1000 Then
            strLoc = strLoc & api.StrPad(Format(c.NR, "000"), 5)
        Else
            strLoc = strLoc & api.StrPad(Format(c.NR, "0000"), 5)
        End If

        If strLoc.Length > 0 Then
            If api.IsMultiMulti Then
                strLoc = strLoc & c.ContactNetworkedCompNr
            End If
            If api.IsMultiOneOrTwo Then
                strLoc = strLoc & (c.Run1Run2 - 1)
            End If
        End If

        Return strLoc
    End Function

    ''' <summary>
    ''' Builds a fixed-column print line. The date and time come first, then the frequency
    ''' right-aligned in nine characters with one decimal (14025.3 gets two leading spaces). Next
    ''' come the mode cut or padded to four, my call padded to twelve and the reports right-aligned
    ''' in four from their first three characters. The line ends with serials, the multiplier column
    ''' and the points.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim col1 As String

        col1 = ""
        col1 = col1 & Format(c.Timestamp, "yyyyMMdd")
        col1 = col1 & " " & Format(c.Timestamp, "HHmm")
        col1 = col1 & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        col1 = col1 & " " & Left(c.Mode & Space(4), 4)
        col1 = col1 & " " & Station.MyCall & Space(12 - Len(Station.MyCall))

        col1 = col1 & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        ' Three-digit serials get two leading spaces and four-digit ones get one, so both end in
        ' the same column.
        If c.SentNR < 1000 Then
            col1 = col1 & "  " & Format(c.SentNR, "000")
        Else
            col1 = col1 & " " & Format(c.SentNR, "0000")
        End If

        col1 = col1 & "    " & c.Callsign & Space(15 - Len(c.Callsign))
        col1 = col1 & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        If c.NR < 1000 Then
            col1 = col1 & "  " & Format(c.NR, "000")
        Else
            col1 = col1 & " " & Format(c.NR, "0000")
        End If

        ' The multiplier column is filled only for contacts flagged as a multiplier. G-list
        ' operators see the country prefix; other operators see Exchange1, the call area stored by
        ' MultSqlString.
        If c.IsMultiplier1 Then
            If IsMeRSGB() Then
                col1 = col1 & "    " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
            Else
                col1 = col1 & "    " & c.Exchange1 & Space(6 - Len(Right(c.Exchange1, 6)))
            End If
        Else
            col1 = col1 & "    " & Space(6)
        End If
        col1 = col1 & " " & c.Points

        GenericPrintString = col1
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        ' These column titles follow the field order written by GenericPrintString.
        Return "Date     Time   Freq  Mode  MyCall       RST  Snt    Call            RST  Rcv   Mult   Pts"
    End Function
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ''' <summary>
    ''' The prefix list here must match the one in IsMeRSGB, because scoring and multiplier rules
    ''' assume both use the same list.
    ''' </summary>
    Private Function IsRSGB(ByRef c As Object) As Boolean
        IsRSGB = False
        Select Case c.Country.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsRSGB = True
        End Select
    End Function

    Private Function IsMeRSGB() As Boolean

        IsMeRSGB = False

        Select Case Station.MyCountry.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsMeRSGB = True
        End Select
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
