' Contest plug-in for a Mongolian DX contest, registered with the host in a mixed-mode and an
' RTTY-only variant. A received log line is cut into fixed columns by SetRcvdExch, then checked by
' QsoErrorString and scored by ComputePoints, which depends on whether the operator's own country
' is JT. Multipliers are chosen through SQL fragments: one for each country and one for each JT
' station. The score is points times the multiplier total. Initialize must run first, because most
' other members call through the api field it sets, and Option Strict Off allows the late-bound
' calls on the Object contact parameters.
Option Strict Off
Option Explicit On
Namespace AlleRel.Net
Friend Class CJTDx
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Stores the host API for later calls, so this must happen before any other member that
        ' uses api is called.
        api = interface_Renamed
        api.AddChgContest("JTDX", "Mongolian DX Contest", "JT-DX", "Both", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("JTDXRTTY", "Mongolian DX Contest - RTTY", "JT-DX-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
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
        ' Mid is 1-based, so this returns characters 49 to 54 of the line, or fewer if the line is
        ' shorter.
        Return Mid(aStr, 49, 6)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Callsign comes from columns 56 to 68 and the exchange from columns 74 to 79, both
        ' trimmed. Val reads the leading number, so "23" gives zone 23 and non-numeric text gives
        ' 0.
        c.Callsign = Trim(Mid(aStr, 56, 13))
        c.Exchange1 = Trim(Mid(aStr, 74, 6))
        c.ZN = Val(c.Exchange1)
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch()
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Pads the zone to two digits: ZN 5 becomes "005", and the last two characters give "05".
        Return Right("00" & c.ZN, 2)
    End Function

    ''' <summary>
    ''' Points: a contact in the operator's own country scores 0 when the operator is in JT and 1
    ''' otherwise. In both cases the same continent scores 2 and any other continent scores 3. For
    ''' example, a non-JT European station working another European country gets 2.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If IsMeJT() = True Then
            If c.Country.CountryPrefix = api.MyCountryPrefix() Then
                Return 0
            End If
            Select Case c.Country.Continent = api.MyContinent()
                Case True
                    Return 2
                Case False
                    Return 3
            End Select
        Else
            If c.Country.CountryPrefix = api.MyCountryPrefix() Then
                Return 1
            End If
            Select Case c.Country.Continent = api.MyContinent()
                Case True
                    Return 2
                Case False
                    Return 3
            End Select
        End If
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return "Section"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        ' Maritime mobile calls keep "EXIT" and so add no country multiplier. Single quotes are
        ' doubled to keep the SQL literal intact, so O'X becomes 'O''X'.
        If Right(c.Callsign, 3) <> "/MM" Then MultSqlString = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
        If Right(c.Callsign, 3) <> "/MM" Then
            ' The second multiplier applies only to JT stations; everyone else gets "EXIT". When
            ' AlleRelCommon.suffix gives non-empty text, the whole callsign is copied into
            ' MiscText, so each such JT call counts separately.
            If IsJT(c) Then
                If Len(AlleRelCommon.suffix(c.Callsign)) > 0 Then c.MiscText = c.Callsign
                MultSqlString2 = "MiscText = '" & Replace(c.MiscText, "'", "''") & "'"
            End If
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' Or does not short-circuit, but the ElseIf only runs once the exchange is known to be
        ' numeric, so the numeric comparisons are reached only with convertible text. Valid zones
        ' are 1 to 40: "45" reports a zone error and "" reports an NR error.
        If Len(c.Exchange1) = 0 Or Not IsNumeric(c.Exchange1) Then
            QsoErrorString = "Missing/Invalid NR"
        ElseIf (c.Exchange1 = 0 Or c.Exchange1 > 40) Then
            QsoErrorString = "Missing/Invalid Zone"
        End If
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The default exchange offered is the own station's CQ zone.
        DefaultContestExchange = AlleRelCommon.Station.CQZone
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return " Snt         Rcv      Exch "
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        With DirectCast(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.SNTText, 600)
            .Add(LogItem.LogItemNameType.RCVText, 600)
            .Add(LogItem.LogItemNameType.Exchange1Text, 600)
        End With
    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        With DirectCast(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.Exchange1, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            .Add(LogItem.LogItemNameType.Points, 600)
        End With
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' Copies whatever is typed in the exchange box straight into the contact's Sect field.
        c.Sect = ExchTextBox.Text
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' The exchange is prefilled only for non-/MM calls with an empty CQ zone box and a
        ' non-empty callsign. Len used as a condition is true for any non-zero length.
        If Right(c.Callsign, 3) <> "/MM" Then
            If Len(CQZoneTextBox.text) = 0 Then
                If Len(c.Callsign) Then
                    Dim zn As Short = c.Country.CQZone
                    If zn <> 0 Then
                        ExchTextBox.Text = zn
                        ' US calls without a country-specific zone take their zone from the last
                        ' character of the WPX prefix: W6 gives "3", K1 gives "5" and W0 gives
                        ' "4". Exit Sub skips the VE check.
                        If c.CountryPrefix = "K" And Not c.Country.IsSpecificCQZone Then
                            Select Case Mid(c.WPXPrefix, Len(c.WPXPrefix))
                                Case "1", "2", "3", "4"
                                    ExchTextBox.Text = "5"
                                Case "5", "8", "9", "0"
                                    ExchTextBox.Text = "4"
                                Case Else
                                    ExchTextBox.Text = "3"
                            End Select
                            Exit Sub
                        End If
                        If c.CountryPrefix = "VE" And Not c.Country.IsSpecificCQZone Then
                            ' Can set the box to "" when the VE prefix matches no case in
                            ' GetVeZoneFromCall.
                            ExchTextBox.Text = GetVeZoneFromCall(c.Callsign)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with vbSaturday as the first day returns 1 for Saturday up to 7 for Friday, so
        ' subtracting it and adding 1 steps back to the latest Saturday. A Monday (3) moves back 2
        ' days, and a Saturday stays put.
        StartOfContest = DateTime.FromOADate(CDate(AlleRelCommon.uDate(dte)).ToOADate - Weekday(dte, vbSaturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window is exactly one day after the computed start.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function
    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Every multiplier type counts once on each band, over the bands given by MultiplierBands.
        IsMultPer = IContest.MultPer.Onceperband
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Example: 100 points with 10 country and 3 JT multipliers gives 100 × 13 = 1300. The SQL
        ' form at 224 leaves out the third multiplier, which MultSqlString3 never produces.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "JT,DXC"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Builds the fields in fixed-width order: own call (13), sent RST (3), the last
        ' space-separated token of the sent exchange in upper case (5), a space, their call (13),
        ' received RST (3), and a two-digit zone (5).
        CabrilloString = api.StrPad(api.MyCall(), 13)
        CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
        CabrilloString = CabrilloString & api.StrPad(Trim(SharedCode.UCase(AlleRelCommon.LastToken(api.ContestSentExch(), " "))), 5)
        CabrilloString = CabrilloString & " "
        CabrilloString = CabrilloString & api.StrPad(c.Callsign, 13)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
        CabrilloString = CabrilloString & api.StrPad(Format(c.Exchange1, "00"), 5)
        ' For multi-op entries a transmitter field is added: Run1Run2 minus 1 for multi-two, or
        ' the networked computer number for multi-multi.
        If api.OperatorCategory() = "MULTI-OP" Then
            If api.IsMultiTwo() Then CabrilloString = CabrilloString & (c.Run1Run2 - 1)
            If api.IsMultiMulti() Then CabrilloString = CabrilloString & c.ContactNetworkedCompNr
        End If

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' QSO numbers run separately for each band only in the MULTI-TWO category.
        Select Case AlleRelCommon.Station.CurrentContestInstance.OperatorCategory
            Case "MULTI-TWO"
                Return True
            Case Else
                Return False
        End Select
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Function GetVeZoneFromCall(ByRef szCall As String) As String
        ' Maps the base VE-area prefix to a CQ zone. For example, VE7 gives "3" and VE3 gives "4";
        ' any prefix not listed gives "".
        Select Case api.VEBasePrefix(AlleRelCommon.WpxPrefixFromCall(szCall))
            Case "VY1"
                Return "1"
            Case "VE2"
                Return "5"
            Case "VO2"
                Return "2"
            Case "VE7", "VC7"
                Return "3"
            Case "VE3", "VE4", "VE5", "VE6", "VA3"
                Return "4"
            Case "VO1", "VE1", "XJ1", "VY2"
                Return "5"
            Case Else
                Return ""
        End Select
    End Function

    Private Function IsMeJT() As Boolean
        IsMeJT = True
        ' The initial True is always overwritten here, so the result is True only when the own
        ' country prefix is exactly "JT".
        Select Case api.MyCountryPrefix
            Case "JT"
                IsMeJT = True
            Case Else
                IsMeJT = False
        End Select
    End Function

    Private Function IsJT(ByRef c As Object) As Boolean
        IsJT = True
        ' Reads the prefix through c.Country, whereas MultSqlString reads c.CountryPrefix
        ' directly.
        If Not c.Country.CountryPrefix = "JT" Then IsJT = False
    End Function

    Friend Function IsPortable1(ByRef c As Object) As Boolean
        ' Matches only the final two characters, so "/P", "/M" and "/A" count as portable, but
        ' "/MM" also ends in "/M" and matches too.
        Select Case Right(c.Callsign, 2)
            Case "/P", "/M", "/A"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub


End Class
End Namespace
