' Ends a digital (RTTY) transmission on this form. Transmit state is cleared in the station, the
' MMTY I/O object and the form, and the macro buttons and transmit indicators are reset. Then,
' depending on whether this instance is interface 1 or 2, it moves keyboard focus, re-arms the
' repeat timers, may hand a dueling CQ to the other radio, and may restart the SCQ cycle. Both
' branches share module-level flags such as CTRLF1, IsFocusOther and LastMessageNumber. Each
' branch ends by telling MyRadio that transmission stopped and clearing its sending flags.
Option Strict Off
Option Explicit On

Imports AlleRel.AlleRelCommon
Imports System.Runtime.Caching
Imports FTD3XX_NET
Imports AlleRel.RadioNamespace

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

#Region "Finish RTTY Xmit"
    Sub FinishXmitOff()
        ' Length of the call sign in the focus window. It stays 0 when FocusWindowNr is neither 1
        ' nor 2, and the dueling-CQ checks below treat 0 as an empty call.
        Dim temp As Short

        Dim IsRadio1 As Boolean = True
        ' Macro buttons 24 and 25 go back to their idle colors now that sending has ended.
        Macro(24).BackColor = SystemColors.Control
        Macro(25).BackColor = ColorTranslator.FromOle(&HC000)

        ' End substitutions queued for this message are run once and then cleared, so a later
        ' finish does not run them again.
        If Len(EndSubstitutions) > 0 Then
            StringSubstitutions(EndSubstitutions)
            EndSubstitutions = ""
        End If

        ' Transmit is cleared in the station, the MMTY I/O object and this form before the focus
        ' and timer steps, so those steps run with sending already off.
        Station.SetXmit(False, "")
        DigitalMMTYIo.xmit = False
        IsSending = False

        ' Only the active radio's window gets its dots reset; a radio number other than 1 or 2
        ' leaves both windows unchanged.
        Select Case Station.ActiveRadio.RadioNr
            Case 1
                MainEntryWindow.SetDotColors(False)
            Case 2
                SO2RWindow.SetDotColors(False)
        End Select

        Select Case Station.FocusWindowNr
            Case 1
                temp = Len(MainEntryWindow.CallSign.Text)
            Case 2
                temp = Len(SO2RWindow.CallSign.Text)
        End Select

        ' MyInterfacenr picks the branch. Branch 1 drives MainEntryWindow and the Macro1/RTTY1
        ' flags, and branch 2 drives SO2RWindow and the Macro2/RTTY2 flags. Any other value skips
        ' all focus, timer and cleanup steps.
        Select Case MyInterfacenr
            Case 1
                ' While CTRLF1 is set, focus is left alone. Otherwise focus returns to the active
                ' window in two-window mode when both calls are blank and focus-other is off. With
                ' IsSo2VRadio, this happens only when the active radio matches the focus window.
                If CTRLF1 = False Then
                    If IsTwoWindow = True Then
                        If Station.ActiveWindow.Enabled = True Then
                            If Station.AreBothCallsBlank Then
                                If IsFocusOther = False Then
                                    If Station.ActiveWindow.Visible = True Then
                                        If IsSo2VRadio = False Then
                                            Station.ActiveWindow.SetFocus()
                                        Else
                                            If Station.ActiveRadio.RadioNr = Station.FocusWindowNr Then
                                                Station.ActiveWindow.SetFocus()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' With IsFocusOther, focus swaps only when the radio that sent differs from
                    ' this interface's radio. Under IsFocusOtherAlwaysSwap it swaps every time;
                    ' otherwise only while both call signs are blank.
                    If IsFocusOther = True Then
                        If IsFocusOtherAlwaysSwap = True Then
                            If SendingRadioNr <> RadioNr Then
                                MainEntryWindow.SwapFocus(True)
                            End If
                        Else
                            If Station.AreBothCallsBlank Then
                                If SendingRadioNr <> RadioNr Then
                                    MainEntryWindow.SwapFocus(True)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' CTRLF1 is cleared only when the active radio is this interface's radio;
                    ' finishing on the other radio leaves it set for the next finish.
                    If Station.ActiveRadio.RadioNr = RadioNr Then
                        CTRLF1 = False
                    End If
                End If


                ' In SO2R mode the main window's indicator and repeat timer are reset whichever
                ' radio is active; otherwise only the active radio's window is reset.
                If IsSO2R Then
                    MainEntryWindow.Reddot.ForeColor = ColorTranslator.FromOle(&HC0)
                    If IsNumeric(MainEntryWindow.RepeatTimer.Tag) = True Then
                        ' A numeric Tag gates the repeat timer: 0 or more enables it, a negative
                        ' value disables it, and a non-numeric Tag leaves Enabled as it was. For
                        ' example, Tag 32 enables the timer and Tag -1 disables it.
                        MainEntryWindow.RepeatTimer.Enabled = Val(MainEntryWindow.RepeatTimer.Tag) >= 0
                    End If
                Else
                    Select Case Station.ActiveRadio.RadioNr
                        Case 1
                            MainEntryWindow.Reddot.ForeColor = ColorTranslator.FromOle(&HC0)
                            If IsNumeric(MainEntryWindow.RepeatTimer.Tag) = True Then
                                MainEntryWindow.RepeatTimer.Enabled = Val(MainEntryWindow.RepeatTimer.Tag) >= 0
                            End If

                        Case 2
                            SO2RWindow.Reddot.ForeColor = ColorTranslator.FromOle(&HC0)
                            If IsNumeric(SO2RWindow.RepeatTimer.Tag) = True Then
                                SO2RWindow.RepeatTimer.Enabled = Val(SO2RWindow.RepeatTimer.Tag) >= 0
                            End If
                    End Select
                End If


                ' The next CQ is handed to the other radio only when dueling is on and not
                ' suppressed, the focus window's call is empty, and the last message was the CQ
                ' button. The user must also not have swapped focus during sending. And is not
                ' short-circuiting, so every operand is evaluated.
                If IsDuelingCQs = True And IsDontStartAnotherCQ = False And temp = 0 Then
                    If LastMessageNumber = CQButton Then
                        If DigitalMMTYIo.DigitalUserSwappedFocus = False Then
                            ' Only SO2R mode alternates. With radio 1 active, the right radio
                            ' becomes active and SO2RWindow's repeat timer is armed. With any
                            ' other radio active, the left radio becomes active and
                            ' MainEntryWindow's timer is armed.
                            If IsSO2R Then
                                If Station.ActiveRadio.RadioNr = 1 Then
                                    Station.rightRadio.MakeActiveRadio()
                                    MainEntryWindow.SetFocus()
                                    If IsSO2R = False Then
                                        Application.DoEvents()
                                        sSleep(350)
                                        Application.DoEvents()
                                    End If
                                    ' The newly active radio's interface number is passed on.
                                    ' DoEvents lets pending window messages run before the timer
                                    ' is armed.
                                    DigitalLoggerIf.DIO_InterfaceVariable(2)
                                    Application.DoEvents()
                                    SO2RWindow.RepeatMode.Visible = IsDuelingCQs
                                    SO2RWindow.RepeatMode.Text = "D"
                                    ' A non-negative Tag keeps this timer enabled by the Tag check
                                    ' on later finishes; DuelingCQTime sets how long until it
                                    ' fires.
                                    SO2RWindow.RepeatTimer.Tag = &H20
                                    SO2RWindow.RepeatTimer.Interval = DuelingCQTime
                                    SO2RWindow.RepeatTimer.Enabled = True
                                Else
                                    Station.leftRadio.MakeActiveRadio()
                                    SO2RWindow.SetFocus()
                                    If IsSO2R = False Then
                                        Application.DoEvents()
                                        sSleep(350)
                                        Application.DoEvents()
                                    End If
                                    DigitalLoggerIf.DIO_InterfaceVariable(1)
                                    Application.DoEvents()
                                    MainEntryWindow.RepeatMode.Visible = IsDuelingCQs
                                    MainEntryWindow.RepeatMode.Text = "D"
                                    MainEntryWindow.RepeatTimer.Tag = &H40
                                    MainEntryWindow.RepeatTimer.Interval = DuelingCQTime
                                    MainEntryWindow.RepeatTimer.Enabled = True
                                End If
                            End If
                        End If
                    End If
                End If

                ' SCQStart runs when SCQ is on unless all three of these hold: SO2R mode, a
                ' LastOneWins single-transmitter lockout, and the other radio not receiving. For
                ' example, with SO2R, LastOneWins and OtherRadio.isRX False, the cycle is not
                ' restarted here.
                If SCQ = False OrElse IsSO2R = False OrElse SingleTxLockout <> SingleTxLockoutType.LastOneWins OrElse OtherRadio.isRX = True Then
                    If SCQ Then
                        SCQStart() 'restart the cycle
                    End If
                End If
                ' In the final cleanup the macro-1 click flag is cleared, MyRadio is told
                ' transmission stopped, and the sending flags are dropped.
                Macro1Clicked = False
                MyRadio.DigitalXmitStopped_Renamed()
                RTTYIsSending = False
                RTTY1isSending = False
            ' Branch 2 repeats branch 1's focus and dueling-CQ steps, with three differences: it
            ' swaps focus through SO2RWindow, it leaves the red dot alone, and it picks the repeat
            ' timer by IsTwoWindow rather than by the active radio.
            Case 2
                If CTRLF1 = False Then
                    If IsTwoWindow = True Then
                        If Station.ActiveWindow.Enabled = True Then
                            If Station.AreBothCallsBlank Then
                                If IsFocusOther = False Then
                                    If Station.ActiveWindow.Visible = True Then
                                        If IsSo2VRadio = False Then
                                            Station.ActiveWindow.SetFocus()
                                        Else
                                            If Station.ActiveRadio.RadioNr = Station.FocusWindowNr Then
                                                Station.ActiveWindow.SetFocus()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If IsFocusOther = True Then
                        If IsFocusOtherAlwaysSwap = True Then
                            If SendingRadioNr <> RadioNr Then
                                SO2RWindow.SwapFocus(True)
                            End If
                        Else
                            If Station.AreBothCallsBlank Then
                                If SendingRadioNr <> RadioNr Then
                                    SO2RWindow.SwapFocus(True)
                                End If
                            End If
                        End If
                    End If
                Else
                    If Station.ActiveRadio.RadioNr = RadioNr Then
                        CTRLF1 = False
                    End If
                End If

                ' The window is chosen by IsTwoWindow and checked for Nothing before its Tag is
                ' read. The same Tag rule applies: 0 or more enables, negative disables,
                ' non-numeric leaves it unchanged.
                If IsTwoWindow Then
                    If SO2RWindow IsNot Nothing Then
                        If IsNumeric(SO2RWindow.RepeatTimer.Tag) = True Then
                            SO2RWindow.RepeatTimer.Enabled = Val(SO2RWindow.RepeatTimer.Tag) >= 0
                        End If
                    End If
                Else
                    If MainEntryWindow IsNot Nothing Then
                        If IsNumeric(MainEntryWindow.RepeatTimer.Tag) = True Then
                            MainEntryWindow.RepeatTimer.Enabled = Val(MainEntryWindow.RepeatTimer.Tag) >= 0
                        End If
                    End If
                End If

                ' This dueling-CQ hand-off matches branch 1's, so a change to one copy needs the
                ' same change in the other.
                If IsDuelingCQs = True And IsDontStartAnotherCQ = False And temp = 0 Then
                    If LastMessageNumber = CQButton Then
                        If DigitalMMTYIo.DigitalUserSwappedFocus = False Then
                            If IsSO2R Then
                                If Station.ActiveRadio.RadioNr = 1 Then
                                    Station.rightRadio.MakeActiveRadio()
                                    MainEntryWindow.SetFocus()
                                    If IsSO2R = False Then
                                        Application.DoEvents()
                                        sSleep(350)
                                        Application.DoEvents()
                                    End If
                                    DigitalLoggerIf.DIO_InterfaceVariable(2)
                                    Application.DoEvents()
                                    SO2RWindow.RepeatMode.Visible = IsDuelingCQs
                                    SO2RWindow.RepeatMode.Text = "D"
                                    SO2RWindow.RepeatTimer.Tag = &H20
                                    SO2RWindow.RepeatTimer.Interval = DuelingCQTime
                                    SO2RWindow.RepeatTimer.Enabled = True
                                Else
                                    Station.leftRadio.MakeActiveRadio()
                                    SO2RWindow.SetFocus()
                                    If IsSO2R = False Then
                                        Application.DoEvents()
                                        sSleep(350)
                                        Application.DoEvents()
                                    End If
                                    DigitalLoggerIf.DIO_InterfaceVariable(1)
                                    Application.DoEvents()
                                    MainEntryWindow.RepeatMode.Visible = IsDuelingCQs
                                    MainEntryWindow.RepeatMode.Text = "D"
                                    MainEntryWindow.RepeatTimer.Tag = &H40
                                    MainEntryWindow.RepeatTimer.Interval = DuelingCQTime
                                    MainEntryWindow.RepeatTimer.Enabled = True
                                End If
                            End If
                        End If
                    End If
                End If

                ' Unlike branch 1, MyRadio is notified of the stop before the SCQ check, so
                ' SCQStart runs after the radio has been told.
                Macro2Clicked = False
                MyRadio.DigitalXmitStopped_Renamed()
                If SCQ = False OrElse IsSO2R = False OrElse SingleTxLockout <> SingleTxLockoutType.LastOneWins OrElse OtherRadio.isRX = True Then
                    If SCQ Then
                        SCQStart() ' One CQ cycle is done...start another
                    End If
                End If
                ' Both the shared RTTYIsSending flag and this interface's own RTTY2isSending flag
                ' are cleared last.
                RTTYIsSending = False
                RTTY2isSending = False
        End Select

    End Sub
#End Region

End Class
End Namespace
