' Defines the rules for the contest registered as "HADX" and plugs them into the logger through
' the ContestPlugInAPI handed to Initialize. Initialize must run first, because most members call
' through the stored api. Nearly every member splits on one of two tests: whether our own country
' prefix is "HA", or whether the contacted station's is. An own "HA" station sends the fixed
' exchange from api.ContestSentExch and has no serial-number column; any other station sends a
' padded serial. Per-contact points, two per-band multiplier filters, validation and fixed-width
' print lines all read the contact's CountryPrefix and Exchange1 fields.
Namespace AlleRel.Net
Friend Class CHADX
    Inherits IContest

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        api.AddChgContest("HADX", "Hungarian Amateur Radio DX contest", "HA-DX", "BOTH", 3, "CountryPrefix", "Exchange1", "N/A", 1, 1, "3.0")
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

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "HADX"
        End Get
    End Property

    Friend Overrides ReadOnly Property MultType() As String
        Get
            Return "Exchange1"
        End Get
    End Property

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Contacts with prefix "HA" score 10, even when on the same continent. Other contacts score 2
    ''' on our continent and 5 elsewhere. A callsign ending "/MM" or "/AM" then overrides any of
    ''' these to 2, so "HA5XX/MM" scores 2.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If c.CountryPrefix = "HA" Then
            ComputePoints = 10
        ElseIf api.IsSameContinent(c) Then
            ComputePoints = 2
        Else
            ComputePoints = 5
        End If
        If Right(c.CallSign, 3) = "/MM" OrElse Right(c.CallSign, 3) = "/AM" Then
            ComputePoints = 2
        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)


    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' Numeric exchanges are zero-padded to at least three digits, so "7" becomes "007" and
        ' "1234" stays "1234". CInt rounds a decimal such as "7.6" to 8. Non-numeric text, such as
        ' a county code, passes through unchanged.
        If IsNumeric(c.Exchange1) Then
            RcvdExch = Format(CInt(c.Exchange1), "000")
        Else
            RcvdExch = c.Exchange1
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' Keep this in step with LogInfo and EntryWindowInfo, which show the SentNR column only
        ' for stations outside "HA".
        If Station.MyCountry.CountryPrefix = "HA" Then
            SentExch = api.ContestSentExch()
        Else
            SentExch = Format(c.SentNR, "000")
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function

    ''' <summary>
    ''' For "HA" contacts this returns the literal "EXIT" instead of a filter, so they never produce
    ''' the country condition. Single quotes are doubled to form a valid SQL literal, so O'X becomes
    ''' 'O''X'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        If c.CountryPrefix <> "HA" Then
            MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End If
    End Function

    ''' <summary>
    ''' Only a non-empty, non-numeric Exchange1 yields a condition. A received serial number, which
    ''' is numeric, therefore never produces the second multiplier filter.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
        If c.Exchange1 <> "" Then
            If Not IsNumeric(c.Exchange1) Then
                MultSqlString2 = "Exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "'"
            End If
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Function IsMultsPerBand() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' An "HA" contact must have an Exchange1 that api.ValidateViaLookup finds under type "HADX";
    ''' an empty result raises the error. Other contacts need a numeric Exchange1, and an empty
    ''' string fails IsNumeric, so a blank exchange is also flagged.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If c.CountryPrefix = "HA" Then
            Dim sect As String = api.ValidateViaLookup("HADX", c.Exchange1)
            If Len(sect) = 0 Then
                QsoErrorString = "HA county only!"
            End If
        Else
            If Not IsNumeric(c.Exchange1) Then
                QsoErrorString = "Missing/Invalid qsonr!!"
            End If
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return " "
    End Function

    ''' <summary>
    ''' Each column is added with a width. Mode appears only when the mode category is "MIXED".
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = CObj_Renamed
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        If api.ModeCategory = "MIXED" Then
            c.Add(LogItem.LogItemNameType.Mode, 500)
        End If
        c.Add(LogItem.LogItemNameType.SentReport, 500)

        If Station.MyCountry.CountryPrefix <> "HA" Then
            c.Add(LogItem.LogItemNameType.SentNR, 600)
        End If
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.Exchange1, 500)
        c.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        c.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        c.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        If Station.MyCountry.CountryPrefix = "HA" Then
            FrameText = "Snt       Rcv    Exchange"
        Else
            FrameText = "Snt        Nr         Rcv   Exchange"
        End If
    End Function

    ''' <summary>
    ''' The two layouts follow the column labels returned by FrameText for the same own-country
    ''' test.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = CObj_Renamed
        If Station.MyCountry.CountryPrefix = "HA" Then
            c.Add(LogItem.LogItemNameType.SNTText, 550)
            c.Add(LogItem.LogItemNameType.RCVText, 550)
            c.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        Else
            c.Add(LogItem.LogItemNameType.SNTText, 500)
            c.Add(LogItem.LogItemNameType.SntNrText, 600)
            c.Add(LogItem.LogItemNameType.RCVText, 500)
            c.Add(LogItem.LogItemNameType.Exchange1Text, 700)

        End If
    End Sub


    ''' <summary>
    ''' NR stays 0 for "HA" contacts, which makes UpdateContactInfoFromContact show Exchange1 text.
    ''' Otherwise Val reads the leading number, so "12abc" gives 12 and "" gives 0.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If c.CountryPrefix = "HA" Then
            c.NR = 0
        Else
            c.NR = Val(ExchTextBox.text)
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    ''' <summary>
    ''' A non-"HA" contact whose serial parsed to 0 also falls back to showing Exchange1.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        With c
            If .NR = 0 Then
                ExchTextBox.Text = .Exchange1
            Else
                ExchTextBox.Text = .NR
            End If

        End With
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        SpotInfo = ""
    End Function


    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function


    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        If Station.MyCountry.CountryPrefix = "HA" Then
            DefaultContestExchange = "BA"
        Else
            DefaultContestExchange = "#"
        End If

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String

        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    ''' <summary>
    ''' The date is cut to midnight, then Weekday with Saturday as day 1 is subtracted, then 1.5
    ''' days are added. This yields the Saturday 12:00 on or before dte. For example, Monday has
    ''' weekday 3: Monday minus 3 is Friday, and adding 1.5 reaches Saturday 12:00. Saturday has
    ''' weekday 1 and lands on itself at 12:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + Date.FromOADate(1.5).ToOADate)
    End Function

    ''' <summary>
    ''' The end is exactly one day after the start, which is Sunday 12:00.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function


    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        Return IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' The point total multiplies the sum of all three multiplier counts. For example, 100 points
    ''' with counts 10, 5 and 0 gives 1500.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        ScoreSummaryMultNames = "DXC,Sec"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        CabrilloString = ""

    End Function

    ''' <summary>
    ''' Builds one fixed-width line whose columns line up with GenericPrintStringHeader.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim s As String
        s = ""
        s = s & Format(c.Timestamp, "yyyyMMdd")
        s = s & " " & Format(c.Timestamp, "HHmm")
        ' The frequency is right-aligned in 9 characters with one decimal.
        s = s & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        s = s & " " & Left(c.Mode & Space(4), 4)
        s = s & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
        s = s & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)

        If Station.MyCountry.CountryPrefix = "HA" Then
            s = s & "  " & Trim(api.ContestSentExch()) & Space(4 - Len(Trim(api.ContestSentExch())))
        Else
            ' Serials below 1000 get two spaces and three digits, and larger ones get one space
            ' and four digits, so both take five characters.
            If c.SentNR < 1000 Then
                s = s & "  " & Format(c.SentNR, "000")
            Else
                s = s & " " & Format(c.SentNR, "0000")
            End If
        End If
        s = s & "  " & c.CallSign & Space(15 - Len(c.CallSign))
        s = s & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        ' The right-aligned 6-character field keeps only the last 6 characters of a longer
        ' exchange.
        s = s & Right(Space(6) & c.Exchange1, 6)

        ' The multiplier columns show the prefix or exchange only when the contact is flagged as a
        ' new multiplier. Otherwise they are blank padding of the same width.
        If c.IsMultiplier1 Then
            s = s & "  " & c.CountryPrefix & Space(5 - Len(Right(c.CountryPrefix, 5)))
        Else
            s = s & "  " & Space(5)
        End If
        If c.IsMultiplier2 Then
            s = s & "  " & c.Exchange1 & Space(5 - Len(Right(c.Exchange1, 5)))
        Else
            s = s & "  " & Space(5)
        End If
        s = s & "   " & c.Points

        GenericPrintString = s
    End Function

    ''' <summary>
    ''' Serial numbers run separately per band only when the current contest instance is
    ''' multi-multi.
    ''' </summary>
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        If Station.CurrentContestInstance.IsMultiMulti() Then
            Return True
        Else
            Return False
        End If

    End Function
    Friend Overrides Function GenericPrintStringHeader() As String

        GenericPrintStringHeader = "Date     Time  Freq    Mode MyCall       RST  Snt  Call            RST  Rcvd Mult1 Mult2  Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    ''' <summary>
    ''' Reads the same "HADX" lookup type that QsoErrorString validates "HA" exchanges against.
    ''' </summary>
    Friend Overrides Function ExchLookupQuery() As String
        Return "Select Key from lookup where type = 'HADX'"

    End Function

    Friend Overrides Function SCPTextBoxName() As String
        Return "EXCHANGE1"
    End Function
    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

End Class
End Namespace
