' Defines the contest plug-in for the Asiatic Russia Championship. Only stations with the UA9
' country prefix may be worked, and each contact exchanges a serial number plus a two- or
' three-digit coordinate code. Initialize must run first, because it stores the plug-in API that
' the sent-exchange and Cabrillo routines read. QsoErrorString validates the coordinate code, and
' ComputePoints scores it as a grid distance from the operator's own station. The final score adds
' five per counted contact to those points, there are no multipliers, and the contest runs for two
' days from Saturday midnight.
Namespace AlleRel.Net
Class CAsRuChamp
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest through the stored API; SentExch and CabrilloString later depend
        ' on api being assigned here.
        api.AddChgContest("ASRUCHAMP", "Asiatic Russia Championship", "AS-CHAMP", "BOTH", 3, _
                          "Sect", "MiscText", "N/A", 2, 1, "3.0")

        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function
    Friend Overrides Function Nummults() As Short
        Return 0
    End Function
    ''' <summary>
    ''' Scores a contact as the latitude difference plus the longitude difference, in tens of
    ''' degrees, between the operator's station and the received code. The code's first digit is
    ''' latitude and its remaining one or two digits are longitude. A call shorter than three
    ''' characters, an empty code, a one-digit code or a zero received number each score 0, because
    ''' total keeps its default of 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim rtnVal As Integer = 0
        Dim stationLong As Short
        Dim receivedLat As Short
        Dim stationLat As Short
        Dim receivedLong As Short
        Dim total As Short

        If Len(c.CallSign) >= 3 Then 'no points for invalid calls

            If c.Exchange1 <> "" Then
                If Len(c.Exchange1) > 1 And c.NR <> 0 Then
                    receivedLat = Left(c.Exchange1, 1)
                    ' With a three-digit code the longitude takes two digits, so station 6/8 and
                    ' received "512" score |6-5| + |8-12| = 5.
                    receivedLong = Right(c.Exchange1, Len(c.Exchange1) - 1)

                    ' Assigning to Short rounds. Example: station 55.7N 83.1E gives stationLat 6 and
                    ' stationLong 8. Received "58" then scores |6-5| + |8-8| = 1.
                    stationLat = AlleRelCommon.Station.Latitude / 10
                    stationLong = Math.Abs(AlleRelCommon.Station.Longitude) / 10
                    total = Math.Abs(stationLat - receivedLat) + Math.Abs(stationLong - receivedLong)
                End If
                rtnVal = total
            End If
        End If
        Return rtnVal
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    ''' <summary>
    ''' Joins the coordinate code with the received number padded to four digits, so "58" and 17
    ''' give "580017".
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Exchange1 & Format(c.NR, "0000")
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' Uses the token FirstToken takes from the configured sent exchange, followed by the sent
        ' number padded to four digits.
        Return FirstToken(api.ContestSentExch(), " ") & Format(c.SentNR, "0000")
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return "OBLAST"
    End Function
    ''' <summary>
    ''' All three multiplier queries return the same "EXIT" text, in line with Nummults returning 0
    ''' and IsMultPer returning NoMults.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        MultSqlString = "EXIT"
    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function
    ''' <summary>
    ''' Checks run in a fixed order and the first failure wins: non-UA9 station, empty code,
    ''' non-numeric code of two or more characters, more than three characters, fewer than two, then
    ''' a zero received number. An empty result means the contact passed. A single non-digit skips
    ''' the numeric check but is still caught by the two-digit minimum. These limits keep the code
    ''' in the shape ComputePoints splits.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim retval As String = ""
        If IsWorkable(c) Then

            If c.Exchange1 = "" Then
                retval = "Missing coordinates!"
            Else
                If Len(c.Exchange1) > 1 AndAlso Not IsNumeric(c.Exchange1) Then
                    retval = "Check Coordinates !"
                Else
                    If Len(c.Exchange1) > 3 Then
                        retval = "Max. 3 digits for coordinates !"
                    Else
                        If Len(c.Exchange1) < 2 Then
                            retval = "Min. 2 digits for coordinates!"
                        Else
                            If c.NR = 0 Then
                                retval = "Check RcvdNr !!!"
                            End If
                        End If
                    End If
                End If
            End If
        Else
            retval = "Only Asiatic Russia stations allowed"
        End If
        QsoErrorString = retval
    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function
    ''' <summary>
    ''' Adds the log-view columns with their widths: time, call, frequency, mode, both serial
    ''' numbers, coordinate code and points.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim ci As LogItems = CType(CObj_Renamed, LogItems)

        ci.Add(LogItem.LogItemNameType.Timestamp, 1500)
        ci.Add(LogItem.LogItemNameType.CallSign, 1200)
        ci.Add(LogItem.LogItemNameType.Frequency, 900)
        ci.Add(LogItem.LogItemNameType.Mode, 600)
        ci.Add(LogItem.LogItemNameType.SentNR, 600)
        ci.Add(LogItem.LogItemNameType.Exchange1, 600)
        ci.Add(LogItem.LogItemNameType.NR, 700)
        ci.Add(LogItem.LogItemNameType.Points, 700)
    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Dim formattedString As String = ""

        ' Header text matching the three entry fields added in EntryWindowInfo.
        formattedString = "SntNR   Coord.    RcvdNR"
        Return formattedString
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim ci As LogItems = CType(CObj_Renamed, LogItems)

        ci.Add(LogItem.LogItemNameType.SntNrText, 1000)
        ci.Add(LogItem.LogItemNameType.Exchange1Text, 600)
        ci.Add(LogItem.LogItemNameType.RcvNrText, 800)
        ' ResetDupes is called only while ResetDupesTime still equals the literal compared here,
        ' so any other value already held is left alone.
        If ResetDupesTime = #1/1/1900# Then
            EntryWindow.ResetDupes("1300/200")
        End If
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' nothing happens
    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, _
                                      ByRef ExchTextBox As Object, _
                                      ByRef SectionTextBox As Object, _
                                      ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim retval As String
        ' Len is used as a Boolean, so any non-empty call qualifies. The value GetColumn returns
        ' for this call's Exchange1 column is copied into the exchange box, and an empty result
        ' leaves the box unchanged.
        If Len(c.CallSign) Then
            retval = GetColumn(c.CallSign, "Exchange1")
            If retval <> "" Then
                ExchTextBox.Text = retval
            End If
        End If

    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    Friend Overrides Function Version() As String
        ' Builds major.minor.revision from the application version and leaves out the build
        ' number.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Builds the default sent exchange from the station's own position in tens of degrees,
        ' followed by " #". Math.Round rounds halves to even, so 55.7N 83.1E gives "68 #", and
        ' 65.0N gives latitude 6, not 7.
        Return (Math.Round(AlleRelCommon.Station.Latitude / 10)) & Math.Abs(Math.Round(AlleRelCommon.Station.Longitude / 10)) & " #"
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' Only the exact prefix "UA9" is workable; QsoErrorString rejects every other station.
        If c.CountryPrefix = "UA9" Then 'Asiatic Russia
            IsWorkable = True
        Else
            IsWorkable = False
        End If
    End Function
    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        ' Weekday counted from Saturday is 1 on Saturday and 7 on Friday. Subtracting it, less
        ' one, from the date-only value lands on the Saturday on or before dte at midnight; for
        ' example, a Monday (weekday 3) moves back two days.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' Two days after that Saturday is the following Monday at midnight.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.NoMults
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Counts the current contest's claimed contacts whose ContactType is neither D nor N, then
    ''' adds five per contact to PointTotal; 40 such contacts and 180 points give 380. If none
    ''' qualify, the score is 0 whatever PointTotal holds. On a query error, HandleError is called
    ''' and 0 is returned. The multiplier counts are not used.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Dim LQsos As Decimal
        Dim SqlString As String
        Dim DOSQLReader As SQLite.SQLiteDataReader = Nothing
        LQsos = 0

        Dim ContactTypeD As String
        Dim ContactTypeN As String
        Dim res As Decimal
        Dim bonus As Decimal
        ContactTypeD = "D"
        ContactTypeN = "N"
        res = 0
        Try
            SqlString = "select count(*) as rowcnt from DXLOG where ContactType<>'" & ContactTypeD & "'and ContactType <> '" & ContactTypeN & _
                "' and ClaimedQSO = 1 and ContestNR = " & (Station.CurrentContestInstance.ContestNR)
            DOSQLReader = DXLogDb.ExecuteQuery(SqlString)
            ' The count query yields one row, and the loop keeps its value.
            Do While DOSQLReader.Read
                LQsos = DOSQLReader.Item("rowcnt")
            Loop
            If LQsos = 0 Then
                res = 0
            Else
                bonus = LQsos * 5
                res = PointTotal + bonus
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' Runs on error as well, so the reader is closed either way.
            DBSupport.CloseSQLiteDataReader(DOSQLReader)
        End Try
        Return res
    End Function
    Friend Overrides Function ScoreSqlString() As String
        ' SQL form of the same rule: summed points plus five per row.
        Return "Sum(points) + 5 * Count(*) as TotalScore"
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = ""
    End Function
    ''' <summary>
    ''' Builds a fixed-width line: own call in 13 columns, coordinate token in 3 and sent number in
    ''' 6, then the other call in 13, received code in 4 and received number in 6. Serial numbers
    ''' here are padded to three digits, not the four used by RcvdExch and SentExch.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim formattedString As String

        formattedString = api.StrPad(api.MyCall(), 13)
        formattedString = formattedString & api.StrPad(FirstToken(api.ContestSentExch(), " "), 3)
        formattedString = formattedString & api.StrPad(Format(c.SentNR, "000"), 6)

        formattedString = formattedString & api.StrPad(c.CallSign, 13)
        formattedString = formattedString & api.StrPad(c.Exchange1, 4)
        formattedString = formattedString & api.StrPad(Format(c.NR, "000"), 6)
        CabrilloString = formattedString
    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function
    Friend Overrides Function MultiplierBands() As Short
        ' Reports all HF contest bands, although no multipliers are counted.
        Return CType(kAllHFContestBands, Short)
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
