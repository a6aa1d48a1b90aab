' Handles events from the MMVARI modem control and the FFT, filter and demodulator menus of the
' PSK form. Received characters are routed by MyInterfaceNr (1 or 2) to Hostform.PSKTextHandler,
' or, for secondary channels when multi-RX is in use, to that interface's multi-RX browser. Speed
' reports turn the mode and speed combo texts into a numeric DigitalMode or DigitalMode2 code.
' Parent menu clicks stop Timer1, and most item handlers start it again after applying a choice.
' Most item handlers then push the choice into MMVARI or XMMVView, save it with SaveCYRETECSetting
' and return focus with SetFocusMain.
Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its Text names the mode, and MMVARI_OnSpeed compares it case-sensitively against "BPSK",
    ''' "bpsk", "qpsk-L" and "qpsk-U".
    ''' </summary>
    Public WithEvents ModeSelect0 As System.Windows.Forms.ComboBox


    Private Sub MMVARI_OnRxChar(ByVal sender As Object, ByVal e As AxMMVARILib._DMMVARIEvents_OnRxCharEvent)
        ' The jump skips over the ExitSub label, so a later GoTo ExitSub acts as an early Return.
        GoTo RXChar
ExitSub:    Return
RXChar:

        ' Nothing is routed while the form is starting or loading, or when MyInterfaceNr is
        ' neither 1 nor 2.
        If Starting Or LOADING Then GoTo ExitSub

        Try

            If UseMultiRX Then
                ' Secondary channels leave this path only when multi-RX is on; with it off, every
                ' index falls through to the Select below.
                If (e.nIndex > 0) Then GoTo MultiWindow
            End If

            Select Case MyInterfaceNr
                Case 1
                    ' For TinyFSK or Winkey interfaces, channel 0 is reported as 4 and every
                    ' character, even an empty one, is passed on; for example, nIndex 0 reaches
                    ' PSKTextHandler as 4.
                    If DigitalMMTYIo.DigitalInterface1.InterfaceType = "TinyFSK" Or DigitalMMTYIo.DigitalInterface1.InterfaceType = "Winkey" Then
                        If e.nIndex = 0 Then e.nIndex = 4
                        Hostform.PSKTextHandler(e.strChar, e.nIndex)
                    Else
                        ' Other interface types pass only channels 0 to 3 and drop empty strings,
                        ' so a character on channel 4 or above is discarded.
                        If e.nIndex < 4 Then
                            If e.strChar = "" Then
                            Else
                                Hostform.PSKTextHandler(e.strChar, e.nIndex)
                            End If
                        End If
                    End If
                Case 2
                    ' Same routing as interface 1, keyed on the second interface's type.
                    If DigitalMMTYIo.DigitalInterface2.InterfaceType = "TinyFSK" Or DigitalMMTYIo.DigitalInterface2.InterfaceType = "Winkey" Then
                        If e.nIndex = 0 Then e.nIndex = 4
                        Hostform.PSKTextHandler(e.strChar, e.nIndex)
                    Else
                        If e.nIndex < 4 Then
                            If e.strChar = "" Then
                            Else
                                Hostform.PSKTextHandler(e.strChar, e.nIndex)
                            End If
                        End If
                    End If
            End Select
            ' Ends the single-window path so it never falls into the MultiWindow label.
            Exit Sub
MultiWindow:
            ' The empty check must come first because Asc on an empty string throws.
            If e.strChar = "" Then Exit Sub
            ' The test looks only at the first character, and anything outside 32..126 turns the
            ' whole string into a single space through Replace of the string with itself; for
            ' example, a tab becomes " ".
            If (e.strChar <> "" AndAlso Asc(e.strChar) < 32) Or Asc(e.strChar) > 126 Then
                e.strChar = Replace(e.strChar, e.strChar, " ")
            End If
            ' Each interface has its own browser, and nIndex is passed through unchanged.
            Select Case MyInterfaceNr
                Case 1
                    DigitalMMTYIo.frmMultiRXBrowser1.RecieveDatafromMMVARI(e.strChar, e.nIndex)
                Case 2
                    DigitalMMTYIo.frmMultiRXBrowser2.RecieveDatafromMMVARI(e.strChar, e.nIndex)
            End Select

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Uses the current ModeSelect0 and Speed0 texts rather than any value in the event, and acts
    ''' only for channel 0. Indexes above NumberChannels are dropped first.
    ''' </summary>
    Private Sub MMVARI_OnSpeed(ByVal sender As Object, ByVal e As AxMMVARILib._DMMVARIEvents_OnSpeedEvent) Handles MMVARI.OnSpeed
        Try
            If e.nIndex > DigitalMMTYIo.NumberChannels Then Exit Sub

            Select Case MyInterfaceNr
                Case 1
                    Select Case e.nIndex
                        ' Channels 1 to 4 of interface 1 have empty cases and change nothing.
                        Case 1

                        Case 2

                        Case 3

                        Case 4

                        Case 0

                            ' Only exact texts match, so "Bpsk" or "QPSK-L" selects no code.
                            If ModeSelect0.Text = "BPSK" Or ModeSelect0.Text = "bpsk" Then
                                If Speed0.Text = "125" Then DigitalMMTYIo.DigitalMode = 4
                                ' The speed text is built with the locale's decimal separator, so
                                ' 62.5 Bd matches "62,5" under a comma locale. BPSK codes run 2 to
                                ' 5 (31.25, 62.5, 125, 250) and the QPSK codes are the same plus
                                ' 4, for example 62.5 gives 3 or 7. An unmatched speed or mode
                                ' leaves DigitalMode unchanged. The QPSK names are the mode list's,
                                ' qpsk-L and qpsk-U.
                                If Speed0.Text = "62" + SharedCode.DecimalSeparator() + "5" Then DigitalMMTYIo.DigitalMode = 3
                                If Speed0.Text = "31" + SharedCode.DecimalSeparator() + "25" Then DigitalMMTYIo.DigitalMode = 2
                                If Speed0.Text = "250" Then DigitalMMTYIo.DigitalMode = 5
                            End If
                            If ModeSelect0.Text = "qpsk-L" Or ModeSelect0.Text = "qpsk-U" Then
                                If Speed0.Text = "125" Then DigitalMMTYIo.DigitalMode = 8
                                If Speed0.Text = "62" + SharedCode.DecimalSeparator() + "5" Then DigitalMMTYIo.DigitalMode = 7
                                If Speed0.Text = "31" + SharedCode.DecimalSeparator() + "25" Then DigitalMMTYIo.DigitalMode = 6
                                If Speed0.Text = "250" Then DigitalMMTYIo.DigitalMode = 9

                            End If
                    End Select
                ' Interface 2 uses the same table but writes DigitalMode2. Any channel other than
                ' 0 jumps to ExitSub, which sits inside the Try just before Catch; for example,
                ' qpsk-U at 250 gives DigitalMode2 = 9.
                Case 2
                    Select Case e.nIndex
                        Case 0
                        Case Else
                            GoTo ExitSub
                    End Select

                    If ModeSelect0.Text = "BPSK" Or ModeSelect0.Text = "bpsk" Then
                        If Speed0.Text = "125" Then DigitalMMTYIo.DigitalMode2 = 4
                        If Speed0.Text = "62" + SharedCode.DecimalSeparator() + "5" Then DigitalMMTYIo.DigitalMode2 = 3
                        If Speed0.Text = "31" + SharedCode.DecimalSeparator() + "25" Then DigitalMMTYIo.DigitalMode2 = 2
                        If Speed0.Text = "250" Then DigitalMMTYIo.DigitalMode2 = 5
                    End If
                    If ModeSelect0.Text = "qpsk-L" Or ModeSelect0.Text = "qpsk-U" Then
                        If Speed0.Text = "125" Then DigitalMMTYIo.DigitalMode2 = 8
                        If Speed0.Text = "62" + SharedCode.DecimalSeparator() + "5" Then DigitalMMTYIo.DigitalMode2 = 7
                        If Speed0.Text = "31" + SharedCode.DecimalSeparator() + "25" Then DigitalMMTYIo.DigitalMode2 = 6
                        If Speed0.Text = "250" Then DigitalMMTYIo.DigitalMode2 = 9
                    End If
            End Select
ExitSub:
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub MMVARI_OnTxCarrier(ByVal sender As Object, ByVal e As AxMMVARILib._DMMVARIEvents_OnTxCarrierEvent)

    End Sub

    ''' <summary>
    ''' Mirrors the modem's transmit state onto BtnTX and holdTX, and tells the radio when
    ''' transmission ends.
    ''' </summary>
    Private Sub MMVARI_OnTxState(ByVal sender As Object, ByVal e As AxMMVARILib._DMMVARIEvents_OnTxStateEvent)
        Try

            ' Macro1Clicked is held True while the button is updated and is cleared at the end; if
            ' a step throws, the clearing line is skipped and the flag stays True.
            DigitalMMTYIo.Macro1Clicked = True
            ' The caption names the opposite state: "TX" while receiving, "RX" while transmitting.
            ' DigitalXmitStopped_Renamed is called only on the return to RX.
            If e.wState = txstateRX Then
                holdTX = False
                BtnTX.Caption = "TX"
                MyRadio().DigitalXmitStopped_Renamed()

            ElseIf e.wState = txstateTX Then
                BtnTX.Caption = "RX"
                holdTX = False
            ElseIf e.wState = txstateREQRX Then
                BtnTX.Caption = "ReqRX"
                holdTX = False
            ElseIf e.wState = txstateWAIT Then
                BtnTX.Caption = "Wait"
                ' holdTX is True only in the WAIT state; every other state clears it.
                holdTX = True
            Else
                ' Any state not listed above shows "Tone".
                BtnTX.Caption = "Tone"
                holdTX = False
            End If
            ' CtlState is True for every state except RX.
            BtnTX.CtlState = (e.wState <> txstateRX)
            DigitalMMTYIo.Macro1Clicked = False
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub


    ''' <summary>
    ''' Toggles left-click alignment and saves it under a key per interface, such as
    ''' "PSKAlignafterLeftClick1".
    ''' </summary>
    Private Sub mnuAlignafterLeftClick_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAlignafterLeftClick.Click
        Try
            With mnuAlignafterLeftClick

                If .Checked = False Then
                    .Checked = True
                    AlignafterLeftClick = True
                Else
                    .Checked = False
                    AlignafterLeftClick = False

                End If

            End With
            CommonWithPost.SaveCYRETECSetting("PSKAlignafterLeftClick" + CStr(MyInterfaceNr), CBool(mnuAlignafterLeftClick.Checked))
            ' Restarts Timer1, which parent menu handlers such as mnuAtc_Click stop when their
            ' menu is clicked.
            Timer1.Enabled = True
            AlleRelCommon.SetFocusMain(True)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' mnuATC0 and mnuATC1 behave as a radio pair: both are cleared, then the chosen one is
    ''' checked. The MMVARIbATC key has no interface suffix, unlike the alignment and demodulator
    ''' keys.
    ''' </summary>
    Private Sub mnuATC0_Click(sender As Object, e As EventArgs) Handles mnuATC0.Click
        Try
            mnuATC0.Checked = False
            mnuATC1.Checked = False
            mnuATC0.Checked = True
            MMVARI.bATC = True
            CommonWithPost.SaveCYRETECSetting("MMVARIbATC", True)
            Timer1.Enabled = True
            AlleRelCommon.SetFocusMain(True)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub mnuATC1_Click(sender As Object, e As EventArgs) Handles mnuATC1.Click
        Try
            mnuATC0.Checked = False
            mnuATC1.Checked = False
            mnuATC1.Checked = True
            MMVARI.bATC = False
            CommonWithPost.SaveCYRETECSetting("MMVARIbATC", False)
            Timer1.Enabled = True
            AlleRelCommon.SetFocusMain(True)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub mnuAtc_Click(sender As Object, e As EventArgs) Handles mnuAtc.Click
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Removes the custom band-pass filter, unchecks and disables all five filter choices, and
    ''' saves 0 under MMVARInBPF. It restarts Timer1 but does not call SetFocusMain.
    ''' </summary>
    Private Sub mnuBPFOff_Click(sender As Object, e As EventArgs) Handles mnuBPFOff.Click
        Try
            MMVARI.DeleteCustomFilter()
            mnuFilter0.Checked = False
            mnuFilter0.Enabled = False
            mnuFilter1.Checked = False
            mnuFilter1.Enabled = False
            mnuFilter2.Checked = False
            mnuFilter2.Enabled = False
            mnuFilter3.Checked = False
            mnuFilter3.Enabled = False
            mnuFilter4.Checked = False
            mnuFilter4.Enabled = False
            BandpassOnOff = False
            mnufilterOnOff.Text = "Enable BPF "
            CommonWithPost.SaveCYRETECSetting("MMVARInBPF", 0)
            Timer1.Enabled = True
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub mnuDelAllNotches_Click(sender As Object, e As EventArgs) Handles mnuDelAllNotches.Click
        ' Unlike the other item handlers, this one has no Try block and leaves Timer1 untouched.
        MMVARI.DeleteNotch(-1)
        AlleRelCommon.SetFocusMain(True)
    End Sub

    Private Sub mnuFFT_Click(sender As Object, e As EventArgs) Handles mnuFFT.Click
        Timer1.Enabled = False
    End Sub

    Private Sub mnuFilterBase_Click(sender As Object, e As EventArgs) Handles mnuFilterBase.Click
        Timer1.Enabled = False
    End Sub

    Private Sub mnuMultiChan_Click(sender As Object, e As EventArgs) Handles mnuMultiChan.Click
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Both demodulator items share this handler and are told apart by Tag: 0 selects IIR, 1
    ''' selects FFT.
    ''' </summary>
    Private Sub mnuRTTYDemodulator_Click(sender As Object, e As EventArgs) Handles mnuRTTYDemodulator0.Click, mnuRTTYDemodulator1.Click
        Try

            Dim index1 As Integer
            Dim index As Integer

            ' A sender that is not a ToolStripMenuItem leaves index at 0, and a Nothing Tag
            ' converts to 0, so both cases select IIR. A non-numeric Tag throws and is handled in
            ' Catch.
            If TypeOf sender Is ToolStripMenuItem Then
                index = CInt(DirectCast(sender, ToolStripMenuItem).Tag)

            End If

            ' Any other Tag value changes nothing, but Timer1 is still restarted.
            Select Case index
                Case 0
                    mnuRTTYDemodulator0.Checked = True
                    mnuRTTYDemodulator1.Checked = False
                    CommonWithPost.SaveCYRETECSetting("MMVARIRTTYDemodulator" + CStr(MyInterfaceNr), "IIR")
                    ' Applies to channels 0 to NumberChannels - 1; with NumberChannels 0 the loop
                    ' does nothing, but the choice is still saved.
                    For index1 = 0 To DigitalMMTYIo.NumberChannels - 1
                        MMVARI.bRTTYFFT(CShort(index1)) = 0
                    Next
                Case 1
                    mnuRTTYDemodulator0.Checked = False
                    mnuRTTYDemodulator1.Checked = True
                    CommonWithPost.SaveCYRETECSetting("MMVARIRTTYDemodulator" + CStr(MyInterfaceNr), "FFT")
                    For index1 = 0 To DigitalMMTYIo.NumberChannels - 1
                        MMVARI.bRTTYFFT(CShort(index1)) = 1
                    Next
            End Select

            Timer1.Enabled = True
            AlleRelCommon.SetFocusMain(True)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub


    Private Sub mnuFFTScaleTypemenu_Click(sender As Object, e As EventArgs) Handles mnuFFTScaleType0.Click, mnuFFTScaleType1.Click
        Try
            Dim index As Integer
            If TypeOf sender Is ToolStripMenuItem Then
                index = CInt(DirectCast(sender, ToolStripMenuItem).Tag)
            End If
            ' Tag 2 is folded into scale type 1.
            If index = 2 Then index = 1
            mnuFFTScaleType_Click(index)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub


    ''' <summary>
    ''' Sets MMVARI.wFFTType and the two check marks for 0 or 1. Any other index changes neither but
    ''' is still saved under MMVARIFFTScale.
    ''' </summary>
    Private Sub mnuFFTScaleType_Click(index As Integer)

        Try
            Select Case index
                Case 0
                    MMVARI.wFFTType = 0
                    mnuFFTScaleType0.Checked = True
                    mnuFFTScaleType1.Checked = False
                Case 1
                    MMVARI.wFFTType = 1
                    mnuFFTScaleType1.Checked = True
                    mnuFFTScaleType0.Checked = False
            End Select
            CommonWithPost.SaveCYRETECSetting("MMVARIFFTScale", index)
            Timer1.Enabled = True
            AlleRelCommon.SetFocusMain(True)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub mnuFFTType_Click(sender As Object, e As EventArgs) Handles mnuFFTType0.Click, mnuFFTType1.Click, mnuFFTType2.Click, mnuFFTType3.Click
        Try
            Dim index As Integer
            If TypeOf sender Is ToolStripMenuItem Then
                index = CInt(DirectCast(sender, ToolStripMenuItem).Tag)
            End If

            ' Tags 2 and 3 both draw view type 2 and differ only in the MMVARI collect type (1 or
            ' 2). Tags 0 and 1 pass straight through with collect type 0, and a tag above 3 also
            ' takes the Else branch and leaves all four items unchecked.
            If index = 2 Then
                XMMVView.wType = 2
                MMVARI.wCollectType = 1
            ElseIf index = 3 Then
                XMMVView.wType = 2
                MMVARI.wCollectType = 2
            Else
                XMMVView.wType = CShort(index)
                MMVARI.wCollectType = 0
            End If

            mnuFFTType0.Checked = False
            mnuFFTType1.Checked = False
            mnuFFTType2.Checked = False
            mnuFFTType3.Checked = False
            Select Case index
                Case 0
                    mnuFFTType0.Checked = True
                Case 1
                    mnuFFTType1.Checked = True
                Case 2
                    mnuFFTType2.Checked = True
                Case 3
                    mnuFFTType3.Checked = True
            End Select
            ' The saved value is the menu tag, not the wType and wCollectType pair.
            CommonWithPost.SaveCYRETECSetting("PSKFFTType", index)
            Timer1.Enabled = True
            AlleRelCommon.SetFocusMain(True)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub mnuFFTWidth_Click(sender As Object, e As EventArgs) Handles mnuFFTWidth0.Click, mnuFFTWidth1.Click, mnuFFTWidth2.Click, mnuFFTWidth3.Click, mnuFFTWidth4.Click, mnuFFTWidth5.Click
        Try

            Dim index As Integer
            If TypeOf sender Is ToolStripMenuItem Then
                index = CInt(DirectCast(sender, ToolStripMenuItem).Tag)
            End If

            ' Width handling is done in SetFFTWidth; this handler adds only the timer restart and
            ' the focus call.
            SetFFTWidth(index)


            Timer1.Enabled = True
            AlleRelCommon.SetFocusMain(True)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub


    ''' <summary>
    ''' Reads the filter number from Tag and hands it to mnuFilter_Click; unlike its sibling
    ''' handlers, it does not restart Timer1 itself.
    ''' </summary>
    Private Sub mnuFilter_Clickbase(sender As Object, e As EventArgs) Handles mnuFilter0.Click, mnuFilter1.Click, mnuFilter2.Click, mnuFilter3.Click, mnuFilter4.Click
        Try

            Dim index As Integer
            If TypeOf sender Is ToolStripMenuItem Then
                index = CInt(DirectCast(sender, ToolStripMenuItem).Tag)
            End If

            mnuFilter_Click(index)

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

End Class
End Namespace
