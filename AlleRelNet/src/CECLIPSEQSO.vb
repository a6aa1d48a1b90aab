' Defines the Eclipse QSO Party rules for the contest framework by overriding IContest: each QSO
' logs the other station's 4- or 6-character grid square. Initialize must run first because it
' stores the plug-in API that SentExch, DefaultContestExchange, LogInfo and CabrilloString read. A
' station may be worked again only after DupeTimeMinutes has passed. QsoErrorString enforces this
' while a contact is entered, and IsWorkable enforces it for the call being entered and for
' spotted stations. Points come from the mode, and multipliers are 4-character grid prefixes
' counted once per band.
Imports AlleRel.Net

Namespace AlleRel.Net
Friend Class CECLIPSEQSO
    Inherits IContest

    Private LastGrid As String
    Private LastCall As String
    ''' <summary>
    ''' Repeat-contact window shared by QsoErrorString and IsWorkable; its value of 10 matches the
    ''' "10 minutes rule" message.
    ''' </summary>
    Private Const DupeTimeMinutes As Integer = 10

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ""
        End Get
    End Property

    Friend Overrides ReadOnly Property CabrilloSubmissionEmailAddress As String
        Get
            Return "Contest sponsor <https://hamsci.org/>"
        End Get
    End Property

    ''' <summary>
    ''' Stores the API reference before registering the contest, so every later member that reads
    ''' api depends on this call having run.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        api.AddChgContest("ECLIPSE",
                          "2024 Eclipse QSO Party",
                          "ECLIPSE-QSO",
                          "MIXED+DIG", 3,
                          "GridSquare", "N/A", "N/A", 1, 1, "3.0")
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
        Return ""
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    ''' <summary>
    ''' Phone modes score 1 and everything else scores 2. "USB" and "LSB" give "SB" at positions
    ''' 2–3, and "FM" is matched directly, so each scores 1. "CW" gives "W" and "FT8" gives "T8", so
    ''' both score 2. "AM" gives "M", so it also scores 2.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim points = 0

        If Mid(c.Mode, 2, 2) = "SB" Or c.Mode = "FM" Then
            points = 1
        Else
            points = 2
        End If

        Return points
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.GridSquare
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' Six characters is the longest grid, so a longer sent exchange is cut to its grid-length
        ' prefix.
        Return Mid(api.ContestSentExch, 1, 6)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String
        Return "GRID"
    End Function

    ''' <summary>
    ''' The multiplier is matched on the first four grid characters with a LIKE prefix, so "FN31pr"
    ''' and "FN31" count as the same grid. Doubling single quotes keeps a stray apostrophe from
    ''' breaking the SQL literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "GridSquare like '" & Replace(Left(c.GridSquare, 4), "'", "''") & "%'"
    End Function

    ''' <summary>
    ''' Returns the last error found, or an empty string when the contact is acceptable. A later
    ''' check overwrites an earlier message, so the 10-minute dupe message outranks any grid-format
    ''' error.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim strTemp = ""
        Dim mode As String

        ' Any length other than 4 or 6, including an empty grid, falls to Case Else.
        Select Case Len(c.GridSquare)

            Case 4, 6
                If Not isalpha(Mid(c.GridSquare, 1, 1)) Then strTemp = "1st 2 chars of grid must be alpha"
                If Not isalpha(Mid(c.GridSquare, 2, 1)) Then strTemp = "1st 2 chars of grid must be alpha"
                If Not IsNumeric(Mid(c.GridSquare, 3, 1)) Then strTemp = "2nd 2 chars of grid must be numeric"
                If Not IsNumeric(Mid(c.GridSquare, 4, 1)) Then strTemp = "2nd 2 chars of grid must be numeric"
                ' A 4-character grid stops here because it has no subsquare letters to check.
                If Len(c.GridSquare) = 4 Then Exit Select
                If Not isalpha(Mid(c.GridSquare, 5, 1)) Then strTemp = "last 2 chars of grid must be alpha"
                If Not isalpha(Mid(c.GridSquare, 6, 1)) Then strTemp = "last 2 chars of grid must be alpha"

            Case Else
                strTemp = "4 or 6 digit grid required!"

        End Select

        mode = c.Mode

        ' Checks whether the same call was logged within DupeTimeMinutes of the current GMT time,
        ' using the contact's frequency and mode.
        If IsDupeQSOMinutesAgo(CStr(c.Callsign), CStr(c.Freq), GMTNow, DupeTimeMinutes, True, False, False, mode) Then
            strTemp = "You cannot work this station yet (10 minutes rule)."
        End If

        Return strTemp
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Column widths for the log grid. The rover location column appears only in rover mode,
        ' which matches the rover branch of CabrilloString.
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 900)
            If api.IsRoverMode Then .Add(LogItem.LogItemNameType.RoverLocation, 800)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.GridSquare, 1000)
            .Add(LogItem.LogItemNameType.Points, 600)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)

        End With
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' Header text spaced to sit over the three entry fields that EntryWindowInfo adds.
        Return "Snt    Rcv   Grid"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.SNTText, 470)
            .Add(LogItem.LogItemNameType.RCVText, 470)
            .Add(LogItem.LogItemNameType.GridSquareText, 1100)
        End With
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub


    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Builds the version as Major.Minor.Revision and omits the Build number.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Uses the operator's own grid only when it is exactly 4 or 6 characters long; any other
        ' length leaves the default exchange empty.
        Dim strExch = ""

        If Len(api.MyGridSquare()) = 4 Then
            strExch = Left(api.MyGridSquare(), 4)
        ElseIf Len(api.MyGridSquare()) = 6 Then
            strExch = Left(api.MyGridSquare(), 6)
        End If
        Return strExch
    End Function

    ''' <summary>
    ''' Returns False when the call is still inside the dupe window. An empty callsign is a
    ''' housekeeping call: it returns True and may first sweep the spot list.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Dim mode As String = ""
        ' Static, so the time of the last sweep persists between calls.
        Static LastRemove As Long

        If c.callsign = "" Then
            ' TimeGetTime is compared in milliseconds, so spots are re-checked at most once every
            ' 29 seconds.
            If (TimeGetTime - LastRemove) > 29000 Then
                Dim spotschanged = False
                PacketManager.Col.ForEach(Sub(ps)
                                              If ps.IsDupe Then
                                                  ReleaseControl("NotCW", False)
                                                  ' Clears the dupe flag on a spot whose station has
                                                  ' aged out of the 10-minute window, so it becomes
                                                  ' workable again.
                                                  If Not IsDupeQSOMinutesAgo(ps.CallSign, CStr(ps.Freq), GMTNow, DupeTimeMinutes, False, True, False, ps.Mode) Then
                                                      spotschanged = True
                                                      ps.IsDupe = False
                                                  End If
                                              End If
                                          End Sub)
                LastRemove = TimeGetTime
                ' Raises the refresh only when at least one spot actually changed.
                If spotschanged Then
                    Station.RaiseSpotsRefreshed()
                End If
            End If

            Return True
        Else
            mode = c.Mode
            ' A call that matches the contact currently in focus is checked with a different final
            ' flag than other calls.
            If Station.FocusContact.CallSign = c.callsign Then
                If IsDupeQSOMinutesAgo(CStr(c.Callsign), CStr(c.Freq), GMTNow, DupeTimeMinutes, False, True, True, mode) Then
                    Return False
                Else
                    Return True
                End If
            Else
                If IsDupeQSOMinutesAgo(CStr(c.Callsign), CStr(c.Freq), GMTNow, DupeTimeMinutes, False, True, False, mode) Then
                    Return False
                Else
                    Return True
                End If
            End If
        End If

    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Return Date.Parse("Mon, 8 April 2024 14:00:00")
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' OADate values count in days, so adding 10/24 of a day places the end ten hours after the
        ' start.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 0.4166666666666667)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Return IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 0
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""

    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Total points times the sum of all multiplier counts. For example, 50 points with 20
        ' grids and no other multipliers scores 50 × 20 = 1000.
        Return (PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Grd"
    End Function

    ''' <summary>
    ''' Builds one fixed-width Cabrillo QSO body: own call (17), sent report (4), own grid (6),
    ''' their call (17), received report (4) and their grid (6).
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim strTemp As String

        If api.IsRoverMode = False Then
            ' Outside rover mode, the sent grid is the LastToken of the first six characters of
            ' the sent exchange, split on spaces.
            strTemp = String.Concat(api.StrPad(api.MyCall, 17),
                    api.StrPad(c.SNT, 4),
                    api.StrPad(LastToken(Left(api.ContestSentExch(), 6), " "), 6),
                    api.StrPad(c.CallSign, 17),
                    api.StrPad(c.RCV, 4),
                    api.StrPad(c.GridSquare, 6)
                )
        Else
            ' A rover reports the RoverLocation stored on the contact instead, so each QSO carries
            ' the grid it was made from.
            strTemp = String.Concat(api.StrPad(api.MyCall, 17),
                    api.StrPad(c.SNT, 4),
                    api.StrPad(c.RoverLocation, 6),
                    api.StrPad(c.CallSign, 17),
                    api.StrPad(c.RCV, 4),
                    api.StrPad(c.GridSquare, 6)
                )
        End If

        Return strTemp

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
        Return kAllHFContestAnd6And2
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class

End Namespace
