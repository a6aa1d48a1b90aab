' Scores and validates four VHF contests that share one exchange built from a serial number and a
' six-character locator: VHFREG1, VHFHGOB, VHFNAC and VHFHELV26. Every contest-specific decision
' branches on api.ContestName through IsNAC and IsVHFHELV, and VHFREG1 and VHFHGOB share the
' fallback branches. Locator entry is completed in two places. SpacePressed fills the text box
' while typing, and QsoErrorString rewrites the contact's GridSquare before the six-character and
' format checks run. Both use BigGrid to guess the two-letter field from the country prefix.
' ComputePoints scores a contact by kilometres to api.MyGridSquare. MultSqlString picks the
' multiplier key, and ComputeScore and ScoreSqlString combine points and multipliers per contest.
Namespace AlleRel.Net
Friend Class CVHFREG1 : Inherits IContest

    ''' <summary>
    ''' Returns "HELVETIA" only for the Helvetia contest, the same lookup name QsoErrorString passes
    ''' to ValidateViaLookup for cantons; the other contests get an empty string.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Dim tmp As String = ""
            If IsVHFHELV() Then tmp = "HELVETIA"
            Return tmp
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed
        ' Registers all four contest names handled here; IsNAC and IsVHFHELV later compare against
        ' the first argument of these calls, so renaming one breaks the branching.
        api.AddChgContest("VHFREG1", "VHF Region 1", "VHF-REG-1", "BOTH", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("VHFHGOB", "VHF HB OB", "VHF-HB-OB", "BOTH", 3, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("VHFNAC", "Nordic Amateur Radio - VHF Activity", "NAC", "BOTH", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("VHFHELV26", "VHF Helvetia 26", "VHF-HELVETIA-26", "BOTH", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        'No WARC
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        'No it isn't
        Return False
    End Function

    ''' <summary>
    ''' Only NAC (locator-field multiplier) and Helvetia (canton multiplier) count a multiplier; the
    ''' other two contests are scored on distance alone.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If IsNAC() Or IsVHFHELV() Then Return 1

        Return 0
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim pts As Integer
        pts = 0
        ' Grids of any length other than 4 or 6 score zero, so a contact is only scored once its
        ' locator has been completed.
        If Len(c.GridSquare) = 6 Or Len(c.GridSquare) = 4 Then
            ' A contact in the operator's own locator square would have zero distance, so it gets
            ' a fixed 1 point and "-" instead of a bearing.
            If c.GridSquare = api.MyGridSquare Then
                pts = 1
                c.MiscText = "-"
            Else
                ' The distance plus 0.5 is converted implicitly to Integer, so fractions are
                ' rounded up in most cases; e.g. 123.4 km becomes 123.9 and scores 124 points.
                pts = CDbl(c.KMDistance(api.MyGridSquare)) + 0.5
                ' The bearing from the station's own grid is rounded to whole degrees and
                ' zero-padded, e.g. 45.6 degrees is stored as "046".
                c.MiscText = Format(Math.Round(GridBearing(Station.GridSquare, c.GridSquare), 0), "000")
            End If
            If IsNAC() Then
                ' In NAC a contact that is not a multiplier has its Sect cleared, so only
                ' multiplier contacts keep the locator field that MultSqlString stored there.
                If Not CBool(c.IsMult) Then
                    c.Sect = ""
                End If
            End If
        End If
        Return pts
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        'Needs to return the Received CW Exch
        ' The serial is zero-padded to three digits, e.g. 7 and "JN47AB" give "007 JN47AB".
        RcvdExch = Format(c.NR, "000") & " " & c.GridSquare
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        'Need to return the Sent CW Exch
        ' The first five characters of the sent exchange setting are dropped and replaced by the
        ' padded serial.
        Return Format(c.SentNR, "000") & Mid$(api.ContestSentExch, 6)
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        Return

    End Sub
    Friend Overrides Function SectionADIFName() As String
        'ADIF name of the mult 1 field

        If IsVHFHELV() Then Return "COMMENT"

        Return "GRID"
    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        'return string that is used to get the number of mults
        Dim tempstr As String

        ' "EXIT" is returned whenever no multiplier condition applies: for VHFREG1 and VHFHGOB,
        ' for NAC without a section, and for non-HB or canton-less Helvetia contacts.
        MultSqlString = "EXIT"

        tempstr = ""
        Select Case True
            Case IsNAC()
                ' For NAC the multiplier is the four-character locator square, e.g. "JO59AB"
                ' stores "JO59" in Sect; shorter grids leave any existing Sect as it is.
                If Len(c.GridSquare) = 6 Then
                    c.Sect = Left$(c.GridSquare, 4)
                End If
                If c.Sect <> "" Then
                    ' Single quotes inside the section are doubled so the value stays inside the
                    ' SQL string literal.
                    tempstr = tempstr & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                    MultSqlString = tempstr
                End If
            Case IsVHFHELV()
                ' Only Swiss (HB) stations with a canton count toward the Helvetia multiplier.
                If c.Sect <> "" AndAlso c.CountryPrefix = "HB" Then
                    MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                End If

        End Select

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        'return string that is used to get the number of mults

        Return "EXIT"

    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        'return string that is used to get the number of mults

        Return "EXIT"

    End Function

    ''' <summary>
    ''' The checks run in order and the first Return wins. A missing serial is checked first, except
    ''' in NAC, where no serial is exchanged. A bad grid format only sets the message, so the later
    ''' canton check can still replace it.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""
        Dim tempstr As String
        tempstr = Mid$(Trim(c.GridSquare), 1, 2)
        Dim tempcountry As String
        tempcountry = c.Country.CountryPrefix
        Dim tempcsnosuffix As String
        tempcsnosuffix = Right(Trim(c.CallSign), 3)


        If c.NR = 0 And Not IsNAC() Then
            Return "Missing Serial Number!"
        End If
        ' A four-character entry whose first two characters are digits is treated as a square
        ' without its field, e.g. HB with "47AB" becomes "JN47AB". Points are recomputed from the
        ' completed grid and the operator is told about the prefix that was added.
        If Len(c.GridSquare) = 4 And IsNumeric(tempstr) Then
            c.GridSquare = BigGrid(tempcountry) & Trim(c.GridSquare)
            Dim DistToGo As Double
            DistToGo = c.KMDistance(api.MyGridSquare)
            c.Points = Math.Round(DistToGo + 0.5)
            MsgBox(Left(c.GridSquare, 2) & " added. Grid now: " & c.GridSquare, MsgBoxStyle.Critical, "Warning!")
        End If
        ' After that completion any grid that is still not six characters, such as "JN47", is
        ' rejected.
        If Len(c.GridSquare) <> 6 Then
            Return "6 character grid required!"
        End If
        If Not IsValidGridCheck(c.GridSquare, 6) Then
            QsoErrorString = "Wrong format grid. Format = AA##AA"
        End If
        If IsVHFHELV() Then
            If c.Country.CountryPrefix = "HB" Then
                ' Helvetia contacts from HB must carry a canton that the HELVETIA lookup accepts;
                ' an empty lookup result means the canton is missing or unknown.
                Dim tmpcanton As String = api.ValidateViaLookup("HELVETIA", c.Sect)
                If Len(tmpcanton) = 0 Then
                    Return "Missing/Invalid canton!!"
                End If
            End If
        End If

    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    ''' <summary>
    ''' Defines the log columns and widths per contest. NAC omits both serial columns, and NAC and
    ''' Helvetia add Section and the multiplier flag. These columns should stay in step with
    ''' FrameText and EntryWindowInfo.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim C As LogItems
        C = CObj_Renamed

        Select Case True
            Case IsNAC()
                C.Add(LogItem.LogItemNameType.Timestamp, 1500)
                C.Add(LogItem.LogItemNameType.CallSign, 1200)
                C.Add(LogItem.LogItemNameType.Frequency, 900)
                C.Add(LogItem.LogItemNameType.SentReport, 500)
                C.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                C.Add(LogItem.LogItemNameType.GridSquare, 1000)
                C.Add(LogItem.LogItemNameType.Section, 1000)
                C.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
                C.Add(LogItem.LogItemNameType.MiscText, 600)
                C.Add(LogItem.LogItemNameType.Points, 600)
            Case IsVHFHELV()
                C.Add(LogItem.LogItemNameType.Timestamp, 1500)
                C.Add(LogItem.LogItemNameType.CallSign, 1200)
                C.Add(LogItem.LogItemNameType.Frequency, 900)
                C.Add(LogItem.LogItemNameType.SentReport, 500)
                C.Add(LogItem.LogItemNameType.SentNR, 500)
                C.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                C.Add(LogItem.LogItemNameType.NR, 500)
                C.Add(LogItem.LogItemNameType.GridSquare, 1000)
                C.Add(LogItem.LogItemNameType.Section, 1000)
                C.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
                C.Add(LogItem.LogItemNameType.MiscText, 600)
                C.Add(LogItem.LogItemNameType.Points, 600)
            Case Else
                C.Add(LogItem.LogItemNameType.Timestamp, 1500)
                C.Add(LogItem.LogItemNameType.CallSign, 1200)
                C.Add(LogItem.LogItemNameType.Frequency, 900)
                C.Add(LogItem.LogItemNameType.SentReport, 500)
                C.Add(LogItem.LogItemNameType.SentNR, 500)
                C.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                C.Add(LogItem.LogItemNameType.NR, 500)
                C.Add(LogItem.LogItemNameType.GridSquare, 1000)
                C.Add(LogItem.LogItemNameType.MiscText, 600)
                C.Add(LogItem.LogItemNameType.Points, 600)
        End Select

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String


        Select Case True
            Case IsNAC()
                Return ("Snt      Rcv     Grid")
            Case IsVHFHELV()
                Return ("Snt      SntNR     Rcv     RcvNR      Grid               Canton")
            Case Else
                Return ("Snt    SntNR    Rcv   RcvNR     Grid")
        End Select

    End Function
    ''' <summary>
    ''' Entry fields follow the same per-contest split as LogInfo. Only Helvetia gets a section
    ''' (canton) field, and only NAC goes without serial fields.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim C As LogItems
        C = CObj_Renamed

        Select Case True
            Case IsNAC()
                C.Add(LogItem.LogItemNameType.SNTText, 600)
                C.Add(LogItem.LogItemNameType.RCVText, 600)
                C.Add(LogItem.LogItemNameType.GridSquareText, 1400)
            Case IsVHFHELV()
                C.Add(LogItem.LogItemNameType.SNTText, 420)
                C.Add(LogItem.LogItemNameType.SntNrText, 500)
                C.Add(LogItem.LogItemNameType.RCVText, 420)
                C.Add(LogItem.LogItemNameType.RcvNrText, 500)
                C.Add(LogItem.LogItemNameType.GridSquareText, 800)
                C.Add(LogItem.LogItemNameType.SectionText, 400)
            Case Else
                C.Add(LogItem.LogItemNameType.SNTText, 500)
                C.Add(LogItem.LogItemNameType.SntNrText, 600)
                C.Add(LogItem.LogItemNameType.RCVText, 500)
                C.Add(LogItem.LogItemNameType.RcvNrText, 600)
                C.Add(LogItem.LogItemNameType.GridSquareText, 1200)
        End Select
    End Sub


    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    ''' <summary>
    ''' Runs three locator completions, stopping at the first that applies. It recalls the call
    ''' history locator, fills in the field for a four-character numeric square, or pre-fills just
    ''' the guessed field when the grid is empty.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim tempstr As String
        tempstr = Mid$(Trim(c.GridSquare), 1, 2)
        Dim tempcountry As String
        tempcountry = c.Country.CountryPrefix
        Dim tempcsnosuffix As String
        tempcsnosuffix = Right(Trim(c.CallSign), 3)

        ' The history locator is only used when the two characters typed equal the guessed field
        ' for the country, so a deliberately different field is not overwritten.
        If Len(c.GridSquare) = 2 And Len(c.CallHist.Locator1) > 0 AndAlso c.GridSquare = BigGrid(tempcountry) Then
            GridSquareTextBox.Text = c.CallHist.Locator1
            Return
        End If
        If Len(c.GridSquare) = 4 And IsNumeric(tempstr) Then
            GridSquareTextBox.Text = BigGrid(tempcountry) & Trim(c.GridSquare)
            Dim DistToGo As Double
            DistToGo = c.KMDistance(api.MyGridSquare)
            ' Points are estimated here so the operator sees a distance while the contact is being
            ' entered.
            c.Points = Math.Round(DistToGo + 0.5)
            Return
        End If
        If Len(c.GridSquare) = 0 And Len(BigGrid(tempcountry)) > 0 Then
            GridSquareTextBox.Text = BigGrid(tempcountry)
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String
        ' The version string is built from Major, Minor and Revision; the build number is left
        ' out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 0
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        Return "#"
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        'This function return true if the callsign in C is workable.
        'This check applies to VHF REG1 Only.

        IsWorkable = True

        ' Only VHFREG1 restricts stations. Stations outside Europe and Africa whose prefix is in
        ' this list are marked not workable, and all other contacts stay workable.
        If api.ContestName = "VHFREG1" Then
            Select Case c.Country.Continent
                Case "EU", "AF"
                    'nothing to do
                Case Else
                    Select Case c.CountryPrefix
                        Case "EK", "A9", "ZC4", "4L", "YI", "4X", "JY", "9K", "OD", "JT", "A7", "UN", "A4", "YK", "EY", "TA", "EZ", "A6"
                            IsWorkable = False
                    End Select
            End Select

        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""

    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Return ""
    End Function
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Any date from Friday to the following Thursday maps to 22:00 on the Friday on or before
        ' it. Weekday with Saturday first gives 1 to 7, taken Mod 7, the date format drops the
        ' time, and 11/12 of a day is 22 hours. A Sunday gives weekday 2, so two days back plus 22 hours.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7) + (11 / 12))

    End Function
    ''' <summary>
    ''' Ends 1.5 days plus 6 hours (42 hours) after StartOfContest, e.g. a Friday 22:00 start ends
    ''' at 16:00 on Sunday.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + (1.5 + (6 / 24)))
    End Function
    ''' <summary>
    ''' Each multiplier counts once per band, matching MultiplierBands, which allows every VHF band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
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

    ''' <summary>
    ''' Helvetia multiplies the point total by the canton count. NAC adds 500 per locator-square
    ''' multiplier, e.g. 2000 points and 3 squares give 3500. VHFREG1 and VHFHGOB score points only.
    ''' ScoreSqlString must compute the same formulas.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If IsVHFHELV() Then
            Return CDec(PointTotal * Mult1Count)
        End If

        If IsNAC() Then
            Return CDec(PointTotal + Mult1Count * 500)
        End If

        Return CDec(PointTotal)


    End Function

    Friend Overrides Function ScoreSqlString() As String

        Dim tempPointstring As String = Nothing
        ' Produces the SQL equivalent of ComputeScore, summing the IsMultiplier1 flags as the
        ' multiplier count.
        Select Case True
            Case IsVHFHELV()
                tempPointstring = "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
            Case IsNAC()
                tempPointstring = "sum(IsMultiplier1) * 500 + sum(points) as TotalScore"
            Case Else
                tempPointstring = " Sum(Points) as TotalScore"

        End Select
        Return tempPointstring

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Select Case True
            Case IsVHFHELV()
                Return "Can"
            Case Else
                Return ""
        End Select

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Return ""

    End Function
    ''' <summary>
    ''' Builds one fixed-width printed log line per contact, padding each field to a set width with
    ''' Space. The serial columns are left out for NAC so the line matches the NAC header.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim PrintLine As String = ""

        PrintLine = PrintLine & Format(c.Timestamp, "yyyyMMdd")
        PrintLine = PrintLine & " " & Format(c.Timestamp, "HHmm")
        PrintLine = PrintLine & Space(12 - Len(Format(c.Freq, "0.00"))) & Format(c.Freq, "0.00")
        PrintLine = PrintLine & Space(5 - Len(c.Mode)) & c.Mode
        PrintLine = PrintLine & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
        PrintLine = PrintLine & Space(5 - Len(Left$(c.SNT, 3))) & Left$(c.SNT, 3)
        If Not IsNAC() Then

            ' Serials below 1000 get a leading space so they take up the same width as a
            ' four-digit serial.
            If c.SentNR < 1000 Then
                PrintLine = PrintLine & " " & Format(c.SentNR, "000")
            Else
                PrintLine = PrintLine & Format(c.SentNR, "0000")
            End If
        End If
        PrintLine = PrintLine & Space(7 - Len(Station.GridSquare)) & Station.GridSquare
        PrintLine = PrintLine & "  " & c.CallSign & Space(15 - Len(c.CallSign))
        PrintLine = PrintLine & Space(5 - Len(Left$(c.RCV, 3))) & Left$(c.RCV, 3)

        If Not IsNAC() Then
            PrintLine = PrintLine & " " & Format(c.NR, "000")
        End If
        PrintLine = PrintLine & " " & c.GridSquare & Space(7 - Len(Left$(c.GridSquare, 6)))

        ' The multiplier column (section or canton) is printed only for multiplier contacts; other
        ' contacts get blanks of the same width so later columns stay aligned.
        If IsNAC() Or IsVHFHELV() Then
            If c.IsMultiplier1 Then
                PrintLine = PrintLine & Space(5 - Len(c.Sect)) & c.Sect
            Else
                PrintLine = PrintLine & Space(5)
            End If
        End If

        PrintLine = PrintLine & Space(5 - Len(CStr(c.Points))) & c.Points
        ' A contact with zero points is labelled DUPE. ComputePoints also gives zero to a grid
        ' that is neither 4 nor 6 characters, so that case carries the label too.
        If c.Points = 0 Then PrintLine = PrintLine & " DUPE"
        PrintLine = PrintLine & " " & Trim(c.Comment)

        Return PrintLine

    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return True

    End Function
    Friend Overrides Function GenericPrintStringHeader() As String

        Select Case True
            Case IsNAC()
                Return "Date     Time    Freq     Mode MyCall        Exch        Call             Exch        Mult  Pts Comment"
            Case IsVHFHELV()
                Return "Date     Time    Freq     Mode MyCall         Rst Nr Grid    Call              RST Nr Grid     Mult Pts Comment"
            Case Else
                Return "Date     Time    Freq     Mode MyCall        Snt Exchange    Call             Rcvd Exchange   Pts Comment"
        End Select

    End Function
    Friend Overrides Function MultiplierBands() As Short

        'Return a bit mask of valid bands.  BIT 0 = 160, BIT1 = 80 ... Bit 10 = 4 meters
        Return kAllVHFBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)


    End Sub

    ''' <summary>
    ''' Guesses the two-letter locator field for a country prefix. Prefixes not listed fall back to
    ''' the field of the station's own grid, and an empty own grid gives an empty result.
    ''' </summary>
    Friend Function BigGrid(ByRef prefix As String) As String
        Dim buf As String
        Dim myfield1 As String
        myfield1 = Mid$(Trim(Station.GridSquare), 1, 2)

        Select Case prefix
            Case "TF"
                buf = "HP"
            Case "EA8"
                buf = "IL"
            Case "CN", "CU"
                buf = "IM"
            Case "EA", "CT", "GJ", "GU"
                buf = "IN"
            Case "EI", "G", "GD", "GI", "GM", "GW"
                buf = "IO"
            Case "EA6"
                buf = "JM"
            Case "F", "HB", "HB0", "I", "IS", "LX", "OE", "OK", "S5", "TK", "T9", "YU", "9A"
                buf = "JN"
            Case "DL", "ON", "OZ", "PA", "SP", "UA2"
                buf = "JO"
                ' Germany spans two fields, so a DL station is placed in JN when the operator's
                ' own grid is in JN, and in JO otherwise.
                If prefix = "DL" And myfield1 = "JN" Then buf = "JN"
            Case "LA"
                buf = "JP"
            Case "OD", "SV", "TA", "3V", "5A", "5B", "4X", "7X"
                buf = "KM"
            Case "ER", "HA", "LZ", "OM", "YO", "UA", "UR", "ZA", "4N"
                buf = "KN"
            Case Else
                buf = myfield1
        End Select
        Return buf
    End Function

    ''' <summary>
    ''' Reports whether a prefix is plausible for a two-letter field. The lists are wider than
    ''' BigGrid's single guess, e.g. "EA" passes for IM, IN, JM and JN. A field that is not listed
    ''' accepts any prefix.
    ''' </summary>
    Friend Function CheckCountryBigGrid(ByRef BigGrid As String, ByRef prefix As String) As Boolean

        CheckCountryBigGrid = False

        Select Case BigGrid
            Case "HP"
                Select Case prefix
                    Case "TF"
                        CheckCountryBigGrid = True
                End Select

            Case "IL"
                Select Case prefix
                    Case "EA8"
                        CheckCountryBigGrid = True
                End Select

            Case "IM"
                Select Case prefix
                    Case "CN", "CT", "CU", "EA", "EA9", "ZB"
                        CheckCountryBigGrid = True
                End Select

            Case "IN"
                Select Case prefix
                    Case "EA", "CT", "F", "GJ", "GU"
                        CheckCountryBigGrid = True
                End Select

            Case "IO"
                Select Case prefix
                    Case "EI", "G", "GD", "GI", "GM", "GW"
                        CheckCountryBigGrid = True
                End Select

            Case "IP"
                Select Case prefix
                    Case "GM", "TF"
                        CheckCountryBigGrid = True
                End Select

            Case "JM"
                Select Case prefix
                    Case "EA", "EA6", "I", "IS", "IT9", "SV", "9H"
                        CheckCountryBigGrid = True
                End Select

            Case "JN"
                Select Case prefix
                    Case "DL", "EA", "EA6", "F", "HA", "HB", "HB0", "HV", "I", "IS", "LX", "OE", "OK", "OM", "ON", "SP", "S5", "TK", "T7", "T9", "YU", "ZA", "1A", "3A", "4U1I", "9A"
                        CheckCountryBigGrid = True
                End Select

            Case "JO"
                Select Case prefix
                    Case "DL", "F", "G", "LA", "LX", "OK", "ON", "OZ", "PA", "SM", "SP", "S5", "UA2"
                        CheckCountryBigGrid = True
                End Select


            Case "JP"
                Select Case prefix
                    Case "GM", "LA", "OH0", "SM"
                        CheckCountryBigGrid = True
                End Select

            Case "KM"
                Select Case prefix
                    Case "OD", "SV", "SV5", "SV9", "3V", "TA", "5A", "5B", "4X", "7X"
                        CheckCountryBigGrid = True
                End Select

            Case "KN"
                Select Case prefix
                    Case "ER", "HA", "LZ", "OM", "SP", "SV", "YO", "YU", "UA", "UA2", "UR", "ZA", "Z3", "4N"
                        CheckCountryBigGrid = True
                End Select

            Case Else
                CheckCountryBigGrid = True

        End Select
    End Function

    ''' <summary>
    ''' NAC is identified solely by the registered contest name "VHFNAC".
    ''' </summary>
    Friend Function IsNAC() As Boolean
        Return api.ContestName = "VHFNAC"
    End Function

    ''' <summary>
    ''' Helvetia is identified solely by the registered contest name "VHFHELV26".
    ''' </summary>
    Friend Function IsVHFHELV() As Boolean
        Return api.ContestName = "VHFHELV26"
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        'Nothing special to do
        Return
    End Sub

End Class
End Namespace
