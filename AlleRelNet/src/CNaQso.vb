Option Explicit On

Namespace AlleRel.Net
Friend Class CNaQso
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "50SDC13P"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        ' The same class registers all three modes, so every rule here applies equally to CW, SSB
        ' and RTTY.
        api.AddChgContest("NAQPCW", "North American QSO Parties - CW", "NAQP-CW", "CW", 2, "Sect", "NA", "N/A", 1, 1, "3.0")
        api.AddChgContest("NAQPSSB", "North American QSO Parties - SSB", "NAQP-SSB", "SSB", 2, "Sect", "NA", "N/A", 1, 1, "3.0")
        api.AddChgContest("NAQPRTTY", "North American QSO Parties - RTTY", "NAQP-RTTY", "RTTY", 2, "Sect", "NA", "N/A", 1, 1, "3.0")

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
        ' The sent exchange is the 14 characters starting at column 47.
        Return Mid(CStr(aStr), 47, 14)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Return api.ContestPointsPerContact
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        ' Mid is 1-based, so these are fixed columns of the stored line: call at 62 to 71, name at
        ' 78 to 87, and section at 89 to 91.
        c.Callsign = Trim(Mid(aStr, 62, 10))
        c.name = Trim(Mid(aStr, 78, 10))
        c.Sect = Trim(Mid(aStr, 89, 3))

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return CStr(c.name & " " & c.Sect)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim s As String = "EXIT"
        'Code for a single mult by band type contest goes here
        If Len(c.Sect) = 0 Then Return s

        Select Case c.CountryPrefix
            Case "K", "VE", "KL"
                ' Single quotes are doubled so the section cannot end the SQL literal early.
                ' Returning "EXIT" for an empty section or any other country means the contact is
                ' not a section multiplier.
                s = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "' "
            Case "KH6"
                ' KH6 sections are counted only against rows whose CountryPrefix is not 'HI'.
                s = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "' and CountryPrefix <> 'HI'"
        End Select

        Return s

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim s As String

        s = ""

        ' This returns before the section is checked, so c.Sect is left unnormalized when the name
        ' is missing.
        If Len(c.name) = 0 Then
            s = "Missing/Invalid Name"
            Return s
        End If

        ' An empty result means the section is not in the lookup, and the same list name is
        ' returned by MultWindowType. A non-empty result replaces c.Sect with the lookup's value.
        s = api.ValidateViaLookup("50SDC13P", c.Sect)
        If Len(s) = 0 Then
            ' For other North American countries the prefix becomes the section, and other
            ' continents log as DX. KH6 outside North America gets neither and falls through to
            ' the error below.
            If c.Country.Continent = "NA" Then
                Select Case c.CountryPrefix
                    Case "K", "VE", "KL", "KH6"
                        s = "Missing/Invalid Section"
                        Return s
                    Case Else
                        c.Sect = c.CountryPrefix
                        Return ""
                End Select
            Else

                If c.CountryPrefix <> "KH6" Then
                    c.Sect = "DX"
                    Return ""
                End If
            End If
        End If

        If Len(s) = 0 Then
            s = "Missing/Invalid Section"
        Else
            c.Sect = s
            s = ""
        End If
        Return s
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogItems As LogItems
        LogItems = CType(CObj_Renamed, LogItems)
        LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
        LogItems.Add(LogItem.LogItemNameType.opname, 1200)
        LogItems.Add(LogItem.LogItemNameType.Section, 500)
        LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        LogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Name                 State"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        ' Determine and add entry and display strings that need to be shown on the Entry Window for this contest
        ' See StationInfoDialog for how the strings are used.
        Dim LogItems As LogItems
        LogItems = CType(CObj_Renamed, LogItems)
        LogItems.Add(LogItem.LogItemNameType.NameText, 1200)
        LogItems.Add(LogItem.LogItemNameType.SectionText, 615)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        'contact data and space was pressed
        If IsUs48State(c.Sect) Then Exit Sub

        Select Case c.CountryPrefix
            Case "K"

            Case "VE"
                ' The VE section is derived from the call's prefix through the same lookup list
                ' used for validation, and it overwrites whatever was typed.
                SectionTextBox.Text = api.ValidateViaLookup("50SDC13P", VEBasePrefixPrim(WpxPrefixFromCall(c.Callsign)))
            Case "KL"
                SectionTextBox.Text = "AK"
            Case "KH6", "HI"
                SectionTextBox.Text = "HI"
            Case Else
                ' For other North American countries the prefix is filled in only when the box is
                ' empty, so a typed entry is kept.
                If c.Country.Continent = "NA" AndAlso Len(SectionTextBox.Text) = 0 Then
                    SectionTextBox.Text = c.CountryPrefix
                End If
        End Select

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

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
        ' Returns one of the following values (Short).  
        ' 0 = CQ WPX
        ' 1 = ARRL DX/Sweepstakes
        ' 2 = Text/Not used
        ' 3 = IARU
        ' 4 = CQ WW
        ' 19 = JIDX CW 
        ' 20 = JIDX PH
        ' 99 = No Format/Not used

        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        'Code to determine default contest exchange goes here
        Dim e As String
        e = Trim(Trim(FirstToken(Station.Name, " ")) & " " & Trim(Station.State))
        If Len(e) = 0 Then e = "NoName NoState"
        Return e
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        ' North American stations may work anyone, while others may work only North American
        ' stations.
        If api.MyContinent = "NA" Then
            Return True
            ' Returns true if station c is workable.  False if it is not workable
        End If

        Return c.Country.Continent = "NA"
    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        ' Returns beginning date and time of contest.  This will be used to determine QSO Rate Difference for the score header
        ' Weekday with Saturday as first day gives 1 for Saturday, so subtracting it and adding 1
        ' lands on the Saturday on or before dte; Format drops the time. The 0.75 day adds 18:00,
        ' e.g. a Monday gives 3, so the start is two days earlier at 18:00.
        Return DateTime.FromOADate(CType(Format(dte, "yyyy-MM-dd"), Date).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.75)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' Returns ending date and time of contest.  This will be used to determine QSO Rate Difference for the score header
        ' Half a day after the start, so the contest ends at 06:00 on the Sunday.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate() + 0.5)
    End Function


    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' m values are 1 = CQ zone, 2 = Dom Prefix, 0 = None
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        'Operating time inactivity in minutes that we consider to be "off time".
        'If the time between QSOs is equal to or greater than this # then the 2nd QSO
        '  will be flagged as "break immediately before".  If 0 then we don't flag
        '  any qso as a break.

        Return 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False  'Should return false for most contests
        'Returns TRUE if WAE Countries should be used
        'This function can be overridde by the contest class.
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Return a SQL string to use in determining 2nd multiplier
        Dim s As String = "EXIT"

        ' This is the second multiplier, counted by CountryPrefix. It covers only North American
        ' countries outside the four section countries, which are counted in MultSqlString.
        Select Case c.CountryPrefix
            Case "K", "VE", "KL", "KH6"

            Case Else
                If c.Country.Continent = "NA" Then
                    s = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "' "
                End If
        End Select
        Return s
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' Return a SQL string to use in determining 3rd multiplier
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        'Code that is called when the UTC Date on the top ribbon of the logging window has been selected
        'and dubled clicking on the CQ Zones info.
        'See CWINTL.VB for an example

        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        'Code for contests that have at least 1 mult.
        'May be redefined in a contest class
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' Returns the names of the mults on the secondary line of the score display/score report
        ' when line is: Mult Name 1, Mult Name 2
        ' The line may be left as a zero length string which will skip that line
        Return "Sec, Mt2"
    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Format for NA:
        ' QSO: ^^^##### ^^^^^^^^^^ ^^^^^^^ ^^^ ^^^^^^^^^^ ^^^^^^^ ^^^

        Dim t As String
        Dim s(5) As String

        ' The fixed widths are 15+10+3+15+10+3 = 56 characters. The sent name and state are the
        ' first and last tokens of the contest sent exchange.
        s(0) = api.StrPad(api.MyCall, 15)
        s(1) = api.StrPad(FirstToken(api.ContestSentExch, " "), 10)
        s(2) = api.StrPad(LastToken(api.ContestSentExch, " "), 3)
        s(3) = api.StrPad(c.Callsign, 15)
        s(4) = api.StrPad(c.name, 10)
        s(5) = api.StrPad(c.Sect, 3)

        t = String.Concat(s)

        Select Case api.OperatorCategory
            Case "MULTI-OP"
                ' Both conditions are tested separately, so a station that is both multi-two and
                ' multi-multi gets both values appended.
                If api.IsMultiTwo Then t = t & (c.Run1Run2 - 1)
                If api.IsMultiMulti Then t = t & c.ContactNetworkedCompNr
        End Select

        Return t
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
        'Code to run when the call sign field changes
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        'Code to run when the Name field changes
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        If IsAssisted() Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

End Namespace
