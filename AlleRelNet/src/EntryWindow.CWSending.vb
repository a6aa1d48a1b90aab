Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports AlleRel.Net.Localization
Imports System.Management
Imports AlleRel.Net.FileFormats

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits AlleRel.Net.CYRETECBaseForm

#Region "Declares"

    Public Shadows RadioNr As Short

#End Region

#Region "CW Sending"

    Public Sub SendCW(ByRef aString As String, ByRef Index As Short, ByRef msg As String)

        Try

            ' Returns silently until Winkey setup finishes. The error flags are left untouched.
            If Station.ActiveRadio.IsWinKey AndAlso Not CW.IsWinkeyInitComplete Then
                Return
            End If

            ' Cleared here because both flags are tested after the substitution below. A value
            ' left from an earlier key press would otherwise trigger recovery or discard.
            IsMacroLoggingError = False
            IsSOCallStackError = False

            ' Snapshot taken before macro expansion. The recovery path compares the keyer's sent
            ' call against this value.
            Dim callsignatsendtime As String = ct.CallSign

            ' Do nothing on an empty string
            If Len(aString) = 0 Then Exit Sub

            Dim tempstring As String

            ' Radio 1 keeps the current active radio unless none is set. Any other RadioNr always
            ' switches to the right radio.
            If RadioNr = 1 Then
                If IsNotObject(Station.ActiveRadio) Then
                    Station.ActiveRadio = Station.leftRadio
                End If
            Else
                Station.ActiveRadio = Station.rightRadio
            End If

            ' A lone "!" has nothing to send when both the entry box and this radio's last logged
            ' call are empty.
            If Len(CallSign.Text) = 0 AndAlso Len(LastContactLogged(Station.ActiveRadio.RadioNr).CallSign) = 0 AndAlso Trim$(aString) = "!" Then Exit Sub

            tempstring = aString

            If Station.ActiveRadio.IsWinKey Then
                CW.CWPort.IsWinkeyRTTYEnabled = False
                tempstring = Replace(tempstring, "~", "|||")
            End If

            sendingQTCcorrectedcall = False
            ' The corrected call is prefixed only when running and idle, and only for TU, an exact
            ' "QTC?" (case-sensitive), or text containing {LOGTHEN (case-insensitive). It is added
            ' when the call the keyer last sent differs from the entry call.
            If IsSendCorrectedCall AndAlso RunBox.CheckState = CheckState.Checked AndAlso Not IsSending Then
                If (Index = TUButton Or aString = "QTC?") Or InStr(1, tempstring, "{LOGTHEN", vbTextCompare) Then
                    If CW.CWPort.CallSent <> ct.CallSign Then
                        tempstring = ResendString(ct.CallSent, ct.CallSign) & " " & tempstring
                        If QTCMode = "RQTC" Then
                            sendingQTCcorrectedcall = True
                        End If
                    End If
                End If
            End If
            LastCallSent = ct.CallSign
            Select Case Station.CurrentContest.Name
                Case "LZOPEN", "LZFIELD60", "LZDOMESTIC", "LZBALCHIK", "MOROZ", "RUSFIELD"
                    ConvSaveLastExch(tempstring)
            End Select
            If UserDefContest.CUsesLASTEXCHmacro Then
                ConvSaveLastExch(tempstring)
            End If
            ' With a call in the box, {GRIDSQUARE} becomes the last contact's suffix and is
            ' remembered. With an empty box the remembered value is reused, so a repeat sends the
            ' same exchange.
            If InStr(UserDefContest.CDefaultcontestexchange, "LastCallSuff") > 0 Then
                If CallSign.Text <> "" Then
                    tempstring = Replace(tempstring, "{GRIDSQUARE}", GetLastCallSuff(LastContact.CallSign), 1, -1, 1)
                    LastSentExch = GetLastCallSuff(LastContact.CallSign)
                Else
                    tempstring = Replace(tempstring, "{GRIDSQUARE}", LastSentExch, 1, -1, 1)
                End If
            End If

            tempstring =
            StringSubstitutions(tempstring, SendBtn(0).Tag, SendBtn(1).Tag, SendBtn(2).Tag, SendBtn(3).Tag,
                                SendBtn(4).Tag, SendBtn(5).Tag, SendBtn(6).Tag, SendBtn(7).Tag,
                                SendBtn(8).Tag, SendBtn(9).Tag, SendBtn(10).Tag, SendBtn(11).Tag, False, RadioNr, 0)
            ' Recovery path. A call-stack error replaces the whole message with the TU button
            ' text, prefixed with the corrected call if the keyer sent a different call than the
            ' one captured at entry, and expands it again. A macro logging error is checked
            ' afterwards and still discards everything, even after that recovery.
            If IsMacroLoggingError = True Or IsSOCallStackError = True Then
                If IsSOCallStackError = True AndAlso Len(tempstring) > 0 Then
                    ' restore the tweaked string
                    If IsSendCorrectedCall Then
                        If CW.CWPort.CallSent <> callsignatsendtime Then
                            tempstring = ResendString(ct.CallSent, callsignatsendtime) & " " & SendBtn(TUButton).Tag
                        Else
                            tempstring = SendBtn(TUButton).Tag
                        End If
                    Else
                        tempstring = SendBtn(TUButton).Tag
                    End If
                    ' Do the string substitutions on the tweaked string
                    tempstring =
                        StringSubstitutions(tempstring, SendBtn(0).Tag, SendBtn(1).Tag, SendBtn(2).Tag, SendBtn(3).Tag,
                                            SendBtn(4).Tag, SendBtn(5).Tag, SendBtn(6).Tag, SendBtn(7).Tag,
                                            SendBtn(8).Tag, SendBtn(9).Tag, SendBtn(10).Tag, SendBtn(11).Tag, False,
                                            RadioNr, 0)
                    IsSOCallStackError = False
                End If
                If IsMacroLoggingError = True Then
                    ' reset the error condition so we donnt end up in la-la land
                    tempstring = ""
                    IsMacroLoggingError = False
                    Return  ' not going to send any CW
                End If
            End If

            ' {MESSAGE} text goes to the multi-op link instead of the keyer.
            If InStr(1, tempstring, "{MESSAGE}", vbTextCompare) > 0 Then
                SendMessage(tempstring)
                Exit Sub
            End If

            ' While keying in QSO mode, the raw aString is queued rather than the expanded
            ' tempstring. Queued entries are joined by one space, and only non-Winkey queues get a
            ' leading space.
            If IsSending And QTCMode = "QSO" Then
                If Len(tempstring) > 0 Then
                    If Len(StackedCW) > 0 Then
                        StackedCW = StackedCW & " " & aString
                    Else
                        'Stacked CW should 'start' with a space.
                        'only winkey inserts a space for us. so add
                        If Not IsWinKey Then
                            StackedCW = " " & StackedCW & aString
                        Else
                            'but if it's winkey, and some other winkey macro's are
                            'still outputting, trailing cw is queued in the buffer.
                            'so it's necessary to let it complete its output before
                            'sending the QSO string from others.
                            StackedCW = StackedCW & aString
                        End If
                    End If
                End If
                Exit Sub
            End If

            ' In RQTC mode while sending, only the TU key is queued. Any other key falls through
            ' and is dropped by the IsSending check further down.
            If QTCMode = "RQTC" Then
                If IsSending Then
                    If Index = TUButton Then
                        If Len(tempstring) > 0 Then
                            If Len(StackedCW) > 0 Then
                                StackedCW = StackedCW & " " & aString
                            Else
                                'Stacked CW should 'start' with a space.
                                'only winkey inserts a space for us. so add
                                If Not IsWinKey Then
                                    StackedCW = " " & StackedCW & aString
                                Else
                                    'but if it's winkey, and some other winkey macro's are
                                    'still outputting, trailing cw is queued in the buffer.
                                    'so it's necessary to let it complete its output before
                                    'sending the QSO string from others.
                                    StackedCW = StackedCW & aString
                                End If
                            End If
                        End If
                        Exit Sub
                    End If
                End If
            End If

            If Len(CallSign.Text) > 0 Then
                ' of there is a callsign in the box always pass
                ' it to the CW module as a qso partner so that
                ' when we later send {MYCALL} we dont' inadvertently
                ' send the call of a station we just logged.
                If ReservedQSONumber(RadioNr) = 0 Then
                    SetSerialNumber()
                End If
                CW.CWPort.SetCWControlString(Station.MyCall, Station.ActiveContact.CallSign,
                                             Station.ActiveRadio.CWSpeed, ReservedQSONumber(RadioNr), False, Nothing)
            Else
                ' of there is no callsign in the box, then
                ' We will only pass the qso partner call to
                ' the cwmodule if we are not starting a new
                ' qso, but instead reediting the last on.
                ' {MYCALL} and {HISCALL} macro will only be
                ' expanded to the partners calls in this case.

                If Index = MyCallButton Then
                    ' The callsign box is filled only when the call isn't shown as a dupe and
                    ' differs from the stack display. If the CW window isn't visible, focus
                    ' returns here.
                    If CalFrame.ForeColor <> AppStyler.DupeColor Then
                        If CalFrame.Text <> Station.Stack.DisplayCall() Then
                            CallSign.Text = CallOrSpot()
                            If Not IsVisible("CWWindow") Then
                                CW.CWPort.IsCWWindowOpen = False
                                Activate()
                            End If
                        End If
                    End If
                End If

                CW.CWPort.SetCWControlString(Station.MyCall, LastContactLogged(Station.ActiveRadio.RadioNr).CallSign,
                                             Station.ActiveRadio.CWSpeed, LastContactLogged(Station.ActiveRadio.RadioNr).SentNR, False, Nothing)
            End If

            ' Nothing to key, so transmit is not set. With SO2R repeat toggling, StoppedSending is
            ' still raised even though nothing went out.
            If Len(tempstring) = 0 Then
                ' If we have cw to send then set transmitting
                ' If not, then we do not want to send TR yet.
                ' So the delay from NR is still set properly.

                If RepeatShort Then
                    If IsSO2R Then
                        If IsCTRLFx_Toggle Then
                            CW.CWPort.RaiseStoppedSending()
                        End If
                    End If
                End If
                Exit Sub
            End If

            ' Whitespace-only text still expands EndSubstitutions before leaving.
            If Trim$(tempstring) = "" Then
                If Len(EndSubstitutions) > 0 Then
                    EndSubstitutions =
                        StringSubstitutions(EndSubstitutions, SendBtn(0).Tag, SendBtn(1).Tag, SendBtn(2).Tag,
                                            SendBtn(3).Tag, SendBtn(4).Tag, SendBtn(5).Tag, SendBtn(6).Tag,
                                            SendBtn(7).Tag, SendBtn(8).Tag, SendBtn(9).Tag, SendBtn(10).Tag,
                                            SendBtn(11).Tag, False, RadioNr, 0)
                End If
            End If

            If Trim$(tempstring) = "" Then Exit Sub

            ' Without a CW port, plain text is reported as a configuration error. Text that still
            ' holds a brace continues on.
            If ActiveRadio.CWPortSelection = 0 AndAlso InStr(1, tempstring, "{", vbTextCompare) = 0 Then
                aNIMB.Title.Text = Me("USERCONFIGERR")
                NIMBAppendTextInvoke(Me("NOCWPORT2") & vbCrLf & tempstring & vbCrLf, ForeColor, True)
                Exit Sub
            End If

            CW.CWPort.IsWinKey = Station.ActiveRadio.IsWinKey
            IsWinKey = Station.ActiveRadio.IsWinKey

            With CW.CWPort

                .CWPort = ActiveRadio.CWPortSelection
                .SetCWport(CYRETECPorts.CWPortFor(RadioNr).PortNumber)
                .CWPortAddress = CYRETECPorts.CWAdjPortAddress(RadioNr)
                ' Weight is a percentage, so 50 becomes 0.5.
                .Weight = CWWeight / 100

                If Not IsSending Then ' (the no radio case with more than one instance)
                    If InStr(1, tempstring, "{LOG}", vbTextCompare) = 0 _
                    And InStr(1, tempstring, "{FORCELOG", vbTextCompare) = 0 Then
                        IsSending = True ' We are sending CW
                        ' Update the CW to send status window
                        CWSound.CWToSend = tempstring
                        Station.SetXmit(True, msg)
                        CW.SetCWToSend(tempstring)
                        .sendstr(tempstring, "CW", ActiveRadio.PTTDelay)
                    Else
                        ' Nothing is sent or logged when this radio is the one being re-edited.
                        ' {FORCELOG matches both {FORCELOG} and {FORCELOGNOTE}. Tokens are
                        ' stripped and the remaining text is keyed before LogContact runs. The
                        ' note editor opens before logging.
                        If Not ReEditRadioNr = RadioNr Then
                            Dim ForceLog As Boolean = False
                            Dim ForceLogNote As Boolean = False
                            If Not InStr(1, tempstring, "{FORCELOG}", vbTextCompare) = 0 Then
                                ForceLog = True
                            End If
                            If Not InStr(1, tempstring, "{FORCELOGNOTE}", vbTextCompare) = 0 Then
                                ForceLogNote = True
                            End If
                            tempstring = Replace(tempstring, "{LOG}", "", 1, -1, 1)
                            If ForceLog Then
                                tempstring = Replace(tempstring, "{FORCELOG}", "", 1, -1, 1)
                            End If
                            If ForceLogNote Then
                                tempstring = Replace(tempstring, "{FORCELOGNOTE}", "", 1, -1, 1)
                            End If
                            If Len(tempstring) <> 0 Then
                                CWSound.CWToSend = tempstring
                                IsSending = True ' We are sending CW
                                Station.SetXmit(True, msg)
                                CW.SetCWToSend(tempstring)
                                .sendstr(tempstring, "CW", ActiveRadio.PTTDelay)
                            End If
                            If ForceLogNote Then
                                If Len(ct.Comment) = 0 Then
                                    ct.Comment = "Forced logging with macro"
                                End If
                                mnu_EditNote_Click(mnu_EditNote, New EventArgs())
                                LogContact(True, True)
                            Else
                                If ForceLog Then
                                    If Len(ct.Comment) = 0 Then
                                        ct.Comment = "Forced logging with macro"
                                    End If
                                End If
                                LogContact(ForceLog, True)
                            End If
                        End If
                    End If
                Else
                    ' Already keying and not queued above, so this key is ignored.
                    Exit Sub
                End If
            End With

            ' ct.CallSent is updated only when the expanded text still holds "!" or the entry call
            ' followed by a space.
            If InStr(tempstring, "!", vbBinaryCompare) > 0 _
               OrElse InStr(tempstring, CallSign.Text & " ", vbBinaryCompare) > 0 Then
                ct.CallSent = ct.CallSign
            End If

        Catch ex As Exception
            MsgBox(Me("CWSENRERRP1"), MsgBoxStyle.Critical, Me("CWSENDERRP2"))
        End Try

    End Sub

    ''' <summary>
    ''' Strips {MESSAGE} case-insensitively. The text is dropped when no multi-op manager exists.
    ''' </summary>
    Private Sub SendMessage(ByRef aString As String)
        Dim NewString As String

        NewString = Replace(aString, "{MESSAGE}", "", 1, -1, 1)
        If Not IsNotObject(MultiOpMgr) Then
            MultiOpMgr.SendMessage(NewString, False)
        End If

    End Sub

#End Region
End Class
End Namespace
