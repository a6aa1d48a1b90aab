' A partial form class handling the receive side of one digital-mode interface window, numbered 1
' or 2 by MyInterfacenr. WndProc watches system commands so that minimizing or restoring the form
' does the same to any loaded external engine windows, and it records a system close in UserClose.
' The five receive panes in rtfRX share scroll, wheel and key handlers. The scroll and wheel
' handlers pause or resume a pane through ChannelpauseRtn, based on whether it sits at the bottom.
' AddText trims and appends incoming text, and it skips both the trim and the caret jump while the
' pane's DI1Pause/DI2Pause flag is set. IsLineTerminator keeps state in two fields between calls,
' so it expects incoming text one piece at a time in arrival order.
Imports System.Windows.Forms.Control

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Windows system-command message id, the message that carries minimize, maximize, restore and
    ''' close requests from the caption buttons and system menu.
    ''' </summary>
    Const WM_SYSCOMMAND As Integer = &H112
    ''' <summary>
    ''' Set only when a system close command arrives; nothing in this class resets it.
    ''' </summary>
    Dim UserClose As Boolean

    ''' <summary>
    ''' Only WM_SYSCOMMAND gets extra handling. Minimize calls MMTTYWindowState with 0 and restore
    ''' calls it with 2, and maximize does nothing extra. Every message still reaches the base
    ''' handler at the end.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Select Case m.Msg
            Case WM_SYSCOMMAND
                ' Intercept System Command
                Select Case m.WParam.ToInt32
                    Case &HF030 ' Maximize event - SC_MAXIMIZE from Winuser.h

                    Case &HF020 ' Minimize event - SC_MINIMIZE from Winuser.h
                        ' Interface 1 checks the *1 flags and interface 2 the *2 flags
                        ' (MMTTYLoaded is an integer compared with 1). The Fldigi flag is shared,
                        ' and its window title is built from the number, e.g. "Fldigi Engine 2".
                        ' Any other interface number changes no engine window.
                        Select Case MyInterfacenr
                            Case 1
                                If MMTTYLoaded1 = 1 Then MMTTYWindowState("RTTY Engine 1", 0)
                                If PSKLoaded1 = True Then MMTTYWindowState("MMVARI-1", 0)
                                If FldigiLoaded = True Then MMTTYWindowState("Fldigi Engine " & MyInterfacenr, 0)
                            Case 2
                                If MMTTYLoaded2 = 1 Then MMTTYWindowState("RTTY Engine 2", 0)
                                If PSKLoaded2 = True Then MMTTYWindowState("MMVARI-2", 0)
                                If FldigiLoaded = True Then MMTTYWindowState("Fldigi Engine " & MyInterfacenr, 0)
                        End Select

                    Case &HF120  ' Restore event  - SC_RESTORE from Winuser.h
                        Select Case MyInterfacenr
                            Case 1
                                If MMTTYLoaded1 = 1 Then MMTTYWindowState("RTTY Engine 1", 2)
                                If PSKLoaded1 = True Then MMTTYWindowState("MMVARI-1", 2)
                                If FldigiLoaded = True Then MMTTYWindowState("Fldigi Engine " & MyInterfacenr, 2)
                            Case 2
                                If MMTTYLoaded2 = 1 Then MMTTYWindowState("RTTY Engine 2", 2)
                                If PSKLoaded2 = True Then MMTTYWindowState("MMVARI-2", 2)
                                If FldigiLoaded = True Then MMTTYWindowState("Fldigi Engine " & MyInterfacenr, 2)
                        End Select

                    Case &HF060 'Close Event - SC_CLOSE from Winuser.h
                        UserClose = True


                End Select
            Case Else

        End Select
        ' Runs after the engine windows are handled so the form itself still minimizes, restores
        ' or closes; leaving it out would swallow these commands.
        MyBase.WndProc(m)

    End Sub

    ''' <summary>
    ''' Toggles AFC for whichever receiver is active. With Fldigi, the current status is read from
    ''' Fldigi1 and inverted, and the button turns ForestGreen for on and the default control colour
    ''' for off. Both interface numbers use Fldigi1 in the same way. MMTTY gets message 12 posted
    ''' through XMMR instead. For the keyer types, TinyFSKReciever chooses between setting Fldigi
    ''' AFC directly and posting the same MMTTY message. Any exception goes to HandleError.
    ''' </summary>
    Private Sub MMTTYHamDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles MMTTYHamDefault.Click

        Try
            Select Case InterfaceType
                Case "Fldigi"
                    ' With no Fldigi object, nothing changes, including the button colour.
                    If Fldigi1 Is Nothing Then Return

                    Select Case MyInterfacenr
                        Case 1
                            If Fldigi1.bGetAFCStatus Then
                                TurnMTYAFCOff()
                                MMTTYHamDefault.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
                            Else
                                TurnMTYAFCOn()
                                MMTTYHamDefault.BackColor = System.Drawing.Color.ForestGreen
                            End If

                        Case 2
                            If Fldigi1.bGetAFCStatus Then
                                TurnMTYAFCOff()
                                MMTTYHamDefault.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
                            Else
                                TurnMTYAFCOn()
                                MMTTYHamDefault.BackColor = System.Drawing.Color.ForestGreen
                            End If
                    End Select


                Case "MMTTY"
                    XMMR.PostMmttyMessage(12, 0)
                Case "TinyFSK", "Winkey", "nanoIO", "Mortty2R"
                    Select Case TinyFSKReciever
                        Case "Fldigi"

                            If Fldigi1 Is Nothing Then Return

                            Select Case MyInterfacenr
                                Case 1
                                    If Fldigi1.bGetAFCStatus Then
                                        Fldigi1?.bSetAFCStatus(False)
                                        MMTTYHamDefault.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
                                    Else
                                        Fldigi1?.bSetAFCStatus(True)
                                        MMTTYHamDefault.BackColor = System.Drawing.Color.ForestGreen
                                    End If

                                Case 2
                                    If Fldigi1.bGetAFCStatus Then
                                        Fldigi1?.bSetAFCStatus(False)
                                        MMTTYHamDefault.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
                                    Else
                                        Fldigi1?.bSetAFCStatus(True)
                                        MMTTYHamDefault.BackColor = System.Drawing.Color.ForestGreen
                                    End If
                            End Select


                        Case "MMTTY"
                            XMMR.PostMmttyMessage(12, 0)
                    End Select


            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Public entry point that runs the TX button handler with this form as sender.
    ''' </summary>
    Public Sub TXClick()
        cmdTX_Click(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Public entry point that runs the Abort button handler, so receive is restored the same way
    ''' as a click.
    ''' </summary>
    Public Sub RXClick()
        cmdAbort_Click(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Swaps what sits in cells (3,0) and (4,0) of TxRxframe. "TNC" shows Macro24/Macro25 in place
    ''' of TX/Abort, and "Soundcard" does the reverse. Each control is removed before the other is
    ''' added so a cell never holds two. Any other string leaves the layout as it is.
    ''' </summary>
    Private Sub SwitchRXTXButtons(ByVal State As String)

        Select Case State
            Case "TNC"
                TxRxframe.Controls.Remove(cmdTX)
                TxRxframe.Controls.Add(Macro24, 3, 0)
                TxRxframe.Controls.Remove(cmdAbort)
                TxRxframe.Controls.Add(Macro25, 4, 0)
            Case "Soundcard"
                TxRxframe.Controls.Remove(Macro24)
                TxRxframe.Controls.Add(cmdTX, 3, 0)
                TxRxframe.Controls.Remove(Macro25)
                TxRxframe.Controls.Add(cmdAbort, 4, 0)

        End Select
    End Sub
    ''' <summary>
    ''' Shared by all five panes. Reaching the bottom resumes a pane with "False", and scrolling
    ''' elsewhere pauses it unless it is already paused. The "NonScrolling" setting turns this off.
    ''' </summary>
    Private Sub rtfRX_VScroll(sender As Object, e As EventArgs) Handles rtfRX2.VScroll, rtfRX4.VScroll, rtfRX3.VScroll, rtfRX1.VScroll, rtfRX0.VScroll
        Dim Index As Integer

        If DigitalMMTYIo.WindowScroll = "NonScrolling" Then Return

        'Trap error messages in textbox!
        Try
            If TypeOf sender Is RichTextBox Then
                ' The pane's Tag must hold its own index into rtfRX. If the sender is not a
                ' RichTextBox, Index stays 0 and pane 0 is used.
                Index = CType(sender, RichTextBox).Tag
            End If

            If ScrollBarInfo.IsAtBottom(rtfRX(Index)) Or ScrollBarInfo.ReachedBottom(rtfRX(Index)) Then
                ChannelpauseRtn(Index, "False")
            Else
                Select Case MyInterfacenr
                    Case 1
                        If DigitalMMTYIo.DI1Pause(Index) = False Then ChannelpauseRtn(Index, "")
                    Case 2
                        If DigitalMMTYIo.DI2Pause(Index) = False Then ChannelpauseRtn(Index, "")
                End Select
            End If

            If ScrollBarInfo.IsAtBottom(rtfRX(Index)) Or ScrollBarInfo.ReachedBottom(rtfRX(Index)) Then
                ChannelpauseRtn(Index, "False")
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Keys typed into a receive pane are handed to the entry window of this interface: interface 1
    ''' goes to MainEntryWindow and interface 2 to SO2RWindow. Station.FocusWindowNr records which
    ''' one is active.
    ''' </summary>
    Private Sub rtfRX0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtfRX4.KeyPress, rtfRX3.KeyPress, rtfRX2.KeyPress, rtfRX1.KeyPress, rtfRX0.KeyPress
        Dim ShiftPressed As Boolean
        Dim CtrlPressed As Boolean
        Dim AltPressed As Boolean

        Focus() 'Let's not paint the textbox with the color chosen for focus

        ' ModifierKeys is read when the key arrives, because KeyPressEventArgs carries only the
        ' character.
        ShiftPressed = (ModifierKeys And Keys.Shift) <> 0
        CtrlPressed = (ModifierKeys And Keys.Control) <> 0
        AltPressed = (ModifierKeys And Keys.Alt) <> 0

        Select Case MyInterfacenr
            Case 1
                Station.FocusWindowNr = 1
                MainEntryWindow.HandleKey(Asc(e.KeyChar), ShiftPressed, CtrlPressed, AltPressed, True)
            Case 2
                Station.FocusWindowNr = 2
                SO2RWindow.HandleKey(Asc(e.KeyChar), ShiftPressed, CtrlPressed, AltPressed, True)
        End Select

    End Sub

    ''' <summary>
    ''' A positive Delta (wheel up) pauses the pane unless it is already paused. That way new text
    ''' neither trims the history nor moves the caret while the user reads back. Ending at the
    ''' bottom resumes it with "False".
    ''' </summary>
    Private Sub rtfRX_MouseWheel(sender As Object, e As MouseEventArgs) Handles rtfRX2.MouseWheel, rtfRX4.MouseWheel, rtfRX3.MouseWheel, rtfRX1.MouseWheel, rtfRX0.MouseWheel
        Dim Index As Integer
        If TypeOf sender Is RichTextBox Then
            Index = CType(sender, RichTextBox).Tag
        End If

        If e.Delta > 0 Then
            If (Not ScrollBarInfo.IsAtBottom(rtfRX(Index))) Or (Not ScrollBarInfo.ReachedBottom(rtfRX(Index))) Then
                Select Case MyInterfacenr
                    Case 1
                        If DigitalMMTYIo.DI1Pause(Index) = False Then ChannelpauseRtn(Index, "")
                    Case 2
                        If DigitalMMTYIo.DI2Pause(Index) = False Then ChannelpauseRtn(Index, "")
                End Select
            End If
        End If

        If ScrollBarInfo.IsAtBottom(rtfRX(Index)) Or ScrollBarInfo.ReachedBottom(rtfRX(Index)) Then
            ChannelpauseRtn(Index, "False")
        End If
    End Sub

    Private Sub FontSizer_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer.ValueChanged
        ' The key combines the form name with the interface number, so each interface window keeps
        ' its own font size.
        AppStyles.SetAdjustedFont(Name & MyInterfacenr, FontSizer.Value)
        AppStyler_FontsChanged()
        SetFocusMainInvoker()
    End Sub

    Private Sub mnuHelp_Click(sender As Object, e As EventArgs) Handles mnuHelp.Click
        ShowPage(CYRETECHelpPrefix & "cyretec-manual/digital-modes/")
    End Sub
    Sub AddText(ByVal smsg As String, ByVal Index As Short)
        ' wnd keeps its value across calls, and at -1 neither focus line below fires.
        Static wnd As Integer = -1
        ' Any error in this method, including one from inside the lambda, skips to the next
        ' statement instead of reaching the caller.
        On Error Resume Next
        If UnLoading = True Then Return
        ' Layout is suspended while text is trimmed and appended, which avoids repainting between
        ' the delete and the append.
        DoWhileSuspendLayout(Me, Sub()
                                     Application.DoEvents() 'Makes the tabbing between windows effective til next char typed
                                     Dim textlength As Integer
                                     Dim num As Integer = 500 'set to top, later we try bottom offset from end
                                     'First let's grab focus for a sec to see if we have any keystroke rxd from the digital engine
                                     'If so, we will jump back into that edit for the duration until done

                                     If MyInterfacenr = 1 And wnd = 0 Then rtfRX(Index).Focus()
                                     If MyInterfacenr = 2 And wnd = 1 Then rtfRX(Index).Focus()

                                     ' Interface 2 reads DI2Pause, and any other number reads
                                     ' DI1Pause. Trimming happens only while the pane is not
                                     ' paused.
                                     If Not If(MyInterfacenr = 2, DigitalMMTYIo.DI2Pause(Index), DigitalMMTYIo.DI1Pause(Index)) Then
                                         textlength = rtfRX(Index).TextLength - 1
                                         If textlength >= num Then
                                             ' Keeps about the last 500 characters. For example, a
                                             ' TextLength of 1201 gives textlength 1200, so
                                             ' characters 0 to 699 are deleted and 501 remain
                                             ' before the append.
                                             rtfRX(Index).Select(0, textlength - num)
                                             rtfRX(Index).SelectedText = String.Empty
                                             'Remove a line to add the new one
                                         End If
                                     End If
                                     rtfRX(Index).AppendText(smsg)
                                     ' Moving the caret to the end makes an unpaused pane follow
                                     ' new text; a paused pane keeps its position.
                                     If Not If(MyInterfacenr = 2, DigitalMMTYIo.DI2Pause(Index), DigitalMMTYIo.DI1Pause(Index)) Then
                                         rtfRX(Index).SelectionStart = rtfRX(Index).TextLength()
                                     End If
                                 End Sub)
    End Sub
    ''' <summary>
    ''' Estimates how many text lines fit in the pane without scrolling, using the height of "Ij" in
    ''' the pane's font as the line height.
    ''' </summary>
    Private Function countlines(ByVal index As Short) As Integer
        Dim rtb = rtfRX(index)
        Using g As Graphics = rtb.CreateGraphics
            Dim lineHeight As Single = g.MeasureString("Ij", rtb.Font, 100).Height

            ' The Single quotient is converted to Integer by rounding, e.g. 300 / 15.5 = 19.35
            ' gives 19.
            Return rtb.DisplayRectangle.Height / lineHeight 'number of lines without scrolling
        End Using
    End Function

    ''' <summary>
    ''' True after a line terminator was passed on; further terminators are dropped until other text
    ''' arrives.
    ''' </summary>
    Dim OldTerminator As Boolean
    ''' <summary>
    ''' True after a single space was passed on; further spaces are dropped until other text
    ''' arrives.
    ''' </summary>
    Dim SpaceFound As Boolean
    ''' <summary>
    ''' Filters one piece of received text at a time. CR, LF and CRLF all come back as vbCr, and a
    ''' repeat terminator or repeat space comes back as "". For example, CR, LF, "A" gives vbCr, "",
    ''' "A". Any other text clears both flags, but a space does not clear OldTerminator.
    ''' </summary>
    Private Function IsLineTerminator(ByVal aMSg As String) As String
        'TinyFSK is sending <cr><lf> to terminatae a line!
        'If no RX, stop filling the dataentry field!

        If aMSg = vbCr Or aMSg = vbCrLf Or aMSg = vbLf Or aMSg = Chr(13) + Chr(10) Then
            If OldTerminator = True Then  'Throwaway dups
                Return ""
            End If
            'This should solve both Tinyfsk and cwget issue
            If aMSg = Chr(10) Then aMSg = vbCr 'if we combine a new data char AND #10, TinyFSK or cwget, should just return CH and toss the #10

            ' Both this line and the next fold CRLF to CR, so only one CR is passed on.
            If aMSg = vbCrLf Then aMSg = vbCr
            If aMSg = Chr(13) & Chr(10) Then aMSg = vbCr

            OldTerminator = True
            Return aMSg 'in case we want to act on terminator
        End If
        'Look for extra Spaces and toss them!

        If aMSg = " " Then
            If SpaceFound = True Then
                Return ""
            End If
            SpaceFound = True
            Return aMSg
        End If

        OldTerminator = False
        SpaceFound = False
        Return aMSg

    End Function

    ''' <summary>
    ''' Stores the CWGet program path and its command-line parameters per interface number.
    ''' Cancelling the file dialog keeps the old path but still asks for parameters. An InputBox
    ''' cancel returns an empty string, which is then saved; only the text "None" skips the save.
    ''' </summary>
    Private Sub mnuChangeCWGetPath_Click(sender As Object, e As EventArgs) Handles mnuChangeCWGetPath.Click
        Dim p As String = ""
        Dim pc As String = ""
        p = GetCYRETECSetting("DICWGetPath" & MyInterfacenr, "Not Set")
        pc = GetCYRETECSetting("DICWGetCommandPrompts" & MyInterfacenr, "None")
        With openFileDialog
            .InitialDirectory = p
            .Title = "Path to CWGet.exe"
            .Filter = ".exe Files (*.exe)|*.exe|All files (*.*)|*.*"
            .FileName = ""
            If .ShowDialog() = DialogResult.OK Then
                ' An OK with no file name leaves both settings unchanged and skips the parameter
                ' prompt.
                If Len(.FileName) = 0 Then Exit Sub
                p = .FileName
                SaveCYRETECSetting("DICWGetPath" & MyInterfacenr, p)
            End If
        End With
        Dim result As String = InputBox("Do you need to enter any Command Line parameters for CWGet? (Cancel for No)", "CWGet Command Line Parameters", pc)
        If result = "None" Then Exit Sub
        SaveCYRETECSetting("DICWGetCommandPrompts" & MyInterfacenr, result)
    End Sub

    Private Sub rtfRXContextMenuStrip_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles mnuClearCommand.Closing

    End Sub

    ''' <summary>
    ''' Timer2 is stopped while the menu is open and restarted here when the menu loses focus.
    ''' </summary>
    Private Sub MenuStrip1_LostFocus(sender As Object, e As EventArgs) Handles MenuStrip1.LostFocus

        Timer2.Enabled = True
    End Sub

    Private Sub MenuStrip1_MenuActivate(sender As Object, e As EventArgs) Handles MenuStrip1.MenuActivate
        ' Focus moves to the form itself when the menu opens.
        Focus()
        Timer2.Enabled = False

    End Sub
    Private Sub PanelSplitter_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles PanelSplitter.SplitterMoved

        ' Re-lays out the panes for the new splitter position, then restarts Timer2, which may
        ' still be stopped if a menu was open.
        Form_Resize()
        PanelSplitter.Focus()
        Timer2.Enabled = True
    End Sub

    Private Sub XMMRStatus_Tick(sender As Object, e As EventArgs) Handles XMMRStatus.Tick
            ' One-shot: the timer turns itself off on its first tick.
            XMMRStatus.Enabled = False
    End Sub
    Private Sub FldigiRevintCtrl_MouseDown()

    End Sub

    ''' <summary>
    ''' Drops this form's references to its control arrays: Macro 0 to 26, rtfRX 0 to 4 and 6, and
    ''' Channelpause 0 to 4. If oDigi exists, it is then asked to close its host form.
    ''' </summary>
    Private Sub CloseControlArray()
        For i As Integer = 0 To 26
            Macro(i) = Nothing
        Next
        For i As Integer = 0 To 4
            rtfRX(i) = Nothing
        Next
        rtfRX(6) = Nothing
        For i As Integer = 0 To 4
            Channelpause(i) = Nothing
        Next
        If oDigi IsNot Nothing Then oDigi.CloseHostForm()
    End Sub
End Class
End Namespace
