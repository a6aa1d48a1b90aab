' Reacts to mouse, menu and logging events for the spot list (MultList) and its band summary table
' (SumTbl). Mouse leave, move and scroll handlers end or start the pause on the list through
' StopPause and StartSelectedSpotTimer. Clicks on summary labels choose which bands are shown,
' save that choice per instance and switch between Mults and Qs. Logged and deleted contacts
' re-flag spots as dupes or mults, and a logged contact can QSY the radio to a spot near the top.
' This work runs under AMQLock and shares ps_SaveSelectedSpot and NeedToSort.
Imports AlleRel.Net.SharedCode
Imports BrightIdeasSoftware

Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    Private Sub MultList_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles MultList.MouseLeave
        Dim pt1 = Me.PointToClient(Cursor.Position)
        Dim pt2 = MultList.PointToClient(Cursor.Position)
        ' The pause ends only when the cursor is above or below the list, or outside the form
        ' sideways. The bottom test allows one pixel of slack: with a list height of 200, Y = 200
        ' still counts as inside and Y = 201 counts as outside.
        If pt2.Y < 0 OrElse pt2.Y >= MultList.Height + 1 OrElse pt1.X < 0 OrElse pt1.X >= Me.Width Then
            StopPause()
            IgnoreSpotTimer = False
            ' A sort deferred by setMults while the list was paused is done here, once the pointer
            ' has gone.
            If NeedToSort Then
                SortPacketSpots()
            End If
            EnsureVisibility()
        End If
    End Sub

    ''' <summary>
    ''' Not bound with Handles. Row 0 of each column holds the control whose Tag is that column's
    ''' band name, and rowlabel is the label that was clicked.
    ''' </summary>
    Private Sub SumTbl_LabelMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim clickedLabel As Label
        clickedLabel = CType(sender, Label)
        Dim Tag As TableLayoutPanelCellPosition
        Tag = SumTbl.GetPositionFromControl(clickedLabel)
        Dim column As Int32 = Tag.Column
        Dim row As Int32 = Tag.Row
        Dim cell As Control = SumTbl.GetControlFromPosition(column, 0)
        Dim rowlabel As Control = SumTbl.GetControlFromPosition(column, row)
        ' Rows below 3 are ignored, but only after both cells have been looked up.
        If row > 3 Then Exit Sub
        ' If the bands dialog was open it is closed now and reopened at the end, so that it shows
        ' the new band choice.
        Dim WasDialogActive As Object = False
        If MyBandsMode IsNot Nothing AndAlso Not MyBandsMode.IsDisposed Then
            MyBandsMode.CloseMe()
            WasDialogActive = True
            MyBandsMode = Nothing
        End If
        ' The first true case wins. Clicking a Mults, Qs or Total label ORs in every band column
        ' from 1 to ColumnCount-1. Shift adds only the clicked band to the bands already shown. A
        ' plain click replaces the set with that single band.
        Select Case True
            Case rowlabel.Text.Contains("Mults") OrElse rowlabel.Text.Contains("Qs") OrElse rowlabel.Text.Contains("Total")
                For c = 1 To SumTbl.ColumnCount - 1
                    cell = SumTbl.GetControlFromPosition(c, 0)
                    mbd = mbd Or BandToMBD(CStr(cell.Tag))
                Next
            Case (Control.ModifierKeys And Keys.Shift) = Keys.Shift
                mbd = mbd Or BandToMBD(CStr(cell.Tag))
            Case Else
                mbd = BandToMBD(CStr(cell.Tag))
        End Select

        ' Kept per instance and saved under a key that ends in the instance number, for example
        ' "Show Bands Option 2".
        AlleRelCommon.MultBandDisplay(inst) = mbd
        CommonWithPost.SaveCYRETECSetting("Show Bands Option " & CStr(inst), mbd)
        ' Row 1 forces Mults and row 2 forces Qs, by calling the toggle button's handler when its
        ' text says otherwise. Rows 0 and 3 keep the current mode and flash in that mode's colour.
        Select Case row
            Case 0, 3
                If Me.MultsQsButton.Text.Contains("Qs") Then
                    Label_Click(rowlabel, AppStyler.QBackColor)
                Else
                    Label_Click(rowlabel, AppStyler.MultBackColor)
                End If
            Case 1
                If Me.MultsQsButton.Text.Contains("Qs") Then
                    MultsQsButton_Click(Me, New System.EventArgs)
                End If
                Label_Click(rowlabel, AppStyler.MultBackColor)
            Case 2
                If Not Me.MultsQsButton.Text.Contains("Qs") Then
                    MultsQsButton_Click(Me, New System.EventArgs)
                End If
                Label_Click(rowlabel, AppStyler.QBackColor)
        End Select
        StopPause()
        ReShowAll()
        If WasDialogActive Then
            SetBandsModes()
        End If
        SetFocusMainInvoker()
    End Sub

    ''' <summary>
    ''' Flashes the label in the given colour for 500 ms. The one-shot timer stops and disposes
    ''' itself in its first Tick, then restores the default button colours.
    ''' </summary>
    Private Sub Label_Click(ByVal sender As Object, ByVal backcolor As Color)
        Dim clickedLabel = CType(sender, Label)
        clickedLabel.BackColor = backcolor
        clickedLabel.ForeColor = AlleRelCommon.ForeColorFor(backcolor)
        Dim t2 As New Timer
        t2.Interval = 500
        AddHandler t2.Tick, Sub()
                                t2.Stop()
                                t2.Dispose()
                                clickedLabel.BackColor = SystemColors.ButtonFace
                                clickedLabel.ForeColor = SystemColors.ControlText
                            End Sub
        t2.Start()
    End Sub

    ''' <summary>
    ''' The timer is handed to EnsureVisibilityDelayed so that it can deal with the tick. During
    ''' closing the timer is created but never started.
    ''' </summary>
    Private Sub DoEnsureVisibilityDelayed()
        Dim t As New Timer
        If Not IsClosing Then
            t.Interval = 100
            AddHandler t.Tick, Sub()
                                   EnsureVisibilityDelayed(t)
                               End Sub
            t.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs under AMQLock. Exit Try leaves both the lock and the checks, but the Finally block
    ''' still runs, so setMults and ReShowAll follow every logged contact.
    ''' </summary>
    Private Sub HandleContactLogged(c As Contact)
        Try
            SyncLock AMQLock
                If Not IsDescendingTimeSort() Then
                    Exit Try
                End If

                ' The saved spot is dropped when there is none, or when the contact's frequency
                ' lies within 1 of that spot's frequency.
                Select Case True
                    Case ps_SaveSelectedSpot Is Nothing
                        ClearSelectedSpotVars()

                    Case AlleRelCommon.IsNear(c.Freq, ps_SaveSelectedSpot.Freq, 1)
                        ClearSelectedSpotVars()

                End Select

                If Me.inst <> c.RadioNr Then
                    'only need per-radio logged QSY code tracking
                    Exit Try
                End If

                ' IsRun tests the focus radio's entry window, not necessarily the radio the
                ' contact was logged on.
                If IsRun() Then
                    'If the current radio is in run mode this will never go off.  In S&P it will only go off if Qsy is checked on this tab.
                    Exit Try
                End If

                If OLVSpots.Count = 0 Then
                    'only want to QSY if we have spots.
                    Exit Try
                End If

                If Not Me.mnu_QSYToTop.Checked Then
                    Exit Try
                End If
                If Not IsDescendingTimeSort() Then
                    Exit Try
                End If

                ' If the top row is the call just worked, the second row (index 1) is chosen,
                ' otherwise the top row is chosen.
                If c.CallSign = OLVSpots(0).CallSign Then
                    MultList.SelectedIndex = 1
                Else
                    MultList.SelectedIndex = 0
                End If

                ps_SaveSelectedSpot = DirectCast(MultList.SelectedObject, PacketSpot)
                If ps_SaveSelectedSpot Is Nothing Then
                    Exit Try
                End If
                'In SO2R dont go to spots on the other radio's band or spots of the call just worked
                If AlleRelCommon.IsSO2R Then
                    Dim o = AlleRelCommon.OtherRadioNr(CInt(c.RadioNr))
                    Dim newband = AlleRelCommon.Station.RadioFor(o).Band
                    ' Walks down the list past spots on the other radio's band, or spots of the
                    ' call just worked. With 3 spots and index 2 selected, 2 + 1 >= 3, so no spot
                    ' remains and nothing is tuned.
                    Do
                        If ps_SaveSelectedSpot.Band = newband OrElse c.CallSign = ps_SaveSelectedSpot.CallSign Then
                            If MultList.SelectedIndex + 1 >= OLVSpots.Count Then
                                ps_SaveSelectedSpot = Nothing
                                Exit Try
                            Else
                                MultList.SelectedObject = OLVSpots(MultList.SelectedIndex + 1)
                                ps_SaveSelectedSpot = DirectCast(MultList.SelectedObject, PacketSpot)
                            End If
                        Else
                            ps_SaveSelectedSpot = DirectCast(MultList.SelectedObject, PacketSpot)
                            Exit Do
                        End If
                    Loop While ps_SaveSelectedSpot IsNot Nothing
                    If ps_SaveSelectedSpot Is Nothing Then
                        Exit Try
                    End If
                End If
                ' Waits 100 ms, then polls every 50 ms while IsSending, so the QSY happens only
                ' after transmission has stopped.
                Threading.Thread.Sleep(25 * 4)
                Do While IsSending
                    Threading.Thread.Sleep(50)
                Loop
                If ps_SaveSelectedSpot Is Nothing Then
                    Exit Try
                End If
                AlleRelCommon.Station.RadioFor(c.RadioNr).QsyMainReceiver(ps_SaveSelectedSpot, True)
            End SyncLock
        Catch ex As Exception
            HandleError(ex)
        Finally
            Threading.Thread.Sleep(200)
            setMults(c)
            ReShowAll()
        End Try
    End Sub
    ''' <summary>
    ''' Also zeroes the focus radio's target frequency, so no pending tune target survives.
    ''' </summary>
    Private Sub ClearSelectedSpotVars()
        FocusRadio.TargetRadioFrequency = 0
        LastUserSelectedSpot = Nothing
        ps_SaveSelectedSpot = Nothing
        MultList.SelectedObject = Nothing
    End Sub


    Private Sub RecentSpotTimer_Tick(sender As Object, e As EventArgs)
        SortPacketSpots()
    End Sub

    Private Sub mnu_QSYToTop_Click(sender As Object, e As EventArgs)

        SetSpecialHeader()
    End Sub

    ''' <summary>
    ''' Buffered spots are left alone while SelectedSpotTimer runs, so rows don't move under a spot
    ''' the user is looking at.
    ''' </summary>
    Private Sub ProcessSpotsTimer_Tick(sender As Object, e As EventArgs)
        If SelectedSpotTimer.Enabled Then
            Return 'Don't want to screw with what's being displayed right now.
        End If
        SyncLock AMQLock
            If Not spotBuffer.HasPending Then
                Return
            End If
            ProcessPendingSpots()
        End SyncLock
    End Sub

    Private Function IsRun() As Boolean
        Return AlleRelCommon.Station.EntryWindowFor(Me.FocusRadio.RadioNr).btnRun.Checked
    End Function

    ''' <summary>
    ''' Only scrolling with the cursor within 25 pixels of the list's right edge, where the scroll
    ''' bar sits, and still inside the form starts the selection timer.
    ''' </summary>
    Private Sub MultList_Scroll(sender As Object, e As ScrollEventArgs) Handles MultList.Scroll
        If MultList.PointToClient(Cursor.Position).X > MultList.Width - 25 Then
            If Me.PointToClient(Cursor.Position).X < Me.ClientSize.Width Then
                StartSelectedSpotTimer()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each column menu item toggles the column whose aspect name ColForName resolves.
    ''' </summary>
    Private Sub mnu_Freq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Freq.Click
        FlipColumn(ColForName("Freq"), sender)
    End Sub

    Private Sub mnu_Dir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Dir.Click
        FlipColumn(ColForName("Bearing"), sender)
    End Sub

    Private Sub mnu_Mlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Mlt.Click
        FlipColumn(ColForName("OLVMult"), sender)
    End Sub

    Private Sub mnu_SN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SN.Click
        FlipColumn(ColForName("SNR"), sender)
    End Sub

    Private Sub mnu_Spotter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Spotter.Click
        FlipColumn(ColForName("Spotter"), sender)
    End Sub

    Private Sub mnu_TS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_TS.Click
        FlipColumn(ColForName("ExpirationAnnotatedTime"), sender)
    End Sub

    Private Sub mnu_Sun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Sun.Click
        FlipColumn(ColForName("Sun"), sender)
    End Sub

    Private Sub mnu_Grid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Grid.Click
        FlipColumn(ColForName("GridSquare"), sender)
    End Sub
    Private Sub mnu_Pts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Pts.Click
        FlipColumn(ColForName("CachedPoints"), sender)
    End Sub

    Private Sub mnu_Star_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Star.Click
        FlipColumn(ColForName("PreferredSpotterAnnotation"), sender)
    End Sub

    Private Sub mnu_Heart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Heart.Click
        FlipColumn(ColForName("SpecialCallAnnotation"), sender)
    End Sub

    Private Sub mnu_Heard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Heard.Click
        FlipColumn(ColForName("LastHeardRounded"), sender)
    End Sub

    ''' <summary>
    ''' Movement above the top of the list, over the summary area, doesn't start the selection
    ''' timer.
    ''' </summary>
    Private Sub AvailableMultsAndQs_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

        If Me.PointToClient(Cursor.Position).Y < MultList.Top Then
            Exit Sub
        End If
        StartSelectedSpotTimer()
    End Sub

    ''' <summary>
    ''' The ByRef arguments are copied to locals before BeginInvoke, so the queued lambda uses the
    ''' values passed now. The work then runs later on the form's thread. Events that arrive before
    ''' the form is ready are dropped.
    ''' </summary>
    Private Sub stn_ContactDeleted(ByRef CallSign As String, ByRef Freq As Double, ByRef Mode As String) Handles stn.ContactDeleted
        Dim deletedCall As String
        Dim deletedFreq As Double
        Dim deletedMode As String
        If Not IsAMQReadyToProcessInvokeCalls Then
            Exit Sub
        End If

        deletedCall = CallSign
        deletedFreq = Freq
        deletedMode = Mode
        Me.BeginInvoke(New Invoker(Sub()
                                       HandleContactDeleted(deletedCall, deletedFreq, deletedMode)
                                   End Sub))
    End Sub

    ''' <summary>
    ''' Under the lock it waits 200 ms, then recomputes the dupe flag of the exact spot. Only
    ''' instance 1 recomputes mult flags across all spots, since AllSpots is shared.
    ''' HandleSpotDeleted gets an empty list, so it acts as a refresh only.
    ''' </summary>
    Private Sub HandleContactDeleted(CallSign As String, Freq As Double, Mode As String)

        SyncLock AMQLock
            Threading.Thread.Sleep(200)
            Dim ps = AlleRelCommon.PacketManager.FindExactSpot(CallSign, Freq)
            If ps IsNot Nothing Then
                ps.SetIsDupe()
            End If

            If inst = 1 Then
                For Each spot In AlleRelCommon.PacketManager.AllSpots
                    spot.SetIsMult()
                Next
            End If

            ReShowAll()
            HandleSpotDeleted(New List(Of PacketSpot)())
        End SyncLock
    End Sub

    ''' <summary>
    ''' Instance 1 rechecks only spots that are still flagged as mults, so working a mult can clear
    ''' flags but never set new ones. The worked spot on this band becomes a dupe, and the sort is
    ''' deferred through NeedToSort.
    ''' </summary>
    Private Sub setMults(ByVal c As Contact)
        SyncLock AMQLock
            If inst = 1 Then
                For Each ps In AlleRelCommon.PacketManager.AllSpots
                    If ps.IsMult Then
                        ps.SetIsMult()
                    End If
                Next
            End If
            Dim workedSpot = AlleRelCommon.PacketManager.FindspotOnThisBand(c.CallSign, c.Freq, c.Mode)
            If workedSpot IsNot Nothing Then
                workedSpot.IsDupe = True
                LastUserSelectedSpotIndex = MultList.SelectedIndex
                NeedToSort = True
            End If

            ReShowAll()
        End SyncLock
    End Sub

    Private Sub mnu_Mode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Mode.Click
        FlipColumn(ColForName("Mode"), sender)
    End Sub

    ''' <summary>
    ''' Visibility and check mark are each flipped rather than one copied from the other, so they
    ''' stay matched only if they started matched.
    ''' </summary>
    Private Sub FlipColumn(aColumn As OLVColumn, mnu_item As ToolStripMenuItem)
        aColumn.IsVisible = Not aColumn.IsVisible
        mnu_item.Checked = Not mnu_item.Checked
        MultList.RebuildColumns()
    End Sub


    ''' <summary>
    ''' Moves the cursor into the menu, to the horizontal middle and 1/12 of the way down. Bounds
    ''' (100, 50, 200x240) give (200, 70). This keeps the MouseLeave handler from closing the menu
    ''' straight away.
    ''' </summary>
    Private Sub ColumnHeaderMenu_Opened(sender As Object, e As EventArgs)
        Dim x = ColumnHeaderMenu.Bounds
        Cursor.Position = New Point(x.Left + (x.Width \ 2), x.Top + (x.Height \ 12))
    End Sub

    Private Sub ColumnHeaderMenu_MouseLeave(sender As Object, e As EventArgs)
        ColumnHeaderMenu.Close()
    End Sub

    ''' <summary>
    ''' The header menu won't open while Menu1 is showing.
    ''' </summary>
    Private Sub ColumnHeaderMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        If Menu1.Visible Then
            e.Cancel = True
        End If
    End Sub

End Class
End Namespace
