' Turns serial input from the connected radio into complete replies, hands each reply to a
' model-specific interpreter, and queues the Icom VFO-switch commands used to read both VFOs of a
' single radio. OnComm runs on a port event and picks a receive routine from Port.RadioType. The
' K3, Kenwood and Flex routines buffer incoming data, cut out each reply ending in ';' and pass it
' to InterpretResponse. InterpretResponse dispatches again by radio type, then reports changed
' frequencies to FreqMgr and the band button tooltips. RxKenwoodComm and RxFlexComm share the
' commstring buffer, while RxK3Comm keeps its own static byte buffer.
Imports System.Data.SQLite
Imports System.IO.Ports
Imports System.Security.Cryptography

Imports System.Threading.Thread

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' Both station radios are flagged as on VFO A before the command is queued, so the flags
    ''' change even when CmdManager is Nothing and nothing reaches the radio.
    ''' </summary>
    Friend Sub SetIcomVFOA(ByRef RadioNr As Short)
        AlleRelCommon.Station.leftRadio.IsVFOA = True
        AlleRelCommon.Station.rightRadio.IsVFOA = True
        If Not IsNothing(CmdManager) Then
            CmdManager.Add(3, RadioCodes.sVFOARx(RadioNr), "")
        End If
    End Sub

    Public Sub GetIcomVFOBFreq()
        'This routine is used when we have just one radio, and in SO2V mode
        ' It switches the VFO to B, reads the frequency and mode, then sets it back to A

        If IsNothing(CmdManager) Then Exit Sub
        ' Without a command manager or an open port, no VFO swap is queued and the VFO flags stay
        ' as they were.
        If AlleRelCommon.IsNotObject(Port) Then Exit Sub
        If RadioCodes.IsIcomPollingRadio(RadioNr) Then Exit Sub

        ' On the IC-775 a split-on command is queued ahead of the VFO B select; GetIcomVFOAFreq
        ' queues the matching split-off after its own read.
        If Port.RadioType = kIC775 Then
            CmdManager.Add(5, RadioCodes.sSplitOn(RadioNr), "")
        End If
        IcomCnt = 0
        ' Polls are ignored for 100 TimeGetTime units from now, so the VFO change and info request
        ' are not interleaved with regular polling.
        IgnorePollsUntil = AlleRelCommon.TimeGetTime() + 100
        CmdManager.Add(3, RadioCodes.sVFOBRx(RadioNr), "")
        ' The flags are set as soon as the commands are queued, before the radio has answered, so
        ' the info reply that follows is read as VFO B data.
        AlleRelCommon.Station.leftRadio.IsVFOA = False
        AlleRelCommon.Station.rightRadio.IsVFOA = False
        ' The info request is queued after the VFO B select, so its reply describes VFO B.
        CmdManager.Add(36, RadioCodes.sGetInfo(RadioNr), "")
    End Sub

    Public Sub GetIcomVFOAFreq()
        'This routine is used when we have just one radio, and in SO2V mode
        ' It switches the VFO to A and reads the frequency and mode

        If IsNothing(CmdManager) Then Exit Sub
        If AlleRelCommon.IsNotObject(Port) Then Exit Sub
        If RadioCodes.IsIcomPollingRadio(RadioNr) Then Exit Sub
        IgnorePollsUntil = AlleRelCommon.TimeGetTime() + 100
        CmdManager.Add(3, RadioCodes.sVFOARx(RadioNr), "")
        AlleRelCommon.Station.leftRadio.IsVFOA = True
        AlleRelCommon.Station.rightRadio.IsVFOA = True
        CmdManager.Add(36, RadioCodes.sGetInfo(RadioNr), "")
        ' Split-off is queued last, after the info request, so the VFO A read is not held up by
        ' the split change.
        If Port.RadioType = kIC775 Then
            CmdManager.Add(5, RadioCodes.sSplitOff(RadioNr), "")
        End If
    End Sub

    Public Sub RaiseModeChange()
        If AlleRelCommon.IsSO1V Then
            ' The event is suppressed only when SO1V and the kVFORadio interface type hold
            ' together; every other combination raises ModeChange.
            If RadioInterfaceType = RadioCodes.kVFORadio Then ' Don't do anything if P3 or K3 in SO1V mode
                Exit Sub
            End If
        End If
        RaiseEvent ModeChange()
    End Sub

#Region "Rx Processing"

    Public Sub OnComm()
        Dim test As Short
        Try
            If IsNoRadio() Then Exit Sub

            'Did we get something ?
            test = Port.CYRETECCommPort.CommEvent()
            ' Only a CommEvent result of 2 leads to reading the port; any other value leaves
            ' incoming data for a later event.
            If test = 2 Then
                ' Select Case takes the first matching branch, so the K3 family is handled before
                ' the Kenwood range is checked. Radio types with no branch here are not read at
                ' all.
                Select Case Port.RadioType
                    Case kK3, kK4, kKX3
                        RxK3Comm()
                    ' This range branch relies on every Kenwood constant lying between kMinKenwood
                    ' and kMaxKenwood.
                    Case kMinKenwood To kMaxKenwood
                        RxKenwoodComm()
                    Case kFT80c
                        RxFt80cComm()
                    Case kFT757gxii
                        RxFt757GXIIComm()

                    ' The FT990 goes through RxFT8X7Comm, but kFT990_1p2 has its own receive
                    ' routine.
                    Case kFT100, kFT817, kFT847, kFT857, kFT897, kFT840, kFT890, kFT900, kFT920, kFT990
                        RxFT8X7Comm(False)

                    Case kFT990_1p2
                        RXFT990_1p2Comm(False)


                    Case kFT1000, kFT1000MP
                        RxFT1000Comm()
                    Case kFTDX9000, kFTDX5000, kFTDX3000, kFT2000, kFTDX1200, kFT950, kFT991, kFT991a, kFT891, kFT450, kFT710, kFTDX101D, kFTDX10, kFTX1
                        RxYaesu1Comm()

                    Case kMinIcom To kMaxIcom
                        RxIcomComm()
                    Case kOrion, kEagle
                        RxOrion()
                    Case kDx77
                        RxDx77()
                    Case kJupiter, kArgonaut, kOmniVII
                        RxJupiter()
                    Case kFlexRX2, kFlex, kFlex6000
                        RxFlexComm()
                    Case kRs2000
                        RxRsComm()
                    Case kHamlib
                        RxHamlibComm()

                End Select
                ' The SO1V warning fires at most once while VFOBWarning is set: it needs VFO B in
                ' use with split off.
                If AlleRelCommon.IsSO1V Then
                    If IsVFOA = False Then
                        If IsSplit = False Then
                            If VFOBWarning = False Then
                                AlleRelCommon.Station.EntryWindowFor(1).NIMBAppendTextInvoke("You should not use VFO B when configured for SO1V", AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
                                VFOBWarning = True
                            End If
                        End If
                    End If
                End If
                ' Once the radio is back on VFO A or split is on, the warning is cleared by
                ' appending empty text to entry window 1 and the latch is reset, so a later return
                ' to VFO B warns again.
                If VFOBWarning = True Then
                    If IsVFOA = True OrElse IsSplit = True Then
                        AlleRelCommon.Station.EntryWindowFor(1).NIMBAppendTextInvoke("", AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
                        VFOBWarning = False
                    End If
                End If
            End If
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' commbuffer holds a byte array when it comes from RxK3Comm and a String when it comes from
    ''' the Kenwood or Flex routines. Each interpreter receives it unchanged.
    ''' </summary>
    Public Sub InterpretResponse(ByRef commbuffer As Object)
        Try
            ' Static locals keep their value between calls on the same instance. They start at 0,
            ' so the first non-zero frequency counts as a change.
            Static lastVFOAFrequency As Double
            Static lastVFOBFrequency As Double
            Dim currentMode As String
            Select Case Port.RadioType
                Case kK3, kK4, kKX3
                    InterpretK3Response(commbuffer)

                Case kMinKenwood To kMaxKenwood
                    InterpretKenwoodResponse(commbuffer)
                Case kFT100
                    InterpretFT100Response(commbuffer)
                Case kFT450
                    InterpretFT450Response(commbuffer)
                Case kFT80c
                    InterpretFT80cResponse(commbuffer)
                Case kFT757gxii
                    InterpretFT757GXIIResponse(commbuffer)
                Case kFT847
                    InterpretFT847Response(commbuffer)
                Case kFT817, kFT857, kFT897
                    InterpretFT8X7Response(commbuffer)

                Case kFT840, kFT890, kFT900
                    InterpretFT8X0_900Response(commbuffer)

                Case kFT920
                    InterpretFT920Response(commbuffer)
                Case kFT990
                    InterpretFT990Response(commbuffer)
                Case kFT990_1p2
                    InterpretFT990_1p2Response(commbuffer)
                Case kFT991, kFT991a
                    InterpretFT991Response(commbuffer)

                Case kFTDX101D, kFTDX10, kFTX1
                    InterpretYaesu3Response(commbuffer)
                Case kFT710
                    InterpretYaesu4Response(commbuffer)
                Case kFT1000
                    InterpretFT1000Response(commbuffer)
                Case kFT1000MP
                    InterpretFT1000MPResponse(commbuffer)
                Case kFT891
                    InterpretFT891Response(commbuffer)
                Case kFTDX9000, kFTDX3000, kFTDX1200, kFT950
                    InterpretYaesu1Response(commbuffer)
                Case kFTDX5000, kFT2000
                    InterpretYaesu2Response(commbuffer)
                Case kMinIcom To kMaxIcom
                    InterpretIcomResponse(commbuffer)
                Case kEagle
                    InterpretEagleResponse(commbuffer)
                Case kOrion
                    InterpretOrionResponse(commbuffer)
                Case kJupiter, kOmniVII
                    InterpretJupiterResponse(commbuffer)
                Case kArgonaut
                    InterpretArgonautResponse(commbuffer)
                Case kDx77
                    InterpretDx77(commbuffer)
                Case kFlexRX2, kFlex, kFlex6000
                    InterpretFlexResponse(commbuffer)
                Case kRs2000
                    InterpretRSResponse(commbuffer)
                Case kHamlib
                    InterpretHamlibResponse(commbuffer)

            End Select
            ' The contact mode is read after the interpreter has run on the reply.
            currentMode = AlleRelCommon.ModeClass.ContactMode(RadioNr, -1)
            ' A normal radio records only while on VFO A and updates its own entry window. A relay
            ' radio records VFO A in window 1. A VFO radio records VFO B in window 2. For example,
            ' VFOAFrequency staying at 14025000 causes no call, while a move to 14030000 produces
            ' one AddReplace and one tooltip update.
            Select Case RadioInterfaceType
                Case RadioCodes.kNormalRadio
                    If IsVFOA Then
                        If lastVFOAFrequency <> VFOAFrequency Then
                            FreqMgr.AddReplace(currentMode, VFOAFrequency, "")
                            AlleRelCommon.Station.EntryWindowFor(RadioNr).SetBandButtonToolTips(False, VFOAFrequency, currentMode)
                            lastVFOAFrequency = VFOAFrequency
                        End If
                    End If
                Case RadioCodes.kRelayRadio
                    If lastVFOAFrequency <> VFOAFrequency Then
                        FreqMgr.AddReplace(currentMode, VFOAFrequency, "")
                        AlleRelCommon.Station.EntryWindowFor(1).SetBandButtonToolTips(False, VFOAFrequency, currentMode)
                        lastVFOAFrequency = VFOAFrequency
                    End If
                Case RadioCodes.kVFORadio
                    If lastVFOBFrequency <> VFOBFrequency Then
                        FreqMgr.AddReplace(currentMode, VFOBFrequency, "")
                        AlleRelCommon.Station.EntryWindowFor(2).SetBandButtonToolTips(False, VFOBFrequency, currentMode)
                        lastVFOBFrequency = VFOBFrequency
                    End If
            End Select

            'This code updates the right Radio in the station class
            'But it is only done in this manner for K3 radios
            'Other radios are different yet...
            If RadioInterfaceType = RadioCodes.kRelayRadio Then
                ' With a relay radio the same reply is also parsed by the right radio of the
                ' station.
                AlleRelCommon.Station.rightRadio.InterpretResponse(commbuffer)
            End If

            ' After each reply InitiateInterrupt is called for every radio type except Icom.
            If IsIcom() = False Then
                InitiateInterrupt()
            End If
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub RxK3Comm()
        ' The static buffer starts as a single zero byte, and that state counts as empty.
        Static commbuff(0) As Byte
        Dim data() As Byte = {0}
        Dim x As Integer

        Try
            If Port.CYRETECCommPort.InBufferCount > 0 Then
                data = Port.CYRETECCommPort.InpByte
                ' A one-byte buffer holding 0 is replaced rather than appended to, so a genuine
                ' lone zero byte would be dropped.
                If UBound(commbuff) = 0 Then
                    If commbuff(0) = 0 Then
                        commbuff = data
                    Else
                        commbuff = SharedCode.ConcatByte(commbuff, data)
                    End If
                Else
                    commbuff = SharedCode.ConcatByte(commbuff, data)
                End If
            End If

            ' With fewer than two bytes buffered no reply can be complete, so the routine waits
            ' for more input.
            If UBound(commbuff) < 1 Then
                Exit Sub
            End If

            ' The scan stops at the first ';' (byte 59), and the leading x + 1 bytes, which end at
            ' it, are interpreted.
            For x = 0 To UBound(commbuff)
                If commbuff(x) = 59 Then
                    data = SharedCode.LeftByte(commbuff, x + 1)
                    InterpretResponse(data)
                    Exit For
                End If
            Next


            ' After Exit For, x keeps the index of the match. Without a match it ends at UBound +
            ' 1, and the buffer is kept for the next event.
            If x > UBound(commbuff) Then
                Exit Sub
            Else
                If commbuff(x) <> 59 Then
                    Exit Sub
                End If
            End If

            ' UBound - x is the count of bytes after the terminator. For example, "FA1;FB" has
            ' UBound 5 and ';' at 3, so the 2 bytes "FB" remain.
            commbuff = SharedCode.RightByte(commbuff, UBound(commbuff) - x)
            ' The routine recurses only when another complete reply is already buffered, so a
            ' partial tail waits for more data.
            For x = 0 To UBound(commbuff)
                If commbuff(x) = 59 Then
                    RxK3Comm()
                    Exit For
                End If
            Next

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub


    Private Sub RxKenwoodComm()
        Dim pos As Integer
        ' InStr is 1-based, so pos is the length of the first reply including its ';'.
        commstring = commstring & Port.CYRETECCommPort.InpString
        pos = InStr(commstring, ";")
        If pos > 0 Then
            Dim reply As String = Left(commstring, pos)
            ' The tag comes from the start of the buffer, which is also the start of reply.
            Dim replyTag As String = Left(commstring, 2)

            ' Length checks count the tag and the ';'. For example, "FA00014025000;" is 2 + 11 + 1
            ' = 14 characters. Unknown tags and replies of the wrong length are dropped but still
            ' removed from the buffer.
            Select Case replyTag
                Case "IF"
                    If Len(reply) = 38 Then
                        InterpretResponse(reply)
                    End If
                Case "FA"
                    If Len(reply) = 14 Then
                        InterpretResponse(reply)
                    End If
                Case "FB"
                    If Len(reply) = 14 Then
                        InterpretResponse(reply)
                    End If

                ' The TS-890 AG reply is one character shorter than the AG reply of other Kenwood
                ' models.
                Case "AG"
                    Select Case Port.RadioType
                        Case kTS890
                            If Len(reply) = 6 Then
                                InterpretResponse(reply)
                            End If
                        Case Else
                            If Len(reply) = 7 Then
                                InterpretResponse(reply)
                            End If
                    End Select
                ' DA replies are interpreted only for the TS-590 and are discarded for other
                ' models.
                Case "DA"
                    If Len(reply) = 4 Then
                        If Port.RadioType = kTS590 Then
                            InterpretResponse(reply)
                        End If
                    End If
                Case "FR", "TB", "SB", "TR", "RT"
                    If Len(reply) = 4 Then
                        InterpretResponse(reply)
                    End If
                Case "OM"
                    If Len(reply) = 5 Then
                        InterpretResponse(reply)
                    End If
                Case "RF"
                    If Len(reply) = 8 Then
                        InterpretResponse(reply)
                    End If
            End Select
            ' Everything up to and including the first ';' is removed, and recursion handles any
            ' further complete replies from the same read.
            commstring = Mid(commstring, pos + 1)
            If InStr(commstring, ";") > 0 Then
                RxKenwoodComm()
            End If
        End If
    End Sub

    Private Sub RxFlexComm()
        Dim p As Short

        commstring = commstring & Port.CYRETECCommPort.InpString
        p = InStr(commstring, ";")
        If p > 0 Then
            Dim reply As String = Left(commstring, p)
            ' A lone "?;" is the radio's error reply. It is dropped without being interpreted, and
            ' any replies after it are still processed.
            If p = 2 And reply = "?;" Then
                commstring = Mid(commstring, p + 1)
                If InStr(commstring, ";") > 0 Then
                    RxFlexComm()
                End If
                Exit Sub
            End If
            ' Flex replies carry a four-character ZZ tag. For example, ZZFA is 4 tag + 11 digits +
            ' ';' = 16 characters.
            Select Case Left(commstring, 4)
                Case "ZZIF"
                    If Len(reply) = 41 Then
                        InterpretResponse(reply)
                    End If
                Case "ZZFA", "ZZFB"
                    If Len(reply) = 16 Then
                        InterpretResponse(reply)
                    End If
                Case "ZZRG"
                    If Len(reply) = 11 Then
                        InterpretResponse(reply)
                    End If
                Case "ZZAG", "ZZMG"
                    If Len(reply) = 8 Then
                        InterpretResponse(reply)
                    End If
                Case "ZZMD", "ZZME"
                    If Len(reply) = 7 Then
                        InterpretResponse(reply)
                    End If
                Case "ZZDE", "ZZMU", "ZZSY", "ZZRS", "ZZSW", "ZZMB", "ZZXS", "ZZRT", "ZZDX"
                    If Len(reply) = 6 Then
                        InterpretResponse(reply)
                    End If
                Case "?;?;"
                    commstring = Mid(commstring, p + 1)
                    Exit Sub
            End Select
            ' As in the Kenwood routine, the consumed reply is removed even when it was not
            ' interpreted.
            commstring = Mid(commstring, p + 1)
            If InStr(commstring, ";") > 0 Then
                RxFlexComm()
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
