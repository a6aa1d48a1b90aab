' Parses CAT replies from the radio and updates the interface's state: frequencies, RIT/XIT,
' split, VFO selection, gains, receive modes and operating mode. InterpretKenwoodResponse takes a
' reply as text, while InterpretK3Response takes it as a byte array and reads fixed byte offsets.
' Each reply is routed by its first two characters. Replies with no matching case are passed on
' through the UnknownResponse event. Mode changes raise RaiseModeChange only when the new mode
' differs from the stored one. Both methods log any exception with the formatted input and then
' pass it to HandleCatError.
Imports CYRETECExchange
Imports System.Math

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' Handles one reply given as a string, with the two-letter command first and its parameters
    ''' after it. Each case writes its result straight into the shared interface properties.
    ''' </summary>
    Public Sub InterpretKenwoodResponse(ByRef aStr As Object)
        Dim DataString As String
        Dim RITXIT As String
        Dim Freq As Double
        Dim Mode As String
        ' Static, so its value survives across calls. A "DA" reply sets it, and every later "IF"
        ' reply is interpreted with the last value received.
        Static RIT_XITIsDifferential As Boolean = False
        ' Raising the mode event only after the OM block finishes means it fires at most once per
        ' reply.
        Dim ModeChanged As Boolean = False

        Try
            ' The Object is converted to a String here. A value that cannot be converted throws
            ' and ends in the Catch block.
            DataString = aStr

            RITXIT = Mid(DataString, 1, 2)
            Select Case RITXIT

                Case Is = "IF"
                    ' Decoding IF is delegated, together with the stored DA flag, because the
                    ' meaning of its RIT/XIT field depends on that flag.
                    KenwoodIFResponse(DataString, RIT_XITIsDifferential)

                Case Is = "DA"
                    RIT_XITIsDifferential = (Mid(DataString, 3, 1) = "1")
                    Exit Select

                Case Is = "FA"
                    ' A one-shot suppression flag. The first FA after it is set is thrown away
                    ' unread and the flag is cleared, so only one poll result is skipped.
                    If IgnoreNextPollVFOA = True Then
                        IgnoreNextPollVFOA = False
                        Exit Sub
                    End If
                    ' Eleven digits starting at character 3, divided by 1000. For example,
                    ' "FA00014025000" gives 14025000 / 1000 = 14025.
                    Freq = Val(Mid(DataString, 3, 11)) / 1000
                    ' The transverter and digital offsets are added before confirmation, so the
                    ' check and the stored value both use the displayed frequency, not the raw
                    ' radio frequency.
                    If IsConfirmedVFOAFrequency(Freq + TrvrOffset + DigiOffset) Then
                        VFOAFrequency = Freq + TrvrOffset + DigiOffset
                        ' A confirmed VFO A frequency also clears the timeout state for this
                        ' radio. Unconfirmed values leave it unchanged.
                        IsRadioTimeout(RadioNr, False, False)
                    End If
                    Exit Select

                Case Is = "FB"
                    If IgnoreNextPollVFOB = True Then
                        IgnoreNextPollVFOB = False
                        Exit Sub
                    End If
                    Freq = Val(Mid(DataString, 3, 11)) / 1000
                    ' Unlike FA, VFO B is stored without a confirmation step, and it is stored
                    ' before the swap-window test. The frequency is therefore updated even when
                    ' the SO2V check is skipped.
                    VFOBFrequency = Freq + TrvrOffset + DigiOffset
                    ' This check added because Poll VFOB was occurring when
                    ' VFO's were being switched on K3 resulting in Swapping 
                    ' twice, which swapped VFOA back to the old VFOA!
                    '
                    If AlleRelCommon.TimeGetTime() <= IgnoreSwapsUntil Then
                        Exit Select
                    End If

                    ' Reached only once the time stored in IgnoreSwapsUntil has passed.
                    So2vVfoCheck()
                    Exit Select

                Case Is = "FR"
                    ' Only "0" selects VFO A. Any other digit, including an unexpected one, clears
                    ' IsVFOA.
                    IsVFOA = (Mid(DataString, 3, 1) = "0")
                    If Mid(DataString, 3, 1) = "3" Then
                        ' A reply of "3" makes the radio switch back to VFO A, and IsVFOA is set
                        ' true right away without waiting for a new FR reply.
                        Output("FR0;")
                        IsVFOA = True
                    End If
                    Exit Select

                Case Is = "AG"
                    If Port.RadioType = RadioType.Kenwood_TS590SG Then
                        ' The TS-590SG reports the three gain digits starting at character 3. All
                        ' other Kenwood types are read from character 4.
                        AFGain = Mid(DataString, 3, 3)
                    Else
                        AFGain = Mid(DataString, 4, 3)
                    End If
                    Exit Select

                Case Is = "TB"
                    IsSplit = (Mid(DataString, 3, 1) = "1")
                    Exit Select

                Case Is = "RF"
                    ' The magnitude is four digits starting at character 4, and character 3
                    ' carries the sign. For example, "RF10500" gives 0500 / 1000 = 0.5, and the
                    ' sign digit "1" makes it -0.5.
                    RITFrequency = Val(Mid(DataString, 4, 4)) / 1000
                    If Mid(DataString, 3, 1) = "1" Then
                        RITFrequency = RITFrequency * -1
                    End If
                    Exit Select

                Case Is = "RT"
                    IsRITOn = (Mid(DataString, 3, 1) = "1")
                    Exit Select

                Case Is = "TR"
                    IsDiversity = (Mid(DataString, 3, 1) = "1")
                    Exit Select

                Case Is = "SB"
                    IsDualReceive = (Mid(DataString, 3, 1) = "1")
                    Exit Select

                Case Is = "OM"
                    ' The mode code is the fourth character. Several codes map to the same AFSK
                    ' names, and any unlisted code, such as "8", leaves Mode empty.
                    Select Case Mid(DataString, 4, 1)
                        Case Is = "1"
                            Mode = "LSB"

                        Case Is = "2"
                            Mode = "USB"

                        Case Is = "3"
                            Mode = "CW"

                        Case Is = "4"
                            Mode = "FM"

                        Case Is = "5"
                            Mode = "AM"

                        Case Is = "6"
                            Mode = "RTTY"

                        Case Is = "7"
                            Mode = "CW-R"

                        Case Is = "9"
                            Mode = "RTTY-R"

                        Case Is = "A"
                            Mode = "PSK"

                        Case Is = "B"
                            Mode = "PSK-R"

                        Case Is = "C", "G", "K"
                            Mode = "AFSK"


                        Case Is = "D", "H", "L"
                            Mode = "AFSK-R"

                        Case Else
                            Mode = ""
                    End Select

                    ' The third character picks the receiver. "0" is applied unless the interface
                    ' is type 3 (the second receiver), and "1" is applied only for type 3, so each setup
                    ' follows one receiver.
                    If Mid(DataString, 3, 1) = "0" Then
                        ' An unrecognised code still stores the empty string here, and that counts
                        ' as a mode change if the previous mode was not empty.
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then
                            If Me.Mode <> Mode Then
                                ModeChanged = True
                            End If
                            Me.Mode = Mode
                        End If
                    Else
                        If Mid(DataString, 3, 1) = "1" Then
                            If RadioInterfaceType = RadioCodes.kVFORadio Then
                                If Me.Mode <> Mode Then
                                    ModeChanged = True
                                End If
                                Me.Mode = Mode
                            End If
                        End If
                    End If

                    If ModeChanged = True Then RaiseModeChange()
                    Exit Select

                Case Else
                    ' Any command not listed above, including well-formed ones this class does not
                    ' use, is passed to listeners unchanged.
                    RaiseEvent UnknownResponse(DataString)
            End Select

        Catch ex As Exception
            LogError("InterpretKenwoodResponse - ErrRtn: " & FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles one reply given as raw bytes. Characters are compared by their ASCII codes (49 =
    ''' "1", 36 = "$"), and each case checks the length itself before reading its fixed offsets.
    ''' </summary>
    Public Sub InterpretK3Response(ByRef aStr As Object)

        Dim RITXIT As String = ""
        Dim DataString() As Byte
        Dim Freq As Double
        Dim Mode, dataStr As String
        Dim vfoBMuted As Boolean
        ' Static, so the submode read from the last IF reply is kept. A later MD$ reply uses it to
        ' tell the data-mode variants apart.
        Static K3SubModeValue As Short

        ' The mode is captured before any parsing, so the IF and MD cases can compare against it
        ' and raise RaiseModeChange only on a real change.
        Mode = Me.Mode
        Try
            DataString = aStr
            ' A reply with fewer than three bytes has no parameters and is dropped without raising
            ' UnknownResponse.
            If UBound(DataString) < 2 Then Exit Sub

            RITXIT = Chr(DataString(0)) & Chr(DataString(1))
            Select Case RITXIT
                Case Is = "MI"
                    ' Set to -1 before the length check, so a MI reply that is too short leaves
                    ' MicSelection at -1 rather than at the previous value.
                    MicSelection = -1
                    If UBound(DataString) < 3 Then Exit Sub
                    MicSelection = (Val(Chr(DataString(2))))
                    Exit Select

                Case Is = "DV"
                    If UBound(DataString) < 3 Then Exit Sub
                    IsDiversity = (DataString(2) = 49) ' "1"
                    Exit Select

                Case Is = "IF"
                    ' At least 38 bytes are needed, because the highest offset read below is 34.
                    ' Bytes 18 to 22 hold RIT, 23 RIT on, 24 XIT on, 28 transmit, 29 mode, 32 sub
                    ' receiver mute and 34 submode.
                    If UBound(DataString) < 37 Then Exit Sub
                    ' The submode digit is shifted up by one, so a reported "0" is stored as 1.
                    ' Val of a non-digit gives 0, which is stored as 1.
                    K3SubModeValue = Val(Chr(DataString(34))) + 1
                    ' Any IF reply long enough to parse counts as proof that the radio is
                    ' responding.
                    IsRadioTimeout(RadioNr, False, False)
                    ' Five characters are joined and scaled by 1000. For example, "+0500" gives
                    ' 500 / 1000 = 0.5.
                    RITFrequency = Val(Chr(DataString(18)) & Chr(DataString(19)) & Chr(DataString(20)) & Chr(DataString(21)) & Chr(DataString(22))) / 1000
                    If DataString(23) = 49 Then ' "1"
                        IsRITOn = True
                    Else
                        IsRITOn = False
                    End If
                    If DataString(24) = 49 Then ' "1"
                        IsXITOn = True
                    Else
                        IsXITOn = False
                    End If
                    If DataString(28) = 49 Then ' "1"
                        RadioReportedTxState = True
                    Else
                        RadioReportedTxState = False
                    End If
                    vfoBMuted = DataString(32) = 49    'DataString(32) = 49 IS Muted "1"

                    ' Without SO2V, split simply follows the sub-receiver mute flag and VFO A is
                    ' always treated as selected.
                    If IsSO2V = False = True Then
                        IsSplit = DataString(32) = 49    'DataString(32) = 49 IS Muted "1"
                        IsVFOA = True
                    Else
                        ' With SO2V, the result depends on diversity, dual receive, the focused
                        ' window and which radio is active. In the final branch, when the focus is
                        ' not window 1 and radio 1 is active, IsSplit and IsVFOA are left
                        ' unchanged.
                        If IsDiversity Then
                            If vfoBMuted = True Then
                                IsSplit = True
                                IsVFOA = True
                            Else
                                IsSplit = False
                                IsVFOA = True
                            End If
                        ElseIf IsDualReceive Then
                            If vfoBMuted = True Then
                                If Station.FocusWindowNr = 1 Then
                                    If Station.ActiveRadio.RadioNr = 1 Then
                                        IsSplit = True
                                        IsVFOA = True
                                    Else
                                        IsSplit = False
                                        IsVFOA = True
                                    End If
                                Else
                                    IsSplit = False
                                    IsVFOA = False
                                End If
                            Else
                                If Station.FocusWindowNr = 1 Then
                                    IsSplit = False
                                    IsVFOA = True
                                Else
                                    If Station.ActiveRadio.RadioNr = 1 Then
                                        IsSplit = False
                                        IsVFOA = False
                                    Else
                                        IsSplit = True
                                        IsVFOA = False
                                    End If
                                End If
                            End If
                        Else
                            If vfoBMuted = True Then
                                If Station.FocusWindowNr = 1 Then
                                    IsSplit = True
                                    IsVFOA = True
                                Else
                                    If Station.ActiveRadio.RadioNr <> 1 Then
                                        IsSplit = False
                                        IsVFOA = False
                                    End If
                                End If
                            Else
                                If Station.FocusWindowNr = 1 Then
                                    IsSplit = False
                                    IsVFOA = True
                                Else
                                    If Station.ActiveRadio.RadioNr <> 1 Then
                                        IsSplit = True
                                        IsVFOA = False
                                    End If
                                End If

                            End If
                        End If
                    End If
                    ' With interface type 3 the mode and SDR offset are not taken from IF. They come
                    ' only from MD$ replies, which are handled below.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Select

                    ' Each recognised mode code also sets SDRModeOffset. An unlisted code changes
                    ' neither the mode nor the offset.
                    Select Case DataString(29)
                        Case Is = 49 '"1"
                            Me.Mode = "LSB"
                            SDRModeOffset = -3.6
                        Case Is = 50 '"2"
                            Me.Mode = "USB"
                            SDRModeOffset = 0
                        Case Is = 51 '"3"
                            Me.Mode = "CW"
                            SDRModeOffset = 0
                        Case Is = 52 '"4"
                            Me.Mode = "FM"
                            SDRModeOffset = 0
                        Case Is = 53 '"5"
                            Me.Mode = "AM"
                            SDRModeOffset = -0.83

                        Case Is = 54 And K3SubModeValue = 1 '"6" Data Data-L A
                            Me.Mode = "PSK"
                            SDRModeOffset = -0.39

                        Case Is = 54 And K3SubModeValue = 2 '"6" Data Data-L A
                            Me.Mode = "AFSK"
                            SDRModeOffset = -0.185

                        Case Is = 54 And K3SubModeValue = 3 '"6" Data Data-L A
                            Me.Mode = "RTTY"
                            SDRModeOffset = -0.185

                        Case Is = 54 And K3SubModeValue = 4 '"6" Data Data-L A
                            Me.Mode = "PSK"
                            SDRModeOffset = 0

                        Case Is = 55 '"7"
                            Me.Mode = "CW-R"
                            SDRModeOffset = 0

                        Case Is = 57 And K3SubModeValue = 1 ' "9"  Data Data-U A
                            Me.Mode = "PSK-R"
                            SDRModeOffset = -0.09
                        Case Is = 57 And K3SubModeValue = 2 ' "9"  Data Data-U A
                            Me.Mode = "AFSK-R"
                            SDRModeOffset = 0.185
                        Case Is = 57 And K3SubModeValue = 3 ' "9"  Data Data-U A
                            Me.Mode = "RTTY-R"
                            SDRModeOffset = 0.185
                        Case Is = 57 And K3SubModeValue = 4 ' "9"  Data Data-U A
                            Me.Mode = "PSK-R"
                            SDRModeOffset = 0
                    End Select
                    ' Compared with the mode captured on entry, so the event fires only once even
                    ' if several properties changed.
                    If Mode <> Me.Mode Then RaiseModeChange()
                    Exit Select

                Case Is = "MD"
                    ' At least five bytes are required before any check, so a short MD reply is
                    ' dropped for every interface type.
                    If UBound(DataString) < 4 Then Exit Sub
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then Exit Select
                    ' Only the "$" form of MD is used, and only for interface type 3. Every other MD
                    ' reply is ignored.
                    If DataString(2) <> 36 Then Exit Select ' "$"
                    ' The same code table as IF, but without setting SDRModeOffset. The submode
                    ' comes from the value kept by the last IF reply.
                    Select Case DataString(3)
                        Case Is = 49 '"1"
                            Me.Mode = "LSB"
                        Case Is = 50 '"2"
                            Me.Mode = "USB"
                        Case Is = 51 '"3"
                            Me.Mode = "CW"
                        Case Is = 52 '"4"
                            Me.Mode = "FM"
                        Case Is = 53 '"5"
                            Me.Mode = "AM"

                        Case Is = 54 And K3SubModeValue = 1 '"6" Data Data-L A
                            Me.Mode = "PSK"

                        Case Is = 54 And K3SubModeValue = 2 '"6" Data Data-L A
                            Me.Mode = "AFSK"

                        Case Is = 54 And K3SubModeValue = 3 '"6" Data Data-L A
                            Me.Mode = "RTTY"

                        Case Is = 54 And K3SubModeValue = 4 '"6" Data Data-L A
                            Me.Mode = "PSK"

                        Case Is = 55 '"7"
                            Me.Mode = "CW-R"

                        Case Is = 57 And K3SubModeValue = 1 ' "9"  Data Data-U A
                            Me.Mode = "PSK-R"
                        Case Is = 57 And K3SubModeValue = 2 ' "9"  Data Data-U A
                            Me.Mode = "AFSK-R"
                        Case Is = 57 And K3SubModeValue = 3 ' "9"  Data Data-U A
                            Me.Mode = "RTTY-R"
                        Case Is = 57 And K3SubModeValue = 4 ' "9"  Data Data-U A
                            Me.Mode = "PSK-R"
                    End Select
                    If Mode <> Me.Mode Then RaiseModeChange()
                    Exit Select

                Case Is = "FA"
                    'When Connected as a Guest, there were instances where the K3 would
                    'send portion of a radio string wihtout preceding '0 6A;0 6A;1FA; preventing
                    'the serial port from seeing a ";" terminator.  When this happens, a string
                    'containing less than 13 characters would be received.  CYRETEC interpreted this
                    'to be the last portion of an earlier string and disgarded it.  Only Strings
                    'containing a value greater than 1000 should be disgarded.  This might have
                    'occurred more often on a K3 guest connection since it is not as fast as 
                    'a direct connection.
                    If UBound(DataString) < 13 Then Exit Sub
                    ' Bytes 2 to 12 are the eleven frequency digits. They are joined and checked
                    ' with IsNumeric, so a reply cut short by a dropped terminator is rejected
                    ' instead of being read as a wrong frequency.
                    dataStr = Chr(DataString(2)) & Chr(DataString(3)) & Chr(DataString(4)) & Chr(DataString(5)) _
                              & Chr(DataString(6)) & Chr(DataString(7)) & Chr(DataString(8)) & Chr(DataString(9)) _
                              & Chr(DataString(10)) & Chr(DataString(11)) & Chr(DataString(12))

                    If Not IsNumeric(dataStr) Then Exit Sub
                    ' Scaled the same way as the text path: for example, "00007025000" gives 7025.
                    ' Unlike the text path, a confirmed value here does not reset the radio
                    ' timeout.
                    Freq = Val(dataStr) / 1000

                    If IsConfirmedVFOAFrequency(Freq + TrvrOffset + DigiOffset) Then
                        VFOAFrequency = Freq + TrvrOffset + DigiOffset
                    End If
                    Exit Select

                Case Is = "FB"
                    ' As explained for "FA", this check might be unnecessary.
                    '
                    If UBound(DataString) < 13 Then Exit Sub
                    dataStr = Chr(DataString(2)) & Chr(DataString(3)) & Chr(DataString(4)) & Chr(DataString(5)) _
                              & Chr(DataString(6)) & Chr(DataString(7)) & Chr(DataString(8)) & Chr(DataString(9)) _
                              & Chr(DataString(10)) & Chr(DataString(11)) & Chr(DataString(12))

                    If Not IsNumeric(dataStr) Then Exit Sub
                    Freq = Val(dataStr) / 1000
                    ' Unlike the text-protocol FB case, VFO B is stored only after its own
                    ' confirmation check, and no SO2V swap check follows.
                    If IsConfirmedVFOBFrequency(Freq + TrvrOffset + DigiOffset) Then
                        VFOBFrequency = Freq + TrvrOffset + DigiOffset
                    End If
                    Exit Select

                Case Is = "SB"
                    If UBound(DataString) < 3 Then Exit Sub
                    IsDualReceive = (DataString(2) = 49)  '1 is on
                    Exit Select

                Case Is = "MG"
                    If UBound(DataString) < 5 Then Exit Sub
                    ' Only a level above zero is stored, so a reply of "000", or one that does not
                    ' parse as a number, keeps the previous MicLevel.
                    If Val(Chr(DataString(2)) & Chr(DataString(3)) & Chr(DataString(4))) > 0 Then
                        MicLevel = Val(Chr(DataString(2)) & Chr(DataString(3)) & Chr(DataString(4)))
                    End If
                    Exit Select

                Case Is = "AG"
                    If UBound(DataString) < 5 Then Exit Sub
                    ' The three digits at bytes 2 to 4 are read without a range check. Non-digits
                    ' read as 0.
                    AFGain = Val(Chr(DataString(2)) & Chr(DataString(3)) & Chr(DataString(4)))
                    Exit Select

                Case Is = "IC"
                    ' Listed only so that IC replies are not reported through UnknownResponse.
                    Exit Select

                Case Else
                    ' The bytes are decoded as ASCII before being passed on, so listeners get the
                    ' same kind of string as from the Kenwood path.
                    RaiseEvent UnknownResponse(System.Text.Encoding.ASCII.GetString(DataString))
            End Select

        Catch ex As Exception
            ' The raw input object is formatted for the log, so the failing reply can be seen even
            ' if it could not be cast to bytes.
            LogError("InterpretK3Response Error received = " & FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try
    End Sub

End Class
End Namespace
