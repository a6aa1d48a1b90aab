' Decodes one CAT response string from the radio and updates this class's state from it. It picks
' a branch by the two-character prefix and sets split state, VFO A or B frequency, RIT/XIT,
' operating mode or AF gain. A frequency is stored only after its confirmation check accepts it,
' and a mode change raises an event. Malformed input shows a status message, is logged, and
' returns early. Only branches that finish without exiting reach So2vVfoCheck, and any exception
' is logged and passed to HandleCatError.
Option Strict On

Namespace AlleRel.Net

Partial Public Class RadioInterface
    ''' <summary>
    ''' The Object argument is turned into text with CStr, and the catch block logs the same
    ''' argument through FormatString.
    ''' </summary>
    Public Sub InterpretFT991Response(ByRef aStr As Object)
        Dim CatResponse As String = CStr(aStr)
        Dim Prefix As String = ""
        Dim LF As Double
        ' The mode is captured before parsing so the IF and OI branches can tell whether the
        ' decoded mode differs from the one in place on entry.
        Dim CurrentMode As String = Mode

        Try
            ' A response of two characters or fewer leaves Prefix empty, so it falls into Case
            ' Else and is reported as unknown.
            If Len(CatResponse) > 2 Then Prefix = Mid$(CatResponse, 1, 2)

            ' The FT branch depends on IsVFOA being True, and it is set on every call before
            ' parsing.
            IsVFOA = True

            Select Case Prefix
                Case "FT"
                    If RadioInterfaceType = AlleRelCommon.Radios.IcomSeries Then Exit Sub 'Doesn't work on IC-7300.
                    If Len(CatResponse) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretResponse - FT string length error: " & CatResponse, "", False)
                        Exit Sub
                    End If

                    ' Because IsVFOA is True here, this reduces to IsSplit = (third character <>
                    ' "0"). For example, "FT1;" gives True and "FT0;" gives False.
                    IsSplit = Not (IsVFOA = (Mid(CatResponse, 3, 1) = "0"))
                    If RadioInterfaceType = AlleRelCommon.Radios.So2rNeo Then
                        ' With So2rNeo the split flag is also copied to OtherRadio.
                        OtherRadio.IsSplit = IsSplit
                    End If

                Case "IF" 'VFO, Frequency
                    If Len(CatResponse) <> 28 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretResponse - IF string length error: " & CatResponse, "", False)
                        Exit Sub
                    End If

                    ' This runs only once the IF response has passed its length check.
                    IsRadioTimeout(RadioNr, False, False)

                    ' A nonzero character 23 means the radio is not in VFO mode. A non-digit there
                    ' makes CDbl throw, which ends in the catch block.
                    If CDbl(Mid$(CatResponse, 23, 1)) <> 0 Then
                        ShowStatus("Put radio in VFO mode", True, False, 1, False)
                        Exit Sub
                    End If

                    If IsNumeric(Mid$(CatResponse, 6, 9)) Then
                        ' Characters 6 to 14 are divided by 1000. For example, "014025000" becomes
                        ' 14025, and the transverter and digital offsets are then added.
                        LF = CDbl(Mid$(CatResponse, 6, 9)) / 1000
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretResponse - IF string error: " & CatResponse, "", False)
                        Exit Sub
                    End If

                    ' The summed value is checked and, only if confirmed, stored.
                    If IsConfirmedVFOAFrequency(LF + TrvrOffset + DigiOffset) Then
                        VFOAFrequency = LF + TrvrOffset + DigiOffset
                    End If

                    ' Icom radios stop here, so RIT, XIT and mode are not read from IF.
                    If RadioInterfaceType = AlleRelCommon.Radios.IcomSeries Then Exit Sub

                    If IsNumeric(Mid$(CatResponse, 16, 4)) Then
                        ' Characters 16 to 19 are divided by 1000 and then negated if character 15
                        ' is "-". For example, "-0500" gives -0.5.
                        RITFrequency = Val(Mid$(CatResponse, 16, 4)) / 1000
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretResponse - IF string error: " & CatResponse, "", False)
                        Exit Sub
                    End If

                    If Mid$(CatResponse, 15, 1) = "-" Then RITFrequency *= -1
                    IsRITOn = (Mid$(CatResponse, 20, 1) = "1")
                    IsXITOn = (Mid$(CatResponse, 21, 1) = "1")

                    ' The mode code is character 22. Codes B and D map to the same names as 4 and
                    ' 5. An unknown code exits before the mode event and So2vVfoCheck.
                    Select Case Mid$(CatResponse, 22, 1)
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
                            Mode = "FM"
                        Case "C"
                            Mode = "AFSK-R"
                        Case "D"
                            Mode = "AM"
                        Case Else
                            Exit Sub
                    End Select

                    ' The event fires only when the decoded mode differs from the mode at entry.
                    If CurrentMode <> Mode Then
                        RaiseModeChange()
                    End If

                ' OI uses the IF layout but sets VFO B, and it does not call IsRadioTimeout.
                Case "OI" 'VFO, Frequency
                    If Len(CatResponse) <> 28 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretResponse - OI string length error: " & CatResponse, "", False)
                        Exit Sub
                    End If

                    If CDbl(Mid$(CatResponse, 23, 1)) <> 0 Then
                        ShowStatus("Put radio in VFO mode", True, False, 1, False)
                        Exit Sub
                    End If

                    If IsNumeric(Mid$(CatResponse, 6, 9)) Then
                        LF = CDbl(Mid$(CatResponse, 6, 9)) / 1000
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretResponse - OI string error: " & CatResponse, "", False)
                        Exit Sub
                    End If

                    If IsConfirmedVFOBFrequency(LF + TrvrOffset + DigiOffset) Then
                        VFOBFrequency = LF + TrvrOffset + DigiOffset
                    End If

                    ' Only Icom decodes mode from OI. Other radios exit here, so So2vVfoCheck is
                    ' not reached for their OI responses.
                    If RadioInterfaceType = AlleRelCommon.Radios.IcomSeries Then

                        Select Case Mid$(CatResponse, 22, 1)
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
                                Mode = "FM"
                            Case "C"
                                Mode = "AFSK-R"
                            Case "D"
                                Mode = "AM"
                            Case Else
                                Exit Sub
                        End Select

                        If CurrentMode <> Mode Then
                            RaiseModeChange()
                        End If
                    Else
                        Exit Sub
                    End If

                Case "AG"
                    If RadioInterfaceType = AlleRelCommon.Radios.IcomSeries Then Exit Sub
                    If Len(CatResponse) <> 7 Then
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretFT991Response - AG string length error: " & CatResponse, "", False)
                        Exit Sub
                    End If
                    ' Only a "0" in the third character is used, and other values are ignored
                    ' without a message.
                    If Mid$(CatResponse, 3, 1) <> "0" Then Exit Sub

                    If IsNumeric(Mid$(CatResponse, 4, 3)) Then
                        ' Characters 4 to 6 become the gain. For example, "AG0128;" gives 128.
                        AFGain = CShort(Mid$(CatResponse, 4, 3))
                    Else
                        ShowStatus("Radio sent invalid CAT data!", True, False, 1, False)
                        LogError("InterpretFT991Response - AG string error: " & CatResponse, "", False)
                        Exit Sub
                    End If

                ' These prefixes are accepted without parsing but still reach So2vVfoCheck.
                Case "MG", "VX"

                Case Else
                    ' An unrecognised prefix raises UnknownResponse, is logged, and skips
                    ' So2vVfoCheck.
                    RaiseEvent UnknownResponse(CatResponse)
                    LogError("InterpretFT991Response - UnknownResponse" & CatResponse, "", False)
                    Exit Sub

            End Select

            ' This is reached after FT, a fully parsed IF, an Icom OI, a valid AG with "0", or
            ' MG/VX.
            So2vVfoCheck()

        Catch ex As Exception
            ' The failing response is logged first, and then the exception is handed to
            ' HandleCatError.
            LogError("InterpretFT991Response - ErrRtn: " & AlleRelCommon.FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try
    End Sub
End Class
End Namespace
