' Puts the connected transceiver into split operation on a requested frequency: it checks band
' limits, adjusts for band change and the transverter and digital offsets, then picks a command
' sequence by port.RadioType. Many branches write the frequency to VFO B, or to VFO A when the
' interface is Dual_Rx, bring the mode into line and then select the transmit VFO or switch split
' on. Icom-style branches queue their commands on CmdManager, while the others write straight to
' the port with Output. Several branches also update VFOAFrequency, VFOBFrequency and IsSplit here
' and on the paired OtherRadio interface, so the software's view follows the radio.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' Freq is in the caller's display terms. The offset subtraction further down turns it into the
    ''' value the radio is sent, and stored VFO fields add the offsets back.
    ''' </summary>
    Public Sub SetSplitFrequency(Freq As Double)
        Dim temp As Double

        ' An out-of-band request only posts a status message and returns, so nothing is sent and
        ' no state changes.
        If IsValidFrequency(Freq) = False Then
            AlleRelCommon.ShowStatus(Format(Freq, "0.0") + " is not within band limits", True, True, 1, False)
            Exit Sub
        End If

        ' SunSdr handling stores the raw Freq in VFOBFrequency and leaves the rest to
        ' SetSplit(True). It skips the band check, the offset subtraction and the transmit guard
        ' below.
        If Me.RadioInterfaceType = RadioInterfaceTypes.SunSdr Then
            VFOBFrequency = Freq
            If Me.RadioInterfaceType <> RadioInterfaceTypes.Omni7 Then
                OtherRadio.Mode = Mode
            End If
            SetSplit(True)
            Exit Sub
        End If

        ' The band comparison uses the raw Freq and runs before the subtraction on the next line.
        ' That order lets SetTransceiverOffset refresh TrvrOffset for the new band before it is
        ' applied.
        If BandFor(Freq) <> BandFor(lastfreq) Then
            SetTransceiverOffset(Freq)
        End If

        ' The offsets are subtracted here, and each branch that stores a VFO field adds them back.
        ' For example, Freq 14076 with TrvrOffset 0 and DigiOffset 1.5 sends 14074.5 to the radio
        ' and stores 14076.
        Freq = Freq - TrvrOffset - DigiOffset

        ' If we are not already split on the same band we disregard.....
        If BandFor(Freq) <> BandFor(SplitFrequency) AndAlso IsActive = True AndAlso SharedCode.IsSending = True Then
            Exit Sub
        End If

        If IsPlayIsSplitEnabled = True Then
            StartCwAnnounce("ISSPLIT")
        End If

        ' Select Case takes the first matching case, so the single models named in earlier cases
        ' never reach the kMinKenwood and kMinIcom ranges further down. Keep specific cases above
        ' any range that could overlap them.
        Select Case port.RadioType
            Case kIC7600, kIC7610, kIC7760, kIC7800, kIC7850_51 '"TS590SG", "FT1000MP", "MP + Diversity", "FT-2000", "FT-991"
                ' Without a CmdManager this branch returns before any VFO field or IsSplit is
                ' touched.
                If IsNothing(CmdManager) Then Return
                ' The last IcomBCDByte argument goes with the field updated after it: 0 with
                ' VFOAFrequency in Dual_Rx, 1 with VFOBFrequency otherwise.
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    CmdManager.Add(1, IcomBCDByte(Freq, 37, port.IcomCode, 0), "")
                    VFOAFrequency = Freq + TrvrOffset + DigiOffset
                Else
                    ' On these two models, diversity reception is switched off before the split
                    ' frequency is queued. When not SO2R, the paired interface's IsDiversity flag
                    ' is cleared as well, so both interfaces agree.
                    If port.RadioType = kIC7610 OrElse port.RadioType = kIC7760 Then ' MP or Diversity
                        If IsDiversity = True Then
                            CmdManager.Add(3, RadioCodes.sDiversityOff(RadioNr), "")
                            IsDiversity = False
                            If IsSO2R = False Then
                                OtherRadio().IsDiversity = False
                            End If
                        End If
                    End If
                    CmdManager.Add(1, IcomBCDByte(Freq, 37, port.IcomCode, 1), "")
                    VFOBFrequency = Freq + TrvrOffset + DigiOffset

                End If

                ' VFOBFrequency is read into temp first, and both VFO values are then copied onto
                ' OtherRadio, which is marked split. Omni7 interfaces skip this mirroring.
                If Me.RadioInterfaceType <> RadioInterfaceTypes.Omni7 Then
                    temp = VFOBFrequency
                    OtherRadio.VFOAFrequency = VFOAFrequency
                    OtherRadio.VFOBFrequency = temp
                    OtherRadio.IsSplit = True
                End If
                ' Omni7 sets the mode on this interface. Every other type sets it on OtherRadio
                ' with False as the second argument.
                If Me.RadioInterfaceType = RadioInterfaceTypes.Omni7 Then
                    SetMode(Mode, True, True)
                Else
                    OtherRadio.SetMode(Mode, False, True)
                End If

                IsSplit = True

                ' In Dual_Rx, when IsRadioCode reports a dual-receive code for this radio, a
                ' split-off command is queued instead of split-on. IsSplit was already set True on
                ' the line above either way.
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx AndAlso IsRadioCode(RadioCodes.sDualRxOn(RadioNr)) = True Then
                    CmdManager.Add(5, RadioCodes.sSplitOff(RadioNr), "")
                Else
                    CmdManager.Add(5, RadioCodes.sSplitOn(RadioNr), "")
                End If

            ' This branch follows the previous Icom one, with two differences: kIC905 encodes
            ' through IcomBCDByteLong, and Dual_Rx always queues split-off without checking
            ' IsRadioCode.
            Case kIC7300, kIC7300MK2, kIC9700, kIC705, kIC905 '"TS-850", "TS-450", "TS-590", "TS-2000", "TS-590S"
                If IsNothing(CmdManager) Then Exit Sub
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    If port.RadioType = kIC905 Then
                        CmdManager.Add(1, IcomBCDByteLong(Freq, 37, port.IcomCode, 0), "")
                    Else
                        CmdManager.Add(1, IcomBCDByte(Freq, 37, port.IcomCode, 0), "")
                    End If
                    VFOAFrequency = Freq + TrvrOffset + DigiOffset
                Else
                    If port.RadioType = kIC905 Then
                        CmdManager.Add(1, IcomBCDByteLong(Freq, 37, port.IcomCode, 1), "")
                    Else
                        CmdManager.Add(1, IcomBCDByte(Freq, 37, port.IcomCode, 1), "")
                    End If
                    VFOBFrequency = Freq + TrvrOffset + DigiOffset

                End If

                If Me.RadioInterfaceType <> RadioInterfaceTypes.Omni7 Then
                    temp = VFOBFrequency
                    OtherRadio.VFOAFrequency = VFOAFrequency
                    OtherRadio.VFOBFrequency = temp
                    OtherRadio.IsSplit = True
                End If
                If Me.RadioInterfaceType = RadioInterfaceTypes.Omni7 Then
                    SetMode(Mode, True, True)
                Else
                    OtherRadio.SetMode(Mode, False, True)
                End If

                IsSplit = True

                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    CmdManager.Add(5, RadioCodes.sSplitOff(RadioNr), "")
                Else
                    CmdManager.Add(5, RadioCodes.sSplitOn(RadioNr), "")
                End If

            ' These text-protocol models get an 11-digit FA or FB command. For example, Freq
            ' 14025.5 gives 14025500 and sends "FA00014025500;". This branch does not change
            ' IsSplit or the VFO fields.
            Case kK3, kK4, kKX3, kTS990 '"TS-B2000", "TS-B2000a", "TS-590SG", "TS-480"
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(Format(Freq * 1000, "FA00000000000") + ";")
                    ' The mode is pushed to OtherRadio only when it differs, which avoids a
                    ' redundant mode command. Outside Dual_Rx this happens only for SO2R.
                    If Mode <> OtherRadio.Mode Then OtherRadio.SetMode(Mode, True, True)
                    Output(RadioCodes.sVFOATx(RadioNr))

                Else
                    Output(Format(Freq * 1000, "FB00000000000") + ";")
                    If Me.RadioInterfaceType = RadioInterfaceTypes.SO2R Then
                        If Mode <> OtherRadio.Mode Then OtherRadio.SetMode(Mode, True, True)
                    End If
                    Output(RadioCodes.sVFOBTx(RadioNr))

                End If

            ' Range case for the remaining Kenwood-coded radios. It is reached only if no earlier
            ' case matched.
            Case kMinKenwood To kMaxKenwood ' Kenwoods.  '"TS-940"
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(Format(Freq * 1000, "FA00000000000") + ";")
                    ' The mode change is wrapped in two VFO selects, so it is applied while the
                    ' chosen VFO is active and reception then returns to the other VFO.
                    If Mode <> OtherRadio.Mode Then
                        Output(RadioCodes.sVFOARx(RadioNr))
                        OtherRadio.SetMode(Mode, True, True)
                        Output(RadioCodes.sVFOBRx(RadioNr))

                    End If
                    ' kTS940 gets a split-on command where the other models in this range get a
                    ' transmit-VFO select.
                    If port.RadioType = kTS940 Then
                        Output(RadioCodes.sSplitOn(RadioNr))
                    Else
                        Output(RadioCodes.sVFOATx(RadioNr))

                    End If
                Else
                    Output(Format(Freq * 1000, "FB00000000000") + ";")
                    If Me.RadioInterfaceType = RadioInterfaceTypes.SO2R Then
                        If Mode <> OtherRadio.Mode Then
                            Output(RadioCodes.sVFOBRx(RadioNr))
                            OtherRadio.SetMode(Mode, True, True)
                            Output(RadioCodes.sVFOARx(RadioNr))
                        End If
                    End If
                    If port.RadioType = kTS940 Then
                        Output(RadioCodes.sSplitOn(RadioNr))
                    Else
                        Output(RadioCodes.sVFOBTx(RadioNr))

                    End If

                End If

            ' The Flex branch uses the same 11-digit layout with a ZZFA or ZZFB prefix, for
            ' example "ZZFB00014025500;".
            Case kFlexRX2 To kFlex6000 ' Flex
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(Format(Freq * 1000, "ZZFA00000000000") + ";")
                    If Mode <> OtherRadio.Mode Then OtherRadio.SetMode(Mode, True, True)
                    Output(RadioCodes.sVFOATx(RadioNr))

                Else
                    Output(Format(Freq * 1000, "ZZFB00000000000") + ";")
                    If Me.RadioInterfaceType = RadioInterfaceTypes.SO2R Then
                        If Mode <> OtherRadio.Mode Then OtherRadio.SetMode(Mode, True, True)
                    End If
                    Output(RadioCodes.sVFOBTx(RadioNr))

                End If

            Case kFT817, kFT857, kFT897 '"FT-900", "FT-450D", "FT-2000D"

                ' The order matters here: VFO B is selected first, so that the SetMode and
                ' SetFrequency calls act while it is current. Reception then returns to VFO A and
                ' split is switched on.
                Output(RadioCodes.sVFOBRx(RadioNr))
                SetMode(Mode, True, True)
                SetFrequency(Freq, True, False, False, True)
                ' VFOBFrequency is stored with the offsets restored. It is copied to OtherRadio
                ' only for SO2R or Dual_Rx interfaces.
                VFOBFrequency = Freq + TrvrOffset + DigiOffset
                If Me.RadioInterfaceType = RadioInterfaceTypes.SO2R OrElse Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    OtherRadio.VFOBFrequency = Freq + TrvrOffset + DigiOffset
                End If
                Output(RadioCodes.sVFOARx(RadioNr))
                Output(RadioCodes.sSplitOn(RadioNr))
            ' These binary-protocol models share one sequence. They select the VFO that will
            ' receive the split value, set the mode, write the frequency bytes from
            ' FreqToByteArray, then select the other VFO and switch split on.
            Case kFT100 '"IC-756" 
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(RadioCodes.sVFOARx(RadioNr))
                    SetMode(Mode, True, True)
                    Output(FreqToByteArray(Freq, 10, True))
                    Output(RadioCodes.sVFOBRx(RadioNr))
                Else
                    Output(RadioCodes.sVFOBRx(RadioNr))
                    SetMode(Mode, True, True)
                    Output(FreqToByteArray(Freq, 10, True))
                    Output(RadioCodes.sVFOARx(RadioNr))
                End If
                Output(RadioCodes.sSplitOn(RadioNr))
            Case kFT80c, kFT757gxii ' IC-7400, IC-7100
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(RadioCodes.sVFOARx(RadioNr))
                    SetMode(Mode, True, True)
                    Output(FreqToByteArray(Freq, 10, True))
                    Output(RadioCodes.sVFOBRx(RadioNr))
                Else
                    Output(RadioCodes.sVFOBRx(RadioNr))
                    SetMode(Mode, True, True)
                    Output(FreqToByteArray(Freq, 10, True))
                    Output(RadioCodes.sVFOARx(RadioNr))
                End If
                Output(RadioCodes.sSplitOn(RadioNr))

            ' Unlike the similar binary branches, this one sends split-on before switching back to
            ' the other VFO. It then sets the mode on Station.SecondRadio unless the interface is
            ' Omni7.
            Case kFT990, kFT990_1p2 ' icom ID-5100, IC-7610
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(RadioCodes.sVFOARx(RadioNr))
                    SetMode(Mode, True, True)
                    Output(FreqToByteArray(Freq, 10, True))
                    Output(RadioCodes.sSplitOn(RadioNr))
                    Output(RadioCodes.sVFOBRx(RadioNr))
                Else
                    Output(RadioCodes.sVFOBRx(RadioNr))
                    SetMode(Mode, True, True)
                    Output(FreqToByteArray(Freq, 10, True))
                    Output(RadioCodes.sSplitOn(RadioNr))
                    Output(RadioCodes.sVFOARx(RadioNr))
                End If
                If Me.RadioInterfaceType <> RadioInterfaceTypes.Omni7 Then
                    Station.SecondRadio.SetMode(Mode, False, True)
                End If

            ' Dual_Rx sends split-off, while the other interface types send split-on after a frame
            ' built with &H8A. Both paths mark this interface and OtherRadio as split before
            ' returning.
            Case kFT1000, kFT1000MP ' IC-910
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(FreqToByteArray(Freq, 10, True))
                    If Mode <> OtherRadio.Mode Then
                        OtherRadio.SetMode(Mode, True, True)
                    End If
                    Output(RadioCodes.sSplitOff(RadioNr))
                    IsSplit = True
                    OtherRadio.IsSplit = True
                    Exit Sub
                Else
                    Output(FreqToByteArray(Freq, &H8A, True))
                    If Me.RadioInterfaceType = RadioInterfaceTypes.SO2R Then
                        If Mode <> OtherRadio.Mode Then
                            OtherRadio.SetMode(Mode, True, True)
                        End If
                    End If
                    Output(RadioCodes.sSplitOn(RadioNr))
                    IsSplit = True
                    OtherRadio.IsSplit = True
                    Exit Sub
                End If
            ' FreqToByteArray gets 10 in Dual_Rx and &H8A otherwise. Split-on is sent in both
            ' cases.
            Case kFT920 '"IC-7200"
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(FreqToByteArray(Freq, 10, True))
                Else
                    Output(FreqToByteArray(Freq, &H8A, True))
                End If
                Output(RadioCodes.sSplitOn(RadioNr))
                If Me.RadioInterfaceType <> RadioInterfaceTypes.Omni7 Then
                    Station.SecondRadio.SetMode(Mode, False, True)
                End If

            Case kFT840, kFT890, kFT900 ' FT-990, FT-817, FT8500
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(RadioCodes.sVFOARx(RadioNr))
                    SetMode(Mode, True, True)
                    Output(FreqToByteArray(Freq, 10, True))
                    Output(RadioCodes.sVFOBRx(RadioNr))
                    Output(RadioCodes.sSplitOn(RadioNr))
                Else
                    Output(RadioCodes.sVFOBRx(RadioNr))
                    SetMode(Mode, True, True)
                    Output(FreqToByteArray(Freq, 10, True))
                    Output(RadioCodes.sVFOARx(RadioNr))
                    Output(RadioCodes.sSplitOn(RadioNr))
                End If

            ' This Yaesu group uses eight digits, for example 14025.5 sends "FB14025500;". The
            ' group after it uses nine, giving "FB014025500;".
            Case kFTDX9000, kFTDX5000, kFTDX3000, kFT2000, kFTDX1200, kFT950 'FT-817, FT-857, FT-897, FT-1000, FT-1000d, FT8900
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(Format(Freq * 1000, "FA00000000") + ";")
                    If Mode <> OtherRadio.Mode Then OtherRadio.SetMode(Mode, True, True)
                    Output(RadioCodes.sVFOATx(RadioNr))

                Else
                    Output(Format(Freq * 1000, "FB00000000") + ";")
                    If Me.RadioInterfaceType = RadioInterfaceTypes.SO2R Then
                        If Mode <> OtherRadio.Mode Then OtherRadio.SetMode(Mode, True, True)
                    End If
                    Output(RadioCodes.sVFOBTx(RadioNr))

                End If

            ' Same flow as the group above but with nine-digit frequency fields. kFTDX10 also gets
            ' an explicit split-on in Dual_Rx after VFO A is selected for transmit.
            Case kFT991, kFT991a, kFT891, kFTDX101D, kFTDX10, kFT710, kFTX1
                '"FT-950" , "FT-2000", "FT-9000", "FT-5000", "FTdx-5000", "FTdx-1200", "FTdx-9000"
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(Format(Freq * 1000, "FA000000000") + ";")
                    If Mode <> OtherRadio.Mode Then
                        OtherRadio.SetMode(Mode, True, True)
                    End If
                    Output(RadioCodes.sVFOATx(RadioNr))
                    If port.RadioType = kFTDX10 Then
                        Output(RadioCodes.sSplitOn(RadioNr))
                    End If
                Else

                    Output(Format(Freq * 1000, "FB000000000") + ";")
                    If Me.RadioInterfaceType = RadioInterfaceTypes.SO2R Then
                        If Mode <> OtherRadio.Mode Then
                            OtherRadio.SetMode(Mode, True, True)
                        End If
                    End If
                    Output(RadioCodes.sVFOBTx(RadioNr))

                End If
            ' YaesuBSCmd(Freq) is sent before the frequency while the target VFO is selected, then
            ' reception returns to the other VFO. The last command selects the transmit VFO.
            Case kFT450 '"FT-847"
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    Output(RadioCodes.sVFOARx(RadioNr))
                    Output(YaesuBSCmd(Freq))
                    Output(Format(Freq * 1000, "FA00000000") + ";")
                    Output(RadioCodes.sVFOBRx(RadioNr))
                    If Mode <> OtherRadio.Mode Then OtherRadio.SetMode(Mode, True, True)
                    Output(RadioCodes.sVFOATx(RadioNr))

                Else
                    Output(RadioCodes.sVFOBRx(RadioNr))
                    Output(YaesuBSCmd(Freq))
                    Output(Format(Freq * 1000, "FB00000000") + ";")
                    Output(RadioCodes.sVFOARx(RadioNr))
                    If Me.RadioInterfaceType = RadioInterfaceTypes.SO2R Then
                        If Mode <> OtherRadio.Mode Then OtherRadio.SetMode(Mode, True, True)
                    End If
                    Output(RadioCodes.sVFOBTx(RadioNr))

                End If
            ' This branch queues split-on, the A=B copy, the frequency with 0 as the last
            ' IcomBCDByte argument, and a VFO A select, in that order. Dual_Rx instead queues
            ' split-off and the frequency.
            Case kIC775 '"FT-DX5000MP" Yaesu

                If IsNothing(CmdManager) Then Exit Sub
                If Me.RadioInterfaceType <> RadioInterfaceTypes.Dual_Rx Then
                    CmdManager.Add(5, RadioCodes.sSplitOn(RadioNr), "") ' On
                    CmdManager.Add(3, RadioCodes.sAEqualB(RadioNr), "")  ' A=B
                    CmdManager.Add(1, IcomBCDByte(Freq, 0, port.IcomCode, 0), "")
                    CmdManager.Add(3, RadioCodes.sVFOARx(RadioNr), "")
                    IsSplit = True
                    VFOBFrequency = Freq + TrvrOffset + DigiOffset
                    ' Here mirroring to OtherRadio depends on IsSO2R being False, not on the Omni7
                    ' test used by the other Icom branches.
                    If IsSO2R = False Then
                        OtherRadio.IsSplit = True
                        OtherRadio.VFOBFrequency = VFOBFrequency
                    End If
                Else
                    CmdManager.Add(5, RadioCodes.sSplitOff(RadioNr), "") ' Off
                    CmdManager.Add(1, IcomBCDByte(Freq, 0, port.IcomCode, 0), "")
                    IsSplit = True
                    VFOAFrequency = Freq + TrvrOffset + DigiOffset
                    If IsSO2R = False Then
                        OtherRadio.IsSplit = True
                        OtherRadio.VFOAFrequency = VFOAFrequency
                    End If
                End If
            ' Range case for the other Icom models. The frequency is queued after the target VFO
            ' is selected, and the other VFO is selected again afterwards. The VFO fields and
            ' IsSplit are updated before the frequency is queued.
            Case kMinIcom To kMaxIcom
                If IsNothing(CmdManager) Then Exit Sub
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    CmdManager.Add(3, RadioCodes.sVFOARx(RadioNr), "")
                    VFOAFrequency = Freq + TrvrOffset + DigiOffset
                Else
                    CmdManager.Add(3, RadioCodes.sVFOBRx(RadioNr), "")
                    VFOBFrequency = Freq + TrvrOffset + DigiOffset
                End If
                If Me.RadioInterfaceType <> RadioInterfaceTypes.Omni7 Then
                    temp = VFOBFrequency
                    OtherRadio.VFOAFrequency = VFOAFrequency
                    OtherRadio.VFOBFrequency = temp
                    OtherRadio.IsSplit = True
                End If
                If Me.RadioInterfaceType = RadioInterfaceTypes.Omni7 Then
                    SetMode(Mode, True, True)
                Else
                    OtherRadio.SetMode(Mode, False, True)
                End If

                IsSplit = True
                CmdManager.Add(1, IcomBCDByte(Freq, 0, port.IcomCode, 0), "")
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    CmdManager.Add(3, RadioCodes.sVFOBRx(RadioNr), "")
                Else
                    CmdManager.Add(3, RadioCodes.sVFOARx(RadioNr), "")
                End If
                IsSplit = True
                ' Same split-on or split-off choice as the first Icom branch: Dual_Rx with a
                ' dual-receive code queues split-off.
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx AndAlso IsRadioCode(RadioCodes.sDualRxOn(RadioNr)) = True Then
                    CmdManager.Add(5, RadioCodes.sSplitOff(RadioNr), "")
                Else
                    CmdManager.Add(5, RadioCodes.sSplitOn(RadioNr), "")
                End If
            Case kEagle, kOrion
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    ' The value is Freq/1000 with five decimals, so 14025.5 becomes "*AF14.02550"
                    ' followed by a carriage return. Format follows the current culture, and
                    ' Replace turns a comma decimal separator into the period the text needs.
                    Output(Replace("*AF" & Format(Freq / 1000, "00.00000") + Chr(13), ",", "."))
                    If Mode <> Station.SecondRadio.Mode Then
                        Station.SecondRadio.SetMode(Mode, False, True)
                    End If
                    Output(RadioCodes.sSplitOn(RadioNr))
                    IsSplit = True
                Else
                    Output(Replace("*BF" & Format(Freq / 1000, "00.00000") + Chr(13), ",", "."))
                    If Mode <> Station.SecondRadio.Mode Then
                        Station.SecondRadio.SetMode(Mode, False, True)
                    End If
                    Output(RadioCodes.sSplitOn(RadioNr))
                    IsSplit = True
                End If
                ' Called after both paths, once the split commands are written, to query the radio
                ' again.
                GetInformation()
            Case kJupiter, kArgonaut, kOmniVII ' binary * commands
                ' Seven-byte frame: '*', 'A' or 'B' for the VFO, four bytes of Freq*1000 with the
                ' highest byte first, then a carriage return.
                Dim freqarray(6) As Byte

                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    freqarray(0) = &H2A
                    freqarray(1) = &H41
                    ' Each byte takes a whole quotient with \ and subtracts what the earlier bytes
                    ' already cover. For example, 14025500 gives 0, 214, 3 and 28, since 214*65536
                    ' + 3*256 + 28 = 14025500. Values of 16777216*256 or more do not fit in the
                    ' top byte.
                    freqarray(2) = CDbl((CDbl(Freq * 1000)) \ 16777216)
                    freqarray(3) = CDbl(((CDbl(Freq * 1000)) - 16777216 * freqarray(2)) \ 65536)
                    freqarray(4) = CDbl(((CDbl(Freq * 1000)) - (16777216 * freqarray(2)) - (65536 * freqarray(3))) \ 256)
                    freqarray(5) = CDbl((CDbl(Freq * 1000)) - (16777216 * freqarray(2)) - (65536 * freqarray(3)) - (256 * freqarray(4)))
                    freqarray(6) = &HD
                    Output(freqarray)
                    If Mode <> Station.SecondRadio.Mode Then Station.SecondRadio.SetMode(Mode, False, True)
                    Output(RadioCodes.sSplitOn(RadioNr))
                    IsSplit = True
                Else
                    freqarray(0) = &H2A
                    freqarray(1) = &H42
                    freqarray(2) = CDbl((CDbl(Freq * 1000)) \ 16777216)
                    freqarray(3) = CDbl(((CDbl(Freq * 1000)) - 16777216 * freqarray(2)) \ 65536)
                    freqarray(4) = CDbl(((CDbl(Freq * 1000)) - (16777216 * freqarray(2)) - (65536 * freqarray(3))) \ 256)
                    freqarray(5) = CDbl((CDbl(Freq * 1000)) - (16777216 * freqarray(2)) - (65536 * freqarray(3)) - (256 * freqarray(4)))
                    freqarray(6) = &HD
                    Output(freqarray)
                    If Mode <> Station.SecondRadio.Mode Then Station.SecondRadio.SetMode(Mode, False, True)
                    Output(RadioCodes.sSplitOn(RadioNr))
                    IsSplit = True
                End If

            Case kRs2000 '"Omni-V / F1"

                If Me.RadioInterfaceType <> RadioInterfaceTypes.Dual_Rx Then
                    ' The first number is formatted from VFOAFrequency before the next line
                    ' overwrites it, so the command carries the previous VFO A value together with
                    ' the new one. In Dual_Rx this branch sends nothing.
                    Output(vbLf & "A00F" & Format(VFOAFrequency * 1000, "00000000") + "," & Format(Freq * 1000, "00000000") + Chr(13))
                    VFOAFrequency = Freq + TrvrOffset + DigiOffset
                    Exit Sub
                End If
            Case kHamlib 'Omni7 & F1
                ' Outside Dual_Rx this branch only records VFOAFrequency, with no output. In
                ' Dual_Rx it does nothing.
                If Me.RadioInterfaceType <> RadioInterfaceTypes.Dual_Rx Then
                    VFOAFrequency = Freq + TrvrOffset + DigiOffset
                    Exit Sub
                End If
            Case kDx77 ' UBITX
                If Me.RadioInterfaceType = RadioInterfaceTypes.Dual_Rx Then
                    ' Both paths send the same text. "000000" sets a minimum width and does not
                    ' cut digits, so 7025 gives "AL0A7025000" followed by a carriage return.
                    Output("AL0A" & Format(Freq * 1000, "000000") + Chr(13))
                    Output(RadioCodes.sSplitOn(RadioNr))
                    IsSplit = True
                Else
                    Output("AL0A" & Format(Freq * 1000, "000000") + Chr(13))
                    Output(RadioCodes.sSplitOn(RadioNr))
                    IsSplit = True
                End If
        End Select

    End Sub


End Class
End Namespace
