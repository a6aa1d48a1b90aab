' Handles drawing events from the MMVARI control. For each FFT event it redraws the main view,
' plus the level meters and small waterfalls for the active channel count, and shows each
' channel's carrier and S/N. It then refreshes the radio frequency and either sets the radio's
' DigiOffset or computes an exact frequency for radio 1 or 2, which becomes part of the window
' caption. The wave event draws only the waveform view. Every draw call receives the shared
' g_dwHandle, and both radio paths read and write state held by MyRadio and DigitalMMTYIo.
Imports Microsoft.VisualBasic.PowerPacks

Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    Private Sub MMVARI_OnClockAdjust(sender As System.Object, e As AxMMVARILib._DMMVARIEvents_OnClockAdjustEvent)



    End Sub

    ''' <summary>
    ''' The work is done in a fixed order: draw, copy carriers to labels, sync TX, refresh the radio
    ''' frequency, clear stale offsets, then run the per-radio offset and caption block. Everything
    ''' sits inside one Try, so an exception stops the remaining steps for that event.
    ''' </summary>
    Private Sub MMVARI_OnDrawFFT(sender As System.Object, e As AxMMVARILib._DMMVARIEvents_OnDrawFFTEvent)

        ' process and draw FFT Constallation

        Dim digitaloffset As Double
        Dim Offset As Double

        ' Snapshot taken on entry, so the clearing checks below test the offset as it was before
        ' this event changed anything.
        digitaloffset = MyRadio.DigiOffset
        Offset = MyRadio.TrvrOffset

        ' Only the sideband names listed in the Case lines below have an effect; any other mode
        ' leaves DigiOffset alone and gives the dial frequency as the exact frequency.
        Dim rx_mode As String = MyRadio.Mode

        ' Local copy read before UpdateNoRadioFrequency; some of the "> 0" checks below test this
        ' copy while the sums read MyRadio.Frequency live.
        Dim Frequency As Double = MyRadio.Frequency

        Try

            ' The main view is drawn on every event, whatever the channel count.
            XMMVView.Draw(g_dwHandle)

            ' Counts 1 and 5 show only channel 0, and any count not listed draws just the main
            ' view; small waterfalls begin at index 1, so channel 0 gets a level meter only.
            Select Case DigitalMMTYIo.NumberChannels
                Case 1, 5
                    XMMVLvl0.Draw(g_dwHandle, 0)
                    ' wRxCarrier and wSN are indexed by channel number, and the values are
                    ' converted implicitly to label text.
                    AFreq0.Text = MMVARI.wRxCarrier(0)
                    Gain0.Text = MMVARI.wSN(0) & " dB"
                Case 2
                    XMMVLvl0.Draw(g_dwHandle, 0)
                    XMMVLvl1.Draw(g_dwHandle, 1)
                    XMMVView1.DrawSmallWater(g_dwHandle, 1)
                    AFreq0.Text = MMVARI.wRxCarrier(0)
                    Gain0.Text = MMVARI.wSN(0) & " dB"
                    AFreq1.Text = MMVARI.wRxCarrier(1)
                    Gain1.Text = MMVARI.wSN(1) & " dB"
                Case 3
                    XMMVLvl0.Draw(g_dwHandle, 0)
                    XMMVLvl1.Draw(g_dwHandle, 1)
                    XMMVLvl2.Draw(g_dwHandle, 2)
                    XMMVView1.DrawSmallWater(g_dwHandle, 1)
                    XMMVView2.DrawSmallWater(g_dwHandle, 2)
                    AFreq0.Text = MMVARI.wRxCarrier(0)
                    Gain0.Text = MMVARI.wSN(0) & " dB"
                    AFreq1.Text = MMVARI.wRxCarrier(1)
                    Gain1.Text = MMVARI.wSN(1) & " dB"
                    AFreq2.Text = MMVARI.wRxCarrier(2)
                    Gain2.Text = MMVARI.wSN(2) & " dB"
                Case 4
                    XMMVLvl0.Draw(g_dwHandle, 0)
                    XMMVLvl1.Draw(g_dwHandle, 1)
                    XMMVLvl2.Draw(g_dwHandle, 2)
                    XMMVLvl3.Draw(g_dwHandle, 3)
                    XMMVView1.DrawSmallWater(g_dwHandle, 1)
                    XMMVView2.DrawSmallWater(g_dwHandle, 2)
                    XMMVView3.DrawSmallWater(g_dwHandle, 3)
                    AFreq0.Text = MMVARI.wRxCarrier(0)
                    Gain0.Text = MMVARI.wSN(0) & " dB"
                    AFreq1.Text = MMVARI.wRxCarrier(1)
                    Gain1.Text = MMVARI.wSN(1) & " dB"
                    AFreq2.Text = MMVARI.wRxCarrier(2)
                    Gain2.Text = MMVARI.wSN(2) & " dB"
                    AFreq3.Text = MMVARI.wRxCarrier(3)
                    Gain3.Text = MMVARI.wSN(3) & " dB"
            End Select

            ' While BtnNET is on, the TX carrier follows channel 0's receive carrier on every
            ' event, so TXFreq shows that value.
            If BtnNET.CtlState Then
                MMVARI.wTxCarrier = MMVARI.wRxCarrier(0)
            End If

            TXFreq.Text = MMVARI.wTxCarrier

            'So this is a bit tricky. Because the radio can change frequency at any time.
            'XMMVLvl0 changes according to the radio, display frequency.
            'What need to happen here is to check if the radioframequeny has changed since
            'the last time we checked. If the frequency has changed we need to update it
            'and the calculate what the ditgaloffset should be based on the frequency displayed.

            'We can check if the radio has changed by furst looking if the frequency has
            'changed by looking at the Freqmanager

            If Not MyRadio.FreqMgr Is Nothing Then
                ' Refreshes the radio's frequency before any offset or exact-frequency value is
                ' computed from it.
                MyRadio.UpdateNoRadioFrequency()
            End If

            ' A flag being off clears the offset, positive or negative, unless this window serves
            ' the other radio. This clearing must come before the
            ' per-radio block, which may set the offset again when its own flag is on.
            If Not DigitalMMTYIo.AutoTXOffset AndAlso MyRadio.RadioNr <> 2 Then
                If Val(digitaloffset) <> 0.0 Then
                    MyRadio.DigiOffset = 0.0
                End If
            End If

            ' Same clearing for the second radio's flag; a radio numbered neither 1 nor 2 is
            ' cleared by both checks and then matches no Case below.
            If Not DigitalMMTYIo.AutoTXOffset2 AndAlso MyRadio.RadioNr <> 1 Then
                If Val(digitaloffset) <> 0.0 Then
                    MyRadio.DigiOffset = 0.0
                End If
            End If

            ' Radios 1 and 2 share the same logic, each with its own flag, mode and
            ' exact-frequency field; both use channel 0's carrier and shift.
            Select Case MyRadio.RadioNr

                Case 1  'If at radio 1

                    If DigitalMMTYIo.AutoTXOffset Then
                        Select Case DigitalMMTYIo.DigitalMode
                            Case 1
                                Select Case rx_mode
                                    Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                        ' Mark-mode offset on the upper sideband, e.g. carrier
                                        ' 2125 and shift 170 give (2125 + 85) / 1000 = 2.21.
                                        MyRadio.DigiOffset = (MMVARI.wRxCarrier(0) + MMVARI.dblRxShift(0) / 2) / 1000.0
                                    Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                        ' Lower sideband is negated and subtracts half the shift,
                                        ' e.g. carrier 2125 and shift 170 give -((2125 - 85) /
                                        ' 1000) = -2.04.
                                        MyRadio.DigiOffset = -((MMVARI.wRxCarrier(0) - MMVARI.dblRxShift(0) / 2) / 1000.0)
                                End Select

                            Case Else
                                Select Case rx_mode
                                    Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                        ' Centre mode uses the carrier alone, e.g. 1500 gives 1.5,
                                        ' or -1.5 on the lower sideband.
                                        MyRadio.DigiOffset = (MMVARI.wRxCarrier(0)) / 1000.0
                                    Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                        MyRadio.DigiOffset = -(MMVARI.wRxCarrier(0) / 1000.0)
                                End Select

                        End Select

                    End If

                    ' Or evaluates both operands; with auto offset on or the caption set to
                    ' "Radio", the exact frequency is the dial frequency unchanged.
                    If DigitalMMTYIo.AutoTXOffset Or DisplayCaptionFreq = "Radio" Then
                        DigitalMMTYIo.DigExactFreq1 = MyRadio.Frequency
                    Else
                        Select Case rx_mode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                Select Case DigitalMMTYIo.DigitalMode
                                    Case 1
                                        If MyRadio.Frequency > 0 Then
                                            ' Mark mode adds the carrier minus half the shift,
                                            ' e.g. 14070 + (2125 - 85) / 1000 = 14072.04.
                                            DigitalMMTYIo.DigExactFreq1 = MyRadio.Frequency + (MMVARI.wRxCarrier(0) - MMVARI.dblRxShift(0) / 2) / 1000.0

                                        Else
                                            ' A dial frequency of zero or less gives 0 instead of
                                            ' a bare carrier offset.
                                            DigitalMMTYIo.DigExactFreq1 = 0
                                        End If
                                    Case Else
                                        ' Centre mode on the upper sideband, e.g. 14070 + 1500 /
                                        ' 1000 = 14071.5; the guard tests the snapshot taken on
                                        ' entry.
                                        If Frequency > 0 Then
                                            DigitalMMTYIo.DigExactFreq1 = MyRadio.Frequency + (MMVARI.wRxCarrier(0) / 1000.0)
                                        Else
                                            DigitalMMTYIo.DigExactFreq1 = 0
                                        End If
                                End Select
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                Select Case DigitalMMTYIo.DigitalMode
                                    Case 1
                                        If Frequency > 0 Then
                                            ' Lower sideband subtracts instead, e.g. 14070 - (2125
                                            ' - 85) / 1000 = 14067.96.
                                            DigitalMMTYIo.DigExactFreq1 = MyRadio.Frequency - (MMVARI.wRxCarrier(0) - MMVARI.dblRxShift(0) / 2) / 1000.0

                                        Else
                                            DigitalMMTYIo.DigExactFreq1 = 0
                                        End If
                                    Case Else
                                        If Frequency > 0 Then
                                            DigitalMMTYIo.DigExactFreq1 = MyRadio.Frequency - (MMVARI.wRxCarrier(0) / 1000.0)
                                        Else
                                            DigitalMMTYIo.DigExactFreq1 = 0
                                        End If
                                End Select
                            ' Modes without a sideband name show the dial frequency as the exact
                            ' frequency.
                            Case Else
                                DigitalMMTYIo.DigExactFreq1 = MyRadio.Frequency
                        End Select

                    End If

                    ' "#####.00" always prints two decimals, so 14071.5 appears as "14071.50";
                    ' mode 1 is labelled Mark and every other mode Center.
                    If DigitalMMTYIo.DigitalMode = 1 Then
                        Me.Text = "MMVARI-1 Mode = " & MMVARI.strMode(0) & " " & MyInterfaceNr & " " & DigitalMMTYIo.DigExactFreq1.ToString("#####.00") & " Mark Frequency"

                    Else
                        Me.Text = "MMVARI-1 Mode = " & MMVARI.strMode(0) & " " & MyInterfaceNr & " " & DigitalMMTYIo.DigExactFreq1.ToString("#####.00") & " Center Frequency"

                    End If

                ' The second radio mirrors the first, using AutoTXOffset2, DigitalMode2 and
                ' DigExactFreq2 and the "MMVARI-2" caption prefix.
                Case 2 ' if at radio 2

                    If DigitalMMTYIo.AutoTXOffset2 Then
                        Select Case DigitalMMTYIo.DigitalMode2
                            Case 1
                                Select Case rx_mode
                                    Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                        MyRadio.DigiOffset = (MMVARI.wRxCarrier(0) + MMVARI.dblRxShift(0) / 2) / 1000.0
                                    Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                        MyRadio.DigiOffset = -((MMVARI.wRxCarrier(0) - MMVARI.dblRxShift(0) / 2) / 1000.0)
                                End Select

                            Case Else
                                Select Case rx_mode
                                    Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                        MyRadio.DigiOffset = (MMVARI.wRxCarrier(0)) / 1000.0
                                    Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                        MyRadio.DigiOffset = -(MMVARI.wRxCarrier(0) / 1000.0)
                                End Select

                        End Select

                    End If

                    ' As for radio 1: with the flag on or the caption set to "Radio",
                    ' DigExactFreq2 takes the dial frequency unchanged.
                    If DigitalMMTYIo.AutoTXOffset2 Or DisplayCaptionFreq = "Radio" Then
                        DigitalMMTYIo.DigExactFreq2 = MyRadio.Frequency
                    Else
                        Select Case rx_mode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                Select Case DigitalMMTYIo.DigitalMode2
                                    Case 1
                                        If MyRadio.Frequency > 0 Then
                                            DigitalMMTYIo.DigExactFreq2 = MyRadio.Frequency + (MMVARI.wRxCarrier(0) - MMVARI.dblRxShift(0) / 2) / 1000.0
                                        Else
                                            DigitalMMTYIo.DigExactFreq2 = 0
                                        End If
                                    Case Else
                                        ' This guard tests the entry snapshot, while the other
                                        ' branches for radio 2 test MyRadio.Frequency.
                                        If Frequency > 0 Then
                                            DigitalMMTYIo.DigExactFreq2 = MyRadio.Frequency + (MMVARI.wRxCarrier(0) / 1000.0)
                                        Else
                                            DigitalMMTYIo.DigExactFreq2 = 0
                                        End If
                                End Select
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                Select Case DigitalMMTYIo.DigitalMode2
                                    Case 1
                                        If MyRadio.Frequency > 0 Then
                                            DigitalMMTYIo.DigExactFreq2 = MyRadio.Frequency - (MMVARI.wRxCarrier(0) - MMVARI.dblRxShift(0) / 2) / 1000.0
                                        Else
                                            DigitalMMTYIo.DigExactFreq2 = 0
                                        End If
                                    Case Else
                                        ' Centre mode on the lower sideband, e.g. 14070 - 1500 /
                                        ' 1000 = 14068.5.
                                        If MyRadio.Frequency > 0 Then
                                            DigitalMMTYIo.DigExactFreq2 = MyRadio.Frequency - (MMVARI.wRxCarrier(0) / 1000.0)
                                        Else
                                            DigitalMMTYIo.DigExactFreq2 = 0
                                        End If
                                End Select
                            Case Else
                                DigitalMMTYIo.DigExactFreq2 = MyRadio.Frequency

                        End Select

                    End If

                    ' Same caption format as radio 1, built from DigExactFreq2 and the second
                    ' digital mode.
                    If DigitalMMTYIo.DigitalMode2 = 1 Then
                        Me.Text = "MMVARI-2 Mode = " & MMVARI.strMode(0) & " " & MyInterfaceNr & " " & DigitalMMTYIo.DigExactFreq2.ToString("#####.00") & " Mark Frequency"

                    Else
                        Me.Text = "MMVARI-2 Mode = " & MMVARI.strMode(0) & " " & MyInterfaceNr & " " & DigitalMMTYIo.DigExactFreq2.ToString("#####.00") & " Center Frequency"

                    End If


            End Select

            If e.wCount <> 0 Then

                Dim dwWaterfall(2047) As Long


            End If

        Catch ex As Exception
            ' Any exception from drawing or radio access goes to HandleError, and the event ends
            ' without finishing the remaining steps.
            HandleError(ex, "", "", "")
        End Try

    End Sub


    ''' <summary>
    ''' Draws only the waveform view with the shared handle; unlike the FFT handler it has no
    ''' channel handling and no Try block.
    ''' </summary>
    Private Sub MMVARI_OnDrawWave(sender As System.Object, e As AxMMVARILib._DMMVARIEvents_OnDrawWaveEvent)

        ' draw the waveform "Oscilloscope" below the FFT

        XMMVView.DrawWave(g_dwHandle)

    End Sub

End Class

End Namespace
