' Turns menu commands of the PSK/RTTY engine form into changes on the MMVARI modem object and the
' XMMVView display, and stores each choice with SaveCYRETECSetting. Most handlers follow one
' pattern: update state and check marks, save the setting, turn Timer1 back on, return focus with
' SetFocusMain(True), and pass any exception to HandleError. Popup commands act on g_wPopupFreq,
' which is set outside these handlers. Opening and closing the multi-channel receive browser is
' tracked by UseMultiRX, MultiRXFormLoaded and Starting, and Starting stays True while that state
' changes. Changes to the channel count or the spectrum search limits end by calling
' Hostform.PSKRTTYSwap(1) with InterfaceType set to "None".
Imports System.Drawing.Image
Imports System.Math

Imports System.IO.Ports
Imports MMTTY_FSKHWlib
Imports Microsoft.VisualBasic.PowerPacks
Imports RawInput_dll
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Picks one of five receive bandpass filters by index 0 to 4. All five check marks are cleared
    ''' first, so only the chosen item ends up checked. An index outside 0 to 4 leaves every item
    ''' unchecked but is still saved.
    ''' </summary>
    Private Sub mnuFilter_Click(ByVal index As Object)


        Try

            mnuFilter0.Checked = False
            mnuFilter1.Checked = False
            mnuFilter2.Checked = False
            mnuFilter3.Checked = False
            mnuFilter4.Checked = False

            Select Case index
                Case 0
                    ' Cases 0 to 3 centre the band on wRxCenter(0) with half-widths of 500, 250,
                    ' 125 and 50 Hz. For example, a centre of 1000 with index 1 gives dblF1 = 750
                    ' and dblF2 = 1250.
                    dblF1 = MMVARI.wRxCenter(0) - 500
                    dblF2 = MMVARI.wRxCenter(0) + 500
                    MMVARI.CreateCustomFilterByKW(2, 388, dblF1, dblF2, 80)
                    mnuFilter0.Checked = True

                Case 1

                    dblF1 = MMVARI.wRxCenter(0) - 250
                    dblF2 = MMVARI.wRxCenter(0) + 250
                    MMVARI.CreateCustomFilterByKW(2, 388, dblF1, dblF2, 80)
                    mnuFilter1.Checked = True
                Case 2

                    dblF1 = MMVARI.wRxCenter(0) - 125
                    dblF2 = MMVARI.wRxCenter(0) + 125
                    MMVARI.CreateCustomFilterByKW(2, 388, dblF1, dblF2, 80)
                    mnuFilter2.Checked = True
                Case 3
                    dblF1 = MMVARI.wRxCenter(0) - 50
                    dblF2 = MMVARI.wRxCenter(0) + 50
                    MMVARI.CreateCustomFilterByKW(2, 388, dblF1, dblF2, 80)
                    mnuFilter3.Checked = True

                Case 4
                    ' The custom filter spans the range the user marked by dragging on the view.
                    ' The drag flags are cleared so the next mouse press starts a new drag. The
                    ' range is saved under keys suffixed with MyInterfaceNr, so each interface
                    ' keeps its own range.
                    Call MMVARI.CreateCustomFilterByKW(2, 388, XmviewStdragFreq, XmviewEndragFreq, 80)
                    XmviewMouseDown = False         'Reset marker dragging
                    XmviewDragging = False
                    mnuFilter0.Checked = False
                    mnuFilter1.Checked = False
                    mnuFilter2.Checked = False
                    mnuFilter3.Checked = False
                    mnuFilter4.Checked = False
                    mnuFilter4.Checked = True
                    Call SaveCYRETECSetting("MMVARInBPF", 4)
                    Call SaveCYRETECSetting("MMVARIBPFStartFreq" & MyInterfaceNr, XmviewStdragFreq)
                    Call SaveCYRETECSetting("MMVARIBPFEndFreq" & MyInterfaceNr, XmviewEndragFreq)


            End Select

            ' Runs for every case, so for index 4 the same value is written again after the save
            ' inside the case.
            Call SaveCYRETECSetting("MMVARInBPF", index)
            Timer1.Enabled = True
            Call SetFocusMain(True)


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Turns the bandpass filter feature on or off. Turning it off deletes the custom filter and
    ''' disables and unchecks all five preset items. Turning it on only enables the items, and no
    ''' filter is built until a preset is clicked.
    ''' </summary>
    Private Sub mnufilterOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnufilterOnOff.Click
        Const ON_ As Boolean = True

        Try

            If BandpassOnOff Then

                ' This Select is only reached when BandpassOnOff is True, so the ON_ branch is the
                ' one that runs.
                Select Case BandpassOnOff
                    Case ON_
                        BandpassOnOff = False
                        MMVARI.DeleteCustomFilter()
                        mnufilterOnOff.Text = "Enable BPF "
                        mnuFilter0.Enabled = False
                        mnuFilter0.Checked = False
                        mnuFilter1.Enabled = False
                        mnuFilter1.Checked = False
                        mnuFilter2.Enabled = False
                        mnuFilter2.Checked = False
                        mnuFilter3.Enabled = False
                        mnuFilter3.Checked = False
                        mnuFilter4.Enabled = False
                        mnuFilter4.Checked = False

                        Call SaveCYRETECSetting("MMVARInBPF", 0)

                End Select


            Else
                ' isnt checked.  turn it on
                BandpassOnOff = True

                mnufilterOnOff.Text = "Disable BPF"
                mnuFilter0.Enabled = True
                mnuFilter1.Enabled = True
                mnuFilter2.Enabled = True
                mnuFilter3.Enabled = True
                mnuFilter4.Enabled = True


            End If

            Timer1.Enabled = True
            Call SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub mnuMultiChanRX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMultiChanRX.Click
        Call MultiChanRX()

    End Sub
    ''' <summary>
    ''' Opens or closes the multi-channel receive browser, depending on UseMultiRX. The open branch
    ''' saves the flag and builds the windows, but unlike the close branch it does not turn Timer1
    ''' back on or call SetFocusMain.
    ''' </summary>
    Public Sub MultiChanRX()

        Try
            Dim ch As Int32

            If UseMultiRX = False Then
                ' isnt checked.  turn it on
                UseMultiRX = True
                ' Starting is raised while SetupMultiRXWindows runs and lowered right after it
                ' returns.
                Starting = True

                Call SaveCYRETECSetting("PSKUseMultiRX", True)

                mnuMultiChanRX.Text = "Close MultiRX Browser"
                Call SetupMultiRXWindows()
                Starting = False

            Else

                Starting = True
                mnuMultiChanRX.Text = "Open MultiRX Browser"
                Call SaveCYRETECSetting("PSKUseMultiRX", False)
                ' Closing gives the main AFC button back to the user in the on state.
                BtnAFC0.CtlState = True
                BtnAFC0.Enabled = True

                ' These read PSKAFCSearch and PSKAFCLevel, with defaults 50 and 12. These keys
                ' differ from the PSKMultiRXAFC keys written by the AFC level and range handlers
                ' below.
                MMVARI.wAFCWidth = Val(GetCYRETECSetting("PSKAFCSearch", 50))
                MMVARI.wAFCLevel = Val(GetCYRETECSetting("PSKAFCLevel", 12))

                ' Only a loaded browser is disposed, and only interface 1 or 2 has a form to
                ' dispose. The receive channels are switched off only inside this block.
                If MultiRXFormLoaded = True Then
                    Select Case MyInterfaceNr
                        Case 1
                            frmMultiRXBrowser1.dispose()
                            frmMultiRXBrowser1 = Nothing
                        Case 2
                            frmMultiRXBrowser2.dispose()
                            frmMultiRXBrowser2 = Nothing
                    End Select
                    ' The loop starts at 1, so channel 0, the main receiver, stays enabled.
                    For ch = 1 To TotalMultiRxChannels
                        MMVARI.bRxEnabled(ch) = 0
                    Next ch
                    MultiRXFormLoaded = False
                End If

                UseMultiRX = False
                Starting = False
                Timer1.Enabled = True
                Call SetFocusMain(True)

            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Does the same teardown as the close branch of MultiChanRX without disposing any browser
    ''' form, re-enabling Timer1 or moving focus. It clears MultiRXFormLoaded and disables channels
    ''' 1 to TotalMultiRxChannels whatever their previous state.
    ''' </summary>
    Public Sub ResetMultiRX()
        Try

            Starting = True

            mnuMultiChanRX.Text = "Open MultiRX Browser"
            Call SaveCYRETECSetting("PSKUseMultiRX", False)
            BtnAFC0.CtlState = True
            BtnAFC0.Enabled = True

            MMVARI.wAFCWidth = Val(GetCYRETECSetting("PSKAFCSearch", 50))
            MMVARI.wAFCLevel = Val(GetCYRETECSetting("PSKAFCLevel", 12))

            UseMultiRX = False
            MultiRXFormLoaded = False



            For ch As Integer = 1 To TotalMultiRxChannels
                MMVARI.bRxEnabled(ch) = 0
            Next ch


            Starting = False

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnuPopup_Click()
        ' The "delete all notches" item is enabled only while at least one notch exists.
        mnuDelAllNotches.Enabled = (MMVARI.wNumNotches <> 0)
    End Sub

    Private Sub mnuRTTYDemodulatorBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRTTYDemodulatorBase.Click

        ' Opening this menu only pauses Timer1. The choice handlers in this form turn it back on
        ' after their change.
        Timer1.Enabled = False

    End Sub

    ''' <summary>
    ''' Moves receive carrier slot 1, 2 or 3 to the popup frequency, chosen by the clicked item's
    ''' Tag of 0, 1 or 2. If the sender is not a ToolStripMenuItem, Index stays 0 and slot 1 is
    ''' moved. A Tag that CInt cannot convert throws, and the exception goes to HandleError.
    ''' </summary>
    Private Sub mnuRXFreqMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRXFreqMove0.Click, mnuRXFreqMove1.Click, mnuRXFreqMove2.Click
        Dim Index As Integer

        Try


            If TypeOf sender Is ToolStripMenuItem Then
                Index = CInt(CType(sender, ToolStripMenuItem).Tag)
            End If

            Select Case Index     ' 0 to 2 now.....

                Case 0

                    MMVARI.wRxCarrier(1) = g_wPopupFreq
                Case 1

                    MMVARI.wRxCarrier(2) = g_wPopupFreq
                Case 2

                    MMVARI.wRxCarrier(3) = g_wPopupFreq

            End Select


            Call SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Prepares clock calibration. It fixes channel 0's carrier at 1000 Hz and switches off its
    ''' AFC, so the carrier cannot drift during the adjustment. It then calls SetClockAdjust with
    ''' the current sample rate and AdjustClock, and rebuilds the waterfall color table.
    ''' </summary>
    Public Sub mnuSetClock()
        Try
            MMVARI.wRxCarrier(0) = 1000
            MMVARI.bAFC(0) = 0
            BtnAFC0.CtlState = False
            ' AFCStatus copies the button state, so it becomes False as well.
            AFCStatus = BtnAFC0.CtlState
            MMVARI.SetClockAdjust(1000, MMVARI.dblSampleFreq)
            MMVARI.AdjustClock(1024)
            InitializeWaterfallColorTable()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub


    ''' <summary>
    ''' Flips the check mark and copies the new state into ShowChannelmarkerDisplay and into the
    ''' view's sub-channel marker flag. The state that is saved is the check mark after the flip.
    ''' </summary>
    Private Sub mnuSetChannelmarkerDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetChannelmarkerDisplay.Click
        Try

            With mnuSetChannelmarkerDisplay

                If .Checked = False Then
                    .Checked = True
                    ShowChannelmarkerDisplay = True
                    XMMVView.bShowSubChannelMarkers = True
                Else
                    .Checked = False
                    ShowChannelmarkerDisplay = False
                    XMMVView.bShowSubChannelMarkers = False
                End If
            End With

            Call SaveCYRETECSetting("PSKShowChannelmarkerDisplay", mnuSetChannelmarkerDisplay.Checked)
            Timer1.Enabled = True
            Call SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub mnuSetNumberofChannels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetNumberofChannels.Click
        Try
            Dim temp2 As String
            ' Asks again until the entry is numeric and between 2 and 24. For example, "30" or
            ' "abc" prompts again and "12" is accepted. The box opens with the stored value, or 10
            ' if none is stored.
            Do
                temp2 = Trim(InputBox("This is to set the number of channels" & vbCrLf &
                                      " displayed in the Multi-RX Window.   (Default: 10)" & vbCrLf & vbCrLf &
                                      "Enter a number between 2 And 24.", "Number of RX Channels",
                                      Str(Trim(Val(GetCYRETECSetting("PSKMultiRXNumofChannels", 10))))))
                ' Cancel returns an empty string, so the handler leaves without saving, without
                ' the swap and without re-enabling Timer1.
                If Len(temp2) = 0 Then Exit Sub
            Loop Until temp2 <> "" And Val(temp2) >= 2 And Val(temp2) <= 24 And IsNumeric(temp2)
            Call SaveCYRETECSetting("PSKMultiRXNumofChannels", temp2)
            ' The new channel count is applied by running PSKRTTYSwap(1) on the host form after
            ' setting its interface type to "None".
            Hostform.InterfaceType = "None"
            Hostform.PSKRTTYSwap((1))

            Timer1.Enabled = True
            Call SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
    Private Sub mnuSetMultiChanRXAFCLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetMultiChanRXAFCLevel.Click
        Try
        Dim temp2 As String

            ' Accepts 1 to 20 dB. The value is saved under PSKMultiRXAFCLevel and applied to
            ' wAFCLevel at once. The box opens with the current wAFCLevel.
            Do
                temp2 = Trim(InputBox("This is the signal level that the AFC" & vbCrLf & " should search for in dB.   (Default: 12dB)" & vbCrLf & vbCrLf & "Enter a number between 1 and 20.", "AFC Level", Str(Trim(MMVARI.wAFCLevel))))
                If Len(temp2) = 0 Then Exit Sub
            Loop Until temp2 <> "" And Val(temp2) >= 1 And Val(temp2) <= 20 And IsNumeric(temp2)
            Call SaveCYRETECSetting("PSKMultiRXAFCLevel", temp2)
            MMVARI.wAFCLevel = Val(temp2)
            Timer1.Enabled = True
            Call SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
    Private Sub mnuSetMultiChanRXAFCRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetMultiChanRXAFCRange.Click
        Try
        Dim temp2 As String
            ' Accepts 100 to 500 Hz. The value is saved under PSKMultiRXAFCSearch and applied to
            ' wAFCWidth at once. The box opens with the current wAFCWidth.
            Do
                temp2 = Trim(InputBox("This is the frequency width that the AFC" & vbCrLf & "should search for signals in.  (Default: 250hz)" & vbCrLf & vbCrLf & "Enter a number between 100 and 500.", "AFC Search Range", Str(Trim(MMVARI.wAFCWidth))))
                If Len(temp2) = 0 Then Exit Sub
            Loop Until temp2 <> "" And Val(temp2) >= 100 And Val(temp2) <= 500 And IsNumeric(temp2)
            Call SaveCYRETECSetting("PSKMultiRXAFCSearch", Trim(temp2))
            MMVARI.wAFCWidth = Val(temp2)
            Timer1.Enabled = True
            Call SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
    Private Sub mnuSetNotch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetNotch.Click
        ' Adds a notch at the popup frequency. There is no Try block here, so an exception from
        ' AddNotchFreq is not routed to HandleError.
        MMVARI.AddNotchFreq(g_wPopupFreq)

        Call SetFocusMain(True)
    End Sub

    ''' <summary>
    ''' Sets the lower (Tag 0) or upper (Tag 1) search limit of the spectrum. RTTY modes, matched by
    ''' the exact texts "rtty-U" and "rtty-L", keep their own pair of limits apart from all other
    ''' modes.
    ''' </summary>
    Private Sub mnuSetSpectrumSearchFrequencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetSpectrumSearchFrequencies0.Click, mnuSetSpectrumSearchFrequencies1.Click
        Dim Index As Integer

        Try

            If TypeOf sender Is ToolStripMenuItem Then
                Index = CInt(CType(sender, ToolStripMenuItem).Tag)
            End If


            Dim temp2 As String


            Select Case ModeSelect0.Text
                Case "rtty-U", "rtty-L"

                    Select Case Index

                        Case 0

                            Do
                                temp2 = Trim(InputBox("Most spectrums do not use all of the frequency " & vbCrLf & "width shown." & vbCrLf & vbCrLf & "Please enter the Lower Search Frequency. " & vbCrLf & "This number MUST be 250hz or higher  (Default: 250hz)" & vbCrLf & vbCrLf & "Enter a number between 250hz and 2700hz.", "Spectrum Sreach Frequencies", Str(Trim(Val(GetCYRETECSetting("PSKRTTYSpectrumSearchLowerFrq", 250))))))
                                If Len(temp2) = 0 Then Exit Sub
                            Loop Until temp2 <> "" And Val(temp2) >= 250 And Val(temp2) <= RTTYSpectrumUBoundry And IsNumeric(temp2)
                            Call SaveCYRETECSetting("PSKRTTYSpectrumSearchLowerFrq", temp2)
                            RTTYSpectrumLBoundry = CInt(Val(temp2))

                        Case 1
                            Do
                                temp2 = Trim(InputBox("Most spectrums do not use all of the frequency " & vbCrLf & "width shown." & vbCrLf & vbCrLf & "Please enter the Upper Search Frequency. " & vbCrLf & "This number MUST be " & vbCrLf & "2700hz or lower  (Default: 2700hz)" & vbCrLf & vbCrLf & "Enter a number between 250hz and 2700hz.", "Spectrum Sreach Frequencies", Str(Trim(Val(GetCYRETECSetting("PSKRTTYSpectrumSearchUpperFrq", 2700))))))
                                If Len(temp2) = 0 Then Exit Sub
                            Loop Until temp2 <> "" And Val(temp2) >= RTTYSpectrumLBoundry And Val(temp2) <= 2700 And IsNumeric(temp2)
                            Call SaveCYRETECSetting("PSKRTTYSpectrumSearchUpperFrq", temp2)
                            RTTYSpectrumUBoundry = CInt(Val(temp2))

                    End Select

                Case Else

                    Select Case Index

                        Case 0

                            Do
                                temp2 = Trim(InputBox("Most spectrums do not use all of the frequency " & vbCrLf & "width shown." & vbCrLf & vbCrLf & "Please enter the Lower Search Frequency. " & vbCrLf & "This number MUST be 250hz or higher  (Default: 250hz)" & vbCrLf & vbCrLf & "Enter a number between 250hz and 2700hz.", "Spectrum Sreach Frequencies", Str(Trim(Val(GetCYRETECSetting("PSKOtherSpectrumSearchLowerFrq", 250))))))
                                If Len(temp2) = 0 Then Exit Sub
                            Loop Until temp2 <> "" And Val(temp2) >= 250 And Val(temp2) <= OtherSpectrumUBoundry And IsNumeric(temp2)
                            Call SaveCYRETECSetting("PSKOtherSpectrumSearchLowerFrq", temp2)
                            OtherSpectrumLBoundry = CInt(Val(temp2))

                        Case 1
                            Do
                                temp2 = Trim(InputBox("Most spectrums do not use all of the frequency " & vbCrLf & "width shown." & vbCrLf & vbCrLf & "Please enter the Upper Search Frequency. " & vbCrLf & "This number MUST be " & vbCrLf & "2700hz or lower  (Default: 2700hz)" & vbCrLf & vbCrLf & "Enter a number between 250hz and 2700hz.", "Spectrum Sreach Frequencies", Str(Trim(Val(GetCYRETECSetting("PSKOtherSpectrumSearchUpperFrq", 2700))))))
                                If Len(temp2) = 0 Then Exit Sub
                            Loop Until temp2 <> "" And Val(temp2) >= OtherSpectrumLBoundry And Val(temp2) <= 2700 And IsNumeric(temp2)
                            Call SaveCYRETECSetting("PSKOtherSpectrumSearchUpperFrq", temp2)
                            OtherSpectrumUBoundry = CInt(Val(temp2))

                    End Select

            End Select

            ' The new limits are applied through PSKRTTYSwap(1), as with the channel count change.
            Hostform.InterfaceType = "None"
            Hostform.PSKRTTYSwap((1))

            Timer1.Enabled = True
            Call SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    Private Sub mnuShift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShift.Click
        ' Opening the shift menu pauses Timer1. mnuShiftSelect_Click turns it back on.
        Timer1.Enabled = False
    End Sub
    ''' <summary>
    ''' Sets the RTTY shift from the clicked item's Tag: 0 gives 170, 1 gives 200, 2 gives 23, and 3
    ''' asks for a value. The same shift goes to receive channel 0 and to transmit, so both always
    ''' match.
    ''' </summary>
    Private Sub mnuShiftSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShiftSelect0.Click, mnuShiftSelect1.Click, mnuShiftSelect2.Click, mnuShiftSelect3.Click
        Dim Index As Integer

        Try



            If TypeOf sender Is ToolStripMenuItem Then
                Index = CInt(CType(sender, ToolStripMenuItem).Tag)
            End If

            ' All four marks are cleared first, so only the item for the shift in use is left
            ' checked.
            mnuShiftSelect0.Checked = False
            mnuShiftSelect1.Checked = False
            mnuShiftSelect2.Checked = False
            mnuShiftSelect3.Checked = False

            Select Case Index

                Case 0

                    RttyShift = 170

                    MMVARI.dblRxShift(0) = RttyShift
                    MMVARI.dblTxShift = RttyShift
                    mnuShiftSelect0.Checked = True
                Case 1

                    RttyShift = 200
                    MMVARI.dblRxShift(0) = RttyShift
                    MMVARI.dblTxShift = RttyShift
                    mnuShiftSelect1.Checked = True

                Case 2

                    RttyShift = 23
                    MMVARI.dblRxShift(0) = RttyShift
                    MMVARI.dblTxShift = RttyShift
                    mnuShiftSelect2.Checked = True

                Case 3
                    ' Cancel, or input whose Val is not above zero, keeps the current shift and
                    ' restores its check mark (none while no shift was chosen yet).
                    Dim temp2 As String = Trim(InputBox("Please Enter Shift Frequency.", "Shift", ""))
                    ' Val reads the leading number of the entry. For example, "85.5 Hz" gives
                    ' 85.5, while "abc" or a blank gives 0 and is rejected.
                    If Val(temp2) > 0 Then
                        RttyShift = Val(temp2)
                        MMVARI.dblRxShift(0) = RttyShift
                        MMVARI.dblTxShift = RttyShift
                        mnuShiftSelect3.Checked = True
                    Else
                        mnuShiftSelect0.Checked = (RttyShift = 170)
                        mnuShiftSelect1.Checked = (RttyShift = 200)
                        mnuShiftSelect2.Checked = (RttyShift = 23)
                        ' For example, a current shift of 85 leaves items 0 to 2 unchecked, so
                        ' item 3 is checked. A current shift of 170 checks item 0 only.
                        mnuShiftSelect3.Checked = RttyShift > 0 AndAlso Not (mnuShiftSelect0.Checked Or mnuShiftSelect1.Checked Or mnuShiftSelect2.Checked)
                    End If

            End Select
            Timer1.Enabled = True
            Call SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub mnuShowAudioFreqOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowAudioFreqOnly.Click
        Try

            ' Flips the check mark and copies it into ShowAudioFreqOnly. The setting is saved per
            ' interface number.
            With mnuShowAudioFreqOnly

                If .Checked = False Then
                    .Checked = True
                    ShowAudioFreqOnly = True
                Else
                    .Checked = False
                    ShowAudioFreqOnly = False
                End If
            End With
            Call SaveCYRETECSetting("ShowAudioFreqOnly" & MyInterfaceNr, mnuShowAudioFreqOnly.Checked)
            Timer1.Enabled = True
            Call SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    Private Sub mnuTxCarrier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTxCarrier.Click
        Try

            ' The transmit carrier moves to the frequency where the popup menu was opened.
            MMVARI.wTxCarrier = g_wPopupFreq
            Call SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub mnuWaterfallAGC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWaterfallAGC.Click

        Try

            ' Flips the check mark and copies it into the view's waterfall AGC flag. The state
            ' saved is the check mark after the flip.
            With mnuWaterfallAGC

                If .Checked = False Then
                    .Checked = True
                    XMMVView.bWaterAGC = True
                Else
                    .Checked = False
                    XMMVView.bWaterAGC = False
                End If
            End With
            Call SaveCYRETECSetting("MMVARIWaterfallAGC", mnuWaterfallAGC.Checked)
            Timer1.Enabled = True
            Call SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the radio for this engine's parent. ParentNr 2 gives the right radio. 1, any other
    ''' value, or an exception gives the left radio, so the function always returns one of the two.
    ''' </summary>
    Private Function MyRadio() As RadioInterface
        Try
            Select Case ParentNr
                Case 1
                    Return Station.leftRadio
                Case 2
                    Return Station.rightRadio
                Case Else
                    Return Station.leftRadio
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return Station.leftRadio
        End Try
    End Function

End Class

End Namespace
