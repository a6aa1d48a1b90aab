Option Explicit On
Namespace AlleRel.Net
Friend Class CMAKRORTTY
    Inherits IContest


    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            ' Return the kind of window you want for Mults/Country display
            Return ""
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' The api reference is stored first because every other member calls through it.
        api = interface_Renamed

        Dim CurrentContestShortName As String
        Dim CurrentContestName As String
        Dim CurrentContestCabrilloName As String
        Dim CurrentContestModes As String
        Dim CurrentContestNumModes As Short
        Dim CurrentContestValidFrequencies As String
        Dim CurrentContestValidBands As String
        Dim CurrentContestValidWPXModes As String
        Dim CurrentContestNumBands As Short
        Dim CurrentContestWARCBands As Short
        Dim CurrentContestVersion As String

        CurrentContestShortName = "MAKRORTTY"
        CurrentContestName = "Makrothen RTTY (October)"
        CurrentContestCabrilloName = "MAKROTHEN-RTTY"
        CurrentContestModes = "RTTY"
        CurrentContestNumModes = 2
        CurrentContestValidFrequencies = "N/A"
        CurrentContestValidBands = "N/A"
        CurrentContestValidWPXModes = "N/A"
        CurrentContestNumBands = 1
        CurrentContestWARCBands = 1
        CurrentContestVersion = "3.0"

        ' This registers the contest with the fixed values above. These values are the same on
        ' every call.
        api.AddChgContest(CurrentContestShortName, CurrentContestName, CurrentContestCabrilloName,
                          CurrentContestModes, CurrentContestNumModes, CurrentContestValidFrequencies,
                          CurrentContestValidBands, CurrentContestValidWPXModes, CurrentContestNumBands,
                          CurrentContestWARCBands, CurrentContestVersion)

        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        'Indicate whether the Multiplier Window should be highlight stations in your own country (only useful for Mult/Country contests)
        ' Always True for this contest.
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        'Indicate whether the Multiplier Window should show WARC bands
        ' Always False, so WARC bands are not shown.
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Return IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function Nummults() As Short
        'if you set zones or sections in the contest database
        'you need to return zero here.  Any other value is 
        'assumed to be the fixed number of mults for the
        'contest when zones or sections are not used.
        'Note that Sections now encompasses states, provinces
        'continents, etc.
        Return 0
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim points As Integer
        ' Only the first four characters of the own locator are compared, so a six-character own
        ' grid still matches a four-character received grid. A match scores a flat 100 and skips
        ' the distance.
        If c.GridSquare = Left(api.MyGridSquare(), 4) Then
            points = 100
        Else
            ' The distance is measured from the four-character own locator and rounded to whole
            ' kilometres before any band factor.
            Dim baseValue As Integer = CInt(c.KMDistance(Left(api.MyGridSquare(), 4)))
            Dim band As Object = c.Freq

            ' Range bounds are inclusive. The 1600 to 2000 range scores nothing even with a
            ' distance.
            If (band >= 1600.0 AndAlso band <= 2000.0) Then
                points = 0
            ElseIf (band >= 3500.0 AndAlso band <= 4000.0) Then
                points = baseValue * 2
            ElseIf (band >= 7000.0 AndAlso band <= 7500.0) Then
                ' CInt rounds halves to even. Example: 1235 km times 1.5 is 1852.5, which gives
                ' 1852.
                points = CInt(baseValue * 1.5)
            ElseIf (band >= 14000.0 AndAlso band <= 14500.0) Then
                points = baseValue
            ElseIf (band >= 21000.0 AndAlso band <= 21500.0) Then
                points = baseValue
            ElseIf (band >= 28000.0 AndAlso band <= 29999.0) Then
                points = baseValue
            Else
                ' A frequency outside every listed range returns 0 at once and skips the final
                ' rounding step.
                Return 0
            End If

            points = CInt(Math.Floor(points + 0.5))
        End If

        Return points
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The received exchange is the logged grid as stored, with no trimming.
        Return CStr(c.GridSquare)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' The sent exchange is the same for every contact. The contact passed in is not read.
        Return Trim(api.ContestSentExch)
    End Function


    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "GRID"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim tStr As String = ""

        ' An empty string means the contact has no error. Only the four-character form is accepted
        ' here.
        If api.IsValidGrid(c.GridSquare, 4S) = False Then tStr = "Grid range is: AA00 - RR99"
        Return tStr
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim QsoEntryInfo As LogItems = CObj_Renamed

        QsoEntryInfo.Add(LogItem.LogItemNameType.Timestamp, 1500S)
        QsoEntryInfo.Add(LogItem.LogItemNameType.CallSign, 1200S)
        QsoEntryInfo.Add(LogItem.LogItemNameType.Frequency, 900S)
        QsoEntryInfo.Add(LogItem.LogItemNameType.GridSquare, 1000S)
        QsoEntryInfo.Add(LogItem.LogItemNameType.Points, 600S)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Grid"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim QsoEntryInfo As LogItems = CObj_Renamed
        ' This is the only exchange field in the entry window. The grid is entered there, and
        ' SpacePressed shortens it.
        QsoEntryInfo.Add(LogItem.LogItemNameType.GridSquareText, 1000S)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' A valid six-character locator is cut to four characters so it matches the four-character
        ' form that ComputePoints compares and QsoErrorString checks. Any other input is left as
        ' typed.
        If api.IsValidGrid(GridSquareTextBox.Text, 6S) = True Then
            GridSquareTextBox.Text = Left(GridSquareTextBox.Text, 4)
        End If
    End Sub


    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Version = CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Revision)
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1S
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If Len(api.MyGridSquare) > 0 Then
            ' The default exchange is the four-character own locator. When no own locator is set,
            ' the text returned is a prompt rather than a grid.
            DefaultContestExchange = Trim(Left(api.MyGridSquare, 4))
        Else
            DefaultContestExchange = "4 digit Grid"
        End If
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        'return the start date of the contest given the current year.
        ' Weekday with Saturday as first day gives 1 for Saturday up to 7 for Friday, so this
        ' steps back to the Saturday on or before dte. Formatting to yyyy-MM-dd first drops the
        ' time of day. Example: a Wednesday gives weekday 5, so 4 days back is the previous
        ' Saturday at 00:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        'return the end date of the contest given the current year

        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 2)

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        ' Return the minium number of minutes between two Q's
        ' if a station is to be called again.
        ' Return zero to indicate there is no minimum off time.
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        'Some contests give different mult/point 
        'credit depending on who you work.  For example,
        'ARRL and CQ Mult/Country contests give credit
        'for each different DXCC country worked.  But, the
        'WAE DX Contest gives credit for different WAE countries
        'worked.  Note that WAE studiously avoids using the word
        'country and calls them entities.  They are not, of 
        'course,  the same as DXCC countries.

        'Return True if the contest wants you to work WAE
        'Countries instead of DXCC countries.
        Return True
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        'Some contests, like WAEDC, require mults to be counted
        'differently depending on the band.  In WAEDC you
        'get a separate country/prefix multiplier for every
        'band worked.  Though this is a similar concept
        'to sections, the contest has no sections.

        'Write the SQL statement here to get the unique
        'list of country mults per band if your contest needs
        'to handle it this way.  Otherwise return a blank
        'string
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        'Call this function to compute the final score.
        'Pass in the numbers from the database query.
        Return PointTotal
    End Function
    Friend Overrides Function ScoreSqlString() As String
        'Return a string used to query the database for the score
        Return "Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        'Return mult names (Sections, States, etc) that
        'you will place in the single multiplier line
        'of the score summary table.  


        Return ""
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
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

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
End Class
End Namespace
