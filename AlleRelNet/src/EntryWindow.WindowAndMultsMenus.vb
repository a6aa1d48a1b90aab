' Holds the main entry window's menu and button handlers. They open tool, multiplier and
' diagnostic windows, switch contests and log databases, toggle spotting options, and keep the
' Run/S&P buttons, the CW speed control and the call/exchange match marks in step with the
' station's state. Most window handlers open a form through ShowAWindow and then call SetFocusMain
' so typing goes back to the entry fields. Contest switching writes the settings store, reloads
' the database and raises the station's ContestChanged event, which other windows follow. Station
' events (spot rules, exact call and exchange matches) come back here to update this form's menu
' checks and indicator labels.
Imports System.Data.SQLite
Imports System.IO
Imports System.Math
Imports System.Runtime.CompilerServices
Imports NorveNix

Imports NorveNix.SharedCode

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "Form Stuff"


    'This is the main screen - everything else is in here

    Private Sub mnu_WindowDigitalInterface1_Click(sender As Object, e As EventArgs) Handles mnu_WindowDigitalInterface1.Click
        ' Works on the digital interface that belongs to the active radio. When the interface is
        ' already open, no new one is created and the handler goes straight to LoadButtons. When
        ' it is not configured, a message is shown and the handler returns before LoadButtons
        ' runs.
        Select Case RadioNr
            Case 1
                If DigitalInterface1 Is Nothing Then
                    If GetCYRETECSetting("DigitalType1", "None") <> "None" Then
                        If DigitalInterface1 Is Nothing Then
                            DigitalInterface1 = CreateDigitalInterface(1)
                            DigitalInterface1.Show()
                            If DigitalInterface1 Is Nothing = False Then
                                ' Both name properties are set so the form can be found by name as
                                ' well as by the field.
                                DigitalInterface1.myName = "DigitalInterface1"
                                DigitalInterface1.Name = "DigitalInterface1"
                            End If
                        End If
                    Else
                        MsgBox(Me("DIGIINTNOTCONFIGURED"))
                        Exit Sub
                    End If
                End If
            Case 2
                If DigitalInterface2 Is Nothing Then
                    ' The second interface also needs a two-radio or two-VFO setup, not just a
                    ' configured type, so a single-radio station with a second type set still gets
                    ' the message.
                    If GetCYRETECSetting("DigitalType2", "None") <> "None" And (IsSO2V Or IsSO2R) Then
                        If DigitalInterface2 Is Nothing Then
                            DigitalInterface2 = CreateDigitalInterface(2)
                            DigitalInterface2.Show()
                            If DigitalInterface2 Is Nothing = False Then
                                DigitalInterface2.myName = "DigitalInterface2"
                                DigitalInterface2.Name = "DigitalInterface2"
                            End If
                        End If
                    Else
                        MsgBox(Me("SECONDIGINOTCONFIGURED"))
                        Exit Sub
                    End If
                End If
        End Select
        ' Also runs when RadioNr is neither 1 nor 2, since the Select then matches no case.
        LoadButtons(False, True, False)
    End Sub

    ''' <summary>
    ''' Builds the form and binds it to this host window with its radio index before returning it.
    ''' The caller must Show it.
    ''' </summary>
    Private Function CreateDigitalInterface(index As Short) As DigitalInterface
        Dim _digitalinterface As New DigitalInterface
        _digitalinterface.InitializeHostform(Me, index)
        Return _digitalinterface
    End Function



    ''' <summary>
    ''' Same pattern for the multi-receive reader window: construct, bind to this host with the
    ''' index, return without showing.
    ''' </summary>
    Private Function CreateCWReader(index As Short) As DigitalMultiRXWindow
        Dim _cwreader As New DigitalMultiRXWindow
        _cwreader.InitializeHostForm(Me, index)
        Return _cwreader
    End Function


    Private Sub mnu_FileOpenLog_Click(sender As Object, e As EventArgs) Handles mnu_FileOpenLog.Click
        ' Sets up the shared selection dialog for opening an existing contest (NewContestFlag
        ' False). SelectNewOrExistingContest then reads the choice from it.
        LogTypeSelectionDialog.PreviousContest.Visible = True
        LogTypeSelectionDialog.SSTab1.Visible = True
        LogTypeSelectionDialog.SSTab1.SelectedTab = LogTypeSelectionDialog._SSTab1_TabPage0
        LogTypeSelectionDialog.OKButton.Visible = True
        LogTypeSelectionDialog.NewContestFlag = False
        SelectNewOrExistingContest()
        'Now check if the contest change has a countyline definition and if the serial number should be automatically incremented.
        If Len(CountyGridLineStr) > 0 Then
            ' If the chosen contest carries a county-line definition, the user is asked to confirm
            ' it. A blank or whitespace-only answer turns off county-line mode and its automatic
            ' serial-number increment.
            Dim str As String = InputBoxWSrc.InputBoxW(vbCr & Me("COUNTYLINEMODEENA") & vbCr, "County Line Mode Enabled", CountyGridLineStr, 0, 0, True, True)
            If Len(Trim(str)) = 0 Then
                CountyGridLineStr = ""
                CountyGridLineIncrSerNum = False
            End If
        End If
        ' Dispose releases the dialog once the selection is done. Both menu paths set its visible
        ' parts again before each use.
        LogTypeSelectionDialog.Dispose()
    End Sub

    Private Sub mnuSetLogType_Click(sender As Object, e As EventArgs) Handles mnuSetLogType.Click
        'If file is empty - return
        If strLogDBName = "Do_Not_Use_Or_Erase.s3db" Or strLogDBName = FilePathMgr.DoNotUseorErase.FilePath Then
            MsgBox(Me("NOCANUSEDB"), MsgBoxStyle.Exclamation)
            Return
        End If
        LogTypeSelectionDialog.NewContest.Visible = True
        LogTypeSelectionDialog.SSTab1.Visible = True
        LogTypeSelectionDialog.SSTab1.SelectedTab = LogTypeSelectionDialog._SSTab1_TabPage0
        LogTypeSelectionDialog.OKButton.Visible = True
        ' Same dialog setup as opening a log, but with the new-contest page and NewContestFlag
        ' True.
        LogTypeSelectionDialog.NewContestFlag = True
        SelectNewOrExistingContest()
        LogTypeSelectionDialog.Dispose()
    End Sub

    Private Sub mnu_WindowCheck_Click(sender As Object, e As EventArgs) Handles mnu_WindowCheck.Click
        Dim myForm As SuperCheckPartial
        myForm = ShowAWindow(Of SuperCheckPartial)(Nothing, True)

        SetFocusMain(True)
    End Sub

    Private Sub mnu_VisibleDupesheet_Click(sender As Object, e As EventArgs) Handles mnu_VisibleDupesheet.Click
        ' Opens the dupesheet for index 2 first and then index 1, storing them as the right and
        ' left sheets.
        Dim txrx As Short = 2
        RightVisibleDupesheet = OpenDupesheet(txrx)
        txrx = 1
        LeftVisibleDupesheet = OpenDupesheet(txrx)

        SetFocusMain(True)
    End Sub

    Public Sub mnu_WindowCWKey_Click(sender As Object, e As EventArgs) Handles mnu_WindowCWKey.Click
        ' While a digital interface for the active radio is open in a digital mode, the CW key
        ' request is turned into AltTRoutine and that interface's Timer2 is stopped; the CW window
        ' is not opened.
        If DigitalInterface1 IsNot Nothing And DigitalMode > 0 And RadioNr = 1 Then
            DigitalInterface1.Timer2.Enabled = False 'Added 4.30.0
            AltTRoutine()
            Exit Sub
        End If
        If DigitalInterface2 IsNot Nothing And DigitalMode2 > 0 And RadioNr = 2 Then
            DigitalInterface2.Timer2.Enabled = False  'Added 4.30.0
            AltTRoutine()
            Exit Sub
        End If

        ' Opens the window modeless when two keyboards are in use, so both entry windows stay
        ' usable, and modal otherwise.
        If IsLoaded("CWWindow") = False Then
            Try
                ' Visible is cleared first because ShowDialog raises InvalidOperationException on
                ' a form that is already visible. If it still fails, the window is closed
                ' (ignoring any error from that) and the failure is logged without a prompt.
                CWWindow.Visible = False
                If Two_Keyboards Then
                    CWWindow.Show()
                Else
                    CWWindow.ShowDialog()
                End If
            Catch ex As InvalidOperationException
                Try
                    CWWindow.Close()
                Catch ex2 As Exception

                End Try
                LogError("Invalid Operation Exception happened when trying ShowDialog of CWWindow", "", False)
            End Try
        Else
            ' When the window is already loaded but cannot take focus, it is shown again: modeless
            ' with two keyboards, or modal only if it is hidden.
            If CWWindow.Focus() = False Then
                If Two_Keyboards Then
                    CWWindow.Show()
                ElseIf CWWindow.Visible = False Then
                    CWWindow.ShowDialog()
                End If
            End If
        End If
    End Sub
    Private Sub mnu_Help_Click(sender As Object, e As EventArgs) Handles mnu_Help.Click
    End Sub


#End Region

#Region "Send Buttons"

    ''' <summary>
    ''' The three send-button editors (CW, SSB and RTTY) each trap their own exceptions, so a
    ''' failure in an editor is reported through HandleError instead of escaping the menu event.
    ''' </summary>
    Private Sub _mnu_EditSendButtons_0_Click(sender As Object, e As EventArgs) Handles _mnu_EditSendButtons_0.Click
        Try
            EditCWSendButtons()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub _mnu_EditSendButtons_1_Click(sender As Object, e As EventArgs) Handles _mnu_EditSendButtons_1.Click
        Try
            EditSSBSendButtons()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub _mnu_EditSendButtons_2_Click(sender As Object, e As EventArgs) Handles _mnu_EditSendButtons_2.Click
        Try
            EditRttySendButtons()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
#End Region

#Region "OpMode Buttons"
    Private Sub btnRun_CheckedChanged(sender As Object, e As EventArgs) Handles btnRun.CheckedChanged
        'THIS SUB NO LONGER DOES ANYTHING EXCEPT CALL DigitalRunboxchange 
        'when we change to run BUT... in running mode cq will iterate if the radio is in Run mode.
        'however, we can be using the captive rig, which will change the frequency to the SP frequency
        'and calls to Active radio will go to the wrong (captive) radio.  So we need to break out of
        'this here at the multiop level

        If btnRun.Checked AndAlso IsMultiUser Then
            ' In multi-operator use, switching to Run reports the active radio's split frequency
            ' to the other stations through MultiOpMgr.
            MultiOpMgr.SendCQFrequency(ActiveRadio.SplitFrequency())
        End If

        If btnRun.Checked And IsDigital() Then
            ' Only focus windows 1 and 2 are handled: window 1 is this form, window 2 is the SO2R
            ' window. Any other value does nothing.
            Select Case Station.FocusWindowNr
                Case 1
                    DigitalRunboxChange()
                Case 2
                    SO2RWindow.DigitalRunboxChange()
            End Select
        End If
    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        ' Clicking Run only acts when RunBox is not already checked. It then checks RunBox, runs
        ' the Run/S&P change logic, clears a pending CQ where needed and puts the cursor back in
        ' the call field.
        If RunBox.CheckState <> CheckState.Checked Then
            RunBox.CheckState = CheckState.Checked
            RunBoxClick()
            DeleteCQIfNecessary()
            CallSign.Focus()
        ElseIf Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' Mono's click turns a radio button over even with AutoCheck off; the mode stays, so does its button.
            btnRun.Checked = True
        End If
    End Sub


    Private Sub btnSP_CheckedChanged(sender As Object, e As EventArgs) Handles btnSP.CheckedChanged
        ' Mirrors the Run handler: entering S&P in a digital mode hands the run-box change to
        ' whichever entry window has focus.
        If btnSP.Checked And IsDigital() Then
            Select Case Station.FocusWindowNr
                Case 1
                    DigitalRunboxChange()
                Case 2
                    SO2RWindow.DigitalRunboxChange()
            End Select
        End If
    End Sub

    Private Sub btnSP_Click(sender As Object, e As EventArgs) Handles btnSP.Click
        ' S&P is the unchecked state of RunBox. Clicking while already in S&P only re-asserts the
        ' button on Mono.
        If RunBox.CheckState <> CheckState.Unchecked Then
            RunBox.CheckState = CheckState.Unchecked
            RunBoxClick()
            DeleteCQIfNecessary()
            CallSign.Focus()
        ElseIf Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' Same Mono handling as the Run button: a click while already in S&P would otherwise
            ' leave the button cleared.
            btnSP.Checked = True
        End If
    End Sub

    Private Sub SuperPartialCheckTestFormToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SuperPartialCheckTestFormToolStripMenuItem.Click
        Dim myForm As Super_Partial_Check_Test
        myForm = ShowAWindow(Of Super_Partial_Check_Test)(Nothing, True)

        SetFocusMain(True)
    End Sub


#End Region

#Region "Diagnostic Screens"

    Private Sub mnu_ToolsPacketWindow_Click(sender As Object, e As EventArgs) Handles mnu_ToolsPacketWindow.Click
        Dim AForm = ShowAWindow(Of TelnetClient)(Nothing, True)

        ' If the packet window could be returned right away, its filters tab is shown now.
        ' Otherwise a delayed executor is kept in a field. Its condition lambda waits until a
        ' TelnetClient is open and has finished loading, and its action then switches that form to
        ' the filters tab.
        If AForm IsNot Nothing Then
            AForm.ShowTelnetFiltersTab()
        Else
            ShowTelnetFiltersTabDelayedExecutor =
                New DelayedFormExecutor(Of TelnetClient)(
                    Function()
                        Dim openForm As TelnetClient = Nothing
                        Return TryGetFormIfOpen(Of TelnetClient)(openForm) AndAlso openForm.IsLoadCompleted
                    End Function,
                    Sub(form)
                        form.ShowTelnetFiltersTab()
                    End Sub
                )
        End If
    End Sub

#End Region

#Region "Mults"

    Private Sub ZonesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZonesToolStripMenuItem.Click
        ' Each multiplier menu item opens its window (or brings it forward) through ShowAWindow
        ' and then gives focus back to the entry window.
        ShowAWindow(Of ZoneMults)(Nothing, True)
        SetFocusMain(True)
    End Sub

    Private Sub CountriesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CountriesToolStripMenuItem.Click
        ShowAWindow(Of CountryMults)(Nothing, True)
        SetFocusMain(True)
    End Sub

    Private Sub SectionsStatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SectionsStatesToolStripMenuItem.Click
        ShowAWindow(Of SectionMults)(Nothing, True)
        SetFocusMain(True)
    End Sub

    Private Sub CountiesOtherToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CountiesOtherToolStripMenuItem.Click
        ShowAWindow(Of CountyMults)(Nothing, True)
        SetFocusMain(True)
    End Sub
    Private Sub AdditionalCountiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdditionalCountiesToolStripMenuItem.Click
        ShowAWindow(Of AdditionalCountyMults)(Nothing, True)
        SetFocusMain(True)
    End Sub

    Private Sub GridSquaresToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GridSquaresToolStripMenuItem.Click
        ShowAWindow(Of GridSquareMults)(Nothing, True)
        SetFocusMain(True)
    End Sub

    Private Sub GridSquaresMapMenuItem_Click(sender As Object, e As EventArgs) Handles GridSquaresMapMenuItem.Click
        ShowAWindow(Of GridSquareMap)(Nothing, True)
        SetFocusMain(True)
    End Sub
    Private Sub GridFieldMapMenuItem_Click(sender As Object, e As EventArgs) Handles GridFieldMapMenuItem.Click
        ShowAWindow(Of GridField)(Nothing, True)
        SetFocusMain(True)
    End Sub
#End Region

    'The mouse wheel on the force spinner messes it up in some weird way.  
    'Probably because it gets scrolled off the form.
    'Inhibit the mouse wheel by capturing it and throwing it away.
    'Also, don't let the last control which called SetActiveCWSpeed to also 
    'inadvertantly change focus.
    Private Sub CWSpeed_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CWSpeed.MouseDown
        ' Records the speed when the mouse goes down on the spinner. ValueChanged uses this to
        ' tell a mouse change from a typed or programmatic one.
        HoldCWSpeed = CWSpeed.Value
    End Sub

    Private Sub CWSpeed_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CWSpeed.MouseWheel
        Exit Sub
    End Sub

    Private Sub CWSpeed_ValueChanged(sender As Object, e As EventArgs) Handles CWSpeed.ValueChanged
        Dim Temp As Short
        Temp = Val(CWSpeed.Value)
        ' The simulator instance for the active radio gets every new value, even one outside the
        ' range the radio accepts.
        If IsMorseRunnerMode AndAlso IsMorseRunnerOpen() Then
            MRInstance(RadioNr).SetCWSpeed(Temp.ToString())
        End If

        ' Only speeds from 5 to 98 are applied. For example, 30 calls SetActiveCWSpeed if the
        ' radio differs, and the control is then set to the radio's resulting speed, which may
        ' raise ValueChanged once more. A value of 4 leaves the radio untouched.
        If Temp > 4 And Temp < 99 Then
            If MyRadio.CWSpeed <> Temp Then SetActiveCWSpeed(Temp, False)
            CWSpeed.Value = MyRadio.CWSpeed
        End If
        ' After a mouse-driven change (held speed set and different from the new value), the
        ' marker is reset to -1 and focus returns to the last entry control, so the spinner does
        ' not keep the keyboard.
        If HoldCWSpeed <> -1 And HoldCWSpeed <> Val(CWSpeed.Value) Then
            HoldCWSpeed = -1
            LastControl.focus()
        End If
    End Sub
#Region "Spotting"
    Private Sub mnu_ConfigShowNonWorkableSpots_Click(sender As Object, e As EventArgs) Handles mnu_ConfigShowNonWorkableSpots.Click
        ' Flips the menu check, copies it to the global flag, saves it, and raises
        ' SpotRulesChanged so every listener re-applies the spot rules.
        mnu_ConfigShowNonWorkableSpots.Checked = Not mnu_ConfigShowNonWorkableSpots.Checked
        IsShowNonWorkableSpots = mnu_ConfigShowNonWorkableSpots.Checked
        SaveCYRETECSetting("Show NonWorkable Spots", IsShowNonWorkableSpots)
        Station.RaiseSpotRulesChanged()
    End Sub

    Private Sub mnu_ConfigSpotAllCallsLocally_Click(sender As Object, e As EventArgs) Handles mnu_ConfigSpotAllCallsLocally.Click
        mnu_ConfigSpotAllCallsLocally.Checked = Not mnu_ConfigSpotAllCallsLocally.Checked
        IsSpotAllCallsLocally = mnu_ConfigSpotAllCallsLocally.Checked
        SaveCYRETECSetting("Spot all calls locally", IsSpotAllCallsLocally)
        Station.RaiseSpotRulesChanged()
    End Sub

    ''' <summary>
    ''' Runs for every SpotRulesChanged, including ones raised elsewhere, and marshals to the UI
    ''' thread before syncing both menu checks with the global flags.
    ''' </summary>
    Private Sub stn_SpotRulesChanged() Handles stn.SpotRulesChanged
        InvokeIfRequired(Me, Sub()
                                 mnu_ConfigShowNonWorkableSpots.Checked = IsShowNonWorkableSpots
                                 mnu_ConfigSpotAllCallsLocally.Checked = IsSpotAllCallsLocally
                             End Sub)

    End Sub
#End Region

    Private Sub stn_ExactCallMatchFound(ByRef aCall As String) Handles stn.ExactCallMatchFound
        'if the callsign matches that part of the callsign which has been entered
        If aCall = CallSign.Text Then
            ' The match mark shows only when the typed call's pixel width is less than the gap to
            ' the mark plus 10. For example, mark at 200 and frame at 20 gives a limit of 190, so
            ' a call 150 wide shows the mark and one 195 wide hides it.
            OKCall.Visible = (TextRenderer.MeasureText(CallSign.Text, CallSign.Font).Width < (OKCall.Left - CalFrame.Left) + 10)
            OKCall.Text = "ü"
            OKCall.Font = OKCheckFont
            OKCall.ForeColor = CallSign.ForeColor
        End If
    End Sub

    Private Sub stn_IsExactExchMatchFound(ByRef aExch As String, IsMatch As Boolean) Handles stn.IsExactExchMatchFound
        'if the callsign matches that part of the exchange which has been entered
        Select Case Station.CurrentContest.SCPTextBoxName()
            Case "EXCHANGE1"
                If aExch = Exchange1Text.Text Then
                    ' Same width rule as the call mark, with a 20-pixel allowance, and it also
                    ' needs IsMatch to be true.
                    OKExch.Visible = (IsMatch AndAlso TextRenderer.MeasureText(Exchange1Text.Text, Exchange1Text.Font).Width < (OKExch.Left - DXLOGFrame.Left) + 20)
                End If
                OKExch.Top = Exchange1Text.Top + DXLOGFrame.Top + 2
                OKExch.ForeColor = Exchange1Text.ForeColor
                OKExch.BackColor = Exchange1Text.BackColor
            Case "SECT"
                If aExch = SectionText.Text Then
                    OKExch.Visible = (IsMatch AndAlso TextRenderer.MeasureText(SectionText.Text, SectionText.Font).Width < (OKExch.Left - DXLOGFrame.Left) + 20)
                End If
                OKExch.Top = SectionText.Top + DXLOGFrame.Top + 2
                OKExch.ForeColor = SectionText.ForeColor
                OKExch.BackColor = SectionText.BackColor
            Case "MISCTEXT"
                If aExch = MiscText.Text Then
                    OKExch.Visible = (IsMatch AndAlso TextRenderer.MeasureText(MiscText.Text, MiscText.Font).Width < (OKExch.Left - DXLOGFrame.Left) + 20)
                End If
                OKExch.Top = MiscText.Top + DXLOGFrame.Top + 2
                OKExch.ForeColor = MiscText.ForeColor
                OKExch.BackColor = MiscText.BackColor
        End Select
    End Sub

    Private Sub mnu_Statistics_Click(sender As Object, e As EventArgs) Handles mnu_Statistics.Click
        ShowAWindow("StatsGrid")
    End Sub

    Private Sub mnu_NetworkStatus_Click(sender As Object, e As EventArgs) Handles mnu_NetworkStatus.Click
        ShowAWindow(Of NetworkStatus)(Nothing, True)
    End Sub

    Private Sub btnSP_TabStopChanged(sender As Object, e As EventArgs) Handles btnSP.TabStopChanged
        ' Setting TabStop back to False raises this event again, but the If stops the second pass,
        ' so the button stays out of the tab order.
        If btnSP.TabStop Then
            btnSP.TabStop = False
        End If
    End Sub

    Private Sub btnRun_TabStopChanged(sender As Object, e As EventArgs) Handles btnRun.TabStopChanged
        If btnRun.TabStop Then
            btnRun.TabStop = False
        End If
    End Sub

    Public Sub WipeAllQSOs(Optional ntwk As Boolean = False)
        ' Deletes every QSO that matches the current contest's SQL filter, one Contact at a time
        ' and without prompting. The ntwk flag is passed on to each delete.
        Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery("Select * from DXLog where " & Station.CurrentContest.SQLWhereString())
            While reader.Read()
                Dim qso As New Contact
                qso.FromRow(reader, True)
                qso.DeleteContactNoPrompt(ntwk, False)
            End While
        End Using
        LogWindowContacts.Clear()
        ' After the rows are gone, the visible list is emptied, the contest is rescored, the
        ' multiplier and dupe caches are cleared, and refresh and contest-changed events are
        ' raised so other windows reload.
        RescoreContest(Station.CurrentContest, 0, #1/1/1900#)
        ClearAllMultiplierAndDupeCaches()
        Station.RaiseRefreshLogGrid()
        Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
    End Sub

    Private Sub QRZ_Click(sender As Object, e As EventArgs) Handles QRZ.Click
        Try
            ' Uses the typed call, the spot call or the last call. Nothing happens if none exists,
            ' and anything shorter than three characters just returns focus without opening the
            ' QRZ lookup page.
            If CallOrSpotOrLastCall() Is Nothing Then
                Exit Sub
            End If
            If CallOrSpotOrLastCall().Length < 3 Then
                LastControl.focus()
                Exit Sub
            End If
            ShowPage("http://www.qrz.com/db/" & CallOrSpotOrLastCall())
            LastControl.focus()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub CalFrame_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CalFrame.MouseDown
        ' A left click on the call frame acts like pressing Space, except while the first QTC
        ' window is open.
        If QTCWindow1 Is Nothing AndAlso e.Button = MouseButtons.Left Then
            SpacePressed(False)
        End If
    End Sub

    Private Sub EntryWindow_Move(sender As Object, e As EventArgs) Handles Me.Move
        ' Snapping starts only after the form has loaded, so window moves during startup layout
        ' are not adjusted.
        If IsFormloadComplete Then
            SnapWindowToScreen(Me)
        End If
    End Sub

    Private Sub _mnu_FileConvertDatabase_Click(sender As Object, e As EventArgs) Handles _mnu_FileConvertDatabase.Click
        ' The static flag ignores a repeated click while a conversion is running. Finally clears
        ' it even if the conversion throws.
        Static inProcess As Boolean = False
        If Not inProcess Then
            Try
                inProcess = True
                TryCreateNewDxLogDb(False)
            Finally
                inProcess = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' All nine recent-contest menu items share this handler. Each item's Tag is what CTestNumber,
    ''' CTestDatabase and CTestName read to find the contest.
    ''' </summary>
    Public Sub _mnu_FileContests_Click(sender As Object, e As EventArgs) Handles _mnu_FileContests_0.Click, _mnu_FileContests_1.Click, _mnu_FileContests_2.Click, _mnu_FileContests_3.Click, _mnu_FileContests_4.Click, _mnu_FileContests_5.Click, _mnu_FileContests_6.Click, _mnu_FileContests_7.Click, _mnu_FileContests_8.Click
        Dim contestNumber As Integer
        Dim databaseName As String
        Dim sql As String
        Dim instance As ContestInstance = Nothing
        Try
            ' Each Exit Sub in this first Try still runs the Finally block, but it also skips the
            ' second Try block, so the follow-up reloads happen only when no early exit was taken.
            If Not IsFormloadComplete Then
                Exit Sub
            End If
            ShowStatus("", False, False, 1, False)
            ' A contest switch is refused while a call is typed in either entry window.
            If CallSign.Text.Length > 0 OrElse OtherEntryWindow().CallSign.Text.Length > 0 Then
                DisplayContestChangeNIMB()
                Exit Sub
            End If
            mnu_EditWipe_Click(mnu_EditWipe, New EventArgs())
            contestNumber = CInt(CTestNumber(CStr(sender.Tag)))
            databaseName = CTestDatabase(CStr(sender.Tag))
            ' The database is reopened only when the contest's file name differs from the one open
            ' now. An invalid path stops the switch with a message.
            If Path.GetFileName(databaseName) <> strLogDBName Then
                If Not IsFilePathValid(databaseName) Then
                    MsgBox(Me("DBNOEXISTP1") & databaseName & vbCr & Me("DBNOEXISTP2"), MsgBoxStyle.Information, "Database File Open Error")
                    Exit Sub
                End If
                DXLogDatabase.CloseOldAndOpenOrCreateNewDb(databaseName)
                ' The database name setting is saved from the path manager before initialization
                ' and again from strLogDBName after station info loads, so the value finally
                ' stored is strLogDBName.
                SaveCYRETECSetting("DXLog Name", FilePathMgr.DxLogDb.FileName)
                Database_Initialize()
                Station.LoadStationInfo()
                SaveCYRETECSetting("DXLog Name", strLogDBName)
            End If
            sql = "Select * from ContestInstance where ContestNR = " & CStr(contestNumber)
            Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery(sql)
                ' A contest number missing from the ContestInstance table stops the switch before
                ' any contest state is changed.
                If Not reader.HasRows Then
                    MsgBox(Me("CONTESTNOEXISTP1") & CTestName(CStr(sender.Tag)) & vbCr & Me("CONTESTNOEXISTP2"), MsgBoxStyle.Information, "Database File Open Error")
                    Exit Sub
                End If
                ClearUDCvariables()
                ' The instance is assigned before FromRow runs, so if FromRow throws, the Finally
                ' block still raises ContestChanged with it.
                instance = New ContestInstance
                With instance
                    .FromRow(reader)
                End With
            End Using
            Station.CurrentContestInstance = instance
            LogType = instance.ContestName
            SaveCYRETECSetting("Contest Type", instance.ContestName)
            SaveCYRETECSetting("Contest NR", instance.ContestNR)
            ' The switched-to contest is recorded in the recent-contest list along with its
            ' database path.
            SaveContestList(instance.ContestName, instance.StartDate, databaseName, CStr(instance.ContestNR), Trim(instance.SubType))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            If instance IsNot Nothing Then
                Station.RaiseContestChanged(instance.ContestName, instance.ContestNR)
            End If
        End Try
        Try
            LoadFunctionKeysAndFiles(True)
            EnableDisableCallHistoryLookup()
            ' Radios with no rig attached are put into manual mode after the switch. The separate
            ' Try lets this and the re-spot run even when the switch above hit an error.
            If MyRadio().IsNoRadio() Then
                MyRadio().SetManualRadioMode(True)
            End If
            If OtherRadio().IsNoRadio() Then
                OtherRadio().SetManualRadioMode(True)
            End If
            CycleMultiUserIfNecessary()
            PacketManager.ReSpotAll()
            FilePathMgr.ResetTransactionLog()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnuSetSkin_Click(sender As Object, e As EventArgs)
        ShowAWindow("ApplicationStylesEditor")
    End Sub

    End Class
End Namespace
