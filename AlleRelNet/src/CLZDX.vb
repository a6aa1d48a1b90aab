' Contest plug-in for the LZ DX contest that the host drives through the IContest overrides.
' Initialize stores the host API and registers the contest; the other members answer scoring,
' exchange, multiplier and log-layout queries for each contact object. Whether the operator is in
' LZ, found by IsMeLZ through the stored api, changes the registered multiplier field, the points
' for LZ contacts and the first multiplier query. The received exchange lives in Sect as either a
' numeric zone or a district, and ConvertZone supplies a zone when none is typed. Initialize must
' run before the rest, since IsMeLZ and the scoring methods read api.
Namespace AlleRel.Net
Friend Class CLZDX
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get

            MultWindowType = "LZDX"

        End Get
    End Property


    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' The api must be stored before IsMeLZ is called below, because IsMeLZ asks api for the
        ' operator's country prefix.
        api = interface_Renamed

        ' An LZ operator registers CountryPrefix as the multiplier field; everyone else registers
        ' Sect, which holds the LZ district.
        If IsMeLZ() = True Then
            api.AddChgContest("LZDX", "Bulgarian Federation DX contest", "LZ-DX", "Both", 3, "CountryPrefix", "IARU", "N/A",
                         2, 1, "3.0")
        Else
            api.AddChgContest("LZDX", "Bulgarian Federation DX contest", "LZ-DX", "Both", 3, "Sect", "IARU", "N/A",
                         2, 1, "3.0")
        End If

        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function

    Friend Overrides Function ZoneType() As String
        ZoneType = "IARU"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = CType(aStr, String)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function
    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' LZ contacts score 1 point for an LZ operator and 10 for anyone else; other contacts score 3
    ''' off the operator's continent and 1 on it. For example, a non-LZ operator working LZ gets 10,
    ''' not 3, because the LZ case is tested first.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim pointvalue As Integer

        pointvalue = 0
        Select Case True
            Case IsLZ(c) = True
                If IsMeLZ() = True Then
                    pointvalue = 1
                Else
                    pointvalue = 10
                End If
            Case Not api.IsSameContinent(c)
                pointvalue = 3
            Case api.IsSameContinent(c)
                pointvalue = 1
            Case Else

        End Select
        Return pointvalue
    End Function

    ''' <summary>
    ''' The same text fills both fields: Val gives the numeric zone (0 when the text does not start
    ''' with a number), while Sect keeps the raw text so a district survives.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' A numeric exchange is padded to two digits, so "5" is sent as "05"; anything else is
        ' trimmed and cut to its first two characters.
        If IsNumeric(api.ContestSentExch()) Then
            SentExch = Format$(CInt(api.ContestSentExch()), "00")
        Else
            SentExch = Left(Trim(api.ContestSentExch()), 2)
        End If

    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "ITUZ"
    End Function

    ''' <summary>
    ''' The quotes are doubled so a value containing an apostrophe stays inside the SQL literal. A
    ''' non-LZ operator gets a clause only for LZ contacts whose Sect is a non-numeric district, and
    ''' an empty string otherwise.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim SQLString As String
        SQLString = ""
        MultSqlString = ""
        If IsMeLZ() = True Then
            SQLString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        Else
            With c
                Select Case True
                    Case IsLZ(c) = True
                        If Len(.Sect) > 0 Then
                            If Not IsNumeric(.Sect) Then
                                SQLString = "Sect = '" & Replace(CStr(.Sect), "'", "''") & "'"
                            End If
                        End If
                    Case Else

                End Select
            End With
        End If

        MultSqlString = SQLString

    End Function

    ''' <summary>
    ''' LZ contacts must carry a district that the host lookup for "LZDX" accepts; other contacts
    ''' only need a non-empty Sect.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If IsLZ(c) = True Then
            If api.ValidateViaLookup("LZDX", c.Sect).Length = 0 Then
                QsoErrorString = "Missing/Invalid District!"
            End If
            Exit Function
        End If

        If Len(c.Sect) = 0 Then
            QsoErrorString = "Section"
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Only objects whose type name is "Contact" get ZN rewritten: a numeric Sect is copied into
    ''' ZN, and anything else takes the zone from ConvertZone. A zone of 0 yields the literal "EXIT"
    ''' instead of a clause.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        With c
            If TypeName(c) = "Contact" Then
                If IsNumeric(.Sect) Then
                    If CStr(.ZN) <> .Sect Then .ZN = CInt(.Sect)
                Else
                    .ZN = ConvertZone(c)
                End If
            End If
        End With
        If c.ZN = 0 Then
            MultSqlString2 = "EXIT"
        Else
            MultSqlString2 = "ZN = '" & c.ZN & "'"
        End If

    End Function

    ''' <summary>
    ''' No third multiplier is queried; the result is always the "EXIT" marker.
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function


    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim items As LogItems

        items = CObj_Renamed

        ' Each entry pairs a log column with its display width.
        items.Add(LogItem.LogItemNameType.Timestamp, 1500)
        items.Add(LogItem.LogItemNameType.CallSign, 1200)
        items.Add(LogItem.LogItemNameType.Frequency, 900)
        items.Add(LogItem.LogItemNameType.Mode, 500)
        items.Add(LogItem.LogItemNameType.SentReport, 500)
        items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        items.Add(LogItem.LogItemNameType.Section, 1000)
        items.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        items.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        items.Add(LogItem.LogItemNameType.Zone, 400)
        items.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        FrameText = "Snt        Rcv      Zone/District"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim items As LogItems

        items = CObj_Renamed

        items.Add(LogItem.LogItemNameType.SNTText, 600)
        items.Add(LogItem.LogItemNameType.RCVText, 600)
        items.Add(LogItem.LogItemNameType.SectionText, 900)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    ''' <summary>
    ''' For a non-LZ contact with an empty section box, pressing space fills in the computed zone as
    ''' two digits, for example 8 becomes "08".
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object,
                                      ByRef GridSquareTextBox As Object)
        If Len(SectionTextBox.Text) = 0 And Not IsLZ(c) Then
            SectionTextBox.Text = Format$(ConvertZone(c), "00")
        End If
    End Sub

    ''' <summary>
    ''' Starts from the country's IARU zone. For prefix "K" without a specific zone, the last
    ''' character of the WPX prefix picks the zone: 1, 2, 3, 4, 8 or 9 give 8; 5 or 0 give 7; any
    ''' other character gives 6. If no WPX prefix comes back, the country zone is kept.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        Dim band As String
        With c
            ConvertZone = CShort(.Country.IARUZone)
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                band = AlleRelCommon.WpxPrefixFromCall(CStr(.Callsign))
                If Len(band) = 0 Then Exit Function
                Select Case Mid(band, Len(band))
                    Case "1"
                        ConvertZone = 8
                    Case "2"
                        ConvertZone = 8
                    Case "3"
                        ConvertZone = 8
                    Case "4"
                        ConvertZone = 8
                    Case "8"
                        ConvertZone = 8
                    Case "9"
                        ConvertZone = 8
                    Case "5"
                        ConvertZone = 7
                    Case "0"
                        ConvertZone = 7
                    Case Else
                        ConvertZone = 6
                End Select
            End If
        End With

    End Function

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' Builds Major.Minor.Revision from the application version; the Build part is left out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor _
            & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    ''' <summary>
    ''' The default exchange is the operator's own IARU zone as text.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = CType(api.IARUZone(), String)
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True

    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    ''' <summary>
    ''' Subtracting the Saturday-based weekday (Saturday = 1) and adding 1.5, the OA date value of
    ''' the literal, lands on the Saturday on or before dte, at noon. For a Sunday, weekday is 2, so
    ''' date − 2 + 1.5 gives the previous Saturday at 12:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        StartOfContest = Date.FromOADate(CType(Format(dte, "yyyy-MM-dd"), Date).ToOADate -
                               Weekday(dte, FirstDayOfWeek.Saturday) + #12/31/1899 12:00:00 PM#.ToOADate)
    End Function

    ''' <summary>
    ''' The contest lasts one day from the start, ending on Sunday at noon.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' Points are multiplied by the sum of all multiplier counts; 100 points with 20 and 10
    ''' multipliers give 100 × 30 = 3000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) _
        As Decimal
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "Mlt,Zn"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""

    End Function

    ''' <summary>
    ''' Builds one fixed-width log line. The frequency is right-aligned in 9 characters with one
    ''' decimal, the mode is padded to 4, the operator call to 12 and the worked call to 15, and
    ''' each report is cut to 3 characters and right-aligned in 4.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim logline As String
        logline = ""
        logline = logline & Format(c.Timestamp, "yyyyMMdd")
        logline = logline & " " & Format(c.Timestamp, "HHmm")
        logline = logline & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        logline = logline & " " & Left(c.Mode & Space(4), 4)
        logline = logline & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        logline = logline & Space(4 - Len(Left(CStr(c.SNT), 3))) & Left(CStr(c.SNT), 3)

        ' The sent exchange gets the same two-digit padding as SentExch, followed by spaces based
        ' on its trimmed length.
        If IsNumeric(api.ContestSentExch()) Then
            logline = logline & " " & Format$(CInt(api.ContestSentExch()), "00") & Space(4 -
                      Len(Trim(api.ContestSentExch())))
        Else
            logline = logline & " " & Format$(Trim(api.ContestSentExch()), "00") & Space(4 -
                      Len(Trim(api.ContestSentExch())))
        End If

        logline = logline & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        logline = logline & Space(4 - Len(Left(CStr(c.RCV), 3))) & Left(CStr(c.RCV), 3)


        If IsNumeric(c.Sect) Then
            logline = logline & Space(1) & Format$(CInt(c.Sect), "00")
        Else
            logline = logline & Space(1) & Format$(c.Sect, "00")
        End If

        ' The zone or district is repeated in the multiplier column only when the contact counted
        ' as the first multiplier; otherwise the column holds blanks.
        If c.IsMultiplier1 Then
            If IsNumeric(c.Sect) Then
                logline = logline & "   " & Format$(CInt(c.Sect), "00")
            Else
                logline = logline & "   " & Format$(c.Sect, "00")
            End If
        Else
            logline = logline & "   " & Space(2)
        End If

        ' Points are right-aligned in a two-character field.
        logline = logline & "   " & Space(2 - (Len(c.Points))) & Trim(c.Points)
        GenericPrintString = logline
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader =
            "Date     Time   Freq   Mode MyCall     Snt Exch    Call          Rec Exch  Mult Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    ''' <summary>
    ''' A contact counts as LZ only when its country prefix is exactly "LZ".
    ''' </summary>
    Friend Function IsLZ(ByRef c As Object) As Boolean
        IsLZ = False
        If c.CountryPrefix = "LZ" Then
            IsLZ = True
        End If
    End Function

    ''' <summary>
    ''' Reads the operator's country prefix from the host each time it is called, so Initialize must
    ''' already have set api.
    ''' </summary>
    Friend Function IsMeLZ() As Boolean
        IsMeLZ = False
        Dim MyCountryPrefix As String
        MyCountryPrefix = api.MyCountryPrefix()
        If MyCountryPrefix = "LZ" Then
            IsMeLZ = True
        End If
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
