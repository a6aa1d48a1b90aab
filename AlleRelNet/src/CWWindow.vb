' Provides a small keyboard window for sending Morse (CW) by typing: keys pressed in its text box
' become characters handed to the CW port, either as a growing buffer for a plain keyer or one
' character at a time for a Winkey. The load handler must run first, because it picks the port,
' swaps radios so the focus radio is active, and finds which key is mapped to Ctrl-K. KeyDown
' catches the close keys and the key-map work, and KeyPress filters, buffers and sends each
' character. Closing the window stops sending and saves its position and size.
Namespace AlleRel.Net
Friend Class CWWindow
    Friend WithEvents AppStyler As ApplicationStyles
    ''' <summary>
    ''' Text still to send. For a plain keyer it grows while sending is under way; for a Winkey it
    ''' ends up holding only the last character typed.
    ''' </summary>
    Public SendString As String
    Public CWIsWinkey As Boolean
    ''' <summary>
    ''' Set True when the window loads or is hidden, so the next Winkey character first stops any
    ''' sending and keys the transmitter.
    ''' </summary>
    Dim firstchar As Boolean
    ''' <summary>
    ''' Name of the key mapped to Ctrl-K. It stays "K" until load replaces it with the result of
    ''' findMappedCtlK, which may be empty.
    ''' </summary>
    Dim CtlKName As String = "K"

    Private Sub CWText_KeyDown(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.KeyEventArgs) Handles CWText.KeyDown
        Dim keycode As Short = EventArgs.KeyCode
        ' Modifier bits sit above the key code in KeyData, so integer division leaves them as a
        ' small number: Ctrl+Shift+A gives &H30041 \ &H10000 = 3.
        Dim shift As Short = CInt(EventArgs.KeyData) \ &H10000
        Dim ctrlKey As Boolean = EventArgs.Control

        Try
            ' An empty CtlKName only matches a key whose name is empty, and this check keeps such
            ' keys out of the close test.
            If NameForKey(keycode) <> "" Then
                ' Ctrl-K, Enter or the mapped key hides the window. It is closed only when nothing
                ' is being sent, so sending already under way carries on.
                If (ctrlKey And keycode = Keys.K) OrElse keycode = Keys.Enter OrElse NameForKey(keycode) = CtlKName Then
                    CWText.Text = ""
                    Me.Visible = False
                    firstchar = True
                    CW.CWPort.CWWindowOpen(False)
                    keycode = 0
                    SendString = ""
                    If IsSending = False Then
                        AlleRelCommon.Station.SetXmit(False, "")
                        SetBringAllToFront()
                        Me.Close()
                    End If
                    Return
                End If
            End If

            If keycode = Keys.Escape Then
                Escape_Pressed()
                Return
            End If
            ' Flagging AlreadyHandled makes CWWindow_KeyPress swallow the character that follows.
            If keycode = Keys.Pause OrElse keycode = Keys.OemPipe Then
                AlreadyHandled = True
                Return
            End If

            ' A key map that gives exactly one replacement is typed as that character through the
            ' normal KeyPress path. Any other result goes to the focus window's own remapping.
            Dim keyForThisKeycode() As String = KeymapFor(keycode, EventArgs)
            Select Case keyForThisKeycode.Length
                Case 1
                    AlreadyHandled = True
                    Dim eKeyChar As New System.Windows.Forms.KeyPressEventArgs(keyForThisKeycode.Last)
                    CWText_KeyPress(sender, eKeyChar)
                    CWText.Text &= keyForThisKeycode.Last
                    ' Puts the caret after the added character, since the text was changed in
                    ' code.
                    CWText.Select(CWText.Text.Length, 0)
                Case Else
                    Station.FocusWindow.RemapKeyCode(keycode, shift, EventArgs.Control, EventArgs.Alt, False)
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Only the two key-down message ids are looked at. The key code is rewritten in place and
        ' then passed on to the base handler.
        If msg.Msg = &H100 Or msg.Msg = &H104 Then
            Dim KeyCode As Keys = CType(msg.WParam.ToInt32(), Keys)

            Dim e As New KeyEventArgs(KeyCode)
            If KeyCode = Keys.Enter AndAlso (msg.LParam.ToInt32() >> 16 And &HFFF) = &H11C Then
                'The Enter key and the NumPadEnter key look the same except for a bit in LParam
                msg.WParam = New IntPtr(KeyForName("NumPadEnter"))
            End If

        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub CWText_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CWText.KeyPress
        Dim keycode As Short = Asc(eventArgs.KeyChar)
        Try

            Select Case keycode
                ' Character 11 is Ctrl-K, which is dropped here because KeyDown has already acted
                ' on it.
                Case 11
                    keycode = 0
                    GoTo doneKP
                Case Keys.Escape
                    Escape_Pressed()
                    Return
                Case Else
                    If IsMultiUser Then
                        If MultiOpMgr IsNot Nothing Then
                            ' In multi-user mode the key is dropped while another station holds
                            ' the right to send.
                            If MultiOpMgr.IsSendingProhibited() Then
                                ShowStatus("Another station is already sending", True, True, 1, False)
                                keycode = 0
                                GoTo doneKP
                            End If
                        End If
                    End If

            End Select

            ' A rejected key is zeroed and goes to doneKP, so it is neither shown in the box nor
            ' sent.
            If Not GoodKeys(keycode) Then
                keycode = 0
                GoTo doneKP
            End If
            CW.CWPort.CWWindowOpen(True)

            If Not CWIsWinkey Then

                ' With an empty buffer, Backspace is not caught here and goes on as an ordinary
                ' character.
                If keycode = Keys.Back AndAlso Len(SendString) > 0 Then
                    SendString = Mid(SendString, 1, Len(SendString) - 1)
                    CW.SetCWToSend(SendString)
                    GoTo doneKP
                End If
                If IsSending Then
                    If keycode <> 0 Then
                        SendString = SendString & Chr(keycode)
                    End If
                    CW.SetCWToSend(SendString)
                    GoTo doneKP
                Else
                    If keycode <> 0 Then
                        SendString = Chr(keycode)
                    End If

                    CW.SetCWToSend(SendString)
                    CW.CWPort.SetCWControlString(Station.MyCall, "", Station.ActiveRadio.CWSpeed, 0, False, Nothing)
                    If Station.ActiveRadio.isRX Then
                        Station.SetXmit(True, "")
                        If Station.ActiveRadio.PTTDelay > 0 Then
                            CW.sSleep(Station.ActiveRadio.PTTDelay)
                        End If
                    End If

                    CW.CWPort.sendstr("", "CW", 0)
                End If
            Else ' Is a Winkey
                If keycode = Keys.Back Then
                    If Len(SendString) > 0 Then
                        SendString = Mid(SendString, 1, Len(SendString) - 1)
                        CW.SetCWToSend(SendString)
                    End If
                    CW.CWPort.WinkeyObj.PutChar("_")
                    GoTo doneKP
                Else
                    ' On the first Winkey character, sending already under way is stopped and
                    ' given 200 ms to settle. firstchar clears only if the radio was receiving and
                    ' got keyed.
                    If firstchar = True Then
                        If IsSending = True Then
                            EntryWindow.StopSending(False, True)
                            CW.sSleep(200)
                        End If
                        If Station.ActiveRadio.isRX Then
                            Station.SetXmit(True, "")
                            If Station.ActiveRadio.PTTDelay > 0 Then
                                CW.sSleep(Station.ActiveRadio.PTTDelay)
                            End If
                            firstchar = False
                        End If
                    End If
                    If keycode <> 0 Then
                        SendString = SendString & Chr(keycode)
                    End If
                    ' The display gets the appended buffer, then SendString is cut back to the one
                    ' character that is passed to the Winkey in upper case.
                    CW.SetCWToSend(SendString)
                    If keycode <> 0 Then
                        SendString = Chr(keycode)
                        CW.CWPort.IsSending = True
                        CW.CWPort.WinkeyObj.PutChar(UCase(Chr(keycode)))
                    End If
                    GoTo doneKP
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


doneKP:
        ' Exceptions also fall through to here. Escape does not.
        CWSound.CWToSend = SendString
        ' A zeroed keycode becomes Chr(0) and is marked handled, so the text box never shows
        ' rejected, blocked or Ctrl-K characters.
        eventArgs.KeyChar = Chr(keycode)
        If keycode = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Goes through each KeyMaps entry, where item 0 is a "+"-joined source key and item 1 holds
    ''' "|"-separated replacements. It returns the last part of the first source with a replacement
    ''' ending in K that has Ctl but no Shift or Alt. For example, {"F12", "Ctl+K"} gives "F12",
    ''' while "Ctl+Shift+K" is skipped. It returns "" when nothing matches.
    ''' </summary>
    Private Function findMappedCtlK() As String
        Dim keyData(-1) As String

        For Each keyset As String() In KeyMaps
            keyData = keyset(0).Split("+")
            Dim kss() As String = keyset(1).Split("|")

            For Each keysetReplacement As String In kss
                Dim keyParts() As String = keysetReplacement.Split("+")
                If keysetReplacement.Length Then
                    If keysetReplacement.Last = "K"c Then
                        If keyParts.Contains("Ctl") Then
                            If Not keyParts.Contains("Shift") Then
                                If Not keyParts.Contains("Alt") Then
                                    Return keyData.Last
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Each range or case only ever sets the result to True. The early Return statements give the
    ''' same answer as falling through.
    ''' </summary>
    Private Function GoodKeys(ByVal key As Short) As Boolean
        Dim function_ReturnValue As Boolean

        ' Allow the keys A..Z a..z 0..9 , . / ? [ ] = + and Backspace, Ctrl-K, Escape and Space to pass through.

        function_ReturnValue = False

        If key >= 65 And key <= 90 Then
            function_ReturnValue = True
        End If

        If key >= 97 And key <= 122 Then
            function_ReturnValue = True

        End If

        If key >= 48 And key <= 57 Then
            function_ReturnValue = True
        End If

        Select Case key
            Case Keys.Back
                function_ReturnValue = True
            Case 11
                function_ReturnValue = True
            ' Escape is accepted here, but KeyPress handles it before this filter is reached.
            Case Keys.Escape
                function_ReturnValue = True
            Case Keys.Space
                function_ReturnValue = True
            Case 44
                function_ReturnValue = True
            Case 46
                function_ReturnValue = True
            Case 47
                function_ReturnValue = True
                Return True
            Case 63
                function_ReturnValue = True
                Return True
            Case 91
                function_ReturnValue = True
                Return True
            Case 93
                function_ReturnValue = True
                Return True
            Case 61
                function_ReturnValue = True
                Return True
            Case 43
                function_ReturnValue = True
                Return True
        End Select

        Return function_ReturnValue
    End Function

    Private Sub Escape_Pressed()
        Me.Close()
    End Sub

    Private Sub CWWindow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            RestoreFormPosition(Me, "", "")
            RestoreFormSize(Me, "", "")

            ' Without a CW port for the focus radio, the window closes straight away and none of
            ' the port setup below runs.
            Dim p As CYRETECPort = CYRETECPorts.CWPortFor(Station.FocusRadio.RadioNr)
            If p Is Nothing Then
                MsgBox("A CW Port must be defined to use the CW Window", MsgBoxStyle.OkCancel, "No CW Port Defined")
                Me.Close()
                Exit Sub
            End If

            ' Swapping makes the focus radio active, because later sending reads ActiveRadio for
            ' speed, PTT delay and transmit state.
            If AlleRelCommon.Station.FocusRadio.RadioNr <> Station.ActiveRadio.RadioNr Then
                Station.SwapRadios()
            End If

            CtlKName = findMappedCtlK()


            Me.CWText.Text = ""
            CW.CWPort.CWWindowOpen(True)
            AppStyler = AppStyles
            CWText.Font = AppStyler.MediumFont
            CW.CWPort.SetCWport(CYRETECPorts.CWPortFor(Station.FocusRadio.RadioNr).PortNumber)
            CW.CWPort.CWPort = Station.ActiveRadio.CWPortSelection
            ' Uses the next QSO number, which is the last one logged for the focus radio plus one.
            CW.CWPort.SetCWControlString(Station.MyCall, "", Station.ActiveRadio.CWSpeed, LastQSONumber(Station.FocusRadio.RadioNr) + 1, True, Nothing)
            CWIsWinkey = CW.CWPort.IsWinKey

            If CWIsWinkey Then
                If Not IsSending Then
                    ' A Winkey that is idle is sent an empty string before typing starts.
                    CW.CWPort.WinkeyObj.SendCW("", True)
                End If
                firstchar = True
            End If
            Me.TopMost = True

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub CWWindow_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim keycode As Short = Asc(eventArgs.KeyChar)
        ' Set by KeyDown for Pause, the pipe key and mapped single characters, so the form drops
        ' the raw character.
        If AlreadyHandled Then
            keycode = 0
        End If
        eventArgs.KeyChar = Chr(keycode)
        If keycode = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub CWWindow_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        DoExitProcess()
    End Sub

    ''' <summary>
    ''' FormClosed always uses the default, so closing the window always stops sending and clears
    ''' the buffer.
    ''' </summary>
    Private Sub DoExitProcess(Optional ByRef StopSending As Boolean = True)

        cwwindow_hasfocus = False

        If StopSending Then
            EntryWindow.StopSending(False, True)
            SendString = ""
        End If
        CW.CWPort.CWWindowOpen(False)
        SaveFormPosition(Me, "", "")
        SaveFormSize(Me, "", "")
    End Sub

    Private Sub CWText_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles CWText.GotFocus
        cwwindow_hasfocus = True
    End Sub

    Private Sub CWText_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles CWText.LostFocus
        cwwindow_hasfocus = False
    End Sub

    Private Sub CWWindow_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' PrintScreen is sent through the KeyDown logic on key-up. This lets it close the window,
        ' if it is the mapped Ctrl-K key, or be remapped like any other key.
        If e.KeyCode = KeyForName("PrintScreen") Then
            CWText_KeyDown(Me, e)
        End If
    End Sub
End Class
End Namespace
