' Reacts to notifications from the XMMR ActiveX control on this form, and only the FFT
' notification does any work. Each FFT event takes a snapshot of the radio's offset, mode and
' frequency. It clears DigiOffset when automatic TX offset is off, refreshes the frequency, and
' copies the SFC frequency into the transverter offset. It then sets DigiOffset from the mark
' tone, adding the shift when reverse is on, with a sign chosen by mode. Finally it computes the
' exact frequency and writes it into the form caption; MyInterfacenr selects interface 1 or 2
' settings, and any other value skips both Select blocks.
Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    Private Sub XMMR_OnNotifyFFT(sender As Object, e As AxXMMTLib._DXMMREvents_OnNotifyFFTEvent) Handles XMMR.OnNotifyFFT
        ' Events can still arrive while the form is closing, and leaving early here leaves MyRadio
        ' and the caption untouched.
        If UnLoading Then
            Exit Sub
        End If

        ' These values are read once, and later checks use the copies even after MyRadio() is
        ' written or refreshed further down.
        Dim tempDigiOffset As Double = MyRadio().DigiOffset
        Dim tempTrvrOffset As Double = MyRadio().TrvrOffset
        Dim tempMode As String = MyRadio().Mode
        Dim tempFrequency As Double = MyRadio().Frequency

        Select Case MyInterfacenr
            Case 1
                ' With automatic offset off, a leftover nonzero DigiOffset is reset to zero.
                If Not DigitalMMTYIo.AutoTXOffset Then
                    If Val(tempDigiOffset) <> 0 Then
                        MyRadio().DigiOffset = 0
                    End If
                End If
            Case 2

                If Not DigitalMMTYIo.AutoTXOffset2 Then
                    If Val(tempDigiOffset) <> 0 Then
                        MyRadio().DigiOffset = 0
                    End If
                End If
        End Select


        If MyRadio().FreqMgr IsNot Nothing Then
            MyRadio().UpdateNoRadioFrequency()
        End If

        ' SFCFrequency is divided by 1000 before use, so 50000 gives a TrvrOffset of 50. The save
        ' runs only when that value differs from the snapshot, not on every FFT event.
        If DigitalMMTYIo.SFCEnabled1 Then
            If tempTrvrOffset <> Val(SFCFrequency) / 1000 Then
                MyRadio().TrvrOffset = Val(SFCFrequency) / 1000
                MyRadio().SaveTrvrOffset()
            End If
        End If

        Select Case MyInterfacenr
            Case 1
                If DigitalMMTYIo.AutoTXOffset Then
                    ' With MarkFreq 2125 and ShiftFreq 170, reverse gives 2.295 for the first mode
                    ' group and -2.295 for the second; without reverse the results are 2.125 and
                    ' -2.125.
                    If DigitalMMTYIo.ReverseOn1 Then
                        ' Modes in the first group get a positive offset and those in the second a
                        ' negative one. Any other mode leaves DigiOffset as it was. With reverse on,
                        ' the offset is taken from the upper tone, MarkFreq + ShiftFreq, as Align does.
                        Select Case tempMode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                MyRadio().DigiOffset = (MarkFreq + ShiftFreq) / 1000
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                MyRadio().DigiOffset = -((MarkFreq + ShiftFreq) / 1000)
                        End Select
                    Else
                        Select Case tempMode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                MyRadio().DigiOffset = MarkFreq / 1000
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                MyRadio().DigiOffset = -(MarkFreq / 1000)
                        End Select
                    End If
                End If

                ' When the type is FSK, automatic offset is on, or DisplayCaptionFreq is "Radio",
                ' the radio frequency is shown as is. Otherwise the mark tone is added or
                ' subtracted according to the mode group.
                If DigitalMMTYIo.MMTTY1Type = "FSK" Or DigitalMMTYIo.AutoTXOffset _
                    Or DisplayCaptionFreq = "Radio" Then
                    DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency
                Else
                    Select Case tempMode
                        Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                            ' The zero test uses the snapshot, while the sum reads Frequency again
                            ' after UpdateNoRadioFrequency. With Frequency 14080 and MarkFreq
                            ' 2125, a first-group mode gives 14082.125 and a second-group mode
                            ' gives 14077.875. A frequency of zero or less shows 0.
                            If tempFrequency > 0 Then
                                DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency + (MarkFreq / 1000)
                            Else
                                DigitalMMTYIo.DigExactFreq1 = 0
                            End If
                        Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                            If tempFrequency > 0 Then
                                DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency - (MarkFreq / 1000)
                            Else
                                DigitalMMTYIo.DigExactFreq1 = 0
                            End If
                        Case Else
                            DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency
                    End Select

                End If


                ' The frequency is formatted to two decimals, and sType(1) supplies the type label
                ' for interface 1.
                Text = DigitalMMTYIo.DigExactFreq1.ToString("#####.00") & _
                           "  DI-" & MyInterfacenr & " RTTY Mode - " & DigitalMMTYIo.sType(1) & " (MMTTY)"
            Case 2
                ' This mirrors interface 1 using AutoTXOffset2, ReverseOn2, MMTTY2Type and
                ' DigExactFreq2.
                If DigitalMMTYIo.AutoTXOffset2 Then
                    If DigitalMMTYIo.ReverseOn2 Then
                        Select Case tempMode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                MyRadio().DigiOffset = (MarkFreq + ShiftFreq) / 1000
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                MyRadio().DigiOffset = -((MarkFreq + ShiftFreq) / 1000)
                        End Select
                    Else
                        Select Case tempMode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                MyRadio().DigiOffset = MarkFreq / 1000
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                MyRadio().DigiOffset = -(MarkFreq / 1000)
                        End Select
                    End If
                End If

                If DigitalMMTYIo.MMTTY2Type = "FSK" Or DigitalMMTYIo.AutoTXOffset2 _
               Or DisplayCaptionFreq = "Radio" Then
                    ' This branch uses the snapshot frequency, where interface 1 reads
                    ' MyRadio().Frequency again.
                    DigitalMMTYIo.DigExactFreq2 = tempFrequency
                Else
                    Select Case tempMode
                        Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                            If tempFrequency > 0 Then
                                DigitalMMTYIo.DigExactFreq2 = MyRadio().Frequency + (MarkFreq / 1000)
                            Else
                                DigitalMMTYIo.DigExactFreq2 = 0
                            End If
                        Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                            If tempFrequency > 0 Then
                                DigitalMMTYIo.DigExactFreq2 = MyRadio().Frequency - (MarkFreq / 1000)
                            Else
                                DigitalMMTYIo.DigExactFreq2 = 0
                            End If
                    Case Else
                        DigitalMMTYIo.DigExactFreq2 = MyRadio().Frequency
                End Select

                End If
                Me.Text = DigitalMMTYIo.DigExactFreq2.ToString("#####.00") & _
                    "  DI-" & MyInterfacenr & " RTTY Mode - " & DigitalMMTYIo.sType(2) & " (MMTTY)"
        End Select
    End Sub


    ''' <summary>
    ''' The NMMR, PTT and switch-change handlers have empty bodies, so those events change no state.
    ''' </summary>
    Private Sub XMMR_OnNotifyNMMR(sender As Object, e As AxXMMTLib._DXMMREvents_OnNotifyNMMREvent) Handles XMMR.OnNotifyNMMR

    End Sub

    Private Sub XMMR_OnPttEvent(sender As Object, e As AxXMMTLib._DXMMREvents_OnPttEventEvent) Handles XMMR.OnPttEvent


    End Sub


    Private Sub XMMR_OnSwitchChanged(sender As Object, e As AxXMMTLib._DXMMREvents_OnSwitchChangedEvent) Handles XMMR.OnSwitchChanged
    End Sub

End Class
End Namespace
