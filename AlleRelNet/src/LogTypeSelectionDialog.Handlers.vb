Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' The contest dialog's load, its lists (contests for a new log, logs already in the database)
''' and the buttons of its Contest and Associated Files tabs.
''' </summary>
Partial Friend Class LogTypeSelectionDialog

#Region "Contest names, lists and file labels"

    ''' <summary>The contest being set up: the one chosen for a new log, else the log's.</summary>
    Private Function WorkingContestName() As String
        If NewContestFlag Then Return If(SelectedContest, "")
        If ci Is Nothing Then Return ""
        Return If(ci.ContestName, "")
    End Function

    ''' <summary>Its sub type (QSO party state and the like), "" for contests without one.</summary>
    Private Function WorkingSubTypeName() As String
        If Not IsSubtypeContest(WorkingContestName()) Then Return ""
        If SectionCombo.SelectedIndex >= 0 Then Return CStr(SectionCombo.SelectedItem)
        If ci Is Nothing Then Return ""
        Return If(ci.SubType, "")
    End Function

    ''' <summary>The contests whose logs keep a sub type (as ContestInstance.FromRow reads it).</summary>
    Friend Shared Function IsSubtypeContest(ByVal ContestName As String) As Boolean
        Select Case ContestName
            Case "QSOPARTY", "EARTTY", "EAPSK"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Shows the sub type choice for contests that have one, filled with the sub types of its
    ''' lookup list (the QSO parties of the QSOPARTY list).
    ''' </summary>
    Private Sub SetVisibilityOfSectionControls(ByVal ContestName As String)
        Dim hasSubType As Boolean = IsSubtypeContest(ContestName)
        Frame6.Visible = hasSubType
        EditSectionList.Visible = hasSubType
        ImportSectionList.Visible = hasSubType
        If Not hasSubType Then Exit Sub
        Frame6.Text = "State for Log Type " & ContestName
        Dim keep As String = If(ci IsNot Nothing, ci.SubType, "")
        Dim wasLoading As Boolean = formload
        formload = False
        SectionCombo.Items.Clear()
        Try
            Using r As SQLiteDataReader = AdminDb.LookupTable.SelectByType(LookupTypeFor(ContestName), "SubType", "SubType")
                While r.Read
                    Dim st As String = NullsOk(r("SubType"))
                    If Len(st) > 0 AndAlso Not SectionCombo.Items.Contains(st) Then SectionCombo.Items.Add(st)
                End While
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        If Len(keep) > 0 AndAlso SectionCombo.Items.Contains(keep) Then SectionCombo.SelectedItem = keep
        formload = wasLoading
    End Sub

    Private Shared Function LookupTypeFor(ByVal ContestName As String) As String
        If ContestName = "QSOPARTY" Then Return "QSOPARTY"
        Dim oContest As IContest = SetupContests.CObj_Renamed(ContestName, True)
        Dim oAPI As New ContestPlugInAPI
        oContest.Initialize(oAPI)
        Return oContest.MultWindowType
    End Function

    ''' <summary>The contests a new log can be made for.</summary>
    Private Function GetNewContestDataTable() As DataTable
        Return DXLogDb.GetDataTable("Select Name, DisplayName from Contest order by Name")
    End Function

    ''' <summary>The logs in the database, newest first, with their contest's description.</summary>
    Private Function GetPreviousContestDataTable() As DataTable
        Return DXLogDb.GetDataTable("Select ContestInstance.*, Contest.DisplayName from ContestInstance " &
                                    "left join Contest on Contest.Name = ContestInstance.ContestName order by StartDate desc")
    End Function

    ''' <summary>Shows the log in row i of the list of existing logs.</summary>
    Private Sub UpdateContestGrid(ByVal i As Integer)
        Try
            If previous_contest_rows Is Nothing OrElse i < 0 OrElse i >= previous_contest_rows.Count Then Exit Sub
            ci = New ContestInstance
            If Not ci.FromDataTableRow(previous_contest_rows, i) Then Exit Sub
            SelectedContest = ci.ContestName
            Dim wasLoading As Boolean = formload
            formload = False
            SetVisibilityOfSectionControls(ci.ContestName)
            SetCabrilloVersionValues(DBSupport.CabrilloVersionFor(ci.ContestName, ci.SubType))
            OperatorCategory.Text = ci.OperatorCategory
            BandCategory.Text = ci.BandCategory
            PowerCategory.Text = ci.PowerCategory
            Select Case ci.ModeCategory
                Case "MIXED" : ModeCategory.Text = "SSB+CW"
                Case "MIXED+DIG" : ModeCategory.Text = "SSB+CW+DIGITAL"
                Case Else : ModeCategory.Text = ci.ModeCategory
            End Select
            OverlayCategory.Text = ci.OverlayCategory
            TransmitterCategory.Text = ci.TransmitterCategory
            AssistedCategory.Text = ci.AssistedCategory
            StationCategory.Text = ci.StationCategory
            TimeCategory.Text = ci.TimeCategory
            ClaimedScore.Text = CStr(ci.ClaimedScore)
            SentExchange.Text = ci.SentExchange
            Operators.Text = ci.Operators
            Soapbox.Text = Replace(ci.Soapbox, "''", "'")
            StartDateText.Text = uTS(ci.StartDate)
            lblContacts.Text = ci.NumContacts & " Contacts"
            formload = wasLoading
            RefreshFileLabels()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub RefreshFileLabels()
        Dim name As String = WorkingContestName()
        If Len(name) = 0 Then Exit Sub
        Dim subType As String = WorkingSubTypeName()
        MasterFileName.Text = DBSupport.MasterDTAFor(name, subType)
        SSBFile.Text = DBSupport.FunctionKeyFileFor(name, 0, subType)
        CWFile.Text = DBSupport.FunctionKeyFileFor(name, 1, subType)
        DigiFile.Text = DBSupport.FunctionKeyFileFor(name, 2, subType)
        CallHistFile.Text = DBSupport.CallHistFor(name, subType)
        GoalFile.Text = DBSupport.GoalsFor(name, subType)
    End Sub

    Friend Sub NIMBAppendTextInvoke(ByVal aString As String, ByVal aColor As Color, ByVal Clear As Boolean)
        If aNIMB Is Nothing Then Exit Sub
        If InvokeRequired Then
            Invoke(Sub() NIMBAppendTextInvoke(aString, aColor, Clear))
        Else
            aNIMB.AppendText(aString, aColor, Clear)
            aNIMB.BringToFront()
        End If
    End Sub

#End Region

#Region "Load and the Contest tab"

    Private Sub LogTypeSelectionDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            stn = Station
            aNIMB = New NonIntrusiveMsgBox(Me, 0, 10000, False)
            RestoreFormPosition(Me, "", "")
            TotContacts.Text = CStr(DXLogDb.RowCountForTable("DXLog"))
            MissingUDC.Visible = False
            If NewContestFlag Then
                LoadNewContest()
            Else
                ci = New ContestInstance
                LoadExistingContest()
                NewContestFlagChanged(False)
            End If
            LostQSOsCheckBox.Visible = OnlyOneLostContest()
            formload = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub CanceledButton_Click(sender As Object, e As EventArgs) Handles CanceledButton.Click, Cancel_Assoc.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub OK_Assoc_Click(sender As Object, e As EventArgs) Handles OK_Assoc.Click
        OKButton_Click(OKButton, e)
    End Sub

    Private Sub ContestGrid_DoubleClick(sender As Object, e As EventArgs) Handles ContestGrid.DoubleClick
        If ContestGrid.CurrentRow IsNot Nothing Then OKButton_Click(OKButton, e)
    End Sub

    ''' <summary>Enter opens the log chosen; Delete removes a log and its contacts.</summary>
    Private Sub ContestGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles ContestGrid.KeyDown
        Select Case e.KeyCode
            Case Keys.Return
                e.Handled = True
                OKButton_Click(OKButton, e)
            Case Keys.Delete
                e.Handled = True
                DeleteSelectedContest()
        End Select
    End Sub

    Private Sub ContestGrid_MouseDown(sender As Object, e As MouseEventArgs) Handles ContestGrid.MouseDown
        Dim hit As DataGridView.HitTestInfo = ContestGrid.HitTest(e.X, e.Y)
        If hit.RowIndex < 0 Then Exit Sub
        ContestGrid.CurrentCell = ContestGrid.Item(Math.Max(0, hit.ColumnIndex), hit.RowIndex)
        UpdateContestGrid(hit.RowIndex)
    End Sub

    Private Sub DeleteSelectedContest()
        Try
            If ContestGrid.CurrentRow Is Nothing OrElse ci Is Nothing Then Exit Sub
            If ci.ContestNR = Station.CurrentContestInstance.ContestNR Then
                MsgBox("The log in use cannot be deleted.", MsgBoxStyle.Exclamation, "Delete Log")
                Exit Sub
            End If
            If MsgBox("Delete the " & ci.ContestName & " log of " & uTS(ci.StartDate) & " and its " & ci.NumContacts & " contact(s)?",
                      MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, "Delete Log") <> MsgBoxResult.Yes Then Exit Sub
            IsDeletingContest = True
            Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@nr", ci.ContestNR)}
            DXLogDb.ExecuteNonQuery("Delete from DXLog where ContestNR = @nr", p)
            DXLogDb.ExecuteNonQuery("Delete from ContestInstance where ContestNR = @nr", New List(Of SQLiteParameter) From {New SQLiteParameter("@nr", ci.ContestNR)})
            DeleteContestListItem(ci.ContestName, ci.StartDate)
            LoadExistingContest()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            IsDeletingContest = False
        End Try
    End Sub

    ''' <summary>The start date is chosen with a date and time picker.</summary>
    Private Sub StartDateText_MouseClick(sender As Object, e As MouseEventArgs) Handles StartDateText.MouseClick
        Using picker As New DateTimePickerForm
            picker.SetInitialTS(If(IsDate(StartDateText.Text), CDate(StartDateText.Text), GMTNow()))
            picker.SetLabel("Contest start (UTC)")
            picker.SetPositionFrom(Me)
            If picker.ShowDialog() = DialogResult.Cancel Then Exit Sub
            StartDateText.Text = uTS(picker.SelectedTS)
        End Using
    End Sub

    Private Sub SentExchange_KeyPress(sender As Object, e As KeyPressEventArgs) Handles SentExchange.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            e.Handled = True
            OKButton_Click(OKButton, e)
        Else
            e.KeyChar = Char.ToUpperInvariant(e.KeyChar)
        End If
    End Sub

    ''' <summary>Marks a sent exchange the contest's rules would refuse.</summary>
    Private Sub SentExchange_TextChanged(sender As Object, e As EventArgs) Handles SentExchange.TextChanged
        If Not formload OrElse Len(WorkingContestName()) = 0 Then Exit Sub
        Try
            Dim msg As String = SetupContests.CObj_Renamed(WorkingContestName(), True).ExchangeErrorString(WorkingContestName(), SentExchange.Text)
            SentExchange.ForeColor = If(Len(msg) > 0, Color.Red, SystemColors.WindowText)
            ToolTip2.SetToolTip(SentExchange, msg)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub ShowRules_Click(sender As Object, e As EventArgs) Handles ShowRules.Click
        ShowPage(ContestRulesURL(WorkingContestName(), WorkingSubTypeName()))
    End Sub

    Private Sub ShowSetup_Click(sender As Object, e As EventArgs) Handles ShowSetup.Click
        ShowPage(ContestSetupURL(WorkingContestName(), WorkingSubTypeName()))
    End Sub

    Private Sub EditOffTimesButton_Click(sender As Object, e As EventArgs) Handles EditOffTimesButton.Click
        If ci IsNot Nothing Then MsgBox(ci.OffTimes(), MsgBoxStyle.Information, "Off Times")
    End Sub

    Private Sub EditSectionList_Click(sender As Object, e As EventArgs) Handles EditSectionList.Click
        Dim contest As String = WorkingContestName()
        If Len(contest) = 0 Then Exit Sub
        EditALookUpTable("Section List " & contest & " " & WorkingSubTypeName(), LookupTypeFor(contest), "Abbreviation", "Name", WorkingSubTypeName(), True)
        SetVisibilityOfSectionControls(contest)
    End Sub

    ''' <summary>Fills Operators with the operators logged in this log.</summary>
    Private Sub FindOperators_Click(sender As Object, e As EventArgs) Handles FindOperators.Click
        Try
            If ci Is Nothing Then Exit Sub
            Dim ops As New List(Of String)
            Using r As SQLiteDataReader = DXLogDb.ExecuteQuery("Select distinct Op from DXLog where ContestNR = @nr order by Op",
                                                             New List(Of SQLiteParameter) From {New SQLiteParameter("@nr", ci.ContestNR)})
                While r.Read
                    Dim op As String = Trim(NullsOk(r("Op")))
                    If Len(op) > 0 Then ops.Add(UCase(op))
                End While
            End Using
            If ops.Count > 0 Then Operators.Text = String.Join(" ", ops)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SSTab1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SSTab1.SelectedIndexChanged
        If SSTab1.SelectedTab Is _SSTab1_TabPage1 Then RefreshFileLabels()
    End Sub

#End Region

#Region "Associated Files tab"

    ''' <summary>A file chosen in its folder is stored by its name relative to that folder.</summary>
    Private Function ChooseFileIn(ByVal folder As String, ByVal filter As String, ByVal title As String) As String
        Dim chosen As String = ChooseFilteredFile(filter, "", False, folder, title)
        If Len(chosen) = 0 Then Return ""
        Dim prefix As String = folder.TrimEnd("\"c, "/"c)
        If chosen.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then Return chosen.Substring(prefix.Length).TrimStart("\"c, "/"c)
        Return IO.Path.GetFileName(chosen)
    End Function

    Private Sub ChangeFunctionKeyFile(ByVal index As Integer, ByVal mode As String)
        Dim fileName As String = ChooseFileIn(FilePathMgr.FolderPathUserFunctionKeyMacros, "Function key files (*.mc)|*.mc|All files (*.*)|*.*", mode & " Function Key File")
        If Len(fileName) = 0 Then Exit Sub
        DBSupport.SetFunctionKeyFile(WorkingContestName(), fileName, index, WorkingSubTypeName())
        RefreshFileLabels()
    End Sub

    Private Sub SSBBtn_Click(sender As Object, e As EventArgs) Handles SSBBtn.Click
        ChangeFunctionKeyFile(0, "SSB")
    End Sub

    Private Sub CWBtn_Click(sender As Object, e As EventArgs) Handles CWBtn.Click
        ChangeFunctionKeyFile(1, "CW")
    End Sub

    Private Sub DigiBtn_Click(sender As Object, e As EventArgs) Handles DigiBtn.Click
        ChangeFunctionKeyFile(2, "Digital")
    End Sub

    ''' <summary>Clear returns a mode to its default message file (0 SSB, 1 CW, 2 digital).</summary>
    Private Sub ClearFile_Click(sender As Object, e As EventArgs) Handles _ClearFile_0.Click, _ClearFile_1.Click, _ClearFile_2.Click
        Dim index As Integer = CInt(Val(Strings.Right(CType(sender, Control).Name, 1)))
        DBSupport.SetFunctionKeyFile(WorkingContestName(), "", index, WorkingSubTypeName())
        RefreshFileLabels()
    End Sub

    ''' <summary>Call history files: several may be chosen, kept comma-separated.</summary>
    Private Sub ChangeCallHist_Click(sender As Object, e As EventArgs) Handles ChangeCallHist.Click
        Dim chosen As String = ChooseFilteredFile("Call history files (*.txt)|*.txt|All files (*.*)|*.*", "", False,
                                                  FilePathMgr.FolderPathUserCallHistoryFiles, "Call History File(s)", False, False, True)
        If Len(chosen) = 0 Then Exit Sub
        Dim names As String() = chosen.Split(","c).Select(Function(f) IO.Path.GetFileName(f)).ToArray
        DBSupport.SetCallHistoryFile(WorkingContestName(), WorkingSubTypeName(), String.Join(",", names))
        RefreshFileLabels()
    End Sub

    Private Sub CallHistClear_Click(sender As Object, e As EventArgs) Handles CallHistClear.Click
        DBSupport.SetCallHistoryFile(WorkingContestName(), WorkingSubTypeName(), "")
        RefreshFileLabels()
    End Sub

    Private Sub ChangeMaster_Click(sender As Object, e As EventArgs) Handles ChangeMaster.Click
        Dim fileName As String = ChooseFileIn(FilePathMgr.FolderPathUserSupportFiles, "Check partial files (*.scp)|*.scp|All files (*.*)|*.*", "Master.scp File")
        If Len(fileName) = 0 Then Exit Sub
        DBSupport.SetMasterDTAFile(WorkingContestName(), WorkingSubTypeName(), fileName)
        RefreshFileLabels()
    End Sub

    Private Sub MasterDefault_Click(sender As Object, e As EventArgs) Handles MasterDefault.Click
        DBSupport.SetMasterDTAFile(WorkingContestName(), WorkingSubTypeName(), "")
        RefreshFileLabels()
    End Sub

    Private Sub ChangeGoalFile_Click(sender As Object, e As EventArgs) Handles ChangeGoalFile.Click
        Dim fileName As String = ChooseFileIn(FilePathMgr.FolderPathUserGoalFiles, "Goal files (*.txt)|*.txt|All files (*.*)|*.*", "Goals File")
        If Len(fileName) = 0 Then Exit Sub
        DBSupport.SetGoalsFile(WorkingContestName(), WorkingSubTypeName(), fileName)
        RefreshFileLabels()
    End Sub

    Private Sub GoalsClear_Click(sender As Object, e As EventArgs) Handles GoalsClear.Click
        DBSupport.SetGoalsFile(WorkingContestName(), WorkingSubTypeName(), "")
        RefreshFileLabels()
    End Sub

    ''' <summary>Opens the folder holding the sample (default) function key files.</summary>
    Private Sub DownloadSamples_Click(sender As Object, e As EventArgs) Handles DownloadSamples.Click
        ShowPage(FilePathMgr.FolderPathUserFunctionKeyMacros)
    End Sub

#End Region

End Class
End Namespace
