' Event handlers for the multi-operator network status form. They cover rescoring the contest from
' a chosen time, choosing Run 1 or Run 2 logging, starting a checksum resync, mutually exclusive
' transmit-blocking options, call-stack target radios, message tracing to a file and pass
' frequencies. Most handlers copy a control's state into a shared flag (IsRun2,
' IsDontWorkNonMults, IsPartnerLogging and so on) and persist it at once through
' SaveCYRETECSetting. Changes to the transmit-blocking options are also pushed to
' MultiOpMgr.MyStation and broadcast. Station events that may arrive off the UI thread go through
' the stn_ handlers, which use BeginInvoke to queue the real work on the form's thread.
Imports System.Data.SQLite
Imports BrightIdeasSoftware
Imports AlleRel.Net
Imports Net.AlleRel.NameLookup

Namespace AlleRel.Net
Partial Public Class NetworkStatus
    Inherits SingletonWinform

#Region "RxTx"
    ''' <summary>
    ''' Val returns 0 for empty, non-numeric or zero text, so in those cases the box is reset to 4
    ''' hours before it is used. The button stays disabled after the rescore starts.
    ''' </summary>
    Private Sub RescoreLastButton_Click(sender As Object, e As EventArgs) Handles RescoreLastButton.Click
        If Val(RescoreLastNHours.Text) = 0 Then
            RescoreLastNHours.Text = "4"
        End If

        ' The cutoff is GMTNow minus N hours. For example, "6" entered at 14:00 gives a rescore of
        ' everything since 08:00.
        Dim LastN = DateAdd(DateInterval.Hour, -1 * Val(Me.RescoreLastNHours.Text), GMTNow)
        RescoreContest(Station.CurrentContest, 0, LastN)
        RescoreLastButton.Enabled = False

    End Sub

    ''' <summary>
    ''' Reads Run2RadioButton into IsRun2. In a multi-one contest it also sets the "don't work
    ''' non-mults" menu item. With Run 2, the listed contests set it off and all others set it on.
    ''' With Run 1, both branches set it off. Setting Checked fires
    ''' mnu_ConfigDontWorkNonMults_CheckedChanged only when the value actually changes, so the
    ''' explicit copy and save that follow keep the flag and the stored setting right even when the
    ''' handler doesn't fire.
    ''' </summary>
    Sub SetRun1Run2()
        IsRun2 = Run2RadioButton.Checked()
        If IsRun2 Then
            If Station.CurrentContestInstance.IsMultiOne Then
                Select Case Station.CurrentContest.Name()
                    Case "ARRLDXCW", "ARRLDXSSB", "ARRLRTTY", "10MRTTY", "CQWPXRTTY", "IARU", "RUSDXRTTY", "SPDX"

                        Me.mnu_ConfigDontWorkNonMults.Checked = False
                    Case Else
                        Me.mnu_ConfigDontWorkNonMults.Checked = True
                        ' Because the menu handler has already shown its own status while Checked
                        ' changed, this later message is the one left showing.
                        ShowStatus("Logging contacts as Mult")
                End Select
                IsDontWorkNonMults = Me.mnu_ConfigDontWorkNonMults.Checked
                SaveCYRETECSetting("DontWorkNonMults", IsDontWorkNonMults)
            Else
                ShowStatus("Logging contacts as Run 2")
            End If

        Else
            If Station.CurrentContestInstance.IsMultiOne Then
                Select Case Station.CurrentContest.Name()
                    Case "ARRLDXCW", "ARRLDXSSB", "ARRLRTTY", "10MRTTY", "CQWPXRTTY", "IARU", "RUSDXRTTY", "SPDX"

                        Me.mnu_ConfigDontWorkNonMults.Checked = False
                    Case Else
                        Me.mnu_ConfigDontWorkNonMults.Checked = False
                        ShowStatus("Logging contacts as Run")
                End Select
                IsDontWorkNonMults = Me.mnu_ConfigDontWorkNonMults.Checked
                SaveCYRETECSetting("DontWorkNonMults", IsDontWorkNonMults)
            Else
                ShowStatus("Logging contacts as Run 1")
            End If
        End If
        ' IsRun2 is saved before the change event is raised, so listeners see the persisted value.
        SaveCYRETECSetting("IsRun2", IsRun2)
        Station.RaiseRun1Run2Changed()
    End Sub

    ''' <summary>
    ''' Both radio buttons are set explicitly before SetRun1Run2 runs, because it reads only
    ''' Run2RadioButton.
    ''' </summary>
    Private Sub Run1RadioButton_Click(sender As Object, e As EventArgs) Handles Run1RadioButton.Click
        Run1RadioButton.Checked = True
        Run2RadioButton.Checked = False
        SetRun1Run2()
    End Sub
    Private Sub Run2RadioButton_Click(sender As Object, e As EventArgs) Handles Run2RadioButton.Click
        Run2RadioButton.Checked = True
        Run1RadioButton.Checked = False
        SetRun1Run2()
    End Sub

#End Region

#Region "Resync"
    Private Sub TalkButton_Click(sender As Object, e As EventArgs) Handles TalkButton.Click
        TalkToAnotherStation()
    End Sub
#End Region

#Region "TX"

#End Region

#Region "QSO Verification"
    Private Sub ForceTimeSyncButton_Click(sender As Object, e As EventArgs) Handles ForceTimeSyncButton.Click

        MultiOpMgr.SendTime()
    End Sub

    Private Sub ResetSerialNrButton_Click(sender As Object, e As EventArgs) Handles ResetSerialNrButton.Click
        ClearSerialNumbers()
        MultiOpMgr.ResetQSONrs()
    End Sub

#End Region

#Region "Resynchronize"

    ''' <summary>
    ''' Resyncs over a window from 3 hours before the contest instance's start to 3 hours after the
    ''' contest's end, then over a second span from that end up to now. For example, with a start at
    ''' 00:00 and a 48-hour contest, the window runs from 21:00 the previous day to 03:00 after the
    ''' end. If it is now 05:00 that day, the second call covers 120 minutes.
    ''' </summary>
    Private Sub ResyncContestButton_Click(sender As Object, e As EventArgs) Handles ResyncContestButton.Click

        Try
            ' Hidden here; ResyncStatusOLV_FormatCell shows it again if any station reports fixed
            ' entries while auto-rescore is off.
            RescoreRecommended.Visible = False
            Dim StartOfPeriod As Date = Station.CurrentContestInstance.StartDate
            Dim EndOfPeriod As Date = Station.CurrentContest.EndOfContest(StartOfPeriod).AddHours(3)
            StartOfPeriod = StartOfPeriod.AddHours(-3)

            ShowStatus("Resync period: " & uTS(StartOfPeriod) & "  to  " & uTS(EndOfPeriod))
            ShowMessage("Resync period: " & uTS(StartOfPeriod) & "  to  " & uTS(EndOfPeriod))

            ' The first call uses the manager's configured ResyncPeriod. The second passes the
            ' length of its span in minutes as the period.
            MultiOpMgr.CheckSums(StartOfPeriod, EndOfPeriod, MultiOpMgr.ResyncPeriod, Me.ResyncAllCheckBox.Checked, Me.RescoreWhenDoneCheckBox.Checked)

            MultiOpMgr.CheckSums(EndOfPeriod, GMTNow, DateDiff(DateInterval.Minute, EndOfPeriod, GMTNow), Me.ResyncAllCheckBox.Checked, Me.RescoreWhenDoneCheckBox.Checked)

            ' Clearing IsRescoreDone marks a rescore as pending when the user has asked for one
            ' after the resync.
            If (Me.RescoreWhenDoneCheckBox.Checked() = True) Then
                IsRescoreDone = False

            End If

            ShowStatus("")

            NetworkTabs.SelectedTab = ResynchronizeTab
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Station status events can be raised off the UI thread. BeginInvoke queues
    ''' StationStatusUpdate on the form's thread without waiting. Nothing is queued once the main
    ''' form is shutting down.
    ''' </summary>
    Private Delegate Sub StationStatusUpdateDelegate(ByRef stn As MultiStation)
    Private Sub stn_StationStatusUpdate(ByRef stn As MultiStation)
        If CWIFMain.IsShuttingDown Then Exit Sub
        Dim d As New StationStatusUpdateDelegate(AddressOf StationStatusUpdate)
        BeginInvoke(d, stn)
    End Sub

    ''' <summary>
    ''' A Nothing station triggers a full UpdateNetworkStatus. In every case the given station's row
    ''' is refreshed in both the stations list and the resync list.
    ''' </summary>
    Friend Sub StationStatusUpdate(ByRef stn As MultiStation)
        If stn Is Nothing Then
            UpdateNetworkStatus()
        End If
        StationsOLV.RefreshObject(stn)
        ResyncStatusOLV.RefreshObject(stn)

    End Sub

    ''' <summary>
    ''' Formats only rows for other stations. In the ComputerName cell, the main grid colour means
    ''' the writer is connected and the station is serving; otherwise the row uses the mult colour.
    ''' ForeColorFor picks a text colour to match each background.
    ''' </summary>
    Private Sub ResyncStatusOLV_FormatCell(ByVal sender As Object, ByVal e As BrightIdeasSoftware.FormatCellEventArgs) Handles ResyncStatusOLV.FormatCell
        If IsNotObject(MultiOpMgr) Then Exit Sub
        If Not DirectCast(e.Item.RowObject, MultiStation).IsMyStation Then
            Select Case e.Column.AspectName
                Case "ComputerName"
                    If DirectCast(e.Item.RowObject, MultiStation).IsWriterConnected() AndAlso DirectCast(e.Item.RowObject, MultiStation).IsServing Then
                        e.SubItem.BackColor = AppStyles.GridMainColor
                        e.SubItem.ForeColor = AlleRelCommon.ForeColorFor(AppStyles.GridMainColor)
                    Else
                        e.SubItem.BackColor = AppStyles.MultColor
                        e.SubItem.ForeColor = AlleRelCommon.ForeColorFor(AppStyles.MultColor)
                    End If
                ' A "Fixed" value above 0 while RescoreWhenDone is unchecked means records were
                ' corrected without an automatic rescore, so the rescore hint is shown.
                Case "Fixed"
                    If Val(e.CellValue) > 0 And Me.RescoreWhenDoneCheckBox.Checked = False Then
                        RescoreRecommended.Visible = True
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Joins the date from one picker and the hours and minutes from the other into one text value
    ''' and parses it with CDate, dropping any seconds. A parse failure is passed to HandleError.
    ''' </summary>
    Private Sub RescoreSinceButton_Click(sender As Object, e As EventArgs) Handles RescoreSinceButton.Click
        Try

            Dim TempDate As String
            Dim TempTime As String
            TempDate = Format(RescoreDatePicker.Value, "yyyy-MM-dd")
            TempTime = Format(RescoreTimePicker.Value, "HH:mm")
            Dim LastN = CDate(TempDate & " " & TempTime)
            RescoreContest(Station.CurrentContest, 0, LastN)
            RescoreSinceButton.Enabled = False
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike most settings here, this one is stored as an upper-cased "TRUE" or "FALSE" string.
    ''' </summary>
    Private Sub WipePartnerCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles WipePartnerCheckBox.CheckedChanged
        IsWipePartnerCallsign = WipePartnerCheckBox.Checked
        SaveCYRETECSetting("Wipe Partner Callsign", UCase(CStr(IsWipePartnerCallsign)))
    End Sub

    ''' <summary>
    ''' The three block options are mutually exclusive. Checking this one unchecks the other two,
    ''' and each of their CheckedChanged handlers then runs. In those handlers BlockTXCheckBox is
    ''' already checked, so they skip clearing the stop-transmit options. Unchecking clears and
    ''' disables the stop-transmit options only when none of the three block options is still
    ''' checked.
    ''' </summary>
    Private Sub BlockTXCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles BlockTXCheckBox.CheckedChanged
        If BlockTXCheckBox.Checked = True Then
            Me.BlockTxBandCheckBox.Checked = False
            Me.BlockTxBandModeCheckBox.Checked = False
            Me.StopTXCheckBox.Enabled = True
            Me.StopTXCqOnlyCheckBox.Enabled = True
            SaveCYRETECSetting("Block Tx Band", BlockTxBandCheckBox.Checked)
            SaveCYRETECSetting("Block Tx BandMode", BlockTxBandModeCheckBox.Checked)
            ShowStatusBoth("Block My TX Station: ON")
        Else
            If BlockTxBandCheckBox.Checked = False AndAlso BlockTxBandModeCheckBox.Checked = False Then
                Me.StopTXCheckBox.Enabled = False
                Me.StopTXCheckBox.Checked = False
                Me.StopTXCqOnlyCheckBox.Enabled = False
                Me.StopTXCqOnlyCheckBox.Checked = False
                SaveCYRETECSetting("Force Stop Transmitting", StopTXCheckBox.Checked)
                SaveCYRETECSetting("Force Stop Transmitting Cq Only", StopTXCqOnlyCheckBox.Checked)
                ShowStatusBoth("Block My TX Station: OFF")
            End If
        End If
        SaveCYRETECSetting("Block Transmitting", BlockTXCheckBox.Checked)
        UpDateMultiStationProperties()
    End Sub

    ''' <summary>
    ''' Same exclusive pattern for blocking only when another station transmits on my band. Status
    ''' messages are suppressed until IsFormLoaded, so restoring settings at load stays quiet.
    ''' </summary>
    Private Sub BlockTxBand_CheckedChanged(sender As Object, e As EventArgs) Handles BlockTxBandCheckBox.CheckedChanged
        If BlockTxBandCheckBox.Checked = True Then
            Me.BlockTXCheckBox.Checked = False
            Me.BlockTxBandModeCheckBox.Checked = False
            Me.StopTXCheckBox.Enabled = True
            Me.StopTXCqOnlyCheckBox.Enabled = True
            SaveCYRETECSetting("Block Transmitting", BlockTXCheckBox.Checked)
            SaveCYRETECSetting("Block Tx BandMode", BlockTxBandModeCheckBox.Checked)
            If IsFormLoaded Then
                ShowStatusBoth("Block My Tx Only if Other Transmitting On My Band: ON")
            End If
        Else
            If BlockTXCheckBox.Checked = False AndAlso BlockTxBandModeCheckBox.Checked = False Then
                Me.StopTXCheckBox.Enabled = False
                Me.StopTXCheckBox.Checked = False
                Me.StopTXCqOnlyCheckBox.Enabled = False
                Me.StopTXCqOnlyCheckBox.Checked = False
                SaveCYRETECSetting("Force Stop Transmitting", StopTXCheckBox.Checked)
                SaveCYRETECSetting("Force Stop Transmitting Cq Only", StopTXCqOnlyCheckBox.Checked)
                If IsFormLoaded Then
                    ShowStatusBoth("Block My Tx Only if Other Transmitting On My Band: OFF")
                End If
            End If
        End If
        SaveCYRETECSetting("Block Tx Band", BlockTxBandCheckBox.Checked)
        UpDateMultiStationProperties()
    End Sub

    ''' <summary>
    ''' Same exclusive pattern for blocking only when another station transmits on my band and mode.
    ''' </summary>
    Private Sub BlockTxBandMode_CheckedChanged(sender As Object, e As EventArgs) Handles BlockTxBandModeCheckBox.CheckedChanged
        If BlockTxBandModeCheckBox.Checked = True Then
            Me.BlockTXCheckBox.Checked = False
            Me.BlockTxBandCheckBox.Checked = False
            Me.StopTXCheckBox.Enabled = True
            Me.StopTXCqOnlyCheckBox.Enabled = True
            SaveCYRETECSetting("Block Transmitting", BlockTXCheckBox.Checked)
            SaveCYRETECSetting("Block Tx Band", BlockTxBandCheckBox.Checked)
            If IsFormLoaded Then
                ShowStatusBoth("Block My Tx Only if Other Transmitting On My Band&Mode: ON")
            End If
        Else
            If BlockTXCheckBox.Checked = False AndAlso BlockTxBandCheckBox.Checked = False Then
                Me.StopTXCheckBox.Enabled = False
                Me.StopTXCheckBox.Checked = False
                Me.StopTXCqOnlyCheckBox.Enabled = False
                Me.StopTXCqOnlyCheckBox.Checked = False
                SaveCYRETECSetting("Force Stop Transmitting", StopTXCheckBox.Checked)
                SaveCYRETECSetting("Force Stop Transmitting Cq Only", StopTXCqOnlyCheckBox.Checked)
                If IsFormLoaded Then
                    ShowStatusBoth("Block My Tx Only if Other Transmitting On My Band&Mode: OFF")
                End If
            End If
        End If
        SaveCYRETECSetting("Block Tx BandMode", BlockTxBandModeCheckBox.Checked)
        UpDateMultiStationProperties()
    End Sub


    ''' <summary>
    ''' Stop-transmit and CQ-only stop are mutually exclusive. Clearing the other box runs its
    ''' handler first, so its OFF message and save happen before this ON message.
    ''' </summary>
    Private Sub StopTXCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles StopTXCheckBox.CheckedChanged
        If StopTXCheckBox.Checked = True Then
            Me.StopTXCqOnlyCheckBox.Checked = False
            SaveCYRETECSetting("Force Stop Transmitting Cq Only", StopTXCqOnlyCheckBox.Checked)
            ShowStatusBoth("Force My Station to Stop Transmitting: ON")
        Else
            ShowStatusBoth("Force My Station to Stop Transmitting: OFF")
        End If
        SaveCYRETECSetting("Force Stop Transmitting", StopTXCheckBox.Checked)
        UpDateMultiStationProperties()
    End Sub

    Private Sub StopTXCqOnlyCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles StopTXCqOnlyCheckBox.CheckedChanged
        If StopTXCqOnlyCheckBox.Checked Then
            Me.StopTXCheckBox.Checked = False
            SaveCYRETECSetting("Force Stop Transmitting", StopTXCheckBox.Checked)
            ShowStatusBoth("Force My Station to Stop Transmitting Cq Only: ON")
        Else
            ShowStatusBoth("Force My Station to Stop Transmitting Cq Only: OFF")
        End If
        SaveCYRETECSetting("Force Stop Transmitting Cq Only", StopTXCqOnlyCheckBox.Checked)
        UpDateMultiStationProperties()
    End Sub

    ''' <summary>
    ''' Copies all five blocking and stop checkboxes onto MyStation and broadcasts them with
    ''' SendStatus, but only when multi-user mode has a manager. A toggle that cascades through
    ''' other handlers can send several status broadcasts.
    ''' </summary>
    Private Sub UpDateMultiStationProperties()
        If IsMultiUserAndMultiOpMgr() Then
            MultiOpMgr.MyStation.IsBlockStation_multstn = BlockTXCheckBox.Checked
            MultiOpMgr.MyStation.IsBlockMyTxIfOtherTxOnMyBand_multstn = BlockTxBandCheckBox.Checked
            MultiOpMgr.MyStation.IsBlockMyTxIfOtherTxOnMyBandMode_multstn = BlockTxBandModeCheckBox.Checked
            MultiOpMgr.MyStation.IsForceStationToStopXmit_multstn = StopTXCheckBox.Checked
            MultiOpMgr.MyStation.IsForceStationToStopXmitCqOnly_multstn = StopTXCqOnlyCheckBox.Checked
            MultiOpMgr.SendStatus()
        End If
    End Sub

    ''' <summary>
    ''' Also fires when SetRun1Run2 changes the menu item from code, not only when a user clicks it.
    ''' </summary>
    Private Sub mnu_ConfigDontWorkNonMults_CheckedChanged(sender As Object, e As EventArgs) Handles mnu_ConfigDontWorkNonMults.CheckedChanged
        IsDontWorkNonMults = mnu_ConfigDontWorkNonMults.Checked
        If IsDontWorkNonMults Then
            ShowStatus("Work only mults")
        Else
            ShowStatus("Work any station.")
        End If
        SaveCYRETECSetting("DontWorkNonMults", IsDontWorkNonMults)
    End Sub
    Private Sub PartnerLoggingCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles PartnerLoggingCheckBox.CheckedChanged
        IsPartnerLogging = PartnerLoggingCheckBox.Checked()
        SaveCYRETECSetting("Partner Logging", UCase(CStr(IsPartnerLogging)))
    End Sub

    Private Sub MultiCallStackingComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Index 0 maps to target radio 3; other indexes are used as the radio number directly. Changes
    ''' before IsFormLoaded are ignored, so restoring the selection at load does not save it again.
    ''' </summary>
    Private Sub MultiCallStackingComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MultiCallStackingComboBox1.SelectedIndexChanged
        If Not IsFormLoaded Then Exit Sub
        Select Case MultiCallStackingComboBox1.SelectedIndex
            Case 0
                Station.EntryWindowFor(1).IsSendCallStackTargetRadio = 3
            Case Else
                Station.EntryWindowFor(1).IsSendCallStackTargetRadio = MultiCallStackingComboBox1.SelectedIndex
        End Select
        SaveCYRETECSetting("Stack Target Radio Nr 1", Station.EntryWindowFor(1).IsSendCallStackTargetRadio)
    End Sub

    ''' <summary>
    ''' Same mapping for the second entry window, which is skipped when that window does not exist.
    ''' </summary>
    Private Sub MultiCallStackingComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MultiCallStackingComboBox2.SelectedIndexChanged
        If Not IsFormLoaded Then Exit Sub
        If Station.EntryWindowFor(2) Is Nothing Then Exit Sub
        Select Case MultiCallStackingComboBox2.SelectedIndex
            Case 0
                Station.EntryWindowFor(2).IsSendCallStackTargetRadio = 3
            Case Else
                Station.EntryWindowFor(2).IsSendCallStackTargetRadio = MultiCallStackingComboBox2.SelectedIndex
        End Select
        SaveCYRETECSetting("Stack Target Radio Nr 2", Station.EntryWindowFor(2).IsSendCallStackTargetRadio)
    End Sub


    ''' <summary>
    ''' When the lookup editor returns True, the multi-user connection is cycled if needed. The
    ''' addresses are validated after every edit, even one that returned False.
    ''' </summary>
    Private Sub EditComputerNamesButton_Click(sender As Object, e As EventArgs) Handles EditComputerNamesButton.Click
        Try
            If EditALookUpTable("Edit Networked Computer Addresses for " & Utility.LocalIP, "STATIONIP", "Computer (NetBios) Name", "IP Address (WAN only)", , True) Then
                MainEntryWindow.CycleMultiUserIfNecessary()
            End If

            ValidateComputerNames()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads every STATIONIP lookup row and checks its "key" column as an IP address. Each invalid
    ''' entry is reported in the network message pane in the mult colour; nothing is removed.
    ''' </summary>
    Private Sub ValidateComputerNames()
        Dim sqlString As String
        sqlString = "Select * from Lookup where Type='STATIONIP'"
        Dim IP As String = ""
        Using reader As SQLiteDataReader = AdminDb.ExecuteQuery(sqlString)
            Do While reader.Read
                IP = reader.Item("key")
                If Not IsNormalIPAddress(IP) Then
                    NetworkMessageArrived("Invalid IP address in Computer Address List: " + IP, AppStyler.MultColor)
                End If
            Loop
        End Using
    End Sub
    ''' <summary>
    ''' Checking the box opens the chosen file for output with other writers locked out, writes a
    ''' start stamp and keeps the handle in MultiUserFileNumber. If the chooser returns an empty
    ''' name, nothing is opened. Unchecking with a handle of 0 does nothing. Otherwise it writes an
    ''' end stamp, closes the file and opens it in Notepad.
    ''' </summary>
    Sub TraceMultiUserMessages_Click(eventSender As Object, eventArgs As EventArgs) Handles TraceMessagesCheckBox.CheckedChanged
        Dim psi As New ProcessStartInfo
        Try
            If TraceMessagesCheckBox.Checked Then
                MultiUserLogFileName = ChooseGenericFile("MultiUserMessages.txt", False)
                If MultiUserLogFileName.Length > 0 Then
                    MultiUserFileNumber = FreeFile()
                    FileOpen(MultiUserFileNumber, MultiUserLogFileName, OpenMode.Output, OpenAccess.Default, OpenShare.LockWrite)
                    PrintLine(MultiUserFileNumber, "Start: " & GMTNow())
                End If
            Else
                If MultiUserFileNumber = 0 Then Exit Sub
                PrintLine(MultiUserFileNumber, " ")
                PrintLine(MultiUserFileNumber, "End: " & GMTNow())
                FileClose(MultiUserFileNumber)
                psi.FileName = "notepad.exe"
                ' The file name is copied into the process arguments before the shared state is
                ' reset, so Notepad still gets the path.
                psi.Arguments = MultiUserLogFileName
                MultiUserLogFileName = ""
                MultiUserFileNumber = 0
                Process.Start(psi)
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' IsResetRadios is set before the prompt, even if the input is then cancelled. Empty input or
    ''' a cancelled prompt exits without sending anything, while 0 is sent as a reset.
    ''' </summary>
    Private Sub SetPassButton_Click(sender As Object, e As EventArgs) Handles SetPassButton.Click
        IsResetRadios = True
        Dim i As String
        i = InputBox("Enter your pass frequency, or 0 to reset:", "Pass Frequency")
        If IsNothing(i) OrElse i.Length = 0 Then Exit Sub
        ' An input between 0 and 1000 replaces the part of the active radio's frequency below
        ' 1000. For example, with the radio at 14025 and an input of 150, the result is 14000 +
        ' 150 = 14150.
        Dim PassFreq As Double = Val(i)
        'Check for partial freq (<1000)
        If PassFreq > 0 And PassFreq < 1000 Then
            'adjust the band
            PassFreq = CInt(CLng(Station.ActiveRadio.Frequency()) \ 1000) * 1000 + PassFreq
        End If

        ' The pass frequency is sent and reported only when a MultiOpMgr exists.
        If IsNotObject(MultiOpMgr) = False Then
            MultiOpMgr.SendPassFrequency(PassFreq)
            ShowStatus("Pass Frequency = " & CStr(PassFreq))
        End If
    End Sub

    Private Sub LogQSOsAtAllStationsCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles LogQSOsAtAllStationsCheckBox.CheckedChanged
        IsLogQsAtAllStations = CBool(LogQSOsAtAllStationsCheckBox.Checked)
        SaveCYRETECSetting("Log Qs at All Stations", IsLogQsAtAllStations)
    End Sub


    Private Sub SendCallStackFreqModeButton_Click(sender As Object, e As EventArgs)
        If IsMultiUser Then
            If IsNotObject(MultiOpMgr) Then Exit Sub
            MultiOpMgr.SendFreqToCallStackTarget(1)
        End If
    End Sub


    ''' <summary>
    ''' Sends to call-stack target 1, the left radio.
    ''' </summary>
    Private Sub SendLeftRadioButton_Click(sender As Object, e As EventArgs) Handles SendLeftRadioButton.Click
        If IsMultiUser Then
            If IsNotObject(MultiOpMgr) Then Exit Sub
            MultiOpMgr.SendFreqToCallStackTarget(1)
        End If
    End Sub

    ''' <summary>
    ''' Sends to call-stack target 2 only when a second radio exists.
    ''' </summary>
    Private Sub SendRightRadioButton_Click(sender As Object, e As EventArgs) Handles SendRightRadioButton.Click
        If IsMultiUser Then
            If IsNotObject(MultiOpMgr) Then Exit Sub
            If Station.RadioFor(2) Is Nothing Then Exit Sub
            MultiOpMgr.SendFreqToCallStackTarget(2)
        End If
    End Sub
    Private Delegate Sub NetworkMessageArDelegate(S As String, Col As Color)
    ''' <summary>
    ''' Empty messages are dropped before being marshalled. Others are queued on the UI thread
    ''' through BeginInvoke.
    ''' </summary>
    Private Sub stn_NetworkMessageArrived(S As String, Col As Color)
        If Len(S) = 0 Then Exit Sub
        BeginInvoke(New NetworkMessageArDelegate(AddressOf NetworkMessageArrived), S, Col)
    End Sub
#End Region

End Class
End Namespace
