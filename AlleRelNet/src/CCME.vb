' Supplies the host logger with the rules, screen layouts, exchange handling and scoring for the
' CME contest. Most members branch on one of two checks: IsEA classifies the worked station by its
' country prefix, and IsMeEA classifies the operator by the prefix the host reports. For EA
' stations the received exchange is stored in Sect and checked as a five-character code; for other
' stations it is stored in Exchange1 and must be a numeric serial. Initialize must run first,
' because it stores the host API that IsMeEA and SentExch read. The score is one point per QSO
' times the single multiplier count, and multipliers count once per band.
Namespace AlleRel.Net
Friend Class CCME
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ("CNCW_HQ")
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' The host object is kept in the shared api field, which IsMeEA, SentExch, LogInfo,
        ' EntryWindowInfo and DefaultContestExchange all rely on, so these calls need Initialize
        ' to have run first.
        api = interface_Renamed
        ' Registers the contest with the host under the name CME; the positional arguments are
        ' passed through exactly as written.
        api.AddChgContest("CME", "CME", "CME", "SSB", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        ' v3.0 API needs to have the next line in your Friend Overrides Sub Initialize(...) routine
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return ("CQ")
    End Function
    ''' <summary>
    ''' The sent exchange is not reformatted here; the input comes back only converted to a string.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return (CStr(aStr))
    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function
    Friend Overrides Function Nummults() As Short
        Return (1)
    End Function
    ''' <summary>
    ''' Every QSO earns a flat 1 point, whatever the band or country, so the point total rises by
    ''' one for each counted QSO.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer 'Return points for this QSO
        Return (1)
    End Function

    ''' <summary>
    ''' Received text goes to Sect for EA stations and to Exchange1 for all others. RcvdExch,
    ''' Exchange1Changed and UpdateContactInfoFromContact use the same split, so the entry box and
    ''' the stored contact always use the same field.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        If IsEA(c) Then
            c.Sect = aStr
        Else
            c.Exchange1 = aStr
        End If
    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsEA(c) Then
            Return c.Sect
        Else
            Return c.Exchange1
        End If
    End Function
    ''' <summary>
    ''' EA operators send the contest exchange held by the host. Others send their serial padded to
    ''' at least three digits, so SentNR 7 becomes "007" and 1234 stays "1234".
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsMeEA() Then
            Return api.ContestSentExch
        Else
            Return (Format(c.SentNR, "000"))
        End If
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return ("COMMENT")
    End Function
    ''' <summary>
    ''' Builds a SQL condition on Sect. An empty Sect gives "". An EA station with Sect O'X gives
    ''' "Sect = 'O''X'". A non-EA station with any Sect gives "EXIT", the same value MultSqlString2
    ''' and MultSqlString3 always return.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim query As String = ""
        Dim SqlString = ""
        If c.Sect <> "" Then
            If IsEA(c) Then
                ' Doubling single quotes stops a quote inside Sect from ending the SQL literal
                ' early.
                query = query & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            Else
                query = "EXIT"
            End If
            SqlString = query
        End If
        Return SqlString
    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return ("EXIT")
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return ("EXIT")
    End Function

    ''' <summary>
    ''' An empty result means the contact passed. Only the first matching problem in each branch is
    ''' reported.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim QsoError = ""
        If IsEA(c) Then
            If c.sect <> "HQ" Then
                ' The range test compares text, not numbers, so the length check carries part of
                ' the rule. "1234" fails on length, "00500" sorts before "01001", and "53000"
                ' sorts after "52001". A Sect of exactly "HQ" skips all of these checks.
                If (Len(c.Sect) <> 5) OrElse (c.Sect < "01001") OrElse (c.Sect > "52001") Then
                    QsoError = "Missing/Invalid INE!"
                End If
            End If
        Else
            ' For non-EA stations, an empty box gives "Serial number needed" and a value such as
            ' "12A" gives "Only numbers allowed".
            If Len(c.Exchange1) = 0 Then
                QsoError = "Serial number needed"
            ElseIf Not IsNumeric(c.Exchange1) Then
                QsoError = "Only numbers allowed"
            End If
        End If
        Return (QsoError)
    End Function
    ''' <summary>
    ''' Adds log columns in display order, with widths in the host's units. The non-EA layout puts
    ''' SentNR after SentReport and makes Mode 400 wide instead of 500.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogInfo As LogItems = CObj_Renamed
        Dim LogInfoName As LogItem.LogItemNameType
        Dim LogInfoWidth As Short
        ' EA operators send the fixed exchange instead of a serial, so their layout has no SentNR
        ' column.
        If IsMeEA() Then
            LogInfoName = LogItem.LogItemNameType.Timestamp
            LogInfoWidth = 1500
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.CallSign
            LogInfoWidth = 1200
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Frequency
            LogInfoWidth = 900
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Mode
            LogInfoWidth = 500
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.SentReport
            LogInfoWidth = 500
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.ReceiveReport
            LogInfoWidth = 500
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Exchange1
            LogInfoWidth = 600
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Section
            LogInfoWidth = 600
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.IsMultiplier1
            LogInfoWidth = 400
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Points
            LogInfoWidth = 500
            LogInfo.Add(LogInfoName, LogInfoWidth)

        Else
            LogInfoName = LogItem.LogItemNameType.Timestamp
            LogInfoWidth = 1500
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.CallSign
            LogInfoWidth = 1200
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Frequency
            LogInfoWidth = 900
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Mode
            LogInfoWidth = 400
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.SentReport
            LogInfoWidth = 500
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.SentNR
            LogInfoWidth = 400
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.ReceiveReport
            LogInfoWidth = 500
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Exchange1
            LogInfoWidth = 600
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Section
            LogInfoWidth = 600
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.IsMultiplier1
            LogInfoWidth = 400
            LogInfo.Add(LogInfoName, LogInfoWidth)

            LogInfoName = LogItem.LogItemNameType.Points
            LogInfoWidth = 500
            LogInfo.Add(LogInfoName, LogInfoWidth)

        End If
    End Sub
    ''' <summary>
    ''' Both entry layouts use the same header text.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return ("Snt     Rcv      Exch")
    End Function

    ''' <summary>
    ''' EA operators get three entry boxes. Other operators get four, with a sent-number box placed
    ''' between SNT and RCV.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryInfo As LogItems = CObj_Renamed
        Dim EntryInfoName As LogItem.LogItemNameType
        Dim EntryInfoWidth As Short
        If IsMeEA() Then
            EntryInfoName = LogItem.LogItemNameType.SNTText
            EntryInfoWidth = 450
            EntryInfo.Add(EntryInfoName, EntryInfoWidth)

            EntryInfoName = LogItem.LogItemNameType.RCVText
            EntryInfoWidth = 450
            EntryInfo.Add(EntryInfoName, EntryInfoWidth)

            EntryInfoName = LogItem.LogItemNameType.Exchange1Text
            EntryInfoWidth = 700
            EntryInfo.Add(EntryInfoName, EntryInfoWidth)

        Else
            EntryInfoName = LogItem.LogItemNameType.SNTText
            EntryInfoWidth = 450
            EntryInfo.Add(EntryInfoName, EntryInfoWidth)

            EntryInfoName = LogItem.LogItemNameType.SntNrText
            EntryInfoWidth = 600
            EntryInfo.Add(EntryInfoName, EntryInfoWidth)

            EntryInfoName = LogItem.LogItemNameType.RCVText
            EntryInfoWidth = 450
            EntryInfo.Add(EntryInfoName, EntryInfoWidth)

            EntryInfoName = LogItem.LogItemNameType.Exchange1Text
            EntryInfoWidth = 700
            EntryInfo.Add(EntryInfoName, EntryInfoWidth)

        End If
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsEA(c) Then
            c.Sect = ExchTextBox.Text
        Else
            c.Exchange1 = ExchTextBox.Text
        End If
    End Sub
    ''' <summary>
    ''' Fills an empty exchange box for an EA station with the Sect value looked up by callsign,
    ''' whether or not the contact is a dupe. Non-EA stations and boxes that already hold text are
    ''' left as they are.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If IsEA(c) And Len(ExchTextBox.Text) = 0 Then

            If IsDupe Then
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")

            Else
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the box from whichever field SetRcvdExch writes for this kind of station.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        If IsEA(c) Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.Exchange1
        End If
    End Sub
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        ' SpotInfo is the text that will be included in a packet spot.  This is usually the
        ' information in the exchange that makes your contest unique. Serial numbers
        ' do not need to be spotted.
        If IsEA(c) Then
            Return c.Sect
        Else
            Return ""
        End If
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return (1)
    End Function

    ''' <summary>
    ''' Only the operator's own prefix picks the default exchange; the contact object ci is not
    ''' read.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If IsMeEA() Then Return ("18145")
        Return ("#")
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ("")
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ("")
    End Function
    ''' <summary>
    ''' Weekday counts Saturday as 1 through Friday as 7. The time of day is dropped, the weekday is
    ''' subtracted, and 1.5 days are added. A Saturday gives date − 1 + 1.5, which is that Saturday
    ''' at 12:00. A Sunday gives date − 2 + 1.5, which is the Saturday before at 12:00. A Friday
    ''' gives date − 7 + 1.5, which is the previous Saturday at 12:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + Date.FromOADate(1.5).ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is exactly one day after StartOfContest, so Sunday at 12:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    ''' <summary>
    ''' Every multiplier index m is counted once per band; the argument itself is not read.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Return IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return (30)
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        ' Most of the time this routine will return ("") which tells CYRETEC to just use the time stamp on the QSO
        Return ("")
    End Function

    ''' <summary>
    ''' For example, 300 points and 45 multipliers give 13500. mult2Count and Mult3Count are
    ''' ignored, which fits Nummults returning 1.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = PointTotal * Mult1Count
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "CME"
    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ("")
    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ("")
    End Function
    ''' <summary>
    ''' QSO serials are numbered per band only when the current station is multi-multi or multi-two.
    ''' </summary>
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return AlleRelCommon.Station.CurrentContestInstance.IsMultiMultiOrMultiTwo()
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        Return ("")
    End Function
    Friend Overrides Function MultiplierBands() As Short
        ' Multipliers are tracked across the band set named by kAllHFContestBands.
        Return (kAllHFContestBands)
    End Function
    Friend Function IsEA(ByRef c As Object) As Boolean
        ' This is used when working both an EA station and other stations... EA's send Sect,
        ' others send a serial number.
        IsEA = False
        ' Exact matches against EA, EA6, EA8 and EA9 return True. Any other prefix, including an
        ' empty one, returns False.
        Dim country As Object = c.CountryPrefix
        If country = "EA" OrElse country = "EA6" OrElse country = "EA8" OrElse country = "EA9" Then
            IsEA = True
        End If
    End Function

    Friend Function IsMeEA() As Boolean
        ' Uses the same four prefixes as IsEA but reads the operator's prefix from api, so
        ' Initialize must have run first.
        Dim MyCountry As String = api.MyCountryPrefix
        IsMeEA = False
        Select Case MyCountry
            Case "EA", "EA6", "EA8", "EA9"
                IsMeEA = True
        End Select
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
