' Menu handlers in the log window that edit, copy, rescore, replay and jump to the contacts
' selected in grd_log, plus helpers that reload the log and dupe grids. Each field-edit handler
' asks for one new value, prefilled from the first selected contact, and passes a numeric field
' code with that text to ChangeData. ChangeData writes every selected row inside one database
' transaction, then backs up and broadcasts each row and reloads the grid through RefreshLogTable.
' Mode and frequency edits also trigger a rescore. The claimed-QSO edit rescores and refreshes the
' dupe grid itself.
Option Explicit On
Imports AlleRel.AlleRelCommon
Imports System.Resources

Namespace AlleRel.Net
Partial Public Class Log
    Inherits SingletonWinform


    ''' <summary>
    ''' Field code 1 makes ChangeData trim and upper-case the text into Op on every selected row,
    ''' not just the first. Cancelling the InputBox yields an empty string, which ChangeData treats
    ''' as no change.
    ''' </summary>
    Friend Sub mnu_ToolsChangeOperator_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsChangeOperator.Click
        Try
            Dim aContact As Contact
            Dim aStr As String
            Dim bStr As String = ""
            Dim Typ As Short = 1

            If grd_log.SelectedObjects.Count = 0 Then
                Exit Sub
            End If

            aContact = CType(grd_log.SelectedObjects(0), Contact)

            aStr = InputBox("Enter operator call for " + aContact.CallSign + " QSO @ " & vbCrLf & aContact.Timestamp, "Change Operator",
                               aContact.Op)

            ' bStr is passed but ChangeData does not read it for any field code.
            ChangeData(Typ, aStr, bStr)
            aContact = Nothing

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Field code 2 stores the upper-cased text as Mode without trimming, and it also makes
    ''' ChangeData rescore afterwards.
    ''' </summary>
    Friend Sub mnu_ToolsChangeMode_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsChangeMode.Click
        Try
            Dim aContact As Contact
            Dim aStr As String
            Dim bStr As String = ""
            Dim Typ As Short = 2

            If grd_log.SelectedObjects.Count = 0 Then
                Exit Sub
            End If

            aContact = CType(grd_log.SelectedObjects(0), Contact)

            aStr = InputBox("Enter mode for " + aContact.CallSign + " QSO @ " & vbCrLf & aContact.Timestamp, "Change Mode", aContact.Mode)

            ChangeData(Typ, aStr, bStr)
            aContact = Nothing
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Field code 5 stores the note as typed, so the length limit is applied here before ChangeData
    ''' sees it.
    ''' </summary>
    Private Sub mnu_AddComment_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_AddComment.Click
        Try
            Dim aContact As Contact
            Dim aStr As String
            Dim bStr As String = ""
            Dim Typ As Short = 5
            If grd_log.SelectedObjects.Count = 0 Then
                Exit Sub
            End If

            aContact = CType(grd_log.SelectedObjects(0), Contact)

            aStr = InputBox("Enter Note for " + aContact.CallSign + " QSO @ " & vbCrLf & aContact.Timestamp, "Add/Change Note",
                               aContact.Comment)
            ' For example, a 75-character note shows this warning with its first 60 characters,
            ' and only those 60 are saved.
            If aStr.Length > 60 Then
                MsgBox("Note truncated to " & Strings.Left(aStr, 60) & " (" & 60 & " characters)", MsgBoxStyle.Exclamation, "Note truncated!")
            End If

            aStr = Strings.Left(aStr, 60)

            ChangeData(Typ, aStr, bStr)
            aContact = Nothing
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the claimed flag on all selected rows, then refreshes the dupe grid and rescores, which
    ''' ChangeData alone does not do for field code 6.
    ''' </summary>
    Private Sub mnu_ToolsChangeIsClaimed_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsChangeIsClaimed.Click
        Dim aStr As String = "1"
        Dim Typ As Short = 6
        Dim bStr As String = ""

        Dim response As MsgBoxResult

        Try
            If grd_log.SelectedObjects.Count = 0 Then
                Exit Sub
            End If

            response = New CustomMessageBox("X-QSO Selection", "Set QSO type for selected contact(s)", "QSO", "X-QSO", "Cancel", Me).ShowDialog

            ' Yes stores "1" and No stores "0", which ChangeData converts with CInt. Ok abandons
            ' the change. Any other result keeps the initial "1".
            Select Case response
                Case MsgBoxResult.Yes
                    aStr = "1"
                Case MsgBoxResult.Ok
                    Exit Sub
                Case MsgBoxResult.No
                    aStr = "0"
            End Select

            ChangeData(Typ, aStr, bStr)

            stn_RefreshDupeGrid(CStr(grd_log.SelectedObjects(0).callsign))

            ' Unlike the Rescore menu, this passes 0 for the ID and the first selected contact's
            ' timestamp.
            RescoreContest(Station.CurrentContest, 0L, CType(grd_log.SelectedObjects(0).TimeStamp, DateTime))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Field code 3 makes ChangeData set both receive and transmit frequency to Val of the text and
    ''' derive Band from it with BandFor.
    ''' </summary>
    Friend Sub mnu_ToolsChangeFrequency_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsChangeFrequency.Click
        Try
            Dim aContact As Contact
            Dim aStr As String
            Dim bStr As String = ""
            Dim Typ As Short = 3

            If grd_log.SelectedObjects.Count = 0 Then
                Exit Sub
            End If

            aContact = CType(grd_log.SelectedObjects(0), Contact)

            ' Val reads only a leading number, so "14025.5 kHz" stores 14025.5. Text with no
            ' leading digits stores 0.
            aStr = InputBox("Enter Frequency for " + aContact.CallSign + " QSO @ " & vbCrLf & aContact.Timestamp, "Change Rx & Tx Freq & Band",
                               Format(aContact.Freq, "0.00"))

            ChangeData(Typ, aStr, bStr)
            aContact = Nothing
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Field code 4 trims and upper-cases the text into NetBiosName on every selected row.
    ''' </summary>
    Friend Sub mnu_ToolsChangeStationName_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsChangeStationName.Click
        Try
            Dim aContact As Contact
            Dim aStr As String
            Dim bStr As String = ""
            Dim Typ As Short = 4

            If grd_log.SelectedObjects.Count = 0 Then
                Exit Sub
            End If

            aContact = CType(grd_log.SelectedObjects(0), Contact)

            aStr = InputBox("Enter Station Name for " + aContact.CallSign + " QSO @ " & vbCrLf & aContact.Timestamp,
                                "Change Station Name",
                               aContact.NetBiosName)

            ChangeData(Typ, aStr, bStr)
            aContact = Nothing
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Sub AverageVals(ByVal newvals() As Integer)
        Static av(475) As Double
        Static n(475) As Integer
        Static d As Double
        Dim J As Integer

        d = 0
        For J = 0 To 474
            av(J) = (newvals(J) + av(J) * n(J))
            n(J) += 1
            d = av(J)
        Next
        d = d / 475
    End Sub

    ''' <summary>
    ''' Shared writer for the menu edits. Typ picks the Contact field and aStr holds the new value
    ''' for every selected row.
    ''' </summary>
    Friend Sub ChangeData(ByRef Typ As Short, ByRef aStr As String, Optional ByRef bStr As String = "")
        ' a starts as MsgBoxResult.Yes, so a single selected row goes ahead with no prompt, and
        ' several rows go ahead only when the operator answers Yes.
        Dim a As Short = MsgBoxResult.Yes

        '1 = Op
        '2 = Mode
        '3 = Freq
        '4 = Station
        '5 = Note

        Dim areader As SQLite.SQLiteDataReader = Nothing

        Try
            ' The window stays disabled while rows are written. Each early Exit Sub still runs the
            ' Finally block, which enables it again.
            Me.Enabled = False

            ' An empty value, as from a cancelled InputBox, changes nothing.
            If Len(aStr) = 0 Then
                Exit Sub
            End If

            If grd_log.SelectedObjects.Count > 1 Then
                ' DefaultButton2 makes No the default, so pressing Enter on a multi-row change
                ' does nothing.
                a = CShort(MsgBox("You are applying this change to " & grd_log.SelectedObjects.Count & " row(s). This operation is not reversible - continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Change Log Data"))
            End If
            If a <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            ' All row updates share one transaction, which is committed only after the loop
            ' finishes. An exception inside the loop goes to HandleError without reaching the
            ' commit.
            DXLogDb.BeginTransaction()

            For Each entry As Contact In grd_log.SelectedObjects
                Select Case Typ
                    Case 1
                        entry.Op = Trim(aStr.ToUpperInvariant)
                    Case 2
                        entry.Mode = UCase(aStr)
                    Case 3
                        ' For example, aStr "7025" gives Freq and XmitFrequency 7025 and the band
                        ' that BandFor returns for 7025.
                        entry.Freq = Val(aStr)
                        entry.XmitFrequency = Val(aStr)
                        entry.Band = BandFor(Val(aStr))
                    Case 4
                        entry.NetBiosName = Trim(aStr.ToUpperInvariant)
                    Case 5
                        entry.Comment = aStr
                    Case 6
                        entry.IsClaimedQso = CInt(aStr)
                End Select
                ' Only one reader is open at a time. The previous row's reader is closed before
                ' the next is fetched, and the last one is closed in Finally.
                CloseSQLiteDataReader(areader)
                areader = entry.GetContactReader
                ' ToRow writes the changed contact back through the reader just fetched for that
                ' same contact.
                entry.ToRow(areader, False, False, False, Nothing, True, False)
            Next

            DXLogDb.CommitTransaction()

            ' Tell the broadcast service to broadcast, with no checks on the contact constraints
            For Each entry As Contact In grd_log.SelectedObjects
                ' Backup and broadcast run only after the commit, so they reflect stored data.
                ' Each entry is logged with its timestamp as converted by uTS.
                BackupLog("QSO%" & PctAppend(uTS(entry.Timestamp)) & entry.QSOString())
                entry.BroadcastContactIfEnabled(True, entry.CallSign, CDate(uTS(entry.Timestamp)))
            Next

            ' Only mode and frequency changes rescore here. The claimed-flag change rescores in
            ' its own handler.
            If Typ = 2 Or Typ = 3 Then
                mnu_ToolsRescore_Click(Me, New EventArgs)
            End If

            ' Reloading rebuilds the grid from the log, so the edited rows show their stored
            ' values.
            RefreshLogTable()
            SetFocusMain(True)

        Catch ex As System.Exception
            HandleError(ex, "", "", "")
        Finally
            Me.Enabled = True
            CloseSQLiteDataReader(areader)
        End Try
    End Sub

    Friend Sub mnu_ToolsCopyADIFString_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsCopyADIFString.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            ' CopyData receives format code 2 here and code 1 from the generic copy item. The wait
            ' cursor is reset in Finally even if the copy fails.
            CopyData(2)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Friend Sub mnu_ToolsCopyGenericString_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsCopyGenericString.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            CopyData(1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Friend Sub mnu_ToolsFindAllContacts_Click(eventSender As Object, eventArgs As EventArgs)
        Try


            Dim aStr As String
            Dim bStr As String

            bStr = InputBox("Enter the call you are trying to find.", "Find all contacts", "")
            ' The call is upper-cased before searching. An empty or cancelled entry stops here.
            aStr = UCase(bStr)
            If Len(aStr) = 0 Then Exit Sub

            FindContacts(aStr)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Sub FindContacts(Callsign As String)

    End Sub

    Friend Sub mnu_ToolsJumpToFrequency_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsJumpToFrequency.Click
        ' Uses only the focused contact, not the whole selection.
        If grd_log.SelectedObject IsNot Nothing Then
            With CType(grd_log.SelectedObject, Contact)
                Station.ActiveRadio.SetFrequency(.Freq, True, False, False, True)
                ' Split is set only when a separate transmit frequency was logged. For example,
                ' Freq 14025 with Xmit 14030 sets a split, while Xmit 0 or 14025 leaves the radio
                ' on one frequency.
                If .Freq <> .XmitFrequency And .XmitFrequency <> 0 Then
                    Station.ActiveRadio.SetSplitFrequency(.XmitFrequency)
                End If
            End With
            SetFocusMain(True)
        End If
    End Sub

    Friend Sub mnu_ToolsPlayContact_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsPlayContact.Click
        Try


            Dim aFile As String
            If grd_log.SelectedObject Is Nothing Then Exit Sub
            With CType(grd_log.SelectedObject, Contact)
                ' The recording path is rebuilt from the contact's timestamp, call, mode and band.
                ' Nothing opens if no such file exists.
                aFile = ContactMP3Name(.Timestamp, .CallSign, .Mode, .Band)
                If IO.File.Exists(aFile) Then
                    ShowPage(aFile)
                End If
            End With
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Sub mnu_ToolsRescore_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsRescore.Click
        Dim ID As Integer
        Dim areader As SQLite.SQLiteDataReader = Nothing

        Try
            If grd_log.SelectedObjects.Count <= 0 Then
                Exit Sub
            End If

            ' The rescore starts from the first selected contact's index. A negative index stops
            ' here before the cursor changes.
            ID = CType(grd_log.SelectedObjects(0), Contact).ContactIndex()
            If ID < 0 Then
                Exit Sub
            End If

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' The 1900 date is passed with the real ID. The claimed-flag handler instead passes 0
            ' with a real timestamp.
            RescoreContest(Station.CurrentContest, ID, #1/1/1900#)

            ' Announcing a contest change lets other views pick up the new scores.
            Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
            SetFocusMain(True)
        Catch ex As System.Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(areader)
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Friend Sub mnu_ToolsSelectAll_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsSelectAll.Click
        Try
            grd_log.SelectAll()
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Sub mnu_ToolsShowMode_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsShowMode.Click
        Try
            ' The column layout depends on this check state, so it is toggled first. Then
            ' stn_ContestChanged rebuilds the columns and the widths are fitted to them.
            mnu_ToolsShowMode.Checked = Not mnu_ToolsShowMode.Checked
            stn_ContestChanged(Station.CurrentContest, False)
            mnu_AutoSetColumnWidths_Click(Me, New System.EventArgs)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Sub mnu_ChangeTime_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ChangeTime.Click
        Try
            ' Val turns empty or non-numeric input into 0, which the next line treats as no
            ' change.
            Dim delta As Double = Val(InputBox("Enter number of minutes to change ALL log entries.  Note: " +
                "there are 1440 minutes in a day. Negative numbers are allowed.", "Change Log Times", CStr(60)))
            If delta = 0 Then Exit Sub
            ' For example, 90.5 is rejected, while -90 moves every time back one and a half hours.
            If delta <> Int(delta) Then
                MsgBox("Fractional minute input is not allowed. ", MsgBoxStyle.Critical, "Input Error")
                Exit Sub
            End If
            ' One SQL update shifts TS for every row matching the current contest's filter, using
            ' SQLite's datetime modifier. This is not limited to the selected rows.
            DXLogDb.ExecuteNonQuery(String.Format("Update dxlog set TS = datetime(TS,'{0} minutes') where {1}",
                Int(delta), Station.CurrentContest.SQLWhereString()))
            RefreshLogTable()
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub EditContact()
        Dim aStr As String
        Dim aQSO As Contact

        Try
            If grd_log.SelectedObject Is Nothing Then Exit Sub

            ' A non-empty string from IsEditableString is the reason the contact may not be
            ' edited, and it is shown instead of the editor.
            aStr = CType(grd_log.SelectedObject, Contact).IsEditableString()
            If aStr.Length > 0 Then
                MsgBox(aStr, MsgBoxStyle.Information, "Edit Cancelled")
                Exit Sub
            End If

            Dim row As Integer = grd_log.SelectedIndex

            aQSO = CType(grd_log.SelectedObject, Contact)

            aQSO.EditData(True)

            RefreshDupeTable("9999999") 'Clear the dupesheet

            ' The entry window of the radio that has focus is told that a QSO was edited.
            Station.EntryWindowFor(Station.FocusRadio().RadioNr).BumpTimeValueOnQsoEdit()

            SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Registers a DateTimePicker factory for DateTime cells in ObjectListView's shared editor
    ''' registry, so every grid using that registry edits dates with it. "Date" gives a short date
    ''' and "Time" gives 24-hour time with seconds.
    ''' </summary>
    Private Sub SetDateTimePicker(ByVal typ As String)
        Try
            Select Case typ
                Case "Date"
                    BrightIdeasSoftware.ObjectListView.EditorRegistry.Register(GetType(DateTime),
                    Function(model, column, value) New DateTimePicker() With {.Format = DateTimePickerFormat.Short})
                Case "Time"
                    BrightIdeasSoftware.ObjectListView.EditorRegistry.Register(GetType(DateTime),
                    Function(model, column, value) New DateTimePicker() With {.Format = DateTimePickerFormat.Custom,
                                                                              .CustomFormat = "HH:mm:ss"})
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the query fails, after HandleError has dealt with the exception.
    ''' </summary>
    Private Function GetDupeDataTable(ByVal aString As String) As System.Data.DataTable
        Dim aTable As System.Data.DataTable = Nothing
        Try
            aTable = DXLogDb.GetDataTable(aString)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return aTable
    End Function

    ''' <summary>
    ''' Reloads every row, then selects the last one. Delete and comment are enabled only when rows
    ''' exist. Play stays disabled until a later selection enables it.
    ''' </summary>
    Private Sub RefreshLogTable()

        Try
            LogManager.Clear()
            mnu_EditDelete.Enabled = False
            mnu_EditComment.Enabled = False
            mnu_ToolsPlayContact.Enabled = False
            LoadLogRows()
            grd_log.Refresh()

            If grd_log.Items.Count > 0 Then
                grd_log.Items(grd_log.Items.Count - 1).Selected = True
                mnu_EditDelete.Enabled = True
                mnu_EditComment.Enabled = True
            End If

            ' The grid is scrolled to the top first, and EnsureLastRowVisible then scrolls down to
            ' the newest row.
            grd_log.TopItemIndex = 0
            If grd_log.Items.Count > 0 Then
                grd_log.Items(grd_log.Items.Count - 1).Selected = True
                grd_log_RowToShow = grd_log.Items.Count - 1
            End If

            grd_log.RebuildColumns()

            EnsureLastRowVisible()

            ' The event is raised only after the grid is rebuilt, so listeners see the reloaded
            ' rows.
            Station.RaiseLogTableRefreshed()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub EnsureLastRowVisible()
        Try
            If grd_log.Items.Count > 0 Then
                grd_log.GetItem(0).EnsureVisible()
                ' The last item is located from LogManager.ContactCount, not from the grid's item
                ' count.
                With grd_log.GetItem(LogManager.ContactCount - 1)
                    .Selected = True
                    .EnsureVisible()
                End With
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub RefreshDupeTable(ByRef aString As String)
        Dim Callsign As String = ""
        mnu_ToolsPlayContact.Enabled = False

        Try
            ' The search string is kept and its generated SQL cached. An empty SQL string leaves
            ' the dupe grid as it was.
            DupeSearchString = aString
            DupeDataTableSql = DupeSQL(aString, True)
            If DupeDataTableSql.Length > 0 Then
                UpdateDupeTable(aString, Callsign, DupeDataTableSql)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub UpdateDupeTable(aString As String, Callsign As String, SQLString As String)
        Try
            ' EndUpdate runs in Finally, so the early exit for an empty result still resumes
            ' drawing. The grid has already been cleared at that point, so it shows no rows.
            grd_dupes.BeginUpdate()
            LogWindowDupes.ReplaceContactsFromCacheOrDatabase(SQLString)
            With grd_dupes
                .ClearObjects()
                If LogWindowDupes.count = 0 Then Exit Sub
                .AddObjects(LogWindowDupes.ColAsList())
            End With

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            grd_dupes.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Releasing the splitter hands keyboard focus back to the main window.
    ''' </summary>
    Private Sub SplitContainer1_MouseUp(sender As Object, e As MouseEventArgs) Handles SplitContainer1.MouseUp
        SetFocusMain(True)
    End Sub


End Class
End Namespace
