' Turns keystrokes on the QTC form into actions for sending and receiving QTC groups, with QTCMode
' ("SQTC" or "RQTC") and the contest mode choosing what each key does. In send mode, digits and
' the plus and Enter keys resend header fields, group columns or LastWAEString. In receive mode,
' digits, Alt+W and the Again key clear fields of the line at CurrentRXQTCLine, and the TU
' function key saves that line. The per-line arrays (QTCLinesA/B/C, QTCBtn, CfmBtn, QTCSaved,
' QTCMsgSent) are all indexed by CurrentRXQTCLine. Keys the form does not own go to
' MainEntryWindow or SO2RWindow, chosen by MyInterfacenr, or to HostForm.
Imports System.Threading.Thread
Namespace AlleRel.Net
Partial Public Class QTCWindow
    Inherits Form

    Private Sub QTCWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Only the shifted CW receive branches and the Again branch in CW receive mode assign S
        ' before sending it.
        Dim S As String = ""

        Try
            ' The modifiers are read once, so every branch below tests the same state of Shift,
            ' Ctrl and Alt.
            Dim shift As Boolean = e.Shift
            Dim control As Boolean = e.Control
            Dim alt As Boolean = e.Alt

#Region "SetupControl"
            ' Returning here skips all shortcut handling while SetupControl is shown, so nothing
            ' is sent and no field changes.
            If SetupControl.Visible Then Exit Sub
#End Region

            ' Cases match on the key code alone and test modifiers inside. When a branch does not
            ' set SuppressKeyPress, the character still reaches the focused box, as with an
            ' unshifted digit in receive mode.
            Select Case e.KeyCode
                Case Keys.D1, Keys.NumPad1   ' Send QTC Again
                    ' In send mode, keys 1, 2 and 3 pick column A, B or C of the group at
                    ' LastQTCGroupSent. Suppressing the key press keeps the digit out of the
                    ' focused field.
                    If QTCMode = "SQTC" Then
                        e.SuppressKeyPress = True
                        HostForm.SendInfo(AgainButton, QTCLinesA(LastQTCGroupSent).Text)
                    End If

                    ' Receive mode needs both Shift and CW. It sends CW1Msg's text, empties column
                    ' A of the current line and focuses it. It then resets the QTC button colour
                    ' and turns the confirm button green.
                    If QTCMode = "RQTC" AndAlso shift AndAlso Station.CurrentContest.Mode = "CW" Then
                        e.SuppressKeyPress = True
                        S = CW1Msg.Text
                        HostForm.SendInfo(AgainButton, S)
                        QTCLinesA(CurrentRXQTCLine).Text = ""
                        QTCLinesA(CurrentRXQTCLine).Focus()
                        QTCLinesA(CurrentRXQTCLine).BackColor = Color.White
                        QTCBtn(CurrentRXQTCLine).BackColor = SystemColors.Control
                        CfmBtn(CurrentRXQTCLine).BackColor = Color.LightGreen
                    End If

                Case Keys.D2, Keys.NumPad2  ' Send QTC Again
                    If QTCMode = "SQTC" Then
                        e.SuppressKeyPress = True
                        HostForm.SendInfo(AgainButton, QTCLinesB(LastQTCGroupSent).Text)
                    End If

                    ' Same steps as Shift+1, but with CW2Msg and column B.
                    If QTCMode = "RQTC" AndAlso shift AndAlso Station.CurrentContest.Mode = "CW" Then
                        e.SuppressKeyPress = True
                        S = CW2Msg.Text
                        HostForm.SendInfo(AgainButton, S)
                        QTCLinesB(CurrentRXQTCLine).Text = ""
                        QTCLinesB(CurrentRXQTCLine).Focus()
                        QTCLinesB(CurrentRXQTCLine).BackColor = Color.White
                        QTCBtn(CurrentRXQTCLine).BackColor = SystemColors.Control
                        CfmBtn(CurrentRXQTCLine).BackColor = Color.LightGreen
                    End If

                Case Keys.D3, Keys.NumPad3   ' Send QTC Again
                    If QTCMode = "SQTC" Then
                        e.SuppressKeyPress = True
                        HostForm.SendInfo(AgainButton, QTCLinesC(LastQTCGroupSent).Text)
                    End If

                    ' Same steps as Shift+1, but with CW3Msg and column C.
                    If QTCMode = "RQTC" AndAlso shift AndAlso Station.CurrentContest.Mode = "CW" Then
                        e.SuppressKeyPress = True
                        S = CW3Msg.Text
                        HostForm.SendInfo(AgainButton, S)
                        QTCLinesC(CurrentRXQTCLine).Text = ""
                        QTCLinesC(CurrentRXQTCLine).Focus()
                        QTCLinesC(CurrentRXQTCLine).BackColor = Color.White
                        QTCBtn(CurrentRXQTCLine).BackColor = SystemColors.Control
                        CfmBtn(CurrentRXQTCLine).BackColor = Color.LightGreen
                    End If

                Case Keys.D4, Keys.NumPad4   ' Send QTC header Again
                    ' Only send mode uses key 4, to resend QTCHeader. In receive mode the digit is
                    ' typed normally.
                    If QTCMode = "SQTC" Then
                        e.SuppressKeyPress = True
                        HostForm.SendInfo(AgainButton, QTCHeader.Text)
                    End If

                Case Keys.K
                    If control Then
                        ' MyInterfacenr 1 routes to MainEntryWindow and 2 to SO2RWindow. Any other
                        ' value does nothing; the same rule holds for every forwarding Select
                        ' below.
                        Select Case MyInterfacenr
                            Case 1
                                MainEntryWindow.mnu_WindowCWKey_click(Me, New System.EventArgs())
                            Case 2
                                SO2RWindow.mnu_WindowCWKey_click(Me, New System.EventArgs())
                        End Select
                    End If

                Case Keys.Return   ' Send QTC Again
                    ' Alt+Enter resends LastWAEString only in CW send mode. A plain Enter is not
                    ' suppressed.
                    If alt AndAlso QTCMode = "SQTC" AndAlso Station.CurrentContest.Mode = "CW" Then
                        e.SuppressKeyPress = True
                        HostForm.SendInfo(AgainButton, LastWAEString)
                    End If

                Case Keys.Oemplus, Keys.Add   ' Send QTC Again
                    ' Unlike the digit branches, this one leaves SuppressKeyPress unset when it
                    ' resends LastWAEString.
                    If QTCMode = "SQTC" AndAlso Station.CurrentContest.Mode = "CW" Then ' Send QTC Again
                        HostForm.SendInfo(AgainButton, LastWAEString)
                    End If

                Case Keys.Oemtilde ' The key to the left of '1' on US keyboards
                    Select Case MyInterfacenr
                        Case 1
                            ' Only the Shift state is forwarded; the other modifier arguments are
                            ' always False.
                            MainEntryWindow.HandleKey(e.KeyCode, shift, False, False, False)
                        Case 2
                            SO2RWindow.HandleKey(e.KeyCode, shift, False, False, False)
                    End Select

                Case Keys.Q
                    If control Then
                        ' TopMost is cleared first so HostForm can come in front before QuickEdit
                        ' runs.
                        Me.TopMost = False
                        Call HostForm.focus()
                        Call HostForm.QuickEdit()
                    End If
                Case Keys.A
                    ' Ctrl+A in receive mode runs MinusfromHeaderchange. If EditedQtcHeader is
                    ' then set, group 1 is re-edited and the flag cleared. Exit Sub stops
                    ' Ctrl+Alt+A from also reaching the Alt check.
                    If control AndAlso QTCMode = "RQTC" Then
                        MinusfromHeaderchange()
                        If EditedQtcHeader Then
                            ReeditQtcGroup(1)
                            EditedQtcHeader = False
                        End If
                        Exit Sub
                    End If

                    ' Alt+A calls AddfromHeaderchange only in CW receive mode.
                    If alt AndAlso Station.CurrentContest.Mode = "CW" AndAlso QTCMode = "RQTC" Then
                        AddfromHeaderchange()
                    End If

                Case Keys.W '  Clears all three fields in the current QTC
                    If alt Then
                        e.SuppressKeyPress = True
                        ' Only the text is cleared; colours, ReadOnly and saved state of the line
                        ' stay as they were.
                        QTCLinesA(CurrentRXQTCLine).Text = ""
                        QTCLinesB(CurrentRXQTCLine).Text = ""
                        QTCLinesC(CurrentRXQTCLine).Text = ""
                        QTCLinesA(CurrentRXQTCLine).Focus()
                    End If

                Case Keys.Z  ' Switch between RQTC and SQTC via keyboard
                    If control Then
                        ' From receive mode under RTTY, SetWAEQTCMode runs and then
                        ' SetupwindowSQTC. Under other modes, an EU station switches to SQTC and
                        ' closes the window. A non-EU station stays in RQTC. From send mode the
                        ' window closes with QTCMode still "SQTC".
                        Select Case QTCMode
                            Case "RQTC"
                                Select Case Station.CurrentContest.Mode
                                    Case "RTTY"
                                        SetWAEQTCMode()
                                        SetupwindowSQTC()
                                    Case Else
                                        If Station.MyCountry.Continent = "EU" Then
                                            QTCMode = "SQTC"
                                            Me.Close()
                                            Exit Sub
                                        End If

                                        QTCMode = "RQTC"
                                End Select

                                ' The RTTY path and the non-EU path both reach this call, so under
                                ' RTTY SetupwindowSQTC runs twice.
                                SetupwindowSQTC()

                            Case "SQTC"
                                QTCMode = "SQTC"
                                Me.Close()
                        End Select

                    End If

                ' Escape, PageUp and PageDown (Keys.Next) are forwarded to the entry window.
                ' Me.Focus() then takes focus back so later shortcuts still arrive here.
                Case Keys.Escape
                    Select Case MyInterfacenr
                        Case 1
                            MainEntryWindow.HandleKey(e.KeyCode, shift, False, False, False)
                        Case 2
                            SO2RWindow.HandleKey(e.KeyCode, shift, False, False, False)
                    End Select
                    Me.Focus()

                Case Keys.PageUp

                    Select Case MyInterfacenr
                        Case 1
                            MainEntryWindow.HandleKey(e.KeyCode, shift, False, False, False)
                        Case 2
                            SO2RWindow.HandleKey(e.KeyCode, shift, False, False, False)
                    End Select
                    Me.Focus()
                Case Keys.Next
                    Select Case MyInterfacenr
                        Case 1
                            MainEntryWindow.HandleKey(e.KeyCode, shift, False, False, False)
                        Case 2
                            SO2RWindow.HandleKey(e.KeyCode, shift, False, False, False)
                    End Select
                    Me.Focus()
                Case Keys.F1 To Keys.F12     ' Function keys
                    Dim ctrlfunc As Short
                    ' The function key becomes a zero-based index (F1 gives 0, F5 gives 4, F12
                    ' gives 11). TUButton and AgainButton are compared against this index.
                    Select Case e.KeyCode
                        Case Keys.F1
                            ctrlfunc = 0
                        Case Keys.F2
                            ctrlfunc = 1
                        Case Keys.F3
                            ctrlfunc = 2
                        Case Keys.F4
                            ctrlfunc = 3
                        Case Keys.F5
                            ctrlfunc = 4
                        Case Keys.F6
                            ctrlfunc = 5
                        Case Keys.F7
                            ctrlfunc = 6
                        Case Keys.F8
                            ctrlfunc = 7
                        Case Keys.F9
                            ctrlfunc = 8
                        Case Keys.F10
                            ctrlfunc = 9
                        Case Keys.F11
                            ctrlfunc = 10
                        Case Keys.F12
                            ctrlfunc = 11
                    End Select
                    If ctrlfunc = TUButton Then   ' T/U button
                        e.SuppressKeyPress = True
                        ' The line is saved only if it is not already saved and the header is not
                        ' empty. The steps after End If run in either case.
                        If Not (QTCSaved(CurrentRXQTCLine)) AndAlso QTCHeader.Text <> "" Then
                            SaveQTC(ct, DigitalMMTYIo.SQTCCall, Me, CurrentRXQTCLine)

                            ' After saving, the three fields turn green and read-only, and both
                            ' line buttons are disabled, so the line cannot be edited again from
                            ' here.
                            QTCLinesA(CurrentRXQTCLine).BackColor = Color.LightGreen
                            QTCLinesA(CurrentRXQTCLine).ReadOnly = True

                            QTCLinesB(CurrentRXQTCLine).BackColor = Color.LightGreen
                            QTCLinesB(CurrentRXQTCLine).ReadOnly = True

                            QTCLinesC(CurrentRXQTCLine).BackColor = Color.LightGreen
                            QTCLinesC(CurrentRXQTCLine).ReadOnly = True

                            CfmBtn(CurrentRXQTCLine).BackColor = SystemColors.Control
                            CfmBtn(CurrentRXQTCLine).Enabled = False
                            QTCBtn(CurrentRXQTCLine).Enabled = False
                            ' CW always sends WAEConfirmString. SSB sends it only when
                            ' UseVoiceMsgs is set, but marks the message sent either way. Other
                            ' modes send nothing and leave QTCMsgSent unchanged.
                            Select Case Station.CurrentContest.Mode
                                Case "CW"
                                    HostForm.SendInfo(AgainButton, WAEConfirmString)
                                    QTCMsgSent(CurrentRXQTCLine) = True

                                Case "SSB"
                                    If (DigitalMMTYIo.UseVoiceMsgs) Then
                                        HostForm.SendInfo(AgainButton, WAEConfirmString)
                                    End If
                                    QTCMsgSent(CurrentRXQTCLine) = True
                            End Select
                            ' The CW.sSleep(750) pause runs only on the save path, before
                            ' BtnSaveQTC_Click.
                            Call CW.sSleep(750)
                        End If
                        ' BtnSavedHandled is set before the click handler is called directly with
                        ' this form as sender.
                        DigitalMMTYIo.BtnSavedHandled = True
                        BtnSaveQTC_Click(Me, New EventArgs)
                    ElseIf ctrlfunc = AgainButton Then      ' Send QTC Again
                        ' Only the CW receive path restores this button's colour (after the send);
                        ' in RTTY, CW send mode and SSB it stays green.
                        QTCBtn(CurrentRXQTCLine).BackColor = Color.LightGreen

                        Select Case Station.CurrentContest.Mode
                            Case "RTTY"
                            Case "CW"

                                Select Case QTCMode
                                    Case "RQTC"

                                        ' AgnClears decides whether the line is also emptied and
                                        ' coloured MistyRose before "AGN" is sent.
                                        S = "AGN"
                                        If AgnClears Then
                                            QTCLinesA(CurrentRXQTCLine).Text = ""
                                            QTCLinesB(CurrentRXQTCLine).Text = ""
                                            QTCLinesC(CurrentRXQTCLine).Text = ""
                                            QTCLinesA(CurrentRXQTCLine).BackColor = Color.MistyRose
                                            QTCLinesB(CurrentRXQTCLine).BackColor = Color.MistyRose
                                            QTCLinesC(CurrentRXQTCLine).BackColor = Color.MistyRose
                                        End If

                                        Dim ctrl As Short
                                        ' Interface 1 sends through EntryWindow, not
                                        ' MainEntryWindow. AgainButton goes out through a local
                                        ' and is assigned back from it after the call.
                                        Select Case MyInterfacenr
                                            Case 1
                                                ctrl = AgainButton
                                                EntryWindow.SendInfo(ctrl, S)
                                                AgainButton = ctrl
                                            Case 2
                                                ctrl = AgainButton
                                                SO2RWindow.SendInfo(ctrl, S)
                                                AgainButton = ctrl
                                        End Select
                                        QTCLinesA(CurrentRXQTCLine).Focus()
                                        QTCBtn(CurrentRXQTCLine).BackColor = SystemColors.Control  ' remove highlight from TU button
                                        CfmBtn(CurrentRXQTCLine).BackColor = Color.LightGreen     ' make C fld green
                                    Case "SQTC"
                                End Select
                            Case "SSB"
                                Select Case QTCMode
                                    Case "RQTC"
                                        ' In SSB receive mode the line is cleared whatever
                                        ' AgnClears holds, and WAEAgainString is sent through
                                        ' HostForm.
                                        QTCLinesA(CurrentRXQTCLine).Text = ""
                                        QTCLinesB(CurrentRXQTCLine).Text = ""
                                        QTCLinesC(CurrentRXQTCLine).Text = ""
                                        HostForm.SendInfo(AgainButton, WAEAgainString)
                                        QTCLinesA(CurrentRXQTCLine).Focus()

                                    Case "SQTC"
                                End Select
                        End Select
                    Else
                        ' Any function key that is neither TU nor Again goes to
                        ' HostForm.HandleKey.
                        HostForm.HandleKey(e.KeyCode, shift, False, False, False)
                    End If
            End Select
        Catch ex As Exception
            ' Any exception in the handler is passed to SharedCode.HandleError with empty strings,
            ' and the handler then returns normally.
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub
End Class
End Namespace
