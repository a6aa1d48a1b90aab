' Scores and drives data entry for both the CW and SSB modes of the CVA DX contest. The exchange
' is a continent code, the code "MIL", or a PY station's two-letter state code. QsoErrorString,
' Exchange1Changed and MultSqlString each derive or check the Sect field from the received
' exchange or the callsign. GetPYStateFromCall supplies a state from the prefix when none was
' typed or stored. Multiplier one is the PY Sect and multiplier two is the country prefix, both
' counted once per band. The score is QSO points times the sum of both multiplier counts.
Namespace AlleRel.Net
Friend Class CCVADX
    Inherits IContest

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Keeps the host API for every later call. Initialize has to run before any member that
        ' uses api.
        api = interface_Renamed

        'If there are multiple variations of the contest, add them here using one statement per variation.
        api.AddChgContest("CVADXCW", "CVA DX CW", "CVA-DX-CW", "CW", 2, "Sect", "CountryPrefix", "N/A", 2, 2, "3.0")
        api.AddChgContest("CVADXSSB", "CVA DX SSB", "CVA-DX-SSB", "SSB", 2, "Sect", "CountryPrefix", "N/A", 2, 2, "3.0")

        ' Tells the host that this contest does not use the digital-mode time routine.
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

    ''' <summary>
    ''' Returns the entered sent exchange unchanged, so no reformatting is applied.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function


    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Points are scored from the contacted station's position relative to the operator. For
    ''' example, a PY working another PY scores 2. A European station working another European
    ''' country scores 3. The same station working North America scores 4.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0

        ' Points are 2 for the own country, 3 for another country on the same continent and 4 for
        ' another continent.
        If api.IsSameCountry(c) Then
            ComputePoints = 2
            Exit Function
        End If

        If api.IsSameContinent(c) Then
            ComputePoints = 3
        Else
            ComputePoints = 4
        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The received exchange lives only in Exchange1. SetRcvdExch leaves it untouched, so this
        ' returns whatever the entry window stored.
        Return c.Exchange1
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECT"

    End Function

    ''' <summary>
    ''' Builds the SQL filter for multiplier one, the PY state. It stays "EXIT" for non-PY stations,
    ''' for PY stations sending MIL, and whenever no Sect can be found.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        MultSqlString = "EXIT"
        If c.CountryPrefix = "PY" AndAlso c.Exchange1 <> "MIL" Then
            ' Fills an empty Sect from the callsign prefix. This lets a PY contact logged without
            ' a state still count once its prefix maps to one.
            If Len(c.CallSign) >= 3 And c.CountryPrefix = "PY" And c.Sect = "" Then
                c.Sect = GetPYStateFromCall(c)
            End If

            If c.Sect <> "" Then
                ' Doubling single quotes keeps the Sect value a valid SQL string literal.
                MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If
    End Function


    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Multiplier two is the country prefix, with no exceptions for any country, escaped the
        ' same way as the Sect filter.
        MultSqlString2 = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function


    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' No third multiplier exists, matching Nummults returning 2.
        MultSqlString3 = "EXIT"
    End Function

    Friend Function IsMultsPerBand() As Boolean
        Return True

    End Function

    ''' <summary>
    ''' Returns an empty string when the exchange is accepted and an error message otherwise. MIL
    ''' and the seven continent codes are accepted from any station without a lookup. Any other
    ''' value is only valid from a PY station, and only if the BRASIL lookup recognises it.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim CountryPrefix As String

        Dim Section As String
        QsoErrorString = ""

        Section = c.Exchange1

        If Not (Section = "MIL" Or Section = "AF" Or Section = "AN" Or Section = "AS" Or Section = "EU" Or Section = "NA" Or Section = "OC" Or Section = "SA") Then        'continents
            If c.CountryPrefix = "PY" Then
                CountryPrefix = api.ValidateViaLookup("BRASIL", c.Exchange1)

                If Len(CountryPrefix) = 0 Then
                    QsoErrorString = "Missing/Invalid Exchange: PY state !"
                Else
                    ' On a successful lookup, both Sect and Exchange1 are overwritten with the
                    ' value the lookup returned. This keeps the multiplier filter and the logged
                    ' exchange in the same form.
                    c.Sect = CountryPrefix
                    c.Exchange1 = CountryPrefix
                End If
            Else
                QsoErrorString = "Missing/Invalid Exchange: MIL, AF, AN, AS, EU, NA, OC or SA !"
            End If
        End If
    End Function

    ''' <summary>
    ''' Registers the log columns in display order. Exchange1 is followed by its multiplier-one
    ''' flag, and CountryPrefix by its multiplier-two flag, pairing each multiplier with the field
    ''' it comes from.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)

        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.Exchange1, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)

        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt       Rcv    Exchange"
    End Function

    ''' <summary>
    ''' The entry window has three fields: sent report, received report and a single exchange field.
    ''' The exchange field holds both continent and state values.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.SNTText, 550)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 550)
        [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 700)

    End Sub

    ''' <summary>
    ''' Sets Sect as the exchange is typed. For a PY station Sect is the lookup result, which is
    ''' empty when the lookup rejects the text. Every other station gets "DX".
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        Dim state As String

        If c.CountryPrefix = "PY" Then
            state = api.ValidateViaLookup("BRASIL", c.Exchange1)
            c.Sect = state
            Exit Sub
        End If

        c.Sect = "DX"
    End Sub

    ''' <summary>
    ''' Pre-fills the exchange box on space, but only while it is empty, so a typed exchange is
    ''' never overwritten. A PY station first gets the Exchange1 previously stored for that
    ''' callsign, and falls back to the state derived from its prefix.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, _
                             ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim section As String

        If Len(ExchTextBox.Text) = 0 And c.CountryPrefix = "PY" Then
            section = DBSupport.GetColumn(c.CallSign, "Exchange1")
            If IsDupe Then
                ExchTextBox.Text = section
            Else
                ExchTextBox.Text = section
            End If

            If section = "" Then
                ExchTextBox.Text = GetPYStateFromCall(c)
            End If
        Else
            ' For non-PY stations the stored Exchange1 is preferred. When none is stored, the box
            ' falls back to the station's continent.
            If Len(ExchTextBox.Text) = 0 Then

                section = DBSupport.GetColumn(c.CallSign, "Exchange1")

                If section = "" Then
                    ExchTextBox.Text = c.Country.Continent
                Else
                    ExchTextBox.Text = section

                End If
            End If
        End If    'PY?

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        With c
            ' Shows Sect rather than Exchange1 in the exchange box. For a non-PY contact that has
            ' passed through Exchange1Changed, this is "DX".
            ExchTextBox.Text = .Sect
        End With
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' Builds the version from the running application's major, minor and revision numbers. The
        ' build number is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    ''' <summary>
    ''' The default exchange is the operator's state when the operator's own country prefix is PY,
    ''' and the operator's continent otherwise.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If AlleRelCommon.Station.MyCountry.CountryPrefix = "PY" Then
            DefaultContestExchange = api.MyState
        Else
            DefaultContestExchange = api.MyContinent
        End If

        ' A configured sent exchange whose trimmed length is at least 5 overrides the default, and
        ' its first four characters are used. For example, "ABCDE" becomes "ABCD". A shorter value
        ' such as "EU" leaves the state or continent default in place.
        If Len(Trim(api.ContestSentExch)) >= 5 Then
            DefaultContestExchange = Left(api.ContestSentExch, 4)
        End If

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Finds the contest weekend's Saturday. Formatting and re-parsing the date drops the time of
    ''' day. Weekday with Saturday as day one returns 1 for Saturday through 7 for Friday, so
    ''' subtracting it and adding one day lands on the same or previous Saturday. For example, a
    ''' Monday gives 3, and 3 − 1 = 2 days back is the Saturday. The extra 0.75 day makes the start
    ''' 18:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Const ADay As Double = 1

        StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + ADay + 0.75)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        Const ADay As Double = 1
        ' The end is 1.125 days after the start, which is Sunday at 21:00 for an 18:00 Saturday
        ' start.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + ADay + 0.125)
    End Function

    ''' <summary>
    ''' Both multipliers, the Sect and the country, count once on each band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        Select Case m
            Case 1
                Return IContest.MultPer.Onceperband

            Case Else
                Return IContest.MultPer.Onceperband
        End Select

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
        ' Multiplies the points by the sum of the two multiplier counts, and Mult3Count is
        ' ignored. For example, 100 points with 10 sections and 20 countries scores 100 × 30 =
        ' 3000.
        Return PointTotal * (Mult1Count + mult2Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Sec,DXC"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""

    End Function

    ''' <summary>
    ''' Builds one fixed-width log line whose columns follow GenericPrintStringHeader. For example,
    ''' a frequency of 14025.5 formats as "14025.5" and is right-aligned to nine characters with two
    ''' leading spaces. Mode is padded or cut to four characters. Each report is cut to three
    ''' characters and right-aligned in four.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim Ssave As String = ""

        Ssave = Ssave & Format(c.Timestamp, "yyyyMMdd")
        Ssave = Ssave & " " & Format(c.Timestamp, "HHmm")

        Ssave = Ssave & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        Ssave = Ssave & " " & Left(c.Mode & Space(4), 4)

        Ssave = Ssave & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        Ssave = Ssave & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        Ssave = Ssave & "  " & Trim(api.ContestSentExch) & Space(5 - Len(Trim(api.ContestSentExch)))
        Ssave = Ssave & "  " & c.CallSign & Space(15 - Len(c.CallSign))
        Ssave = Ssave & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        Ssave = Ssave & "  " & Trim(c.Exchange1) & Space(5 - Len(Trim(c.Exchange1)))

        ' Multiplier columns show the Sect source (Exchange1) or the country prefix only on
        ' contacts flagged as new multipliers. Other contacts get blanks so the points column
        ' stays aligned.
        If c.IsMultiplier1 Then
            Ssave = Ssave & "  " & c.Exchange1 & Space(5 - Len(Right(c.Exchange1, 5)))
        Else
            Ssave = Ssave & "  " & Space(5)
        End If
        If c.IsMultiplier2 Then
            Ssave = Ssave & "  " & c.CountryPrefix & Space(5 - Len(Right(c.CountryPrefix, 5)))
        Else
            Ssave = Ssave & "  " & Space(5)
        End If

        Ssave = Ssave & " " & c.Points

        Return Ssave

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' QSO numbering runs separately per band only when the current contest instance is
        ' multi-multi.
        If AlleRelCommon.Station.CurrentContestInstance.IsMultiMulti Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time  Freq    Mode MyCall       RST  Snt  Call            RST  Rcvd  Mult Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return "Make sure that CATEGORY-OVERLAY is in generated log file and set to a proper name."
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    ''' <summary>
    ''' Derives a two-letter state code for a PY callsign, returning an empty string when nothing
    ''' matches. Exact three-character WPX prefixes are tried first. PU prefixes are then split by
    ''' letter ranges of the callsign's fourth character, and PY0 prefixes are checked last.
    ''' </summary>
    Friend Function GetPYStateFromCall(ByRef c As Object) As String
        GetPYStateFromCall = ""

        Select Case c.WPXPrefix

            Case "PP1"
                GetPYStateFromCall = "ES"

            Case "PP2"
                GetPYStateFromCall = "GO"

            Case "PP5"
                GetPYStateFromCall = "SC"

            Case "PP6"
                GetPYStateFromCall = "SE"

            Case "PP7"
                GetPYStateFromCall = "AL"

            Case "PP8"
                GetPYStateFromCall = "AM"

            Case "PQ2"
                GetPYStateFromCall = "TO"

            Case "PQ8"
                GetPYStateFromCall = "AP"

            Case "PR7"
                GetPYStateFromCall = "PB"

            Case "PR8"
                GetPYStateFromCall = "MA"

            Case "PS7"
                GetPYStateFromCall = "RN"

            Case "PS8"
                GetPYStateFromCall = "PI"

            Case "PT2"
                GetPYStateFromCall = "DF"

            Case "PT7"
                GetPYStateFromCall = "CE"

            Case "PT8"
                GetPYStateFromCall = "AC"

            Case "PT9"
                GetPYStateFromCall = "MS"

            Case "PY1"
                GetPYStateFromCall = "RJ"

            Case "PY2"
                GetPYStateFromCall = "SP"

            Case "PU3", "PY3"
                GetPYStateFromCall = "RS"

            Case "PU4", "PY4"
                GetPYStateFromCall = "MG"

            Case "PY7"
                GetPYStateFromCall = "PE"

            Case "PY8"
                GetPYStateFromCall = "PA"

            Case "PY9"
                GetPYStateFromCall = "MT"

            Case "PV8"
                GetPYStateFromCall = "RR"

            Case "PW8"
                GetPYStateFromCall = "RO"

            Case "PY5"
                GetPYStateFromCall = "PR"

            Case "PY6"
                GetPYStateFromCall = "BA"

        End Select

        If GetPYStateFromCall = "" Then

            ' The length check guarantees a fourth character exists before Mid reads it. Asc
            ' compares letters by character code, so each range covers consecutive capital
            ' letters. For example, PU2KAB has prefix PU2 and fourth letter K, which falls in K..Y
            ' and gives SP. A fourth character outside every listed range leaves the result empty.
            If Len(c.CallSign) > 3 And Left(c.WPXPrefix, 2) = "PU" Then
                Select Case True

                    Case Left(c.WPXPrefix, 3) = "PU1" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("A") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("I")
                        GetPYStateFromCall = "ES"

                    Case Left(c.WPXPrefix, 3) = "PU1" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("J") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("Y")
                        GetPYStateFromCall = "RJ"

                    Case Left(c.WPXPrefix, 3) = "PU2" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("A") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("E")
                        GetPYStateFromCall = "DF"

                    Case Left(c.WPXPrefix, 3) = "PU2" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("F") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("H")
                        GetPYStateFromCall = "GO"

                    Case Left(c.WPXPrefix, 3) = "PU2" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("I") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("J")
                        GetPYStateFromCall = "TO"

                    Case Left(c.WPXPrefix, 3) = "PU2" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("K") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("Y")
                        GetPYStateFromCall = "SP"

                    Case Left(c.WPXPrefix, 3) = "PU5" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("A") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("L")
                        GetPYStateFromCall = "SC"

                    Case Left(c.WPXPrefix, 3) = "PU5" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("M") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("Y")
                        GetPYStateFromCall = "PR"

                    Case Left(c.WPXPrefix, 3) = "PU6" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("A") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("I")
                        GetPYStateFromCall = "SE"

                    Case Left(c.WPXPrefix, 3) = "PU6" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("J") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("Y")
                        GetPYStateFromCall = "BA"

                    Case Left(c.WPXPrefix, 3) = "PU7" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("A") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("D")
                        GetPYStateFromCall = "AL"

                    Case Left(c.WPXPrefix, 3) = "PU7" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("E") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("H")
                        GetPYStateFromCall = "PB"

                    Case Left(c.WPXPrefix, 3) = "PU7" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("I") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("L")
                        GetPYStateFromCall = "RN"

                    Case Left(c.WPXPrefix, 3) = "PU7" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("M") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("P")
                        GetPYStateFromCall = "CE"

                    Case Left(c.WPXPrefix, 3) = "PU7" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("R") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("Y")
                        GetPYStateFromCall = "PE"

                    Case Left(c.WPXPrefix, 3) = "PU8" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("A") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("C")
                        GetPYStateFromCall = "AM"

                    Case Left(c.WPXPrefix, 3) = "PU8" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("D") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("F")
                        GetPYStateFromCall = "RO"

                    Case Left(c.WPXPrefix, 3) = "PU8" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("G") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("I")
                        GetPYStateFromCall = "AP"

                    Case Left(c.WPXPrefix, 3) = "PU8" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("J") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("L")
                        GetPYStateFromCall = "AC"

                    Case Left(c.WPXPrefix, 3) = "PU8" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("M") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("O")
                        GetPYStateFromCall = "MA"

                    Case Left(c.WPXPrefix, 3) = "PU8" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("P") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("S")
                        GetPYStateFromCall = "PI"

                    Case Left(c.WPXPrefix, 3) = "PU8" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("T") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("V")
                        GetPYStateFromCall = "RR"

                    Case Left(c.WPXPrefix, 3) = "PU8" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("W") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("Y")
                        GetPYStateFromCall = "PA"

                    Case Left(c.WPXPrefix, 3) = "PU9" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("A") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("N")
                        GetPYStateFromCall = "MS"

                    Case Left(c.WPXPrefix, 3) = "PU9" And Asc(Mid(c.CallSign, 4, 1)) >= Asc("O") And Asc(Mid(c.CallSign, 4, 1)) <= Asc("Y")
                        GetPYStateFromCall = "MT"

                    Case Left(c.WPXPrefix, 3) = "PU0" And Asc(Mid(c.CallSign, 4, 1)) = Asc("F")
                        GetPYStateFromCall = "PE"

                End Select
            End If

            If GetPYStateFromCall = "" Then
                ' Any PY0 callsign resolves here: a fourth character F gives PE, and every other
                ' letter gives RN.
                If Len(c.CallSign) > 3 And Left(c.WPXPrefix, 3) = "PY0" Then
                    If Asc(Mid(c.CallSign, 4, 1)) = Asc("F") Then
                        GetPYStateFromCall = "PE"
                    Else
                        GetPYStateFromCall = "RN"

                    End If
                End If
            End If

        End If

    End Function

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            ' The multiplier window uses the same BRASIL name that the exchange lookups pass to
            ' ValidateViaLookup.
            Return "BRASIL"

        End Get
    End Property
End Class

End Namespace
