Namespace AlleRel.Net
Partial Public Class RadioInterface

#Region "Memory for radio state"

#End Region

#Region "Rig Control code that is called by CYRETEC"

    Public Sub RxRightOn()
        If RadioInterfaceType = RadioCodes.kNoRadio Then
            ' N/A, No radio
            Exit Sub
        End If
        ' Types 395, 396, 398 and any type not listed send nothing and change no state.
        Select Case Port.RadioType
            Case kIC781
                'Nothing here.
            Case kIC7000
                'Nothing here.
            Case kIC1275
                'Nothing here.
            Case kFT2000, kFTDX5000, kFTDX9000
                ' Polls are held off for 550 TimeGetTime units on both interfaces sharing this rig
                ' while it switches. It is set before the command goes out so the hold covers the
                ' whole change.
                OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                Output(sDualRxOn(RadioNr))
                IsDualReceive = True
                ' Except when RadioInterfaceType is 1, OtherRadio gets the same dual-receive flag,
                ' so both windows report one state for the rig.
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If
                'For Yaesu with ft1000 mp, dual receive to sub.
                If IsRadioCode(sSelectSub(RadioNr)) Then
                    Output(sSelectSub(RadioNr))
                End If
            Case kFTX1, kFTDX101D ' ICOM Class III
                ' Same as Class I,
                ' Sub receiver on right
                If IsDiversity Then
                    Output(sDiversityOff(RadioNr))
                    IsDiversity = False
                    IsDualReceive = False
                End If
                OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                Output(sDualRxOn(RadioNr))
                IsDualReceive = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If
                'For Icom set subreceiver (right receiver)
                If IsRadioCode(sSelectSub(RadioNr)) Then
                    Output(sSelectSub(RadioNr))
                End If
            Case kIC756, kIC756Pro, kIC756Pro2, kIC756Pro3, kIC7600, kIC7800, kIC7610, kIC7760, kIC7850_51 ' ElecraftKX3
                ' These rigs take commands through CmdManager's queue. Without one, nothing is
                ' sent and no flag changes.
                If IsNothing(CmdManager) = True Then Exit Sub
                OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                ' Dual watch is queued only when not already on, so a repeat call queues just the
                ' sub select.
                If IsDualReceive = False Then CmdManager.Add(3, sDualRxOn(RadioNr), "")
                CmdManager.Add(3, sSelectSub(RadioNr), "")
                IsDualReceive = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If
                ' Sub selected means VFO B is the one listened to; OtherRadio is kept in step
                ' below.
                IsVFOA = False
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsVFOA = IsVFOA
                End If
            Case kTS990, kK3, kKX3, kK4, kFlexRX2, kFlex, kFlex6000 ' ICOM CI-V
                ' Data is on left, so the goal is to
                ' set receive to both VFO A and B
                ' and move the sub receiver to VFO B
                If IsDiversity Then   'turn off diversity
                    Output(sDiversityOff(RadioNr))
                    IsDiversity = False
                    IsDualReceive = False
                End If
                Output(sDualRxOn(RadioNr))
                ' Give the rig 300 before any further command, so the dual-watch change has taken
                ' effect.
                CW.sSleep(300L)
                IsDualReceive = True   ' Now in dual receive mode
            Case kOrion ' Thetis
                Output("*KVABA" & vbCr) 'set both vfo to same freq
                IsVFOA = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsVFOA = IsVFOA
                End If
                IsDualReceive = True
                Output(sDualRxOn(RadioNr))
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If
            Case kFT1000, kFT1000MP ' VB Command set
                Output(sDualRxOn(RadioNr))
                IsDualReceive = True
        End Select
    End Sub

    Public Sub RxRightOff()
        If RadioInterfaceType = RadioCodes.kNoRadio Then
            ' N/A, No radio
            Exit Sub
        End If
        Select Case Port.RadioType
            Case kIC781
                'Nothing here.
            Case kIC7000
                'Nothing here.
            Case kIC1275
                'Nothing here.
            Case kFTX1, kFTDX101D, kFT2000, kFTDX5000, kFTDX9000 ' ICOM Class III
                'Same as Class I
                ' Data on VFO A, so set both VFO A
                ' and B to VFO A freq and single RX
                If Not IsDualRx Then
                    ' Only when the sub receiver need not keep listening is the rig dropped to VFO
                    ' A receive. Otherwise dual receive is left as it is.
                    OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                    IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                    Output(sVFOARx(RadioNr))
                    IsDualReceive = False
                    If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                        OtherRadio.IsDualReceive = IsDualReceive
                    End If
                End If
                'For Yaesu to set main VFO as the receiver A
                If IsRadioCode(sSelectMain(RadioNr)) Then
                    ' The main select is sent whether or not dual receive was turned off above.
                    Output(sSelectMain(RadioNr))
                End If
            Case kIC756, kIC756Pro, kIC756Pro2, kIC756Pro3, kIC7600, kIC7800, kIC7610, kIC7760, kIC7850_51 ' ElecraftKX3 manual extension
                If IsNothing(CmdManager) = True Then Exit Sub
                OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                CmdManager.Add(3, sSelectMain(RadioNr), "")
                ' Main is always selected and IsVFOA set, even when the sub keeps listening.
                If Not IsDualRx Then 'If true the user wants sub receiver also listening, turns off if false
                    CmdManager.Add(3, sDualRxOff(RadioNr), "")
                    IsDualReceive = False
                    If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                        OtherRadio.IsDualReceive = IsDualReceive
                    End If
                End If
                IsVFOA = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsVFOA = IsVFOA
                End If

            Case kTS990, kK3, kKX3, kK4, kFlexRX2, kFlex, kFlex6000 ' ICOM CI-V
                ' Data on VFO A, so set VFO A
                ' and B to VFO A freq and single RX
                If Not IsDualRx Then ' N+1 controlled Transmit/receive Dual Watch - dual receiver switching of vfos
                    ' In diversity, dual receive is left untouched whatever IsDualRx says.
                    If Not IsDiversity Then   'and we aren't in Diversity mode
                        ' Dual receive, off
                        Output(sDualRxOff(RadioNr))
                        CW.sSleep(300L)
                        IsDualReceive = False
                        If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                            OtherRadio.IsDualReceive = IsDualReceive
                        End If
                    End If
                End If
                ' When IsDualRx is set, dual watch is sent again, so the rig ends with it on
                ' either way.
                If IsDualRx Then
                    Output(sDualRxOn(RadioNr))
                    CW.sSleep(300L)
                    IsDualReceive = True
                End If
            Case kOrion ' Thetis
                'Now to disable dual-RX so both VFOA and VFOB are
                'set to the current VFOA frequency/mode
                Output("*KVABA" & vbCr)
                IsVFOA = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsVFOA = IsVFOA
                End If
                ' Thetis and the VB command set test the shared AlleRelCommon.IsDualRx setting.
                If Not AlleRelCommon.IsDualRx Then
                    IsDualReceive = False
                    Output(sDualRxOff(RadioNr))
                End If
                ' OtherRadio is updated even when IsDualReceive did not change above.
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If
            Case kFT1000, kFT1000MP ' VB Command set
                ' Together with the test below, exactly one of dual off or dual on is sent on
                ' every call.
                If Not AlleRelCommon.IsDualRx Then
                    Output(sDualRxOff(RadioNr))
                    IsDualReceive = False
                    If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                        OtherRadio.IsDualReceive = IsDualReceive
                    End If
                End If
                If AlleRelCommon.IsDualRx Then
                    Output(sDualRxOn(RadioNr))
                    IsDualReceive = True
                End If
        End Select
    End Sub

    Public Sub RxLeftOn()
        If RadioInterfaceType = RadioCodes.kNoRadio Then
            ' N/A, No radio
            Exit Sub
        End If
        Select Case Port.RadioType
            Case kIC781
                'Nothing here.
            Case kIC7000
                'Nothing here.
            Case kIC1275
                'Nothing here.
            Case kFT2000, kFTDX5000, kFTDX9000 ' Same as ICOM Class III
                'Data is on the right, swap so that
                'SUB goes to VFOB and the rx goes to very left
                OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                ' Unlike RxRightOn, this group sends no main or sub select here.
                IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                Output(sDualRxOn(RadioNr))
                IsDualReceive = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If
            Case kFTX1, kFTDX101D ' ICOM Class III
                ' Data is on right
                ' Set mode to SUB (VFO B) as data
                ' and receiver to VFO B only
                If IsDiversity Then   'turn off diversity
                    Output(sDiversityOff(RadioNr))
                    IsDiversity = False
                    IsDualReceive = False
                End If

                OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                Output(sDualRxOn(RadioNr))
                IsDualReceive = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If

            Case kIC756, kIC756Pro, kIC756Pro2, kIC756Pro3, kIC7600, kIC7800, kIC7610, kIC7760, kIC7850_51 ' ElecraftKX3 manual extension
                If IsNothing(CmdManager) = True Then Exit Sub
                OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                ' Dual watch is queued only when not already on; the main select is always queued.
                If IsDualReceive = False Then CmdManager.Add(3, sDualRxOn(RadioNr), "")
                CmdManager.Add(3, sSelectMain(RadioNr), "")

                IsDualReceive = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If
                IsVFOA = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsVFOA = IsVFOA
                End If

            Case kTS990, kK3, kKX3, kK4, kFlexRX2, kFlex, kFlex6000 ' ICOM CI-V
                If IsDiversity Then   'turn off diversity
                    Output(sDiversityOff(RadioNr))
                    IsDiversity = False
                    IsDualReceive = False
                End If
                ' Dual watch is only sent and waited on when not already on, so a repeat call
                ' costs no 300 pause.
                If IsDualReceive = False Then
                    Output(sDualRxOn(RadioNr))
                    CW.sSleep(300L)
                    IsDualReceive = True    ' Now in dual receive mode
                End If
            Case kOrion ' Thetis
                ' Left side keeps IsVFOA true; RxLeftOff sends the same command but sets it false.
                Output("*KVABB" & vbCr) 'just copy the frequency from vfoA to vfoB
                IsVFOA = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsVFOA = IsVFOA
                End If
            Case kFT1000, kFT1000MP ' VB Command set
                If IsDualReceive = False Then
                    Output(sDualRxOn(RadioNr))
                    IsDualReceive = True
                End If
        End Select
    End Sub

    Public Sub RxLeftOff()
        If RadioInterfaceType = RadioCodes.kNoRadio Then
            ' N/A, No radio
            Exit Sub
        End If
        Select Case Port.RadioType
            Case kIC781
                'Nothing here.
            Case kIC7000
                'Nothing here.
            Case kIC1275
                'Nothing here.
            Case kFT2000, kFTDX5000, kFTDX9000 ' Same as ICOM CI-V, Data on right
                If Not IsDualRx Then    ' N+1 controlled Transmit/receive Dual Watch - dual receiver switching of vfos
                    ' Now VFO B (Tx) becomes Rx only monitor
                    OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                    IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                    ' This leaves VFO B receiving alone, and no main or sub select is sent for
                    ' this group.
                    Output(sVFOBRx(RadioNr))
                    IsDualReceive = False
                    If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                        OtherRadio.IsDualReceive = IsDualReceive
                    End If
                End If
            Case kFTX1, kFTDX101D ' ICOM Class III
                If IsDiversity Then   'turn off diversity
                    Output(sDiversityOff(RadioNr))
                    IsDiversity = False
                    IsDualReceive = False
                End If
                If Not IsDualRx Then ' N+1 controlled Transmit/receive Dual Watch - dual receiver switching of vfos
                    ' Dual receive, off
                    OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                    IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                    Output(sVFOBRx(RadioNr))
                    IsDualReceive = False
                    If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                        OtherRadio.IsDualReceive = IsDualReceive

                    End If
                End If
            Case kIC756, kIC756Pro, kIC756Pro2, kIC756Pro3, kIC7600, kIC7800, kIC7610, kIC7760, kIC7850_51 ' ElecraftKX3 manual extension
                If IsNothing(CmdManager) = True Then Exit Sub
                OtherRadio.IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                IgnorePollsUntil = AlleRelCommon.TimeGetTime + 550
                ' Same as RxRightOn for these rigs: dual watch stays on and the sub is selected.
                If IsDualReceive = False Then CmdManager.Add(3, sDualRxOn(RadioNr), "")
                CmdManager.Add(3, sSelectSub(RadioNr), "")
                IsDualReceive = True
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If
                IsVFOA = False
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsVFOA = IsVFOA
                End If
            Case kTS990, kK3, kKX3, kK4, kFlexRX2, kFlex, kFlex6000 ' ICOM CI-V
                If IsDiversity Then   'turn off diversity
                    Output(sDiversityOff(RadioNr))
                    IsDiversity = False
                    IsDualReceive = False
                End If
                If IsDualReceive = False Then
                    Output(sDualRxOn(RadioNr))
                    CW.sSleep(300L)
                    IsDualReceive = True   ' Now in dual receive mode
                End If
            Case kOrion ' Thetis
                Output("*KVABB" & vbCr)
                IsVFOA = False
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsVFOA = IsVFOA
                End If
            Case kFT1000, kFT1000MP ' VB Command set
                If IsDualReceive = False Then
                    Output(sDualRxOn(RadioNr))
                    IsDualReceive = True
                End If
        End Select
    End Sub

    Public Sub UpdateNoRadioFrequency()
        ' This is used in a situation where no radio port is selected
        ' in cyretec logger. The goal is to get a band change in CYRETEC
        ' to take effect for such a setup.
        If RadioInterfaceType = RadioCodes.kNoRadio Then
            ' Example: a stored 14025 with TrvrOffset 0 and DigiOffset 1.5 gives VFO A 14026.5.
            ' Nothing happens when a radio is configured.
            VFOAFrequency = SetFrequencyStoredFreq + TrvrOffset + DigiOffset
            FreqMgr.AddReplace(Mode, VFOAFrequency, "")
            IsSplit = False
            InitiateInterrupt()
        End If
    End Sub

    Public Sub DigitalXmitStopped_Renamed()
        ' With no handler attached, RaiseEvent does nothing.
        RaiseEvent DigitalXmitStopped()
    End Sub

#End Region

#Region "Helper Routines"

    Private Function YaesuBSCmd(ByRef Freq As Double) As String
        YaesuBSCmd = ""
        Dim band As Single = BandFor(Freq)
        ' Single literals are needed here. band is a Single, and comparing it with a Double 1.8 or
        ' 3.5 would widen band first and never match. Any band not listed, including one BandFor
        ' cannot place, falls through to BS11.
        If band = 1.8F Then
            YaesuBSCmd = "BS00;"
        ElseIf band = 3.5F Then
            YaesuBSCmd = "BS01;"
        ElseIf band = 5 Then
            YaesuBSCmd = "BS02;"
        ElseIf band = 7 Then
            YaesuBSCmd = "BS03;"
        ElseIf band = 10 Then
            YaesuBSCmd = "BS04;"
        ElseIf band = 14 Then
            YaesuBSCmd = "BS05;"
        ElseIf band = 18 Then
            YaesuBSCmd = "BS06;"
        ElseIf band = 21 Then
            YaesuBSCmd = "BS07;"
        ElseIf band = 24 Then
            YaesuBSCmd = "BS08;"
        ElseIf band = 28 Then
            YaesuBSCmd = "BS09;"
        ElseIf band = 50 Then
            YaesuBSCmd = "BS10;"
        Else
            YaesuBSCmd = "BS11;"
        End If
    End Function

    ''' <summary>
    ''' Works out split and which VFO to listen to when one rig serves two windows. It uses
    ''' RadioSplit, the focused window and the active radio. Results come back through VfoAState and
    ''' SplitState; RadioSplit is only read.
    ''' </summary>
    Private Sub SO2V_Split_VfoA(ByRef RadioSplit As Boolean, ByRef VfoAState As Boolean, ByRef SplitState As Boolean)
        Dim CurFocusWindowNr As Byte = AlleRelCommon.Station.FocusWindowNr
        Dim CurActiveRadioNr As Byte = AlleRelCommon.Station.ActiveRadio.RadioNr()
        ' In diversity both receivers hear VFO A, so only the split flag follows RadioSplit.
        If IsDiversity Then
            If RadioSplit Then
                SplitState = True   ' Set Split to on
                VfoAState = True    ' For Tx (VFO B), listen to the main radio (VFO A)
            Else
                SplitState = False  ' Set Split to off
                VfoAState = True    ' Listen to VFO A on both radios
            End If
        Else
            If IsDualReceive Then
                If RadioSplit Then
                    If CurFocusWindowNr <> 1 Then
                        ' Focused on non-main, either SO2V input in Main while Sub has focus
                        ' OR Mono SO2R
                        SplitState = False   ' Set Split to off for the radio with the focus
                        VfoAState = False    ' For Tx (VFO B), listen to the secondary radio (VFO B) - Sub receive
                    ElseIf CurActiveRadioNr = 1 Then
                        ' we are the main radio in Mono SO2R, SO2V
                        SplitState = True   ' Set Split to on
                        VfoAState = True    ' For Tx (VFO B), listen to the main radio (VFO A)
                    Else
                        ' We are the sub radio in Mono SO2R, SO2V
                        SplitState = False  ' Set Split off
                        VfoAState = True    ' For Tx (VFO B), listen to the main radio (VFO A)
                    End If
                Else
                    ' Any time that Split is off, VFO A is always transmitting
                    If CurFocusWindowNr = 1 Then
                        ' we are the main radio
                        SplitState = False  ' Set Split off
                        VfoAState = True   ' Listen to VFO A
                    ElseIf CurActiveRadioNr = 1 Then
                        ' Main has focus, so we are the secondary radio
                        SplitState = False  ' Set Split off
                        VfoAState = False   ' Listen to VFO B
                    Else
                        ' Secondary has focus, so we are the main radio
                        SplitState = True   ' Set Split on
                        VfoAState = False   ' Listen to VFO B
                    End If
                End If
            Else
                ' No Dual receive
                If RadioSplit Then
                    ' We want split Tx/Rec on VFO B -  sub rec
                    If CurFocusWindowNr = 1 Then
                        ' we are the main radio
                        SplitState = True  ' Set Split on
                        VfoAState = True   ' Listen to VFO A
                    ElseIf CurActiveRadioNr <> 1 Then
                        SplitState = False  ' Set Split off
                        VfoAState = False   ' Listen to VFO B
                    End If
                Else
                    ' Same as above: focus off window 1 with radio 1 active leaves both outputs as
                    ' the caller passed them.
                    If CurFocusWindowNr <> 1 Then
                        If CurActiveRadioNr <> 1 Then
                            ' We have focus, and focus is on the secondary radio
                            SplitState = True  ' Set Split on
                            VfoAState = False   ' Listen to VFO B
                        End If
                    Else
                        SplitState = False  ' Set Split off
                        VfoAState = True   ' Listen to VFO A

                    End If
                End If
            End If
        End If
    End Sub

    Private Sub HandleCatError(ByVal ex As Exception)
        ' ex is not read. Every failure gives the same line in entry window 1.
        AlleRelCommon.Station.EntryWindowFor(1).NIMBAppendTextInvoke("An unknown message was received from a radio", AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
    End Sub

    Friend Function IsModeB4FrequencyRadio() As Boolean
        IsModeB4FrequencyRadio = False
        ' No Port gives False.
        If IsNothing(Port) OrElse IsNothing(Port.RadioType) Then Exit Function
        Select Case Port.RadioType
            ' Types listed here return True; every other type returns False.
            Case kTS590
                Return True
            Case kTS890
                Return True
            Case kTS990
                Return True
            Case kFTDX10
                Return True
            Case kFTX1
                Return True
            Case kFT710
                Return True
            Case kFT991, kFT991a
                Return True
            Case kFTDX101D
                Return True
            Case kFT1000MP
                Return True
            Case kFT2000
                Return True
            Case kFTDX5000
                Return True
            Case kIC705
                Return True
            Case kIC7300, kIC7300MK2
                Return True
            Case kIC905
                Return True
            Case kIC7600
                Return True
            Case kIC7610, kIC7760
                Return True
            Case kIC9700
                Return True
        End Select
    End Function
    Public Function GetOperatingModeStr() As String
        ' Contest mode wins over the rest. Len of a Nothing string is 0, so an unset contest mode
        ' falls through. A digital radio comes next, then the radio menu mode.
        If Len(AlleRelCommon.Station.CurrentContest.ContactMode) > 0 Then
            GetOperatingModeStr = AlleRelCommon.Station.CurrentContest.ContactMode  ' set based on contest
        ElseIf IsDigitalRadio() Then
            GetOperatingModeStr = AlleRelCommon.ModeClass.DigitalModeFor(RadioNr)  ' Set for digital or DVK
        Else
            GetOperatingModeStr = AlleRelCommon.Station.RadioFor(RadioNr).Mode ' Set by radio menu selection
        End If
    End Function
    ''' <summary>
    ''' A spot is near if it is within 1 of either the current frequency or TargetRadioFrequency. No
    ''' spot gives False.
    ''' </summary>
    Public Function IsSpotNearAMQ(ByVal ps As PacketSpot) As Boolean
        If ps Is Nothing Then Return False
        If IsNear(Frequency, ps.Freq, 1) Then Return True
        If IsNear(TargetRadioFrequency, ps.Freq, 1) Then Return True
        Return False
    End Function

    Public Function IsDigitalRadio() As Boolean
        ' Only RadioNr 1 uses the first digital and WSJT interfaces; any other number uses the
        ' second pair.
        If RadioNr = 1 Then
            Return (Not DigitalMMTYIo.DigitalInterface1 Is Nothing) Or (DigitalMMTYIo.WSJTRadio1 IsNot Nothing)
        Else
            Return (Not DigitalMMTYIo.DigitalInterface2 Is Nothing) Or (DigitalMMTYIo.WSJTRadio2 IsNot Nothing)

        End If
    End Function

#End Region


End Class
End Namespace
