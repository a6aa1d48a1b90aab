' Parses one Yaesu-style CAT reply and copies what it reports into this radio's state: AF gain,
' which VFO is active, dual receive, split, the VFO A or VFO B frequency, RIT/XIT and mode. The
' first two characters pick the reply type, and each type checks its exact length before reading
' fields at fixed character positions. Split is worked out from the VFO flag set by the FR reply,
' so its result depends on an FR reply having been handled first. Relay interfaces also copy some
' results into OtherRadio.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' The reply arrives as an Object and is converted to a string. Any exception raised while
    ''' parsing is logged and passed to HandleCatError, so this method does not throw it on to its
    ''' caller.
    ''' </summary>
    Public Sub InterpretYaesu1Response(ByRef aStr As Object)
        Dim aStr2 As String
        Dim tmpStr As String = ""
        Dim tempSingle As Double
        Dim tmpMode As String
        ' The mode is saved before parsing so that RaiseModeChange fires only when an OI or IF
        ' reply actually changes it.
        tmpMode = Mode
        Try

            ' Replies that arrive before IgnorePollsUntil are dropped without touching any state,
            ' not even IsDiversity.
            If TimeGetTime() < IgnorePollsUntil Then
                Exit Sub
            End If

            aStr2 = CStr(aStr)

            ' Every reply that passes the time check clears diversity, including replies that are
            ' then rejected or unknown.
            IsDiversity = False

            ' A reply of two characters or fewer leaves tmpStr empty, so even a bare "FT" falls to
            ' Case Else and is reported as unknown.
            If Len(aStr2) > 2 Then
                tmpStr = Mid(aStr2, 1, 2)
            End If

            Select Case tmpStr
                Case "AG"
                    If Len(aStr2) <> 7 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - AG string length error: " & aStr2, "", False)
                        Exit Sub
                    End If
                    ' Only the gain reply for the main receiver ("0" in the third character) is
                    ' used. The three digits in characters 4 to 6 become AFGain, and the seventh
                    ' character is not checked.
                    If Mid(aStr2, 3, 1) <> "0" Then    'Zeroth byte in returned string is '0' for Main AF Gain
                        Exit Sub
                    End If
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If
                    If IsNumeric(Mid(aStr2, 4, 3)) Then
                        AFGain = Mid(aStr2, 4, 3)
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - AG string error: " & aStr2, "", False)
                        Exit Sub
                    End If
                ' MG and VX replies are accepted without changing anything. They still reach
                ' So2vVfoCheck and are not logged as unknown.
                Case "MG"
                Case "VX"
                Case "FR"
                    If Len(aStr2) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - FR string length error: " & aStr2, "", False)
                        Exit Sub
                    End If

                    ' On the FT990, codes 0 and 1 select VFO A and codes 4 and 5 select VFO B. Any
                    ' other code leaves IsVFOA unchanged, and dual receive is always off.
                    If Port.RadioType = RadioTypes.FT990 Then
                        IsDualReceive = False
                        Select Case Mid(aStr2, 3, 1)
                            Case "0"
                                IsVFOA = True
                            Case "1"
                                IsVFOA = True
                            Case "4"
                                IsVFOA = False
                            Case "5"
                                IsVFOA = False
                        End Select
                    Else
                        ' On other radios, code 2 means dual receive. With SO2V the focused window
                        ' then decides the active VFO (window 1 gives VFO A). Unlisted codes leave
                        ' both flags unchanged.
                        Select Case Mid(aStr2, 3, 1)
                            Case "0"
                                IsDualReceive = False
                                IsVFOA = True
                            Case "1"      'VFO A
                                IsDualReceive = False
                                IsVFOA = True
                            Case "2"      'VFO B
                                IsDualReceive = True
                                If IsSO2V = True Then
                                    If Station.FocusWindowNr = 1 Then
                                        IsVFOA = True
                                    Else
                                        IsVFOA = False
                                    End If
                                Else
                                    IsVFOA = True
                                End If
                            Case "3"
                                IsDualReceive = False
                                IsVFOA = False
                        End Select

                        If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                            OtherRadio.IsDualReceive = IsDualReceive
                        End If
                    End If
                Case "FT"
                    If Len(aStr2) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - FT string length error: " & aStr2, "", False)
                        Exit Sub
                    End If

                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    ' Split is on when the reported transmit VFO differs from the active receive
                    ' VFO. For example, if IsVFOA is True and the reply has "1", split is True; if
                    ' IsVFOA is False and the reply has "0", split is also True.
                    IsSplit = (IsVFOA = (Mid(aStr2, 3, 1) <> "0"))
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        OtherRadio.IsSplit = IsSplit
                    End If
                Case "OI"
                    If Len(aStr2) <> 27 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - OI string length error: " & aStr2, "", False)
                        Exit Sub
                    End If

                    ' The 22nd character is compared with the number 0 through implicit
                    ' conversion. Any non-zero value stops parsing and asks the user to leave
                    ' memory mode.
                    If Mid(aStr2, 22, 1) <> 0 Then    'character 21 in returned string in non-zero if radio is in memory mode
                        ShowStatus("Put radio in VFO mode", True, False, 1, False)
                        Exit Sub
                    End If

                    ' Characters 6 to 13 hold eight frequency digits, which are divided by 1000.
                    ' For example, "14025000" gives 14025, and the transverter and digital offsets
                    ' are then added.
                    If IsNumeric(Mid(aStr2, 6, 8)) Then
                        tempSingle = (Mid(aStr2, 6, 8) / 1000)
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - OI string error: " & aStr2, "", False)
                        Exit Sub
                    End If
                    ' The offset frequency is stored only if IsConfirmedVFOBFrequency accepts it.
                    ' Parsing continues either way.
                    If IsConfirmedVFOBFrequency(tempSingle + TrvrOffset + DigiOffset) Then
                        VFOBFrequency = (tempSingle + TrvrOffset + DigiOffset)
                    End If

                    ' From an OI reply, only a VFO-type interface goes on to read RIT, the flags
                    ' and the mode. Other interfaces stop after the VFO B frequency and skip
                    ' So2vVfoCheck.
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    If IsNumeric(Mid(aStr2, 15, 4)) Then
                        ' Characters 15 to 18 hold the RIT offset digits and character 14 holds
                        ' its sign. For example, "-0500" gives 500 / 1000 = 0.5, which is then
                        ' negated to -0.5.
                        RITFrequency = (Val(Mid(aStr2, 15, 4)) / 1000)
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - OI string error: " & aStr2, "", False)
                        Exit Sub
                    End If

                    If Mid(aStr2, 14, 1) = "-" Then
                        RITFrequency = RITFrequency * (-1)
                    End If

                    IsRITOn = (Mid(aStr2, 19, 1) = "1")
                    IsXITOn = (Mid(aStr2, 20, 1) = "1")

                    ' Character 21 carries a mode code from 1 to 9 or A to D. An unknown code
                    ' exits with Mode unchanged, so RaiseModeChange and So2vVfoCheck are both
                    ' skipped.
                    Select Case Mid(aStr2, 21, 1)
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

                    If tmpMode <> Mode Then
                        RaiseModeChange()
                    End If

                Case "IF"
                    If Len(aStr2) <> 27 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - IF string length error: " & aStr2, "", False)
                        Exit Sub
                    End If

                    ' Only a correctly sized IF reply reaches this call, which is made before the
                    ' memory-mode check. The other reply types never call it.
                    IsRadioTimeout(RadioNr, False, False)

                    If Mid(aStr2, 22, 1) <> 0 Then    'character 21 in returned string in non-zero if radio is in memory mode
                        ShowStatus("Put radio in VFO mode", True, False, 1, False)
                        Exit Sub
                    End If

                    If IsNumeric(Mid(aStr2, 6, 8)) Then
                        tempSingle = (Mid(aStr2, 6, 8) / 1000)
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - IF string error: " & aStr2, "", False)
                        Exit Sub
                    End If
                    ' The IF reply updates VFO A, while the OI reply updates VFO B. Both use the
                    ' same field layout and offsets.
                    If IsConfirmedVFOAFrequency(tempSingle + TrvrOffset + DigiOffset) Then
                        VFOAFrequency = (tempSingle + TrvrOffset + DigiOffset)
                    End If

                    ' This is the reverse of the OI branch: a VFO-type interface stops after the
                    ' VFO A frequency, and other interfaces go on to read RIT, the flags and the
                    ' mode.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    If IsNumeric(Mid(aStr2, 15, 4)) Then
                        RITFrequency = (Val(Mid(aStr2, 15, 4)) / 1000)
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretYaesu1Response - IF string error: " & aStr2, "", False)
                        Exit Sub
                    End If

                    If Mid(aStr2, 14, 1) = "-" Then
                        RITFrequency = RITFrequency * (-1)
                    End If

                    IsRITOn = (Mid(aStr2, 19, 1) = "1")
                    IsXITOn = (Mid(aStr2, 20, 1) = "1")

                    Select Case Mid(aStr2, 21, 1)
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

                    If tmpMode <> Mode Then
                        RaiseModeChange()
                    End If

                Case Else
                    ' Unknown prefixes are raised to listeners and logged. Exiting here keeps
                    ' So2vVfoCheck from running for them.
                    RaiseEvent UnknownResponse(aStr2)
                    LogError("InterpretYaesu1Response - UnknownResponse: " & aStr2, "", False)
                    Exit Sub
            End Select
            ' This runs only after a recognised reply that did not exit early, MG and VX included.
            So2vVfoCheck()
        Catch ex As Exception
            ' The log uses the original object rather than the converted string, because the
            ' exception may have happened before that conversion.
            LogError("InterpretYaesu1Response - ErrRtn: " & FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try
    End Sub

End Class
End Namespace
