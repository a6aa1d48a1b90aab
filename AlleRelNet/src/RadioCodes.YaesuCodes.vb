' Fills the per-radio command tables of the RadioCodes module for one transceiver model. Given a
' model code and a radio slot number, a single Select Case branch writes command data into module
' arrays indexed by that slot, such as sGetInfo, sCWMode, sXMITOn and sVFOARx. Older models get
' fixed-length numeric arrays and newer ones get semicolon-terminated text commands. Branches also
' read module state (IsReverseCw for the slot, IsSO2V, Station.MyCall, Station.RadioFor(2)) and
' some write IsSo2VRadio and DigitalMMTYIo.Offset. Only the entries a branch names are written, so
' any entry it omits still holds whatever an earlier call left in that slot.
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Reflection
Imports Microsoft.VisualBasic.Logging
Imports System.Xml.Serialization
Imports System.Data.OleDb

Namespace AlleRel.Net
Partial Module RadioCodes

    ''' <summary>
    ''' Returns nothing and reassigns neither ByRef argument; its only effect is on the module-level
    ''' arrays and flags. If rCode matches no Case, nothing is written at all and every table entry
    ''' for RadioNR keeps its previous value.
    ''' </summary>
    Private Sub SetUpYaesuCodes(ByRef rCode As Short, ByRef RadioNR As Short)

        ' Only the first Case whose list contains rCode runs. Models that share a Case are told
        ' apart inside the branch by comparing rCode again.
        Select Case rCode

            ' In these five-element arrays the fourth element carries a parameter and the last
            ' element is common to a family of entries. The narrow and wide pairs differ only in
            ' that fourth element (3 versus 2). 140 decimal is &H8C, the same trailing value other
            ' branches write in hex.
            Case kFT100
                ' The ten-element sGetInfo below is two five-element groups back to back, so one
                ' send carries two requests.
                sInitRadio(RadioNR) = {0, 0, 0, 0, 1}
                sGetInfo(RadioNR) = {0, 0, 0, &H1, &HFA, 0, 0, 0, 0, _
                                    &H10}
                sCWNarrow(RadioNR) = {0, 0, 0, 3, 140}
                sCWWide(RadioNR) = {0, 0, 0, 2, 140}
                sDigiNarrow(RadioNR) = {0, 0, 0, 3, 140}
                sDigiWide(RadioNR) = {0, 0, 0, 2, 140}

                ' Reverse CW changes only the fourth element, from 2 to 3. USB, LSB and the other
                ' modes keep the same trailing &HC.
                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = {0, 0, 0, 3, &HC}
                Else
                    sCWMode(RadioNR) = {0, 0, 0, 2, &HC}
                End If

                sUSBMode(RadioNR) = {0, 0, 0, 1, &HC}
                sLSBMode(RadioNR) = {0, 0, 0, 0, &HC}
                sAFSKMode(RadioNR) = {0, 0, 0, 5, &HC}
                sAMMode(RadioNR) = {0, 0, 0, 4, &HC}
                sFMMode(RadioNR) = {0, 0, 0, 6, &HC}
                ' Each on/off pair in this family differs only in the fourth element, 1 for on and
                ' 0 for off. The same pattern holds for the split and VFO pairs below.
                sXMITOn(RadioNR) = {0, 0, 0, 1, &HF}
                sXMITOff(RadioNR) = {0, 0, 0, 0, &HF}
                ' Receive and transmit entries for the same VFO are identical arrays, so selecting
                ' VFO A for receive sends exactly the bytes used to select it for transmit.
                sVFOARx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOATx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOBRx(RadioNR) = {0, 0, 0, 1, 5}
                sVFOBTx(RadioNR) = {0, 0, 0, 1, 5}
                sSplitOn(RadioNR) = {0, 0, 0, 1, 1}
                sSplitOff(RadioNR) = {0, 0, 0, 0, 1}

            ' This branch never calls IsReverseCw, so CW mode is fixed regardless of the reverse
            ' setting. No AFSK or digital entries are written, so those keep earlier values for
            ' the slot. sCWWide and sCWMode end up as identical arrays.
            Case kFT80c
                sInitRadio(RadioNR) = {0, 0, 0, 0, 14}
                sGetInfo(RadioNR) = {0, 0, 0, 0, &H10}
                sCWNarrow(RadioNR) = {0, 0, 0, 3, &HC}
                sCWWide(RadioNR) = {0, 0, 0, 2, &HC}

                sCWMode(RadioNR) = {0, 0, 0, 2, &HC}

                sUSBMode(RadioNR) = {0, 0, 0, 1, &HC}
                sLSBMode(RadioNR) = {0, 0, 0, 0, &HC}
                sAMMode(RadioNR) = {0, 0, 0, 4, &HC}
                sFMMode(RadioNR) = {0, 0, 0, 5, &HC}
                sRITOn(RadioNR) = {0, 0, 0, 1, 9}
                sRITOff(RadioNR) = {0, 0, 0, 0, 9}
                sXMITOn(RadioNR) = {0, 0, 0, 1, &HF}
                sXMITOff(RadioNR) = {0, 0, 0, 0, &HF}
                sVFOARx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOATx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOBRx(RadioNR) = {0, 0, 0, 1, 5}
                sVFOBTx(RadioNR) = {0, 0, 0, 1, 5}
                sSplitOn(RadioNR) = {0, 0, 0, 1, 1}
                sSplitOff(RadioNR) = {0, 0, 0, 0, 1}

            ' Same layout as the kFT80c branch. 14 above and &HE here are the same init value.
            ' This branch writes no transmit on/off entries, so sXMITOn and sXMITOff keep whatever
            ' the slot held before.
            Case kFT757gxii
                sInitRadio(RadioNR) = {0, 0, 0, 0, &HE}
                sGetInfo(RadioNR) = {0, 0, 0, 0, &H10}
                sCWNarrow(RadioNR) = {0, 0, 0, 3, &HC}
                sCWWide(RadioNR) = {0, 0, 0, 2, &HC}

                sCWMode(RadioNR) = {0, 0, 0, 2, &HC}

                sUSBMode(RadioNR) = {0, 0, 0, 1, &HC}
                sLSBMode(RadioNR) = {0, 0, 0, 0, &HC}
                sAMMode(RadioNR) = {0, 0, 0, 4, &HC}
                sFMMode(RadioNR) = {0, 0, 0, 5, &HC}
                sRITOn(RadioNR) = {0, 0, 0, 1, 9}
                sRITOff(RadioNR) = {0, 0, 0, 0, 9}
                sVFOARx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOATx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOBRx(RadioNR) = {0, 0, 0, 1, 5}
                sVFOBTx(RadioNR) = {0, 0, 0, 1, 5}
                sSplitOn(RadioNR) = {0, 0, 0, 1, 1}
                sSplitOff(RadioNR) = {0, 0, 0, 0, 1}

            ' In this family the varying parameter sits in the first element and the last element
            ' selects the action. That is the reverse of the branches above. No sInitRadio is
            ' written here.
            Case kFT817, kFT857, kFT897
                ' Both status requests are ten elements. They differ only in the seventh element,
                ' chosen by model.
                If rCode = kFT817 Then
                    sGetInfo(RadioNR) = {0, 0, 0, 0, 3, 0, &H7A, 0, 0, &HBB}
                Else
                    sGetInfo(RadioNR) = {0, 0, 0, 0, 3, 0, &H8D, 0, 0, &HBB}
                End If

                ' The narrow digital entry is written only for kFT857; kFT817 and kFT897 keep the
                ' slot's earlier value. &H8A is &H80 plus 10, the wide value on the next line. The
                ' narrow variants here are the wide first element with &H80 added.
                If rCode = kFT857 Then sDigiNarrow(RadioNR) = {&H8A, 0, 0, 0, 7}
                sDigiWide(RadioNR) = {10, 0, 0, 0, 7}

                ' CW narrow follows the same rule: &H83 = &H80 + 3 and &H82 = &H80 + 2. Narrow is
                ' again written only for kFT857.
                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = {3, 0, 0, 0, 7}
                    If rCode = kFT857 Then sCWNarrow(RadioNR) = {&H83, 0, 0, 0, 7}
                    sCWWide(RadioNR) = {3, 0, 0, 0, 7}
                Else
                    sCWMode(RadioNR) = {2, 0, 0, 0, 7}
                    If rCode = kFT857 Then sCWNarrow(RadioNR) = {&H82, 0, 0, 0, 7}
                    sCWWide(RadioNR) = {2, 0, 0, 0, 7}
                End If

                sUSBMode(RadioNR) = {1, 0, 0, 0, 7}
                sLSBMode(RadioNR) = {0, 0, 0, 0, 7}
                sAFSKMode(RadioNR) = {10, 0, 0, 0, 7}
                sAMMode(RadioNR) = {4, 0, 0, 0, 7}
                sFMMode(RadioNR) = {8, 0, 0, 0, 7}
                ' Each "off" value is its "on" value plus &H80. Transmit goes 8 to &H88 and split
                ' goes 2 to &H82.
                sXMITOn(RadioNR) = {0, 0, 0, 0, 8}
                sXMITOff(RadioNR) = {0, 0, 0, 0, &H88}
                ' All four VFO entries and sSwapVfos are the same array, so asking for VFO A, VFO
                ' B or a swap sends identical bytes for these models.
                sVFOARx(RadioNR) = {0, 0, 0, 0, &H81}
                sVFOATx(RadioNR) = {0, 0, 0, 0, &H81}
                sVFOBRx(RadioNR) = {0, 0, 0, 0, &H81}
                sVFOBTx(RadioNR) = {0, 0, 0, 0, &H81}
                sSplitOn(RadioNR) = {0, 0, 0, 0, 2}
                sSplitOff(RadioNR) = {0, 0, 0, 0, &H82}
                sSwapVfos(RadioNR) = {0, 0, 0, 0, &H81}

            ' Status is split across two requests: sGetInfo, plus a separate sGetFlags ending in
            ' &HFA. CW mode uses 3 without consulting IsReverseCw, and CW narrow is the same array
            ' as CW mode.
            Case kFT840, kFT890, kFT900
                sInitRadio(RadioNR) = {0, 0, 0, 0, &HE}
                sGetInfo(RadioNR) = {0, 0, 0, 3, &H10}
                sGetFlags(RadioNR) = {0, 0, 0, 0, &HFA}
                sCWNarrow(RadioNR) = {0, 0, 0, 3, &HC}
                sCWWide(RadioNR) = {0, 0, 0, 2, &HC}
                sCWMode(RadioNR) = {0, 0, 0, 3, &HC}
                sUSBMode(RadioNR) = {0, 0, 0, 1, &HC}
                sLSBMode(RadioNR) = {0, 0, 0, 0, &HC}
                sAMMode(RadioNR) = {0, 0, 0, 4, &HC}
                sFMMode(RadioNR) = {0, 0, 0, 6, &HC}
                ' RIT entries are written only for kFT900 and kFT890. For kFT840 sClearRIT, sRITOn
                ' and sRITOff keep earlier values. The clear value 255 equals the &HFF written in
                ' hex by later branches.
                If rCode = kFT900 Or rCode = kFT890 Then
                    sClearRIT(RadioNR) = {0, 0, 0, 255, 9}
                    sRITOn(RadioNR) = {0, 0, 0, 1, 9}
                    sRITOff(RadioNR) = {0, 0, 0, 0, 9}
                End If
                sXMITOn(RadioNR) = {0, 0, 0, 1, &HF}
                sXMITOff(RadioNR) = {0, 0, 0, 0, &HF}
                sVFOARx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOATx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOBRx(RadioNR) = {0, 0, 0, 1, 5}
                sVFOBTx(RadioNR) = {0, 0, 0, 1, 5}
                sSplitOn(RadioNR) = {0, 0, 0, 1, 1}
                sSplitOff(RadioNR) = {0, 0, 0, 0, 1}

            ' sInitRadio {0,0,0,0,5} is the same array as sVFOARx and sVFOATx written further down
            ' in this branch.
            Case kFT990, kFT990_1p2
                sInitRadio(RadioNR) = {0, 0, 0, 0, 5}
                ' The kFT990_1p2 variant polls with a zero fourth element and writes no sGetFlags,
                ' so sGetFlags keeps its prior value for that model.
                If rCode = kFT990_1p2 Then
                    sGetInfo(RadioNR) = {0, 0, 0, 0, &H10}
                Else
                    sGetInfo(RadioNR) = {0, 0, 0, 3, &H10}
                    sGetFlags(RadioNR) = {0, 0, 0, 0, &HFA}
                End If

                ' Filter-width entries end in &H8C and mode entries in &HC, which differ by &H80.
                ' Narrow/wide is carried in the fourth element, for example SSB narrow 1 versus
                ' wide 0.
                sSSBNarrow(RadioNR) = {0, 0, 0, 1, &H8C}
                sSSBWide(RadioNR) = {0, 0, 0, 0, &H8C}
                sCWNarrow(RadioNR) = {0, 0, 0, 2, &H8C}
                sCWWide(RadioNR) = {0, 0, 0, 0, &H8C}
                sCWMode(RadioNR) = {0, 0, 0, 3, &HC}
                sDigiNarrow(RadioNR) = {0, 0, 0, 2, &H8C}
                sDigiWide(RadioNR) = {0, 0, 0, 0, &H8C}
                sUSBMode(RadioNR) = {0, 0, 0, 1, &HC}
                sLSBMode(RadioNR) = {0, 0, 0, 0, &HC}
                ' Mode numbers in the fourth element: RTTY 8, reverse RTTY 9, AFSK &HA (10).
                sRTTYMode(RadioNR) = {0, 0, 0, 8, &HC}
                sRTTYrMode(RadioNR) = {0, 0, 0, 9, &HC}
                sAFSKMode(RadioNR) = {0, 0, 0, &HA, &HC}
                sAMMode(RadioNR) = {0, 0, 0, 4, &HC}
                sFMMode(RadioNR) = {0, 0, 0, 6, &HC}
                sClearRIT(RadioNR) = {0, 0, 0, &HFF, 9}
                sRITOn(RadioNR) = {0, 0, 0, 1, 9}
                sRITOff(RadioNR) = {0, 0, 0, 0, 9}
                ' XIT on/off use the RIT trailing value 9 with &H80 added to the fourth element: 1
                ' becomes &H81 and 0 becomes &H80.
                sXITOn(RadioNR) = {0, 0, 0, &H81, 9}
                sXITOff(RadioNR) = {0, 0, 0, &H80, 9}
                sXMITOn(RadioNR) = {0, 0, 0, 1, &HF}
                sXMITOff(RadioNR) = {0, 0, 0, 0, &HF}
                sVFOARx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOATx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOBRx(RadioNR) = {0, 0, 0, 1, 5}
                sVFOBTx(RadioNR) = {0, 0, 0, 1, 5}
                sSplitOn(RadioNR) = {0, 0, 0, 1, 1}
                sSplitOff(RadioNR) = {0, 0, 0, 0, 1}

            ' The SO2V flag is only ever set to True here, never cleared. Once any branch sets it,
            ' it stays True across later calls unless changed elsewhere. sGetInfo packs into one
            ' ten-element array the &H10 and &HFA requests that the kFT840 family sends as two
            ' separate entries.
            Case kFT1000, kFT1000MP, kFT1000MPSteppIR
                If IsSO2V = True Then IsSo2VRadio = True
                sInitRadio(RadioNR) = {0, 0, 0, 0, 5}
                sGetInfo(RadioNR) = {0, 0, 0, 3, &H10, 0, 0, 0, 0, &HFA}
                ' Narrow SSB, CW and digital entries are common to all three models. Only the wide
                ' entries and CW mode differ, and they are chosen in the nested Select below.
                sSSBNarrow(RadioNR) = {0, 0, 0, 1, &H8C}
                sSSBWide(RadioNR) = {0, 0, 0, 0, &H8C}
                sCWNarrow(RadioNR) = {0, 0, 0, 2, &H8C}
                sDigiNarrow(RadioNR) = {0, 0, 0, 2, &H8C}
                ' kFT1000 gets a fixed CW mode and wide value 0. The MP variants honour
                ' IsReverseCw and use wide value 1.
                Select Case rCode
                    Case kFT1000
                        sCWMode(RadioNR) = {0, 0, 0, 3, &HC}
                        sCWWide(RadioNR) = {0, 0, 0, 0, &H8C}
                        sDigiWide(RadioNR) = {0, 0, 0, 0, &H8C}
                    Case kFT1000MP, kFT1000MPSteppIR
                        If IsReverseCw(RadioNR) = True Then
                            sCWMode(RadioNR) = {0, 0, 0, 3, &HC}
                        Else
                            sCWMode(RadioNR) = {0, 0, 0, 2, &HC}
                        End If
                        sCWWide(RadioNR) = {0, 0, 0, 1, &H8C}
                        sDigiWide(RadioNR) = {0, 0, 0, 1, &H8C}
                End Select
                sUSBMode(RadioNR) = {0, 0, 0, 1, &HC}
                sLSBMode(RadioNR) = {0, 0, 0, 0, &HC}
                sRTTYMode(RadioNR) = {0, 0, 0, 8, &HC}
                sRTTYrMode(RadioNR) = {0, 0, 0, 9, &HC}
                sAFSKMode(RadioNR) = {0, 0, 0, &HA, &HC}
                sAMMode(RadioNR) = {0, 0, 0, 4, &HC}
                sFMMode(RadioNR) = {0, 0, 0, 6, &HC}
                sClearRIT(RadioNR) = {0, 0, 0, &HFF, 9}
                sRITOn(RadioNR) = {0, 0, 0, 1, 9}
                sRITOff(RadioNR) = {0, 0, 0, 0, 9}
                sXITOn(RadioNR) = {0, 0, 0, &H81, 9}
                sXITOff(RadioNR) = {0, 0, 0, &H80, 9}
                sXMITOn(RadioNR) = {0, 0, 0, 1, &HF}
                sXMITOff(RadioNR) = {0, 0, 0, 0, &HF}
                sSplitOn(RadioNR) = {0, 0, 0, 1, 1}
                sSplitOff(RadioNR) = {0, 0, 0, 0, 1}
                ' No VFO A/B entries are written in this branch. sSwapVfos reuses the array other
                ' branches use for VFO B, and the dual-receive pair differs only in the fourth
                ' element.
                sSwapVfos(RadioNR) = {0, 0, 0, 1, 5}
                sDualRxOn(RadioNR) = {0, 0, 0, 1, &H83}
                sDualRxOff(RadioNR) = {0, 0, 0, 0, &H83}

            ' No sInitRadio is written for this model, so any earlier value for the slot remains.
            Case kFT920
                sGetInfo(RadioNR) = {0, 0, 0, 3, &H10}
                sGetFlags(RadioNR) = {0, 0, 0, 1, &HFA}
                sClearRIT(RadioNR) = {0, 0, 0, &HFF, 9}
                sRITOn(RadioNR) = {0, 0, 0, 1, 9}
                sRITOff(RadioNR) = {0, 0, 0, 0, 9}
                sXITOn(RadioNR) = {0, 0, 0, &H81, 9}
                sXITOff(RadioNR) = {0, 0, 0, &H80, 9}
                sXMITOn(RadioNR) = {0, 0, 0, 1, &HF}
                sXMITOff(RadioNR) = {0, 0, 0, 0, &HF}
                sVFOARx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOATx(RadioNR) = {0, 0, 0, 0, 5}
                sVFOBRx(RadioNR) = {0, 0, 0, 1, 5}
                sVFOBTx(RadioNR) = {0, 0, 0, 1, 5}
                sSplitOn(RadioNR) = {0, 0, 0, 1, 1}
                sSplitOff(RadioNR) = {0, 0, 0, 0, 1}
                ' DigitalMMTYIo.Offset is shared state. Resetting it to 0 before the test keeps a
                ' 128 left by a previous radio-2 setup from leaking into this one.
                DigitalMMTYIo.Offset = 0
                ' And does not short-circuit, so Station.RadioFor(2) is read even when RadioNR is
                ' 1. The test is true only for slot 2 when that slot is configured as a kVFORadio.
                If RadioNR = 2 And Station.RadioFor(2).RadioInterfaceType = kVFORadio Then
                    DigitalMMTYIo.Offset = 128
                End If
                ' The offset is added to each fourth element. For slot 2 as a VFO radio, SSB
                ' narrow becomes 2 + 128 = 130. Reverse CW mode becomes 3 + 128 = 131, and the
                ' largest, RTTY reverse, is 10 + 128 = 138, still within a byte.
                sSSBNarrow(RadioNR) = {0, 0, 0, 2 + DigitalMMTYIo.Offset, 140}
                sSSBWide(RadioNR) = {0, 0, 0, 0 + DigitalMMTYIo.Offset, 140}
                sCWNarrow(RadioNR) = {0, 0, 0, 2 + DigitalMMTYIo.Offset, 140}
                sCWWide(RadioNR) = {0, 0, 0, 0 + DigitalMMTYIo.Offset, 140}
                sDigiNarrow(RadioNR) = {0, 0, 0, 2 + DigitalMMTYIo.Offset, 140}
                sDigiWide(RadioNR) = {0, 0, 0, 0 + DigitalMMTYIo.Offset, 140}
                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = {0, 0, 0, 3 + DigitalMMTYIo.Offset, 12}
                Else
                    sCWMode(RadioNR) = {0, 0, 0, 2 + DigitalMMTYIo.Offset, 12}
                End If
                sLSBMode(RadioNR) = {0, 0, 0, 0 + DigitalMMTYIo.Offset, 12}
                sUSBMode(RadioNR) = {0, 0, 0, 1 + DigitalMMTYIo.Offset, 12}
                sRTTYMode(RadioNR) = {0, 0, 0, 8 + DigitalMMTYIo.Offset, 12}
                sRTTYrMode(RadioNR) = {0, 0, 0, 10 + DigitalMMTYIo.Offset, 12}
                sAMMode(RadioNR) = {0, 0, 0, 4 + DigitalMMTYIo.Offset, 12}
                sFMMode(RadioNR) = {0, 0, 0, 6 + DigitalMMTYIo.Offset, 12}

            ' The init array is all zeros, and SSB narrow and wide are the same array. No VFO or
            ' split entries are written for this model. sDigiWide is the same array as the
            ' non-reverse CW mode.
            Case kFT847
                sInitRadio(RadioNR) = {0, 0, 0, 0, 0}
                sGetInfo(RadioNR) = {0, 0, 0, 0, 3}
                sSSBNarrow(RadioNR) = {0, 0, 0, 0, 7}
                sSSBWide(RadioNR) = {0, 0, 0, 0, 7}
                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = {3, 0, 0, 0, 7}
                    sCWNarrow(RadioNR) = {&H83, 0, 0, 0, 7}
                    sCWWide(RadioNR) = {3, 0, 0, 0, 7}
                Else
                    sCWMode(RadioNR) = {2, 0, 0, 0, 7}
                    sCWNarrow(RadioNR) = {&H82, 0, 0, 0, 7}
                    sCWWide(RadioNR) = {2, 0, 0, 0, 7}
                End If
                sUSBMode(RadioNR) = {1, 0, 0, 0, 7}
                sDigiWide(RadioNR) = {2, 0, 0, 0, 7}
                sLSBMode(RadioNR) = {0, 0, 0, 0, 7}
                sAMMode(RadioNR) = {4, 0, 0, 0, 7}
                sFMMode(RadioNR) = {8, 0, 0, 0, 7}
                sXMITOn(RadioNR) = {0, 0, 0, 0, 8}
                sXMITOff(RadioNR) = {0, 0, 0, 0, &H88}

            ' Text-command models start here. Each command ends in ";" and several can be joined
            ' in one string, so sGetInfo sends five queries in one write. sInitRadio is not
            ' assigned in this branch.
            Case kFT450
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "IF;OI;FT;VS;AG0;"
                ' One narrow string and one wide string are shared by SSB, CW and digital.
                sSSBNarrow(RadioNR) = "SH010;"
                sSSBWide(RadioNR) = "SH021;"
                sCWNarrow(RadioNR) = "SH010;"
                sCWWide(RadioNR) = "SH021;"
                sDigiNarrow(RadioNR) = "SH010;"
                sDigiWide(RadioNR) = "SH021;"
                ' Reverse CW changes only the mode digits, "MD03;" to "MD07;". The same pairing
                ' recurs in every text-command branch below.
                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = "MD07;"
                Else
                    sCWMode(RadioNR) = "MD03;"
                End If
                sUSBMode(RadioNR) = "MD02;"
                sLSBMode(RadioNR) = "MD01;"
                sRTTYMode(RadioNR) = "MD06;"
                sRTTYrMode(RadioNR) = "MD09;"
                sAFSKMode(RadioNR) = "MD08;"
                sAFSKrMode(RadioNR) = "MD0C;"
                sAMMode(RadioNR) = "MD05;"
                sFMMode(RadioNR) = "MD04;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                ' Empty strings overwrite any earlier XIT, split or swap commands left in this
                ' slot rather than leaving them in place.
                sXITOn(RadioNR) = ""
                sXITOff(RadioNR) = ""

                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                ' Receive selection and transmit selection use different commands with the VFO
                ' chosen by the trailing digit, 0 for A and 1 for B.
                sVFOARx(RadioNR) = "VS0;"
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = "VS1;"
                sVFOBTx(RadioNR) = "FT1;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                sSwapVfos(RadioNR) = ""
                sAEqualB(RadioNR) = "VV;"
                sClearRIT(RadioNR) = "RC;"
                sStopDvk(RadioNR) = "PB0;"
            ' Initialisation sends two commands in one string. RIT on/off are written as "CF"
            ' commands, not the "RT" pair used by kFT450.
            Case kFT891
                sInitRadio(RadioNR) = "AI0;EX05072;"
                sGetInfo(RadioNR) = "IF;OI;RIC;EX0518;"
                sSSBNarrow(RadioNR) = "NA01;"
                sSSBWide(RadioNR) = "NA00;"
                sCWNarrow(RadioNR) = "NA01;"
                sCWWide(RadioNR) = "NA00;"
                sDigiNarrow(RadioNR) = "NA01;"
                sDigiWide(RadioNR) = "NA00;"
                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = "MD07;"
                Else
                    sCWMode(RadioNR) = "MD03;"
                End If
                sUSBMode(RadioNR) = "MD02;"
                sLSBMode(RadioNR) = "MD01;"
                sRTTYMode(RadioNR) = "MD06;"
                sRTTYrMode(RadioNR) = "MD09;"
                sAFSKMode(RadioNR) = "MD08;"
                sAFSKrMode(RadioNR) = "MD0C;"
                sAMMode(RadioNR) = "MD05;"
                sFMMode(RadioNR) = "MD04;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "CF010;"
                sRITOff(RadioNR) = "CF000;"
                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                ' This branch fills both transmit pairs: sXMITOn/Off with "TX" and sXMITMXOn/Off
                ' with "MX".
                sXMITMXOn(RadioNR) = "MX1;"
                sXMITMXOff(RadioNR) = "MX0;"
                ' All four VFO entries and both split entries are set to empty strings for this
                ' model, while swap and A=B get real commands.
                sVFOARx(RadioNR) = ""
                sVFOATx(RadioNR) = ""
                sVFOBRx(RadioNR) = ""
                sVFOBTx(RadioNR) = ""
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                sSwapVfos(RadioNR) = "SV;"
                sAEqualB(RadioNR) = "AB;"
                sStopDvk(RadioNR) = "PB00;"
            Case kFT950
                sInitRadio(RadioNR) = ""
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "IF;FR;OI;FT;AG0;"
                ' Each width entry chains a narrow/wide command with an SH command, so one write
                ' sets both.
                sSSBNarrow(RadioNR) = "NA01;SH009;"
                sSSBWide(RadioNR) = "NA00;SH012;"
                sCWNarrow(RadioNR) = "NA01;SH006;"
                sCWWide(RadioNR) = "NA00;SH008;"

                sDigiNarrow(RadioNR) = "NA01;SH006;"
                sDigiWide(RadioNR) = "NA00;SH008;"

                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = "MD07;"
                Else
                    sCWMode(RadioNR) = "MD03;"
                End If
                sUSBMode(RadioNR) = "MD02;"
                sLSBMode(RadioNR) = "MD01;"
                sRTTYMode(RadioNR) = "MD06;"
                sRTTYrMode(RadioNR) = "MD09;"
                sAFSKMode(RadioNR) = "MD08;"
                sAFSKrMode(RadioNR) = "MD0C;"
                sAMMode(RadioNR) = "MD05;"
                sFMMode(RadioNR) = "MD04;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                ' VFO B receive uses "FR4;" here; the kFT2000 branch uses "FR2;" for the same
                ' entry.
                sVFOARx(RadioNR) = "FR0;"
                sVFOATx(RadioNR) = "FT2;"
                sVFOBRx(RadioNR) = "FR4;"
                sVFOBTx(RadioNR) = "FT3;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                sSwapVfos(RadioNR) = "SV;"
                ' Antenna entries are written for this model; branches without them keep earlier
                ' sAnt values for the slot.
                sAnt1(RadioNR) = "AN01;"
                sAnt2(RadioNR) = "AN02;"
                sStopDvk(RadioNR) = "PB00;"

            Case kFT991, kFT991a
                sInitRadio(RadioNR) = "AI0;"
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "IF;OI;FT;AG0;"
                sSSBNarrow(RadioNR) = "NA00;SH011;"
                sSSBWide(RadioNR) = "NA00;SH013;"
                sCWNarrow(RadioNR) = "NA01;SH007;"
                sCWWide(RadioNR) = "NA01;SH010;"
                sDigiNarrow(RadioNR) = "NA01;SH006;"
                sDigiWide(RadioNR) = "NA01;SH010;"
                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = "MD07;"
                Else
                    sCWMode(RadioNR) = "MD03;"
                End If
                sUSBMode(RadioNR) = "MD02;"
                sLSBMode(RadioNR) = "MD01;"
                sRTTYMode(RadioNR) = "MD06;"
                sRTTYrMode(RadioNR) = "MD09;"
                sAFSKMode(RadioNR) = "MD08;"
                sAFSKrMode(RadioNR) = "MD0C;"
                sAMMode(RadioNR) = "MD05;"
                sFMMode(RadioNR) = "MD04;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                sXMITMXOn(RadioNR) = "MX1;"
                sXMITMXOff(RadioNR) = "MX0;"
                sVFOARx(RadioNR) = "FR0;"
                sVFOATx(RadioNR) = "FT2;"
                sVFOBRx(RadioNR) = "FR4;"
                sVFOBTx(RadioNR) = "FT3;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                sSwapVfos(RadioNR) = "SV;"
                sStopDvk(RadioNR) = "PB00;"
                ' Codec commands are written only for kFT991a. For kFT991 the four codec entries
                ' keep whatever the slot held before.
                If rCode = kFT991a Then
                    sDvkCodecOn(RadioNR) = "EX1061;EX1091;"
                    sDvkCodecOff(RadioNR) = "EX1090;EX1060;"
                    sDataCodecOn(RadioNR) = "EX0701;EX0722;"
                    sDataCodecOff(RadioNR) = "EX0721;EX0700;"
                End If
            ' When slot 2 is a VFO radio, every mode, width and RIT command switches from the
            ' main-receiver form to the sub-receiver form by changing the digit after the command
            ' letters from 0 to 1. For example "MD03;" becomes "MD13;" and "NA01;SH0007;" becomes
            ' "NA11;SH1007;".
            Case kFTX1
                If IsSO2V = True Then IsSo2VRadio = True
                sDeInitRadio(RadioNR) = "AI0;"
                sGetInfo(RadioNR) = "IF;OI;FT;VS;AG0;MG;"
                If RadioNR = 2 And Station.RadioFor(2).RadioInterfaceType = kVFORadio Then
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD17;"
                    Else
                        sCWMode(RadioNR) = "MD13;"
                    End If
                    sUSBMode(RadioNR) = "MD12;"
                    sLSBMode(RadioNR) = "MD11;"
                    sRTTYMode(RadioNR) = "MD16;"
                    sRTTYrMode(RadioNR) = "MD19;"
                    sAFSKMode(RadioNR) = "MD18;"
                    sAFSKrMode(RadioNR) = "MD1C;"
                    sAMMode(RadioNR) = "MD15;"
                    sFMMode(RadioNR) = "MD14;"

                    sSSBNarrow(RadioNR) = "NA10;SH1011;"
                    sSSBWide(RadioNR) = "NA10;SH1016;"
                    sCWNarrow(RadioNR) = "NA11;SH1007;"
                    sCWWide(RadioNR) = "NA11;SH1010;"
                    sDigiNarrow(RadioNR) = "NA11;SH1007;"
                    sDigiWide(RadioNR) = "NA11;SH1010;"

                    ' Clearing RIT uses the same CF family as RIT on/off, with the receiver digit
                    ' again 1 for the sub form and 0 for the main form.
                    sClearRIT(RadioNR) = "CF101+0000;"
                    sRITOn(RadioNR) = "CF10010000;"
                    sRITOff(RadioNR) = "CF10000000;"
                Else
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD07;"
                    Else
                        sCWMode(RadioNR) = "MD03;"
                    End If
                    sUSBMode(RadioNR) = "MD02;"
                    sLSBMode(RadioNR) = "MD01;"
                    sRTTYMode(RadioNR) = "MD06;"
                    sRTTYrMode(RadioNR) = "MD09;"
                    sAFSKMode(RadioNR) = "MD08;"
                    sAFSKrMode(RadioNR) = "MD0C;"
                    sAMMode(RadioNR) = "MD05;"
                    sFMMode(RadioNR) = "MD04;"

                    sSSBNarrow(RadioNR) = "NA00;SH0011;"
                    sSSBWide(RadioNR) = "NA00;SH0016;"
                    sCWNarrow(RadioNR) = "NA01;SH0007;"
                    sCWWide(RadioNR) = "NA01;SH0010;"
                    sDigiNarrow(RadioNR) = "NA01;SH0007;"
                    sDigiWide(RadioNR) = "NA01;SH0010;"

                    sClearRIT(RadioNR) = "CF001+0000;"
                    sRITOn(RadioNR) = "CF00010000;"
                    sRITOff(RadioNR) = "CF00000000;"
                End If

                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                sXMITMXOn(RadioNR) = "MX1;"
                sXMITMXOff(RadioNR) = "MX0;"

                sVFOARx(RadioNR) = "VS0;"
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = "VS1;"
                sVFOBTx(RadioNR) = "FT1;"
                ' The dual-receive strings are inverted relative to their digits: Off sends
                ' "FR01;" and On sends "FR00;".
                sDualRxOff(RadioNR) = "FR01;"
                sDualRxOn(RadioNR) = "FR00;"
                sSwapVfos(RadioNR) = "SV;"
                sAEqualB(RadioNR) = "AB;"

                sStopDvk(RadioNR) = "PB00;"

                ' Each codec string carries two menu commands that differ from their Off
                ' counterparts only in the last digit, 1 versus 0.
                sDvkCodecOn(RadioNR) = "EX0101131;EX0103121;"
                sDvkCodecOff(RadioNR) = "EX0101130;EX0103120;"
                sDataCodecOn(RadioNR) = "EX0104131;"
                sDataCodecOff(RadioNR) = "EX0104130;"

            ' Only mode commands get a sub-receiver form here. The width strings below are shared,
            ' so slot 2 as a VFO radio receives the same "NA0"/"SH0" widths as the main receiver.
            Case kFTDX10
                sDeInitRadio(RadioNR) = "AI0;"
                sGetInfo(RadioNR) = "IF;OI;FA;FB;FT;VS;AG0;MG;VX;"
                If RadioNR = 2 And Station.RadioFor(2).RadioInterfaceType = kVFORadio Then
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD17;"
                    Else
                        sCWMode(RadioNR) = "MD13;"
                    End If
                    sUSBMode(RadioNR) = "MD12;"
                    sLSBMode(RadioNR) = "MD11;"
                    sRTTYMode(RadioNR) = "MD16;"
                    sRTTYrMode(RadioNR) = "MD19;"
                    sAFSKMode(RadioNR) = "MD18;"
                    sAFSKrMode(RadioNR) = "MD1C;"
                    sAMMode(RadioNR) = "MD15;"
                    sFMMode(RadioNR) = "MD14;"
                Else
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD07;"
                    Else
                        sCWMode(RadioNR) = "MD03;"
                    End If
                    sUSBMode(RadioNR) = "MD02;"
                    sLSBMode(RadioNR) = "MD01;"
                    sRTTYMode(RadioNR) = "MD06;"
                    sRTTYrMode(RadioNR) = "MD09;"
                    sAFSKMode(RadioNR) = "MD08;"
                    sAFSKrMode(RadioNR) = "MD0C;"
                    sAMMode(RadioNR) = "MD05;"
                    sFMMode(RadioNR) = "MD04;"
                End If
                sSSBNarrow(RadioNR) = "NA00;SH0011;"
                sSSBWide(RadioNR) = "NA00;SH0016;"
                sCWNarrow(RadioNR) = "NA01;SH0007;"
                sCWWide(RadioNR) = "NA01;SH0010;"
                sDigiNarrow(RadioNR) = "NA01;SH0007;"
                sDigiWide(RadioNR) = "NA01;SH0010;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                sXMITMXOn(RadioNR) = "MX1;"
                sXMITMXOff(RadioNR) = "MX0;"
                sVFOARx(RadioNR) = "VS0;"
                sVFOATx(RadioNR) = "FT2;"
                sVFOBRx(RadioNR) = "VS1;"
                sVFOBTx(RadioNR) = "FT3;"
                ' Among the text-command branches, this one alone writes non-empty split commands.
                sSplitOn(RadioNR) = "ST1;"
                sSplitOff(RadioNR) = "ST0;"
                sSwapVfos(RadioNR) = "SV;"
                sAEqualB(RadioNR) = "AB;"
                sStopDvk(RadioNR) = "PB00;"
                sDvkCodecOn(RadioNR) = "EX0101141;EX0101131;"
                sDvkCodecOff(RadioNR) = "EX0101140;EX0101130;"
                sDataCodecOn(RadioNR) = "EX0104161;EX0104151;"
                sDataCodecOff(RadioNR) = "EX0104160;EX0104150;"

            ' sGetInfo depends on the station call sign. A match against one particular value
            ' appends an extra "TX;" query to the poll string.
            Case kFTDX101D

                If IsSO2V = True Then IsSo2VRadio = True
                sDeInitRadio(RadioNR) = "AI0;"
                Dim CallSign As String
                CallSign = Station.MyCall
                If CallSign = "CYRETEC" Then
                    sGetInfo(RadioNR) = "IF;FR;OI;FA;FB;FT;AG0;MG;VX;SY;TX;"
                Else
                    sGetInfo(RadioNR) = "IF;FR;OI;FA;FB;FT;AG0;MG;VX;SY;"
                End If

                ' The sub-receiver form here also covers antenna selection, "AN11;" versus
                ' "AN01;". Each receive-antenna entry chains a menu command with an antenna
                ' command in one string.
                If RadioNR = 2 And Station.RadioFor(2).RadioInterfaceType = kVFORadio Then
                    sSSBNarrow(RadioNR) = "NA10;SH1011;"
                    sSSBWide(RadioNR) = "NA10;SH1016;"
                    sCWNarrow(RadioNR) = "NA11;SH1007;"
                    sCWWide(RadioNR) = "NA11;SH1010;"
                    sDigiNarrow(RadioNR) = "NA11;SH1007;"
                    sDigiWide(RadioNR) = "NA11;SH1010;"
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD17;"
                    Else
                        sCWMode(RadioNR) = "MD13;"
                    End If
                    sUSBMode(RadioNR) = "MD12;"
                    sLSBMode(RadioNR) = "MD11;"
                    sRTTYMode(RadioNR) = "MD16;"
                    sRTTYrMode(RadioNR) = "MD19;"
                    sAFSKMode(RadioNR) = "MD18;"
                    sAFSKrMode(RadioNR) = "MD1C;"
                    sAMMode(RadioNR) = "MD15;"
                    sFMMode(RadioNR) = "MD14;"
                    sAnt1(RadioNR) = "AN11;"
                    sAnt1Rx(RadioNR) = "EX0301031;AN13;"
                    sAnt2(RadioNR) = "AN12;"
                    sAnt2Rx(RadioNR) = "EX0301032;AN13;"
                Else
                    sSSBNarrow(RadioNR) = "NA00;SH0011;"
                    sSSBWide(RadioNR) = "NA00;SH0016;"
                    sCWNarrow(RadioNR) = "NA01;SH0007;"
                    sCWWide(RadioNR) = "NA01;SH0010;"
                    sDigiNarrow(RadioNR) = "NA01;SH0007;"
                    sDigiWide(RadioNR) = "NA01;SH0010;"
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD07;"
                    Else
                        sCWMode(RadioNR) = "MD03;"
                    End If
                    sUSBMode(RadioNR) = "MD02;"
                    sLSBMode(RadioNR) = "MD01;"
                    sRTTYMode(RadioNR) = "MD06;"
                    sRTTYrMode(RadioNR) = "MD09;"
                    sAFSKMode(RadioNR) = "MD08;"
                    sAFSKrMode(RadioNR) = "MD0C;"
                    sAMMode(RadioNR) = "MD05;"
                    sFMMode(RadioNR) = "MD04;"
                    sAnt1(RadioNR) = "AN01;"
                    sAnt1Rx(RadioNR) = "EX0301031;AN03;"
                    sAnt2(RadioNR) = "AN02;"
                    sAnt2Rx(RadioNR) = "EX0301032;AN03;"
                End If

                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                sXMITMXOn(RadioNR) = "MX1;"
                sXMITMXOff(RadioNR) = "MX0;"

                ' VFO A receive is the same string as sDualRxOff and VFO B receive the same as
                ' sDualRxOn, so selecting receive VFO B also turns dual receive on.
                sVFOARx(RadioNR) = "FR01;"
                sVFOATx(RadioNR) = "FT2;"
                sVFOBRx(RadioNR) = "FR00;"
                sVFOBTx(RadioNR) = "FT3;"
                sSwapVfos(RadioNR) = "SV;"
                sAEqualB(RadioNR) = "AB;"

                sStopDvk(RadioNR) = "PB00;"
                sDualRxOff(RadioNR) = "FR01;"
                sDualRxOn(RadioNR) = "FR00;"

                ' sSelectMain, sSelectSub, sPowerOn and the diversity pair are written only in
                ' this branch; every other model leaves them untouched.
                sSelectMain(RadioNR) = "VS0;"
                sSelectSub(RadioNR) = "VS1;"
                sPowerOn(RadioNR) = "PS1;"
                sDvkCodecOn(RadioNR) = "EX0101121;EX0101111;"
                sDvkCodecOff(RadioNR) = "EX0101120;EX0101110;"
                sDataCodecOn(RadioNR) = "EX0104141;EX0104131;"
                sDataCodecOff(RadioNR) = "EX0104140;EX0104130;"
                sDiversityOff(RadioNR) = "SY0;"
                sDiversityOn(RadioNR) = "SY2;"

            ' Mode and RIT commands get sub-receiver forms, while the SH-only width strings below
            ' are shared by both receivers. RIT is again set through CF commands.
            Case kFT710
                sDeInitRadio(RadioNR) = "AI0;"
                sGetInfo(RadioNR) = "IF;OI;FT;VS;AG0;MG;VX;"
                If RadioNR = 2 And Station.RadioFor(2).RadioInterfaceType = kVFORadio Then
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD17;"
                    Else
                        sCWMode(RadioNR) = "MD13;"
                    End If
                    sUSBMode(RadioNR) = "MD12;"
                    sLSBMode(RadioNR) = "MD11;"
                    sRTTYMode(RadioNR) = "MD16;"
                    sRTTYrMode(RadioNR) = "MD19;"
                    sAFSKMode(RadioNR) = "MD18;"
                    sAFSKrMode(RadioNR) = "MD1C;"
                    sAMMode(RadioNR) = "MD15;"
                    sFMMode(RadioNR) = "MD14;"
                    sRITOn(RadioNR) = "CF10010000;"
                    sRITOff(RadioNR) = "CF10000000;"
                    sClearRIT(RadioNR) = "CF101+0000;"

                Else
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD07;"
                    Else
                        sCWMode(RadioNR) = "MD03;"
                    End If
                    sUSBMode(RadioNR) = "MD02;"
                    sLSBMode(RadioNR) = "MD01;"
                    sRTTYMode(RadioNR) = "MD06;"
                    sRTTYrMode(RadioNR) = "MD09;"
                    sAFSKMode(RadioNR) = "MD08;"
                    sAFSKrMode(RadioNR) = "MD0C;"
                    sAMMode(RadioNR) = "MD05;"
                    sFMMode(RadioNR) = "MD04;"
                    sRITOn(RadioNR) = "CF00010000;"
                    sRITOff(RadioNR) = "CF00000000;"
                    sClearRIT(RadioNR) = "CF001+0000;"

                End If
                sSSBNarrow(RadioNR) = "SH0012;"
                sSSBWide(RadioNR) = "SH0016;"
                sCWNarrow(RadioNR) = "SH0007;"
                sCWWide(RadioNR) = "SH0011;"
                sDigiNarrow(RadioNR) = "SH0007;"
                sDigiWide(RadioNR) = "SH0011;"

                ' The transmit pair here uses the "MX" commands, and sXMITMXOn/Off are not written
                ' for this model.
                sXMITOn(RadioNR) = "MX1;"
                sXMITOff(RadioNR) = "MX0;"
                sVFOARx(RadioNR) = "VS0;"
                sVFOATx(RadioNR) = "FT0;"
                sVFOBRx(RadioNR) = "VS1;"
                sVFOBTx(RadioNR) = "FT1;"

                sSwapVfos(RadioNR) = "SV;"
                sAEqualB(RadioNR) = "AB;"

                sStopDvk(RadioNR) = "PB00;"
                ' Codec on/off differ in the final digit, 1 for on and 3 for off, unlike the 1/0
                ' pairing in other branches.
                sDvkCodecOn(RadioNR) = "EX0101141;"
                sDvkCodecOff(RadioNR) = "EX0101143;"

                sDataCodecOn(RadioNR) = "EX0104141;"
                sDataCodecOff(RadioNR) = "EX0104143;"

            ' Both models share every command; only kFTDX3000 gets codec entries, and kFTDX1200
            ' keeps prior values for them.
            Case kFTDX1200, kFTDX3000
                sInitRadio(RadioNR) = ""
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "IF;FR;OI;FT;AG0;"
                sSSBNarrow(RadioNR) = "SH009;"
                sSSBWide(RadioNR) = "SH012;"
                sCWNarrow(RadioNR) = "SH007;"
                sCWWide(RadioNR) = "SH011;"
                sDigiNarrow(RadioNR) = "SH006;"
                sDigiWide(RadioNR) = "SH012;"
                If IsReverseCw(RadioNR) = True Then
                    sCWMode(RadioNR) = "MD07;"
                Else
                    sCWMode(RadioNR) = "MD03;"
                End If
                sUSBMode(RadioNR) = "MD02;"
                sLSBMode(RadioNR) = "MD01;"
                sRTTYMode(RadioNR) = "MD06;"
                sRTTYrMode(RadioNR) = "MD09;"
                sAFSKMode(RadioNR) = "MD08;"
                sAFSKrMode(RadioNR) = "MD0C;"
                sAMMode(RadioNR) = "MD05;"
                sFMMode(RadioNR) = "MD04;"
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                sXMITMXOn(RadioNR) = "MX1;"
                sXMITMXOff(RadioNR) = "MX0;"
                sVFOARx(RadioNR) = "FR0;"
                sVFOATx(RadioNR) = "FT2;"
                sVFOBRx(RadioNR) = "FR4;"
                sVFOBTx(RadioNR) = "FT3;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                sSwapVfos(RadioNR) = "SV;"
                sStopDvk(RadioNR) = "PB00;"
                If rCode = kFTDX3000 Then
                    sDvkCodecOn(RadioNR) = "EX1032;"
                    sDvkCodecOff(RadioNR) = "EX1030;"
                    sDataCodecOn(RadioNR) = "EX0751;"
                    sDataCodecOff(RadioNR) = "EX0750;"
                End If

            ' Width strings depend on both model and receiver. In the sub-receiver form kFT2000
            ' sends only an NA command, while kFTDX5000 sends NA plus SH; the main-receiver form
            ' for kFT2000 sends SH alone.
            Case kFT2000, kFTDX5000
                If IsSO2V = True Then IsSo2VRadio = True
                sInitRadio(RadioNR) = "AI0;"
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "IF;FR;OI;FT;AG0;"
                If RadioNR = 2 And Station.RadioFor(2).RadioInterfaceType = kVFORadio Then
                    Select Case rCode
                        Case kFT2000
                            sSSBNarrow(RadioNR) = "NA11;"
                            sSSBWide(RadioNR) = "NA10;"
                            sCWNarrow(RadioNR) = "NA11;"
                            sCWWide(RadioNR) = "NA10;"
                            sDigiNarrow(RadioNR) = "NA11;"
                            sDigiWide(RadioNR) = "NA10;"
                        Case kFTDX5000
                            sSSBNarrow(RadioNR) = "NA10;SH111;"
                            sSSBWide(RadioNR) = "NA10;SH113;"
                            sCWNarrow(RadioNR) = "NA11;SH108;"
                            sCWWide(RadioNR) = "NA11;SH110;"
                            sDigiNarrow(RadioNR) = "NA11;SH106;"
                            sDigiWide(RadioNR) = "NA10;SH110;"
                    End Select
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD17;"
                    Else
                        sCWMode(RadioNR) = "MD13;"
                    End If
                    sUSBMode(RadioNR) = "MD12;"
                    sLSBMode(RadioNR) = "MD11;"
                    sRTTYMode(RadioNR) = "MD16;"
                    sRTTYrMode(RadioNR) = "MD19;"
                    sAFSKMode(RadioNR) = "MD18;"
                    sAFSKrMode(RadioNR) = "MD1C;"
                    sAMMode(RadioNR) = "MD15;"
                    sFMMode(RadioNR) = "MD14;"
                Else
                    Select Case rCode
                        Case kFT2000
                            sSSBNarrow(RadioNR) = "SH007;"
                            sSSBWide(RadioNR) = "SH012;"
                            sCWNarrow(RadioNR) = "SH007;"
                            sCWWide(RadioNR) = "SH016;"
                            sDigiNarrow(RadioNR) = "SH007;"
                            sDigiWide(RadioNR) = "SH016;"
                        Case kFTDX5000
                            sSSBNarrow(RadioNR) = "NA00;SH011;"
                            sSSBWide(RadioNR) = "NA00;SH013;"
                            sCWNarrow(RadioNR) = "NA01;SH008;"
                            sCWWide(RadioNR) = "NA01;SH010;"
                            sDigiNarrow(RadioNR) = "NA01;SH006;"
                            sDigiWide(RadioNR) = "NA00;SH010;"
                    End Select
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD07;"
                    Else
                        sCWMode(RadioNR) = "MD03;"
                    End If
                    sUSBMode(RadioNR) = "MD02;"
                    sLSBMode(RadioNR) = "MD01;"
                    sRTTYMode(RadioNR) = "MD06;"
                    sRTTYrMode(RadioNR) = "MD09;"
                    sAFSKMode(RadioNR) = "MD08;"
                    sAFSKrMode(RadioNR) = "MD0C;"
                    sAMMode(RadioNR) = "MD05;"
                    sFMMode(RadioNR) = "MD04;"
                End If
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                sXMITMXOn(RadioNR) = "MX1;"
                sXMITMXOff(RadioNR) = "MX0;"
                ' VFO B receive "FR2;" is also the sDualRxOn string, and "FR0;" serves as both VFO
                ' A receive and sDualRxOff.
                sVFOARx(RadioNR) = "FR0;"
                sVFOATx(RadioNR) = "FT2;"
                sVFOBRx(RadioNR) = "FR2;"
                sVFOBTx(RadioNR) = "FT3;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                sSwapVfos(RadioNR) = "SV;"
                sAEqualB(RadioNR) = "AB;"
                ' Both receive-antenna entries send the same "AN05;", so choosing the receive
                ' antenna does not depend on which transmit antenna is selected.
                sAnt1(RadioNR) = "AN01;"
                sAnt1Rx(RadioNR) = "AN05;"
                sAnt2(RadioNR) = "AN02;"
                sAnt2Rx(RadioNR) = "AN05;"
                sDualRxOff(RadioNR) = "FR0;"
                sDualRxOn(RadioNR) = "FR2;"
                sStopDvk(RadioNR) = "PB00;"

            ' Like kFT2000, this branch uses SH-only width strings with sub-receiver forms for
            ' slot 2 as a VFO radio.
            Case kFTDX9000

                If IsSO2V = True Then IsSo2VRadio = True
                sInitRadio(RadioNR) = ""
                sDeInitRadio(RadioNR) = ""
                sGetInfo(RadioNR) = "IF;FR;OI;FT;AG0;"
                If RadioNR = 2 And Station.RadioFor(2).RadioInterfaceType = kVFORadio Then
                    sSSBNarrow(RadioNR) = "SH107;"
                    sSSBWide(RadioNR) = "SH112;"
                    sCWNarrow(RadioNR) = "SH107;"
                    sCWWide(RadioNR) = "SH116;"
                    sDigiNarrow(RadioNR) = "SH107;"
                    sDigiWide(RadioNR) = "SH116;"
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD17;"
                    Else
                        sCWMode(RadioNR) = "MD13;"
                    End If
                    sUSBMode(RadioNR) = "MD12;"
                    sLSBMode(RadioNR) = "MD11;"
                    sRTTYMode(RadioNR) = "MD16;"
                    sRTTYrMode(RadioNR) = "MD19;"
                    sAFSKMode(RadioNR) = "MD18;"
                    sAFSKrMode(RadioNR) = "MD1C;"
                    sAMMode(RadioNR) = "MD15;"
                    sFMMode(RadioNR) = "MD14;"
                Else
                    sSSBNarrow(RadioNR) = "SH007;"
                    sSSBWide(RadioNR) = "SH012;"
                    sCWNarrow(RadioNR) = "SH007;"
                    sCWWide(RadioNR) = "SH016;"
                    sDigiNarrow(RadioNR) = "SH007;"
                    sDigiWide(RadioNR) = "SH016;"
                    If IsReverseCw(RadioNR) = True Then
                        sCWMode(RadioNR) = "MD07;"
                    Else
                        sCWMode(RadioNR) = "MD03;"
                    End If
                    sUSBMode(RadioNR) = "MD02;"
                    sLSBMode(RadioNR) = "MD01;"
                    sRTTYMode(RadioNR) = "MD06;"
                    sRTTYrMode(RadioNR) = "MD09;"
                    sAFSKMode(RadioNR) = "MD08;"
                    sAFSKrMode(RadioNR) = "MD0C;"
                    sAMMode(RadioNR) = "MD05;"
                    sFMMode(RadioNR) = "MD04;"
                End If
                sClearRIT(RadioNR) = "RC;"
                sRITOn(RadioNR) = "RT1;"
                sRITOff(RadioNR) = "RT0;"
                sXITOn(RadioNR) = "XT1;"
                sXITOff(RadioNR) = "XT0;"
                sXMITOn(RadioNR) = "TX1;"
                sXMITOff(RadioNR) = "TX0;"
                sVFOARx(RadioNR) = "FR0;"
                sVFOATx(RadioNR) = "FT2;"
                sVFOBRx(RadioNR) = "FR3;"
                sVFOBTx(RadioNR) = "FT3;"
                sSplitOn(RadioNR) = ""
                sSplitOff(RadioNR) = ""
                ' Swap and split are emptied, so earlier commands for this slot are replaced by
                ' empty strings.
                sSwapVfos(RadioNR) = ""
                ' Four antennas are defined, each with a receive variant, and all four receive
                ' variants are the same "AN05;".
                sAnt1(RadioNR) = "AN01;"
                sAnt1Rx(RadioNR) = "AN05;"
                sAnt2(RadioNR) = "AN02;"
                sAnt2Rx(RadioNR) = "AN05;"
                sAnt3(RadioNR) = "AN03;"
                sAnt3Rx(RadioNR) = "AN05;"
                sAnt4(RadioNR) = "AN04;"
                sAnt4Rx(RadioNR) = "AN05;"
                ' Only sDualRxOn is written; sDualRxOff keeps its earlier value for the slot.
                ' sStopDvk uses "PB0;" rather than "PB00;", as in the kFT450 branch.
                sDualRxOn(RadioNR) = "FR2;"
                sStopDvk(RadioNR) = "PB0;"

        End Select
    End Sub

End Module
End Namespace
