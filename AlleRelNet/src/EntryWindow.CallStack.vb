' Part of the main entry form. It switches the station back to receive, and handles the
' foot-switch band lockout by stopping sending and playback. It passes spot deletion and receiver
' QSY requests to the form's thread, pads the exchange frame caption so each word sits over its
' box, and finds the next editable text box in tab order. Most of it drives the call stack window
' in run mode, which is created on demand by LoadCallStack and cleared by CallstackClosed. Callers
' of LogContact and SOCallStack read IsMacroLoggingError and IsSOCallStackError right after each
' call to decide what to do next. The rest steps through needed contacts in the log and highlights
' them.
Imports AlleRel.DigitalMMTYIo
Imports System.Math
Imports AlleRel.SharedCode
Imports System.Data.SQLite
Imports System.Runtime.Caching


Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Clears the station's transmit flag, passing this operator's name in multi-user mode and an
    ''' empty name otherwise. It then puts the digital interface into receive and marks both this
    ''' window's radio and the station's active radio as receiving.
    ''' </summary>
    Private Sub AltT_False()
        If AlleRelCommon.IsMultiUser AndAlso Not AlleRelCommon.MultiOpMgr Is Nothing Then
            AlleRelCommon.Station.SetXmit(False, AlleRelCommon.MultiOpMgr.MyStation.Operator_Renamed)
        Else
            AlleRelCommon.Station.SetXmit(False, "")
        End If

        DigitalLoggerIf.DIO_SetRX()

        MyRadio.isRX = True
        AlleRelCommon.Station.ActiveRadio.IsRx = True

    End Sub

    ''' <summary>
    ''' obj is converted to Boolean on assignment, so the caller must pass a value that converts.
    ''' Every step goes through Invoke so it runs on the form's thread, and each Invoke waits for
    ''' its step to finish, which keeps the order below.
    ''' </summary>
    Private Sub BandLockOut(obj)
        Dim footSwitchOn As Boolean = obj

        Dim stopdelegate As New StopSendingDelegate(AddressOf StopSending)
        Dim dotcolordelegate As New SetDotColorsDelegate(AddressOf SetDotColors)
        Dim stopbtndelegate As New btnstopclickDelegate(AddressOf btn_stop_Click)
        Dim endplaydelegate As New StopPlayDelegate(AddressOf CYRETECStopPlay)

        Dim e As System.EventArgs = New System.EventArgs

        ' A release (False) skips this block and only records the switch state, runs AltTRoutine
        ' and refreshes the dots.
        If footSwitchOn Then
            AlleRelCommon.FSBandLockout = True
            If Not ActiveRadio.isRX Then
                ' Modes ending in "SB" (e.g. "USB", "LSB") stop voice playback. In repeat mode "R"
                ' or "D" they also press the stop button, then stop sending. This path returns
                ' early, so FootSwitch_OnOff is not updated and AltTRoutine does not run.
                If Strings.Right(ActiveRadio.Mode, 2) = "SB" Then
                    Invoke(endplaydelegate)
                    If RepeatMode.Text = "R" Or RepeatMode.Text = "D" Then Invoke(stopbtndelegate, btn_stop, e)
                    Invoke(stopdelegate, False, False)
                    Invoke(dotcolordelegate)

                    Exit Sub
                Else
                    ' For other modes while transmitting, repeat mode "R" goes through the stop
                    ' button handler. Any other repeat setting just stops sending.
                    If RepeatMode.Text = "R" Then
                        Invoke(stopbtndelegate, btn_stop, e)
                    Else
                        Invoke(stopdelegate, False, False)
                    End If
                End If
            Else
                Invoke(stopdelegate, False, False)

            End If

        End If

        FootSwitch_OnOff = footSwitchOn
        Dim AltT As New EntryWindow.AltT(AddressOf AltTRoutine)
        Invoke(AltT)

        Invoke(dotcolordelegate)


    End Sub

    ''' <summary>
    ''' Runs Deletespot on the form's thread and blocks until the PacketManager has removed the
    ''' spot.
    ''' </summary>
    Public Sub DeleteSpotInvoke(callsign As String, freq As Double)
        Dim s As New EntryWindow.PacketSpotDeleteDelegate(AddressOf Deletespot)
        Invoke(s, callsign, freq)
    End Sub

    Private Sub Deletespot(callsign As String, freq As Double)
        AlleRelCommon.PacketManager.DeleteSpot(callsign, freq)
    End Sub


    ''' <summary>
    ''' Unlike DeleteSpotInvoke, this posts the QSY with BeginInvoke and returns without waiting for
    ''' it.
    ''' </summary>
    Public Sub QsyReceiverInvoke(ps As PacketSpot, Optional SO2VMakeActive As Boolean = True)

        BeginInvoke(Sub() QsyReceiver(ps, SO2VMakeActive))

    End Sub

    ''' <summary>
    ''' A missing spot is ignored. With SO2R the radio whose band matches the spot's frequency is
    ''' tuned, and a spot on neither band goes to this window's radio. Without SO2R this window's
    ''' radio is always used.
    ''' </summary>
    Private Sub QsyReceiver(ps As PacketSpot, Optional SO2VMakeActive As Boolean = True)

        If IsNotObject(ps) Then Exit Sub

        If IsSO2R Then
            If BandFor(ps.Freq) = MyRadio().Band Then
                MyRadio.QsyMainReceiver(ps, SO2VMakeActive)
            ElseIf BandFor(ps.Freq) = OtherRadio.Band Then
                OtherRadio.QsyMainReceiver(ps, SO2VMakeActive)
                ' When the spot lands on the other radio and follow-spot is on, focus also moves
                ' to that radio.
                If IsSo2rFollowSpot Then
                    SwapFocus(True, -1)
                End If
            Else
                MyRadio.QsyMainReceiver(ps, SO2VMakeActive)
            End If

        Else
            MyRadio.QsyMainReceiver(ps, SO2VMakeActive)
        End If


    End Sub


    ''' <summary>
    ''' ctllocs is indexed by field order, and each entry is an index into DXLOGFrame.Controls. The
    ''' Sweepstakes ("SS..."), RRCW and RRSSB contests get their FrameText back unpadded. If an
    ''' exception occurs, the error is reported and the last value assigned is returned, either the
    ''' raw FrameText or "".
    ''' </summary>
    Private Function AdjustedFrameText(ByRef ctllocs() As Short)
        Dim strArr() As String
        Dim sReturn As String = ""
        Dim ctllocobj As Control

        AdjustedFrameText = ""
        Try
            AdjustedFrameText = Station.CurrentContest.FrameText
            If Strings.Left(Station.CurrentContest.Name, 2) = "SS" Then Exit Function
            If Station.CurrentContest.Name = "RRCW" Then Exit Function
            If Station.CurrentContest.Name = "RRSSB" Then Exit Function

            strArr = Split(Station.CurrentContest.FrameText(), " ")
            If UBound(strArr) = -1 Then Exit Function

            ' CallSign is the fallback box. If ctllocs is empty, every word is padded to the
            ' CallSign box's width.
            ctllocobj = CallSign
            Dim boxNr As Integer = 0
            ' Only non-empty tokens advance to the next box shown in the exchange frame (ctllocs:
            ' their indexes in its controls, in the contest's order), so repeated spaces do not
            ' skip a field; words past the last box stay with it.
            For I As Short = 0 To UBound(strArr)
                If Len(strArr(I)) > 0 Then
                    If boxNr <= UBound(ctllocs) Then ctllocobj = DXLOGFrame.Controls(ctllocs(boxNr))
                    boxNr += 1
                    If Not IsNotObject(ctllocobj) Then
                        sReturn = sReturn & AdjustedText(strArr(I), ctllocobj)
                    End If
                End If
            Next
            AdjustedFrameText = sReturn

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Function

    ''' <summary>
    ''' Worked example: a 60-pixel box, a 30-pixel word and a 4-pixel space give (60+4-30)/4 = 8.5.
    ''' CInt rounds half to even, so 8 spaces are appended. At least one space is always added, even
    ''' when the word is wider than its box.
    ''' </summary>
    Private Function AdjustedText(ByRef aString As String, ByRef aCtl As Control)
        AdjustedText = aString
        ' Spaces after the word fill its box's width and the 4-pixel gap, so the next word of the
        ' frame's caption starts over the next box.
        Dim spaceWidth As Integer = Math.Max(1, TextRenderer.MeasureText("a a", DXLOGFrame.Font).Width - TextRenderer.MeasureText("aa", DXLOGFrame.Font).Width)
        AdjustedText = aString & Space(Math.Max(1, CInt((aCtl.Width + 4 - TextRenderer.MeasureText(aString, DXLOGFrame.Font, Size.Empty, TextFormatFlags.NoPadding).Width) / spaceWidth)))

    End Function

    ''' <summary>
    ''' Searches only the form's direct Controls for an enabled, visible TextBox with the smallest
    ''' TabIndex greater than aCtl's. InfoTextBox and CWSpeed are never chosen. If none qualifies,
    ''' aCtl itself is returned; after an error the result is Nothing.
    ''' </summary>
    Private Function NextAnyTab(ByRef aCtl As TextBox) As Control
        Try
            Dim aloc As Short
            Dim aTabIndex As Short
            Dim lowestTabIndex As Short

            NextAnyTab = aCtl
            ' 9999 means nothing found yet. It works as long as no control has that many controls
            ' before it or a TabIndex that high.
            aloc = 9999
            aTabIndex = 9999
            lowestTabIndex = 9999
            For I As Short = 0 To Controls.Count - 1
                Dim ctl As Control
                ctl = Controls.Item(I)
                If TypeOf ctl Is TextBox And ctl.Name <> "InfoTextBox" Then
                    If ctl.Enabled = True And ctl.Visible = True Then
                        If lowestTabIndex > ctl.TabIndex Then lowestTabIndex = ctl.TabIndex
                        If ctl.TabIndex > aCtl.TabIndex Then
                            If aTabIndex > ctl.TabIndex Then
                                If ctl.Name = "CWSpeed" Then Continue For
                                aTabIndex = ctl.TabIndex
                                aloc = I
                            End If
                        End If
                    End If
                End If
            Next

            If aloc < 9999 Then
                NextAnyTab = Controls.Item(aloc)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
            NextAnyTab = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Run-mode stacking driven from the call field, with three cases. An empty call with calls
    ''' stacked takes the next stacked call. A typed call with calls stacked swaps that call into
    ''' the stack and takes the next one. A typed call with nothing stacked is just pushed and the
    ''' field wiped. ExecuteInSP lets it run outside run mode.
    ''' </summary>
    Public Sub SOCallStack(Optional ByRef ReportError As Boolean = False, Optional ByRef ExecuteInSP As Boolean = False)
        Dim callstr As String = ""
        Dim tmpstr As String = ""

        ' These two returns leave IsSOCallStackError with its previous value. Only the check that
        ' follows sets it.
        If IsAllNumeric(CallSign.Text) Then Exit Sub

        If RunBox.CheckState <> CheckState.Checked And Not ExecuteInSP Then
            Exit Sub
        End If

        If IsAllNumeric(CallSign.Text) OrElse ((RunBox.CheckState <> CheckState.Checked) AndAlso Not ExecuteInSP) _
            OrElse (CallSign.Text = "" AndAlso NumCallsStacked = 0) Then
            IsSOCallStackError = True
            Exit Sub
        End If
        IsSOCallStackError = False

        ' Wipe_Click runs before the pop so the new call starts on a clean entry.
        If CallSign.Text = "" And NumCallsStacked > 0 Then
            Wipe_Click(Wipe, New EventArgs)
            If Callstack Is Nothing Then LoadCallStack()
            callstr = Callstack.GetNextCallFromStack
            ' An empty pop counts as an error only when ReportError is set.
            If Len(callstr) = 0 Then
                If ReportError Then IsSOCallStackError = True
            End If
            ' Autocomplete is suspended only when a call was actually taken, so the popped call is
            ' shown as it came off the stack.
            If Len(callstr) > 0 Then
                IsSuspendAutoComplete = True
            End If
            CallSign.Text = callstr
            CallSign.Text = Trim(CallSign.Text)
            CallSelStart = CallSign.SelectionStart
            ' The focus handler is called directly so the usual on-entry handling runs for the
            ' popped call.
            Callsign_Gotfocus(CallSign, New EventArgs)
            Exit Sub
        End If

        If Len(CallSign.Text) > 0 And NumCallsStacked > 0 Then
            ' A dupe is neither stacked nor replaced. The entry stays as typed.
            If ct.IsDupe Then
                Exit Sub
            End If

            ' The typed call is saved before Wipe_Click. The next call is taken before the typed
            ' one is added, so the call just typed cannot be the one returned here.
            callstr = CallSign.Text
            Wipe_Click(Wipe, New EventArgs)
            If Callstack Is Nothing Then LoadCallStack()
            Callstack.Show()
            tmpstr = Callstack.GetNextCallFromStack(True)
            Callstack.AddCallstoList(callstr)
            If Len(tmpstr) = 0 Then
                If ReportError Then IsSOCallStackError = True
            End If
            If Len(tmpstr) > 0 Then
                IsSuspendAutoComplete = True
            End If
            CallSign.Text = tmpstr
            CallSign.Text = Trim(CallSign.Text)
            CallSelStart = CallSign.SelectionStart
            Callsign_Gotfocus(CallSign, New EventArgs)
            Exit Sub

        ElseIf CallSign.Text = "" AndAlso NumCallsStacked = 0 Then
            If ReportError Then IsSOCallStackError = True
            Exit Sub
        ElseIf Len(CallSign.Text) = 0 Then
        Else

            If ct.IsDupe Then
                Exit Sub
            End If


            If Callstack Is Nothing Then LoadCallStack()

            Callstack.Show()
            Callstack.AddCallstoList(CallSign.Text)
            Wipe_Click(Wipe, New EventArgs)

        End If

    End Sub


    ''' <summary>
    ''' Logs the current QSO and brings up the next stacked caller. It needs run mode, and it needs
    ''' calls stacked unless the next message is the TU. A refusal or a failed log sets
    ''' IsMacroLoggingError and stops.
    ''' </summary>
    Public Sub LogThenPop()
        If RunBox.CheckState <> CheckState.Checked Then
            IsMacroLoggingError = True
            Exit Sub
        End If

        If NextButtonToSend() <> TUButton Then
            If NumCallsStacked = 0 Or Callstack Is Nothing Then
                IsMacroLoggingError = True
                Exit Sub
            End If
        End If

        LogContact(False, False)
        If IsMacroLoggingError Then Exit Sub

        ' ReportError is True, so an empty stack sets IsSOCallStackError. LastMsg then becomes TU
        ' when no caller was popped and the exchange when one was.
        SOCallStack(True, False)
        If IsSOCallStackError Then
            LastMsg = TUButton
        Else
            LastMsg = ExchangeButton
        End If

        ' In digital contests with a time routine, the sent time is stamped only for a call longer
        ' than 2 characters that has no MiscText yet.
        If IsDigital() And AlleRelCommon.UsesDigitalTimeRoutine And ct.MiscText = "" Then
            If Len(CallSign.Text) > 2 Then
                ct.MiscText = Station.CurrentContest.SetSentTimeForContact(ct)
            End If
        End If

        If ESMbyMode(ModeClass.ContactMode(RadioNr, -1)) Then IsExchangeAlreadySent = True

        CallsStacked = (NumCallsStacked > 0)

        ' A synthetic space keypress makes the call field process the popped digital call as if
        ' the operator had typed past it.
        If IsDigital() And Len(CallSign.Text) > 0 Then
            CallSign_KeyPress(CallSign, New KeyPressEventArgs(" "c))
        End If

        logthenpop_invoke = True

        Exit Sub
    End Sub

    ''' <summary>
    ''' Outside digital modes nothing is logged here, and only the time stamp and exchange-sent
    ''' steps below run. In digital mode a grabbed call shorter than 3 characters sets
    ''' IsSOCallStackError and stops before those steps.
    ''' </summary>
    Public Sub LogThenGrab()
        If RunBox.CheckState <> CheckState.Checked Then
            IsMacroLoggingError = True
            Exit Sub
        End If

        If IsDigital() Then
            LogContact(False, False)
            If IsMacroLoggingError Then Exit Sub
            DigitalLoggerIf.DIO_GrabCallsign(False, False)
            CWPrt_CallFinished()
            If Len(CallSign.Text) < 3 Then
                IsSOCallStackError = True
                Exit Sub
            End If

        End If


        If IsDigital() And AlleRelCommon.UsesDigitalTimeRoutine And ct.MiscText = "" Then
            If Len(CallSign.Text) > 2 Then
                ct.MiscText = Station.CurrentContest.SetSentTimeForContact(ct)
            End If
        End If

        If ESMbyMode(ModeClass.ContactMode(RadioNr, -1)) Then IsExchangeAlreadySent = True
    End Sub

    ''' <summary>
    ''' Steps forward from the current NeededQ's timestamp. DBSupport marks "no more contacts" with
    ''' a timestamp at or before 1900-01-01, which clears the fields and the log highlight.
    ''' Otherwise NeededQ takes the found contact's values and the call is highlighted in the log
    ''' window.
    ''' </summary>
    Sub PopNextNeededQ()
        Dim aNeeded As Contact
        Dim LogWindow As Log

        If NeededQ IsNot Nothing Then
            Dim LastDate As Date = NeededQ.Timestamp
            Dim bestContact As New Contact

            LogWindow = SharedCode.WindowNamed("Log")
            aNeeded = DBSupport.NextContact(LastDate)
            If aNeeded IsNot Nothing Then
                If aNeeded.Timestamp <= #1900-01-01# Then
                    CallSign.Text = ""
                    If Exchange1Text.Visible Then Exchange1Text.Text = ""
                    If GridSquareText.Visible Then GridSquareText.Text = ""
                    ShowStatusInvoke("No more contacts after " & NeededQ.CallSign, False, False)

                    ClearFoundCall()
                    Exit Sub
                End If
                NeededQ.CopyFrom(aNeeded)
                CallSign.Text = aNeeded.CallSign
                If Exchange1Text.Visible Then Exchange1Text.Text = aNeeded.Exchange1
                If GridSquareText.Visible Then GridSquareText.Text = aNeeded.GridSquare
                CallSign.Focus()
                Highlightcall()

            End If

        End If

    End Sub

    ''' <summary>
    ''' With no NeededQ the search starts from 2199-12-31, so the latest logged contact is found
    ''' first. Unlike PopNextNeededQ, this one replaces NeededQ with a new Contact copied from the
    ''' result.
    ''' </summary>
    Sub PopPrevNeededQ()
        Dim aNeeded As Contact
        Dim LogWindow As Log
        Dim LastDate As Date = "2199-12-31"
        aNeeded = New Contact
        Dim bestContact As New Contact

        LogWindow = SharedCode.WindowNamed("Log")


        aNeeded = DBSupport.PriorContact(LastDate)
        If NeededQ IsNot Nothing Then
            LastDate = NeededQ.Timestamp
        End If
        aNeeded = DBSupport.PriorContact(LastDate)
        If aNeeded IsNot Nothing Then
            If aNeeded.Timestamp <= #1900-01-01# Then
                CallSign.Text = ""
                If Exchange1Text.Visible Then Exchange1Text.Text = ""
                If GridSquareText.Visible Then GridSquareText.Text = ""
                If NeededQ IsNot Nothing Then

                    ShowStatusInvoke("No more contacts before " & NeededQ.CallSign, False, False)
                End If
                ClearFoundCall()
                Exit Sub
            End If
            CallSign.Text = aNeeded.CallSign
            If Exchange1Text.Visible Then Exchange1Text.Text = aNeeded.Exchange1
            If GridSquareText.Visible Then GridSquareText.Text = aNeeded.GridSquare
            CallSign.Focus()
            NeededQ = New Contact
            NeededQ.CopyFrom(aNeeded)
            Highlightcall()

            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' When a call is present and LastQuickEditTS differs from 1900-01-01, the log highlight is
    ''' left alone. With no NeededQ or an empty call, the highlight is cleared. Otherwise the log
    ''' window finds NeededQ's call at its timestamp.
    ''' </summary>
    Private Sub Highlightcall()
        If CallSign.Text.Length > 0 Then
            If LastQuickEditTS <> #1900-01-01# Then Exit Sub
        End If


        If NeededQ Is Nothing Or CallSign.Text.Length = 0 Then
            ClearFoundCall()
            Exit Sub
        End If

        Dim LogWindow As Log

        LogWindow = SharedCode.WindowNamed("Log")
        If LogWindow IsNot Nothing Then
            LogWindow.FindNextCall(NeededQ.CallSign, NeededQ.Timestamp)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing outside run mode. Otherwise it resets CallsStacked and empties and closes the
    ''' stack window if it exists.
    ''' </summary>
    Public Sub ClearCallStack()
        If RunBox.CheckState <> CheckState.Checked Then Exit Sub

        CallsStacked = False
        If Not Callstack Is Nothing Then
            Callstack.ClearStackandClose()
        End If

    End Sub

    ''' <summary>
    ''' Dropping the reference makes the next stacking call create a fresh window through
    ''' LoadCallStack.
    ''' </summary>
    Public Sub CallstackClosed()
        Callstack = Nothing

    End Sub

    ''' <summary>
    ''' Stacks a decoded digital call in run mode. In FIFOWithMultsFirst mode with a call already
    ''' entered, the call is added with the second argument True exactly when its multiplier count
    ''' is above zero (for non-negative counts). Example: an entered call with count 2 and an
    ''' incoming call with count 0 gives a plain add, while an incoming count of 1 adds it with
    ''' True.
    ''' </summary>
    Public Sub DigitalCallStack(ByRef sStr As String)
        Dim MyCallcount As Short
        Dim OpCallCount As Short

        MyCallcount = 0
        OpCallCount = 0

        If RunBox.CheckState <> CheckState.Checked Then Exit Sub
        If InStr(sStr, Station.MyCall) < 0 Then Exit Sub

        If Callstack Is Nothing Then LoadCallStack()

        Select Case DigitalCallStackMode
            Case CallStackMode.FIFOWithMultsFirst
                ' With an empty call field, Exit Select falls through to Show without adding sStr.
                If CallSign.Text = "" Then Exit Select

                MyCallcount = DigitalLoggerIf.DIO_GetMultCount(CallSign.Text, RadioNr)
                OpCallCount = DigitalLoggerIf.DIO_GetMultCount(sStr, RadioNr)

                If (MyCallcount > 0 And MyCallcount > OpCallCount) Then
                    If OpCallCount > 0 Then
                        Callstack.AddCallstoList(sStr, True)
                    Else
                        Callstack.AddCallstoList(sStr)
                    End If

                ElseIf (OpCallCount > 0 And OpCallCount > MyCallcount) Then
                    If MyCallcount > 0 Then
                        Callstack.AddCallstoList(sStr, True)
                    Else
                        Callstack.AddCallstoList(sStr, True)
                    End If
                ElseIf MyCallcount = OpCallCount Then
                    If OpCallCount > 0 Then
                        Callstack.AddCallstoList(sStr, True)
                    Else
                        Callstack.AddCallstoList(sStr)
                    End If
                Else
                    Callstack.AddCallstoList(sStr)

                End If
            Case Else
                Callstack.AddCallstoList(sStr)
        End Select



        Callstack.Show()
    End Sub

    ''' <summary>
    ''' In digital mode with DigitalCallStacking and StackAnotherGrabs set, the digital interface
    ''' grabs the call instead. Otherwise a non-dupe entry is stacked, the field wiped, and an empty
    ''' call frame reset to CQ-Frequency.
    ''' </summary>
    Public Sub StackAnother()
        ' Saved before Wipe_Click so the call can still be passed to multi-op partners afterwards.
        Dim saveCallSign As String = CallSign.Text

        If RunBox.CheckState <> CheckState.Checked Then Exit Sub
        If IsDigital() AndAlso DigitalCallStacking AndAlso StackAnotherGrabs Then
            DigitalLoggerIf.DIO_GrabCallsign(False, True)
            Exit Sub
        End If

        If ct.IsDupe Then Exit Sub

        StackAnotherFrag(CallSign.Text)

        Wipe_Click(Wipe, New EventArgs)
        If CalFrame.Text = "" Then
            If RunBox.CheckState = CheckState.Checked Then SetCallFrame("CQ-Frequency", Nothing, False, False)
        End If

        ' Only a non-empty call is sent to partners, and only in multi-user mode with a manager
        ' present.
        If saveCallSign.Length > 0 Then
            If IsMultiUser Then
                If Not MultiOpMgr Is Nothing Then
                    MultiOpMgr.StackAnother(saveCallSign)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles a call stacked at a partner station. There is no dupe check or wipe here, and no
    ''' forwarding to MultiOpMgr, so the call is not sent back out.
    ''' </summary>
    Public Sub PartnerStackAnother(CallStr As String)
        If RunBox.CheckState <> CheckState.Checked Then Exit Sub

        StackAnotherFrag(CallStr)

        If CalFrame.Text = "" Then
            If RunBox.CheckState = CheckState.Checked Then SetCallFrame("CQ-Frequency", Nothing, False, False)
        End If

    End Sub


    ''' <summary>
    ''' Creates the stack window if needed and shows it before adding, so the stacked call is
    ''' visible.
    ''' </summary>
    Private Sub StackAnotherFrag(CallStr As String)
        If Callstack Is Nothing Then LoadCallStack()
        Callstack.Show()
        Callstack.AddCallstoList(CallStr)

    End Sub

    ''' <summary>
    ''' Removes the call only when the window exists and CallsStacked is set. Otherwise the request
    ''' is ignored.
    ''' </summary>
    Public Sub DeleteCallFromCallstack(ByRef CallStr As String)
        If Not Callstack Is Nothing Then
            If CallsStacked Then
                Callstack.DeleteCallFromList(CallStr)
            End If
        End If
    End Sub

    Private Sub CallFrameCleanUp()
    End Sub

    ''' <summary>
    ''' Resets both the call frame and the spot table to the "CQ-Frequency" entry.
    ''' </summary>
    Private Sub ReplaceCQLiteral()

        SetCallFrame("CQ-Frequency", Nothing, False, False)
        UpdateSpotTable("CQ-Frequency", 0, 0, Nothing, False)

    End Sub


End Class
End Namespace
