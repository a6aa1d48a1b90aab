' Moves the digital decoder's receive and transmit carriers and the radio dial together so that a
' signal sits on a configured audio carrier, and handles the AFC, NET and TX buttons of the
' decoder panel. Alignbtn_OnLButtonClick starts from the signal already under the channel 0
' carrier, while SetaDigitalFrequency starts from a given radio frequency. Both read the target
' carrier from the same two settings and choose the direction of each shift from the radio's mode
' group. Both write the dial value they tune to into the spot frequency of the main or SO2R window
' before calling SetFrequency. MyInterfaceNr selects interface 1 or 2 throughout, which decides
' the digital mode, the auto TX offset flag and the window that gets updated.
Imports AlleRel.AlleRelCommon
Imports System.Data.SQLite
Imports System.Runtime.Caching

Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Decoder control used by every method here. Channel 0 of its receive carriers is the one
    ''' aligned, channels 1 to 3 are moved along with the dial, and wTxCarrier is set equal to
    ''' channel 0 on each alignment.
    ''' </summary>
    Public WithEvents MMVARI As AxMMVARILib.AxMMVARI

    ''' <summary>
    ''' Shifts the signal under the channel 0 carrier onto the align carrier. It retunes the radio
    ''' by the same amount, or, when the interface's auto TX offset flag is on, changes DigiOffset
    ''' instead. For modes sent to Line101, a carrier above the target lowers the dial; for modes
    ''' sent to Line102, it raises it. Errors go to HandleError, and because the Catch does not
    ''' restore it, local spotting stays off if the exception comes after it was cleared.
    ''' </summary>
    Public Sub Alignbtn_OnLButtonClick()
        Try

            Dim CurrentMode As Short

            ' An interface number other than 1 or 2 leaves CurrentMode at 0 and skips the
            ' per-interface blocks below.
            Select Case MyInterfaceNr
                Case 1
                    CurrentMode = DigitalMMTYIo.DigitalMode
                Case 2
                    CurrentMode = DigitalMMTYIo.DigitalMode2
            End Select

            ' Carrier values from the control are divided by 1000 before they are combined with
            ' radio frequency values.
            Dim Shiftfreq As Double
            Dim OldFrequency As Double
            Dim newRXfrequency As Double

            ' Local spotting is switched off while the dial and carriers change and switched back
            ' on at ExitLine, or at the early exit when the carrier is already on the target.
            IsSpotAllCallsLocally = False

            Dim Freq As Double

            Freq = MyRadio.Frequency

            Dim RTXOffset As Double
            RTXOffset = MyRadio.DigiOffset

            ' OldFrequency starts as the dial reading and is replaced only where an auto TX offset
            ' branch recomputes it. Shiftfreq is the audio carrier of channel 0, the signal being
            ' aligned.
            OldFrequency = MyRadio.Frequency()
            Shiftfreq = MMVARI.get_wRxCarrier(0)

            ' The target comes from separate settings for RTTY and for all other modes, with 2210
            ' and 1500 as defaults. Val turns a non-numeric setting into 0.
            If CurrentMode = ModeEnum.RTTY Then
                Me.Alignfreq = Val(GetCYRETECSetting("DigitalMMVARIAlignFreqRTTY", CStr(2210)))
            Else
                Me.Alignfreq = Val(GetCYRETECSetting("DigitalMMVARIAlignFreqOther", CStr(1500)))
            End If

            ' Exact equality leaves nothing to move, so the button is released and spotting
            ' restored without touching the radio. Because this check runs first, the branches
            ' below only see Shiftfreq strictly above or below the target.
            If Shiftfreq = Me.Alignfreq Then
                Alignbtn.CtlState = False
                IsSpotAllCallsLocally = True
                Exit Sub
            End If

            ' Mode strings fall into two groups that move the tone in opposite directions when the
            ' dial moves. Any other mode string jumps straight to ExitLine and changes nothing.
            Select Case MyRadio.Mode
                Case "LSB"
                GoTo Line101
                Case "RTTY"
                GoTo Line101
                Case "PSK-R"
                GoTo Line101
                Case "AFSK"
                GoTo Line101
                Case "CW"
                GoTo Line101

                Case "USB"
                GoTo Line102
                Case "RTTY-R"
                GoTo Line102
                Case "PSK"
                GoTo Line102
                Case "AFSK-R"
                GoTo Line102
                Case "CW-R"
                GoTo Line102

                Case Else
                Exit Select

            End Select
            GoTo ExitLine

            Line101:
            ' Worked example without auto TX offset: dial 7040.000, carrier 1800 and target 1500
            ' give a newRXfrequency of 300. The carriers go to 1500 and the dial to 7039.700, so
            ' the signal that was at 1800 now falls at 1500.
            If Shiftfreq > Me.Alignfreq Then
                newRXfrequency = Shiftfreq - Me.Alignfreq

                Select Case MyInterfaceNr
                    Case 1

                        If CurrentMode = ModeEnum.RTTY Then
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset = True Then
                                ' In RTTY the offset is taken at the carrier minus half the
                                ' receive shift, and it is negative for this mode group.
                                ' OldFrequency is then placed newRXfrequency/1000 above the dial
                                ' read after the offset change, so the SetFrequency call below
                                ' lands back on that reading and the offset absorbs the move.
                                MyRadio.DigiOffset = -((MMVARI.get_wRxCarrier(0) - (MMVARI.get_dblRxShift(0) / 2)) / 1000)
                                OldFrequency = MyRadio.Frequency + (newRXfrequency / 1000)
                            End If
                        Else
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset = True Then
                                ' Other modes use the carrier alone, so a 1500 target gives an
                                ' offset of -1.5.
                                MyRadio.DigiOffset = -(MMVARI.get_wRxCarrier(0) / 1000)
                                OldFrequency = MyRadio.Frequency + (newRXfrequency / 1000)
                            End If
                        End If
                        ' The spot frequency gets the same value the radio is tuned to. Without
                        ' auto TX offset, this is the starting dial minus newRXfrequency/1000.
                        MainEntryWindow.SpotLocalCallFreq = OldFrequency - (newRXfrequency / 1000)
                        MyRadio.SetFrequency(OldFrequency - (newRXfrequency / 1000), True, False, False, True)
                    ' Interface 2 repeats the interface 1 logic but reads AutoTXOffset2 and
                    ' updates the SO2R window's spot frequency.
                    Case 2
                        If CurrentMode = ModeEnum.RTTY Then
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset2 = True Then
                                MyRadio.DigiOffset = -((MMVARI.get_wRxCarrier(0) - (MMVARI.get_dblRxShift(0) / 2)) / 1000)
                                OldFrequency = MyRadio.Frequency + (newRXfrequency / 1000)
                            End If
                        Else
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset2 = True Then
                                MyRadio.DigiOffset = -(MMVARI.get_wRxCarrier(0) / 1000)
                                OldFrequency = MyRadio.Frequency + (newRXfrequency / 1000)
                            End If
                        End If
                        SO2RWindow.SpotLocalCallFreq = OldFrequency - (newRXfrequency / 1000)
                        MyRadio.SetFrequency(OldFrequency - (newRXfrequency / 1000), True, False, False, True)
                End Select
                ' The dial moved, so channels 1 to 3 are shifted by the same amount and in the
                ' same direction as channel 0 to stay on their own signals. With the dial 300
                ' lower, a channel at 1000 moves to 700. A NumberChannels of 1, or any value
                ' outside 2 to 4, moves none of them.
                Select Case DigitalMMTYIo.NumberChannels
                    Case 2
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) - newRXfrequency)
                    Case 3
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) - newRXfrequency)
                        MMVARI.set_wRxCarrier(2, MMVARI.get_wRxCarrier(2) - newRXfrequency)
                    Case 4
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) - newRXfrequency)
                        MMVARI.set_wRxCarrier(2, MMVARI.get_wRxCarrier(2) - newRXfrequency)
                        MMVARI.set_wRxCarrier(3, MMVARI.get_wRxCarrier(3) - newRXfrequency)
                End Select
                GoTo ExitLine
            Else
                ' Carrier below the target: the difference is positive again and everything moves
                ' the other way. For example, carrier 1200, target 1500 and dial 7040.000 give a
                ' new dial of 7040.300. Here the carriers are set before the interface switch, so
                ' they change even for an unknown interface number.
                newRXfrequency = Me.Alignfreq - Shiftfreq
                MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                MMVARI.wTxCarrier = Me.Alignfreq
                Select Case MyInterfaceNr
                    Case 1
                        If CurrentMode = ModeEnum.RTTY Then
                            If DigitalMMTYIo.AutoTXOffset = True Then
                                ' This gives the same value as the other branch's formula, because
                                ' the minus applies to the bracket before the division.
                                ' OldFrequency goes newRXfrequency/1000 below the dial, so the
                                ' SetFrequency call adds it back.
                                MyRadio.DigiOffset = -(MMVARI.get_wRxCarrier(0) - (MMVARI.get_dblRxShift(0) / 2)) / 1000
                                OldFrequency = MyRadio.Frequency - (newRXfrequency / 1000)
                            End If
                        Else
                            If DigitalMMTYIo.AutoTXOffset = True Then
                                MyRadio.DigiOffset = -(MMVARI.get_wRxCarrier(0) / 1000)
                                OldFrequency = MyRadio.Frequency - (newRXfrequency / 1000)
                            End If
                        End If
                        MainEntryWindow.SpotLocalCallFreq = OldFrequency + (newRXfrequency / 1000)
                        MyRadio.SetFrequency(OldFrequency + (newRXfrequency / 1000), True, False, False, True)
                    Case 2
                        If CurrentMode = ModeEnum.RTTY Then
                            If DigitalMMTYIo.AutoTXOffset2 = True Then
                                MyRadio.DigiOffset = -(MMVARI.get_wRxCarrier(0) - (MMVARI.get_dblRxShift(0) / 2)) / 1000
                                OldFrequency = MyRadio.Frequency - (newRXfrequency / 1000)
                            End If
                        Else
                            If DigitalMMTYIo.AutoTXOffset2 = True Then
                                MyRadio.DigiOffset = -(MMVARI.get_wRxCarrier(0) / 1000)
                                OldFrequency = MyRadio.Frequency - (newRXfrequency / 1000)
                            End If
                        End If
                        SO2RWindow.SpotLocalCallFreq = OldFrequency + (newRXfrequency / 1000)
                        MyRadio.SetFrequency(OldFrequency + (newRXfrequency / 1000), True, False, False, True)
                End Select

                ' Channels 1 to 3 move up by newRXfrequency to follow their signals after the dial
                ' rose.
                Select Case DigitalMMTYIo.NumberChannels
                    Case 2
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) + newRXfrequency)
                    Case 3
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) + newRXfrequency)
                        MMVARI.set_wRxCarrier(2, MMVARI.get_wRxCarrier(2) + newRXfrequency)
                    Case 4
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) + newRXfrequency)
                        MMVARI.set_wRxCarrier(2, MMVARI.get_wRxCarrier(2) + newRXfrequency)
                        MMVARI.set_wRxCarrier(3, MMVARI.get_wRxCarrier(3) + newRXfrequency)
                End Select
                GoTo ExitLine
            End If
            GoTo ExitLine
            Line102:
            ' Second mode group: a carrier above the target raises the dial. Without auto TX
            ' offset, dial 14070.000, carrier 1800 and target 1500 give a new dial of 14070.300.
            If Shiftfreq > Me.Alignfreq Then
                newRXfrequency = Shiftfreq - Me.Alignfreq
                Select Case MyInterfaceNr
                    Case 1
                        If CurrentMode = ModeEnum.RTTY Then
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset = True Then
                                ' For this group the offset is positive and, in RTTY, is taken at
                                ' the carrier plus half the shift.
                                MyRadio.DigiOffset = (MMVARI.get_wRxCarrier(0) + (MMVARI.get_dblRxShift(0) / 2)) / 1000
                                OldFrequency = MyRadio.Frequency - (newRXfrequency / 1000)
                            End If
                        Else
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset = True Then
                                ' For example, a 1500 target gives an offset of +1.5.
                                MyRadio.DigiOffset = (MMVARI.get_wRxCarrier(0)) / 1000
                                OldFrequency = MyRadio.Frequency - (newRXfrequency / 1000)
                            End If
                        End If
                        MainEntryWindow.SpotLocalCallFreq = OldFrequency + (newRXfrequency / 1000)
                        MyRadio.SetFrequency(OldFrequency + (newRXfrequency / 1000), True, False, False, True)
                    Case 2
                        If CurrentMode = ModeEnum.RTTY Then
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset2 = True Then
                                MyRadio.DigiOffset = (MMVARI.get_wRxCarrier(0) + (MMVARI.get_dblRxShift(0) / 2)) / 1000
                                OldFrequency = MyRadio.Frequency - (newRXfrequency / 1000)
                            End If
                        Else
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset2 = True Then
                                MyRadio.DigiOffset = (MMVARI.get_wRxCarrier(0)) / 1000
                                OldFrequency = MyRadio.Frequency - (newRXfrequency / 1000)
                            End If
                        End If
                        SO2RWindow.SpotLocalCallFreq = OldFrequency + (newRXfrequency / 1000)
                        MyRadio.SetFrequency(OldFrequency + (newRXfrequency / 1000), True, False, False, True)
                End Select

                ' Channels 1 to 3 move down by newRXfrequency, as channel 0 did.
                Select Case DigitalMMTYIo.NumberChannels
                    Case 2
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) - newRXfrequency)
                    Case 3
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) - newRXfrequency)
                        MMVARI.set_wRxCarrier(2, MMVARI.get_wRxCarrier(2) - newRXfrequency)
                    Case 4
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) - newRXfrequency)
                        MMVARI.set_wRxCarrier(2, MMVARI.get_wRxCarrier(2) - newRXfrequency)
                        MMVARI.set_wRxCarrier(3, MMVARI.get_wRxCarrier(3) - newRXfrequency)
                End Select

                GoTo ExitLine
            Else
                ' Carrier below the target in this group: the dial is lowered by
                ' newRXfrequency/1000 and the other channels are raised. For example, carrier
                ' 1200, target 1500 and dial 14070.000 give 14069.700.
                newRXfrequency = Me.Alignfreq - Shiftfreq

                Select Case MyInterfaceNr
                    Case 1
                        If CurrentMode = ModeEnum.RTTY Then
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset = True Then
                                MyRadio.DigiOffset = (MMVARI.get_wRxCarrier(0) + (MMVARI.get_dblRxShift(0) / 2)) / 1000
                                OldFrequency = MyRadio.Frequency + (newRXfrequency / 1000)
                            End If
                        Else

                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset = True Then
                                MyRadio.DigiOffset = (MMVARI.get_wRxCarrier(0)) / 1000
                                OldFrequency = MyRadio.Frequency + (newRXfrequency / 1000)
                            End If
                        End If

                        MainEntryWindow.SpotLocalCallFreq = OldFrequency - (newRXfrequency / 1000)
                        MyRadio.SetFrequency(OldFrequency - (newRXfrequency / 1000), True, False, False, True)
                    Case 2
                        If CurrentMode = ModeEnum.RTTY Then
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset2 = True Then
                                MyRadio.DigiOffset = (MMVARI.get_wRxCarrier(0) + (MMVARI.get_dblRxShift(0) / 2)) / 1000
                                OldFrequency = MyRadio.Frequency + (newRXfrequency / 1000)
                            End If

                        Else
                            MMVARI.set_wRxCarrier(0, Me.Alignfreq)
                            MMVARI.wTxCarrier = Me.Alignfreq
                            If DigitalMMTYIo.AutoTXOffset2 = True Then
                                MyRadio.DigiOffset = (MMVARI.get_wRxCarrier(0)) / 1000
                                OldFrequency = MyRadio.Frequency + (newRXfrequency / 1000)
                            End If
                        End If
                        SO2RWindow.SpotLocalCallFreq = OldFrequency - (newRXfrequency / 1000)
                        MyRadio.SetFrequency(OldFrequency - (newRXfrequency / 1000), True, False, False, True)
                End Select
                Select Case DigitalMMTYIo.NumberChannels
                    Case 2
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) + newRXfrequency)
                    Case 3
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) + newRXfrequency)
                        MMVARI.set_wRxCarrier(2, MMVARI.get_wRxCarrier(2) + newRXfrequency)
                    Case 4
                        MMVARI.set_wRxCarrier(1, MMVARI.get_wRxCarrier(1) + newRXfrequency)
                        MMVARI.set_wRxCarrier(2, MMVARI.get_wRxCarrier(2) + newRXfrequency)
                        MMVARI.set_wRxCarrier(3, MMVARI.get_wRxCarrier(3) + newRXfrequency)
                End Select
            End If

            ' Every path past the mode switch ends here, releasing the Align button and restoring
            ' local spotting.
            ExitLine:
            newRXfrequency = Me.Alignfreq - Shiftfreq
            Alignbtn.CtlState = False
            IsSpotAllCallsLocally = True

            Exit Sub

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Tunes the radio so a signal at TheFrequency ends up on the align carrier. The carriers are
    ''' set to the configured target first, then the dial is placed that far from TheFrequency, on
    ''' the side given by the mode group. When the interface's auto TX offset flag is on, the dial
    ''' goes straight to TheFrequency and DigiOffset is not changed. Unlike the Align button, it
    ''' reads the mode from ModeClass.RadioMode, leaves channels 1 to 3 and the Align button alone,
    ''' and has no early exit.
    ''' </summary>
    Public Sub SetaDigitalFrequency(TheFrequency As Double)


        Try

            ' Digifreq is an Integer, so a fractional setting is rounded to a whole number on
            ' assignment.
            Dim Digifreq As Integer

            Dim OldFrequency As Double
            Dim newRXfrequency As Double
            Dim NewFrequency As Double

            Dim CurrentDigitalMode As Short

            Select Case MyInterfaceNr
                Case 1
                    CurrentDigitalMode = DigitalMMTYIo.DigitalMode
                Case 2
                    CurrentDigitalMode = DigitalMMTYIo.DigitalMode2
            End Select

            IsSpotAllCallsLocally = False

            If CurrentDigitalMode = ModeEnum.RTTY Then
                Digifreq = Val(GetCYRETECSetting("DigitalMMVARIAlignFreqRTTY", CStr(2210)))
            Else
                Digifreq = Val(GetCYRETECSetting("DigitalMMVARIAlignFreqOther", CStr(1500)))
            End If

            Dim SFreq As Double

            SFreq = TheFrequency


            ' Same two mode groups as the Align button. An unlisted mode skips all tuning and only
            ' restores spotting.
            Select Case ModeClass.RadioMode(MyInterfaceNr, -1)
                Case "LSB"
                    GoTo Line101
                Case "RTTY"
                    GoTo Line101
                Case "PSK-R"
                    GoTo Line101
                Case "AFSK"
                    GoTo Line101
                Case "CW"
                    GoTo Line101

                Case "USB"
                    GoTo Line102
                Case "RTTY-R"
                    GoTo Line102
                Case "PSK"
                    GoTo Line102
                Case "AFSK-R"
                    GoTo Line102
                Case "CW-R"
                    GoTo Line102

                Case Else
                    Exit Select

            End Select
            GoTo ExitLine

            Line101:
            OldFrequency = SFreq
            newRXfrequency = Digifreq
            Select Case MyInterfaceNr
                Case 1

                    If CurrentDigitalMode = ModeEnum.RTTY Then
                        MMVARI.set_wRxCarrier(0, Digifreq)
                        MMVARI.wTxCarrier = Digifreq
                        If DigitalMMTYIo.AutoTXOffset = True Then
                            ' With auto TX offset, the dial goes to TheFrequency itself.
                            NewFrequency = OldFrequency
                        Else
                            ' For RTTY in this group, the dial sits above the signal by the
                            ' carrier plus half the shift. TheFrequency 14080.000, Digifreq 2210
                            ' and a shift of 170 give 14082.295.
                            NewFrequency = OldFrequency + (newRXfrequency + (MMVARI.get_dblRxShift(0) / 2)) / 1000
                        End If
                    Else
                        MMVARI.set_wRxCarrier(0, Digifreq)
                        MMVARI.wTxCarrier = Digifreq
                        If DigitalMMTYIo.AutoTXOffset = True Then
                            NewFrequency = OldFrequency
                        Else
                            ' Other modes add only the carrier, so 7040.000 with a 1500 carrier
                            ' gives 7041.500.
                            NewFrequency = OldFrequency + (newRXfrequency) / 1000
                        End If
                    End If

                    MainEntryWindow.SpotLocalCallFreq = NewFrequency
                    MyRadio.SetFrequency(NewFrequency, True, False, False, True)

                ' Interface 2 mirrors interface 1, using AutoTXOffset2 and the SO2R window.
                Case 2

                    If CurrentDigitalMode = ModeEnum.RTTY Then
                        MMVARI.set_wRxCarrier(0, Digifreq)
                        MMVARI.wTxCarrier = Digifreq
                        If DigitalMMTYIo.AutoTXOffset2 = True Then
                            NewFrequency = OldFrequency
                        Else
                            NewFrequency = OldFrequency + (newRXfrequency + (MMVARI.get_dblRxShift(0) / 2)) / 1000
                        End If
                    Else
                        MMVARI.set_wRxCarrier(0, Digifreq)
                        MMVARI.wTxCarrier = Digifreq
                        If DigitalMMTYIo.AutoTXOffset2 = True Then
                            NewFrequency = OldFrequency
                        Else
                            NewFrequency = OldFrequency + (newRXfrequency) / 1000
                        End If
                    End If

                    SO2RWindow.SpotLocalCallFreq = NewFrequency
                    MyRadio.SetFrequency(NewFrequency, True, False, False, True)

            End Select
            GoTo ExitLine
            ' This group subtracts instead: 14070.000 with a 1500 carrier gives 14068.500, and
            ' RTTY also subtracts half the shift.
            Line102:
            OldFrequency = SFreq
            newRXfrequency = Digifreq
            Select Case MyInterfaceNr
                Case 1
                    If CurrentDigitalMode = ModeEnum.RTTY Then
                        MMVARI.set_wRxCarrier(0, Digifreq)
                        MMVARI.wTxCarrier = Digifreq
                        If DigitalMMTYIo.AutoTXOffset = True Then
                            NewFrequency = OldFrequency
                        Else
                            NewFrequency = OldFrequency - (newRXfrequency + (MMVARI.get_dblRxShift(0) / 2)) / 1000
                        End If
                    Else
                        MMVARI.set_wRxCarrier(0, Digifreq)
                        MMVARI.wTxCarrier = Digifreq
                        If DigitalMMTYIo.AutoTXOffset = True Then
                            NewFrequency = OldFrequency
                        Else
                            NewFrequency = OldFrequency - (newRXfrequency) / 1000
                        End If
                    End If

                    MainEntryWindow.SpotLocalCallFreq = NewFrequency
                    MyRadio.SetFrequency(NewFrequency, True, False, False, True)

                Case 2

                    If CurrentDigitalMode = ModeEnum.RTTY Then
                        MMVARI.set_wRxCarrier(0, Digifreq)
                        MMVARI.wTxCarrier = Digifreq
                        If DigitalMMTYIo.AutoTXOffset2 = True Then
                            NewFrequency = OldFrequency
                        Else
                            NewFrequency = OldFrequency - (newRXfrequency + (MMVARI.get_dblRxShift(0) / 2)) / 1000
                        End If
                    Else
                        MMVARI.set_wRxCarrier(0, Digifreq)
                        MMVARI.wTxCarrier = Digifreq
                        If DigitalMMTYIo.AutoTXOffset2 = True Then
                            NewFrequency = OldFrequency
                        Else
                            NewFrequency = OldFrequency - (newRXfrequency) / 1000
                        End If
                    End If

                    SO2RWindow.SpotLocalCallFreq = NewFrequency
                    MyRadio.SetFrequency(NewFrequency, True, False, False, True)
            End Select
            ' Reached from the unlisted-mode jump, from the end of Line101, or by falling through
            ' from Line102.
            ExitLine:


            IsSpotAllCallsLocally = True

            Exit Sub
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Turns AFC on or off for the decoder channel whose number is stored in the clicked button's
    ''' Tag, then returns focus to the main window. The label turns red when AFC is on and black
    ''' when it is off. A non-numeric Tag makes Val return 0, so that click acts on channel 0.
    ''' </summary>
    Private Sub BtnAFC_OnLButtonClick(sender As Object, e As EventArgs) Handles BtnAFC0.OnLButtonClick, BtnAFC1.OnLButtonClick
        Try
            Dim AFCNr As Short

            AFCNr = CShort(Val(DirectCast(sender, AxMMVARILib.AxXMMVBtn).Tag.ToString))

            Select Case AFCNr
                Case 0
                    MMVARI.set_bAFC(AFCNr, BtnAFC0.CtlState)
                    ' AFCStatus follows channel 0 only; the other cases change the control without
                    ' updating it.
                    AFCStatus = BtnAFC0.CtlState
                    If BtnAFC0.CtlState = True Then
                        BtnAFC0.TextColor = Color.Red
                    End If
                    If BtnAFC0.CtlState = False Then
                        BtnAFC0.TextColor = Color.Black
                    End If
                Case 1
                    MMVARI.set_bAFC(AFCNr, BtnAFC1.CtlState)
                    If BtnAFC1.CtlState = True Then
                        BtnAFC1.TextColor = Color.Red
                    End If
                    If BtnAFC1.CtlState = False Then
                        BtnAFC1.TextColor = Color.Black
                    End If
                Case 2
                    MMVARI.set_bAFC(AFCNr, BtnAFC2.CtlState)
                    If BtnAFC2.CtlState = True Then
                        BtnAFC2.TextColor = Color.Red
                    End If
                    If BtnAFC2.CtlState = False Then
                        BtnAFC2.TextColor = Color.Black
                    End If
                Case 3
                    MMVARI.set_bAFC(AFCNr, BtnAFC3.CtlState)
                    If BtnAFC3.CtlState = True Then
                        BtnAFC3.TextColor = Color.Red
                    End If
                    If BtnAFC3.CtlState = False Then
                        BtnAFC3.TextColor = Color.Black
                    End If
            End Select
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the NET button's state into the decoder's bNET flag and colours the button as the AFC
    ''' buttons are coloured. The state is saved under a key ending in the interface number, such as
    ''' PSKNetState2 for interface 2, so each interface keeps its own setting.
    ''' </summary>
    Private Sub BtnNET_OnLButtonClick(sender As Object, e As EventArgs) Handles BtnNET.OnLButtonClick
        Try
            MMVARI.bNET = BtnNET.CtlState
            If BtnNET.CtlState = True Then
                BtnNET.TextColor = Color.Red
            End If
            If BtnNET.CtlState = False Then
                BtnNET.TextColor = Color.Black
            End If
            SaveCYRETECSetting("PSKNetState" & CStr(MyInterfaceNr), BtnNET.CtlState)
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Passes the TX button click to BtnTXLeftClick; sender and e are not used.
    ''' </summary>
    Public Sub BtnTX_OnLButtonClick(sender As Object, e As EventArgs)
        BtnTXLeftClick()
    End Sub
End Class
End Namespace
