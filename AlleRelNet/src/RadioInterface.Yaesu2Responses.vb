' Decodes CAT replies from Yaesu2-type radios into this RadioInterface's state. One routine takes
' a reply string and uses its first two characters to choose a handler. Each handler checks the
' reply's length and then reads fixed character positions to set VFO selection, split,
' frequencies, RIT/XIT, mode and AF gain. Depending on RadioInterfaceType, some of these values
' are copied to OtherRadio. The non-SO2V split result is computed from the IsVFOA value left by an
' earlier FR reply, so FR must be handled before FT for split to be correct.
Namespace AlleRel.Net
Partial Public Class RadioInterface

#Region "Yaesu2 Radios"

    ''' <summary>
    ''' Handles one reply per call. A handler stops at the first bad field, so values read before
    ''' that field may already have been stored.
    ''' </summary>
    Sub InterpretYaesu2Response(ByRef aStr As Object)
        Dim command As String
        Dim pstr As String = ""
        Dim phz As Double
        ' Mode is captured before any parsing so that RaiseModeChange fires only when the decoded
        ' mode really differs from the previous one.
        Dim oldmode As String = Mode
        Try

            ' Replies that arrive before the IgnorePollsUntil tick are dropped without touching
            ' any state.
            If TimeGetTime() < IgnorePollsUntil Then Exit Sub
            command = aStr
            ' Diversity is cleared by every reply that gets past the time check, whatever command
            ' it carries.
            IsDiversity = False

            ' A reply of two characters or fewer leaves pstr empty, so it reaches Case Else and is
            ' reported as unknown.
            If Len(command) > 2 Then pstr = Mid$(command, 1, 2) ' extracts the command.

            Select Case pstr

                Case "FR" ' Rx VFO  returns "FR0; for Tx/Rx VFO A. Returns "FR1;" for Tx/Rx VFO A. Return "FR2;" for Split Tx/Rx Rx = VFO B, Tx = VFO A. Returns "FR3;" for Split, Tx/Rx = VFO B.
                    If Len(command) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - FR string length error: " & command, "", False)
                        Exit Sub
                    End If

                    ' Codes 0 and 1 both select VFO A without dual receive. Code 2 turns on dual
                    ' receive and forces VFO A only when not in SO2V. Code 3 selects VFO B.
                    Select Case Mid$(command, 3, 1)
                        Case "0"
                            IsDualReceive = False
                            IsVFOA = True
                        Case "1"
                            IsDualReceive = False
                            IsVFOA = True
                        Case "2"
                            IsDualReceive = True
                            If IsSO2V Then
                                'do nothing
                            Else ' IS SO2R
                                IsVFOA = True
                            End If
                        Case "3"
                            IsDualReceive = False
                            IsVFOA = False
                    End Select

                    ' Dual-receive state is shared with the paired radio for every interface type
                    ' except a normal radio.
                    If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                        OtherRadio.IsDualReceive = IsDualReceive
                    End If
                    Exit Sub

                Case "FT" ' Tx VFO returns "FT0; for Tx VFO A. Returns "FT1;" for Tx VFO A. Returns FT2; for Tx VFO B. Returns FT3; for it VFO B.
                    If Len(command) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - FT string length error: " & command, "", False)
                        Exit Sub
                    End If
                    ' For a VFO radio, FT replies are ignored because they cannot tell simplex
                    ' from split.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub ' if in simplex both Rx and Tx VFOs return FT2 or FT3!!!!
                    End If
                    If IsSO2V Then
                        ' In SO2V mode, the "1" test is passed in together with the current IsVFOA
                        ' and IsSplit. The values left after the call are copied to OtherRadio.
                        SO2V_Split_VfoA(Mid$(command, 3, 1) = "1", IsVFOA, IsSplit)
                        OtherRadio.IsVFOA = IsVFOA
                        OtherRadio.IsSplit = IsSplit
                    Else ' not SO2V
                        ' Split is true when the transmit VFO differs from the receive VFO. For
                        ' example, IsVFOA True with FT0 gives Not (True = True), which is False.
                        ' IsVFOA True with FT2 gives Not (True = False), which is True.
                        IsSplit = Not (IsVFOA = (Mid$(command, 3, 1) = "0"))
                        If RadioInterfaceType = RadioCodes.kRelayRadio Then
                            OtherRadio.IsSplit = IsSplit
                        End If
                    End If
                    Exit Sub

                Case "IF"  ' Returns the current memory channel. P1=Don't Care, P2 to P5 = Memory Channel, P6 to P14 = VFO Frequency, for mem channels = 000000000, P15 to P19 = Rx Clarifier offset and sign, * p20 = RIT on/Off = 1, p21 = XIT on/off = 1, p22-24 = 000? don't care, p25=Memory or VFO Y/N, P26= Mode, P27-28 = 00 don't care, p29 = Mystery (CAT docs do not explain).
                    ' Any IF reply not exactly 27 characters long is rejected before any field is
                    ' read.
                    If Len(command) <> 27 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - IF string length error: " & command, "", False)
                        Exit Sub
                    End If
                    IsRadioTimeout(RadioNr, False, False)
                    ' A non-zero character at position 22 means memory mode, so nothing else is
                    ' read. A non-digit at that position makes CDbl throw, and the Catch block
                    ' handles it.
                    If CDbl(Mid$(command, 22, 1)) <> 0 Then
                        ShowStatus("Put radio in VFO mode", True, False, 1, False)
                        Exit Sub
                    End If

                    If IsNumeric(Mid$(command, 6, 8)) Then
                        ' The eight digits at positions 6 to 13 are divided by 1000. For example,
                        ' "14025000" becomes 14025.
                        phz = CDbl(Mid$(command, 6, 8)) / 1000
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - IF string error: " & command, "", False)
                        Exit Sub
                    End If
                    ' Transverter and digital offsets are added before the value is checked and
                    ' stored, so VFOAFrequency holds the adjusted frequency.
                    If IsConfirmedVFOAFrequency(phz + TrvrOffset + DigiOffset) Then
                        VFOAFrequency = phz + TrvrOffset + DigiOffset
                    End If


                    ' A VFO radio takes only the VFO A frequency from IF. Its mode comes from OI
                    ' instead.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    If IsNumeric(Mid$(command, 15, 4)) Then
                        ' Positions 15 to 18 give the magnitude and position 14 gives the sign.
                        ' For example, "-" followed by "0500" gives 0.5, which the next step turns
                        ' into -0.5.
                        RITFrequency = Val(Mid$(command, 15, 4)) / 1000
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - IF string error: " & command, "", False)
                        Exit Sub
                    End If
                    If Mid$(command, 14, 1) = "-" Then
                        RITFrequency = RITFrequency * -1
                    End If
                    IsRITOn = Mid$(command, 19, 1) = "1"
                    IsXITOn = Mid$(command, 20, 1) = "1"
                    ' The mode code at position 21 is the same table used for OI. Any unlisted
                    ' code exits, so the mode does not change and no event is raised.
                    Select Case Mid$(command, 21, 1)

                        Case "1"
                            Mode = "LSB"
                        Case "2"
                            Mode = "USB"
                        Case "3"
                            Mode = "CW"
                        Case "4"
                            Mode = "FM"
                        Case "5"
                            Mode = "AM"
                        Case "6"
                            Mode = "RTTY"
                        Case "7"
                            Mode = "CW-R"
                        Case "8"
                            Mode = "AFSK"
                        Case "9"
                            Mode = "RTTY-R"
                        Case "A"
                            Mode = "PKT-FM"
                        Case "B"
                            Mode = "FM-N"
                        Case "C"
                            Mode = "AFSK-R"
                        Case "D"
                            Mode = "AM-N"
                        Case Else
                            Exit Sub
                    End Select
                    ' RaiseModeChange is called only when the decoded mode differs from the one
                    ' captured on entry.
                    If oldmode = Mode Then Exit Sub
                    RaiseModeChange()


                Case "OI" ' returns the information for sub-receiver in the SPLIt Frequency operation. P1 = Memory Channel, P2 to P5 = Memory Channel (0000 for VFO mode), P6 to P14 = VFO Frequency, for mem channels = 000000000, P15 to P19 = Rx Clarifier offset and sign, * p20 = RIT on/Off = 1, p21 = XIT on/off = 1, p22-24 = 000? don't care, p25=Memory or VFO Y/N, P26= Mode, P27-28 = 00 don't care, p29 = data
                    If Len(command) <> 27 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - OI string length error: " & command, "", False)
                        Exit Sub
                    End If
                    If CDbl(Mid$(command, 22, 1)) <> 0 Then
                        ShowStatus("Put radio in VFO mode", True, False, 1, False)
                        Exit Sub
                    End If


                    If IsNumeric(Mid$(command, 6, 8)) Then
                        phz = CDbl(Mid$(command, 6, 8)) / 1000
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - OI string error: " & command, "", False)
                        Exit Sub
                    End If
                    ' As with IF, the offsets are added before the value is confirmed, but here
                    ' the result is stored in VFOBFrequency.
                    If IsConfirmedVFOBFrequency(phz + TrvrOffset + DigiOffset) Then
                        VFOBFrequency = phz + TrvrOffset + DigiOffset
                    End If


                    ' Only a VFO radio goes on to read mode from OI. Other types take their mode
                    ' from IF.
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then Exit Sub

                    ' On the VFO-radio path, RIT and XIT are always cleared rather than read from
                    ' the reply.
                    IsRITOn = False
                    IsXITOn = False
                    Select Case Mid$(command, 21, 1)
                        Case "1"
                            Mode = "LSB"
                        Case "2"
                            Mode = "USB"
                        Case "3"
                            Mode = "CW"
                        Case "4"
                            Mode = "FM"
                        Case "5"
                            Mode = "AM"
                        Case "6"
                            Mode = "RTTY"
                        Case "7"
                            Mode = "CW-R"
                        Case "8"
                            Mode = "AFSK"
                        Case "9"
                            Mode = "RTTY-R"
                        Case "A"
                            Mode = "PKT-FM"
                        Case "B"
                            Mode = "FM-N"
                        Case "C"
                            Mode = "AFSK-R"
                        Case "D"
                            Mode = "AM-N"
                        Case Else
                            Exit Sub
                    End Select
                    If oldmode = Mode Then Exit Sub
                    RaiseModeChange()

                Case "AG"
                    If Len(command) <> 7 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - AG string length error: " & command, "", False)
                        Exit Sub
                    End If


                    ' Only replies whose third character is "0" update AFGain. Other values at
                    ' that position are ignored, and so is every AG reply on a VFO radio.
                    If Mid$(command, 3, 1) <> "0" Then Exit Sub
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    If IsNumeric(Mid$(command, 4, 3)) Then
                        ' The three characters at positions 4 to 6 become the gain. For example,
                        ' "128" sets AFGain to 128.
                        AFGain = CShort(Mid$(command, 4, 3))
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu2Response - AG string error: " & command, "", False)
                        Exit Sub
                    End If

                ' MG and VX replies are accepted and ignored, so they are not reported as unknown.
                Case "MG", "VX"

                Case Else
                    ' Unrecognised replies are passed to listeners and logged, and no state is
                    ' changed.
                    RaiseEvent UnknownResponse(command)
                    LogError("InterpretYaesu2Response - UnknownResponse: " & command, "", False)

            End Select

        Catch ex As Exception
            ' Any exception from a conversion such as CDbl or CShort ends up here. The raw reply
            ' is logged and then handed to HandleCatError.
            LogError("InterpretYaesu2Response - ErrRtn: " & FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try
    End Sub


#End Region


End Class
End Namespace
