' Contest plug-in that registers a contest with the host API and supplies its QSO points, exchange
' handling, multiplier SQL filters, log and entry layouts, and Cabrillo and printed log lines.
' Initialize must run first, because it stores the API reference that most other methods call.
' Received exchanges are kept as text in Sect, with the numeric zone copied to IARUZone and ZN.
' QsoErrorString pads and validates Sect, and the three MultSqlString functions turn it into
' per-multiplier filters, or "EXIT" when the contact does not count. ComputePoints gives
' per-contact points, which ComputeScore and ScoreSqlString multiply by the sum of the three
' multiplier counts.
Imports AlleRel.Net.ContestPlugInAPI
Imports AlleRel.Net.NorveNix
Imports My


Namespace AlleRel.Net
Friend Class CGCUP
    Inherits IContest

    ''' <summary>
    ''' Makes the country-file check in EntryWindowInfo run only once per instance of this class.
    ''' </summary>
    Private DoItOnce As Boolean = False

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Every later use of api depends on this assignment.
        api = interface_Renamed
        ' The three labels passed here match the ones in ScoreSummaryMultNames, and the 3 matches
        ' Nummults.
        api.AddChgContest("GCUP", "Yuri Gagarin International DX Contest", "GC", "BOTH", 3, "ZN", "SpS", "Sp2", 2, 1, "3.0")
        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "IARU"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function


    Friend Overrides Function Nummults() As Short
        Return 3
    End Function

    ''' <summary>
    ''' Base points are 2 for the same country, 3 for the same continent but another country, and 4
    ''' for another continent. Freq below 4000 triples them, and 4000 to 7999 doubles them. A mode
    ''' ending in "SB" doubles them again. Example: another continent, Freq 3550, USB gives 4*3*2 =
    ''' 24.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim points As Integer = 0
        Dim b As Boolean = True

        ' b is always True, so each test just checks whether its condition holds. The three
        ' conditions cover every case, so points is never left at 0.
        If b = api.IsSameCountry(c) Then
            points = 2
        ElseIf b = (api.IsSameContinent(c) And Not api.IsSameCountry(c)) Then
            points = 3
        ElseIf b = (Not api.IsSameContinent(c)) Then
            points = 4
        End If


        If c.Freq < 4000 Then
            points = points * 3
        ElseIf c.Freq < 8000 Then
            points = points * 2
        End If

        If Right(c.Mode, 2) = "SB" Then
            points = points * 2
        End If

        ' Applied last, so the flat 25 replaces any band and mode factors above 144000.
        If c.Freq > 144000 Then
            points = 25
        End If

        Return points
    End Function

    ''' <summary>
    ''' Val reads only the leading digits, so "15" gives zone 15 and a non-numeric exchange gives 0.
    ''' The raw text is still kept in Sect.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        With c
            .IARUZone = Val(aStr)
            .Sect = aStr
        End With
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    ''' <summary>
    ''' A numeric sent exchange is padded to two digits, e.g. "5" becomes "05".
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsNumeric(api.ContestSentExch) Then
            SentExch = Format$(CInt(api.ContestSentExch), "00")
        Else
            SentExch = Format$(api.ContestSentExch, "00")
        End If
    End Function


    Friend Overrides Function SectionADIFName() As String
        ' Return what this section is called in the ADIF spec
        Return "ITUZ"
    End Function


    ''' <summary>
    ''' Filter for the first multiplier. It stays "EXIT" whenever Sect holds non-numeric text, so
    ''' only zone exchanges count here.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim WhatTypeIsIt As String
        MultSqlString = "EXIT"
        If Not (Len(c.Sect) > 0 And Not IsNumeric(c.Sect)) Then
            WhatTypeIsIt = TypeName(c)
            If WhatTypeIsIt = "Contact" Then
                ' For a Contact, an all-letter call longer than two characters is used as the
                ' filter value in place of the zone. A Contact with an empty Sect and any other
                ' call stays "EXIT".
                If AllAlpha(c.CallSign) AndAlso Len(c.CallSign) > 2 Then
                    MultSqlString = "Sect = '" & c.CallSign & "'"

                ElseIf Len(c.Sect) > 0 Then
                    ' Example: Sect "5" becomes the filter "Sect = '05'". This two-digit form
                    ' matches the padding done in QsoErrorString.
                    MultSqlString = "Sect = '" & Format$(CInt(c.Sect), "00") & "'"

                End If
            Else
                ' Any object that is not a Contact gets an empty Sect filled in from ConvertZone
                ' before the filter is built. This changes c itself.
                If Len(c.Sect) = 0 Then
                    c.Sect = Format$(ConvertZone(c), "00")
                End If
                MultSqlString = "Sect = '" & Format$(CInt(c.Sect), "00") & "'"
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns "" when the exchange is acceptable, and may normalise Sect and ZN as a side effect.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        With c
            If Len(.Sect) = 0 Then
                QsoErrorString = "Invalid Exchange"
            Else
                ' Any single character with Val below 10 gets a leading zero, so "7" becomes "07",
                ' and a single letter such as "A" also becomes "0A".
                If Len(.Sect) = 1 And Val(.Sect) < 10 Then
                    .Sect = "0" & .Sect
                End If
                ' A numeric zero such as "00" is rejected. A non-numeric Sect passes with no
                ' error.
                If IsNumeric(.Sect) And Val(.Sect) = 0 Then
                    QsoErrorString = "Invalid Zone"
                End If
                If QsoErrorString = "" Then
                    If IsNumeric(.Sect) Then
                        ' Keeps ZN in step with a valid numeric Sect. VB is not case-sensitive, so
                        ' .zn and .sect refer to the same members as .ZN and .Sect.
                        If CStr(.ZN) <> .Sect Then
                            .zn = .sect
                        End If
                    End If
                End If
            End If
        End With
    End Function
    ''' <summary>
    ''' Filter for the second multiplier, which counts only non-numeric exchanges. A /MM call gives
    ''' "EXIT", and a Contact with an empty Sect gives "".
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim WhatTypeIsIt As String
        Dim Msqlstr As String
        MultSqlString2 = "EXIT"
        If Right$(c.CallSign, 3) <> "/MM" Then
            MultSqlString2 = ""
            Msqlstr = "EXIT"
            WhatTypeIsIt = TypeName(c)

            If WhatTypeIsIt = "Contact" Then
                If c.Sect = "" Then Exit Function

                ' Single quotes are doubled so the text can sit inside a SQL string literal. A
                ' numeric Sect leaves Msqlstr at "EXIT".
                If Not IsNumeric(c.Sect) Then Msqlstr = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"

            Else

                If c.Sect <> "" And Not IsNumeric(c.Sect) Then Msqlstr = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
            MultSqlString2 = Msqlstr
        End If
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Dim WhatTypeIsIt As String
        Dim Msqlstr As String
        MultSqlString3 = "EXIT"
        ' The negated And is true only when the call is exactly U4MIR or R3HP. Every other call,
        ' and any /MM call, returns "EXIT" for the third multiplier.
        If Right$(c.CallSign, 3) <> "/MM" AndAlso Not (c.CallSign <> "U4MIR" And c.CallSign <> "R3HP") Then
            MultSqlString3 = ""
            Msqlstr = "EXIT"
            WhatTypeIsIt = TypeName(c)

            If WhatTypeIsIt = "Contact" Then
                If c.Sect = "" Then Exit Function

                If Not IsNumeric(c.Sect) Then Msqlstr = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"

            Else

                If c.Sect <> "" And Not IsNumeric(c.Sect) Then Msqlstr = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
            MultSqlString3 = Msqlstr
        End If
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Registers eleven log columns with their widths. The three IsMultiplier columns line up with
    ''' the three multipliers counted in ScoreSqlString.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.Section, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier3, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' Column captions for the three entry fields added in EntryWindowInfo.
        Return "Snt        Rcv      ITU-Zn"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed
        Dim c As CountryClass
        Dim x As String
        [CObj].Add(LogItem.LogItemNameType.SNTText, 600)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 600)
        [CObj].Add(LogItem.LogItemNameType.SectionText, 800)
        c = New CountryClass
        ' On the first call only, looks up the call UA1DZ. If that does not resolve to prefix
        ' "RA", a message is shown about loading the cty-CQM.dat country file. Stations with the
        ' listed prefixes get the Russian version of the text.
        If DoItOnce = False Then
            DoItOnce = True
            c.FindCountry("UA1DZ")
            If c.CountryPrefix <> "RA" Then
                Select Case api.MyCountryPrefix
                    Case "UA", "UA2", "UA9", "EU", "UN", "ER"
                        x = "Для данного контеста необходимо загрузить файл cty-CQM.dat в меню Tools/Import List from downloaded file. После окончания контеста и отправки отчета не забудьте переключиться обратно на wl_cty.dat файл!"
                    Case Else
                        x = "For this contest you need country file cty-CQM.dat loaded. Go to Tools/Import List from downloaded file. Do not forget to switch back to wl_cty.dat after the contest!"
                End Select
                MsgBox(x)
            End If
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub


    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object,
            ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' An empty section box is filled with the station's zone, padded to two digits, and then
        ' passed to SetForOverwrite.
        If Len(SectionTextBox.Text) = 0 Then
            ' Automatically fill in the exchange with the zone of the station
            SectionTextBox.Text = Format$(ConvertZone(c), "00")
            Station.FocusWindow().SetForOverwrite(SectionTextBox, "")

        End If
    End Sub


    ''' <summary>
    ''' Starts from the country's IARU zone. For prefix "K" without a specific zone, it uses the
    ''' last character of the WPX prefix instead: 1, 2, 3, 4, 8 or 9 give 8; 5 or 0 give 7; anything
    ''' else gives 6. An empty WPX prefix keeps the country zone.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        With c
            ConvertZone = .Country.IARUZone
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                Dim wpx As String = WpxPrefixFromCall(.Callsign)
                If Len(wpx) > 0 Then
                    Select Case Mid$(wpx, Len(wpx))
                        Case "1", "2", "3", "4", "8", "9"
                            ConvertZone = 8
                        Case "5", "0"
                            ConvertZone = 7
                        Case Else
                            ConvertZone = 6
                    End Select
                End If
            End If
        End With
    End Function


    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ExchTextBox.Text = c.Sect
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        Return

    End Sub
    Friend Overrides Function Version() As String
        ' Builds Major.Minor.Revision, leaving out the Build number.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The operator's own IARU zone from the host is offered as the default sent exchange.
        Return CStr(api.IARUZone)
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Dim strA As String
        Select Case api.MyCountryPrefix
            ' The Russian text covers the same prefixes as in EntryWindowInfo plus the RA forms.
            ' Only the English text ends with a line break.
            Case "UA", "UA2", "UA9", "EU", "UN", "ER", "RA", "RA2", "RA9"
                strA = "В контесте используются категории, которые не указаны в спецификации Cabrillo. Пожалуйста, исправьте их вручную перед отправкой вашего отчета. Так-же, пожалуйста, укажите в поле «Тема» электронного письма позывной и категорию."
            Case Else
                strA = "This contest is using Categories that are not listed in the Cabrillo Specification. Please correct them manually before submitting your log. Also please include in the Subject field of the e-mail you callsign AND your category." & vbCrLf
        End Select
        Return strA
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Format and CDate drop the time of day. Weekday counted from Saturday is 1 on Saturday,
        ' so subtracting it and adding 1 gives the Saturday on or before dte. The added 0.5 sets
        ' the time to 12:00. Example: a Monday has Weekday 3, so the result is two days earlier at
        ' noon.
        Return Date.FromOADate(CDate(Format$(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Ends exactly one day after the start, at Sunday 12:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    ''' <summary>
    ''' Multiplier 1 counts once per band; multipliers 2 and 3 count once per band and mode. Any
    ''' other number gives NoMults.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Dim result As MultPer = MultPer.NoMults

        Select Case m
            Case 1
                result = MultPer.Onceperband
            Case 2
                result = MultPer.OncePerBandAndMode
            Case 3
                result = MultPer.OncePerBandAndMode
        End Select

        Return result
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef Mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Example: 100 points with 10, 2 and 1 multipliers gives 100*13 = 1300.
        Return (PointTotal * (Mult1Count + Mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The SQL form of ComputeScore: the multiplier flags and points are summed over the log.
        Return "(sum(isMultiplier1) + sum(IsMultiplier2)+ sum(IsMultiplier3)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Zn,SpS,Sp2"
    End Function

    ''' <summary>
    ''' Builds a fixed-width QSO tail by passing each field through StrPad with its width: own call
    ''' 13, SNT 3, sent exchange 5, a space, call 13, RCV 3, Sect 9. In multi-two logs, the value
    ''' Run1Run2 - 1 is appended with width 2.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim strA As String
        Dim strB As String
        strB = api.StrPad(api.MyCall, 13)
        With c
            strB = strB & api.StrPad(.SNT, 3)
        End With
        ' Only the last space-separated token of the sent exchange is used. Example: "599 5" gives
        ' "05", and non-numeric tokens are upper-cased.
        If IsNumeric(LastToken(api.ContestSentExch(), " ")) Then
            strB = strB & api.StrPad(Format$(CInt(LastToken(api.ContestSentExch, " ")), "00"), 5)
        Else
            strB = strB & api.StrPad(Trim(SharedCode.UCase(LastToken(api.ContestSentExch, " "))), 5)
        End If
        strB = strB + " "
        With c
            strB = strB & api.StrPad(.CallSign, 13)
        End With
        With c
            strB = strB & api.StrPad(.RCV, 3)
        End With
        With c
            ' Sect is padded and cut to exactly 8 characters before being padded to 9.
            strB = strB & api.StrPad(Left$(.Sect & Space(8), 8), 9)
        End With
        If api.IsMultiTwo Then
            With c
                strB = strB & api.StrPad(CStr(.Run1Run2 - 1), 2)
            End With
        End If
        CabrilloString = strB
    End Function


    ''' <summary>
    ''' The frequency is right-aligned in 9 characters with one decimal, and the mode is padded to
    ''' 4. The Mult column shows the zone only when IsMultiplier1 is set, otherwise blanks.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim strA As String = ""

        strA = strA & Format$(c.Timestamp, "yyyyMMdd")
        strA = strA & " " & Format$(c.Timestamp, "HHmm")
        strA = strA & Space(9 - Len(Format$(c.Freq, "0.0"))) & Format$(c.Freq, "0.0")
        strA = strA & " " & Left$(c.Mode & Space(4), 4)
        strA = strA & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
        strA = strA & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        ' Unlike CabrilloString, this line takes Val of the whole trimmed sent exchange, not its
        ' last token.
        strA = strA & " " & Format$(Val(Trim(api.ContestSentExch)), "00") & Space(4 - Len(Trim(api.ContestSentExch)))
        strA = strA & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        strA = strA & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        strA = strA & Space(1) & Format$(Val(c.ZN), "00")
        If c.IsMultiplier1 Then
            strA = strA & "   " & Format$(Val(c.ZN), "00")
        Else
            strA = strA & "   " & Space(2)
        End If
        ' Points are right-aligned in a two-character field.
        strA = strA & "   " & Space(2 - Len(c.Points)) & Trim(c.Points)
        GenericPrintString = strA
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time   Freq   Mode MyCall     Snt Exch    Call          Rec Exch  Mult Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
End Class
End Namespace
