' Handles clicks on a list of multiplier and QSO spots, sends the clicked spot to a radio chosen
' by operating mode (SO2R, SO2V or a single radio), and rebuilds that list from PacketManager's
' collection through a filter. ps_SaveSelectedSpot is the remembered selection shared by every
' routine here. ReShowAll rebuilds OLVSpots, picks a replacement if the saved spot has gone, and
' then calls RestoreSelectedSpot and EnsureVisibility to reselect it and scroll it into view. Most
' list work runs inside SyncLock AMQLock. SelectedSpotTimer acts as a pause: StopPause ends it,
' and EnsureVisibility will not scroll while it runs unless IgnoreSpotTimer is set.
Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' While this timer is enabled and IgnoreSpotTimer is False, EnsureVisibility returns without
    ''' scrolling. StopPause stops it and hides PauseLabel.
    ''' </summary>
    Public WithEvents SelectedSpotTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' A right click sets up and shows the context menu. A middle click deletes the spot. Any other
    ''' click chooses a radio, tunes it to the spot, and may move focus or swap radios. Every path,
    ''' including Exit Try and exceptions, ends in the Finally block, which rebuilds the list and
    ''' restores the saved selection unless the click was a right click.
    ''' </summary>
    Private Sub MultList_MouseDown(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MultList.MouseDown

        ' Stays 0 when the clicked row has no spot, and BandFor is then given 0.
        Dim LocalContactedFreq As Double = Nothing
        Dim LocalSelectedSpot As PacketSpot = Nothing

        ' Cleared on every click, so a click on empty space leaves the Delete menu entry with no
        ' spot to act on.
        SpotToDelete = Nothing
        Dim RightClickgotTrue As Boolean
        Dim LeftClickgotTrue As Boolean
        Dim ShiftGotTrue As Boolean
        ' Restore selected spot or reset timer
        Dim DoNotRestoreSpot As Boolean = False
        ClickInfo = MultList.HitTest(eventArgs.X, eventArgs.Y)
        Try
            RightClickgotTrue = (eventArgs.Button = Windows.Forms.MouseButtons.Right)
            LeftClickgotTrue = (eventArgs.Button = Windows.Forms.MouseButtons.Left)
            WheelDown = (eventArgs.Button = Windows.Forms.MouseButtons.Middle)

            ' A click below the last row hits no item. For a right click, the item-specific
            ' entries are disabled but the menu is not shown. Exit Try still runs Finally, which
            ' restores the selection.
            If ClickInfo.Item Is Nothing Then
                If RightClickgotTrue Then
                    mnu_DeleteSpot.Enabled = False
                    mnu_BlacklistCall.Enabled = False
                    mnu_BlacklistSpotter.Enabled = False
                    mnu_TurnRotor.Enabled = False
                End If
                Exit Try
            End If

            Dim multItem As Object = MultList.GetItemAt(eventArgs.X, eventArgs.Y)
            Dim multPS As PacketSpot = Nothing

            If multItem IsNot Nothing Then
                multPS = multItem.RowObject
            End If
            ' Set for left, right and middle clicks alike, so mnu_DeleteSpot acts on the spot
            ' under the last click of any button.
            SpotToDelete = multPS

            ' The flag is raised before Menu1.Show below, so it is already set whenever the menu
            ' opens in these modes with right-click-on-spot enabled.
            If IsSO2V OrElse IsSO2R Then
                If mnu_EnableRightClickOnSpot.Checked Then
                    CancelMenuOpen = True
                End If
            End If

            If RightClickgotTrue Then
                ' Keeps the Finally block from rebuilding the list and changing the selection
                ' while the context menu is open.
                DoNotRestoreSpot = True
                Menu1.Show(System.Windows.Forms.Cursor.Position)
            End If

            SyncLock AMQLock
                If multPS IsNot Nothing Then
                    LocalContactedFreq = multPS.Freq
                    ' Only a left click changes the remembered selection. Right and middle clicks
                    ' leave ps_SaveSelectedSpot as it was.
                    If LeftClickgotTrue Then
                        LastUserSelectedSpot = multPS
                        LastPacketSpotCallsign = multPS.CallSign
                        ps_SaveSelectedSpot = multPS
                    End If
                End If
            End SyncLock

            Dim s As StationClass = Station

            ShiftGotTrue = My.Computer.Keyboard.ShiftKeyDown

            FocusRadio = s.FocusRadio
            NonFocusRadio = s.NonFocusRadio

            ' For a right click in SO2R with both radios on different bands and the option
            ' enabled, a spot on the active radio's band exits with no QSY. Otherwise it falls
            ' through to tune the non-focus radio. In SO2V, or SO2R with the option enabled, the
            ' spot goes straight to the non-focus radio. With the option off, only the menu is
            ' prepared.
            Select Case RightClickgotTrue
                Case True
                    If IsSO2R AndAlso mnu_EnableRightClickOnSpot.Checked AndAlso s.ActiveRadio.Band <> s.InActiveRadio.Band Then
                        CancelMenuOpen = True
                        If BandFor(LocalContactedFreq) = s.ActiveRadio.Band Then
                            Exit Try
                        End If
                    ElseIf (IsSO2V OrElse IsSO2R) AndAlso mnu_EnableRightClickOnSpot.Checked Then
                        CancelMenuOpen = True
                    Else
                        mnu_BlacklistCall.Enabled = SpottingFilter.IsBlacklistSpots
                        If Not mnu_BlacklistCall.Enabled Then
                            mnu_BlacklistCall.Text = "Blacklist callsign disabled, (Telnet Window)"
                        Else
                            If multPS Is Nothing Then
                                mnu_BlacklistCall.Enabled = False
                                mnu_BlacklistCall.Text = "Blacklist callsign disabled, invalid selection"
                            Else
                                mnu_BlacklistCall.Text = "Blacklist callsign " + multPS.CallSign
                            End If
                        End If
                        mnu_BlacklistSpotter.Enabled = SpottingFilter.IsBlacklistSpotters
                        If Not mnu_BlacklistSpotter.Enabled Then
                            mnu_BlacklistSpotter.Text = "Blacklist spotter disabled, (Telnet Window)"
                        Else
                            If multPS Is Nothing Then
                                mnu_BlacklistSpotter.Enabled = False
                                mnu_BlacklistSpotter.Text = "Blacklist spotter disabled, invalid selection"
                            Else
                                ' Drops everything from the first hyphen onward, so "ABC-2"
                                ' becomes "ABC". This changes the spot's own Spotter value, not
                                ' just the menu text.
                                If InStr(multPS.Spotter, "-") > 0 Then
                                    multPS.Spotter = Microsoft.VisualBasic.Left(multPS.Spotter, InStr(multPS.Spotter, "-") - 1)
                                End If
                                mnu_BlacklistSpotter.Text = "Blacklist all spots from " + multPS.Spotter
                            End If
                        End If
                        MenuConfig()
                        mnu_DeleteSpot.Enabled = True
                        mnu_TurnRotor.Enabled = True

                        Exit Try
                    End If

                    If multPS IsNot Nothing Then
                        s.NonFocusRadio.QsyMainReceiver(multPS, False)
                    End If
                    Exit Try
            End Select

            If WheelDown Then
                ' A middle click on a spot with an empty callsign deletes nothing.
                If multPS.CallSign.Length = 0 Then
                    Exit Try
                End If
                PacketManager.DeleteSpot(multPS)
                Exit Try
            End If

            ' Select Case True takes the first true case, so SO2R is tested before either SO2V
            ' case. The single-radio fallback always uses the left radio.
            Select Case True
                Case IsSO2R
                    ' For SO2R we determine which radio to use based upon spot frequency
                    ' and, if SHIFT key is down, band maps to the other radio.
                    SelectedRadio = s.InActiveRadio
                    ' When IsSpottoRadio is true, the radio whose RadioNr equals inst wins, and
                    ' neither the band nor Shift is considered.
                    If IsSpottoRadio() Then
                        If s.rightRadio.RadioNr = inst Then
                            SelectedRadio = s.rightRadio
                        Else
                            SelectedRadio = s.leftRadio
                        End If
                    Else
                        ' Band matching applies only when the two radios are on different bands.
                        ' Otherwise the inactive radio chosen above stays, unless Shift flips it.
                        If s.leftRadio.Band <> s.rightRadio.Band Then
                            If BandFor(LocalContactedFreq) = s.rightRadio.Band Then
                                SelectedRadio = s.rightRadio
                            End If
                            If BandFor(LocalContactedFreq) = s.leftRadio.Band Then
                                SelectedRadio = s.leftRadio
                            End If
                        End If
                        If ShiftGotTrue Then
                            ' Shift sends the spot to the other radio: radio 1 becomes the right
                            ' radio, and any other number becomes the left radio.
                            If SelectedRadio.RadioNr = 1 Then
                                SelectedRadio = s.rightRadio
                            Else
                                SelectedRadio = s.leftRadio
                            End If
                        End If
                    End If
                Case IsSO2V And IsAdvSO2V
                    If IsSpottoRadio() Then
                        If s.rightRadio.RadioNr = inst Then
                            SelectedRadio = s.rightRadio
                        Else
                            SelectedRadio = s.leftRadio
                        End If
                    Else

                        ' If the spot's band matches neither radio, SelectedRadio stays as
                        ' s.ActiveRadio itself rather than being mapped to the left or right
                        ' radio.
                        SelectedRadio = s.ActiveRadio
                        Select Case True
                            Case BandFor(LocalContactedFreq) = s.ActiveRadio.Band
                                If s.ActiveRadio.RadioNr = s.leftRadio.RadioNr Then
                                    SelectedRadio = s.leftRadio
                                Else
                                    SelectedRadio = s.rightRadio
                                End If
                            Case BandFor(LocalContactedFreq) = s.InActiveRadio.Band
                                If s.InActiveRadio.RadioNr = s.leftRadio.RadioNr Then
                                    SelectedRadio = s.leftRadio
                                Else
                                    SelectedRadio = s.rightRadio
                                End If
                        End Select
                        If ShiftGotTrue AndAlso SelectedRadio.RadioNr = 1 Then
                            SelectedRadio = s.rightRadio
                        ElseIf ShiftGotTrue Then
                            SelectedRadio = s.leftRadio
                        End If
                    End If
                ' Plain SO2V ignores the spot's band. It uses the left radio, or the right radio
                ' when Shift is held.
                Case IsSO2V And Not IsAdvSO2V
                    If IsSpottoRadio() Then
                        If s.rightRadio.RadioNr = inst Then
                            SelectedRadio = s.rightRadio
                        Else
                            SelectedRadio = s.leftRadio
                        End If
                    Else
                        SelectedRadio = s.leftRadio
                        If ShiftGotTrue Then
                            SelectedRadio = s.rightRadio
                        End If
                    End If
                Case Else
                    SelectedRadio = s.leftRadio
            End Select

            'If not rigcontrol or lockout just get out at this point
            If SelectedRadio.isRX = False Then Exit Try

            ' EnsureVisibility compares FocusRadio.TargetRadioFrequency with the saved spot's
            ' frequency. This assignment therefore decides whether a later descending-time-sort
            ' scroll jumps to the top.
            If multPS IsNot Nothing Then
                s.SelectedSpot = multPS
                SelectedRadio.TargetRadioFrequency = multPS.Freq
                HandlesFocusRadio_RadioInterrupt()

                SelectedRadio.QsyMainReceiver(multPS, True)

                s.RaiseSpotAtFrequency(multPS, SelectedRadio.RadioNr, True)
            End If

            ' SO1V and SO2V always move window focus. SO2R does so only when follow-spot is on and
            ' nothing is being sent.
            If IsSO1V OrElse IsSO2V OrElse (IsSO2R AndAlso IsSo2rFollowSpot AndAlso (Not SharedCode.IsSending)) Then
                SetFocusWindowNr(SelectedRadio.RadioNr)
            End If
            ' If spot'ed to another band AND auto-focus is selected, must also delay set focus
            If IsSO2R AndAlso IsSo2rFollowSpot AndAlso s.ActiveRadio.RadioNr <> SelectedRadio.RadioNr AndAlso Not SharedCode.IsSending Then
                SwapRadios()
            End If

            ' In SO2V the radios are swapped whenever the chosen radio is not the active one. This
            ' does not depend on follow-spot or on sending state.
            If IsSO2V AndAlso s.ActiveRadio.RadioNr <> SelectedRadio.RadioNr Then
                SwapRadiosWithoutSettingFrequency()
            End If

            s = Nothing
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally

            ' LastClick is stamped even for right clicks and after exceptions.
            LastClick = TimeGetTime()
            If DoNotRestoreSpot = False Then
                StopPause()
                ' The spot-processing tick runs before the saved spot is reselected and before
                ' ReShowAll rebuilds the list, so the rebuild reflects whatever that tick changed.
                ProcessSpotsTimer_Tick(Me, New System.EventArgs)
                MultList.SelectedObject = ps_SaveSelectedSpot

                ReShowAll()

                Dim lvi As BrightIdeasSoftware.OLVListItem = Nothing
                If MultList.SelectedIndex >= 0 Then
                    MultList.BeginUpdate()
                    lvi = MultList.Items(MultList.SelectedIndex)
                    MultList.RefreshItem(lvi)
                    MultList.EndUpdate()
                    ' Keeps the index in step with the restored selection. ReShowAll passes it to
                    ' FindNextSpot when the saved spot is gone.
                    LastUserSelectedSpotIndex = OLVSpots.IndexOf(ps_SaveSelectedSpot)
                End If
                SetFocusMainInvoker()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Matches either the same object or a spot with the same call, band and mode. An empty list
    ''' returns False.
    ''' </summary>
    Private Function ContainsMatch(ps As PacketSpot, spotlist As List(Of PacketSpot)) As Boolean
        For Each ps2 As PacketSpot In spotlist

            If ps Is ps2 Then
                Return True
            End If

            If ps.IsSameCallBandMode(ps2) Then
                Return True
            End If

        Next

        Return False
    End Function

    Private Sub StopPause()

        SelectedSpotTimer.Stop()
        PauseLabel.Visible = False

    End Sub

    ''' <summary>
    ''' An empty list or no current selection leaves the previous ps_SaveSelectedSpot as it was.
    ''' </summary>
    Private Sub SaveSelectedSpot()
        If IsMultListCountZero() Then
            Exit Sub
        End If

        If IsASpotSelected() Then
            ps_SaveSelectedSpot = MultList.SelectedObject
        End If
    End Sub

    ''' <summary>
    ''' Without Force, does nothing in descending time sort when no row is selected. In descending
    ''' time sort it reselects only when forced, and returns without scrolling if the saved spot is
    ''' no longer listed. In any other sort it reselects when the spot is found and calls
    ''' EnsureVisibility either way.
    ''' </summary>
    Private Sub RestoreSelectedSpot(Optional ByVal Force As Boolean = False)

        If Not Force Then
            If IsTimeSortNotSelected() Then
                Exit Sub
            End If
        End If

        If IsMultListCountZero() Then
            Exit Sub
        End If

        Dim RowNr As Integer = -1

        ' OK is False when nothing has been saved. The case at 321 then does not reselect.
        Dim OK As Boolean = Not IsNothing(ps_SaveSelectedSpot)
        RowNr = OLVSpots.IndexOf(ps_SaveSelectedSpot)
        If RowNr > -1 Then
            LastUserSelectedSpotIndex = RowNr
        End If

        With MultList
            Select Case True
                Case IsDescendingTimeSort
                    If RowNr < 0 Then
                        Exit Sub
                    End If
                    If Force Then
                        If MultList.SelectedObject IsNot ps_SaveSelectedSpot Then
                            MultList.SelectedObject = ps_SaveSelectedSpot
                        End If
                    End If

                Case RowNr > -1 AndAlso OK
                    If MultList.SelectedObject IsNot ps_SaveSelectedSpot Then
                        MultList.SelectedObject = ps_SaveSelectedSpot
                    End If
            End Select
            EnsureVisibility()
        End With

    End Sub

    Public Function IsASpotSelected() As Boolean
        Dim ret As Boolean = False
        ' SelectedIndex is read inside the lambda passed to SharedCode.InvokeIfRequired. The
        ' lambda writes to the captured ret, which is returned afterwards.
        SharedCode.InvokeIfRequired(Me, Sub()
                                            ret = MultList.SelectedIndex >= 0
                                        End Sub)
        Return ret

    End Function

    Private Function IsTimeSort() As Boolean
        ' The sort is detected by the header text of the last sorted column: "TS" for time and the
        ' speaker symbol for last heard.
        Return LastSortColumn.Text.Contains("TS")

    End Function

    Private Function IsLastHeardSort()
        Return LastSortColumn.Text.Contains("🔊")

    End Function

    Private Function IsSecondaryTimeSort() As Boolean

        Return LastSecondarySortColumn.Text.Contains("TS")

    End Function

    ''' <summary>
    ''' Returns True only when the sort is descending by time and no row is selected.
    ''' </summary>
    Private Function IsTimeSortNotSelected() As Boolean
        If IsDescendingTimeSort() AndAlso Not IsASpotSelected() Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsMultListCountZero() As Boolean

        ' A missing list is reported as empty, so callers stop before touching OLVSpots or the
        ' selection.
        If IsNotObject(MultList) Then
            Return True
        End If

        If OLVSpots.Count = 0 Then
            Return True
        End If

        Return False

    End Function

    Private Sub ClearSelected_TopItem()
        If IsMultListCountZero() Then
            Exit Sub
        End If
        ' Selects the first row, which in descending time sort is the newest spot.
        MultList.SelectedObject = OLVSpots(0)

        EnsureVisibility()

    End Sub

    ''' <summary>
    ''' Does nothing before the form has loaded or during shutdown. The counts timer is paused for
    ''' the rebuild and turned back on only if the summary panel is shown.
    ''' </summary>
    Private Sub ReShowAll()
        If Not (IsFormLoaded) Then
            Exit Sub
        End If

        If IsAMQShuttingDown Then
            Exit Sub
        End If
        Me.SuspendLayout()
        Dim w As Stopwatch = Stopwatch.StartNew
        Try
            SyncLock AMQLock
                ' Read before OLVSpots is cleared. Only a list that had a selection before the
                ' rebuild gets it restored afterwards.
                Dim Selected As Boolean = IsASpotSelected()
                If IsNotObject(PacketManager) Then
                    ' Exit Try leaves the SyncLock and releases the lock. Me.ResumeLayout after
                    ' End Try still runs.
                    Exit Try
                End If

                With MultList
                    DisplayCountsTimer.Enabled = False

                    ' A copy taken before clearing, so FindNextSpot can compare the old contents
                    ' with the new list when the saved spot has dropped out.
                    Dim Old As New List(Of PacketSpot)(OLVSpots)

                    OLVSpots.Clear()

                    ReleaseControl("NotCW", False)

                    ' Every spot in PacketManager.Col goes through CkAddToMultList, and the list
                    ' is sorted only after all spots are added.
                    PacketManager.Col.ForEach(
                        Sub(ps)

                            If CkAddToMultList(ps) Then
                                'ReSharper disable once AccessToModifiedClosure
                                OLVSpots.Add(ps)
                            End If
                        End Sub)

                    SortPacketSpots()

                    If Not OLVSpots.Contains(ps_SaveSelectedSpot) Then
                        ps_SaveSelectedSpot = FindNextSpot(LastUserSelectedSpotIndex, OLVSpots, Old)
                    End If

                    ' Becomes -1 if the replacement spot is Nothing or not in the new list.
                    LastUserSelectedSpotIndex = OLVSpots.IndexOf(ps_SaveSelectedSpot)

                    ReleaseControl("NotCW", False)
                    If Selected Then
                        IgnoreSpotTimer = False
                        StopPause()
                        RestoreSelectedSpot(True)

                    End If
                    DisplayCountsTimer.Enabled = IsShowSummaryPanel
                End With
            End SyncLock
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' The ByRef arguments are passed straight to PacketManager and not changed here. Any exception
    ''' is reported through SharedCode.HandleError.
    ''' </summary>
    Private Sub DeleteTelnetSpot(ByRef CallSign As String, ByRef Freq As Double, ByRef Mode As String)
        Try

            PacketManager.DeleteSpotWithMode(CallSign, Freq, Mode)

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Tests in order: CQ, dupe, non-mult (unless Qs and mults are both shown), contest-mode
    ''' filter, preferred radio, band mask, displayable mode, workable. The first failing test
    ''' returns False. An exception is reported, and control then reaches the final Return True.
    ''' </summary>
    Private Function CkAddToMultList(ByRef ps As PacketSpot) As Boolean
        Try
            Dim ModeGroup As String = Station.CurrentContestInstance.ModeCategory
            With ps

                If .IsCQ Then
                    Return False
                End If

                ' If a dupe there is no need to add to list
                If .IsDupe Then
                    Return False
                End If

                If mnu_ShowQsAndMults.Checked = False AndAlso .IsMult = False Then 'don't show if not a mult
                    Return False
                End If

                If SpottingFilter.IsContestModesOnly AndAlso Not .IsProperMode() Then Return False

                Dim SpotBand As Single = BandFor(.Freq)

                ' With a preferred radio outside SO1V, the result is decided here. Only spots on
                ' the preferred radio's band, in a mode displayable for that radio and workable,
                ' are kept. The mbd mask below is never consulted.
                If IsSO1V = False AndAlso PreferredRadio > 0 Then

                    Dim OK As Boolean
                    If (SpotBand = PreferredRadioBand) Then
                        OK = IsDisplayableMode(ps.CachedMode, ModeGroup, Station.RadioFor(PreferredRadio).Mode)
                        If Not OK Then Return False
                        If Not .IsWorkable() Then Return False
                        Return True
                    Else
                        Return False
                    End If
                End If

                Dim BandIndex As Integer = BandIndexFor(.Freq)

                ' A spot passes if mbd has the focus radio's band flag and the spot is on that
                ' radio's band. It also passes if mbd has the non-focus flag (not in SO1V) and the
                ' spot is on the non-focus radio's band. If either flag is set but neither
                ' matches, the spot is dropped. Only when neither flag is set is the per-band bit
                ' tested.
                If mbd > 0 Then

                    Dim Ok As Boolean = False
                    If (mbd And FocusRadioBand) = FocusRadioBand AndAlso SpotBand = BandFor(FocusRadio.Frequency) Then
                        Ok = True
                    End If

                    If Not Ok AndAlso Not IsSO1V AndAlso (mbd And NonFocusRadioBand) = NonFocusRadioBand AndAlso SpotBand = BandFor(NonFocusRadio.Frequency) Then
                        Ok = True
                    End If

                    If Not Ok Then
                        If (mbd And FocusRadioBand) <> 0 OrElse (Not IsSO1V AndAlso (mbd And NonFocusRadioBand) <> 0) Then
                            Return False
                        End If
                        ' For BandIndex 3 the bit is 2^4 = 16. Shifted right by 2 this gives 4,
                        ' and BandForBitMask(4) must equal the spot's band for it to pass.
                        If (mbd And CLng(2 ^ (BandIndex + 1))) <> 0 AndAlso SpotBand = BandForBitMask(CInt(CLng(2 ^ (BandIndex + 1)) >> 2)) Then
                            Ok = True
                        End If
                    End If

                    If Not Ok Then Return False

                End If

                ' Outside the preferred-radio case, mode is checked against the active radio's
                ' mode rather than the preferred radio's.
                If Not IsDisplayableMode(ps.CachedMode, ModeGroup, Station.ActiveRadio.Mode) Then Return False

                If Not .IsWorkable() Then Return False

            End With

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Moves focus to the main window first, then reads the list's selected object, which is
    ''' Nothing when no row is selected. ps_SaveSelectedSpot is not changed.
    ''' </summary>
    Public Function GrabSelectedMultListSpot() As PacketSpot

        Dim Spot As PacketSpot = Nothing

        SetFocusMainInvoker()

        SharedCode.InvokeIfRequired(Me, Sub()

                                            Spot = MultList.SelectedObject

                                        End Sub)

        Return Spot

    End Function

    ''' <summary>
    ''' Steps the selection forward, backward or to the top, and returns the new spot, or Nothing
    ''' for an empty list. A Return inside Try still runs Finally. Finally syncs the list selection,
    ''' LastUserSelectedSpot and FocusRadio.TargetRadioFrequency to ps_SaveSelectedSpot, then
    ''' schedules a delayed scroll.
    ''' </summary>
    Public Function GrabMultListSpotAMQ(ByVal Increasing As Boolean, Optional TopList As Boolean = False) As PacketSpot

        SyncLock AMQLock
            StopPause()
            Me.SuspendLayout()

            Dim CurrentIndex As Integer = 0
            Dim Ps As PacketSpot = Nothing

            If IsMultListCountZero() Then
                Me.ResumeLayout()
                Return Ps
            End If

            Try
                ' If nothing is selected or the saved spot lies outside the visible rows,
                ' descending time sort jumps to the newest spot. In other sorts the old saved spot
                ' is kept. Otherwise the current selection is adopted.
                If MultList.SelectedObject Is Nothing OrElse MultList.IndexOf(ps_SaveSelectedSpot) < MultList.TopItemIndex OrElse MultList.IndexOf(ps_SaveSelectedSpot) > MultList.TopItemIndex + VisibleRows() - 1 Then
                    If IsDescendingTimeSort() Then
                        ps_SaveSelectedSpot = OLVSpots(0)
                        MultList.SelectedObject = ps_SaveSelectedSpot
                        MultList.TopItemIndex = 0
                        LastUserSelectedSpotIndex = 0
                        EnsureVisibility()
                    End If
                Else
                    ps_SaveSelectedSpot = MultList.SelectedObject
                End If

                'At this point we have either selected something or first in time or just did a reshowall
                If Increasing AndAlso IsASpotSelected() AndAlso (Not Station.RadioFor(1).IsSpotNearAMQ(ps_SaveSelectedSpot) AndAlso Not Station.RadioFor(2).IsSpotNearAMQ(ps_SaveSelectedSpot)) Then
                    Return ps_SaveSelectedSpot
                End If

                If TopList Then
                    ps_SaveSelectedSpot = OLVSpots(0)
                ElseIf Increasing Then
                    If Not IsASpotSelected() Then
                        ps_SaveSelectedSpot = OLVSpots(0)
                    Else
                        ' Indexes from MultList are used directly into OLVSpots, which relies on
                        ' both having the same order. With 5 rows and row 4 selected, 5 exceeds 4
                        ' and the step wraps to row 0.
                        CurrentIndex = MultList.SelectedIndices(0)
                        CurrentIndex += 1

                        If CurrentIndex > MultList.GetItemCount - 1 Then
                            ps_SaveSelectedSpot = OLVSpots(0)
                        Else
                            ps_SaveSelectedSpot = OLVSpots(CurrentIndex)
                        End If

                    End If
                Else
                    ' Stepping back with no selection starts at the bottom visible row. In
                    ' descending time sort it returns Nothing, but Finally still applies any saved
                    ' spot to the list and the focus radio.
                    If Not IsASpotSelected() Then
                        If Not IsDescendingTimeSort() Then
                            CurrentIndex = GetBottomVisibleIndex(MultList)
                            ps_SaveSelectedSpot = OLVSpots(CurrentIndex)
                        Else
                            Return Ps
                        End If
                    Else
                        CurrentIndex = MultList.SelectedIndices(0)
                        CurrentIndex -= 1
                        ' Stepping back from row 0 gives -1 and wraps to the last spot.
                        If CurrentIndex < 0 Then
                            ps_SaveSelectedSpot = OLVSpots.Last
                        Else
                            ps_SaveSelectedSpot = OLVSpots(CurrentIndex)
                        End If
                    End If

                End If

            Catch ex As Exception
                SharedCode.HandleError(ex, "", "", "")
            Finally
                If ps_SaveSelectedSpot IsNot Nothing Then
                    Ps = ps_SaveSelectedSpot

                    If MultList.SelectedObject IsNot ps_SaveSelectedSpot Then
                        MultList.SelectedObject = ps_SaveSelectedSpot
                    End If
                    LastUserSelectedSpot = ps_SaveSelectedSpot
                    FocusRadio.TargetRadioFrequency = ps_SaveSelectedSpot.Freq

                    Me.ResumeLayout()
                    DoEnsureVisibilityDelayed()
                Else
                    Me.ResumeLayout()
                End If
            End Try

            Return Ps
        End SyncLock
    End Function
    ''' <summary>
    ''' Scrolls so ps_SaveSelectedSpot is on screen and selected. It stops early when closing, when
    ''' the list is empty or has no visible rows, or when the pause timer runs without
    ''' IgnoreSpotTimer. Each Exit Sub still reaches Finally, which balances the SuspendLayout.
    ''' </summary>
    Private Sub EnsureVisibility()

        Dim EnsureVisibilityIndex = -1
        Try
            SyncLock AMQLock
                Me.SuspendLayout()
                If IsClosing Then
                    Exit Sub
                End If
                If IsMultListCountZero() Then
                    Exit Sub
                End If
                If VisibleRows() <= 0 Then
                    Exit Sub
                End If

                If SelectedSpotTimer.Enabled AndAlso Not IgnoreSpotTimer Then
                    Exit Sub
                End If

                ' In descending time sort, if the focus radio's target is not within 1 of the
                ' saved spot's frequency, the top of the list is the scroll target. That applies
                ' only when the check below finds the spot off screen.
                If IsDescendingTimeSort() AndAlso ps_SaveSelectedSpot IsNot Nothing AndAlso Not IsNear(FocusRadio.TargetRadioFrequency, ps_SaveSelectedSpot.Freq, 1) Then
                    EnsureVisibilityIndex = 0
                End If

                ' A spot already in the visible window causes no scroll, whichever target was
                ' chosen above.
                If MultList.TopItemIndex <= MultList.IndexOf(ps_SaveSelectedSpot) AndAlso MultList.IndexOf(ps_SaveSelectedSpot) < MultList.TopItemIndex + VisibleRows() Then
                    Exit Sub
                End If

                If EnsureVisibilityIndex < 0 Then
                    ' Centres the spot. At index 30 with 10 visible rows, the top becomes 30 - 5 +
                    ' 1 = 26. CType on 9 / 2 = 4.5 rounds to even, giving 4.
                    EnsureVisibilityIndex = MultList.IndexOf(ps_SaveSelectedSpot) - CType(VisibleRows() / 2, Integer) + 1
                End If
                ' A saved spot missing from the list gives IndexOf -1, so the computed top is
                ' negative and becomes 0.
                If EnsureVisibilityIndex < 0 Then
                    'Safety net
                    EnsureVisibilityIndex = 0
                End If

                MultList.TopItemIndex = EnsureVisibilityIndex

                If MultList.SelectedObject IsNot ps_SaveSelectedSpot Then
                    MultList.SelectedObject = ps_SaveSelectedSpot
                End If

            End SyncLock

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally
            Me.ResumeLayout()
        End Try


    End Sub

    Private Function RowHeight() As Integer
        ' Uses the first row's height, with 10 as a floor, and 10 when the list is empty, so
        ' VisibleRows never divides by zero.
        If MultList.Items.Count = 0 Then
            Return 10
        End If
        Return Math.Max(MultList.Items(0).GetBounds(ItemBoundsPortion.Entire).Height, 10)
    End Function

    Private Function VisibleRows() As Integer
        ' A client height of 205 with 20-pixel rows gives 10.25, which rounds to 10, minus 1 is 9.
        ' Small lists never report fewer than 4 rows.
        Return Math.Max(CType(MultList.ClientSize.Height / RowHeight(), Integer) - 1, 4)
    End Function

    Private Function IsVisible(ps As PacketSpot) As Boolean
        ' A spot not in the list counts as not visible. Otherwise the window is the same
        ' TopItemIndex plus VisibleRows range that EnsureVisibility uses.
        Dim idx As Integer = MultList.IndexOf(ps)
        If idx < 0 Then
            Return False
        End If
        Dim topIdx As Integer = MultList.TopItemIndex
        Dim visCount As Integer = VisibleRows()
        Dim botIdx As Integer = topIdx + visCount - 1
        Return idx >= topIdx AndAlso idx <= botIdx
    End Function

    ''' <summary>
    ''' Returns -1 when the list has no top item. The row count uses integer division and no minus
    ''' one, unlike VisibleRows. With top 10, height 200 and 20-pixel rows it gives 19, capped at
    ''' the last item.
    ''' </summary>
    Public Function GetBottomVisibleIndex(ByVal olv As BrightIdeasSoftware.ObjectListView) As Integer

        If olv.TopItem Is Nothing Then
            Return -1
        End If

        Dim TopIndex As Integer = olv.TopItem.Index

        Dim RowHeight As Integer = olv.GetItemRect(0).Height

        Dim VisibleRows As Integer = olv.ClientSize.Height \ RowHeight

        Return Math.Min(TopIndex + VisibleRows - 1, olv.GetItemCount - 1)

    End Function

    Private Sub SetRowBorderDecoration()

        With RowBorderDecor
            ' The pen is half transparent (alpha 128) and 3 pixels wide, and the fill is
            ' transparent, so the selected row's content shows through the rounded border.
            .BorderPen = New Pen(Color.FromArgb(128, 32, 178, 170), 3)
            .BoundsPadding = New Size(0, -1)
            .CornerRounding = 12.0F
            .FillBrush = New SolidBrush(Color.Transparent)
            MultList.SelectedRowDecoration = RowBorderDecor
        End With

    End Sub

End Class
End Namespace
