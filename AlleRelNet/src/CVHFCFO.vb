' Registers two VHF distance contests with the host API, scores each contact by its kilometre
' distance from the operator's grid, and counts grid squares as the single multiplier once per
' band. Initialize must run first, because nearly every method reads the api it stores.
' SpacePressed and QsoErrorString complete partial locators with BigGrid, which maps a country
' prefix to a two-letter field. ComputePoints, MultSqlString and ComputeScore then feed the
' totals. LogInfo, GenericPrintString and its header choose their columns by contest name through
' IsVHFCFO and IsVHFDZCUP.
Imports System.Data.SQLite

Namespace AlleRel.Net
Class CVHFCFO
    Inherits IContest
    '
    '*******************************************************
    '              Functions common to all contest plugins
    '*******************************************************
    '
    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ""
        End Get
    End Property
    '
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' api is stored here, and the contest-name tests, grid lookups and sent-exchange text all
        ' read it later, so Initialize must come before any of them.
        api = interface_Renamed

        ' IsVHFCFO and IsVHFDZCUP compare api.ContestName against the first argument of these two
        ' calls, so those keys must stay in step with the checks there.
        api.AddChgContest("VHFCFO", "VHF CFO", "VHF-CFO", "BOTH", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("VHFDZCUP", "VHF UA1DZ CUP", "VHF-DZCUP", "BOTH", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")

        UsesDigitalTimeRoutine = False
    End Sub
    '
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function
    '
    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function
    '
    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function
    '
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function
    '
    Friend Overrides Function Nummults() As Short
        Return 1
    End Function
    '
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        '*******************************************************
        ' Called by UpdateTotals 
        ' Return number of points for this contact. 
        '*******************************************************
        Dim r As Integer = 0

        ' Only 4- or 6-character grids score; any other length, empty included, leaves r at 0,
        ' which GenericPrintString later prints as DUPE.
        If Len(c.GridSquare) = 6 Or Len(c.GridSquare) = 4 Then
            ' A contact in the operator's own grid gets a flat 1 point instead of a zero distance,
            ' and MiscText shows "-" because no bearing exists.
            If c.GridSquare = api.MyGridSquare Then
                r = 1
                c.MiscText = "-"

            Else
                ' Adding 0.5 before CInt pushes most fractions upward: 123.4 km becomes 123.9 and
                ' then 124 points.
                r = CInt(CDbl(c.KMDistance(api.MyGridSquare)) + 0.5)
                ' MiscText holds the bearing from Station.GridSquare in whole degrees, zero-padded
                ' to three digits, so 45.6 degrees becomes "046".
                c.MiscText = Format(System.Math.Round(GridBearing(Station.GridSquare, c.GridSquare), 0), "000")
            End If


        End If

        Return r
    End Function
    '
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        '*******************************************************
        ' Called by UpdateTotals 
        '*******************************************************
        Return Format(c.NR, "000") & " " & c.GridSquare
    End Function
    '
    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' The sent exchange is the serial as at least three digits, followed by ContestSentExch
        ' with its first five characters dropped; serial 7 gives "007" plus that tail.
        Return Format(c.SentNR, "000") & Mid(api.ContestSentExch(), 6)
    End Function
    '
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        '*******************************************************
        ' Called by UpdateTotals 
        '*******************************************************
    End Sub
    '
    Friend Overrides Function SectionADIFName() As String
        ' The multiplier square is exported under the ADIF field GRID.
        Return "GRID"
    End Function
    '
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' r stays "EXIT" when no section can be derived, the same value MultSqlString2 and
        ' MultSqlString3 always return.
        Dim r As String = "EXIT"
        Dim s As String = ""

        ' A 6-character locator is cut to its first four characters, so "KN34AB" gives Sect
        ' "KN34"; a 4-character grid leaves any existing Sect unchanged.
        If Len(c.GridSquare) = 6 Then
            c.Sect = Left(c.GridSquare, 4)
        End If

        If c.Sect <> "" Then
            ' Doubling single quotes keeps the value a valid SQL literal; the result is a
            ' condition such as Sect = 'KN34'.
            s = s & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            r = s
        End If
        Return r
    End Function
    '
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function
    '
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function
    '
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim r As String = ""
        Dim s As String
        Dim t As String
        Dim u As String
        '    'Returns "" if it is OK to log this QSO, otherwise an error string

        s = Mid(Trim(c.GridSquare), 1, 2)

        ' The country prefix selects the field letters that BigGrid prepends to a digits-only
        ' grid.
        t = c.Country.CountryPrefix
        u = Right(Trim(c.Callsign), 3)

        ' A zero serial is rejected before any grid check is made.
        If c.NR = 0 Then
            r = "Missing Serial Number!"
        Else
            ' A four-character grid whose first two characters are numeric is treated as a locator
            ' missing its field, so a TF station entering "3456" becomes "HP3456".
            If Len(c.GridSquare) = 4 And IsNumeric(s) Then
                c.GridSquare = BigGrid(t) & Trim(c.GridSquare)
                ' After completion the distance is taken from the extended grid and stored in
                ' Points, rounded the same way as in ComputePoints.
                Dim distance As Double = c.KMDistance(api.MyGridSquare)
                c.Points = (Math.Round(distance + 0.5))
                ' The operator is told which field was added before validation continues.
                MsgBox(Left(c.GridSquare, 2) & " added. Grid now: " & c.GridSquare, MsgBoxStyle.Critical, "Warning!")

            End If


            ' Only a full 6-character locator passes; if BigGrid returned "" the grid stays at
            ' four characters and this message results. IsValidGridCheck then enforces the AA##AA
            ' pattern.
            If Len(c.GridSquare) <> 6 Then
                r = "6 character grid required!"
            ElseIf Not IsValidGridCheck(c.GridSquare, 6) Then
                r = "Wrong format grid. Format = AA##AA"

            End If
        End If


        Return r
    End Function
    '
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function
    '
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed
        '*******************************************************
        ' Called in Log Window Load 
        ' Fill CObj with Strings saying what is to be output
        ' in each column.
        '*******************************************************

        Select Case True

            ' Select Case True runs the first branch whose contest test holds; if neither holds,
            ' no columns are added.
            Case IsVHFCFO()


                ' VHFCFO shows MiscText, the bearing or "-" set by ComputePoints.
                [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
                [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
                [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
                [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
                [CObj].Add(LogItem.LogItemNameType.SentNR, 500)
                [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
                [CObj].Add(LogItem.LogItemNameType.NR, 500)
                [CObj].Add(LogItem.LogItemNameType.GridSquare, 1000)
                [CObj].Add(LogItem.LogItemNameType.MiscText, 600)
                [CObj].Add(LogItem.LogItemNameType.Points, 600)

            ' VHF UA1DZ CUP replaces the bearing column with Section, the square set by
            ' MultSqlString, and the multiplier flag.
            Case IsVHFDZCUP()


                [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
                [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
                [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
                [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
                [CObj].Add(LogItem.LogItemNameType.SentNR, 500)
                [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
                [CObj].Add(LogItem.LogItemNameType.NR, 500)
                [CObj].Add(LogItem.LogItemNameType.GridSquare, 1000)
                [CObj].Add(LogItem.LogItemNameType.Section, 1000)
                [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
                [CObj].Add(LogItem.LogItemNameType.Points, 600)


        End Select
    End Sub
    '
    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' This header labels the entry fields that EntryWindowInfo adds, in the same order.
        Return "Snt    SntNR    Rcv   RcvNR     Grid"
    End Function
    '
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed
        '*******************************************************
        ' Called in on Log Window Load 
        ' Fill CObj with Strings saying what is to be output
        ' in each column.
        '*******************************************************
        [CObj].Add(LogItem.LogItemNameType.SNTText, 500)
        [CObj].Add(LogItem.LogItemNameType.SntNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 500)
        [CObj].Add(LogItem.LogItemNameType.RcvNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.GridSquareText, 1200)

    End Sub
    '
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    '
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim s As String
        Dim t As String
        Dim u As String

        ' s holds the first two typed characters; the numeric test below separates a digits-only
        ' entry from one that already has field letters.
        s = Mid(Trim(c.GridSquare), 1, 2)

        t = c.Country.CountryPrefix
        u = Right(Trim(c.Callsign), 3)

        ' When only the two field letters are typed and they match the country's default field,
        ' the stored call-history locator replaces them, provided history has one.
        If Len(c.GridSquare) = 2 And Len(c.CallHist.Locator1) > 0 Then
            If c.GridSquare = BigGrid(t) Then
                GridSquareTextBox.Text = c.CallHist.Locator1
            End If

        ElseIf Len(c.GridSquare) = 4 And IsNumeric(s) Then

            ' The same completion as in QsoErrorString, but written to the text box; Points gets
            ' the rounded-up distance.
            GridSquareTextBox.Text = BigGrid(t) & Trim(c.GridSquare)
            Dim distance As Double = c.KMDistance(api.MyGridSquare)
            c.Points = (Math.Round(distance + 0.5))


        ElseIf Len(c.GridSquare) = 0 And Len(BigGrid(t)) > 0 Then
            ' An empty grid is pre-filled with the country's field letters, so the operator types
            ' only the rest; an empty BigGrid result leaves it blank.
            GridSquareTextBox.Text = BigGrid(t)

        End If
    End Sub
    '
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub
    '
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    '
    Friend Overrides Function Version() As String
        ' The version string joins the assembly's major, minor and revision numbers and leaves out
        ' the build number.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    '
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function
    '
    Friend Overrides Function CabrilloFormat() As Short
        '*******************************************************
        ' Return 3 for format  #: EXCH EXCH CALL
        ' Return 2 for format ## EXCH CALL EXCH  (ARRL_VHF)
        ' Return 1 for format ## EXCH CALL EXCH
        ' Return 0 for format  # EXCH CALL EXCH
        ' EXCH is always "rst #"
        ' computed by ContestSentExch
        '*******************************************************
        Return 0
    End Function
    '
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        '*******************************************************
        ' Return the default contest exchange for contacts in the
        ' Country ci.
        ' Must handle the case that ci is Nothing.
        '*******************************************************
        Return "#"
    End Function
    '
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function
    '
    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function
    '
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function
    '
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        '*******************************************************
        ' Return the UTC date & time of the start of the contest 
        ' which contains dte.  
        '*******************************************************
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7) + 22.0 / 24)
    End Function
    '
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        '*******************************************************
        ' Return the UTC date & time of the end of the contest 
        ' which contained dte.  
        '*******************************************************
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 42.0 / 24)
    End Function
    '
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Each multiplier counts once per band, so a square worked on two bands counts twice.
        Return MultPer.Onceperband
    End Function
    '
    Friend Overrides Function MinimumOffTime() As Short
        'Return 6 for no off time.
        Return 0
    End Function
    '
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function
    '
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    '
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        'this routine gets called in updatetotals
        'and sets the mults and total points.
        ' Score is distance points times worked squares. For example, 5000 points with 12 squares
        ' gives 60000, and no squares gives 0.
        Return PointTotal * Mult1Count
    End Function
    '
    Friend Overrides Function ScoreSummaryMultNames() As String
        ' "Grd" labels the single multiplier in the score summary.
        Return "Grd"
    End Function
    '
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        'for Cabrillo export.
        Return ""
    End Function
    '
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim r As String
        Dim s As String = ""

        ' Builds one fixed-column line; Space(n - Len(x)) pads a value to width n, right-aligned
        ' when the padding comes first.
        s = s & Format(c.Timestamp, "yyyyMMdd")
        s = s & " " & Format(c.Timestamp, "HHmm")
        ' Frequency is right-aligned in 12 columns with two decimals.
        s = s & Space(12 - Len(Format(c.Freq, "0.00"))) & Format(c.Freq, "0.00")
        s = s & Space(5 - Len(c.Mode)) & c.Mode
        ' The own call is left-aligned in a 12-character column.
        s = s & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
        ' Reports are cut to three characters and right-aligned in five.
        s = s & Space(5 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        ' Serials below 1000 get a leading space plus three digits, so 7 gives " 007" and 1234
        ' gives "1234", both four wide.
        If c.SentNR < 1000 Then
            s = s & " " & Format(c.SentNR, "000")
        Else
            s = s & Format(c.SentNR, "0000")
        End If

        ' The operator's grid is right-aligned in seven columns.
        s = s & Space(7 - Len(Station.GridSquare)) & Station.GridSquare
        s = s & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        s = s & Space(5 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        s = s & " " & Format(c.NR, "000")

        ' Padding is counted from the first six characters of the grid, so a 6-character grid is
        ' followed by a single space.
        s = s & " " & c.GridSquare & Space(7 - Len(Left(c.GridSquare, 6)))
        ' For the two known contests the square is shown only for multiplier contacts; otherwise
        ' five blanks keep the later columns aligned.
        If IsVHFCFO() Or IsVHFDZCUP() Then
            If c.IsMultiplier1 Then
                s = s & Space(5 - Len(c.Sect)) & c.Sect
            Else
                s = s & Space(5)
            End If


        End If
        ' Points are right-aligned in five; zero points adds DUPE, which also covers contacts that
        ' ComputePoints scored 0 for a bad grid length.
        s = s & Space(5 - Len(CStr(c.Points))) & c.Points
        If c.Points = 0 Then
            s = s & " DUPE"
        End If


        s = s & " " & Trim(c.Comment)

        r = s

        Return r
    End Function
    '
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' QSO serial numbers run separately on each band.
        Return True
    End Function
    '
    Friend Overrides Function GenericPrintStringHeader() As String
        Dim r As String
        'This lines up with GenericPrintString 
        'and makes a nice header for a test print out so you can tell what is what.
        'Don't make any changes to GenericPrintString without updating this too.
        Select Case True

            ' Each header must line up with the columns GenericPrintString writes; any other
            ' contest name gets an empty header.
            Case IsVHFCFO


                r = "Date     Time    Freq     Mode MyCall        Snt Exchange    Call             Rcvd Exchange   Pts Comment"

            Case IsVHFDZCUP

                r = "Date     Time    Freq     Mode MyCall         Rst Nr Grid    Call              RST Nr Grid     Mult Pts Comment"


            Case Else
                r = ""

        End Select
        Return r
    End Function
    '
    Friend Overrides Function MultiplierBands() As Short
        ' Multipliers are tracked on the bands grouped by kAllVHFBands.
        Return kAllVHFBands
    End Function
    '
    Public Sub New()
        MyBase.New()
    End Sub

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Function BigGrid(ByRef prefix As String) As String
        Dim r As String
        ' s is the operator's own field, used as the fallback for unlisted prefixes and as the
        ' reference for DL.
        Dim s As String = Mid(Trim(Station.GridSquare), 1, 2)
        ' Maps a country prefix to a single two-letter field for that country, for example "G" to
        ' "IO" or "LA" to "JP".
        Select Case prefix
            Case "TF"
                r = "HP"
            Case "EA8"


                r = "IL"

            Case "CN", "CU"
                r = "IM"

            Case "EA", "CT", "GJ", "GU"
                r = "IN"


            Case "EI", "G", "GD", "GI", "GM", "GW"
                r = "IO"

            Case "EA6"
                r = "JM"

            Case "F", "HB", "HB0", "I", "IS", "LX", "OE", "OK"
                r = "JN"

                ' Serbia "YU", "ES", and Belgrade "YT"
            Case "S5", "TK", "T9", "YU", "9A"
                r = "JN"


            Case "DL", "ON", "OZ", "PA", "SP", "UA2"
                r = "JO"
                ' DL defaults to JO, but when the operator's own field is JN, DL stations are
                ' given JN as well.
                If prefix = "DL" And s = "JN" Then
                    r = "JN"

                    ' Kalingrad, Oblast 
                End If

            Case "LA"
                r = "JP"
            Case "OD", "SV", "TA", "3V", "5A", "5B", "4X", "7X"
                r = "KM"
            Case "ER", "HA", "LZ", "OM", "YO", "UA", "UR", "ZA", "4N"
                        r = "KN"
            ' An unlisted prefix returns the operator's own field, so with a station grid of KN34
            ' it gives "KN"; an empty station grid gives "".
            Case Else
                r = s
        End Select
        Return r
    End Function
    ''' <summary>
    ''' Answers whether a field is plausible for a prefix; one prefix can appear under several
    ''' fields (EA under IM, IN, JM and JN), so this is broader than BigGrid's single answer.
    ''' </summary>
    Friend Function CheckCountryBigGrid(ByRef BigGrid As String, ByRef prefix As String) As Boolean
        Dim r As Boolean = False
        Select Case BigGrid


            Case "HP"
                Select Case prefix
                    Case "TF"
                        r = True

                End Select

            Case "IL"
                Select Case prefix
                    Case "EA8"
                        r = True
                End Select

            Case "IM"
                Select Case prefix
                    Case "CN", "CT", "CU", "EA", "EA9", "ZB"
                        r = True
                End Select

            Case "IN"
                Select Case prefix
                    Case "EA", "CT", "F", "GJ", "GU"
                        r = True
                End Select

            Case "IO"
                Select Case prefix
                    Case "EI", "G", "GD", "GI", "GM", "GW"
                        r = True
                End Select

            Case "IP" 'GM
                Select Case prefix
                    Case "GM", "TF"
                        r = True
                End Select


            Case "JM" 'EA7
                Select Case prefix
                    Case "EA", "EA6", "I", "IS", "IT9", "SV", "9H"
                        r = True
                End Select

            Case "JN"
                Select Case prefix
                    Case "DL", "EA", "EA6", "F", "HA", "HB", "HB0", "HV", "I", "IS", "LX", "OE", "OK", "OM", "ON", "SP", "S5", "TK", "T7", "T9"

                        r = True

                        ' Serbia "YU", "ES", and Belgrade "YT"
                    Case "YU", "9A"

                        r = True
                    Case "ZA" 'EG again
                        r = True
                    Case "1A", "3A", "4U1I"
                        r = True

                End Select

            Case "JO"
                Select Case prefix
                    Case "DL", "F", "G", "LA", "LX", "OK", "ON", "OZ", "PA", "SM", "SP", "UA2", "S5"


                        ' Kalingrad, Oblast 
                        r = True
                End Select

            Case "JP"
                Select Case prefix
                    Case "GM", "LA", "OH0", "SM"
                        r = True
                End Select

            Case "KM"
                Select Case prefix
                    Case "OD", "SV", "SV5", "SV9", "TA", "3V", "5A", "5B", "4X", "7X"
                        r = True
                End Select

            Case "KN"
                Select Case prefix
                    Case "ER", "HA", "LZ", "OM", "SP", "SV", "YO", "YU", "UA", "UA2", "UR", "ZA", "Z3", "4N"
                        r = True
                End Select

            ' Fields not listed accept any prefix, so only the fields named above restrict
            ' anything.
            Case Else
                r = True
        End Select
        Return r

    End Function

    Friend Function IsVHFCFO() As Boolean
        ' The comparison uses the registration key given in Initialize, not the display name.
        Return api.ContestName = "VHFCFO"
    End Function
    Friend Function IsVHFDZCUP() As Boolean
        Return api.ContestName = "VHFDZCUP"
    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)


    End Sub

End Class
End Namespace
