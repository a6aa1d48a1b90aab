' Reacts to events raised by the MMVARI control on the PSKEngine form: a mode change, the NET
' button, a switch between receive and transmit, and a new receive carrier. A mode change becomes
' a numeric DigitalMode for interface 1 or 2, chosen by MyInterfaceNr, which is stored with
' SaveCYRETECSetting, used to pick the receive alignment frequency and then sent to the radio. The
' PTT handler keeps the sending flags in DigitalMMTYIo and AlleRelCommon in step with MMVARI. On
' receive it also restores buttons, focus and repeat timers, and can swap a dueling CQ to the
' other radio. Several handlers call Application.DoEvents, so other form and control events can
' run while one of these handlers is still working.
Imports AxMMVARILib
Imports System.Runtime.InteropServices
Imports AlleRel.Net
Imports System.Math
Imports NAudio.MediaFoundation
Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so its events can be handled in this class; OnMode reads its Text as the
    ''' chosen speed and turns Enabled on or off depending on the mode.
    ''' </summary>
    Public WithEvents Speed0 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Does nothing while Starting or LOADING is set, so restoring saved settings does not write
    ''' them back or retune the radio. Mode indexes come in pairs (1 and 2, 3 and 4, and so on), and
    ''' each pair maps to one DigitalMode value; the speed text then refines some of these values.
    ''' </summary>
    Private Sub MMVARI_OnMode(ByVal sender As Object, ByVal e As _DMMVARIEvents_OnModeEvent) Handles MMVARI.OnMode

        'This event is fired whenever operator changes Mode in MMVARI.

        If (Starting = True) Or (LOADING = True) Then Exit Sub

        ' Any exception goes to SharedCode.HandleError and is not rethrown, so the remaining steps
        ' (alignment frequency, saving, radio mode) are skipped for that event.
        Try

            ' Only channel 0 changes the stored mode; the second test also requires NumberChannels
            ' to be above 0.
            If e.nIndex = 0 And e.nIndex < DigitalMMTYIo.NumberChannels Then

                ' Interface 1 writes DigitalMode and MacroSetName1, and interface 2 writes
                ' DigitalMode2 and MacroSetName2; any other MyInterfaceNr changes neither.
                Select Case MyInterfaceNr
                    Case 1

                        Hostform.LoadMacros("SoundcardPSK")

                        DigitalMMTYIo.MacroSetName1 = "SoundcardPSK"


                        Select Case e.mIndex
                            Case 0
                                ' The shift menu is shown for this mode and for cases 5 and 6
                                ' only.
                                DigitalMMTYIo.DigitalMode = 11
                                Me.mnuShift.Visible = True
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                SetFSKSettings()
                                SetDisplayWidth()
                            Case 1, 2
                                DigitalMMTYIo.DigitalMode = 10
                                Me.mnuShift.Visible = False
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                SetFSKSettings()
                                SetDisplayWidth()

                            Case 3, 4
                                DigitalMMTYIo.DigitalMode = 2
                                Me.mnuShift.Visible = False
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                ' The speed text is built with the current decimal separator, so
                                ' it matches "62.5" or "62,5" depending on locale. The three tests
                                ' compare against different strings, so at most one matches: for
                                ' example, Speed0 showing "125" turns 2 into 4, and any other
                                ' speed leaves 2.
                                If Speed0.Text = (62 & SharedCode.DecimalSeparator() & 5) Then DigitalMMTYIo.DigitalMode = 3
                                If Speed0.Text = "125" Then DigitalMMTYIo.DigitalMode = 4
                                If Speed0.Text = "250" Then DigitalMMTYIo.DigitalMode = 5
                                SetFSKSettings()
                                SetDisplayWidth()

                            Case 5, 6
                                DigitalMMTYIo.DigitalMode = 1
                                Me.mnuShift.Visible = True
                                Me.mnuRTTYDemodulatorBase.Visible = True
                                ' Only when MMVARIType is "FSK" does this branch touch Speed0 and
                                ' call SetFSKSettings, and with EXTFSK the speed box is disabled.
                                ' For any other MMVARIType the box keeps its earlier Enabled state
                                ' and SetFSKSettings is not called here.
                                If (MMVARIType = "FSK") And (FSKPortType = "EXTFSK") Then
                                    Me.Speed0.Enabled = False
                                    SetFSKSettings()
                                ElseIf (MMVARIType = "FSK") And (FSKPortType = "EXTFSK64") Then
                                    Me.Speed0.Enabled = True
                                    SetFSKSettings()
                                ElseIf (MMVARIType = "FSK") Then
                                    Me.Speed0.Enabled = True
                                    SetFSKSettings()
                                End If
                                SetDisplayWidth()

                            Case 7, 8
                                DigitalMMTYIo.DigitalMode = 22
                                Me.mnuShift.Visible = False
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                SetFSKSettings()
                                SetDisplayWidth()

                            Case 9, 10
                                DigitalMMTYIo.DigitalMode = 6
                                Me.mnuShift.Visible = False
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                ' Same speed refinement as cases 3 and 4, moving 6 to 7, 8 or 9.
                                If Speed0.Text = (62 & SharedCode.DecimalSeparator() & 5) Then DigitalMMTYIo.DigitalMode = 7
                                If Speed0.Text = "125" Then DigitalMMTYIo.DigitalMode = 8
                                If Speed0.Text = "250" Then DigitalMMTYIo.DigitalMode = 9
                                SetFSKSettings()
                                SetDisplayWidth()
                        End Select

                        CommonWithPost.SaveCYRETECSetting("DigitalMode1", DigitalMMTYIo.DigitalMode)

                    ' Mirrors interface 1 above, writing DigitalMode2 and MacroSetName2 with
                    ' identical mode numbers.
                    Case 2

                        Hostform.LoadMacros("SoundcardPSK")


                        DigitalMMTYIo.MacroSetName2 = "SoundcardPSK"

                        Select Case e.mIndex


                            Case 0
                                DigitalMMTYIo.DigitalMode2 = 11
                                Me.mnuShift.Visible = True
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                SetFSKSettings()
                                SetDisplayWidth()

                            Case 1, 2
                                DigitalMMTYIo.DigitalMode2 = 10
                                Me.mnuShift.Visible = False
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                SetFSKSettings()
                                SetDisplayWidth()

                            Case 3, 4
                                DigitalMMTYIo.DigitalMode2 = 2
                                Me.mnuShift.Visible = False
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                If Speed0.Text = (62 & SharedCode.DecimalSeparator() & 5) Then DigitalMMTYIo.DigitalMode2 = 3
                                If Speed0.Text = "125" Then DigitalMMTYIo.DigitalMode2 = 4
                                If Speed0.Text = "250" Then DigitalMMTYIo.DigitalMode2 = 5
                                SetFSKSettings()
                                SetDisplayWidth()

                            Case 5, 6
                                DigitalMMTYIo.DigitalMode2 = 1
                                Me.mnuShift.Visible = True
                                Me.mnuRTTYDemodulatorBase.Visible = True
                                If (MMVARIType = "FSK") And (FSKPortType = "EXTFSK") Then
                                    Me.Speed0.Enabled = False
                                    SetFSKSettings()
                                ElseIf (MMVARIType = "FSK") And (FSKPortType = "EXTFSK64") Then
                                    Me.Speed0.Enabled = True
                                    SetFSKSettings()
                                ElseIf (MMVARIType = "FSK") Then
                                    Me.Speed0.Enabled = True
                                    SetFSKSettings()
                                End If
                                SetDisplayWidth()

                            Case 7, 8
                                DigitalMMTYIo.DigitalMode2 = 22
                                Me.mnuShift.Visible = False
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                SetFSKSettings()
                                SetDisplayWidth()

                            Case 9, 10
                                DigitalMMTYIo.DigitalMode2 = 6
                                Me.mnuShift.Visible = False
                                Me.mnuRTTYDemodulatorBase.Visible = False
                                Me.Speed0.Enabled = True
                                If Speed0.Text = (62 & SharedCode.DecimalSeparator() & 5) Then DigitalMMTYIo.DigitalMode2 = 7
                                If Speed0.Text = "125" Then DigitalMMTYIo.DigitalMode2 = 8
                                If Speed0.Text = "250" Then DigitalMMTYIo.DigitalMode2 = 9
                                SetFSKSettings()
                                SetDisplayWidth()

                        End Select

                        CommonWithPost.SaveCYRETECSetting("DigitalMode2", DigitalMMTYIo.DigitalMode2)
                End Select


            End If


            ' tempDig stays 0 when MyInterfaceNr is neither 1 nor 2; 0 is not 1, so the "Other"
            ' alignment frequency is used in that case.
            Dim tempDig As Short
            Select Case MyInterfaceNr
                Case 1

                    tempDig = DigitalMMTYIo.DigitalMode
                Case 2

                    tempDig = DigitalMMTYIo.DigitalMode2
            End Select
            ' Mode 1 uses the RTTY alignment setting (default 2210), and every other mode uses the
            ' general one (default 1500). Val turns stored non-numeric text into 0. Alignfreq is
            ' updated for every channel, but only channel 0 gets its receive carrier moved.
            If tempDig = 1 Then
                Alignfreq = Val(CommonWithPost.GetCYRETECSetting("DigitalMMVARIAlignFreqRTTY", 2210))
                If e.nIndex = 0 Then
                    MMVARI.wRxCarrier(0) = Alignfreq
                End If
            Else
                Alignfreq = Val(CommonWithPost.GetCYRETECSetting("DigitalMMVARIAlignFreqOther", 1500))
                If e.nIndex = 0 Then
                    MMVARI.wRxCarrier(0) = Alignfreq
                End If
            End If

            ' Runs even when the block above was skipped for a nonzero channel, so the current
            ' mode for this interface is saved again.
            CommonWithPost.SaveCYRETECSetting("DigitalMode" & MyInterfaceNr, tempDig)

            ' For Icom radios sSleep(2000) is called before the mode command below.
            If MyRadio() IsNot Nothing AndAlso MyRadio.IsIcom Then sSleep(2000)

            ' Set the mode also in the radio when modes is changed in PSKEngine window.
            If MyRadio() IsNot Nothing Then
                ' Sends the radio the mode that ModeClass.RadioMode returns for this radio number.
                MyRadio.SetMode(AlleRelCommon.ModeClass.RadioMode(MyRadio.RadioNr, -1), True, True)
            End If
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")

        End Try
    End Sub

    ''' <summary>
    ''' Any nonzero bNET sets the button state on, and zero sets it off.
    ''' </summary>
    Private Sub MMVARI_OnNET(ByVal sender As Object, ByVal e As _DMMVARIEvents_OnNETEvent) Handles MMVARI.OnNET
        'This event is fired whenever user presses the NET button.
        BtnNET.CtlState = e.bNET <> 0
    End Sub

    ''' <summary>
    ''' e.wTX 0 handles the switch back to receive and 1 the start of transmit; other values do
    ''' nothing.
    ''' </summary>
    Private Sub MMVARI_OnPTT(ByVal sender As Object, ByVal e As _DMMVARIEvents_OnPTTEvent) Handles MMVARI.OnPTT
        'This event is fired whenever Receive or Transmit mode is switched (PTT)
        Dim callSignLength As Integer
        Dim FasterRepeat As Boolean = True

        Try
            Select Case e.wTX

                ' Clears every sending flag before the UI, timer and radio steps below.
                Case 0 'RX
                    AlleRelCommon.RTTYIsSending = False
                    SharedCode.IsSending = False
                    DigitalMMTYIo.xmit = False

                    If AlleRelCommon.IsSO2R Then
                        ' In SO2R the repeat interval is reloaded from settings (default 1800) and
                        ' applied to the timers of both entry windows; a Windows Forms timer
                        ' Interval is in milliseconds.
                        AlleRelCommon.RepeatTime = CommonWithPost.GetCYRETECSetting("Repeat time Digi", 1800)
                        AlleRelCommon.MainEntryWindow.RepeatTimer.Interval = AlleRelCommon.RepeatTime
                        If AlleRelCommon.SO2RWindow IsNot Nothing Then
                            AlleRelCommon.SO2RWindow.RepeatTimer.Interval = AlleRelCommon.RepeatTime
                        End If
                    End If

                    Select Case MyInterfaceNr
                        Case 1
                            DigitalMMTYIo.RTTY1isSending = False
                            AlleRelCommon.MainEntryWindow.SetDotColors(False)
                        Case 2
                            DigitalMMTYIo.RTTY2isSending = False
                            If AlleRelCommon.SO2RWindow IsNot Nothing Then AlleRelCommon.SO2RWindow.SetDotColors(False)
                    End Select

                    If MMVARIType = "AFSK" Then
                        ' The data codec is disabled on receive only for AFSK, while the TX branch
                        ' enables it for every MMVARIType.
                        AlleRelCommon.Station.ActiveRadio.DisableDataCodec()
                    End If

                    ' Both paths switch the station to receive; the abort path also clears
                    ' Aborting so the next PTT cycle does not see it.
                    If Aborting Then

                        AlleRelCommon.Station.SetXmit(False, "")
                        Aborting = False
                    Else


                        AlleRelCommon.Station.SetXmit(False, "")
                    End If


                    ' End-of-message substitutions run once and are then cleared, so they are not
                    ' repeated at the next return to receive.
                    If Len(AlleRelCommon.EndSubstitutions) > 0 Then
                        StringSubstitutions(AlleRelCommon.EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                        AlleRelCommon.EndSubstitutions = ""
                    End If

                    ' The repeat timer is changed only when its Tag holds a number: a Tag of 0 or
                    ' more enables it, a negative Tag disables it, and a non-numeric Tag leaves it
                    ' as it is.
                    If (IsNumeric(EntryWindow.RepeatTimer.Tag)) Then EntryWindow.RepeatTimer.Enabled = (Val(EntryWindow.RepeatTimer.Tag) >= 0)

                    ' A bold Abort button with a normal TX button marks the receive state; the
                    ' transmit text box is then emptied.
                    Hostform.cmdAbort.Font = DigitalMMTYIo.fBold
                    Hostform.cmdTX.Font = DigitalMMTYIo.fNormal
                    Hostform.rtfTx.Text = ""

                    ' Waits in a loop until the radio reports receive. DoEvents lets other events,
                    ' including further control events, run inside this handler. The wait is capped
                    ' at 2000 passes of sSleep(5), so a radio that never reports receive cannot hold
                    ' the handler forever.
                    Dim RXWaitCount As Integer = 0
                    While Not MyRadio.isRX AndAlso RXWaitCount < 2000
                        Application.DoEvents()
                        sSleep(5)
                        RXWaitCount += 1
                    End While

                    ' Without a Ctrl-F1 send, focus returns to the active entry window in
                    ' two-window mode only when that window is enabled and visible, both call
                    ' fields are blank and focus-other is off.
                    If Not AlleRelCommon.CTRLF1 Then
                        If (((AlleRelCommon.IsTwoWindow) AndAlso (AlleRelCommon.Station.ActiveWindow().Enabled) AndAlso AlleRelCommon.Station.AreBothCallsBlank() AndAlso (AlleRelCommon.IsFocusOther = False) AndAlso (AlleRelCommon.Station.ActiveWindow.Visible = True))) Then

                            ' On an SO2V radio, focus moves only if the active radio is the one
                            ' whose window has focus.
                            If Not RadioCodes.IsSo2VRadio Then
                                AlleRelCommon.Station.ActiveWindow.SetFocus()
                            Else
                                If AlleRelCommon.Station.ActiveRadio.RadioNr = AlleRelCommon.Station.FocusWindowNr Then
                                    AlleRelCommon.Station.ActiveWindow.SetFocus()
                                End If
                            End If

                        End If
                        ' With focus-other set, focus is swapped when the sending radio differs
                        ' from this engine's RadioNr. With always-swap this happens whatever the
                        ' call fields hold; otherwise it happens only when both are blank.
                        If (AlleRelCommon.IsFocusOther AndAlso (AlleRelCommon.IsFocusOtherAlwaysSwap = True) AndAlso (AlleRelCommon.SendingRadioNr <> RadioNr)) Then
                            AlleRelCommon.MainEntryWindow.SwapFocus(True, -1)
                        Else
                            If (AlleRelCommon.IsFocusOther AndAlso AlleRelCommon.Station.AreBothCallsBlank AndAlso (AlleRelCommon.SendingRadioNr <> RadioNr)) Then
                                AlleRelCommon.MainEntryWindow.SwapFocus(True, -1)
                            End If
                        End If
                    Else
                        ' Reset the CTRLF1 flag if we were clicked by a ctrl-F1 but there was no callsign in the field
                        ' causing a send of CQ.  See the original CTRLF1 code in BandMapClick.
                        If AlleRelCommon.Station.ActiveRadio.RadioNr = RadioNr Then
                            AlleRelCommon.CTRLF1 = False
                        End If
                    End If

                    Select Case AlleRelCommon.IsTwoWindow
                        Case True
                            If FasterRepeat Then
                                If (AlleRelCommon.SO2RWindow IsNot Nothing) AndAlso IsNumeric(AlleRelCommon.SO2RWindow.RepeatTimer.Tag) Then
                                    AlleRelCommon.SO2RWindow.RepeatTimer.Enabled = (Val(AlleRelCommon.SO2RWindow.RepeatTimer.Tag) >= 0)
                                End If
                            End If
                        Case Else
                            If (AlleRelCommon.MainEntryWindow IsNot Nothing) AndAlso IsNumeric(AlleRelCommon.MainEntryWindow.RepeatTimer.Tag) Then
                                AlleRelCommon.MainEntryWindow.RepeatTimer.Enabled = (Val(AlleRelCommon.MainEntryWindow.RepeatTimer.Tag) >= 0)
                            End If
                    End Select
                    Select Case MyInterfaceNr
                        Case 1
                            AlleRelCommon.MainEntryWindow.SetDotColors(False)
                        Case 2
                            If AlleRelCommon.SO2RWindow IsNot Nothing Then AlleRelCommon.SO2RWindow.SetDotColors(False)
                    End Select

                    AlleRelCommon.SetFocusMain(True)

                    ' The TX button goes back to the default colour and Abort turns green, the
                    ' reverse of the TX branch below.
                    Hostform.cmdTX.BackColor = System.Drawing.SystemColors.Control
                    Hostform.cmdAbort.BackColor = System.Drawing.Color.LimeGreen

                    AlleRelCommon.Station.ActiveWindow.Focus()

                    MyRadio.DigitalXmitStopped_Renamed()


                    ' If FocusWindowNr is neither 1 nor 2, callSignLength stays 0, and that counts as
                    ' an empty callsign below.
                    Select Case AlleRelCommon.Station.FocusWindowNr
                        Case 1
                            callSignLength = Len(AlleRelCommon.MainEntryWindow.CallSign.Text)
                        Case 2
                            callSignLength = Len(AlleRelCommon.SO2RWindow.CallSign.Text)
                    End Select

                    ' Dueling CQ applies after a CQ message on SO2R when the focused call field is
                    ' empty and the user has not swapped focus by hand. Transmission then
                    ' alternates to the other radio: the current side's repeat timer is stopped,
                    ' and the other side's timer is started with DuelingCQTime.
                    If AlleRelCommon.IsDuelingCQs AndAlso (AlleRelCommon.IsDontStartAnotherCQ = False) AndAlso _
                           (callSignLength = 0) AndAlso (AlleRelCommon.LastMessageNumber = AlleRelCommon.CQButton) AndAlso _
                           (Not DigitalMMTYIo.DigitalUserSwappedFocus) AndAlso AlleRelCommon.IsSO2R Then

                        ' If radio 1 is active, control passes to the right radio and interface 2;
                        ' any other radio number passes it to the left radio and interface 1.
                        If AlleRelCommon.Station.ActiveRadio.RadioNr = 1 Then
                            AlleRelCommon.Station.rightRadio.MakeActiveRadio()
                            AlleRelCommon.MainEntryWindow.RepeatTimer.Enabled = False
                            AlleRelCommon.MainEntryWindow.SetFocus()
                            If AlleRelCommon.IsSO2R = False Then
                                System.Windows.Forms.Application.DoEvents()
                                sSleep(350)
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            DigitalLoggerIf.DIO_InterfaceVariable(2)
                            AlleRelCommon.SO2RWindow.RepeatMode.Visible = AlleRelCommon.IsDuelingCQs
                            AlleRelCommon.SO2RWindow.RepeatMode.Text = "D"
                            AlleRelCommon.SO2RWindow.RepeatTimer.Tag = 32

                            AlleRelCommon.SO2RWindow.RepeatTimer.Interval = AlleRelCommon.DuelingCQTime
                            AlleRelCommon.SO2RWindow.RepeatTimer.Enabled = True
                        Else
                            AlleRelCommon.Station.leftRadio.MakeActiveRadio()
                            AlleRelCommon.SO2RWindow.RepeatTimer.Enabled = False
                            AlleRelCommon.SO2RWindow.SetFocus()
                            If AlleRelCommon.IsSO2R = False Then
                                System.Windows.Forms.Application.DoEvents()
                                sSleep(350)
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            DigitalLoggerIf.DIO_InterfaceVariable(1)
                            AlleRelCommon.MainEntryWindow.RepeatMode.Visible = AlleRelCommon.IsDuelingCQs
                            AlleRelCommon.MainEntryWindow.RepeatMode.Text = "D"
                            AlleRelCommon.MainEntryWindow.RepeatTimer.Tag = SWP_SHOWWINDOW


                            AlleRelCommon.MainEntryWindow.RepeatTimer.Interval = AlleRelCommon.DuelingCQTime
                            AlleRelCommon.MainEntryWindow.RepeatTimer.Enabled = True
                        End If
                    End If

                    ' Starts SCQ for this engine's interface only when the SCQ flag is set, after
                    ' all other receive handling is done.
                    Select Case MyInterfaceNr
                        Case 1
                            If DigitalMMTYIo.SCQ Then DigitalMMTYIo.DigitalInterface1.SCQStart()
                        Case 2
                            If DigitalMMTYIo.SCQ Then DigitalMMTYIo.DigitalInterface2.SCQStart()
                    End Select

                ' Resets the sent-character count to 1 and enables the data codec before the
                ' sending flags are set.
                Case 1 'TX

                    AlleRelCommon.RTTYIsSending = True
                    DigitalMMTYIo.charsSent1 = 1

                    AlleRelCommon.Station.ActiveRadio.EnableDataCodec()
                    DigitalMMTYIo.xmit = True

                    Select Case MyInterfaceNr
                        Case 1
                            DigitalMMTYIo.RTTY1isSending = True
                            AlleRelCommon.MainEntryWindow.SetDotColors(False)
                        Case 2
                            DigitalMMTYIo.RTTY2isSending = True
                            If AlleRelCommon.SO2RWindow IsNot Nothing Then AlleRelCommon.SO2RWindow.SetDotColors(False)
                    End Select

                    ' The red dot and the button colours follow the active radio, not
                    ' MyInterfaceNr. Both radio numbers set the same button colours, and any other
                    ' number changes nothing.
                    Select Case AlleRelCommon.Station.ActiveRadio.RadioNr
                        Case 1
                            AlleRelCommon.MainEntryWindow.Reddot.ForeColor = AlleRelCommon.AppStyles.MultColor
                            Hostform.cmdTX.BackColor = Color.Red
                            Hostform.cmdAbort.BackColor = System.Drawing.SystemColors.Control
                        Case 2
                            If AlleRelCommon.SO2RWindow IsNot Nothing Then
                                AlleRelCommon.SO2RWindow.Reddot.ForeColor = AlleRelCommon.AppStyles.MultColor
                            End If
                            Hostform.cmdTX.BackColor = Color.Red
                            Hostform.cmdAbort.BackColor = System.Drawing.SystemColors.Control
                    End Select

            End Select

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub




    ''' <summary>
    ''' Ignored during startup or loading, and while UpdatingRXFreq is set, so carrier changes that
    ''' arrive during those times are not shown here.
    ''' </summary>
    Private Sub MMVARI_OnRxCarrier(ByVal sender As Object, ByVal e As _DMMVARIEvents_OnRxCarrierEvent) Handles MMVARI.OnRxCarrier
        'This event is fired whenever a new RxCarrier is received or at such intervals as user insists.


        If (Starting = True) Or (UpdatingRXFreq = True) Or (LOADING = True) Then Exit Sub

        Try

            System.Windows.Forms.Application.DoEvents()

            ' Without multi-RX, only channels 1 to 3 show their carrier frequency and
            ' signal-to-noise ratio; channel 0 and channels 4 and above are not displayed. Str
            ' puts a leading space before a nonnegative number, so 1500 becomes " 1500".
            If (e.nIndex <> 0) AndAlso (Not UseMultiRX) AndAlso (e.nIndex < 4) Then
                System.Windows.Forms.Application.DoEvents()
                Select Case e.nIndex
                    Case 0
                        AFreq0.Text = Str(e.wFreq)
                        ' wSN is read for the same channel index, so a value of 12 is shown as "12
                        ' dB".
                        Gain0.Text = MMVARI.wSN(e.nIndex) & " dB"
                    Case 1

                        AFreq1.Text = Str(e.wFreq)
                        Gain1.Text = MMVARI.wSN(e.nIndex) & " dB"
                    Case 2

                        AFreq2.Text = Str(e.wFreq)

                        Gain2.Text = MMVARI.wSN(e.nIndex) & " dB"
                    Case 3

                        AFreq3.Text = Str(e.wFreq)

                        Gain3.Text = MMVARI.wSN(e.nIndex) & " dB"
                End Select

            End If

            ' These commands controls the Frequency for the Radio to tune whenever a new
            ' Rx Frequency is clicked in the RTTY Window.

            If (UseMultiRX) AndAlso (e.nIndex > 0) Then
                ' In multi-RX mode, each channel above 0 is passed with its new frequency to
                ' ControlMultiRXFrequency instead of being shown in the boxes above.
                System.Windows.Forms.Application.DoEvents()
                ControlMultiRXFrequency(e.nIndex, e.wFreq)
                System.Windows.Forms.Application.DoEvents()
            End If


        Catch ex As Exception
            ' Exceptions are reported through HandleError, and the rest of the event is dropped.
            SharedCode.HandleError(ex, "", "", "")

        End Try


    End Sub
End Class
End Namespace
