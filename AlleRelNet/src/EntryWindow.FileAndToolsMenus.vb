' Handles the entry window's File, Tools, View and configuration menu clicks, plus focus and key
' handlers for the CQ zone and comment fields. The three export handlers share one path: set
' IsResetRadios, offer a rescore, read the current contest's DXLOG rows and pass the reader to
' Station for writing. The handlers that toggle a menu check flip it, copy it into a flag and save
' it with SaveCYRETECSetting, so the check mark, the flag and the stored setting stay in step.
' Rotor turns get their bearing from the typed entry, a stored bearing, a matching spot or two
' grid squares. Dupesheet and available-mults windows are opened per radio number, and one
' dupesheet per side is kept for reuse.
#Region " Imports "

Imports System.Collections.Concurrent
Imports AlleRel.Net
Imports System.Data.SQLite
Imports AlleRel.Net.CallHistoryCallsArray
Imports AlleRel.Net.SharedCode

#End Region

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm


#Region "Menu"

    ''' <summary>
    ''' Cycles the SO2R mode Manual → Auto → OneRig → Manual on each call and reports the new mode
    ''' in both status areas. The mode is not saved here.
    ''' </summary>
    Public Sub mnu_ConfigToggleSO2RMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Select Case SO2RMode
            Case SO2RModeType.SO2RManual
                SO2RMode = SO2RModeType.SO2RAuto
                ShowStatusBoth(Me("SO2RAUTO"))
            Case SO2RModeType.SO2RAuto
                SO2RMode = SO2RModeType.SO2ROneRig
                ShowStatusBoth(Me("SO2RAUTO1"))
            Case SO2RModeType.SO2ROneRig
                SO2RMode = SO2RModeType.SO2RManual
                ShowStatusBoth(Me("SO2RMAN"))
        End Select
    End Sub

    ''' <summary>
    ''' Forwards the sender and arguments unchanged, so both menu items give the same result.
    ''' </summary>
    Public Sub mnu_DownloadManualPdf_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_DownloadManualPdf.Click
        mnu_HelpDownloadManual_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Branches on the sender's Name, so one handler can serve several export items. Only the call
    ''' history branch writes a file.
    ''' </summary>
    Public Sub mnu_FileExport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_Export_CallHistory.Click
        If eventSender.Name = "mnu_Export_CallHistory" Then
            IsResetRadios = True
            ExportCallHistToFile()
        ElseIf eventSender.Name = "mnu_Export_TelnetButtons" Then
            IsResetRadios = True
        ElseIf eventSender.Name = "mnu_Export_TelnetClusters" Then
            IsResetRadios = True
        ElseIf eventSender.Name = "mnu_Export_BlacklistedCalls" Then
            IsResetRadios = True
        End If
    End Sub

    ''' <summary>
    ''' Answering the rescore prompt: Cancel leaves before anything else runs, Yes rescores and
    ''' waits for it to finish, and No exports the existing scores.
    ''' </summary>
    Public Sub mnu_FileExportREG1TESTByBand_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_FileExportREG1TESTByBand.Click
        Dim Answer As Short
        Dim cmd As String
        Dim logSQLiteReader As SQLiteDataReader = Nothing

        Try
            IsResetRadios = True
            ' The returned MsgBoxResult is narrowed to Short and compared with the enum values
            ' below.
            Answer = CShort(MsgBox(Me("RESCORE1"), MsgBoxStyle.YesNoCancel, Me("RESCORE2")))
            If Answer = MsgBoxResult.Cancel Then Exit Sub
            If Answer = MsgBoxResult.Yes Then
                mnu_ToolsRescoreContest_Click(mnu_ToolsRescoreContest, New EventArgs())
                WaitForRescore()
            End If
            ' The wait cursor is set only after the dialog closes, so it is not shown while the
            ' prompt waits for an answer. Finally restores it, even after the Cancel exit.
            Cursor.Current = Cursors.WaitCursor
            cmd = ("Select * from DXLOG where ")
            ' The contest's WHERE clause limits the rows to the current contest. "Order by band,
            ' ts" groups the rows by band and orders them by time within each band.
            cmd = cmd & Station.CurrentContest.SQLWhereString()

            cmd &= " Order by band, ts"

            logSQLiteReader = DXLogDb.ExecuteQuery(cmd)

            ' The special instructions appear only when the export reports success.
            If Station.ExportREG1TESTToFile(logSQLiteReader) Then
                ShowSpecialInstructions()
            End If

        Catch ex As Exception
            HandleError(ex)
        Finally
            ' The reader is released in Finally rather than by Using, so it is also closed when
            ' the query or the export throws.
            CloseSQLiteDataReader(logSQLiteReader)
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Public Sub mnu_FileExportToFileByBand_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_FileExportToFileByBand.Click
        Dim Answer As Short
        Dim cmd As String

        Try
            IsResetRadios = True
            Answer = CShort(MsgBox(Me("RESCORE1"), MsgBoxStyle.YesNoCancel, Me("RESCORE2")))
            If Answer = MsgBoxResult.Cancel Then Exit Sub
            If Answer = MsgBoxResult.Yes Then
                mnu_ToolsRescoreContest_Click(mnu_ToolsRescoreContest, New EventArgs())
                WaitForRescore()
            End If
            Cursor.Current = Cursors.WaitCursor
            cmd = ("Select * from DXLOG where ")
            cmd = cmd & Station.CurrentContest.SQLWhereString

            cmd &= " Order by band, ts"

            ' Using disposes the reader once ExportToFile returns. ShowSpecialInstructions then
            ' runs whatever the export did, as long as it did not throw.
            Using rdr = DXLogDb.ExecuteQuery(cmd)
                Station.ExportToFile(rdr)
            End Using

            ShowSpecialInstructions()

        Catch ex As Exception
            HandleError(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Public Sub mnu_FileExportToFileByTime_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_FileExportToFileByTime.Click
        Dim Answer As Short

        Try
            IsResetRadios = True
            Answer = CShort(MsgBox(Me("RESCORE1"), MsgBoxStyle.YesNoCancel, Me("RESCORE2")))
            If Answer = MsgBoxResult.Cancel Then Exit Sub
            If Answer = MsgBoxResult.Yes Then
                mnu_ToolsRescoreContest_Click(mnu_ToolsRescoreContest, New EventArgs())
                WaitForRescore()
            End If
            Cursor.Current = Cursors.WaitCursor

            ' The row order comes from CurrentContestRdr instead of a band sort.
            Using rdr = CurrentContestRdr()
                Station.ExportToFile(rdr)
            End Using

            ShowSpecialInstructions()

        Catch ex As Exception
            HandleError(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' After the import, the call history lookup is enabled or disabled to match the new data, then
    ''' a lookup runs with a fixed call string whose result is not used.
    ''' </summary>
    Public Sub mnu_FileImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_Import_CallHistory.Click
        If eventSender.Name = "mnu_Import_CallHistory" Then
            IsResetRadios = True
            ImportCallHistFromFile("")
            EnableDisableCallHistoryLookup()
            ct.CallHist.Lookup("X0XXXX")
        ElseIf eventSender.Name = "mnu_Import_TelnetButtons" Then
            IsResetRadios = True
        ElseIf eventSender.Name = "mnu_Import_TelnetClusters" Then
            IsResetRadios = True
        ElseIf eventSender.Name = "mnu_Import_BlacklistedCalls" Then
            IsResetRadios = True
        End If

    End Sub

    Public Sub mnu_FileImportStateAndProvince_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_FileImportStateAndProvince.Click
        Try
            IsResetRadios = True
            ' Loads the states and provinces lookup file, then rebuilds the call areas from it.
            ' AddCallAreas runs only if the import does not throw.
            ImportLookup(FilePathMgr.StatesAndProvinces.FilePath, "", False, True, True, True)
            AddCallAreas()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the check, then calls the focus-other toggle only when IsFocusOther differs from the
    ''' new setting. Checking forces focus-other on and unchecking forces it off.
    ''' </summary>
    Public Sub mnu_FocusOtherAlwaysSwap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_FocusOtherAlwaysSwap.Click
        mnu_FocusOtherAlwaysSwap.Checked = Not mnu_FocusOtherAlwaysSwap.Checked
        IsFocusOtherAlwaysSwap = mnu_FocusOtherAlwaysSwap.Checked
        If IsFocusOtherAlwaysSwap Then
            If Not IsFocusOther Then mnu_ConfigFocusOther_Click(mnu_ConfigFocusOther, New EventArgs())
        Else
            If IsFocusOther Then mnu_ConfigFocusOther_Click(mnu_ConfigFocusOther, New EventArgs())
        End If

        ' In two-window mode the other window's check mirrors this one. Otherwise it is cleared,
        ' so only one window shows the option as active.
        If IsTwoWindow And IsFocusOtherAlwaysSwap Then
            Station.OtherEntryWindow(RadioNr).mnu_FocusOtherAlwaysSwap.Checked = True
        Else
            Station.OtherEntryWindow(RadioNr).mnu_FocusOtherAlwaysSwap.Checked = False
        End If

        SaveCYRETECSetting("Focus Other Always Swap", IsFocusOtherAlwaysSwap)

    End Sub

    Public Sub mnu_HelpKeyAssignments_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_HelpKeyAssignments.Click
        ShowHelp(16)
    End Sub

    Public Sub mnu_HelpSupportedContests_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_HelpSupportedContests.Click
        ShowPage(CYRETECHelpPrefix & "cyretec-manual/contests-list/")
    End Sub

    ''' <summary>
    ''' Check mark, QTCRequest_Auto and the saved setting always end with the same value.
    ''' </summary>
    Public Sub mnu_SendQTCRequest_Auto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_SendQTCRequest_Auto.Click
        mnu_SendQTCRequest_Auto.Checked = Not mnu_SendQTCRequest_Auto.Checked
        QTCRequest_Auto = mnu_SendQTCRequest_Auto.Checked
        SaveCYRETECSetting("QTCRequestAuto", mnu_SendQTCRequest_Auto.Checked)
    End Sub

    Public Sub mnu_StopRotor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_StopRotor.Click
        ' Sends a fixed command string to the rotor interface for this window's radio.
        RotorCommand(RotorInterface, "", "AR:0", RadioNr)
    End Sub

    Public Sub mnu_ToolResetSerialNumbers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ToolResetSerialNumbers.Click
        ' Serial numbers are cleared locally first, then the multi-op manager resets its QSO
        ' numbers.
        ClearSerialNumbers(False)
        MultiOpMgr.ResetQSONrs()
    End Sub

    ''' <summary>
    ''' Maps the focused radio's band in MHz to a beacon frequency: 14 gives 14100, 18 gives 18110,
    ''' 21 gives 21150, 24 gives 24930, and both 28 and 29 give 28200. Any other band does nothing.
    ''' </summary>
    Public Sub mnu_ToolsBeacon_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ToolsBeacon.Click
        Select Case Station.FocusRadio.MHz
            Case 14
                ShowBeacons(14100)
            Case 18
                ShowBeacons(18110)
            Case 21
                ShowBeacons(21150)
            Case 24
                ShowBeacons(24930)
            Case 28, 29
                ShowBeacons(28200)
        End Select

    End Sub

    ''' <summary>
    ''' Sets the Run2 item text from the contest's multi category. If both IsMultiOne and IsMultiTwo
    ''' are true, the second assignment wins. If neither is true, the text stays unchanged.
    ''' </summary>
    Public Sub mnu_ToolsMultiOp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ToolsMultiOp.Click
        If Station.CurrentContestInstance.IsMultiOne Then
            mnu_ConfigRun2.Text = Me("ISMULT")
        End If
        If Station.CurrentContestInstance.IsMultiTwo Then
            mnu_ConfigRun2.Text = Me("ISRUN2")
        End If
    End Sub

    Private Sub mnu_ToolsSendFreqToCallStackTarget_Click()
        ' Acts only in multi-user mode, and only once the multi-op manager object exists.
        If IsMultiUser Then
            If IsNotObject(MultiOpMgr) = True Then Exit Sub
            MultiOpMgr.SendFreqToCallStackTarget(RadioNr)
        End If
    End Sub

    Public Sub ToolsUpdateCallHistory(eventSender As Object, eventArgs As EventArgs) Handles _mnu_ToolsUpdateCallHistory_0.Click
        ToolsUpdateCallHist(False)
    End Sub

    Public Sub ToolsUpdateCallHistoryWithDelete(eventSender As Object, eventArgs As EventArgs) Handles _mnu_ToolsUpdateCallHistory_1.Click
        ToolsUpdateCallHist(True)
    End Sub

    ''' <summary>
    ''' Rebuilds the call history from the current contest's log inside one admin database
    ''' transaction. With IsDeleteOldHistory the existing CallHist rows are removed first, and the
    ''' delete and the re-add commit or roll back together.
    ''' </summary>
    Private Sub ToolsUpdateCallHist(ByVal IsDeleteOldHistory As Boolean)
        Dim Count As Integer = 0
        Try
            AdminDb.BeginTransaction()
            IsResetRadios = True
            If IsDeleteOldHistory = True Then AdminDb.ExecuteNonQuery("DELETE from CallHist")

            Using rdr = CurrentContestRdr()
                ShowStatus(Me("UPDCALLHIST"))
                KillTime(1)
                ' Each log row is passed to AddToCallHist and counted. The count goes into the
                ' finished message, for example "… 250 Qs. ".
                Do While rdr.Read = True
                    Count += 1
                    AddToCallHist(rdr)
                Loop
            End Using
            AdminDb.CommitTransaction()
            Dim dat As String = Me("CALLHISTUPATED") & CStr(Count) & " Qs. "
            ShowStatus(dat)
            ct.CallHist.Lookup("X0XXXX")
            Application.DoEvents() 'call history is updated process all database checkpoint ops.
            ' Vacuums the admin database on the first update, while LastAdminVacuum is still 0,
            ' and after that only when TimeGetTime()/1000 has moved more than 3600 past the last
            ' vacuum.
            If (TimeGetTime() / 1000 - LastAdminVacuum > 3600 OrElse LastAdminVacuum = 0) Then
                AdminDb.VacuumDatabaseNow()
                LastAdminVacuum = TimeGetTime() / 1000
            End If
            ShowStatus(dat & Me("DEFRAGDONE"))

        Catch ex As Exception
            HandleError(ex)
            ' On any error inside the Try the error is reported and the transaction is rolled
            ' back, so a failed rebuild does not leave a half-deleted CallHist.
            AdminDb.RollbackTransaction()
        Finally
            ' The in-memory call array is reloaded from the database whether the update succeeded
            ' or not, so it matches whatever was committed.
            CallHistoryCallsArray.GetInstance().LoadCurrentData()
        End Try
    End Sub

    ''' <summary>
    ''' When the entry is numeric it was used as a bearing, so the call sign box is cleared after
    ''' the rotor command.
    ''' </summary>
    Public Sub TurnRotor(Optional ByRef IsLongPath As Boolean = False)
        TurnRotorTo(CallorSpotOrGridDir, RadioNr, IsLongPath)
        If IsNumeric(CallOrSpot) Then CallSign.Text = ""

    End Sub

    ''' <summary>
    ''' Chooses the bearing text in this order: a numeric entry is used as is. Next comes a stored
    ''' BearingDegStr when no grid is typed. With the grid box hidden and no stored bearing, the
    ''' current contact's heading is used if the entry is its call, or otherwise the bearing of a
    ''' spot for that call on this band. Last, a bearing is computed from the station grid to a
    ''' typed grid. If nothing matches, the entry text itself is returned.
    ''' </summary>
    Private Function CallorSpotOrGridDir() As String
        Dim bearing As String
        bearing = CallOrSpot()
        If IsNumeric(CallOrSpot) Then Return bearing

        If BearingDegStr <> "" AndAlso GridSquareText.Text = "" Then
            bearing = BearingDegStr
        ElseIf Not GridSquareText.Visible AndAlso BearingDegStr = "" Then
            If CallOrSpot() = ct.CallSign Then
                bearing = CStr(ct.Heading)
            Else
                Dim spot = PacketManager.FindspotOnThisBand(CallOrSpot, MyRadio.Frequency, ct.Mode)
                If spot IsNot Nothing Then bearing = CStr(spot.Bearing)
            End If
        ElseIf Len(GridSquareText.Text) = 4 Or Len(GridSquareText.Text) = 6 Then
            If Len(Station.GridSquare) = 4 Or Len(Station.GridSquare) = 6 Then
                bearing = Format(GridBearing(Station.GridSquare, GridSquareText.Text), "0")
            End If
        End If
        Return bearing
    End Function

    Public Sub mnu_TurnRotor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_TurnRotor.Click
        TurnRotor(False)
    End Sub

    ''' <summary>
    ''' The three lockout handlers act like radio buttons: each sets its own mode, checks only its
    ''' own item and saves the mode under the same setting key.
    ''' </summary>
    Public Sub mnu_TxLockoutMultiTx_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_TxLockoutMultiTx.Click
        SingleTxLockout = SingleTxLockoutType.MultiTx
        mnu_TxLockoutMultiTx.Checked = True
        mnu_TxLockoutFirstOneWins.Checked = False
        mnu_TxLockoutLastOneWins.Checked = False
        SaveCYRETECSetting("SO2R SingleTxLockout", SingleTxLockout)
    End Sub

    Public Sub mnu_TxLockoutFirstOneWins_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_TxLockoutFirstOneWins.Click
        SingleTxLockout = SingleTxLockoutType.FirstOneWins
        mnu_TxLockoutMultiTx.Checked = False
        mnu_TxLockoutFirstOneWins.Checked = True
        mnu_TxLockoutLastOneWins.Checked = False
        SaveCYRETECSetting("SO2R SingleTxLockout", SingleTxLockout)
    End Sub

    Public Sub mnu_TxLockoutLastOneWins_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_TxLockoutLastOneWins.Click
        SingleTxLockout = SingleTxLockoutType.LastOneWins
        mnu_TxLockoutMultiTx.Checked = False
        mnu_TxLockoutFirstOneWins.Checked = False
        mnu_TxLockoutLastOneWins.Checked = True
        SaveCYRETECSetting("SO2R SingleTxLockout", SingleTxLockout)
    End Sub

    ''' <summary>
    ''' Runs when the View menu opens, so the lookup items are enabled only when the entry field
    ''' holds a call or spot.
    ''' </summary>
    Public Sub mnu_View_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_View.Click

        Dim IsEnabled = Len(CallOrSpot) > 0
        mnu_ViewBuckInternet.Enabled = IsEnabled
        mnu_ViewGoogle.Enabled = IsEnabled
        _mnu_ShowArray_0.Enabled = IsEnabled
        _mnu_ShowArray_1.Enabled = IsEnabled
        _mnu_ShowArray_2.Enabled = IsEnabled
        _mnu_ShowArray_3.Enabled = IsEnabled
        _mnu_ShowArray_4.Enabled = IsEnabled
        _mnu_ShowArray_5.Enabled = IsEnabled
    End Sub

    Public Sub mnu_ViewGoogle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ViewGoogle.Click
        ShowGoogle(CallOrSpotOrLastCall)
    End Sub

    ''' <summary>
    ''' The notes open in a modeless message window. A failure while building or showing it goes to
    ''' HandleError.
    ''' </summary>
    Public Sub mnu_ViewNotes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ViewNotes.Click
        Try
            Dim MsgForm As New MsgForm
            MsgForm.MessageText.Text = Notes()
            MsgForm.Show()
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The status line confirms the new setting: work multipliers only, or work any station.
    ''' </summary>
    Public Sub mnu_ConfigDontWorkNonMults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigDontWorkNonMults.Click
        mnu_ConfigDontWorkNonMults.Checked = Not mnu_ConfigDontWorkNonMults.Checked
        IsDontWorkNonMults = mnu_ConfigDontWorkNonMults.Checked
        If IsDontWorkNonMults = True Then
            ShowStatus(Me("WKMULTSONLY"))
        Else
            ShowStatus(Me("WKANY"))
        End If
        SaveCYRETECSetting("DontWorkNonMults", IsDontWorkNonMults)

    End Sub

    Public Sub mnu_ViewPassedQSOs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ViewPassedQSOs.Click
        Try
            Dim MsgForm As New MsgForm
            MsgForm.MessageText.Text = PassedQSOs()
            MsgForm.Show()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns Nothing for radio 2 in SO1V mode. Otherwise it reuses one dupesheet per side,
    ''' creating it on first use: radio 1 uses the left field and any other number uses the right
    ''' one. Each call re-binds the sheet to the radio and sets it back to Normal in case it was
    ''' minimized.
    ''' </summary>
    Private Function OpenDupesheet(ByRef RadioNr As Short) As Form

        If IsSO1V And RadioNr = 2 Then
            Return Nothing
        End If

        Dim VisibleDupesheet = If(RadioNr = 1, LeftVisibleDupesheet, RightVisibleDupesheet)
        If VisibleDupesheet Is Nothing Then
            VisibleDupesheet = New VisibleDupesheet()
            If RadioNr = 1 Then LeftVisibleDupesheet = VisibleDupesheet Else RightVisibleDupesheet = VisibleDupesheet
        End If

        VisibleDupesheet.InitRadio(Station.RadioFor(RadioNr))
        CheckForFindWindow(VisibleDupesheet)

        VisibleDupesheet.Show()
        VisibleDupesheet.WindowState = FormWindowState.Normal

        Return VisibleDupesheet
    End Function

    Private Sub CloseAvailable()

        ' Finds the form by name, made from "AvailableMultsAndQs " plus the radio number. It is
        ' closed through Invoke so the close runs on this form's UI thread, and the loop stops at
        ' the first match.
        For Each frm In My.Application.OpenForms
            If frm.Name = "AvailableMultsAndQs " + CStr(RadioNr) Then
                Dim fm As AvailableMultsAndQs = CType(frm, AvailableMultsAndQs)
                Me.Invoke(Sub() fm.CloseMySelf())
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a new window for radio 1, or for radio 2 when RadioNr is any other value, then shows
    ''' it in Normal state.
    ''' </summary>
    Private Sub OpenAvailable()
        Dim AvailableMultsAndQs As AvailableMultsAndQs = Nothing

        If TypeName(AvailableMultsAndQs) = "Nothing" Then
            If RadioNr = 1 Then
                AvailableMultsAndQs = New AvailableMultsAndQs(1)
            Else
                AvailableMultsAndQs = New AvailableMultsAndQs(2)
            End If
        End If
        CheckForFindWindow(AvailableMultsAndQs)
        AvailableMultsAndQs.Show()
        AvailableMultsAndQs.WindowState = FormWindowState.Normal
    End Sub

    Public Sub mnu_ConfigARFF_AB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    Private Sub Reddot_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' Integer-dividing the MouseButtons value by Left gives 1 for a left click and 2 for a
        ' right click, since Right is twice Left. A right click opens the repeat-time setting; any
        ' other button toggles CQ repeat.
        Dim Button As Short = CShort(eventArgs.Button \ System.Windows.Forms.MouseButtons.Left)
        Dim Shift As Short = CShort(Control.ModifierKeys \ &H10000)
        If Button = 2 Then
            mnu_ConfigRepeatTime_Click(mnu_ConfigRepeatTime, New System.EventArgs())
        Else
            mnu_ConfigCQRepeat_Click(mnu_ConfigCQRepeat, New System.EventArgs())
        End If

    End Sub

    ''' <summary>
    ''' In digital mode the run box change goes to the window that holds focus: window 1 is this
    ''' form and window 2 is SO2RWindow. RunBoxClick then runs in every case.
    ''' </summary>
    Private Sub RunLabel_Change()
        If IsDigital() = True Then
            Select Case Station.FocusWindowNr
                Case 1
                    Me.DigitalRunboxChange()
                Case 2
                    SO2RWindow.DigitalRunboxChange()
            End Select
        End If
        Me.RunBoxClick()
    End Sub

    ''' <summary>
    ''' The shared radio's interrupt is passed on only after the form has finished loading, and only
    ''' to the window whose radio raised it.
    ''' </summary>
    Private Sub SecondRadio_RadioInterrupt() Handles SecondRadio.RadioInterrupt
        If IsFormloadComplete AndAlso SecondRadio.RadioNr = RadioNr Then RadioInterrupt()
    End Sub

    Private Sub CallSign_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CallSign.KeyUp
    End Sub

    ''' <summary>
    ''' Marks this window as focused, recolours the field, refreshes the serial number and records
    ''' the field as the last control, the same way the CQ zone field does.
    ''' </summary>
    Private Sub CommentText_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommentText.GotFocus
        Station.FocusWindowNr = RadioNr
        SetTextBoxBackColor(Me, Me.CommentText)
        SetSerialNumber()
        LastControl = Me.CommentText
        HighlightNextButton()
    End Sub

    ''' <summary>
    ''' With one keyboard the field is always recoloured when it loses focus. With two keyboards it
    ''' is recoloured only if this window still holds focus.
    ''' </summary>
    Private Sub CQZoneText_LostFocus(sender As Object, e As EventArgs) Handles CQZoneText.LostFocus
        If Two_Keyboards = False Then
            SetTextBoxBackColor(Me, Me.CQZoneText)
            Exit Sub
        End If
        If Station.FocusWindowNr = RadioNr Then SetTextBoxBackColor(Me, Me.CQZoneText)

    End Sub

    ''' <summary>
    ''' Min and Max cap the value before CShort so that long input cannot overflow. For example,
    ''' "99999" becomes 32767 and "-99999" becomes -32768. Empty text gives 0. The contact and
    ''' multiplier colours are refreshed only when the zone actually changes.
    ''' </summary>
    Private Sub CQZoneText_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CQZoneText.TextChanged
        DoWhileSuspendLayout(Me, Sub()
                                     If IsFormloadComplete Then
                                         Dim Zone As Short
                                         Zone = CShort(Max(-32768, Min(32767, Val(CQZoneText.Text))))
                                         ' Highlights the next button for any zone up to 40,
                                         ' including 0 from empty text.
                                         If Val(Zone) <= 40 Then HighlightNextButton()
                                         If Zone <> ct.ZN Then
                                             ct.ZN = Zone
                                             ' Call sign colour follows the multiplier count: 0
                                             ' uses the dupe colour, 1 the multiplier colour, and
                                             ' 2 or more the multi-multiplier colour.
                                             Select Case ct.MultCount
                                                 Case 0
                                                     SetDupeColor()
                                                 Case 1
                                                     CallSign.ForeColor = AppStyler.MultColor
                                                 Case Else
                                                     CallSign.ForeColor = AppStyler.MultiMultColor
                                             End Select
                                             UpdateContactInfo(False, True)
                                             ' Needed multipliers are refreshed only once the call
                                             ' sign has more than two characters.
                                             If Len(CallSign.Text) > 2 Then ShowNeededMultsForContest()
                                         End If
                                     End If
                                 End Sub)

    End Sub

    Private Sub CQZoneText_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CQZoneText.GotFocus

        Station.FocusWindowNr = RadioNr
        SetTextBoxBackColor(Me, Me.CQZoneText)
        SetSerialNumber()
        LastControl = Me.CQZoneText
        ' The whole zone is selected on focus, so a typed digit replaces the old value.
        CQZoneText.SelectionStart = 0
        CQZoneText.SelectionLength = Len(CQZoneText.Text)
        HighlightNextButton()
    End Sub

    Private Sub CQZoneText_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CQZoneText.KeyPress
        ' Keys are upper-cased, then filtered. Space moves to the next field and is swallowed,
        ' backspace passes through, and digits pass and mark the exchange as typed. Any other key,
        ' such as 'a' (which becomes 'A', code 65), is set to 0 and marked Handled so it never
        ' reaches the box.
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        KeyAscii = CShort(Asc(UCase(Chr(KeyAscii))))
        If KeyAscii = 32 Then
            NextTab(Me.CQZoneText, False)
            KeyAscii = 0
        ElseIf KeyAscii = 8 Then
        Else
            If Chr(KeyAscii) < "0" Or Chr(KeyAscii) > "9" Then
                KeyAscii = 0
            Else
                IsTypedExchange = True
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

End Class
End Namespace
