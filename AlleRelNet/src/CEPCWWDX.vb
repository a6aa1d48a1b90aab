' Defines the scoring and logging rules for a PSK63 worldwide DX contest as an IContest plug-in.
' Initialize registers the contest with the host and stores the API reference that ComputePoints
' and CabrilloString later read for the operator's call, country prefix and continent, so it must
' run first. Contacts arrive as late-bound objects: exchanges are cut from fixed columns, checked
' for serial number and mode, and scored by country, continent and frequency. The score is total
' points times a single multiplier count, built from country prefixes through an SQL fragment,
' over a one-day window starting Friday noon.
Namespace AlleRel.Net
Class CEPCWWDX
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Keeps the host API for later calls; ComputePoints and CabrilloString use this field and
        ' would fail if Initialize had not run.
        Me.api = interface_Renamed

        api.AddChgContest("EPCWWDX", "EPC PSK WorldWide DX - PSK63", "EPC-WW-DX", "PSK", 2, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")

        ' Sets a shared flag on AlleRelCommon rather than on this instance, so the value stays
        ' visible to all code reading that flag.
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

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        ' Mid is 1-based, so this takes characters 49 to 54; a shorter string gives a shorter or
        ' empty result.
        Return Mid(CStr(aStr), 49, 6)

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Callsign comes from characters 56 to 68 and NR from 74 to 79, both trimmed; columns past
        ' the end of the string yield empty text.
        c.Callsign = Trim(Mid(aStr, 56, 13))
        c.NR = Trim(Mid(aStr, 74, 6))
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function


    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' The "000" format pads to at least three digits: 7 becomes "007", while 1234 stays
        ' "1234".
        Return Format(c.SentNR, "000")
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return Format(c.NR, "000")
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ' Same country gives 1 point. The same continent gives 2, or 3 above 14500. Other
        ' continents are scored by band range. For example, a DX contact at 3550 earns 6, and one
        ' at 10100 matches no case and earns 0.
        If api.MyCountryPrefix = c.Country.CountryPrefix Then
            ComputePoints = 1
        Else
            If api.MyContinent = c.Country.Continent Then
                ' The boundary is exclusive: a same-continent contact at exactly 14500 earns 2.
                If c.Freq > 14500 Then
                    ComputePoints = 3
                Else
                    ComputePoints = 2
                End If
            Else
                ' Each Case range is inclusive at both ends, so 4000 still earns 6 and 7500 still
                ' earns 4.
                Select Case c.Freq
                    Case 3500 To 4000
                        ComputePoints = 6
                    Case 7000 To 7500
                        ComputePoints = 4
                    Case 14000 To 14500
                        ComputePoints = 4
                    Case 21000 To 21500
                        ComputePoints = 4
                    Case 28000 To 29999
                        ComputePoints = 5
                    Case Else
                        ComputePoints = 0
                End Select
            End If
        End If

        ' Runs after every branch, so any callsign ending in /MM scores 3, even one from the
        ' operator's own country.
        If Right(c.Callsign, 3) = "/MM" Then ComputePoints = 3
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return ""
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Doubling single quotes keeps a prefix containing an apostrophe inside the SQL literal:
        ' O'X becomes 'O''X'.
        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function


    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' VB Or evaluates all three tests without short-circuiting. Because the mode check
        ' follows, a contact with a bad serial and a wrong mode reports only the mode message.
        If c.NR = 0 Or Len(CStr(c.NR)) > 4 Or Not IsNumeric(c.NR) Then QsoErrorString = "Missing/Invalid Serial Number"
        If c.Mode <> "PSK63" Then
            QsoErrorString = "Wrong Mode PSK63 Only"
        End If
    End Function


    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt     Rcv     SentNr    RcvNr"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        ' Each Add pairs an entry-window field with a width; the host defines what the widths
        ' measure.
        Dim C As LogItems = CObj_Renamed
        C.Add(LogItem.LogItemNameType.SNTText, 450)
        C.Add(LogItem.LogItemNameType.RCVText, 450)
        C.Add(LogItem.LogItemNameType.SntNrText, 700)
        C.Add(LogItem.LogItemNameType.RcvNrText, 700)
    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim C As LogItems = CObj_Renamed
        C.Add(LogItem.LogItemNameType.Timestamp, 1500)
        C.Add(LogItem.LogItemNameType.CallSign, 1200)
        C.Add(LogItem.LogItemNameType.Frequency, 900)
        C.Add(LogItem.LogItemNameType.Mode, 500)
        C.Add(LogItem.LogItemNameType.SentReport, 500)
        C.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        C.Add(LogItem.LogItemNameType.SentNR, 600)
        C.Add(LogItem.LogItemNameType.NR, 600)
        C.Add(LogItem.LogItemNameType.CountryPrefix, 600)
        C.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        C.Add(LogItem.LogItemNameType.Points, 600)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function


    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Time of day is stripped, then Weekday (Saturday = 1 ... Friday = 7) Mod 7 is subtracted
        ' and half a day is added. The result is 12:00 on the Friday on or before dte's date. A
        ' Saturday or Sunday gives the day before or two days before, and a Friday gives the
        ' same Friday.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7) + 0.5)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Ends exactly one day after StartOfContest, which is Saturday 12:00 for the same weekend.
        Return Date.FromOADate(StartOfContest(dte).ToOADate() + 1)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function


    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    ''' <summary>
    ''' The multiplier number m is ignored; every multiplier counts once per band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points times country multipliers: for example, 120 points and 30 multipliers give 3600.
        Return PointTotal * Mult1Count
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Concatenates the operator call, sent report, three-digit sent number, the other
        ' station's call and received report, using StrPad widths of 13, 3, 4, 13 and 3. The
        ' received number is appended without padding.
        CabrilloString = api.StrPad(api.MyCall, 13) & api.StrPad(c.SNT, 3) & api.StrPad(Format(c.SentNR, "000"), 4) & api.StrPad(c.Callsign, 13) & api.StrPad(c.RCV, 3) & c.NR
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

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
