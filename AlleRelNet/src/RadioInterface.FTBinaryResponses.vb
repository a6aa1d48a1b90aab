' Decodes binary status replies from several transceiver families into the shared radio state,
' paces and routes outgoing commands, and drives the periodic polling cycle. Each
' Interpret…Response method takes a raw byte buffer and updates IsVFOA, IsSplit, the RIT fields,
' VFOAFrequency, VFOBFrequency and Mode, then raises a mode change only when Mode differs from its
' value on entry. Output is the single gate for commands: it checks the port, enforces
' OutputMinDelay against LastOutput, and hands off to SendOutput, which writes to either the TCP
' link or the serial port. GetInformation runs on each timer tick, checks the response timeouts
' through KillTheRadio and then issues the poll for the configured radio type. Several send
' helpers rewrite OutputMinDelay after a send, so the pause they choose applies before the next
' command.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' Builds a signed value from single characters of aString: character 3 supplies the thousands
    ''' digit, 4 the hundreds, 1 the tens and 2 the units, and a "1" in character 6 makes the value
    ''' negative. The result is that count divided by 1000. Example: "523101" gives
    ''' 3*1000+1*100+5*10+2 = 3152, negated to -3152, returning -3.152. Val turns a missing or
    ''' non-digit character into 0.
    ''' </summary>
    Function DecodeIcomRitFreq(aString As String) As Double
        Dim sign As String
        Dim ritHz As Integer

        Dim r10 As Integer
        Dim r1 As Integer
        Dim r1000 As Integer
        DecodeIcomRitFreq = 0

        r10 = Val(Mid(aString, 2, 1))
        r1 = Val(Mid(aString, 1, 1))
        r1000 = Val(Mid(aString, 4, 1))
        ritHz = Val(Mid(aString, 3, 1))
        ritHz = ritHz * 1000 + r1000 * 100 + r1 * 10 + r10
        sign = Mid(aString, 6, 1)
        If sign = "1" Then
            ritHz = -1 * ritHz
        End If
        DecodeIcomRitFreq = ritHz / 1000

    End Function

    Sub InterpretFT100Response(ByRef Buffer As Object)
        Dim RXBuffer() As Byte
        Dim freq As Double
        Dim vfo2Freq As Double
        Dim aStatus As Boolean
        Dim varMode As String
        Dim lastmode As String
        Dim VFOBMode As String

        varMode = ""
        VFOBMode = ""
        lastmode = Mode
        Try

            ' While the time is before IgnorePollsUntil, the whole reply is discarded and no state
            ' is touched.
            If AlleRelCommon.TimeGetTime() < IgnorePollsUntil Then Exit Sub

            RXBuffer = Buffer
            ' Bytes 9..12 form a 32-bit big-endian count that is scaled by 1.25/1000. Example: 00
            ' 00 2B F2 is 11250, and 11250*1.25/1000 = 14.0625.
            freq = (CDbl(RXBuffer(9)) * 2 ^ 24 + (CDbl(RXBuffer(10)) * 2 ^ 16) + CDbl(RXBuffer(11)) * 2 ^ 8 + CDbl(RXBuffer(12))) * 1.25 / 1000

            ' Both confirmation checks run before any field is written, so a rejected frequency
            ' leaves the previous VFO, split and mode state unchanged.
            If Not IsConfirmedVFOAFrequency(freq) Then Exit Sub

            ' Bytes 25..28 hold the second frequency record, in the same layout and scale as bytes
            ' 9..12.
            vfo2Freq = (CDbl(RXBuffer(25)) * 2 ^ 24 + (CDbl(RXBuffer(26)) * 2 ^ 16) + CDbl(RXBuffer(27)) * 2 ^ 8 + CDbl(RXBuffer(28))) * 1.25 / 1000

            If Not IsConfirmedVFOBFrequency(vfo2Freq) Then Exit Sub

            ' A set bit &H4 in byte 1 means the second VFO is active.
            aStatus = (RXBuffer(1) And &H4) <> 0
            IsVFOA = Not aStatus

            IsSplit = (RXBuffer(0) And 1) <> 0
            If RadioInterfaceType = RadioCodes.kRelayRadio Then
                ' A relay interface copies the split flag to its partner interface so that both
                ' report the same split state.
                OtherRadio().IsSplit = IsSplit
            End If
            IsRITOn = False
            IsXITOn = False
            RITFrequency = 0.0

            ' Only the low three bits are used. All eight values are listed, so varMode and
            ' VFOBMode are always set.
            Select Case RXBuffer(13) And &H7
                Case 0
                    varMode = "LSB"
                Case 1
                    varMode = "USB"
                Case 2
                    varMode = "CW"
                Case 3
                    varMode = "CW-R"
                Case 4
                    varMode = "AM"
                Case 5
                    varMode = "AFSK"
                Case 6
                    varMode = "FM"
                Case 7
                    varMode = "W-FM"
            End Select

            Select Case RXBuffer(29) And &H7
                Case 0
                    VFOBMode = "LSB"
                Case 1
                    VFOBMode = "USB"
                Case 2
                    VFOBMode = "CW"
                Case 3
                    VFOBMode = "CW-R"
                Case 4
                    VFOBMode = "AM"
                Case 5
                    VFOBMode = "AFSK"
                Case 6
                    VFOBMode = "FM"
                Case 7
                    VFOBMode = "W-FM"
            End Select

            ' The record from bytes 9..12 belongs to whichever VFO is active. The main interface
            ' takes the mode that pairs with the record placed in VFOAFrequency. A kVFORadio
            ' interface takes the other record's mode, whose frequency lands in VFOBFrequency.
            If IsVFOA Then
                VFOAFrequency = freq + TrvrOffset + DigiOffset
                ' Calling IsRadioTimeout with False resets this radio's no-response timer, because
                ' a valid reply has arrived.
                IsRadioTimeout(RadioNr, False, False)
                VFOBFrequency = vfo2Freq + TrvrOffset + DigiOffset
                If Not RadioInterfaceType = RadioCodes.kVFORadio Then
                    Mode = varMode
                    If lastmode <> Mode Then RaiseModeChange()

                Else
                    Mode = VFOBMode
                    If lastmode <> Mode Then RaiseModeChange()

                End If

            Else
                VFOAFrequency = vfo2Freq + TrvrOffset + DigiOffset
                IsRadioTimeout(RadioNr, False, False)
                VFOBFrequency = freq + TrvrOffset + DigiOffset
                If Not RadioInterfaceType = RadioCodes.kVFORadio Then

                    Mode = VFOBMode
                    If lastmode <> Mode Then RaiseModeChange()

                Else
                    Mode = varMode
                    If lastmode <> Mode Then RaiseModeChange()

                End If

            End If

            So2vVfoCheck()

            Exit Sub

        Catch ex As Exception
            ' The failing buffer is logged through FormatString so the bad reply can be inspected
            ' afterward.
            LogError("InterpretFT100Response - ErrRtn: " & FormatString(Buffer), "", False)
            HandleCatError(ex)
        End Try
    End Sub

    Sub InterpretFT80cResponse(ByRef Buffer As Object)
        '0000   19 82 00 61 80 80 00 00 00 00 05 23 63 00 00 00
        '0010   63 00 00 00 0C 00 00 0C EF FF 00 23 63 9E B5 89

        'This message is completely different than the FT900/990
        '30 00 00 00 00 00 04 12 96 00 00 00 96 00 00 04
        '00 00 11 27 10 40 00 79 06 64 EF 48 42 00 00 00

        Dim tBuf() As Byte
        Dim aStatus As Boolean
        Dim tVFOA As Double
        Dim tVFOB As Double
        Dim aMode As String
        Dim lastMode As String

        lastMode = Mode
        aMode = ""

        Try

            tBuf = Buffer
            Dim tmpFreq As Double
            Dim c1, c2, c3, c4 As Integer
            Dim delta As Short = 0

            ' delta is always 0 here; it only shifts every byte index by the same amount.
            aStatus = (tBuf(0 + delta) And &H8) <> 0
            IsVFOA = Not aStatus

            IsSplit = (tBuf(0 + delta) And &H2) <> 0

            ' Unlike the other parsers, this one leaves RITFrequency and IsXITOn as they were.
            IsRITOn = False

            c1 = tBuf(9 + delta)
            c2 = tBuf(10 + delta)
            c3 = tBuf(11 + delta)
            c4 = tBuf(12 + delta)

            ' The text of the four bytes is joined and treated as a decimal number, then divided
            ' by 1000. Only results strictly between 100 and 35000 are kept. Otherwise tVFOA stays
            ' 0, and VFOAFrequency ends up holding only the offsets.
            If IsNumeric(HexOf(c1) + HexOf(c2) + HexOf(c3) + HexOf(c4)) Then
                tmpFreq = (HexOf(c1) + HexOf(c2) + HexOf(c3) + HexOf(c4)) / 1000
                If tmpFreq > 100 And tmpFreq < 35000 Then tVFOA = tmpFreq
            Else
                ShowStatus("FT-80C VFOA polling data invalid!!", True, False, 1, False)
            End If

            c1 = tBuf(17 + delta)
            c2 = tBuf(18 + delta)
            c3 = tBuf(19 + delta)
            c4 = tBuf(20 + delta)

            If IsNumeric(HexOf(c1) + HexOf(c2) + HexOf(c3) + HexOf(c4)) Then
                tmpFreq = (HexOf(c1) + HexOf(c2) + HexOf(c3) + HexOf(c4)) / 1000
                If tmpFreq > 100 And tmpFreq < 35000 Then tVFOB = tmpFreq
            Else
                ShowStatus("FT-80C VFOB polling data invalid!!", True, False, 1, False)
            End If

            ' The mode bits are one-hot. Any other value, including 0 or a combination of bits,
            ' leaves aMode empty, so Mode becomes "".
            Select Case tBuf(24 + delta) And &H1F
                Case 1
                    aMode = "FM"
                Case 2
                    aMode = "AM"
                Case 4
                    aMode = "CW"
                Case 8
                    aMode = "USB"
                Case 16
                    aMode = "LSB"
            End Select

            VFOAFrequency = tVFOA + TrvrOffset + DigiOffset
            VFOBFrequency = tVFOB + TrvrOffset + DigiOffset
            Mode = aMode

            ' Mode is already aMode, so the kVFORadio branch does not change the result.
            If RadioInterfaceType = RadioCodes.kVFORadio AndAlso Not IsVFOA Then

                Mode = aMode

            End If

            So2vVfoCheck()

            ' The mode-change check runs after So2vVfoCheck, so that check sees the new Mode
            ' before listeners are notified.
            If lastMode <> Mode Then RaiseModeChange()
        Catch ex As Exception
            LogError("InterpretFT80cResponse - ErrRtn: " & FormatString(Buffer), "", False)
            HandleCatError(ex)

        End Try
    End Sub

    Sub InterpretFT757GXIIResponse(ByRef Buffer As Object)

        '0000   77 77 88 8B BB 00 00 00 01 00 00 90 00 08 00 56
        '0010   80 12 01 A0 05 70 00 00

        Dim tBuf() As Byte
        Dim aStatus As Boolean
        Dim tVFOA As Double
        Dim tVFOB As Double
        Dim aMode As String
        Dim bMode As String
        Dim tRIT As Integer
        Dim lastMode As String

        lastMode = Mode
        aMode = ""
        bMode = ""

        Try

            tBuf = Buffer

            aStatus = (tBuf(0) And &H8) <> 0
            IsVFOA = Not aStatus

            ' Byte 0 carries three flags: &H8 selects the second VFO, &H2 means split and &H4
            ' means RIT is on.
            IsSplit = (tBuf(0) And &H2) <> 0

            IsRITOn = (tBuf(0) And &H4) <> 0

            Dim c1, c2, c3, c4 As Integer
            Dim tmpFreq As Double

            c1 = tBuf(10)
            c2 = tBuf(11)
            c3 = tBuf(12)
            c4 = tBuf(13)

            ' The bytes are joined in reverse order (13, 12, 11, 10), so the lowest-addressed byte
            ' supplies the least significant digits. The result is divided by 100.
            If IsNumeric(HexOf(c4) + HexOf(c3) + HexOf(c2) + HexOf(c1)) Then
                tmpFreq = (HexOf(c4) + HexOf(c3) + HexOf(c2) + HexOf(c1)) / 100
            Else
                ShowStatus("FT-757 VFOA polling data invalid!!", True, False, 1, False)
            End If

            ' If the VFOA text is not numeric, tmpFreq keeps its previous value here. The
            ' 100..35000 window then decides whether tVFOA is set.
            If tmpFreq > 100 And tmpFreq < 35000 Then tVFOA = tmpFreq
            c1 = tBuf(15)
            c2 = tBuf(16)
            c3 = tBuf(17)
            c4 = tBuf(18)

            If IsNumeric(HexOf(c4) + HexOf(c3) + HexOf(c2) + HexOf(c1)) Then
                tmpFreq = (HexOf(c4) + HexOf(c3) + HexOf(c2) + HexOf(c1)) / 100
            Else
                ShowStatus("FT-757 VFOB polling data invalid!!", True, False, 1, False)
                tmpFreq = 0
            End If

            If tmpFreq > 100 And tmpFreq < 35000 Then tVFOB = tmpFreq

            ' Values 2 and 3 both give "CW". Values 6 and 7 leave the mode empty.
            Select Case tBuf(14) And &H7
                Case 0
                    aMode = "LSB"
                Case 1
                    aMode = "USB"
                Case 2
                    aMode = "CW"
                Case 3
                    aMode = "CW"
                Case 4
                    aMode = "AM"
                Case 5
                    aMode = "FM"
            End Select

            Select Case tBuf(19) And &H7
                Case 0
                    bMode = "LSB"
                Case 1
                    bMode = "USB"
                Case 2
                    bMode = "CW"
                Case 3
                    bMode = "CW"
                Case 4
                    bMode = "AM"
                Case 5
                    bMode = "FM"
            End Select

            c1 = tBuf(20)
            c2 = tBuf(21)
            c3 = tBuf(22)
            c4 = tBuf(23)

            If IsNumeric(HexOf(c4) + HexOf(c3) + HexOf(c2) + HexOf(c1)) Then
                ' The RIT bytes use the same reversed order. The quotient is stored in an Integer,
                ' so fractions are rounded away. RITFrequency is the active VFO's frequency minus
                ' this amount, and it is forced to 0 when the RIT flag is off.
                tRIT = CInt(HexOf(c4) + HexOf(c3) + HexOf(c2) + HexOf(c1)) / 100
                If IsVFOA Then
                    RITFrequency = tVFOA - tRIT
                Else
                    RITFrequency = tVFOB - tRIT
                End If
                If Not IsRITOn Then
                    RITFrequency = 0
                End If
            Else
                ShowStatus("FT-757 RIT polling data invalid!!", True, False, 1, False)
                RITFrequency = 0
            End If

            VFOAFrequency = tVFOA + TrvrOffset + DigiOffset
            VFOBFrequency = tVFOB + TrvrOffset + DigiOffset

            Mode = aMode
            ' Only a kVFORadio interface that is on the second VFO reports that VFO's mode.
            If RadioInterfaceType = RadioCodes.kVFORadio AndAlso Not IsVFOA Then

                Mode = bMode

            End If

            If lastMode <> Mode Then RaiseModeChange()

            So2vVfoCheck()

        Catch ex As Exception
            LogError("InterpretFT757GXIIResponse - ErrRtn: " & FormatString(Buffer), "", False)
            HandleCatError(ex)

        End Try
    End Sub

    Sub InterpretFT8X7Response(ByRef Buffer As Object)
        Dim tmpFreq As String = ""
        Dim tmpByte As String
        Dim cnt As Int16
        Dim tBuf() As Byte
        Dim lastMode As String

        lastMode = Mode

        Try
            tBuf = Buffer

            ' This reply has no RIT, XIT or VFO-select data, so those fields are reset and VFO A
            ' is assumed to be active.
            IsRITOn = False
            IsXITOn = False
            RITFrequency = 0
            IsVFOA = True

            'added tospli 6/7/09;
            IsSplit = (tBuf(5) And &H80) <> 0

            ' Bytes 0..3 are joined as hex text, and every byte after the first is padded to two
            ' digits. Example: 01 42 50 00 gives "1"+"42"+"50"+"00" = "1425000", and dividing by
            ' 100 gives 14250.
            For cnt = 0 To 3
                tmpByte = Hex(tBuf(cnt))
                If Len(tmpByte) = 1 And cnt <> 0 Then
                    tmpByte = "0" & tmpByte
                End If
                tmpFreq = tmpFreq + tmpByte
            Next

            ' Hex text containing A-F fails IsNumeric, and the reply is then dropped before any
            ' frequency or mode update.
            If Not IsNumeric(tmpFreq) Then Exit Sub

            Dim ftmp As Double
            ftmp = CDbl(tmpFreq) / 100
            If IsConfirmedVFOAFrequency(ftmp) Then
                VFOAFrequency = CDbl(tmpFreq) / 100 + TrvrOffset + DigiOffset
                IsRadioTimeout(RadioNr, False, False)
                ' VFO B is seeded from VFO A only when split is off and VFO B has never been set.
                ' After that, later replies do not change it.
                If Not IsSplit And VFOBFrequency = 0 Then VFOBFrequency = VFOAFrequency
            End If

            ' Values with bit &H80 set map to the same mode as the base value. Any unlisted code
            ' leaves Mode unchanged.
            Select Case tBuf(4)
                Case 0
                    Mode = "LSB"
                Case 1
                    Mode = "USB"
                Case 2, 130 '??? 9/29/08
                    Mode = "CW"
                Case 3, 131 '??? 9/29/08
                    Mode = "CW-R"
                Case 4
                    Mode = "AM"
                Case 6, 8, 134, 136 '??? 9/29/08
                    Mode = "FM"
                Case 10, 138
                    Mode = "AFSK"
                Case 12, 140
                    Mode = "PKT"
            End Select

            If lastMode <> Mode Then RaiseModeChange()

        Catch ex As Exception
            LogError("InterpretFT8X7Response - ErrRtn: " & FormatString(Buffer), "", False)
            HandleCatError(ex)

        End Try
    End Sub

    Sub InterpretFT847Response(ByRef Buffer As Object)
        Dim tmpFreq As String = ""
        Dim tmpByte As String
        Dim cnt As Int16
        Dim tBuf() As Byte
        Dim lastMode As String

        lastMode = Mode
        Try

            tBuf = Buffer

            IsRITOn = False
            IsXITOn = False
            RITFrequency = 0

            ' The mode is decoded and announced before the frequency is validated, so a mode
            ' change is applied even when the frequency text is later rejected.
            Select Case tBuf(4)
                Case 0
                    Mode = "LSB"
                Case 1
                    Mode = "USB"
                Case 2, 130
                    Mode = "CW"
                Case 3, 131
                    Mode = "CW-R"
                Case 4, 132
                    Mode = "AM"
                Case 8, 136
                    Mode = "FM"
            End Select

            If lastMode <> Mode Then RaiseModeChange()

            For cnt = 0 To 3
                tmpByte = Hex(tBuf(cnt))
                If Len(tmpByte) = 1 And cnt <> 0 Then
                    tmpByte = "0" & tmpByte
                End If
                tmpFreq = tmpFreq + tmpByte
            Next

            If Not IsNumeric(tmpFreq) Then Exit Sub

            Dim ftmp As Double

            ftmp = CDbl(tmpFreq) / 100
            If IsConfirmedVFOAFrequency(ftmp) Then
                IsRadioTimeout(RadioNr, False, False)
                VFOAFrequency = CDbl(tmpFreq) / 100 + TrvrOffset + DigiOffset
                ' The reply carries a single frequency, so both VFOs are given the same value.
                VFOBFrequency = CDbl(tmpFreq) / 100 + TrvrOffset + DigiOffset
            End If

        Catch ex As Exception
            LogError("InterpretFT847Response - ErrRtn: " & FormatString(Buffer), "", False)
            HandleCatError(ex)

        End Try

    End Sub

#Region "Output to TRX"

    Sub Output(aRadioCmd As Object)

        ' These Static locals belong to each instance and keep their values between calls.
        ' catSplitParsePending remembers whether the previous command contained "*KV".
        Static ThisTimeGetTime As Long
        Static catSplitParsePending As Boolean
        Dim radiocmd(0) As Byte
        Dim Index As Short
        Dim Count As Short

        Try
            ' A kVFORadio interface has no port of its own, so every command is passed to its
            ' partner interface.
            If RadioInterfaceType = RadioCodes.kVFORadio Then

                OtherRadio().Output(aRadioCmd)
                Exit Sub

            End If

            If Not IsRadioCode(aRadioCmd) Then Exit Sub
            If TypeName(Port) = "Nothing" Then Exit Sub 'Just leave
            If Not Port.CYRETECCommPort.PortOpen Then Exit Sub 'Just leave

            Select Case Port.RadioType
                Case kOrion
                    ' With hardware handshaking on, the command is dropped and a status message is
                    ' shown if CTS is not asserted.
                    If Port.CYRETECCommPort.Handshaking Then
                        If Not Port.CYRETECCommPort.CTSHolding Then
                            ShowStatus("Hardware flow control, COM port CTS is False", True, False, 1, False)
                            Exit Sub
                        End If
                    End If

                    ' After a command containing "*KV", the next command containing "*" is sent
                    ' with "?AF" and a carriage return in front of it.
                    If catSplitParsePending AndAlso InStr(aRadioCmd, "*", CompareMethod.Binary) > 0 Then
                        aRadioCmd = "?AF" & vbCr & aRadioCmd
                    End If
                    If InStr(aRadioCmd, "*KV", CompareMethod.Binary) > 0 Then
                        catSplitParsePending = True
                    Else
                        catSplitParsePending = False
                    End If
            End Select

            ThisTimeGetTime = TimeGetTime()
            ' Sleeps for whatever is left of the minimum gap since the last send. Example:
            ' LastOutput 1000, OutputMinDelay 80, now 1050 gives a 30 ms sleep. If the clock reads
            ' earlier than LastOutput, the sleep is skipped.
            If ThisTimeGetTime < LastOutput + OutputMinDelay Then
                If ThisTimeGetTime >= LastOutput Then
                    sSleep(OutputMinDelay - (ThisTimeGetTime - LastOutput))
                End If
            End If

            ' This delay is chosen after the wait above, so it paces the next command, not this
            ' one.
            Select Case Port.RadioType
                Case kEagle
                    If Left(aRadioCmd, 1) = "*" Then
                        OutputMinDelay = 200
                    Else
                        OutputMinDelay = 80
                    End If
            End Select

            If TypeName(aRadioCmd) <> "String" Then
                ' Byte commands for radios where IsIcom() is true use their own timestamp,
                ' IcomLastCmdSentTime, so they are also paced against the previous command of that
                ' kind.
                If IsIcom() Then
                    If TimeGetTime() < (IcomLastCmdSentTime + OutputMinDelay) Then
                        sSleep(OutputMinDelay - (TimeGetTime() - IcomLastCmdSentTime))
                    End If
                    radiocmd = aRadioCmd
                    SendOutput(radiocmd)
                    IcomLastCmdSentTime = TimeGetTime()
                Else
                    Select Case Port.RadioType
                        Case kFT1000
                            ParseFT1000Output(aRadioCmd)

                        Case Else

                            ' Other byte commands are copied element by element into a fresh Byte
                            ' array before sending. The zero count is not used afterward.
                            ReDim radiocmd(UBound(aRadioCmd))
                            Count = 0
                            For Index = 0 To UBound(aRadioCmd)
                                If aRadioCmd(Index) = 0 Then Count += 1
                                radiocmd(Index) = aRadioCmd(Index)
                            Next
                            SendOutput(radiocmd)
                    End Select

                End If
            Else

                Select Case Port.RadioType
                    Case kFTX1
                        FTX1Output(aRadioCmd)

                    Case kFTDX9000
                        FTDX9000Output(aRadioCmd)

                    Case Else

                        SendOutput(aRadioCmd)
                End Select
            End If
            ' LastOutput is set after the write, so the next call measures its gap from the end of
            ' this send.
            LastOutput = TimeGetTime()

        Catch ex As Exception
            LogError(ex.ToString, "", False)
        End Try
    End Sub

    Public Sub SendOutput(aRadioCmd As Object)

        ' A port number of 1000 or above selects the TCP link instead of the serial port.
        If Port.ComPortNum >= 1000 Then
            tcpRadio.TCPOutput(aRadioCmd)
        Else
            Port.CYRETECCommPort.Output = aRadioCmd
        End If
    End Sub

    Public Sub FTX1Output(aString As String)
        Dim Command() As String
        Dim index As Int16
        Dim Delim As String

        Delim = ";"
        ' Split produces a trailing element after the last ";", and the loop stops before it, so
        ' text after the last delimiter is not sent. Example: "FA014250000;MD03;" is sent as
        ' "FA014250000;" then "MD03;", each preceded by a sleep.
        Command = Split(aString, Delim)
        For index = 0 To UBound(Command) - 1
            sSleep(OutputMinDelay)
            SendOutput(Command(index) & Delim)
        Next

    End Sub

    Public Sub FTDX9000Output(aString As String)
        Dim Command As String

        ' The command is sent first. Its two-letter prefix then sets OutputMinDelay, which Output
        ' applies before the next command.
        SendOutput(aString)
        Command = Left(aString, 2)
        Select Case Command
            Case "IF", "OF"
                OutputMinDelay = 150
            Case "FR"
                OutputMinDelay = 300
            Case "FT"
                OutputMinDelay = 300
            Case "FA"
                ' The band comparison uses the stored VFOAFrequency, not the frequency in the
                ' command. It stretches the delay to 1000 ms when the band has changed since the
                ' last "FA", and records the current band for the next comparison.
                If VFOALastBand <> BandFor(VFOAFrequency) Then
                    'We just switched bands, so need to give time for the TRX to switch the TX/RX filter
                    OutputMinDelay = 1000
                Else
                    OutputMinDelay = 200
                End If
                VFOALastBand = BandFor(VFOAFrequency)
            Case "FB"
                If VFOBLastBand <> BandFor(VFOBFrequency) Then
                    'We just switched bands, so need to give time for the TRX to switch the TX/RX filter
                    OutputMinDelay = 1000
                Else
                    OutputMinDelay = 200
                End If
                VFOBLastBand = BandFor(VFOBFrequency)
            Case Else
                OutputMinDelay = 100
        End Select

    End Sub

#End Region

#Region "Timer Events"
    Function IsNoPollRadio() As Boolean

        ' Returns True only for kFT1000 and kFT2000. GetInformation then skips polling while CW is
        ' being sent.
        Select Case Port.RadioType
            Case kFT1000, kFT2000
                IsNoPollRadio = True
            Case Else
                IsNoPollRadio = False
        End Select

    End Function

    Sub GetInformation()
        Dim RadioResponse As Integer
        Dim thistime As Long

        thistime = TimeGetTime()

        Try
            If IsNotObject(Port) Then Exit Sub

            ' While sending, not receiving, a configuration or message form is open, or
            ' mouse-wheel tuning is in progress, the timeout timer is reset so these periods never
            ' count as silence.
            If IsSending OrElse Not isRX OrElse IsLoaded("Configurer") OrElse IsLoaded("MsgForm") OrElse MouseWheelTuning > thistime Then
                IsRadioTimeout(RadioNr, False, False)
                LastResponse = thistime
            Else
                'Check if a Radio is timed out.  Timeouts are set in generalsetup.
                If IsResetRadios Then
                    SuspendRadioTimeout()
                End If

                If RadioInterfaceType <> RadioCodes.kVFORadio And RadioInterfaceType <> RadioCodes.kNoRadio Then
                    If RadioNr = 1 Then
                        ' Timeouts are configured in seconds and converted to milliseconds. A
                        ' value of 0 disables the check. Because AndAlso short-circuits,
                        ' KillTheRadio runs only when the limit is exceeded, and polling stops
                        ' only if it returns True.
                        RadioResponse = Transceiver1Timeout * 1000
                        If IsRadioTimeout(RadioNr, True, False) > RadioResponse AndAlso RadioResponse > 0 AndAlso KillTheRadio() Then Exit Sub
                    End If

                    ' Radio 2 is checked only for a kNormalRadio interface.
                    If RadioNr = 2 And RadioInterfaceType = RadioCodes.kNormalRadio Then
                        RadioResponse = Transceiver2Timeout * 1000
                        If IsRadioTimeout(RadioNr, True, False) > RadioResponse AndAlso RadioResponse > 0 AndAlso KillTheRadio() Then Exit Sub
                    End If
                End If
            End If

            Dim CWPort As CYRETECPort
            CWPort = CYRETECPorts.CWPortFor(RadioNr)
            If Not IsNotObject(CWPort) Then
                If Not QUANETIX_special Then
                    If IsCWMode() Then
                        ' In CW mode with a CW port, polling pauses while sending if the radio is
                        ' not receiving, or if it is a no-poll type.
                        If (IsSending AndAlso Not isRX) OrElse (IsSending AndAlso IsNoPollRadio()) Then Exit Sub
                    End If
                End If
            End If

            ' This is a one-shot request: the receive frequency is re-sent once from
            ' SplitFrequency, and then the flag is cleared.
            If ResetRxFreq = True Then
                SetFrequency(SplitFrequency(), False, True, False, True)
                ResetRxFreq = Not ResetRxFreq
            End If

            Select Case Port.RadioType
                Case kMinIcom To kMaxIcom

                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If
                    If IsIcomPollingRadio(RadioNr) Then
                        IcomGetInformationPollingRadio()
                    Else
                        IcomGetInformation()
                    End If

                Case kFT840, kFT890, kFT900, kFT920, kFT990

                    FT840_990GetInformation(False, False)

                Case kFT990_1p2

                    FT840_990GetInformation(False, True)

                Case kFT710
                    ParseB4Output(sGetInfo(RadioNr), ";")

                Case kFTDX9000

                    ParseGetInformation()

                Case kKenwoodSlow
                    ParseB4Output(sGetInfo(RadioNr), ";")

                Case kHamlib
                    ParseB4Output(sGetInfo(RadioNr), vbLf)

                Case kArgonaut, kDx77, kEagle, kJupiter, kOmniVII, kOrion
                    TentecGetInformation()

                Case kFTX1
                    ParseB4Output(sGetInfo(RadioNr), ";")

                ' Any other radio type gets its poll command from sGetInfo and sends it through
                ' Output, with normal pacing.
                Case Else

                    Output(sGetInfo(RadioNr))

            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub


    Private Function KillTheRadio() As Boolean

        Dim dr As DialogResult
        Dim temp As String
        temp = name

        ' The function returns True when polling should stop. It becomes True once KillRadio has
        ' been called, and is reset to False only when the user chooses Retry.
        KillTheRadio = False

        Try
            ' A kVFORadio interface has no link of its own, so it is never shut down here.
            If RadioInterfaceType = RadioCodes.kVFORadio Then
                Return False
            End If
            KillTheRadio = True
            KillRadio()

            ' When the left band map is visible, no dialog is shown and the radio stays stopped.
            If Not LeftBandMap Is Nothing AndAlso LeftBandMap.Visible Then
                dr = DialogResult.No
            Else
                dr = New CustomMessageBox("CYRETEC Logger Lost Communication with Radio " & RadioNr, "Radio # " & RadioNr & ", " & temp & " on COM " & Port.CYRETECCommPort.ComPortNum & " is not responding." & vbCrLf & vbCrLf & "Restore the radio interface polling connection and click Retry below, or right-click on the Bandmap for this radio and choose 'Reset Radios' to restart the connection.", "Retry", "", "Cancel", Nothing).ShowDialog()
            End If

            ' Retry resets the port RTS/DTR lines and rebuilds the radios and band maps, then
            ' returns False so polling carries on.
            If dr = DialogResult.Yes Then
                CYRETECPorts.SetRTSDTR()
                EntryWindow.SetUpRadiosAndBandmaps()
                KillTheRadio = False
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Function

#End Region
End Class
End Namespace
