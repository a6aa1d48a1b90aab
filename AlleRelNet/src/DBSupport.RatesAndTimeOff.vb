' Produces text reports and figures from the SQLite contact log for the current contest: peak
' rates over fixed windows, off-time periods and totals, same-frequency runs, notes, long-distance
' contacts and operator lists, plus a few small update statements. Most reports open a reader on
' DXLOG filtered by the contest's SQL where clause, walk the rows in order and concatenate lines
' under a header built from the contest description and station call. Gap arithmetic goes through
' the minute helpers (TruncateToMinute, AddAMinute, SubtractAMinute, FormatMinutesAsHHMM), so time
' off is measured in whole minutes. Functions that catch errors pass them to HandleError and
' return an empty, zero or default result.
Imports AlleRel.SharedCode
Imports System.Data.SQLite
Imports AlleRelCommon
Imports AlleRelCommon.ModLogInterface

Namespace AlleRel.Net
Partial Module DBSupport

    ''' <summary>
    ''' Returns an open reader with one row per band holding the highest sent serial number as
    ''' maxnr, ignoring rows whose Exchange1 marks them as QTC traffic; the caller must dispose the
    ''' reader.
    ''' </summary>
    Function QSONrsByBand() As SQLiteDataReader

        Dim SQL As String = "SELECT band, max(sentnr) AS maxnr From DXLOG where "
        SQL = SQL & Station.CurrentContestInstance.SQLWhereString()
        SQL = SQL & " And Exchange1 <> 'RQTC' and Exchange1 <> 'SQTC' "
        ' The 1900-01-01 value means no reset has been recorded; only when a reset time exists and
        ' the contest numbers serials per session are rows limited to those logged after it.
        If ResetDupesTime <> #1/1/1900# And UserDefContest.CIsSNPerSession Then
            SQL = SQL & " and TS > '" & uTS(ResetDupesTime) & "'"
        End If
        SQL = SQL & "GROUP BY band"

        QSONrsByBand = DXLogDb.ExecuteQuery(SQL)
    End Function

    ''' <summary>
    ''' Finds the busiest window of Period minutes with two readers over the same log: QSONr marks
    ''' the window start and QSONextr runs ahead counting contacts until it reaches a minute at or
    ''' past start plus Period. CurrentPeriod holds the count between the two pointers and drops by
    ''' one as the start advances. Example, Period 1, contacts at 12:00:10, 12:00:40, 12:01:05: the
    ''' first window ends at 12:01, both 12:00 contacts count, so MaxPeriod is 2, reported as 2.0
    ''' per minute and 120 per hour.
    ''' </summary>
    Function MaxContactsPerPeriod(Period As Integer) As String

        Dim LowTS1 As Date
        Dim LowTS2 As Date
        Dim HiTS As Date

        Dim CurrentPeriod As Integer
        Dim MaxPeriod As Integer

        ' Fixed 41 slots; an operator is added only when a new maximum is reached and the name is
        ' not already present.
        Dim Operators(40) As String
        Dim OperatorCount As Integer = 0
        Dim OPString As String

        MaxContactsPerPeriod = "No contacts in log"

        OperatorCount = 0
        OPString = "unknown operator(s)"

        Try
            Using QSONr As SQLiteDataReader = DXLogDb.LogDataReader()
                Using QSONextr As SQLiteDataReader = DXLogDb.LogDataReader()

                    ' Exiting here leaves the "No contacts in log" text set above as the result.
                    If QSONr.HasRows = False Then Exit Function
                    QSONr.Read()
                    QSONextr.Read()

                    CurrentPeriod = 0
                    MaxPeriod = 0

                    ' Timestamps are truncated to the whole minute by subtracting their seconds,
                    ' so windows align on minute boundaries.
                    HiTS = DateAdd(DateInterval.Second, -Second(QSONextr("TS")), QSONextr("TS"))

                    Do
                        'Get the next low date-Time
                        LowTS1 = QSONr("ts")
                        'truncate the period to next lowest minute
                        LowTS1 = DateAdd(DateInterval.Minute, Period, DateAdd(DateInterval.Second, -Second(LowTS1), LowTS1))
                        Do Until HiTS >= LowTS1
                            CurrentPeriod = CurrentPeriod + 1
                            If CurrentPeriod > MaxPeriod Then
                                MaxPeriod = CurrentPeriod
                                ' LowTS2 keeps the minute of the contact that set the current
                                ' maximum; it is the time printed in the result.
                                LowTS2 = HiTS
                                If Operators.Contains(NullsOk(QSONr("Operator"))) = False Then
                                    Operators(OperatorCount) = NullsOk(QSONr("Operator"))
                                    OperatorCount = OperatorCount + 1
                                    ' Once any operator is recorded the placeholder text is
                                    ' dropped, so the list printed later holds only operator
                                    ' names.
                                    OPString = ""
                                End If
                            End If
                            ' When the ahead reader runs out, counting stops for this window; the
                            ' outer loop still advances the start reader.
                            If QSONextr.Read() = False Then Exit Do
                            HiTS = DateAdd(DateInterval.Second, -Second(QSONextr("TS")), QSONextr("TS"))
                        Loop
                        ' The contact at the window start leaves the window before the next start
                        ' is read.
                        CurrentPeriod = CurrentPeriod - 1

                    Loop While QSONr.Read()

                End Using
            End Using

            For T As Integer = 1 To OperatorCount
                OPString = OPString & Operators(T - 1) & " "
            Next

            ' Rates come from MaxPeriod over Period, e.g. 25 contacts in a 10 minute window give
            ' 2.5 per minute and 150 per hour.
            MaxContactsPerPeriod = Format(LowTS2, "yyyy-MM-dd HHmm") & "Z - " & _
                Format(MaxPeriod / Period, "0.0") & " per minute  (" & _
                Period & " minute(s)), " & MaxPeriod / Period * 60 & _
                " per hour by " & OPString

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds the max-rate report from MaxContactsPerPeriod for 1, 10 and 60 minute windows under
    ''' the description and call header; returns a message when the contest has no contacts and an
    ''' empty string on error.
    ''' </summary>
    Function MaxRates() As String

        MaxRates = ""
        Try
            If Station.CurrentContestInstance.NumContacts() = 0 Then
                MaxRates = "No contacts have been made in this contest."
                Exit Function
            End If
            MaxRates = Station.CurrentContest.Description(FirstContactTS(), Station.CurrentContestInstance.NumContacts()) & Environment.NewLine
            MaxRates &= Station.MyCall & " Max Rates:" & Environment.NewLine & Environment.NewLine
            MaxRates &= MaxContactsPerPeriod(1) & Environment.NewLine
            MaxRates &= MaxContactsPerPeriod(10) & Environment.NewLine
            MaxRates &= MaxContactsPerPeriod(60) & Environment.NewLine & Environment.NewLine

        Catch ex As Exception
            HandleError(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Sums idle minutes between consecutive contacts, counting only gaps of at least the contest's
    ''' minimum off time, and returns 0 on error. Rows before the contest instance's start date are
    ''' skipped until the first one at or after it; every later row is used.
    ''' </summary>
    Function ComputeCumulativeTimeOff() As Long
        Dim TotalOff As Long = 0
        Dim InContest As Boolean = False
        Dim First As Long = 0
        Dim SecondTS As Date
        Dim FirstTS As Date
        Dim DiffMinutes As Long
        Dim MinOffTime As Integer


        Try
            ComputeCumulativeTimeOff = 0
            MinOffTime = Station.CurrentContest.MinimumOffTime()

            Using QSOS As SQLiteDataReader = DXLogDb.ExecuteQuery(String.Format("Select TS from DXLog where {0} order by TS", Station.CurrentContest.SQLWhereString))
                If QSOS.HasRows = False Then Exit Function
                Do While QSOS.Read
                    If Not InContest Then
                        If DateDiff(DateInterval.Second, Station.CurrentContestInstance.StartDate, QSOS("ts")) >= 0 Then
                            InContest = True
                        Else
                            Continue Do
                        End If
                    End If
                    If First = 0 Then
                        FirstTS = QSOS("ts")
                        First = First + 1
                    Else
                        ' Called once every 100 rows during this potentially long scan.
                        If First Mod 100 = 0 Then ReleaseControl("NotCW", False)

                        First = First + 1
                        SecondTS = QSOS("ts")
                        ' The earlier contact is rounded up to the next whole minute and the later
                        ' one down, so only fully idle minutes count. Example: 12:00:30 and
                        ' 12:35:10 give 12:01 to 12:35, 34 minutes.
                        DiffMinutes = DateDiff(DateInterval.Minute, FirstTS.AddSeconds(60 - FirstTS.Second), SecondTS.AddSeconds(-SecondTS.Second))
                        If DiffMinutes >= MinOffTime Then
                            TotalOff = TotalOff + DiffMinutes
                        End If
                        ' The current contact becomes the start of the next gap.
                        FirstTS = SecondTS
                    End If
                Loop
            End Using
        Catch ex As Exception
            HandleError(ex)
            TotalOff = 0
        End Try
        Return TotalOff

    End Function

    ''' <summary>
    ''' Builds the off-time report and totals, returned as a timeOnOff whose report starts empty and
    ''' whose totals start as "---". TimeOff is declared Object, so its fields are set late bound on
    ''' the same instance as timeOnOff. Three kinds of gap are measured in whole minutes: from
    ''' contest start to the first contact, between consecutive contacts, and after the last contact
    ''' up to now or contest end.
    ''' </summary>
    Function TimeOff() As Object

        Dim StartTS As Date
        Dim EndTS As Date
        Dim LastTS As Date
        Dim FirstTS As Date
        Dim First As Long

        Dim SingleOffPeriod As String
        Dim CumulativeTime As Long
        Dim Value As Long
        Dim MinOffTime As Integer
        Dim EndEarly As Date
        Dim endEarlyS As String
        Dim totalTimeHours As Double
        Dim timeOnOff As New timeOnOff
        Dim TotalTimeContest As Long
        Dim AllQSOsString As String

        timeOnOff.report = ""
        timeOnOff.totalOff = "---"
        timeOnOff.totalOn = "---"
        TimeOff = timeOnOff

        Try
            MinOffTime = Station.CurrentContest.MinimumOffTime()
            Using rdr As SQLiteDataReader = CurrentContestRdr()
                CumulativeTime = 0
                If Not rdr.HasRows Then
                    TimeOff.report = "No contacts have been made in this contest."
                    Exit Function
                End If

                AllQSOsString = Station.CurrentContest.Description(FirstContactTS(), Station.CurrentContestInstance.NumContacts()) & vbCrLf
                AllQSOsString &= Station.MyCall & " - " & "Off Times >= " & CStr(MinOffTime) & " Minutes" & vbCrLf & vbCrLf

                ' Despite its name totalTimeHours holds the contest length in minutes here; a
                ' first-to-last contact span longer than that means the log holds contacts outside
                ' the contest, so a warning is added.
                totalTimeHours = DateDiff("n", Station.CurrentContest.StartOfContest(FirstContactTS()), Station.CurrentContest.EndOfContest(FirstContactTS()), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                StartTS = FirstContactTS()
                EndTS = LastContactTS()

                If DateDiff("n", StartTS, EndTS, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > totalTimeHours Then
                    AllQSOsString &= "Warning The computed contest start date shown above does not match the log. This will cause the calculations below to be incorrect." & vbCrLf
                    AllQSOsString &= "  Remove contacts from the log entered before the contest start and after the contest end." & vbCrLf & vbCrLf
                End If

                'Get a representative start time allowing for the start time being a few seconds off the minute
                StartTS = TruncateToMinute(FirstContactTS())

                'compute any off time at the start of the contest.
                EndTS = SubtractAMinute(Station.CurrentContest.StartOfContest(FirstContactTS()))
                LastTS = StartTS


                ' totalTimeHours is reused for the seconds from the minute before contest start to
                ' the first contact's minute. Example: start 12:00, first contact 12:05:20 gives
                ' 11:59 to 12:05, 360 seconds, 6 minus 1 = 5, listed as 12:00Z - 12:04Z, 5 mins.
                totalTimeHours = DateDiff("s", EndTS, StartTS, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                Value = CLng((totalTimeHours / 60) - 1)

                ' A late start is listed for any positive gap, without the minimum off time
                ' applied to later gaps.
                If Value > 0 Then
                    SingleOffPeriod = Format(AddAMinute(EndTS), "yyyy-MM-dd HHmm") & "Z - " & _
                                    Format(SubtractAMinute(StartTS), "yyyy-MM-dd HHmm") & "Z     " & _
                                    FormatMinutesAsHHMM(Value) & _
                                    "  (" & Format(Value, "###") & " mins)   (Start late)" & vbCrLf

                    AllQSOsString &= SingleOffPeriod
                    CumulativeTime = CumulativeTime + Value

                End If

                Do While rdr.Read

                    ' First counts only contacts inside the contest, so this runs once per 100 of
                    ' them.
                    If First Mod 100 = 0 Then ReleaseControl("NotCW", False)
                    If rdr("TS") > Station.CurrentContest.EndOfContest(FirstContactTS()) Then ' Nothing after contest end counts as time off
                        Continue Do
                    End If
                    First = First + 1

                    EndTS = LastTS
                    StartTS = TruncateToMinute(rdr("ts"))
                    ' Minutes strictly between two contact minutes; contacts at 12:10 and 12:45
                    ' give 34 idle minutes, listed as 12:11Z - 12:44Z.
                    Value = DateDiff(DateInterval.Minute, EndTS, StartTS, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - 1

                    If Value >= MinOffTime Then
                        SingleOffPeriod = Format(AddAMinute(EndTS), "yyyy-MM-dd HHmm") & "Z - " & _
                                        Format(SubtractAMinute(StartTS), "yyyy-MM-dd HHmm") & "Z     " & _
                                        FormatMinutesAsHHMM(Value) & _
                                        "  (" & Format(Value, "###") & " mins)" & vbCrLf

                        AllQSOsString &= SingleOffPeriod
                        CumulativeTime = CumulativeTime + Value
                    End If
                    LastTS = StartTS

                Loop
            End Using

            StartTS = LastTS

            ' The trailing gap ends at the current UTC minute or the contest end, whichever is
            ' earlier, so a report during the contest counts only elapsed time.
            EndTS = TruncateToMinute(GMTNow)
            EndTS = Min(EndTS, Station.CurrentContest.EndOfContest(FirstContactTS))
            Value = DateDiff("s", StartTS, EndTS, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) / 60 - 1
            If Value >= 0 Then
                ' While the contest is still running the trailing gap must reach the minimum off
                ' time; after the end any gap is listed and flagged as an early end. The threshold
                ' is stored as an OLE date and read back with ToOADate, giving the same number.
                If TruncateToMinute(GMTNow) < Station.CurrentContest.EndOfContest(FirstContactTS()) Then
                    EndEarly = Date.FromOADate(MinOffTime)
                    endEarlyS = ""
                Else
                    EndEarly = Date.FromOADate(0)
                    endEarlyS = "(End early)"
                End If
                If Value >= EndEarly.ToOADate() Then
                    SingleOffPeriod = Format(AddAMinute(StartTS), "yyyy-MM-dd HHmm") & "Z - " &
                                Format(SubtractAMinute(EndTS), "yyyy-MM-dd HHmm") & "Z     " &
                                FormatMinutesAsHHMM(Value) &
                                "  (" & Format(Value, "###") & " mins)   " & endEarlyS & vbCrLf

                    AllQSOsString &= SingleOffPeriod
                    CumulativeTime = CumulativeTime + Value
                End If
            End If

            ' The total is printed only within 0 to 2880 minutes (48 hours); otherwise totalOff
            ' stays "---".
            If CumulativeTime >= 0 And CumulativeTime <= 60 * 48 Then
                TimeOff.totalOff = FormatMinutesAsHHMM(CumulativeTime)
                SingleOffPeriod = vbCrLf & "Total Time Off " & TimeOff.totalOff & "  (" & Format(CumulativeTime, "###") & " mins)" & vbCrLf
                AllQSOsString &= SingleOffPeriod
            End If

            FirstTS = FirstContactTS()
            StartTS = Station.CurrentContest.StartOfContest(FirstTS)
            EndTS = Min(TruncateToMinute(GMTNow), Station.CurrentContest.EndOfContest(FirstTS))
            ' On-time is elapsed contest minutes minus total off; a finished 24 hour contest with
            ' 150 minutes off gives 1290 minutes, shown as 21:30.
            TotalTimeContest = DateDiff("s", StartTS, EndTS, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) / 60 - CumulativeTime
            If TotalTimeContest >= 0 Then
                TimeOff.totalOn = FormatMinutesAsHHMM(TotalTimeContest)
                AllQSOsString = AllQSOsString & "Total Time On " & TimeOff.totalOn & "  (" & Format(TotalTimeContest, "####") & " mins)" & vbCrLf
            End If
            TimeOff.report = AllQSOsString
        Catch ex As Exception

            HandleError(ex)
            TimeOff.report = "Error " & CStr(Err.Number) & " - " & Err.Description & " in DBInterface.TimeOff"
            ' The returned object carries the error text plus whichever totals were set before the
            ' failure.
            Return timeOnOff
        End Try

    End Function

    Function SubtractAMinute(ByVal aDate As Date) As Date
        Return DateAdd(DateInterval.Minute, -1, aDate)
    End Function

    Function AddAMinute(ByVal aDate As Date) As Date
        Return DateAdd(DateInterval.Minute, +1, aDate)
    End Function

    ''' <summary>
    ''' Drops seconds by formatting to minute precision and parsing the text back into a Date with
    ''' CDate.
    ''' </summary>
    Function TruncateToMinute(ByVal aDate As Date) As Date
        TruncateToMinute = CDate(Format(aDate, "yyyy-MM-dd HH:mm"))
    End Function

    ''' <summary>
    ''' Hours are not wrapped at 24: 125 gives "02:05" and 1500 gives "25:00".
    ''' </summary>
    Function FormatMinutesAsHHMM(ByVal Minutes As Long) As String
        Dim Hours As Long
        Dim Minutes2 As Long
        Hours = Minutes \ 60
        Minutes2 = Minutes - (60 * Hours)
        FormatMinutesAsHHMM = Format(Hours, "00") & ":" & Format(Minutes2, "00")

    End Function
    ''' <summary>
    ''' Reports runs for one computer: consecutive contacts on the same frequency, compared after
    ''' rounding with CLng, listing those over 10 contacts with start, end, frequency, count, hourly
    ''' rate and operators. A different frequency closes the current run and starts a new one at
    ''' that contact.
    ''' </summary>
    Function Runs(ByVal aComputer As String) As String
        Dim StartTS As Date
        Dim EndTS As Date
        Dim Freq As Double
        Dim Count As Long = 1
        Dim Rate As Double
        Dim AllQSOs As String
        Dim Operators(40) As String
        Dim Rdr As SQLiteDataReader
        Dim OpIndex As Integer = 0

        Rdr = CurrentStationRdr(aComputer)
        Try

            If Rdr.HasRows = False Then
                Return "No contacts have been made in this contest for computer named: " & aComputer
            End If
            Rdr.Read()
            AllQSOs = Station.CurrentContest.Description(FirstContactTS, Station.CurrentContestInstance.NumContacts()) & vbCrLf
            AllQSOs = AllQSOs & Station.MyCall & " Runs >10 QSOs:" & " for computer named: " & aComputer & vbCrLf & vbCrLf


            StartTS = FirstContactTS()
            ' Freq comes from the first row, consumed by the Read above, so the loop starts at the
            ' second row with Count already 1 for the first.
            Freq = Rdr("QSXFreq")

            Do While Rdr.Read()
                If CLng(Rdr("QSXFreq")) = CLng(Freq) Then
                    Count = Count + 1
                    EndTS = Rdr("ts")
                    If DateDiff("s", StartTS, EndTS, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                        ' Rate is contacts per hour over the seconds from run start to the latest
                        ' contact; 12 contacts over 1800 seconds give 24.0/hr.
                        Rate = Count / (DateDiff("s", StartTS, EndTS, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) / 3600)
                    Else
                        Rate = 0
                    End If
                    'keep track of the operators doing the run
                    Dim OPString As String = Rdr("operator")
                    ' IndexOf searches only the first OpIndex slots, so names left from an earlier
                    ' run do not block adding an operator again.
                    If OpIndex = 0 OrElse Array.IndexOf(Operators, OPString, 0, OpIndex) < 0 Then
                        Operators(OpIndex) = OPString
                        OpIndex = OpIndex + 1
                    End If
                Else
                    If Count > 10 Then
                        AllQSOs = AllQSOs & Format(StartTS, "yyyy-MM-dd HHmm") & " - " & Format(EndTS, "HHmm") & "Z, " & _
                            Right("     " & Right(Space(7) & Format(Freq, 0), 5), 7) & " kHz, " & _
                            Count & " Qs, " & Format(Rate, "0.0") & "/hr "
                        ' Display list of operators for this run
                        For T As Integer = 1 To OpIndex
                            AllQSOs = AllQSOs & Operators(T - 1) & " "
                        Next
                        AllQSOs = AllQSOs & vbCrLf
                    End If
                    ' Again clear for next run
                    OpIndex = 0
                    StartTS = Rdr("ts")
                    Count = 1
                    Freq = Rdr("QSXFreq")
                End If
            Loop
            ' Inside the loop a run is reported only when the frequency changes, so the last run
            ' is checked here after the rows end.
            If Count > 10 Then
                AllQSOs = AllQSOs & Format(StartTS, "yyyy-MM-dd HHmm") & "Z - " & Format(EndTS, "HHmm") & ", " & _
                    Right("     " & Right(Space(7) & Format(Freq, 0), 5), 7) & " kHz, " & _
                    Count & " Qs, " & Format(Rate, "0.0") & "/hr" & vbCrLf
            End If
            AllQSOs = AllQSOs & vbCrLf

            Runs = AllQSOs

        Catch ex As Exception
            HandleError(ex)
            Runs = ""
            Exit Function
        Finally
            ' Runs on every exit path, including the early Return when there are no rows.
            CloseSQLiteDataReader(Rdr)
        End Try

    End Function

    ''' <summary>
    ''' Lists each contact of the current contest with a nonblank comment, in time order, as
    ''' operator, time, frequency, call and comment; a fixed message replaces the list when there
    ''' are no contacts or no comments.
    ''' </summary>
    Function Notes() As String
        Dim strSQL As String
        Dim Count As Integer = 0
        Dim tmpStr As String = ""
        strSQL = "Select * from DxLog where " & Station.CurrentContestInstance.SQLWhereString() & " order by TS"
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(strSQL)
            If Not rdr.HasRows Then Return "No contacts have been made in this contest."
            tmpStr = Station.CurrentContest.Description(FirstContactTS, Station.CurrentContestInstance.NumContacts()) & vbCrLf
            tmpStr &= Station.MyCall & " Notes:" & vbCrLf & vbCrLf
            Do While rdr.Read
                If Trim(rdr("Comment")).Length > 0 Then
                    tmpStr = tmpStr & rdr("Operator") & " " & _
                    Format(rdr("ts"), "yyyy-MM-dd HHmm") & "Z " & _
                    rdr("Freq") & " " & rdr("Call") & " - " & _
                    rdr("Comment") & vbCrLf
                    Count = Count + 1
                End If
            Loop
        End Using
        If Count = 0 Then tmpStr = tmpStr & "No notes for this contest."
        Notes = tmpStr
    End Function

    ''' <summary>
    ''' Lists contacts with Points above 699, which the heading reports as 700 km or more, grouped
    ''' by band and ordered by points, each printed through Contact.GenericPrintString with its
    ''' operator. One Contact instance is refilled from each row.
    ''' </summary>
    Function DistanceCheck() As String
        Dim strSQL As String
        Dim tmpStr As String = ""
        Dim aContact As Contact
        DistanceCheck = 0

        Try

            strSQL = "Select * from  dxlog where "
            strSQL &= Station.CurrentContestInstance.SQLWhereString()
            strSQL &= " and Points > 699 "
            strSQL &= " Order by band, points "

            Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(strSQL)

                tmpStr &= vbCrLf & "QSOs >= 700 km by band " & vbCrLf & vbCrLf
                If rdr.HasRows = False Then Exit Try
                aContact = New Contact
                Do While rdr.Read
                    aContact.FromRow(rdr, True)
                    tmpStr = tmpStr & aContact.GenericPrintString & " Op: " & aContact.Op & vbCrLf
                Loop

            End Using

            DistanceCheck = tmpStr

        Catch ex As Exception

            HandleError(ex)

        End Try
    End Function

    ''' <summary>
    ''' Resets the first multiplier flag on the given contest's rows whose Exchange1 is DX; the
    ''' update runs through ExecuteQuery and the returned reader is disposed at once.
    ''' </summary>
    Sub ClearMultiplier1(ByVal aContest As Contest)
        Dim SQL As String

        SQL = " Update DXLOG set IsMultiplier1=0 WHERE " & aContest.SQLWhereString() & " and Exchange1 = 'DX'"
        Using DXLogDb.ExecuteQuery(SQL)
        End Using

    End Sub

    ''' <summary>
    ''' Returns the distinct operators for contest number NR as a comma-separated string; each name
    ''' is prefixed with ", " and Mid drops the leading pair, so no rows give an empty string.
    ''' </summary>
    Function OperatorList(ByVal NR As Integer) As String

        Dim OPList As String = ""
        Dim OPListStripped As String = ""

        Dim SQL As String = "Select distinct Operator from dxlog where ContestNR = " & CStr(NR) & " "
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(SQL)
            Do While rdr.Read()
                OPList = OPList & ", " & rdr("Operator")
            Loop
        End Using
        OPListStripped = Mid(OPList, 3)

        Return OPListStripped

    End Function

    ''' <summary>
    ''' Blanks the subtype of every lookup row of the current contest's multiplier window type in
    ''' the admin database.
    ''' </summary>
    Private Sub ClearSubtype()
        Dim SqlCmd As String
        SqlCmd = "Update lookup set subtype = '' where type = '" & Station.CurrentContest.MultWindowType & "' and subtype <> ''"
        AdminDb.Execute(SqlCmd)
    End Sub
End Module
End Namespace
