' Registers, scores and checks contacts for the All Asian DX contest CW and SSB variants, and
' almost every rule branches on whether api.MyContinent returns "AS". Initialize must run first,
' because it stores the api reference that the other methods call. It also picks country prefixes
' or WPX prefixes as the multiplier basis. ComputePoints, IsWorkable, MultSqlString and
' QsoErrorString read each late-bound contact c through CallSign, Country.Continent, Freq and its
' prefix fields, and apply matching continent rules. CorrectWPXPrefix is called from
' QsoErrorString and SpacePressed, and blanks the WPX prefix of calls ending in "/MM" and of
' non-Asian contacts.
Namespace AlleRel.Net
Friend Class CAA
    Inherits IContest

    ''' <summary>
    ''' Keeps the host interface in api for every later call, then registers both modes. Operators
    ''' on "AS" use CountryPrefix as the multiplier field and all others use WPXPrefix, which
    ''' matches the prefix column chosen in LogInfo and the query built in MultSqlString.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        If api.MyContinent() <> "AS" Then
            api.AddChgContest("ALLASIACW", "All Asian DX contest CW", "AADX-CW", "CW", 2, "WPXPrefix", "N/A", "N/A", 2, 1, "3.0")
            api.AddChgContest("ALLASIASSB", "All Asian DX contest SSB", "AADX-SSB", "SSB", 2, "WPXPrefix", "N/A", "N/A", 2, 1, "3.0")
        Else
            api.AddChgContest("ALLASIACW", "All Asian DX contest CW", "AADX-CW", "CW", 2, "CountryPrefix", "N/A", "N/A", 2, 1, "3.0")
            api.AddChgContest("ALLASIASSB", "All Asian DX contest SSB", "AADX-SSB", "SSB", 2, "CountryPrefix", "N/A", "N/A", 2, 1, "3.0")
        End If
        ' This is a shared flag on AlleRelCommon, so loading this contest switches it off for the
        ' whole program.
        AlleRelCommon.UsesDigitalTimeRoutine = False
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

    ''' <summary>
    ''' Reports one multiplier type, consistent with MultSqlString2 and MultSqlString3 always
    ''' returning "EXIT".
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Nummults = 1
    End Function

    ''' <summary>
    ''' Points depend on the operator's continent, the contact's continent and Freq. For example, an
    ''' Asian operator working a non-Asian station at Freq 1830 skips the same-country return and
    ''' the four Asian cases, then matches Freq &lt;= 2000 and scores 9.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If api.MyContinent() = "AS" Then
            ' Same-country contacts score zero before any band rule is tried.
            If api.IsSameCountry(c) Then
                Return 0
            End If
            ' Select Case True takes the first case that holds, so the band-specific cases must
            ' come before each continent's catch-all. Non-Asian rows are three times the Asian
            ' rows: 9, 6, 6, 3 against 3, 2, 2, 1.
            Select Case True
                Case (c.Country.Continent = "AS") And (c.Freq <= 2000)
                    Return 3
                Case (c.Country.Continent = "AS") And (c.Freq >= 28000)
                    Return 2
                Case (c.Country.Continent = "AS") And (c.Freq >= 3500) And (c.Freq <= 4000)
                    Return 2
                Case c.Country.Continent = "AS"
                    Return 1
                Case (c.Country.Continent <> "AS") And (c.Freq <= 2000)
                    Return 9
                Case (c.Country.Continent <> "AS") And (c.Freq >= 28000)
                    Return 6
                Case (c.Country.Continent <> "AS") And (c.Freq >= 3500) And (c.Freq <= 4000)
                    Return 6
                Case c.Country.Continent <> "AS"
                    Return 3
            End Select
        Else
            ' For a non-Asian operator, a call ending in "/MM" scores zero first. Asian contacts
            ' use the 3/2/2/1 table, and any other contact scores zero. For example, an Asian
            ' station at Freq 14025 falls through to the catch-all and gets 1.
            Select Case True
                Case Right(c.CallSign, 3) = "/MM"
                    Return 0
                Case (c.Country.Continent = "AS") And (c.Freq <= 2000)
                    Return 3
                Case (c.Country.Continent = "AS") And (c.Freq >= 28000)
                    Return 2
                Case (c.Country.Continent = "AS") And (c.Freq >= 3500) And (c.Freq <= 4000)
                    Return 2
                Case c.Country.Continent = "AS"
                    Return 1
                Case Else
                    Return 0
            End Select
        End If
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' A numeric age is padded to two digits, so "7" becomes "07", while anything non-numeric,
        ' including blank, is returned as typed.
        If IsNumeric(c.Exchange1) Then
            Return Format(CInt(c.Exchange1), "00")
        Else
            Return c.Exchange1
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch()
    End Function

    Friend Overrides Function SectionADIFName() As String
        If api.MyContinent() = "AS" Then
            SectionADIFName = "PFX"
        Else
            SectionADIFName = "COMMENT"
        End If
    End Function

    ''' <summary>
    ''' Returns the SQL filter that identifies this contact's multiplier, and "EXIT" means the
    ''' contact is no multiplier. Doubling single quotes keeps a prefix inside one SQL string
    ''' literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' This default is what an Asian operator's same-country contact returns, since neither If
        ' below fires for it.
        MultSqlString = "EXIT"
        If api.MyContinent() = "AS" Then
            If Right(c.CallSign, 3) = "/MM" Then Return "EXIT"
            If Not api.IsSameCountry(c) Then Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        Else
            If c.Country.Continent <> "AS" Then
                Return "EXIT"
            Else
                Return "WPXPrefix = '" & Replace(CStr(c.WPXPrefix), "'", "''") & "'"
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the first failed check as a message, and an empty result means the contact is
    ''' accepted. VB's And does not short-circuit, so both sides of each test are always evaluated.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If Len(c.Exchange1) = 0 Then
            Return "Missing/Invalid Age!"
        End If
        If api.MyContinent() <> "AS" And c.Country.Continent <> "AS" Then
            Return "Only Asian stations allowed!"
        End If
        If api.MyContinent() <> "AS" And Right(c.CallSign, 3) = "/MM" Then
            Return "/MM stations give no points!"
        Else
            ' Runs only when the "/MM" error was not returned, so an error check also changes the
            ' contact's WPXPrefix.
            CorrectWPXPrefix(c)
        End If
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    ''' <summary>
    ''' Both layouts are identical except for the ninth column, which shows the prefix used as
    ''' multiplier for this operator's continent. DirectCast throws if the argument is not a
    ''' LogItems.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim items As LogItems = DirectCast(CObj_Renamed, LogItems)
        If api.MyContinent() = "AS" Then
            items.Add(LogItem.LogItemNameType.Timestamp, 1500)
            items.Add(LogItem.LogItemNameType.CallSign, 1200)
            items.Add(LogItem.LogItemNameType.Frequency, 900)
            items.Add(LogItem.LogItemNameType.Mode, 500)
            items.Add(LogItem.LogItemNameType.SentReport, 500)
            items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            items.Add(LogItem.LogItemNameType.Exchange1, 600)
            items.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            items.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            items.Add(LogItem.LogItemNameType.Points, 500)
        Else
            items.Add(LogItem.LogItemNameType.Timestamp, 1500)
            items.Add(LogItem.LogItemNameType.CallSign, 1200)
            items.Add(LogItem.LogItemNameType.Frequency, 900)
            items.Add(LogItem.LogItemNameType.Mode, 500)
            items.Add(LogItem.LogItemNameType.SentReport, 500)
            items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            items.Add(LogItem.LogItemNameType.Exchange1, 600)
            items.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            items.Add(LogItem.LogItemNameType.WPXPrefix, 500)
            items.Add(LogItem.LogItemNameType.Points, 500)
        End If
    End Sub

    ''' <summary>
    ''' The header labels line up with the three entry fields added in EntryWindowInfo.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv    Age"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim items As LogItems = CObj_Renamed
        items.Add(LogItem.LogItemNameType.SNTText, 450)
        items.Add(LogItem.LogItemNameType.RCVText, 450)
        items.Add(LogItem.LogItemNameType.Exchange1Text, 450)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    ''' <summary>
    ''' An empty exchange box is filled with the Exchange1 stored for this call through DBSupport,
    ''' and a typed value is kept. The prefix is then corrected before the contact is used.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Len(ExchTextBox.Text) = 0 Then
            ExchTextBox.Text = DBSupport.GetColumn(c.CallSign, "Exchange1")
        End If
        CorrectWPXPrefix(c)
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    ''' <summary>
    ''' Builds Major.Minor.Revision and leaves out the Build number.
    ''' </summary>
    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "Section"
        End Get
    End Property

    ''' <summary>
    ''' The two checks are independent, and either one blanks WPXPrefix.
    ''' </summary>
    Private Sub CorrectWPXPrefix(ByRef c As Object)
        If Right(c.CallSign, 3) = "/MM" Then
            c.WPXPrefix = ""
        End If
        If c.Country.Continent <> "AS" Then
            c.WPXPrefix = ""
        End If
    End Sub

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "age"
    End Function

    ''' <summary>
    ''' Mirrors the scoring rule. Asian operators may work anyone outside their own country, and
    ''' others may work only Asian stations.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If api.MyContinent() = "AS" Then
            Return Not api.IsSameCountry(c)
        Else
            Return c.Country.Continent = "AS"
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Format drops the time of day. Weekday with Saturday as the first day returns 1 for Saturday
    ''' through 7 for Friday, so subtracting it and adding 1 lands on the Saturday on or before dte
    ''' at midnight. A Monday gives 3, which steps back two days.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Return System.DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is two days after that Saturday's midnight, which is Monday at 00:00.
        Return System.DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    ''' <summary>
    ''' Off time is 30 by default and rises to 60 when the current instance's TimeCategory is
    ''' exactly "24-HOURS".
    ''' </summary>
    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
        If AlleRelCommon.Station.CurrentContestInstance.TimeCategory = "24-HOURS" Then
            Return 60
        End If
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' The score is points times the sum of all multiplier counts. For example, 500 points with 40,
    ''' 0 and 0 gives 20000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ""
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
    ''' <summary>
    ''' Multipliers are counted over kAllHFContestBands and, through IsMultPer, once per band.
    ''' </summary>
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
