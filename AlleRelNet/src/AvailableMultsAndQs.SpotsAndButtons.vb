' Keeps a list of spots in the form's MultList grid, along with a summary table of counts per band
' and a few styled buttons. Spot adds and deletes arrive as events and are queued in spotBuffer.
' ProcessPendingSpots later drains the queue into processStationSpotted and ProcessSpotDeleted,
' which change OLVSpots under AMQLock and try to keep the same spot selected. While the
' cachedPoints column is visible, a background thread recomputes every spot's points about every
' ten seconds. A half-second timer pauses list scrolling and shows a countdown, and BuildSumTable
' rebuilds the summary grid of labels from LabelBands.
Imports System.Threading.Monitor
Imports System.Data.SQLite
Imports System.Math
Imports System.Threading
Imports BrightIdeasSoftware
Imports AlleRel.Net.AlleRelCommon
Imports NorveNix.SharedCode
Imports AlleRel.Net.CW

Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Counts the half-second ticks of SelectedSpotTimer. StartSelectedSpotTimer sets it to -1, and
    ''' the pause ends once it reaches 11.
    ''' </summary>
    Private SelectedSpotTimerCount As Object
    ''' <summary>
    ''' Y position of MultList's top edge when the summary panel is hidden.
    ''' </summary>
    Private Const MultlistMinimumVisibleHeight As Integer = 40

    ''' <summary>
    ''' A missing cachedPoints column counts as hidden.
    ''' </summary>
    Private Function IsPointsColumnVisible() As Boolean
        Dim col = ColForName("cachedPoints")
        Return If(col Is Nothing, False, col.IsVisible)
    End Function

    ''' <summary>
    ''' Makes the points worker thread match the visibility of the cachedPoints column: it stops a
    ''' running thread when the column is hidden and starts one when the column is shown and none is
    ''' running. Every path returns Nothing.
    ''' </summary>
    Private Function CheckPointsCalculationThread() As Object
        Dim col = ColForName("cachedPoints")
        ' A live thread is never replaced. Clearing the flag and joining waits until the worker
        ' loop next checks the flag and exits.
        If pointsWorkerThread IsNot Nothing AndAlso pointsWorkerThread.IsAlive() Then
            If col Is Nothing OrElse Not col.IsVisible Then
                IsPointsWorkerThreadRunning = False
                sSleep(10)
                pointsWorkerThread.Join()
            End If
            Return Nothing
        Else
            ' Once the thread has ended, the flag is reset so a new worker can be started below.
            If pointsWorkerThread IsNot Nothing AndAlso Not pointsWorkerThread.IsAlive() Then
                IsPointsWorkerThreadRunning = False
            End If
            If col Is Nothing OrElse Not col.IsVisible Then
                Return Nothing
            Else
                If IsPointsWorkerThreadRunning Then
                    Return Nothing
                End If
            End If
        End If

        ' The flag is set before Start, so the worker's loop condition is true on its first check.
        IsPointsWorkerThreadRunning = True
        pointsWorkerThread = New Thread(AddressOf ComputeCachedPoints)
        ' As a background thread, it does not keep the process alive at exit.
        pointsWorkerThread.IsBackground = True
        pointsWorkerThread.Start()
        Return Nothing

    End Function

    ''' <summary>
    ''' Loops until IsPointsWorkerThreadRunning is cleared or CWIFMain reports shutdown. Each pass
    ''' copies OLVSpots, computes cached points for every spot in the copy, then calls Refresh on
    ''' the form through GenericInvoker.
    ''' </summary>
    Sub ComputeCachedPoints()
        Dim cachedList As List(Of PacketSpot)

        Do While IsPointsWorkerThreadRunning

            If CWIFMain.IsShuttingDown Then
                IsPointsWorkerThreadRunning = False
                Exit Do
            End If

            Stopwatch.StartNew()

            SyncLock (AMQLock)
                ' Only the copy is made under AMQLock, so spots can be added or removed while
                ' points are computed. The PacketSpot objects themselves are still the ones the
                ' list shows.
                cachedList = OLVSpots.ToList()
            End SyncLock

            For Each ps In cachedList
                ps.AMQComputeCachedPoints()
            Next

            GenericInvoker(Me, "Refresh")

            ' The flag is checked again only after this pause, so a stop request waits until the
            ' sleep ends.
            sSleep(10000)
        Loop

    End Sub


    ''' <summary>
    ''' Deletions are only queued here. They take effect when ProcessPendingSpots calls
    ''' ProcessSpotDeleted.
    ''' </summary>
    Private Sub HandleSpotDeleted(spots As IEnumerable(Of PacketSpot))
        spotBuffer.EnqueueRemove(spots)
    End Sub

    ''' <summary>
    ''' Removes every listed entry whose call, band and mode match any deleted spot, then chooses
    ''' which row stays selected. The list is copied before removal so FindNextSpot can scan the old
    ''' order from the old selection index. In a descending time sort, a selected spot that was
    ''' removed clears the selection instead of moving it.
    ''' </summary>
    Private Sub ProcessSpotDeleted(spots As IEnumerable(Of PacketSpot))
        SyncLock AMQLock
            Dim origspots As New List(Of PacketSpot)(OLVSpots)
            Dim indx = 0
            Try
                SuspendLayout()
                With MultList
                    ' If the saved spot is still listed, its current position becomes the start
                    ' index. Otherwise the last stored index is reused, and Max turns -1 into 0.
                    Dim index = OLVSpots.IndexOf(ps_SaveSelectedSpot)
                    If index > -1 Then LastUserSelectedSpotIndex = index
                    indx = LastUserSelectedSpotIndex
                    indx = Max(0, indx)
                    ' Matching uses IsSameCallBandMode rather than object identity, so a newer
                    ' object for the same call, band and mode is also removed.
                    OLVSpots.RemoveAll(Function(a)
                                           Return spots.Any(Function(s) a.IsSameCallBandMode(s))
                                       End Function)

                    ps_SaveSelectedSpot = FindNextSpot(indx, OLVSpots, origspots)

                    ' In a descending time sort no replacement is chosen, so a saved spot that is
                    ' no longer listed leaves the grid with no selection.
                    If OLVSpots.IndexOf(ps_SaveSelectedSpot) = -1 AndAlso IsDescendingTimeSort() Then
                        ps_SaveSelectedSpot = Nothing
                        MultList.SelectedIndex = -1
                    End If
                    ' BeginUpdate and EndUpdate wrap the list reload so the grid is redrawn once.
                    MultList.BeginUpdate()
                    MultList.SetObjects(OLVSpots)
                    MultList.SelectedObject = ps_SaveSelectedSpot
                    LastUserSelectedSpot = ps_SaveSelectedSpot
                    ' The stored index is -1 when nothing is selected.
                    LastUserSelectedSpotIndex = OLVSpots.IndexOf(ps_SaveSelectedSpot)
                    MultList.EndUpdate()
                End With
            Catch ex As Exception
                HandleError(ex)
            Finally
                ' Runs even after an error, so every SuspendLayout above gets its matching
                ' ResumeLayout.
                EnsureVisibility()
                ResumeLayout()
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Here orig is the list after removal and copy is the snapshot from before it. When the saved
    ''' spot is gone from orig and the sort is not descending by time, copy is scanned from indx,
    ''' and the first entry for which ContainsMatch against orig is True becomes the saved spot. For
    ''' example, if copy is A,B,C,D, indx is 1 and only D matches, D is chosen. The method sets
    ''' ps_SaveSelectedSpot and LastUserSelectedSpotIndex as well as returning the spot.
    ''' </summary>
    Private Function FindNextSpot(indx As Integer, orig As List(Of PacketSpot), copy As List(Of PacketSpot)) As PacketSpot
        Try
            With MultList
                ' A negative indx leaves the stored index unchanged and is then clamped to 0 for
                ' the scan.
                If indx > -1 Then LastUserSelectedSpotIndex = indx
                If indx < 0 Then indx = 0
                If orig.Contains(ps_SaveSelectedSpot) = False AndAlso IsDescendingTimeSort() = False Then
                    For i = indx To copy.Count - 1
                        If ContainsMatch(copy(i), orig) = True Then
                            ps_SaveSelectedSpot = copy(i)
                            Exit For
                        End If
                    Next
                End If

                ' This test looks at the OLVSpots field, not the orig parameter.
                If OLVSpots.IndexOf(ps_SaveSelectedSpot) = -1 AndAlso IsDescendingTimeSort() Then
                    ps_SaveSelectedSpot = Nothing
                End If

            End With

        Catch ex As Exception
            HandleError(ex)
        Finally
            EnsureVisibility()
        End Try

        Return ps_SaveSelectedSpot
    End Function

    ''' <summary>
    ''' True if the primary sort is by time descending, or by last heard descending, or if the
    ''' secondary sort is by time descending and the last sort column's header contains the star.
    ''' Cases are checked in order and each one returns True.
    ''' </summary>
    Private Function IsDescendingTimeSort() As Boolean
        Select Case True
            Case True = (IsTimeSort() AndAlso Sort_Order = SortOrder.Descending)
                Return True
            Case True = (IsLastHeardSort AndAlso Sort_Order = SortOrder.Descending)
                Return True
            Case True = (IsSecondaryTimeSort AndAlso SecondarySort_Order = SortOrder.Descending AndAlso LastSortColumn.Text.Contains("★"))
                Return True
        End Select
        Return False

    End Function

    ''' <summary>
    ''' Adds are handed to processStationSpotted and deletions to ProcessSpotDeleted. Both take
    ''' AMQLock themselves.
    ''' </summary>
    Private Sub ProcessPendingSpots()
        spotBuffer.ProcessAll(Sub(spots) processStationSpotted(spots), AddressOf ProcessSpotDeleted)
    End Sub

    Private Sub HandleStationSpotted(spots As IEnumerable(Of PacketSpot))
        spotBuffer.EnqueueAdd(spots)
    End Sub

    ''' <summary>
    ''' Every spot that passes CkAddToMultList either replaces, in the same row, the entry with the
    ''' same call, band and mode, or is appended to the list. Sorting happens once, after the lock
    ''' is released.
    ''' </summary>
    Private Sub processStationSpotted(spots As IEnumerable(Of PacketSpot))
        SyncLock AMQLock
            SuspendLayout()
            Dim selobj As PacketSpot = MultList.SelectedObject
            For Each spot In spots

                If CkAddToMultList(spot) Then
                    Dim i = OLVSpots.FindIndex(Function(x) x.IsSameCallBandMode(spot))
                    If i >= 0 Then
                        If OLVSpots(i) IsNot selobj Then
                            selobj = OLVSpots(i)
                        End If
                        OLVSpots(i) = spot

                        ' The saved selection still refers to the replaced object, so it is
                        ' pointed at the new spot and the selection survives the swap.
                        If selobj IsNot Nothing AndAlso ps_SaveSelectedSpot IsNot Nothing AndAlso ps_SaveSelectedSpot.IsSameCallBandMode(spot) Then
                            ps_SaveSelectedSpot = spot
                        End If
                    Else
                        OLVSpots.Add(spot)
                        ' New spots get their points at once only when the column is shown.
                        ' Replaced spots wait for the worker thread.
                        If IsPointsColumnVisible() Then spot.AMQComputeCachedPoints()
                        ' The stored index becomes -1 if the saved spot is not in the list.
                        LastUserSelectedSpotIndex = OLVSpots.IndexOf(ps_SaveSelectedSpot)
                    End If
                End If
            Next
            ResumeLayout()
        End SyncLock
        SortPacketSpots()
    End Sub

    ''' <summary>
    ''' Reloads the grid through InvokeIfRequired while holding AMQLock. The selection is read
    ''' before ReShowAll and set again if the reload changed it.
    ''' </summary>
    Private Sub HandleSpotsRefreshed()
        SyncLock AMQLock
            InvokeIfRequired(Me, Sub()
                                     MultList.BeginUpdate()
                                     DoWhileSuspendLayout(Me, Sub()
                                                                  ps_SaveSelectedSpot = MultList.SelectedObject
                                                                  ReShowAll()

                                                                  ' Assigns the selection only when it was lost or
                                                                  ' changed, so nothing is reassigned needlessly.
                                                                  If (ps_SaveSelectedSpot IsNot Nothing AndAlso
                                                                     ps_SaveSelectedSpot IsNot MultList.SelectedObject) Then
                                                                      MultList.SelectedObject = ps_SaveSelectedSpot
                                                                  End If
                                                                  EnsureVisibility()
                                                              End Sub)
                                     MultList.EndUpdate()
                                 End Sub)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Records the new contest name, unchecks the band summary menu, and runs the summary panel
    ''' handler and the resize handler again to redo panel state and layout. All of this happens
    ''' with layout suspended.
    ''' </summary>
    Private Sub HandleContestChanged(IsClearSerialNumbers As Boolean)
        DoWhileSuspendLayout(Me, Sub()
                                     CurrentContestStr = Station.CurrentContestInstance.ContestName
                                     mnu_SummaryTableBands.Checked = False
                                     mnu_ShowSummaryPanel_Click(Me, New EventArgs)
                                     ReShowAll()
                                     AvailableMultsAndQs_Resize(Me, New EventArgs)
                                 End Sub)
    End Sub

    Private Sub HandleWindowFocusSwapped()
        FocusRadio = Station.FocusRadio()
        NonFocusRadio = Station.NonFocusRadio()
    End Sub


    ''' <summary>
    ''' Ignores the first change after LastPacketSpotCallsign was set and clears that field. After
    ''' that, and only in a descending time sort with a spot selected, empty text clears the
    ''' selection back to the top item. Text that differs from the selected callsign clears it only
    ''' when PacketManager finds no spot for that call near the selected spot's frequency, ignoring
    ''' mode.
    ''' </summary>
    Private Sub HandleCallFrameChanged(CallText As String)
        If Not IsMultListCountZero() Then
            If LastPacketSpotCallsign.Length > 0 Then
                LastPacketSpotCallsign = ""
            Else
                If IsDescendingTimeSort() Then

                    If Not IsASpotSelected() Then
                        Exit Sub
                    End If

                    If CallText.Length > 0 Then

                        If Not MultList.SelectedObject Is Nothing AndAlso
                            CallText <> MultList.SelectedObject.callsign Then

                            ' Val reads the leading number of the freq string and gives 0 if there
                            ' is none.
                            If PacketManager.SpotNearFreqIgnoreMode(CallText, Val(MultList.SelectedObject.freq)) Is Nothing Then
                                ClearSelected_TopItem()
                            End If
                        End If
                    Else
                        ClearSelected_TopItem()
                    End If

                End If
            End If
        End If
    End Sub

    Private Sub DisplayCountsTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DisplayCountsTimer.Tick
        Try
            ' The timer is disabled before updating, so each time it is enabled it gives a single
            ' update.
            DisplayCountsTimer.Enabled = False
            UpdateDisplayCounts()
        Catch Ex As Exception
            HandleError(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The text changes only on odd counts. At -1 it shows (11+1)/2 = 6 secs, at 1 it shows 5, and
    ''' at 9 it shows 1.
    ''' </summary>
    Private Sub UpdateSpotTimerLabel()
        PauseLabel.Visible = True
        If SelectedSpotTimerCount Mod 2 <> 0 Then
            PauseLabel.Text = "Scrolling Pausing " & (11 - SelectedSpotTimerCount) / 2 & " secs"
        End If
    End Sub

    ''' <summary>
    ''' Runs every 500 ms. Moving the cursor off the form ends the pause early. Otherwise the count
    ''' rises, and at 11, twelve ticks after -1, the pause ends.
    ''' </summary>
    Private Sub SelectedSpotTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            If IsCursorOutsideAMQ() Then
                StopPause()
                Exit Sub
            End If

            MultList_MouseLeave(Me, New EventArgs)
            SelectedSpotTimerCount += 1

            UpdateSpotTimerLabel()

            If SelectedSpotTimerCount < 11 Then
                Exit Sub
            End If

            ' Ending the pause stops this timer, hides the label and clears IgnoreSpotTimer.
            ' RecentSpotTimer restarts only if LastHeardRounded is visible.
            SelectedSpotTimer.Enabled = False
            PauseLabel.Visible = False
            IgnoreSpotTimer = False
            RecentSpotTimer.Stop()
            If ColForName("LastHeardRounded").IsVisible Then RecentSpotTimer.Start()
            ' A sort that was deferred during the pause is done once here.
            If NeedToSort Then SortPacketSpots()
            NeedToSort = False
            If IsASpotSelected() Then
                RestoreSelectedSpot(False)
            End If

        Catch Ex As Exception
            HandleError(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The edges count as inside. With a 300x200 client area, a cursor at (300,200) is inside,
    ''' while one at (301,5) or (-1,5) is outside.
    ''' </summary>
    Private Function IsCursorOutsideAMQ() As Boolean
        Dim MousePosition As Point = Cursor.Position
        Dim ClientMousePos As Point = PointToClient(MousePosition)

        If ClientMousePos.X >= 0 AndAlso ClientMousePos.Y >= 0 Then
            If ClientMousePos.X <= ClientSize.Width AndAlso ClientMousePos.Y <= ClientSize.Height Then
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub StartSelectedSpotTimer()
        ' The pause is only used while a TelnetClient form is open. Without one, any pause is
        ' stopped instead.
        If Application.OpenForms.OfType(Of TelnetClient).FirstOrDefault Is Nothing Then
            StopPause()
            Exit Sub
        End If


        ' Calls within 500 of LastClick, as measured by TimeGetTime, do nothing.
        If (TimeGetTime() - LastClick) < 500 Then Exit Sub

        ' Disabling before setting the interval and enabling again restarts the countdown from the
        ' beginning.
        SelectedSpotTimer.Enabled = False
        SelectedSpotTimer.Interval = 500
        SelectedSpotTimerCount = -1
        UpdateSpotTimerLabel()
        SelectedSpotTimer.Enabled = True
        PauseLabel.Visible = True
        PauseLabel.BringToFront()
        RecentSpotTimer.Stop()
        If ColForName("LastHeardRounded").IsVisible Then RecentSpotTimer.Start()
    End Sub

    ''' <summary>
    ''' Switches between the two views with ShowQsMults. IgnoreSpotTimer is set only for the length
    ''' of the restore that puts the selected spot back, and is cleared right after.
    ''' </summary>
    Private Sub MultsQsButton_Click(sender As Object, e As EventArgs)
        StartSelectedSpotTimer()
        StopPause()
        ShowQsMults()


        If IsASpotSelected() Then
            IgnoreSpotTimer = True
            RestoreSelectedSpot(False)
            IgnoreSpotTimer = False
        End If

        SetFocusMainInvoker()
    End Sub

    Private Sub SetMultsQsButtonColorText()
        Dim qColor As Color
        If mnu_ShowQsAndMults.Checked Then
            qColor = AppStyles.QBackColor
            MultsQsButton.BackColor = qColor
            ' The doubled ampersand makes the button show a single "&" instead of marking a
            ' mnemonic.
            MultsQsButton.Text = "Mults && Qs"
        Else
            qColor = AppStyles.MultBackColor
            MultsQsButton.BackColor = qColor
            MultsQsButton.Text = "Mults only"
        End If

        ' The text color comes from the background color, and the button is drawn flat with no
        ' border when the form background is dark.
        MultsQsButton.ForeColor = ForeColorFor(MultsQsButton.BackColor)

        If Islightcolor(Me.BackColor) Then
            MultsQsButton.FlatStyle = FlatStyle.Standard
        Else
            MultsQsButton.FlatStyle = FlatStyle.Popup
            MultsQsButton.FlatAppearance.BorderSize = 0
        End If


    End Sub

    ''' <summary>
    ''' Styles the band and mode button the same way as MultsQsButton, but always uses the Q color.
    ''' </summary>
    Private Sub SetBandButtonColor()
        Dim qColor As Color = AppStyles.QBackColor

        BandModeButton.BackColor = qColor
        BandModeButton.ForeColor = ForeColorFor(BandModeButton.BackColor)

        If Islightcolor(Me.BackColor) Then
            BandModeButton.FlatStyle = FlatStyle.Standard
        Else
            BandModeButton.FlatStyle = FlatStyle.Popup
            BandModeButton.FlatAppearance.BorderSize = 0
        End If

    End Sub

    Private Sub BandModeButton_Click(sender As Object, e As EventArgs)

        SetBandsModes()

    End Sub

    ''' <summary>
    ''' Without the summary panel, the list sits at MultlistMinimumVisibleHeight and loses 20 more
    ''' pixels of height when FontSizer is shown, with FontSizer placed just above the list at the
    ''' right. With the panel, the table is centered. For example, a width of 500 and a table 300
    ''' wide give X = (486 - 300) / 2 = 93.
    ''' </summary>
    Private Sub RepositionTextLayoutPanels()

        If IsShowSummaryPanel = False Then
            If Not IsNothing(MultList) Then
                If FontSizer.Visible = False Then
                    MultList.Location = New Point(0, MultlistMinimumVisibleHeight)
                    MultList.Width = Me.Width - 20
                    MultList.Height = Me.Height - (BandModeButton.Height + TopOfUsableWindowConst + 5)
                Else
                    MultList.Location = New Point(0, MultlistMinimumVisibleHeight)
                    MultList.Width = Me.Width - 20
                    MultList.Height = Me.Height - (BandModeButton.Height + TopOfUsableWindowConst + 5 + 20)
                    FontSizer.Top = MultList.Top - FontSizer.Height
                    FontSizer.Left = Me.Width - FontSizer.Width - 2
                    FontSizer.BringToFront()
                End If
            End If
        Else
            If Not IsNothing(SumTbl) Then
                SumTbl.Location = New Point(((Me.Width - 14) - SumTbl.Size.Width) / 2, TopOfUsableWindowConst)
                PositionMultList()
                MultList.Width = Me.Width - 20
                FontSizer.Top = MultList.Top - FontSizer.Height
                FontSizer.Left = Me.Width - FontSizer.Width - 2
                FontSizer.BringToFront()
            End If
        End If

    End Sub

    Private Sub RedrawButtonsAndTextBoxes()
        BuildSumTable()
    End Sub

    ''' <summary>
    ''' Rebuilds the summary grid with one title column plus one column per band, and four rows:
    ''' band names, Mults, Qs and Total Qs. The first column is as wide as "Total Qs" and each band
    ''' column is as wide as "160" plus 8, both measured in the bold font. The method does nothing
    ''' until the form is loaded.
    ''' </summary>
    Private Sub BuildSumTable()
        If IsFormLoaded = False Then Exit Sub

        Try
            SumTbl.SuspendLayout()
            SumTbl.Visible = False

            ' Takes an array copy first because disposing a label removes it from the collection
            ' during the loop. Detaching the handler stops rebuilds from piling up handlers.
            For Each c As Control In SumTbl.Controls.Cast(Of Control)().ToArray()
                RemoveHandler c.MouseDown, AddressOf SumTbl_LabelMouseDown
                c.Dispose()
            Next
            SumTbl.Controls.Clear()
            SumTbl.RowStyles.Clear()
            SumTbl.ColumnStyles.Clear()

            ' When the panel is hidden the table is left empty. The Finally block still resumes
            ' layout.
            If IsShowSummaryPanel = False Then Exit Sub

            ToolTip1.SetToolTip(SumTbl, "xxx")

            ' The font grows by 0.5 for each FontSizer step, so a small font of 8 at step 2
            ' becomes 9.
            baseFont = AppStyles.CreateOrGetFont(AppStyles.SmallFont.FontFamily.Name, CSng(AppStyles.SmallFont.Size + 0.5 * FontSizer.Value))
            boldfont = AppStyles.CreateOrGetFont(baseFont, baseFont.Style Or FontStyle.Bold)

            Using grics = Me.CreateGraphics()
                Dim ColumnOneWidth As Integer = CInt(grics.MeasureString("Total Qs", boldfont).Width)
                Dim ColumnWidth As Integer = CInt(grics.MeasureString("160", boldfont).Width) + 8

                Dim RowHeight As Integer = CInt(grics.MeasureString("Total Qs", boldfont).Height)

                SetBandArray()

                ' UBound gives the last band index, so adding 2 gives the number of bands plus the
                ' title column. For example, five bands make six columns.
                Dim cols = UBound(LabelBands, 1) + 2
                Dim rows = 4

                With SumTbl

                    .ColumnCount = cols
                    .RowCount = rows
                    ' Integer division centers the table across the form's width.
                    .Location = New Point((Me.Width - (ColumnOneWidth + (cols - 1) * ColumnWidth)) \ 2, TopOfUsableWindowConst)
                    .Size = New Size(ColumnOneWidth + (cols - 1) * ColumnWidth, RowHeight * rows)
                    .Padding = New Padding(0)
                    .Margin = New Padding(0)

                    For i = 0 To rows - 1
                        SumTbl.RowStyles.Add(New RowStyle(SizeType.Absolute, CSng(RowHeight)))
                    Next
                    SumTbl.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, CSng(ColumnOneWidth)))
                    For i = 1 To cols - 1
                        SumTbl.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, CSng(ColumnWidth)))
                    Next

                    For i = 0 To cols - 1
                        For j = 0 To rows - 1

                            Dim label = New Label() With {
                                    .AutoSize = False,
                                    .TextAlign = ContentAlignment.MiddleCenter,
                                    .Margin = New Padding(0),
                                    .Padding = New Padding(0),
                                    .Dock = DockStyle.Fill}

                            ' Every label shares SumTbl_LabelMouseDown. Band header labels carry
                            ' Name "Band" and a Tag from LabelTags, and count labels carry their
                            ' row number (1 to 3) as Tag.
                            If i = 0 Then
                                label.Font = boldfont
                                label.TextAlign = ContentAlignment.MiddleLeft
                                Select Case j
                                    Case 0
                                        label.Text = ""
                                    Case 1
                                        label.Text = "Mults"
                                        ToolTip1.SetToolTip(label, "Click to mults on all bands above")
                                    Case 2
                                        label.Text = "Qs"
                                        ToolTip1.SetToolTip(label, "Click to show all Mults & Qs bands above")
                                    Case 3
                                        label.Text = "Total Qs"
                                        ToolTip1.SetToolTip(label, "Click to show all bands above")
                                End Select
                                AddHandler label.MouseDown, AddressOf SumTbl_LabelMouseDown
                            Else
                                AddHandler label.MouseDown, AddressOf SumTbl_LabelMouseDown
                                Select Case j
                                    Case 0
                                        label.Font = boldfont
                                        label.Text = LabelBands(i - 1)
                                        ToolTip1.SetToolTip(label, "Click to show only " & label.Text & "m spots, Shift+Click to add them")
                                        label.Name = "Band"
                                        label.Tag = LabelTags(i - 1)
                                    Case 1
                                        label.Font = baseFont
                                        label.Text = "0"
                                        ToolTip1.SetToolTip(label, "Click to show only " & LabelBands(i - 1) & "m Mults, Shift+Click to add them")
                                        label.Tag = j
                                    Case Else
                                        label.Font = baseFont
                                        label.Text = "0"
                                        ToolTip1.SetToolTip(label, "Click to show only " & LabelBands(i - 1) & "m Mults && Qs, Shift+Click to add them")
                                        label.Tag = j
                                End Select
                            End If
                            ' The arguments are column first, then row.
                            SumTbl.Controls.Add(label, i, j)

                        Next
                    Next

                    Controls.Add(SumTbl)
                    SumTbl.BringToFront()

                End With

            End Using
        Catch ex As Exception
            HandleError(ex)
        Finally
            ' PerformLayout forces the new grid to be laid out once the suspension ends.
            SumTbl.ResumeLayout()
            SumTbl.PerformLayout()
        End Try

    End Sub
End Class
End Namespace
