' Defines a contest plug-in that registers a portable contest with the logging host and scores
' each contact from distance, mode, station types and transmitter power. Initialize must run
' first, because it stores the host API that the scoring, exchange, validation and Cabrillo
' methods all read. CallsignChanged marks each contact P or F in exchange1, and ComputePoints
' compares that mark with this station's category. The contest uses no multipliers: Nummults is 0,
' the mult SQL strings return "EXIT", and ComputeScore returns the summed points unchanged. The
' contest window runs from Saturday 15:00 to Sunday 15:00.
Namespace AlleRel.Net
Class CFMHPOC
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Keeps the host interface in api so that later calls can reach the grid square, sent
        ' exchange and padding helpers.
        api = interface_Renamed

        api.AddChgContest("FMHPOC", "Fox Mike Hotel Portable", "POC", "BOTH+DIG", _
            CShort(3), "N/A", "N/A", "N/A", CShort(1), CShort(1), "3.0")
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
        Return CType(aStr, String)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.OncePerBandAndMode
    End Function

    Friend Overrides Function Nummults() As Short
        Return 0
    End Function

    ''' <summary>
    ''' Gets points by multiplying the mode-weighted distance by a station-pair factor and a
    ''' transmitter factor, then dividing by the station power; a non-Contact object scores 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If TypeName(c) <> "Contact" Then
            ComputePoints = 0
            Exit Function
        End If

        ComputePoints = 0
        Dim PowerFactor As Double

        ' Any category other than ONE or TWO leaves the factor at 0, so every contact scores 0;
        ' QsoErrorString reports this case separately.
        Select Case Station.CurrentContestInstance.TransmitterCategory
            Case "ONE"
                PowerFactor = 1
            Case "TWO"
                PowerFactor = 0.5
            Case Else
                PowerFactor = 0
        End Select

        Dim BaseMiles As Short
        ' A contact in this station's own four-character grid gets a fixed base of 71 instead of
        ' its computed distance.
        If Left(api.MyGridSquare, 4) = c.gridsquare Then
            BaseMiles = 71
        Else
            ' CShort rounds the distance and would throw if it were above 32767.
            BaseMiles = CShort(c.KMDistance(api.MyGridSquare))
        End If

        Dim pointTotal As Integer
        pointTotal = CShort(Int(BaseMiles))

        ' CW triples the base and phone quadruples it; any other mode doubles it.
        Select Case IsCWMode(c.mode)
            Case True
                pointTotal = CInt(pointTotal * 3)
            Case Else
                Select Case IsPhoneMode(c.mode)
                    Case True
                        pointTotal = CInt(pointTotal * 4)
                    Case Else
                        pointTotal = CInt(pointTotal * 2)
                End Select
        End Select

        Dim thisStation As String
        If Station.CurrentContestInstance.StationCategory = "PORTABLE" Then
            thisStation = "P"
        Else
            thisStation = "F"
        End If

        Dim ItemTotal As Double
        ' F to F gives factor 2, P to P gives 4, and a mixed pair gives 3.
        If thisStation = "F" And c.exchange1 = "F" Then
            ItemTotal = 2
        ElseIf thisStation = "P" And c.exchange1 = "P" Then
            ItemTotal = 4
        Else
            ItemTotal = 3
        End If

        ' This check comes before the power is copied to the contact. Non-numeric or zero power leaves
        ' both the contact and the score at 0.
        If IsNumeric(Station.SPowe) = False OrElse CDbl(Station.SPowe) = 0 Then
            MsgBox("Station power not set or invalid in Config...Change your station data.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Function
        End If

        ' Stores the power on the contact, so it is logged and shown in the Power column and
        ' written to Cabrillo.
        c.power = Station.SPowe()

        ' Worked example: distance 500 on phone gives 2000, a P-to-P pair gives factor 4, power is
        ' 100 and the category is ONE, so the result is 2000 / 100 × 4 × 1 = 80. With category TWO
        ' the result is 40.
        ComputePoints = CInt(pointTotal / CDbl(c.Power) * ItemTotal * PowerFactor)

    End Function
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return CStr(c.GridSquare)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Trim(api.ContestSentExch)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        Return
    End Sub

    Friend Overrides Function SectionADIFName() As String
        Return "GRID"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "EXIT"
    End Function

    ''' <summary>
    ''' An empty result means the contact passes. The grid is checked first, so a bad grid hides a
    ''' bad transmitter category.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""

        Dim v As Boolean = api.IsValidGrid(c.GridSquare, CShort(4))

        If v = False Then
            QsoErrorString = "Grid range is: AA00 - RR99"
            Exit Function
        End If

        If Station.CurrentContestInstance.TransmitterCategory <> "ONE" And
            Station.CurrentContestInstance.TransmitterCategory <> "TWO" Then
            QsoErrorString = "Invalid transmitter category " & Station.CurrentContestInstance.TransmitterCategory
            Exit Function
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim i As LogItems
        i = CType(CObj_Renamed, LogItems)

        ' The fields are registered in this order. Exchange1 holds the P/F mark from
        ' CallsignChanged, and Power holds the value copied in ComputePoints.
        i.Add(LogItem.LogItemNameType.Timestamp, 1500)
        i.Add(LogItem.LogItemNameType.CallSign, 1200)
        i.Add(LogItem.LogItemNameType.Frequency, 900)
        i.Add(LogItem.LogItemNameType.GridSquare, 300)
        i.Add(LogItem.LogItemNameType.Points, 600)
        i.Add(LogItem.LogItemNameType.Exchange1, 100)
        i.Add(LogItem.LogItemNameType.Power, 200)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Grid"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim i As LogItems
        i = CType(CObj_Renamed, LogItems)
        i.Add(LogItem.LogItemNameType.GridSquareText, 500)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' Copies the station power on exchange edits, just as ComputePoints does, so the contact
        ' carries power even before it is scored.
        c.power = Station.SPowe()
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Builds the version from major, minor and revision; the build number is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim f As String

        If Station.CurrentContestInstance.StationCategory = "PORTABLE" Then
            f = ""
        Else
            f = ""
        End If

        ' With a grid set, the default exchange ends with the four-character grid after a space,
        ' which CabrilloString reads back through LastToken. For example, grid FN31pr gives " #
        ' FN31".
        If Len(api.MyGridSquare) > 0 Then
            Return " # " & Trim(Left(api.MyGridSquare, 4))
        Else
            Return "Ser # & 4 digit Grid"
        End If

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' Accepts only the six non-WARC HF bands, which agrees with IsShowWARCBands returning
        ' False.
        Return c.Band = 1.8F Or c.Band = 3.5 Or c.Band = 7 Or c.Band = 14 Or
            c.Band = 21 Or c.Band = 28
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        ' Weekday with vbSaturday gives 1 for Saturday and up to 7 for Friday, so subtracting it
        ' and adding 1 reaches the latest Saturday on or before the date. Adding 0.625 days sets
        ' the time to 15:00. For example, a Monday gives 3, which steps back two days to Saturday.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, vbSaturday) + 1 + 0.625)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' The contest lasts exactly one day, so it ends Sunday at 15:00.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate() + 1)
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
        ' With no multipliers, the score is just the point total that ScoreSqlString sums.
        Return PointTotal
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ""
    End Function

    ''' <summary>
    ''' Builds a fixed-width line from the padded fields, using widths 15, 1, 4, 4, 15, 1, 6, 4 and
    ''' 4.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim stationcat As String

        ' Applies the same PORTABLE rule as ComputePoints, so the category letter in the line
        ' matches the one used for scoring.
        If Station.CurrentContestInstance.StationCategory = "PORTABLE" Then
            stationcat = "P"
        Else
            stationcat = "F"
        End If

        Return api.StrPad(api.MyCall(), CShort(15)) & _
            api.StrPad(stationcat, CShort(1)) & _
            api.StrPad(c.SentNR, CShort(4)) & _
            api.StrPad(LastToken(api.ContestSentExch, " "), CShort(4)) & _
            api.StrPad(c.Callsign, CShort(15)) & _
            api.StrPad(c.Exchange1, CShort(1)) & _
            api.StrPad(c.NR, CShort(6)) & _
            api.StrPad(c.GridSquare, CShort(4)) & _
            api.StrPad(c.Power, CShort(4))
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
        ' A /P or /M anywhere in the callsign marks the other station as portable, and every other
        ' call is marked fixed. ComputePoints relies on one of these two values being present.
        If c.callsign.contains("/P") Or c.callsign.contains("/M") Then
            c.exchange1 = "P"
        Else
            c.exchange1 = "F"
        End If

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
