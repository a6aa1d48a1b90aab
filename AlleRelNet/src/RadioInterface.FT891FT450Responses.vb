' Decodes CAT reply strings from an FT-891 or an FT-450 into the shared RadioInterface state: VFO
' frequencies, RIT/XIT, mode, split and AF gain. Each interpreter takes one reply, picks a branch
' by its two-letter prefix, checks a fixed length, and reads fixed 1-based positions with Mid. IF
' fills VFO A and, unless this interface is a VFO radio, RIT and mode; OI fills VFO B and, only
' for a VFO radio, RIT and mode. A reply that passes its checks ends with So2vVfoCheck, and any
' exception is logged and handed to HandleCatError.
Imports System.Data.Odbc
Imports AlleRel.Net.RegistryAccess
Imports System.Math

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' Starts False, so FT-891 RIT is reported off until an EX reply with "0" or "2" at position 7
    ''' sets it; the IF and OI branches read it.
    ''' </summary>
    Private IsFT891RITFlagTrusted As Boolean


    ''' <summary>
    ''' aStr is cast to String, so a reply that cannot be converted throws and ends in the Catch
    ''' block.
    ''' </summary>
    Public Sub InterpretFT891Response(ByRef aStr As Object)


        Dim dialFreq, vfoFreq As Double
        Dim aChar As String
        Dim OldMode As String = Mode

        Try

            aChar = CType(aStr, String)

            ' The FT-891 path never reads the active VFO from the radio; it always treats VFO A as
            ' active and copies that to the partner radio in relay mode.
            IsVFOA = True
            If RadioInterfaceType = RadioCodes.kRelayRadio Then
                otherradio.IsVFOA = IsVFOA
            End If

            ' Length checks below exit early, so a malformed reply updates nothing and also skips
            ' So2vVfoCheck.
            Select Case Mid(aChar, 1, 2)
                Case "IF"
                    If Len(aChar) <> 28 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT891Response - IF string length error: " & aChar, "", False)
                        Exit Sub
                    End If

                    ' Only a valid IF reply resets the timeout for this radio; OI, RI and EX do
                    ' not.
                    IsRadioTimeout(RadioNr, False, False)

                    ' The one-character field at position 22+1 is converted with CDbl and used as
                    ' a Boolean: any nonzero digit stops parsing, and a non-digit throws to the
                    ' Catch block.
                    If CDbl(Mid(aChar, 23, 1)) Then
                        ShowStatus("Put the FT-891 VFOA in VFO mode", False, False, 1, False)
                        Exit Sub
                    End If
                    ' Positions 6 to 14 hold nine digits divided by 1000, so "014025000" becomes
                    ' 14025.
                    dialFreq = CDbl(Mid(aChar, 6, 9)) / 1000
                    vfoFreq = dialFreq + TrvrOffset + DigiOffset
                    ' The sum with the transverter and digital offsets is stored only when
                    ' IsConfirmedVFOAFrequency accepts it.
                    If IsConfirmedVFOAFrequency(vfoFreq) Then VFOAFrequency = dialFreq + TrvrOffset + DigiOffset
                    ' A VFO-radio interface takes only the frequency from IF; its RIT and mode
                    ' come from the OI branch instead.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If
                    ' Four digits at positions 16 to 19 divided by 1000 with the sign at position
                    ' 15: "-0150" gives -0.15. Val yields 0 rather than throwing on non-digits.
                    RITFrequency = Val(Mid(aChar, 16, 4)) / 1000
                    If Mid(aChar, 15, 1) = "-" Then RITFrequency *= -1
                    If IsFT891RITFlagTrusted Then
                        IsRITOn = (Mid(aChar, 20, 1) = "1")
                    Else
                        IsRITOn = False
                    End If
                    ' The FT-891 branches always report XIT off.
                    IsXITOn = False
                    ' Codes not listed leave Mode unchanged; "B" and "D" fold into FM and AM.
                    Select Case Mid(aChar, 22, 1)
                        Case "1"
                            Mode = "LSB"
                        Case "2"
                            Mode = "USB"
                        Case "3"
                            Mode = "CW"
                        Case "4", "B"
                            Mode = "FM"
                        Case "5", "D"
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
                        Case "C"
                            Mode = "AFSK-R"

                    End Select
                    ' OldMode was captured on entry, so the event fires at most once per reply.
                    If OldMode <> Mode Then RaiseModeChange()

                ' Mirrors IF but targets VFO B, and the test below is inverted so only a VFO-radio
                ' interface takes RIT and mode from here.
                Case "OI"
                    ' Interpret the OTHER VFO status.
                    If Len(aChar) <> 28 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT891Response - OI string length error: " & aChar, "", False)
                        Exit Sub
                    End If
                    If CDbl(Mid(aChar, 23, 1)) Then
                        ShowStatus("Put the FT-891 VFOB in VFO mode", False, False, 1, False)
                        Exit Sub
                    End If
                    dialFreq = CDbl(Mid(aChar, 6, 9)) / 1000
                    vfoFreq = dialFreq + TrvrOffset + DigiOffset
                    If IsConfirmedVFOBFrequency(vfoFreq) Then VFOBFrequency = dialFreq + TrvrOffset + DigiOffset

                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        Exit Sub
                    End If
                    RITFrequency = Val(Mid(aChar, 16, 4)) / 1000
                    If Mid(aChar, 15, 1) = "-" Then RITFrequency *= -1
                    If IsFT891RITFlagTrusted Then
                        IsRITOn = (Mid(aChar, 20, 1) = "1")
                    Else
                        IsRITOn = False
                    End If
                    IsXITOn = False
                    Select Case Mid(aChar, 22, 1)
                        Case "1"
                            Mode = "LSB"
                        Case "2"
                            Mode = "USB"
                        Case "3"
                            Mode = "CW"
                        Case "4", "B"
                            Mode = "FM"
                        Case "5", "D"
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
                        Case "C"
                            Mode = "AFSK-R"

                    End Select
                    If OldMode <> Mode Then RaiseModeChange()

                ' Split is on only when positions 3 and 4 read "C1"; any other five-character
                ' reply turns it off.
                Case "RI"
                    If Len(aChar) <> 5 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT891Response - RI string length error: " & aChar, "", False)
                        Exit Sub
                    End If
                    IsSplit = (Mid(aChar, 3, 2) = "C1")
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        otherradio.IsSplit = IsSplit
                    End If

                Case "EX"

                    If Len(aChar) <> 8 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT891Response - EX string length error: " & aChar, "", False)
                        Exit Sub
                    End If
                    ' Position 7 of an eight-character EX reply decides whether later IF/OI RIT
                    ' flags are believed; any value other than "0" or "2" keeps RIT reported off.
                    IsFT891RITFlagTrusted = (Mid(aChar, 7, 1) = "0") OrElse (Mid(aChar, 7, 1) = "2")

                ' Unknown prefixes are reported and logged but still fall through to So2vVfoCheck.
                Case Else
                    RaiseEvent UnknownResponse(aChar)
                    LogError("InterpretFT891Response - UnknownResponse" & aChar, "", False)

            End Select
            So2vVfoCheck()

        Catch ex As Exception
            ' Logs the original object through FormatString, since aChar may not have been
            ' assigned if the cast failed.
            LogError("InterpretFT891Response - ErrRtn: " & FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try


    End Sub


    ''' <summary>
    ''' Unlike the FT-891 path, this one relies on IsVFOA as last set by a VS reply.
    ''' </summary>
    Public Sub InterpretFT450Response(ByRef aStr As Object)

        Dim dialFreq, vfoFreq As Double
        Dim aChar As String
        Dim OldMode As String = Mode

        Try

            aChar = CType(aStr, String)

            ' When VFO B is active the Mid statement swaps the IF and OI prefixes in place, so
            ' "IF..." is handled as "OI..." and updates VFOBFrequency, and the reverse.
            If IsVFOA = False Then
                Select Case Mid(aChar, 1, 2)
                    Case "OI"
                        Mid(aChar, 1, 2) = "IF"
                    Case "IF"
                        Mid(aChar, 1, 2) = "OI"
                End Select
            End If

            Select Case Mid(aChar, 1, 2)

                Case "VS"
                    If Len(aChar) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT450Response - VS string length error: " & aChar, "", False)
                        Exit Sub
                    End If
                    ' A VFO-radio interface ignores VS, FT and AG replies.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    ' Position 3 "0" means VFO A is active; that value also feeds the split test
                    ' in the FT branch.
                    IsVFOA = (Mid(aChar, 3, 1) = "0")
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        otherradio.IsVFOA = IsVFOA
                    End If

                Case "FT"
                    If Len(aChar) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT450Response - FT string length error: " & aChar, "", False)
                        Exit Sub
                    End If
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    ' Split is on when the transmit VFO differs from the active one: IsVFOA True
                    ' with "1" gives split, IsVFOA True with "0" does not. A stale IsVFOA gives a
                    ' wrong result.
                    IsSplit = Not (IsVFOA = (Mid(aChar, 3, 1) = "0"))
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        otherradio.IsSplit = IsSplit
                    End If

                Case "AG"
                    If Len(aChar) <> 7 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT450Response - AG string length error: " & aChar, "", False)
                        Exit Sub
                    End If
                    ' Only position 3 "0" is used; other values are ignored. The three digits at
                    ' positions 4 to 6 go through CShort, which throws on non-digits.
                    If Mid(aChar, 3, 1) <> "0" Then Exit Sub
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    AFGain = CShort(Mid(aChar, 4, 3))

                Case "IF"
                    ' The FT-450 IF reply is one character shorter than the FT-891 one because its
                    ' frequency has eight digits, so every later field sits one position earlier.
                    If Len(aChar) <> 27 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT450Response - IF string length error: " & aChar, "", False)
                        Exit Sub
                    End If

                    IsRadioTimeout(RadioNr, False, False)

                    ' Same VFO-mode test as the FT-891, read at position 22.
                    If CDbl(Mid(aChar, 22, 1)) Then
                        ShowStatus("Put the FT-450 VFOA in VFO mode", False, False, 1, False)
                        Exit Sub
                    End If
                    ' Eight digits at positions 6 to 13 divided by 1000: "14025000" becomes 14025.
                    dialFreq = CDbl(Mid(aChar, 6, 8)) / 1000
                    vfoFreq = dialFreq + TrvrOffset + DigiOffset
                    If IsConfirmedVFOAFrequency(vfoFreq) Then VFOAFrequency = dialFreq + TrvrOffset + DigiOffset
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If
                    RITFrequency = Val(Mid(aChar, 15, 4)) / 1000
                    If Mid(aChar, 14, 1) = "-" Then RITFrequency *= -1
                    ' Unlike the FT-891, RIT and XIT flags are read directly with no trust flag.
                    IsRITOn = (Mid(aChar, 19, 1) = "1")
                    IsXITOn = (Mid(aChar, 20, 1) = "1")
                    ' Same code table as the FT-891 branches; unlisted codes leave Mode unchanged.
                    Select Case Mid(aChar, 21, 1)
                        Case "1"
                            Mode = "LSB"
                        Case "2"
                            Mode = "USB"
                        Case "3"
                            Mode = "CW"
                        Case "4", "B"
                            Mode = "FM"
                        Case "5", "D"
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
                        Case "C"
                            Mode = "AFSK-R"

                    End Select
                    If OldMode <> Mode Then RaiseModeChange()

                Case "OI"
                    ' Interpret the OTHER VFO status.
                    If Len(aChar) <> 27 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretFT450Response - OI string length error: " & aChar, "", False)
                        Exit Sub
                    End If

                    ' Both this branch and IF can reach VFO B data after the prefix swap above, so
                    ' which VFO a reply fills depends on IsVFOA at the time.
                    If CDbl(Mid(aChar, 22, 1)) Then
                        ShowStatus("Put the FT-450 VFOB in VFO mode", False, False, 1, False)
                        Exit Sub
                    End If
                    dialFreq = CDbl(Mid(aChar, 6, 8)) / 1000
                    vfoFreq = dialFreq + TrvrOffset + DigiOffset
                    If IsConfirmedVFOBFrequency(vfoFreq) Then VFOBFrequency = dialFreq + TrvrOffset + DigiOffset
                    ' As with the FT-891, only a VFO-radio interface takes RIT and mode from OI.
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        Exit Sub
                    End If
                    RITFrequency = Val(Mid(aChar, 15, 4)) / 1000
                    If Mid(aChar, 14, 1) = "-" Then RITFrequency *= -1
                    IsRITOn = (Mid(aChar, 19, 1) = "1")
                    IsXITOn = (Mid(aChar, 20, 1) = "1")
                    ' This table differs from the IF table: "8", "B", "C" and "D" give PKT, FM-N,
                    ' PKT-U and AM-N, not AFSK, FM, AFSK-R and AM.
                    Select Case Mid(aChar, 21, 1)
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
                            Mode = "PKT"
                        Case "9"
                            Mode = "RTTY-R"
                        Case "A"
                            Mode = "PKT-FM"
                        Case "B"
                            Mode = "FM-N"
                        Case "C"
                            Mode = "PKT-U"
                        Case "D"
                            Mode = "AM-N"
                    End Select
                    If OldMode <> Mode Then RaiseModeChange()

                Case Else
                    RaiseEvent UnknownResponse(aChar)
                    LogError("InterpretFT450Response - UnknownResponse" & aChar, "", False)
            End Select


            ' Runs after every reply that passes its checks, including unknown ones; early exits
            ' skip it.
            So2vVfoCheck()

        Catch ex As Exception
            LogError("InterpretFT450Response - ErrRtn: " & FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try

    End Sub

End Class
End Namespace
