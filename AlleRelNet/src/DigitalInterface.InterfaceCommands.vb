' Part of the digital-mode form: it sends control strings to serial FSK interfaces, records
' polarity and menu choices as settings, and resets transmit state when the CW port stops sending.
' Each path that writes to hardware picks DigitalPort or DigitalPort2 from MyInterfacenr and
' writes its text to that port's CYRETECCommPort.Output. The command dialog shows a per-device
' help list in txtNanoInfo, reads a raw command with InputBox and forwards it unchanged. Text from
' the TCP listener is marshalled to the UI thread before it is handled, and closing the form shuts
' down the WSJT connection for that interface number.
Imports System.ComponentModel

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuRtClickDontDropCall As ToolStripMenuItem
    Friend WithEvents txtNanoInfo As TextBox

    Private c As Contact
    Private Winkey1RTTYEnabled As Boolean
    Private Winkey2RTTYEnabled As Boolean
    Private TXhasFocus As Boolean
    ''' <summary>
    ''' Reached only through ProcessMMTTYData, which replies on it to a "Server Connected" message.
    ''' </summary>
    Private tcp As AsyncTcpListener

#Region "PassThruToMain"
    ''' <summary>
    ''' Index 0 and 1 are used for the serial interfaces and 2 and 3 for Winkey, so each branch
    ''' reacts only to its own pair of values.
    ''' </summary>
    Public Sub SetFSKPolarity(ByVal Intface As String, ByVal Index As Int16)
        Dim sCommand = ""

        Try
            Select Case Intface
                Case "TinyFSK", "nanoIO", "Mortty2R"

                    Select Case Index
                        Case 0
                            ' Device commands start with "~" and end with a carriage return; "~0"
                            ' is mark HIGH and "~1" is mark LOW, as listed in the help text below.
                            sCommand = "~0" & vbCr
                            FSKPolarityHigh.Checked = True
                            FSKPolarityLow.Checked = False
                        Case 1
                            sCommand = "~1" & vbCr
                            FSKPolarityHigh.Checked = False
                            FSKPolarityLow.Checked = True
                    End Select

                    ' The key carries the interface number, so interface 2 stores its polarity
                    ' under "TinyFSKPolarity2".
                    SaveCYRETECSetting("TinyFSKPolarity" & MyInterfacenr, Index)
                    Select Case MyInterfacenr
                        Case 1
                            If DigitalPort IsNot Nothing Then
                                MorttyChangeSent = True
                                RTTYIsSending = True
                                DigitalPort.CYRETECCommPort.Output = sCommand.ToString
                            End If
                        Case 2
                            If DigitalPort2 IsNot Nothing Then
                                MorttyChangeSent = True
                                RTTYIsSending = True
                                DigitalPort2.CYRETECCommPort.Output = sCommand.ToString
                            End If
                    End Select

                ' Winkey polarity goes through the CWPort property rather than a serial command,
                ' so nothing is written to DigitalPort here.
                Case "Winkey"
                    Select Case Index
                        Case 2
                            CWPort.IsWinkeyMarkSpaceReversed = False
                            FSKPolarityNormal.Checked = True
                            FSKPolarityReversed.Checked = False
                        Case 3
                            CWPort.IsWinkeyMarkSpaceReversed = True
                            FSKPolarityNormal.Checked = False
                            FSKPolarityReversed.Checked = True
                    End Select

                    SaveCYRETECSetting("WinkeyFSKPolarity" & MyInterfacenr, Index)

            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
#End Region

#Region "Event Trap"
    Public Sub cwprt_StoppedSending()
        ' Not applies only to Winkey1RTTYEnabled, so the handler returns early only when the first
        ' flag is off and the second is on; every other combination goes on to reset the transmit
        ' state.
        If Not Winkey1RTTYEnabled And Winkey2RTTYEnabled Then Exit Sub

        Station.SetXmit(False, "")
        DigitalMMTYIo.xmit = False
        RTTYIsSending = False
        RTTY2isSending = False
        IsSending = False

        ' The button colour and dot reset run only when Macro(24) exists; Macro(25) is then used
        ' on the assumption that it exists too.
        If Macro(24) IsNot Nothing Then
            Macro(24).BackColor = SystemColors.Control
            Macro(25).BackColor = ColorTranslator.FromOle(&HC000)
            If Len(EndSubstitutions) > 0 Then
                ' End substitutions are applied once and then cleared, so a later stop event does
                ' not run them again.
                StringSubstitutions(EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                EndSubstitutions = ""
            End If
            rtfTX.Text = ""
            EntryWindow.SetDotColors(False)
            Select Case Station.ActiveRadio.RadioNr
                Case 1
                    MainEntryWindow.Reddot.ForeColor = AppStyles.MultColor
                    ' Only a numeric Tag is checked: a Tag of "5" turns the repeat timer on, "-1"
                    ' turns it off, and a non-numeric Tag leaves the timer as it was.
                    If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                        MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                    End If
                Case 2
                    SO2RWindow.Reddot.ForeColor = AppStyles.MultColor
                    If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                        SO2RWindow.RepeatTimer.Enabled = (Val(SO2RWindow.RepeatTimer.Tag) >= 0)
                    End If
            End Select
            ' With SCQ set, the CQ sequence is started again as soon as transmission ends.
            If SCQ Then
                SCQStart()
            End If
        End If

    End Sub
#End Region

    Private Sub mnuRtClickDontDropCall_Click(sender As Object, e As EventArgs)
        With mnuRtClickDontDropCall
            ' Toggles the check mark and keeps RtClickDontDropCall in step with it, then saves the
            ' new checked state.
            If Not .Checked Then
                .Checked = True
                RtClickDontDropCall = True
            Else
                .Checked = False
                RtClickDontDropCall = False
            End If
        End With
        SaveCYRETECSetting("RtClickDontDropCall", mnuRtClickDontDropCall.Checked)
    End Sub

    Private Sub rtfTX_MouseEnter(sender As Object, e As EventArgs) Handles rtfTX.MouseEnter
        ' Timer2 is paused while the mouse is over the transmit box and resumed when it leaves;
        ' TXhasFocus follows the same state.
        Timer2.Enabled = False
        TXhasFocus = True
    End Sub

    Private Sub rtfTX_MouseLeave(sender As Object, e As EventArgs) Handles rtfTX.MouseLeave
        Timer2.Enabled = True
        TXhasFocus = False
    End Sub

    Private Sub mnuSendCommandToInterface_Click(sender As Object, e As EventArgs) Handles mnuSendCommandToInterface.Click
        Dim sCommand As String = ""
        Dim ndx As String = ""
        Dim ii As Integer
        Dim jj As Integer

        Select Case InterfaceType
            Case "nanoIO"
                sCommand = "Commands for the NanoIO" & vbCrLf & vbCrLf
                sCommand &= "C,c CW mode" & vbCrLf
                sCommand &= "F,f FSK mode" & vbCrLf
                sCommand &= "T,t CW Tune" & vbCrLf
                sCommand &= "Snnns computer wpm 10...100" & vbCrLf
                sCommand &= "Unnnu key (user) wpm 10...100" & vbCrLf
                sCommand &= "Dnnnd dash/dot 250...350 (2.5...3.5)" & vbCrLf
                sCommand &= "In CW incr (1..9)" & vbCrLf
                sCommand &= "A,a IambicA" & vbCrLf
                sCommand &= "B,b IambicB" & vbCrLf
                sCommand &= "K,k Straight key" & vbCrLf
                sCommand &= "0 FSK mark = HIGH" & vbCrLf
                sCommand &= "1 FSK mark = LOW" & vbCrLf
                sCommand &= "4 45.45 baud" & vbCrLf
                sCommand &= "5 50 baud" & vbCrLf
                sCommand &= "7 75 baud" & vbCrLf
                sCommand &= "9 100 baud" & vbCrLf
                sCommand &= "? Show config" & vbCrLf
                sCommand &= "W Write EEPROM" & vbCrLf
                sCommand &= "~ Show cmds "

                txtNanoInfo.Visible = True
                txtNanoInfo.Top = 0
                txtNanoInfo.Left = 0
                txtNanoInfo.Width = Me.Width - 10
                txtNanoInfo.Height = Me.Height - 10
                txtNanoInfo.Text = sCommand
                ' Width / 2 yields a Double that is converted to Integer on assignment; for Left
                ' 100 and Width 600 the box is placed at x = 100 + 300 - 200 = 200.
                ii = Me.Left + Me.Width / 2 - 200
                jj = Me.Top + Me.Height / 2 + 100
                ' InputBox is modal, so the help text stays visible until the user answers, and it
                ' is hidden again straight after.
                ndx = InputBox("All commands need to begin with ~" & vbCrLf & "Multiple commands can be combined togeather (~F~1).", "Send Command to Interface", "", ii, jj)

                txtNanoInfo.Visible = False

            Case "TinyFSK"
                sCommand = "Commands for the TinyFSK" & vbCrLf & vbCrLf
                sCommand &= "0 Set FSK polarity mark = HIGH" & vbCrLf
                sCommand &= "1 Set FSK polarity mark = LOW" & vbCrLf
                sCommand &= "4 Set 45.45 baud" & vbCrLf
                sCommand &= "5 Set 50 baud" & vbCrLf
                sCommand &= "7 Set 75 baud" & vbCrLf
                sCommand &= "? Show() current configuration"

                txtNanoInfo.Visible = True
                txtNanoInfo.Top = 0
                txtNanoInfo.Left = 0
                txtNanoInfo.Width = Me.Width - 10
                txtNanoInfo.Height = Me.Height - 10
                txtNanoInfo.Text = sCommand
                ii = Me.Left + Me.Width / 2 - 200
                jj = Me.Top + Me.Height / 2 + 100
                ndx = InputBox("All commands need to begin with ~" & vbCrLf, "Send Command to Interface", "", ii, jj)

                txtNanoInfo.Visible = False

            Case "Mortty2R"
                sCommand = "Commands for the MorttyV5" & vbCrLf & vbCrLf
                sCommand &= "0 Set FSK polarity mark = HIGH" & vbCrLf
                sCommand &= "1 Set FSK polarity mark = LOW" & vbCrLf
                sCommand &= "4 Set 45.45 baud" & vbCrLf
                sCommand &= "5 Set 50 baud" & vbCrLf
                sCommand &= "7 Set 75 baud" & vbCrLf
                sCommand &= "? Show() current configuration"

                txtNanoInfo.Visible = True
                txtNanoInfo.Top = 0
                txtNanoInfo.Left = 0
                txtNanoInfo.Width = Me.Width - 10
                txtNanoInfo.Height = Me.Height - 10
                txtNanoInfo.Text = sCommand
                ii = Me.Left + Me.Width / 2 - 200
                jj = Me.Top + Me.Height / 2 + 100
                ndx = InputBox("All commands need to begin with ~" & vbCrLf, "Send Command to Interface", "", ii, jj)

                txtNanoInfo.Visible = False
        End Select

        ' ndx is sent exactly as typed; it is empty when the box is cancelled or InterfaceType
        ' matches none of the cases above, and that empty string is still written to the port.
        Select Case MyInterfacenr
            Case 1
                If DigitalPort Is Nothing Then Exit Sub
                RTTYIsSending = True
                DigitalPort.CYRETECCommPort.Output = ndx.ToString
            Case 2
                If DigitalPort2 IsNot Nothing Then
                    RTTYIsSending = True
                    DigitalPort2.CYRETECCommPort.Output = ndx.ToString
                End If
        End Select

    End Sub

    Private Sub rtfRX0_TextChanged(sender As Object, e As EventArgs) Handles rtfRX2.TextChanged, rtfRX0.TextChanged, rtfRX1.TextChanged, rtfRX3.TextChanged, rtfRX4.TextChanged
        Dim boxIndex As Integer

        If TypeOf sender Is RichTextBox Then
            ' The control's Tag holds its box number; a sender that is not a RichTextBox leaves
            ' boxIndex at 0, which updates rtfRX0RTF.
            boxIndex = CInt(CType(sender, RichTextBox).Tag)
        End If
        Select Case boxIndex
            Case 0
                ' Each receive box's current RTF is copied into its own field whenever its text
                ' changes.
                rtfRX0RTF = rtfRX(0).Rtf
            Case 1
                rtfRX1RTF = rtfRX(1).Rtf
            Case 2
                rtfRX2RTF = rtfRX(2).Rtf
            Case 3
                rtfRX3RTF = rtfRX(3).Rtf
            Case 4
                rtfRX4RTF = rtfRX(4).Rtf
        End Select
    End Sub

    Public Sub ProcessMortty2RRadiochage(ByVal Number As Int16)
        Dim sCmd As String

        ' Radio 1 sends "~2" and radio 2 sends "~3", and only when interface 1 is a Mortty2R; any
        ' other Number does nothing.
        Select Case Number
            Case 1
                If MyInterfacenr = 1 And sType(1) = "Mortty2R" Then
                    sCmd = "~2" & vbCr
                    If TypeName(DigitalPort) <> "Nothing" Then
                        If DigitalPort IsNot Nothing Then
                            MorttyChangeSent = True
                            DigitalPort.CYRETECCommPort.Output = sCmd
                        End If
                        ' The pause follows the write so the device has time to act before the
                        ' next command; it is skipped when there is no port.
                        sSleep(125)
                    End If
                    ' Mortty2RRadioNr is updated even when no port is open, so it records the
                    ' requested radio rather than a confirmed change.
                    Mortty2RRadioNr = 1
                End If
            Case 2
                If MyInterfacenr = 1 And sType(1) = "Mortty2R" Then
                    sCmd = "~3" & vbCr
                    If TypeName(DigitalPort) <> "Nothing" Then
                        If DigitalPort IsNot Nothing Then
                            MorttyChangeSent = True
                            DigitalPort.CYRETECCommPort.Output = sCmd
                        End If
                        sSleep(125)
                    End If
                    Mortty2RRadioNr = 2
                End If
        End Select
    End Sub

#Region "MORTTY2R only"
    Public Sub MorttySend2ndoutput(ByVal smsg As String, ByVal index As Short)
        ' The passed index is replaced, so oDigi.RxComData always receives 0 whatever the caller
        ' gives.
        index = 0
        Call oDigi.RxComData(smsg, index)
    End Sub

#End Region

    Private Sub ProcessMMTTYData(ByVal s As String)
        ' Any message other than "Server Connected" is ignored.
        Select Case s
            Case "Server Connected"
                tcp.Senddata("Client Connected")
        End Select
    End Sub
    Private Sub RcvData(ByVal s As String)
        ' Received data can arrive off the UI thread; Invoke runs ProcessMMTTYData on the form's
        ' thread and waits until it has finished.
        If Me.InvokeRequired Then
            Dim d As New MethodInvoker(Sub() ProcessMMTTYData(s))
            Me.Invoke(d)
        Else
            ProcessMMTTYData(s)
        End If
    End Sub

    Private Sub DigitalInterface_Closing(sender As Object, e As CancelEventArgs)
        Select Case MyInterfacenr
            Case 1  ' --- #1
                ' Interface 1 closes its connection only when WSJTXisLoaded1 is set, while
                ' interface 2 does so unless WSJTXisClosing2 is set.
                If WSJTXisLoaded1 Then
                    If WSJTRadio1 IsNot Nothing Then
                        If isWSJTJTTYMode1 Then
                            ' In JTTY mode a "<CLOSE:0>" message is written to the TCP output
                            ' before the connection is closed.
                            WSJTRadio1.JTTYTCPOutput("<CLOSE:0>" & vbCrLf)
                        End If
                    End If
                    If WSJTRadio1 IsNot Nothing Then
                        WSJTRadio1.Close()
                    End If
                End If
            Case 2  ' --- #2
                If WSJTXisClosing2 Then Exit Sub
                If WSJTRadio2 IsNot Nothing Then
                    If isWSJTJTTYMode2 Then
                        WSJTRadio2.JTTYTCPOutput("<CLOSE:0>" & vbCrLf)
                    End If
                    If WSJTRadio2 IsNot Nothing Then
                        WSJTRadio2.Close()
                    End If
                End If
        End Select
    End Sub

    Public Sub DebugLog(ByVal Astr As String)
        ' The prefix marks entries from this form in the shared error log.
        LogError("DigitalInterface: " & Astr, "", True)
    End Sub

    Private Sub DigitalInterface_RegionChanged(sender As Object, e As EventArgs)

    End Sub
End Class
End Namespace
