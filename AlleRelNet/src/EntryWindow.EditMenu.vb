' Holds an entry window's menu commands: options that are toggled, mirrored to the other radio's
' window and saved as settings; a multi-user message trace file; a background download of the
' country data file; dueling CQs; stepping through logged QSOs for quick editing; per-mode
' Enter-sends-messages flags; and creating a log database. Quick editing uses LastQuickEditTS as a
' cursor. Each step queries the log for the nearest row before or after it, loads that row into ct
' and moves the cursor to the row's TS. ReEditRadioNr records which radio owns an edit in
' progress, so steps from the other radio are ignored. CreateNewDB reads the current contest's
' fields before switching databases, so it can either start a fresh DX contest or return to the
' old database.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.IO
Imports System.Net.Sockets
Imports System.Windows.Forms.DataVisualization.Charting
Imports IQ
Imports AlleRel.Net.PacketData
Imports NullSoft.Components
Imports NullSoft.Components.CustomEventArgs
Imports NullSoft.WinAmp
Imports VB = Microsoft.VisualBasic
Imports NorveNix
Imports System.Net.NetworkInformation
Imports System.Net
Imports NorveNix.FilePathManagerBase


Namespace AlleRel.Net

Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "Form Fields"

#End Region
#Region "Menu Items"

    ''' <summary>
    ''' Flips the check, copies it to the same item in the other radio's entry window so both menus
    ''' agree, stores it in IsSpotAllNonRunQSOs, saves it as a setting and then posts the reminder.
    ''' </summary>
    Public Sub mnu_ConfigSpotAllQs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigSpotAllQs.Click
        mnu_ConfigSpotAllQs.Checked = Not mnu_ConfigSpotAllQs.Checked
        Station.OtherEntryWindow(RadioNr).mnu_ConfigSpotAllQs.Checked = mnu_ConfigSpotAllQs.Checked
        IsSpotAllNonRunQSOs = mnu_ConfigSpotAllQs.Checked
        SaveCYRETECSetting("Spot All S&P QSOs", IsSpotAllNonRunQSOs)
        ShowIsSpotAllNonRunQSOsNIMBWarningIfActive()
    End Sub

    ''' <summary>
    ''' Only acts while spotting of S&amp;P QSOs is active. The notice always goes to window 1, and
    ''' to window 2 only when IsSO1V is false and that window exists. A category that is not
    ''' assisted adds the instruction to stop receiving spots.
    ''' </summary>
    Friend Sub ShowIsSpotAllNonRunQSOsNIMBWarningIfActive()
        If AlleRelCommon.IsSpotAllNonRunQSOsActive Then
            Dim msg As String = "Spotting of S&P QSOs to your Telnet DX cluster is enabled."
            If Not AlleRelCommon.Station.CurrentContestInstance.IsAssistedContestCategory Then
                msg &= vbCr & vbCr & "Since your category is Unassisted, you must disable receiving telnet spots on the DX Cluster."
                msg &= vbCr & "For most DX Clusters, the command set/nodx will disable receiving spots."
            End If

            AlleRelCommon.Station.EntryWindowFor(1).NIMBAppendTextInvoke(msg, AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
            If Not AlleRelCommon.IsSO1V AndAlso (AlleRelCommon.Station.EntryWindowFor(2) IsNot Nothing) Then

                AlleRelCommon.Station.EntryWindowFor(2).NIMBAppendTextInvoke(msg, AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Checking the item asks for a trace file. An empty name from the chooser unchecks the item
    ''' and returns without opening anything. Unchecking writes an end line, closes the file number
    ''' and clears the stored name and number.
    ''' </summary>
    Public Sub mnu_ConfigTraceMultiUserMessages_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ConfigTraceMultiUserMessages.Click
        Try
            mnu_ConfigTraceMultiUserMessages.Checked = Not mnu_ConfigTraceMultiUserMessages.Checked
            If mnu_ConfigTraceMultiUserMessages.Checked Then
                MultiUserLogFileName = ChooseGenericFile("MultiUserMessages.txt", False)
                If MultiUserLogFileName.Length > 0 Then
                    ' FreeFile gives the next unused legacy file number. Output mode truncates an
                    ' existing file, so each trace starts empty, and Shared lets other readers
                    ' open it while tracing runs.
                    MultiUserFileNumber = FreeFile()
                    FileOpen(CInt(MultiUserFileNumber), MultiUserLogFileName, OpenMode.Output, OpenAccess.Default, OpenShare.Shared)
                    PrintLine(CInt(MultiUserFileNumber), "Start: " & GMTNow)
                Else
                    mnu_ConfigTraceMultiUserMessages.Checked = False
                    Return
                End If
            Else
                PrintLine(CInt(MultiUserFileNumber), "End: " & GMTNow)
                MultiUserLogFileName = ""
                FileClose(CInt(MultiUserFileNumber))
                MultiUserFileNumber = 0
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the transfer and returns at once; Download_wlcty_completed runs when it ends.
    ''' </summary>
    Public Sub mnu_DownloadCTYDAT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_DownloadCTYDAT.Click
        Try
            Dim wc As New System.Net.WebClient
            Dim ctyuri As New UriBuilder("http://www.country-files.com/cty/wl_cty.dat")
            AddHandler wc.DownloadDataCompleted, AddressOf Download_wlcty_completed
            ' The download is asynchronous, so Catch only sees errors from starting it. Download
            ' errors are reported in the completion handler, which writes the file only when the
            ' whole download arrived, so a failed download leaves the old file.
            wc.DownloadDataAsync(ctyuri.Uri)
        Catch ex As Exception
            ' The user sees the start-up error in a box titled from a resource string before it
            ' goes to HandleError.
            MessageBox.Show(ex.Message, ResString("CTYFILEERROR"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' e.Result is read only in the success branch, because reading it after a cancel or error
    ''' throws. After the file is overwritten, LoadCtyData(True) reloads it, so the new data is used
    ''' without a restart.
    ''' </summary>
    Private Sub Download_wlcty_completed(ByVal sender As Object, ByVal e As System.Net.DownloadDataCompletedEventArgs)

        If e.Cancelled Or e.Error IsNot Nothing Then
            MsgBox(ResString("CTYFILEDNLOADERR"))
        Else
            IO.File.WriteAllBytes(FilePathMgr.Wl_cty_Dat.FilePath, e.Result)
            LoadCtyData(True)
        End If
    End Sub

    ''' <summary>
    ''' Both items share this handler and are told apart by the sender's Name: item 0 toggles
    ''' dueling CQs, item 1 opens the repeat-time setup. Finally refreshes item 1's caption with
    ''' DuelingCQTime on either path, even after an error.
    ''' </summary>
    Public Sub mnu_DuelingCQs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnu_DuelingCQs_0.Click, _mnu_DuelingCQs_1.Click
        Try
            If eventSender.Name = "_mnu_DuelingCQs_0" Then
                _mnu_DuelingCQs_0.Checked = Not _mnu_DuelingCQs_0.Checked
                OtherEntryWindow._mnu_DuelingCQs_0.Checked = _mnu_DuelingCQs_0.Checked
                IsDuelingCQs = _mnu_DuelingCQs_0.Checked
                ' Dueling CQs and CQ repeat are not kept on together. The repeat item's own
                ' handler is called to toggle repeat off, so it goes through the same path as a
                ' menu click.
                If IsDuelingCQs AndAlso IsCQRepeat Then
                    mnu_ConfigCQRepeat_Click(mnu_ConfigCQRepeat, New EventArgs())
                End If
                ' Static locals keep their values between calls. The focus settings saved when
                ' dueling CQs go on are therefore still there when it goes off and they are
                ' restored.
                Static WasFocusOtherSelected As Boolean
                Static WasFocusOtherAlwaysSwap As Boolean
                If IsDuelingCQs Then
                    WasFocusOtherSelected = IsFocusOther
                    WasFocusOtherAlwaysSwap = IsFocusOtherAlwaysSwap
                End If
                ' Focus-other and always-swap are switched off by calling their menu handlers,
                ' which toggle them.
                If IsDuelingCQs AndAlso IsFocusOther Then
                    mnu_ConfigFocusOther_Click(mnu_ConfigFocusOther, New EventArgs())
                End If
                If IsDuelingCQs AndAlso IsFocusOtherAlwaysSwap Then
                    mnu_FocusOtherAlwaysSwap_Click(mnu_FocusOtherAlwaysSwap, New EventArgs())
                End If
                'dual CQ not available for digital unless both are set
                If Not (IsDuelingCQs And IsTwoWindow And IsDigital() And DigitalInterface1 IsNot Nothing And DigitalInterface2 IsNot Nothing) Then
                    If IsDigital() Then
                        IsDuelingCQs = False
                    End If
                End If
                ' The "D" indicator needs both dueling on and two-window mode; any other case
                ' takes the off path.
                If IsDuelingCQs And IsTwoWindow Then
                    ShowStatusBoth(ResString("DUELCQON"), False, False)
                    RepeatMode.Text = "D"
                Else
                    ShowStatusBoth(ResString("DUELCQOFF"), False, False)
                    ' Restores a focus option only if it was on when dueling began and is off now.
                    ' Before dueling has ever been turned on, both Static values are False, so
                    ' nothing is restored.
                    If WasFocusOtherSelected And (Not IsFocusOther) Then
                        mnu_ConfigFocusOther_Click(mnu_ConfigFocusOther, New EventArgs())
                    End If
                    If WasFocusOtherAlwaysSwap And (Not IsFocusOtherAlwaysSwap) Then
                        mnu_FocusOtherAlwaysSwap_Click(mnu_FocusOtherAlwaysSwap, New EventArgs())
                    End If
                    If IsCQRepeat Then
                        RepeatMode.Text = "R"
                        RepeatIcon1.Text = "P"
                    Else
                        RepeatMode.Text = ""
                        RepeatIcon1.Text = ""
                    End If
                    SetRepeatTime()
                    ' Reloads MaxCQ from the saved setting; 0 is used when the setting is absent.
                    MaxCQ = CShort(GetCYRETECSetting("MaxRepeatCQ", 0))
                End If
                ' Saved after the digital check, so a forced False is the stored value.
                SaveCYRETECSetting("Dueling CQs", IsDuelingCQs)
                DigitalUserSwappedFocus = False
            Else
                ConfigDuelingCQTime()
            End If
        Catch ex As Exception
            HandleError(ex)
        Finally
            _mnu_DuelingCQs_1.Text = String.Format("Set Dueling CQ Repeat Time ({0})", DuelingCQTime)
        End Try
    End Sub

    Public Sub mnu_ARFF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Opens the latest QSO only when no callsign is typed; with a callsign present the command
    ''' does nothing.
    ''' </summary>
    Public Sub mnu_EditCurrentContact_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_EditCurrentContact.Click
        If ct.CallSign.Length = 0 Then
            mnu_EditLastContact_Click(Me, New EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Opens the full editor on one QSO of the current contest, newest first. Outside quick edit,
    ''' LastQuickEditTS holds the 1900-01-01 sentinel and the latest QSO is chosen. In multi-user
    ''' mode only rows whose Netbiosname is this host are considered, with single quotes doubled for
    ''' the SQL literal. After the edit the log grid is refreshed and the serial-number timer is
    ''' bumped.
    ''' </summary>
    Public Sub mnu_EditLastContact_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_EditLastContact.Click
        Dim SQL As String
        Dim RS As SQLiteDataReader = Nothing

        Try
            If LastQuickEditTS <> #1900-01-01# Then
                ' When Quick Editing we need to suppress the 'current QSO after edit'. In order to do this we keep track of LastQuickEditTS and stored it as the previous TS for (LastQuickEditTS - 1 second).
                SQL = "Select * from DXLog where " & Station.CurrentContest.SQLWhereString & " and TS = '" & uTS(LastQuickEditTS.AddSeconds(-1)) & "'"
            Else
                SQL = "Select * from DXLog where " & Station.CurrentContest.SQLWhereString
            End If

            If IsMultiUser Then
                SQL = SQL & " and Netbiosname = '" & Replace(Utility.LocalHostName, "'", "''") & "'"
            End If
            SQL = SQL & " order by TS desc limit 1"

            RS = DXLogDb.ExecuteQuery(SQL)
            If RS.Read = True Then
                Dim CT As New Contact
                CT.EditRow(RS)
                Station.RaiseRefreshLogGrid()
                BumpTimeValueOnQsoEdit()
            End If
        Finally
            ' There is no Catch, so an exception still reaches the caller, but the reader is
            ' closed first.
            CloseSQLiteDataReader(RS)
        End Try
    End Sub

    ''' <summary>
    ''' For the length of EditNote, ReEditRadioNr names this radio, so QuickEdit calls from the
    ''' other radio return at once; afterwards it goes back to 0.
    ''' </summary>
    Public Sub mnu_EditNote_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_EditNote.Click
        Dim msg As String = ""
        Try
            IsResetRadios = True
            ReEditRadioNr = RadioNr
            EditNote(msg, False)
            ReEditRadioNr = 0
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub


    Public Sub mnu_EditQuickEditBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_EditQuickEditBack.Click
        Try
            QuickEdit()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Public Sub mnu_EditQuickEditFwd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_EditQuickEditFwd.Click
        Try
            QuickEdit(True)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets NoRadioSerialNumberTimer to SN_Long_Time_Value; both edit paths call it after changing
    ''' a QSO.
    ''' </summary>
    Public Sub BumpTimeValueOnQsoEdit()
        NoRadioSerialNumberTimer = SN_Long_Time_Value
    End Sub

    ''' <summary>
    ''' Steps one QSO back (the default) or forward from LastQuickEditTS. Nothing happens when
    ''' another radio owns the edit or QTCMode is "SQTC". On the first step the cursor holds the
    ''' sentinel and is set to now, so a backward step lands on the latest QSO.
    ''' </summary>
    Public Sub QuickEdit(Optional ByVal IsForward As Boolean = False)
        Dim SQL As String
        Dim RS As SQLiteDataReader = Nothing
        Try
            If ReEditRadioNr <> 0 And ReEditRadioNr <> RadioNr Then Exit Sub
            If QTCMode = "SQTC" Then Exit Sub
            If LastQuickEditTS = #1900-01-01# Then
                LastQuickEditTS = GMTNow()
            End If

            ' Example: with the cursor at 12:00:05, a backward step matches rows earlier than
            ' 12:00:04 and descending order with limit 1 picks the newest. A forward step matches
            ' rows later than 12:00:06 and ascending order picks the oldest. The one-second margin
            ' moves past the row the cursor is on.
            If IsForward Then
                SQL = $"Select * from DXLog where {Station.CurrentContest.SQLWhereString} and TS > '{uTS(LastQuickEditTS.AddSeconds(1))} ' "
            Else
                SQL = $"Select * from DXLog where {Station.CurrentContest.SQLWhereString} and TS < '{uTS(LastQuickEditTS.AddSeconds(-1))} ' "
            End If

            ' Limits the step to QSOs logged under this station's computer name, and only when
            ' MultiOpMgr exists.
            If IsMultiUser AndAlso (MultiOpMgr IsNot Nothing) Then
                SQL = SQL & " and NetBiosName='" & Replace(MultiOpMgr.MyStation.ComputerName, "'", "''") & "'"
            End If

            If IsForward Then
                SQL &= " order by TS asc limit 1"
            Else
                SQL &= " order by TS Desc limit 1"
            End If

            RS = DXLogDb.ExecuteQuery(SQL)
            ' Read moves to the single row. HasRows then tells whether one was found; with none,
            ' the reader is closed and the cursor and ct stay unchanged, so stepping past either
            ' end of the log does nothing.
            RS.Read()

            If RS.HasRows = False Then
                CloseSQLiteDataReader(RS)
                Exit Sub
            End If

            ' On the first step, ReEditRadioNr is 0, and the contact being typed is kept in
            ' HoldCurrentContact before ct is replaced by a logged QSO.
            If ReEditRadioNr <= 0 Then
                HoldCurrentContact = Station.CurrentContact(RadioNr)
                ct = HoldCurrentContact
            Else
                ' The reader of the QSO the previous step loaded is closed before ct moves on.
                DBSupport.CloseSQLiteDataReader(ct.RS)
            End If

            ShowStatus(ResString("ESCQWIKEDIT"))
            EditBtn.Enabled = False
            Dim QSO As New Contact
            ' Claims the edit for this radio, so later steps skip saving the typed contact and
            ' instead close the previous QSO's reader.
            ReEditRadioNr = RadioNr
            IsTypedExchange = True
            ' The reader is not closed on success; it stays with the QSO in QSO.RS.
            QSO.FromRow(RS, True)
            QSO.RS = RS
            OldCallsign = QSO.CallSign
            ' Only for contests whose name contains "WAE" is the loaded QSO tied to this radio.
            ' The later block for the same test also switches QTCMode to the QSO's Exchange1 and
            ' rebuilds the window's frames and layout.
            If InStr(Station.CurrentContest.Name, "WAE") > 0 Then
                QSO.RadioNr = RadioNr
            End If

            If RadioNr = 1 Then
                Station.LeftContact = QSO
            Else
                Station.RightContact = QSO
            End If

            ct = QSO
            DigitalReEditSntNr = QSO.SentNR

            SetCallFrame("QuickEdit", Nothing, False, False)
            CalFrame.ForeColor = AppStyler.QColor
            ' Moves the cursor to the loaded row's TS, so the next step starts from this QSO.
            LastQuickEditTS = RS.Item("TS")
            LoadFromContact(QSO)

            If InStr(Station.CurrentContest.Name, "WAE") > 0 Then
                ' HoldQTCMode is filled only while empty, so over several steps it keeps the mode
                ' from before the first one.
                If Len(HoldQTCMode) = 0 Then HoldQTCMode = QTCMode
                QTCMode = QSO.Exchange1
                SetUpForQTCsOrNot(QSO)
                Station.CurrentContest.EntryWindowInfo()
                Station.CurrentContest.FrameText()
                EntryWindow_Resize(Me, New System.EventArgs)
            End If

            ' The changed text-box background marks the window as quick-editing a logged QSO.
            SetTextBoxesBackColor(Color.FromArgb(&HFFFFC0))
            Station.RaiseClearSelectedContacts()

        Catch ex As Exception
            ' A reader already handed to ct stays open for the save that closes it.
            If ct Is Nothing OrElse ct.RS IsNot RS Then CloseSQLiteDataReader(RS)
            HandleError(ex)

        End Try

    End Sub

    ''' <summary>
    ''' The flag is cleared before the first StartStopMultiUserMode call and set before the second.
    ''' During shutdown the second call and the network-stations event are skipped, and the flag is
    ''' left True.
    ''' </summary>
    Friend Sub CycleMultiUserIfNecessary()
        'If enabled, cycle MultiUser mode off, then on, to broadcast its availability to other stations
        If IsMultiUser Then
            IsMultiUser = False
            StartStopMultiUserMode()
            IsMultiUser = True
            If Not CWIFMain.IsShuttingDown Then
                StartStopMultiUserMode()
                Station.RaiseNetworkStationsChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles only the flag of the current mode's group: CW and CW-R use the CW flag, USB, LSB, FM
    ''' and AM use the phone flag, and every other mode uses IsESMModeRTTY. Both windows then run
    ''' SetESM to show the new state.
    ''' </summary>
    Public Sub mnu_EnterSendsMessages_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_EnterSendsMessages.Click
        Dim IsESM As Boolean = Not ESMbyMode(ModeClass.ContactMode(RadioNr))

        Select Case ModeClass.ContactMode(RadioNr)
            Case "CW", "CW-R"
                IsESMModeCW = IsESM
            Case "USB", "LSB", "FM", "AM"
                IsESMModeSSB = IsESM
            Case Else
                IsESMModeRTTY = IsESM
        End Select
        SetESM()
        Station.OtherEntryWindow(RadioNr).SetESM()
    End Sub

    ''' <summary>
    ''' Highlights the next button and shows this radio's ESM state, prefixed by the name of the
    ''' mode group.
    ''' </summary>
    Public Sub SetESM()
        Dim ModeString As String
        Dim IsESM As Boolean = ESMbyMode(ModeClass.ContactMode(RadioNr))
        HighlightNextButton()

        Select Case ModeClass.ContactMode(RadioNr)
            Case "CW", "CW-R" : ModeString = "CW Mode "
            Case "USB", "LSB", "FM", "AM" : ModeString = "Phone Mode "
            Case Else : ModeString = "Digital/Digi Mode "
        End Select

        If IsESM = True Then
            ShowStatus(ModeString & ResString("ESMON"), , , RadioNr)
        Else
            ShowStatus(ModeString & ResString("ESMOFF"), , , RadioNr)
        End If
    End Sub

    ''' <summary>
    ''' Any mode not listed, including an empty string, falls to the digital flag; the result stays
    ''' False unless the group's flag is set.
    ''' </summary>
    Public Function ESMbyMode(ByVal Mode As String) As Boolean
        ESMbyMode = False
        Select Case Mode
            Case "CW", "CW-R"
                If IsESMModeCW Then
                    Return True
                End If
            Case "USB", "LSB", "FM", "AM"
                If IsESMModeSSB Then
                    Return True
                End If
            Case Else
                If IsESMModeRTTY Then
                    Return True
                End If
        End Select

    End Function

    ''' <summary>
    ''' Each export item passes its own index, 0 to 2, to ExportMacrosToFile.
    ''' </summary>
    Public Sub ExportFunctionkeystoFile0(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ExportFunctionkeystoFile_0.Click
        ExportMacrosToFile(0)


    End Sub

    Public Sub ExportFunctionkeystoFile1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ExportFunctionkeystoFile_1.Click
        ExportMacrosToFile(1)

    End Sub

    Public Sub ExportFunctionkeystoFile2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ExportFunctionkeystoFile_2.Click
        ExportMacrosToFile(2)
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or an empty string when the dialog is cancelled. The value is
    ''' assigned in Finally, so it is returned after any Exit Try or handled error, even when the
    ''' file was refused. The GMT timer is paused throughout and re-enabled in Finally. The dialog
    ''' is shown again while the chosen path equals the reserved DoNotUseorErase file.
    ''' </summary>
    Private Function CreateNewDB(OpenAfterCreate As Boolean) As String
        Dim SaveFileDialog1 As New SaveFileDialog
        Dim DBNameAndPath As String = ""
        Dim NewContest As New ContestInstance()
        Try
            GMTTimer.Enabled = False
            IsResetRadios = True
            DisplayOnce = False
            QsoPartyDoneOnce = 0
            Dim IsValid As Boolean = False
            Do While IsValid = False
                SaveFileDialog1.Title = ResString("CREATENEWDB")

                DBNameAndPath = ChooseNewDatabase(SaveFileDialog1, False, "ham.s3db")

                If Len(DBNameAndPath) = 0 Then
                    ' Exit Try goes to Finally, which re-enables the timer and returns the empty
                    ' path.
                    Exit Try
                ElseIf DBNameAndPath = FilePathMgr.DoNotUseorErase.FilePath Then
                    MsgBox(ResString("CANNOTUSEDBNAME") & vbCr & FilePathMgr.DoNotUseorErase.FileName & vbCr, vbInformation, ResString("USERSELERR"))
                Else
                    IsValid = True
                End If
            Loop

            Dim path As New FileInfo(DBNameAndPath)

            ' Dir returns an empty string when no file matches, so a non-empty result means the
            ' file exists, and an existing log is never replaced.
            If Len(Dir(DBNameAndPath)) <> 0 Then
                MsgBox(DBNameAndPath & ResString("ALREADYXISTS") & vbCr & vbCr & ResString("CANTCREATEDUPDB"), vbCritical, ResString("CREATDBERR"))
                Exit Try
            End If

            ' The case-insensitive compare accepts only files directly in the user databases
            ' folder; a subfolder or any other folder is refused.
            If String.Compare(System.IO.Path.GetDirectoryName(DBNameAndPath), FilePathMgr.FolderPathUserDatabases, True) <> 0 Then
                MsgBox(ResString("INVALIDPATH") & FilePathMgr.FolderPathUserDatabases, vbCritical, ResString("INVALIDDIR"))
                Exit Try
            End If

            Dim fileDetails As New FileDetails(FilePathMgr.FolderPathUserDatabases, path.Name)

            ' save current database details.
            Dim oldDbFileName As String = DXLogDb.FileName

            ' These values are read before the database switch, so the Else branch can announce
            ' and save the earlier contest again.
            Dim contestName As String
            Dim contestNr As String
            Dim StartDate As Date
            Dim operatorCategory As String
            Dim bandCategory As String
            Dim powerCategory As String
            Dim modeCategory As String
            Dim overlayCategory As String
            Dim operators As String

            Dim oldLogType As String = AlleRelCommon.LogType
            Dim oldSubType As String = Station.CurrentContestInstance.SubType

            contestName = Station.CurrentContestInstance.ContestName
            contestNr = Station.CurrentContestInstance.ContestNR
            StartDate = Station.CurrentContestInstance.StartDate
            operatorCategory = Station.CurrentContestInstance.OperatorCategory
            bandCategory = Station.CurrentContestInstance.BandCategory
            powerCategory = Station.CurrentContestInstance.PowerCategory
            modeCategory = Station.CurrentContestInstance.ModeCategory
            overlayCategory = Station.CurrentContestInstance.OverlayCategory
            operators = Station.CurrentContestInstance.Operators

            ' Closes the current database and opens the new file, creating it.
            DXLogDatabase.CloseOldAndOpenOrCreateNewDb(fileDetails.FilePath)

            ShowStatus(fileDetails.FileName & " created.")
            mnuSetLogType.Text = ResString("NEWLOGINDB") & fileDetails.FilePath
            mnu_FileOpenLog.Text = ResString("OPNLOGINDB") & fileDetails.FilePath
            ChooseADatabase(DBNameAndPath, False, True, True)

            ' With OpenAfterCreate, a DX contest with default categories, the 1900-01-01 start
            ' sentinel and the next contest number is written to the new database, made current,
            ' saved as settings and added to the contest list.
            If OpenAfterCreate Then
                AddDeletedContest()
                LogType = "DX"
                NewContest.ContestName = LogType
                NewContest.StartDate = #1900-01-01#
                NewContest.ContestNR = CShort(NextContestNR())
                NewContest.OperatorCategory = "SINGLE-OP"
                NewContest.BandCategory = "ALL"
                NewContest.PowerCategory = "HIGH"
                NewContest.ModeCategory = "MIXED"
                NewContest.OverlayCategory = "N/A"
                ' The new-contest defaults of the Open Log dialog, which refuses these empty.
                NewContest.TransmitterCategory = "ONE"
                NewContest.StationCategory = "FIXED"
                NewContest.AssistedCategory = "ASSISTED"
                NewContest.TimeCategory = "N/A"
                NewContest.Operators = Station.MyCall
                NewContest.ToRow()

                Station.RaiseContestChanged(NewContest.ContestName, NewContest.ContestNR)

                SaveCYRETECSetting("Contest Type", LogType)
                SaveCYRETECSetting("Contest NR", NewContest.ContestNR)
                ' The contest-list path is built from the user databases folder and strLogDBName.
                SaveContestList(NewContest.ContestName, NewContest.StartDate, FilePathMgr.FolderPathUserDatabases & "\" & strLogDBName, NewContest.ContestNR, Trim(NewContest.SubType))
            Else
                ' Without OpenAfterCreate, the new file stays on disk but the old database is
                ' reopened. The saved contest is then announced and saved again, so work continues
                ' in the previous log.
                DXLogDatabase.CloseOldAndOpenOrCreateNewDb(oldDbFileName)
                NewContest.ContestName = contestName
                NewContest.ContestNR = CType(contestNr, Short)
                NewContest.StartDate = StartDate
                NewContest.OperatorCategory = operatorCategory
                NewContest.BandCategory = bandCategory
                NewContest.PowerCategory = powerCategory
                NewContest.ModeCategory = modeCategory
                NewContest.OverlayCategory = overlayCategory
                NewContest.Operators = operators
                Station.RaiseContestChanged(contestName, contestNr)

                SaveCYRETECSetting("Contest Type", oldLogType)
                SaveCYRETECSetting("Contest NR", contestNr)
                SaveContestList(contestName, StartDate, oldDbFileName, contestNr, Trim(oldSubType))


            End If

        Catch ex As Exception
            HandleError(ex)
        Finally
            GMTTimer.Enabled = True
            CreateNewDB = DBNameAndPath
        End Try


    End Function

    ''' <summary>
    ''' Creates the database and opens it with a new DX contest.
    ''' </summary>
    Public Sub mnu_FileCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_FileCreate.Click
        CreateNewDB(True)

    End Sub

#End Region


End Class

End Namespace
