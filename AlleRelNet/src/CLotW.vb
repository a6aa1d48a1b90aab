' Defines a contest plug-in that registers CW, SSB and RTTY variants of one contest with the host
' through the api reference stored by Initialize, so Initialize must run before any member that
' calls api. Received exchanges for "K" and "VE" prefixes are treated as states or provinces and
' mirrored into Sect, while every other prefix keeps its exchange in Exchange1. Two multiplier
' queries follow that split: the first counts Sect values for K/VE, the second counts
' CountryPrefix for everyone else, and "EXIT" marks a contact that adds no multiplier. Points
' depend on continent and country, and the score multiplies total points by the summed multiplier
' counts.
Namespace AlleRel.Net
Class CLotW
    Inherits IContest
    ''' <summary>
    ''' Returns the same lookup name that the exchange checks below pass to ValidateInLookup and
    ''' ValidateViaLookup.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "48SDC14P"
        End Get
    End Property
    ''' <summary>
    ''' The three registrations differ only in identifier, display name, short name and mode; every
    ''' other argument is identical.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("LOTWCW", "Logbook Of The World CW Contest", "LOTW-CW", "CW", _
             2, "StateProvince", "CountryPrefix", "N/A", _
             2, 1, "3.0")
        api.AddChgContest("LOTWSSB", "Logbook Of The World SSB Contest", "LOTW-SSB", "SSB", _
             2, "StateProvince", "CountryPrefix", "N/A", _
             2, 1, "3.0")
        api.AddChgContest("LOTWRTTY", "Logbook Of The World RTTY Contest", "LOTW-RTTY", "RTTY", _
             2, "StateProvince", "CountryPrefix", "N/A", _
             2, 1, "3.0")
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

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' "/MM" calls score 5 before any continent test; otherwise same continent and same country
    ''' gives 2, same continent but another country gives 5, and another continent gives 10.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If Right(c.Callsign, 3) = "/MM" Then
            Return 5
        End If
        If api.IsSameContinent(c) Then
            If api.IsSameCountry(c) Then
                Return 2
            Else
                Return 5
            End If
        Else
            Return 10
        End If
    End Function

    ''' <summary>
    ''' Mirrors RcvdExch: K/VE exchanges live in Sect, all others in Exchange1, so the two must
    ''' change together.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        Select Case c.CountryPrefix
            Case "K", "VE"
                c.Sect = aStr
            Case Else
                c.Exchange1 = aStr
        End Select
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Select Case c.CountryPrefix
            Case "K", "VE"
                Return c.Sect
            Case Else
                Return c.Exchange1
        End Select
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch()
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    ''' <summary>
    ''' Builds the first-multiplier filter. "EXIT" is returned for "/MM" calls, for non-K/VE
    ''' prefixes and whenever no section value is found. For a Contact, Exchange1 is copied into
    ''' Sect first, so "NY" gives " Sect = 'NY'". For any other object, apostrophes in Comment
    ''' become spaces, and if its first word passes the lookup, that word in upper case replaces
    ''' Exchange1 before the filter is built. Single quotes are doubled in either filter.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim tmpString As String
        Dim mult1SqlString As String
        mult1SqlString = "EXIT"
        tmpString = mult1SqlString
        If (Right(c.Callsign, 3) = "/MM") Then
            Return tmpString
        End If
        If TypeName(c) = "Contact" Then
            Select Case c.CountryPrefix
                Case "K", "VE"
                    c.Sect = c.Exchange1
                    If Len(c.Sect) > 0 Then
                        mult1SqlString = " Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                    End If
            End Select
        Else
            Select Case c.CountryPrefix
                Case "K", "VE"
                    c.Comment = Replace(c.Comment, "'", " ")
                    If Len(ValidateInLookup("48SDC14P", FirstToken(c.Comment, " "), "", False)) > 0 Then
                        c.Exchange1 = FirstToken(UCase(c.Comment), " ")
                    End If
                    If Len(c.Exchange1) > 0 Then
                        mult1SqlString = " Sect = '" & Replace(CStr(c.Exchange1), "'", "''") & "'"
                    End If
            End Select
        End If
        Return mult1SqlString

    End Function

    ''' <summary>
    ''' An empty result means no error. It also syncs Sect as a side effect: K/VE copy Exchange1
    ''' into Sect before validating, and every other prefix has Sect cleared.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim tmpString As String = ""
        Select Case c.CountryPrefix
            Case "K"
                If Len(c.Exchange1) = 0 Then
                    tmpString = "Missing State"
                Else
                    c.Sect = c.Exchange1
                    ' An empty lookup result is read as not found, so a non-empty Exchange1 that
                    ' fails the lookup gives the invalid message.
                    If Len(api.ValidateViaLookup("48SDC14P", c.Sect)) = 0 Then
                        tmpString = "Invalid State!"
                    End If
                End If
            Case "VE"
                If Len(c.Exchange1) = 0 Then
                    tmpString = "Missing Province"
                Else
                    c.Sect = c.Exchange1
                    If Len(api.ValidateViaLookup("48SDC14P", c.Sect)) = 0 Then
                        tmpString = "Invalid Province!"
                    End If
                End If
            Case Else
                c.Sect = ""
                If Len(c.Exchange1) = 0 Then
                    tmpString = "Missing Country Exchange"
                End If
        End Select
        Return tmpString
    End Function

    ''' <summary>
    ''' Ten columns are added. Exchange1 is the single exchange column for all stations, with one
    ''' multiplier flag after Exchange1 and the other after CountryPrefix.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.Exchange1, 600)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv    Exch"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.SNTText, 600)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 600)
        [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 700)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        Dim strval As String
        Select Case c.CountryPrefix
            Case "K", "VE"
                ' Sect takes the lookup result, not the raw text; the code elsewhere treats an
                ' empty result as not found. Exchange1 keeps the raw text.
                strval = ValidateInLookup("48SDC14P", ExchTextBox.Text, "", False)
                c.Sect = strval
                c.Exchange1 = ExchTextBox.Text
            Case Else
                c.Exchange1 = ExchTextBox.Text
        End Select

    End Sub

    ''' <summary>
    ''' Pre-fills the exchange only when its box is empty. A non-US/VE station gets its country
    ''' prefix. A US/VE station gets the call-history state only when IsCallHistoryLookup is set;
    ''' otherwise the box stays empty.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Len(ExchTextBox.Text) = 0 Then
            If Not c.IsUSVE Then
                ExchTextBox.Text = c.CountryPrefix
            Else
                If IsCallHistoryLookup Then
                    ExchTextBox.Text = Station.ActiveContact.CallHist.State
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the field by IsUSVE rather than by CountryPrefix, showing Sect for US/VE and
    ''' Exchange1 for all others.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As Windows.Forms.TextBox)
        If c.IsUSVE Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.Exchange1
        End If
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & _
               My.Application.Info.Version.Minor & "." & _
               My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    ''' <summary>
    ''' The operator's own exchange: state when the operator is US/VE, otherwise the operator's
    ''' country prefix.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If Not api.IsUSVE() Then
            Return api.MyCountryPrefix
        Else
            Return api.MyState
        End If

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Format drops the time of day, and Weekday counted from Saturday runs 1 to 7, so subtracting
    ''' it and adding 1 returns the most recent Saturday at midnight. A Monday has Weekday 3, giving
    ''' date − 3 + 1 = two days back, while a Saturday maps to itself.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    ''' <summary>
    ''' OADate values count in days, so adding 1 ends the contest at midnight after the start
    ''' Saturday, a 24-hour window.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Return IContest.MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Second-multiplier filter. The empty K/VE case keeps "EXIT", so US and Canadian stations
    ''' never count as countries, and "/MM" calls also return "EXIT". Every other prefix, whether or
    ''' not the object is a Contact, gives a filter such as " CountryPrefix = 'DL'".
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim tmpString As String
        Dim mult1SqlString As String
        mult1SqlString = "EXIT"
        tmpString = mult1SqlString
        If (Right(c.Callsign, 3) = "/MM") Then
            Return tmpString
        End If
        If TypeName(c) = "Contact" Then
            Select Case c.CountryPrefix
                Case "K", "VE"
                Case Else
                    mult1SqlString = " CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            End Select
        Else
            Select Case c.CountryPrefix
                Case "K", "VE"
                Case Else
                    mult1SqlString = " CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            End Select
        End If
        Return mult1SqlString
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' The multiplier counts are summed, not multiplied, so 100 points with 10 states/provinces and
    ''' 20 countries scores 100 × 30 = 3000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    ''' <summary>
    ''' The two labels follow the multiplier order: first states/provinces, then countries.
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "StP,Dxc"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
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

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
