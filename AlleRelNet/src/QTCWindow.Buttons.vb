' Handles the buttons of the QTC form for both modes that QTCMode names: "RQTC", where incoming
' QTC lines are typed and confirmed, and "SQTC", where they are sent. The RX-ready button sends a
' readiness message that depends on the contest mode (RTTY, CW or SSB) and then moves focus and a
' green highlight to the next control the operator should press. The save button sends the closing
' message, clears all ten rows, switches QTCMode back to "SQTC" and closes the form. In the "RQTC"
' branch the Exiting flag blocks the save from running again while it is underway. Fields drawn
' light yellow mark rows with format errors, and the save and focus logic depend on that colour.
Namespace AlleRel.Net
Partial Public Class QTCWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach its GotFocus, MouseDown,
    ''' PreviewKeyDown, KeyDown and Click handlers.
    ''' </summary>
    Public WithEvents BtnSaveQTC As System.Windows.Forms.Button

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Try
            ' When the Again button was disabled for this exchange, AgainButton is restored to 12
            ' before leaving; the save path does the same.
            If AgnwasDisabled Then
                AgnwasDisabled = False
                AgainButton = 12
            End If
            ' The form always closes in send mode, and QTCCanceled records that no save took
            ' place.
            QTCMode = "SQTC"
            QTCCanceled = True
            Me.Close()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Records the focused control in CurrentControl; the other GotFocus handlers here do the same
    ''' for their buttons.
    ''' </summary>
    Private Sub BtnClear_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClear.GotFocus
        Try
            CurrentControl = BtnClear
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Resets every row from 0 to 9 to empty white fields with its sent, saved and editing flags
    ''' cleared, and re-enables its buttons, but leaves the form open.
    ''' </summary>
    Private Sub BtnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClear.Click
        Try
            Dim I As Short
            For I = 0 To 9
                QTCLinesA(I).Text = ""
                QTCLinesA(I).BackColor = Color.White
                QTCLinesB(I).Text = ""
                QTCLinesB(I).BackColor = Color.White
                QTCLinesC(I).Text = ""
                QTCLinesC(I).BackColor = Color.White
                QTCMsgSent(I) = False
                QTCSaved(I) = False
                EditingQTC(I) = False
                QTCBtn(I).BackColor = SystemColors.Control
                QTCBtn(I).Enabled = True
                ' Entries of CfmBtn may be Nothing, so each is checked before use, while QTCBtn
                ' entries are used directly.
                If Not CfmBtn(I) Is Nothing Then
                CfmBtn(I).BackColor = SystemColors.Control
                End If
                If Not CfmBtn(I) Is Nothing Then
                    CfmBtn(I).Enabled = True
                End If
            Next I
            QTCHeader.Text = ""
            ' -1 is the same value the save path sets after a batch is finished.
            QTCLineNum = -1
            ShowStatus(" ", False, False, 1, False)
            QTCHeader.Focus()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub BtnRXReady_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRXReady.Click
        Dim Nsend As String = ""

        Try
            ' The message depends first on the contest mode and then on QTCMode, and the control
            ' that receives focus afterwards is the next step the operator is expected to take.
            Select Case Station.CurrentContest.Mode
                Case "RTTY"
                    ' Macro1Clicked stays True only for the duration of the RTTY send and is
                    ' cleared right after it.
                    Macro1Clicked = True
                    Select Case QTCMode
                        Case "RQTC"
                            ' Receiving sends strRXReady and waits for the header; sending sends
                            ' strRUQRV and passes the green highlight to the All Again button.
                            Nsend = "{TX}" & strRXReady & "{RX}"
                            QTCHeader.Focus()
                        Case "SQTC"
                            Nsend = "{TX}" & strRUQRV & "{RX}"
                            BtnRXReady.BackColor = SystemColors.Control
                            BtnAllAgn.BackColor = Color.LightGreen
                            BtnAllAgn.Focus()
                    End Select
                    HostForm.SendRTTY(Nsend, "", 0)
                    BtnRXReady.BackColor = SystemColors.Control
                    Macro1Clicked = False
                Case "CW"
                    Select Case QTCMode
                        Case "RQTC"
                            Nsend = "QRV"
                        Case "SQTC"
                            Nsend = "QRV?"
                    End Select
                    ' In CW the receiver sends "QRV" and the sender asks "QRV?".
                    HostForm.SendInfo(AgainButton, Nsend)
                    Select Case QTCMode
                        Case "RQTC"
                            BtnRXReady.BackColor = SystemColors.Control
                            ToolTip1.SetToolTip(CfmBtn(0), "Press Enter,Space or Tab or Click to save this QTC.")
                            ' After receiving, focus ends on the first A field, because
                            ' QTCLinesA(0).Focus runs last; the first Cfm button keeps only the
                            ' green highlight and tooltip.
                            CfmBtn(0).Focus()
                            CfmBtn(0).BackColor = Color.LightGreen
                            QTCLinesA(0).Focus()
                        Case "SQTC"
                            BtnRXReady.BackColor = SystemColors.Control
                            ToolTip1.SetToolTip(QTCBtn(0), "Press Enter,Space or Tab or Click to send this QTC message")
                            QTCBtn(0).Focus()
                            QTCBtn(0).BackColor = Color.LightGreen
                    End Select
                Case "SSB"
                    ' In SSB a voice message is sent only if QtcQRVString is not empty and voice
                    ' messages are enabled; otherwise only focus and highlighting change.
                    If Len(QtcQRVString) > 0 Then
                        If UseVoiceMsgs Then
                            HostForm.SendInfo(AgainButton, QtcQRVString)
                        End If
                    End If
                    Select Case QTCMode
                        Case "RQTC"
                            BtnRXReady.BackColor = SystemColors.Control
                            QTCHeader.Focus()
                        Case "SQTC"
                            BtnRXReady.BackColor = SystemColors.Control
                            ToolTip1.SetToolTip(BtnAllAgn, "Press Enter,Space or Tab or Click after you said the Header")
                            BtnAllAgn.Focus()
                            BtnAllAgn.BackColor = Color.LightGreen
                    End Select
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub BtnRXReady_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnRXReady.GotFocus
        Try
            CurrentControl = BtnRXReady
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub BtnRXReady_KeyDown(sender As Object, e As KeyEventArgs) Handles BtnRXReady.KeyDown
        Try
            ' Tab or Space runs the click handler directly.
            If e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Space Then
                BtnRXReady_Click(Me, New System.EventArgs)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub BtnSaveQTC_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSaveQTC.GotFocus
        Try
            CurrentControl = BtnSaveQTC
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' MouseDown fires before Click, so a mouse click sets BtnSavedHandled before BtnSaveQTC_Click
    ''' reads it in the send-mode CW branch.
    ''' </summary>
    Private Sub BtnSaveQTC_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BtnSaveQTC.MouseDown
        BtnSavedHandled = True
    End Sub
    Private Sub BtnSaveQTC_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles BtnSaveQTC.PreviewKeyDown
        Try
            ' Marking Tab and Up as input keys passes them to KeyDown instead of the form handling
            ' them as focus navigation.
            If e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Up Then
                e.IsInputKey = True
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub BtnSaveQTC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BtnSaveQTC.KeyDown
        Try
            If e.KeyCode = Keys.Space Or e.KeyCode = Keys.Enter Then
                BtnSavedHandled = True
                BtnSaveQTC_Click(Me, New System.EventArgs)
            End If
            ' Tab or Up moves focus to the first light-yellow field, scanning each row from 0 to 9
            ' in the order A, B, C, and the key press itself is suppressed.
            If e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Up Then
                e.SuppressKeyPress = True
                Dim I As Integer
                For I = 0 To 9
                    If QTCLinesA(I).BackColor = Color.LightYellow Then
                        QTCLinesA(I).Focus()
                        Exit For
                    End If
                    If QTCLinesB(I).BackColor = Color.LightYellow Then
                        QTCLinesB(I).Focus()
                        Exit For
                    End If
                    If QTCLinesC(I).BackColor = Color.LightYellow Then
                        QTCLinesC(I).Focus()
                        Exit For
                    End If
                Next
                If I > 9 Then QTCLinesA(0).Focus()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Public Sub BtnSaveQTC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSaveQTC.Click
        Dim focusWindow As Integer
        Dim TuMsg As String
        Dim I As Integer

        Try
            ' While Exiting is True a second save call returns immediately, for example a click
            ' that arrives while the error prompt is open.
            If Exiting Then Exit Sub

            Select Case QTCMode

                Case "RQTC"

                    ' The thank-you message is sent at most once per batch; QTCTuMsgsent is set
                    ' here and cleared again only when the form is reset below.
                    If QTCTUMsgsent = False Then

                        Select Case Station.CurrentContest.Mode

                            Case "RTTY"
                                ' RTTY saves the batch through SaveQTCold, passing ct, SQTCCall
                                ' and this form, then sends strSaveQTC through the window given by
                                ' Station.FocusWindowNr. CW and SSB choose the window by
                                ' MyInterfacenr instead.
                                SaveQTCold(ct, SQTCCall, Me)
                                focusWindow = Station.FocusWindowNr
                                Select Case focusWindow
                                    Case 1
                                        EntryWindow.SendRTTY("{TX}" & strSaveQTC & "{RX}", "", 0)
                                    Case 2
                                        SO2RWindow.SendRTTY("{TX}" & strSaveQTC & "{RX}", "", 0)
                                End Select
                            Case "CW"
                                For I = 0 To 9
                                    CfmBtn(I).BackColor = SystemColors.Control
                                Next
                                ' The flag is set before the "Not Set" check, so a missing CW
                                ' message still counts as sent and Exit Select skips the send.
                                QTCTuMsgsent = True
                                BtnSavedHandled = True
                                If CWTuMsg.Text = "Not Set" Then

                                    Exit Select

                                End If
                                TuMsg = CWTuMsg.Text
                                ' The {QTC} token is replaced with the upper-cased header before
                                ' StringSubstitutions expands any other tokens; in send mode, by
                                ' contrast, CWTuMsg.Text goes out unchanged.
                                TuMsg = Replace(TuMsg, "{QTC}", UCase(QTCHeader.Text))
                                TuMsg = StringSubstitutions(TuMsg)
                                Select Case MyInterfacenr
                                    Case 1
                                        EntryWindow.SendInfo(AgainButton, TuMsg)
                                    Case 2
                                        SO2RWindow.SendInfo(AgainButton, TuMsg)
                                End Select

                            Case "SSB"
                                For I = 0 To 9
                                    CfmBtn(I).BackColor = SystemColors.Control
                                Next
                                BtnSavedHandled = True
                                QTCTuMsgsent = True
                                If UseVoiceMsgs Then
                                    Select Case MyInterfacenr
                                        Case 1
                                            EntryWindow.SendInfo(AgainButton, QtcTUString)
                                        Case 2
                                            SO2RWindow.SendInfo(AgainButton, QtcTUString)
                                    End Select
                                End If
                        End Select
                        QTCTuMsgsent = True
                    End If
                    Exiting = True
                    QTCError = False
                    ' Any light-yellow field in any row marks the whole batch as having errors.
                    For I = 0 To 9
                        If QTCLinesA(I).BackColor = Color.LightYellow Or
                           QTCLinesB(I).BackColor = Color.LightYellow Or
                       QTCLinesC(I).BackColor = Color.LightYellow Then QTCError = True
                    Next
                    If QTCError Then
                        ' The prompt appears only if RQTCErrorCheck(10) also reports errors. Yes
                        ' falls through and clears the rows without saving the flagged lines; No
                        ' resets Exiting and leaves the form open for corrections.
                        If RQTCErrorCheck(10) = True Then 'anything in the batch with errors
                            If MsgBox("One or more of your recieved QTC has" &
                           " format error's!" & vbCrLf &
                           "These QTC will not be saved until you correct" &
                           " the errors." & vbCrLf &
                           "After correcting the error press the Cfm button" &
                           " for" & vbCrLf & "that row to save the QTC." &
                           vbCrLf & vbCrLf & "Do you want to exit" &
                           " without saving these QTC?",
                           MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Critical Or MsgBoxStyle.YesNo,
                           "QTC Format Error!") = MsgBoxResult.Yes Then

                            Else
                                Exiting = False
                                Exit Sub
                            End If
                        Else
                            ' If the check finds no errors, Exiting is reset and the batch is
                            ' cleared and the form closed as normal.
                            Exiting = False
                        End If
                    End If

                    ' Only the texts and QTCSaved are cleared here; colours and the QTCMsgSent
                    ' flags are left as they are, unlike in BtnClear_Click.
                    For I = 0 To 9
                        QTCLinesA(I).Text = ""
                        QTCLinesB(I).Text = ""
                        QTCLinesC(I).Text = ""
                        QTCSaved(I) = False
                    Next
                    QTCHeader.Text = ""
                    QTCMode = "SQTC"
                    ' ToggleQTCMode runs after QTCMode is set to "SQTC", so it sees send mode.
                    ToggleQTCMode()
                    QTCTuMsgsent = False
                    QTCLineNum = -1
                    If AgnwasDisabled Then
                        AgnwasDisabled = False
                        AgainButton = 12
                    End If
                    Exiting = False
                    Me.Close()


                Case "SQTC"
                    Exiting = False
                    Select Case Station.CurrentContest.Mode
                        Case "RTTY"
                            SaveQTCold(ct, SQTCCall, Me)
                            Select Case Station.FocusWindowNr
                                Case 1
                                    EntryWindow.SendRTTY("{TX}" & strSSaveQTC & "{RX}", "", 0)
                                Case 2
                                    SO2RWindow.SendRTTY("{TX}" & strSSaveQTC & "{RX}", "", 0)
                            End Select
                        Case "CW"
                            ' BtnSavedHandled is set only by MouseDown or by Space/Enter in
                            ' KeyDown, so in CW the thank-you goes out only after those inputs,
                            ' and never when CWTuMsg is "Not Set".
                            If BtnSavedHandled Then
                                If CWTuMsg.Text = "Not Set" Then

                                Else
                                    Select Case MyInterfacenr
                                        Case 1
                                            EntryWindow.SendInfo(AgainButton, CWTuMsg.Text)
                                        Case 2
                                            SO2RWindow.SendInfo(AgainButton, CWTuMsg.Text)
                                    End Select
                                End If
                            End If

                        Case "SSB"
                            BtnSavedHandled = True
                            If UseVoiceMsgs Then
                                Select Case MyInterfacenr
                                    Case 1
                                        EntryWindow.SendInfo(AgainButton, QtcTUString)
                                    Case 2
                                        SO2RWindow.SendInfo(AgainButton, QtcTUString)
                                End Select
                            End If
                    End Select
                    ' The send-mode reset also clears QTCMsgSent, which the receive-mode reset
                    ' leaves untouched.
                    For I = 0 To 9
                        QTCLinesA(I).Text = ""
                        QTCLinesB(I).Text = ""
                        QTCLinesC(I).Text = ""
                        QTCMsgSent(I) = False
                        QTCSaved(I) = False
                    Next
                    Exiting = False
                    QTCHeader.Text = ""
                    QTCMode = "SQTC"
                    If AgnwasDisabled Then
                        AgnwasDisabled = False
                        AgainButton = 12
                    End If
                    ToggleQTCMode()
                    Me.Close()
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
End Class
End Namespace
