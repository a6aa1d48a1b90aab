' Parses text replies from two radio protocols and updates the shared state of this RadioInterface
' part: frequencies, mode, split, RIT and several levels. Each routine tests the reply prefix in a
' Select Case True chain, so the first matching case wins. Unrecognised replies go to ShowStatus.
' Any exception logs the buffer and is passed to HandleCatError. The Eagle routine calls
' IsRadioTimeout after every reply that does not throw. The Orion routine stamps LastResponse
' after most replies, and its "@PV" branch compares that time with LastOutput before sending
' tuning commands.
Imports System.Runtime.Caching
Imports Microsoft.Win32
Imports AlleRel
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports AlleRel.Net
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.DateAndTime

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' Buffer arrives as Object; Left, Mid and Right operate on its string form, so each case works
    ''' on characters counted from 1.
    ''' </summary>
    Private Sub InterpretEagleResponse(ByRef Buffer As Object)

        Dim chartemp As String
        Dim Frequency As Double
        ' The mode at entry is saved so a mode-change event is raised only when a reply actually
        ' alters Mode.
        Dim testmode As String = Mode

        Try

            Select Case True

                Case Left(Buffer, 3) = "@AF"
                    ' For example, "@AF14025000" gives Val("14025000") / 1000 = 14025, and
                    ' TrvrOffset and DigiOffset are then added.
                    Frequency = Val(Mid(Buffer, 4)) / 1000 + TrvrOffset + DigiOffset
                    ' VFOAFrequency is stored only when IsConfirmedVFOAFrequency accepts the
                    ' value; a rejected value is reported and the previous one kept.
                    If IsConfirmedVFOAFrequency(Frequency) Then
                        VFOAFrequency = Frequency
                    Else
                        ShowStatus("Ignored freq = " & Frequency, False, False, 1, False)
                    End If

                Case Left(Buffer, 3) = "@BF"
                    Frequency = Val(Mid(Buffer, 4)) / 1000 + TrvrOffset + DigiOffset
                    If IsConfirmedVFOBFrequency(Frequency) Then
                        VFOBFrequency = Frequency
                    Else
                        ShowStatus("Ignored freq = " & Frequency, False, False, 1, False)
                    End If

                Case Left(Buffer, 4) = "@RMM"
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        ' The last character selects the mode, with 0 to 5 mapping to USB through
                        ' FM. Any other digit leaves Mode unchanged.
                        chartemp = Right(Buffer, 1)

                        Select Case chartemp
                            Case 0
                                Mode = "USB"
                            Case 1
                                Mode = "LSB"
                            Case 2
                                Mode = "CW"
                            Case 3
                                Mode = "CW-R"
                            Case 4
                                Mode = "AM"
                            Case 5
                                Mode = "FM"
                        End Select

                        ' For a relay radio that is not SO2R, the other radio is given the same
                        ' mode.
                        If RadioInterfaceType = RadioCodes.kRelayRadio Then
                            If IsSO2R = False Then OtherRadio.Mode = Mode
                        End If
                    End If

                    ' This check sits outside the radio-type test, so a VFO-type radio, whose Mode
                    ' was not touched, raises no event.
                    If testmode <> Mode Then
                        RaiseModeChange()
                    End If

                Case Left(Buffer, 3) = "@KV"
                    IsVFOA = True
                    ' Split is read from the sixth character. For example, "@KVAAB" sets IsSplit
                    ' because Mid(…, 6, 1) is "B".
                    IsSplit = Mid(Buffer, 6, 1) = "B"

                Case Left(Buffer, 4) = "Vers"
                    RadioID = Mid(Buffer, 8)

                Case Else
                    ShowStatus(Buffer & " Unknown response.", False, False, 1, False)

            End Select

            ' Marks the radio as responding for every reply that parsed without an exception,
            ' including unknown ones.
            IsRadioTimeout(RadioNr, False, False)
        Catch ex As Exception
            SharedCode.LogError("InterpretEagleResponse - ErrRtn: " & FormatString(Buffer), "", False)
            HandleCatError(ex)

        End Try
    End Sub

    Dim OrionOffset As Integer
    Dim Orionantenna As String

    Private Sub InterpretOrionResponse(ByRef Buffer As Object)

        Dim chartemp As String
        Dim Frequency As Double
        Dim testmode As String = Mode
        Dim Bytes As Short

        Try

            Select Case True

                Case Left(Buffer, 3) = "@PV"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Return
                    Bytes = Val(Mid(Buffer, 4))
                    OrionOffset = OrionOffset + Bytes

                    ' No command is sent while an output is newer than the last response or more
                    ' input is waiting. OrionOffset keeps accumulating and goes out with a later
                    ' "@PV". Returning here also skips the LastResponse stamp.
                    If LastOutput > LastResponse Then Return
                    If Port.CYRETECCommPort.InBufferCount > 0 Then Return

                    ' Positive totals get an explicit "+", and negative ones carry their own "-".
                    ' A total of 3 sends "*A+30", -2 sends "*A-20", and 0 sends "*A0".
                    If OrionOffset > 0 Then
                        Port.CYRETECCommPort.Output = "*A+" & OrionOffset * 10 & vbCr
                    Else
                        Port.CYRETECCommPort.Output = "*A" & OrionOffset * 10 & vbCr
                    End If
                    OrionOffset = 0
                    Return

                Case Left(Buffer, 3) = "@TM"
                    ' Only a positive level replaces MicLevel; zero or unparsable text leaves it
                    ' unchanged.
                    If Val(Mid(Buffer, 4)) > 0 Then
                        MicLevel = Val(Mid(Buffer, 4))
                    End If

                Case Left(Buffer, 3) = "@AF"
                    Frequency = Val(Mid(Buffer, 4)) / 1000 + TrvrOffset + DigiOffset
                    If IsConfirmedVFOAFrequency(Frequency) Then
                        VFOAFrequency = Frequency
                        ' Here the radio is marked responding only when a VFO A frequency is
                        ' accepted.
                        IsRadioTimeout(RadioNr, False, False)
                    Else
                        ShowStatus("Ignored freq = " & Frequency, False, False, 1, False)
                    End If

                Case Left(Buffer, 3) = "@BF"
                    ' Unlike VFO A, the VFO B value is stored without confirmation.
                    VFOBFrequency = Val(Mid(Buffer, 4)) / 1000 + TrvrOffset + DigiOffset

                Case Left(Buffer, 4) = "@RMM"
                    If RadioInterfaceType = RadioCodes.kRelayRadio Or RadioInterfaceType = RadioCodes.kNormalRadio Then ' 1 = Single Orion, 2 SO2R Master, 3 SO2R Slave
                        chartemp = Right(Buffer, 1)

                        Select Case chartemp
                            Case 0
                                Mode = "USB"
                            Case 1
                                Mode = "LSB"
                            Case 2
                                Mode = "CW"
                            Case 3
                                Mode = "CW-R"
                            Case 4
                                Mode = "AM"
                            Case 5
                                Mode = "FM"
                            Case 6
                                Mode = "RTTY"
                        End Select

                        If testmode <> Mode Then
                            RaiseModeChange()
                        End If

                    End If

                Case Left(Buffer, 4) = "@RSM"
                    ' The sub-receiver mode reply is applied only for the VFO radio type,
                    ' mirroring "@RMM" for the other types.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        chartemp = Right(Buffer, 1)

                        Select Case chartemp
                            Case 0
                                Mode = "USB"
                            Case 1
                                Mode = "LSB"
                            Case 2
                                Mode = "CW"
                            Case 3
                                Mode = "CW-R"
                            Case 4
                                Mode = "AM"
                            Case 5
                                Mode = "FM"
                            Case 6
                                Mode = "RTTY"
                        End Select

                        If testmode <> Mode Then
                            RaiseModeChange()
                        End If

                    End If

                Case Left(Buffer, 4) = "@RMR"
                    ' When IgnorePoll is true the sub exits before RIT or LastResponse is updated.
                    If IgnorePoll() Then Exit Sub
                    If RadioInterfaceType = RadioCodes.kRelayRadio Or RadioInterfaceType = RadioCodes.kNormalRadio Then
                        ' For example, "@RMR150" gives 150 / 1000 = 0.15.
                        RITFrequency = Val(Mid(Buffer, 5)) / 1000
                    End If
                    ' Recomputed from the current RITFrequency even when this radio type skipped
                    ' the update above.
                    IsRITOn = Not RITFrequency = 0

                Case Left(Buffer, 4) = "@RSR"
                    If IgnorePoll() Then Exit Sub
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        RITFrequency = Val(Mid(Buffer, 5)) / 1000
                    End If
                    IsRITOn = Not RITFrequency = 0


                Case Left(Buffer, 3) = "@KV"
                    Orionantenna = Mid(Buffer, 4, 2)
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        ' Each stored command string keeps its first four characters and its
                        ' sixth, takes the reply's fifth character as its fifth, and drops
                        ' anything after the sixth.
                        sSplitOn(RadioNr) = Left(sSplitOn(RadioNr), 4) & Mid(Buffer, 5, 1) & Mid(sSplitOn(RadioNr), 6, 1)
                        sSplitOff(RadioNr) = Left(sSplitOff(RadioNr), 4) & Mid(Buffer, 5, 1) & Mid(sSplitOff(RadioNr), 6, 1)
                        Select Case Mid(Buffer, 5, 1)
                            Case "A", "B"
                                sVFOARx(RadioNr) = Left(sVFOARx(RadioNr), 4) & Mid(Buffer, 5, 1) & Mid(sVFOARx(RadioNr), 6, 1)
                                ' The transmit strings are copies of the matching receive strings.
                                sVFOATx(RadioNr) = sVFOARx(RadioNr)
                                sVFOBRx(RadioNr) = Left(sVFOBRx(RadioNr), 4) & Mid(Buffer, 5, 1) & Mid(sVFOBRx(RadioNr), 6, 1)
                                sVFOBTx(RadioNr) = sVFOBRx(RadioNr)
                            Case "N"
                                ShowStatus("Orion Sub not associated with a VFO.", False, False, 1, False)
                        End Select
                    End If

                    ' Split means the sixth character names the VFO other than the current one.
                    ' For example, IsVFOA with "B" is split, and not IsVFOA with "A" is split.
                    IsSplit = (IsVFOA AndAlso Mid(Buffer, 6, 1) = "B") OrElse (Not IsVFOA AndAlso Mid(Buffer, 6, 1) = "A")

                Case Left(Buffer, 3) = "@PK"
                    ' Codes above 127 exit without a status message or a LastResponse stamp.
                    If Val(Mid(Buffer, 4)) > 127 Then Exit Sub
                    ShowStatus("Button: " & Val(Mid(Buffer, 4)), False, False, 1, False)

                Case Left(Buffer, 4) = "@SRM"
                    ' Val keeps only the leading numeric part, so chartemp holds that number as
                    ' text.
                    chartemp = Val(Mid(Buffer, 5))
                    If InStr(chartemp, "S") > 0 Then
                        chartemp = Left(chartemp, InStr(chartemp, "S") - 1)
                    End If
                    ShowStatus("S-Meter: " & chartemp, False, False, 1, False)
                ' Replies containing "ORIO" are absorbed silently. Because this case comes first,
                ' such a reply never reaches the "Vers" case.
                Case InStr(Buffer, "ORIO") > 0

                Case Left(Buffer, 4) = "Vers"
                    RadioID = Mid(Buffer, 8)

                Case Left(Buffer, 3) = "@UC"
                    ' Both flags need the "MS" code and depend on the antenna pair stored by an
                    ' earlier "@KV" reply.
                    IsDualReceive = Mid(Buffer, 4, 2) = "MS" AndAlso Orionantenna = "AB"
                    IsDiversity = Mid(Buffer, 4, 2) = "MS" AndAlso Orionantenna = "AA"

                Case Left(Buffer, 3) = "@UM"
                    AFGain = Val(Mid(Buffer, 4))

                Case Else
                    ShowStatus(Buffer & " Unknown response.", False, False, 1, False)

            End Select
            ' This timestamp is what the "@PV" branch compares with LastOutput.
            LastResponse = TimeGetTime()
        Catch ex As Exception
            SharedCode.LogError("InterpretOrionResponse - ErrRtn: " & FormatString(Buffer), "", False)
            HandleCatError(ex)
        End Try
    End Sub

End Class
End Namespace
