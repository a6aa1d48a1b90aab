' Starts and ends transmission for one of two digital-mode interfaces on a form, and reacts to
' events from the XMMR RTTY engine control. XmitOn picks a keying path from sType(MyInterfacenr)
' and waits any port PTT delay. It makes this interface's radio active, keys through the engine, a
' serial data port, the DXP38 object or the CW port, then sets the shared sending flags and paints
' the transmit controls red. TNCCmdPromptFound undoes the display side when sending ends, and the
' XMMR handlers record the connection, find the engine windows and retry a failed engine start.
Imports NorveNix

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Guards against nested retries. Application.DoEvents inside the retry loop can deliver
    ''' another hide event; that nested call sees this flag True, clears it and returns, which also
    ''' ends the outer loop.
    ''' </summary>
    Dim IsRetryingMMTTY As Boolean
    ''' <summary>
    ''' Window handle of interface 1's engine, found by caption in XMMR_OnConnected and stored as a
    ''' 32-bit integer.
    ''' </summary>
    Public MMTTY1hWnd As Int32
    ''' <summary>
    ''' Window handle of interface 2's engine, filled the same way as MMTTY1hWnd.
    ''' </summary>
    Public MMTTY2hWnd As Int32
    ''' <summary>
    ''' Set True by both "Fldigi" branches of XmitOn, just before StartTX is called.
    ''' </summary>
    Dim XmitOnTriggered As Boolean
    ''' <summary>
    ''' Read only in the Winkey branch for interface 2: "KEY2" clears IsWinkeyFSKToPTT, "PTT2" sets
    ''' it, and any other value leaves the port setting as it was.
    ''' </summary>
    Dim Winkey2RTTYPort As String     'MMTTY will just walk right in and change this, will remember it here
    ''' <summary>
    ''' Keys the transmitter for this interface. msg is passed on to Station.SetXmit, except in the
    ''' Winkey branch, which calls MyRadio.SetXmit(True) without it. An interface type matched by no
    ''' Case sets only xmit and the MacroNClicked flag.
    ''' </summary>
    Public Sub XmitOn(msg As String)
        Dim s As String = ""

        xmit = True
        ' Marks which interface's macro started this transmission. The Dxp38 branch clears the
        ' same flag again before it returns.
        Select Case MyInterfacenr
            Case 1
                Macro1Clicked = True
            Case 2
                Macro2Clicked = True
        End Select
        ' Matching on the type string is exact, so the selected interface's sType entry must equal
        ' one of the Case labels below for any keying to happen.
        s = sType(MyInterfacenr)
        Select Case s
            Case "Soundcard"
                ' Every branch waits the active radio's PTT delay before keying, and only when the
                ' port object exists and the delay is positive.
                If Not IsNotObject(Station.ActiveRadio.Port) Then
                    If Station.ActiveRadio.Port.PTTDelay > 0 Then
                        sSleep(Station.ActiveRadio.Port.PTTDelay)
                    End If
                End If
                RTTYIsSending = True
                IsSending = True
                Select Case MyInterfacenr
                    Case 1
                        RTTY1isSending = True
                        ' When one radio serves both interfaces (SO2V) and the other receiver is
                        ' active, the radio is switched first. A pause is then taken from radio
                        ' 1's OutputMinDelay; for example, a delay of 20 gives 100 + 20*3 = 160,
                        ' or 150 + 20*4 = 230 on the IsIcom path.
                        If IsSO2V AndAlso Station.ActiveRadio.RadioNr <> Me.RadioNr Then
                            MyRadio.MakeActiveRadio()
                            Station.RadioFor(1).TimerPop()      ' If we come in with SO2V, don't let Pause RX phrase bleed over.
                            If Not Station.RadioFor(1).IsIcom Then
                                sSleep(100 + Station.RadioFor(1).OutputMinDelay * 3)

                            Else
                                ' Icom needs a bit more of a delay to clear the USB-Codec
                                ' buffer. Else some RX can be heard.
                                sSleep(150 + Station.RadioFor(1).OutputMinDelay * 4)

                            End If
                        Else
                            ' Even with no switch needed, MakeActiveRadio runs, so the active
                            ' radio always matches this interface before SetXmit.
                            MyRadio.MakeActiveRadio()
                        End If

                        ' The data codec is enabled before Station.SetXmit, so audio routing is
                        ' ready before the transmitter is keyed.
                        If MMTTY1Type = "AFSK" Or InterfaceType = "Fldigi" Then ' Check if user selected another codec such as IF-Codec and set it as DataPorts.Codec or left as Internalcodec
                            'Enters the TX->RX->TX case so enable CODEC
                            Station.ActiveRadio.EnableDataCodec()
                        End If

                        Station.SetXmit(True, msg)

                        xmit = True
                        Select Case InterfaceType
                            Case "MMTTY"
                                ' For the XMMR engine, setting PTT keys the transmitter through
                                ' the engine itself.
                                XMMR.PTT = True
                            Case "Fldigi"
                                XmitOnTriggered = True
                                cmdTX.BackColor = System.Drawing.Color.Red
                                cmdAbort.BackColor = System.Drawing.SystemColors.Control
                                ' The colours are set even when Fldigi1 is Nothing; only StartTX
                                ' is skipped.
                                If Fldigi1 IsNot Nothing Then
                                    Fldigi1.StartTX()
                                End If
                            Case "WSJTX-JTTY"   ' JTTY PTT is WSJTX Active Entry Window.
                                ' The JTTY path keys by sending this tagged command to radio 1's
                                ' WSJT connection and repeats the sending flags set above.
                                WSJTRadio1.JTTYTCPOutput("<XMIT:2>ON")
                                RTTYIsSending = True
                                IsSending = True
                                RTTY1isSending = True
                                xmit = True
                                EntryWindow.SetDotColors(False)
                                CommandPrompt1 = False
                                cmdTX.BackColor = System.Drawing.Color.Red
                                cmdAbort.BackColor = System.Drawing.SystemColors.Control

                            Case Else

                        End Select


                    ' Same sequence as interface 1, but it uses MMTTY2Type, RTTY2isSending,
                    ' WSJTRadio2 and SO2RWindow. The SO2V pause still uses radio 1's delay
                    ' settings.
                    Case 2
                        RTTY2isSending = True
                        If IsSO2V AndAlso Station.ActiveRadio.RadioNr <> Me.RadioNr Then
                            MyRadio.MakeActiveRadio()
                            Station.RadioFor(1).TimerPop()      ' If we come in with SO2V, don't let Pause RX phrase bleed over.
                            If Not Station.RadioFor(1).IsIcom Then
                                sSleep(100 + Station.RadioFor(1).OutputMinDelay * 3)

                            Else
                                ' Icom needs a bit more of a delay to clear the USB-Codec
                                ' buffer. Else some RX can be heard.
                                sSleep(150 + Station.RadioFor(1).OutputMinDelay * 4)

                            End If
                        Else
                            MyRadio.MakeActiveRadio()
                        End If

                        If MMTTY2Type = "AFSK" Or InterfaceType = "Fldigi" Then ' Check if user selected another codec such as IF-Codec and set it as DataPorts.Codec or left as Internalcodec
                            'Enters the TX->RX->TX case so enable CODEC
                            Station.ActiveRadio.EnableDataCodec()
                        End If
                        Station.SetXmit(True, msg)
                        xmit = True
                        Select Case InterfaceType
                            Case "MMTTY"
                                XMMR.PTT = True
                            Case "Fldigi"
                                XmitOnTriggered = True
                                cmdTX.BackColor = System.Drawing.Color.Red
                                cmdAbort.BackColor = System.Drawing.SystemColors.Control
                                If Fldigi1 IsNot Nothing Then
                                    Fldigi1.StartTX()
                                End If
                            Case "WSJTX-JTTY"   ' JTTY PTT is WSJTX Active Entry Window.
                                WSJTRadio2.JTTYTCPOutput("<XMIT:2>ON")
                                RTTYIsSending = True
                                RTTY2isSending = True
                                SO2RWindow.SetDotColors(False)
                                xmit = True
                                cmdTX.BackColor = System.Drawing.Color.Red
                                cmdAbort.BackColor = System.Drawing.SystemColors.Control
                                IsSending = True

                            Case Else

                        End Select


                End Select
            ' Serial-keyed interfaces transmit by writing the expanded transmit macro
            ' (macrostr(24)) to a data port's Output instead of switching an audio engine.
            Case "Other", "TinyFSK", "nanoIO", "Mortty2R"
                If Not IsNotObject(Station.ActiveRadio.Port) Then
                    If Station.ActiveRadio.Port.PTTDelay > 0 Then
                        sSleep(Station.ActiveRadio.Port.PTTDelay)
                    End If
                End If

                Select Case MyInterfacenr
                    Case 1
                        ' Leaves before any sending flag is set when no data port exists for
                        ' interface 1.
                        If TypeName(DigitalPort) = "Nothing" Then Exit Sub
                        RTTYIsSending = True
                        RTTY1isSending = True
                        EntryWindow.SetDotColors(False)
                        MyRadio.MakeActiveRadio()
                        ' The expanded text is written back into macrostr(24), so the array holds
                        ' the substituted form afterwards.
                        macrostr(24) = StringSubstitutions(macrostr(24), "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                        If DigitalPort IsNot Nothing Then
                            DigitalPort.CYRETECCommPort.Output = macrostr(24)
                        End If
                        CommandPrompt1 = False
                        ' Macro(24) and Macro(25) act as the transmit and receive buttons:
                        ' transmit turns bold and red, and receive returns to normal.
                        ' TNCCmdPromptFound reverses the colours.
                        Macro(25).Font = fNormal8
                        Macro(24).Font = fBold8
                        Station.SetXmit(True, msg)
                        Macro(24).BackColor = Drawing.Color.Red
                        Macro(25).BackColor = SystemColors.Control
                        xmit = True
                        IsSending = True
                    Case 2
                        ' With SO2V, interface 2 shares DigitalPort with interface 1 and does not
                        ' call MakeActiveRadio in this branch.
                        If IsSO2V Then
                            If TypeName(DigitalPort) = "Nothing" Then Exit Sub
                            RTTYIsSending = True
                            RTTY2isSending = True
                            SO2RWindow.SetDotColors(False)
                            macrostr(24) = StringSubstitutions(macrostr(24), "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                            If DigitalPort IsNot Nothing Then
                                DigitalPort.CYRETECCommPort.Output = macrostr(24)
                            End If
                            CommandPrompt2 = False
                            Macro(25).Font = fNormal8
                            Macro(24).Font = fBold8
                            Station.SetXmit(True, msg)
                            Macro(24).BackColor = Drawing.Color.Red
                            Macro(25).BackColor = SystemColors.Control
                            xmit = True
                            IsSending = True
                        Else
                            ' With interface 1 typed "Mortty2R" and this one "TinyFSK", the text
                            ' still goes out through DigitalPort. Otherwise the second radio's
                            ' DigitalPort2 is used.
                            If sType(1) = "Mortty2R" And InterfaceType = "TinyFSK" Then
                                MyRadio.MakeActiveRadio()
                                RTTYIsSending = True
                                RTTY2isSending = True
                                SO2RWindow.SetDotColors(False)
                                macrostr(24) = StringSubstitutions(macrostr(24), "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                                If DigitalPort IsNot Nothing Then
                                    DigitalPort.CYRETECCommPort.Output = macrostr(24)
                                End If
                                CommandPrompt1 = False
                            Else
                                RTTYIsSending = True
                                RTTY2isSending = True
                                SO2RWindow.SetDotColors(False)
                                MyRadio.MakeActiveRadio()
                                macrostr(24) = StringSubstitutions(macrostr(24), "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                                If DigitalPort2 IsNot Nothing Then
                                    DigitalPort2.CYRETECCommPort.Output = macrostr(24)
                                End If
                                CommandPrompt2 = False
                            End If
                            ' These display and flag steps run after either port choice above.
                            Macro(25).Font = fNormal8
                            Macro(24).Font = fBold8
                            Station.SetXmit(True, msg)
                            Macro(24).BackColor = Drawing.Color.Red
                            Macro(25).BackColor = SystemColors.Control
                            xmit = True
                            IsSending = True
                        End If
                End Select
            ' Here PTT is raised on the DXP38 device before the radio is made active and before
            ' the SO2V pause, which uses the same formula as the soundcard path.
            Case "Dxp38"
                If Not IsNotObject(Station.ActiveRadio.Port) Then
                    If Station.ActiveRadio.Port.PTTDelay > 0 Then
                        sSleep(Station.ActiveRadio.Port.PTTDelay)
                    End If
                End If

                DXP38.PTTOn()

                If IsSO2V AndAlso Station.ActiveRadio.RadioNr <> Me.RadioNr Then
                    MyRadio.MakeActiveRadio()
                    Station.RadioFor(1).TimerPop()      ' If we come in with SO2V, don't let Pause RX phrase bleed over.
                    If Not Station.RadioFor(1).IsIcom Then
                        sSleep(100 + Station.RadioFor(1).OutputMinDelay * 3)

                    Else
                        ' Icom needs a bit more of a delay to clear the USB-Codec
                        ' buffer. Else some RX can be heard.
                        sSleep(150 + Station.RadioFor(1).OutputMinDelay * 4)

                    End If
                Else
                    MyRadio.MakeActiveRadio()

                End If

                RTTYIsSending = True
                ' Only the flags and dot colours of the window for this interface number are
                ' changed; RTTYIsSending is set for both.
                Select Case MyInterfacenr
                    Case 1
                        CommandPrompt1 = False
                        RTTY1isSending = True
                        EntryWindow.SetDotColors(False)
                        Macro1Clicked = False
                    Case 2
                        CommandPrompt2 = False
                        RTTY2isSending = True
                        SO2RWindow.SetDotColors(False)
                        Macro2Clicked = False

                End Select
                Station.SetXmit(True, msg)
                xmit = True
                IsSending = True
                cmdTX.BackColor = System.Drawing.Color.Red
                cmdAbort.BackColor = System.Drawing.SystemColors.Control
            ' Winkey keys RTTY through the CW port object, which is first pointed at the active
            ' radio's CW port selection and this radio's port number and address.
            Case "Winkey"
                If Not IsNotObject(Station.ActiveRadio.Port) Then
                    If Station.ActiveRadio.Port.PTTDelay > 0 Then
                        sSleep(Station.ActiveRadio.Port.PTTDelay)
                    End If
                End If

                Try
                    With CW.CWPort
                        .CWPort = Station.ActiveRadio.CWPortSelection

                        .SetCWport(CYRETECPorts.CWPortFor(RadioNr).PortNumber)
                        .CWPortAddress = CYRETECPorts.CWAdjPortAddress(RadioNr)
                    End With
                Catch ex As NullReferenceException
                    MsgBox("The CW/Other checkbox located on the Harware Tab of the Winkey's com port is not checked. And the winkey checkbox on the Comport being used by the winkey device is not checked. Please check it to correct this issue.")
                    Exit Sub

                End Try

                ' Unlike the other branches, this one keys through MyRadio.SetXmit(True) rather
                ' than Station.SetXmit, so msg is not passed on.
                Select Case Me.MyInterfacenr
                    Case 1
                        MyRadio.MakeActiveRadio()
                        MyRadio.SetXmit(True)
                        CommandPrompt1 = False
                        Macro(25).Font = fNormal8
                        Macro(24).Font = fBold8
                        Macro(24).BackColor = Drawing.Color.Red
                        Macro(25).BackColor = SystemColors.Control
                        EntryWindow.SetDotColors(False)

                        RTTYIsSending = True
                        RTTY1isSending = True
                        xmit = True
                        IsSending = True
                    Case 2
                        ' Switch to electronic keying output so
                        ' WinKey sends MMTTY's 1200 or 2000 Hz tone 
                        ' to the audio mixer
                        MyRadio.MakeActiveRadio()
                        MyRadio.SetXmit(True)
                        ' Interface 2 uses the keyer's second output, and Winkey2RTTYPort decides
                        ' whether the FSK signal is routed to PTT.
                        CW.CWPort.IsWinkeyUse2ndOutput = True
                        If Winkey2RTTYPort = "KEY2" Then
                            CW.CWPort.IsWinkeyFSKToPTT = False
                        ElseIf Winkey2RTTYPort = "PTT2" Then
                            CW.CWPort.IsWinkeyFSKToPTT = True
                        End If

                        CommandPrompt2 = False
                        Macro(25).Font = fNormal8
                        Macro(24).Font = fBold8
                        Macro(24).BackColor = Drawing.Color.Red
                        Macro(25).BackColor = SystemColors.Control
                        SO2RWindow.SetDotColors(False)

                        RTTYIsSending = True
                        RTTY2isSending = True
                        xmit = True
                        IsSending = True
                    Case Else
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Ends a transmission on the display side: clears xmit, restores the Macro(24)/Macro(25)
    ''' colours and runs any pending end-of-message substitutions. It resets the red dot and repeat
    ''' timer in the window of the active radio, not by interface number, then restarts SCQ if it is
    ''' on.
    ''' </summary>
    Public Sub TNCCmdPromptFound()
        xmit = False
        Macro(24).BackColor = SystemColors.Control
        ' The receive button gets a fixed colour given in Win32 colour format and converted
        ' through ColorTranslator.
        Macro(25).BackColor = ColorTranslator.FromWin32(CInt(Val(&HC000)))
        ' The substitution result is discarded; it is run only for its side effects.
        ' EndSubstitutions is then emptied so it runs once per transmission.
        If Len(EndSubstitutions) > 0 Then
            StringSubstitutions(EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
            EndSubstitutions = ""
        End If

        Select Case Station.ActiveRadio.RadioNr
            Case 1
                MainEntryWindow.Reddot.ForeColor = ColorTranslator.FromOle(RGB(192, 0, 0))
                ' The repeat timer is restarted only when its Tag holds a number. A Tag of "5"
                ' enables it, "-1" disables it, and non-numeric text leaves it as it was.
                If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                    MainEntryWindow.RepeatTimer.Enabled = Val(MainEntryWindow.RepeatTimer.Tag) >= 0
                End If
            Case 2
                SO2RWindow.Reddot.ForeColor = ColorTranslator.FromOle(RGB(192, 0, 0))
                If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                    SO2RWindow.RepeatTimer.Enabled = Val(SO2RWindow.RepeatTimer.Tag) >= 0
                End If
        End Select

        ' With SCQ set, the next CQ cycle is started from here as soon as transmission ends.
        If SCQ Then
            SCQStart()
        End If

    End Sub

    Private Sub XMMR_OnCharRcvd(sender As Object, e As AxXMMTLib._DXMMREvents_OnCharRcvdEvent) _
        Handles XMMR.OnCharRcvd
    End Sub

    Private Sub XMMR_OnComNameChanged(sender As Object, e As AxXMMTLib._DXMMREvents_OnComNameChangedEvent) _
        Handles XMMR.OnComNameChanged
    End Sub

    ''' <summary>
    ''' On connection the status display is refreshed, the form caption shows a frequency and the
    ''' interface type, and the engine's window handle is found. An outdated engine version triggers
    ''' a warning.
    ''' </summary>
    Private Sub XMMR_OnConnected(sender As Object, e As EventArgs) Handles XMMR.OnConnected
        MMTTYConnected = True
        ShowMMTTYStatus()

        Select Case MyInterfacenr
            Case 1
                ' The caption value is the radio frequency plus MarkFreq/1000. For example, 14080
                ' + 2125/1000 gives 14082.125, and Str puts a leading space before a non-negative
                ' number.
                Me.Text = Str(MyRadio.Frequency() + MarkFreq / 1000) & "  DI1 RTTY Mode - " & sType(1)
                If TwoTone Then
                    ' In two-tone mode the engine window is found by a different caption than in
                    ' normal mode. The result of FindWindowContaining is narrowed with CInt before
                    ' being stored.
                    MMTTY1hWnd = CInt(FindWindowContaining("DI1 XX0XX 2Tone", False))
                Else
                    Dim tWnd As String

                    tWnd = "RTTY Engine 1"
                    MMTTY1hWnd = CInt(FindWindowContaining(tWnd, False))
                End If
            Case 2
                Me.Text = Str(MyRadio.Frequency() + MarkFreq / 1000) & "  DI2 RTTY Mode - " & sType(2)
                If TwoTone Then
                    MMTTY2hWnd = CInt(FindWindowContaining("DI2 XX0XX 2Tone", False))
                Else
                    Dim tWnd As String

                    tWnd = "RTTY Engine 2"
                    MMTTY2hWnd = CInt(FindWindowContaining(tWnd, False))
                End If
        End Select
        ' The version text loses its first three characters and its dots, and the rest is read as
        ' a number. For example, a version ending "1.66" becomes 166, which is below 168 and
        ' brings up the update message.
        If Val(Replace(Microsoft.VisualBasic.Right(XMMR.verMMTTY, Len(XMMR.verMMTTY) - 3), ".", "")) < 168 Then
            MsgBox("The version of MMTTY that you are running is outdated." & vbNewLine & _
            "It is suggested that you visit the MMTTY website and download" & vbNewLine & _
            "the most current version of MMTTY as there have been changes" & vbNewLine & _
            "that effect the connection to CYRETEC Logger.", MsgBoxStyle.OkOnly, "Please Update MMTTY!")
        End If
    End Sub

    ''' <summary>
    ''' Handles the engine's disconnect status codes, and any runtime error in here jumps to
    ''' err_Renamed and is shown in a message box.
    ''' </summary>
    Private Sub XMMR_OnDisconnected(sender As Object, e As AxXMMTLib._DXMMREvents_OnDisconnectedEvent) _
        Handles XMMR.OnDisconnected
        On Error GoTo err_Renamed
        Select Case e.status
            Case XMMR.sOnExit
                Me.Text = "MMTTY Failed to close"
            Case XMMR.sOnShow
                ShowMMTTYStatus()
            Case XMMR.sOnHide
                ' When GiveMMTTYHelp is off, a failed start gets a single reactivation with no
                ' retry count or loop.
                If GiveMMTTYHelp Then
                    ' A hide event arriving while a retry loop is running is the nested case: it
                    ' clears the flag and returns at once, ending the outer loop.
                    If IsRetryingMMTTY Then
                        IsRetryingMMTTY = False
                        Exit Sub
                    End If
                    IsRetryingMMTTY = True
                    ' MMTTYRetryCount is only ever increased here, so after ten retries every
                    ' later failed start shows the error message instead.
                    If MMTTYRetryCount < 10 Then
                        MMTTYRetryCount = MMTTYRetryCount + 1
                        Me.Text = " MMTTY FAILED TO INITIALIZE! Retrying...#" &
                        MMTTYRetryCount
                        ' TryCount runs from 55 down to 0 inclusive, so at most 56 kick messages
                        ' are posted per retry.
                        Dim TryCount As Integer = 55
                        Application.DoEvents()
                        XMMR.bActive = True
                        ' The loop ends when the engine stops invoking, when a nested hide clears
                        ' IsRetryingMMTTY, or when the tries run out.
                        While (IsRetryingMMTTY And XMMR.bInvoking) AndAlso TryCount >= 0
                            Me.Text = " Retrying... Invoking Kick #" &
                            MMTTYRetryCount & " Try #" & TryCount
                            ' Each pass posts a kick message to the engine window, and DoEvents
                            ' lets the engine's replies and any nested events be handled before
                            ' the next test.
                            XMMR.PostMmttyMessage(XMMR.kickHello, 0, XMMR.hwnd)
                            TryCount -= 1
                            Application.DoEvents()
                        End While
                        IsRetryingMMTTY = False
                    Else
                        MsgBox("Unable to Initialize MMTTY.", 0, "Unable to Get MMTTY Started!")
                    End If
                Else
                    Me.Text = " MMTTY FAILED TO INITIALIZE! Retrying..."
                    XMMR.bActive = True
                    ShowMMTTYStatus()
                End If
        End Select
        ' Every path that reaches here clears the flag. The nested-hide return above exits
        ' earlier, after clearing it itself.
        IsRetryingMMTTY = False
        Exit Sub
err_Renamed:
        MsgBox(Err.Description)
    End Sub

End Class

End Namespace
