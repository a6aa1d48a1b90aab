' Keeps the call-history table in step with logged QSOs, checks the country data file against the
' copy loaded into the log database, and answers questions about earlier QSOs in the log.
' AddToCallHist merges the fields of one logged QSO row into the stored call-history record for
' that call and writes it back. IsLoadCTYDATVersion compares the country file's modification time
' with the version stored in the database and asks the user whether to re-import. LastQSOExchange
' builds a value from the newest QSO of the current contest and falls back on module-level Prior
' fields saved by its previous call, so its result depends on the order of calls.
' IsDupeQSOMinutesAgo finds the latest earlier QSO with the same call (and optionally band and
' mode) and tells whether it lies within a given number of minutes.
Option Explicit On

Imports System.Data.SQLite
Imports NorveNix

Namespace AlleRel.Net
Partial Module DBSupport

    ''' <summary>
    ''' The Prior fields hold the result of the last successful LastQSOExchange call; one is read
    ''' back when the matching column of the newest QSO is empty. All six get the same value at the
    ''' end of each successful call, so the fallback is always the previously returned exchange.
    ''' </summary>
    Private PriorNR As String
    Private PriorExchange1 As String
    Private PriorSect As String
    Private PriorMiscText As String
    Private PriorComment As String
    Private PriorPower As String

    ''' <summary>
    ''' Loads the stored call-history row for the call in rdr, or starts a record holding only that
    ''' call sign, then overwrites each field with the logged value when that value is not empty.
    ''' LastUpdateNote is changed to "Log update edit fields" when a stored value differs. rdr must
    ''' already be on a row with the columns Call, GridSquare, Sect, name, Exchange1, ts, MiscText,
    ''' Power, CK and ZN.
    ''' </summary>
    Public Sub AddToCallHist(ByVal rdr As SQLiteDataReader)
        Dim rdrLookup As SQLiteDataReader = Nothing

        Dim strLocator As String
        Dim CurrentCallHist As New CallHistory

        Try
            rdrLookup = CallHistRecordset(CStr(rdr.Item("Call")))

            With CurrentCallHist                'CallHistory
                .ClearCallHistory()

                If rdrLookup.Read Then
                    .FromRow(rdrLookup)
                Else
                    .CallSign = CStr(rdr.Item("Call"))
                End If

                ' HasRows is checked after Read and reports whether the lookup returned any row,
                ' so a call with no stored history is marked as a new entry; later steps may
                ' replace this note.
                If rdrLookup.HasRows Then
                    .LastUpdateNote = "Log update"
                Else
                    .LastUpdateNote = "Log update new entry"
                End If

                ' Locator1 holds the newest grid and Locator2 the one before it. Example: Locator1
                ' "FN31" and logged grid "FN42" gives Locator2 "FN31", Locator1 "FN42". When
                ' Locator1 is empty and Locator2 already equals the logged grid, Locator2 is moved
                ' up and cleared, so the grid is not kept twice.
                If Len(TrimNullsOk(rdr.Item("GridSquare"))) > 0 Then
                    strLocator = Trim$(CStr(rdr.Item("GridSquare")))
                    If .Locator1 = "" Then
                        If .Locator2 <> strLocator Then
                            .LastUpdateNote = "Log update edit fields"
                            .Locator1 = strLocator
                        Else
                            .LastUpdateNote = "Log update edit fields"
                            .Locator1 = .Locator2
                            .Locator2 = ""
                        End If
                    Else
                        If .Locator1 <> strLocator Then
                            .LastUpdateNote = "Log update edit fields"
                            .Locator2 = .Locator1
                            .Locator1 = strLocator
                        End If
                    End If
                End If

                ' Contests whose section ADIF name is "STATE" store the received section in State;
                ' all others store it in Sect. The values "DX" and "ERR" are never stored.
                Select Case Station.CurrentContest.SectionADIFName()
                    Case "STATE"

                        strLocator = TrimNullsOk(rdr.Item("Sect"))
                        If strLocator.Length > 0 Then
                            If strLocator <> "DX" AndAlso strLocator <> "ERR" Then
                                'unlikely thing that Country only QSO is in DB but here it is.
                                If .State <> strLocator Then .LastUpdateNote = "Log update edit fields"
                                .State = strLocator
                            End If
                        End If
                    Case Else

                        strLocator = TrimNullsOk(rdr.Item("Sect"))
                        If strLocator.Length > 0 Then
                            If strLocator <> "DX" AndAlso strLocator <> "ERR" Then
                                'unlikely thing that Country only QSO is in DB but here it is.
                                If .Sect <> strLocator Then .LastUpdateNote = "Log update edit fields"
                                .Sect = strLocator
                            End If
                        End If
                End Select

                strLocator = TrimNullsOk(rdr.Item("name"))
                If strLocator.Length > 0 Then
                    If .name <> strLocator Then .LastUpdateNote = "Log update edit fields"
                    .name = strLocator
                End If

                If Len(TrimNullsOk(rdr.Item("Exchange1"))) > 0 Then
                    Select Case Station.CurrentContest.Name

                        ' For these two contests Exchange1 is an age, so the birth date is the QSO
                        ' time minus that many years. Example: age "35" on a QSO gives a date 35
                        ' years before its ts. Val of non-numeric text is 0, which gives the QSO
                        ' time itself. An out-of-range result only logs a warning and leaves
                        ' BirthDate unchanged.
                        Case "ALLASIACW", "ALLASIASSB"

                            Try
                                .BirthDate = DateAdd(DateInterval.Year, -1 * Val(rdr.Item("Exchange1")), CDate(rdr.Item("ts")))
                            Catch ex As ArgumentOutOfRangeException
                                CYRETECTracer.Warning("Could not DateAdd without error: Exchange1: {0}, ContestStartDate: {1}", Val(rdr.Item("Exchange1")), rdr.Item("ts"))
                            End Try

                        Case Else


                    End Select

                End If


                ' Exchange1 is stored for every contest, except the value "DX".
                strLocator = TrimNullsOk(rdr.Item("Exchange1")) 'Showing age
                If strLocator.Length > 0 Then
                    If strLocator <> "DX" Then
                        If .Exchange1 <> strLocator Then .LastUpdateNote = "Log update edit fields"
                        .Exchange1 = strLocator
                    End If

                End If

                strLocator = TrimNullsOk(rdr.Item("MiscText")) ' Licensed year or naqp category
                If strLocator.Length > 0 Then
                    If .MiscText <> strLocator Then .LastUpdateNote = "Log update edit fields"
                    .MiscText = strLocator
                End If

                strLocator = TrimNullsOk(rdr.Item("Power"))
                If strLocator.Length > 0 Then
                    If .Power <> strLocator Then .LastUpdateNote = "Log update edit fields"
                    .Power = strLocator
                End If

                ' The check value is applied only for contests whose name starts with "SS" or that
                ' report IsARRLRR.
                If Left$(Station.CurrentContest.Name, 2) = "SS" OrElse Station.CurrentContest.IsARRLRR Then
                    If .CK <> rdr.Item("CK") Then .LastUpdateNote = "Log update edit fields"

                    .CK = CShort(rdr.Item("CK"))
                End If

                ' These contests store ZN as the ITU zone; all others store it as the CQ zone. A
                ' ZN that CShort cannot convert throws to the outer handler, and then ToRow is
                ' never reached.
                Select Case Station.CurrentContest.Name
                    Case "BSCI", "GCUP", "HBC", "IARU", "9ADX", "LZDX", "NAURYZDX", "RCCCUP", "RRTC", "RRTCT", "TRCDX", "TRCDIGI", "WRTC", "YUDX"
                        If .ITUZone <> rdr.Item("ZN") Then .LastUpdateNote = "Log update edit fields"

                        .ITUZone = CShort(rdr.Item("ZN"))
                    Case Else
                        If .CqZone <> rdr.Item("ZN") Then .LastUpdateNote = "Log update edit fields"

                        .CqZone = CShort(rdr.Item("ZN"))
                End Select
                ' Writes the merged record back; reached only when no step above threw, so a
                ' failure leaves the stored history unchanged.
                .ToRow()
            End With

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' Only the lookup reader is closed here, including on failure; rdr belongs to the
            ' caller and stays open.
            CloseSQLiteDataReader(rdrLookup)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a warning when the country file path is not valid. It only informs the user and does
    ''' not load or change anything.
    ''' </summary>
    Private Sub CheckCTYDATVersionExist()
        Try
            If Not IsFilePathValid(FilePathMgr.Wl_cty_Dat.FilePath) Then
                MsgBox("The " & FilePathMgr.Wl_cty_Dat.FileName & " file is missing from the program directory: " & FilePathMgr.FolderPathUserSupportFiles & vbNewLine & "Download the country file and place it into this directory to eliminate this message." & vbNewLine, MsgBoxStyle.Critical, "Missing Country File")
            End If
        Catch ex As Exception
            MsgBox("The date and time stored in " + strLogDBName + " has different format than the current Windows regional settings." & vbNewLine &
            "To correct select: Tools, Import country list from downloaded file.", MsgBoxStyle.Exclamation, "Country File Import Required")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the country file is newer than the stored version and the user
    ''' answers Yes. A stored version that does not parse leaves Date.MinValue, so any file counts
    ''' as newer. The one second added allows a small gap: stored 12:00:00 and file 12:00:00.8 is
    ''' not newer. With no prompt lngResult stays 0, which is not Yes, so the result is False. A
    ''' failure, such as FileDateTime throwing for a missing file, shows a message and returns
    ''' False.
    ''' </summary>
    Public Function IsLoadCTYDATVersion() As Boolean
        Dim wlCtyDatModificationDateTime As System.DateTime
        Dim wlCtyDatVerDateTime As System.DateTime = Date.MinValue
        Dim ret As Boolean = False
        Dim lngResult As Long

        Try
            'Read the date of the country file
            wlCtyDatModificationDateTime = FileDateTime(FilePathMgr.Wl_cty_Dat.FilePath)

            'Read a date from local database
            DateTime.TryParse(CTYDATVersion(), wlCtyDatVerDateTime)

            'If country file is newer than CountryList
            If Date.Compare(wlCtyDatVerDateTime.AddSeconds(1), wlCtyDatModificationDateTime) < 0 Then
                lngResult = MsgBox("The date/time of " + FilePathMgr.Wl_cty_Dat.FileName + " is newer than the country information loaded into " + strLogDBName + ". " & ControlChars.NewLine &
                             "Some callsign & zone determinations may not be accurate until this is completed." & ControlChars.NewLine & ControlChars.NewLine &
                             "Would you like to import the country list now?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal, "Out of Date Country File")
            End If

            ret = (MsgBoxResult.Yes = lngResult)
        Catch ex As Exception
            MsgBox("The date and time stored in " + strLogDBName + " has different format than the current Windows regional settings." & vbNewLine &
            "To correct select: Tools, Import country list from downloaded file.", MsgBoxStyle.Exclamation, "Country File Import Required")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Reads only the first row of the caller's reader, so the caller's query decides which QSO
    ''' counts as first. Returns that row's day of year (1 to 366), or 0 when the reader is Nothing,
    ''' is empty, or fails. The reader is not closed here.
    ''' </summary>
    Public Function FirstQSOJulianDate(ByVal rdr As SQLiteDataReader) As Integer
        Try
            If rdr IsNot Nothing AndAlso rdr.Read Then
                Return DatePart(DateInterval.DayOfYear, CDate(rdr.Item("TS")))
            Else
                Return 0
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Returns "" without a query unless the contest is in the list below or the user-defined
    ''' contest uses the LASTEXCH macro. On error it returns "??" and the Prior fields keep their
    ''' old values.
    ''' </summary>
    Public Function LastQSOExchange() As String
        Try
            LastQSOExchange = ""
            'moved "LASTEXCH" and "LASTTSN" macros to After Call to eliminate RST conditions
            Select Case Station.CurrentContest.Name

                ' The empty Case lets these contests go on to the query.
                Case "ROPOCO", "LZOPEN", "LZFIELD60", "LZDOMESTIC", "NRRLFYLKE", "MOROZ", "LZBALCHIK", "RUSFIELD"

                Case Else
                    If Not UserDefContest.CUsesLASTEXCHmacro Then
                        Exit Function
                    End If
            End Select

            'otherwise, get the last QSO in the log
            Using rdr1 As SQLiteDataReader = DXLogDb.ExecuteQuery(String.Format("Select * from DXLog where {0} order by TS Desc limit 1", Station.CurrentContest.SQLWhereString))

                If rdr1.HasRows = False Then
                    'first QSO in the log, use the initial with LASTEXCH removed
                    LastQSOExchange = Trim(Replace(Station.CurrentContestInstance.SentExchange, "{LASTEXCH}", "", 1, -1, CompareMethod.Text))
                    If LastQSOExchange = "001" OrElse LastQSOExchange = "#" Then
                        LastQSOExchange = "000"
                    End If
                Else
                    rdr1.Read()

                    ' Each visible entry field overwrites the result in turn, so the last visible
                    ' one in the order NR, Exchange1, Sect, MiscText, Comment, Power wins.
                    ' Example: with Sect and Power both visible, the Power value is returned. An
                    ' empty column falls back to its Prior field.
                    If Station.EntryWindowFor(1).RcvNrText.Visible Then
                        If Len(rdr1.Item("NR")) = 0 Then
                            LastQSOExchange = PriorNR
                        Else
                            LastQSOExchange = CStr(rdr1.Item("NR"))
                        End If
                    End If

                    If Station.EntryWindowFor(1).Exchange1Text.Visible Then
                        If Len(rdr1.Item("Exchange1")) = 0 Then
                            LastQSOExchange = PriorExchange1
                        Else
                            LastQSOExchange = CStr(rdr1.Item("Exchange1"))
                        End If
                    End If

                    If Station.EntryWindowFor(1).SectionText.Visible Then
                        If Len(rdr1.Item("Sect")) = 0 Then
                            LastQSOExchange = PriorSect
                        Else
                            LastQSOExchange = CStr(rdr1.Item("Sect"))
                        End If
                    End If


                    If Station.EntryWindowFor(1).MiscText.Visible Then
                        If Len(rdr1.Item("MiscText")) = 0 Then
                            LastQSOExchange = PriorMiscText
                        Else
                            LastQSOExchange = CStr(rdr1.Item("MiscText"))
                        End If

                        ' For the LZ and NRRL contests a MiscText longer than 2 characters is cut
                        ' to its first 3. For MOROZ and RUSFIELD, TmpLastSentExch is returned
                        ' instead of the received value.
                        Select Case Station.CurrentContest.Name
                            Case "LZOPEN", "LZFIELD60", "LZDOMESTIC", "NRRLFYLKE", "LZBALCHIK"
                                If Len(rdr1.Item("MiscText")) > 2 Then
                                    LastQSOExchange = Strings.Left(CStr(rdr1.Item("MiscText")), 3)
                                End If

                            Case "MOROZ", "RUSFIELD"

                                LastQSOExchange = TmpLastSentExch   'return the sent exchange from the last QSO made

                        End Select

                        ' For user-defined contests using the macro, a MiscText longer than 2
                        ' characters is cut to 3 characters when numeric and to 5 otherwise.
                        ' Example: "12345" gives "123" and "ABCDEFG" gives "ABCDE".
                        If UserDefContest.CUsesLASTEXCHmacro _
                                        AndAlso Len(rdr1.Item("MiscText")) > 2 Then
                            If IsNumeric(rdr1.Item("MiscText")) Then
                                LastQSOExchange = Strings.Left(CStr(rdr1.Item("MiscText")), 3)
                            Else
                                LastQSOExchange = Strings.Left(CStr(rdr1.Item("MiscText")), 5)
                            End If
                        End If
                    End If

                    If Station.EntryWindowFor(1).CommentText.Visible Then
                        If Len(rdr1.Item("Comment")) = 0 Then
                            LastQSOExchange = PriorComment
                        Else
                            LastQSOExchange = CStr(rdr1.Item("Comment"))
                        End If
                    End If

                    If Station.EntryWindowFor(1).PowerText.Visible Then
                        If Len(rdr1.Item("Power")) = 0 Then
                            LastQSOExchange = PriorPower
                        Else
                            LastQSOExchange = CStr(rdr1.Item("Power"))
                        End If
                    End If
                End If

            End Using

            ' All six fallbacks get the returned value, so the next call can use it when the
            ' newest QSO has an empty column.
            PriorNR = LastQSOExchange
            PriorExchange1 = LastQSOExchange
            PriorSect = LastQSOExchange
            PriorMiscText = LastQSOExchange
            PriorComment = LastQSOExchange
            PriorPower = LastQSOExchange

        Catch ex As Exception
            HandleError(ex, "", "", "")
            LastQSOExchange = "??"
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the latest claimed QSO with this call before Qtime lies less than
    ''' AllowableTime minutes away. An empty call or a Nothing mode returns False with no query.
    ''' Quotes in the call and mode are doubled before they go into the SQL.
    ''' </summary>
    Public Function IsDupeQSOMinutesAgo(ByVal CallSign As String, ByVal Freq As String, ByVal Qtime As DateTime, ByVal AllowableTime As Long, Optional ByVal CompareToSecond As Boolean = True, Optional ByVal IgnoreBand As Boolean = False, Optional ByVal InfoStatus As Boolean = True, Optional ByVal ThisMode As String = "") As Boolean
        Dim sqlstring As String = ""
        Dim ts As DateTime
        Dim iDuration As Long
        Dim sDuration As Single

        Try

            IsDupeQSOMinutesAgo = False

            If Len(CallSign) = 0 Then Exit Function
            If ThisMode Is Nothing Then Exit Function

            If IgnoreBand Then
                sqlstring = "select ts from DXLog where Call = '" & Replace(CallSign, "'", "''") & "' and " & Station.CurrentContestInstance.ClaimedQSOSQLWhereString & " and ts < '" & uTS(Qtime) & "'"
            Else
                sqlstring = "select ts from DXLog where Call = '" & Replace(CallSign, "'", "''") & "' and " & Station.CurrentContestInstance.ClaimedQSOSQLWhereString & " and band = " & uNum(BandFor(Val(Freq))) & " and ts < '" & uTS(Qtime) & "'"
            End If

            If ThisMode.Length > 0 Then
                ' treat USB and LSB as the same mode
                If Right$(ThisMode, 2) = "SB" Then
                    sqlstring = sqlstring & " and (Mode = 'USB' or Mode = 'LSB')"
                Else
                    sqlstring = sqlstring & " and Mode = '" & Replace(ThisMode, "'", "''") & "'"
                End If
            End If

            ' Descending order puts the latest earlier QSO first; only that row is checked.
            sqlstring = sqlstring & " order by ts desc"

            Using DupeCheckQSO As SQLiteDataReader = DXLogDb.ExecuteQuery(sqlstring)
                If DupeCheckQSO.HasRows Then
                    DupeCheckQSO.Read()
                    ts = CDate(DupeCheckQSO.Item("TS"))
                    If CompareToSecond Then
                        ' Second precision: the gap in seconds is divided by 60. Example: 150
                        ' seconds gives 2.5 minutes, which is under an AllowableTime of 3, so the
                        ' QSO is a dupe.
                        sDuration = Math.Abs(DateDiff("s", ts, Qtime))
                        sDuration = sDuration / 60

                        If sDuration < AllowableTime Then
                            IsDupeQSOMinutesAgo = True
                        End If
                        If InfoStatus Then
                            ShowInfoStatus(CallSign & " worked " & Format(sDuration, "0.00") & " minutes ago")
                        End If
                    Else
                        ' if call is LZ1TEST, Lets make it interesting
                        If Station.MyCall = "LZ1TEST" Then AllowableTime = 2
                        ' Minute precision: both times are cut to the minute before DateDiff.
                        ' Example: 12:00:59 and 12:02:00 give 2 minutes, although only 61 seconds
                        ' passed.
                        iDuration = Math.Abs(DateDiff("n", CDate(ts.ToString("yyyy/MM/dd HH:mm")), CDate(Qtime.ToString("yyyy/MM/dd HH:mm"))))
                        If iDuration < AllowableTime Then
                            IsDupeQSOMinutesAgo = True
                        End If
                        If InfoStatus Then
                            ShowInfoStatus(CallSign & " worked " & iDuration & " minutes ago")
                        End If
                    End If

                Else
                    ' With no earlier QSO the status text is cleared only when InfoStatus is set
                    ' and the user-defined contest has no CDupeQSOMinutesAgo value.
                    If InfoStatus And UserDefContest.CDupeQSOMinutesAgo = "" Then ShowInfoStatus("")
                End If
            End Using

        Catch ex As Exception
            HandleError(ex, "", "", "")
            ' Any failure, including a query error, is reported as not a dupe.
            IsDupeQSOMinutesAgo = False
        End Try

    End Function

End Module
End Namespace
