' Fills the per-radio command tables for Icom CI-V style transceivers. Given a model code and a
' radio slot, SetUpIcomCodes builds one byte frame per operation (mode and filter, VFO, split,
' RIT/XIT, antenna, codec, transmit and status reads) and stores it at index RadioNR of shared
' arrays. Every frame has the same layout: two 254 bytes, the radio address from
' kIcomCode(RadioNR), 224, the command and data bytes, and a closing 253. One Select Case on rCode
' picks a model group, If tests inside the group handle per-model differences, and a later
' assignment in a branch replaces an earlier one. kIcomCode, IsReverseCw, IsSO2V and IsSO1V are
' read here, so they need their values before the call; the per-slot polling and spectrum-scope
' flags and the shared IsSo2VRadio flag are raised as side effects.
Namespace AlleRel.Net
Partial Module RadioCodes

    ''' <summary>
    ''' rCode picks the branch; RadioNR is the index written in every array and the index read from
    ''' kIcomCode, IsReverseCw, IsIcomPollingRadio and IsIcomSpectrumScopeRadio. Both parameters are
    ''' ByRef, but this method only reads them. There is no Case Else, so a code that matches no
    ''' case leaves every entry for the slot unchanged. An entry that a branch does not assign also
    ''' keeps its earlier value, so re-running this for a different model can leave frames from the
    ''' previous model in that slot. CByte raises an OverflowException if kIcomCode(RadioNR) is
    ''' outside 0 to 255.
    ''' </summary>
    Private Sub SetUpIcomCodes(ByRef rCode As Short, ByRef RadioNR As Short)

        ' Cases are tested top to bottom and only the first match runs. The named models therefore
        ' take priority over the kMinIcom To kMaxIcom range near the end: a model code that also
        ' falls inside that range still gets its own branch and never the generic frames.
        Select Case rCode
            ' Mode frames in this branch are command 6, a mode byte, then a filter byte (2 for the
            ' narrow entries, 1 for the wide ones), e.g. sCWNarrow ends 6, 3, 2, 253 and sCWWide
            ' ends 6, 3, 1, 253. Unlike most later branches there is no IsReverseCw test, so CW
            ' always uses mode byte 3 here, and no sInitRadio frame is built for these two codes.
            Case kIC775, kIC781                         ' IC-7600, IC-7610
                ' IsSo2VRadio is a single flag shared by all slots, not indexed by RadioNR. It is
                ' set only when IsSO2V is True and the code is kIC781, and nothing in this method
                ' clears it, so once raised it stays True for later calls. The rCode test is
                ' needed because this Case matches two codes.
                If IsSO2V = True And rCode = kIC781 Then IsSo2VRadio = True        ' THis is special for the SO2R radio which is an 7610

                ' Status reads carry only a command byte: 3 for sGetInfo and 4 for sGetMode,
                ' giving six-byte frames. For example, if kIcomCode(RadioNR) held 94, sGetInfo
                ' would be 254, 254, 94, 224, 3, 253.
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 4, 253}

                ' The SSB entries use mode byte 1, the same byte as sUSBMode, and the LSB entries
                ' use 0. Several entries below are byte-identical: sSSBWide equals sUSBMode,
                ' sLSBWide equals sLSBMode, sCWWide equals sCWMode, and sDigiWide equals
                ' sRTTYMode, because each mode entry uses the wide filter byte 1.
                sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 2, 253}
                sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 2, 253}
                sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 2, 253}
                sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                ' AM and FM carry a filter byte of 1 in this branch, so they are eight bytes long,
                ' while the next branch builds them with no filter byte.
                sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 2, 1, 253}
                sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 5, 1, 253}

                'even though the 7600 does not respond to the code below, we will put them in there so at least the commands will be visible for the commander 
                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                ' The transmit frames differ only in the last data byte after 28, 0: 1 for on and
                ' 0 for off.
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}

                ' For kIC775 both receive-VFO entries get the 7, 176 frame that sSwapVfos below
                ' also uses, and sVFOATx, sVFOBTx, sSelectMain and sSelectSub are not assigned, so
                ' they keep whatever the slot held before.
                If rCode = kIC775 Then
                    sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                    sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                Else
                    ' For kIC781, the receive and transmit entries of a VFO are the same frame (7,
                    ' 0 for A and 7, 1 for B). Choosing the Rx or Tx entry therefore sends
                    ' identical bytes; only sSelectMain and sSelectSub use the 208 and 209 forms.
                    sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                    sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                    sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                    sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                    sSelectMain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                    sSelectSub(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                End If
                ' Split is command 15 with data 1 for on and 0 for off. sAEqualB uses 7, 177 in
                ' this branch; the 746, 7300, 821, 9700, G90 and generic branches use 7, 160
                ' instead, so the two forms must not be swapped between groups.
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 177, 253}

                ' The dual-receive entries are 7, 192 for off and 7, 193 for on. The 7610 and 7600
                ' groups also use 7, 194 for sGetDualWatch.
                sDualRxOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 192, 253}
                sDualRxOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 193, 253}

                ' Only kIC775 gets antenna frames here, and they carry a single data byte after
                ' command 18. Later groups use two data bytes, where the second byte picks the
                ' transmit form (0) or the Rx form (1).
                If rCode = kIC775 Then
                    sAnt1(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 253}
                    sAnt2(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 253}
                End If

            ' sInitRadio here is command 15 with data 0, byte-for-byte the same frame as sSplitOff
            ' below. Each model then gets the shared frames of this branch plus the extras from
            ' its own If block. A code listed in more than one block, such as kIC7100, receives
            ' the extras of each block.
            Case kIC746, kIC746Pro, kIC7000, kIC7100, kIC7200, kIC7410, kIC7700      ' IC-7800, IC-7851, IC-7700, IC-785x, IC-7610
                sInitRadio(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 4, 253}
                ' sGetDigMode uses 26, 6 for kIC746Pro, kIC7700, kIC7410 and kIC7100, but 26, 4
                ' for kIC7200. kIC746 and kIC7000 get none. The second frame of each combined
                ' USB/LSB/AFSK entry further down uses the same subcommand for its model, so the
                ' two must be changed together.
                If rCode = kIC746Pro Then sGetDigMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 253}
                If rCode = kIC7200 Then
                    sGetDigMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 4, 253}
                    sGetAFGain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 20, 1, 253}
                End If
                ' kIC7700 is the only model in this group that gets both RIT and XIT frames.
                ' kIC7100 gets RIT only, and the other codes of the group leave these entries
                ' untouched.
                If rCode = kIC7700 Then
                    sGetDigMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 253}
                    sGetSplit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 253}
                    ' Command 33 is the RIT and XIT command of the frames below, while AF gain is
                    ' read with 20, 1. sGetRit reads subcommand 0, sGetRitStatus and sRITOn/sRITOff
                    ' use 1, and sXITOn/sXITOff use 2. The final data byte is 1 for on and 0 for off.
                    sGetRit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 253}
                    sGetRitStatus(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 253}
                    sRITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 1, 253}
                    sRITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 0, 253}
                    sXITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 2, 1, 253}
                    sXITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 2, 0, 253}
                    ' The clear frame is ten bytes long: subcommand 0, the same one sGetRit reads,
                    ' followed by three zero data bytes.
                    sClearRIT(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 0, 0, 0, 253}
                End If
                ' kIC7100 gets the RIT reads, clear and on/off frames but no XIT frames, so sXITOn
                ' and sXITOff keep their earlier contents for that slot. kIC7100 also matches the
                ' next If block.
                If rCode = kIC7100 Then
                    sGetRit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 253}
                    sGetRitStatus(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 253}
                    sClearRIT(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 0, 0, 0, 253}
                    sRITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 1, 253}
                    sRITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 0, 253}
                End If
                ' This block adds sGetSplit and sGetAFGain to kIC7410 and kIC7100. kIC7200 gets
                ' sGetAFGain from its own block above, and kIC7700 gets sGetSplit from its block,
                ' so kIC746, kIC746Pro and kIC7000 get neither read.
                If rCode = kIC7410 Or rCode = kIC7100 Then
                    sGetDigMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 253}
                    sGetSplit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 253}
                    sGetAFGain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 20, 1, 253}
                End If

                ' The filter entries are shared by every model of the group: mode byte, then 2 for
                ' narrow or 1 for wide.
                sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 2, 253}
                sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 2, 253}
                sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                ' With IsReverseCw set for the slot, all three CW entries use mode byte 7 instead
                ' of 3; the filter bytes stay the same. For example, sCWNarrow becomes ..., 6, 7,
                ' 2, 253 rather than ..., 6, 3, 2, 253. The flag is read now, so changing it later
                ' needs another call to rebuild these frames.
                If IsReverseCw(RadioNR) Then
                    sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 1, 253}
                    sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 2, 253}
                    sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 1, 253}
                Else
                    sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                    sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 2, 253}
                    sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                End If
                ' These single-frame USB and LSB entries are the baseline. The If blocks below
                ' replace them for kIC7700, kIC746Pro, kIC7410, kIC7100 and kIC7200, so only
                ' kIC746 and kIC7000 keep them. Those two models also get no sAFSKMode or
                ' sAFSKrMode here.
                sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                ' The reverse RTTY entry uses mode byte 8, where plain RTTY uses 4.
                sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 8, 1, 253}
                ' AM and FM in this group have no filter byte and are seven bytes long, while the
                ' other mode entries have eight.
                sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 2, 253}
                sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 5, 253}

                If rCode = kIC7700 Then
                    ' PSK frames, mode bytes 18 and 19, are built only for kIC7700 in this group.
                    sPSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 18, 1, 253}
                    sPSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 19, 1, 253}
                End If

                ' Each entry here is two complete frames joined in one array, 16 bytes in all.
                ' First comes the mode frame (6, sideband, filter 1, 253), then a 26, 6 frame with
                ' 0 for the plain entry or 1 for the AFSK entry. Tracing sAFSKMode with address a:
                ' 254, 254, a, 224, 6, 0, 1, 253, 254, 254, a, 224, 26, 6, 1, 253. AFSK pairs with
                ' LSB (mode 0) and reverse AFSK with USB (mode 1).
                If rCode = kIC7700 Or rCode = kIC746Pro Then
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 0, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 253}
                End If

                ' The same pairs as the block above, built for kIC7410 and kIC7100. The byte
                ' layout is identical to the kIC7700 and kIC746Pro form, including the 26, 6
                ' second frame.
                If rCode = kIC7410 Or rCode = kIC7100 Then
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 0, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 253}
                End If
                ' kIC7200 uses 26, 4 in the second frame, matching its sGetDigMode, instead of the
                ' 26, 6 the other models in this group use. Apart from that, the pairs are laid
                ' out exactly as above.
                If rCode = kIC7200 Then
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 4, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 4, 1, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 4, 0, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 4, 1, 253}
                End If

                ' The transmit frames are the same for every model in the group.
                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}

                ' VFO selection is command 7 with data 0 for A and 1 for B, and the Rx and Tx
                ' entries of each VFO hold identical bytes.
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                ' This group uses 7, 160 for sAEqualB, unlike the 7, 177 of the kIC775/kIC781
                ' branch.
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 160, 253}

                ' These three models get antenna frames with a single data byte after 18. kIC7700
                ' gets the longer form in the next block, and kIC7000, kIC7100 and kIC7200 get
                ' none.
                If rCode = kIC746 Or rCode = kIC746Pro Or rCode = kIC7410 Then
                    sAnt1(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 253}
                    sAnt2(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 253}
                End If
                ' Each kIC7700 antenna has a transmit entry and an Rx entry. The first data byte
                ' is the antenna index (0 to 3 for antennas 1 to 4), and the second byte is 0 for
                ' the plain entry or 1 for the Rx entry.
                If rCode = kIC7700 Then
                    sAnt1(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 0, 253}
                    sAnt1Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 1, 253}
                    sAnt2(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 0, 253}
                    sAnt2Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 1, 253}
                    sAnt3(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 2, 0, 253}
                    sAnt3Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 2, 1, 253}
                    sAnt4(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 3, 0, 253}
                    sAnt4Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 3, 1, 253}
                End If
                ' Codec frames are 26, 5, a two-byte item number, then a value. The item numbers
                ' and on/off values are per model: here the DVK item is 0, 144 with 3 for on and 2
                ' for off, and the data item is 0, 145 with 3 for on and 1 for off. Because other
                ' models use different items and values, a frame cannot be copied from one model
                ' to another.
                If rCode = kIC7100 Then
                    sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 144, 3, 253}
                    sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 144, 2, 253}
                    sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 145, 3, 253}
                    sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 145, 1, 253}

                End If
                ' kIC7200 uses 26, 3 with a one-byte item, and that byte comes from the constants
                ' kGetRit and kGetFrequency rather than from literals. The constants' values, not
                ' their names, decide what is sent, so changing them alters these frames too.
                ' These frames are nine bytes long, one fewer than the 26, 5 form.
                If rCode = kIC7200 Then
                    sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 3, kGetRit, 3, 253}
                    sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 3, kGetRit, 2, 253}
                    sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 3, kGetFrequency, 3, 253}
                    sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 3, kGetFrequency, 1, 253}
                End If
                ' kIC7410 uses items 0, 56 and 0, 57 with the same on/off values as kIC7100.
                If rCode = kIC7410 Then
                    sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 56, 3, 253}
                    sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 56, 2, 253}
                    sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 57, 3, 253}
                    sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 57, 1, 253}
                End If


            ' For these models both per-slot flags are set to True. This method never sets them
            ' back to False, so a slot that once held one of these models keeps the flags through
            ' later calls for other models.
            Case kIC7300, kIC7300MK2, kIC705, kIC905                     'Icom 746Pro, IC7400, IC7410
                IsIcomPollingRadio(RadioNR) = True
                IsIcomSpectrumScopeRadio(RadioNR) = True

                sInitRadio(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}

                ' Unlike every other frame, this one starts with a long run of 254 bytes instead
                ' of two. The address, 224, command 24, data 1 and the closing 253 follow that
                ' run.
                sPowerOn(RadioNR) = New Byte() {254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, 254, CByte(kIcomCode(RadioNR)), 224, 24, 1, 253}

                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                ' The frequency and mode reads take their command byte from the constants kGetMode
                ' and kGetRitStatus, followed by 0 for VFO A or 1 for VFO B. The names do not
                ' describe these frames; their values are what is sent, so editing those constants
                ' changes these polls.
                sGetVfoAFreq(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetMode, 0, 253}
                sGetVfoBFreq(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetMode, 1, 253}
                sGetVfoAMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 253}
                sGetVfoBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 253}
                ' AF gain (20, 1) and split (15) are read with no data bytes, in the same frame
                ' shape as the status reads of the older groups.
                sGetAFGain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 20, 1, 253}
                sGetSplit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 253}
                sGetRit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 253}
                sGetRitStatus(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 253}
                ' The RIT and XIT switch frames carry one data byte after the subcommand: 1 to
                ' switch on and 0 to switch off.
                sRITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 1, 253}
                sRITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 0, 253}
                sXITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 2, 1, 253}
                sXITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 2, 0, 253}
                sClearRIT(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 0, 0, 0, 253}
                ' This selects which of two forms the mode frames take. When either SO2V or SO1V
                ' is active and the slot is radio 2, the byte after the command is 1; in every
                ' other case it is 0. For example, IsSO1V True with RadioNR 2 puts 1 there, and
                ' the same flags with RadioNR 1 put 0. The two branches differ only in that byte.
                If (IsSO2V = True Or IsSO1V = True) And RadioNR = 2 Then
                    ' The mode frames are the command from kGetRitStatus, the selector byte, the
                    ' mode byte, a byte that is 0 for plain modes, then the filter (2 narrow, 1
                    ' wide). sSSBNarrow for radio 2 is thus ..., kGetRitStatus, 1, 1, 0, 2, 253.
                    sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 2, 253}
                    sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 1, 253}
                    sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 2, 253}
                    sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 1, 253}
                    ' Reverse CW swaps mode byte 3 for 7, as in the older groups. sCWMode carries
                    ' no filter byte and is one byte shorter than sCWNarrow and sCWWide.
                    If IsReverseCw(RadioNR) Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 1, 253}
                    Else
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 1, 253}
                    End If
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 4, 0, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 8, 0, 253}
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 2, 0, 253}
                    sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 5, 0, 253}

                    ' The AFSK entries differ from the USB and LSB entries only in the byte after
                    ' the mode, which is 1 instead of 0. Reverse AFSK pairs with mode 1 and plain
                    ' AFSK with mode 0, the same pairing as the two-frame entries of the older
                    ' groups.
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 1, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 1, 253}
                Else
                    ' The selector byte is 0 here: radio 1, or any slot when neither SO2V nor SO1V
                    ' is on. Apart from that byte, these frames match the branch above byte for
                    ' byte.
                    sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 2, 253}
                    sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 1, 253}
                    sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 2, 253}
                    sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 1, 253}
                    If IsReverseCw(RadioNR) Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 1, 253}
                    Else
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 1, 253}
                    End If
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 4, 0, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 8, 0, 253}
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 2, 0, 253}
                    sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 5, 0, 253}

                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 1, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 1, 253}
                End If
                ' The digital filter entries use 26, 6, then 1, then the filter byte. They have no
                ' selector byte, so radio 1 and radio 2 get the same bytes regardless of SO2V or
                ' SO1V.
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 1, 253}

                'even though the combination of 746 / K3 does not respond to the code below, we will put them in there so at least the commands will be visible for the commander
                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}

                ' This group selects VFOs with 7, 0 and 7, 1, and each Rx entry equals its Tx
                ' entry.
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                ' The swap frame is 7, 176 and the copy frame is 7, 160, as in the 746 group.
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 160, 253}

                ' The codec and stop frames differ per model, so a nested Select Case picks them.
                ' Any model added to the outer Case list also needs an entry here, or its codec
                ' entries keep whatever the slot held before.
                Select Case rCode
                    Case kIC7300
                        sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 102, 3, 253}
                        sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 102, 2, 253}
                        sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 103, 3, 253}
                        sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 103, 1, 253}
                        ' sStopDvk takes its command byte from the constant kGetFrequencyVfoB,
                        ' followed by 0, 0. All four models use the same frame.
                        sStopDvk(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetFrequencyVfoB, 0, 0, 253}
                    Case kIC7300MK2
                        ' kIC7300MK2 uses items 0, 132 and 0, 133. Its on/off values differ from
                        ' kIC7300: DVK uses 1 for on and 0 for off, and data uses 1 for on and 2
                        ' for off.
                        sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 132, 1, 253}
                        sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 132, 0, 253}
                        sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 133, 1, 253}
                        sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 133, 2, 253}
                        sStopDvk(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetFrequencyVfoB, 0, 0, 253}
                    Case kIC705
                        ' kIC705 places its items under high byte 1 (1, 24 and 1, 25) and uses 1
                        ' for on and 0 for off for both items.
                        sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 24, 1, 253}
                        sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 24, 0, 253}
                        sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 25, 1, 253}
                        sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 25, 0, 253}
                        sStopDvk(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetFrequencyVfoB, 0, 0, 253}
                    Case kIC905
                        ' kIC905 fills the item's low byte from the constants kGetRitStatus and
                        ' kGetFrequencyVfoA, so those constants' values are part of these frames.
                        sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, kGetRitStatus, 1, 253}
                        sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, kGetRitStatus, 0, 253}
                        sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, kGetFrequencyVfoA, 1, 253}
                        sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, kGetFrequencyVfoA, 0, 253}
                        sStopDvk(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetFrequencyVfoB, 0, 0, 253}
                End Select

            ' IsSo2VRadio is raised whenever IsSO2V is True, whatever the slot. Besides the polls
            ' of the 7300 group, these models also get reads for dual watch, the selected VFO and
            ' diversity. No sInitRadio frame is built for them.
            Case kIC7610, kIC7760                             ' IC-7300, IC-9700
                If IsSO2V = True Then IsSo2VRadio = True ' Contest all in one key on BAND 2
                IsIcomPollingRadio(RadioNR) = True
                IsIcomSpectrumScopeRadio(RadioNR) = True
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetVfoAFreq(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetMode, 0, 253}
                sGetVfoBFreq(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetMode, 1, 253}
                sGetVfoAMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 253}
                sGetVfoBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 253}
                ' The read forms sit next to the set forms: 7, 194 reads dual watch beside the
                ' 192/193 switches, and 7, 210 reads the selected VFO beside the 208/209
                ' selections.
                sGetDualWatch(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 194, 253}
                sGetVfoSelected(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 210, 253}
                sGetAFGain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 20, 1, 253}
                sGetSplit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 253}
                sGetRit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 253}
                sGetRitStatus(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 253}
                ' Diversity is read with 22, 94 and no data byte. sDiversityOn and sDiversityOff
                ' further down reuse 22, 94 and add 1 or 0.
                sGetDiversity(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 22, 94, 253}
                sRITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 1, 253}
                sRITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 0, 253}
                sXITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 2, 1, 253}
                sXITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 2, 0, 253}
                sClearRIT(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 0, 0, 0, 253}
                ' The same selector rule as in the 7300 group: 1 for radio 2 under SO2V or SO1V,
                ' otherwise 0. These models also get PSK entries inside the branch.
                If (IsSO2V = True Or IsSO1V = True) And RadioNR = 2 Then
                    sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 2, 253}
                    sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 1, 253}
                    sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 2, 253}
                    sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 1, 253}
                    If IsReverseCw(RadioNR) Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 1, 253}
                    Else
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 1, 253}
                    End If
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 4, 0, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 8, 0, 253}
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 2, 0, 253}
                    sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 5, 0, 253}
                    ' The PSK entries use mode bytes 18 and 19, followed by the 0 byte and no
                    ' filter byte, like the other plain mode entries.
                    sPSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 18, 0, 253}
                    sPSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 19, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 1, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 1, 253}
                Else
                    sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 2, 253}
                    sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 1, 253}
                    sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 2, 253}
                    sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 1, 253}
                    If IsReverseCw(RadioNR) Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 1, 253}
                    Else
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 1, 253}
                    End If
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 4, 0, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 8, 0, 253}
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 2, 0, 253}
                    sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 5, 0, 253}
                    sPSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 18, 0, 253}
                    sPSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 19, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 1, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 1, 253}
                End If

                ' The digital filter frames carry no selector byte, exactly as in the 7300 group.
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 1, 253}

                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}
                ' Here the VFO entries use 7, 208 and 7, 209, the same bytes as sSelectMain and
                ' sSelectSub below. Selecting VFO A or B on these models therefore sends the main
                ' or sub selection frame.
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sDualRxOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 192, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 177, 253}
                sDualRxOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 193, 253}
                sSelectMain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sSelectSub(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                ' Two antennas, each with a transmit entry (second byte 0) and an Rx entry (second
                ' byte 1). sAnt3 and sAnt4 are not built for these models.
                sAnt1(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 0, 253}
                sAnt1Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 1, 253}
                sAnt2(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 0, 253}
                sAnt2Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 1, 253}

                ' kIC7610 uses items 0, 145 and 0, 146 with 3 for on; DVK uses 2 for off and data
                ' uses 1 for off.
                Select Case rCode
                    Case kIC7610
                        sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 145, 3, 253}
                        sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 145, 2, 253}
                        sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 146, 3, 253}
                        sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 146, 1, 253}
                    Case kIC7760
                        ' kIC7760 takes the DVK item's low byte from the constant kGetModeVfoA,
                        ' and its data item is 1, 48 with 1 for on and 3 for off.
                        sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, kGetModeVfoA, 1, 253}
                        sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, kGetModeVfoA, 0, 253}
                        sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 48, 1, 253}
                        sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 48, 3, 253}
                End Select

                ' sStopDvk and the diversity switches sit outside the nested Select Case, so both
                ' models get the same bytes.
                sStopDvk(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetFrequencyVfoB, 0, 0, 253}
                sDiversityOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 22, 94, 1, 253}
                sDiversityOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 22, 94, 0, 253}

            ' IsSo2VRadio is raised whenever IsSO2V is True. This group sets neither polling nor
            ' scope flags. sGetDigMode is built only for kIC756Pro2 and kIC756Pro3.
            Case kIC756, kIC756Pro, kIC756Pro2, kIC756Pro3
                If IsSO2V = True Then IsSo2VRadio = True
                sInitRadio(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 4, 253}
                sGetAFGain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 20, 1, 253}
                If rCode = kIC756Pro2 Or rCode = kIC756Pro3 Then sGetDigMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 253}

                sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 2, 253}
                sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 2, 253}
                sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                ' Reverse CW frames (mode byte 7) are built for every model of this group except
                ' plain kIC756. That code gets an array holding one empty string in each of the
                ' three CW entries instead of a frame.
                If IsReverseCw(RadioNR) Then
                    If rCode <> kIC756 Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 1, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 1, 253}
                    Else
                        sCWMode(RadioNR) = {""}
                        sCWNarrow(RadioNR) = {""}
                        sCWWide(RadioNR) = {""}
                    End If
                Else
                    sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                    sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 2, 253}
                    sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                End If
                ' In this group every mode entry, AM and FM included, has filter byte 1, so all
                ' are eight bytes long.
                sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 8, 1, 253}
                sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 2, 1, 253}
                sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 5, 1, 253}

                ' Only kIC756Pro2 and kIC756Pro3 get the two-frame USB/LSB entries with the 26, 6
                ' second frame and the AFSK pairs. kIC756 and kIC756Pro keep the single frames
                ' above and get no AFSK entries here.
                If rCode = kIC756Pro2 Or rCode = kIC756Pro3 Then
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 0, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 253}
                End If

                ' VFO selection uses 7, 208 and 7, 209, the same frames as sSelectMain and
                ' sSelectSub.
                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sDualRxOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 192, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 177, 253}
                sDualRxOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 193, 253}
                sSelectMain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sSelectSub(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                ' Two antennas, each with a transmit form (second byte 0) and an Rx form (second
                ' byte 1), as in the 7610 group.
                sAnt1(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 0, 253}
                sAnt1Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 1, 253}
                sAnt2(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 0, 253}
                sAnt2Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 1, 253}

            ' IsSo2VRadio follows IsSO2V for all three codes. The polling flag is set for every
            ' model here, but the scope flag only for kIC7850_51.
            Case kIC7600, kIC7800, kIC7850_51                 ' IC-7200, IC7000 and IC-7100
                If IsSO2V = True Then IsSo2VRadio = True ' Contest all in one key on BAND 2
                If rCode = kIC7850_51 Then IsIcomSpectrumScopeRadio(RadioNR) = True
                IsIcomPollingRadio(RadioNR) = True
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetVfoAFreq(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetMode, 0, 253}
                sGetVfoBFreq(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetMode, 1, 253}
                sGetVfoAMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 253}
                sGetVfoBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 253}
                sGetDualWatch(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 194, 253}
                sGetVfoSelected(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 210, 253}
                sGetAFGain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 20, 1, 253}
                sGetSplit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 253}
                sGetRit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 253}
                sGetRitStatus(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 253}
                sRITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 1, 253}
                sRITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 0, 253}
                sXITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 2, 1, 253}
                sXITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 2, 0, 253}
                sClearRIT(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 0, 0, 0, 253}
                ' The mode frames use the selector byte rule of the 7300 and 7610 groups: 1 for
                ' radio 2 under SO2V or SO1V, otherwise 0. PSK entries are included.
                If (IsSO2V = True Or IsSO1V = True) And RadioNR = 2 Then
                    sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 2, 253}
                    sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 1, 253}
                    sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 2, 253}
                    sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 1, 253}
                    If IsReverseCw(RadioNR) Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 1, 253}
                    Else
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 1, 253}
                    End If
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 4, 0, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 8, 0, 253}
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 2, 0, 253}
                    sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 5, 0, 253}
                    sPSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 18, 0, 253}
                    sPSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 19, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 1, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 1, 253}
                Else
                    sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 2, 253}
                    sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 1, 253}
                    sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 2, 253}
                    sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 1, 253}
                    If IsReverseCw(RadioNR) Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 1, 253}
                    Else
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 1, 253}
                    End If
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 4, 0, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 8, 0, 253}
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 2, 0, 253}
                    sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 5, 0, 253}
                    sPSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 18, 0, 253}
                    sPSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 19, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 1, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 1, 253}
                End If
                ' The digital filter frames carry no selector byte, the same as in the other
                ' polling groups.
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 1, 253}

                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}
                ' As in the 7610 group, the VFO entries and the main/sub selection entries are the
                ' same 7, 208 and 7, 209 frames.
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sDualRxOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 192, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 177, 253}
                sDualRxOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 193, 253}
                sSelectMain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 208, 253}
                sSelectSub(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 209, 253}
                sAnt1(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 0, 253}
                sAnt1Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 0, 1, 253}
                sAnt2(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 0, 253}
                sAnt2Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 1, 1, 253}
                ' kIC7800 and kIC7850_51 add antennas 3 and 4 (first data byte 2 and 3), each in
                ' transmit and Rx form. kIC7600 stops at two antennas.
                If rCode = kIC7800 Or rCode = kIC7850_51 Then
                    sAnt3(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 2, 0, 253}
                    sAnt3Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 2, 1, 253}
                    sAnt4(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 3, 0, 253}
                    sAnt4Rx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 18, 3, 1, 253}
                    sClearRIT(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 0, 0, 0, 253}
                End If

                ' kIC7600 uses items 0, 48 and 0, 49. DVK uses 3 for on and 2 for off; data uses 3
                ' for on and 1 for off.
                If rCode = kIC7600 Then
                    sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 48, 3, 253}
                    sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 48, 2, 253}
                    sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 49, 3, 253}
                    sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 49, 1, 253}
                End If
                ' 7100 uses different patterns for RX/TX. Codes below are from I7100 manual page 64. 0x05 thru 0x09  

                If rCode = kIC7850_51 Then
                    ' Hex literals are only notation: &H63 is item 99 and &H64 is item 100, and
                    ' &H8 is the value 8. On is 8 and off is 0 for both items. Only kIC7850_51
                    ' gets a stop frame in this group.
                    sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, &H63, &H8, 253}
                    sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, &H63, 0, 253}
                    sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, &H64, &H8, 253}
                    sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, &H64, 0, 253}
                    sStopDvk(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetFrequencyVfoB, 0, 0, 253}

                End If

            ' sDeInitRadio is set to an empty string, and the RIT and XIT entries are emptied
            ' below. All three models get transmit, VFO, split and copy frames.
            Case kIC821, kIC910, kIC9100                       ' IC-706MK2G, IC-7200/7600 , IC-7410 (856, 275) 7800(0355), 7850(Active1) 7300 (03a1)
                sInitRadio(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 4, 253}

                ' Only kIC9100 gets the digital-mode and split reads here. kIC821 and kIC910 leave
                ' those entries as they were.
                If rCode = kIC9100 Then
                    sGetDigMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 253}
                    sGetSplit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 253}
                End If

                sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 2, 253}
                sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 2, 253}
                sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                ' Reverse CW is built only for kIC9100, with mode byte 7. kIC821 and kIC910 get
                ' empty strings in all three CW entries instead of frames.
                If IsReverseCw(RadioNR) Then
                    If rCode = kIC9100 Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 1, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 1, 253}
                    Else
                        sCWMode(RadioNR) = ""
                        sCWNarrow(RadioNR) = ""
                        sCWWide(RadioNR) = ""
                    End If
                Else
                    sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                    sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 2, 253}
                    sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                End If

                ' FM is built without a filter byte for kIC821 and kIC9100. kIC910 skips it and
                ' keeps any earlier sFMMode value.
                If rCode <> kIC910 Then sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 5, 253}

                ' kIC9100 gets AM and RTTY entries with filter 1, and the two-frame USB/LSB/AFSK
                ' entries with a 26, 6 second frame, laid out like the 746Pro ones.
                If rCode = kIC9100 Then
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 2, 1, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 8, 1, 253}
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 0, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 0, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253, 254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 253}
                Else
                    ' kIC821 and kIC910 get single-frame USB and LSB entries and no AM, RTTY or
                    ' AFSK entries.
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                End If

                'no RIT, so empty
                sClearRIT(RadioNR) = ""
                sRITOn(RadioNR) = ""
                sRITOff(RadioNR) = ""
                sXITOn(RadioNR) = ""
                sXITOff(RadioNR) = ""
                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                ' No swap frame is built for this group. sSelectMain gets the 7, 176 frame that
                ' most other branches use for sSwapVfos, and no sSelectSub frame is assigned.
                sSwapVfos(RadioNR) = ""
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 160, 253}
                sSelectMain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                ' Codec frames for kIC9100 use items 0, 86 and 0, 87. DVK uses 3 for on and 2 for
                ' off; data uses 3 for on and 1 for off.
                If rCode = kIC9100 Then
                    sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 86, 3, 253}
                    sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 86, 2, 253}
                    sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 87, 3, 253}
                    sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 0, 87, 1, 253}
                End If

            ' kIC735 gets only status reads, mode frames without a filter byte and VFO frames. No
            ' transmit, split, RIT, filter or init entries are assigned, so those keep their
            ' earlier values.
            Case kIC735                              ' IC-7700
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 4, 253}
                sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 253}
                sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 253}
                sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 253}
                sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 2, 253}
                sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 5, 253}
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}

            ' kIC9700 sets both per-slot flags and builds RIT frames but no XIT frames, so sXITOn
            ' and sXITOff are left unchanged.
            Case kIC9700
                IsIcomPollingRadio(RadioNR) = True
                IsIcomSpectrumScopeRadio(RadioNR) = True
                sInitRadio(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetVfoAFreq(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetMode, 0, 253}
                sGetVfoBFreq(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetMode, 1, 253}
                sGetVfoAMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 253}
                sGetVfoBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 253}
                sGetAFGain(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 20, 1, 253}
                sGetSplit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 253}
                sGetRit(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 253}
                sGetRitStatus(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 253}
                sRITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 1, 253}
                sRITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 1, 0, 253}
                sClearRIT(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 33, 0, 0, 0, 0, 253}
                ' The selector byte follows the same rule as in the other polling groups. The
                ' plain mode entries here end right after the mode byte, for example sUSBMode is
                ' ..., kGetRitStatus, 1, 1, 253, while the filter and AFSK entries keep the extra
                ' byte after the mode.
                If (IsSO2V = True Or IsSO1V = True) And RadioNR = 2 Then
                    sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 2, 253}
                    sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 0, 1, 253}
                    sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 2, 253}
                    sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 0, 1, 253}
                    If IsReverseCw(RadioNR) Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 7, 0, 1, 253}
                    Else
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 3, 0, 1, 253}
                    End If
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 4, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 8, 253}
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 2, 253}
                    sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 5, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 1, 1, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 1, 0, 1, 253}
                Else
                    ' The selector byte is 0 in this branch. Every frame otherwise matches the
                    ' radio-2 branch above.
                    sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 2, 253}
                    sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 0, 1, 253}
                    sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 2, 253}
                    sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 0, 1, 253}
                    If IsReverseCw(RadioNR) Then
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 7, 0, 1, 253}
                    Else
                        sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 253}
                        sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 2, 253}
                        sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 3, 0, 1, 253}
                    End If
                    sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 253}
                    sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 253}
                    sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 4, 253}
                    sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 8, 253}
                    sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 2, 253}
                    sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 5, 253}
                    sAFSKrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 1, 1, 253}
                    sAFSKMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetRitStatus, 0, 0, 1, 253}
                End If
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 6, 1, 1, 253}
                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 160, 253}
                ' kIC9700 codec items are 1, 21 and 1, 22. DVK uses 3 for on and 2 for off; data
                ' uses 3 for on and 1 for off.
                sDvkCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 21, 3, 253}
                sDvkCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 21, 2, 253}
                sDataCodecOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 22, 3, 253}
                sDataCodecOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 26, 5, 1, 22, 1, 253}
                ' The stop frame is the same kGetFrequencyVfoB, 0, 0 frame that the 7300 and 7610
                ' groups use.
                sStopDvk(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, kGetFrequencyVfoB, 0, 0, 253}

            ' kXiegu_G90 has its own Case before the generic range, so it gets these frames even
            ' if its code lies in that range. The set mirrors the 746-group frames: no AFSK or RIT
            ' entries, AM and FM without a filter byte, and a reverse-CW option.
            Case kXiegu_G90                   ' SDR-IQ
                sInitRadio(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 4, 253}
                sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 2, 253}
                sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 2, 253}
                sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                If IsReverseCw(RadioNR) Then
                    sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 1, 253}
                    sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 2, 253}
                    sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 7, 1, 253}
                Else
                    sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                    sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 2, 253}
                    sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                End If
                sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 8, 1, 253}
                sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 2, 253}
                sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 5, 253}
                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 160, 253}
            ' Catch-all for any code from 300 to 499 not matched above. Its RIT clear frame
            ' further down uses command 13 with three zero bytes, not the command 33 of
            ' the other cases.
            Case kMinIcom To kMaxIcom                     ' Other Icom Transceivers
                ' sDeInitRadio is cleared to an empty string. The mode entries all carry filter
                ' byte 1.
                sInitRadio(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 3, 253}
                sGetMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 4, 253}
                sSSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 2, 253}
                sSSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 2, 253}
                sLSBWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                ' This generic branch does not read IsReverseCw, so CW always uses mode byte 3,
                ' whatever the slot's reverse-CW setting.
                sCWNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 2, 253}
                sCWWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                sCWMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 3, 1, 253}
                sDigiNarrow(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 2, 253}
                sDigiWide(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                sUSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 1, 1, 253}
                sLSBMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 0, 1, 253}
                sRTTYMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 4, 1, 253}
                sRTTYrMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 8, 1, 253}
                sAMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 2, 1, 253}
                sFMMode(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 6, 5, 1, 253}
                'the Icom 781 only supports the non filtered commands
                'We will not support the RIT "on" and RIT "off" codes (Maybe in a future version as the codes are 1A 05 00 21 00 and 1A 05 00 21 01)
                sClearRIT(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 13, 0, 0, 0, 253}
                ' The RIT and XIT switch entries are set to empty strings, so no switch frame
                ' exists for these codes.
                sRITOn(RadioNR) = ""
                sRITOff(RadioNR) = ""
                sXITOn(RadioNR) = ""
                sXITOff(RadioNR) = ""
                ' The transmit, VFO and split frames are the same as in the 746 and 7300 groups.
                sXMITOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 1, 253}
                sXMITOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 28, 0, 0, 253}
                sVFOARx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOATx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 0, 253}
                sVFOBRx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sVFOBTx(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 1, 253}
                sSplitOn(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 1, 253}
                sSplitOff(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 15, 0, 253}
                ' The swap frame is 7, 176 and the copy frame is 7, 160, the same as in the 746
                ' group.
                sSwapVfos(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 176, 253}
                sAEqualB(RadioNR) = New Byte() {254, 254, CByte(kIcomCode(RadioNR)), 224, 7, 160, 253}
        End Select

    End Sub

End Module
End Namespace
