' Contest plug-in for the EU DX Contest. It registers the contest with the host API, then answers
' the host's per-contact calls: reading the received exchange, checking it, scoring, building
' multiplier SQL, filling the entry window and writing Cabrillo lines. Two private predicates
' decide almost every branch: IsMeEUDX tests the operator's own continent and country prefix, and
' IsEUDX tests the worked station's. When a predicate is true, the exchange is region text held in
' Exchange1 and Sect; otherwise it is a numeric zone held in ZN or NR. Initialize must run first,
' because every member that reads api uses the reference it stores.
Namespace AlleRel.Net
Friend Class CEUDXC
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "EUDXC"
        End Get
    End Property

    ''' <summary>
    ''' Stores the host reference that later members use for the operator's call, continent, prefix,
    ''' sent exchange and lookups, then registers the contest's names and its Sect and CountryPrefix
    ''' multiplier columns.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        '' Set the interface variable
        api = interface_Renamed

        '' Contest self-description
        api.AddChgContest("EUDXC", "EU DX Contest (not UDC)", "EUDXC", "Both", 3, "Sect", "CountryPrefix",
                          "N/A", 1, 1, "3.0")

        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        SelfSpotAllowed = False
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function

    ''' <summary>
    ''' Matches ConvertZone and DefaultContestExchange, which both produce IARU/ITU zone numbers
    ''' rather than CQ zones.
    ''' </summary>
    Friend Overrides Function ZoneType() As String
        Return "ITU"
    End Function

    ''' <summary>
    ''' Passes the sent exchange through unchanged; SentExch and CabrilloString apply the formatting
    ''' later.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = aStr
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Parses a fixed-column record: the call is read from columns 56 to 68 and the exchange
        ' from columns 74 to 79. Both branches read the same exchange text. For a station that
        ' passes IsEUDX the text is copied into Sect. For any other station Val turns it into NR,
        ' so "08" gives 8 and non-numeric text gives 0.
        c.Callsign = Trim(Mid(aStr, 56, 13))
        '' Set the exchange1 which might be EU region or ITU Zone depending upon whether the other op is mm or not
        ' I'll use the Exchange1 value to set either or depending upon if they are mm or not
        If IsEUDX(c) Then
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            ' When the worked station is EUDX, the received exchange is kept in Sect for scp lookups.
            c.Sect = c.Exchange1   ' Section unused in this contest. - use to put Exchange1 for scp
        Else
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            c.NR = Val(c.Exchange1) ' Number used for ITU zone so that other logs can pickup
        End If

    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    ''' <summary>
    ''' Two multipliers, served by MultSqlString (region) and MultSqlString2 (country).
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' Stations that pass IsMeEUDX send their exchange text as it stands. Everyone else sends it
    ''' formatted as two digits.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsMeEUDX() Then
            Return api.ContestSentExch
        End If
        Return Format(api.ContestSentExch, "00")
    End Function

    ''' <summary>
    ''' The received side mirrors SentExch: region text from Exchange1, or ZN padded to two digits,
    ''' so a zone of 8 becomes "08".
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsEUDX(c) Then
            Return c.Exchange1
        End If
        Return Format(c.ZN, "00")
    End Function

    ''' <summary>
    ''' Works out QSO points from the operator's group, the other station's group, continent and
    ''' country prefix. Inside the operator's group, the same prefix scores 2, another group member
    ''' 10, a non-member on the same continent 3, and one elsewhere 5. Outside the group, any group
    ''' member scores 10, same prefix 2, same continent 3, and other continents 5. Example: a
    ''' non-member operator working a group station scores 10, whatever the continent.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        'For the most part both I and a mm station get the same points.  The
        'scoring is different though if both of us are EU.

        ComputePoints = 0
        If IsMeEUDX() Then
            'I'm mm
            If IsEUDX(c) Then
                'I'm both eu
                If (c.Country.CountryPrefix = api.MyCountryPrefix) Then
                    'Same country
                    ComputePoints = 2
                Else
                    'Different country same region
                    ComputePoints = 10
                End If
            Else
                'I'm mm - other guy not eu
                Select Case (c.Country.Continent = api.MyContinent)
                    Case True
                        ComputePoints = 3
                    Case False
                        ComputePoints = 5
                End Select
            End If

        Else
            'I'm not mm
            If IsEUDX(c) Then
                'Other guy is eudx
                ComputePoints = 10
            Else
                'Other guy is not eudx
                Select Case (c.Country.Continent = api.MyContinent)
                    Case True
                        'same continent
                        If c.Country.CountryPrefix = api.MyCountryPrefix Then
                            'same country
                            ComputePoints = 2
                        Else
                            ComputePoints = 3
                        End If
                    Case False
                        'not same continent
                        ComputePoints = 5
                End Select

            End If
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "EUDXC"
    End Function

    ''' <summary>
    ''' Builds the region multiplier filter. It returns the literal "EXIT" unless the worked station
    ''' passes IsEUDX and ends up with a non-empty Sect. Anything whose TypeName is not "Contact" is
    ''' treated as a PacketSpot: it is refreshed from call history, and a non-empty Exchange1 is
    ''' copied into Sect first. Single quotes are doubled, so a Sect of O'X yields Sect = 'O''X'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim DBQ As String

        MultSqlString = "EXIT"

        If IsEUDX(c) Then
            If TypeName(c) <> "Contact" Then
                '' Populate from Exchange1 in Call History DB
                CType(c, PacketSpot).UpdateFromCallHistory()
                'If contact then values come from file.
                If (Len(c.Exchange1) > 0) Then
                    c.Sect = c.Exchange1
                End If
            End If

            ' Len is used as a Boolean here: any non-zero length counts as True.
            If Len(c.Sect) Then
                If IsEUDX(c) Then
                    DBQ = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                    MultSqlString = DBQ
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds the country multiplier filter for every contact, with no "EXIT" case. Quotes are
    ''' doubled in the same way as in MultSqlString.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim DBQ As String

        MultSqlString2 = "EXIT"

        DBQ = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        MultSqlString2 = DBQ
    End Function

    ''' <summary>
    ''' The third multiplier slot gives "EXIT" for every contact.
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    ''' <summary>
    ''' Group stations whose call does not end in "/MM" must have a Sect that api.ValidateViaLookup
    ''' resolves under "EUDXC". The resolved value must also be four characters: two that pass
    ''' AllAlpha, then two numeric ones. For example, "DL01" passes and "DL1" fails on length. On
    ''' failure, Sect is put back to the raw Exchange1 so the typed text is kept.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim validated As String

        QsoErrorString = ""
        If IsEUDX(c) And Right(c.Callsign, 3) <> "/MM" Then
            'I'm a Portable EU but they are not mm
            validated = api.ValidateViaLookup("EUDXC", c.Sect)
            If Len(validated) = 0 Then
                QsoErrorString = "Missing/Invalid EU region!"
                c.Sect = c.Exchange1
            Else
                c.Sect = validated
                If (Len(c.Sect) <> 4 OrElse Not AllAlpha(Left(c.Sect, 2)) OrElse Not IsNumeric(Right(c.Sect, 2))) Then
                    QsoErrorString = "Missing/Invalid EU region!"
                    c.Sect = c.Exchange1
                End If
            End If
        Else
            ' For other stations, this check applies only when the operator passes IsMeEUDX. The
            ' exchange must then be a non-empty numeric zone. Or evaluates both sides, which is
            ' harmless here.
            If IsMeEUDX() AndAlso (Len(c.Exchange1) = 0 Or Not IsNumeric(c.Exchange1)) Then
                'I'm a mm however they did not give me a ZN
                QsoErrorString = "Missing/Invalid ZN"
            End If
        End If
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    ''' <summary>
    ''' Group operators get the placeholder "EU Region". Everyone else gets the operator's IARU zone
    ''' from the host.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If IsMeEUDX() = True Then
            Return "EU Region"
        Else
            Return CStr(api.IARUZone())
        End If

    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = " Snt         Rcv      Exch "
    End Function

    ''' <summary>
    ''' Three entry fields (sent, received, exchange) with their widths. Exchange1Changed and
    ''' SpacePressed work with the exchange box.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim logitems1 As LogItems = CObj_Renamed
        logitems1.Add(LogItem.LogItemNameType.SNTText, 600)
        logitems1.Add(LogItem.LogItemNameType.RCVText, 600)
        logitems1.Add(LogItem.LogItemNameType.Exchange1Text, 900)
    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim logitems1 As LogItems = CObj_Renamed
        logitems1.Add(LogItem.LogItemNameType.Timestamp, 1500)
        logitems1.Add(LogItem.LogItemNameType.CallSign, 1200)
        logitems1.Add(LogItem.LogItemNameType.Frequency, 900)
        ' A Mode column is added only when IsModeCatgryMixedOrDigital is true; the other columns
        ' always appear.
        If IsModeCatgryMixedOrDigital() Then logitems1.Add(LogItem.LogItemNameType.Mode, 500)
        logitems1.Add(LogItem.LogItemNameType.SentReport, 500)
        logitems1.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        logitems1.Add(LogItem.LogItemNameType.Exchange1, 600)
        logitems1.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        logitems1.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        logitems1.Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    ''' <summary>
    ''' Routes edited exchange text to Sect for group stations and to ZN for others. Val gives 0 for
    ''' text that is not a number.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsEUDX(c) Then
            c.Sect = ExchTextBox.Text
        Else
            c.ZN = Val(ExchTextBox.Text)
        End If
    End Sub

    ''' <summary>
    ''' Prefills the exchange box from the stored Exchange1 column for this call, if there is one. A
    ''' group station's box is set for overwrite only when it holds exactly four characters, the
    ''' region length that QsoErrorString requires. For others, an empty box gets ConvertZone's
    ''' result as two digits, for example 8 becomes "08".
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim rtn As String

        rtn = DBSupport.GetColumn(c.Callsign, "Exchange1")
        If Len(rtn) > 0 Then
            ExchTextBox.Text = rtn
        End If
        If IsEUDX(c) Then
            If Len(ExchTextBox.Text) = 4 Then
                Station.FocusWindow.SetForOverwrite(ExchTextBox, "")
            End If
        Else
            If Len(ExchTextBox.Text) = 0 Then
                ExchTextBox.Text = Format(ConvertZone(c), "00")
                Station.FocusWindow.SetForOverwrite(ExchTextBox, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts from the country's IARU zone. For the "K" prefix without a specific zone, it refines
    ''' the zone by the last character of WpxPrefixFromCall's prefix. Digits 1, 2, 3, 4, 8 or 9 give
    ''' 8; 5 or 0 give 7; anything else gives 6. So a prefix ending "1" gives 8 and one ending "6"
    ''' gives 6. An empty prefix keeps the country zone.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        Dim zone As Short
        Dim tempPrefix As String

        With c
            zone = .Country.IARUZone
            If (.CountryPrefix = "K" And Not .Country.IsSpecificIARUZone) Then
                tempPrefix = WpxPrefixFromCall(.CallSign)
                If (tempPrefix = "") Then
                    Return zone
                End If

                ' We now know the K call made it into the database
                Select Case Mid$(tempPrefix, Len(tempPrefix))
                    Case "1", "2", "3", "4", "8", "9"
                        zone = 8
                    Case "5", "0"
                        zone = 7
                    Case Else
                        zone = 6
                End Select
            End If
        End With
        Return zone
    End Function

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ' This routine is called when the call in the entry window is found in the database.
        ' Info from the contact in the database can be used to update anything in the
        ' contest window.

        'nothing needed here since standard exchange window items do not need updates
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' Uses Major.Minor.Revision of the application version; the Build part is left out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    ''' <summary>
    ''' Weekday counted from Saturday is 1 on Saturday up to 7 on Friday. Subtracting it and adding
    ''' 1 moves back to the Saturday on or before dte, and adding 0.5 day gives noon. For a Monday,
    ''' Weekday is 3, so the offset is -2 days.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Always a Saturday, 1200 UTC
        StartOfContest = System.DateTime.FromOADate(CDate(uDate(dte)).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function

    ''' <summary>
    ''' The contest lasts exactly 24 hours from StartOfContest.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        EndOfContest = DateAdd(DateInterval.Day, 1, StartOfContest(dte))

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    ''' <summary>
    ''' Multipliers 1 (region) and 2 (country) count once per band. Every other number, including 3,
    ''' keeps the default of once per contest.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.OncePerContest
        Select Case m
            Case 1
                IsMultPer = MultPer.Onceperband
            Case 2
                IsMultPer = MultPer.Onceperband
            Case 3

        End Select
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = True
    End Function

    ''' <summary>
    ''' Looks only at the last two characters, so "/P", "/M" and "/A" match, while "/MM" ends in
    ''' "MM" and does not.
    ''' </summary>
    Friend Function IsPortable1(ByRef c As Object) As Boolean

        Dim IsPortable As String

        ' Check if portable
        IsPortable = Right(c.Callsign, 2)
        If IsPortable = "/P" Or IsPortable = "/M" Or IsPortable = "/A" Then
            ' yes, allow Entry by default
            IsPortable1 = True
        Else
            IsPortable1 = False
        End If

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' Points times the sum of the region and country counts. For example, 100 points with 5
    ''' regions and 20 countries gives 2500. The third count has no effect. ScoreSqlString computes
    ''' the same product in SQL.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = (PointTotal * (Mult1Count + mult2Count))
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "EU,CTY"
    End Function

    ''' <summary>
    ''' Builds one fixed-width QSO line through api.StrPad. The sent exchange is the last
    ''' space-separated token of ContestSentExch: two digits if it is numeric (e.g. "8" gives "08"),
    ''' otherwise upper-cased text. The received part is Sect cut to 8 characters for group
    ''' stations, or ZN as two digits for others. Multi-two logs add Run1Run2 - 1, so 1 becomes 0
    ''' and 2 becomes 1.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = api.StrPad(api.MyCall, 13)
        CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
        If IsNumeric(LastToken(api.ContestSentExch, " ")) Then
            CabrilloString = CabrilloString & api.StrPad(Format(CInt(LastToken(api.ContestSentExch, " ")), "00"), 5)
        Else
            CabrilloString = CabrilloString & api.StrPad(Trim(UCase(LastToken(api.ContestSentExch, " "))), 5)
        End If
        CabrilloString = CabrilloString & " "
        CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
        If IsEUDX(c) Then
            CabrilloString = CabrilloString & api.StrPad(Left(c.Sect & Space(8), 8), 9)
        Else
            CabrilloString = CabrilloString & api.StrPad(Format(CInt(c.ZN), "00"), 5)
        End If
        If api.IsMultiTwo Then
            CabrilloString = CabrilloString & api.StrPad(c.Run1Run2 - 1, 2)
        End If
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

    ''' <summary>
    ''' Starts True and falls to False only in Case Else, so the result is True only when the
    ''' operator's prefix is on the list for their continent. The EU list here also contains "CT3",
    ''' which IsEUDX's EU list does not.
    ''' </summary>
    Private Function IsMeEUDX() As Boolean
        IsMeEUDX = True
        If api.MyContinent = "EU" Then
            Select Case api.MyCountryPrefix
                Case "9A", "9H", "CT", "CT3", "CU", "DL", "EA", "EA6", "EI", "ES", "F", "HA", "I", "IS", "IT9", "LX", "LY", "LZ", "OE", "ON", "OH", "OH0", "OJ0", "OK", "OM", "OX", "OZ", "PA", "S5", "SM", "SP", "SV", "SV5", "SV9", "TK", "YL", "YO"
                Case Else
                    IsMeEUDX = False
            End Select
        Else
            Select Case api.MyCountryPrefix
                Case "5B", "FO", "FP", "P4", "PJ4", "PJ2", "PJ0", "PJ7", "PJ8", "PJ5", "PJ6", "IG9", "IH9", "CT3", "EA8", "EA9", "FY"
                Case Else
                    IsMeEUDX = False
            End Select
        End If
    End Function

    ''' <summary>
    ''' Same test as IsMeEUDX, applied to the worked station's country. Its result picks the
    ''' exchange format, points, validation and Cabrillo layout everywhere above.
    ''' </summary>
    Private Function IsEUDX(ByRef c As Object) As Boolean
        IsEUDX = True
        If c.Country.Continent = "EU" Then
            Select Case c.Country.CountryPrefix
                Case "9A", "9H", "CT", "CU", "DL", "EA", "EA6", "EI", "ES", "F", "HA", "I", "IS", "IT9", "LX", "LY", "LZ", "OE", "ON", "OH", "OH0", "OJ0", "OK", "OM", "OX", "OZ", "PA", "S5", "SM", "SP", "SV", "SV5", "SV9", "TK", "YL", "YO"
                Case Else
                    IsEUDX = False
            End Select
        Else
            Select Case c.Country.CountryPrefix
                Case "5B", "FO", "FP", "P4", "PJ4", "PJ2", "PJ0", "PJ7", "PJ8", "PJ5", "PJ6", "IG9", "IH9", "CT3", "EA8", "EA9", "FY"

                Case Else
                    IsEUDX = False
            End Select
        End If

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
    ''' <summary>
    ''' Reads the lookup rows of type "EUDXC", the same type that QsoErrorString validates regions
    ''' against.
    ''' </summary>
    Friend Overrides Function ExchLookupQuery() As String
        ExchLookupQuery = "Select Key from lookup where type = 'EUDXC'"
    End Function
    ''' <summary>
    ''' Points the SCP at Exchange1, which SetRcvdExch and MultSqlString mirror into Sect for group
    ''' stations.
    ''' </summary>
    Friend Overrides Function SCPTextBoxName() As String
        Return "EXCHANGE1"
    End Function
End Class
End Namespace
