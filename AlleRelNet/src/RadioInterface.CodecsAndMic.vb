' Gives a radio its stored macro CAT commands and decides whether a command object is usable. It
' also works out DVK, CW and SO2V routing for SO2R stations and picks a fallback mode and
' frequency when a radio is not active. The rest switches the radio's internal audio codec on and
' off for voice and data, and mutes or restores the microphone gain. Commands go either straight
' to Output or, for Icom-type radios, into the CmdManager queue. The codec methods share the
' RadioCodecEnabled flag, and the mic and codec restore steps read MicLevel and MicSelection,
' which this file never sets.
Option Explicit On

Imports System.IO.Ports
Imports System.Timers
Imports System.Management
Imports NAudio
Imports System.Net.Sockets
Imports AlleRel.NetworkMessages
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Namespace AlleRel.Net
Partial Public Class RadioInterface


    ''' <summary>
    ''' Only normal and relay interfaces send anything; every other interface type returns without
    ''' output. The stored command's runtime type picks the route: text goes to Output, and any
    ''' other object goes to the CmdManager queue for Icom radios or is written raw to Output for
    ''' the rest.
    ''' </summary>
    Public Sub OutputCatCmd()

        Try
            If RadioInterfaceType <> RadioCodes.kNormalRadio AndAlso
               RadioInterfaceType <> RadioCodes.kRelayRadio Then

                Exit Sub
            End If

            ' Slot 2 is overwritten with slot 1 before sending, so radio 2 sends the macro stored
            ' for radio 1 and any earlier slot-2 value is lost.
            sMacroCmd(2) = sMacroCmd(1)

            If TypeName(sMacroCmd(RadioNr)) = "String" Then
                ' Hamlib takes line-terminated text commands, so a line feed is added only on this
                ' path.
                If RadioType() = kHamlib Then
                    Output(sMacroCmd(RadioNr) & vbLf)
                Else
                    Output(sMacroCmd(RadioNr))
                End If
            Else
                If IsIcom() Then
                    ' With no CmdManager, a non-string Icom command is dropped without any error.
                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(3, sMacroCmd(RadioNr), "")
                    End If
                Else
                    Output(sMacroCmd(RadioNr))
                End If
            End If

        Catch ex As Exception
            HandleError(ex)
        End Try


    End Sub
    ''' <summary>
    ''' Returns True only for a value that is present and is neither a zero-length string nor an
    ''' array with no elements. For example, "" gives False, an array whose UBound is -1 gives
    ''' False, and "FA;" gives True. Any exception gives False and is passed to HandleError.
    ''' </summary>
    Public Function IsRadioCode(RadioCmd As Object) As Boolean

        Try

            IsRadioCode = False


            If AlleRelCommon.IsNotObject(RadioCmd) Then Exit Function
            If TypeName(RadioCmd) = "String" Then
                If Len(RadioCmd) = 0 Then Exit Function
            End If

            If IsArray(RadioCmd) Then
                If UBound(RadioCmd) = -1 Then
                    Exit Function
                End If
            End If
            IsRadioCode = True

        Catch ex As Exception
            IsRadioCode = False
            HandleError(ex)
        End Try

    End Function

    Public Sub GetFreqWithToggleCmd()

    End Sub
    ''' <summary>
    ''' Runs only in SO2V without split. When VFO A carries RX/TX and the right radio is active, the
    ''' radios are swapped. When VFO B carries it and the left radio is active, they are also
    ''' swapped. The result is that the active station side follows the VFO in use, and the
    ''' frequencies are left as they are.
    ''' </summary>
    Private Sub So2vVfoCheck()
        '
        '   Check if correct VFO is active for the current TX.
        '   Only needed for CAT based SO2V
        '
        If AlleRelCommon.IsSO2V = True AndAlso Me.IsSplit = False Then
            Select Case Me.IsVFOA
                Case True 'RX / TX on VFO A
                    If Me.IsVFOA = True Then
                        If AlleRelCommon.Station.rightRadio.IsActive Then
                            AlleRelCommon.Station.SwapRadiosWithoutSettingFrequency()
                        End If
                    End If
                Case Else 'RX / TX on VFO B
                    If AlleRelCommon.Station.leftRadio.IsActive Then
                        AlleRelCommon.Station.SwapRadiosWithoutSettingFrequency()
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Needs both an LPT port entry for this radio number and a Port object; if either is missing
    ''' the result is False. A VFO-type interface in SO2V or SO1V also gives False. Otherwise the
    ''' result is True only when the DVK is active for this radio and PTT runs via the radio for
    ''' SSB, or DTR or RTS is set to "PTT". The non-short-circuit And/Or evaluate every operand,
    ''' which is safe only because Port was checked first.
    ''' </summary>
    Public Function IsDvkRadioPttEnabled() As Boolean
        ' Return false when not in SO2R for a DVK not on PTT or one of the serial signals
        ' Return true when In SO2R and DVK for a DVK either on PTT or one of the serial signals
        Dim retVal As Boolean = False

        If Not AlleRelCommon.IsNotObject(AlleRelCommon.CYRETECPorts.LPTPortFor(RadioNr)) AndAlso
           Not AlleRelCommon.IsNotObject(Me.Port) Then
            If Not ((AlleRelCommon.IsSO2V OrElse
                    AlleRelCommon.IsSO1V) AndAlso Me.RadioInterfaceType = RadioCodes.kVFORadio) Then

                retVal = AlleRelCommon.IsDVKActive(RadioNr) And
                    (
                    Me.Port.IsPTTviaRadioSsb Or
                    Me.Port.DTRFunction = "PTT" Or
                    Me.Port.RTSFunction = "PTT"
                    )
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Uses the same Port check and SO2V/SO1V VFO exclusion as IsDvkRadioPttEnabled. It returns
    ''' True only when a radio is present and its DTR line is assigned to "CW".
    ''' </summary>
    Public Function IsSO2RCwRadio() As Boolean
        ' Return false when not in SO2R or In SO2R and DVK
        ' Return true when In SO2R and Radio with CW on DTR
        Dim retVal As Boolean = False

        If Not AlleRelCommon.IsNotObject(Me.Port) Then
            If Not ((AlleRelCommon.IsSO2V OrElse
                    AlleRelCommon.IsSO1V) AndAlso Me.RadioInterfaceType = RadioCodes.kVFORadio) Then
                retVal = Not Me.IsNoRadio() And (
                    Me.Port.DTRFunction = "CW")
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' There are three default slots: radio 1 on VFO A at 14200, radio 2 outside SO2R on VFO B at
    ''' 14230, and radio 2 in SO2R on VFO A at 21300. If the mode is set and the slot's frequency is
    ''' neither 0 nor its default, only the mode may be replaced by the contest mode, unless that
    ''' mode is "BOTH". Otherwise a mode is chosen and a default frequency is tuned. ForceFreq is
    ''' ByRef but is only read.
    ''' </summary>
    Public Sub SetManualRadioMode(Optional ByRef ForceFreq As Boolean = False)
        'Deze subroutine wordt slechts aangeroepen wanneer een Radio niet of niet meer actief is
        If RadioNr = 1 AndAlso Me.Mode <> "" AndAlso Me.VFOAFrequency <> 0 AndAlso Me.VFOAFrequency <> 14200 Then
            'Als Modi al is bepaald en de frequentie is ook bepaald en anders dan 14200 wordt de hierboven bepaalde Mode gebruikt.
            'Frequenties 0 of 14200 gaan verder om nieuwe te bepalen
            If Len(AlleRelCommon.Station.CurrentContest.Mode) > 0 Then
                If UCase(AlleRelCommon.Station.CurrentContest.Mode) <> "BOTH" Then Me.Mode = AlleRelCommon.Station.CurrentContest.Mode
            End If
        ElseIf RadioNr = 2 AndAlso Not AlleRelCommon.IsSO2R AndAlso Me.Mode <> "" AndAlso Me.VFOBFrequency <> 0 AndAlso
               Me.VFOBFrequency <> 14230 Then
            'Als Modi al is bepaald en de frequentie is ook bepaald en anders dan 14230 wordt de hierboven bepaalde Mode gebruikt.
            'Frequenties 0 of 14230 gaan verder om nieuwe te bepalen
            If Len(AlleRelCommon.Station.CurrentContest.Mode) > 0 Then
                If UCase(AlleRelCommon.Station.CurrentContest.Mode) <> "BOTH" Then Me.Mode = AlleRelCommon.Station.CurrentContest.Mode
            End If
        ElseIf RadioNr = 2 AndAlso AlleRelCommon.IsSO2R AndAlso Me.Mode <> "" AndAlso Me.VFOAFrequency <> 0 AndAlso
            Me.VFOAFrequency <> 21300 Then
            'Als Modi al is bepaald en de frequentie is ook bepaald en anders dan 21300 wordt de hierboven bepaalde Mode gebruikt.
            'Frequenties 0 of 21300 gaan verder om nieuwe te bepalen
            'Also this applies only when there is 2 radio's. If there is more of them simply ignore whatever is on it now.
            If Len(AlleRelCommon.Station.CurrentContest.Mode) > 0 Then
                If UCase(AlleRelCommon.Station.CurrentContest.Mode) <> "BOTH" Then Me.Mode = AlleRelCommon.Station.CurrentContest.Mode
            End If
        Else 'Geen Mode bepaald dan proberen we om het square te maken

            '
            '   First get current radio mode
            '
            If Len(AlleRelCommon.Station.CurrentContest.Mode) > 0 Then
                If UCase(AlleRelCommon.Station.CurrentContest.Mode) = "BOTH" Then
                    Me.Mode = "USB"
                Else
                    Me.Mode = AlleRelCommon.Station.CurrentContest.Mode
                End If
            Else
                Me.Mode = "USB"
            End If

            'Hier bij dient men de current Contest mode niet te gebruiken maar de mode bij de eerste qso te checken

            Me.Mode = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
            'Als Current Contest mode of de eerst gelogde qso mode (BOTH is geen mode), dan zetten we de mode
            'Voorlopig op USB. Is idd wel gokken, maar ach, als de contest beide mogelijkheden bevat is USB meestal
            'wel het lowest common denominator

            If UCase(Me.Mode) = "BOTH" Then Me.Mode = "USB"


            ' Frequencies are only assigned when VFO A reads 0, when VFO B reads 0 for radio 2
            ' outside SO2R, or when ForceFreq is set.
            If Me.VFOAFrequency = 0 OrElse (RadioNr = 2 AndAlso Not AlleRelCommon.IsSO2R AndAlso Me.VFOBFrequency = 0) OrElse ForceFreq Then
                ' Example: radio 1 with VFO A at 0 and RadioMode returning "CW" reaches the CW
                ' case, calls SetFrequency(14025, ...) and stores 14025 in VFOAFrequency. Any mode
                ' outside the listed groups gets the phone defaults.
                Select Case Me.Mode
                    Case "USB", "LSB"

                        ' LSB is stored as USB before tuning, so after this step the phone case
                        ' always leaves Mode as "USB".
                        Me.Mode = "USB"

                        ' Select Case True takes the first case that is True. A RadioNr other than
                        ' 1 or 2 matches no case, so no frequency is set.
                        Select Case True
                            Case RadioNr = 1
                                Call SetFrequency(14200, True, False, False, True)
                                Me.VFOAFrequency = 14200
                            Case RadioNr = 2 And Not AlleRelCommon.IsSO2R
                                Call SetFrequency(14230, True, False, False, True)
                                Me.VFOBFrequency = 14230
                            Case AlleRelCommon.IsSO2R And RadioNr = 2
                                Call SetFrequency(21300, True, False, False, True)
                                Me.VFOAFrequency = 21300

                        End Select

                    ' CW defaults are 14025 for radio 1, 14035 for radio 2 outside SO2R, and 21025
                    ' for radio 2 in SO2R.
                    Case "CW"
                        Select True
                            Case RadioNr = 1
                                Call SetFrequency(14025, True, False, False, True)
                                Me.VFOAFrequency = 14025
                            Case RadioNr = 2 And Not AlleRelCommon.IsSO2R
                                Call SetFrequency(14035, True, False, False, True)
                                Me.VFOBFrequency = 14035
                            Case AlleRelCommon.IsSO2R And RadioNr = 2
                                Call SetFrequency(21025, True, False, False, True)
                                Me.VFOAFrequency = 21025
                        End Select


                    ' All digital modes share the defaults 14070, 14080 and 21070 for the same
                    ' three slots.
                    Case "RTTY", "RTTY-R", "PSK", "PSK-R", "AFSK", "AFSK-R"
                        Select True
                            Case RadioNr = 1
                                Call SetFrequency(14070, True, False, False, True)
                                Me.VFOAFrequency = 14070
                            Case RadioNr = 2 And Not AlleRelCommon.IsSO2R
                                Call SetFrequency(14080, True, False, False, True)
                                Me.VFOBFrequency = 14080
                            Case AlleRelCommon.IsSO2R And RadioNr = 2
                                Call SetFrequency(21070, True, False, False, True)
                                Me.VFOAFrequency = 21070
                        End Select

                    ' Unrecognised modes fall back to the phone frequencies without changing Mode.
                    Case Else
                        Select True
                            Case RadioNr = 1
                                Call SetFrequency(14200, True, False, False, True)
                                Me.VFOAFrequency = 14200
                            Case RadioNr = 2 And Not AlleRelCommon.IsSO2R
                                Call SetFrequency(14230, True, False, False, True)
                                Me.VFOBFrequency = 14230
                            Case AlleRelCommon.IsSO2R And RadioNr = 2
                                Call SetFrequency(21300, True, False, False, True)
                                Me.VFOAFrequency = 21300
                        End Select
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys the transmitter with SetXmit(True) only when the radio codec is in use, PTT runs via
    ''' the radio for SSB, and the radio type is in the list. Other types return without keying, so
    ''' recording must then be keyed some other way.
    ''' </summary>
    Public Sub VoiceCodecStartRecording()
        Try
            If Not Me.IsRadioCodec Then Exit Sub
            If Me.RadioInterfaceType = RadioCodes.kNoRadio Then Exit Sub
            If AlleRelCommon.IsNotObject(Me.Port) Then Exit Sub
            If Not Me.Port.IsPTTviaRadioSsb Then Exit Sub

            Select Case Me.Port.RadioType

                Case kTS890, kK3, kK4, kFTDX10, kFTX1, kFT710, kFTDX101D, kFTDX3000,
                     311, 325, 335, 336, 346, 351,
                     394, 399, 400, 410, 460

                    Me.SetXmit(True)

            End Select

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same guards and type list as VoiceCodecStartRecording, so SetXmit(False) reaches
    ''' exactly the radios that were keyed at the start of recording.
    ''' </summary>
    Public Sub VoiceCodecEndRecording()
        Try

            If Not Me.IsRadioCodec Then Exit Sub
            If Me.RadioInterfaceType = RadioCodes.kNoRadio Then Exit Sub
            If AlleRelCommon.IsNotObject(Me.Port) Then Exit Sub
            If Not Me.Port.IsPTTviaRadioSsb Then Exit Sub

            Select Case Me.Port.RadioType

                Case kTS890, kK3, kK4, kFTDX10, kFTX1, kFT710, kFTDX101D, kFTDX3000,
                     311, 325, 335, 336, 346, 351,
                     394, 399, 400, 410, 460

                    SetXmit(False)

            End Select


        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' RadioCodecEnabled blocks a second enable. The flag is set before any command is sent, so it
    ''' stays True even if sending raises. Icom-type radios queue the codec-on string with code 6.
    ''' Flex first sends the DAX query, and the K4 first sends the mic-selection query; both then
    ''' send the codec-on string.
    ''' </summary>
    Public Sub EnableVoiceCodec()
        Try

            If Not IsRadioCodec Then Exit Sub
            If Me.RadioInterfaceType = RadioCodes.kNoRadio Then Exit Sub
            If AlleRelCommon.IsNotObject(Me.Port) Then Exit Sub
            If Not Me.Port.IsPTTviaRadioSsb Then Exit Sub
            If RadioCodecEnabled = True Then Exit Sub
            RadioCodecEnabled = True
            Select Case Me.Port.RadioType
            ' New type radio's using Cat Manager
                Case kIC705, kIC9100, kIC7300, kIC7300MK2, kIC7410, kIC905,
                     392, 393, 394, 399, 400, 410, 460

                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(6, sDvkCodecOn(RadioNr), "")
                    End If

                Case kFlex6000

                    Me.Output(sGetDax(RadioNr))
                    Me.Output(sDvkCodecOn(RadioNr))

                Case kFTDX10, kFTX1, kFT710, kFT991a, kFTDX101D, kFTDX3000

                    Me.Output(sDvkCodecOn(RadioNr))

                Case kK4
                    'Audio routing using Menu setting
                    Me.Output(sGetMicSelection(RadioNr))
                    Me.Output(sDvkCodecOn(RadioNr))

            End Select

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' The flag is cleared only after all guards pass, so an early exit leaves RadioCodecEnabled
    ''' unchanged. Flex sends codec-off only while IsDaxOn is False. The K4 restores a stored
    ''' MicSelection from 0 to 4 directly; for example, 2 sends "MI2;". Any other MicSelection value
    ''' gets the codec-off string instead.
    ''' </summary>
    Public Sub DisableVoiceCodec()
        Try

            If Not IsRadioCodec Then Exit Sub
            If Me.RadioInterfaceType = RadioCodes.kNoRadio Then Exit Sub
            If AlleRelCommon.IsNotObject(Me.Port) Then Exit Sub
            If Not Me.Port.IsPTTviaRadioSsb Then Exit Sub
            RadioCodecEnabled = False

            Select Case Me.Port.RadioType

                Case kIC705, kIC9100, kIC7300, kIC7300MK2, kIC7410, kIC905,
                     392, 393, 394, 399, 400, 410, 460

                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(6, sDvkCodecOff(RadioNr), "")
                    End If

                Case kFlex6000

                    If IsDaxOn = False Then
                        Output(sDvkCodecOff(RadioNr))
                    End If

                Case kFTDX10, kFTX1, kFT710, kFT991a, kFTDX101D, kFTDX3000

                    Output(sDvkCodecOff(RadioNr))

                Case kK4

                    If MicSelection > -1 AndAlso MicSelection < 5 Then
                        Me.Output("MI" & CStr(MicSelection) & ";")
                    Else
                        Output(sDvkCodecOff(RadioNr))
                    End If

            End Select


        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors EnableVoiceCodec but is gated on digital PTT via the radio and sends the data
    ''' strings. It shares RadioCodecEnabled with the voice path, so after either enable, the other
    ''' enable exits until a disable clears the flag.
    ''' </summary>
    Public Sub EnableDataCodec()
        Try


            If Not IsRadioCodec Then Exit Sub
            If Me.RadioInterfaceType = RadioCodes.kNoRadio Then Exit Sub
            If AlleRelCommon.IsNotObject(Me.Port) Then Exit Sub
            If Not Me.Port.IsPTTviaRadioDigital Then Exit Sub
            If RadioCodecEnabled = True Then Exit Sub
            RadioCodecEnabled = True

            Select Case Me.Port.RadioType

                Case kIC705, kIC9100, kIC7300, kIC7300MK2, kIC7410, kIC905,
                     392, 393, 394, 399, 400, 410, 460

                    'New type radio's using Cat Manager
                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(6, sDataCodecOn(RadioNr), "")
                    End If

                Case kFlex6000

                    Me.Output(sGetDax(RadioNr))
                    Me.Output(sDataCodecOn(RadioNr))

                Case kFTDX10, kFTX1, kFT710, kFT991a, kFTDX101D, kFTDX3000

                    Me.Output(sDataCodecOn(RadioNr))

                Case kK4

                    Me.Output(sGetMicSelection(RadioNr))
                    Me.Output(sDataCodecOn(RadioNr))

            End Select

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike DisableVoiceCodec, this clears the flag before any guard, so every call resets it
    ''' even when nothing is sent.
    ''' </summary>
    Public Sub DisableDataCodec()
        Try
            RadioCodecEnabled = False

            If Not IsRadioCodec Then Exit Sub
            If Me.RadioInterfaceType = RadioCodes.kNoRadio Then Exit Sub
            If AlleRelCommon.IsNotObject(Me.Port) Then Exit Sub
            If Not Me.Port.IsPTTviaRadioDigital Then Exit Sub
            ' When the port is set to skip the codec disable for digital modes, the radio keeps
            ' its codec state while the flag still reads False.
            If Me.Port.IsRadioCodecDigiDisable Then Exit Sub

            Select Case Me.Port.RadioType

                Case kIC705, kIC9100, kIC7300, kIC7300MK2, kIC7410, kIC905,
                     392, 393, 394, 399, 400, 410, 460

                    'New type radio's using Cat Manager
                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(6, sDataCodecOff(RadioNr), "")
                    End If

                Case kFlex6000
                    If IsDaxOn = False Then
                        Output(sDataCodecOff(RadioNr))
                    End If

                Case kFTDX10, kFTX1, kFT710, kFT991a, kFTDX101D, kFTDX3000

                    Output(sDataCodecOff(RadioNr))

                Case kK4

                    If MicSelection > -1 AndAlso MicSelection < 5 Then
                        Me.Output("MI" & CStr(MicSelection) & ";")
                    Else
                        Output(sDataCodecOff(RadioNr))
                    End If

            End Select

        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Sets the mic gain to zero for the radio families listed; any other type is left untouched.
    ''' Elecraft and Flex radios send a gain query before the zero-gain command. Orion sends its TM
    ''' query and then a zero level. The listed Yaesu models also send "VX0;", which turns VOX off.
    ''' </summary>
    Public Sub MuteMic()

        Try

            If Me.RadioInterfaceType = RadioCodes.kNoRadio Then Exit Sub
            If AlleRelCommon.IsNotObject(Me.Port) Then Exit Sub

            Select Case Me.Port.RadioType

                Case kOrion
                    Output("?TM" & vbCr & "*TM0" & vbCr)

                Case kK3, kKX3, kK4
                    Output("MG;")
                    Output("MG000;")

                Case kFlexRX2, kFlex, kFlex6000
                    Output("ZZMG;")
                    Output("ZZMG000;")

                Case kFTDX10, kFTX1, kFT710, kFTDX101D
                    Output("MG000;")
                    Output("VX0;")

            End Select


        Catch ex As Exception
            HandleError(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Restores the gain only when MicLevel is above 0, so a zero level leaves the radio muted. The
    ''' level is padded to three digits by taking the right three characters of "00" plus the
    ''' number. For example, 7 gives "MG007;", 45 gives "0045", which becomes "045", and 1234 gives
    ''' "234".
    ''' </summary>
    Public Sub ResetMic()

        Try

            If Me.RadioInterfaceType = RadioCodes.kNoRadio Then Exit Sub
            If AlleRelCommon.IsNotObject(Me.Port) Then Exit Sub

            If MicLevel > 0 Then

                Select Case Me.Port.RadioType

                    Case kOrion
                        Output("*TM" & MicLevel & Chr(13))
                        ' The Orion command is sent twice in a row, each time ending in a carriage
                        ' return.
                        Output("*TM" & MicLevel & Chr(13))

                    Case kK3, kKX3, kK4
                        Output("MG" + Microsoft.VisualBasic.Right$("00" & CStr(MicLevel), 3) & ";")

                    Case kFlexRX2, kFlex, kFlex6000
                        Output("ZZMG" & Microsoft.VisualBasic.Right$("00" & CStr(MicLevel), 3) & ";")

                    Case kFTX1
                        Output("MG" & Microsoft.VisualBasic.Right$("00" & CStr(MicLevel), 3) & ";")

                    Case kFTDX10, kFT710, kFTDX101D
                        Output("MG" & Microsoft.VisualBasic.Right$("00" & CStr(MicLevel), 3) & ";")
                        ' VOX is turned back on only for these three Yaesu models and only when
                        ' Vox is True.
                        If Vox = True Then Output("VX1" & ";")

                End Select
            End If

        Catch ex As Exception
            HandleError(ex)
        End Try


    End Sub

End Class
End Namespace
