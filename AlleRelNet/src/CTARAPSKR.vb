' Contest rules for a PSK contest, plugged into the host through the IContest overrides.
' Initialize registers the contest and stores the host API, which SentExch reads later, so it must
' run before the other members. On space, SpacePressed fills an empty exchange box from the
' database or from the station's prefixes. MultSqlString and MultSqlString2 build the SQL
' conditions for the two multipliers: country prefix, and Sect for K, VE, JA and VK stations.
' Every QSO scores one point, times the sum of the multiplier counts.
Imports AlleRel.Net

Namespace AlleRel.Net
Friend Class CTaraPSKR
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "BARTG"
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' The api field set here is what SentExch reads, so calling SentExch before Initialize has
        ' no host to ask.
        api = interface_Renamed
        api.AddChgContest("TARAPSK",
                          "Troy Amateur Radio Association, TARA PSK Rumble",
                          "TARAPSKR",
                          "PSK",
                          2,
                          "CountryPrefix",
                          "Section",
                          "N/A",
                          1,
                          1,
                          "3.0")

        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean

        Return False

    End Function

    Friend Overrides Function ZoneType() As String

        ZoneType = "CQ"

    End Function

    ''' <summary>
    ''' The argument is returned unchanged; its Object value is converted to String on return.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        SetSentExch = aStr

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        Return False

    End Function

    Friend Overrides Function Nummults() As Short

        ' The two multipliers match IsMultiplier1 and IsMultiplier2 in ScoreSqlString;
        ' MultSqlString3 always returns "EXIT".
        Return 2 'BARTG and DXCC

    End Function

    ''' <summary>
    ''' With every QSO worth one point, Sum(Points) in ScoreSqlString equals the number of logged
    ''' QSOs.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Return 1

    End Function

    ''' <summary>
    ''' The received exchange is not parsed here; Exchange1Changed copies the typed text into Sect.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)


    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        Return c.Exchange1

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        Return api.ContestSentExch

    End Function

    Friend Overrides Function SectionADIFName() As String

        Return "COMMENT"

    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' Single quotes are doubled so a prefix cannot end the SQL literal early, e.g. O'X becomes
        ' CountryPrefix = 'O''X'.
        MultSqlString = " CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""
        ' Only the name is checked. VB's Len returns 0 for Nothing as well as for an empty string,
        ' so both are reported; an empty result means no error.
        If Len(c.name) = 0 Then
            QsoErrorString = "Missing/Invalid Name"
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = " "

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim LogItems As LogItems
        LogItems = CType(CObj_Renamed, LogItems)
        ' Each IsMultiplier flag is added right after the field it counts: IsMultiplier1 after
        ' CountryPrefix, IsMultiplier2 after Section.
        LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
        LogItems.Add(LogItem.LogItemNameType.Mode, 500)
        LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
        LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        LogItems.Add(LogItem.LogItemNameType.opname, 900)
        LogItems.Add(LogItem.LogItemNameType.CountryPrefix, 600)
        LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        LogItems.Add(LogItem.LogItemNameType.Section, 500)
        LogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        LogItems.Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        ' The four labels match the four entry items added in EntryWindowInfo: sent, received,
        ' name and exchange.
        Return "Snt    Rcv    Name            Loc"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim EntryItems As LogItems
        EntryItems = CType(CObj_Renamed, LogItems)
        EntryItems.Add(LogItem.LogItemNameType.SNTText, 450)
        EntryItems.Add(LogItem.LogItemNameType.RCVText, 450)
        EntryItems.Add(LogItem.LogItemNameType.NameText, 900)
        EntryItems.Add(LogItem.LogItemNameType.Exchange1Text, 600)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        ' Because MultSqlString2 only looks up Sect when it is empty, a value typed here overrides
        ' that lookup.
        c.Sect = ExchTextBox.Text

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object,
                             ByRef IsDupe As Boolean,
                             ByRef ExchTextBox As Object,
                             ByRef SectionTextBox As Object,
                             ByRef CQZoneTextBox As Object,
                             ByRef GridSquareTextBox As Object)
        Dim newRcve As String

        ' The box is filled only when empty, so typed text is never overwritten. A dupe reuses the
        ' Exchange1 stored for that call. Otherwise K, VE, JA and VK stations get the country
        ' prefix plus the last character of the WPX prefix, e.g. K with W7 gives K7; a VY or VO
        ' WPX prefix is used whole. Any other station gets only its country prefix, e.g. DL.
        If Len(ExchTextBox.Text) = 0 Then
            newRcve = DBSupport.GetColumn(c.CallSign, "Exchange1")
            If IsDupe = True Then
                ExchTextBox.Text = newRcve
            Else
                Select Case c.CountryPrefix
                    Case "K", "VE", "JA", "VK"
                        If Left(c.WPXPrefix, 2) = "VY" Or Left(c.WPXPrefix, 2) = "VO" Then
                            ExchTextBox.Text = c.WPXPrefix
                        Else
                            ExchTextBox.Text = c.CountryPrefix & Right(c.WPXPrefix, 1)
                        End If
                    Case Else
                        ExchTextBox.Text = c.CountryPrefix
                End Select
            End If
        End If

    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String

        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 1

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        Return ""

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

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' The Format and CDate round trip drops the time of day. With Saturday as the first day,
        ' Weekday returns 1 for Saturday through 7 for Friday, so subtracting it and adding 1
        ' gives the Saturday on or before dte. For example, a Monday gives 3, and going back two
        ' days reaches Saturday.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The end is exactly one day after the start, giving a 24-hour window from Saturday
        ' midnight.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        ' Each multiplier counts once per band, so a country already worked counts again on a new
        ' band.
        Return MultPer.Onceperband

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        Return False

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        ' This mutates the contact. An empty Sect on a K, VE, JA or VK station is filled from the
        ' "BARTG" lookup keyed by WPX prefix; for any other station it is set to an empty string.
        If Len(c.Sect) = 0 Then
            If IsBARTG(c) = True Then
                Dim tmp As String = DBSupport.ValidateInLookup("BARTG", c.WPXPrefix, "", False)
                c.Sect = tmp
            Else
                c.Sect = ""
            End If
        End If


        ' Stations outside the four prefixes get the "EXIT" marker instead of a condition, so they
        ' are never matched on Sect.
        If IsBARTG(c) = True Then
            MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        Else
            MultSqlString2 = "EXIT"
        End If

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        MultSqlString3 = "EXIT"

    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer,
                                    ByRef Mult1Count As Integer,
                                    ByRef mult2Count As Integer,
                                    ByRef Mult3Count As Integer) As Decimal

        ' For example, 50 points with 20 countries, 8 areas and no third multiplier gives 50 × 28
        ' = 1400. ScoreSqlString uses the same formula without the third count.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSqlString() As String

        ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"

    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String

        ' The two labels follow the order of the two multipliers: country first, then area.
        Return "Cty,Are"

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

    Friend Function IsBARTG(ByRef c As Object) As Boolean
        IsBARTG = False

        ' This repeats the prefix list in SpacePressed, so a change to one list must be made in
        ' the other.
        Select Case c.CountryPrefix
            Case "K", "VE", "JA", "VK"
                IsBARTG = True
            Case Else
                IsBARTG = False
        End Select

    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)


    End Sub
End Class
End Namespace
