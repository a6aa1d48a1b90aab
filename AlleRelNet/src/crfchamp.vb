' Supplies the rules for the RF Championship (CW and SSB) and SAMOVAR contests to the logging host
' through IContest overrides. Initialize registers all three contests, and most other members
' branch on api.ContestName to choose SAMOVAR or Championship behaviour. A contact's oblast is
' derived from its callsign by OblastFor and the OBLAST lookup table, then mapped to a domestic
' zone 1 to 7 by RFZoneForObl, while foreign SAMOVAR contacts get a zone from their CQ zone via
' ZoneForDX. That zone digit is carried in MiscText, filled by SpacePressed, Exchange1Changed and
' MultSqlString2, and read by ComputePoints, which crosses it with the operator's own zone in a
' points table.
Namespace AlleRel.Net
Class CRFChamp
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "Oblast"
        End Get
    End Property

    ''' <summary>
    ''' Registers three contest definitions with the host API. In each, the "Sect" and "MiscText"
    ''' arguments name the fields used as the first two multipliers, matching MultSqlString and
    ''' MultSqlString2. Only SAMOVAR names "CountryPrefix" as a third multiplier field, matching
    ''' MultSqlString3 and Nummults.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        Me.api = interface_Renamed

        Me.api.AddChgContest("RFCHAMPCW", "Russion Federation (only) RF Championship CW",
                             "RF-Champ-CW", "CW", 2, "Sect",
                             "MiscText", "N/A", 2, 1, "3.0")

        Me.api.AddChgContest("RFCHAMPSSB", "Russion Federation (only) RF Championship SSB",
                             "RF-Champ-SSB", "SSB", 2, "Sect",
                             "MiscText", "N/A", 2, 1, "3.0")

        Me.api.AddChgContest("SAMOVAR", "SAMOVAR",
                             "SAMOVAR", "CW", 2, "Sect",
                             "MiscText", "CountryPrefix", 2, 1, "3.0")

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

    ''' <summary>
    ''' Only SAMOVAR reports CQ-zone multipliers; both Championship modes return False.
    ''' </summary>
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        If (api.ContestName() = "SAMOVAR") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' SAMOVAR adds the country as a third multiplier, giving oblast, zone and country; the
    ''' Championship uses oblast and zone only, matching ScoreSummaryMultNames.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If (api.ContestName() = "SAMOVAR") Then
            Return 3
        End If
        Return 2
    End Function

    ''' <summary>
    ''' Per-QSO points are a zone-distance value plus multiplier bonuses, and ComputeScore later
    ''' just sums them, so every bonus must be added here. The distance value comes from pasting the
    ''' worked station's zone digit (MiscText) in front of the operator's own zone digit and
    ''' matching the two-digit result against a symmetric table.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim Point As Short

        Dim pts As Integer = 0
        ' Callsigns shorter than three characters score nothing and skip the bonus step too.
        If (Len(c.Callsign) < 3) Then
            Return pts
        End If
        ' In the Championship a contact without an oblast gets no distance points, but execution
        ' still falls through to the multiplier bonuses below.
        If ((api.ContestName <> "SAMOVAR") And (c.Sect = "")) Then
            pts = 0
        ElseIf (Len(c.Exchange1) > 0 And c.MiscText <> "") Then
            Dim MultNr As Short = CShort(c.MiscText)
            Dim ThisZone As Short
            ' The operator's own zone comes from their oblast when they are in Russia, otherwise
            ' (SAMOVAR only) from their CQ zone.
            If (api.ContestName = "SAMOVAR") Then
                If IsMeRu() Then
                    ThisZone = RFZoneForObl(MyOblast)
                Else
                    ThisZone = MyZoneForDX()
                End If
            Else
                ThisZone = RFZoneForObl(MyOblast)
            End If

            ' Example: worked zone "2" and own zone 5 give "25", which scores 15; "52" scores the
            ' same. A multi-digit MiscText or a zone of 0 produces a number outside the table and
            ' falls to Case Else with 0 points.
            Select Case CShort(c.MiscText + CStr(ThisZone))
                Case 11, 22, 33, 44, 55, 66, 77
                    Point = 11
                Case 12, 21, 23, 32, 34, 43, 45, 54, 56, 65, 67, 76
                    Point = 12
                Case 13, 24, 31, 42
                    Point = 13
                Case 14, 35, 41, 53, 57, 75
                    Point = 14
                Case 25, 46, 52, 64
                    Point = 15
                Case 15, 51
                    Point = 16
                Case 36, 47, 63, 74
                    Point = 18
                Case 26, 62
                    Point = 19
                Case 16, 61
                    Point = 20
                Case 37, 73
                    Point = 21
                Case 27, 72
                    Point = 23
                Case 17, 71
                    Point = 25
                Case Else
                    Point = 0
            End Select
        End If

        ' SAMOVAR bonuses: 100 for a new oblast, 100 for a new country and 50 for a new zone. The
        ' Championship adds 50 for a new oblast and 50 for a new zone. Country and zone bonuses
        ' apply only when the object is a Contact.
        If (api.ContestName() = "SAMOVAR") Then
            If (c.IsMult) Then Point += 100
            If (TypeOf c Is Contact) Then
                If (c.IsMultCT) Then Point += 100
                If (c.IsMultZN) Then Point += 50
            End If
        Else
            If (c.IsMult) Then Point += 50
            If (TypeOf c Is Contact) Then
                If (c.IsMultZN) Then Point += 50
            End If
        End If
        Return Point
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Builds the received exchange as oblast plus a four-digit serial, for example Sect "MO" and
    ''' NR 12 give "MO0012".
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect & Format(c.NR, "0000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch & Format(c.SentNR, "0000")
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "OBLAST"
    End Function

    ''' <summary>
    ''' Returns an SQL condition for the first (oblast) multiplier, or "EXIT" when the contact
    ''' cannot count. Single quotes in the oblast are doubled so the value stays inside its SQL
    ''' literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim outstring As String
        outstring = "EXIT"
        If (Len(c.Callsign) < 3) Then
            Return outstring
        End If
        ' An empty section is filled from the callsign; OblastFor writes c.Sect as a side effect.
        If c.Sect = "" Then
            c.Sect = OblastFor(c)
            If c.Sect = "" Then Return outstring
        End If
        ' Only the UA, UA2 and UA9 prefixes can give an oblast multiplier; every other prefix
        ' returns "EXIT".
        Select Case c.CountryPrefix
            Case "UA", "UA2", "UA9"
                outstring = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            Case Else
                Return outstring
        End Select
        Return outstring
    End Function

    ''' <summary>
    ''' Zone multiplier. Besides returning the SQL condition, this writes the derived zone digit
    ''' into c.MiscText, which ComputePoints later reads.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim outstring As String
        outstring = "EXIT"
        If (Len(c.Callsign) < 3) Then
            Return outstring
        End If
        Dim s As String
        s = OblastFor(c)
        ' A Russian station whose oblast cannot be resolved has no zone, so it is excluded.
        If (s = "" And IsRu(c) = True) Then
            Return outstring
        End If
        ' Russian stations, and every station outside SAMOVAR, take their zone from the oblast;
        ' RFZoneForObl returns 0 for an empty or unknown oblast, so a foreign Championship contact
        ' gets "0" here.
        If IsRu(c) Or api.ContestName <> "SAMOVAR" Then
            c.MiscText = CStr(RFZoneForObl(s))
        Else
            c.MiscText = CStr(ZoneForDX(c))
        End If

        ' Foreign stations produce a zone condition only in SAMOVAR; in the Championship they keep
        ' "EXIT".
        Select Case c.CountryPrefix
            Case "UA", "UA2", "UA9"
                outstring = "MiscText = '" & c.MiscText & "'"
            Case Else
                If (api.ContestName = "SAMOVAR") Then
                    outstring = "MiscText = '" & c.MiscText & "'"
                End If
        End Select
        Return outstring
    End Function

    ''' <summary>
    ''' Country multiplier for non-Russian prefixes only; Russian prefixes return "EXIT" because
    ''' they are counted by oblast instead.
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Dim outstring As String
        Select Case c.CountryPrefix
            Case "UA", "UA2", "UA9"
                outstring = "EXIT"
            Case Else
                outstring = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End Select
        Return outstring
    End Function

    ''' <summary>
    ''' Validates Exchange1, which holds a one-digit zone followed by the serial, and pads short
    ''' serials in place before the range checks. An empty return means the QSO is accepted, and on
    ''' success c.ZN gets the zone digit.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If (IsWorkable(c)) Then
            If (c.Exchange1 = "" Or Len(c.Exchange1) = 1) Then
                QsoErrorString = "Missing Zone/Serial Number"
                Exit Function
            End If
            If (Len(c.Exchange1) > 1) Then
                ' A non-numeric serial part is an error only in the Championship; SAMOVAR accepts
                ' it and returns here without padding or setting c.ZN.
                If (Not IsNumeric(Right(c.Exchange1, Len(c.Exchange1) - 1))) Then
                    If (api.ContestName() = "SAMOVAR") Then
                        Exit Function
                    End If
                    QsoErrorString = "Check RcvdNr !!!"
                    Exit Function
                End If
            End If
            If (Len(c.Exchange1) > 5) Then
                QsoErrorString = "max. 5 characters - zone(1) + serial number(4) required!"
                Exit Function
            ElseIf (Len(c.Exchange1) = 2) Then
                c.Exchange1 = Left(c.Exchange1, 1) & "00" & Right(c.Exchange1, 1)
            End If
            If (Len(c.Exchange1) = 3) Then
                c.Exchange1 = Left(c.Exchange1, 1) & "0" & Right(c.Exchange1, 2)
            End If
            ' Only five-character entries reach the serial limit check, e.g. "33500" has serial
            ' 3500 and is rejected; "3123" is not checked here.
            If (Len(c.Exchange1) > 4 And CShort(Right(c.Exchange1, Len(c.Exchange1) - 1)) > 3000) Then
                QsoErrorString = "Check RcvdNr : serial > 3000 ???"
                Exit Function
            ElseIf (Val(Left(c.Exchange1, 1)) < 1 Or Val(Left(c.Exchange1, 1)) > 7) Then
                QsoErrorString = "Zone number should be from 1 to 7!"
                Exit Function
            End If
            c.ZN = Left(c.Exchange1, 1)
        Else
            QsoErrorString = "Only Russian Federation stations allowed"

            Exit Function
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Defines the log grid columns in display order with their widths; the three multiplier flags
    ''' sit beside the section and zone fields they relate to.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim cLI As LogItems = CType(CObj_Renamed, LogItems)
        cLI.Add(LogItem.LogItemNameType.Timestamp, 1500)
        cLI.Add(LogItem.LogItemNameType.CallSign, 1200)
        cLI.Add(LogItem.LogItemNameType.Frequency, 900)
        cLI.Add(LogItem.LogItemNameType.SentNR, 600)
        cLI.Add(LogItem.LogItemNameType.Exchange1, 600)
        cLI.Add(LogItem.LogItemNameType.Section, 600)
        cLI.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        cLI.Add(LogItem.LogItemNameType.MiscText, 600)
        cLI.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        cLI.Add(LogItem.LogItemNameType.IsMultiplier3, 400)
        cLI.Add(LogItem.LogItemNameType.Points, 700)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "SntNR       RcvdNR"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim cEWI As LogItems = CType(CObj_Renamed, LogItems)
        cEWI.Add(LogItem.LogItemNameType.SntNrText, 1000)
        cEWI.Add(LogItem.LogItemNameType.Exchange1Text, 1000)

        ' Dupes are reset only while ResetDupesTime still holds #1/1/1900#, with a different
        ' argument string for SAMOVAR than for the Championship.
        If (AlleRelCommon.ResetDupesTime = #1/1/1900#) Then
            If (api.ContestName() = "SAMOVAR") Then
                EntryWindow.ResetDupes("1500/700")
            Else
                EntryWindow.ResetDupes("1700/400")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Once at least two characters are typed, the first one is taken as the zone digit and stored
    ''' in MiscText for scoring and the zone multiplier.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If (Len(ExchTextBox.Text) > 1) Then
            c.MiscText = Left(ExchTextBox.Text, 1)
        End If
    End Sub

    ''' <summary>
    ''' On space, proposes the zone digit for the callsign if the exchange box is empty and places
    ''' the cursor so the serial can be typed after the zone.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object, ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        If (Len(c.Callsign) < 3) Then
            Return
        End If

        Dim tmpZN As Short
        Dim tmpOblast As String

        ' Calling OblastFor here also refreshes c.Sect. Outside SAMOVAR a foreign callsign yields
        ' an empty oblast and zone 0, so nothing below runs.
        If c.ContestName = "SAMOVAR" Then
            If (IsRu(c)) Then
                tmpOblast = OblastFor(c)
                tmpZN = RFZoneForObl(tmpOblast)
            Else
                tmpZN = ZoneForDX(c)
            End If
        Else
            tmpOblast = OblastFor(c)
            tmpZN = RFZoneForObl(tmpOblast)
        End If
        If (Not tmpZN = 0) Then
            If (Len(ExchTextBox.Text) = 0) Then
                ExchTextBox.Text = CStr(tmpZN)
            End If
            If c.MiscText = "" Then
                c.MiscText = CStr(tmpZN)
            End If
            ' With only the zone present the cursor goes after it; with four characters the three
            ' serial digits after the zone are selected for overtyping.
            If (Len(ExchTextBox.Text) = 1) Then ExchTextBox.SelectionStart = 1
            If (Len(ExchTextBox.Text) = 4) Then
                ExchTextBox.SelectionStart = 1
                ExchTextBox.SelectionLength = 3
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Reports Major.Minor.Revision of the application version; the Build part is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." &
         My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99

    End Function

    ''' <summary>
    ''' The default sent exchange is the operator's own zone digit, worked out the same way as
    ''' ThisZone in ComputePoints; an unresolved oblast gives "0".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim tmpZn As Short
        If ci.ContestName = "SAMOVAR" Then
            If IsMeRu() Then
                tmpZn = RFZoneForObl(MyOblast)
                Return CStr(tmpZn)
            Else
                Return CStr(MyZoneForDX)
            End If
        Else
            tmpZn = RFZoneForObl(MyOblast)
            Return CStr(tmpZn)
        End If
    End Function

    ''' <summary>
    ''' SAMOVAR accepts every station. The Championship accepts only the UA, UA2 and UA9 prefixes,
    ''' so R1FJ and R1MV, which IsRu counts as Russian, are not workable here.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If (api.ContestName = "SAMOVAR") Then
            Return True
        End If
        Select Case c.CountryPrefix
            Case "UA", "UA2", "UA9"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Dim s As String = ""
        ' Later assignments replace earlier ones: for a Russian operator the final message
        ' replaces any category note set above.
        If (api.ContestName = "SAMOVAR") Then
            If (api.IsMultiOneOrTwo()) Then
                s = "Only Single-Op Category is allowed for this contest " & "(except for Distributed category)."
            End If
            If (api.IsMultiMulti()) Then
                s = "Only Single-Op Category is allowed for this contest " &
                  "(except for Distributed category). For Distributed stations - " &
                  "make sure to enter 'DISTRIBUTED' in 'CATEGORY-STATION:' in the Cabrillo file header."
            End If
            If (IsMeRu()) Then s = "Участники из России в строке 'LOCATION:' шапки отчета обязаны указать аббревиатуру региона, в соответствии с положением диплома 'Россия'."
        Else

            s = ""
        End If
        Return s
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Return ""
    End Function


    ''' <summary>
    ''' Weekday with vbSaturday as first day returns 1 for Saturday, so subtracting Weekday minus
    ''' one gives the Saturday on or before dte at midnight; Format to a date string drops the time.
    ''' Example: a Monday gives 3, so two days are subtracted.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' The contest is treated as ending exactly two days after that Saturday midnight, i.e.
        ' Monday 00:00.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    ''' <summary>
    ''' Multiplier 1 (oblast) and 3 (country) count once per contest, multiplier 2 (zone) once per
    ''' band; any other number falls back to once per band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Dim ret As MultPer = MultPer.Onceperband
        Select Case m
            Case 1
                ret = MultPer.OncePerContest
            Case 2
                ret = MultPer.Onceperband
            Case 3
                ret = MultPer.OncePerContest
        End Select
        Return ret
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""
    End Function

    ''' <summary>
    ''' Multiplier counts are ignored because the bonuses are already included in each QSO's points
    ''' by ComputePoints.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Dim s As String
        If (api.ContestName() = "SAMOVAR") Then
            s = "Obl,Zn,Cty"
        Else
            s = "Obl,Zn"
        End If

        Return s
    End Function


    ''' <summary>
    ''' Builds the QSO part of a Cabrillo line from fixed-width fields: own call (13), first token
    ''' of the sent exchange (2), three-digit sent serial (6) and worked call (13), then the
    ''' received zone and serial.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim outstring As String


        outstring = api.StrPad(api.MyCall(), (13))
        outstring = outstring + api.StrPad(FirstToken(api.ContestSentExch, " "), 2)
        outstring = outstring + api.StrPad(Format(c.SentNR, "000"), 6)
        outstring = outstring + api.StrPad(c.Callsign, 13)
        ' For a numeric exchange the zone digit is written separately, followed by a three- or
        ' four-digit serial; "3012" gives "3" and "012". Any other length appends no serial. A
        ' non-numeric exchange writes only its last four characters.
        If IsNumeric(c.exchange1) Then
            outstring = outstring + api.StrPad(Left(c.Exchange1, 1), 3)
            Select Case Len(c.Exchange1) - 1
                Case 3
                    outstring = outstring + api.StrPad(Right(c.Exchange1, 3), 4)
                Case 4
                    outstring = outstring + api.StrPad(Right(c.Exchange1, 4), 5)
            End Select
        Else
            outstring = outstring + api.StrPad(Right(c.Exchange1, 4), 5)
        End If
        CabrilloString = outstring
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        GenericPrintString = ""

    End Function

    ''' <summary>
    ''' Separate serials per band are used only for SAMOVAR multi-multi or multi-two entries.
    ''' </summary>
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Dim t As Boolean
        t = False
        If (api.ContestName = "SAMOVAR") Then
            t = Station.CurrentContestInstance.IsMultiMultiOrMultiTwo
        End If
        Return t
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        GenericPrintStringHeader = ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Resolves a Russian callsign to an oblast code and always writes the result into c.Sect as
    ''' well, clearing it first so a stale value never survives. Non-Russian and very short calls
    ''' return "".
    ''' </summary>
    Friend Function OblastFor(ByRef c As Object) As String
        Dim i As Short
        Dim s As String = ""
        Dim r As String = ""
        OblastFor = ""
        c.Sect = ""
        If IsRu(c) = False Then Return OblastFor
        If (Len(c.Callsign) < 3) Then
            Return OblastFor
        End If

        Select Case True
            ' Any callsign containing "UA2" is mapped straight to "KA" without a table lookup.
            Case InStr(c.Callsign, "UA2") > 0
                OblastFor = "KA"
                c.Sect = "KA"
            Case Else
                If (InStr(c.Callsign, "/") > 0) Then
                    ' A slashed call is resolved only if it ends in /P, /M or /A; otherwise no
                    ' oblast is returned.
                    If Not IsPortable1(c) Then
                        OblastFor = ""
                        c.Sect = ""
                        Exit Function
                    End If
                    ' A slash four characters from the end, as in a call with an added area like
                    ' "/3/P", also yields no oblast.
                    If (Mid(c.Callsign, Len(c.Callsign) - 3, 1) = "/") Then
                        OblastFor = ""
                        c.Sect = ""
                        Exit Function
                    End If
                    ' Get zone from Portable
                    For i = 1 To Len(c.Callsign) Step 1
                        If IsNumeric(Mid(c.Callsign, i, 1)) = True Then Exit For
                    Next
                    s = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
                    OblastFor = s

                Else
                    For i = 1 To Len(c.Callsign) Step 1
                        If IsNumeric(Mid(c.Callsign, i, 1)) = True Then Exit For
                    Next
                    s = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
                    OblastFor = s
                End If
                c.Sect = s
                If s = "" Then c.Sect = r
        End Select
    End Function


    ''' <summary>
    ''' Same derivation as OblastFor applied to the operator's own call from Station.MyCall, without
    ''' any Russian-country check; the result feeds RFZoneForObl for the operator's zone.
    ''' </summary>
    Friend Function MyOblast() As String

        Dim i As Short
        Dim s As String
        s = ""
        MyOblast = ""
        If (Len(Station.MyCall) < 3) Then
            Return MyOblast
        End If
        Select Case True
            Case InStr(Station.MyCall, "UA2") > 0
                MyOblast = "KA"
            Case Else
                If (InStr(Station.MyCall, "/") > 0) Then
                    If Not IsMePortable1() Then
                        MyOblast = ""
                        Exit Function
                    End If
                    If (Mid(Station.MyCall, Len(Station.MyCall) - 3, 1) = "/") Then
                        MyOblast = ""
                        Exit Function
                    End If
                    ' Get zone from Portable
                    For i = 1 To Len(Station.MyCall) Step 1
                        If IsNumeric(Mid(Station.MyCall, i, 1)) = True Then Exit For
                    Next
                    MyOblast = DBSupport.ValidateInLookup("OBLAST", Mid(Station.MyCall, i, 2), "", False)
                Else
                    For i = 1 To Len(api.MyCall) Step 1
                        If IsNumeric(Mid(Station.MyCall, i, 1)) = True Then Exit For
                    Next
                    s = DBSupport.ValidateInLookup("OBLAST", Mid(Station.MyCall, i, 2), "", False)
                    MyOblast = s
                End If
        End Select
    End Function

    ''' <summary>
    ''' True only when the call ends in /P, /M or /A.
    ''' </summary>
    Friend Function IsPortable1(ByRef c As Object) As Boolean
        Dim s As String
        s = Right(c.Callsign, 2)
        If (s = "/P" Or s = "/M" Or s = "/A") Then
            IsPortable1 = True
        Else
            IsPortable1 = False
        End If
    End Function

    Friend Function IsMePortable1() As Boolean

        Dim s As String
        s = Right(api.MyCall, 2)
        If (s = "/P" Or s = "/M" Or s = "/A") Then
            IsMePortable1 = True
        Else
            IsMePortable1 = False
        End If
    End Function


    ''' <summary>
    ''' Maps an oblast code to a domestic zone from 1 to 7; empty or unknown codes return 0, which
    ''' callers treat as no zone. Codes listed twice are harmless because the first match wins.
    ''' </summary>
    Friend Function RFZoneForObl(ByRef Oblast As Object) As Short
        RFZoneForObl = 0

        Select Case Oblast
            Case "SP", "LO", "KL", "AR", "NO", "VO", "NV", "PS", "MU", "AN", "FJ", "MV", "KA"
                RFZoneForObl = 1
            Case "MA", "MO", "OR", "LP", "TV", "VR", "SM", "YR", "KS", "TL", "VR", "TB", "RA", "NN", "IV", "VL", "KU", _
                  "KG", "BR", "BO", "VG", "SA", "PE", "SR", "UL", "KI", "TA", "MR", "MD", "UD", "CU", "KR", "KC", "ST", _
                  "KM", "SO", "RO", "CN", "IN", "AO", "DA", "KB", "AD", "RK", "SE"
                RFZoneForObl = 2
            Case "DO", "ZP", "LU", "HE"
                RFZoneForObl = 2
            Case "CB", "SV", "PM", "KP", "TN", "KN", "KN", "OB", "OB", "BA", "KO"
                RFZoneForObl = 3
            Case "TO", "HM", "YN", "OM", "NS", "KE", "AL", "GA", "KK", "HA", "TU"
                RFZoneForObl = 4
            Case "TM", "EV", "BU", "IR", "IR", "ZK", "UO", "AB"
                RFZoneForObl = 5
            Case "AM", "HK", "EA", "SL", "PK", "YA"
                RFZoneForObl = 6
            Case "MG", "CK", "KY", "KT"
                RFZoneForObl = 7
            Case Else
                ' shouldn't happen
        End Select

    End Function

    Friend Sub SetZoneFromObl(ByRef c As Object)

        If ("" <> "" And TypeName(c) = "Contact") Then
            If (Station.FocusWindowNr = 1) Then
                If Len(EntryWindow.Exchange1Text.Text) < 2 Then
                    EntryWindow.Exchange1Text.Text = CStr(RFZoneForObl(c.Sect))
                End If
            Else
                If Len(AlleRelCommon.ForcedSO2RWindow().Exchange1Text.Text) < 2 Then
                    AlleRelCommon.ForcedSO2RWindow().Exchange1Text.Text = CStr(RFZoneForObl(c.Sect))
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Maps a foreign station's CQ zone to a SAMOVAR zone from 1 to 7; any CQ zone not listed,
    ''' including 0, maps to 7.
    ''' </summary>
    Friend Function ZoneForDX(ByRef c As Object) As Short
        ZoneForDX = 0
        Select Case c.Country.CQZone
            Case 14, 15
                ZoneForDX = 1
            Case 16, 20, 21
                ZoneForDX = 2
                ' CQ zone 21 is zone 2 only for the EK, 4J and 4L prefixes; every other country in
                ' CQ zone 21 is zone 3.
                If ((c.Country.CQZone = 21) And
                           (Not (c.CountryPrefix = "EK" Or
                                 c.CountryPrefix = "4J" Or
                                 c.CountryPrefix = "4L"))) Then
                    ZoneForDX = 3
                End If
            Case 17, 33, 34
                ZoneForDX = 3
            Case 22
                ZoneForDX = 4
            Case 23
                ZoneForDX = 5
            Case 24, 25, 26, 27
                ZoneForDX = 6
            Case Else
                ZoneForDX = 7
        End Select
    End Function

    ''' <summary>
    ''' Same mapping as ZoneForDX, applied to the operator's own country.
    ''' </summary>
    Friend Function MyZoneForDX() As Short
        MyZoneForDX = 0
        Select Case Station.MyCountry.CQZone
            Case 14, 15
                MyZoneForDX = 1
            Case 16, 20, 21
                MyZoneForDX = 2
                If Station.MyCountry.CQZone = 21 And
                      Not (Station.MyCountry.CountryPrefix = "EK" Or
                          Station.MyCountry.CountryPrefix = "4J" Or
                          Station.MyCountry.CountryPrefix = "4L") Then
                    MyZoneForDX = 3
                End If
            Case 17, 33, 34
                MyZoneForDX = 3
            Case 22
                MyZoneForDX = 4
            Case 23
                MyZoneForDX = 5
            Case 24, 25, 26, 27
                MyZoneForDX = 6
            Case Else
                MyZoneForDX = 7
        End Select
    End Function

    Friend Sub SetZoneFromDX(ByRef c As Object)
        If ("" <> "" And TypeName(c) = "Contact") Then
            If (Station.FocusWindowNr = 1) Then
                If Len(EntryWindow.Exchange1Text.Text) < 2 Then
                    EntryWindow.Exchange1Text.Text = CStr(ZoneForDX(c))
                End If
            Else
                If Len(AlleRelCommon.ForcedSO2RWindow().Exchange1Text.Text) < 2 Then
                    AlleRelCommon.ForcedSO2RWindow().Exchange1Text.Text = CStr(ZoneForDX(c))
                End If
            End If
        End If

    End Sub

    'Is my station Russian Federation based
    Friend Function IsMeRu() As Boolean
        Dim t As Boolean
        t = False
        ' The R1FJ and R1MV prefixes count as Russian here along with UA, UA2 and UA9.
        Select Case Station.MyCountry.CountryPrefix
            Case "UA", "UA2", "UA9", "R1FJ", "R1MV"
                t = True
        End Select
        Return t
    End Function

    'Is station Russian Federation based
    Friend Function IsRu(ByRef c As Object) As Boolean
        Dim t As Boolean
        t = False
        ' Uses the same five prefixes as IsMeRu, applied to the worked station.
        Select Case c.CountryPrefix
            Case "UA", "UA2", "UA9", "R1FJ", "R1MV"
                t = True
        End Select
        Return t
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    Friend Overrides Function ExchLookupQuery() As String
        ' Offers every OBLAST key from the lookup table as an exchange suggestion, the same table
        ' OblastFor queries.
        ExchLookupQuery = "Select Key from lookup where type = 'OBLAST'"
    End Function

    Friend Overrides Function SCPTextBoxName() As String
        Return "EXCHANGE1"
    End Function

End Class
End Namespace
