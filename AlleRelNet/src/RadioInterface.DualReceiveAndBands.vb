' Holds this radio interface's per-model command helpers: toggling dual receive, packing
' frequencies into Icom BCD frames and a Yaesu clarifier command, stepping bands, describing the
' radio, and servicing the periodic timer tick. Flags such as IsDualReceive and IsDiversity, and
' sometimes OtherRadio's copies, are kept in step with what is sent. Commands either go straight
' out through Output or are queued on CmdManager. Queued commands are drained later by TimerPop,
' which also speeds the timer up while Icom set commands are pending.
Option Explicit On
Option Infer Off

Imports NorveNix.SharedCode


Namespace AlleRel.Net
Partial Public Class RadioInterface
    ''' <summary>
    ''' Counts the extra ticks TimerPop keeps at OutputMinDelay after CmdManager stops reporting a
    ''' pending Icom set command; it is only ever set to 1 or counted down to 0.
    ''' </summary>
    Dim ExtraFastTicks As Short

    ''' <summary>
    ''' Flips dual receive for the model in Port.RadioType; a model not listed gets nothing sent.
    ''' The first two guards stop it when no port exists or when this interface is the kVFORadio
    ''' side.
    ''' </summary>
    Public Sub ToggleDualReceive()
        If IsNotObject(Me.Port) Then Return
        If Me.RadioInterfaceType = RadioCodes.kVFORadio Then Return

        Select Case Port.RadioType

            ' The fourth byte is 1 to turn dual receive on and 0 to turn it off; the local flag is
            ' flipped before the bytes go out.
            Case kFT1000, kFT1000MP

                If IsDualReceive Then
                    IsDualReceive = False
                    Output({0, 0, 0, 0, &H83})
                Else
                    IsDualReceive = True
                    Output({0, 0, 0, 1, &H83})
                End If

            ' On these models IsDualReceive is not changed here. When it is set, the receiver kept
            ' is chosen from the active radio: radio 1 or SO1V keeps VFO A, otherwise VFO B.
            Case kFTDX101D, kFT2000, kFTDX5000, kFTDX9000

                If IsDualReceive Then
                    If Station.ActiveRadio.RadioNr = 1 OrElse IsSO1V Then
                        Output(sVFOARx(RadioNr))
                    Else
                        Output(sVFOBRx(RadioNr))
                    End If
                Else
                    Output(sDualRxOn(RadioNr))
                End If

            ' If diversity is on, it is switched off first, so the queued order is diversity off,
            ' then dual receive off.
            Case kIC7610, kIC7760

                If IsDualReceive Then
                    If IsDiversity Then
                        ' Holds off polling until 100 past the current TimeGetTime value, so polls
                        ' during the diversity change are skipped.
                        IgnorePollsUntil = TimeGetTime() + 100
                        If Not IsNothing(CmdManager) Then
                            CmdManager.Add(3, sDiversityOff(RadioNr), "")
                            IsDiversity = False
                            ' Without SO2R both interfaces share one radio, so OtherRadio's
                            ' diversity flag is cleared too.
                            If Not IsSO2R Then
                                OtherRadio.IsDiversity = False
                            End If
                        End If
                    End If
                    IsDualReceive = False
                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(3, sDualRxOff(RadioNr), "")
                    End If
                Else
                    IsDualReceive = True
                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(3, sDualRxOn(RadioNr), "")
                    End If
                End If

            Case kIC756, kIC756Pro, kIC756Pro2, kIC756Pro3, kIC775, kIC7600, kIC781, kIC7800, kIC7850_51

                If IsDualReceive Then
                    IsDualReceive = False
                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(3, sDualRxOff(RadioNr), "")
                    End If
                Else
                    IsDualReceive = True
                    If Not IsNothing(CmdManager) Then
                        CmdManager.Add(3, sDualRxOn(RadioNr), "")
                    End If
                End If

            ' These models only get a select-main command; the dual receive flag is left as it
            ' was.
            Case kIC9100, kIC821, kIC910

                If Not IsNothing(CmdManager) Then
                    CmdManager.Add(3, sSelectMain(RadioNr), "")
                End If

            ' Leaving diversity lands in dual receive rather than single receive, so three states
            ' cycle: diversity to dual, dual to off, off to dual.
            Case kK3, kKX3, kK4, kFlexRX2, kFlex, kFlex6000

                If IsDiversity Then
                    Output(sDiversityOff(RadioNr))
                    IsDiversity = False
                    Output(sDualRxOn(RadioNr))
                    IsDualReceive = True
                ElseIf IsDualReceive Then
                    Output(sDualRxOff(RadioNr))
                    IsDualReceive = False
                Else
                    Output(sDualRxOn(RadioNr))
                    IsDualReceive = True
                End If
                ' For relay or VFO interfaces OtherRadio drives the same radio, so its flag is
                ' mirrored.
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If

            ' Follows the same three-state cycle as the group above, but sends some commands
            ' twice, and turning off picks the command by whether VFO A is in use or SO1V is set.
            Case kOrion

                If IsDiversity Then
                    Output(sDiversityOff(RadioNr))
                    IsDiversity = False
                    Output(sDualRxOn(RadioNr))
                    Output(sDualRxOn(RadioNr))
                    IsDualReceive = True
                ElseIf IsDualReceive Then
                    IsDualReceive = False
                    If IsVFOA OrElse IsSO1V Then
                        Output(sDualRxOff(RadioNr))
                    Else
                        Output("*UCSSS" & vbCr)
                    End If
                Else
                    IsDualReceive = True
                    Output("*KVABA" & vbCr)
                    Output("*KVABA" & vbCr)
                    Output(sDualRxOn(RadioNr))
                    Output(sDualRxOn(RadioNr))
                End If
                If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                    OtherRadio.IsDualReceive = IsDualReceive
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Packs AFreq into a string of BCD characters, lowest digit pair first. AFreq * 1000 must fit
    ''' an Integer for CInt, and any AFreq below 100 returns an empty string.
    ''' </summary>
    Public Function IcomBCDString(ByRef AFreq As Double) As String
        Dim Result As String = ""
        Dim N As Integer
        Dim F1M As String
        Dim F10M As String
        Dim F100M As String
        Dim F1G As String
        Dim F10G As String

        If AFreq < 100 Then Return Result

        ' N counts the frequency in steps of 10: AFreq * 1000 divided by 10, with the remainder
        ' dropped.
        N = CInt(AFreq * 1000.0) \ 10

        ' Splits N into digit pairs. For AFreq 14025.5, N is 1402550, so A=0, B=14, C=2, D=55, and
        ' E=0.
        Dim A As Integer = N \ 10000000
        Dim B As Integer = (N - A * 10000000) \ 100000
        Dim C As Integer = (N - A * 10000000 - B * 100000) \ 1000
        Dim D As Integer = (N - A * 10000000 - B * 100000 - C * 1000) \ 10
        ' E is N's last digit times 10, so the lowest packed byte carries that digit in its high
        ' nibble and 0 below it.
        Dim E As Integer = (N - A * 10000000 - B * 100000 - C * 1000 - D * 10) * 10

        ' Each pair becomes one byte with the tens digit in the high nibble: 55 becomes &H55 and
        ' 14 becomes &H14.
        F1G = Chr(16 * CShort(Mid$(Format(A, "00"), 1, 1)) + CShort(Mid$(Format(A, "00"), 2, 1)))
        F10G = Chr(16 * CShort(Mid$(Format(B, "00"), 1, 1)) + CShort(Mid$(Format(B, "00"), 2, 1)))
        F100M = Chr(16 * CShort(Mid$(Format(C, "00"), 1, 1)) + CShort(Mid$(Format(C, "00"), 2, 1)))
        F10M = Chr(16 * CShort(Mid$(Format(D, "00"), 1, 1)) + CShort(Mid$(Format(D, "00"), 2, 1)))
        F1M = Chr(16 * CShort(Mid$(Format(E, "00"), 1, 1)) + CShort(Mid$(Format(E, "00"), 2, 1)))

        ' The IC735 gets four bytes with the top pair dropped. Every other model gets five; the
        ' example yields &H00 &H55 &H02 &H14 &H00.
        Select Case Port.RadioType
            Case kIC735

                Result = F1M + F10M + F100M + F10G

            Case Else

                Result = F1M + F10M + F100M + F10G + F1G

        End Select

        Return Result

    End Function

    ''' <summary>
    ''' Builds a whole Icom command as a byte array: 254, 254, CIVCode, 224, Cmd, an optional
    ''' SubCmd, the BCD digit pairs lowest first, then 253. It returns an empty string when AFreq is
    ''' below 100.
    ''' </summary>
    Public Function IcomBCDByteLong(ByVal AFreq As Double, ByVal Cmd As Byte, ByVal CIVCode As Byte,
                                           Optional ByVal SubCmd As Byte = 0)
        'digits are reversed
        Dim Result As Object = ""
        Dim N As Long

        Dim F10 As Byte
        Dim F1M As Byte
        Dim F10M As Byte
        Dim F100M As Byte
        Dim F1G As Byte
        Dim F10G As Byte

        If AFreq < 100 Then Return Result

        ' Uses a Long, so AFreq * 1000 may exceed Integer range here.
        N = CLng(AFreq * 1000.0) \ 10

        Dim A, B, C, D, E, F As Integer

        ' Splits N into six pairs. For AFreq 10368100.5, N is 1036810050, giving A=1, B=3, C=68,
        ' D=10, E=5, F=0.
        A = CInt(N \ 1000000000)
        B = CInt((N - A * 1000000000) \ 10000000)
        C = CInt((N - A * 1000000000 - B * 10000000) \ 100000)
        D = CInt((N - A * 1000000000 - B * 10000000 - C * 100000) \ 1000)
        E = CInt((N - A * 1000000000 - B * 10000000 - C * 100000 - D * 1000) \ 10)
        ' As in IcomBCDString, F holds N's last digit shifted into the tens place. The pairs F
        ' through B match the five bytes IcomBCDByte would produce.
        F = CInt((N - A * 1000000000 - B * 10000000 - C * 100000 - D * 1000 - E * 10) * 10)

        F1G = CByte(16 * CShort(Mid(Format(A, "00"), 1, 1)) + CShort(Mid(Format(A, "00"), 2, 1)))
        F10G = CByte(16 * CShort(Mid(Format(B, "00"), 1, 1)) + CShort(Mid(Format(B, "00"), 2, 1)))
        F100M = CByte(16 * CShort(Mid(Format(C, "00"), 1, 1)) + CShort(Mid(Format(C, "00"), 2, 1)))
        F10M = CByte(16 * CShort(Mid(Format(D, "00"), 1, 1)) + CShort(Mid(Format(D, "00"), 2, 1)))
        F1M = CByte(16 * CShort(Mid(Format(E, "00"), 1, 1)) + CShort(Mid(Format(E, "00"), 2, 1)))
        F10 = CByte(16 * CShort(Mid(Format(F, "00"), 1, 1)) + CShort(Mid(Format(F, "00"), 2, 1)))

        ' The model decides the frame: the IC735 gets four data bytes and no SubCmd. The listed
        ' models get SubCmd and five bytes, and the IC905 adds a sixth byte for high frequencies.
        Select Case Port.RadioType
            Case kIC735

                Result = New Byte() {254, 254, CIVCode, 224, Cmd, F10, F1M, F10M, F100M, 253}

            Case kIC705, kIC7300, kIC7300MK2, kIC7600, kIC7800, kIC7610, kIC7760, kIC7850_51, kIC9700
                Result = New Byte() {254, 254, CIVCode, 224, Cmd, SubCmd, F10, F1M, F10M, F100M, F10G, 253}

            Case kIC905

                ' AFreq * 1000 at or above 6000000000 appends F1G. The 10368100.5 example does,
                ' ending its data as 00 05 10 68 03 01.
                If AFreq * 1000.0 < 6000000000 Then
                    Result = New Byte() {254, 254, CIVCode, 224, Cmd, SubCmd, F10, F1M, F10M, F100M, F10G, 253}
                Else
                    Result = New Byte() {254, 254, CIVCode, 224, Cmd, SubCmd, F10, F1M, F10M, F100M, F10G, F1G, 253}
                End If

            Case Else

                Result = New Byte() {254, 254, CIVCode, 224, Cmd, F10, F1M, F10M, F100M, F10G, 253}

        End Select

        Return Result

    End Function

    ''' <summary>
    ''' Same frame layout as IcomBCDByteLong but with an Integer N and five pairs, so AFreq * 1000
    ''' must fit an Integer.
    ''' </summary>
    Public Function IcomBCDByte(ByVal AFreq As Double, ByVal Cmd As Byte, ByVal CIVCode As Byte,
                                       Optional ByVal SubCmd As Byte = 0)
        'digits are reversed
        Dim Result As Object = ""
        Dim N As Integer

        Dim F1M As Byte
        Dim F10M As Byte
        Dim F100M As Byte
        Dim F1G As Byte
        Dim F10G As Byte

        If AFreq < 100 Then Return Result

        N = CInt(AFreq * 1000.0) \ 10
        Dim A As Integer = N \ 10000000
        Dim B As Integer = (N - A * 10000000) \ 100000
        Dim C As Integer = (N - A * 10000000 - B * 100000) \ 1000
        Dim D As Integer = (N - A * 10000000 - B * 100000 - C * 1000) \ 10
        Dim E As Integer = (N - A * 10000000 - B * 100000 - C * 1000 - D * 10) * 10
        F1G = CByte(16 * CShort(Mid(Format(A, "00"), 1, 1)) + CShort(Mid(Format(A, "00"), 2, 1)))
        F10G = CByte(16 * CShort(Mid(Format(B, "00"), 1, 1)) + CShort(Mid(Format(B, "00"), 2, 1)))
        F100M = CByte(16 * CShort(Mid(Format(C, "00"), 1, 1)) + CShort(Mid(Format(C, "00"), 2, 1)))
        F10M = CByte(16 * CShort(Mid(Format(D, "00"), 1, 1)) + CShort(Mid(Format(D, "00"), 2, 1)))
        F1M = CByte(16 * CShort(Mid(Format(E, "00"), 1, 1)) + CShort(Mid(Format(E, "00"), 2, 1)))
        ' Data is F1M first through F1G. The IC735 omits F1G; the listed models insert SubCmd
        ' after Cmd.
        Select Case Port.RadioType
            Case kIC735
                Result = New Byte() {254, 254, CIVCode, 224, Cmd, F1M, F10M, F100M, F10G, 253}
            Case kIC705, kIC7300, kIC7300MK2, kIC7600, kIC7800, kIC7610, kIC7760, kIC7850_51, kIC9700
                Result = New Byte() {254, 254, CIVCode, 224, Cmd, SubCmd, F1M, F10M, F100M, F10G, F1G, 253}
            Case Else
                Result = New Byte() {254, 254, CIVCode, 224, Cmd, F1M, F10M, F100M, F10G, F1G, 253}
        End Select

        Return Result

    End Function

    ''' <summary>
    ''' Builds a five-byte Yaesu clarifier command from an offset whose sign is kept apart from its
    ''' magnitude.
    ''' </summary>
    Public Function YaesuClarifierCmd(ByRef AFreq As Double)


        Dim R(4) As Byte
        ' The magnitude is scaled by 100 and rounded, so an AFreq of -1.25 gives II = 125.
        Dim II As Integer = CInt(Math.Abs(AFreq) * 100)

        ' The two low bytes come from BCDToByte applied to II with indexes 0 and 1.
        R(0) = BCDToByte(II, 0)
        R(1) = BCDToByte(II, 1)

        ' Only a strictly positive offset gets 0 here; zero and negative offsets both get &HFF.
        If AFreq > 0 Then
            R(2) = 0
        Else
            R(2) = &HFF
        End If

        R(3) = &HFF
        R(4) = &H9
        Return R

    End Function
    ''' <summary>
    ''' Makes this radio the active one through Station.SwapRadios, unless it already is active or
    ''' the guards below stop it.
    ''' </summary>
    Public Sub MakeActiveRadio()

        If (Not IsActive()) Then
            ' With a digital interface on this radio number and no macro clicked, the swap is
            ' blocked only by RTTY sending. Otherwise it falls through to the IsSending check.
            If (RadioNr = 1 AndAlso DigitalMMTYIo.DigitalInterface1 IsNot Nothing) OrElse
               (RadioNr = 2 AndAlso DigitalMMTYIo.DigitalInterface2 IsNot Nothing) Then
                If (Not DigitalMMTYIo.Macro1Clicked AndAlso Not DigitalMMTYIo.Macro2Clicked) Then
                    If (RTTYIsSending) Then
                        Return
                    End If
                    Station.SwapRadios()
                    Return
                End If
            End If

            If IsSending = False Then
                Station.SwapRadios()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Retunes to the next band up. The default step frequency is looked up in FreqMgr for the
    ''' contact mode, and that default is used when no entry is returned.
    ''' </summary>
    Public Sub BandUp(Optional ByRef MakeActive As Boolean = True)
        Dim BMF As BandModeFrequency = FreqMgr.BandModeFrequencyFor(DefaultFreqUp(Frequency, Mode),
                                                 ModeClass.ContactMode(RadioNr, -1))
        Dim F As Double
        If TypeName(BMF) = "Nothing" Then
            F = DefaultFreqUp(Frequency, Mode)
        Else
            F = BMF.Frequency
        End If

        ' Under SO2R, a band already held by OtherRadio is skipped: VFOAFrequency is written and
        ' BandUp calls itself again. It returns only from a pass whose band differs.
        If IsSO2R AndAlso BandFor(F) = BandFor(OtherRadio.Frequency) Then
            VFOAFrequency = MaxDouble(F, 1800)
            BandUp(MakeActive)
            Return
        End If

        ' Targets below 1800 go through MaxDouble with 1800 before being sent.
        SetFrequency(MaxDouble(F, 1800), False, False, False, True)
        ' The mode is changed only when a stored band-mode entry was found and MakeActive is set;
        ' the default frequency path keeps the current mode.
        If MakeActive AndAlso TypeName(BMF) <> "Nothing" Then
            SetMode(ModeClass.RadioMode(RadioNr, -1), True, True)
        End If
        If IsSplit Then
            SetSplit(False)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of BandUp using DefaultFreqDown, with the same SO2R skip and the same mode and split
    ''' handling.
    ''' </summary>
    Public Sub BandDown(Optional ByRef MakeActive As Boolean = True)
        Dim BMF As BandModeFrequency = FreqMgr.BandModeFrequencyFor(DefaultFreqDown(Frequency, Mode),
                                                 ModeClass.ContactMode(RadioNr, -1))
        Dim F As Double
        If TypeName(BMF) = "Nothing" Then
            F = DefaultFreqDown(Frequency, Mode)
        Else
            F = BMF.Frequency
        End If

        If IsSO2R AndAlso BandFor(F) = BandFor(OtherRadio.Frequency) Then
            VFOAFrequency = MaxDouble(F, 1800)
            BandDown(MakeActive)
            Return
        End If

        SetFrequency(MaxDouble(F, 1800), False, False, False, True)
        If MakeActive AndAlso TypeName(BMF) <> "Nothing" Then
            SetMode(ModeClass.RadioMode(RadioNr, -1), True, True)
        End If
        If IsSplit Then
            SetSplit(False)
        End If
    End Sub

    ''' <summary>
    ''' Builds a label from the interface type and radio number. A Flex6000 says Slice instead of
    ''' VFO or Radio, and any type not listed returns an empty string.
    ''' </summary>
    Public Function Description() As String
        Dim D As String = ""

        Dim RadioStr As String = "Radio "

        Select Case RadioInterfaceType
            Case RadioCodes.kNoRadio
                If RadioNr = 1 Then
                    If IsSO2R Then
                        D = "Manual " & RadioStr & "1"
                    Else
                        D = "Manual - VFO A"
                    End If
                Else
                    If IsSO2R Then
                        D = "Manual " & RadioStr & "2"
                    Else
                        D = "Manual - VFO B"
                    End If
                End If
            Case RadioCodes.kNormalRadio
                ' For example, a normal Flex6000 on radio number 2 gives name followed by " Slice
                ' 2".
                If Port.RadioType = kFlex6000 Then RadioStr = "Slice "
                If RadioNr = 1 Then
                    D = Me.name & " " & RadioStr & "1"
                Else
                    D = Me.name & " " & RadioStr & "2"
                End If
            Case RadioCodes.kRelayRadio
                RadioStr = " VFO A"
                If Port.RadioType = kFlex6000 Then RadioStr = " Slice 1"
                D = Me.name & RadioStr
            Case RadioCodes.kVFORadio
                RadioStr = " VFO B"
                If Port.RadioType = kFlex6000 Then RadioStr = " Slice 2"
                D = Me.name & RadioStr
        End Select

        Return D
    End Function

    ''' <summary>
    ''' Multi-line status text, each line ending in vbCrLf, combining the description with split and
    ''' VFO state.
    ''' </summary>
    Public Function StatusDescription() As String
        Dim R As String = "Radio # " & CStr(Me.RadioNr) & vbCrLf &
                      Me.Description() & vbCrLf &
                  "Split: " & CStr(Me.IsSplit) & vbCrLf &
                  "VFOA: " & CStr(Me.VFOAFrequency) & vbCrLf &
                  "VFOB: " & CStr(Me.VFOBFrequency) & vbCrLf &
                  "IsVFOA: " & CStr(Me.IsVFOA) & vbCrLf
        Return R
    End Function

    ''' <summary>
    ''' Called on each RadioTimer tick, and only normal and relay interfaces act. GetInformation
    ''' runs every tick; Icom radios with a CmdManager also get their command queue drained here.
    ''' </summary>
    Public Sub TimerPop()
        If RadioInterfaceType <> RadioCodes.kNormalRadio AndAlso
            RadioInterfaceType <> RadioCodes.kRelayRadio Then Return
        GetInformation()
        If IsIcom() AndAlso Not IsNothing(CmdManager) Then
            Dim NowTime As Long
            Dim cwK As CYRETECPort = CYRETECPorts.CWPortFor(RadioNr)
            ' Draining is skipped only when a CW port exists, the radio is in CW mode, IsSending
            ' is set, and either isRX is false or IsNoPollRadio is true.
            If IsNotObject(cwK) OrElse Not IsCWMode() OrElse ((Not IsSending OrElse isRX) AndAlso
                                                                  (Not IsSending OrElse Not IsNoPollRadio())) Then
                If TypeName(Port) <> "Nothing" AndAlso TypeName(Port.CYRETECCommPort) <> "Nothing" Then
                    If Port.CYRETECCommPort.PortOpen Then
                        NowTime = TimeGetTime()

                        ' Keeps at least OutputMinDelay between queue drains. With the last send
                        ' at 1000, a delay of 50 and a current time of 1030, it sleeps 20.
                        If NowTime < CLng(Me.IcomLastCmdSentTime + Me.OutputMinDelay) Then
                            CW.sSleep(Me.OutputMinDelay - (NowTime - Me.IcomLastCmdSentTime))
                        End If

                        ' The queue handles the open port. The send time is recorded afterwards,
                        ' so the next tick measures its gap from the end of this one.
                        CmdManager.TimerPop(Port.CYRETECCommPort)

                        Me.IcomLastCmdSentTime = TimeGetTime
                    End If

                    ' This interval adjustment runs whether or not the port was open, as long as
                    ' the port objects exist.
                    If CmdManager.IsIcomSetCmdOnStack Then
                        If RadioTimer.Interval <> Me.OutputMinDelay Then
                            RadioTimer.Interval = Me.OutputMinDelay
                        End If

                        ' This forces one extra fast tick. After the stack empties, ExtraFastTicks drops to 0
                        ' on the next tick, and only the tick after that restores IcomNormalTimer.
                        ExtraFastTicks = 1

                    Else
                        If Me.ExtraFastTicks = 0 Then
                            If RadioTimer.Interval <> Me.IcomNormalTimer Then RadioTimer.Interval = Me.IcomNormalTimer
                        Else
                            If Me.ExtraFastTicks > 0 Then Me.ExtraFastTicks -= 1S
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends QsyToSpot through InvokeIfRequired with the entry window of this radio number, passing
    ''' SO2VMakeActive unchanged.
    ''' </summary>
    Sub QsyMainReceiver(ByVal ps As PacketSpot, Optional ByVal SO2VMakeActive As Boolean = True)
        InvokeIfRequired(Station.EntryWindowFor(Me.RadioNr), Sub()
                                                                 Me.QsyToSpot(ps, SO2VMakeActive)
                                                             End Sub)
    End Sub
End Class
End Namespace
