' Defines the North American Sprint rules for CW and RTTY for the logging host, through IContest
' overrides. Initialize registers both contest variants and stores the plug-in API. Later methods
' use that API for the sent exchange, section lookup, home state and continent, so Initialize must
' run before them. Each contact scores one point. QsoErrorString checks and normalizes a contact's
' section, and MultSqlString turns it into a SQL filter; sections count once per contest on every
' HF band. The contest window is four hours, starting at 00:00 on the Sunday on or before a given
' date.
Namespace AlleRel.Net
Friend Class CNASprintCWRTTY
    Inherits IContest


    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "50SDC13P"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' The API is stored before anything else because SentExch, QsoErrorString,
        ' DefaultContestExchange and IsWorkable all call through it.
        api = interface_Renamed

        ' The CW and RTTY registrations differ only in key, title, Cabrillo name and mode, so this
        ' one class serves both.
        api.AddChgContest("SPRINTCW", "North American Sprint - CW", "NA-SPRINT-CW", "CW", 2, "Sect", "N/A", "N/A", 2, 2, "3.0")
        api.AddChgContest("SPRINTRTTY", "North American Sprint - RTTY", "NA-SPRINT-RTTY", "RTTY", 2, "Sect", "N/A", "N/A", 2, 2, "3.0")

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

    ''' <summary>
    ''' The sent exchange is returned unchanged.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    ''' <summary>
    ''' Every contact is worth one point, whatever the band, mode or location.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Return 1
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The serial is zero-padded to four digits. For example, NR 7, name BOB and section CA
        ' give "0007 BOB CA".
        Return Format(c.NR, "0000") & " " & c.name & " " & c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' Mid from position 4 drops the three-character serial at the front of the configured
        ' exchange and swaps in the real padded serial. For example, "001 BOB CA" with SentNR 12
        ' gives "0012 BOB CA".
        Return Format(c.SentNR, "0000") + Mid(api.ContestSentExch, 4)
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' "EXIT" is the result for any contact that yields no section multiplier.
        Dim Result As String = "EXIT"
        If Len(c.Sect) >= 2 AndAlso c.Sect <> "DX" Then
            ' Passes only when the continent is NA or the prefix is KH6; anything else, like a
            ' section shorter than two characters or "DX", returns "EXIT".
            If Not (c.Country.Continent <> "NA" And c.CountryPrefix <> "KH6") Then
                ' The Hawaii section is split by the country's prefix, so KH6 and non-KH6 contacts
                ' with section HI get different filters.
                If c.Sect = "HI" Then
                    If c.Country.CountryPrefix = "KH6" Then
                        Result = "Sect = 'HI' AND CountryPrefix='KH6'"
                    Else
                        Result = "Sect = 'HI' AND CountryPrefix='HI'"
                    End If
                Else
                    ' Single quotes are doubled so a section value cannot end the SQL string
                    ' literal early.
                    Result = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                End If
            End If
        End If
        Return Result
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim tmp As String = ""

        Dim result As String
        result = ""

        ' Only objects whose type name is Contact are checked; for anything else the result stays
        ' empty.
        Select Case TypeName(c)
            Case "Contact"

                ' Checks run in this order: serial, then name, then section. Only the first
                ' failure is reported.
                If c.NR = 0 Then
                    result = "Missing/Invalid Serial Number"
                ElseIf Len(c.Name) = 0 Then
                    result = "Missing Name"
                Else
                    If c.IsUSVEKLKH6KP4KP2 Then


                        ' For stations in the US/VE group, the section must pass the lookup. The
                        ' lookup's result replaces the typed value at the end of this method.
                        tmp = api.ValidateViaLookup("50SDC13PK", c.Sect)

                        If Len(tmp) = 0 And c.Sect <> "DX" Then
                            result = "Missing/Invalid Section"
                            Exit Select
                        End If
                        ' "DX" fails the lookup but is allowed through, and it is kept as typed.
                        If Len(tmp) = 0 Then tmp = c.Sect
                    Else
                        ' For stations outside the group, the section must equal the station's
                        ' country prefix. SpacePressed fills it in that way.
                        If c.CountryPrefix <> c.Sect Then
                            result = "Invalid country prefix as section"
                            Exit Select
                        End If

                        tmp = c.sect
                    End If

                    ' This write changes the contact itself. The Exit Select branches skip it, so
                    ' a contact that fails keeps its original section.
                    c.Sect = tmp
                End If
        End Select

        Return result
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Dim tmp As String
        tmp = ""
        If IsRTTY() Then
            ' In RTTY mode this fragment excludes the 'HI' key. In CW mode the string is empty and
            ' adds no condition.
            tmp = " and key <> 'HI' "
        End If
        Return tmp
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.SentNR, 400)
            .Add(LogItem.LogItemNameType.NR, 400)
            .Add(LogItem.LogItemNameType.opname, 1400)
            .Add(LogItem.LogItemNameType.Section, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            .Add(LogItem.LogItemNameType.Points, 500)
        End With
    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' The headings line up with the fields that EntryWindowInfo adds: sent number, received
        ' number, name and section.
        Return "Snt Rcv    Name                               Sect"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.SntNrText, 900)
            .Add(LogItem.LogItemNameType.RcvNrText, 900)
            .Add(LogItem.LogItemNameType.NameText, 1650)
            .Add(LogItem.LogItemNameType.SectionText, 600)
        End With
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' The country prefix is filled in only when the section box is empty, so a typed value is
        ' never overwritten.
        If Len(SectionTextBox.Text) <= 0 AndAlso Not c.IsUSVEKLKH6KP4KP2 Then
            SectionTextBox.Text = c.CountryPrefix
        End If

    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' The version is formatted as Major.Minor.Revision; the Build number is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 3
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The exchange starts with the placeholder serial "001 ", which SentExch removes. After it
        ' come the upper-cased first token of the station name and the home state.
        Return "001 " & Trim(SharedCode.UCase(FirstToken(AlleRelCommon.Station.Name, " "))) & " " & api.MyState()
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' From a North American station every contact is workable. From elsewhere, only contacts
        ' in the IsUSVEKLKH group are.
        If api.MyContinent = "NA" Then
            Return True
        Else
            Return c.IsUSVEKLKH
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Formatting to a date drops the time of day. Subtracting Weekday-1 days then steps back
        ' to Sunday; for example, a Wednesday (weekday 4) goes back 3 days.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSunday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' 4/24 of a day adds four hours to the start.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + (4 / 24))
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' A section counts as a multiplier only once in the whole contest, not once per band.
        Return IContest.MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 15
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' No second multiplier exists, so this always returns the "EXIT" value.
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The score is points times the total multiplier count. For example, 120 points and 45
        ' sections give 5400.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Sec"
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
        ' Multipliers are tracked across all HF contest bands, and IsShowWARCBands hides the WARC
        ' bands.
        Return kAllHFContestBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
End Class
End Namespace
