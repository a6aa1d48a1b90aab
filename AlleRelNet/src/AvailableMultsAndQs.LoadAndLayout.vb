' Loads, lays out and closes one instance of a window that lists available multipliers and Qs,
' with per-instance settings kept under INI sections and keys built from inst. Load reads band and
' mode options, then layers overrides on them, runs a one-time migration of older settings guarded
' by an "Upgraded" flag, and restores geometry and sort state. It sets IsFormLoaded only just
' before it calls Resize itself. Resize does nothing until that flag is set, then hands placement
' to PositionMultList, which chooses one-line or two-line button labels. FormClosed saves grid
' state and geometry and undoes the open counters, and the key handler forwards ESM and CQ repeat
' keys to the focus window.
Imports System.ComponentModel
Imports System.IO
Imports BrightIdeasSoftware
Imports AlleRel.Net

Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Order matters here: settings and sort state are read before SetUpOLVMultlist, and
    ''' IsFormLoaded is set only before the explicit Resize call, so layout events raised earlier
    ''' are ignored. Any exception goes to HandleError and skips the rest of the load, but
    ''' PauseLabel is still hidden.
    ''' </summary>
    Private Sub AvailableMultsAndQs_Load(eventSender As Object, eventArgs As EventArgs)
        Dim Band As String
        Dim Fullfile As String
        Dim ModeSO2V As Boolean

        Call SetLocalStrings(Me)

        Try
            CachedHandle = Me.Handle
            Me.SuspendLayout()
            AppStyler = AppStyles
            Call HandleAppStyler_ColorsChanged()
            Call SetFonts()
            SetToolTipStyle(ToolTip1)

            ' The INI value is only the base. A non-empty user-file value overrides it below, and
            ' GetCYRETECSetting then overrides this instance's band entry once more.
            MultBandDisplay(1) = CInt(ReadINI(INIFileName, "AvailableMultsAndQs 1", "Show Bands Option", CStr(2732)))
            MultBandDisplay(2) = CInt(ReadINI(INIFileName, "AvailableMultsAndQs 2", "Show Bands Option", CStr(2732)))

            ShowModeOption(1) = CInt(ReadINI(INIFileName, "AvailableMultsAndQs 1", "Show Mode Option", CStr(3)))
            ShowModeOption(2) = CInt(ReadINI(INIFileName, "AvailableMultsAndQs 2", "Show Mode Option", CStr(3)))

            ' Empty strings are skipped, so a missing key keeps the INI value; a non-numeric value
            ' makes CInt throw into the outer handler.
            If userfname <> "" Then
                Dim temp As String = GetPrivateProfString(userfname, "Settings", "Show Bands Option 1")
                If temp <> "" Then MultBandDisplay(1) = CInt(temp)

                temp = GetPrivateProfString(userfname, "Settings", "Show Bands Option 2")
                If temp <> "" Then MultBandDisplay(2) = CInt(temp)

                temp = GetPrivateProfString(userfname, "Settings", "Show Mode Option 1")
                If temp <> "" Then ShowModeOption(1) = CInt(temp)

                temp = GetPrivateProfString(userfname, "Settings", "Show Mode Option 2")
                If temp <> "" Then ShowModeOption(2) = CInt(temp)

            End If

            ' Only this instance's entry is replaced; the other instance keeps the value read
            ' above.
            mbd = CInt(GetCYRETECSetting("Show Bands Option " & inst, CStr(2732)))
            MultBandDisplay(inst) = mbd

            ' Keys copied by the one-time migration below; DefaultForKey supplies each default as
            ' the second element of its result.
            Dim settings() As String =
                {
                    "Show Mode Option",
                    "AdvSO2V Option",
                    "IsSO2RFollowSpot Option",
                    "EnableRightClickOnSpot Option",
                    "Show Bands Option",
                    "SortColumn",
                    "SortOrderAscending",
                    "SecondarySortColumn",
                    "SecondarySortOrderAscending",
                    "ShowSummaryPanel"
                }

            ' Any casing of "TRUE" shows the panel: "true" shows it, "yes" hides it.
            IsShowSummaryPanel = (UCase(GetCYRETECSetting("ShowSummaryPanel", "TRUE")) = "TRUE")
            mnu_ShowSummaryPanel.Checked = IsShowSummaryPanel

            stn = Station
            FocusRadio = Station.FocusRadio
            NonFocusRadio = Station.NonFocusRadio

            ' The 302 by 225 size is temporary; RestoreFormSize replaces it after the migration
            ' has had a chance to write stored sizes.
            stn_ContestChanged(Station.CurrentContest, True)
            Me.Height = 302
            Me.Width = 225

            ' Runs until "Upgraded" is written as "True" at the end of this block. It copies
            ' values from the old "Available" section into "AvailableMultsAndQs 1", so the first
            ' instance inherits them.
            If GetPrivateSetting("AvailableMultsAndQs", "Upgraded", "False") = "False" Then
                For Each setting As String In settings
                    Dim kvp() As String = DefaultForKey(setting)
                    Dim bandoption As String = kvp(1)
                    Dim st As String = GetPrivateSetting("Available", setting, bandoption)
                    Dim key As String = setting
                    ' Both sort column keys gain a "Name" suffix, matching SortColumnName and
                    ' SecondarySortColumnName read later in this method.
                    If setting.EndsWith("SortColumn") Then key = setting & "Name"
                    ' The two SO2V options are shared by all instances, so they go to the
                    ' unnumbered section that the menu checks read later; everything else goes to
                    ' instance 1.
                    Dim section As String = If(setting = "AdvSO2V Option" OrElse setting = "IsSO2RFollowSpot Option", "AvailableMultsAndQs", "AvailableMultsAndQs 1")
                    WriteIni(INIFileName, section, key, st)
                    ' Band and mode options are also mirrored into the user file for both
                    ' instances, because that file overrides the INI values on the next load.
                    If setting = "Show Bands Option" Then
                        If userfname <> "" Then
                            WritePrivateProfileString("Settings", "Show Bands Option 1", st, userfname)
                            WritePrivateProfileString("Settings", "Show Bands Option 2", st, userfname)
                        End If
                    End If
                    If setting = "Show Mode Option" Then
                        If userfname <> "" Then
                            WritePrivateProfileString("Settings", "Show Mode Option 1", st, userfname)
                            WritePrivateProfileString("Settings", "Show Mode Option 2", st, userfname)
                        End If
                    End If
                Next

                Dim Height As String = GetPrivateSetting("AvailableMultsAndQs", "Height", "302")
                Dim Width As String = GetPrivateSetting("AvailableMultsAndQs", "Width", "225")
                Dim Left As String = GetPrivateSetting("AvailableMultsAndQs", "Left", "0")
                Dim Top As String = GetPrivateSetting("AvailableMultsAndQs", "Top", "0")
                Dim Open As String = GetPrivateSetting("AvailableMultsAndQs", "IsOpen", "False")
                Dim Win As String = GetPrivateSetting("AvailableMultsAndQs", "WindowState", "0")

                WriteIni(INIFileName, "AvailableMultsAndQs 1", "Height", Height)
                WriteIni(INIFileName, "AvailableMultsAndQs 1", "Width", Width) '225
                WriteIni(INIFileName, "AvailableMultsAndQs 1", "Left", Left)
                WriteIni(INIFileName, "AvailableMultsAndQs 1", "Top", Top)
                WriteIni(INIFileName, "AvailableMultsAndQs 1", "IsOpen", Open)
                WriteIni(INIFileName, "AvailableMultsAndQs 1", "WindowState", Win)
                WriteIni(INIFileName, "AvailableMultsAndQs", "Upgraded", "True")
                ' IsOpen is cleared in the unnumbered section, while the migrated value now lives
                ' under instance 1.
                WriteIni(INIFileName, "AvailableMultsAndQs", "IsOpen", "False")
            End If


            ' Name is passed as the key to GetFontSizeAdjustment and SaveIsWindowOpen, so it must
            ' be set first; instance 2 uses "AvailableMultsAndQs 2".
            Name = "AvailableMultsAndQs " & inst


            ' Restore the form size from ini file
            RestoreFormPosition(Me)
            RestoreFormSize(Me)
            RestoreFormWindowState(Me)


            FontSizer.Value = AppStyles.GetFontSizeAdjustment(Name)

            Call AppStyler_ColorsChanged()

            SaveIsWindowOpen(True, Name)

            Call RepositionTextLayoutPanels()

            ' The mode flags come from ShowModeOption(inst), which holds its final value by this
            ' point.
            Call SetModeFilterVars()
            ' FormClosed decrements this counter and clears the AMQOpen flag.
            NumAMQ += 1
            AMQOpen(inst) = True

            mnu_ShowQsAndMults.Checked = (UCase(GetCYRETECSetting("Show Qs And Mults", "False")) = "TRUE")
            ' The upper-cased string is converted to Boolean implicitly: "TRUE" checks the item,
            ' and the default "False" leaves it unchecked.
            mnu_AdvancedSO2V.Checked = UCase(ReadINI(INIFileName, "AvailableMultsAndQs", "AdvSO2V Option", "False"))
            mnu_So2rFocusFollowsSpot.Checked = UCase(ReadINI(INIFileName, "AvailableMultsAndQs", "IsSO2RFollowSpot Option", "False"))


            ' ColForName matches AspectName without regard to case. If nothing matches, a new
            ' empty OLVColumn is used, so LastSortColumn is never Nothing.
            Dim SortColumnName As String = ReadINI(INIFileName, "AvailableMultsAndQs " & inst, "SortColumnName", "Freq")
            LastSortColumn = ColForName(SortColumnName)
            If LastSortColumn Is Nothing Then LastSortColumn = New OLVColumn

            ' The stored text converts to Boolean; a false value gives descending order, which is
            ' also the default.
            If UCase(ReadINI(INIFileName, "AvailableMultsAndQs " & inst, "SortOrderAscending", "False")) Then
                Sort_Order = SortOrder.Ascending
            Else
                Sort_Order = SortOrder.Descending
            End If

            SortColumnName = ReadINI(INIFileName, "AvailableMultsAndQs " & inst, "SecondarySortColumnName", "Freq")
            LastSecondarySortColumn = ColForName(SortColumnName)
            If LastSecondarySortColumn Is Nothing Then LastSecondarySortColumn = New OLVColumn

            If UCase(ReadINI(INIFileName, "AvailableMultsAndQs " & inst, "SecondarySortOrderAscending", "False")) Then
                SecondarySort_Order = SortOrder.Ascending
            Else
                SecondarySort_Order = SortOrder.Descending
            End If

            ' Values of zero or below are shown as text and positive values show as blank: -3
            ' displays "-3", 5 displays "".
            ColForName("LastHeardRounded").AspectToStringConverter = Function(value As Object)
                                                                         Dim i As Integer = Convert.ToInt32(value)
                                                                         Dim output As String
                                                                         If i <= 0 Then
                                                                             output = i.ToString
                                                                         Else
                                                                             output = ""
                                                                         End If
                                                                         Return output
                                                                     End Function

            IsAdvSO2V = mnu_AdvancedSO2V.Checked
            IsSo2rFollowSpot = mnu_So2rFocusFollowsSpot.Checked
            SetSortColText()

            mnu_EnableRightClickOnSpot.Checked = UCase(ReadINI(INIFileName, "AvailableMultsAndQs " & inst, "EnableRightClickOnSpot Option", "False"))
            Call UpdatePreferredRadioNr_Band()

            ' The counts timer runs only while the summary panel is shown;
            ' mnu_SummaryTableBands_Click restores it by the same rule.
            DisplayCountsTimer.Enabled = IsShowSummaryPanel

            Call SetMultsQsButtonColorText()
            Call SetBandButtonColor()
            Call SetUpOLVMultlist()
            ' Setting the flag just before the explicit Resize call makes that call the first full
            ' layout pass.
            IsFormLoaded = True
            Call AvailableMultsAndQs_Resize(Me, New EventArgs)
            SelectedSpotTimer.Enabled = False
            Call ReShowAll()
            If inst = 2 Then
                'setting up radio 2 so filter the bands modes
                Call RefreshBandsModes1()
            End If
            AddNIMB()
            ' The warnings are appended to the aNIMB area, so AddNIMB must run first.
            If IsSO2R AndAlso IsSpottoRadio() Then
                aNIMB.AppendText("● Warning - Available Window 'Spot to Associated Radio' is set. Use may allow both radios to be on the same band.", ForeColorFor(AppStyles.GridAlternateColor), True)
            End If

            If CountVisibleColumns() > 8 Then aNIMB.AppendText("● More than 8 columns displayed. Right-Click on column titles to show/hide.", ForeColorFor(AppStyles.GridAlternateColor), False)
            ' Takes the first column whose header text contains "Pts" and warns if that column is
            ' visible.
            If MultList.AllColumns.FirstOrDefault(Function(c) c.Text.Contains("Pts")).IsVisible Then aNIMB.AppendText("● Displaying the points column can use a lot of cpu", ForeColorFor(AppStyles.GridAlternateColor), False)
        Catch ex As Exception
            HandleError(ex)
        End Try

        PauseLabel.Visible = False
    End Sub

    ''' <summary>
    ''' Counts the columns in AllColumns whose IsVisible is set; Load uses the count for the
    ''' more-than-8 warning.
    ''' </summary>
    Private Function CountVisibleColumns() As Integer
        Dim output As Integer = 0
        For Each column As OLVColumn In MultList.AllColumns
            If column.IsVisible Then
                output += 1
            End If
        Next
        Return output
    End Function

    ''' <summary>
    ''' Linear search that returns the first column whose AspectName matches ignoring case, or
    ''' Nothing when there is no match.
    ''' </summary>
    Private Function ColForName(aName As String) As OLVColumn
        For Each col As OLVColumn In MultList.AllColumns
            If col.AspectName.ToUpper = aName.ToUpper Then
                Return col
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' ShowModeOption is a bit mask. Each flag is set when its bit is present, but IsModeAll needs
    ''' an exact match with AllModes. A mask holding only the CW and Phone bits sets IsModeCw and
    ''' IsModePhone, and IsModeAll stays False unless AllModes equals that mask.
    ''' </summary>
    Private Sub SetModeFilterVars()
        IsModeAll = (ShowModeOption(inst) = AllModes)
        IsModeCw = (ShowModeOption(inst) And CWMode) <> 0
        IsModePhone = (ShowModeOption(inst) And PhoneMode) <> 0
        IsModeRtty = (ShowModeOption(inst) And RttyMode) <> 0
        IsModePsk = (ShowModeOption(inst) And PskMode) <> 0
        IsModeRadio = (ShowModeOption(inst) And RadioMode) <> 0
        IsModeContest = (ShowModeOption(inst) And ContestMode) <> 0
    End Sub


    ''' <summary>
    ''' Each instance has its own grid-state file in the user system files folder: inst 2 gives
    ''' "AMQ2.ini".
    ''' </summary>
    Private Function GridStateFileName() As String
        Return Path.Combine(FilePathMgr.FolderPathUserSystemFiles, "AMQ" + inst.ToString + ".ini")
    End Function

    ''' <summary>
    ''' Reverses Load. It detaches titleSvc and writes the grid state to this instance's file, then
    ''' saves geometry. It decrements NumAMQ, clears AMQOpen for inst, clears the shared form
    ''' reference and disposes the message area.
    ''' </summary>
    Private Sub AvailableMultsAndQs_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        AppStyler = Nothing
        FocusRadio = Nothing
        NonFocusRadio = Nothing

        titleSvc?.Detach()
        stn = Nothing
        OLVWriteState(GridStateFileName, MultList)

        SaveFormWindowState(Me)
        SaveFormPosition(Me)
        SaveFormSize(Me)

        NumAMQ -= 1
        AMQOpen(inst) = False
        stn_Shutdown()

        AvailableMultsAndQsForm = Nothing

        If aNIMB IsNot Nothing Then aNIMB.Dispose()
    End Sub

    ''' <summary>
    ''' Layout pass that returns at once while the form is minimized or before Load has set
    ''' IsFormLoaded. Otherwise it resets fonts, hides the buttons and summary table, rebuilds the
    ''' table and lets PositionMultList place and reveal everything. The Finally block deactivates
    ''' titleSvc and resumes layout even on those early exits.
    ''' </summary>
    Private Sub AvailableMultsAndQs_Resize(eventSender As Object, eventArgs As EventArgs)
        Dim numbandlabels As Integer

        Try

            If WindowState = FormWindowState.Minimized Then
                Exit Sub
            End If

            If IsFormLoaded = False Then
                Exit Sub
            End If

            ' UBound gives the last index, so labels indexed 0 to 5 give 5 + 2 = 7 rows, one more
            ' than the six labels.
            numbandlabels = UBound(LabelBands) + 2

            If IsFormLoaded Then
                MultList.Font = AppStyler.AdjustedFont(Name, AppStyles.SmallFont)
                overlay.Font = baseFont
                MultsQsButton.Font = baseFont
                BandModeButton.Font = baseFont
                FontSizer.Value = AppStyles.GetFontSizeAdjustment(Name)
            End If

            MultsQsButton.Top = Padding.Top
            MultsQsButton.Left = Padding.Left

            BandModeButton.Top = Padding.Top


            ' These are shown again by ShowSumTblAndButtons from PositionMultList, once positions
            ' are set.
            MultsQsButton.Visible = False
            BandModeButton.Visible = False

            If SumTbl IsNot Nothing Then
                SumTbl.Visible = False
                ' Every row gets the small font height plus 4 pixels, and the table height is that
                ' times numbandlabels: a 13-pixel font and 7 rows give 17 * 7 = 119.
                For i As Integer = 0 To SumTbl.ColumnCount - 1
                    For Each c As RowStyle In SumTbl.RowStyles
                        c.Height = CSng(AppStyles.SmallFont.Height + 4)
                    Next
                Next

                SumTbl.Height = (AppStyles.SmallFont.Height + 4) * numbandlabels
            End If

            ' The table was hidden just above, so BuildSumTable runs on every layout pass that
            ' reaches here.
            If SumTbl.Visible = False Then
                Call BuildSumTable()
            End If


            RepositionTextLayoutPanels()

            ' The font sizer sits just above the list, 2 pixels in from the right edge.
            FontSizer.Top = MultList.Top - FontSizer.Height
            FontSizer.Left = Width - FontSizer.Width - 2
            FontSizer.BringToFront()

            Call PositionMultList()

            MultList.Width = ClientSize.Width - (2 * MultList.Left)
            ' Re-selecting the spot keeps it highlighted after the list geometry changes.
            If IsASpotSelected() Then
                IgnoreSpotTimer = False
                RestoreSelectedSpot()
            End If

            ' The pause label is centred horizontally and straddles the list's top edge, then
            ' stays hidden until it is needed.
            PauseLabel.Top = CInt(MultList.Top - (PauseLabel.Height / 2))
            PauseLabel.Left = CInt((Width / 2) - (PauseLabel.Width / 2))
            PauseLabel.Font = AppStyler.SmallFont
            PauseLabel.BringToFront()
            PauseLabel.Visible = False

        Catch ex As Exception
            HandleError(ex)
        Finally
            If titleSvc IsNot Nothing Then titleSvc.SetActive(False)
            Me.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Used when buttons and table share the top row. The current MultsQs text decides which
    ''' wording to use, so the Qs state is kept.
    ''' </summary>
    Private Sub TwoLinelabels()
        BandModeButton.Text = "Bands" + vbNewLine + "Modes"
        If MultsQsButton.Text.Contains("Qs") Then
            MultsQsButton.Text = "Mults" + vbNewLine + "Qs"
        Else
            MultsQsButton.Text = "Mults" + vbNewLine + "only"
        End If
        Call FixButtonSizes(True)
    End Sub

    Private Sub OneLineLabels()
        ' "&&" shows a literal ampersand, because a single & in button text marks a mnemonic.
        BandModeButton.Text = "Bands && Modes"
        BandModeButton.UseCompatibleTextRendering = True
        If MultsQsButton.Text.Contains("Qs") Then
            MultsQsButton.Text = "Mults && Qs"
        Else
            MultsQsButton.Text = "Mults"
        End If
        Call FixButtonSizes(False)
    End Sub
    ''' <summary>
    ''' Buttons are sized from the measured text plus 8 by 10 pixels and anchored 4 pixels from the
    ''' right edge. Without the summary panel they shift left by the font sizer's width to keep
    ''' clear of it. MultsQsButton copies the size so the two match.
    ''' </summary>
    Private Sub FixButtonSizes(IsTwoLine As Boolean)
        BandModeButton.Font = baseFont
        MultsQsButton.Font = baseFont

        BandModeButton.Width = TextRenderer.MeasureText(BandModeButton.Text, BandModeButton.Font).Width + 8
        BandModeButton.Height = TextRenderer.MeasureText(BandModeButton.Text, BandModeButton.Font).Height + 10
        BandModeButton.Left = Width - BandModeButton.Width - 4
        If IsShowSummaryPanel = False Then
            BandModeButton.Left -= FontSizer.Width
        End If
        MultsQsButton.Height = BandModeButton.Height
        MultsQsButton.Width = BandModeButton.Width
    End Sub

    Private Sub ShowSumTblAndButtons()
        MultsQsButton.Visible = True
        BandModeButton.Visible = True
        If IsShowSummaryPanel Then SumTbl.Visible = True
        MultList.Visible = True
    End Sub

    ''' <summary>
    ''' Without the summary panel, the list sits 10 pixels below the buttons. With the panel, the
    ''' table goes on the top row with two-line labels if the buttons and table fit across the form,
    ''' and below the buttons otherwise. The list then fills the rest of the height less 5 pixels,
    ''' inset by titleSvc.GripSize on each side.
    ''' </summary>
    Private Sub PositionMultList()
        Static wasShowSummaryPanel As Boolean = False

        If IsFormLoaded Then
            FontSizer.Visible = IsShowFontSizers
            ShowSumTblAndButtons()
        End If

        If IsShowSummaryPanel = False OrElse SumTbl Is Nothing Then
            Call OneLineLabels()
            MultList.Top = BandModeButton.Top + BandModeButton.Height + 10
            Exit Sub
        End If

        Try
            ' Two buttons 60 pixels wide and a 90-pixel table total 210, which is under a width of
            ' 225, so everything goes on one row.
            If BandModeButton.Width + MultsQsButton.Width + SumTbl.Width < Width AndAlso IsShowSummaryPanel Then
                'want to display all on one line
                SumTbl.Top = Padding.Top
                Call TwoLinelabels()
            Else
                SumTbl.Top = BandModeButton.Height + Padding.Top
                Call OneLineLabels()
            End If

            MultList.Visible = True
            MultList.Top = SumTbl.Top + SumTbl.Height + 15
            MultList.Height = ClientSize.Height - MultList.Top - 5
            MultList.Left = titleSvc.GripSize
            MultList.Width = Width - 2 * titleSvc.GripSize
            SumTbl.BringToFront()

        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub

    ' The last key sent is kept until a key is released, so the auto-repeat of a held key is
    ' dropped.
    Private _lastKey As Keys

    Private Sub ResetLastKeyOnKeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        _lastKey = Keys.None
    End Sub

    ''' <summary>
    ''' Send the ESM/CQ Repeat key commands to the Focused Radio 
    ''' </summary>
    Private Sub AvailableMultsAndQs_KeyDown(eventSender As Object, eventArgs As KeyEventArgs)

        ''test for ESM [alt C] or CQ Repeat [ctrl B]
        If (eventArgs.Control AndAlso eventArgs.KeyCode = Keys.B) OrElse (eventArgs.Alt AndAlso eventArgs.KeyCode = Keys.C) Then

            ' Nothing is sent until the focus window can accept invoked calls.
            If Not Station.FocusWindow.IsReadyToProcessInvokeCalls Then Exit Sub

            'ignore only a "Control", "Alt" or "Shift key press
            Select Case eventArgs.KeyCode
                Case Keys.LControlKey, Keys.RControlKey, Keys.ControlKey, Keys.LMenu, Keys.RMenu, Keys.Menu, Keys.LShiftKey, Keys.RShiftKey, Keys.ShiftKey
                    Exit Sub
            End Select

            'ignore a series of the same keypress
            If _lastKey = eventArgs.KeyCode Then Exit Sub
            _lastKey = eventArgs.KeyCode

            ' BeginInvoke queues the send on the focus window's thread without waiting. The text
            ' is the form name plus the key, for example "AvailableMultsAndQs 1 KeyDown =B".
            Station.FocusWindow.BeginInvoke(Sub() Station.FocusWindow.SendMeToRadio(Me.Name & " " & "KeyDown =" & eventArgs.KeyCode.ToString))

        End If

    End Sub

    Private Sub AvailableMultsAndQs_Move(sender As Object, e As EventArgs)
        ' Snapping is skipped during Load, while the saved position is being restored, because
        ' IsFormLoaded is still False then.
        If IsFormLoaded Then SnapWindowToScreen(Me)
    End Sub

    ''' <summary>
    ''' A left click returns focus to the main window. Any other button first disables the
    ''' blacklist, rotor and delete items and resets their text, then runs MenuConfig and opens the
    ''' menu at the cursor.
    ''' </summary>
    Private Sub MeMouseDown(sender As Object, eventArgs As MouseEventArgs)
        If eventArgs.Button = MouseButtons.Left Then
            SetFocusMainInvoker()
        Else
            mnu_BlacklistCall.Enabled = False
            mnu_BlacklistSpotter.Enabled = False
            mnu_BlacklistCall.Text = "Blacklist callsign"
            mnu_BlacklistSpotter.Text = "Blacklist spotter"
            mnu_TurnRotor.Enabled = False
            MenuConfig()
            mnu_DeleteSpot.Enabled = False

            Menu1.Show(Cursor.Position)
        End If
    End Sub

    Private Sub mnu_SummaryTableBands_Click(sender As Object, e As EventArgs)

        ' Runs with layout suspended, and holds off the flags and the counts timer while the
        ' dialog is open. The band option is read before the dialog and written back after it,
        ' keyed by contest name, sub-type and GetAvlSumTabString, and then the buttons and panels
        ' are redrawn.
        DoWhileSuspendLayout(Me,
            Sub()
                IsChangingBandSelection = True
                DisplayCountsTimer.Enabled = False
                IsResetRadios = True
                BandPanelWindowSetting = Net.DBSupport.GetBandOption(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType, GetAvlSumTabString())
                BandButtonSelectionDialog.ShowDialog()

                Net.DBSupport.SetBandOption(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType, GetAvlSumTabString(), BandPanelWindowSetting)
                RedrawButtonsAndTextBoxes()
                RepositionTextLayoutPanels()
                SetFocusMainInvoker()

                IsChangingBandSelection = False
                DisplayCountsTimer.Enabled = IsShowSummaryPanel
            End Sub
        )

    End Sub

    Private Sub Menu1_Opening(sender As Object, e As CancelEventArgs) Handles Menu1.Opening

        ' QSY-to-top is offered only while the list is sorted by time descending.
        If IsDescendingTimeSort() = True Then
            mnu_QSYToTop.Enabled = True
        Else
            mnu_QSYToTop.Enabled = False
        End If

        ' CancelMenuOpen suppresses exactly one opening and is then cleared.
        If CancelMenuOpen Then
            e.Cancel = True
            CancelMenuOpen = False
        End If

    End Sub

    Private Sub mnu_SetBands_Click(sender As Object, e As EventArgs)
        SetBandsModes()
    End Sub


End Class
End Namespace
