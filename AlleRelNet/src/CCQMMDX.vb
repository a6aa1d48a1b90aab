' Contest plug-in for a CW contest registered as CQMMDX: the host calls Initialize first, which
' stores api, and every later call that reads the callback object depends on that. Each contact is
' checked by QsoErrorString and scored by ComputePoints. It then becomes a WPX-prefix multiplier
' (South American stations, once per band) or a country-prefix multiplier (once per contest)
' through the two SQL-string methods. ComputeScore turns the totals into the score, and the
' Cabrillo and generic print methods format the stored contact for export.
Namespace AlleRel.Net
Class CCQMMDX
    Inherits IContest

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The two field names passed here, WPXPrefix and CountryPrefix, are the same columns that
        ' MultSqlString and MultSqlString2 build their conditions on.
        api.AddChgContest("CQMMDX", "CQ MM DX", "CQMMDX", "CW", 2, "WPXPrefix", "CountryPrefix", "N/A", 2, 2, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub


    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Section"
        End Get
    End Property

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
    ''' The typed exchange is stored unchanged, with no upper-casing or validation here.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        Return CType(aStr, String)

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        Return False

    End Function

    ''' <summary>
    ''' Two multipliers match the two SQL builders that return a condition; MultSqlString3 only ever
    ''' returns "EXIT".
    ''' </summary>
    Friend Overrides Function Nummults() As Short

        Return 2

    End Function

    ''' <summary>
    ''' Tests run in order and the first match wins: below 3500 gives 0, a /MM call gives 3, a
    ''' three-letter exchange ending M, Q or Y gives 10, and otherwise points depend on distance and
    ''' band. For example, a DX contact at 7010 gets 6, and a same-continent contact at 14025 gets
    ''' 2.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0
        If c.Freq < 3500 Then Exit Function
        ' Checked before the exchange, so a /MM caller gets 3 even if its exchange ends in M.
        If Right$(c.CallSign, 3) = "/MM" Then
            'mobile multipler
            ComputePoints = 3
            Exit Function
        End If
        ' Only the third letter counts, so a suffix of C, or a two-letter exchange, falls through
        ' to distance scoring.
        If Len(c.Sect) = 3 Then
            If Right$(c.Sect, 1) = "M" Then
                'it's a mobile
                ComputePoints = 10
                Exit Function
            End If
            If Right$(c.Sect, 1) = "Q" Then
                ComputePoints = 10
                Exit Function
            End If
            If Right$(c.Sect, 1) = "Y" Then
                ComputePoints = 10
                Exit Function
            End If
        End If
        ' Same country scores 1 on every band and is tested before the continent comparison.
        If api.IsSameCountry(c) Then
            ComputePoints = 1
        ElseIf api.MyContinent = c.Country.Continent Then
            ' Exactly 14000 counts as the upper range, so it gets 2 rather than 4.
            If c.Freq >= 14000 Then
                ComputePoints = 2
            End If
            If c.Freq < 14000 Then
                ComputePoints = 4
            End If
        Else
            If c.Freq >= 14000 Then
                ComputePoints = 3
            End If
            If c.Freq < 14000 Then
                ComputePoints = 6
            End If
        End If
    End Function

    ''' <summary>
    ''' Left empty because RcvdExch reads the exchange straight from Sect.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        Return c.Sect

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        Return Trim(api.ContestSentExch)

    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function

    ''' <summary>
    ''' "EXIT" stands in place of a condition for portable/mobile calls and non-SA stations.
    ''' Apostrophes are doubled so a prefix stays a valid SQL literal; prefix PY2 gives WPXPrefix =
    ''' 'PY2'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        If IsPrtbl(c) Then Exit Function
        If c.Country.Continent = "SA" Then
            MultSqlString = "WPXPrefix = '" & Replace(CStr(c.WPXPrefix), "'", "''") & "'"
        Else
            MultSqlString = "EXIT"
        End If
    End Function

    ''' <summary>
    ''' Every non-portable call gets a country condition, whatever its continent.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
        If IsPrtbl(c) Then Exit Function
        MultSqlString2 = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "' "
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    ''' <summary>
    ''' An empty result means the exchange is accepted. Checks run in this order: length 2 to 3,
    ''' continent code, then the third letter.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If Len(c.Sect) > 3 Then
            QsoErrorString = ("Exchange is too long")
            Exit Function
        End If
        If Len(c.Sect) < 2 Then
            QsoErrorString = ("Exchange is too short")
            Exit Function
        End If

        Select Case True

            Case Left(c.Sect, 2) = "SA"
            Case Left(c.Sect, 2) = "NA"
            Case Left(c.Sect, 2) = "EU"
            Case Left(c.Sect, 2) = "AF"
            Case Left(c.Sect, 2) = "AS"
            Case Left(c.Sect, 2) = "OC"
            Case Else
                QsoErrorString = ("Exchange (Continent) is wrong")
                Exit Function
        End Select

        ' The selector is a Boolean. With two letters it is False, and the first case whose test
        ' is False matches, so no error is raised. With three letters only a suffix of M, Q, Y or
        ' C matches; "EUQ" passes and "EUX" fails.
        Select Case Len(c.Sect) = 3

            Case Right$(c.Sect, 1) = "M"
            Case Right$(c.Sect, 1) = "Q"
            Case Right$(c.Sect, 1) = "Y"
            Case Right$(c.Sect, 1) = "C"
            Case Else
                QsoErrorString = ("3rd letter: M, Y, Q, C or Empty")
                Exit Function
        End Select

    End Function


    ''' <summary>
    ''' Columns are added in display order with their widths; each multiplier flag sits right after
    ''' the prefix field it belongs to.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogItems = CType(CObj_Renamed, LogItems)
        LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
        LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
        LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        LogItems.Add(LogItem.LogItemNameType.Section, 700)
        LogItems.Add(LogItem.LogItemNameType.WPXPrefix, 600)
        LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        LogItems.Add(LogItem.LogItemNameType.CountryPrefix, 600)
        LogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        LogItems.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt         Rcv      Exchange"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim LogItems = CType(CObj_Renamed, LogItems)
        LogItems.Add(LogItem.LogItemNameType.SNTText, 600)
        LogItems.Add(LogItem.LogItemNameType.RCVText, 600)
        LogItems.Add(LogItem.LogItemNameType.SectionText, 1000)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' Built from the assembly version, using major, minor and revision, with the build number
        ' left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        '*** API call needed by plugin
        Return 99

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        IsWorkable = True

    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

#Region "Unused Functions"

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub

    ''' <summary>
    ''' Own continent, plus C for multi-op; an EU multi-op station gets "EUC", which passes
    ''' QsoErrorString.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = api.MyContinent
        If api.IsMultiOp Then DefaultContestExchange &= "C"

    End Function

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' Only an empty exchange is prefilled with the worked station's continent, selected so
        ' that typing replaces it.
        If Len(c.Sect) = 0 Then
            SectionTextBox.Text = c.Country.Continent
            Station.FocusWindow.SetForOverwrite(SectionTextBox, "")
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

#End Region

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        'if no specials, then all additional logic goes here:

        DupeSqlString = ""

    End Function

    ''' <summary>
    ''' The date part of dte, minus its weekday counted from Saturday (Saturday = 1), plus 1, gives
    ''' the Saturday on or before dte; adding 0.5 sets 12:00. A Monday has weekday 3, so the result
    ''' is 2 days back: Saturday noon.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)

    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' 1.5 days after Saturday 12:00 is Monday 00:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1.5)

    End Function

    ''' <summary>
    ''' Multiplier 1, the WPX prefix, counts per band; every other number counts once per contest.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        Select Case m
            Case 1
                Return MultPer.Onceperband
            Case 2
                Return MultPer.OncePerContest
            Case Else
                Return MultPer.OncePerContest

        End Select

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

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' The multiplier counts are summed, not multiplied: 200 points with 30 prefixes and 20
        ' countries gives 200 × 50 = 10000.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "Pfx,Cty"

    End Function

    ''' <summary>
    ''' Fields are fixed-width via StrPad, so field order and widths decide the column positions in
    ''' the exported line.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim aStr As String

        'Start with the fixed fields

        aStr = api.StrPad(api.MyCall, 13)
        aStr = aStr & api.StrPad(c.SNT, 3)
        aStr = aStr & api.StrPad(Trim(UCase(api.ContestSentExch)), 6)

        aStr = aStr & api.StrPad(c.CallSign, 13)
        aStr = aStr & api.StrPad(c.RCV, 3)
        aStr = aStr & api.StrPad(c.Sect, 6)

        Select Case True

            ' Single-op logs get transmitter 0; multi-one/two logs get Run1Run2 - 1, where
            ' subtraction binds tighter than &. Any other multi-op class appends nothing.
            Case api.IsMultiOp = False
                aStr = aStr & "0"

            Case api.IsMultiOneOrTwo
                aStr = aStr & c.Run1Run2 - 1

        End Select

        CabrilloString = aStr

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim retval As String = ""

        retval = retval & Format(c.Timestamp, "yyyyMMdd")
        retval = retval & " " & Format(c.Timestamp, "HHmm")
        ' The frequency is formatted with one decimal and right-aligned in nine characters.
        retval = retval & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        retval = retval & " " & Left$(c.Mode & Space(4), 4)
        retval = retval & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        retval = retval & Space(4 - Len(Left$(c.SNT, 3))) & Left$(c.SNT, 3)
        retval = retval & "  " & Trim(api.ContestSentExch) & Space(7 - Len(Trim(api.ContestSentExch)))

        retval = retval & "  " & c.CallSign & Space(15 - Len(c.CallSign))

        retval = retval & Space(4 - Len(Left$(c.RCV, 3))) & Left$(c.RCV, 3)
        retval = retval & "   " & c.Sect & Space(7 - Len(c.Sect))

        ' Non-multiplier contacts get six blanks so the following columns stay aligned.
        If c.IsMultiplier1 Then
            retval = retval & "   " & c.WPXPrefix & Space(6 - Len(Left$(c.WPXPrefix, 6)))
        Else
            retval = retval & "   " & Space(6)
        End If

        If c.IsMultiplier2 Then
            retval = retval & "   " & c.CountryPrefix & Space(6 - Len(Left$(c.CountryPrefix, 6)))
        Else
            retval = retval & "   " & Space(6)
        End If

        retval = retval & " " & c.Points

        Return retval

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        Return "Date     Time   Freq   Mode MyCall       Exchange      Call            Exchange        Mult1    Mult2 Pts"

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function


    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

    ''' <summary>
    ''' Returns True when the callsign ends in any listed suffix; empty cases leave the initial True
    ''' in place. Both multiplier builders use it to exclude such stations.
    ''' </summary>
    Private Function IsPrtbl(ByRef c As Object) As Boolean

        IsPrtbl = True
        Select Case True

            Case Right$(c.CallSign, 3) = "/MM"
            Case Right$(c.CallSign, 4) = "/QRP"
            Case Right$(c.CallSign, 2) = "/M"
            Case Right$(c.CallSign, 2) = "/P"
            Case Right$(c.CallSign, 2) = "/A"
            Case Right$(c.CallSign, 2) = "/D"
            Case Else
                IsPrtbl = False

        End Select

    End Function


    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function
End Class
End Namespace
