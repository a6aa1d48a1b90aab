' Adds a Netherlands contest, in SSB and CW variants, to the contest plug-in API by overriding
' IContest with its scoring, multiplier SQL, exchange checks, entry layout and print formatting.
' Only stations whose country prefix is "PA" are workable, and only PA-to-PA contacts score or
' count as multipliers. The received exchange is a two-digit region checked against lookup "0151",
' the same key MultWindowType reports. Initialize must run before the other members, because it
' stores the api reference that ComputePoints, MultSqlString and QsoErrorString read. Each contact
' is worth 1 point, and the score is the point total times the region count.
Namespace AlleRel.Net
Class CPABEKER
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            ' QsoErrorString passes this same key to ValidateViaLookup, so the multiplier window
            ' and region validation use one list.
            Return "0151"
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed
        ' The two registrations differ only in their identifiers, display names and mode string,
        ' so a change to any other argument must be made in both.
        api.AddChgContest("PABEKERSSB", "Netherlands - PABEKER SSB", "PABEKER-SSB", "SSB",
                 3, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("PABEKERCW", "Netherlands - PABEKER CW", "PABEKER-CW", "CW",
                 3, "Sect", "N/A", "N/A", 1, 1, "3.0")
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
        Return aStr

    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function
    Friend Overrides Function Nummults() As Short
        Return 1
    End Function
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0
        ' A contact is worth 1 point only when both the own prefix and the contact's prefix are
        ' "PA"; every other contact scores 0.
        If api.MyCountryPrefix = "PA" And c.CountryPrefix = "PA" Then
            ComputePoints = 1
        End If
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)


    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' A numeric section is converted to an integer before formatting, so "7" is shown as "07".
        If IsNumeric(c.Sect) Then
            RcvdExch = Format(CInt(c.Sect), "00")
        Else
            RcvdExch = Format(c.Sect, "00")
        End If
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String

        SentExch = Station.CurrentContestInstance.SentExchange
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' "EXIT" means no multiplier applies: the section is empty or one side is not PA.
        ' Otherwise it returns a filter such as Sect = '07', with any single quote doubled so the
        ' value stays inside the SQL literal.
        MultSqlString = "EXIT"
        If c.Sect <> "" AndAlso (api.MyCountryPrefix = "PA" And c.CountryPrefix = "PA") Then MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' The checks stop at the first failure, so a non-PA station gets only the prefix message
        ' even if its region is also empty.
        If c.CountryPrefix <> "PA" Then
            QsoErrorString = "Alleen PA stations"
            Exit Function
        End If
        If Len(c.Sect) = 0 Then
            QsoErrorString = "QSL regio is leeg"
            Exit Function
        End If
        If Not IsNumeric(c.Sect) Then
            QsoErrorString = "QSL regio is geen getal"
            Exit Function
        End If
        ' A one-digit region is padded in place, so "7" becomes "07" on the contact itself. The
        ' lookup then receives the same two-digit form that RcvdExch and the print line use.
        If Len(c.Sect) = 1 And Val(c.Sect) < 10 Then c.Sect = "0" & c.Sect
        Dim IsValid As String = api.ValidateViaLookup("0151", c.Sect)
        ' An empty result from the lookup is treated as an unknown region.
        If Len(IsValid) = 0 Then
            QsoErrorString = "Geen geldig QSL regio (01-51)"
        End If
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""

    End Function
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1600)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.Section, 600)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)
    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' These labels head the three entry fields added in EntryWindowInfo: sent report, received
        ' report and region.
        FrameText = "Snt     Rcv      Regio"

    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.SNTText, 500)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 500)
        [CObj].Add(LogItem.LogItemNameType.SectionText, 600)

    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, _
ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, _
ByRef GridSquareTextBox As Object)
        ' The stored section is fetched only when the field is empty.
        If Len(SectionTextBox.Text) = 0 Then
            Dim TmpWork As String = DBSupport.GetColumn(c.Callsign, "Sect")
            ' A repeat call gets its stored section
            ' copied as it is. Otherwise only a non-numeric stored value is filled in. A section
            ' the user has already typed is never replaced.
            If IsDupe Then
                SectionTextBox.Text = TmpWork
            Else
                If Not IsNumeric(TmpWork) Then SectionTextBox.Text = TmpWork

            End If
        End If

    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)


    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String
        ' Builds major.minor.revision and leaves out the build number.
        Return My.Application.Info.Version.Major & "." & _
   My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "QSL regio"
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return c.CountryPrefix = "PA"
    End Function
    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Formatting to a date string drops the time of day. Weekday counted from Saturday gives 1
        ' for Saturday, so subtracting Weekday minus 1 moves back to the Saturday on or before
        ' dte. For a Monday, Weekday returns 3, so the start is two days earlier at Saturday
        ' midnight.
        Return (Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1))

    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is two days after the start, which is midnight at the beginning of the following
        ' Monday.
        Return (Date.FromOADate(StartOfContest(dte).ToOADate + 2))
    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Each region counts once per band across the bands given by MultiplierBands.
        Return IContest.MultPer.Onceperband

    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' With one multiplier set, 40 points and 12 regions give 40 × 12 = 480.
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function
    Friend Overrides Function ScoreSqlString() As String
        ' This mirrors ComputeScore in SQL: the summed multiplier flags times the summed points.
        Return "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Reg"
    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim temp As String = ""
        ' Builds a fixed-width line whose columns follow GenericPrintStringHeader: date, UTC time,
        ' band padded to 3 characters and call padded to 15.
        temp = temp & Format(c.Timestamp, "yyyyMMdd")
        temp = temp & " " & Format(c.Timestamp, "HHmm")
        temp = temp & "  " & c.Band & Space(3 - Len(Left(c.Band, 3)))
        temp = temp & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        ' Reports are cut to 3 characters and right-aligned in 4, so "59" prints as two spaces
        ' followed by "59".
        temp = temp & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        ' The sent exchange follows an "R" and is padded or cut to exactly 6 characters, which
        ' keeps the received column aligned.
        temp = temp & " R" & Left(Station.CurrentContestInstance.SentExchange & Space(6), 6)
        temp = temp & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        ' The received region is printed as two digits after "R", in the same form as RcvdExch.
        temp = temp & " R" & Format(CInt(c.Sect), "00")
        If c.IsMultiplier1 Then
            ' The Mult column shows the region only on multiplier contacts. Otherwise it holds
            ' five spaces, so the points stay in the same column.
            temp = temp & "     " & c.Sect & Space(5 - Len(Left(c.Sect, 5)))
        Else
            temp = temp & "     " & Space(5)
        End If
        temp = temp & " " & c.Points
        ' Contacts of type "D" get a trailing dupe marker after the points.
        If c.ContactType = "D" Then
            temp = temp & "  dupe"
        End If
        Return temp

    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     UTC   Band Call             Sent        Received  Mult  Pts"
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
