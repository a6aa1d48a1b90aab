' A contest plug-in, derived from IContest, that describes one CW contest to the host program: its
' log columns, entry fields, exchange checks, multiplier queries, scoring, date window and export
' lines. Initialize must run first, because it stores the api object that SentExch, CabrilloString
' and GenericPrintString call later. Typed exchange text reaches the contact through
' Exchange1Changed, or is filled in by SpacePressed. From there MultSqlString, QsoErrorString and
' the print routines read it. Each contact scores one point, only numeric exchanges become
' multipliers, and "NM" passes validation without counting as a multiplier.
Option Explicit On
Namespace AlleRel.Net
Friend Class CAGCW
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        'This routine calls the API to describe this contest to CYRETEC

        api = interface_Renamed
        ' api is assigned before this call so that the same reference serves every later member
        ' that talks to the host.
        api.AddChgContest("AGCW", "AGCW Happy New Year", "AG-CW",
                          "CW", 2, "Sect", "N/A", "N/A", 1, 1, "2.0")

        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ' Every contact passed in gets the same single point, so points never depend on distance,
        ' band or exchange.
        Return 1

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        Return c.Exchange1

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        Return api.ContestSentExch()

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        '   No need for anything here.

    End Sub

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Dim m As String = ""

        ' The result starts as "EXIT" so that an empty exchange or a duplicate contact leaves
        ' early with "EXIT". A non-numeric exchange gets past these checks and returns an empty
        ' string instead.
        MultSqlString = "EXIT"
        If Len(c.Exchange1) = 0 Then Exit Function
        If DBSupport.IsDuplicate((c)) Then Exit Function
        Dim msect As String = ""

        ' With call history lookup on, the history section is looked up but the typed exchange
        ' is what counts. Without it, only a numeric exchange is used.
        If IsCallHistoryLookup Then
            ' The lookup still runs and refreshes c from call history. The comparison that follows
            ' always leaves msect equal to the typed exchange.
            msect = SectFromCallHist(c)
            If msect <> c.Exchange1 Then
                msect = c.Exchange1
            End If
        Else
            If IsNumeric(c.Exchange1) Then

                msect = c.Exchange1

            End If

        End If

        ' Only a numeric section becomes a mult, so "NM" or any other text returns an empty
        ' string. It is matched against the logged exchanges, which the typed exchange is.
        If IsNumeric(msect) Then
            ' For example, a typed exchange of 12 gives the filter Exchange1 = '12'. The value
            ' goes into the SQL text unquoted-escaped, and only numeric text reaches this line.
            m = "Exchange1 = '" & msect & "'"
        End If
        Return m

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        Return "EXIT"

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Return "EXIT"

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        '   Validates the QSO to conform with contest rules; called when a mult is changed to perform contest specific QSO validation

        Dim tempString As String = ""

        ' The checks run in order and only the first failure is reported. A missing serial hides a
        ' bad exchange, "NM" or any numeric text passes, and "AB" gives "Invalid Exchange".
        If Len(CStr(c.NR)) = 0 Then
            tempString = "Missing/Invalid Serial #"
        ElseIf Len(c.Exchange1) = 0 Then
            tempString = "Missing Exchange"
        ElseIf c.Exchange1 <> "NM" And Not IsNumeric(c.Exchange1) Then
            tempString = "Invalid Exchange"
        End If

        Return tempString

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim ci As LogItems = CObj_Renamed

        '   Describe the data elements found in a QSO.

        ci.Add(LogItem.LogItemNameType.Timestamp, 1500)
        ci.Add(LogItem.LogItemNameType.CallSign, 1200)
        ci.Add(LogItem.LogItemNameType.Frequency, 900)
        ci.Add(LogItem.LogItemNameType.Mode, 500)
        ci.Add(LogItem.LogItemNameType.SentReport, 500)
        ci.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        ci.Add(LogItem.LogItemNameType.SentNR, 500)
        ci.Add(LogItem.LogItemNameType.NR, 500)
        ci.Add(LogItem.LogItemNameType.Exchange1, 600)
        ci.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        ci.Add(LogItem.LogItemNameType.Points, 600)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    SentNR       Rcv         Nr      Exch"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        '   Describe the labels and the number of characters needed by each label

        Dim ci As LogItems = CObj_Renamed
        ci.Add(LogItem.LogItemNameType.SNTText, 500)
        ci.Add(LogItem.LogItemNameType.SntNrText, 500)
        ci.Add(LogItem.LogItemNameType.RCVText, 500)
        ci.Add(LogItem.LogItemNameType.RcvNrText, 500)
        ci.Add(LogItem.LogItemNameType.Exchange1Text, 500)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        c.Exchange1 = ExchTextBox.Text

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' Only an empty box is filled. First comes the exchange already logged for this callsign,
        ' then, with call history lookup on, the history section, and finally "NM". With lookup
        ' off, an unknown call leaves the box empty.
        If Len(ExchTextBox.Text) = 0 Then
            ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")
            If Len(ExchTextBox.Text) = 0 And IsCallHistoryLookup Then
                ' This reads the station's active contact, not c, so it relies on that contact
                ' being the one being entered.
                ExchTextBox.Text = Station.ActiveContact.CallHist.Sect
                If ExchTextBox.Text = "" Then
                    ExchTextBox.Text = "NM"
                End If
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String

        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 99

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        'This determines what goes into the Session Window when writing CQ Messages.

        Return "001 NM/AGCW_nr"

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return True

    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""

    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Format and CDate drop the time of day. Weekday with Saturday as day one gives 1 for
        ' Saturday through 7 for Friday, so subtracting it and adding 1 moves back to the latest
        ' Saturday on or before dte. The 0.375 day adds 9 hours. For example, a Monday input has
        ' weekday 3, which goes back 2 days to Saturday 09:00.
        StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.375)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The window is exactly one day long and ends at 09:00 on the Sunday after the start.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        ' Multipliers are tallied per band, across the bands MultiplierBands returns.
        IsMultPer = MultPer.Onceperband

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        MinimumOffTime = 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        Return False

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The point total is multiplied by the sum of all three multiplier counts. For example,
        ' 120 points with counts 35, 0 and 0 give 4200.
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSqlString() As String

        ' Because ComputePoints gives 1 per contact, this sum equals the number of contacts that
        ' carry points.
        Return "Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Mlt"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim s(6) As String
        ' The fixed fields are padded through api.StrPad to widths 15, 3, 4, 4, 15, 3 and 10,
        ' which is 54 characters before the optional exchange.
        s(0) = api.StrPad(api.MyCall, 15)
        s(1) = api.StrPad(c.SNT, 3)

        s(2) = api.StrPad(c.SentNR, 4)

        ' The sent entity field is the LastToken of the sent exchange with a space separator, not
        ' the whole exchange string.
        s(3) = api.StrPad(LastToken(api.ContestSentExch, " "), 4)

        s(4) = api.StrPad(c.Callsign, 15)

        s(5) = api.StrPad(c.RCV, 3)
        s(6) = api.StrPad(c.NR, 10)

        CabrilloString = Join(s, "")
        ' A non-numeric exchange such as "NM" is left out of the line entirely, not padded.
        If IsNumeric(c.Exchange1) Then
            CabrilloString = CabrilloString & api.StrPad(c.Exchange1, 4)
        End If

        Select Case api.OperatorCategory() 'Multi ops need to add some other fields
            Case "MULTI-OP"
                If api.IsMultiTwo() Then
                    ' For multi-two operation, the Run1Run2 value minus one is appended, so a
                    ' value of 1 prints 0. Multi-multi appends the networked computer number.
                    CabrilloString = CabrilloString & (c.Run1Run2 - 1)
                End If
                If api.IsMultiMulti() Then
                    CabrilloString = CabrilloString & c.ContactNetworkedCompNr
                End If
        End Select

    End Function

    ''' <summary>
    ''' Each field is padded with Space to a fixed column. For example, frequency 7012.5 formats as
    ''' "7012.5" (6 characters) and gets 3 leading spaces to fill 9.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        '   Abbreviated output for the log print routine.

        GenericPrintString = ""

        '   Date

        GenericPrintString = GenericPrintString & Format(c.Timestamp, "yyyyMMdd")

        '   Time

        GenericPrintString = GenericPrintString & " " & Format(c.Timestamp, "HHmm")

        '   Frequency

        GenericPrintString = GenericPrintString & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")

        '   Mode

        GenericPrintString = GenericPrintString & " " & Left(c.Mode & Space(4), 4)

        '   My call

        GenericPrintString = GenericPrintString & "  " & Station.MyCall & Space(12 - Len(Station.MyCall))

        '   RST Sent, Sent Serial Number

        GenericPrintString = GenericPrintString & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        ' The "000" format zero-fills the sent serial, so 7 prints as 007, while larger numbers
        ' print in full.
        GenericPrintString = GenericPrintString & "  " & Format(c.SentNR, "000")

        '   Contest Entity

        GenericPrintString = GenericPrintString & "  " & LastToken(api.ContestSentExch(), " ") & Space(6 - Len(LastToken(api.ContestSentExch(), " ")))

        '   Station Worked

        GenericPrintString = GenericPrintString & "  " & c.Callsign & Space(15 - Len(c.Callsign))

        '   RST Received, Received Serial Number

        GenericPrintString = GenericPrintString & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        ' The received serial is zero-filled the same way and then padded to 5 characters, so the
        ' exchange column lines up after it.
        GenericPrintString = GenericPrintString & "  " & Format(c.NR, "000") & Space(5 - Len(Format(c.NR, "000")))

        '   Entity

        If IsNumeric(c.Exchange1) Then
            GenericPrintString = GenericPrintString & Space(2) & c.Exchange1
        End If

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time   Freq   Mode  MyCall       RST  Exch         Call            RST  Exch"
    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function

    Private Function SectFromCallHist(ByRef c As Object) As String
        SectFromCallHist = ""
        ' Any object whose type name is not Contact is treated as a PacketSpot. Both branches
        ' refresh the object from call history before reading its section.
        If TypeName(c) <> "Contact" Then
            Dim sp As PacketSpot = c
            sp.UpdateFromCallHistory()
            SectFromCallHist = sp.Sect
        Else
            Dim cContact As Contact = c
            cContact.UpdateFromCallHistory()
            SectFromCallHist = cContact.Sect
        End If
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
