' Scores and formats a contest in which each contact exchanges a serial number and a
' latitude/longitude position. The class overrides IContest hooks. Initialize stores the plug-in
' API and registers the contest. Later calls read the station's own sent coordinates through that
' API. ComputePoints turns the gap between sent and received coordinates into points, or into the
' codes 1 and 2 for bad received or sent coordinates; QsoErrorString converts those codes into
' messages and clears them. The score is the sum of points with no multipliers, and the Cabrillo
' and printed log lines use fixed-width columns.
Namespace AlleRel.Net
Friend Class CRAEM
    Inherits IContest

    ' implement all contest rules that are specific for a contest
    ' to create a library for a new contest open a new VS Class Library project in the solution
    ' change the class name and cut and paste the code from here into your project
    ' change the cabrillo name and test against your log checker

    ' these are global variables for the plug-in
    Dim api As ContestPlugInAPI
    Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Keeps the API reference in api. ComputePoints, CabrilloString and GenericPrintString read
    ''' the sent exchange and station data through it, so Initialize must run before any of them.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        ' AddChgContest is called to define this contest 
        ' and to add it if it doesn't exist in the Contest file
        api.AddChgContest("RAEM", "RAEM (E.T.Krenkel contest)", "RAEM", "CW", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")

        ' we do not use the win-test.net time routine to handle the digits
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

    ''' <summary>
    ''' Passes the sent exchange through unchanged, only converted to a string.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 0
    End Function

    ''' <summary>
    ''' Serials are zero-padded to at least three digits, so 7 becomes "007" while 1234 stays
    ''' "1234".
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Format(c.SentNR, "000")
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        Return Format(c.NR, "000")
    End Function

    ''' <summary>
    ''' Returns 0 when the received text is shorter than four characters, 1 when the received
    ''' coordinates fail to parse or are out of range, and 2 when the sent coordinates do. Any
    ''' scored contact gets at least 50, so the codes 1 and 2 never collide with a real score.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim GridSquare As String
        Dim CharCode As Short
        Dim EastWest As String
        Dim NorthSouth As String
        Dim seenBefore As String
        Dim NorthSouthCh As String
        Dim latitudeOut As Short
        Dim latitude As Short
        Dim longitude As Short
        Dim longitudeOut As Short
        Dim NorthSouthChIdx As Short
        Dim LatNoComma As String
        Dim EastWestCh As String
        Dim i As Short
        Dim NewExchange As String
        Dim NumChars As Short
        Dim SentCoordinates As String

        seenBefore = ""
        ComputePoints = 0

        ' The received form is latitude digits, then N or S, then longitude digits, with W or O as
        ' the last character, e.g. "55N37O".
        If Len(c.Exchange1) >= 4 Then
            If Mid(c.Exchange1, Len(c.Exchange1), 1) <> "W" And Mid(c.Exchange1, Len(c.Exchange1), 1) <> "O" Then
                ComputePoints = 1
                Exit Function
            End If
            NumChars = 0
            ' The scan keeps the last N or S in the string, so NumChars marks the position where
            ' the latitude ends.
            For i = 1 To Len(c.Exchange1)

                CharCode = Asc(Mid(c.Exchange1, i, 1))
                If CharCode = 78 Or CharCode = 83 Then

                    seenBefore = Chr(CharCode)
                    NumChars = i
                End If
            Next
            If seenBefore <> "N" And seenBefore <> "S" Then
                ComputePoints = 1
                Exit Function
            End If
            ' For "55N37O", NumChars is 3, the latitude is Val("55") = 55, and the longitude is
            ' Val of the two characters between N and the final letter, 37.
            NewExchange = c.Exchange1
            If NumChars = 0 Then
                Exit Function
            Else
                ' first extract Latitude 
                latitudeOut = Val(Mid(c.Exchange1, 1, NumChars - 1))
                If latitudeOut > 90 Then
                    ComputePoints = 1
                    Exit Function
                End If
                ' not find if W or E was given 
                NorthSouthCh = Mid(c.Exchange1, NumChars, 1)

                ' then extract Longitude W or E for remainder of string 
                longitudeOut = Val(Mid(c.Exchange1, NumChars + 1, Len(c.Exchange1) - NumChars - 1))
                If longitudeOut > 180 Then
                    ComputePoints = 1
                    Exit Function
                End If
                EastWestCh = Mid(c.Exchange1, Len(c.Exchange1), 1)
            End If
            LatNoComma = Mid(c.Exchange1, Len(c.Exchange1), 1)
            NorthSouthChIdx = 0
            ' The sent coordinates are the last space-separated token of the contest's sent
            ' exchange, so in "001 12N34W" only "12N34W" is parsed.
            SentCoordinates = Trim(UCase(LastToken(api.ContestSentExch, " ")))
            ' Probes positions 2, 3 and 4 for the first non-digit, which allows one to three
            ' latitude digits; for "12N34W", position 3 holds N, so NorthSouthChIdx becomes 3.
            If Not IsNumeric(Mid(SentCoordinates, 2, 1)) Then
                NorthSouthChIdx = 2
                NorthSouth = Mid(SentCoordinates, 2, 1)
            End If
            If NorthSouthChIdx = 0 AndAlso Not IsNumeric(Mid(SentCoordinates, 3, 1)) Then
                NorthSouthChIdx = 3
                NorthSouth = Mid(SentCoordinates, 3, 1)
            End If
            If NorthSouthChIdx = 0 AndAlso Not IsNumeric(Mid(SentCoordinates, 4, 1)) Then
                NorthSouthChIdx = 4
                NorthSouth = Mid(SentCoordinates, 4, 1)
            End If
            ' If none of those positions held a letter, or the text before the letter is not
            ' numeric, the sent coordinates are reported as invalid with code 2.
            If NorthSouthChIdx = 0 OrElse Not IsNumeric(Microsoft.VisualBasic.Left(SentCoordinates, NorthSouthChIdx - 1)) Then
                ComputePoints = 2
                Exit Function
            End If
            latitude = CShort(Microsoft.VisualBasic.Left(SentCoordinates, NorthSouthChIdx - 1))
            If latitude > 90 Then
                ComputePoints = 2
                Exit Function
            End If
            NorthSouth = Mid(SentCoordinates, NorthSouthChIdx, 1)
            If NorthSouth <> "N" And NorthSouth <> "S" Then
                ComputePoints = 2
                Exit Function
            End If

            ' Takes everything between the hemisphere letter and the final letter, e.g. "34" in
            ' "12N34W".
            longitude = CShort(Mid(SentCoordinates, NorthSouthChIdx + 1, Len(SentCoordinates) - NorthSouthChIdx - 1))

            If longitude > 180 Then
                ComputePoints = 2
                Exit Function
            End If
            EastWest = Mid(SentCoordinates, Len(SentCoordinates), 1)

            If EastWest <> "O" And EastWest <> "W" Then
                ComputePoints = 2
                Exit Function
            End If
            GridSquare = Mid(SentCoordinates, Len(SentCoordinates), 1)
            ' Longitude gap: in the same hemisphere the two values subtract, and across
            ' hemispheres they add. A sum over 180 is taken the short way round, so 170W and 20O
            ' give 190, which becomes 170.
            If EastWestCh = EastWest Then
                ComputePoints = Math.Abs(longitudeOut - longitude)
                If ComputePoints > 180 Then
                    ComputePoints = ComputePoints - 180
                End If
            Else
                ComputePoints = Math.Abs(longitudeOut + longitude)
                If ComputePoints > 180 Then
                    ComputePoints = (360 - ComputePoints)
                End If
            End If

            ' The latitude gap follows the same rule without wrapping: the same letter subtracts
            ' and opposite letters add, so 10N and 5S give 15.
            If NorthSouthCh = NorthSouth Then
                ComputePoints = ComputePoints + Math.Abs(latitudeOut - latitude)
            Else
                ComputePoints = ComputePoints + Math.Abs(latitudeOut + latitude)

            End If

            ' Worked example: received "55N37O" against sent "52N13O" gives 24 + 3 + 50 = 77.
            ' Received "70N30W" against "52N13O" gives 43 + 18 + 50, plus 100 because 70 lies
            ' beyond 66, for a total of 211.
            ComputePoints = ComputePoints + 50
            If latitudeOut > 66 Or latitudeOut < -66 Then

                ComputePoints = ComputePoints + 100
            End If
            ' A contact whose callsign is exactly RAEM earns a further 300 points.
            If c.Callsign = "RAEM" Then


                ComputePoints = ComputePoints + 300

            End If
        End If
        Exit Function


    End Function

    Friend Overrides Function SectionADIFName() As String
        Return ""
    End Function

    ''' <summary>
    ''' The three mult queries all return "EXIT" and Nummults reports zero, so this contest defines
    ''' no multipliers.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"

    End Function

    ''' <summary>
    ''' Codes 1 and 2 left by ComputePoints become messages here, and the points are reset to 0, so
    ''' a flagged contact adds nothing to the summed score. The coordinate checks run before the
    ''' serial check, so only one message is returned.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        ' this function should just focus on erros that are visible from within a QSO
        Dim ErrStr As String
        ErrStr = ""
        If c.Points = 1 Then
            c.Points = 0
            Return "Invalid Received Coordinates"
        End If
        If c.Points = 2 Then
            c.Points = 0
            Return "Invalid Sent Coordinates used"
        End If
        ' A serial of 0, one longer than four characters, or a non-numeric one is rejected;
        ' returning the empty ErrStr means no error.
        If c.NR = 0 Or Len(CStr(c.NR)) > 4 Or Not IsNumeric(c.NR) Then
            Return "Missing/Invalid Serial Number"
        End If

        Return ErrStr
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    ''' <summary>
    ''' The coordinates must stay the last token, because ComputePoints and both log outputs read
    ''' the sent coordinates from the final space-separated token.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "001 12N34W"
    End Function


    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt-Nr     Rcv-Nr    Coordinates"
    End Function

    ''' <summary>
    ''' Adds the log columns in display order, each with its width.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim Citems As LogItems
        Citems = CObj_Renamed

        Citems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        Citems.Add(LogItem.LogItemNameType.CallSign, 1200)
        Citems.Add(LogItem.LogItemNameType.Frequency, 900)
        Citems.Add(LogItem.LogItemNameType.Mode, 500)
        Citems.Add(LogItem.LogItemNameType.SentNR, 600)
        Citems.Add(LogItem.LogItemNameType.NR, 600)
        Citems.Add(LogItem.LogItemNameType.Exchange1, 1200)
        Citems.Add(LogItem.LogItemNameType.Points, 600)
        Citems.Add(LogItem.LogItemNameType.Section, 600)
    End Sub

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim Citems As LogItems
        Citems = CObj_Renamed

        Citems.Add(LogItem.LogItemNameType.SntNrText, 550)
        Citems.Add(LogItem.LogItemNameType.RcvNrText, 550)
        Citems.Add(LogItem.LogItemNameType.Exchange1Text, 1200)


    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' Builds major.minor.revision from the application's version info; the build number is left
    ''' out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Strips the time, then steps back Weekday minus one days, which gives the Sunday on or before
    ''' dte. A Wednesday (Weekday 4) moves back three days.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Sunday) + 1 + 0)
    End Function

    ''' <summary>
    ''' Ends half a day after that Sunday's midnight, that is, at 12:00 the same day.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        Return Date.FromOADate(StartOfContest(dte).ToOADate() + 0.5)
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
        Return ""
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' The score is the plain point total and the multiplier counts are ignored, which matches
    ''' ScoreSqlString summing the points column.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal


    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' overwrite this function in the ContestFile .vb to return fields used to 
        ' calculate a score with this contest
        ' e.g for sprint contests you need to sum(rate) Should be a valid sql string 
        Return "Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ""
    End Function

    ''' <summary>
    ''' Fixed-width fields padded by api.StrPad: own call 13, sent serial 5, sent coordinates 8,
    ''' their call 13, received serial 5, and received coordinates 8 characters.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim strString As String
        CabrilloString = api.StrPad(api.MyCall, 13) & api.StrPad(Format(c.SentNR, "000"), 5) & api.StrPad(Trim(UCase(LastToken(api.ContestSentExch, " "))), 8) & api.StrPad(c.Callsign, 13) & api.StrPad(Format(c.NR, "000"), 5) & api.StrPad(c.Exchange1, 8)
        '     MultiTwo and Multimulti
        strString = api.OperatorCategory
        ' For multi-op logs, multi-two appends Run1Run2 minus one, and multi-multi also appends
        ' the networked computer number. Other categories stop after the base line.
        If strString = "MULTI-OP" Then
            If api.IsMultiTwo Then CabrilloString = CabrilloString & (c.Run1Run2 - 1)
            If Not api.IsMultiMulti Then Exit Function
            CabrilloString = CabrilloString & c.ContactNetworkedCompNr

        End If

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim Exchstring As String: Dim strSpace As String
        strSpace = " "

        ' Pads the band to 5, the mode to 4, the own call to 12, the other call to 15 and the
        ' received coordinates to 9 characters, so the columns line up with
        ' GenericPrintStringHeader; the points come last.
        Exchstring = Format(c.Timestamp, "yyyyMMdd") & " " & Format(c.Timestamp, "HHmm") & "" & Space(5 - Len(c.Band)) & c.Band & " " & Microsoft.VisualBasic.Left(c.Mode & Space(4), 4) & "  " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall)) & "  " & Format(c.SentNR, "000")
        GenericPrintString = Exchstring & strSpace & Trim(UCase(LastToken(api.ContestSentExch, " "))) & Space(9 - Len(LastToken(api.ContestSentExch, " "))) & "  " & c.Callsign & Space(15 - Len(c.Callsign)) & "  " & Format(c.NR, "000") & "   " & c.Exchange1 & Space(9 - Len(Microsoft.VisualBasic.Left(c.Exchange1, 9))) & " " & c.Points


    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        ' make sure this is the same length as GenericPrintString
        Return "Date     Time Band Mode  MyCall        Exchange       Call             Exchange        Pts"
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
