' Drives the network status form's stations grid, its per-station context menu, and the resync,
' rescore and tab controls. FormatCell colours grid cells from each MultiStation row's state. Most
' menu handlers act on LastStation, do nothing when it is Nothing, and hand focus back with
' SetFocusMain(True). Timer1 re-arms itself every 20 seconds to rebroadcast the NetBIOS name and
' to run CheckForRescoreNeeded, which rescores once no station is still resyncing. The resync
' buttons pass a time window to MultiOpMgr.CheckSums and then switch to the Resynchronize tab,
' whose Selecting handler resizes the form.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net.NetworkInformation
Imports AlleRel.AlleRelCommon
Imports AlleRel.Qso
Imports System.IO
Imports BrightIdeasSoftware

Namespace AlleRel.Net
Partial Public Class NetworkStatus
    Inherits SingletonWinform

    ''' <summary>
    ''' Colours one cell at a time. The cast to FormatRowEventArgs works because ObjectListView's
    ''' FormatCellEventArgs derives from it, so the row's MultiStation is reachable from the cell
    ''' event.
    ''' </summary>
    Private Sub StationsOLV_FormatCell(sender As Object, e As FormatCellEventArgs) Handles StationsOLV.FormatCell

        ' With no MultiOpMgr, no cell is recoloured and the grid keeps its default colours.
        If IsNotObject(MultiOpMgr) Then Exit Sub

        Select Case e.Column.AspectName

            Case "IsRun1Run2Status"

                ' Only the first two characters are compared, so "2" or "M" match only when the
                ' whole status is that single character. For example, "M" is highlighted, but "M1"
                ' yields "M1" and falls to Case Else.
                Select Case Strings.Left(CType(CType(e, FormatRowEventArgs).Item.RowObject, MultiStation).IsRun1Run2Status, 2)

                    Case "2", "M"

                        e.SubItem.BackColor = AppStyles.MultiMultBackColor
                        e.SubItem.ForeColor = ForeColorFor(AppStyles.MultiMultBackColor)

                    Case Else

                        e.SubItem.BackColor = AppStyler.FormBackColor
                        e.SubItem.ForeColor = ForeColorFor(e.SubItem.BackColor)

                End Select

        End Select

        ' The status colour above applies to every row, but the connection and message colours
        ' below are skipped for this computer's own row.
        If CType(CType(e, FormatRowEventArgs).Item.RowObject, MultiStation).IsMyStation Then Exit Sub

        Select Case e.Column.AspectName

            Case "ComputerName"

                ' The computer name counts as healthy only when the writer is connected and the
                ' station is also serving. If either is false, the cell is painted MultColor.
                If CType(CType(e, FormatRowEventArgs).Item.RowObject, MultiStation).IsWriterConnected AndAlso
                   CType(CType(e, FormatRowEventArgs).Item.RowObject, MultiStation).IsServing Then

                    ' A healthy cell copies the back colour of sub-item 1 of the same grid row so
                    ' it blends in, while its fore colour is chosen against GridMainColor.
                    e.SubItem.BackColor = StationsOLV.Items(CType(e, FormatRowEventArgs).RowIndex).SubItems(1).BackColor
                    e.SubItem.ForeColor = ForeColorFor(AppStyles.GridMainColor)

                Else

                    e.SubItem.BackColor = AppStyles.MultColor
                    e.SubItem.ForeColor = ForeColorFor(AppStyles.MultColor)

                End If

            Case "IsWriterConnected"

                If CType(CType(e, FormatRowEventArgs).Item.RowObject, MultiStation).IsWriterConnected Then

                    e.SubItem.BackColor = StationsOLV.Items(CType(e, FormatRowEventArgs).RowIndex).SubItems(1).BackColor
                    e.SubItem.ForeColor = ForeColorFor(AppStyles.GridMainColor)

                Else

                    e.SubItem.BackColor = AppStyles.MultColor
                    e.SubItem.ForeColor = ForeColorFor(AppStyles.MultColor)

                End If

            Case "IsReaderConnected"

                ' This column's colour follows IsServing, not IsReaderConnected.
                If CType(CType(e, FormatRowEventArgs).Item.RowObject, MultiStation).IsServing Then

                    e.SubItem.BackColor = StationsOLV.Items(CType(e, FormatRowEventArgs).RowIndex).SubItems(1).BackColor
                    e.SubItem.ForeColor = ForeColorFor(AppStyles.GridMainColor)

                Else

                    e.SubItem.BackColor = AppStyles.MultColor
                    e.SubItem.ForeColor = ForeColorFor(AppStyles.MultColor)

                End If

            Case "Message"

                'f1 Cq Message
                'f2 Exchange
                'f3 His Call
                'f4 My Call
                'f5 CYRETEC TU
                'f6 Sked TU
                'f7 Sked or CQ Message
                'f9 Play Wav  no color change

                Select Case Strings.Left(CType(CType(e, FormatRowEventArgs).Item.RowObject, MultiStation).Message, 2)

                    ' Messages are matched on their first two characters. For these keys only the
                    ' fore colour is recomputed against the existing back colour, and messages
                    ' matching no case keep their colours unchanged.
                    Case "F2", "F5", "F6", "F7", "F8", "F9", "F10"

                        e.SubItem.ForeColor = ForeColorFor(e.SubItem.BackColor)


                    ' The F3 prefix gets the MultiMultBackColor highlight.
                    Case "F3"

                        e.SubItem.BackColor = AppStyles.MultiMultBackColor
                        e.SubItem.ForeColor = ForeColorFor(AppStyles.MultiMultBackColor)

                    ' The F1 and F4 prefixes get the MultBackColor highlight.
                    Case "F1", "F4"

                        e.SubItem.BackColor = AppStyles.MultBackColor
                        e.SubItem.ForeColor = ForeColorFor(AppStyles.MultBackColor)

                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Shows the selected station's connection history as text in a modal MsgForm, and returns
    ''' focus to the main window only after that dialog closes.
    ''' </summary>
    Private Sub ShowConnectionLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowConnectionLogToolStripMenuItem.Click
        If LastStation Is Nothing Then
            Exit Sub
        End If
        Dim msg As New MsgForm
        msg.MessageText.Text = LastStation.ConnectionHistory()
        msg.ShowDialog()
        SetFocusMain(True)
    End Sub

    Private Sub CallForHelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CallForHelpToolStripMenuItem.Click
        If LastStation Is Nothing Then Exit Sub
        ' The help request is sent with the station's computer name at the front of the text.
        MultiOpMgr.SendMessage(LastStation.ComputerName & " needs assistance.", True)
        SetFocusMain(True)
    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        ShowHelp(18)
    End Sub


    ''' <summary>
    ''' Toggles the selected station as call-stack target, then clears the flag on every other
    ''' station, so at most one station is ever the target. For example, if A is the target and B is
    ''' chosen, B becomes true and A false; choosing B again leaves no target.
    ''' </summary>
    Private Sub TargetForCallStackingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TargetForCallStackingToolStripMenuItem.Click
        If LastStation Is Nothing Then Exit Sub

        ' This computer's own station is refused before any flag changes.
        If LastStation.IsMyStation Then
            MsgBox("You can't make your own station the call stack target", MsgBoxStyle.Exclamation, "Target not set")
            Exit Sub
        End If

        LastStation.IsCallStackTarget = Not LastStation.IsCallStackTarget

        For Each stn As MultiStation In MultiOpMgr.StationsAsArray
            If stn IsNot LastStation Then
                stn.IsCallStackTarget = False
            End If
        Next

        SetFocusMain(True)

    End Sub

    Private Sub PassCurrentLastQSOToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PassCurrentLastQSOToolStripMenuItem.Click
        If LastStation Is Nothing Then
            Exit Sub
        End If

        PassCurrentLastQSO(LastStation)
        SetFocusMain(True)
    End Sub

    Private Sub CloseConnectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseConnectionToolStripMenuItem.Click
        If LastStation Is Nothing Then
            Exit Sub
        End If
        ' After the writer closes, RaiseNetworkStatus runs so the status display picks up the
        ' change.
        LastStation.CloseWriter()
        Station.RaiseNetworkStatus()
        SetFocusMain(True)

    End Sub

    Private Sub OpenConnectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenConnectionToolStripMenuItem.Click
        If LastStation Is Nothing Then
            Exit Sub
        End If
        ' The status is raised only after a 400 ms pause following the open request.
        LastStation.OpenWriterConnection()
        sSleep(400)
        Station.RaiseNetworkStatus()
        SetFocusMain(True)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached with AddHandler or called directly.
    ''' </summary>
    Sub mnu_SendMessage_Click(eventSender As System.Object, eventArgs As System.EventArgs)

        If LastStation Is Nothing Then Exit Sub

        Dim theMessage As String = InputBox("Enter message for " & LastStation.ComputerName, "Send Message")
        ' Len of a non-empty string converts to True. An empty entry, which InputBox also returns
        ' on Cancel, sends nothing and leaves focus where it is.
        If Len(theMessage) Then
            MultiOpMgr.SendMessage(LastStation.ComputerName & " " & theMessage, False)
            SetFocusMain(True)
        End If
    End Sub

    Private Sub PreventAutomaticReconnectAttemptsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PreventAutomaticReconnectAttemptsToolStripMenuItem.Click

        ' The check mark is flipped before the station test, so it toggles even when no station is
        ' selected; in that case no station receives the value.
        PreventAutomaticReconnectAttemptsToolStripMenuItem.Checked = Not PreventAutomaticReconnectAttemptsToolStripMenuItem.Checked


        If LastStation Is Nothing Then
            Exit Sub
        End If
        LastStation.IsPreventReconnectAttempts = PreventAutomaticReconnectAttemptsToolStripMenuItem.Checked
        UpdateStatus()
        SetFocusMain(True)
    End Sub


    ''' <summary>
    ''' Pressing the mouse on the grid while networked mode is off invokes the first entry window's
    ''' multi-op mode menu handler. The buttons are then synced to whatever IsMultiUser became.
    ''' </summary>
    Private Sub StationsOLV_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles StationsOLV.MouseDown
        If IsMultiUser = False Then
            Station.EntryWindowFor(1).mnu_MultiOpMode_Click(Me, New EventArgs)
            ForceTimeSyncButton.Enabled = IsMultiUser
            ResetSerialNrButton.Enabled = IsMultiUser
            TalkButton.Enabled = IsMultiUser
        Else
            TalkButton.Enabled = IsMultiUser
        End If
    End Sub

    ''' <summary>
    ''' Grid layout state is kept in NetworkStatus.ini under the user system files folder.
    ''' </summary>
    Private Function GridStateFileName() As String
        Return Path.Combine(FilePathMgr.FolderPathUserSystemFiles, "NetworkStatus.ini")
    End Function

    ''' <summary>
    ''' After the adjusted font is stored, the resize handler is called directly to relay the form
    ''' out. Focus is then returned both directly and through the invoker.
    ''' </summary>
    Private Sub FontSizer_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer.ValueChanged
        AppStyles.SetAdjustedFont(Me.Name, CInt(FontSizer.Value))
        NetworkStatus_Resize(Me, New EventArgs)
        SetFocusMain(True)
        SetFocusMainInvoker()
    End Sub

    ''' <summary>
    ''' The timer stops itself while it works and restarts at a fixed 20000 interval, so ticks
    ''' cannot overlap. The Static value survives between ticks and starts at 0, so the first tick
    ''' always passes the 10000 guard.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Static PreviousNetworkTimer As Int64 = 0

        Timer1.Stop()
        Timer1.Interval = 20000

        If IsMultiUser AndAlso MultiOpMgr IsNot Nothing And TimeGetTime() > (PreviousNetworkTimer + 10000) Then 'don't ask for broadcast everytime
            N1MMIF.BroadcastNetBiosName()
        End If
        ' The stamp is refreshed on every tick, whether or not a broadcast was sent.
        PreviousNetworkTimer = TimeGetTime()
        BroadcastDisplayCount = 0
        CheckForRescoreNeeded()

        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Runs once per tick and returns early in order: when there is no manager, when a rescore is
    ''' already done and none is requested, or when neither the checkbox nor a request asks for one.
    ''' It also returns while any station is still resyncing, so the check is simply retried on a
    ''' later tick.
    ''' </summary>
    Private Sub CheckForRescoreNeeded()

        If MultiOpMgr Is Nothing Then Exit Sub

        If IsRescoreDone And MultiOpMgr.IsRescoreRequested = False Then Exit Sub

        If RescoreWhenDoneCheckBox.Checked = False AndAlso MultiOpMgr.IsRescoreRequested = False Then Exit Sub

        For Each stn As MultiStation In MultiOpMgr.StationsAsArray
            If stn.IsResyncInProgress Then
                Exit Sub
            End If
        Next

        ' The first station reporting Fixed above zero triggers a full rescore and shows the hint.
        ' On this path the request and done flags are left unchanged.
        For Each stn As MultiStation In MultiOpMgr.StationsAsArray
            If stn.Fixed > 0 Then
                'We have resynced old qsos, time to rescore.
                RescoreRecommended.Visible = True
                DBSupport.RescoreContest(Station.CurrentContest, 0, #1/1/1900#)
                Exit Sub
            End If
        Next

        ' Reached only when no station has fixed QSOs, so the request is cleared and the work
        ' marked done.
        MultiOpMgr.IsRescoreRequested = False
        IsRescoreDone = True

    End Sub

    ''' <summary>
    ''' The selected station becomes master for Telnet time sync, and UpdateStatus redraws the form
    ''' to show it.
    ''' </summary>
    Private Sub SetStationAsMasterForTelnetTimeSyncToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetStationAsMasterForTelnetTimeSyncToolStripMenuItem.Click

        If LastStation Is Nothing Then
            Exit Sub
        End If
        MultiOpMgr.SetMaster(LastStation)
        UpdateStatus()
        SetFocusMain(True)

    End Sub

    Private Sub StationsOLV_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles StationsOLV.MouseUp

    End Sub

    Private Sub NetworkStatus_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        SizeLabel()
    End Sub

    ''' <summary>
    ''' With no selected station, TalkStn keeps its earlier value before the talk starts.
    ''' </summary>
    Private Sub TalkToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TalkToolStripMenuItem.Click

        If LastStation IsNot Nothing Then
            TalkStn = LastStation.ComputerName
        End If
        TalkToAnotherStation()
    End Sub


    ''' <summary>
    ''' Columns are first fitted to their content, then overridden one by one by header text. The
    ''' last column in display order is set to fill the remaining space.
    ''' </summary>
    Private Sub mnu_AutoSetColumnWidths_Click(sender As System.Object, e As System.EventArgs) Handles mnu_AutoSetColumnWidths.Click

        Dim ii As Integer
        StationsOLV.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        StationsOLV.AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)

        ii = StationsOLV.AllColumns.Count

        Dim last As OLVColumn = Nothing
        Try

            For Each col As OLVColumn In StationsOLV.ColumnsInDisplayOrder
                col.FillsFreeSpace = False
                last = col

                ' Upper-casing the header makes these matches case-insensitive.
                Select Case col.Text.ToUpper
                    Case "COMPUTER", "IP ADDRESS", "OP" 'computername column
                        ' Width is the widest value of this column's aspect over all stations,
                        ' plus a space.
                        col.Width = FindWidestText(col)

                    Case "PASS", "FREQ" 'pass or frequency column
                        ' Frequency width is the larger of radio 1's frequency in N2 format and
                        ' the "00000.00" template. For example, 14025.5 renders as "14,025.50" in
                        ' a culture with thousands separators, which is wider than the template.
                        col.Width = TextRenderer.MeasureText(Station.RadioFor(1).Frequency.ToString("N2"), StationsOLV.Font).Width
                        col.Width = Max(col.Width, TextRenderer.MeasureText("00000.00", StationsOLV.Font).Width)

                    Case "MSG"  'message column
                        col.Width = TextRenderer.MeasureText("CQ Message", StationsOLV.Font).Width

                    Case "M"
                        col.Width = TextRenderer.MeasureText("M ", StationsOLV.Font).Width

                    Case "SND"             'Run1Run2 status
                        col.Width = TextRenderer.MeasureText("Snd ", StationsOLV.Font).Width

                    Case "RCV"
                        col.Width = TextRenderer.MeasureText("Rcv ", StationsOLV.Font).Width

                    Case Else

                        ' Other columns only grow to fit their header plus a space; they are never
                        ' narrowed here.
                        Dim fixwidth4 As Integer = TextRenderer.MeasureText(col.Text & " ", StationsOLV.Font).Width

                        If fixwidth4 > col.Width Then
                            col.Width = fixwidth4
                        End If

                End Select

            Next

            ' With no displayed columns, last is still Nothing, and the exception that follows
            ' goes to HandleError.
            last.FillsFreeSpace = True
            Me.Width = Me.Width + 1
            Me.Width = Me.Width - 1 'this refreshes/autosizes the last column

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Calls the member named by the column's AspectName on each station through CallByName, so
    ''' that name must be callable as a method. The result is 0 when there are no stations. With no
    ''' As clause, the function's return type is Object.
    ''' </summary>
    Private Function FindWidestText(column As OLVColumn)

        Dim maxWidth As Integer = 0

        For Each stn As MultiStation In MultiOpMgr.StationsAsArray
            maxWidth = Max(maxWidth, TextRenderer.MeasureText(CallByName(stn, column.AspectName, CallType.Method) & " ", StationsOLV.Font).Width)
        Next

        Return maxWidth

    End Function

    Private Sub StopNetworkingButton_Click(sender As System.Object, e As System.EventArgs) Handles StopNetworkingButton.Click
        Try

            ' While running networked, disabling needs an explicit Yes; the default button is No,
            ' and any other answer leaves the mode on.
            If IsMultiUser And IsRuntime() Then

                If CInt(MsgBox("Networked-computer mode should Not be disabled during a contest." & vbCr & vbCr &
                                "To disable a non-working computer, right click its row in the Stations pane" & vbCr &
                                "And choose 'Prevent Automatic Reconnect Attempts'." & vbCr & vbCr &
                                "Are you sure you want to disable Networked-computer mode?", vbYesNo + vbCritical + vbDefaultButton2, "Warning")) <> vbYes Then

                    Exit Sub
                End If

            End If


            If IsMultiUser = True Then
                ' The flag is cleared before StartStopMultiUserMode runs, so that call sees
                ' networked mode already off.
                IsMultiUser = False
                TelnetDirectAllow.Visible = False
                DontSendTelnet.Visible = False
                Station.EntryWindowFor(1).StartStopMultiUserMode()
            End If

            ' The setting is saved even when the mode was already off.
            SaveCYRETECSetting("MultiOp Mode", IsMultiUser)

            NetworkTabs.SelectedTab = StationsTab
            StopNetworkingButton.Enabled = IsMultiUser
            ForceTimeSyncButton.Enabled = IsMultiUser
            ResetSerialNrButton.Enabled = IsMultiUser
            TalkButton.Enabled = IsMultiUser
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub Networktabs_Selecting(sender As Object, e As System.Windows.Forms.TabControlCancelEventArgs) Handles NetworkTabs.Selecting
        ' PriorTab is Static, so it holds the tab recorded on the previous call of this handler.
        Static PriorTab As TabPage

        StopNetworkingButton.Enabled = IsMultiUser
        ResyncContestButton.Enabled = IsMultiUser
        ResyncSinceButton.Enabled = IsMultiUser
        ResyncLastButton.Enabled = IsMultiUser

        mnu_ConfigDontWorkNonMults.Checked = IsDontWorkNonMults

        Run1RadioButton.Checked = Not IsRun2
        Run2RadioButton.Checked = Not Run1RadioButton.Checked

        FontSizer.Visible = (NetworkTabs.SelectedTab Is StationsTab)


        If NetworkTabs.SelectedTab Is ResynchronizeTab Then
            ' The Resynchronize tab makes the form taller by the group box height plus 20; every
            ' other tab restores TrueHeight.
            Me.Height = TrueHeight + ResyncGroupBox.Height + 20
        Else
            Me.Height = TrueHeight
        End If


        If NetworkTabs.SelectedTab Is MessagesTab Then
            MessageCount = 0
            MessagesTab.Text = "Messages"
        End If

        ' The Telnet option visibility is set only on the Options tab while running networked with
        ' this station; otherwise it is skipped.
        If Not (NetworkTabs.SelectedTab Is OptionsTab) Then GoTo SetPriorTab

        If Not IsMultiUserAndMultiOpMgrMyStation() Then GoTo SetPriorTab

        ' The master station sees DontSendTelnet, and every other station sees TelnetDirectAllow.
        If CType(MultiOpMgr, MultiOpManager).IsMaster Then
            TelnetDirectAllow.Visible = False
            DontSendTelnet.Visible = True
        Else
            TelnetDirectAllow.Visible = True
            DontSendTelnet.Visible = False
        End If

SetPriorTab:
        ' When the previous call recorded the Resynchronize tab, the rescore hint is hidden.
        If PriorTab Is ResynchronizeTab Then
            RescoreRecommended.Visible = False
        End If
        PriorTab = NetworkTabs.SelectedTab
    End Sub

    Private Sub ResyncSinceButton_Click(sender As System.Object, e As System.EventArgs) Handles ResyncSinceButton.Click

        Try
            RescoreRecommended.Visible = False

            IsResetRadios = True
            ' Date and time come from separate pickers and are joined through text, so seconds are
            ' dropped. For example, date D and time 14:30 give a window from D 14:30 to two days
            ' later at 14:30.
            Dim theDate As String = Format(ResyncDatePicker.Value, "yyyy-MM-dd")
            Dim theTime As String = Format(ResyncTimePicker.Value, "HH:mm")
            Dim since As Date = CDate(theDate & " " & theTime)
            ShowStatus("Resync period: " & uTS(since) & "  to  " & uTS(DateAdd(DateInterval.Day, 2, since)), False, False, 1, False)
            ShowMessage("Resync period: " & uTS(since) & "  to  " & uTS(DateAdd(DateInterval.Day, 2, since)))
            MultiOpMgr.CheckSums(since, DateAdd(DateInterval.Day, 2, since), MultiOpMgr.ResyncPeriod, ResyncAllCheckBox.Checked, RescoreWhenDoneCheckBox.Checked)
            ShowStatus("", False, False, 1, False)
            ' Selecting this tab runs the Selecting handler, which resizes the form for the resync
            ' group.
            NetworkTabs.SelectedTab = ResynchronizeTab

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub ResyncLastButton_Click(sender As System.Object, e As System.EventArgs) Handles ResyncLastButton.Click
        Try
            RescoreRecommended.Visible = False

            IsResetRadios = True

            ' Val gives 0 for blank or non-numeric text, so the box falls back to 4 hours and
            ' shows it. For example, "6" sets since to six hours before GMTNow.
            If Val(ResyncLastNHours.Text) = 0 Then
                ResyncLastNHours.Text = "4"
            End If

            Dim since As Date = DateAdd(DateInterval.Hour, -1 * Val(ResyncLastNHours.Text), GMTNow)

            ShowStatus("Resync period: " & uTS(since) & "  to  " & uTS(GMTNow()), False, False, 1, False)
            ShowMessage("Resync period: " & uTS(since) & "  to  " & uTS(GMTNow()))
            ' GMTNow is read again for the window end, so the end is slightly later than the time
            ' used to compute since.
            MultiOpMgr.CheckSums(since, GMTNow, MultiOpMgr.ResyncPeriod, ResyncAllCheckBox.Checked, RescoreWhenDoneCheckBox.Checked)
            ShowStatus("", False, False, 1, False)
            NetworkTabs.SelectedTab = ResynchronizeTab

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' After a manual rescore the button is disabled.
    ''' </summary>
    Private Sub RescoreContestButton_Click(sender As System.Object, e As System.EventArgs) Handles RescoreContestButton.Click
        DBSupport.RescoreContest(Station.CurrentContest, 0, #1/1/1900#)
        RescoreContestButton.Enabled = False
    End Sub


End Class
End Namespace
