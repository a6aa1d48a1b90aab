Option Explicit On

Namespace AlleRel.Net
Partial Module RadioCodes

    ''' <summary>
    ''' The command strings of the Ten-Tec codes (500 to 549). The Orion and Eagle take ASCII
    ''' commands ended by CR and answer "@AF", "@BF", "@RMM", "@RMR", "@KV", "@UC", "@UM" as
    ''' InterpretOrionResponse and InterpretEagleResponse read them; the poll is sent one command at
    ''' a time by TentecGetInformation. The Jupiter, Omni VII and Argonaut take the binary-style
    ''' "*"/"?" commands that InterpretJupiterResponse and InterpretArgonautResponse read (mode
    ''' digits 0 AM, 1 USB, 2 LSB, 3 CW, 4 FM, 5 CW-R, 6 RTTY). Filter strings come from the
    ''' operator's own settings (SetUpWideNarrow).
    ''' </summary>
    Private Sub SetUpTentecCodes(ByRef rCode As Short, ByRef RadioNR As Short)
        Select Case rCode
            Case kOrion, kEagle
                sInitRadio(RadioNR) = ""
                sDeInitRadio(RadioNR) = ""
                If rCode = kOrion Then
                    sGetInfo(RadioNR) = "?AF" & vbCr & "?BF" & vbCr & "?RMM" & vbCr & "?RSM" & vbCr & "?RMR" & vbCr & "?KV" & vbCr & "?UC" & vbCr & "?UM" & vbCr
                Else
                    sGetInfo(RadioNR) = "?AF" & vbCr & "?BF" & vbCr & "?RMM" & vbCr & "?KV" & vbCr
                End If
                sUSBMode(RadioNR) = "*RMM0" & vbCr
                sLSBMode(RadioNR) = "*RMM1" & vbCr
                sCWMode(RadioNR) = If(IsReverseCW(RadioNR), "*RMM3", "*RMM2") & vbCr
                sAMMode(RadioNR) = "*RMM4" & vbCr
                sFMMode(RadioNR) = "*RMM5" & vbCr
                sRTTYMode(RadioNR) = If(rCode = kOrion, "*RMM6", "*RMM0") & vbCr
                sRTTYrMode(RadioNR) = sRTTYMode(RadioNR)
                sAFSKMode(RadioNR) = "*RMM0" & vbCr
                sAFSKrMode(RadioNR) = "*RMM1" & vbCr
                sPSKMode(RadioNR) = "*RMM0" & vbCr
                sPSKrMode(RadioNR) = "*RMM1" & vbCr
                sClearRIT(RadioNR) = "*RMR0" & vbCr
                sXMITOn(RadioNR) = "*TK" & vbCr
                sXMITOff(RadioNR) = "*TU" & vbCr
                ' "*KV" names the VFO of the main receiver, the sub receiver and the transmitter;
                ' the "@KV" reply puts the sub receiver's letter into the fifth place.
                sVFOARx(RadioNR) = "*KVAAA" & vbCr
                sVFOATx(RadioNR) = sVFOARx(RadioNR)
                sVFOBRx(RadioNR) = "*KVBBB" & vbCr
                sVFOBTx(RadioNR) = sVFOBRx(RadioNR)
                sSplitOn(RadioNR) = "*KVAAB" & vbCr
                sSplitOff(RadioNR) = "*KVAAA" & vbCr
                sAEqualB(RadioNR) = "*KVABB" & vbCr
                sDualRxOn(RadioNR) = "*UCSMS" & vbCr
                sDualRxOff(RadioNR) = "*UCSSS" & vbCr

            Case kJupiter, kOmniVII, kArgonaut
                sInitRadio(RadioNR) = ""
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "?A" & vbCr & "?B" & vbCr & "?M" & vbCr & "?O" & vbCr
                ' Main and sub receiver take the same mode.
                sAMMode(RadioNR) = "*M00" & vbCr
                sUSBMode(RadioNR) = "*M11" & vbCr
                sLSBMode(RadioNR) = "*M22" & vbCr
                sCWMode(RadioNR) = If(IsReverseCW(RadioNR) AndAlso rCode <> kArgonaut, "*M55", "*M33") & vbCr
                sFMMode(RadioNR) = "*M44" & vbCr
                sRTTYMode(RadioNR) = If(rCode = kArgonaut, "*M22", "*M66") & vbCr
                sRTTYrMode(RadioNR) = sRTTYMode(RadioNR)
                sAFSKMode(RadioNR) = "*M11" & vbCr
                sAFSKrMode(RadioNR) = "*M22" & vbCr
                sPSKMode(RadioNR) = "*M11" & vbCr
                sPSKrMode(RadioNR) = "*M22" & vbCr
                sSplitOn(RadioNR) = "*O1" & vbCr
                sSplitOff(RadioNR) = "*O0" & vbCr
                sVFOARx(RadioNR) = "*EVA" & vbCr
                sVFOATx(RadioNR) = sVFOARx(RadioNR)
                sVFOBRx(RadioNR) = "*EVB" & vbCr
                sVFOBTx(RadioNR) = sVFOBRx(RadioNR)
        End Select
    End Sub

    ''' <summary>
    ''' The command strings of the codes outside the makers' blocks that have a text protocol the
    ''' program reads back: the Flex radios (550 to 552, "ZZ" commands ended by ";" as RxFlexComm
    ''' takes them, mode codes as InterpretFlexResponse reads them) and a radio served by the
    ''' Hamlib daemon (55, extended commands ended by LF, answered "get_freq:", "get_mode:",
    ''' "get_rit:", "get_split_freq:"; ParseB4Output sends the poll one command at a time). The
    ''' RS2000 (50) and DX77 (90) keep the empty defaults: the program sends them frequencies only.
    ''' </summary>
    Private Sub SetUpOtherCodes(ByRef rCode As Short, ByRef RadioNR As Short)
        Select Case rCode
            Case kFlexRX2, kFlex, kFlex6000
                sInitRadio(RadioNR) = "ZZAI0;"
                sDeInitRadio(RadioNR) = ""
                If rCode = kFlex6000 Then
                    sGetInfo(RadioNR) = "ZZIF;ZZFA;ZZFB;ZZMD;ZZME;ZZRG;ZZAG;ZZDE;ZZMB;ZZSW;"
                Else
                    sGetInfo(RadioNR) = "ZZIF;ZZFB;ZZAG;ZZSY;ZZRS;ZZSW;ZZDE;"
                End If
                sLSBMode(RadioNR) = "ZZMD00;"
                sUSBMode(RadioNR) = "ZZMD01;"
                sCWMode(RadioNR) = If(IsReverseCW(RadioNR), "ZZMD03;", "ZZMD04;")
                sFMMode(RadioNR) = "ZZMD05;"
                sAMMode(RadioNR) = "ZZMD06;"
                sAFSKrMode(RadioNR) = "ZZMD07;"
                sAFSKMode(RadioNR) = "ZZMD09;"
                sRTTYMode(RadioNR) = If(rCode = kFlex6000, "ZZMD30;", "ZZMD07;")
                sRTTYrMode(RadioNR) = sRTTYMode(RadioNR)
                sPSKMode(RadioNR) = "ZZMD09;"
                sPSKrMode(RadioNR) = "ZZMD07;"
                sClearRIT(RadioNR) = "ZZRC;"
                sRITOn(RadioNR) = "ZZRT1;"
                sRITOff(RadioNR) = "ZZRT0;"
                sXITOn(RadioNR) = "ZZXS1;"
                sXITOff(RadioNR) = "ZZXS0;"
                sXMITOn(RadioNR) = "ZZTX1;"
                sXMITOff(RadioNR) = "ZZTX0;"
                sVFOARx(RadioNR) = "ZZSW0;"
                sVFOATx(RadioNR) = "ZZSW0;"
                sVFOBRx(RadioNR) = "ZZSW1;"
                sVFOBTx(RadioNR) = "ZZSW1;"
                sSplitOn(RadioNR) = "ZZSP1;"
                sSplitOff(RadioNR) = "ZZSP0;"
                sSwapVfos(RadioNR) = "ZZVS2;"
                sAEqualB(RadioNR) = "ZZVS0;"
                sDualRxOn(RadioNR) = If(rCode = kFlex6000, "ZZMB0;", "ZZRS1;")
                sDualRxOff(RadioNR) = If(rCode = kFlex6000, "ZZMB1;", "ZZRS0;")
                sDiversityOn(RadioNR) = "ZZDE1;"
                sDiversityOff(RadioNR) = "ZZDE0;"
                sDvkCodecOn(RadioNR) = "ZZTX1;"
                sDvkCodecOff(RadioNR) = "ZZTX0;"
                sDataCodecOn(RadioNR) = "ZZTX1;"
                sDataCodecOff(RadioNR) = "ZZTX0;"

            Case kHamlib
                sInitRadio(RadioNR) = ""
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "+f" & vbLf & "+m" & vbLf & "+j" & vbLf & "+i" & vbLf
                sLSBMode(RadioNR) = "+M LSB 0" & vbLf
                sUSBMode(RadioNR) = "+M USB 0" & vbLf
                sCWMode(RadioNR) = If(IsReverseCW(RadioNR), "+M CWR 0", "+M CW 0") & vbLf
                sAMMode(RadioNR) = "+M AM 0" & vbLf
                sFMMode(RadioNR) = "+M FM 0" & vbLf
                sRTTYMode(RadioNR) = "+M RTTY 0" & vbLf
                sRTTYrMode(RadioNR) = "+M RTTYR 0" & vbLf
                sAFSKMode(RadioNR) = "+M PKTUSB 0" & vbLf
                sAFSKrMode(RadioNR) = "+M PKTLSB 0" & vbLf
                sPSKMode(RadioNR) = sAFSKMode(RadioNR)
                sPSKrMode(RadioNR) = sAFSKrMode(RadioNR)
                sClearRIT(RadioNR) = "+J 0" & vbLf
                sXMITOn(RadioNR) = "+T 1" & vbLf
                sXMITOff(RadioNR) = "+T 0" & vbLf
                sVFOARx(RadioNR) = "+V VFOA" & vbLf
                sVFOATx(RadioNR) = sVFOARx(RadioNR)
                sVFOBRx(RadioNR) = "+V VFOB" & vbLf
                sVFOBTx(RadioNR) = sVFOBRx(RadioNR)
                sSplitOn(RadioNR) = "+S 1 VFOB" & vbLf
                sSplitOff(RadioNR) = "+S 0 VFOA" & vbLf
        End Select
    End Sub

End Module
End Namespace
