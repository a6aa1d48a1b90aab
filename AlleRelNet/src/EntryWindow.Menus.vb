Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "File menu"

    ''' <summary>
    ''' Opens another database: an existing SQLite log is made current and a contest is chosen in
    ''' it; a classic (.mdb) log is converted first.
    ''' </summary>
    Private Sub mnu_FileOpen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileOpen.Click
        Try
            IsResetRadios = True
            If CallSign.Text.Length > 0 OrElse OtherEntryWindow().CallSign.Text.Length > 0 Then
                DisplayContestChangeNIMB()
                Exit Sub
            End If
            Dim DBNameAndPath As String
            Using dlg As New OpenFileDialog
                dlg.Title = Me("OPNEXISTDB")
                DBNameAndPath = ChooseDatabase(dlg, False, strLogDBName, True)
            End Using
            If Len(DBNameAndPath) = 0 Then Exit Sub
            If String.Equals(IO.Path.GetExtension(DBNameAndPath), ".mdb", StringComparison.OrdinalIgnoreCase) Then
                _mnu_FileConvertDatabase_Click(eventSender, eventArgs)
                Exit Sub
            End If
            If DBNameAndPath = FilePathMgr.DoNotUseorErase.FilePath Then
                MsgBox(ResString("CANNOTUSEDBNAME") & vbCr & FilePathMgr.DoNotUseorErase.FileName & vbCr, vbInformation, ResString("USERSELERR"))
                Exit Sub
            End If
            mnu_EditWipe_Click(mnu_EditWipe, New EventArgs)
            DXLogDatabase.CloseOldAndOpenOrCreateNewDb(DBNameAndPath)
            ChooseADatabase(DBNameAndPath, True, True, True)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub mnu_FileExit_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileExit.Click
        ' Closing the main window runs the shutdown of FormClosing (unlogged call, windows, ports).
        Station.EntryWindowFor(1).Close()
    End Sub

    ''' <summary>
    ''' Copies the contest of this window, with its contacts, into another database as a new
    ''' contest there.
    ''' </summary>
    Private Sub mnu_ExportLog_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ExportLog.Click
        Try
            IsResetRadios = True
            Dim dbName As String = ChooseFilteredFile("Database Files (*.S3DB)|*.S3DB", "", False, FilePathMgr.FolderPathUserDatabases, Me("CHOOSETGTDB"), False, False, False)
            If Len(dbName) = 0 Then Exit Sub
            If String.Equals(FileName(dbName), strLogDBName, StringComparison.OrdinalIgnoreCase) Then
                MsgBox(Me("TGTDBCANTBEOPENDB"), MsgBoxStyle.Critical, "Database Selection Error")
                ShowStatus(Me("NOCONTACTSEXP"), False, False, 1, False)
                Exit Sub
            End If
            If Not IsFilePathValid(dbName) Then
                MsgBox(Me("EXPABOTEDNOSB") & dbName & "  ", MsgBoxStyle.Critical, "Export Into An Existing Database")
                Exit Sub
            End If
            If MsgBox(Me("EXPORTCONTACTSFOR") & Station.CurrentContest.Name & "?" & vbCr & Me("ONECONTESTEXPORT"), MsgBoxStyle.YesNo, Me("CPYALLTODB1")) <> MsgBoxResult.Yes Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            Dim copied As Integer = CopyContestToDatabase(Station.CurrentContestInstance.ContestNR, dbName)
            ShowStatus(Me("CONTACTSEXPOK") & " (" & copied & ")", False, False, 1, False)
        Catch ex As Exception
            ShowStatus(Me("CONTACTSEXPNOK"), True, False, 1, False)
            HandleError(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Copies contest aContestNR of the open log, and its contacts, into the database at
    ''' targetPath under the next free contest number there; returns the number of contacts copied.
    ''' </summary>
    Friend Function CopyContestToDatabase(ByVal aContestNR As Integer, ByVal targetPath As String) As Integer
        Dim instanceColumns As String = DXLogDb.CommaDelimitedColumnNames("ContestInstance")
        Dim logColumns As String = DXLogDb.CommaDelimitedColumnNames("DXLOG")
        Using conn As New SQLiteConnection("Data Source=" & targetPath, True)
            conn.Open()
            Using cmd As New SQLiteCommand(conn)
                cmd.CommandText = "ATTACH DATABASE @source AS src"
                cmd.Parameters.AddWithValue("@source", FilePathMgr.DxLogDb.FilePath)
                cmd.ExecuteNonQuery()
                cmd.Parameters.Clear()
                Using tr As SQLiteTransaction = conn.BeginTransaction()
                    cmd.Transaction = tr
                    cmd.CommandText = "SELECT ifnull(MAX(ContestNR), 0) + 1 FROM ContestInstance"
                    Dim newNr As Integer = CInt(cmd.ExecuteScalar())
                    cmd.CommandText = "SELECT ifnull(MAX(ContestID), 0) + 1 FROM ContestInstance"
                    Dim newId As Integer = CInt(cmd.ExecuteScalar())
                    cmd.Parameters.AddWithValue("@ContestNR", aContestNR)
                    cmd.Parameters.AddWithValue("@NewNR", newNr)
                    cmd.Parameters.AddWithValue("@NewID", newId)
                    cmd.CommandText = "INSERT INTO ContestInstance(" & instanceColumns & ") SELECT " &
                        SelectListReplacing(instanceColumns, New Dictionary(Of String, String) From {{"ContestNR", "@NewNR"}, {"ContestID", "@NewID"}}) &
                        " FROM src.ContestInstance WHERE ContestNR = @ContestNR"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "INSERT INTO DXLOG(" & logColumns & ") SELECT " &
                        SelectListReplacing(logColumns, New Dictionary(Of String, String) From {{"ContestNR", "@NewNR"}}) &
                        " FROM src.DXLOG WHERE ContestNR = @ContestNR"
                    Dim copied As Integer = cmd.ExecuteNonQuery()
                    tr.Commit()
                    Return copied
                End Using
            End Using
        End Using
    End Function

    ''' <summary>A column list for SELECT where the named columns take the given parameter instead.</summary>
    Private Shared Function SelectListReplacing(ByVal columns As String, ByVal replacements As Dictionary(Of String, String)) As String
        replacements = New Dictionary(Of String, String)(replacements, StringComparer.OrdinalIgnoreCase)
        Dim parts As New List(Of String)
        For Each col As String In columns.Split(","c)
            Dim name As String = col.Trim()
            Dim replacement As String = Nothing
            If replacements.TryGetValue(name, replacement) Then parts.Add(replacement) Else parts.Add(name)
        Next
        Return String.Join(", ", parts)
    End Function

    Private Sub mnu_FileExportCabrillo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileExportCabrillo.Click
        Try
            IsResetRadios = True
            If AskToRescore() = MsgBoxResult.Cancel Then Exit Sub
            With Station.CurrentContestInstance
                If MsgBox(Me("URCATEGORY") & .OperatorCategory & " " & .BandCategory & " " & .PowerCategory & " " & .ModeCategory & vbCr & vbCr & Me("RUSUREALIDCATEGORY"),
                          MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Cabrillo") <> MsgBoxResult.Yes Then
                    MsgBox(Me("CORRECTCATEGORY"), MsgBoxStyle.Information, "Cabrillo")
                    Exit Sub
                End If
                If Len(.SentExchange) > 0 Then
                    MsgBox(Me("CABRILLOSENTP1") & vbCr & .SentExchange & vbCr & vbCr & Me("CABRILLOSENTP2"), MsgBoxStyle.Information, "Cabrillo")
                End If
            End With
            Dim fileName As String = ""
            If Station.TryExportCabrilloToFile(fileName) Then
                ShowStatus(fileName & " " & Me("CONTACTSEXPOK"), False, False, RadioNr, False)
                ShowSpecialInstructions()
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>Yes rescores the contest first, No exports the stored scores, Cancel stops.</summary>
    Private Function AskToRescore() As MsgBoxResult
        Dim answer As MsgBoxResult = MsgBox(Me("RESCORE1"), MsgBoxStyle.YesNoCancel, Me("RESCORE2"))
        If answer = MsgBoxResult.Yes Then
            mnu_ToolsRescoreContest_Click(mnu_ToolsRescoreContest, New EventArgs())
            WaitForRescore()
        End If
        Return answer
    End Function

    Private Sub mnu_FileExportADIF_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileExportADIF.Click
        Try
            IsResetRadios = True
            If AskToRescore() = MsgBoxResult.Cancel Then Exit Sub
            Using rdr = CurrentContestRdr()
                Station.ExportADIFToFile(rdr, Station.CurrentContest.Name)
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for the first time to export from (the last export time by default); Nothing when
    ''' cancelled or not a date.
    ''' </summary>
    Private Function AskExportStart() As Date?
        Dim lastExport As String = GetCYRETECSetting("Last ADIF Export", "1900-01-01 00:00:00")
        Dim answer As String = InputBoxWSrc.InputBoxW(Me("ENTERDATETIME"), "ADIF Export", lastExport, 0, 0, True, True)
        If Len(answer) = 0 Then Return Nothing
        If Not IsDate(answer) Then
            MsgBox(Me("INVALIDTIME") & answer, MsgBoxStyle.Exclamation, Me("ENTRYERROR"))
            Return Nothing
        End If
        SaveCYRETECSetting("Last ADIF Export", uTS(GMTNow()))
        Return CDate(answer)
    End Function

    Private Sub mnu_FileExportADIFByDate_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileExportADIFByDate.Click
        Try
            IsResetRadios = True
            Dim since As Date? = AskExportStart()
            If Not since.HasValue Then Exit Sub
            Using rdr = DXLogDb.ExecuteQuery("Select * from DXLog where " & Station.CurrentContest.SQLWhereString & " and TS >= @TS order by TS",
                                             New List(Of SQLiteParameter) From {New SQLiteParameter("@TS", uTS(since.Value))})
                Station.ExportADIFToFile(rdr, Station.CurrentContest.Name)
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub mnu_FileExportADIFAllByDate_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileExportADIFAllByDate.Click
        Try
            IsResetRadios = True
            If MsgBox(Me("ALLCONTESTEXPORT"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "ADIF Export") <> MsgBoxResult.Ok Then Exit Sub
            Dim since As Date? = AskExportStart()
            If Not since.HasValue Then Exit Sub
            Using rdr = DXLogDb.ExecuteQuery("Select * from DXLog where TS >= @TS and ContestNR <> -1 order by TS",
                                             New List(Of SQLiteParameter) From {New SQLiteParameter("@TS", uTS(since.Value))})
                Station.ExportADIFToFile(rdr)
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub mnu_FileExportADIFByMultiUserNumber_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileExportADIFByMultiUserNumber.Click
        Try
            IsResetRadios = True
            Dim computer As String = InputBoxWSrc.InputBoxW(Me("ENTERCOMPNAME"), Me("EXPCOMPNAME"), Utility.LocalHostName(), 0, 0, True, True)
            If Len(Trim(computer)) = 0 Then Exit Sub
            Using rdr = DXLogDb.ExecuteQuery("Select * from DXLog where " & Station.CurrentContest.SQLWhereString & " and NetBiosName = @Name order by TS",
                                             New List(Of SQLiteParameter) From {New SQLiteParameter("@Name", Trim(computer))})
                Station.ExportADIFToFile(rdr, Station.CurrentContest.Name)
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub mnu_FileImportADIF_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileImportADIF.Click
        Try
            IsResetRadios = True
            Dim fileName As String = ChooseFilteredFile("ADIF Files (*.adi)|*.ADI|All Files(*.*)|*.*", "", False, FilePathMgr.FolderPathUserAdifCabrilloFiles, Me("ADIFIMPORT"), True, False, False)
            If Len(fileName) = 0 Then Exit Sub
            Using rdr = CurrentContestRdr()
                If rdr.HasRows AndAlso MsgBox(Me("HASCONTATSIMPORTANYWAY"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me("ADIFIMPORT")) <> MsgBoxResult.Yes Then Exit Sub
            End Using
            Cursor.Current = Cursors.WaitCursor
            ImportADIF(fileName)
            Station.RaiseRefreshLogGrid()
            ContestScoreUpdatedInvoke()
        Catch ex As Exception
            HandleError(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>QSOs are recovered from a transaction log only into an empty contest.</summary>
    Private Sub mnu_FileImportTransactionLog_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FileImportTransactionLog.Click
        Try
            IsResetRadios = True
            Using rdr = CurrentContestRdr()
                If rdr.HasRows Then
                    MsgBox(Me("RECOVERMTDB"), MsgBoxStyle.Exclamation, Me("CANTRECOERINTOTHISDB"))
                    Exit Sub
                End If
            End Using
            Dim fileName As String = ChooseFilteredFile("Transaction Logs (*.trn)|*.TRN|All Files(*.*)|*.*", "", False, IO.Path.GetDirectoryName(FilePathMgr.TransactionLog.FilePath), "Recover QSOs", True, False, False)
            If Len(fileName) = 0 Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            ImportTransactionLog(fileName)
            Station.RaiseRefreshLogGrid()
            ContestScoreUpdatedInvoke()
        Catch ex As Exception
            HandleError(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub mnu_FilePrintScoreSummary_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_FilePrintScoreSummary.Click
        IsResetRadios = True
        If AskToRescore() = MsgBoxResult.Cancel Then Exit Sub
        PrintScoreSummary()
    End Sub

#End Region

#Region "Edit menu"

    ''' <summary>
    ''' Wipes the entry fields for a new contact: every box emptied, the contact replaced by a new
    ''' one on this radio (with the radio's time, frequency and mode), the dupe and QTC marks
    ''' cleared and the cursor back in the call box.
    ''' </summary>
    Public Sub mnu_EditWipe_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_EditWipe.Click
        Try
            IgnoreScpCalls = True
            IsDontUpdateCheckWindow = True
            If ReEditRadioNr <> RadioNr Then
                ct = New Contact
                ' Its time bounds the mult and dupe checks to the contacts logged before it.
                ct.UpdateContactInfoOn(MyRadio())
                Station.SetCurrentContact(RadioNr, ct)
            End If
            For Each box As TextBox In EntryTextBoxes()
                box.Text = ""
            Next
            CallSign.Text = ""
            lbl_Dupe.Visible = False
            OKCall.Visible = False
            OKExch.Visible = False
            CallSign.ForeColor = ForeColorFor(CallSign.BackColor)
            Exchange1Text.ForeColor = CallSign.ForeColor
            IsExchangeAlreadySent = False
            IsTypedExchange = False
            LastChgWasCallSign = False
            LastCallsign = ""
            LastGridSquare = ""
            BearingDegStr = ""
            BearingInfo.Text = Me("HDINHEREWHENENA")
            UserInfo.Text = Me("CALLHISTHERE")
            If RunBox.CheckState = CheckState.Checked AndAlso CalFrame.Text = "" AndAlso IsFormloadComplete Then SetCallFrame("CQ-Frequency", Nothing, False, False)
            If IsFormloadComplete Then
                SetSerialNumber()
                ClearBandPanelLabelColors(True)
                HighlightNextButton()
                Station.RaiseClearSelectedContacts()
                If CallSign.Visible AndAlso CallSign.Enabled Then CallSign.Focus()
                LastControl = CallSign
            End If
        Catch ex As Exception
            HandleError(ex)
        Finally
            IgnoreScpCalls = False
            IsDontUpdateCheckWindow = False
        End Try
    End Sub

    ''' <summary>The text boxes of the exchange frame.</summary>
    Private Function EntryTextBoxes() As TextBox()
        Return {SNTText, RCVText, SntNrText, RcvNrText, Exchange1Text, SSExchange, SectionText, CQZoneText, NameText, PowerText, CommentText, MiscText, GridSquareText}
    End Function

    ''' <summary>
    ''' Finds the call of the call box (or the call frame) in the Log window; each press moves to
    ''' its next contact.
    ''' </summary>
    Public Sub mnu_EditFind_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_EditFind.Click
        Try
            Dim aCall As String = CallOrSpotOrLastCall()
            If Len(aCall) = 0 Then Exit Sub
            Dim logWindow As Log = TryCast(WindowNamed("Log"), Log)
            If logWindow Is Nothing Then
                mnu_WindowLog_Click(mnu_WindowLog, New EventArgs)
                logWindow = TryCast(WindowNamed("Log"), Log)
            End If
            If logWindow IsNot Nothing Then
                NeededQ = New Contact With {.CallSign = aCall}
                NeededQ.Timestamp = logWindow.FindNextCall(aCall)
            End If
        Catch ex As Exception
            HandleError(ex)
        Finally
            If LastControl IsNot Nothing Then LastControl.Focus()
        End Try
    End Sub

#End Region

#Region "View and Window menus"

    Private Sub mnu_ViewMaxRates_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ViewMaxRates.Click
        ShowReport(MaxRates())
    End Sub

    Private Sub mnu_ViewOffTimes_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ViewOffTimes.Click
        ShowReport(CStr(TimeOff().report))
    End Sub

    Private Sub mnu_ViewRuns_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ViewRuns.Click
        ShowReport(Runs(Utility.LocalHostName()))
    End Sub

    ''' <summary>A text report in a message window (titled aTitle when one is given).</summary>
    Private Sub ShowReport(ByVal aText As String, Optional ByVal aTitle As String = Nothing)
        Try
            Dim report As New MsgForm
            report.MessageText.Text = aText
            If aTitle IsNot Nothing Then report.Text = aTitle
            report.Show()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub mnu_WindowBandmap_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_WindowBandmap.Click
        OpenBandmap(RadioNr)
        SetFocusMain(True)
    End Sub

    Private Sub mnu_WindowInfo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_WindowInfo.Click
        ShowAWindow(Of InfoWindow)(Nothing, True)
        SetFocusMain(True)
    End Sub

    ''' <summary>Brings the entry windows to the front (the other radio's too, when there are two).</summary>
    Private Sub mnu_WindowEntryWindow_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_WindowEntryWindow.Click
        Dim other As EntryWindow = OtherEntryWindow()
        If IsTwoWindow AndAlso other IsNot Nothing AndAlso other IsNot Me Then
            If other.WindowState = FormWindowState.Minimized Then other.WindowState = FormWindowState.Normal
            other.Show()
            other.BringToFront()
        End If
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Activate()
        SetFocusMain(True)
    End Sub

    Private Sub SkedsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SkedsToolStripMenuItem.Click
        ShowAWindow(Of Skeds)(Nothing, True)
    End Sub

#End Region

#Region "Tools menu"

    Public Sub mnu_ToolsRescoreContest_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsRescoreContest.Click
        IsResetRadios = True
        RescoreContest(Station.CurrentContest, 0, #1/1/1900#)
    End Sub

    Private Sub mnu_ToolsRescoreLastNHours_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsRescoreLastNHours.Click
        IsResetRadios = True
        If LastNHours = 0 Then LastNHours = 4
        Dim answer As String = InputBoxWSrc.InputBoxW(Me("NUMHRSTORESCORE"), Me("RESCORE2"), CStr(LastNHours), 0, 0, True, True)
        If Val(answer) <= 0 Then Exit Sub
        LastNHours = CShort(Val(answer))
        RescoreContest(Station.CurrentContest, 0, DateAdd(DateInterval.Hour, -1 * LastNHours, GMTNow()))
    End Sub

    ''' <summary>Adds one to the received number of the contact being entered.</summary>
    Public Sub mnu_ToolsBumpNR_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsBumpNR.Click
        BumpNR(RcvNrText)
    End Sub

    ''' <summary>One more on a number box (empty counts as 0); the cursor goes to its end.</summary>
    Private Sub BumpNR(ByVal box As TextBox)
        If Not box.Visible Then Exit Sub
        box.Text = CStr(CInt(Val(box.Text)) + 1)
        box.SelectionStart = box.Text.Length
    End Sub

    ''' <summary>
    ''' The main settings window (ports, radios, keyer, modes); afterwards the ports and the
    ''' function keys are read again, and after OK the radios are set up on the new ports.
    ''' </summary>
    Private Sub mnu_ToolsConfigure_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsConfigure.Click
        Try
            IsResetRadios = True
            Dim result As DialogResult
            Using cfg As New Configurer
                result = cfg.ShowDialog(Me)
            End Using
            CYRETECPorts.GetSettings()
            If result = DialogResult.OK Then
                CYRETECPorts.SetRTSDTR()
                SetUpRadiosAndBandmaps()
            End If
            LoadFunctionKeysAndFiles(True)
            RefreshDynamicMenuLabels()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns networked-computer mode ("MultiOp Mode") on or off: the network starts or stops and
    ''' the networking items of the menus follow. The Network Status window calls it when clicked
    ''' while the station is not networked.
    ''' </summary>
    Public Sub mnu_MultiOpMode_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        IsMultiUser = Not IsMultiUser
        SaveCYRETECSetting("MultiOp Mode", IsMultiUser)
        StartStopMultiUserMode()
        mnu_MultiOpMode.Checked = IsMultiUser
        mnu_ToolsLogQsAtAllStations.Visible = IsMultiUser
        mnu_ToolsTimeSync.Visible = IsMultiUser
        mnu_ToolsTalk.Visible = IsMultiUser
        mnu_ToolsSetPassFrequency.Enabled = IsMultiUser
        Station.RaiseNetworkStationsChanged()
    End Sub

    Private Sub mnu_ToolsLogQsAtAllStations_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsLogQsAtAllStations.Click
        IsLogQsAtAllStations = Not IsLogQsAtAllStations
        mnu_ToolsLogQsAtAllStations.Checked = IsLogQsAtAllStations
        SaveCYRETECSetting("Log Qs at All Stations", IsLogQsAtAllStations)
    End Sub

    ''' <summary>
    ''' Tells the networked stations the frequency this station passes callers to; a number below
    ''' 1000 is taken as kHz within the active radio's band.
    ''' </summary>
    Public Sub mnu_ToolsSetPassFrequency_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsSetPassFrequency.Click
        IsResetRadios = True
        If Not IsMultiUser OrElse MultiOpMgr Is Nothing Then
            ShowStatus(Me("SETPASSFREQALTZ"), True, False, RadioNr, False)
            Exit Sub
        End If
        Dim answer As String = InputBoxWSrc.InputBoxW(Me("ENTERPASSFREQ"), "Pass Frequency", "", 0, 0, True, True)
        If Len(answer) = 0 Then Exit Sub
        Dim passFreq As Double = Val(answer)
        If passFreq > 0 AndAlso passFreq < 1000 Then
            passFreq = CInt(CLng(Station.ActiveRadio.Frequency()) \ 1000) * 1000 + passFreq
        End If
        MultiOpMgr.SendPassFrequency(passFreq)
        ShowStatus(Me("PASSFREQ") & CStr(passFreq), False, False, RadioNr, False)
    End Sub

    Public Sub mnu_ToolsTalk_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsTalk.Click
        ShowAWindow(Of Talk)(Nothing, True)
    End Sub

    ''' <summary>The master station sends its clock to the networked stations.</summary>
    Private Sub mnu_ToolsTimeSync_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsTimeSync.Click
        If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then MultiOpMgr.SendTime()
    End Sub

    ''' <summary>The exchange abbreviations of the current contest (the lookup table of its type).</summary>
    Private Sub mnu_ToolsAbbreviations_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsAbbreviations.Click
        With Station.CurrentContestInstance
            EditALookUpTable("Edit " & .ContestName & " Exchange Abbreviations", .ContestName, "Abbreviation", "Exchange", .SubType, False)
        End With
    End Sub

    ''' <summary>
    ''' Saves where every open window is, with the skin, in the layout file of the current operator.
    ''' </summary>
    Private Sub mnu_ToolsSaveWindowPositions_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsSaveWindowPositions.Click
        Try
            Dim layoutFile As String = OperatorLayoutFile()
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                Dim suffix As String = WindowSuffix(f)
                SaveFormPosition(f, suffix, layoutFile)
                SaveFormSize(f, suffix, layoutFile)
                SaveFormWindowState(f, suffix, layoutFile)
            Next
            SaveOperatorSettings(CurrentOperator)
            ShowStatus(layoutFile, False, False, RadioNr, False)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub mnu_ToolsRestoreWindowPositions_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_ToolsRestoreWindowPositions.Click
        Try
            Dim layoutFile As String = OperatorLayoutFile()
            If Not IO.File.Exists(layoutFile) Then Exit Sub
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                Dim suffix As String = WindowSuffix(f)
                RestoreFormPosition(f, suffix, layoutFile)
                RestoreFormSize(f, suffix, layoutFile)
                RestoreFormWindowState(f, suffix, layoutFile)
            Next
            LoadOperatorSettings(CurrentOperator)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Shared Function OperatorLayoutFile() As String
        Return FilePathMgr.FolderPathUserSkinsAndLayouts & "\" & CurrentOperator & ".layout"
    End Function

    Private Shared Function WindowSuffix(ByVal f As Form) As String
        If TypeOf f Is EntryWindow Then Return CStr(DirectCast(f, EntryWindow).RadioNr)
        Return ""
    End Function

    Private Sub SystemInformationToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SystemInformationToolStripMenuItem.Click
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine(AppInfo())
        sb.AppendLine("OS: " & Environment.OSVersion.ToString() & If(Environment.Is64BitOperatingSystem, " (64 bit)", ""))
        sb.AppendLine("Runtime: " & Environment.Version.ToString() & If(Type.GetType("Mono.Runtime") IsNot Nothing, " (Mono)", ""))
        sb.AppendLine("Computer: " & Environment.MachineName & ", " & Environment.ProcessorCount & " processors")
        sb.AppendLine("Memory used: " & (Environment.WorkingSet \ (1024 * 1024)) & " MB")
        For Each s As Screen In Screen.AllScreens
            sb.AppendLine("Screen: " & s.Bounds.ToString())
        Next
        sb.AppendLine("User folder: " & FilePathMgr.FolderPathUser)
        sb.AppendLine("Database: " & FilePathMgr.DxLogDb.FilePath)
        sb.AppendLine(Station.leftRadio.StatusDescription)
        sb.AppendLine(Station.rightRadio.StatusDescription)
        ShowReport(sb.ToString())
    End Sub

    ''' <summary>Downloads the check-partial file of the contest and loads it.</summary>
    Private Sub mnu_ReloadMasterDTA_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_ReloadMasterDTA.Click
        Try
            Dim target As String = FilePathMgr.FolderPathUserSupportFiles & "\" & DBSupport.MasterDTAFor(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType)
            Dim wc As New System.Net.WebClient
            AddHandler wc.DownloadFileCompleted, Sub(s As Object, args As System.ComponentModel.AsyncCompletedEventArgs)
                                                     ' The file is fetched beside the one in use, which a failure leaves as it was.
                                                     If args.Cancelled OrElse args.Error IsNot Nothing Then
                                                         IO.File.Delete(target & ".download")
                                                         ShowStatus(Me("CHKPARTIALFAILED"), True, False, RadioNr, False)
                                                     Else
                                                         IO.File.Copy(target & ".download", target, True)
                                                         IO.File.Delete(target & ".download")
                                                         MasterDtaCallsArray.GetInstance.InitializeData()
                                                         ShowStatus(Me("CHKPARTIALCOMPLETE"), False, False, RadioNr, False)
                                                     End If
                                                 End Sub
            wc.DownloadFileAsync(New Uri("http://www.supercheckpartial.com/" & IO.Path.GetFileName(target)), target & ".download")
        Catch ex As Exception
            ShowStatus(Me("CHKPARTIALFAILED"), True, False, RadioNr, False)
            HandleError(ex)
        End Try
    End Sub

#End Region

#Region "WAE QTC"

    ''' <summary>
    ''' Enters or leaves QTC traffic in a WAE contest: a European station on CW or SSB receives
    ''' QTCs, others send them; the QTC window opens for it and closes with it.
    ''' </summary>
    Public Sub mnu_WAEQTCMode_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_WAEQTCMode.Click
        Try
            DigitalMMTYIo.ErrorExitingWAE = False
            If InStr(Station.CurrentContest.Name, "WAE") = 0 Then
                DigitalMMTYIo.ErrorExitingWAE = True
                Exit Sub
            End If
            If QTCMode = "QSO" Then
                If Len(CallSign.Text) < 3 Then
                    ShowStatus(Me("NOQTC"), True, False, RadioNr, False)
                    DigitalMMTYIo.ErrorExitingWAE = True
                    Exit Sub
                End If
                If Station.IsSameContinent(ct) Then
                    ShowStatus(Me("NOQTCSAMECONT"), True, False, RadioNr, False)
                    DigitalMMTYIo.ErrorExitingWAE = True
                    Exit Sub
                End If
                ToggleQTCMode()
                If QTCWindow1 Is Nothing Then QTCWindow1 = New QTCWindow
                QTCWindow1.InitializeHostform(Me, Me.RadioNr)
                QTCWindow1.Show()
            Else
                ToggleQTCMode()
                If QTCWindow1 IsNot Nothing Then
                    QTCWindow1.Close()
                    QTCWindow1 = Nothing
                End If
            End If
        Catch ex As Exception
            DigitalMMTYIo.ErrorExitingWAE = True
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switches QTCMode between contact entry ("QSO") and QTC traffic (RQTC received, SQTC sent)
    ''' and sets the entry fields for it.
    ''' </summary>
    Friend Sub ToggleQTCMode()
        If QTCMode = "QSO" Then
            Dim receives As Boolean = Station.MyCountry.Continent = "EU" AndAlso (Station.CurrentContest.Mode = "CW" OrElse Station.CurrentContest.Mode = "SSB")
            QTCMode = If(receives, "RQTC", "SQTC")
        Else
            QTCMode = "QSO"
        End If
        ct.Exchange1 = If(QTCMode = "QSO", "", QTCMode)
        SetUpForQTCsOrNot(ct)
        EntryWindow_Resize(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' The confirmation sent or played at the end of a received QTC series (WAE QTC Confirm),
    ''' kept with the other settings.
    ''' </summary>
    Private Sub mnu_WAEQTCConfirm_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_WAEQTCConfirm.Click
        IsResetRadios = True
        Dim answer As String = InputBoxWSrc.InputBoxW(Me("ENTERWAECONFSTRING"), mnu_WAEQTCConfirm.Text, GetCYRETECSetting("WAE QTC Confirmation", "QSL ALL"), 0, 0, True, True)
        If Len(answer) = 0 Then Exit Sub
        SaveCYRETECSetting("WAE QTC Confirmation", answer)
    End Sub

#End Region

#Region "Help menu"

    Public Sub mnu_HelpHelp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpHelp.Click
        ShowHelp(1)
    End Sub

    Private Sub mnu_HelpAbout_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpAbout.Click
        ShowAWindow(Of About)(Nothing, True)
    End Sub

    Private Sub mnu_HelpShowRevisions_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpShowRevisions.Click
        ShowHelp(26)
    End Sub

    Private Sub mnu_HelpHomePage_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpHomePage.Click
        ShowPage(CYRETECHelpPrefix)
    End Sub

    Private Sub mnu_HelpContestRules_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpContestRules.Click
        Dim url As String = CStr(ContestRulesURL(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType))
        If Len(url) > 0 Then ShowPage(url)
    End Sub

    Private Sub mnu_HelpContestCalendar_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpContestCalendar.Click
        ShowPage("https://www.contestcalendar.com/")
    End Sub

    Private Sub mnu_Help3830_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_Help3830.Click
        ShowPage("https://www.3830scores.com/")
    End Sub

    Private Sub mnu_HelpYahoo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpYahoo.Click
        ShowPage("https://community.example/")
    End Sub

    Private Sub mnu_HelpBug_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpBug.Click
        ShowPage("https://community.example/c/bug-reports")
    End Sub

    Private Sub mnu_HelpFeature_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpFeature.Click
        ShowPage("https://community.example/c/feature-requests")
    End Sub

    Private Sub mnu_HelpShowErrorLog_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpShowErrorLog.Click
        Try
            ShowReport(If(IO.File.Exists(FilePathMgr.LogErrorTxt.FilePath), IO.File.ReadAllText(FilePathMgr.LogErrorTxt.FilePath), ""), FilePathMgr.LogErrorTxt.FilePath)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>Opens the user-installed manual (a PDF in the support files folder).</summary>
    Private Sub mnu_HelpManual_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpManual.Click
        Dim folder As String = FilePathMgr.FolderPathUserSupportFiles
        Dim manuals() As String = If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder, "*.pdf"), New String() {})
        If manuals.Length = 0 Then
            MsgBox(Me("LOADPDFIN") & folder, MsgBoxStyle.Information, mnu_HelpManual.Text)
        Else
            ShowPage(manuals(0))
        End If
    End Sub

    ''' <summary>Downloads the manual PDF into the support files folder, where Help, Manual opens it.</summary>
    Public Sub mnu_HelpDownloadManual_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_HelpDownloadManual.Click
        Try
            If Not My.Computer.Network.IsAvailable Then
                MsgBox(Me("NOINTERNET"), vbInformation, "No Internet")
                Exit Sub
            End If
            Dim wc As New System.Net.WebClient
            Dim target As String = FilePathMgr.FolderPathUserSupportFiles & "\manual.pdf"
            ' A failed download leaves the empty file it began, which Help, Manual would open.
            AddHandler wc.DownloadFileCompleted, Sub(s As Object, args As System.ComponentModel.AsyncCompletedEventArgs)
                                                     If args.Error Is Nothing Then Exit Sub
                                                     IO.File.Delete(target)
                                                     ShowStatus(args.Error.Message, True, False, RadioNr, False)
                                                 End Sub
            wc.DownloadFileAsync(New Uri(CYRETECHelpPrefix & "manual.pdf"), target)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

#End Region

#Region "Layout menu (right click)"

    ''' <summary>True while the layout menu's check marks are being set from the layout.</summary>
    Private IsSettingLayoutMenu As Boolean
    ''' <summary>Keeps the layout menu open after one of its toggles was clicked.</summary>
    Private IsKeepLayoutMenuOpen As Boolean

    ''' <summary>A right click on the window, its labels and buttons opens the layout menu.</summary>
    Private Sub LayoutArea_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown, BearingInfo.MouseDown, UserInfo.MouseDown,
        Dot_Running_CW_LayoutPanel.MouseDown, EditBtn.MouseDown, LogIt.MouseDown, Mark.MouseDown, QRZ.MouseDown, SpotIt.MouseDown, Store.MouseDown,
        Wipe.MouseDown, btn_stop.MouseDown, ToolStripStatusLabel1.MouseDown, ToolStripStatusLabel2.MouseDown, ToolStripStatusLabel3.MouseDown
        If e.Button = MouseButtons.Right Then LayoutMenuStrip.Show(Cursor.Position)
    End Sub

    Private Sub LayoutMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LayoutMenuStrip.Opening
        IsSettingLayoutMenu = True
        Try
            LayoutOptionFkeyPanel.Checked = (EntryWinLayout And FkeyConst) <> 0
            LayoutOptionButtonPanel.Checked = (EntryWinLayout And ButtonConst) <> 0
            LayoutOptionBearingInfo.Checked = (EntryWinLayout And BearingConst) <> 0
            LayoutOptionUserInfo.Checked = (EntryWinLayout And UserInfoConst) <> 0
            LayoutOptionBandPanel.Checked = (EntryWinLayout And BandPanelConst) <> 0
            BandButtonLeftClickEnabled.Checked = IsBandButtonLeftClickEnabled
            BandButtonLeftClickEnabled.Enabled = LayoutOptionBandPanel.Checked
            ChangeBandPanelBands.Enabled = LayoutOptionBandPanel.Checked
            ShowGMTTime.Enabled = (RadioNr = 1)
        Finally
            IsSettingLayoutMenu = False
        End Try
    End Sub

    ''' <summary>A toggle of the layout menu pressed with the mouse keeps the menu open for the next one.</summary>
    Private Sub LayoutOption_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LayoutOptionButtonPanel.MouseDown, LayoutOptionFkeyPanel.MouseDown, BandButtonLeftClickEnabled.MouseDown
        IsKeepLayoutMenuOpen = (e.Button = MouseButtons.Left)
    End Sub

    Private Sub LayoutMenuStrip_Closing(ByVal sender As Object, ByVal e As ToolStripDropDownClosingEventArgs) Handles LayoutMenuStrip.Closing
        If IsKeepLayoutMenuOpen AndAlso e.CloseReason = ToolStripDropDownCloseReason.ItemClicked Then e.Cancel = True
        IsKeepLayoutMenuOpen = False
    End Sub

    Private Sub LayoutOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LayoutOptionFkeyPanel.CheckedChanged, LayoutOptionButtonPanel.CheckedChanged,
        LayoutOptionBearingInfo.CheckedChanged, LayoutOptionUserInfo.CheckedChanged, LayoutOptionBandPanel.CheckedChanged
        If IsSettingLayoutMenu Then Exit Sub
        Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim bit As Integer
        Select Case True
            Case item Is LayoutOptionFkeyPanel : bit = FkeyConst
            Case item Is LayoutOptionButtonPanel : bit = ButtonConst
            Case item Is LayoutOptionBearingInfo : bit = BearingConst
            Case item Is LayoutOptionUserInfo : bit = UserInfoConst
            Case Else : bit = BandPanelConst
        End Select
        If item.Checked Then EntryWinLayout = EntryWinLayout Or bit Else EntryWinLayout = EntryWinLayout And Not bit
        SaveCYRETECSetting("EntryWinLayout_" & CStr(RadioNr), "&H" & Hex(EntryWinLayout))
        BandButtonLeftClickEnabled.Enabled = LayoutOptionBandPanel.Checked
        ChangeBandPanelBands.Enabled = LayoutOptionBandPanel.Checked
        EntryWindow_Resize(Me, New EventArgs)
    End Sub

    Private Sub BandButtonLeftClickEnabled_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BandButtonLeftClickEnabled.CheckedChanged
        If IsSettingLayoutMenu Then Exit Sub
        IsBandButtonLeftClickEnabled = BandButtonLeftClickEnabled.Checked
        SaveCYRETECSetting("BandPanelButtonLeftClickEnabled_" & CStr(RadioNr), IsBandButtonLeftClickEnabled)
    End Sub

    ''' <summary>The bands and modes the band panel of this window shows, per contest.</summary>
    Private Sub ChangeBandPanelBands_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeBandPanelBands.Click
        Try
            IsResetRadios = True
            Dim contest As String = Station.CurrentContest.Name
            Dim subType As String = Station.CurrentContestInstance.SubType
            BandPanelWindowSetting = DBSupport.GetBandOption(contest, subType, BandPanelOptionName())
            ModePanelWindowSetting = DBSupport.GetBandOption(contest, subType, BandPanelOptionName() & " Modes")
            Using dlg As New BandModeSelectionDialog
                dlg.ShowDialog(Me)
            End Using
            DBSupport.SetBandOption(contest, subType, BandPanelOptionName(), BandPanelWindowSetting)
            DBSupport.SetBandOption(contest, subType, BandPanelOptionName() & " Modes", ModePanelWindowSetting)
            RedrawBandLabels()
            EntryWindow_Resize(Me, New EventArgs)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Function BandPanelOptionName() As String
        Return "EntryWindow" & CStr(RadioNr) & " Band Panel"
    End Function

    Private Sub DisplaySentCWToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DisplaySentCWToolStripMenuItem.Click
        DisplaySentCWToolStripMenuItem.Checked = Not DisplaySentCWToolStripMenuItem.Checked
        DisplaySentCWInEntryWindow = DisplaySentCWToolStripMenuItem.Checked
        WriteSetting("EntryWindow0", "ShowSentCW", CStr(DisplaySentCWToolStripMenuItem.Checked))
        Dim other As EntryWindow = OtherEntryWindow()
        If other IsNot Nothing AndAlso other IsNot Me Then other.DisplaySentCWToolStripMenuItem.Checked = DisplaySentCWToolStripMenuItem.Checked
    End Sub

    Private Sub ShowQuestionMark_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowQuestionMark.Click
        ShowQuestionMark.Checked = Not ShowQuestionMark.Checked
        IsShowQuestionMark = ShowQuestionMark.Checked
        SaveCYRETECSetting("Show Question Mark", IsShowQuestionMark)
    End Sub

    ''' <summary>
    ''' View menu: the DX cluster's information about the call in the call box or spot (last
    ''' spots, callbook, station, QSL, sunrise/sunset, spots of the call).
    ''' </summary>
    Private Sub mnu_ShowArray_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _mnu_ShowArray_0.Click, _mnu_ShowArray_1.Click, _mnu_ShowArray_2.Click,
        _mnu_ShowArray_3.Click, _mnu_ShowArray_4.Click, _mnu_ShowArray_5.Click
        Dim aCall As String = CallOrSpotOrLastCall()
        Select Case True
            Case sender Is _mnu_ShowArray_0 : ManualPacketCmds("SH/DX")
            Case sender Is _mnu_ShowArray_1 : ManualPacketCmds("SH/BUCK " & aCall)
            Case sender Is _mnu_ShowArray_2 : ManualPacketCmds("SH/STATION " & aCall)
            Case sender Is _mnu_ShowArray_3 : ManualPacketCmds("SH/QSL " & aCall)
            Case sender Is _mnu_ShowArray_4 : ManualPacketCmds("SH/SUN " & aCall)
            Case sender Is _mnu_ShowArray_5 : ManualPacketCmds("SH/DX " & aCall)
        End Select
        SetFocusMain(True)
    End Sub

#End Region

#Region "Entry buttons"

    ''' <summary>
    ''' Stores the call and exchange of the entry as a local spot at the radio's frequency and wipes
    ''' the entry (Alt+O).
    ''' </summary>
    Public Sub Store_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Store.Click
        If Len(CallSign.Text) = 0 Then
            If LastControl IsNot Nothing Then LastControl.Focus()
            Exit Sub
        End If
        ct.CallSign = UCase(Trim(CallSign.Text))
        ct.UpdateContactInfoOn(MyRadio())
        UpdateSpotTable(ct.CallSign, ct.Freq, ct.XmitFrequency, ct, False)
        WipedContact.CopyFrom(ct)
        mnu_EditWipe_Click(mnu_EditWipe, New EventArgs)
    End Sub

    ''' <summary>Sends the call of the entry (or the last one) to the cluster as a spot.</summary>
    Private Sub SpotIt_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles SpotIt.Click
        SpotContact(False, "")
        If LastControl IsNot Nothing Then LastControl.Focus()
    End Sub

    ''' <summary>A right click on Spot It spots the call with a comment asked for.</summary>
    Private Sub SpotIt_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SpotIt.MouseDown
        If e.Button <> MouseButtons.Right Then Exit Sub
        Dim comment As String = InputBoxWSrc.InputBoxW("Spot comment", "Spot It", "", 0, 0, True, True)
        If Len(comment) > 0 Then SpotContact(True, comment)
    End Sub

    Private Sub Store_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Store.MouseDown
        If e.Button = MouseButtons.Middle Then ShowAWindow(Of Skeds)(Nothing, True)
    End Sub

    ''' <summary>A click on the run label switches between running and search and pounce.</summary>
    Private Sub RunLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RunLabel.Click
        RunBox.CheckState = If(RunBox.CheckState = CheckState.Checked, CheckState.Unchecked, CheckState.Checked)
        RunLabel_Change()
        DeleteCQIfNecessary()
        If LastControl IsNot Nothing Then LastControl.Focus()
    End Sub

    ''' <summary>The run/S&amp;P buttons, label and function-key page follow the Running box.</summary>
    Private Sub RunBox_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RunBox.CheckStateChanged
        btnRun.Checked = RunBox.Checked
        btnSP.Checked = Not RunBox.Checked
        RunLabel.Text = If(RunBox.Checked, "Ru", "SP")
        If IsFormloadComplete Then
            LoadButtons(False, False, True)
            HighlightNextButton()
        End If
    End Sub

#End Region

#Region "Status bar"

    ''' <summary>The status parts share the width of the bar (59%, 20%, 20%).</summary>
    Private Sub StatusStrip1_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StatusStrip1.SizeChanged
        Dim w As Integer = StatusStrip1.ClientSize.Width
        ToolStripStatusLabel1.Width = CInt(w * 0.59)
        ToolStripStatusLabel2.Width = CInt(w * 0.2)
        ToolStripStatusLabel3.Width = CInt(w * 0.2)
    End Sub

#End Region

End Class
End Namespace
