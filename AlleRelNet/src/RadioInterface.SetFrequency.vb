' Sends a requested frequency to one transceiver and copies it into this object's VFO, split,
' dual-receive and VFO-selection flags, and often into the paired OtherRadio's flags too. The
' request is first stored, then turned into a dial frequency by subtracting TrvrOffset and
' DigiOffset, and then range-checked; a rejected value ends the call, with a status message in
' most cases. A Select Case on Port.RadioType then builds that model's command and picks VFO A or
' VFO B from RadioInterfaceType and IsVFOA. Commands are either written at once with Output or,
' for the Icom models, queued on CmdManager. Many cases end by calling
' Station.SwapRadiosWithoutSettingFrequency when MakeActive is set on an inactive, non-SO2R radio,
' and any exception goes to HandleError.
Imports System.IO.Ports
Imports AlleRel.Classes

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' AFreq is the logical frequency, before any transverter or digital offset is taken off. The
    ''' optional arguments are declared ByRef but never assigned here, so a caller's variables come
    ''' back unchanged. MakeActive asks for this radio's VFO to be selected and, in most cases, for
    ''' the radio to become the active one. IsLeaveSplit keeps the current split and VFO selection.
    ''' RemoveIcomCmds is read only by the CmdManager-based Icom cases.
    ''' </summary>
    Public Sub SetFrequency(ByVal AFreq As Double,
                            Optional ByRef MakeActive As Boolean = True,
                            Optional ByRef IsLeaveSplit As Boolean = False,
                            Optional ByRef SwitchVFOB4SettingFreq As Boolean = False,
                            Optional ByRef RemoveIcomCmds As Boolean = True)

        ' The Try covers the whole body. Any exception, including an overflow from the byte
        ' conversions in the Jupiter case, goes to HandleError. State already changed before the
        ' failing line stays changed.
        Try

            ' The check uses RadioInterfaceType, not Port.RadioType. The substitution happens
            ' before any stored copy is made, so the targets, the offset lookup and every command
            ' below all see the replaced value.
            If RadioInterfaceType = 460 Then
                If AFreq = 420000 Then
                    AFreq = 432000  '1/8/2022 bug fix
                End If
            End If

            ' These four records are written before any validation. A request that is later
            ' rejected, or dropped because the radio is sending, still leaves them holding AFreq.
            SetFrequencyStoredFreq = AFreq
            TargetRadioFrequency = AFreq
            ShieldedTargetFrequency = AFreq
            ' Records when the target was set, next to ShieldedTargetFrequency, so the stored
            ' target and its time always change together.
            ShieldedTargetFrequencyTime = TimeGetTime()

            ' Compares the new logical frequency with lastfreq, which is the previous value and
            ' has not been updated yet. The offsets are recomputed only when the band changes.
            ' This must run before the next line, because lcAFreq uses whatever TrvrOffset the
            ' call leaves.
            If AlleRelCommon.BandFor(AFreq) <> AlleRelCommon.BandFor(lastfreq) Then
                SetTransceiverOffset(AFreq)
            End If

            ' Dial frequency to send to the radio. Because it is computed after any offset change,
            ' lcAFreq + TrvrOffset + DigiOffset, which the VFO fields store below, gives back
            ' AFreq. For example, AFreq 14025 with both offsets 0 sends 14025 and stores 14025.
            Dim lcAFreq = AFreq - TrvrOffset - DigiOffset

            ' This test uses the dial frequency against the radio's current reading from
            ' Frequency(), not the logical value used above. A band change is refused only while
            ' this radio is active and sending. The early exit skips the range checks, lastfreq
            ' and every command.
            If AlleRelCommon.BandFor(lcAFreq) <> AlleRelCommon.BandFor(Frequency()) Then
                If IsActive() AndAlso
                    IsSending Then
                    Exit Sub
                End If
            End If

            ' These two are declared without a type, so they are Object and hold the Boolean
            ' results assigned in the Icom and FT100 cases. Other cases leave them at Nothing and
            ' never read them.
            Dim lcIsDualRx
            Dim lcIsPttOut
            Dim lcHasDualRxCode As Boolean

            ' The upper limits apply only when an interface is configured. An Icom model allows
            ' less than 10999999 for the IC905 and less than 2000000 for the rest. Every other
            ' model allows less than 90000000. The lower limit below applies whatever the
            ' interface.
            If Not RadioInterfaceType = Modes.InterfaceNone Then
                If IsIcom() Then
                    ' The IC905 is singled out because it alone gets the larger ceiling. It is
                    ' also the only model encoded later with IcomBCDByteLong instead of
                    ' IcomBCDByte.
                    Select Case Port.RadioType
                        Case kIC905
                            If lcAFreq >= 10999999 Then
                                ShowStatus("Freq Error, exceeds defined radio", True, False, 1, False)
                                Exit Sub
                            End If
                        Case Else
                            If lcAFreq >= 2000000 Then
                                ShowStatus("Freq Error, exceeds defined radio", True, False, 1, False)
                                Exit Sub
                            End If
                    End Select
                Else
                    ' Non-Icom radios share a single ceiling. Some cases below add a tighter one
                    ' of their own, such as the 30000 limit for kOrion and kEagle.
                    If lcAFreq >= 90000000 Then
                        ShowStatus("Freq Error, input ignored", True, False, 1, False)
                        Exit Sub
                    End If
                End If
            End If

            ' The floor is tested on the dial frequency, so a transverter offset can make a high
            ' logical frequency fall below 1800 here. ShowStatus reports the rejection and nothing
            ' is sent.
            If lcAFreq < 1800 Then
                ShowStatus("Freq less than 1800, input ignored", True, False, 1, False)
                Exit Sub
            End If

            ' lastfreq, which the band test above reads on the next call, is set here only for the
            ' two Kenwood interface types. The value is the logical frequency, not the dial one.
            If RadioInterfaceType = Modes.InterfaceTypeKenwood OrElse
                RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                lastfreq = lcAFreq + TrvrOffset + DigiOffset
            End If
            ' For the Icom two-port interface the logical frequency is kept as LastVFOBFrequency.
            ' No other type updates it here.
            If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then
                LastVFOBFreq = lcAFreq + TrvrOffset + DigiOffset
            End If

            ' The entry window of this radio gets the logical frequency before the no-radio check,
            ' so that window sees the change even when no command is sent.
            Station.EntryWindowFor(RadioNr).LastRxFreq = lcAFreq + TrvrOffset + DigiOffset

            ' With no radio attached, no command is built. VFO A takes AFreq as given, FreqMgr
            ' records it under the current Mode, split is cleared, and InitiateInterrupt runs
            ' before the method returns.
            If RadioInterfaceType = RadioCodes.kNoRadio Then

                VFOAFrequency = AFreq
                FreqMgr.AddReplace(Mode, VFOAFrequency)
                IsSplit = False

                InitiateInterrupt()
                Exit Sub
            End If

            ' Select Case tries its cases in order and takes the first match. So the named models
            ' listed first, such as kK3, kTS990 and kIC775, win over the kMinKenwood To
            ' kMaxKenwood and kMinIcom To kMaxIcom ranges that may contain them.
            Select Case Port.RadioType
                Case kIC7610, kIC7760

                    ' The Icom cases queue commands on CmdManager rather than calling Output.
                    ' Without a command manager they return quietly, after the shared state above
                    ' has already been updated.
                    If IsNothing(CmdManager) Then
                        Exit Sub
                    End If

                    ' RemoveAll is called with 1, the same first argument the frequency commands
                    ' below are queued with. Callers pass False to keep those queued entries.
                    If RemoveIcomCmds Then
                        CmdManager.RemoveAll(1)
                    End If

                    ' In SO2R both values are forced True, which makes the second half of the
                    ' dual-receive test below false. Otherwise lcIsPttOut is whether radio 1 is
                    ' the active radio, and lcIsDualRx is whether window 1 has the focus.
                    If IsSO2R Then
                        lcIsPttOut = True
                        lcIsDualRx = True
                    Else
                        lcIsPttOut = Station.ActiveRadio.RadioNr = 1
                        lcIsDualRx = Station.FocusWindowNr = 1
                    End If

                    ' AndAlso binds tighter than OrElse. The test reads as: the Icom two-port
                    ' interface, or the Kenwood two-port interface with VFO B currently selected.
                    ' The same shape picks the VFO B branch in most cases below.
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                        RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                        Not IsVFOA Then

                        ' Marks a window of 80 past the current TimeGetTime reading, set before
                        ' the command is queued. The IC7600 family and the other Icom cases use
                        ' 150.
                        IgnorePollsUntil = TimeGetTime() + 80
                        ' On this model, writing VFO B while split and diversity are both on first
                        ' queues diversity off and clears IsDiversity. Split itself is left as it
                        ' is.
                        If IsSplit AndAlso
                            IsDiversity Then
                            CmdManager.Add(3, sDiversityOff(RadioNr), "")
                            IsDiversity = False
                        End If

                        ' The last argument is 1 here and 0 in the VFO A branch below. That is the
                        ' only difference between the two frequency commands for this model.
                        CmdManager.Add(1, IcomBCDByte(lcAFreq, 37, Port.IcomCode, 1), "")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        ' Either an explicit activation or an existing split lets the VFO
                        ' selection be redone. The inner test also needs IsSO2V and no
                        ' IsLeaveSplit. It queues select-sub then split-on, and it clears IsSplit
                        ' even though sSplitOn was just sent.
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                IsSO2V Then
                                CmdManager.Add(3, sSelectSub(RadioNr), "")
                                CmdManager.Add(5, sSplitOn(RadioNr), "")
                                IsSplit = False
                                IsVFOA = False
                                If Not IsSO2R Then
                                    OtherRadio.IsVFOA = False
                                    OtherRadio.IsSplit = False
                                End If
                            End If
                        End If

                        ' Dual receive is queued on when activation finds it off, or when window 1
                        ' lacks focus while radio 1 is the active radio. For example, with no
                        ' SO2R, radio 1 active and focus on window 2, it is turned on even with
                        ' MakeActive False.
                        If (MakeActive AndAlso Not IsDualReceive) OrElse
                                (Not lcIsDualRx AndAlso lcIsPttOut) Then
                            CmdManager.Add(3, sDualRxOn(RadioNr), "")
                            IsDualReceive = True
                            If Not IsSO2R Then
                                OtherRadio.IsDualReceive = True
                            End If
                        End If

                    Else
                        ' This is the VFO A path. It is taken for every interface type except the
                        ' Icom two-port type and the Kenwood two-port type with VFO B selected.
                        IgnorePollsUntil = TimeGetTime() + 80
                        CmdManager.Add(1, IcomBCDByte(lcAFreq, 37, Port.IcomCode, 0), "")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        ' Unless IsLeaveSplit is set, activating VFO A queues select-main and
                        ' split-off and marks VFO A selected on this radio. Without SO2R it marks
                        ' the same on OtherRadio.
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                CmdManager.Add(3, sSelectMain(RadioNr), "")
                                CmdManager.Add(5, sSplitOff(RadioNr), "")
                                IsSplit = False
                                IsVFOA = True
                                If Not IsSO2R Then
                                    OtherRadio.IsVFOA = True
                                    OtherRadio.IsSplit = False
                                End If

                                ' Dual receive is turned off only when the dual-receive option is
                                ' off, the radio is in SO2V and diversity is off. And with Boolean
                                ' operands gives the same result as AndAlso here.
                                If (IsDualRx = False AndAlso
                                    IsSO2V) And
                                    IsDiversity = False Then
                                    CmdManager.Add(3, sDualRxOff(RadioNr), "")
                                    IsDualReceive = False
                                    If Not IsSO2R Then
                                        OtherRadio.IsDualReceive = False
                                    End If
                                End If
                            End If
                        End If

                        ' With diversity on and split off, an A=B command is queued after the
                        ' frequency, using the same first argument 1 as the frequency command.
                        If IsDiversity AndAlso
                                Not IsSplit Then
                            CmdManager.Add(1, sAEqualB(RadioNr), "")
                        End If

                        ' (Not IsSO2R) AndAlso MakeActive OrElse IsSO2R reads as (not SO2R and
                        ' activating) or SO2R. The on command is queued only when IsDualReceive
                        ' shows it is off, but the flags are set True either way.
                        If IsDualRx Then
                            If (Not IsSO2R) AndAlso
                                MakeActive OrElse
                                    IsSO2R Then
                                If Not IsDualReceive Then
                                    CmdManager.Add(3, sDualRxOn(RadioNr), "")
                                End If
                                IsDualReceive = True
                                If Not IsSO2R Then
                                    OtherRadio.IsDualReceive = True
                                End If
                            End If
                        End If

                    End If

                    ' An activation request on a radio that is not active swaps the station's
                    ' radios without calling back into frequency setting. SO2R setups never swap
                    ' here.
                    If MakeActive AndAlso
                        Not IsActive() AndAlso
                        Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' This family repeats the IC7610 logic with a 150 window instead of 80. It has no
                ' diversity-off step on the VFO B path, no A=B step and no diversity check before
                ' dual receive goes off.
                Case kIC7600, kIC7800, kIC7850_51
                    If IsNothing(CmdManager) Then
                        Exit Sub
                    End If

                    If RemoveIcomCmds Then
                        CmdManager.RemoveAll(1)
                    End If

                    If IsSO2R Then
                        lcIsPttOut = True
                        lcIsDualRx = True
                    Else
                        lcIsPttOut = Station.ActiveRadio.RadioNr = 1
                        lcIsDualRx = Station.FocusWindowNr = 1
                    End If

                    ' Same reading as in the IC7610 case: the Icom two-port interface, or the
                    ' Kenwood two-port interface with VFO B selected.
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                        RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                        Not IsVFOA Then

                        IgnorePollsUntil = TimeGetTime() + 150
                        CmdManager.Add(1, IcomBCDByte(lcAFreq, 37, Port.IcomCode, 1), "")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                IsSO2V Then
                                CmdManager.Add(3, sSelectSub(RadioNr), "")
                                CmdManager.Add(5, sSplitOn(RadioNr), "")
                                IsSplit = False
                                IsVFOA = False
                                If Not IsSO2R Then
                                    OtherRadio.IsVFOA = False
                                    OtherRadio.IsSplit = False
                                End If
                            End If
                        End If

                        If (MakeActive AndAlso Not IsDualReceive) OrElse
                                (Not lcIsDualRx AndAlso lcIsPttOut) Then
                            CmdManager.Add(3, sDualRxOn(RadioNr), "")
                            IsDualReceive = True
                            If Not IsSO2R Then
                                OtherRadio.IsDualReceive = True
                            End If
                        End If

                    Else
                        IgnorePollsUntil = TimeGetTime() + 150
                        CmdManager.Add(1, IcomBCDByte(lcAFreq, 37, Port.IcomCode, 0), "")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                CmdManager.Add(3, sSelectMain(RadioNr), "")
                                CmdManager.Add(5, sSplitOff(RadioNr), "")
                                IsSplit = False
                                IsVFOA = True
                                If Not IsSO2R Then
                                    OtherRadio.IsVFOA = True
                                    OtherRadio.IsSplit = False
                                End If

                                ' The IsDiversity test found in the IC7610 case is absent here.
                                ' Dual receive goes off whenever the dual-receive option is off in
                                ' SO2V.
                                If IsDualRx = False AndAlso
                                    IsSO2V Then
                                    CmdManager.Add(3, sDualRxOff(RadioNr), "")
                                    IsDualReceive = False
                                    If Not IsSO2R Then
                                        OtherRadio.IsDualReceive = False
                                    End If
                                End If
                            End If
                        End If

                        If IsDualRx Then
                            If (Not IsSO2R) AndAlso
                                MakeActive OrElse
                                    IsSO2R Then
                                If Not IsDualReceive Then
                                    CmdManager.Add(3, sDualRxOn(RadioNr), "")
                                End If
                                IsDualReceive = True
                                If Not IsSO2R Then
                                    OtherRadio.IsDualReceive = True
                                End If
                            End If
                        End If

                    End If

                    If MakeActive AndAlso
                        Not IsActive() AndAlso
                        Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' These single-receiver Icom models change VFOs with sVFOBRx and sVFOARx instead
                ' of select-sub or select-main, and they never touch dual receive. CmdManager is
                ' still required.
                Case kIC7300, kIC7300MK2, kIC9700, kIC705, kIC905
                    If IsNothing(CmdManager) Then
                        Exit Sub
                    End If

                    If RemoveIcomCmds Then
                        CmdManager.RemoveAll(1)
                    End If

                    ' The VFO B branch condition is the same as in the other Icom cases, with
                    ' AndAlso binding before OrElse.
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                            Not IsVFOA Then

                        IgnorePollsUntil = TimeGetTime() + 150
                        ' The IC905, whose range check allows higher frequencies, is encoded with
                        ' IcomBCDByteLong. The others in this case use IcomBCDByte with the same
                        ' arguments.
                        Select Case Port.RadioType
                            Case kIC905
                                CmdManager.Add(1, IcomBCDByteLong(lcAFreq, 37, Port.IcomCode, 1), "")
                            Case Else
                                CmdManager.Add(1, IcomBCDByte(lcAFreq, 37, Port.IcomCode, 1), "")
                        End Select
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                IsSO2V Then
                                ' For SO2V activation only the VFO B receive command is queued. No
                                ' split command is queued on this path, yet IsSplit is cleared.
                                CmdManager.Add(3, sVFOBRx(RadioNr), "")
                                IsSplit = False
                                IsVFOA = False
                                If Not IsSO2R Then
                                    OtherRadio.IsVFOA = False
                                    OtherRadio.IsSplit = False
                                End If
                            End If
                        End If
                    Else
                        IgnorePollsUntil = TimeGetTime() + 150
                        Select Case Port.RadioType
                            Case kIC905
                                CmdManager.Add(1, IcomBCDByteLong(lcAFreq, 37, Port.IcomCode, 0), "")
                            Case Else
                                CmdManager.Add(1, IcomBCDByte(lcAFreq, 37, Port.IcomCode, 0), "")
                        End Select

                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                ' The VFO A path queues the VFO A receive command and then
                                ' split-off, so IsSplit = False matches what the radio was told.
                                CmdManager.Add(3, sVFOARx(RadioNr), "")
                                CmdManager.Add(5, sSplitOff(RadioNr), "")
                                IsSplit = False
                                IsVFOA = True
                                If Not IsSO2R Then
                                    OtherRadio.IsVFOA = True
                                    OtherRadio.IsSplit = False
                                End If
                            End If
                        End If

                    End If

                    If MakeActive AndAlso
                         Not IsActive() AndAlso
                         Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' The K3, K4 and KX3 get Kenwood-style text written directly with Output. The
                ' diversity and dual-receive changes here pause with sSleep only when the stored
                ' flag shows a real change.
                Case kK3, kK4, kKX3
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                                RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                                Not IsVFOA Then

                        ' Format treats F and B as literal text and the eleven zeros as a
                        ' zero-padded number. For 14025 it gives FB00014025000, and the semicolon
                        ' closes the command.
                        Output(Format(lcAFreq * 1000, "FB00000000000") & ";")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                    IsSO2V Then

                                ' Diversity is turned off before switching transmit to VFO B, so
                                ' both commands reach the radio in that order.
                                If IsDiversity Then
                                    Output(sDiversityOff(RadioNr))
                                    IsDiversity = False
                                End If

                                'Do Not set (or leave) split if a change in VFO A freq is made
                                Output(sVFOBTx(RadioNr))
                                IsVFOA = False
                            End If
                        End If

                        ' Any activation without diversity sends dual receive on. The 300 pause
                        ' runs only when IsDualReceive was False, so a repeat call already in dual
                        ' receive does not wait.
                        If IsDiversity = False _
                        AndAlso MakeActive Then
                            Output(sDualRxOn(RadioNr))
                            If Not IsDualReceive Then
                                sSleep(300)
                            End If
                            IsDualReceive = True
                        End If

                    Else
                        ' Same format as the VFO B command with an FA prefix. For 14025 it gives
                        ' FA00014025000.
                        Output(Format(lcAFreq * 1000, "FA00000000000") & ";")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                                IsSplit Then
                            ' Unless IsLeaveSplit is set, activating VFO A sends the VFO A
                            ' transmit command. If diversity is off, the dual-receive option is
                            ' off and the radio is in SO2V, it also turns dual receive off,
                            ' pausing only if it was on.
                            If Not IsLeaveSplit Then 'ver 1.0.7087
                                Output(sVFOATx(RadioNr))
                                IsVFOA = True
                                If Not IsDiversity AndAlso
                                        IsDualRx = False AndAlso
                                        IsSO2V Then
                                    Output(sDualRxOff(RadioNr))
                                    If IsDualReceive Then
                                        sSleep(300)
                                    End If
                                    IsDualReceive = False
                                End If
                            End If
                        End If

                        ' Not applies after the comparison, so Not IsDualRx = False is Not
                        ' (IsDualRx = False), which is just IsDualRx. The inner test is (not SO2R
                        ' and activating) or SO2R.
                        If Not IsDiversity AndAlso
                            Not IsDualRx = False Then
                            If (Not IsSO2R) AndAlso
                                MakeActive OrElse
                                    IsSO2R Then
                                Output(sDualRxOn(RadioNr))
                                If Not IsDualReceive Then
                                    sSleep(300)
                                End If
                                IsDualReceive = True
                            End If
                        End If
                    End If
                    If MakeActive AndAlso
                        Not IsActive() AndAlso
                        Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' The TS990 follows the K3 pattern without the sSleep pauses. When diversity is
                ' on, it also sends the literal command VV; after each VFO A frequency.
                Case kTS990
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                            Not IsVFOA Then

                        ' Eleven-digit Kenwood frequency for VFO B. For example, 7012.5 gives
                        ' FB00007012500.
                        Output(Format(lcAFreq * 1000, "FB00000000000") & ";")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                    IsSO2V Then
                                If IsDiversity Then
                                    Output(sDiversityOff(RadioNr))
                                    IsDiversity = False
                                End If
                                Output(sVFOBTx(RadioNr))
                                IsVFOA = False
                            End If
                        End If

                        ' Without diversity, activation always sends dual receive on and sets the
                        ' flag, whether or not it was already on.
                        If IsDiversity = False Then
                            If MakeActive Then
                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True
                            End If
                        End If

                    Else
                        Output(Format(lcAFreq * 1000, "FA00000000000") & ";")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                Output(sVFOATx(RadioNr))
                                IsVFOA = True
                                If Not IsDiversity AndAlso
                                        IsDualRx = False AndAlso
                                            IsSO2V Then
                                    Output(sDualRxOff(RadioNr))
                                    IsDualReceive = False
                                End If
                            End If
                        End If

                        If IsDiversity = False AndAlso
                            IsDualRx Then
                            If (Not IsSO2R) AndAlso
                                MakeActive OrElse
                                    IsSO2R Then
                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True
                            End If
                        End If

                        ' This runs on every VFO A write while IsDiversity is True, after the
                        ' frequency and any receive changes.
                        If IsDiversity Then
                            Output("VV;")
                        End If
                    End If
                    If MakeActive AndAlso
                        Not IsActive() AndAlso
                        Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' Kenwood models not named above fall in this range. Only the frequency and, when
                ' needed, the receive and transmit VFO commands are sent. Dual receive and
                ' diversity are not touched.
                Case kMinKenwood To kMaxKenwood
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                            Not IsVFOA Then

                        ' IgnoreNextPollVFOB is raised before the frequency command is written.
                        ' The VFO A branch raises IgnoreNextPollVFOA in the same way.
                        IgnoreNextPollVFOB = True
                        Output(Format(lcAFreq * 1000, "FB00000000000") & ";")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                    IsSO2V Then
                                ' SO2V activation on VFO B sends both receive and transmit VFO B
                                ' commands. IsSplit is left unchanged here.
                                Output(sVFOBRx(RadioNr))
                                Output(sVFOBTx(RadioNr))
                                IsVFOA = False
                            End If
                        End If
                    Else
                        IgnoreNextPollVFOA = True
                        Output(Format(lcAFreq * 1000, "FA00000000000") & ";")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                                IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                ' The VFO A commands are sent only when split is on or VFO B was
                                ' selected. So re-tuning an already selected VFO A with no split
                                ' writes just the frequency.
                                If IsSplit OrElse
                                    Not IsVFOA Then
                                    Output(sVFOARx(RadioNr))
                                    Output(sVFOATx(RadioNr))
                                End If
                                IsVFOA = True
                            End If
                        End If

                    End If
                    If MakeActive AndAlso
                        Not IsActive() AndAlso
                        Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' Hamlib accepts only VFO A here. Nothing is sent with the Icom two-port
                ' interface, or with the Kenwood two-port interface while VFO B is selected. The
                ' radio swap below can still happen.
                Case kHamlib
                    If Not RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then
                        If RadioInterfaceType <> Modes.InterfaceTypeKenwoodTwoVirtualComPorts OrElse
                                IsVFOA Then
                            IgnoreNextPollVFOA = True
                            ' Format copies +F and the space as literal text. For 14025 the line
                            ' is +F 14025000, ended by a line feed rather than a semicolon.
                            Output(Format(lcAFreq * 1000, "+F 0") & vbLf)
                            VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                            If MakeActive OrElse
                                    IsSplit Then
                                If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                    If IsSplit OrElse
                                            Not IsVFOA Then
                                        Output(sVFOARx(RadioNr))
                                        Output(sVFOATx(RadioNr))
                                    End If
                                    IsVFOA = True
                                End If
                            End If
                        End If
                    End If

                    If MakeActive AndAlso
                             Not IsActive() AndAlso
                             Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' The Flex radios use ZZ-prefixed eleven-digit commands. Dual receive is handled
                ' before the VFO selection on both paths, unlike the K3 case where it comes after.
                Case kFlexRX2, kFlex, kFlex6000
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                        RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                            Not IsVFOA Then

                        ' For 14025 this writes ZZFB00014025000.
                        Output(Format(lcAFreq * 1000, "ZZFB00000000000") & ";")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        ' Activation without diversity sends dual receive on before the transmit
                        ' VFO changes to B. That step's own diversity-off check can then only find
                        ' diversity off.
                        If Not IsDiversity Then
                            If MakeActive Then
                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True
                            End If
                        End If

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                    IsSO2V Then

                                If IsDiversity Then
                                    Output(sDiversityOff(RadioNr))
                                    IsDiversity = False
                                End If

                                Output(sVFOBTx(RadioNr))
                                IsVFOA = False
                            End If
                        End If

                    Else
                        Output(Format(lcAFreq * 1000, "ZZFA00000000000") & ";")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        ' On VFO A, dual receive is sent on only when the option is set, diversity
                        ' is off and the SO2R or activation test passes.
                        If Not IsDiversity AndAlso
                            IsDualRx Then
                            If (Not IsSO2R) AndAlso
                                MakeActive OrElse
                                    IsSO2R Then
                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True
                            End If
                        End If

                        If MakeActive OrElse
                                IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                Output(sVFOATx(RadioNr))
                                IsVFOA = True
                                If Not IsDiversity AndAlso
                                        IsDualRx = False AndAlso
                                            IsSO2V Then
                                    Output(sDualRxOff(RadioNr))
                                    IsDualReceive = False
                                End If
                            End If
                        End If
                    End If
                    If MakeActive AndAlso
                         Not IsActive() AndAlso
                         Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If


                ' The FT100 selects the receive VFO first and then writes a binary frequency
                ' frame. When MakeActive is False, it puts the receive VFO back according to which
                ' window has the focus.
                Case kFT100
                    ' lcIsDualRx here only records whether window 1 has the focus, or True in
                    ' SO2R. It decides which VFO to fall back to when the radio is not being
                    ' activated.
                    If IsSO2R Then
                        lcIsDualRx = True
                    Else
                        lcIsDualRx = Station.FocusWindowNr = 1
                    End If

                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                        RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                            Not IsVFOA Then

                        Output(sVFOBRx(RadioNr))
                        ' The window after TimeGetTime is 500 for this model, set between
                        ' selecting the VFO and writing the frequency.
                        IgnorePollsUntil = TimeGetTime() + 500
                        ' FreqToByteArray builds the binary frame from the dial frequency, with
                        ' arguments 10 and True. The FT80c, FT840 family and FT990 cases use the
                        ' same call.
                        Output(FreqToByteArray(lcAFreq, 10, True))
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        ' The four conditions are grouped in parentheses, so activation or split
                        ' both need IsLeaveSplit off and SO2V. Otherwise, a non-activating call
                        ' with focus on window 1 (or SO2R) returns receive to VFO A.
                        If (MakeActive OrElse
                            IsSplit) AndAlso
                            Not IsLeaveSplit AndAlso
                            IsSO2V Then 'CYRETEC+ ver 1.0.7087
                            Output(sSplitOff(RadioNr))
                            IsSplit = False
                            IsVFOA = False
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = False
                                OtherRadio.IsSplit = False
                            End If
                        ElseIf (Not MakeActive) AndAlso
                            lcIsDualRx Then
                            Output(sVFOARx(RadioNr))
                            IsVFOA = True
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = True
                            End If
                        End If
                    Else
                        ' The VFO A path mirrors the VFO B path, but the split-off step does not
                        ' need SO2V. Its fallback, taken without focus on window 1, moves receive
                        ' to VFO B.
                        Output(sVFOARx(RadioNr))
                        IgnorePollsUntil = TimeGetTime() + 500
                        Output(FreqToByteArray(lcAFreq, 10, True))
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        ' If IsLeaveSplit is set, neither branch runs: no split command, no
                        ' fallback, and IsVFOA keeps its old value.
                        If (MakeActive OrElse
                            IsSplit) AndAlso
                            Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                            Output(sSplitOff(RadioNr))
                            IsSplit = False
                            IsVFOA = True
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = True
                                OtherRadio.IsSplit = False
                            End If
                        ElseIf (Not MakeActive) AndAlso
                            Not lcIsDualRx Then
                            Output(sVFOBRx(RadioNr))
                            IsVFOA = False
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = False
                            End If
                        End If

                    End If

                    If MakeActive AndAlso
                            Not IsActive() AndAlso
                           Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' These two models choose the VFO by radio number, not by interface type. Radio 2
                ' writes VFO B and any other number writes VFO A. GetInformation runs after every
                ' write.
                Case kFT80c, kFT757gxii
                    If RadioNr = 2 Then
                        Output(sVFOBRx(RadioNr))
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                    Else
                        Output(sVFOARx(RadioNr))
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                    End If

                    ' The frequency frame goes out after the VFO select command on both paths, so
                    ' it lands on the VFO just chosen.
                    Output(FreqToByteArray(lcAFreq, 10, True))
                    GetInformation()

                ' The FT840, FT890 and FT900 write VFO B only with the Icom two-port interface.
                ' Any other interface writes VFO A. IsVFOA is set by whichever VFO was just
                ' written.
                Case kFT840, kFT890, kFT900
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then

                        Output(sVFOBRx(RadioNr))
                        Output(FreqToByteArray(lcAFreq, 10, True))
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        IsVFOA = False

                        If Not IsLeaveSplit Then
                            Output(sSplitOff(RadioNr))
                        End If
                        ' The empty Then block means the only action is in Else. Receive goes back
                        ' to VFO A when the call is not activating and this radio is not the
                        ' active one.
                        If MakeActive OrElse
                            Station.ActiveRadio.RadioNr = RadioNr Then
                        Else
                            Output(sVFOARx(RadioNr))
                            IsVFOA = True
                        End If
                    Else
                        Output(sVFOARx(RadioNr))
                        Output(FreqToByteArray(lcAFreq, 10, True))
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        IsVFOA = True
                        If Not IsLeaveSplit Then
                            Output(sSplitOff(RadioNr))
                        End If
                        ' On the VFO A path, SO2R also keeps the selection. Otherwise a
                        ' non-activating call for an inactive radio switches receive to VFO B.
                        If IsSO2R OrElse
                            MakeActive OrElse
                            Station.ActiveRadio.RadioNr = RadioNr Then
                        Else
                            Output(sVFOBRx(RadioNr))
                            IsVFOA = False
                        End If
                    End If

                ' On the FT990, if this radio is not active, the other VFO is selected, the
                ' frequency is written, and the previous VFO is re-selected. The selection seen on
                ' the active radio is not disturbed.
                Case kFT990, kFT990_1p2
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                IsVFOA = False
                                Output(sVFOBRx(RadioNr))
                            End If
                        End If
                        ' An active radio gets the frame directly. Otherwise the sequence is
                        ' select B, write, select A.
                        If IsActive() Then
                            Output(FreqToByteArray(lcAFreq, 10, True))
                        Else
                            Output(sVFOBRx(RadioNr))
                            Output(FreqToByteArray(lcAFreq, 10, True))
                            Output(sVFOARx(RadioNr))
                        End If
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        ' A final VFO A select follows for non-activating calls on a radio other
                        ' than the active one, even after the sequence above already ended on A.
                        If Not MakeActive AndAlso
                            Not Station.ActiveRadio.RadioNr = RadioNr Then
                            Output(sVFOARx(RadioNr))
                        End If

                    Else
                        If MakeActive OrElse
                                IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                IsVFOA = True
                                Output(sVFOARx(RadioNr))
                            End If
                        End If

                        ' On the VFO A path, SO2R is treated like an active radio, and the frame
                        ' is written without switching VFOs.
                        If IsActive() OrElse
                            IsSO2R Then
                            Output(FreqToByteArray(lcAFreq, 10, True))
                        Else
                            Output(sVFOARx(RadioNr))
                            Output(FreqToByteArray(lcAFreq, 10, True))
                            Output(sVFOBRx(RadioNr))
                        End If
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        ' The trailing VFO B select runs only without SO2R, without activation,
                        ' and when another radio is active.
                        If (Not IsSO2R) AndAlso
                            (Not MakeActive) AndAlso
                            (Not Station.ActiveRadio.RadioNr = RadioNr) Then
                            Output(sVFOBRx(RadioNr))
                        End If
                    End If

                    ' Runs after both paths of this case.
                    GetInformation()

                ' The FT1000 models write VFO B with FreqToByteArray(…, 138, True) and VFO A with
                ' (…, 10, True). No VFO select command is sent before the frame.
                Case kFT1000MP, kFT1000
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then
                        ' The frame is sent first, before any split or dual-receive change.
                        Output(FreqToByteArray(lcAFreq, 138, True))
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                IsSO2V Then
                                Output(sSplitOn(RadioNr))
                                IsSplit = False

                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True

                                IsVFOA = False
                            End If
                        End If

                        ' Any activation on the VFO B path leaves dual receive on and VFO B marked
                        ' selected, even when IsLeaveSplit blocked the block above.
                        If MakeActive Then
                            If Not IsDualReceive Then
                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True
                            End If
                            IsVFOA = False
                        End If
                    Else
                        ' VFO A uses the same frame builder with 10 as the second argument.
                        Output(FreqToByteArray(lcAFreq, 10, True))
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then
                                Output(sSplitOff(RadioNr))
                                IsSplit = False
                                IsVFOA = True
                                If (Not IsDualRx) AndAlso
                                    IsSO2V Then
                                    Output(sDualRxOff(RadioNr))
                                    IsDualReceive = False
                                End If
                            End If
                        End If

                        If IsDualRx Then
                            If (Not IsSO2R) AndAlso
                                MakeActive OrElse
                                    IsSO2R Then
                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True
                            End If
                        End If
                    End If
                    If MakeActive AndAlso
                            Not IsActive() AndAlso
                            Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' The FT920 uses the same two frame builders as the FT1000 models but changes only
                ' the receive VFO. Split and dual receive are left alone.
                Case kFT920
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then
                        ' The VFO B frame uses 138, the VFO A frame 10. There is no radio swap at
                        ' the end of this case.
                        Output(FreqToByteArray(lcAFreq, 138, True))
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If (MakeActive OrElse
                            IsSplit) AndAlso
                            Not IsLeaveSplit Then
                            IsVFOA = False
                            Output(sVFOBRx(RadioNr))
                        End If
                    Else
                        Output(FreqToByteArray(lcAFreq, 10, True))
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If (MakeActive OrElse
                            IsSplit) AndAlso
                            Not IsLeaveSplit Then
                            IsVFOA = True
                            Output(sVFOARx(RadioNr))
                        End If
                    End If

                ' These models get only a frame from FreqToByteArray with 1 and False. No VFO is
                ' chosen, and only VFOAFrequency is updated.
                Case kFT817, kFT857, kFT897
                    Output(FreqToByteArray(lcAFreq, 1, False))
                    VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                ' The FT847 takes the same one-frame path as the FT817 group. Its case is
                ' separate, but the code is the same.
                Case kFT847
                    Output(FreqToByteArray(lcAFreq, 1, False))
                    VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                ' The FTDX101D uses nine-digit FA/FB fields and the other models here use eight.
                ' For 14025 that gives FB014025000 or FB14025000.
                Case kFTDX9000, kFTDX5000, kFTDX3000, kFT2000, kFTDX1200, kFT950, kFTDX101D
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                               Not IsVFOA Then

                        ' Format pads to the number of zeros, so nine zeros hold frequencies up to
                        ' 999999999 in the units sent, and eight zeros up to 99999999.
                        If Port.RadioType = kFTDX101D Then
                            Output(Format(lcAFreq * 1000, "FB000000000") & ";")
                        Else
                            Output(Format(lcAFreq * 1000, "FB00000000") & ";")
                        End If
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                IsVFOA = False
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = False
                                End If
                                ' With the dual-receive option on, every model but the FT950 gets
                                ' dual receive instead of a VFO receive command. Otherwise the
                                ' FTDX101D gets the literal FR10; and the rest get sVFOBRx.
                                If IsDualRx AndAlso
                                    Not Port.RadioType = kFT950 Then
                                    Output(sDualRxOn(RadioNr))
                                ElseIf Port.RadioType = kFTDX101D Then
                                    ' This literal is sent only for the FTDX101D when the
                                    ' dual-receive branch above is not taken.
                                    Output("FR10;")
                                Else
                                    Output(sVFOBRx(RadioNr))
                                End If
                                If Not IsSplit Then
                                    Output(sVFOBTx(RadioNr))
                                End If
                            End If
                        End If
                        ' On activation, the select-sub command is sent only if IsRadioCode
                        ' accepts it for this radio number, so models without that command get
                        ' nothing.
                        If MakeActive Then
                            If IsRadioCode(sSelectSub(RadioNr)) Then
                                Output(sSelectSub(RadioNr))
                            End If
                        End If
                    Else
                        ' Same eight- or nine-digit choice as the VFO B path, with the FA prefix.
                        If Port.RadioType = kFTDX101D Then
                            Output(Format(lcAFreq * 1000, "FA000000000") & ";")
                        Else
                            Output(Format(lcAFreq * 1000, "FA00000000") & ";")
                        End If
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If MakeActive OrElse
                                IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                IsVFOA = True
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = True
                                End If
                                If IsDualRx AndAlso
                                    Not Port.RadioType = kFT950 Then
                                    Output(sDualRxOn(RadioNr))
                                Else
                                    Output(sVFOARx(RadioNr))
                                End If
                                If Not IsSplit Then
                                    Output(sVFOATx(RadioNr))
                                End If
                            End If
                        End If
                        If MakeActive Then
                            If IsRadioCode(sSelectMain(RadioNr)) Then
                                Output(sSelectMain(RadioNr))
                            End If
                        End If
                    End If

                ' These models use nine-digit FA/FB commands. The VFO A path always ends with a
                ' transmit-on-A command, even when no selection was requested.
                Case kFT991, kFT991a, kFT891, kFTX1
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                                Not IsVFOA Then

                        ' For 14025 this writes FB014025000.
                        Output(Format(lcAFreq * 1000, "FB000000000") & ";")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                IsVFOA = False
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = False
                                End If
                                Output(sVFOBTx(RadioNr))
                            End If
                        End If
                    Else
                        Output(Format(lcAFreq * 1000, "FA000000000") & ";")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                IsVFOA = True
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = True
                                End If
                                Output(sVFOARx(RadioNr))
                            End If
                        End If
                        ' This runs after the conditional block, so every VFO A write on these
                        ' models is followed by the VFO A transmit command.
                        Output(sVFOATx(RadioNr))
                    End If

                ' The FTDX10 follows the FT991 pattern, but VFO B activation sends the receive
                ' command instead of the transmit one.
                Case kFTDX10
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                               Not IsVFOA Then

                        Output(Format(lcAFreq * 1000, "FB000000000") & ";")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                IsVFOA = False
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = False
                                End If
                                Output(sVFOBRx(RadioNr))
                            End If
                        End If
                    Else
                        Output(Format(lcAFreq * 1000, "FA000000000") & ";")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                IsVFOA = True
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = True
                                End If
                                Output(sVFOARx(RadioNr))
                            End If
                        End If
                        ' As in the FT991 case, the VFO A transmit command follows every VFO A
                        ' write.
                        Output(sVFOATx(RadioNr))
                    End If

                ' The FT710 ignores MakeActive and IsLeaveSplit and always selects the VFO it just
                ' wrote. OtherRadio's flag is left alone only with the Kenwood two-port interface.
                Case kFT710
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                                Not IsVFOA Then

                        Output(Format(lcAFreq * 1000, "FB000000000") & ";")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        IsVFOA = False
                        If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                            OtherRadio.IsVFOA = False
                        End If
                        Output(sVFOBRx(RadioNr))
                    Else
                        Output(Format(lcAFreq * 1000, "FA000000000") & ";")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        IsVFOA = True
                        If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                            OtherRadio.IsVFOA = True
                        End If
                        Output(sVFOARx(RadioNr))
                    End If

                ' The FT450 writes VFO B only with the Icom two-port interface, and it switches
                ' the receive VFO only when the other one is selected. YaesuBSCmd's output is
                ' written before the eight-digit frequency.
                Case kFT450
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then
                        If IsVFOA Then
                            Output(sVFOBRx(RadioNr))
                        End If
                        ' The YaesuBSCmd output comes first and the FB frequency second. Both take
                        ' the dial frequency.
                        Output(YaesuBSCmd(lcAFreq))
                        Output(Format(lcAFreq * 1000, "FB00000000") & ";")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        IsVFOA = False
                        ' In SO2V the other radio object is given the same VFO flag, because both
                        ' objects describe one physical radio.
                        If IsSO2V Then
                            OtherRadio.IsVFOA = IsVFOA
                        End If
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                Output(sVFOBTx(RadioNr))
                            End If
                        End If
                    Else
                        If Not IsVFOA Then
                            Output(sVFOARx(RadioNr))
                        End If
                        Output(YaesuBSCmd(lcAFreq))
                        Output(Format(lcAFreq * 1000, "FA00000000") & ";")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        IsVFOA = True
                        If IsSO2V Then
                            OtherRadio.IsVFOA = IsVFOA
                        End If
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                Output(sVFOATx(RadioNr))
                            End If
                        End If
                    End If

                ' The IC775 queues IcomBCDByte with 5 and 0 on both VFO paths. For VFO B, the
                ' radio's VFOs are copied with A=B around the write and then receive goes back to
                ' VFO A.
                Case kIC775
                    If IsNothing(CmdManager) Then
                        Exit Sub
                    End If

                    If RemoveIcomCmds Then
                        CmdManager.RemoveAll(1)
                    End If


                    ' lcIsDualRx is the focus-window test, or True in SO2R. It chooses the
                    ' non-activating fallback on the VFO B path.
                    If IsSO2R Then
                        lcIsDualRx = True
                    Else
                        lcIsDualRx = Station.FocusWindowNr = 1
                    End If

                    ' The result is recorded here but not read in this case.
                    lcHasDualRxCode = IsRadioCode(sDualRxOn(RadioNr))

                    ' Only the Icom two-port interface takes this path. The Kenwood two-port
                    ' condition used by most cases is absent here.
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then
                        CmdManager.Add(5, sSplitOn(RadioNr), "")
                        CmdManager.Add(3, sAEqualB(RadioNr), "")
                        IgnorePollsUntil = TimeGetTime() + 150
                        CmdManager.Add(1, IcomBCDByte(lcAFreq, 5, Port.IcomCode, 0), "")
                        CmdManager.Add(3, sVFOARx(RadioNr), "")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        ' The paired radio object gets the same VFO B value, and unlike most cases
                        ' this is done even in SO2R.
                        OtherRadio.VFOBFrequency = VFOBFrequency

                        ' SO2V activation queues split-on again and turns dual receive on,
                        ' updating OtherRadio's VFO and split flags even in SO2R. A non-activating
                        ' call with focus on window 1 instead keeps VFO A, and queues split-off
                        ' only when split is off.
                        If (MakeActive OrElse
                            IsSplit) AndAlso
                            Not IsLeaveSplit AndAlso
                            IsSO2V Then
                            CmdManager.Add(5, sSplitOn(RadioNr), "")
                            IsSplit = False
                            IsVFOA = False
                            OtherRadio.IsVFOA = False
                            OtherRadio.IsSplit = False
                            CmdManager.Add(3, sDualRxOn(RadioNr), "")
                            IsDualReceive = True
                            If Not IsSO2R Then
                                OtherRadio.IsDualReceive = True
                            End If
                        ElseIf Not MakeActive _
                        AndAlso lcIsDualRx Then
                            If Not IsSplit Then
                                CmdManager.Add(5, sSplitOff(RadioNr), "")
                            End If
                            IsVFOA = True
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = True
                            End If
                        End If

                    Else
                        IgnorePollsUntil = TimeGetTime() + 150
                        CmdManager.Add(1, IcomBCDByte(lcAFreq, 5, Port.IcomCode, 0), "")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                CmdManager.Add(5, sSplitOff(RadioNr), "")
                                IsSplit = False
                                IsVFOA = True
                                If Not IsSO2R Then
                                    OtherRadio.IsVFOA = True
                                    OtherRadio.IsSplit = False
                                End If
                                If IsDualRx = False Then
                                    CmdManager.Add(3, sDualRxOff(RadioNr), "")
                                    IsDualReceive = False
                                    If Not IsSO2R Then
                                        OtherRadio.IsDualReceive = False
                                    End If
                                End If
                            End If
                        End If

                        If IsDualRx Then
                            If (Not IsSO2R) AndAlso
                                MakeActive OrElse
                                    IsSO2R Then
                                If Not IsDualReceive Then
                                    CmdManager.Add(3, sDualRxOn(RadioNr), "")
                                End If
                                IsDualReceive = True
                                If Not IsSO2R Then
                                    OtherRadio.IsDualReceive = True
                                End If
                            End If
                        End If

                    End If

                    If MakeActive AndAlso
                        Not IsActive() AndAlso
                        Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' Icom models not named above fall in this range. Whether IsRadioCode accepts a
                ' dual-receive command for this radio decides between the select-sub/select-main
                ' commands and the plain VFO receive commands.
                Case kMinIcom To kMaxIcom
                    If IsNothing(CmdManager) Then
                        Exit Sub
                    End If

                    If RemoveIcomCmds Then
                        CmdManager.RemoveAll(1)
                    End If


                    If IsSO2R Then
                        lcIsPttOut = True
                        lcIsDualRx = True
                    Else
                        lcIsPttOut = Station.ActiveRadio.RadioNr = 1
                        lcIsDualRx = Station.FocusWindowNr = 1
                    End If

                    ' True when sDualRxOn returns a command this radio accepts. Every later choice
                    ' in this case between sub/main and VFO B/A follows this flag.
                    lcHasDualRxCode = IsRadioCode(sDualRxOn(RadioNr))

                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                                Not IsVFOA Then

                        ' The select command is queued before the frequency, so the frequency
                        ' command applies to the receiver just selected.
                        If lcHasDualRxCode Then
                            CmdManager.Add(3, sSelectSub(RadioNr), "")
                        Else
                            CmdManager.Add(3, sVFOBRx(RadioNr), "")
                        End If

                        IgnorePollsUntil = TimeGetTime() + 150
                        CmdManager.Add(1, IcomBCDByte(lcAFreq, 5, Port.IcomCode, 0), "")
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If (MakeActive OrElse
                            IsSplit) AndAlso
                            Not IsLeaveSplit AndAlso
                            IsSO2V Then
                            ' Radios with a dual-receive command get split-on for SO2V activation;
                            ' the others get split-off. Both then clear IsSplit.
                            If lcHasDualRxCode Then
                                CmdManager.Add(5, sSplitOn(RadioNr), "")
                            Else
                                CmdManager.Add(5, sSplitOff(RadioNr), "")
                            End If
                            IsSplit = False
                            IsVFOA = False
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = False
                                OtherRadio.IsSplit = False
                            End If
                        ElseIf (Not MakeActive) AndAlso
                            lcIsDualRx Then
                            If lcHasDualRxCode Then
                                CmdManager.Add(3, sSelectMain(RadioNr), "")
                            Else
                                CmdManager.Add(3, sVFOARx(RadioNr), "")
                            End If
                            IsVFOA = True
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = True
                            End If
                        End If

                        ' Radios without a dual-receive command skip this step entirely. The test
                        ' is the same as in the IC7610 case: activation with dual receive off, or
                        ' radio 1 active while window 1 lacks focus.
                        If lcHasDualRxCode Then
                            If (MakeActive AndAlso
                                   Not IsDualReceive) OrElse
                                   (Not lcIsDualRx AndAlso
                                    lcIsPttOut) Then
                                CmdManager.Add(3, sDualRxOn(RadioNr), "")
                                IsDualReceive = True
                                If Not IsSO2R Then
                                    OtherRadio.IsDualReceive = True
                                End If
                            End If
                        End If
                    Else
                        If lcHasDualRxCode Then
                            CmdManager.Add(3, sSelectMain(RadioNr), "")
                        Else
                            CmdManager.Add(3, sVFOARx(RadioNr), "")
                        End If

                        IgnorePollsUntil = TimeGetTime() + 150
                        CmdManager.Add(1, IcomBCDByte(lcAFreq, 5, Port.IcomCode, 0), "")
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If (MakeActive OrElse
                            IsSplit) AndAlso
                            Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                            CmdManager.Add(5, sSplitOff(RadioNr), "")
                            IsSplit = False
                            IsVFOA = True
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = True
                                OtherRadio.IsSplit = False
                            End If
                            If lcHasDualRxCode AndAlso
                                Not IsDualRx AndAlso
                                 IsSO2V Then
                                CmdManager.Add(3, sDualRxOff(RadioNr), "")
                                IsDualReceive = False
                                If Not IsSO2R Then
                                    OtherRadio.IsDualReceive = False
                                End If
                            End If
                        ElseIf (Not MakeActive) AndAlso
                            Not lcIsDualRx Then
                            If lcHasDualRxCode Then
                                CmdManager.Add(3, sSelectSub(RadioNr), "")
                            Else
                                CmdManager.Add(3, sVFOBRx(RadioNr), "")
                            End If
                            IsVFOA = False
                            If Not IsSO2R Then
                                OtherRadio.IsVFOA = False
                            End If
                        End If

                        ' Dual receive is turned on again only for radios that have the command,
                        ' only when the option is set, and only for SO2R or an activating call.
                        If IsDualRx Then
                            If lcHasDualRxCode Then
                                If (Not IsSO2R) AndAlso
                                    MakeActive OrElse
                                        IsSO2R Then
                                    If Not IsDualReceive Then
                                        CmdManager.Add(3, sDualRxOn(RadioNr), "")
                                    End If
                                    IsDualReceive = True
                                    If Not IsSO2R Then
                                        OtherRadio.IsDualReceive = True
                                    End If
                                End If
                            End If
                        End If

                    End If

                    If MakeActive AndAlso
                        Not IsActive() AndAlso
                        Not IsSO2R Then
                        Station.SwapRadiosWithoutSettingFrequency()
                    End If

                ' The Orion takes text commands with the frequency divided by 1000. It refuses a
                ' dial frequency above 30000. On VFO A it also refuses when BandTop for that
                ' frequency is above 30000.
                Case kOrion
                    If lcAFreq > 30000 Then
                        Exit Sub
                    End If
                    ' This second check applies only while VFO A is selected, and uses the upper
                    ' edge that BandTop returns for lcAFreq.
                    If IsVFOA AndAlso
                        BandTop(lcAFreq, "") > 30000 Then
                        Exit Sub
                    End If

                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                                Not IsVFOA Then

                        ' Format uses the current culture's decimal separator, and Replace turns a
                        ' comma into a period. For 14025 the command is *BF14.02500 followed by
                        ' CR.
                        Output(Replace("*BF" &
                        Format(lcAFreq / 1000, "00.00000") & vbCr, ",", "."))
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                IsSO2V Then
                                Output(sVFOBRx(RadioNr))
                                IsVFOA = False
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = IsVFOA
                                End If
                                ' The dual-receive command is written twice in a row. The later
                                ' off command is written twice in the same way.
                                Output(sDualRxOn(RadioNr))
                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True
                            End If
                        End If
                    Else
                        Output(Replace("*AF" &
                        Format(lcAFreq / 1000, "00.00000") & vbCr, ",", "."))
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset

                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+  ver 1.0.7087
                                Output(sVFOARx(RadioNr))
                                IsVFOA = True
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = IsVFOA
                                End If
                                If Not IsDiversity AndAlso
                           Not IsDualRx AndAlso
                                    IsSO2V Then
                                    Output(sDualRxOff(RadioNr))
                                    Output(sDualRxOff(RadioNr))
                                    IsDualReceive = False
                                End If
                            End If
                        End If
                        ' On VFO A with the dual-receive option on and diversity off, the literal
                        ' *KVABA command goes before the doubled dual-receive command.
                        If Not IsDiversity AndAlso
                            IsDualRx Then
                            If (Not IsSO2R) AndAlso
                                   MakeActive OrElse
                                       IsSO2R Then
                                Output("*KVABA" & vbCr)
                                Output(sDualRxOn(RadioNr))
                                Output(sDualRxOn(RadioNr))
                                IsDualReceive = True
                            End If
                        End If
                    End If

                    ' Both Orion paths end here. Split is cleared unless IsLeaveSplit is set,
                    ' whether or not a split command was sent.
                    If Not IsLeaveSplit Then
                        IsSplit = False
                    End If

                ' The Eagle uses the Orion's limits and text format. It changes only the receive
                ' VFO, then clears split and calls GetInformation.
                Case kEagle
                    If lcAFreq > 30000 Then
                        Exit Sub
                    End If
                    If IsVFOA AndAlso
                        BandTop(lcAFreq, "") > 30000 Then
                        Exit Sub
                    End If

                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                                Not IsVFOA Then
                        Output(Replace("*BF" &
                        Format(lcAFreq / 1000, "00.00000") & vbCr, ",", "."))
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit AndAlso
                                IsSO2V Then
                                Output(sVFOBRx(RadioNr))
                            End If
                        End If
                    Else
                        Output(Replace("*AF" &
                        Format(lcAFreq / 1000, "00.00000") & vbCr, ",", "."))
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If MakeActive OrElse
                                IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                Output(sVFOARx(RadioNr))
                                IsVFOA = True
                                If Not RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts Then
                                    OtherRadio.IsVFOA = IsVFOA
                                End If
                            End If
                        End If
                    End If
                    If Not IsLeaveSplit Then
                        IsSplit = False
                    End If
                    ' Runs on both Eagle paths after the split flag is settled.
                    GetInformation()

                ' These models take a seven-byte binary command: *, the VFO letter, the frequency
                ' times 1000 as four big-endian bytes, and CR.
                Case kJupiter, kArgonaut, kOmniVII
                    ' A VB array bound of 6 gives seven elements, indices 0 to 6.
                    Dim byFreq(6) As Byte
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                                Not IsVFOA Then
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        byFreq(0) = Asc("*")
                        byFreq(1) = Asc("B")
                        ' Each byte is what is left after the higher bytes are removed, divided by
                        ' the next power of 256. For 14025, 14025000 gives bytes 0, 214, 1 and 40.
                        ' Values of 2^32 or more overflow CByte and end in HandleError.
                        byFreq(2) = CByte((CLng(lcAFreq * 1000) \ &H1000000))
                        byFreq(3) = CByte((CLng((lcAFreq * 1000) - (&H1000000 * byFreq(2))) \ &H10000))
                        byFreq(4) = CByte((CLng((lcAFreq * 1000) - (&H1000000 * byFreq(2)) - (&H10000 * byFreq(3))) \ &H100))
                        ' The last byte is the remainder below 256. For 14025 that is 14025000 −
                        ' 214×65536 − 1×256 = 40.
                        byFreq(5) = CByte((lcAFreq * 1000) - (&H1000000 * byFreq(2)) - (&H10000 * byFreq(3)) - (&H100 * byFreq(4)))
                        byFreq(6) = Asc(vbCr)
                        Output(byFreq)
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                Output(sSplitOff(RadioNr))
                            End If
                        End If
                    Else
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        byFreq(0) = Asc("*")
                        byFreq(1) = Asc("A")
                        byFreq(2) = CByte((CLng(lcAFreq * 1000) \ &H1000000))
                        byFreq(3) = CByte((CLng((lcAFreq * 1000) - (&H1000000 * byFreq(2))) \ &H10000))
                        byFreq(4) = CByte((CLng((lcAFreq * 1000) - (&H1000000 * byFreq(2)) - (&H10000 * byFreq(3))) \ &H100))
                        byFreq(5) = CByte((lcAFreq * 1000) - (&H1000000 * byFreq(2)) - (&H10000 * byFreq(3)) - (&H100 * byFreq(4)))
                        byFreq(6) = Asc(vbCr)
                        Output(byFreq)
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                Output(sSplitOff(RadioNr))
                            End If
                        End If
                    End If
                    GetInformation()

                ' The RS2000 writes VFO A only, and nothing at all with the Icom two-port
                ' interface. The command is a line feed, A00F, an eight-digit frequency times
                ' 1000, and CR. For 14025 that is A00F14025000.
                Case kRs2000
                    If Not RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts Then
                        Output(vbLf & "A00F" &
                                Format(lcAFreq * 1000, "00000000") & vbCr)
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                    End If

                ' Both inner branches on each path send the same AL0A or AL0B command, so IsVFOA
                ' does not change what is written. After any selection change, split is cleared
                ' and GetInformation runs.
                Case kDx77
                    If RadioInterfaceType = Modes.InterfaceIcomTwoVirtualComPorts OrElse
                            RadioInterfaceType = Modes.InterfaceTypeKenwoodTwoVirtualComPorts AndAlso
                                Not IsVFOA Then
                        If IsVFOA Then
                            ' Right("0000" & ..., 11) pads lcAFreq * 1000 to eleven digits. For
                            ' 14025 the command is AL0B00014025000 followed by CR.
                            Output("AL0B" & Right("0000" &
                            Format(lcAFreq * 1000, "000000"), 11) & vbCr)
                        Else
                            Output("AL0B" & Right("0000" &
                            Format(lcAFreq * 1000, "000000"), 11) & vbCr)
                        End If
                        VFOBFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If MakeActive OrElse
                            IsSplit Then
                            If Not IsLeaveSplit Then
                                Output(sVFOBRx(RadioNr))
                                IsVFOA = False
                                If IsSO2V Then
                                    OtherRadio.IsVFOA = IsVFOA
                                End If
                                Output(sSplitOff(RadioNr))
                            End If
                        End If
                    Else
                        If IsVFOA Then
                            Output("AL0A" & Right("0000" &
                            Format(lcAFreq * 1000, "000000"), 11) & vbCr)
                        Else
                            Output("AL0A" & Right("0000" &
                            Format(lcAFreq * 1000, "000000"), 11) & vbCr)
                        End If
                        VFOAFrequency = lcAFreq + TrvrOffset + DigiOffset
                        If MakeActive OrElse
                                IsSplit Then
                            If Not IsLeaveSplit Then 'CYRETEC+ ver 1.0.7087
                                Output(sVFOARx(RadioNr))
                                IsVFOA = True
                                If IsSO2V Then
                                    OtherRadio.IsVFOA = IsVFOA
                                End If
                                Output(sSplitOff(RadioNr))
                            End If
                        End If
                    End If
                    If Not IsLeaveSplit Then
                        IsSplit = False
                    End If
                    GetInformation()

                ' An unknown model shows a message box. The shared state above has already been
                ' updated.
                Case Else
                    MsgBox("Invalid Radio Type!")

            End Select

        Catch ex As Exception
            ' HandleError is given the exception with three empty strings. Nothing is thrown
            ' again, so callers cannot tell a failed call from a finished one.
            HandleError(ex, "", "", "")
        End Try

    End Sub

End Class  ' Radio interface Class

End Namespace
