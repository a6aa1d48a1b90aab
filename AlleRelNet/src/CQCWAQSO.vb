' Contest plug-in for a contest whose exchange is a year, a name and a value kept in Exchange1.
' Initialize stores the host API in api, which the sent-exchange, Cabrillo and print methods then
' read. Each contact goes through QsoErrorString, which sets it to zero points and keeps it out of
' the multiplier query. The single multiplier is each distinct Exchange1 value, counted once per
' contest. The score is points times multipliers, plus 100 for every contact with the bonus
' station, counted through DBSupport.
Namespace AlleRel.Net
Friend Class CQCWAQSO
    Inherits IContest
    Private Function StateProvinceListName() As String
        Return "50S13P"
    End Function

    ''' <summary>
    ''' Names the state/province list used by the multiplier window.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return StateProvinceListName()
        End Get
    End Property


    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed
        ' Registers the contest with the host. Every later call that reads api depends on this
        ' assignment having run first.
        api.AddChgContest("QCWAQSO", "QCWAQSO", "QCWAQSO", "BOTH", 3, "Sect", "N/A", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
        ' Zero makes the check in LogInfo true, so LogInfo refreshes the bonus count.
        QsoPartyDoneOnce = 0
        QSOPartyBonusString = ""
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

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False

    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Exchange1

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch

    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim pointvalue As Integer
        Dim q2 As Boolean
        ' Modes ending in "SB" (USB, LSB, SSB) and FM score 1 point. CW, RTTY and other modes fall
        ' to 2.
        q2 = Right(c.Mode, 2) = "SB" Or c.Mode = "FM"
        ' A contact with any exchange error scores 0 whatever its mode.
        If Len(QsoErrorString(c)) > 0 Then
            Return 0
        End If
        If q2 Then
            pointvalue = 1
        Else
            pointvalue = 2
        End If
        Return pointvalue

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        ' An empty result means the exchange is complete. When both name and year are missing, the
        ' year check runs last, so its message is the one returned.
        QsoErrorString = ""
        If Len(c.Exchange1) = 0 Then
            QsoErrorString = "Missing or Invalid Exchange"
        Else
            If Len(c.name) = 0 Then
                QsoErrorString = "Missing Name Exchange"
            End If
            If Len(c.MiscText) = 0 Then
                QsoErrorString = "Missing Year Exchange"
            End If
        End If

    End Function

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)


    End Sub

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        MultSqlString = "EXIT"

        ' All three error messages contain "Exchange", so any error, like a dupe, returns "EXIT"
        ' and the contact adds no multiplier. Apostrophes are doubled so the value stays a valid
        ' SQL string literal.
        If InStr(QsoErrorString(c), "Exchange") = 0 Then
            If c.IsDupe = False Then
                MultSqlString = "Exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "'"
            End If
        End If

    End Function

    ''' <summary>
    ''' Nummults is 1, so the second and third multiplier queries always return "EXIT".
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        Return "EXIT"

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Return "EXIT"

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = ""

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        ' Column widths are given in the host's layout units.
        Dim [CObj] As LogItems = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        [CObj].Add(LogItem.LogItemNameType.MiscText, 900)
        [CObj].Add(LogItem.LogItemNameType.opname, 1500)
        [CObj].Add(LogItem.LogItemNameType.Exchange1, 700)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 600)
        ' Calling BonusPoints here refreshes BonusStationQsos. Its returned total is not used.
        If Not QsoPartyDoneOnce Then
            BonusPoints()
        End If

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        ' Column captions match the entry fields added in EntryWindowInfo: year (MiscText), name,
        ' then Exchange1.
        FrameText = "Year    Name      Exchange"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.MiscText, 500)
        [CObj].Add(LogItem.LogItemNameType.NameText, 1500)
        [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 800)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)


        ' Fills an empty exchange box with the Exchange1 value stored for this callsign, and
        ' leaves typed text alone.
        If Len(ExchTextBox.Text) = 0 Then
            ExchTextBox.Text = DBSupport.GetColumn(CStr(c.Callsign), "Exchange1")
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)


    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' Shows Major.Minor.Revision, with no build number.
    ''' </summary>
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

        DefaultContestExchange = "1960 Joe OH"

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return True

    End Function

    Friend Overrides Function SpecialInstructions() As String

        SpecialInstructions = ""

    End Function
    ''' <summary>
    ''' Calls without "/" get no extra clause. For a portable call with a non-blank exchange, the
    ''' dupe check also requires the same Exchange1, so the same call with a different exchange is
    ''' not a dupe. Len of the trimmed text is used as a Boolean, so zero means false.
    ''' </summary>
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        DupeSqlString = ""
        If InStr(c.Callsign, "/") = 0 Then
            Exit Function
        End If
        If Len(Trim(c.Exchange1)) Then
            DupeSqlString = " and exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "' "
        End If

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as the first day gives Saturday=1 through Friday=7. Subtracting it
        ' and adding 1 lands on the latest Saturday on or before dte, and 0.75 adds 18:00.
        ' Example: a Monday gives weekday 3, so the date minus 2 is Saturday at 18:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.75)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The contest runs exactly 24 hours, ending Sunday at 18:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        Return MultPer.OncePerContest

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

        ' Example: 50 points with 20 multipliers and 3 bonus contacts gives 50×20 + 300 = 1300.
        ' The unused multiplier counts are expected to be zero.
        Return (PointTotal * (Mult1Count + mult2Count + Mult3Count)) + BonusPoints()

    End Function

    Friend Overrides Function ScoreSqlString() As String

        Return "Sum(points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "Mlt"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim x As String

        ' Fixed-width fields, in order: own call, sent exchange, worked call, year, name,
        ' Exchange1.
        x = api.StrPad(api.MyCall, 15) & api.StrPad(api.ContestSentExch, 6) & api.StrPad(c.Callsign, 15) & api.StrPad(c.MiscText, 4) & api.StrPad(c.name, 15) & api.StrPad(c.Exchange1, 5)

        CabrilloString = x

        Select Case api.OperatorCategory()

            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    ' Multi-two logs append the Run1Run2 value minus 1. Multi-multi logs append
                    ' the networked computer number. Other categories add nothing.
                    CabrilloString = CabrilloString & c.Run1Run2 - 1
                End If
                If api.IsMultiMulti Then
                    CabrilloString = CabrilloString & c.ContactNetworkedCompNr
                End If
        End Select

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        GenericPrintStringHeader = "Date     Time   Freq    Mode   MyCall                Exch  Call            Year           Name     Exch   Pts"
        If api.IsRoverMode Then
            GenericPrintStringHeader = GenericPrintStringHeader & "    RoverQTH"
        End If
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim x As String

        x = ""
        x = x & Format(c.Timestamp, "yyyyMMdd")
        x = x & " " & Format(c.Timestamp, "HHmm")
        ' Each numeric or right-hand field is cut to one less than its width and padded on the
        ' left, so it is right-aligned. Example: a frequency of 14025.0 is 7 characters, so it
        ' gets 2 spaces and fills 9 columns.
        x = x & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        x = x & Space(7 - Len(Left(c.Mode & Space(4), 4))) & Left(c.Mode & Space(4), 4)
        ' Callsigns are cut to 15 characters and padded on the right to 16, so they are
        ' left-aligned.
        x = x & "  " & Left(Station.MyCall, 15) & Space(16 - Len(Left(Station.MyCall, 15)))
        x = x & Space(10 - Len(Left(api.ContestSentExch, 9))) & Left(api.ContestSentExch, 9)
        x = x & "    " & Left(c.Callsign, 15) & Space(16 - Len(Left(c.Callsign, 15)))
        x = x & Space(5 - Len(Left(c.MiscText, 4))) & Left(c.MiscText, 4)
        x = x & Space(16 - Len(Left(c.name, 15))) & Left(c.name, 15)
        x = x & Space(9 - Len(Left(c.Exchange1, 8))) & Left(c.Exchange1, 8)
        ' Only the first two characters of Points are printed, which is enough for the 1 or 2 that
        ' ComputePoints gives.
        x = x & Space(5 - Len(Left(c.Points, 2))) & Left(c.Points, 2)

        If api.IsRoverMode Then
            ' The rover column is added only in rover mode, matching the extra caption in
            ' GenericPrintStringHeader.
            x = x & Space(7 - Len(Left(c.RoverLocation, 6))) & Left(c.RoverLocation, 6)
        End If

        GenericPrintString = x

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)


    End Sub
    Private Function BonusPoints() As Long
        ' Falls back to the default bonus station when none is set, so IsBonusStation compares
        ' against this call once BonusPoints has run.
        If Len(BonusStationCallsign) = 0 Then
            BonusStationCallsign = "W2MM"
        End If
        BonusStationQsos = DBSupport.NumBonusQs(BonusStationCallsign, 0, 0, 0.0F, 0, True)
        ' Each counted contact is worth 100 points, so 4 contacts add 400.
        Return BonusStationQsos * 100
    End Function

    Friend Overrides Function IsBonusStation(ByRef c As Object) As Boolean

        ' BaseCall is applied to the worked call before comparing, so a prefixed or suffixed form
        ' of the bonus call can still match.
        Return BaseCall(c.callsign) = BonusStationCallsign

    End Function

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        ' Clause appended to a query to limit it to CW and the listed digital modes.
        Return " and (Mode = 'CW' or Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)


    End Sub
End Class
End Namespace
