' Fills per-radio command tables with the text strings sent to a radio for each action, and picks
' the set by a model code. One routine switches on the model code. It writes semicolon-terminated
' command strings into module-level arrays indexed by the radio number, so later senders only look
' up that radio's entry. The flags IsSO2V, IsSO1V and IsReverseCW choose between variants, and for
' radio number 2 under either SO flag most branches switch to alternate command spellings. Entries
' a branch does not assign keep whatever value they held before, so re-running setup for a slot
' with a different model can leave strings from the earlier model in place.
Imports System.Collections.Concurrent
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.CallType
Imports AlleRel.Net

Namespace AlleRel.Net
Partial Module RadioCodes

    ''' <summary>
    ''' Writes the command strings for slot RadioNR according to rCode. Both parameters are ByRef,
    ''' but neither is changed here. A code that matches no Case leaves every array untouched.
    ''' RadioNR indexes each array directly, so it must lie within the arrays' bounds. Several
    ''' branches set IsSo2VRadio to True when IsSO2V is set, and no branch ever sets it back to
    ''' False.
    ''' </summary>
    Private Sub SetUpKenwoodCodes(ByRef rCode As Short, ByRef RadioNR As Short)
        Select Case rCode
            Case kTS890 'Kenwood TS-590S
                ' Only raises the shared flag. If IsSO2V is False, the flag keeps its previous
                ' value, which may still be True from an earlier call.
                If IsSO2V Then IsSo2VRadio = True
                sInitRadio(RadioNR) = "AI0;MV0;"
                sDeInitRadio(RadioNR) = ""
                ' With IsSO2V the poll string gets an extra OM1; entry right after OM0;, so both
                ' OM forms are queried in one pass.
                If IsSO2V Then
                    sGetInfo(RadioNR) = "FA;FB;FR;AG;OM0;OM1;TB;RF;RT;"
                Else
                    sGetInfo(RadioNR) = "FA;FB;FR;AG;OM0;TB;RF;RT;"
                End If
                ' Two flags pick the CW string: reverse picks digit 7 over 3, and the SO2V/SO1V
                ' radio-2 test picks OM1 over OM0. Example: IsReverseCW(2) True, IsSO1V True and
                ' RadioNR 2 give "OM17;", while the same flags with RadioNR 1 give "OM07;".
                If IsReverseCW(RadioNR) Then
                    If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                        sCWMode(RadioNR) = "OM17;"
                    Else
                        sCWMode(RadioNR) = "OM07;"
                    End If
                Else
                    If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                        sCWMode(RadioNR) = "OM13;"
                    Else
                        sCWMode(RadioNR) = "OM03;"
                    End If
                End If
                ' Uses the same radio-2 test as CW. Each mode string keeps its final character,
                ' and only the digit after OM changes from 0 to 1, e.g. USB "OM02;" becomes
                ' "OM12;".
                If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                    sUSBMode(RadioNR) = "OM12;"
                    sLSBMode(RadioNR) = "OM11;"
                    sRTTYMode(RadioNR) = "OM16;"
                    sRTTYrMode(RadioNR) = "OM19;"
                    sAMMode(RadioNR) = "OM15;"
                    sFMMode(RadioNR) = "OM14;"
                    sPSKMode(RadioNR) = "OM1A;"
                    sPSKrMode(RadioNR) = "OM1B;"
                    sAFSKMode(RadioNR) = "OM1C;"
                    sAFSKrMode(RadioNR) = "OM1D;"
                Else
                    sUSBMode(RadioNR) = "OM02;"
                    sLSBMode(RadioNR) = "OM01;"
                    sRTTYMode(RadioNR) = "OM06;"
                    sRTTYrMode(RadioNR) = "OM09;"
                    sAMMode(RadioNR) = "OM05;"
                    sFMMode(RadioNR) = "OM04;"
                    sPSKMode(RadioNR) = "OM0A;"
                    sPSKrMode(RadioNR) = "OM0B;"
                    sAFSKMode(RadioNR) = "OM0C;"
                    sAFSKrMode(RadioNR) = "OM0D;"
                End If

                ' Filter strings here ignore the radio-2 test, so both slots get the same FL
                ' strings. Narrow and wide differ only in the last digit for SSB, CW and digital
                ' alike.
                sSSBNarrow(RadioNR) = "FL00;"
                sSSBWide(RadioNR) = "FL01;"
                sCWNarrow(RadioNR) = "FL00;"
                sCWWide(RadioNR) = "FL01;"
                sDigiNarrow(RadioNR) = "FL00;"
                sDigiWide(RadioNR) = "FL01;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                ' Transmit-on is TX0; here, while the codec and AFSK-enable entries below use
                ' TX1;. All of the matching off entries share RX;.
                sXMITOn(RadioNR) = "TX0;"
                sXMITOff(RadioNR) = "RX;"
                sVFOARx(RadioNR) = "FR0;"
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = "FR1;"
                sVFOBTx(RadioNR) = "FT1;"
                ' Every branch except the last stores empty strings for split on and off. The last
                ' branch is the only one with SP1;/SP0;.
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                ' sSwapVfos and sAEqualB are assigned only in this branch and in the kK2, kK3, kK4
                ' and kKX3 branches. Other models leave earlier values in place.
                sSwapVfos(RadioNR) = "EC;"
                sAEqualB(RadioNR) = "VV;"

                ' The four antenna strings differ only in the two digits after AN. The first digit
                ' follows the antenna number, and the second is 1 for the Rx entries.
                sAnt1(RadioNR) = "AN1099;"
                sAnt1Rx(RadioNR) = "AN1199;"
                sAnt2(RadioNR) = "AN2099;"
                sAnt2Rx(RadioNR) = "AN2199;"
                sDvkCodecOn(RadioNR) = "TX1;"
                sDvkCodecOff(RadioNR) = "RX;"
                sDataCodecOn(RadioNR) = "TX1;"
                sDataCodecOff(RadioNR) = "RX;"
                ' The DVK stop is one string of eight PB commands in fixed order. The kTS990
                ' branch reuses the identical string.
                sStopDvk(RadioNR) = "PB01;PB110;PB120;PB130;PB140;PB150;PB160;PB00;"
                sAfskInputEnable(RadioNR) = "TX1;"
            Case kTS990 'Kenwood TS-890S
                If IsSO2V Then IsSo2VRadio = True

                ' Init sends only AI0;, without the MV0; that the previous branch appends.
                sInitRadio(RadioNR) = "AI0;"
                sDeInitRadio(RadioNR) = ""
                If IsSO2V Then
                    sGetInfo(RadioNR) = "IF;FA;FB;AG0;OM0;OM1;SB;TR;"
                Else
                    sGetInfo(RadioNR) = "IF;FA;FB;AG0;OM0;SB;TR;"
                End If
                ' For radio 2 under SO2V/SO1V the mode command is wrapped in CB1; and CB0;, so
                ' CB0; is always the last command of that string. Example: reverse CW on radio 2
                ' yields "CB1;OM17;CB0;", and on radio 1 just "OM07;".
                If IsReverseCW(RadioNR) Then
                    If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                        sCWMode(RadioNR) = "CB1;OM17;CB0;"
                    Else
                        sCWMode(RadioNR) = "OM07;"
                    End If
                Else
                    If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                        sCWMode(RadioNR) = "CB1;OM13;CB0;"
                    Else
                        sCWMode(RadioNR) = "OM03;"
                    End If
                End If
                ' Unlike the previous branch, the filter strings here also follow the radio-2
                ' test: the third character after FL becomes 1, e.g. narrow is "FL010;" instead of
                ' "FL000;".
                If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                    sSSBNarrow(RadioNR) = "FL010;"
                    sSSBWide(RadioNR) = "FL012;"
                    sCWNarrow(RadioNR) = "FL010;"
                    sCWWide(RadioNR) = "FL012;"
                    sDigiNarrow(RadioNR) = "FL010;"
                    sDigiWide(RadioNR) = "FL012;"
                    sUSBMode(RadioNR) = "CB1;OM12;CB0;"
                    sLSBMode(RadioNR) = "CB1;OM11;CB0;"
                    sRTTYMode(RadioNR) = "CB1;OM16;CB0;"
                    sRTTYrMode(RadioNR) = "CB1;OM19;CB0;"
                    sAMMode(RadioNR) = "CB1;OM15;CB0;"
                    sFMMode(RadioNR) = "CB1;OM14;CB0;"
                    sPSKMode(RadioNR) = "CB1;OM1A;CB0;"
                    sPSKrMode(RadioNR) = "CB1;OM1B;CB0;"
                    sAFSKMode(RadioNR) = "CB1;OM1C;CB0;"
                    sAFSKrMode(RadioNR) = "CB1;OM1D;CB0;"
                Else
                    sSSBNarrow(RadioNR) = "FL000;"
                    sSSBWide(RadioNR) = "FL002;"
                    sCWNarrow(RadioNR) = "FL000;"
                    sCWWide(RadioNR) = "FL002;"
                    sDigiNarrow(RadioNR) = "FL000;"
                    sDigiWide(RadioNR) = "FL002;"
                    sUSBMode(RadioNR) = "OM02;"
                    sLSBMode(RadioNR) = "OM01;"
                    sRTTYMode(RadioNR) = "OM06;"
                    sRTTYrMode(RadioNR) = "OM09;"
                    sAMMode(RadioNR) = "OM05;"
                    sFMMode(RadioNR) = "OM04;"
                    sPSKMode(RadioNR) = "OM0A;"
                    sPSKrMode(RadioNR) = "OM0B;"
                    sAFSKMode(RadioNR) = "OM0C;"
                    sAFSKrMode(RadioNR) = "OM0D;"
                End If
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                ' Transmit-on is plain TX; in this branch, while the codec entries keep TX1;.
                sXMITOn(RadioNR) = "TX;"
                sXMITOff(RadioNR) = "RX;"
                ' VFO selection uses SB/TB instead of FR/FT. sDualRxOff and sDualRxOn below
                ' receive the same strings as sVFOARx and sVFOBRx.
                sVFOARx(RadioNR) = "SB0;"
                sVFOATx(RadioNR) = "TB0;"
                sVFOBRx(RadioNR) = "SB1;"
                sVFOBTx(RadioNR) = "TB1;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""

                sAnt1(RadioNR) = "AN00109;"
                sAnt1Rx(RadioNR) = "AN00119;"
                sAnt2(RadioNR) = "AN00209;"
                sAnt2Rx(RadioNR) = "AN00219;"
                sDvkCodecOn(RadioNR) = "TX1;"
                sDvkCodecOff(RadioNR) = "RX;"
                sDataCodecOn(RadioNR) = "TX1;"
                sDataCodecOff(RadioNR) = "RX;"
                sStopDvk(RadioNR) = "PB01;PB110;PB120;PB130;PB140;PB150;PB160;PB00;"
                sAfskInputEnable(RadioNR) = "TX1;"
                ' Dual-receive and diversity entries are set only in this branch and in kK3 and
                ' kK4. kKX3 sets dual-receive but not diversity.
                sDualRxOff(RadioNR) = "SB0;"
                sDualRxOn(RadioNR) = "SB1;"
                sDiversityOff(RadioNR) = "TR0;"
                sDiversityOn(RadioNR) = "TR1;"
            ' Shared branch for several codes, kNone included. Nested Select Case and If blocks on
            ' the same rCode refine it, so one code can pick up entries from several of those
            ' blocks.
            Case kNone, kKenwood, kKenwoodSlow, kTS480, kTS590, kTS2000, kExpertSDR
                ' Init sends FR1;IF;FR0; before AI0;, so FR0; is the last FR command sent. kTS940
                ' uses the same init string.
                sInitRadio(RadioNR) = "FR1;IF;FR0;AI0;"
                sDeInitRadio(RadioNR) = ""
                ' kTS480 and kTS2000 add AG0; to the poll, and kTS590 also prefixes DA;. The other
                ' codes here (kNone, kKenwood, kKenwoodSlow, kExpertSDR) get the short IF;FA;FB;
                ' list.
                Select Case rCode
                    Case kTS480, kTS2000
                        sGetInfo(RadioNR) = "IF;FA;FB;AG0;"
                    Case kTS590
                        sGetInfo(RadioNR) = "DA;IF;FA;FB;AG0;"
                    Case Else
                        sGetInfo(RadioNR) = "IF;FA;FB;"
                End Select
                ' Only kTS590 uses single-digit FL strings and appends DA0;/DA1; to mode strings.
                ' AFSK reuses the LSB and USB mode digits with DA1;, e.g. sAFSKMode "MD1;DA1;"
                ' against sLSBMode "MD1;DA0;".
                If rCode = kTS590 Then
                    sSSBNarrow(RadioNR) = "FL2;"
                    sSSBWide(RadioNR) = "FL1;"
                    sCWNarrow(RadioNR) = "FL2;"
                    sCWWide(RadioNR) = "FL1;"
                    sDigiNarrow(RadioNR) = "FL2;"
                    sDigiWide(RadioNR) = "FL1;"
                    If IsReverseCW(RadioNR) Then
                        sCWMode(RadioNR) = "MD7;"
                    Else
                        sCWMode(RadioNR) = "MD3;"
                    End If
                    sUSBMode(RadioNR) = "MD2;DA0;"
                    sLSBMode(RadioNR) = "MD1;DA0;"
                    sAFSKMode(RadioNR) = "MD1;DA1;"
                    sAFSKrMode(RadioNR) = "MD2;DA1;"
                    sRTTYMode(RadioNR) = "MD6;"
                    sRTTYrMode(RadioNR) = "MD9;"
                    sAMMode(RadioNR) = "MD5;"
                    sFMMode(RadioNR) = "MD4;DA0;"
                Else
                    ' The other codes get eight-digit FL strings. Neither path of this branch sets
                    ' PSK entries, and only kTS590 sets AFSK ones, so those arrays keep earlier
                    ' values for the rest.
                    sSSBNarrow(RadioNR) = "FL010007;"
                    sSSBWide(RadioNR) = "FL007007;"
                    sCWNarrow(RadioNR) = "FL009009;"
                    sCWWide(RadioNR) = "FL007007;"
                    sDigiNarrow(RadioNR) = "FL009009;"
                    sDigiWide(RadioNR) = "FL007007;"
                    If IsReverseCW(RadioNR) Then
                        sCWMode(RadioNR) = "MD7;"
                    Else
                        sCWMode(RadioNR) = "MD3;"
                    End If
                    sUSBMode(RadioNR) = "MD2;"
                    sLSBMode(RadioNR) = "MD1;"
                    sRTTYMode(RadioNR) = "MD6;"
                    sRTTYrMode(RadioNR) = "MD9;"
                    sAMMode(RadioNR) = "MD5;"
                    sFMMode(RadioNR) = "MD4;"
                End If
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX;"
                sXMITOff(RadioNR) = "RX;"
                sVFOARx(RadioNR) = "FR0;"
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = "FR1;"
                sVFOBTx(RadioNR) = "FT1;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                ' kTS590 folds the receive choice into a digit of AN. kTS2000 appends an EX
                ' command whose last digit marks the Rx variant. The remaining codes get plain
                ' AN1;/AN2; with empty Rx entries.
                Select Case rCode
                    Case kTS590
                        sAnt1(RadioNR) = "AN109;"
                        sAnt1Rx(RadioNR) = "AN119;"
                        sAnt2(RadioNR) = "AN209;"
                        sAnt2Rx(RadioNR) = "AN219;"
                    Case kTS2000
                        sAnt1(RadioNR) = "AN1;EX01800000;"
                        sAnt1Rx(RadioNR) = "AN1;EX01800001;"
                        sAnt2(RadioNR) = "AN2;EX01800000;"
                        sAnt2Rx(RadioNR) = "AN2;EX01800001;"
                    Case Else
                        sAnt1(RadioNR) = "AN1;"
                        sAnt1Rx(RadioNR) = ""
                        sAnt2(RadioNR) = "AN2;"
                        sAnt2Rx(RadioNR) = ""
                End Select
                ' Only kTS590 gets codec and DVK-stop strings here, and kTS480 and kExpertSDR get
                ' codec on/off in the next block. kNone, kKenwood, kKenwoodSlow and kTS2000
                ' receive none of these.
                If rCode = kTS590 Then
                    sDvkCodecOn(RadioNR) = "TX1;"
                    sDvkCodecOff(RadioNR) = "RX;"
                    sDataCodecOn(RadioNR) = "TX1;"
                    sDataCodecOff(RadioNR) = "RX;"
                    sStopDvk(RadioNR) = "PB0;"
                End If
                Select Case rCode
                    Case kTS480, kExpertSDR
                        sDvkCodecOn(RadioNR) = "TX1;"
                        sDvkCodecOff(RadioNR) = "RX;"
                End Select
                ' Within this branch, AFSK input enable is set only for kTS480 and kTS590.
                Select Case rCode
                    Case kTS480, kTS590
                        sAfskInputEnable(RadioNR) = "TX1;"
                End Select
            Case kK2 'Kenwood TS-480
                ' K22; appears in init and is sent before every FW and SW command in this branch.
                ' Swap VFO is explicitly set to an empty string.
                sInitRadio(RadioNR) = "AI0;K22;FR0;IF;"
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "IF;FA;FB;"
                sSSBNarrow(RadioNR) = "K22;FW00004;"
                sSSBWide(RadioNR) = "K22;FW00001;"
                sCWNarrow(RadioNR) = "K22;FW00004;"
                sCWWide(RadioNR) = "K22;FW00001;"
                If IsReverseCW(RadioNR) Then
                    sCWMode(RadioNR) = "MD7;"
                Else
                    sCWMode(RadioNR) = "MD3;"
                End If
                sDigiNarrow(RadioNR) = "K22;FW00004;"
                sDigiWide(RadioNR) = "K22;FW00001;"
                sUSBMode(RadioNR) = "MD2;"
                sLSBMode(RadioNR) = "MD1;"
                ' MD6; and MD9; go to the AFSK entries here. sRTTYMode and sRTTYrMode are not
                ' assigned in this branch and keep earlier values.
                sAFSKMode(RadioNR) = "MD6;"
                sAFSKrMode(RadioNR) = "MD9;"
                sAMMode(RadioNR) = "MD5;"
                sFMMode(RadioNR) = "MD4;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX;"
                sXMITOff(RadioNR) = "RX;"
                sVFOARx(RadioNR) = "FR0;"
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = "FR1;"
                sVFOBTx(RadioNR) = "FT1;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                sSwapVfos(RadioNR) = ""
                sAEqualB(RadioNR) = "K22;SW10;"
                ' The antenna Rx entries are empty. Codec, DVK-stop and AFSK-enable entries are
                ' not assigned in this branch.
                sAnt1(RadioNR) = "AN1;"
                sAnt1Rx(RadioNR) = ""
                sAnt2(RadioNR) = "AN2;"
                sAnt2Rx(RadioNR) = ""

            Case kK3 ' Kenwood TS-990
                If IsSO2V Then IsSo2VRadio = True
                ' Init sends K31; between AI0; and IF;, and the poll list includes MD$; next to
                ' the plain queries.
                sInitRadio(RadioNR) = "AI0;K31;IF;"
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "FA;FB;MD$;SB;DV;AG;IF;"
                ' SSB filter strings append an IS command after FW, while CW and digital filters
                ' send FW alone.
                sSSBNarrow(RadioNR) = "FW0200;IS 1200;"
                sSSBWide(RadioNR) = "FW0240;IS 1400;"
                sCWNarrow(RadioNR) = "FW0025;"
                sCWWide(RadioNR) = "FW0060;"
                sDigiNarrow(RadioNR) = "FW0030;"
                sDigiWide(RadioNR) = "FW0060;"
                ' Each mode command appears twice in one string, and data modes repeat the MD/DT
                ' pair, e.g. RTTY is "MD6;DT2;MD6;DT2;". RTTY, PSK and AFSK share MD6/MD9 and
                ' differ only in the DT digit: 2, 0 or 1.
                If IsReverseCW(RadioNR) Then
                    sCWMode(RadioNR) = "MD7;MD7;"
                Else
                    sCWMode(RadioNR) = "MD3;MD3;"
                End If
                sUSBMode(RadioNR) = "MD2;MD2;"
                sLSBMode(RadioNR) = "MD1;MD1;"
                sRTTYMode(RadioNR) = "MD6;DT2;MD6;DT2;"
                sRTTYrMode(RadioNR) = "MD9;DT2;MD9;DT2;"
                sPSKMode(RadioNR) = "MD6;DT0;MD6;DT0;"
                sPSKrMode(RadioNR) = "MD9;DT0;MD9;DT0;"
                sAFSKMode(RadioNR) = "MD6;DT1;MD6;DT1;"
                sAFSKrMode(RadioNR) = "MD9;DT1;MD9;DT1;"
                sAMMode(RadioNR) = "MD5;MD5;"
                sFMMode(RadioNR) = "MD4;MD4;"
                ' This test runs after the defaults and overwrites them, so the defaults above are
                ' what radio 1 keeps. Example: RadioNR 2, IsSO2V True and reverse CW end with
                ' "MD$7;MD$7;", and radio 1 with "MD7;MD7;". Filter, RIT and antenna entries are
                ' not touched by this test here.
                If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                    If IsReverseCW(RadioNR) Then
                        sCWMode(RadioNR) = "MD$7;MD$7;"
                    Else
                        sCWMode(RadioNR) = "MD$3;MD$3;"
                    End If
                    sUSBMode(RadioNR) = "MD$2;MD$2;"
                    sLSBMode(RadioNR) = "MD$1;MD$1;"
                    sRTTYMode(RadioNR) = "MD$6;DT2;MD$6;DT2;"
                    sRTTYrMode(RadioNR) = "MD$9;DT2;MD$9;DT2;"
                    sPSKMode(RadioNR) = "MD$6;DT0;MD$6;DT0;"
                    sPSKrMode(RadioNR) = "MD$9;DT0;MD$9;DT0;"
                    sAFSKMode(RadioNR) = "MD$6;DT1;MD$6;DT1;"
                    sAFSKrMode(RadioNR) = "MD$9;DT1;MD$9;DT1;"
                    sAMMode(RadioNR) = "MD$5;MD$5;"
                    sFMMode(RadioNR) = "MD$4;MD$4;"
                End If
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX;"
                sXMITOff(RadioNR) = "RX;"
                ' The VFO receive entries are empty, and only the transmit entries carry FT
                ' commands.
                sVFOARx(RadioNR) = ""
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = ""
                sVFOBTx(RadioNR) = "FT1;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                ' Swap and A=B use SWT codes. Both antenna receive entries below share one SWT25;
                ' string.
                sSwapVfos(RadioNR) = "SWT11;"
                sAEqualB(RadioNR) = "SWT13;"

                sAnt1(RadioNR) = "AN1;"
                sAnt1Rx(RadioNR) = "SWT25;"
                sAnt2(RadioNR) = "AN2;"
                sAnt2Rx(RadioNR) = "SWT25;"
                sDualRxOff(RadioNR) = "SB0;"
                sDualRxOn(RadioNR) = "SB1;"
                sDiversityOff(RadioNR) = "DV0;"
                sDiversityOn(RadioNR) = "DV1;"
                ' DVK stop here is RX;, the same string as transmit off.
                sStopDvk(RadioNR) = "RX;"
            Case kK4 ' Kenwood TS-890S
                If IsSO2V Then IsSo2VRadio = True
                ' Init sends K41; where kK3 sends K31;, and the poll list is identical to kK3's.
                sInitRadio(RadioNR) = "AI0;K41;IF;"
                sDeInitRadio(RadioNR) = ""

                sGetInfo(RadioNR) = "FA;FB;MD$;SB;DV;AG;IF;"
                ' Unlike kK3, each mode string is sent once.
                If IsReverseCW(RadioNR) Then
                    sCWMode(RadioNR) = "MD7;"
                Else
                    sCWMode(RadioNR) = "MD3;"
                End If
                sUSBMode(RadioNR) = "MD2;"
                sLSBMode(RadioNR) = "MD1;"
                sRTTYMode(RadioNR) = "MD6;DT2;"
                sRTTYrMode(RadioNR) = "MD9;DT2;"
                sPSKMode(RadioNR) = "MD6;DT0;"
                sPSKrMode(RadioNR) = "MD9;DT0;"
                sAFSKMode(RadioNR) = "MD6;DT1;"
                sAFSKrMode(RadioNR) = "MD9;DT1;"
                sAMMode(RadioNR) = "MD5;"
                sFMMode(RadioNR) = "MD4;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                ' Both antenna receive entries hold the same AR4; string.
                sAnt1Rx(RadioNR) = "AR4;"
                sAnt2Rx(RadioNR) = "AR4;"
                sSSBNarrow(RadioNR) = "BW0210;"
                sSSBWide(RadioNR) = "BW0240;"
                sCWNarrow(RadioNR) = "BW0040;"
                sCWWide(RadioNR) = "BW0050;"
                sDigiNarrow(RadioNR) = "BW0030;"
                sDigiWide(RadioNR) = "BW0060;"
                ' The radio-2 override here also covers RIT, antenna receive and bandwidth
                ' strings, inserting $ after the command letters, e.g. "BW0210;" becomes
                ' "BW$0210;". The defaults above must stay first, since this block overwrites
                ' them.
                If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                    If IsReverseCW(RadioNR) Then
                        sCWMode(RadioNR) = "MD$7;"
                    Else
                        sCWMode(RadioNR) = "MD$3;"
                    End If
                    sUSBMode(RadioNR) = "MD$2;"
                    sLSBMode(RadioNR) = "MD$1;"
                    sRTTYMode(RadioNR) = "MD$6;DT2;"
                    sRTTYrMode(RadioNR) = "MD$9;DT2;"
                    sPSKMode(RadioNR) = "MD$6;DT0;"
                    sPSKrMode(RadioNR) = "MD$9;DT0;"
                    sAFSKMode(RadioNR) = "MD$6;DT1;"
                    sAFSKrMode(RadioNR) = "MD$9;DT1;"
                    sAMMode(RadioNR) = "MD$5;"
                    sFMMode(RadioNR) = "MD$4;"
                    sClearRIT(RadioNR) = "RC$;"
                    sRITOn(RadioNR) = "RT$1;"
                    sRITOff(RadioNR) = "RT$0;"
                    sAnt1Rx(RadioNR) = "AR$4;"
                    sAnt2Rx(RadioNR) = "AR$4;"

                    sSSBNarrow(RadioNR) = "BW$0210;"
                    sSSBWide(RadioNR) = "BW$0240;"
                    sCWNarrow(RadioNR) = "BW$0040;"
                    sCWWide(RadioNR) = "BW$0050;"
                    sDigiNarrow(RadioNR) = "BW$0030;"
                    sDigiWide(RadioNR) = "BW$0060;"
                End If

                ' The XIT, transmit and VFO entries have no $ form, so both slots get the same
                ' strings.
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX;"
                sXMITOff(RadioNR) = "RX;"
                sVFOARx(RadioNR) = ""
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = ""
                sVFOBTx(RadioNR) = "FT1;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                sSwapVfos(RadioNR) = "AB5;"
                sAEqualB(RadioNR) = "AB0;"
                sAnt1(RadioNR) = "AN1;"
                sAnt2(RadioNR) = "AN2;"
                sDualRxOff(RadioNR) = "SB0;"
                sDualRxOn(RadioNR) = "SB1;"
                sDiversityOff(RadioNR) = "DV0;"
                sDiversityOn(RadioNR) = "DV1;"
                ' Only this branch sets sGetMicSelection. DVK and data codec switching use
                ' MI2;/MI0; here, not TX1;/RX;.
                sGetMicSelection(RadioNR) = "MI;"
                sDvkCodecOn(RadioNR) = "MI2;"
                sDvkCodecOff(RadioNR) = "MI0;"
                sDataCodecOn(RadioNR) = "MI2;"
                sDataCodecOff(RadioNR) = "MI0;"
                sStopDvk(RadioNR) = "PB0;"

            Case kKX3 ' Kenwood TS-2000
                If IsSO2V Then IsSo2VRadio = True
                ' Init, filter and mode strings match kK3, but the poll drops DV;, and this branch
                ' assigns no diversity or antenna entries.
                sInitRadio(RadioNR) = "AI0;K31;IF;"
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "FA;FB;MD$;SB;AG;IF;"
                sSSBNarrow(RadioNR) = "FW0200;IS 1200;"
                sSSBWide(RadioNR) = "FW0240;IS 1400;"
                sCWNarrow(RadioNR) = "FW0025;"
                sCWWide(RadioNR) = "FW0060;"
                sDigiNarrow(RadioNR) = "FW0030;"
                sDigiWide(RadioNR) = "FW0060;"
                If IsReverseCW(RadioNR) Then
                    sCWMode(RadioNR) = "MD7;MD7;"
                Else
                    sCWMode(RadioNR) = "MD3;MD3;"
                End If
                sUSBMode(RadioNR) = "MD2;MD2;"
                sLSBMode(RadioNR) = "MD1;MD1;"
                sRTTYMode(RadioNR) = "MD6;DT2;MD6;DT2;"
                sRTTYrMode(RadioNR) = "MD9;DT2;MD9;DT2;"
                sPSKMode(RadioNR) = "MD6;DT0;MD6;DT0;"
                sPSKrMode(RadioNR) = "MD9;DT0;MD9;DT0;"
                sAFSKMode(RadioNR) = "MD6;DT1;MD6;DT1;"
                sAFSKrMode(RadioNR) = "MD9;DT1;MD9;DT1;"
                sAMMode(RadioNR) = "MD5;MD5;"
                sFMMode(RadioNR) = "MD4;MD4;"
                ' As in kK3, this override runs after the defaults, and only the mode strings gain
                ' the $ form.
                If (IsSO2V Or IsSO1V) And RadioNR = 2 Then
                    If IsReverseCW(RadioNR) Then
                        sCWMode(RadioNR) = "MD$7;MD$7;"
                    Else
                        sCWMode(RadioNR) = "MD$3;MD$3;"
                    End If
                    sUSBMode(RadioNR) = "MD$2;MD$2;"
                    sLSBMode(RadioNR) = "MD$1;MD$1;"
                    sRTTYMode(RadioNR) = "MD$6;DT2;MD$6;DT2;"
                    sRTTYrMode(RadioNR) = "MD$9;DT2;MD$9;DT2;"
                    sPSKMode(RadioNR) = "MD$6;DT0;MD$6;DT0;"
                    sPSKrMode(RadioNR) = "MD$9;DT0;MD$9;DT0;"
                    sAFSKMode(RadioNR) = "MD$6;DT1;MD$6;DT1;"
                    sAFSKrMode(RadioNR) = "MD$9;DT1;MD$9;DT1;"
                    sAMMode(RadioNR) = "MD$5;MD$5;"
                    sFMMode(RadioNR) = "MD$4;MD$4;"
                End If
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX;"
                sXMITOff(RadioNR) = "RX;"
                sVFOARx(RadioNR) = ""
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = ""
                sVFOBTx(RadioNR) = "FT1;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                ' Swap and A=B use SWT24;/SWT25;, where kK3 uses SWT11;/SWT13;.
                sSwapVfos(RadioNR) = "SWT24;"
                sAEqualB(RadioNR) = "SWT25;"
                sDualRxOff(RadioNR) = "SB0;"
                sDualRxOn(RadioNR) = "SB1;"
                ' As in kK3, DVK stop reuses the transmit-off string RX;.
                sStopDvk(RadioNR) = "RX;"
            Case kTS940
                ' Init, poll and FL filter strings match the non-kTS590 path of the shared branch.
                sInitRadio(RadioNR) = "FR1;IF;FR0;AI0;"
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "IF;FA;FB;"
                sSSBNarrow(RadioNR) = "FL010007;"
                sSSBWide(RadioNR) = "FL007007;"
                sCWNarrow(RadioNR) = "FL009009;"
                sCWWide(RadioNR) = "FL007007;"
                If IsReverseCW(RadioNR) Then
                    sCWMode(RadioNR) = "MD7;"
                Else
                    sCWMode(RadioNR) = "MD3;"
                End If


                sDigiNarrow(RadioNR) = "FL009009;"
                sDigiWide(RadioNR) = "FL007007;"
                sUSBMode(RadioNR) = "MD2;"
                sLSBMode(RadioNR) = "MD1;"
                sRTTYMode(RadioNR) = "MD6;"
                sRTTYrMode(RadioNR) = "MD9;"
                sAMMode(RadioNR) = "MD5;"
                sFMMode(RadioNR) = "MD4;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX;"
                sXMITOff(RadioNR) = "RX;"
                ' VFO selection uses FN, with the same string for receive and transmit on each
                ' VFO. Antenna, codec, DVK, AFSK, PSK and swap entries are not assigned in this
                ' branch.
                sVFOARx(RadioNR) = "FN0;"
                sVFOATx(RadioNR) = "FN0;"
                sVFOBRx(RadioNR) = "FN1;"
                sVFOBTx(RadioNR) = "FN1;"
                ' This is the only branch that stores non-empty split commands.
                sSplitOn(RadioNR) = "SP1;"
                sSplitOff(RadioNR) = "SP0;"

        End Select
    End Sub


End Module
End Namespace
