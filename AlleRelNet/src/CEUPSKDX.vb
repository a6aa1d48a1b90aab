' Contest plug-in for the European PSK DX contest: Initialize registers it with the host and
' stores the api reference that the other methods read, so it has to run first. For each contact,
' Exchange1Changed splits the typed exchange into a serial number (NR) or an area code (Sect).
' QsoErrorString checks that exchange against the "EUAREACDS" lookup and the mode, and
' ComputePoints scores it. MultSqlString and MultSqlString2 then filter on the two multipliers,
' country prefix and Sect. Most scoring and layout choices depend on whether the own station is in
' Europe, and IsMeSpecialCase and IsSpecialCase let certain UA9 and UN stations that send an "ER"
' or "EK" exchange act like European ones.
Namespace AlleRel.Net
Friend Class CEUPSKDX
    Inherits IContest

    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "EUAREACDS"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The "CountryPrefix" and "Sect" names given here are the same columns that MultSqlString
        ' and MultSqlString2 filter on.
        api.AddChgContest("EUPSKDX", "European PSK DX contest (May)", "EU-PSK-DX", "PSK", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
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

    ''' <summary>
    ''' Two multipliers, matching the two counts added in ComputeScore and the two Sum terms in
    ''' ScoreSqlString.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim TempReturn As Integer

        TempReturn = 0
        ' Each Select Case True takes the first case that holds. If the own station is a special
        ' case and the contact matches none of the earlier cases, it scores as inter-continent.
        If IsMeSpecialCase() = True Then
            With Station.MyCountry
                Select Case True
                    ' The AS case is tested first, so an Asian contact never reaches the
                    ' same-country case below. A special-case Asian contact gets 2 points and any
                    ' other Asian contact gets 3.
                    Case c.Country.Continent = "AS"
                        If IsSpecialCase(c) = True Then
                            TempReturn = 2
                        Else
                            TempReturn = 3
                        End If
                    Case c.Country.Continent = "EU"
                        TempReturn = 2
                    Case api.IsSameCountry(c)
                        If IsSpecialCase(c) = True Then
                            TempReturn = 1
                        Else
                            TempReturn = 2
                        End If
                    Case Else
                        TempReturn = 3
                End Select
            End With
        Else

            Select Case True
                ' For a European own station, a contact in its own country gets 1 point, one
                ' elsewhere in the continent gets 2 and any other gets 3.
                Case api.MyContinent = "EU"
                    With Station.MyCountry
                        Select Case True
                            Case api.IsSameCountry(c)
                                TempReturn = 1
                            Case api.IsSameContinent(c)
                                TempReturn = 2
                            Case Not api.IsSameContinent(c)
                                TempReturn = 3
                        End Select
                    End With
                ' For a non-European own station, European and special-case contacts are worth 5,
                ' so those two tests come before the same-country and same-continent ones. For
                ' example, a contact in the own country that is neither scores 1.
                Case Else
                    With Station.MyCountry
                        Select Case True
                            Case c.Country.Continent = "EU"
                                TempReturn = 5
                            Case IsSpecialCase(c)
                                TempReturn = 5
                            Case api.IsSameCountry(c)
                                TempReturn = 1
                            Case api.IsSameContinent(c)
                                TempReturn = 2
                            Case Not api.IsSameContinent(c)
                                TempReturn = 3
                        End Select
                    End With
            End Select
            ' This runs after the Select, so a /MM contact scores 3 even where the cases gave 5.
            ' It applies only when the own station is not a special case.
            If Right(c.Callsign, 3) = "/MM" Then TempReturn = 3
        End If
        Return TempReturn
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Exchange1
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Dim TempReturn As String

        ' A sent exchange starting with "001" or "#" means "send serials". SentNR 7 then becomes
        ' "007"; any other exchange, such as an area code, is sent unchanged for every contact.
        If Left(Station.CurrentContestInstance.SentExchange, 3) = "001" OrElse Left(Station.CurrentContestInstance.SentExchange, 1) = "#" Then
            TempReturn = Format(c.SentNR, "000")
        Else
            TempReturn = Station.CurrentContestInstance.SentExchange
        End If
        Return TempReturn
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Apostrophes are doubled so that a prefix holding a quote cannot end the SQL string
        ' literal early.
        Return "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim TempReturn As String
        'No score if missing area code

        TempReturn = ""
        ' A European contact must send a 6-character, non-numeric area code. Sect is set even when
        ' the lookup fails, so the wrong code is still stored, which MultSqlString2 then reads.
        If c.Country.Continent = "EU" Then
            If Len(c.Exchange1) = 6 And Not IsNumeric(c.Exchange1) Then
                If api.ValidateViaLookup("EUAREACDS", c.Exchange1) <> "" Then
                    c.Sect = c.Exchange1
                Else
                    TempReturn = "Incorrect Area Code"
                    c.Sect = c.Exchange1
                End If
            Else
                TempReturn = "Missing Area Code"
            End If
        End If
        If c.Country.Continent = "EU" And IsNumeric(c.Exchange1) Then TempReturn = "Missing Area Code"
        ' Outside Europe a numeric serial is expected, except from a special-case station, which
        ' sends an area code like a European one.
        If c.Country.Continent <> "EU" And Not IsNumeric(c.Exchange1) Then
            If IsSpecialCase(c) = True Then
                'no serial number needed
            Else
                TempReturn = "Missing Serial Number"
            End If
        End If
        ' Each check overwrites the earlier message, so the mode error wins. Only the exact text
        ' "PSK63" passes.
        If c.Mode <> "PSK63" Then
            TempReturn = "Wrong Mode, PSK63 Only"
        End If
        Return TempReturn
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim Format As LogItems

        Format = CObj_Renamed
        With Format
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            ' The sent-serial column appears only when the own station is outside Europe, since
            ' only then does SentExch send numbers.
            If api.MyContinent <> "EU" Then .Add(LogItem.LogItemNameType.SentNR, 600)
            .Add(LogItem.LogItemNameType.NR, 600)
            .Add(LogItem.LogItemNameType.CountryPrefix, 600)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            .Add(LogItem.LogItemNameType.Section, 600)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            .Add(LogItem.LogItemNameType.Points, 500)
        End With
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Dim TempReturn As String
        ' These headers line up with the columns that EntryWindowInfo adds, including the SntNr
        ' column for non-European stations.
        If api.MyContinent = "EU" Then
            TempReturn = "Snt    Rcv     Exchange"

        Else
            TempReturn = "Snt    Rcv  SentNr Exchange"
        End If
        Return TempReturn

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim Format As LogItems

        Format = CObj_Renamed
        With Format
            .Add(LogItem.LogItemNameType.SNTText, 450)
            .Add(LogItem.LogItemNameType.RCVText, 450)
            If api.MyContinent <> "EU" Then .Add(LogItem.LogItemNameType.SntNrText, 600)
            .Add(LogItem.LogItemNameType.Exchange1Text, 700)
        End With
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        With c
            ' Exactly one of NR and Sect carries the exchange. "123" gives NR 123 and an empty
            ' Sect, while a six-letter code gives that Sect and NR 0. An empty Sect makes
            ' MultSqlString2 return "EXIT".
            If IsNumeric(.Exchange1) Then
                .NR = .Exchange1
                .Sect = ""
            Else
                .Sect = .Exchange1
                .NR = 0
            End If
        End With
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' The box is filled only when it is empty. For a dupe the stored Exchange1 is always
        ' copied. Otherwise it is copied only when it is not numeric, so an old serial number is
        ' not reused but an area code is.
        If Len(ExchTextBox.Text) = 0 Then
            Dim TestForNumber = DBSupport.GetColumn(c.Callsign, "Exchange1")
            Select Case True
                Case IsDupe
                    ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")
                Case Not IsNumeric(TestForNumber)
                    ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")
                Case Else
                    ExchTextBox.Text = ""
            End Select
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' The version is built from Major, Minor and Revision; the Build part is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim TempReturn As String
        ' European and special-case stations are prompted for their area code. Everyone else gets
        ' "#", which SentExch turns into a three-digit serial.
        If api.MyContinent = "EU" Or IsMeSpecialCase() = True Then
            TempReturn = "your EU area code"
        Else
            TempReturn = "#"
        End If
        Return TempReturn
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
        Dim TempReturn As Date
        Dim t As Date
        ' Going through the date string drops the time of day, so t is midnight of dte.
        t = Format(dte, "yyyy-MM-dd")
        ' With Saturday as the first day, Weekday gives Saturday 1 up to Friday 7. For a Monday it
        ' gives 3, so t - 3 + 1 is the Saturday before, and + 0.5 puts the start at 12:00 that
        ' Saturday.
        TempReturn = System.DateTime.FromOADate(t.ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
        Return TempReturn
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is exactly 24 hours after the start, which is noon on Sunday.
        Return DateAdd("d", 1, StartOfContest(dte))
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' A contact with a serial number has an empty Sect, so it gets the "EXIT" value (the value
        ' MultSqlString3 always returns) instead of an area-code filter.
        Return If(c.Sect = "", "EXIT", "Sect = '" & Replace(c.Sect, "'", "''") & "'")
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Mult3Count is ignored. For example, 100 points, 20 countries and 15 areas give 100 * 35
        ' = 3500, the same formula that ScoreSqlString computes in SQL.
        Return PointTotal * (Mult1Count + mult2Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,EUA"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim TempReturn As String
        ' Cabrillo fields are padded to fixed widths: 13 for calls, 3 for reports, and then 7 for
        ' an area code or 5 for a serial.
        TempReturn = api.StrPad(api.MyCall, 13)
        TempReturn += api.StrPad(c.SNT, 3)

        If api.MyContinent = "EU" Or IsMeSpecialCase() = True Then
            ' The area code sent is the last space-separated word of the contest's sent exchange,
            ' in upper case.
            TempReturn += api.StrPad(Trim(SharedCode.UCase(AlleRelCommon.LastToken(api.ContestSentExch(), " "))), 7)
        Else
            TempReturn += api.StrPad(Format(Val(c.SentNR), "000"), 5)
        End If
        TempReturn += " "
        TempReturn += api.StrPad(c.Callsign, 13)
        TempReturn += api.StrPad(c.RCV, 3)
        ' The received field depends on the contact's continent, not on the own one; a special
        ' case sends its area code like EU.
        If c.Country.Continent = "EU" Or IsSpecialCase(c) = True Then
            TempReturn += api.StrPad(c.Sect, 7)
        Else
            ' Val turns a non-numeric NR into 0, which prints as "000".
            TempReturn += api.StrPad(Format(Val(c.NR), "000"), 5)
        End If
        ' Multi-multi logs add the networked computer number and multi-two logs add the run value.
        ' Other categories add nothing.
        Select Case True
            Case api.IsMultiMulti()
                TempReturn &= c.ContactNetworkedCompNr
            Case api.IsMultiTwo()
                TempReturn &= c.Run1Run2
        End Select
        Return TempReturn
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' QSO numbers run per band only in a multi-multi instance.
        Return Station.CurrentContestInstance.IsMultiMulti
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

    ''' <summary>
    ''' A contact is special only for the UA9 or UN country prefix. The letter right after the first
    ''' digit of the call must be in that prefix's list, and the exchange must start with "ER" for
    ''' UA9 or "EK" for UN.
    ''' </summary>
    Friend Function IsSpecialCase(ByRef c As Object) As Boolean
        Dim TempReturn As Boolean = False
        Dim Prefix As String
        Dim CallLength As Int16
        Dim CallPoint As Int16
        ' Not (x <> "UA9" And x <> "UN") is the same as x being "UA9" or "UN".
        If Not (c.CountryPrefix <> "UA9" And c.CountryPrefix <> "UN") Then
            CallLength = Len(c.Callsign)
            For CallPoint = 1 To CallLength
                If IsNumeric(Mid(c.Callsign, CallPoint, 1)) = True Then
                    Exit For
                End If
            Next
            ' If the call has no digit, the loop ends with CallPoint one past the end and Mid
            ' returns "". The same happens for a digit in the last position or an empty call, and
            ' all of these give False.
            Prefix = Mid(c.Callsign, CallPoint + 1, 1)
            If Prefix = "" Then
                Return False
            End If
            Select Case c.CountryPrefix
                Case "UA9"
                    Select Case Prefix
                        Case "A", "F", "G", "S", "W", "X"
                            If Left(c.Exchange1, 2) = "ER" Then
                                TempReturn = True
                            End If
                    End Select
                Case "UN"
                    Select Case Prefix
                        Case "I", "M", "O"
                            If Left(c.Exchange1, 2) = "EK" Then
                                TempReturn = True
                            End If
                    End Select
            End Select
        End If

        Return TempReturn

    End Function

    ''' <summary>
    ''' Same test as IsSpecialCase, applied to the own call, own country prefix and the contest's
    ''' sent exchange. CallPointss are found and checked the same way, and a missing letter after
    ''' the first digit gives False.
    ''' </summary>
    Friend Function IsMeSpecialCase() As Boolean
        Dim TempReturn As Boolean = False
        Dim Prefix As String
        Dim CallLength As Int16
        Dim CallPoint As Int16
        If Not (api.MyCountryPrefix() <> "UA9" And api.MyCountryPrefix() <> "UN") Then
            CallLength = Len(api.MyCall)
            For CallPoint = 1 To CallLength
                If IsNumeric(Mid(api.MyCall(), CallPoint, 1)) = True Then
                    Exit For
                End If
            Next
            Prefix = Mid(api.MyCall(), CallPoint + 1, 1)
            If Prefix = "" Then
                Return False
            End If
            Select Case api.MyCountryPrefix
                Case "UA9"
                    Select Case Prefix
                        Case "A", "F", "G", "S", "W", "X"
                            If Left(api.ContestSentExch, 2) = "ER" Then
                                Return True
                            End If
                    End Select
                Case "UN"
                    Select Case Prefix
                        Case "I", "M", "O"
                            If Left(api.ContestSentExch, 2) = "EK" Then
                                Return True
                            End If
                    End Select
            End Select
        End If
        Return TempReturn

    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
End Class
End Namespace
