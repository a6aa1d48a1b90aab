' Keeps the network status window's grids, tabs and buttons in step with the multi-operator
' station list and with the application's colors and fonts. Timer and network events call
' UpdateNetworkStatus. It rebuilds StationsOLV and ResyncStatusOLV when their row counts differ
' from MultiOpMgr.mCol, calls UpdateStatus to refresh the rows of the visible tab, and then calls
' EnableDisableResyncButtons to gate the rescore buttons. AppStyler's ColorsChanged event restyles
' every control, while FontsChanged goes through the Resize handler, which also lays out the
' resync grid. Shared state includes IsMultiUser, MultiOpMgr, LastStation and
' BroadcastDisplayCount, plus Static caches of the station and column counts.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports HamBands
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Reflection.Emit

Namespace AlleRel.Net
Partial Public Class NetworkStatus
    Inherits SingletonWinform

    ''' <summary>
    ''' Declared WithEvents so the ColorsChanged and FontsChanged handlers below bind to it; it also
    ''' supplies ButtonStyle and the form colors used for the context menus.
    ''' </summary>
    Private WithEvents AppStyler As ApplicationStyles

    ''' <summary>
    ''' Handles layout and fonts together, and AppStyler_FontsChanged calls it directly, so any font
    ''' change also re-runs this layout.
    ''' </summary>
    Private Sub NetworkStatus_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            IsResetRadios = True
            If NetworkTabs.SelectedTab Is ResynchronizeTab Then
                ' On the Resynchronize tab the group box plus a 20 pixel margin is excluded, e.g.
                ' Height 600 with a 150 pixel group box gives TrueHeight 430.
                TrueHeight = Me.Height - ResyncGroupBox.Height - 20
            Else
                TrueHeight = Me.Height
            End If
            ' The resync grid sits 10 pixels below the group box and fills the tab control, less a
            ' 27 pixel bottom margin and 14 pixels of width.
            ResyncStatusOLV.Top = ResyncGroupBox.Top + ResyncGroupBox.Height + 10
            ResyncStatusOLV.Height = NetworkTabs.Height - ResyncStatusOLV.Top - 27
            ResyncStatusOLV.Width = NetworkTabs.Width - 14
            ' AdjustedFont is keyed by the form name, and the resync grid copies the result below,
            ' so both grids always share one font.
            StationsOLV.Font = AppStyles.AdjustedFont(Me.Name, AppStyles.SmallFont2)

            ' The "+#;-#;+0" format always shows a sign, e.g. base size 9 with FontSizer.Value -1
            ' gives "Font size = 9-1 points" and value 0 gives "9+0".
            ToolTip2.SetToolTip(FontSizer, $"Font size = {AppStyles.SmallFont2.Size}{Format(FontSizer.Value, "+#;-#;+0")} points")
            ResyncStatusOLV.Font = StationsOLV.Font

        Catch ex As Exception

            ' Layout errors are reported rather than thrown out of the Resize event.
            HandleError(ex)
        End Try
    End Sub
    Private Sub AppStyler_ColorsChanged() Handles AppStyler.ColorsChanged

        ' Font sizer visibility is re-read on every color change, not only at load.
        FontSizer.Visible = IsShowFontSizers

        Me.BackColor = AppStyles.FormBackColor
        ' These two style objects are shared by both grids (see the ResyncStatusOLV block), so
        ' headers look the same in normal, pressed and hot states in each grid.
        Dim hfs As HeaderFormatStyle = New HeaderFormatStyle
        StationsOLV.HeaderFormatStyle = hfs
        Dim hs As HeaderStateStyle = New HeaderStateStyle
        With StationsOLV
            .UseAlternatingBackColors = True
            .AlternateRowBackColor = AppStyles.GridAlternateColor
            .BackColor = AppStyles.GridMainColor
            .ForeColor = AppStyles.GridForeColor
            ' Grid lines are shown only when the grid background counts as light by Islightcolor.
            .GridLines = Islightcolor(.BackColor)

            hs.BackColor = .BackColor
            hs.ForeColor = .ForeColor

            .HeaderFormatStyle.Normal = hs
            .HeaderFormatStyle.Pressed = hs
            .HeaderFormatStyle.Hot = hs

            StationsTab.BackColor = .BackColor
            ' Tabs take a contrasting text color from ForeColorFor, while the check boxes and
            ' radio buttons below use the grid's ForeColor directly.
            StationsTab.ForeColor = ForeColorFor(.BackColor)

            OptionsTab.BackColor = .BackColor
            OptionsTab.ForeColor = ForeColorFor(.BackColor)
            ActionsTab.BackColor = .BackColor
            ActionsTab.ForeColor = ForeColorFor(.BackColor)

            ResynchronizeTab.BackColor = .BackColor
            ResynchronizeTab.ForeColor = ForeColorFor(.BackColor)
            RescoreContestButton.BackColor = AppStyles.ButtonBackColor
            RescoreContestButton.ForeColor = ForeColorFor(AppStyles.ButtonBackColor)
            ' Every action button copies RescoreContestButton's colors, so the button color is
            ' decided in one place.
            RescoreLastButton.BackColor = RescoreContestButton.BackColor
            RescoreLastButton.ForeColor = RescoreContestButton.ForeColor

            RescoreSinceButton.BackColor = RescoreContestButton.BackColor
            RescoreSinceButton.ForeColor = RescoreContestButton.ForeColor

            ResyncContestButton.BackColor = RescoreContestButton.BackColor
            ResyncContestButton.ForeColor = RescoreContestButton.ForeColor


            ResyncLastButton.BackColor = RescoreContestButton.BackColor
            ResyncLastButton.ForeColor = RescoreContestButton.ForeColor

            ResyncSinceButton.BackColor = RescoreContestButton.BackColor
            ResyncSinceButton.ForeColor = RescoreContestButton.ForeColor

            Run1RadioButton.BackColor = .BackColor
            Run1RadioButton.ForeColor = .ForeColor
            Run2RadioButton.ForeColor = .ForeColor
            ResyncGroupBox.ForeColor = .ForeColor
            RescoreGroupBox.ForeColor = .ForeColor

            TalkButton.BackColor = RescoreContestButton.BackColor
            TalkButton.ForeColor = RescoreContestButton.ForeColor

            TalkButton.BackColor = RescoreContestButton.BackColor
            TalkButton.ForeColor = RescoreContestButton.ForeColor

            BlockTXCheckBox.BackColor = .BackColor
            BlockTXCheckBox.ForeColor = .ForeColor

            BlockTxBandCheckBox.BackColor = .BackColor
            BlockTxBandCheckBox.ForeColor = .ForeColor

            BlockTxBandModeCheckBox.BackColor = .BackColor
            BlockTxBandModeCheckBox.ForeColor = .ForeColor

            StopTXCheckBox.BackColor = .BackColor
            StopTXCheckBox.ForeColor = .ForeColor

            StopTXCqOnlyCheckBox.BackColor = .BackColor
            StopTXCqOnlyCheckBox.ForeColor = .ForeColor

            StopNetworkingButton.BackColor = RescoreContestButton.BackColor
            StopNetworkingButton.ForeColor = RescoreContestButton.ForeColor

            ForceTimeSyncButton.BackColor = RescoreContestButton.BackColor
            ForceTimeSyncButton.ForeColor = RescoreContestButton.ForeColor

            ResetSerialNrButton.BackColor = RescoreContestButton.BackColor
            ResetSerialNrButton.ForeColor = RescoreContestButton.ForeColor

            SetPassButton.BackColor = RescoreContestButton.BackColor
            SetPassButton.ForeColor = RescoreContestButton.ForeColor

            EditComputerNamesButton.BackColor = RescoreContestButton.BackColor
            EditComputerNamesButton.ForeColor = RescoreContestButton.ForeColor

            RescoreTab.BackColor = .BackColor
            RescoreTab.ForeColor = ForeColorFor(.BackColor)

            CallStackTargetTab.BackColor = .BackColor
            CallStackTargetTab.ForeColor = ForeColorFor(.BackColor)
            MessagesTab.BackColor = .BackColor
            MessagesTab.ForeColor = ForeColorFor(.BackColor)
            .AlternateRowBackColor = AppStyles.GridAlternateColor
            .UseAlternatingBackColors = True

            RescoreRecommended.ForeColor = AppStyles.MultColor
            MessagesRTB.BackColor = .BackColor

            ' Flat style comes from AppStyler for each button, so buttons follow the chosen theme
            ' as well as its colors.
            RescoreContestButton.FlatStyle = AppStyler.ButtonStyle
            ResyncContestButton.FlatStyle = AppStyler.ButtonStyle
            TalkButton.FlatStyle = AppStyler.ButtonStyle
            StopNetworkingButton.FlatStyle = AppStyler.ButtonStyle
            ForceTimeSyncButton.FlatStyle = AppStyler.ButtonStyle
            SetPassButton.FlatStyle = AppStyler.ButtonStyle
            EditComputerNamesButton.FlatStyle = AppStyler.ButtonStyle
            ResetSerialNrButton.FlatStyle = AppStyler.ButtonStyle
            ResyncLastButton.FlatStyle = AppStyler.ButtonStyle
            ResyncSinceButton.FlatStyle = AppStyler.ButtonStyle
            RescoreLastButton.FlatStyle = AppStyler.ButtonStyle
            RescoreSinceButton.FlatStyle = AppStyler.ButtonStyle

            .Refresh()
        End With
        With ResyncStatusOLV
            .HeaderFormatStyle = hfs
            .HeaderFormatStyle.Normal = hs
            .HeaderFormatStyle.Pressed = hs
            .HeaderFormatStyle.Hot = hs
            .BackColor = AppStyles.GridMainColor
            .ForeColor = AppStyles.GridForeColor
            .AlternateRowBackColor = AppStyles.GridAlternateColor
            .UseAlternatingBackColors = True
        End With
        ' Context menus use the form colors, not the grid colors.
        ContextMenuStrip1.BackColor = AppStyler.FormBackColor
        ContextMenuStrip1.ForeColor = AppStyler.FormForeColor

        CopyClearMenuStrip.BackColor = ContextMenuStrip1.BackColor
        CopyClearMenuStrip.ForeColor = ContextMenuStrip1.ForeColor

        SetToolTipStyle(ToolTip2)

    End Sub
    ''' <summary>
    ''' Refreshes only the rows of whichever grid is on the visible tab, and re-sorts StationsOLV
    ''' only when the station count changed since the last call.
    ''' </summary>
    Private Sub UpdateStatus()

        Stopwatch.StartNew()
        ' Starting the cache at -1 makes the first call always sort, even with zero stations,
        ' since 0 differs from -1.
        Static usMyRunCountCached As Integer = -1
        Try
            ' Returns before MultiOpMgr is touched when networking is off.
            If IsMultiUser = False Then Exit Sub

            Dim stationsAsArray As MultiStation()
            stationsAsArray = MultiOpMgr.StationsAsArray

            ' Tabs are matched by caption: "Resynchronize" is compared after Trim so padded
            ' captions still match, while "Stations" must match exactly.
            If NetworkTabs.SelectedTab.Text = "Stations" Then
                StationsOLV.RefreshObjects(stationsAsArray)
            End If

            If NetworkTabs.SelectedTab.Text.Trim = "Resynchronize" Then
                ResyncStatusOLV.RefreshObjects(stationsAsArray)
            End If

            Dim stationCount As Integer = stationsAsArray.Count()
            ' E.g. cache 3 and now 4 stations: sort and cache 4; the next call with 4 stations
            ' skips the sort.
            If stationCount <> usMyRunCountCached Then
                StationsOLV.Sort()
            End If
            usMyRunCountCached = stationsAsArray.Count
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Font changes reuse the resize path, which reapplies the grid fonts and the tooltip text.
    ''' </summary>
    Private Sub AppStyler_FontsChanged() Handles AppStyler.FontsChanged
        NetworkStatus_Resize(Me, New EventArgs)
    End Sub
    Private Sub UpdateNetworkStatus()
        Dim doUpdateStatusStopwatch As New Stopwatch
        doUpdateStatusStopwatch.Start()

        Try
            If MultiOpMgr IsNot Nothing Then
                If MultiOpMgr.MyStation IsNot Nothing Then
                    ' Time sync can be forced only from the master station; the button is left as
                    ' it was when MultiOpMgr or MyStation is Nothing.
                    ForceTimeSyncButton.Enabled = MultiOpMgr.MyStation.IsMaster
                End If
            End If

            SetEmptyListMsg()

            Dim retStr As String = "Network Status " & Utility.LocalHostName & " " & Utility.LocalIP

            If IsMultiUser = False Then
                ' Forgets the hovered station once networking is off.
                LastStation = Nothing
            End If

            With StationsOLV

                ' When networking is switched off but rows remain, both grids are emptied and
                ' their columns rebuilt, so the empty-list message set above is what shows.
                If StationsOLV.Items.Count > 0 And IsMultiUser = False Then
                    StationsOLV.Clear()
                    Dim arL As New ArrayList

                    StationsOLV.SetObjects(arL)
                    StationsOLV.Invalidate(True)
                    StationsOLV.RebuildColumns()

                    ResyncStatusOLV.Clear()
                    ResyncStatusOLV.SetObjects(arL)
                    ResyncStatusOLV.Invalidate(True)
                    ResyncStatusOLV.RebuildColumns()

                End If
                ' Everything below runs only in networked mode with a manager present;
                ' EnableDisableResyncButtons is skipped too, because these exits leave the method.
                If IsMultiUser = False Then Exit Sub
                If MultiOpMgr Is Nothing Then Exit Sub
                ' Grids are rebuilt only when their row count differs from mCol; a change that
                ' keeps the count is left to the row refresh in UpdateStatus.
                If .Items.Count <> MultiOpMgr.mCol.Count Then
                    StationsOLV.Clear()
                    StationsOLV.SetObjects(MultiOpMgr.StationsAsArray)
                    StationsOLV.Invalidate(True)
                    StationsOLV.RebuildColumns()
                End If
                If ResyncStatusOLV.Items.Count <> MultiOpMgr.mCol.Count Then
                    ResyncStatusOLV.Clear()
                    ResyncStatusOLV.SetObjects(MultiOpMgr.StationsAsArray)
                    ResyncStatusOLV.Invalidate(True)
                    ResyncStatusOLV.RebuildColumns()
                End If

                UpdateStatus()

                ' The count shown is taken from StationsOLV's rows after any rebuild above.
                retStr &= " - " & CStr(.Items.Count) & " Stations in network"
                ' stn_GMTTimer increments the counter after each call, so the broadcast address
                ' appears while the count is 0 to 3, i.e. the first four timer ticks.
                If BroadcastDisplayCount < 4 Then
                    retStr = retStr & "  (((" & MultiOpMgr.BroadcastIP & ")))"
                End If
                ' The caption is assigned only when it changed, avoiding a repaint every tick.
                If retStr <> Me.Text Then
                    Me.Text = retStr
                End If

            End With

            EnableDisableResyncButtons()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Disables the three rescore buttons while any station reports a resync in progress and
    ''' re-enables them once none does; an empty station list leaves them enabled. Callers reach it
    ''' only after MultiOpMgr was checked for Nothing.
    ''' </summary>
    Private Sub EnableDisableResyncButtons()
        Dim stationsAsArray As MultiStation()

        stationsAsArray = MultiOpMgr.StationsAsArray

        For Each stn In stationsAsArray
            If stn.IsResyncInProgress Then
                RescoreContestButton.Enabled = False
                RescoreLastButton.Enabled = False
                RescoreSinceButton.Enabled = False
                Exit Sub
            End If

        Next
        RescoreContestButton.Enabled = True
        RescoreLastButton.Enabled = True
        RescoreSinceButton.Enabled = True


    End Sub
    ''' <summary>
    ''' Run 1 and Run 2 can be chosen only for multi-one or multi-two contests, read from
    ''' Station.CurrentContestInstance; layout is suspended while both are toggled.
    ''' </summary>
    Private Sub stn_ContestChanged(ByRef c As Contest, IsClearSerialNumbers As Boolean)

        DoWhileSuspendLayout(Me, Sub()
                                     Run1RadioButton.Enabled = False

                                     If Station.CurrentContestInstance.IsMultiOne OrElse Station.CurrentContestInstance.IsMultiTwo Then
                                         Run1RadioButton.Enabled = True
                                     End If
                                     Run2RadioButton.Enabled = Run1RadioButton.Enabled
                                 End Sub)

    End Sub
    ''' <summary>
    ''' Each timer tick refreshes the status, repairs the last column and counts broadcast displays
    ''' before the one-time check below.
    ''' </summary>
    Private Sub stn_GMTTimer()
        UpdateNetworkStatus()

        FixLastColumnBackColor()
        BroadcastDisplayCount += 1
        ' Static, so the custom configuration notice and ValidateComputerNames run at most once;
        ' without predefined stations the check is repeated on each tick.
        Static IsValidated As Boolean = False

        If MultiOpMgr Is Nothing Then Exit Sub

        If IsValidated = False Then
            If MultiOpMgr.IsPredefinedStations Then
                IsValidated = True
                With aNIMB
                    .NIMBIconType = NIMBIcon.Information
                    .Title.Text = "You are using a custom networking configuration. "
                    .AppendText("You are not using network autoconfiguration. Stations are defined in Network Status/Actions/Edit Computer Addresses", ForeColor, True)
                End With
                ValidateComputerNames()
            End If

        End If

    End Sub
    Private Sub FixLastColumnBackColor()
        Static usMyColumnCount As Integer = 0
        If StationsOLV.Columns.Count <> usMyColumnCount Then
            ' When the column count changes, the last column in display order is made to fill free
            ' space, and the one pixel width nudge forces the resize that repaints it.
            StationsOLV.ColumnsInDisplayOrder(StationsOLV.Columns.Count - 1).FillsFreeSpace = True
            'dont ask - this forces a resize which properly the BackColor of the last column
            Me.Width += 1
            Me.Width -= 1
            usMyColumnCount = StationsOLV.Columns.Count
        End If
    End Sub
    Private Sub stn_NetworkStatus()
        UpdateNetworkStatus()
    End Sub

    Private Sub stn_Run1Run2Changed()
        ' The radio buttons mirror IsRun2, keeping exactly one of them checked.
        Run1RadioButton.Checked = Not IsRun2
        Run2RadioButton.Checked = IsRun2
    End Sub

    Private Sub SetEmptyListMsg()

        ' The empty-list text depends on whether networking is off or simply has no stations.
        If IsMultiUser = False Then
            StationsOLV.EmptyListMsg = "Networked Computer Mode is off" & vbCrLf & "Click here to turn on"
        Else
            StationsOLV.EmptyListMsg = "No Stations are defined" & vbCrLf & "Use Status/Actions/Edit Computer Addresses to define them"
        End If
    End Sub

    Private Sub StationsOLV_BeforeSorting(sender As Object, e As BeforeSortingEventArgs) Handles StationsOLV.BeforeSorting
        Try
            If e Is Nothing Then Exit Sub
            If e.ColumnToSort Is Nothing Then Exit Sub
            ' Only the Band column gets a custom sorter, which sorts by the clicked column with
            ' Running as an ascending secondary key; once set, the sorter is not cleared here.
            If e.ColumnToSort.AspectName = "Band" Then
                StationsOLV.CustomSorter = Sub(column As OLVColumn, order As SortOrder)
                                               StationsOLV.ListViewItemSorter = New ColumnComparer(column, order, Running, SortOrder.Ascending)
                                           End Sub
            End If

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub StationsOLV_CellEditStarting(sender As Object, e As CellEditEventArgs) Handles StationsOLV.CellEditStarting
        ' Station rows are read-only: every cell edit is cancelled.
        e.Cancel = True
    End Sub

    Private Sub StationsOLV_CellOver(sender As Object, e As CellOverEventArgs) Handles StationsOLV.CellOver
        If e.Item Is Nothing Then Exit Sub
        If e.Item.RowObject Is Nothing Then Exit Sub

        ' The hovered row becomes LastStation, and the reconnect menu item's check mark is synced
        ' to that station's setting.
        LastStation = e.Item.RowObject

        PreventAutomaticReconnectAttemptsToolStripMenuItem.Checked = LastStation.IsPreventReconnectAttempts
    End Sub

    Private Sub StationsOLV_CellToolTipShowing(sender As Object, e As ToolTipShowingEventArgs) Handles StationsOLV.CellToolTipShowing
        e.IsBalloon = True
        ' The balloon tooltip shows the station's Description for any hovered cell.
        e.Text = CType(e.Item.RowObject, MultiStation).Description()
    End Sub
    Private Sub StationsOLV_DoubleClick(sender As Object, e As EventArgs) Handles StationsOLV.DoubleClick
        ' The flag is set before calling the Talk handler so that handler can see the call came
        ' from a double-click.
        DoubleClickPressed = True
        TalkToolStripMenuItem_Click(Me, New EventArgs)
    End Sub

End Class
End Namespace
