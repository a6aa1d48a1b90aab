' Defines the rules of the contest registered as NAURYZDX: the received exchange is an IARU zone
' number or a non-numeric section, kept in the contact's Sect field. Initialize must run first,
' because it stores the api object that scoring, validation, exchange formatting and the Cabrillo
' line all call. Numeric Sect values become the first multiplier through MultSqlString, and
' non-numeric ones become the second through MultSqlString2. ConvertZone derives a default zone
' from the contact's country, and both SpacePressed and MultSqlString rely on it.
Namespace AlleRel.Net
Class CNaur
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "NAUR"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Every later call to api in this class reads this field, so no other member works before
        ' Initialize.
        api = interface_Renamed
        api.AddChgContest("NAURYZDX", "NAURYZDX", "NAURYZDX", "Both", 3, "Sect", "HQ", "N/A", 2, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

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
        Return aStr

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        Return False

    End Function

    Friend Overrides Function Nummults() As Short

        Return 2

    End Function

    ''' <summary>
    ''' Cases are tested in order, so the IsNumeric test guards the CInt calls below. A non-numeric
    ''' Sect scores 10. A different zone scores 5 on another continent and 3 on the same one. The
    ''' own zone scores 1 wherever it is. For example, own zone 28 and a received "29" on the same
    ''' continent give 3.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        With c
            Select Case True
                Case Not IsNumeric(.Sect)
                    Return 10
                Case Not api.IsSameContinent(c) And api.IARUZone <> CInt(.Sect)
                    Return 5
                Case api.IsSameContinent(c) And api.IARUZone <> CInt(.Sect)
                    Return 3
                Case Else
                    Return 1
            End Select
        End With
    End Function

    ''' <summary>
    ''' Both forms are stored: Val gives 28 for "28" and 0 for text, and Sect keeps the raw entry
    ''' for validation and multiplier lookup.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' A numeric sent exchange is normalised to two digits, so "5" is sent as "05".
        If IsNumeric(api.ContestSentExch) Then
            Return Format(CInt(api.ContestSentExch), "00")
        Else
            Return Format(api.ContestSentExch, "00")
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "ITUZ"
    End Function

    ''' <summary>
    ''' "EXIT" is the default result; it stays whenever no zone key can be built, including every
    ''' non-empty non-numeric Sect, which MultSqlString2 counts instead.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"

        If Not (Len(c.Sect) > 0 And Not IsNumeric(c.Sect)) Then
            If TypeName(c) = "Contact" Then
                ' For an all-letter callsign, the callsign itself becomes the multiplier key
                ' instead of the zone.
                If AllAlpha(c.CallSign) Then
                    MultSqlString = "Sect = '" & c.CallSign & "'"
                Else
                    If IsNumeric(c.Sect) Then
                        If Len(c.Sect) > 0 Then
                            MultSqlString = "Sect = '" & Format$(CInt(c.Sect), "00") & "'"
                        End If
                    Else
                        If Len(c.Sect) > 0 Then MultSqlString = "Sect = '" & Format(c.Sect, "00") & "'"
                    End If
                End If
            Else
                ' For objects other than Contact, an empty Sect is filled in from ConvertZone, so
                ' this call changes the object it is given.
                If Len(c.Sect) = 0 Then c.Sect = Format(ConvertZone(c), "00")
                MultSqlString = "Sect = '" & Format(CInt(c.Sect), "00") & "'"
            End If
        End If
    End Function

    ''' <summary>
    ''' An empty result means the contact is valid, and each early Return gives the message for the
    ''' first rule broken.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        With c
            If Len(.Sect) = 0 Then Return "Section"
            ' A one-character entry is padded and written back, so "5" is stored as "05" before
            ' the numeric test.
            If Len(.Sect) = 1 And Val(.Sect) < 10 Then .Sect = "0" & .Sect
            If IsNumeric(.Sect) Then
                If Val(.Sect) = 0 Then
                    Return "Invalid Zone"
                End If
            Else
                Dim errorstring As String
                ' A non-numeric entry is accepted only if the lookup list named "NAUR" returns
                ' something for it.
                errorstring = api.ValidateViaLookup("NAUR", c.Sect)
                If Len(errorstring) = 0 Then
                    Return "Missing/Invalid Section"
                End If
            End If
        End With
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' The column order here sets the log layout; the second multiplier column is added before
        ' the first.
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.Section, 1000)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)

            .Add(LogItem.LogItemNameType.Points, 500)
        End With

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt    Rcv    ITU-Zone/Obl"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_renamed As Object)
        With CType(CObj_renamed, LogItems)
            .Add(LogItem.LogItemNameType.SNTText, 450)
            .Add(LogItem.LogItemNameType.RCVText, 450)
            .Add(LogItem.LogItemNameType.SectionText, 1000)
        End With
    End Sub


    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim b As Short
        ' The box is filled only when the operator left it empty. For zones 20 to 22, 24 to 26 and
        ' 30 to 35 it stays empty, so the zone must be typed.
        If Len(SectionTextBox.Text) = 0 Then
            b = ConvertZone(c)
            Select Case b
                Case 20 To 22, 24 To 26, 30 To 35
                Case Else
                    SectionTextBox.Text = Format(ConvertZone(c), "00")
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Starts from the country's IARU zone. Only "K" stations whose country has no single zone are
    ''' refined, by the last character of the WPX prefix: 1, 2, 3, 4, 8 or 9 give 8, 5 or 0 give 7,
    ''' and anything else gives 6. For example, K5 gives 7 and W6 gives 6. An empty prefix keeps the
    ''' country zone.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        Dim TempString As String
        With c
            ConvertZone = .Country.IARUZone
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                TempString = WpxPrefixFromCall(.CallSign)
                If TempString = "" Then Exit Function
                Select Case Mid$(TempString, Len(TempString))
                    Case "1", "2", "3", "4", "8", "9"
                        ConvertZone = 8
                    Case "5", "0"
                        ConvertZone = 7
                    Case Else
                        ConvertZone = 6
                End Select
            End If
        End With
    End Function

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ExchTextBox.Text = c.Sect
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The default sent exchange is the station's own IARU zone.
        DefaultContestExchange = api.IARUZone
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

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday counts Saturday as 1, so the date minus Weekday plus 1.5 days lands at 12:00 on
        ' the latest Saturday on or before dte. A Sunday gives 2, and two days back plus 1.5 is
        ' Saturday noon.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + Date.FromOADate(1.5).ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest ends exactly one day later, at Sunday 12:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function


    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Each multiplier counts once per band, across the bands from MultiplierBands.
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Only a non-empty, non-numeric Sect becomes a second-multiplier key. Single quotes are
        ' doubled so the value stays inside the SQL literal.
        MultSqlString2 = "EXIT"
        If TypeName(c) = "Contact" Then
            If c.Sect <> "" Then
                If Not IsNumeric(c.Sect) Then
                    MultSqlString2 = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                End If
            End If
        Else
            If c.Sect <> "" And Not IsNumeric(c.Sect) Then
                MultSqlString2 = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
            End If
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by all multiplier counts together, so 200 points with 30 zones and
        ' 5 sections score 200 × 35 = 7000.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The SQL form of the score sums only the two multiplier flags, which matches ComputeScore
        ' while Mult3Count is zero.
        Return "(sum(IsMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "ITU,HQ"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' The sent zone is the last space-separated token of the sent exchange, passed through Val
        ' and given two digits, so "59 28" gives "28". The received section is padded or cut to
        ' exactly 8 characters before StrPad.
        CabrilloString = api.StrPad(api.MyCall, 13) _
            & api.StrPad(c.SNT, 3) _
            & api.StrPad(Format(Val(LastToken(api.ContestSentExch, " ")), "00"), 5) _
            & " " & api.StrPad(c.CallSign, 13) _
            & api.StrPad(c.RCV, 3) _
            & api.StrPad(Left$(c.Sect & Space(8), 8), 9)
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
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class

End Namespace
