' Contest plug-in for a DX contest whose scoring depends on whether the operating station and each
' contact have the prefix OK or OM. IsMeOKOM and IsOKOM drive nearly every choice: points, which
' field holds the received exchange, the multiplier SQL, and the log and entry-window layouts.
' OK/OM contacts send a section that is checked against lookup rows of type "OKOMDX". Other
' contacts send a number. Initialize stores the plug-in API, so it must run before any member that
' calls api. The final score is points multiplied by the sum of the multiplier counts.
Namespace AlleRel.Net
Friend Class COKOMDX
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "OKOMDX"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest under the key "OKOMDX", the same key used below for section
        ' lookups and the lookup query.
        api.AddChgContest("OKOMDX", "Czech and Slovak Republics DX", "OK-OM-DX", "CW", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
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
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 1
    End Function

    ''' <summary>
    ''' Points are settled by a chain of checks in which a later match overrides an earlier one. Any
    ''' "/MM" call scores 5. For an OK/OM operator, an OK/OM contact scores 2, another European
    ''' contact 3, and anything else 5. For any other operator, an OK/OM contact scores 10.
    ''' Otherwise the score is 3 on the same continent and 1 in the same country. The country test
    ''' runs second, so it wins when both match.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0
        If Right(c.Callsign, 3) = "/MM" Then
            ComputePoints = 5
        ElseIf IsMeOKOM() Then
            ComputePoints = 5
            If IsOKOM(c) Then
                ComputePoints = 2
            Else
                If c.Country.Continent = "EU" Then ComputePoints = 3
            End If
        Else
            ComputePoints = 5
            If IsOKOM(c) Then
                ComputePoints = 10
            Else
                If c.Country.Continent = api.MyContinent() Then ComputePoints = 3
                If c.Country.CountryPrefix = api.MyCountryPrefix() Then ComputePoints = 1
            End If
        End If
    End Function

    ''' <summary>
    ''' OK/OM contacts keep their exchange in Sect and everyone else in Exchange1; RcvdExch and
    ''' UpdateContactInfoFromContact read back the same split.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        If IsOKOM(c) Then c.Sect = aStr Else c.Exchange1 = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' A numeric exchange is zero-padded to three digits, so "7" becomes "007". CShort needs
        ' Exchange1 to be numeric, which QsoErrorString checks.
        Return If(IsOKOM(c), c.Sect, Format(CShort(c.Exchange1.ToString), "000"))
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' OK/OM operators send the fixed exchange supplied by the API, while others send their
        ' serial number padded like the received one.
        Return If(IsMeOKOM(), api.ContestSentExch(), Format(c.SentNR, "000"))
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "SECTION"
    End Function

    ''' <summary>
    ''' Only one direction counts as a multiplier. Foreign operators count OK/OM sections, and OK/OM
    ''' operators count the WPX prefixes of non-OK/OM stations. Every other pairing returns an empty
    ''' string. Single quotes are doubled for the SQL literal, so O'X becomes 'O''X'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim temp As String
        temp = ""
        MultSqlString = ""
        If IsOKOM(c) Then
            If Not IsMeOKOM() Then temp = temp & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        Else
            If IsMeOKOM() Then temp = temp & "WPXPrefix = '" & Replace(CStr(c.WPXPrefix), "'", "''") & "'"
        End If
        MultSqlString = temp
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Both extra multiplier queries return the same "EXIT" value, which matches Nummults
        ' reporting a single multiplier.
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    ''' <summary>
    ''' Both outer branches apply the same checks, so the result depends only on the contact. A
    ''' section found in the lookup is also written into c.Sect in its canonical form. An empty
    ''' lookup result marks the section as invalid.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If IsMeOKOM() Then
            If IsOKOM(c) Then
                Dim temp = api.ValidateViaLookup("OKOMDX", c.Exchange1)
                If Len(temp) = 0 Then
                    QsoErrorString = "Missing/Invalid Section!!"
                Else
                    c.Sect = temp
                End If
            Else
                If Not IsNumeric(c.Exchange1) Then QsoErrorString = "Only numbers allowed"
            End If
        Else
            If IsOKOM(c) Then
                Dim temp = api.ValidateViaLookup("OKOMDX", c.Exchange1)
                If Len(temp) = 0 Then
                    QsoErrorString = "Missing/Invalid Section!!"
                Else
                    c.Sect = temp
                End If
            Else
                If Not IsNumeric(c.Exchange1) Then QsoErrorString = "Only numbers allowed"
            End If
        End If
    End Function

    ''' <summary>
    ''' OK/OM operators get two multiplier columns and no sent-number column, while others see
    ''' SentNR and one multiplier column; the numbers are column widths.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [cObj] As LogItems
        [cObj] = CObj_Renamed
        If IsMeOKOM() Then
            [cObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
            [cObj].Add(LogItem.LogItemNameType.CallSign, 1200)
            [cObj].Add(LogItem.LogItemNameType.Frequency, 900)
            [cObj].Add(LogItem.LogItemNameType.SentReport, 500)
            [cObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
            [cObj].Add(LogItem.LogItemNameType.Exchange1, 500)
            [cObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            [cObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            [cObj].Add(LogItem.LogItemNameType.Points, 500)
        Else
            [cObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
            [cObj].Add(LogItem.LogItemNameType.CallSign, 1200)
            [cObj].Add(LogItem.LogItemNameType.Frequency, 900)
            [cObj].Add(LogItem.LogItemNameType.SentReport, 500)
            [cObj].Add(LogItem.LogItemNameType.SentNR, 400)
            [cObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
            [cObj].Add(LogItem.LogItemNameType.Exchange1, 600)
            [cObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            [cObj].Add(LogItem.LogItemNameType.Points, 500)
        End If
    End Sub

    ''' <summary>
    ''' The header labels line up with the fields added by EntryWindowInfo for the same operator
    ''' type.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If IsMeOKOM() Then
            FrameText = "Snt     Rcv     Nr"
        Else
            FrameText = "Snt   SntNR   Rcv     Exch"
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryObj As LogItems
        EntryObj = CObj_Renamed
        If IsMeOKOM() Then
            EntryObj.Add(LogItem.LogItemNameType.SNTText, 500)
            EntryObj.Add(LogItem.LogItemNameType.RCVText, 500)
            EntryObj.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        Else
            EntryObj.Add(LogItem.LogItemNameType.SNTText, 500)
            EntryObj.Add(LogItem.LogItemNameType.SntNrText, 600)
            EntryObj.Add(LogItem.LogItemNameType.RCVText, 500)
            EntryObj.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        End If
    End Sub

    ''' <summary>
    ''' For OK/OM contacts the typed text is normalised through the lookup, and the result is stored
    ''' in both Sect and Exchange1.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsOKOM(c) Then
            Dim sect = DBSupport.ValidateInLookup("OKOMDX", ExchTextBox.Text, "", False)
            c.Sect = sect
            c.Exchange1 = sect
        Else
            c.Exchange1 = ExchTextBox.Text
        End If
    End Sub

    ''' <summary>
    ''' Pre-fills the exchange from Exchange1 looked up for this callsign, but only when that value
    ''' is non-numeric, meaning a section rather than a serial. The dupe and non-dupe branches do
    ''' the same thing.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim temp As String
        If IsOKOM(c) Then
            temp = DBSupport.GetColumn(c.Callsign, "Exchange1")
            If Len(temp) > 0 Then
                If IsDupe Then
                    If Not IsNumeric(temp) Then ExchTextBox.Text = temp
                Else
                    If Not IsNumeric(temp) Then ExchTextBox.Text = temp
                End If
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        If IsOKOM(c) Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.Exchange1
        End If
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The hint differs because OK/OM operators enter a section and others enter a number.
        DefaultContestExchange = If(IsMeOKOM(), "Enter Section", "#")
    End Function

    ''' <summary>
    ''' Both branches set True, so every contact is reported workable.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = False
        If IsMeOKOM() Then
            IsWorkable = True
        Else
            If Not IsMeOKOM() Then IsWorkable = True
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' With Saturday as day 1, subtracting the weekday and adding 1 steps back to the latest
        ' Saturday on or before the date. The extra 0.5 adds 12 hours. For a Monday, Weekday
        ' returns 3, so the date moves back 2 days to Saturday at 12:00.
        StartOfContest = DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' 1.25 days after the start is 30 hours, so the window runs from Saturday 12:00 to Sunday
        ' 18:00.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 1.25)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
    End Function

    ''' <summary>
    ''' Relies on late binding, so c must expose a CountryPrefix member. The comparison is exact and
    ''' case-sensitive.
    ''' </summary>
    Friend Function IsOKOM(ByRef c As Object) As Boolean
        Dim CP = c.CountryPrefix
        If (CP = "OM" OrElse CP = "OK") Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Uses the station's own country, so every operator-dependent branch in this class changes if
    ''' the configured country changes.
    ''' </summary>
    Friend Function IsMeOKOM() As Boolean
        Dim CP = Station.MyCountry.CountryPrefix
        If (CP = "OM" OrElse CP = "OK") Then Return True
        Return False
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
        ' The multiplier counts are summed rather than multiplied, so 200 points with 40 and 0 and
        ' 0 multipliers gives 8000.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' The label follows the multiplier chosen in MultSqlString: WPX prefixes for OK/OM
        ' operators and counties for others.
        ScoreSummaryMultNames = If(IsMeOKOM(), "WPX", "CNT")
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        ' Combined with IsMultPer returning Onceperband, each multiplier can count again on every
        ' band in this set.
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function

    Friend Overrides Function ExchLookupQuery() As String
        ' Lists the valid section keys from the same lookup type that QsoErrorString and
        ' Exchange1Changed validate against.
        ExchLookupQuery = "Select Key from lookup where type = 'OKOMDX'"
    End Function

    Friend Overrides Function SCPTextBoxName() As String
        SCPTextBoxName = "EXCHANGE1"
    End Function

End Class
End Namespace
