' Defines one plug-in class that serves a family of general logging modes and a few RSGB club and
' mini-test contests. Initialize stores the host API and registers every contest name. After that,
' each other member asks the IsDX, IsSat, IsRSGBCLUB and related predicates which contest is
' active, so all the per-contest rules sit in one class. The host calls these members to get
' scoring, multiplier SQL, validation, entry and log columns, and the Cabrillo and print layouts.
' The class keeps only the api reference and the last satellite name between calls.
Namespace AlleRel.Net
Class CDx
    Inherits IContest
    ''' <summary>
    ''' Holds the satellite name last accepted or typed in the satellite mode, so QsoErrorString and
    ''' SpacePressed can carry it from one QSO to the next.
    ''' </summary>
    Friend LastSatName As String

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Tells the host to use its "Section" multiplier window for every contest in this class.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Section"
        End Get
    End Property
    ''' <summary>
    ''' Must run before any other member, because every Is* predicate reads api.ContestName through
    ''' the api field set here.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        ' Each call registers or updates one contest with the host, and the fourth argument gives
        ' its mode ("Both", "CW" or "SSB"). The general and VHF modes pass "CountryPrefix" as the
        ' first multiplier field, RSGB Club passes "Sect" twice, the mini tests pass "Sect" once,
        ' and the Affiliated Societies contests pass none.
        api.AddChgContest("DX", "General Logging", "DX", "Both", 3, "CountryPrefix", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("DXSerial", "General Serial", "DXSerial", "Both", 3, "CountryPrefix", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("DXPedition", "DXPedition", "DXPEDITION", "Both", 3, "CountryPrefix", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("DXSatellit", "DXSatellite", "DXSATELLITE", "Both", 3, "CountryPrefix", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("VHFDX", "General VHF logging", "VHFDX", "Both", 3, "CountryPrefix", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("VHFSerial", "VHF Serial logging", "VHFSerial", "Both", 3, "CountryPrefix", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("RSGBAFS-C", "RSGB Affiliated Societies Contest - CW", "RSGB-AFS-CW", "CW", 3, "N/A", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("RSGBAFS-S", "RSGB Affiliated Societies Contest - SSB", "RSGB-AFS-SSB", "SSB", 3, "N/A", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("RSGBCLUB", "RSGB Club Calls", "RSGB-CLUB-CALLS", "Both", 3, "Sect", "Sect", "N/A", 32000, 1, "3.0")
        api.AddChgContest("MiniTestCW", "Mini Test CW", "Mini-Test-CW", "CW", 3, "Sect", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("MINITEST40", "Mini Test CW/SSB", "MINITEST-40", "Both", 3, "Sect", "N/A", "N/A", 32000, 1, "3.0")
        api.AddChgContest("MINITEST80", "Mini Test CW/SSB", "MINITEST-80", "Both", 3, "Sect", "N/A", "N/A", 32000, 1, "3.0")
        ' Sets a flag on the shared AlleRelCommon state that stays False while this plug-in is
        ' loaded.
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    ''' <summary>
    ''' Returns True only for DX, DXpedition, RSGB Club and the two RSGB Affiliated Societies
    ''' contests; every other contest keeps the False set first.
    ''' </summary>
    Friend Overrides Function SelfSpotAllowed() As Boolean
        SelfSpotAllowed = False
        Select Case True
            ' Select Case True with a comma list matches when any of these predicates is True.
            Case IsDX(), IsDXped(), IsRSGBCLUB(), IsRSGBAFS()
                SelfSpotAllowed = True
        End Select
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = True
    End Function
    Friend Overrides Function ZoneType() As String
        ZoneType = "CQ"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    ''' <summary>
    ''' Matches the multiplier setup: the Affiliated Societies contests have none, RSGB Club has two
    ''' (club members and club HQs, see MultSqlString and MultSqlString2), and all others have one.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If IsRSGBAFS() Then
            Nummults = 0
        ElseIf IsRSGBCLUB() Then
            Nummults = 2
        Else
            Nummults = 1
        End If
    End Function

    ''' <summary>
    ''' Returns the points for one QSO and may also rewrite c.MiscText as a side effect,
    ''' upper-casing the club name in RSGB Club or storing a bearing in VHF modes.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim f As Double
        Select Case True
            ' Each Affiliated Societies QSO is worth a flat 1 point.
            Case IsRSGBAFS()
                ComputePoints = 1
            Case IsRSGBCLUB()
                ComputePoints = 3

                ' Only stations whose own country is in the RSGB prefix list score in RSGB Club;
                ' any other station gets 0 for every QSO.
                If IsMeRSGB() = False Then
                    ComputePoints = 0
                Else
                    ' With the base of 3: a club HQ gives 3+25 = 28, or 3+50 = 53 when the club
                    ' name is RSGB; a club member gives 3+5 = 8; "N" or any other code stays at 3.
                    ' Both the short and the long codes are accepted here, so scoring works before
                    ' or after QsoErrorString normalizes them.
                    Select Case c.Exchange1
                        Case "H", "HQ"
                            If SharedCode.UCase(c.MiscText) = "RSGB" Then
                                ComputePoints = ComputePoints + 50
                            Else
                                ComputePoints = ComputePoints + 25
                            End If
                            c.MiscText = SharedCode.UCase(c.MiscText)
                        Case "C", "CM"
                            ComputePoints = ComputePoints + 5
                            c.MiscText = SharedCode.UCase(c.MiscText)
                    End Select
                End If
            Case Else
                ComputePoints = 1
                ' The VHF test uses the current contest's Name prefix, not the Is* predicates, so
                ' any contest named from "VHF" scores by distance.
                If Left(AlleRelCommon.Station.CurrentContest.Name, 3) = "VHF" Then
                    ' Distance in km from my grid. It is computed first and then overridden when
                    ' both grids are identical.
                    f = c.KMDistance(api.MyGridSquare)
                    If c.GridSquare = api.MyGridSquare Then 'Same grid, can't get bearing so treat as 1km
                        f = 1
                    End If

                    ' Adding 0.5 before CInt rounds a positive distance to the nearest km. For
                    ' example, 123.6 km becomes CInt(124.1) = 124 points, and the same-grid case
                    ' gives CInt(1.5) = 2.
                    ComputePoints = CInt(f + 0.5)
                    ' A bearing is only stored for six-character grids. It is rounded to whole
                    ' degrees and zero-padded, so 45.6 degrees becomes "046", and it replaces
                    ' whatever MiscText held.
                    If Len(c.GridSquare) = 6 Then
                        c.MiscText = Format(Math.Round(CDbl(AlleRelCommon.GridBearing(AlleRelCommon.Station.GridSquare, c.GridSquare)), 0), "000")
                    End If
                End If
        End Select
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch
    End Function

    ''' <summary>
    ''' The mini tests export no ADIF section field, while every other contest maps the section to
    ''' the ARRL_SECT tag.
    ''' </summary>
    Friend Overrides Function SectionADIFName() As String
        If IsMiniTestCW() Then
            SectionADIFName = ""
        Else
            SectionADIFName = "ARRL_SECT"
        End If
    End Function
    ''' <summary>
    ''' Returns a SQL WHERE fragment that the host uses to find earlier QSOs counting for the same
    ''' first multiplier. An empty string means this QSO adds no first multiplier.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = ""
        If IsRSGBAFS() Then
            ' Returns the literal "EXIT" rather than a filter, which matches Nummults returning 0
            ' for these contests.
            MultSqlString = "EXIT"
        ElseIf IsMiniTestCW() Then
            ' When AlleRelCommon.suffix finds a non-empty suffix in the call, the call sign itself
            ' replaces MiscText, and the filter then matches on that call.
            If Len(AlleRelCommon.suffix(c.CallSign)) > 0 Then c.MiscText = c.CallSign
            ' Single quotes are doubled so the value stays one SQL string literal; for example
            ' O'NEIL becomes 'O''NEIL'.
            MultSqlString = "MiscText = '" & Replace(CStr(c.MiscText), "'", "''") & "'"
        ElseIf IsRSGBCLUB() Then
            ' Only club-member QSOs ("C") form the first multiplier, keyed by club name, so each
            ' club counts once as a member multiplier. HQ QSOs are handled by MultSqlString2.
            If c.Exchange1 = "C" Then
                MultSqlString = "MiscText = '" & Replace(CStr(c.MiscText), "'", "''") & "' and exchange1 = '" & "C" & "'"
            End If
        Else
            ' For the general and VHF modes, each country counts once per mode. Both values are
            ' inserted without quote doubling.
            MultSqlString = "CountryPrefix = '" & c.CountryPrefix & "' and mode = '" & c.Mode & "'"
        End If
    End Function

    ''' <summary>
    ''' Supplies the second RSGB Club multiplier: each club HQ ("H") counts once by club name. For
    ''' all other contests and status codes it returns an empty string.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = ""
        If IsRSGBCLUB() Then
            If c.Exchange1 = "H" Then
                MultSqlString2 = "MiscText = '" & Replace(CStr(c.MiscText), "'", "''") & "' and exchange1 = '" & "H" & "'"
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns an error message for the host to show, or an empty string when the QSO is
    ''' acceptable. For RSGB Club it also rewrites c.Exchange1 in place.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If IsRSGBCLUB() = True Then
            ' Normalizes the long status codes to one letter, so MultSqlString, MultSqlString2 and
            ' CabrilloString only need to test H, C and N.
            If c.Exchange1 = "HQ" Then c.Exchange1 = "H"
            If c.Exchange1 = "CM" Then c.Exchange1 = "C"
            If c.Exchange1 = "NC" Then c.Exchange1 = "N"
            Select Case Trim(c.Exchange1)
                Case "H", "C"
                    ' The length-4 test alone decides the result: an empty club name and names of
                    ' any other length both fail.
                    If Len(c.MiscText) = 0 Or Len(c.MiscText) <> 4 Then
                        QsoErrorString = "Club must be entered (4 letters)"
                    End If
                Case "N"
                ' Any status other than H, C or N ends validation at once, so the satellite and
                ' grid checks below are skipped.
                Case Else
                    QsoErrorString = "Must be H, HQ, C, CM, N or NC (CLUB HQ, CLUB MEMBER or NO CLUB)"
                    Exit Function
            End Select
        End If

        ' In the satellite mode, Exchange1 is the satellite name. A non-empty value is remembered
        ' for SpacePressed to prefill the next QSO.
        If IsSat() Then
            If Len(c.Exchange1) = 0 Then
                QsoErrorString = "Need Satellite Name"
                Exit Function
            Else
                LastSatName = c.Exchange1
            End If
        End If

        ' A missing grid is allowed. Four- and six-character grids are checked by api.IsValidGrid,
        ' and any other length fails with the four-character range message.
        If IsSat() Or IsVHFDX() Or IsVHFSerial() Then
            Select Case Len(c.GridSquare)
                Case 0
                    Exit Function
                Case 4
                    If api.IsValidGrid(c.GridSquare, 4) Then Exit Function
                    QsoErrorString = "Grid range is: AA00 - RR99"
                    Exit Function
                Case 6
                    If api.IsValidGrid(c.GridSquare, 6) Then Exit Function
                    QsoErrorString = "Grid range is: AA00AA - RR99XX"
                    Exit Function
                Case Else
                    QsoErrorString = "Grid range is: AA00 - RR99"
            End Select

        End If
    End Function

    ''' <summary>
    ''' Builds the columns of the logged-QSO window. Each Add takes a field and a column width, and
    ''' columns appear in the order they are added. Timestamp, call, frequency and mode come first
    ''' for every contest, then the fields of the active contest follow.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim li As LogItems = CObj_Renamed

        'Define headers and widths in the info window
        li.Add(LogItem.LogItemNameType.Timestamp, 1500)

        li.Add(LogItem.LogItemNameType.CallSign, 1200)
        li.Add(LogItem.LogItemNameType.Frequency, 900)
        li.Add(LogItem.LogItemNameType.Mode, 500)

        Select Case True
            Case IsDX()
                li.Add(LogItem.LogItemNameType.SentReport, 500)
                li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                li.Add(LogItem.LogItemNameType.CountryPrefix, 500)
                li.Add(LogItem.LogItemNameType.opname, 700)
                li.Add(LogItem.LogItemNameType.Comment, 1200)

            Case IsDXped()
                li.Add(LogItem.LogItemNameType.SentReport, 500)
                li.Add(LogItem.LogItemNameType.ReceiveReport, 500)

            Case IsSat()
                li.Add(LogItem.LogItemNameType.CountryPrefix, 500)
                li.Add(LogItem.LogItemNameType.GridSquare, 800)
                li.Add(LogItem.LogItemNameType.Exchange1, 1000)

            Case IsDXSerial()
                li.Add(LogItem.LogItemNameType.SentReport, 500)
                li.Add(LogItem.LogItemNameType.SentNR, 500)
                li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                li.Add(LogItem.LogItemNameType.NR, 500)
                li.Add(LogItem.LogItemNameType.Comment, 1200)

            Case IsVHFDX()
                li.Add(LogItem.LogItemNameType.SentReport, 500)
                li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                li.Add(LogItem.LogItemNameType.GridSquare, 800)
                li.Add(LogItem.LogItemNameType.Comment, 1300)
                li.Add(LogItem.LogItemNameType.MiscText, 600)
                li.Add(LogItem.LogItemNameType.Points, 600)

            Case IsVHFSerial()
                li.Add(LogItem.LogItemNameType.SentReport, 500)
                li.Add(LogItem.LogItemNameType.SentNR, 500)
                li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                li.Add(LogItem.LogItemNameType.NR, 500)
                li.Add(LogItem.LogItemNameType.GridSquare, 800)
                li.Add(LogItem.LogItemNameType.Comment, 1200)
                li.Add(LogItem.LogItemNameType.Points, 600)

            Case IsRSGBAFS()
                li.Add(LogItem.LogItemNameType.SentReport, 500)
                li.Add(LogItem.LogItemNameType.SentNR, 500)
                li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                li.Add(LogItem.LogItemNameType.NR, 500)
                li.Add(LogItem.LogItemNameType.Points, 600)

            ' RSGB Club also shows the two multiplier flags, matching the two multipliers from
            ' Nummults.
            Case IsRSGBCLUB()
                li.Add(LogItem.LogItemNameType.SentReport, 500)
                li.Add(LogItem.LogItemNameType.SentNR, 500)
                li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                li.Add(LogItem.LogItemNameType.NR, 500)
                li.Add(LogItem.LogItemNameType.Exchange1, 500)
                li.Add(LogItem.LogItemNameType.MiscText, 800)
                li.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
                li.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
                li.Add(LogItem.LogItemNameType.Points, 400)

            ' IsMiniTestCW is True for all three mini tests, so this layout serves the CW, 40 m
            ' and 80 m versions alike.
            Case IsMiniTestCW()
                li.Add(LogItem.LogItemNameType.SentReport, 500)
                li.Add(LogItem.LogItemNameType.SentNR, 500)
                li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                li.Add(LogItem.LogItemNameType.NR, 500)
                li.Add(LogItem.LogItemNameType.Points, 600)
        End Select
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        'This function returns a string containing the text to be displayed
        'in the panel between the entry window and the logged QSO's
        Dim ft As String = "Unknown Costest"
        ' The label widths and order follow the entry fields that EntryWindowInfo adds for the
        ' same contest. A contest matched by no case keeps the default text.
        Select Case True
            Case IsDX()
                ft = "Snt    Rcv     Name      Comment"
            Case IsDXped()
                ft = "Snt      Rcv"
            Case IsSat()
                ft = "Grid                   Satellite"
            Case IsDXSerial()
                ft = "Snt      SentNR    Rcv  RcvdNr     Comment"
            Case IsVHFDX()
                ft = "Snt     Rcv     Grid                Comment"
            Case IsVHFSerial()
                ft = "Snt      SentNR   Rcv    RcvdNr       Grid"
            Case IsRSGBAFS()
                ft = "Snt      SentNR    Rcv  RcvdNr"
            Case IsRSGBCLUB()
                ft = "Snt     SentNR    Rcv  RcvdNr   Status   Club name"
            Case IsMiniTestCW()
                ft = "Snt      SentNR    Rcv  RcvdNr"
        End Select
        FrameText = ft
    End Function


    ''' <summary>
    ''' Adds the entry fields of the active contest, with their widths, in the order the operator
    ''' types them.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        'Define header items as well as the length.
        Dim ei As LogItems = CObj_Renamed

        Select Case True
            Case IsDX()
                ei.Add(LogItem.LogItemNameType.SNTText, 450)
                ei.Add(LogItem.LogItemNameType.RCVText, 450)
                ei.Add(LogItem.LogItemNameType.NameText, 750)
                ei.Add(LogItem.LogItemNameType.CommentText, 1600)
            Case IsDXped()
                ei.Add(LogItem.LogItemNameType.SNTText, 500)
                ei.Add(LogItem.LogItemNameType.RCVText, 500)
            Case IsSat()
                ei.Add(LogItem.LogItemNameType.GridSquareText, 1000)
                ei.Add(LogItem.LogItemNameType.Exchange1Text, 1000)
            Case IsDXSerial()
                ei.Add(LogItem.LogItemNameType.SNTText, 500)
                ei.Add(LogItem.LogItemNameType.SntNrText, 700)
                ei.Add(LogItem.LogItemNameType.RCVText, 500)
                ei.Add(LogItem.LogItemNameType.RcvNrText, 700)
                ei.Add(LogItem.LogItemNameType.CommentText, 1200)
            Case IsVHFDX()
                ei.Add(LogItem.LogItemNameType.SNTText, 450)
                ei.Add(LogItem.LogItemNameType.RCVText, 450)
                ei.Add(LogItem.LogItemNameType.GridSquareText, 1000)
                ei.Add(LogItem.LogItemNameType.CommentText, 1300)
            Case IsVHFSerial()
                ei.Add(LogItem.LogItemNameType.SNTText, 450)
                ei.Add(LogItem.LogItemNameType.SntNrText, 650)
                ei.Add(LogItem.LogItemNameType.RCVText, 450)
                ei.Add(LogItem.LogItemNameType.RcvNrText, 650)
                ei.Add(LogItem.LogItemNameType.GridSquareText, 1050)
            Case IsRSGBAFS()
                ei.Add(LogItem.LogItemNameType.SNTText, 500)
                ei.Add(LogItem.LogItemNameType.SntNrText, 700)
                ei.Add(LogItem.LogItemNameType.RCVText, 500)
                ei.Add(LogItem.LogItemNameType.RcvNrText, 700)
            Case IsRSGBCLUB()
                ei.Add(LogItem.LogItemNameType.SNTText, 400)
                ei.Add(LogItem.LogItemNameType.SntNrText, 450)
                ei.Add(LogItem.LogItemNameType.RCVText, 400)
                ei.Add(LogItem.LogItemNameType.RcvNrText, 450)
                ' RSGB Club takes the status code (H, HQ, C, CM, N or NC) in Exchange1 and the
                ' four-letter club name in MiscText, which QsoErrorString then checks.
                ei.Add(LogItem.LogItemNameType.Exchange1Text, 350)
                ei.Add(LogItem.LogItemNameType.MiscText, 1000)
            Case IsMiniTestCW()
                ei.Add(LogItem.LogItemNameType.SNTText, 500)
                ei.Add(LogItem.LogItemNameType.SntNrText, 700)
                ei.Add(LogItem.LogItemNameType.RCVText, 500)
                ei.Add(LogItem.LogItemNameType.RcvNrText, 700)
                ' In the mini tests, dupe checking is reset with a fixed argument only while
                ' AlleRelCommon.ResetDupesTime still holds its initial placeholder value. After a
                ' reset has set that value, the call is skipped.
                If AlleRelCommon.ResetDupesTime = #1/1/1900# Then _
                My.Forms.EntryWindow.ResetDupes("0000/10")
        End Select
    End Sub

    ''' <summary>
    ''' Only the satellite mode acts here. An empty exchange box is filled with the last satellite
    ''' name, and a typed name becomes the new remembered one, so one satellite carries across QSOs.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If IsSat() Then
            If Len(ExchTextBox.text) = 0 Then
                ExchTextBox.Text = LastSatName
            Else
                LastSatName = ExchTextBox.Text
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        ' A received serial of 0 is treated as "none yet", so only a non-zero NR from an earlier
        ' contact prefills the exchange box in the DX Serial mode.
        If IsDXSerial() And c.NR <> 0 Then ExchTextBox.Text = CStr(c.NR)
    End Sub

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function
    ''' <summary>
    ''' Returns the default sent-exchange text. RSGB stations in RSGB Club get "# CM AAAA" to match
    ''' the member-status entry format, non-RSGB stations and the mini tests get "#", and every
    ''' other contest gets an empty string.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = ""
        If IsRSGBCLUB() Then
            If IsMeRSGB() Then
                DefaultContestExchange = "# CM AAAA"
            Else
                DefaultContestExchange = "#"
            End If
        ElseIf IsMiniTestCW() Then
            ' Return leaves the function here with "#", which has the same effect as assigning the
            ' result.
            Return "#"
        End If

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    ''' <summary>
    ''' By default a multiplier counts once per band. In a MIXED-mode entry it counts once per band
    ''' and mode, except in RSGB Club, where it stays once per band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.OncePerBand
        If api.Mode = "MIXED" Then
            IsMultPer = MultPer.OncePerBandAndMode
            If IsRSGBCLUB() Then
                IsMultPer = MultPer.Onceperband
            End If
        End If
    End Function

    ''' <summary>
    ''' DX, the VHF modes and the RSGB contests score points only, with no multipliers. For DX
    ''' Serial, DXpedition, satellite and the mini tests, points are multiplied by the sum of all
    ''' multiplier counts; for example, 120 points with 15+0+0 multipliers gives 1800.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If IsDX() OrElse IsVHFDX() OrElse IsVHFSerial() OrElse IsRSGBAFS() OrElse IsRSGBCLUB() Then
            ComputeScore = PointTotal
        Else
            ComputeScore = CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
        End If
    End Function

    ''' <summary>
    ''' An empty name hides the multiplier column in the score summary for VHF, Affiliated Societies
    ''' and Club; every other contest labels it "Mlt".
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String
        If IsVHFDX() OrElse IsVHFSerial() OrElse IsRSGBAFS() Then
            ScoreSummaryMultNames = ""
        ElseIf IsRSGBCLUB() Then
            ScoreSummaryMultNames = ""
        Else
            ScoreSummaryMultNames = "Mlt"
        End If
    End Function

    ''' <summary>
    ''' Builds the contest-specific part of a Cabrillo QSO line as fixed-width fields. Each field is
    ''' padded by api.StrPad to the given width, starting with my call in 13 columns.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = api.StrPad(api.MyCall, 13)
        Select Case True
            Case IsDX()
                CabrilloString = CabrilloString & api.StrPad(c.SNT, 4)
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.RCV, 4)
                CabrilloString = CabrilloString & api.StrPad(c.name, 10)
                CabrilloString = CabrilloString & api.StrPad(c.Comment, 40)
            Case IsDXped()
                CabrilloString = CabrilloString & api.StrPad(c.SNT, 4)
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.RCV, 4)
            Case IsSat()
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.GridSquare, 7)
                CabrilloString = CabrilloString & api.StrPad(c.Exchange1, 7)

            Case IsDXSerial()
                CabrilloString = CabrilloString & api.StrPad(c.SNT, 4)
                ' Serials are zero-padded to three digits, so 7 becomes "007", and then padded to
                ' four columns.
                CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.RCV, 4)
                CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)
                CabrilloString = CabrilloString & api.StrPad(c.Comment, 40)
            Case IsVHFDX()
                CabrilloString = CabrilloString & api.StrPad(c.SNT, 4)
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.RCV, 4)
                CabrilloString = CabrilloString & api.StrPad(c.GridSquare, 7)
                CabrilloString = CabrilloString & api.StrPad(c.Comment, 40)

            Case IsVHFSerial()
                CabrilloString = CabrilloString & api.StrPad(c.SNT, 4)
                CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
                ' When the last space-separated token of the sent exchange is neither "001" nor
                ' "#", an extra 8-column field is added. It holds as many trailing characters of
                ' the sent exchange as the first token's length plus one.
                If AlleRelCommon.LastToken(api.ContestSentExch(), " ") <> "001" And AlleRelCommon.LastToken(api.ContestSentExch(), " ") <> "#" Then CabrilloString = CabrilloString & api.StrPad(Right(api.ContestSentExch(), Len(AlleRelCommon.FirstToken(api.ContestSentExch(), " ")) + 1), 8)
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.RCV, 4)
                CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)
                CabrilloString = CabrilloString & api.StrPad(c.GridSquare, 7)
            Case IsRSGBAFS()
                ' The RSGB contests use 3-column report fields, where the other modes use 4.
                CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
                CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
                CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)
            Case IsRSGBCLUB()
                CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
                CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
                CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)
                ' The one-letter status is written out as HQ, CM or NC padded to five columns,
                ' followed by the club name, or by dashes when there is no club. Any other
                ' Exchange1 value adds nothing to the line.
                Select Case c.Exchange1
                    Case "H"
                        CabrilloString = CabrilloString & "HQ   "
                        CabrilloString = CabrilloString & api.StrPad(c.MiscText, 5)

                    Case "C"
                        CabrilloString = CabrilloString & "CM   "
                        CabrilloString = CabrilloString & api.StrPad(c.MiscText, 5)

                    Case "N"
                        CabrilloString = CabrilloString & "NC   "
                        CabrilloString = CabrilloString & "----"

                End Select
            Case IsMiniTestCW()
                CabrilloString = CabrilloString & api.StrPad(c.SNT, 4)
                CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
                CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
                CabrilloString = CabrilloString & api.StrPad(c.RCV, 4)
                CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)

        End Select

    End Function

    ''' <summary>
    ''' Builds one fixed-width printed log line: date, time, frequency right-aligned in 9 columns,
    ''' mode cut or padded to 4, and my call padded to 12, followed by the contest fields.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim printstring As String = ""
        GenericPrintString = ""
        ' Column padding uses Space(width - Len(value)). A value longer than its column, such as a
        ' call over 15 characters, gives Space a negative count, which throws. The catch then
        ' reports the error and the function returns an empty string instead of a partial line.
        Try
            printstring = printstring & Format(c.Timestamp, "yyyyMMdd")
            printstring = printstring & " " & Format(c.Timestamp, "HHmm")
            printstring = printstring & Space(9 - AlleRelCommon.Min(Len(Format(c.Freq, "0.0")), 9)) & Format(c.Freq, "0.0")
            printstring = printstring & " " & Left(c.Mode & Space(4), 4)
            printstring = printstring & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))

            Select Case True
                Case IsDX()
                    ' The report is cut to 3 characters and right-aligned in 4 columns; "59"
                    ' becomes "  59".
                    printstring = printstring & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                    printstring = printstring & " " & c.name & Space(7 - Len(Left(c.name, 6)))
                    printstring = printstring & " " & c.Comment & Space(12 - Len(Left(c.Comment, 11)))
                Case IsDXped()
                    printstring = printstring & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                Case IsSat()
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & " " & c.GridSquare & Space(7 - Len(Left(c.GridSquare, 6)))
                    printstring = printstring & " " & c.Exchange1 & Space(7 - Len(Left(c.Exchange1, 6)))
                Case IsDXSerial()
                    printstring = printstring & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                    printstring = printstring & "  " & Format(c.SentNR, "000")
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                    printstring = printstring & "  " & Format(c.NR, "000")
                    printstring = printstring & " " & c.Comment & Space(12 - Len(Left(c.Comment, 11)))
                Case IsVHFDX()
                    printstring = printstring & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                    printstring = printstring & " " & c.GridSquare & Space(7 - Len(Left(c.GridSquare, 6)))
                    ' Points are right-aligned in 5 columns. For VHF modes they hold the rounded
                    ' distance from ComputePoints, which matches the "Km" header column.
                    printstring = printstring & Space(5 - Len(CStr(c.Points))) & c.Points
                    printstring = printstring & " " & c.Comment & Space(12 - Len(Left(c.Comment, 11)))
                Case IsVHFSerial()
                    printstring = printstring & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                    printstring = printstring & "  " & Format(c.SentNR, "000")
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                    printstring = printstring & "  " & Format(c.NR, "000")
                    printstring = printstring & "  " & c.GridSquare & Space(7 - Len(Left(c.GridSquare, 6)))
                    printstring = printstring & Space(5 - Len(CStr(c.Points))) & c.Points
                    printstring = printstring & " " & c.Comment & Space(12 - Len(Left(c.Comment, 11)))
                Case IsRSGBAFS()
                    printstring = printstring & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                    printstring = printstring & "  " & Format(c.SentNR, "000")
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                    printstring = printstring & "  " & Format(c.NR, "000")
                Case IsRSGBCLUB()
                    printstring = printstring & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                    printstring = printstring & "  " & Format(c.SentNR, "000")
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                    printstring = printstring & "  " & Format(c.NR, "000")
                    ' Prints the status as CLUB, MEMBER or NONE, then the club name padded to 30
                    ' columns. A QSO with no club prints a dash run instead of a name.
                    Select Case c.Exchange1
                        Case "H"
                            printstring = printstring & "  CLUB   "
                            printstring = printstring & c.MiscText & Space(30 - Len(Left(c.MiscText, 30)))
                        Case "C"
                            printstring = printstring & "  MEMBER "
                            printstring = printstring & c.MiscText & Space(30 - Len(Left(c.MiscText, 30)))
                        Case "N"
                            printstring = printstring & "  NONE   "
                            printstring = printstring & "--------------------------"
                    End Select

                Case IsMiniTestCW()
                    printstring = printstring & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                    printstring = printstring & "  " & Format(c.SentNR, "000")
                    printstring = printstring & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                    printstring = printstring & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                    printstring = printstring & "  " & Format(c.NR, "000")
            End Select

            GenericPrintString = printstring
        Catch Ex As Exception
            SharedCode.HandleError(Ex, "", "", "")
        End Try

    End Function

    ''' <summary>
    ''' Returns the column header for GenericPrintString's lines. An unmatched contest gets an empty
    ''' header.
    ''' </summary>
    Friend Overrides Function GenericPrintStringHeader() As String
        Dim printstring As String = ""
        Select Case True
            Case IsDX()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall       " & "RST " & " Call            " & "RST " & "Name                  " & "Comment"
            Case IsSat()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall        " & "Call            " & "Grid    " & "Satellite"
            Case IsDXSerial()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall       " & "RST  " & "Snt  " & "Call            " & "RST  " & "Rcvd    Comment"
            Case IsVHFDX()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall       " & "RST " & " Call            " & "RST " & "Grid      Km Comment"
            Case IsVHFSerial()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall       " & "RST  " & "Snt  " & "Call            " & "RST  " & "Rcvd Grid      Km Comment"
            Case IsDXped()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall       " & "RST  " & "Call            " & "RST"
            Case IsRSGBAFS()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall       " & "RST  " & "Snt  " & "Call            " & "RST  " & "Rcvd"
            Case IsRSGBCLUB()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall       " & "RST  " & "Snt  " & "Call            " & "RST  " & "Rcvd"
            Case IsMiniTestCW()
                printstring = "Date     " & "Time   " & "Freq   " & "Mode " & "MyCall       " & "RST  " & "Snt  " & "Call            " & "RST  " & "Rcvd"
        End Select

        GenericPrintStringHeader = printstring
    End Function
    ''' <summary>
    ''' All the Is* predicates compare api.ContestName with fixed upper-case names. Because the
    ''' names differ, at most one predicate is True, and the Select Case True blocks can list them
    ''' in any order.
    ''' </summary>
    Friend Function IsDX() As Boolean
        IsDX = api.ContestName = "DX"
    End Function
    Friend Function IsSat() As Boolean
        IsSat = api.ContestName = "DXSATELLIT"
    End Function
    Friend Function IsDXSerial() As Boolean
        IsDXSerial = api.ContestName = "DXSERIAL"
    End Function
    Friend Function IsVHFDX() As Boolean
        IsVHFDX = api.ContestName = "VHFDX"
    End Function
    Friend Function IsVHFSerial() As Boolean
        IsVHFSerial = api.ContestName = "VHFSERIAL"
    End Function
    Friend Function IsDXped() As Boolean
        IsDXped = api.ContestName = "DXPEDITION"
    End Function
    Friend Function IsRSGBAFS() As Boolean
        ' Both the CW and the SSB Affiliated Societies contests share one set of rules.
        IsRSGBAFS = api.ContestName = "RSGBAFS-C" Or api.ContestName = "RSGBAFS-S"
    End Function
    Friend Function IsRSGBCLUB() As Boolean
        IsRSGBCLUB = api.ContestName = "RSGBCLUB"
    End Function
    Friend Function IsMiniTestCW() As Boolean
        ' All three mini tests share the same rules, so every "MiniTestCW" branch also applies to
        ' the 40 m and 80 m versions.
        IsMiniTestCW = api.ContestName = "MINITESTCW" Or api.ContestName = "MINITEST40" Or api.ContestName = "MINITEST80"
    End Function
    ''' <summary>
    ''' True when the contacted station's country prefix is one of the same eight prefixes that
    ''' IsMeRSGB checks for my own station.
    ''' </summary>
    Friend Function IsRSGB(ByRef c As Object) As Boolean
        IsRSGB = False
        Select Case c.Country.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsRSGB = True
        End Select
    End Function

    ''' <summary>
    ''' Decides from my own station's country whether RSGB Club QSOs score at all and which default
    ''' exchange is offered.
    ''' </summary>
    Friend Function IsMeRSGB() As Boolean
        IsMeRSGB = False
        Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsMeRSGB = True
        End Select
    End Function
    ''' <summary>
    ''' The year is shown in the log only for the DX, satellite and VHF DX modes.
    ''' </summary>
    Friend Overrides Function IsShowYearInLog() As Boolean
        Return IsDX() Or IsSat() Or IsVHFDX()
    End Function
End Class
End Namespace
