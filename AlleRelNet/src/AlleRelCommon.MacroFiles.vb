' Imports function-key macro files into the admin database's lookup table, decides whether call
' history lookup should be on for the current contest, and exports the CallHist table to a text
' file. The import deletes every lookup row of one macro type and inserts the file's rows inside
' one transaction. After inserting, it pads digital-mode sets to a fixed button count, reloads
' buttons in each open entry window, and commits; any exception rolls the transaction back. The
' export writes a commented header and an !!Order!! line naming the columns, then one
' comma-separated line per call row.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Index picks the macro type (0 to 6); any other value leaves MacroType empty. An empty
    ''' FileNameString opens a file dialog, while a supplied name is opened as given, without the
    ''' folder check.
    ''' </summary>
    Public Sub LoadMacrosFromFile(ByVal Index As Integer, Optional ByVal FileNameString As String = "")
        Dim MacroType As String = ""
        Dim FileName As String = ""
        Dim RelativeFileName As String = ""
        Dim FileNum As Integer
        Dim Fields() As String
        Dim LineString, Caption, MacroText As String
        ' Stays 0 for indexes 0 to 2, so the padding loop after the read only runs for the digital
        ' types.
        Dim LastButton As Integer
        Try
            Dim ButtonIndex, j As Integer
            Select Case Index
                Case 0
                    MacroType = "SSBBUTTON"
                Case 1
                    MacroType = "CWBUTTON"
                Case 2
                    MacroType = "RTTYBTN"
                Case 3
                    MacroType = "PSKBUTTON"
                    LastButton = 23
                Case 4
                    MacroType = "RTTY1BTN"
                    LastButton = 23
                Case 5
                    MacroType = "RTTY2BTN"
                    LastButton = 26
                Case 6
                    MacroType = "RTTY3BTN"
                    LastButton = 23
            End Select

            ' A chosen file is accepted only when the user macro folder plus a separator appears
            ' in its path, compared without regard to case. The remainder after that folder is
            ' then checked again under the folder.
            If Len(FileNameString) = 0 Then
                FileName = ChooseFilteredFile("Function Key Files (*.mc)|*.mc|All files (*.*)|*.*", "", False, SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros, "Import Filename Entry", True, False, False)
                If Len(FileName) = 0 Then
                    Exit Sub
                End If
                If InStr(FileName, SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros & IO.Path.DirectorySeparatorChar, CompareMethod.Text) <> 0 Then
                    RelativeFileName = SharedCode.ReplaceWithStringComparison(FileName, SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros & IO.Path.DirectorySeparatorChar, "", StringComparison.InvariantCultureIgnoreCase)
                    If Not IsFilePathValid(SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros & "\" & RelativeFileName) Then
                        MsgBox("File must be in " & SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros, MsgBoxStyle.Exclamation, "File not found")
                        Exit Sub
                    End If
                Else
                    MsgBox("The assigned file must be beneath the directory path " & SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros, MsgBoxStyle.Exclamation, "File not imported")
                    Exit Sub
                End If
            Else
                FileName = FileNameString
            End If

            FileNum = FreeFile()
            FileOpen(FileNum, FileName, OpenMode.Input, OpenAccess.Read, OpenShare.Default, 3)
            ' On a SQLiteException the code calls CW.sSleep(3000) and retries once. A second
            ' failure falls through to the outer handler.
            Try
                AdminDb.BeginTransaction()
            Catch sqlEx As SQLiteException
                CW.sSleep(3000)
                AdminDb.BeginTransaction()
            End Try

            ' Old rows of this type are deleted first so the file replaces the whole set. The
            ' rollback in the handler brings them back if anything later fails.
            AdminDb.LookupTable.DeleteByType(MacroType)
            ' Starts at -1 so the first non-# line becomes button 0.
            ButtonIndex = -1
            While Not EOF(FileNum)
                LineString = LineInput(FileNum)
                If Len(Trim(LineString)) > 0 Then
                    ' A line starting with # does not advance ButtonIndex but is still stored. Its
                    ' first MaxSizeAbbreviationLen characters become the caption, and the next
                    ' MaxSizeAbbreviationLen characters become the text, or a single space if
                    ' nothing follows.
                    If Left(LineString, 1) = "#" Then
                        Caption = Left(LineString, MaxSizeAbbreviationLen)
                        If Len(LineString) > MaxSizeAbbreviationLen Then
                            MacroText = Right(LineString, Len(LineString) - MaxSizeAbbreviationLen)
                            MacroText = Left(MacroText, MaxSizeAbbreviationLen)
                        Else
                            MacroText = " "
                        End If
                    Else
                        Fields = Split(LineString, ",")
                        Caption = ""
                        If UBound(Fields) > -1 Then
                            Caption = Trim(Fields(0))
                        End If
                        ' A blank caption gets a default. Digital types (Index > 2) use a space.
                        ' The others name the key from the previous ButtonIndex: -1 gives "F1
                        ' Added", 10 gives "F12 Added", and 11 gives "S&&P F1 Added", where &&
                        ' shows as one ampersand.
                        If Len(Caption) = 0 Then
                            If Index > 2 Then
                                Caption = " "
                            ElseIf ButtonIndex < 11 Then
                                Caption = "F" & CStr(ButtonIndex + 2) & " Added"
                            Else
                                Caption = "S&&P F" & CStr(ButtonIndex + 2 - 12) & " Added"
                            End If
                        End If
                        If UBound(Fields) > 0 Then
                            MacroText = Fields(1)
                            If UBound(Fields) > 1 Then
                                ' Text after the second comma is rejoined with commas, but blank
                                ' pieces are dropped. For example, "F2,CQ,, TEST" splits into
                                ' "F2", "CQ", "" and " TEST", giving the text "CQ, TEST".
                                For j = 2 To UBound(Fields)
                                    If Len(Trim(Fields(j))) > 0 Then
                                        MacroText = MacroText & "," & Fields(j)
                                    End If
                                Next
                            End If
                            If Trim(MacroText) = "!" Then
                                MacroText = "!"
                            End If
                            ' Empty text, blank text, or text equal to EmptyWavString (ignoring
                            ' case) is stored as a single space.
                            If Len(MacroText) = 0 Or Len(Trim(MacroText)) = 0 Or Trim(MacroText).ToUpper() = EmptyWavString.ToUpper() Then
                                MacroText = " "
                            End If
                        Else
                            MacroText = " "
                        End If
                        ' Captions are cut to MaxSizeAbbreviationLen and macro text to 255
                        ' characters.
                        Caption = Left(Caption, MaxSizeAbbreviationLen)
                        MacroText = Left(MacroText, 255)
                        ButtonIndex = ButtonIndex + 1
                    End If
                    ' Rows are inserted only while ButtonIndex is below 31, so at most buttons 0
                    ' to 30 are stored. Later lines, including # lines, are read but dropped.
                    If ButtonIndex < 31 Then
                        AdminDb.LookupTable.InsertInto(MacroType, Caption, MacroText)
                    End If
                End If
            End While
            FileClose(FileNum)

            ' Digital sets are filled with "-" rows up to LastButton. For example, a PSK file with
            ' 20 numbered lines leaves ButtonIndex at 19, so rows 20 to 23 are added. Only
            ' RTTY2BTN (LastButton 26) reaches the TX, RX and ESC captions at 24 to 26.
            If ButtonIndex < LastButton And Index > 2 Then
                For j = ButtonIndex + 1 To LastButton
                    MacroText = "-"
                    Caption = " "
                    If j = 24 Then
                        Caption = "TX"
                    End If
                    If j = 25 Then
                        Caption = "RX"
                    End If
                    If j = 26 Then
                        Caption = "ESC"
                    End If
                    AdminDb.LookupTable.InsertInto(MacroType, Caption, MacroText)
                Next
            End If

            ' Each entry window that exists reloads its buttons from the rows just written, before
            ' the commit.
            If Not IsNotObject(Station.EntryWindowFor(1)) Then
                Station.EntryWindowFor(1).LoadButtons(False, True, False)
            End If
            If Not IsNotObject(Station.EntryWindowFor(2)) Then
                Station.EntryWindowFor(2).LoadButtons(False, True, False)
            End If
            ' The commit runs only after every insert and both window reloads have succeeded.
            AdminDb.CommitTransaction()
        Catch ex As Exception
            ' The error is reported, the input file is closed, and the transaction is rolled back,
            ' restoring the deleted rows.
            SharedCode.HandleError(ex, "", "", "")
            FileClose(FileNum)
            AdminDb.RollbackTransaction()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when call history is designated for the current contest and subtype, or when
    ''' IsCallHistFoundInLookup reports nothing. It returns False only when lookup entries exist
    ''' that are not for this contest.
    ''' </summary>
    Public Function IsCallHistoryLookupOK() As Boolean
        Dim Result As Boolean = False
        If DBSupport.IsCallHistUsedForThisContest(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType) Then
            Result = True
        ElseIf Not DBSupport.IsCallHistFoundInLookup() Then
            Result = True
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Drives the menu click handler of entry window 1 to change the setting, and only when
    ''' IsCallHistoryLookup differs from what the contest designation calls for. The message goes to
    ''' window 1, and also to window 2 when not IsSO1V and that window exists.
    ''' </summary>
    Public Sub EnableDisableCallHistoryLookup()
        If DBSupport.IsCallHistUsedForThisContest(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType) Then
            If Not IsCallHistoryLookup Then
                Station.EntryWindowFor(1).mnu_ConfigCallHistoryLookup_Click(Station.EntryWindowFor(1).mnu_ConfigCallHistoryLookup, New EventArgs())
                Station.EntryWindowFor(1).NIMBAppendTextInvoke("Call history data found designated for this contest." & vbCr & "Call History Lookup turned On.", ForeColorFor(AppStyles.GridAlternateColor), True)
                If Not IsSO1V AndAlso Station.EntryWindowFor(2) IsNot Nothing Then
                    Station.EntryWindowFor(2).NIMBAppendTextInvoke("Call history data found designated for this contest." & vbCr & "Call History Lookup turned On.", ForeColorFor(AppStyles.GridAlternateColor), True)
                End If
            End If
        ElseIf DBSupport.IsCallHistFoundInLookup() AndAlso IsCallHistoryLookup Then
            ' Call history exists but belongs to other contests, so a lookup that is currently on
            ' is switched off through the same menu handler.
            Station.EntryWindowFor(1).mnu_ConfigCallHistoryLookup_Click(Station.EntryWindowFor(1).mnu_ConfigCallHistoryLookup, New EventArgs())
            Station.EntryWindowFor(1).NIMBAppendTextInvoke("The call history data stored in the database is not designated for this contest." & vbCr & "Call History Lookup turned Off.", ForeColorFor(AppStyles.GridAlternateColor), True)
            If Not IsSO1V AndAlso Station.EntryWindowFor(2) IsNot Nothing Then
                Station.EntryWindowFor(2).NIMBAppendTextInvoke("The call history data stored in the database is not designated for this contest." & vbCr & "Call History Lookup turned Off.", ForeColorFor(AppStyles.GridAlternateColor), True)
            End If
        End If
    End Sub

    Public Sub ExportCallHistToFile()
        Dim FileName As String
        Dim RowCount As Long = 0
        Dim FileNum As Integer
        Try
            ' The dialog opens in the user call history folder; an empty result means the user
            ' cancelled.
            FileName = ChooseFilteredFile("Call History Files (*.txt)|*.txt|All files (*.*)|*.*", "", False, SharedCode.FilePathMgr.FolderPathUserCallHistoryFiles, "Save Call database to File", False, True, False)
            If Len(FileName) = 0 Then
                Exit Sub
            End If
            FileNum = FreeFile()
            ' OpenMode.Output creates the file, or truncates an existing one, before any rows are
            ' checked.
            FileOpen(FileNum, FileName, OpenMode.Output, OpenAccess.Default, OpenShare.Shared)
            Using CallReader As SQLiteDataReader = AdminDb.ExecuteQuery("SELECT * from CallHist")
                ' With no call rows, the method reports that and leaves. The Finally block still
                ' closes the file, which is left empty.
                If Not CallReader.HasRows Then
                    UIShowStatus("Call history contains no callsigns.", False, False, 1)
                    Exit Sub
                End If
                PrintLine(FileNum, "#")
                ' Only QSOPARTY adds the instance subtype to the contest name in the header.
                If Station.CurrentContest.Name = "QSOPARTY" Then
                    PrintLine(FileNum, "# Current contest: " & Station.CurrentContestInstance.SubType & " " & Station.CurrentContest.Name)
                Else
                    PrintLine(FileNum, "# Current contest: " & Station.CurrentContest.Name)
                End If
                ' Lists every contest and subtype stored under Const_CALLHISTCONTEST, one comment
                ' line each.
                Using ContestReader As SQLiteDataReader = AdminDb.LookupTable.SelectByType(Const_CALLHISTCONTEST, "Key", "")
                    If ContestReader.HasRows Then
                        PrintLine(FileNum, "#")
                        PrintLine(FileNum, "# This file is used for the following contest(s):")
                        While ContestReader.Read()
                            PrintLine(FileNum, "# " & ContestReader("Key") & " " & ContestReader("SubType"))
                        End While
                    End If
                End Using
                PrintLine(FileNum, "#")
                PrintLine(FileNum, "# Comment lines do not have to be removed for import. ")
                PrintLine(FileNum, "#")
                PrintLine(FileNum, "# Field names and size:")
                PrintLine(FileNum, "# Call(15), Name(20), Loc1(6), Loc2(6), Sect(8), State(8), CK(#),")
                PrintLine(FileNum, "#   Birthdate(date), Exch1(12), Misc(15), Power(8), CqZone(#), ITUZone(#), UserText(60),")
                PrintLine(FileNum, "#   LastUpdateNote(export information, field ignored on import)")
                PrintLine(FileNum, "#")
                PrintLine(FileNum, "# It is not necessary to include all fields for import.")
                PrintLine(FileNum, "#")
                PrintLine(FileNum, "# Callsigns and import directive command lines may occur multiple")
                PrintLine(FileNum, "# times in the import file. Import directives are:")
                PrintLine(FileNum, "#  !!Order!! - defines the order of the input data that follows")
                PrintLine(FileNum, "#  !!MapStateToSect!! - populate empty Sect from the State")
                PrintLine(FileNum, "#  !!UpdateGHA_and_NT!! - if the Sect field contains GTA change to GH & change NT to TER")
                PrintLine(FileNum, "#  !!FourCharGridSq!! - truncates 6 character grid to 4")
                PrintLine(FileNum, "#  !!NoLoc2AltGrid!! - disable the alternate grid (LOC2) feature during import")
                PrintLine(FileNum, "#  !!AppendUserText!! - append additional user text (default)")
                PrintLine(FileNum, "#  !!NoAppendUserText!! - last user text read is used")
                PrintLine(FileNum, "#  !!Validate50State!! - ignore state data that isn't one of the 50 US states")
                PrintLine(FileNum, "#  !!MapOnSection!! - map GTE, ONN, ONE, ONS sections to ON section")
                PrintLine(FileNum, "#  !!ValidateArrlSection!! - remove none-ARRL US, VE, PR, VI sections, will remove ON")
                PrintLine(FileNum, "#")
                ' This directive names the columns in the same order as each data line written
                ' below, so the file describes its own layout.
                PrintLine(FileNum, "!!Order!!, Call, Name, Loc1, Loc2, Sect, State, CK, BirthDate, Exch1, Misc, Power, CqZone, ITUZone, UserText, LastUpdateNote")
                PrintLine(FileNum, "")
                While CallReader.Read()
                    Dim CallString As String = CStr(CallReader("Call"))
                    ' Stored !!ORDER!! rows are skipped, but they are still counted in RowCount.
                    If SharedCode.UCase(CallString) <> "!!ORDER!!" Then
                        Select Case True
                            ' For ARRL SS and RR the Exch1 column is left empty (",,"), keeping
                            ' the column count unchanged while omitting Exchange1.
                            Case Station.CurrentContest.IsARRLSS(), Station.CurrentContest.IsARRLRR()
                                PrintLine(FileNum, Trim(CStr(CallReader("Call"))) & "," & TrimNullsOk(CallReader("name")) & "," & TrimNullsOk(CallReader("Locator1")) & "," & TrimNullsOk(CallReader("Locator2")) & "," & TrimNullsOk(CallReader("Sect")) & "," & TrimNullsOk(CallReader("State")) & "," & TrimNullsOk(CallReader("CK")) & "," & uDate(NullsOkDate(CallReader("BirthDate"))) & ",," & TrimNullsOk(CallReader("MiscText")) & "," & TrimNullsOk(CallReader("Power")) & "," & TrimNullsOk(CallReader("CqZone")) & "," & TrimNullsOk(CallReader("ITUZone")) & "," & TrimNullsOk(CallReader("UserText")) & "," & TrimNullsOk(CallReader("LastUpdateNote")))
                            Case Else
                                PrintLine(FileNum, Trim(CStr(CallReader("Call"))) & "," & TrimNullsOk(CallReader("name")) & "," & TrimNullsOk(CallReader("Locator1")) & "," & TrimNullsOk(CallReader("Locator2")) & "," & TrimNullsOk(CallReader("Sect")) & "," & TrimNullsOk(CallReader("State")) & "," & TrimNullsOk(CallReader("CK")) & "," & uDate(NullsOkDate(CallReader("BirthDate"))) & "," & TrimNullsOk(CallReader("Exchange1")) & "," & TrimNullsOk(CallReader("MiscText")) & "," & TrimNullsOk(CallReader("Power")) & "," & TrimNullsOk(CallReader("CqZone")) & "," & TrimNullsOk(CallReader("ITUZone")) & "," & TrimNullsOk(CallReader("UserText")) & "," & TrimNullsOk(CallReader("LastUpdateNote")))
                        End Select
                    End If
                    RowCount = RowCount + 1
                    ' Integer division tests for a multiple of 25. For example, 50 \ 25 = 2 and 2
                    ' * 25 = 50, so a status line appears every 25 rows.
                    If (RowCount \ 25) * 25 = RowCount Then
                        UIShowStatus("Exporting database row # " & CStr(RowCount), False, False, 1)
                    End If
                End While
            End Using
            UIShowStatus(CStr(RowCount) & " Call history database rows exported.", False, False, 1)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally
            ' Runs on success, on error and on the early exit. It resets the working directory to
            ' the application folder and closes the output file.
            ChDir(My.Application.Info.DirectoryPath)
            FileClose(FileNum)
        End Try
    End Sub
End Module
End Namespace
