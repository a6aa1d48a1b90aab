' Holds shared helpers for a station-logging program: callsign parsing and plausibility checks,
' passing a worked call to another multi-op station, loading the defaults file into the Settings
' table, exporting macro buttons, and per-band serial number bookkeeping. The serial numbers live
' in shared arrays: QSONumbers (highest number per band index), LastQSONr and ReservedQSONumber
' (indexed by radio 1 or 2). GetQSONrsByBand rebuilds QSONumbers from the database, lifts it by
' any reservations and derives LastQSONr. NextQSONumber and SetReservedQsoNumber read and raise
' those counters. ClearSerialNumbers zeroes everything and then rebuilds through GetQSONrsByBand.
Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "CGlobalVariables"

#End Region

    ''' <summary>
    ''' Picks the part of a callsign that is handed to suffix. Empty input returns "QRP". A call
    ''' with two slashes uses the segment between them, a call with one slash uses the part before
    ''' it, and a call with no slash or a leading slash is passed whole.
    ''' </summary>
    Public Function GetLastCallSuff(ByVal Callsign As String) As String

        Dim i As Integer
        If Callsign = "" Then Return "QRP"

        i = InStr(Callsign, "/")
        'Callsign has at least one "/" e.g CALL/P
        If i >= 2 Then
            'Make sure that there is a second / after the first one e.g CALL/W2/P
            If InStr(Microsoft.VisualBasic.Right(Callsign, Microsoft.VisualBasic.Len(Callsign) - i), "/") > 0 Then
                ' Continuing "CALL/W2/P": Callsign becomes "W2/P", the slash is found at 3, and
                ' Left gives "W2".
                Callsign = Microsoft.VisualBasic.Right(Callsign, Microsoft.VisualBasic.Len(Callsign) - i)
                i = InStr(Callsign, "/")
                Return suffix(Microsoft.VisualBasic.Left(Callsign, i - 1))
            Else
                ' A single slash, as in "CALL/P", sends "CALL".
                Return suffix(Microsoft.VisualBasic.Left(Callsign, i - 1))
            End If
        Else
            Return suffix(Callsign)
        End If
    End Function

    ''' <summary>
    ''' Sends the active call, or else the last call logged in the focus window, to station stn with
    ''' its pass frequency. It also queues a "Passed Station" packet row, remembers the frequency
    ''' for the active radio and shows it. A Nothing stn does nothing.
    ''' </summary>
    Public Sub PassCurrentLastQSO(ByRef stn As MultiStation)

        Dim sMessage As String
        Dim MultiCall As String
        Dim PassFreq As Double

        If TypeName(stn) <> "Nothing" Then
            ' A zero pass frequency is reported back to that station and nothing is passed.
            If stn.PassOrCQFrequency = 0 Then
                MultiOpMgr.SendMessage(stn.ComputerName & " I wanted to pass a station, but your pass freq is 0.")
                Exit Sub
            End If
            sMessage = "Passing "
            If Microsoft.VisualBasic.Len(Station.ActiveContact.CallSign) > 0 Then
                MultiCall = Station.ActiveContact.CallSign
            Else
                MultiCall = LastContactLogged(Station.FocusWindowNr).CallSign
            End If
            ' A nonzero length converts to True, so an empty call passes nothing.
            If MultiCall.Length Then
                sMessage = sMessage & MultiCall
                sMessage = sMessage & " on " & String.Format(stn.PassOrCQFrequency, 0.0)
                Packet.AddRowForImmediateProcessing(MultiCall, uTS(GMTNow), stn.PassOrCQFrequency, " Passed Station", stn.PassOrCQFrequency, Station.MyCall)
                MultiOpMgr.SendMessage(stn.ComputerName & " " & sMessage)
                PassFreq = stn.PassOrCQFrequency
                ' Recorded per radio number of the active radio.
                LastFrequencyPassed(Station.ActiveRadio.RadioNr) = PassFreq
                ' Frequencies within 0.06 of a whole number are shown without decimals. For
                ' example, 14025.04 shows "14025" and 14025.5 shows "14025.5". The radio prefix is
                ' added only when IsSO1V is False.
                If Math.Abs(PassFreq - CInt(PassFreq)) < 0.06 Then
                    If IsSO1V Then
                        ShowMessage("{LastPassedFreq} = " & CInt(PassFreq))
                    Else
                        ShowMessage("Radio" & Station.ActiveRadio.RadioNr.ToString & ": {LastPassedFreq} = " & CInt(PassFreq))
                    End If
                Else
                    If IsSO1V Then
                        ShowMessage("{LastPassedFreq} = " & Format$(PassFreq, "0.0"))
                    Else
                        ShowMessage("Radio" & Station.ActiveRadio.RadioNr.ToString & ": {LastPassedFreq} = " & Format$(PassFreq, "0.0"))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rejects text that is plausibly not a callsign, one test at a time, and returns True only if
    ''' every test passes. The tests exclude pure numbers, lengths outside 3 to 15, signal reports
    ''' such as "5NN" or anything containing "599", and grid squares. They also exclude text with no
    ''' digit, text with invalid characters, and calls ending in a digit.
    ''' </summary>
    Public Function IsValidCall(SCall As String) As Boolean
        IsValidCall = False
        If Microsoft.VisualBasic.IsNumeric(SCall) Then Exit Function
        If Microsoft.VisualBasic.Len(SCall) > 15 Then Exit Function
        If Microsoft.VisualBasic.Len(SCall) < 3 Then Exit Function
        If SCall = "5NN" Or SCall = "5nn" Or InStr(SCall, "599") > 0 Then Exit Function
        ' Five characters made of four digits and a trailing Z, such as "1234Z", are rejected.
        If Microsoft.VisualBasic.Len(SCall) = 5 And IsNumeric(Microsoft.VisualBasic.Left(SCall, 4)) And (Microsoft.VisualBasic.Right(SCall, 1) = "Z" Or Microsoft.VisualBasic.Right(SCall, 1) = "z") Then Exit Function
        If IsValidGridCheck(SCall, Microsoft.VisualBasic.Len(SCall)) Then Exit Function
        If Not HasNumber(UCase$(SCall)) Then Exit Function
        If Not ValidChars(UCase$(SCall)) Then Exit Function
        'a valid call cannot end in a number
        If IsNumeric(Microsoft.VisualBasic.Right$(NormalizeCall(SCall), 1)) Then Exit Function

        'if it passed everything, maybe this is a valid call?
        Return True


    End Function

    ''' <summary>
    ''' Starts from True and returns False when the first character is a digit or the second-to-last
    ''' character is a digit. For example, "K1AB" gives True and "K1A" gives False. Input shorter
    ''' than 2 characters gives True.
    ''' </summary>
    Public Function IsTwoLetterSuffix(ByVal CallSign As String) As Boolean

        IsTwoLetterSuffix = True
        If Microsoft.VisualBasic.Len(CallSign) < 2 Then Exit Function
        If Microsoft.VisualBasic.IsNumeric(Microsoft.VisualBasic.Left$(CallSign, 1)) Then
            IsTwoLetterSuffix = False
            Exit Function
        End If
        If Microsoft.VisualBasic.IsNumeric(Microsoft.VisualBasic.Mid$(CallSign, (Microsoft.VisualBasic.Len(CallSign) - 1), 1)) Then
            IsTwoLetterSuffix = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' False during shutdown, outside multi-user mode, or when no MultiOpMgr exists; otherwise the
    ''' answer comes from MultiOpMgr.IsMaster.
    ''' </summary>
    Public Function IsMultiUserMaster() As Boolean

        IsMultiUserMaster = False
        If CWIFMain.IsShuttingDown Then Exit Function
        If IsMultiUser = False Then Exit Function
        If TypeName(MultiOpMgr) = "Nothing" Then Exit Function

        Return MultiOpMgr.IsMaster
    End Function

    ''' <summary>
    ''' Scores may be reported by a single-user station or by the multi-user master only.
    ''' </summary>
    Public Function IsScoreReportingAllowed() As Boolean

        Return ((Not IsMultiUser) OrElse IsMultiUserMaster)

    End Function
    ''' <summary>
    ''' Returns CurrentOperator unless it is empty or StationCallOnly is set; otherwise the call is
    ''' derived from Station.MyCall. Any exception is passed to HandleError and the value built so
    ''' far (initially "") is returned.
    ''' </summary>
    Public Function OpOrStationCall(Optional StationCallOnly As Boolean = False) As String

        Dim MyCallArray() As String

        OpOrStationCall = ""
        Try
            If Station Is Nothing Then
                OpOrStationCall = ""
                Exit Function
            End If

            If Microsoft.VisualBasic.Len(CurrentOperator) = 0 Or StationCallOnly Then
                MyCallArray = Microsoft.VisualBasic.Split(Station.MyCall, "/")

                ' With one slash the longer part wins, so "W1AW/3" and "VP2/W1AW" both give
                ' "W1AW". Parts of equal length, or two or more slashes, give the call with its
                ' slashes removed, as "AB/CD" gives "ABCD".
                If UBound(MyCallArray) = 0 Then
                    OpOrStationCall = Station.MyCall
                ElseIf UBound(MyCallArray) = 1 Then
                    If Microsoft.VisualBasic.Len(MyCallArray(0)) > Microsoft.VisualBasic.Len(MyCallArray(1)) Then
                        OpOrStationCall = MyCallArray(0)
                    ElseIf Microsoft.VisualBasic.Len(MyCallArray(0)) = Microsoft.VisualBasic.Len(MyCallArray(1)) Then
                        OpOrStationCall = ReplaceAll(Station.MyCall, "/", "")
                    Else
                        OpOrStationCall = MyCallArray(1)
                    End If
                Else
                    OpOrStationCall = ReplaceAll(Station.MyCall, "/", "")
                End If
            Else
                OpOrStationCall = CurrentOperator
            End If
            ' Guarantees callers a string rather than Nothing.
            If OpOrStationCall Is Nothing Then
                Return ""
            End If
            Return OpOrStationCall
        Catch ex As Exception
            HandleError(ex)
        End Try
        Return OpOrStationCall
    End Function
    ''' <summary>
    ''' Replaces the Settings table with the lines of the defaults file. Each non-empty line not
    ''' starting with ";" is read as Section,Key,Default, with tabs turned into spaces and single
    ''' quotes doubled for the SQL literal. A line with fewer than three fields throws and ends in
    ''' the catch path.
    ''' </summary>
    Public Function ImportSettings() As Boolean
        Dim aLine As String
        Dim Temp() As String
        Dim FileNr As Integer = 101
        Dim dbName As String = ""
        Dim FirstSqlString As String = ""

        ImportSettings = False

        Try
            dbName = FilePathMgr.DefaultSetting.FilePath
            FileOpen(FileNr, dbName, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)

            aLine = "'"

            ' All existing settings are removed before the transaction begins.
            AdminDb.ExecuteNonQuery("Delete from Settings")
            AdminDb.BeginTransaction()

            Do Until EOF(FileNr)
                aLine = LineInput(FileNr)
                aLine = Trim(aLine)
                If Left(aLine, 1) <> ";" And Len(aLine) > 0 Then
                    aLine = ReplaceAll(aLine, Chr(9), " ")
                    Temp = Split(aLine, ",")
                    ' Uses TrimNoNull on the Default value so that a blank value is stored as a
                    ' single space.
                    Dim aString As String = "Replace into Settings (Section, Keyy, ""Default"") " &
                        "values ('" & Trim(Temp(0)).Replace("'", "''") & "', '" & Trim(Temp(1)).Replace("'", "''") & "', '" & TrimNoNull(Temp(2)).Replace("'", "''") & "')"

                    'Don't write out the new database version until the end. This will ensure that if we lost import, but it indicated it worked, we could re-import
                    If Temp(0) = "General" And Temp(1) = "Version" Then
                        FirstSqlString = aString
                    Else
                        AdminDb.ExecuteNonQuery(aString)
                    End If

                End If
            Loop

            ' The General/Version row is written only after every other row has succeeded.
            AdminDb.ExecuteNonQuery(FirstSqlString)
            AdminDb.CommitTransaction()
            ' Keys looked up before the import (and missed) find their defaults now.
            AdminDb.DefaultSettingsDict.Clear()

            FileClose(FileNr)

        Catch ex As Exception
            HandleError(ex)
            ' Rows executed before the error are committed, so a failed import leaves a partial
            ' table.
            AdminDb.CommitTransaction()
            MsgBox("Import Settings Failed", vbExclamation, "Import Settings")
            FileClose(FileNr)
        End Try

    End Function

    ''' <summary>
    ''' Trims the string and turns an empty result (including from Nothing) into one space.
    ''' </summary>
    Public Function TrimNoNull(ByVal aString As String) As String
        TrimNoNull = Trim(aString)
        If TrimNoNull.Length = 0 Then
            TrimNoNull = " "
        End If

    End Function


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Scans the defaults file for the first non-comment line whose first two fields are General
    ''' and Version, compared case-insensitively. It returns the third field when that field is
    ''' numeric. A missing line, a non-numeric value, a line too short to have a third field, or any
    ''' file error yields 0.
    ''' </summary>
    Public Function GetDefaultsVersionNumber() As Integer
        Dim aLine As String
        Dim Temp() As String
        Dim FileNr As Integer = 101
        Dim dbName As String = ""

        GetDefaultsVersionNumber = 0

        Try
            dbName = FilePathMgr.DefaultSetting.FilePath
            FileOpen(FileNr, dbName, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)

            aLine = "'"
            Do Until EOF(FileNr)
                aLine = LineInput(FileNr)
                aLine = Trim(aLine)
                If Left(aLine, 1) <> ";" Then
                    aLine = ReplaceAll(aLine, Chr(9), " ")
                    Temp = Split(aLine, ",")
                    ' An empty line splits into one field, so the UBound test skips it.
                    If UBound(Temp) >= 1 AndAlso UCase$(Trim$(Temp(0))) = "GENERAL" AndAlso UCase$(Trim$(Temp(1))) = "VERSION" Then
                        If IsNumeric(Trim$(Temp(2))) Then
                            GetDefaultsVersionNumber = Trim$(Temp(2))
                        End If
                        FileClose(FileNr)
                        Exit Function
                    End If
                End If
            Loop
            FileClose(FileNr)
        Catch
            FileClose(FileNr)
        End Try

    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Rebuilds QSONumbers from the highest logged number per band. Each radio's reservation lifts
    ''' the counter of the band that radio is on. LastQSONr is then set for both radios, and the
    ''' counts are sent to other stations when IsBroadcast is set in multi-user mode.
    ''' </summary>
    Public Sub GetQSONrsByBand(ByVal IsBroadcast As Boolean)

        Dim I As Integer
        Dim rdr As SQLite.SQLiteDataReader

        'If not in multiuser mode or in multiuser mode and your the master, we get the rows from the database.
        'If you are a slave, then the counts will be broadcast to you.

        rdr = DBSupport.QSONrsByBand()
        Try

            ' Every band is zeroed first, so bands absent from the query end at 0.
            For i = 0 To UBound(QSONumbers)
                QSONumbers(i) = 0
            Next i

            'database looks like a query returning
            'Band, maxnr
            '1.8, 3
            '3.5, 9
            '14.0, 3
            'where Band is in integer form. To use as array index we need to lookup correspondingBandNr using frequency
            If Not rdr.HasRows Then
                ' The right radio uses Max, so when both radios share a band it does not lower the
                ' left radio's reservation. For example, both on 14 MHz with reservations 5 and 0
                ' leaves that band at 5. This path exits before the broadcast and the LastQSONr
                ' update below.
                QSONumbers(BandIndexFor(Station.leftRadio.Frequency)) = ReservedQSONumber(1) 'No contacts logged so far but use prior values
                QSONumbers(BandIndexFor(Station.rightRadio.Frequency)) = Max(ReservedQSONumber(2), QSONumbers(BandIndexFor(Station.rightRadio.Frequency)))
                Exit Sub
            End If

            While rdr.Read
                ' The stored band value is scaled by 1000 into the frequency units BandIndexFor
                ' takes.
                i = BandIndexFor(rdr("Band") * 1000.0)
                If i = 0 Then
                    'For enough contests.
                    i = 1
                End If
                ' The database maximum is raised to a radio's reservation when that radio is on
                ' this band. For example, a band maximum of 41 with radio 1 holding 42 gives 42.
                QSONumbers(i) = rdr("maxnr")
                If BandIndexFor(Station.leftRadio.Frequency) = i Then
                    QSONumbers(i) = Max(ReservedQSONumber(1), QSONumbers(i))
                End If

                If BandIndexFor(Station.rightRadio.Frequency) = i Then
                    QSONumbers(i) = Max(ReservedQSONumber(2), QSONumbers(i))
                End If
            End While
        Finally
            If rdr IsNot Nothing Then
                rdr.Dispose()
            End If
        End Try

        If IsMultiUserAndMultiOpMgr() Then
            If IsBroadcast Then
                MultiOpMgr.SendQSONrs()
            End If
        End If
        ' By-band contests give each radio its own band's counter; otherwise both radios get the
        ' highest number over all bands.
        If Station.CurrentContest.IsQsoNumbersByBand Then
            LastQSONr(1) = QSONumbers(BandIndexFor(Station.RadioFor(1).Frequency))
            LastQSONr(2) = QSONumbers(BandIndexFor(Station.RadioFor(2).Frequency))
        Else
            LastQSONr(1) = MaxQSONr()
            LastQSONr(2) = MaxQSONr()
        End If
    End Sub

    ''' <summary>
    ''' Returns the value GetQSONrsByBand last stored for that radio; RadioNR is untyped and used
    ''' directly as the index.
    ''' </summary>
    Public Function LastQSONumber(ByVal RadioNR) As Long
        Return LastQSONr(RadioNR)

    End Function


    ''' <summary>
    ''' Returns 0 when every band counter is 0 or negative.
    ''' </summary>
    Public Function MaxQSONr() As Long
        Dim i As Integer
        Dim Max As Long
        Max = 0
        For i = 0 To UBound(QSONumbers)
            If QSONumbers(i) > Max Then
                Max = QSONumbers(i)
            End If
        Next
        Return Max
    End Function

    ''' <summary>
    ''' Returns one more than the counter of the radio's current band, or one more than the overall
    ''' maximum when numbers are not kept per band.
    ''' </summary>
    Public Function NextQSONumber(ByVal RadioNR As Integer) As Long
        If Station.CurrentContest.contestobj.IsQsoNumbersByBand Then
            Return QSONumbers(BandIndexFor(Station.RadioFor(RadioNR).Frequency)) + 1
        Else
            Return MaxQSONr() + 1
        End If
    End Function

    ''' <summary>
    ''' Reservations are zeroed before the rebuild so they cannot lift the counters that
    ''' GetQSONrsByBand restores from the database.
    ''' </summary>
    Public Sub ClearSerialNumbers(Optional IsBroadcast As Boolean = True)
        LastQSONr(1) = 0
        LastQSONr(2) = 0
        ReservedQSONumber(1) = 0
        ReservedQSONumber(2) = 0
        LastContactLogged(1).SentNR = 0
        LastContactLogged(2).SentNR = 0

        GetQSONrsByBand(IsBroadcast)
    End Sub

    Public Sub SetReservedQsoNumber(ByVal RadioNR As Integer)

        ' this function alters calling window logic to correctly set callwindow qso numbers in the situation where radio 1 is
        ' one band and radio 2 is on another AND show entry window is done for radio xxx so that input does not necessarily start
        ' with the last logged qso on that band


        ' point is to set "common use" value of qso Nr properly in the multiuser situation
        Try
            ' A station stacking calls for other stations does not reserve, unless
            ' IsPartnerLogging is set.
            If IsMultiUserAndMultiOpMgr() Then
                If MultiOpMgr.IsStackingForOtherStations And Not IsPartnerLogging Then Exit Sub
            End If
            If Station.CurrentContest.IsQsoNumbersByBand = True Then
                ReservedQSONumber(RadioNR) = NextQSONumber(RadioNR)
            Else
                Select Case RadioNR
                    Case 1
                        ' Radio 1 takes over radio 2's reservation instead of taking a new number
                        ' when three things hold: radio 2 has no call entered, radio 2's
                        ' reservation is positive, and it exceeds radio 1's last sent number. For
                        ' example, radio 2 holding 57 with radio 1's last sent number at 56 gives
                        ' radio 1 number 57 and clears radio 2. The Case Else branch mirrors this
                        ' for radio 2.
                        If Len(Station.ContactFor(2).CallSign) = 0 And _
                           ReservedQSONumber(2) > 0 And ReservedQSONumber(2) > LastContactLogged(1).SentNR Then
                            ReservedQSONumber(1) = ReservedQSONumber(2)
                            ReservedQSONumber(2) = 0
                        Else
                            ReservedQSONumber(RadioNR) = NextQSONumber(RadioNR)
                        End If
                    Case Else
                        If Len(Station.ContactFor(1).CallSign) = 0 And _
                           ReservedQSONumber(1) > 0 And ReservedQSONumber(1) > LastContactLogged(2).SentNR Then
                            ReservedQSONumber(2) = ReservedQSONumber(1)
                            ReservedQSONumber(1) = 0
                        Else
                            ReservedQSONumber(RadioNR) = NextQSONumber(RadioNR)
                        End If
                End Select
            End If
            ' Raising the band counter to the reservation makes a later NextQSONumber on that band
            ' return a higher number.
            QSONumbers(BandIndexFor(Station.RadioFor(RadioNR).Frequency)) = Max(ReservedQSONumber(RadioNR), QSONumbers(BandIndexFor(Station.RadioFor(RadioNR).Frequency)))
            If Not IsNotObject(MultiOpMgr) Then
                ' The reservation is announced with the focus radio's frequency, whichever radio
                ' reserved.
                MultiOpMgr.SendReserveNr(ReservedQSONumber(RadioNR), Station.FocusRadio.Frequency)
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


    Public Sub Multilog(ByVal func As String, ByVal aStr As String)
        ' Logging always goes through entry window 1, whichever radio the message concerns.
        Station.EntryWindowFor(1).DoMultiLogInvoke(func, aStr)
    End Sub

    Public Sub MultiLogInvoked(ByVal func As String, ByVal aStr As String)
        Try
            ' Nothing is written unless a multi-user log file name is set.
            If Len(MultiUserLogFileName) = 0 Then Exit Sub

            ' Writes the GMT time, a space, TimeGetTime immediately followed by func, then 40
            ' spaces and aStr, to the already-open MultiUserFileNumber.
            PrintLine(MultiUserFileNumber, CStr(GMTNow) & Space(1) & CStr(TimeGetTime) & func & Space(40) & aStr)
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the macro buttons of one mode, chosen by Index 0 to 6, to a .mc file, one line per
    ''' row in AutoNR order. Any other Index leaves rdr as Nothing, and the resulting exception goes
    ''' to HandleError.
    ''' </summary>
    Public Sub ExportMacrosToFile(ByVal Index As Integer, Optional ByVal FileName As String = "")

        Dim rdr As SQLite.SQLiteDataReader = Nothing
        Dim aFileName As String = ""
        Dim shortFileName As String = ""

        Try
            FreeFile()
            Select Case Index
                Case 0
                    rdr = AdminDb.LookupTable.SelectByType("SSBBUTTON", "AutoNR", "")
                Case 1
                    rdr = AdminDb.LookupTable.SelectByType("CWBUTTON", "AutoNR", "")
                Case 2
                    rdr = AdminDb.LookupTable.SelectByType("RTTYBTN", "AutoNR", "")
                Case 3
                    rdr = AdminDb.LookupTable.SelectByType("PSKBUTTON", "AutoNR", "")
                Case 4
                    rdr = AdminDb.LookupTable.SelectByType("RTTY1BTN", "AutoNR", "")
                Case 5
                    rdr = AdminDb.LookupTable.SelectByType("RTTY2BTN", "AutoNR", "")
                Case 6
                    rdr = AdminDb.LookupTable.SelectByType("RTTY3BTN", "AutoNR", "")
            End Select

            ' Without a file name the user picks one, and it must lie beneath the user macro
            ' folder (compared without case). Cancelling, refusing the overwrite, or picking a
            ' path outside the folder exits; the Finally block still closes the reader.
            If Len(FileName) = 0 Then
                IsResetRadios = True
                aFileName = ChooseFilteredFile("Function Key Files (*.mc)|*.mc|All files (*.*)|*.*", "",
                   False, FilePathMgr.FolderPathUserFunctionKeyMacros, "Export Filename")

                If Len(aFileName) = 0 Then
                    DBSupport.CloseSQLiteDataReader(rdr)
                    Exit Sub
                Else
                    If InStr(aFileName, FilePathMgr.FolderPathUserFunctionKeyMacros & IO.Path.DirectorySeparatorChar, CompareMethod.Text) <> 0 Then
                        shortFileName = ReplaceWithStringComparison(aFileName, FilePathMgr.FolderPathUserFunctionKeyMacros & IO.Path.DirectorySeparatorChar, "", StringComparison.InvariantCultureIgnoreCase)
                        If IsFilePathValid(FilePathMgr.FolderPathUserFunctionKeyMacros + "\" & shortFileName) Then
                            ' The overwrite prompt defaults to No.
                            If MsgBox(shortFileName + " already exists.  Overwrite?", vbYesNo Or vbDefaultButton2) = vbNo Then
                                DBSupport.CloseSQLiteDataReader(rdr)
                                Exit Sub
                            End If
                        End If
                    Else
                        MsgBox("The assigned file must be beneath the directory path " & FilePathMgr.FolderPathUserFunctionKeyMacros, vbExclamation, "File entry error")
                        Exit Sub
                    End If
                End If
            Else

                ' A supplied name is taken relative to the macro folder without prompting.
                aFileName = FilePathMgr.FolderPathUserFunctionKeyMacros + "\" + FileName
            End If

            ' FileMode.Create truncates an existing file, so a mode with no rows leaves an empty
            ' file.
            Using fs As New System.IO.FileStream(aFileName, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
                Using wr As New System.IO.StreamWriter(fs)
                    If Not rdr.HasRows Then Exit Sub
                    Do While rdr.Read
                        Dim abbrev As String = CStr(NullsOk(rdr("abbreviation")))
                        Dim macroKey As String = CStr(NullsOk(rdr("key")))
                        ' Abbreviations beginning with "#" are written directly followed by the
                        ' key; every other row is written as "abbreviation,key".
                        If Left(abbrev, 1) = "#" Then
                            wr.WriteLine(Trim$(abbrev) & macroKey)
                        Else
                            wr.WriteLine(Trim$(abbrev) & "," & macroKey)
                        End If
                    Loop
                End Using
            End Using

        Catch ex As Exception
            HandleError(ex)
        Finally
            DBSupport.CloseSQLiteDataReader(rdr)
        End Try
    End Sub

End Module
End Namespace
