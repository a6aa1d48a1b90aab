' Takes logged contacts, notes, macro buttons and radio or rotor commands and routes them between
' the contest log database, the open windows and attached devices. NewLogQSO turns an incoming
' contact string into a Contact, deletes any older DxLog row it replaces, writes it, then updates
' the callstack, packet spots and other stations. EditNote changes the comment on the contact
' being entered or on the newest logged one. The CAT handlers build each radio command in the
' shared sMacroCmd(1) slot and then call the left or right radio's OutputCatCmd, which takes no
' arguments. The remaining routines export macro buttons, sort a string table, check helper
' processes and aim the rotor.
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Parses datastr as a date token, then for a networked re-edit a second token, then parses
    ''' what NextToken leaves, minus its last character, as the contact. The flags only pick which
    ''' rows are matched for replacement and how ToRow is called; a contact for another contest is
    ''' dropped.
    ''' </summary>
    Public Sub NewLogQSO(ByVal datastr As String, ByVal aComputername As String,
                         Optional ByVal IsReEdit As Boolean = False, Optional ByVal IsReSync As Boolean = False,
                         Optional ntwk As Boolean = False)
        Dim NewContact As Contact
        Dim DB_Alias As String
        Dim DB_ReadingDate As Date
        Dim sEditTS As String = ""
        Dim Server As Boolean
        Dim select_cmd As String
        Dim dbReader As SQLiteDataReader = Nothing
        Dim OrigTS As Date

        Dim waitTime = TimeGetTime()

        Try
            DB_ReadingDate = NextToken(datastr)

            If IsReEdit Then
                If ntwk Then
                    sEditTS = NextToken(datastr)
                End If
            End If
            ' Left cuts one trailing character before SetNewContact parses the rest.
            NewContact = SetNewContact(Left(datastr, datastr.Length - 1))
            If NewContact.ContestName <> Station.CurrentContest.Name Then
                ShowStatus("Stn " & NewContact.NetBiosName & " qso for " & NewContact.ContestName & " - ignored.")
                Exit Sub
            End If

            Try

                'Delete older QSO with same details (time - call), if one exists. It will be replaced with this contact
                If DB_ReadingDate <> #1/1/1900# Then 'for old entry all zeroes does not work in Jet as is gives an overflow error.
                    ' The three branches differ only in their match key: time and call only,
                    ' NetBios name with the call column matched against the second token, or radio
                    ' number.
                    If ComputerName() = "-1" Then
                        select_cmd = $"Select * from DxLog where {Station.CurrentContest.SQLWhereString} and TS='{UTS(DB_ReadingDate)}' and call='{Replace(NewContact.CallSign, "'", "''")}'"
                        dbReader = DXLogDb.ExecuteQuery(select_cmd)
                    ElseIf IsReEdit And ntwk Then
                        'Only want to delete the one with matching NetBios name.
                        'The other one(s) will be handled by the ReSync function.
                        select_cmd = $"Select * from DxLog where {Station.CurrentContest.SQLWhereString} and TS='{UTS(DB_ReadingDate)}' and NetBiosName='{Replace(NewContact.NetBiosName, "'", "''")}' and call='{Replace(sEditTS, "'", "''")}' "
                        dbReader = DXLogDb.ExecuteQuery(select_cmd)
                    Else
                        select_cmd = $"Select * from DxLog where {Station.CurrentContest.SQLWhereString} and TS='{UTS(DB_ReadingDate)}' and RadioNr={NewContact.RadioNr} and call='{Replace(NewContact.CallSign, "'", "''")}'"
                        dbReader = DXLogDb.ExecuteQuery(select_cmd)
                    End If
                    If dbReader.HasRows Then
                        dbReader.Close()
                        ' The delete reuses the select's WHERE clause by swapping "Select *" for
                        ' "Delete", so every select above must start with exactly "Select *". The
                        ' reader is closed first so the delete runs without it still open.
                        DXLogDb.ExecuteNonQuery(Replace(select_cmd, "Select *", "Delete"))
                    Else
                        DBSupport.CloseSQLiteDataReader(dbReader)
                    End If
                End If

                'Put in new contact
                With NewContact
                    ' A radio number of -1 looks up by the received reading date; otherwise by the
                    ' contact's own timestamp, with the network path matching on NetBios name
                    ' instead of radio number.
                    If .RadioNr = -1 Then
                        select_cmd = $"Select * from DxLog where {Station.CurrentContest.SQLWhereString} and TS='{UTS(DB_ReadingDate)}' and call='{Replace(NewContact.CallSign, "'", "''")}'"
                        dbReader = DXLogDb.ExecuteQuery(select_cmd)
                    Else
                        If ntwk Then
                            select_cmd = $"Select * from DxLog where {Station.CurrentContest.SQLWhereString} and TS='{UTS(NewContact.Timestamp)}' and NetBiosName='{Replace(NewContact.NetBiosName, "'", "''")}' and call='{Replace(NewContact.CallSign, "'", "''")}'"
                            dbReader = DXLogDb.ExecuteQuery(select_cmd)
                        Else
                            select_cmd = $"Select * from DxLog where {Station.CurrentContest.SQLWhereString} and TS='{UTS(NewContact.Timestamp)}' and RadioNr={NewContact.RadioNr} and call='{Replace(NewContact.CallSign, "'", "''")}'"
                            dbReader = DXLogDb.ExecuteQuery(select_cmd)
                        End If
                    End If

                    ' When a matching row exists the reader is left positioned on it for ToRow;
                    ' otherwise ToRow gets Nothing.
                    If Not dbReader.HasRows Then
                        DBSupport.CloseSQLiteDataReader(dbReader)
                        dbReader = Nothing
                    Else
                        dbReader.Read()
                    End If

                    ' The three ToRow calls differ only in their flag arguments, chosen by
                    ' re-sync, networked re-edit or plain logging.
                    If IsReSync Then
                        .ToRow(dbReader, False, True, False, , True, True)
                    ElseIf IsReEdit And ntwk Then
                        .ToRow(dbReader, True, False, True)
                    Else
                        .ToRow(dbReader, True, True, False)
                    End If

                    'Add the call to the callstack
                    AddACall(NewContact.CallSign)
                    If Not IsReSync Then
                        ' A spot is queued for packet processing only when the contact's frequency
                        ' is not near the CQ frequency for the focus window's mode; re-synced
                        ' contacts never queue one.
                        If Not IsNear(NewContact.Freq, PacketManager.CQFrequencyFor(NewContact.Freq, ModeClass.ContactMode(Station.FocusWindowNr))) Then
                            Packet.AddRowForImmediateProcessing(.CallSign, UTS(.Timestamp), .Freq, .Comment, .XmitFrequency,
                                                                .Op, True)
                        End If
                    End If

                End With
            Finally
                ' Runs whether or not the insert succeeded, so the reader from either lookup is
                ' closed.
                DBSupport.CloseSQLiteDataReader(dbReader)
            End Try
            ' Max forces the entry window number to at least 1, so an active radio numbered 0
            ' still selects window 1.
            Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).DeleteCallFromCallstack(NewContact.CallSign)

            If IsMultiUserAndMultiOpMgr() Then
                If IsWipePartnerCallsign Then
                    If NewContact.CallSign = Station.FocusContact.CallSign Then ' Bug: Does this ever make sense in a CQ contest? Shouldn't it wipe the receiver-based EW's contact?
                        If MultiOpMgr.IsHelperStation Then _
                            Station.FocusWindow.mnu_EditWipe_Click(Nothing, New EventArgs)
                    End If
                End If
            End If

            ' Re-synced contacts are not reported as newly worked stations.
            If Not IsReSync Then
                PacketManager.StationWorked(NewContact)
            End If
            If Server Then
                Station.RaiseRefreshLogGrid()
                Schedule.IsFullLogRefreshScheduled = True
            End If

            If IsReEdit Then
                Station.RaiseContactChanged(NewContact)
            End If

            ' Both broadcast flags must be set; either one alone sends nothing.
            If IsMultiUserAndMultiOpMgr() Then
                If (N1MMIF.IsBroadcastContact And N1MMIF.IsBroadcastAllQsos) Then
                    NewContact.BroadcastContactIfEnabled(IsReEdit, String.Empty, #1/1/1900#)
                End If
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' With a call in the entry window, only the in-memory comment changes. Otherwise the newest
    ''' logged row is edited, limited to this host's rows in multi-user mode, then re-saved and
    ''' reported. An empty answer to any prompt cancels without change.
    ''' </summary>
    Public Sub EditNote(ByVal aString As String, Optional ByRef CalledFromPassCode As Boolean = False)
        Dim UpdateContact As Contact
        Dim dbReader As SQLiteDataReader = Nothing

        Try

            ' Len returns an integer here, so any non-empty callsign counts as true.
            If Len(Station.FocusContact.CallSign) Then
                If Len(aString) = 0 Then
                    aString = InputBox("Enter note (comment)", "Current Contact", Station.FocusContact.Comment)
                    If aString.Length = 0 Then
                        Exit Sub
                    End If
                End If
                ' Example: a 75-character note keeps its first 60 characters and the truncated
                ' text is shown to the user.
                If aString.Length > 60 Then
                    aString = Left$(aString, 60)
                    MsgBox("Notes are limited to " & CStr(60) &
                           " characters. Note truncated to: " & aString)
                End If
                Station.FocusContact.Comment = aString
            Else
                Try
                    If IsMultiUserAndNotShuttingDown() Then
                        ' Ordering by TS descending with limit 1 picks the most recent contact; if
                        ' the table has none, Read fails and the sub exits.
                        dbReader = DXLogDb.ExecuteQuery($"Select * from DXLog where {Station.CurrentContest.SQLWhereString} and NetBiosName = '{Utility.LocalHostName}' order by TS desc limit 1")
                    Else
                        dbReader = DXLogDb.ExecuteQuery($"Select * from DXLog where {Station.CurrentContest.SQLWhereString} order by TS desc limit 1")
                    End If

                    If Not dbReader.Read Then
                        Exit Sub
                    End If

                    UpdateContact = New Contact
                    UpdateContact.FromRow(dbReader, False)
                    ' When CalledFromPassCode is true, the passed text is used as the note without
                    ' prompting.
                    If Not CalledFromPassCode Then
                        aString = ""
                        If Len(aString) = 0 Then
                            aString = InputBox("Enter note (comment)", UpdateContact.CallSign & " @ " & UpdateContact.Timestamp, UpdateContact.Comment)
                            If aString.Length = 0 Then
                                Exit Sub
                            End If
                        End If
                    End If
                    If Len(aString) > 60 Then
                        aString = Left$(aString, 60)
                        MsgBox("Notes are limited to 60 characters. Note truncated to: " & aString)
                    End If
                    UpdateContact.Comment = aString
                    ' The reader is still positioned on the row read above, so ToRow works against
                    ' that same row.
                    UpdateContact.ToRow(dbReader, False, True, True)
                Finally
                    CloseSQLiteDataReader(dbReader)
                End Try

                ' Raised only after the finally block has closed the reader.
                Station.RaiseContactChanged(UpdateContact)
                If IsMultiUserAndMultiOpMgr() Then ' Is this good for non-shared mode? Surely it's not wanted in multiopserver and master modes yet...
                    If IsLogQsAtAllStations Then
                        MultiOpMgr.SendQSO(UpdateContact)
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Writes every lookup row of type Typ to a user-chosen text file, one "abbreviation,key" line
    ''' per row with the abbreviation trimmed. Null fields go through NullsOk before writing.
    ''' </summary>
    Public Sub ExportBandmapButtons(ByVal Typ As String)

        Dim hnd As Integer
        Dim fn As String
        Dim s1 As String
        Dim s2 As String
        Dim SFD As SaveFileDialog = New SaveFileDialog
        Try
            hnd = FreeFile()

            Using dbReader = AdminDb.LookupTable.SelectByType(Typ, "AutoNR")

                With SFD
                    .InitialDirectory = FilePathMgr.FolderPathUserFunctionKeyMacros
                    .Title = "Save " & Typ & " Buttons File"
                    .Filter = "Macro files (*.txt)|*.txt|All files (*.*)|*.*"
                    .FileName = ""
                    .ShowDialog()
                    ' A cancelled dialog leaves FileName empty; Exit Try skips the export but
                    ' still runs the Finally block.
                    If Len(.FileName) = 0 Then Exit Try
                    fn = .FileName
                End With
                FileOpen(hnd, fn, OpenMode.Output)
                ' The file is already open here, so a type with no rows leaves an empty file.
                If Not dbReader.HasRows Then Exit Try
                Do While dbReader.Read
                    s1 = NullsOk(dbReader("abbreviation"))
                    s2 = NullsOk(dbReader("key"))
                    PrintLine(hnd, Trim(s1) & "," & s2)
                Loop
            End Using
            ShowStatus(Typ & " buttons exported")
        Catch ex As Exception
            HandleError(ex)
            Exit Try
        Finally
            ' The Finally block closes the file handle and restores the working directory to
            ' AppPath, since the save dialog may change it.
            FileClose(hnd)
            ChDir(AppPath)
        End Try

    End Sub
    ''' <summary>
    ''' Same export as ExportBandmapButtons, fixed to the PACKET lookup type and its own title and
    ''' status text.
    ''' </summary>
    Public Sub ExportTelnetButtons()
        Dim hnd As Integer
        Dim fn As String
        Dim s1 As String
        Dim s2 As String
        Dim SFD As SaveFileDialog = New SaveFileDialog
        Try
            hnd = FreeFile()

            Using dbReader = AdminDb.LookupTable.SelectByType("PACKET", "AutoNR")

                With SFD
                    .InitialDirectory = FilePathMgr.FolderPathUserFunctionKeyMacros
                    .Title = "Save Telnet Buttons File"
                    .Filter = "Macro files (*.txt)|*.txt|All files (*.*)|*.*"
                    .FileName = ""
                    .ShowDialog()
                    If Len(.FileName) = 0 Then Exit Try
                    fn = .FileName
                End With
                FileOpen(hnd, fn, OpenMode.Output)
                If Not dbReader.HasRows Then Exit Try
                Do While dbReader.Read
                    s1 = NullsOk(dbReader("abbreviation"))
                    s2 = NullsOk(dbReader("key"))
                    PrintLine(hnd, Trim(s1) & "," & s2)
                Loop
            End Using
            ShowStatus("Telnet buttons exported")
        Catch ex As Exception
            HandleError(ex)
            Exit Try
        Finally
            FileClose(hnd)
            ChDir(AppPath)
        End Try

    End Sub

    ''' <summary>
    ''' True when at least one process with the given name is running; on an exception it reports
    ''' the error and returns False.
    ''' </summary>
    Public Function IsRotorExeOpen() As Boolean
        Dim Ops() As Process
        IsRotorExeOpen = False

        Try

            Ops = ProcessesByName("MelviLor.Net")
            If Ops.Count > 0 Then
                IsRotorExeOpen = True
            Else
                IsRotorExeOpen = False
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Function

    Public Function IsMorseRunnerOpen() As Boolean

        ' Only slot 1 of MRInstance is checked; an empty slot means not open without testing a
        ' connection.
        If MRInstance(1) Is Nothing Then Return False
        Return MRInstance(1).CheckConnection()

    End Function

    ''' <summary>
    ''' Stops only the process whose Id equals the stored AHKPid, and does nothing unless start/stop
    ''' is enabled and a pid was recorded.
    ''' </summary>
    Public Sub KillAutoHotKey()
        If IsStartStopAHK = False Then Exit Sub
        If AHKPid = 0 Then Exit Sub

        Try
            Dim Ops() As Process = Process.GetProcessesByName("AutoHotkey")
            ' The second process name is searched only when the first finds nothing, so a match
            ' under both names is never checked under the second.
            If Ops.Count = 0 Then
                Ops = Process.GetProcessesByName("AutoHotkey64")
                If Ops.Count = 0 Then
                    Exit Sub
                End If
            End If

            Dim i As Integer
            For i = 0 To Ops.Count - 1
                If Ops(i).Id = AHKPid Then
                    Ops(i).Kill()
                    ' Waits at most 250 ms for the killed process to exit before continuing.
                    Ops(i).WaitForExit(250)
                End If
            Next i
        Catch ex As Exception
            HandleError(ex)
            Exit Sub
        End Try
    End Sub

    Public Function IsReportingExeOpen() As Boolean
        ' Reports whether IsRunning finds a process with this name.
        IsReportingExeOpen = IsRunning("realtimescorereporting")
    End Function
    ''' <summary>
    ''' A numeric argument is a bearing from 0 to 360; anything else is treated as a callsign whose
    ''' short- or long-path heading comes from a Contact. Both paths send "GA:" plus a three-digit
    ''' heading to the rotor.
    ''' </summary>
    Public Sub TurnRotorTo(ByVal aCallerDirection As String, ByVal RadioNR As Integer,
                           Optional ByVal IsLongPath As Boolean = False)
        Dim callinfo As Contact
        Dim direction As Double = 0

        Try

            If IsNumeric(aCallerDirection) Then
                ' Values outside 0 to 360 are ignored silently.
                If Val(aCallerDirection) > 360 Then Exit Sub
                If Val(aCallerDirection) < 0 Then Exit Sub
                direction = Convert.ToDouble(aCallerDirection)
                If IsLongPath = True Then
                    ' The long path is the opposite bearing: 90 gives 270.5 and 200 gives 380.5
                    ' Mod 360 = 20.5; the added 0.5 affects how Format rounds to three digits.
                    direction = Math.Abs((180 + direction + 0.5) Mod 360)
                End If
                RotorCommand(EntryWindow.RotorInterface, "", "GA:" & Format(direction, "000"), RadioNR)
            Else
                ' A callsign shorter than 3 characters is refused with a status message and no
                ' rotor command.
                If Len(aCallerDirection) < 3 Then
                    ShowStatus("Enter at least 3 characters of the call")
                    Exit Sub
                End If
                callinfo = New Contact
                callinfo.CallSign = aCallerDirection
                If IsLongPath = True Then
                    RotorCommand(EntryWindow.RotorInterface, callinfo.CountryPrefix, "GA:" & Format(callinfo.LPHeading(), "000"), RadioNR)
                Else
                    RotorCommand(EntryWindow.RotorInterface, callinfo.CountryPrefix, "GA:" & Format(callinfo.Heading, "000"), RadioNR)
                End If
            End If
        Catch ex As Exception
            HandleError(ex)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Sorts the rows of DArray in place by the string in column element, using strides that halve
    ''' from num_rows/2 down to 1. At each stride it repeats passes until one makes no swap. DArray
    ''' is indexed as (column, row) and rows 0 to num_rows-1 are sorted.
    ''' </summary>
    Public Sub SortArray(ByRef DArray As String(,), ByVal num_rows As Integer, ByVal element As Integer)
        Dim base_value As Integer
        Dim stride As Integer
        Dim keep_going As Boolean
        Dim j As Integer
        Dim k As Integer
        Dim Temp(,,) As Object
        Dim iNumSwaps As Integer

        ReDim Temp(0 To 1, 0 To 1, 0 To 1)

        ' - Make Temp a Mx2 array.
        ReDim Temp(0 To 2, 0 To UBound(DArray, 1), 0 To num_rows)

        ' - Initialize stride.
        stride = Int(num_rows / 2)
        ' Example: num_rows 5 gives strides 2, then 1, then Int(1/2) = 0, which ends the loop.
        Do While stride >= 1
            ' - Compare elements.
            Do
                keep_going = False
                For base_value = 0 To num_rows - stride - 1
                    ' Rows are compared with string > on the key column only; equal keys are never
                    ' swapped.
                    If DArray(element, base_value) > DArray(element, base_value + stride) Then
                        ' - Swap isn't ordered. Swap them.
                        For k = 0 To UBound(Temp, 2)
                            ' Both whole rows are copied into Temp before either is overwritten,
                            ' so all columns move together.
                            Temp(0, k, base_value) = DArray(k, base_value)
                            Temp(1, k, base_value) = DArray(k, base_value + stride)
                        Next k
                        For k = 0 To UBound(Temp, 2)
                            DArray(k, base_value) = Temp(1, k, base_value)
                            DArray(k, base_value + stride) = Temp(0, k, base_value)
                        Next k
                        iNumSwaps = iNumSwaps + 1
                        ' - We're not done yet.
                        keep_going = True
                    End If
                Next base_value
            Loop While keep_going
            stride = Int(stride / 2)
        Loop
        Return
    End Sub
    ''' <summary>
    ''' Takes a hex macro in which "\" separates commands and spaces are ignored. Example "FE
    ''' FE\00": spaces are removed, giving 6 hex digits, which is even; "FEFE" is converted to bytes
    ''' and sent at the "\", then "00" is sent at the end.
    ''' </summary>
    Friend Sub CatHexCmdHandler(ByVal RadioCmd As String, ByVal RadNum As Integer)

        Dim strFullCmd As String = RadioCmd
        Try
            RadioCmd = Replace(RadioCmd, " ", "", , , CompareMethod.Text)
            ' Backslashes are left out of the count, so only hex digits must pair up; an odd count
            ' clears the command, and the empty-command check below exits before anything is sent.
            If Not Len(Replace(RadioCmd, "\", "", , , CompareMethod.Text)) Mod 2 = 0 Then
                RadioCmd = ""
                MsgBox("Error: Cat macro command does not contain an even number of hex characters when spaces are removed." & vbNewLine & strFullCmd)
            End If

            ' sMacroCmd(1) is the shared buffer that ConvertCmdToByteArray and OutputCatCmd work
            ' on.
            sMacroCmd(1) = "" 'start assembling new command.
            ' A leading separator is dropped so it does not send an empty command.
            If Left$(RadioCmd, 1) = "\" Then RadioCmd = Right$(RadioCmd, Len(RadioCmd) - 1)
            If RadioCmd = "" Then Exit Sub
            Do While Len(RadioCmd) > 1
                sMacroCmd(1) = sMacroCmd(1) & Left$(RadioCmd, 2)
                RadioCmd = Right(RadioCmd, Len(RadioCmd) - 2)
                ' A separator sends the bytes gathered so far to the chosen radio and starts a new
                ' command; radio numbers other than 1 or 2 send nothing.
                If Left$(RadioCmd, 1) = "\" Then
                    ConvertCmdToByteArray()
                    Select Case RadNum
                        Case 1
                            Station.leftRadio.OutputCatCmd()
                        Case 2
                            Station.rightRadio.OutputCatCmd()
                    End Select
                    sMacroCmd(1) = ""
                    RadioCmd = Right(RadioCmd, Len(RadioCmd) - 1)
                End If
            Loop

            ' Sends whatever follows the last separator.
            ConvertCmdToByteArray()
            Select Case RadNum
                Case 1
                    Station.leftRadio.OutputCatCmd()
                Case 2
                    Station.rightRadio.OutputCatCmd()
            End Select
        Catch ex As Exception
            HandleError(ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Turns the hex text in sMacroCmd(1) into bytes, two digits per byte, and stores the byte
    ''' array back in the same slot. The slot holds text before this call and bytes after it.
    ''' Example: "FEFE" becomes bytes &amp;HFE, &amp;HFE.
    ''' </summary>
    Public Sub ConvertCmdToByteArray()
        Dim Index As Short
        Dim i2 As String

        i2 = sMacroCmd(1)
        Dim i1(0 To sMacroCmd(1).length / 2 - 1) As Byte
        For Index = 0 To Len(i2) / 2 - 1
            i1(Index) = CByte("&h" & Mid$(i2, Index * 2 + 1, 2))
        Next Index
        sMacroCmd(1) = i1

    End Sub
    ''' <summary>
    ''' Sends text CAT commands, with "\" splitting the macro into separate commands. "&lt;xx&gt;"
    ''' inserts the character with hex code xx. Unlike the hex handler, the slot is sent as a string
    ''' without byte conversion.
    ''' </summary>
    Public Sub CatAscCmdHandler(ByVal RadioCmd As String, ByVal RadNum As Integer)

        Try

            sMacroCmd(1) = "" 'start assembling new command.
            If Left$(RadioCmd, 1) = "\" Then RadioCmd = Right$(RadioCmd, Len(RadioCmd) - 1)
            If RadioCmd = "" Then Exit Sub
            Do While Len(RadioCmd) > 0
                ' Example "IF;\FA<3B>": "IF;" is sent at the separator. Then F and A are appended,
                ' and "<3B>" matches because "<" is first and ">" is fourth, adding Chr(&H3B),
                ' ";". The final send is "FA;".
                If Len(RadioCmd) > 3 And Left$(RadioCmd, 1) = "<" And Mid$(RadioCmd, 4, 1) = ">" Then
                    RadioCmd = Right$(RadioCmd, Len(RadioCmd) - 1)
                    sMacroCmd(1) = sMacroCmd(1) & Chr(Val("&H" & (Left$(RadioCmd, 2))))
                    ' After the "<" is dropped, removing three characters skips both hex digits
                    ' and the ">".
                    RadioCmd = Right(RadioCmd, Len(RadioCmd) - 3)
                Else
                    sMacroCmd(1) = sMacroCmd(1) & Left$(RadioCmd, 1)
                    RadioCmd = Right(RadioCmd, Len(RadioCmd) - 1)
                End If
                If Left$(RadioCmd, 1) = "\" Then
                    Select Case RadNum
                        Case 1
                            Station.leftRadio.OutputCatCmd()
                        Case 2
                            Station.rightRadio.OutputCatCmd()
                    End Select
                    sMacroCmd(1) = ""
                    RadioCmd = Right(RadioCmd, Len(RadioCmd) - 1)
                End If
            Loop

            ' Sends the last command, which was collected after the final separator or is the
            ' whole macro if there was none.
            Select Case RadNum
                Case 1
                    Station.leftRadio.OutputCatCmd()
                Case 2
                    Station.rightRadio.OutputCatCmd()
            End Select
        Catch ex As Exception
            HandleError(ex)
            Exit Sub
        End Try
    End Sub

End Module
End Namespace
