' Handles the menu commands of the available mults and Qs window, keeps its caption in step with
' the SO2V/SO2R mode flags, and builds per-band summary counts. Most menu toggles flip a checked
' state, mirror it in a global flag in AlleRelCommon, save it to the INI file or settings, then
' return focus to the main window through SetFocusMainInvoker. Counting works one band at a time.
' UpdateDisplayCounts picks the band at countBandIndex, gathers that band's spots and passes them
' to ThreadedCount on a background task. The task counts distinct multipliers and workable Qs, and
' UpdateCountsInvoke posts the result back to the UI thread for ShowCounts.
Imports AlleRel.Net.LogStream
Imports BrightIdeasSoftware
Imports BrightIdeasSoftware.OLVColumn

Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    'I Need to know which AvailableMultsAndGs windows is which

    Private countBandIndex As Integer, zeroCountsShown As Boolean

    ''' <summary>
    ''' Looks through the open forms for the first one whose Name contains "BandSelectionDialog 1"
    ''' and refreshes its mode selections on that form's own thread through Invoke. It does nothing
    ''' unless IsAMQReadyToProcessInvokeCalls returns True.
    ''' </summary>
    Private Sub RefreshBandsModes1()
        If IsAMQReadyToProcessInvokeCalls() = True Then
            For Each openForm As Form In Application.OpenForms
                If openForm.Name.Contains("BandSelectionDialog 1") Then
                    Dim bds As Object = CType(openForm, BandSelectionDialog)
                    bds.Invoke(Sub() bds.RefreshAllModeSelections())
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Works as a toggle. If the dialog is open, it is closed, focus goes back to the main window
    ''' and the reference is cleared. Otherwise a new dialog is created for this instance and shown,
    ''' and mbd is reloaded.
    ''' </summary>
    Private Sub SetBandsModes()
        If Not MyBandsMode Is Nothing AndAlso Not MyBandsMode.IsDisposed Then
            MyBandsMode.CloseMe()
            SetFocusMainInvoker()
            MyBandsMode = Nothing
            Exit Sub
        End If
        MyBandsMode = New BandSelectionDialog(inst)
        MyBandsMode.Show()
        MyBandsMode.callingAMQ = Me
        mbd = AlleRelCommon.MultBandDisplay(inst)
    End Sub

    ''' <summary>
    ''' The steps run in order so that ReShowAll redraws with the refreshed band display, mode
    ''' filter and preferred radio band.
    ''' </summary>
    Public Sub Redisplay()
        StopPause()
        mbd = AlleRelCommon.MultBandDisplay(inst)
        SetModeFilterVars()
        UpdatePreferredRadioNr_Band()
        ReShowAll()
    End Sub

    ''' <summary>
    ''' Flips advanced SO2V control and saves it under the shared "AvailableMultsAndQs" section, so
    ''' the value is not kept per window instance. The caption is rebuilt so its VFO suffix matches
    ''' the new flag.
    ''' </summary>
    Public Sub mnu_AdvancedSO2V_Click(eventSender As Object, eventArgs As EventArgs)

        mnu_AdvancedSO2V.Checked = Not mnu_AdvancedSO2V.Checked
        AlleRelCommon.IsAdvSO2V = mnu_AdvancedSO2V.Checked
        Text = SetCaptionEnding(Text)
        SharedCode.WriteIni(CommonWithPost.INIFileName, "AvailableMultsAndQs", "AdvSO2V Option", AlleRelCommon.IsAdvSO2V)
        SetFocusMainInvoker()
    End Sub

    ''' <summary>
    ''' Same toggle pattern as the advanced SO2V option, here for the SO2R focus-follows-spot flag.
    ''' The flag also lives in the shared INI section.
    ''' </summary>
    Public Sub mnu_So2rFocusFollowsSpot_Click(eventSender As Object, eventArgs As EventArgs)

        mnu_So2rFocusFollowsSpot.Checked = Not mnu_So2rFocusFollowsSpot.Checked
        AlleRelCommon.IsSo2rFollowSpot = mnu_So2rFocusFollowsSpot.Checked
        Text = SetCaptionEnding(Text)
        SharedCode.WriteIni(CommonWithPost.INIFileName, "AvailableMultsAndQs", "IsSO2RFollowSpot Option", AlleRelCommon.IsSo2rFollowSpot)
        SetFocusMainInvoker()
    End Sub
    ''' <summary>
    ''' Cuts the caption just past the first " Qs", matched case-insensitively, then adds a suffix
    ''' chosen by the SO2V/SO2R flags. Captions of three characters or fewer come back unchanged.
    ''' </summary>
    Private Function SetCaptionEnding(startString As String) As String
        Dim s1 As String = ""
        Dim s2 As String

        s2 = startString
        If AlleRelCommon.IsSO2V Then
            ' Example: for "ab Qs x", InStr gives 3 and Left keeps 6 characters, "ab Qs ". That is
            ' the " Qs" plus the one character after it, so older suffixes are dropped before the
            ' new one is added.
            If Len(startString) > 3 Then s1 = Strings.Left(startString, InStr(1, startString, " Qs", CompareMethod.Text) + 3)
            If Len(s1) >= 3 Then
                If AlleRelCommon.IsAdvSO2V Then
                    s2 = s1 + "  (Advanced VFO Control)"
                Else
                    s2 = s1 + "  (Basic VFO Control)"
                End If
            End If
        ElseIf AlleRelCommon.IsSO2R Then
            If Len(startString) > 3 Then s1 = Strings.Left(startString, InStr(1, startString, " Qs", CompareMethod.Text) + 3)
            If Len(s1) >= 3 Then
                If AlleRelCommon.IsSo2rFollowSpot Then
                    s2 = s1 + "  (Focus Follows Spot)"
                Else
                    s2 = s1 + "  (No Spot Focus Change)"
                End If
            End If
        Else
            If Len(startString) > 3 Then s1 = Strings.Left(startString, InStr(1, startString, " Qs", CompareMethod.Text) + 3)
            If Len(s1) >= 3 Then
                s2 = s1
            End If
        End If
        Return s2
    End Function

    Private Sub mnu_Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        AlleRelCommon.ShowHelp(6)
    End Sub

    ''' <summary>
    ''' Reads the menu item's current Checked state instead of flipping it. All of the relayout runs
    ''' inside DoWhileSuspendLayout, so the window redraws only once.
    ''' </summary>
    Public Sub mnu_ShowSummaryPanel_Click(eventSender As Object, eventArgs As EventArgs)
        SharedCode.DoWhileSuspendLayout(Me, Sub()
                                                IsShowSummaryPanel = mnu_ShowSummaryPanel.Checked
                                                CommonWithPost.SaveCYRETECSetting("ShowSummaryPanel", IsShowSummaryPanel)
                                                RedoWindow()
                                            End Sub)
    End Sub

    Private Sub RedoWindow()
        RedrawButtonsAndTextBoxes()
        RepositionTextLayoutPanels()
        ' The counts timer runs only while the summary panel is shown. UpdateDisplayCounts also
        ' re-enables the timer from this same flag.
        DisplayCountsTimer.Enabled = IsShowSummaryPanel
        AppStyler_ColorsChanged()
        PositionMultList()
        ''Hack to get this to redraw consistently when maximized
        Me.Width = Me.Width + 1
        Me.Width = Me.Width - 1
    End Sub

    Private Sub AvailableMultsAndQs_Click(eventSender As Object, eventArgs As MouseEventArgs)

    End Sub

    Private Sub AvailableMultsAndQs_DoubleClick(eventSender As Object, eventArgs As EventArgs)

    End Sub

    ''' <summary>
    ''' Needs a selected spot. The call is blacklisted in the database and sent on to the multi-op
    ''' manager when one exists. The spot is then deleted and the call stored for SCP with a padded
    ''' marker.
    ''' </summary>
    Public Sub mnu_BlacklistCall_Click(eventSender As Object, eventArgs As EventArgs)
        Try
            If IsASpotSelected() = False Then
                Exit Sub
            End If

            Dim ps As PacketSpot = DirectCast(MultList.SelectedObject, PacketSpot)

            DBSupport.BlackListCall(ps.CallSign)
            If Not AlleRelCommon.IsNotObject(AlleRelCommon.MultiOpMgr) Then AlleRelCommon.MultiOpMgr.SendBlacklist(ps.CallSign)
            AlleRelCommon.PacketManager.DeleteSpot(ps)
            AlleRelCommon.Station.RaiseStoreCallsignForSCP(ps.CallSign, Space(27) & ") B ")
            SetFocusMainInvoker()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Blacklists the spotter of the selected spot, not the spotted call, and then removes the
    ''' spot.
    ''' </summary>
    Public Sub mnu_BlacklistSpotter_Click(eventSender As Object, eventArgs As EventArgs)
        Try
            If IsASpotSelected() = False Then
                Exit Sub
            End If

            Dim ps As PacketSpot = DirectCast(MultList.SelectedObject, PacketSpot)

            Dim thisCall As String = ps.CallSign
            Dim spotter As String = ps.Spotter

            ' Any suffix from the first hyphen on is removed, so a spotter "ABC-2" is blacklisted
            ' as "ABC".
            If InStr(ps.Spotter, "-") > 0 Then
                spotter = Strings.Left(spotter, InStr(spotter, "-") - 1)
            End If
            DBSupport.BlackListSpotter(spotter)
            AlleRelCommon.PacketManager.DeleteSpot(ps)
            SetFocusMainInvoker()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Public Sub mnu_EnableRightClickOnSpot_Click(eventSender As Object, eventArgs As EventArgs)

        mnu_EnableRightClickOnSpot.Checked = Not mnu_EnableRightClickOnSpot.Checked
        ' Unlike the SO2V/SO2R options, this setting is saved under a section that includes the
        ' instance number, so each window keeps its own value.
        SharedCode.WriteIni(CommonWithPost.INIFileName, "AvailableMultsAndQs " & CStr(inst), "EnableRightClickOnSpot Option", mnu_EnableRightClickOnSpot.Checked)
        SetFocusMainInvoker()
    End Sub

    ''' <summary>
    ''' Acts on SpotToDelete, not on the list selection. A failed delete is reported with the spot's
    ''' description, but the refresh still runs: pause is stopped, spots are processed at once by
    ''' calling the timer handler, and then the list is sorted and redrawn.
    ''' </summary>
    Public Sub mnu_DeleteSpot_Click(eventSender As Object, eventArgs As EventArgs)
        If Not IsNothing(SpotToDelete) Then
            Try
                AlleRelCommon.PacketManager.DeleteSpot(SpotToDelete)
            Catch ex As Exception
                HandleError(ex, "", SpotToDelete.FullDescription(), "")
            End Try
            StopPause()
            ProcessSpotsTimer_Tick(Me, New System.EventArgs)
            SortPacketSpots()
            ReShowAll()
            SetFocusMainInvoker()
        End If
    End Sub

    ''' <summary>
    ''' After the toggle, any selected spot is restored. IgnoreSpotTimer is cleared first.
    ''' </summary>
    Public Sub mnu_ShowQsAndMults_Click(eventSender As Object, eventArgs As EventArgs)
        ShowQsMults()
        If IsASpotSelected() Then
            IgnoreSpotTimer = False
            RestoreSelectedSpot(False)
        End If
        SetFocusMainInvoker()
    End Sub
    ''' <summary>
    ''' Flips the option, saves it, redraws the list and then updates the button so it matches the
    ''' new state.
    ''' </summary>
    Private Sub ShowQsMults()


        mnu_ShowQsAndMults.Checked = Not mnu_ShowQsAndMults.Checked
        CommonWithPost.SaveCYRETECSetting("Show Qs And Mults", mnu_ShowQsAndMults.Checked)
        ReShowAll()
        SetMultsQsButtonColorText()

    End Sub
    ''' <summary>
    ''' Only the options that fit the current radio mode are enabled. An option that does not apply
    ''' is forced off, and for SO2V/SO2R that off value is also saved. When it does apply, the menu
    ''' takes its state from the global flag. The caption is rebuilt last so it reflects these
    ''' flags.
    ''' </summary>
    Private Sub MenuConfig()
        mnu_AdvancedSO2V.Enabled = AlleRelCommon.IsSO2V
        mnu_So2rFocusFollowsSpot.Enabled = AlleRelCommon.IsSO2R
        mnu_EnableRightClickOnSpot.Enabled = Not AlleRelCommon.IsSO1V


        If Not AlleRelCommon.IsSO2R Then
            mnu_So2rFocusFollowsSpot.Checked = False
            AlleRelCommon.IsSo2rFollowSpot = mnu_So2rFocusFollowsSpot.Checked
            SharedCode.WriteIni(CommonWithPost.INIFileName, "AvailableMultsAndQs", "IsSO2RFollowSpot Option", AlleRelCommon.IsSo2rFollowSpot)
        Else
            mnu_So2rFocusFollowsSpot.Checked = AlleRelCommon.IsSo2rFollowSpot
        End If

        If Not AlleRelCommon.IsSO2V Then
            mnu_AdvancedSO2V.Checked = False
            AlleRelCommon.IsAdvSO2V = mnu_AdvancedSO2V.Checked
            SharedCode.WriteIni(CommonWithPost.INIFileName, "AvailableMultsAndQs", "AdvSO2V Option", AlleRelCommon.IsAdvSO2V)
        Else
            mnu_AdvancedSO2V.Checked = AlleRelCommon.IsAdvSO2V
        End If

        If AlleRelCommon.IsSO1V Then mnu_EnableRightClickOnSpot.Checked = False

        Text = SetCaptionEnding(Text)

    End Sub

    ''' <summary>
    ''' Uses the focused list item. If there is no focused item, the exception is caught and
    ''' reported with no spot description, because ps is still Nothing.
    ''' </summary>
    Public Sub mnu_TurnRotor_Click(eventSender As Object, eventArgs As EventArgs)
        Dim ps As PacketSpot = Nothing
        Try
            If MultList.FocusedItem.Index < 0 Then Exit Sub
            ps = DirectCast(MultList.Objects(MultList.FocusedItem.Index), PacketSpot)
            ' The bearing is formatted to three digits, so 45 is sent as "GA:045". The command
            ' always goes to the left radio's number.
            AlleRelCommon.RotorCommand(EntryWindow.RotorInterface, "", "GA:" & Format(ps.Bearing, "000"), AlleRelCommon.Station.leftRadio.RadioNr)
            SetFocusMainInvoker()
        Catch ex As Exception
            If ps Is Nothing Then
                HandleError(ex, "", "", "")
            Else
                HandleError(ex, "", ps.FullDescription(), "")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The summary table is hidden while the font changes and the form resizes, then shown again.
    ''' All of this runs inside suspended layout.
    ''' </summary>
    Private Sub FontSizer_ValueChanged(sender As Object, e As System.EventArgs)
        Me.SuspendLayout()
        If Not Me.SumTbl Is Nothing Then Me.SumTbl.Visible = False
        Call AlleRelCommon.AppStyles.SetAdjustedFont(Me.Name, CInt(FontSizer.Value))
        Call AvailableMultsAndQs_Resize(Me, New EventArgs)
        If Not Me.SumTbl Is Nothing Then Me.SumTbl.Visible = True
        SetFocusMainInvoker()
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Picks the spot field that matches the multiplier name and adds it to the set. Because the
    ''' target is a HashSet, repeated values count once. An unknown name adds nothing and returns
    ''' False. When IsByMode is set, the mode is appended, so country "DL" on CW and on SSB gives
    ''' two keys, "DL CW" and "DL SSB".
    ''' </summary>
    Private Function AddAMultToTable(ByVal aTable As HashSet(Of String), ByRef multname As String, ByRef ps As PacketSpot, ByRef IsByMode As Boolean) As Boolean
        Dim ReturnBool As Boolean = False
        Dim key As String
        With ps
            Select Case multname
                Case "CountryPrefix", "NA"
                    key = .CountryPrefix
                Case "ZN"
                    key = .ZN
                Case "GridSquare"
                    key = .GridSquare
                Case "Sect", "StateProvince"
                    key = .Sect
                Case "Exchange1"
                    key = .Exchange1
                Case "IARU"
                    ' IARU keys join zone and section, so zone 8 with section "HQ" gives the key
                    ' "8 HQ".
                    key = .ZN & " " & .Sect
                Case "WPXPrefix"
                    key = .WPXPrefix
                Case "MiscText"
                    key = .MiscText
                Case "Continent"
                    key = .Continent
                Case "Comment"
                    key = .Comment
                Case "Callsign"
                    key = .CallSign
                Case Else
                    Exit Function
            End Select
            If IsByMode Then key = key & " " & .Mode
            ReturnBool = True
            aTable.Add(key)
        End With

        Return ReturnBool

    End Function

    ''' <summary>
    ''' Counts one band per call, stepping countBandIndex round-robin through LabelBands. It does
    ''' nothing while DisplayCountsTimer is enabled. The synchronous exits re-enable it according
    ''' to IsShowSummaryPanel.
    ''' </summary>
    Private Sub UpdateDisplayCounts()
        Dim BandStart As Single
        Dim ctrl As Object
        Dim idx As Short = 0
        ' While the band selection is changing, the index goes back to the first band. The timer
        ' is left as it is.
        If IsChangingBandSelection Then
            countBandIndex = 0
            Exit Sub
        End If
        Dim ShowText As String
        Try
            Dim BandSpots As Object
            If DisplayCountsTimer.Enabled Then
                Exit Sub
            End If
            ' With no packet manager or no summary table there is nothing to count, so only the
            ' timer state is restored.
            If AlleRelCommon.IsNotObject(AlleRelCommon.PacketManager) OrElse IsNothing(SumTbl) Then
                DisplayCountsTimer.Enabled = IsShowSummaryPanel
                Exit Sub
            End If
            If AlleRelCommon.PacketManager.count = 0 Then
                ' zeroCountsShown latches, so the zeroing and caption rewrite run once per stretch with
                ' no spots. It is cleared below as soon as spots exist again.
                If Not zeroCountsShown Then
                    zeroCountsShown = True
                    For idx = 0 To UBound(LabelBands, 1)
                        If idx <= UBound(Mults, 1) Then Mults(idx) = 0
                        If idx <= UBound(Qs, 1) Then Qs(idx) = 0
                        If idx <= UBound(TotalQsPerBand, 1) Then TotalQsPerBand(idx) = 0
                    Next
                    ShowText = "Available Radio " & CStr(inst) & "  - 0 Mults 0 Qs"
                    ShowText = SetCaptionEnding(ShowText)
                    Text = ShowText & " of " & CStr(AlleRelCommon.PacketManager.count) & " total spots"
                    For Each ctrl In SumTbl.Controls
                        If Len(ctrl.tag) > 0 AndAlso ctrl.Name <> "Band" Then
                            ctrl.text = "0"
                        End If
                    Next
                End If
                DisplayCountsTimer.Enabled = IsShowSummaryPanel
                Exit Sub
            End If
            zeroCountsShown = False
            ' When the band list has changed size, all three count arrays follow it. Only the
            ' Mults bound is checked. Preserve keeps the counts already held.
            If UBound(LabelBands, 1) <> UBound(Mults, 1) Then
                ReDim Preserve Mults(UBound(LabelBands, 1))
                ReDim Preserve Qs(UBound(LabelBands, 1))
                ReDim Preserve TotalQsPerBand(UBound(LabelBands, 1))
            End If
            ' Wraps to the first band after the last one.
            If countBandIndex > UBound(LabelBands, 1) Then countBandIndex = 0
            ' Each band row in SumTbl is taken as four controls, and the band at countBandIndex is
            ' counted only if the table has room for it. For example, 20 controls give 5 rows:
            ' countBandIndex = 3 passes (5 > 5 is false), but countBandIndex = 4 exits (6 > 5).
            If countBandIndex + 2 > SumTbl.Controls.Count / 4 Then Exit Sub
            ' The band's tag, scaled by 1000, is the lower bound of the spot query. BandTop of
            ' that same value gives the upper bound. The band's stored counts are cleared before
            ' it is recounted.
            BandStart = LabelTags(countBandIndex)
            Mults(countBandIndex) = 0
            Qs(countBandIndex) = 0
            TotalQsPerBand(countBandIndex) = 0
            BandSpots = AlleRelCommon.PacketManager.GetAllSpotsForFrequencyRange(BandStart * 1000.0, AlleRelCommon.BandTop(BandStart * 1000.0, ""), Nothing)
            ' An empty band is shown as zeros right away, with no background task.
            If BandSpots.Count = 0 Then
                ShowCounts(BandStart, 0, 0, 0)
                countBandIndex += 1
                DisplayCountsTimer.Enabled = IsShowSummaryPanel
                Exit Sub
            End If
            ' Counting runs off the UI thread, and the result comes back through
            ' UpdateCountsInvoke. countBandIndex advances now, without waiting for the task.
            Task.Run(Sub() ThreadedCount(BandSpots))
            countBandIndex += 1
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a background task. The locals Mults and TotalQsPerBand hide the class arrays of the
    ''' same name. Only spots on the first spot's band are counted. During shutdown it exits without
    ''' reporting anything.
    ''' </summary>
    Private Sub ThreadedCount(ByVal SpotList As List(Of PacketSpot))

        Dim Mults As Integer = 0
        Dim BandQs As Integer = 0, TotalQsPerBand As Integer = 0
        Dim multPerArg As Short
        Try
            ' An empty list reports band 0 with all counts at zero.
            If SpotList.Count = 0 Then
                UpdateCountsInvoke(0, Mults, BandQs, TotalQsPerBand)
                Exit Sub
            End If
            Dim bandfromdb As Single = AlleRelCommon.BandFor(SpotList.Item(0).Freq)
            Dim mult1 As String, mult2 As String, mult3 As String
            Dim mults1 As HashSet(Of String), mult2s As HashSet(Of String), mult3s As HashSet(Of String)
            Dim modecat As String, IsModeMatch As Boolean
            Dim IsDisplayMode As Boolean
            Dim curStation As StationClass
            Dim MultipliersArePerMode As Boolean

            curStation = AlleRelCommon.Station
            mult1 = curStation.CurrentContest.Multiplier1Name
            mult2 = curStation.CurrentContest.Multiplier2Name
            mult3 = curStation.CurrentContest.Multiplier3Name
            ' Multipliers count per mode when the contest reports Oncepermode or
            ' OncePerBandAndMode. multPerArg is never assigned, so IsMultPer always receives 0.
            MultipliersArePerMode = curStation.CurrentContest.IsMultPer(multPerArg) = IContest.MultPer.Oncepermode OrElse curStation.CurrentContest.IsMultPer(multPerArg) = IContest.MultPer.OncePerBandAndMode
            modecat = curStation.CurrentContestInstance.ModeCategory
            ' Contest data is read into locals once, before the loop. The active radio's mode is
            ' still read from the station for each spot.
            curStation = Nothing

            mults1 = New HashSet(Of String)
            mult2s = New HashSet(Of String)
            mult3s = New HashSet(Of String)

            For Each ps As PacketSpot In SpotList
                If CWIFMain.IsShuttingDown Then Exit Sub
                With ps
                    ' Counting stops at the first spot whose band differs from the first spot's
                    ' band.
                    If .Band <> bandfromdb Then Exit For
                    IsModeMatch = IsDisplayableMode(.CachedMode, modecat, AlleRelCommon.Station.ActiveRadio.Mode)
                    ' Only non-CQ multiplier spots in a displayable cached mode add multiplier
                    ' keys.
                    If IsModeMatch AndAlso .IsMult AndAlso Not .IsCQ Then
                        If .IsMult1 Then AddAMultToTable(mults1, mult1, ps, MultipliersArePerMode)
                        If .IsMult2 Then AddAMultToTable(mult2s, mult2, ps, MultipliersArePerMode)
                        If .IsMult3 Then AddAMultToTable(mult3s, mult3, ps, MultipliersArePerMode)
                    End If

                    ' Qs leave out CQ, bust and own-call spots. A Q must also match the display
                    ' mode, be workable and not be a dupe. With the contest-modes-only filter on,
                    ' it must also be the proper mode.
                    If Not .IsCQ AndAlso Not .IsBust AndAlso Not .IsMyCall Then
                        If IsModeMatch Then
                            IsDisplayMode = IsDisplayableMode(.Mode, modecat, AlleRelCommon.Station.ActiveRadio.Mode)
                            If Not .IsDupe AndAlso .IsWorkable = True Then

                                If AlleRelCommon.SpottingFilter.IsContestModesOnly = False Then
                                    If IsDisplayMode Then
                                        BandQs = BandQs + 1
                                    End If
                                Else
                                    AlleRelCommon.ReleaseControl("NotCW", False)
                                    If .IsProperMode Then
                                        If IsDisplayMode Then BandQs = BandQs + 1
                                    End If
                                End If
                            End If
                            ' The total counts every displayable spot, including dupes and
                            ' unworkable ones, so it is never less than BandQs.
                            If IsDisplayMode Then TotalQsPerBand += 1
                        End If
                    End If
                End With
            Next
            AlleRelCommon.ReleaseControl("NotCW", False)
            ' The multiplier total adds the distinct keys of the three sets, so 4, 2 and 0 give 6.
            Mults = mults1.Count + mult2s.Count + mult3s.Count
            UpdateCountsInvoke(bandfromdb, Mults, BandQs, TotalQsPerBand)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            SpotList = Nothing
        End Try
    End Sub

    Delegate Sub ShowCount(BandForUpdateFreq As Single, Mults As Integer, Qs As Integer, BandQs As Integer)
    ''' <summary>
    ''' Uses BeginInvoke, so the background task posts to the UI thread and does not wait for
    ''' ShowCounts. ThreadedCount's workable count arrives as Qs, and its display total arrives as
    ''' BandQs. Nothing is posted during shutdown.
    ''' </summary>
    Friend Sub UpdateCountsInvoke(ByVal BandForUpdateFreq As Single, ByVal Mults As Integer, ByVal Qs As Integer, ByVal BandQs As Integer)
        If CWIFMain.IsShuttingDown Then Exit Sub
        Dim ShowCountsHandle As New ShowCount(AddressOf ShowCounts)
        Me.BeginInvoke(ShowCountsHandle, New Object() {BandForUpdateFreq, Mults, Qs, BandQs})
    End Sub

End Class
End Namespace
