' Receive-side parsing for the radio serial link: each Rx routine drains bytes or text from
' Port.CYRETECCommPort into its own buffer field, which keeps its contents between calls. Each
' routine cuts complete replies out of that buffer by preamble, terminator or fixed length, passes
' them to InterpretResponse and keeps any partial tail for the next call. Several routines call
' themselves again while another complete reply remains buffered. The Interpret routines decode
' fixed-layout byte replies into VFO A/B frequency, RIT/XIT, split and mode, adding TrvrOffset and
' DigiOffset, and raise a mode change only when Mode differs from its value on entry.
Option Explicit On
Imports AlleRel.SharedCode
Imports NorveNix

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' Icom bytes received so far, stored as hex text with two upper-case digits per byte, so a
    ''' reply that arrives over several reads is joined before parsing.
    ''' </summary>
    Private LastIcomResponse As String
    ''' <summary>
    ''' Text buffers for the line- and prefix-based protocols; each keeps an unfinished reply until
    ''' the next receive event completes it.
    ''' </summary>
    Private OrionResponse As String
    Private RS8Response As String
    Private DX77response As String

#Region "Handle Receive Data From Radio"
    ''' <summary>
    ''' Byte buffers for the binary protocols; ReDim to (-1) turns Nothing into an empty array so
    ''' ConcatByte and Length can be used on them.
    ''' </summary>
    Private JupiterResponse() As Byte
    Private FT1000Response() As Byte

    ''' <summary>
    ''' Parses Icom frames from the hex text buffer: a frame runs from the "FEFE" preamble through
    ''' the first following "FD" and is only interpreted when longer than 11 characters.
    ''' </summary>
    Private Sub RxIcomComm()
        Dim TwoChars As String
        Dim BRtn
        Dim RespStart As Short
        Dim RespEnd As Short

        Try
            BRtn = ""

            Do While Port.CYRETECCommPort.InBufferCount <> 0
                ' Hex drops the leading zero, so byte 5 gives "5" and is padded to "05"; every
                ' byte then takes exactly two characters.
                TwoChars = Hex(Port.CYRETECCommPort.InpByte(0))
                If Len(TwoChars) = 1 Then TwoChars = "0" & TwoChars
                ' Clearing TwoChars after an "FC" also keeps the FD test below from firing on this
                ' byte.
                If TwoChars = "FC" Then  'If we get an FC, this means the command wasn't accepted - - therefor discard what we have received.
                    LastIcomResponse = ""
                    If RadioInterfaceType <> RadioTypes.RS8 Then
                        If Not IsNothing(CmdManager) Then
                            CmdManager.GotBadResponse()
                        End If
                    End If
                    TwoChars = ""
                Else
                    LastIcomResponse = LastIcomResponse & TwoChars
                End If
                If TwoChars = "FD" Then
                    ' Reading stops at a terminator only once at least six bytes (12 characters)
                    ' are buffered; any remaining input is handled by the recursive call at the
                    ' end.
                    If Len(LastIcomResponse) > 11 Then Exit Do
                End If
            Loop

            RespStart = InStr(LastIcomResponse, "FEFE")
            ' RespEnd is relative to RespStart, so it counts from 1 at the first "F" of "FEFE".
            If RespStart > 0 Then RespEnd = InStr(Mid(LastIcomResponse, RespStart), "FD")

            If RespStart > 0 AndAlso RespEnd > 0 Then
                ' Length RespEnd + 1 ends on the second character of "FD". Example: "FEFE00E0FBFD"
                ' gives RespStart 1 and RespEnd 11, so all 12 characters are taken.
                BRtn = Mid(LastIcomResponse, RespStart, RespEnd + 1)
                If Len(BRtn) > 11 Then InterpretResponse(BRtn)
                If Len(LastIcomResponse) = Len(BRtn) Then
                    LastIcomResponse = ""
                Else
                    ' Keeps text after the frame's FD: with RespStart 3 and RespEnd 11 the FD ends
                    ' at character 14, so the rest starts at 15 = 3 + 11 + 1.
                    LastIcomResponse = Mid(LastIcomResponse, RespStart + RespEnd + 1)
                    RxIcomComm()
                End If
            ElseIf RespStart > 1 Then
                ' With no terminator yet, junk before the preamble is dropped so the next pass
                ' starts on "FEFE".
                LastIcomResponse = Mid(LastIcomResponse, RespStart)
            End If

            ' Bytes that arrived while parsing are handled by re-entering rather than waiting for
            ' another receive event.
            If Port.CYRETECCommPort.InBufferCount > 0 Then
                RxIcomComm()
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Splits the text on carriage returns and interprets each line without its CR; a trailing
    ''' piece with no CR stays buffered.
    ''' </summary>
    Private Sub RxOrion()

        OrionResponse = OrionResponse & Port.CYRETECCommPort.InpString
        Do While Len(OrionResponse) > 0
            Dim EOC As Short = InStr(OrionResponse, vbCr)
            If EOC = 0 Then Exit Do
            InterpretResponse(Left(OrionResponse, EOC - 1))
            If Len(OrionResponse) > EOC Then
                OrionResponse = Mid(OrionResponse, EOC + 1)
            Else
                OrionResponse = ""
            End If
        Loop
    End Sub
    ''' <summary>
    ''' The whole accumulated commstring is passed on every call; this routine never trims it.
    ''' </summary>
    Private Sub RxHamlibComm()

        commstring = commstring & Port.CYRETECCommPort.InpString

        InterpretResponse(commstring)

    End Sub
    ''' <summary>
    ''' Waits for at least four characters and a CR, then interprets the text between the first
    ''' character and the CR. Example: "#ABC" &amp; vbCr gives EOC 5 and Mid(…, 2, 3) = "ABC".
    ''' </summary>
    Private Sub RxRsComm()

        RS8Response = RS8Response & Port.CYRETECCommPort.InpString
        Do While Len(RS8Response) > 0
            If RS8Response.Length < 4 Then Exit Do
            Dim EOC As Short = InStr(RS8Response, vbCr)
            If EOC = 0 Then Exit Do
            InterpretResponse(Mid(RS8Response, 2, EOC - 2))
            If RS8Response.Length > EOC Then
                RS8Response = Mid(RS8Response, EOC + 1, RS8Response.Length)
            Else
                RS8Response = ""
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Parses replies that begin with "AL" and whose total length is fixed by their first four
    ''' characters: 11 for AL3I, 13 for AL3G and 34 for AL3H.
    ''' </summary>
    Private Sub RxDx77()

        DX77response = DX77response & Port.CYRETECCommPort.InpString

        If InStr(DX77response, "AL") > 0 Then 'Try to get it syched on a reply
            ' Drops everything before the first "AL" so the prefix test below sees the start of a
            ' reply.
            DX77response = Mid(DX77response, InStr(DX77response, "AL"))
        End If

        Dim Buffer
        Dim Loc As Short
        Dim StartLen As Integer = Len(DX77response)

        ' If too few characters have arrived for the matched reply, nothing is consumed and the
        ' text waits for the next call.
        Select Case Left(DX77response, 4)
            Case "AL3I"
                If Len(DX77response) > 10 Then
                    Buffer = Left(DX77response, 11)
                    InterpretResponse(Buffer)
                    DX77response = Mid(DX77response, 12)
                End If
            Case "AL3G"
                If Len(DX77response) > 12 Then
                    Buffer = Left(DX77response, 13)
                    InterpretResponse(Buffer)
                    DX77response = Mid(DX77response, 14)
                End If
            Case "AL3H"
                If Len(DX77response) > 33 Then
                    Buffer = Left(DX77response, 34)
                    InterpretResponse(Buffer)
                    DX77response = Mid(DX77response, 35)
                End If
        End Select
        ' Skips past an "OK" (two characters plus one more) or a "FAIL" (four plus one) so that
        ' acknowledgements do not block the fixed-length parsing.
        If Left(DX77response, 2) = "AL" Then
            Loc = InStr(DX77response, "OK")
            If (Loc > 0) AndAlso Len(DX77response) > Loc + 2 Then
                DX77response = Mid(DX77response, Loc + 3)
            End If
            Loc = InStr(DX77response, "FAIL")
            If (Loc > 0) AndAlso Len(DX77response) > Loc + 2 Then
                DX77response = Mid(DX77response, Loc + 5)
            End If
        End If
        ' Caps the buffer so text that never syncs cannot grow without limit.
        If Len(DX77response) > 250 Then
            DX77response = ""
        End If
        ' Recursion only happens when the buffer got shorter during this pass, so each nested call
        ' consumes text and the chain ends.
        If InStr(DX77response, "AL") > 0 AndAlso InStr(DX77response, "OK") > 0 AndAlso Len(DX77response) < StartLen Then
            RxDx77()
        End If
    End Sub
    ''' <summary>
    ''' Collects bytes until a CR (13) arrives and interprets the whole buffer at the first
    ''' qualifying CR. When the buffer starts with "A" or "B", that CR must sit at index 5 or later;
    ''' otherwise the first CR counts.
    ''' </summary>
    Private Sub RxJupiter()
        Dim IsCRfound As Boolean = False
        Dim ByteIndex As Integer

        Try
            If IsNothing(JupiterResponse) Then
                ReDim JupiterResponse(-1)
            End If
            Do While Port.CYRETECCommPort.InBufferCount <> 0
                JupiterResponse = ConcatByte(JupiterResponse, Port.CYRETECCommPort.InpByte)
            Loop
            If JupiterResponse.Length < 1 Then
                Exit Sub
            End If

            ' With no CR anywhere the reply is still incomplete, so the bytes stay buffered for
            ' the next call.
            For ByteIndex = 0 To UBound(JupiterResponse)
                If JupiterResponse(ByteIndex) = 13 Then
                    IsCRfound = True
                    Exit For
                End If
            Next
            If Not IsCRfound Then
                Exit Sub
            End If

            For ByteIndex = 0 To UBound(JupiterResponse)
                If JupiterResponse(ByteIndex) = 13 Then
                    ' For "A"/"B" replies an earlier, shorter CR is passed over and the scan goes
                    ' on to a later one.
                    If (JupiterResponse(0) = Asc("A") OrElse JupiterResponse(0) = Asc("B")) Then
                        If ByteIndex > 4 Then
                            InterpretResponse(JupiterResponse)
                            IsRadioTimeout(RadioNr, False, False)
                            Exit For
                        End If
                    End If
                End If
                If JupiterResponse(ByteIndex) = Asc(Chr(13)) AndAlso JupiterResponse(0) <> Asc("A") _
                        AndAlso JupiterResponse(0) <> Asc("B") Then
                    InterpretResponse(JupiterResponse)
                    IsRadioTimeout(RadioNr, False, False)
                    Exit For
                End If
            Next
            ' When the loop runs to the end without Exit For, ByteIndex is UBound + 1, meaning no
            ' qualifying CR was found, and the buffer is kept.
            If ByteIndex > UBound(JupiterResponse) Then
                Exit Sub
            End If

            If JupiterResponse(ByteIndex) <> 13 Then
                Exit Sub
            End If

            ' UBound − ByteIndex is the count of bytes after the CR: with 8 bytes and the CR at
            ' index 5, 2 bytes remain.
            JupiterResponse = RightByte(JupiterResponse, UBound(JupiterResponse) - ByteIndex)
            If JupiterResponse.Length < 1 Then Exit Sub

            IsCRfound = False
            For ByteIndex = 0 To UBound(JupiterResponse)
                If JupiterResponse(ByteIndex) = 13 Then
                    IsCRfound = True
                    Exit For
                End If
            Next

            ' Only recurses when another CR is already buffered, so each nested call can consume a
            ' reply.
            If IsCRfound Then
                RxJupiter()
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Renders each character's code as hex followed by a space, inserting "- " after the 16th and
    ''' 32nd characters. Example: "AB" gives "41 42 ". Codes are not zero-padded.
    ''' </summary>
    Private Function ShowVariantChars(ByRef Chars) As String

        Dim x As Integer
        Dim Rtn As String

        Rtn = ""
        For x = 1 To Len(Chars)
            Rtn = Rtn & Hex(Asc(Mid(Chars, x, 1))) & " "
            If x = 16 OrElse x = 32 Then Rtn = Rtn & "- "
        Next

        Return Rtn
    End Function

    ''' <summary>
    ''' Frames the binary reply in fixed 37-byte blocks and checks that bytes 35 and 36 match a pair
    ''' chosen by Port.RadioType before interpreting it.
    ''' </summary>
    Private Sub RxFT1000Comm()
        Dim B1 As Byte
        Dim B2 As Byte

        Try
            If IsNothing(FT1000Response) Then
                ReDim FT1000Response(-1)
            End If
            Do While Port.CYRETECCommPort.InBufferCount <> 0
                FT1000Response = ConcatByte(FT1000Response, Port.CYRETECCommPort.InpByte)
            Loop
            If IsNothing(FT1000Response) Then Exit Sub
            ' A reply shorter than 37 bytes stays buffered until more bytes arrive.
            If FT1000Response.Length < 37 Then Exit Sub

            Select Case Port.RadioType
                Case RadioPortTypes.FT2000
                    B1 = &H10
                    B2 = 0
                Case Else
                    B1 = &H3
                    B2 = &H93
            End Select
            ' On a mismatch the buffer is treated as out of step: the routine sleeps, drains the
            ' port and empties the buffer, so framing restarts on the next reply.
            If FT1000Response(35) <> B1 Or FT1000Response(36) <> B2 Then
                CW.sSleep(200)
                Do While Port.CYRETECCommPort.InBufferCount <> 0
                    Dim Discard = Port.CYRETECCommPort.InpByte
                Loop
                ReDim FT1000Response(-1)
                Exit Sub
            End If

            ' Only a block whose check bytes match counts as a live response for the timeout
            ' logic.
            IsRadioTimeout(RadioNr, False, False)
            If FT1000Response.Length = 37 Then
                InterpretResponse(FT1000Response)
                ReDim FT1000Response(-1)
            Else
                InterpretResponse(LeftByte(FT1000Response, 37))
                FT1000Response = RightByte(FT1000Response, FT1000Response.Length - 37)
            End If

            ' Recurse while at least one full 37-byte reply remains.
            If FT1000Response.Length >= 37 Then
                RxFT1000Comm()
            End If

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Joins every element of arr with trailing spaces and logs the result.
    ''' </summary>
    Private Sub LogArr(ByRef arr As Object)
        Dim LogStr1 As String = ""
        Dim X As Short

        For X = 0 To UBound(arr)
            LogStr1 = LogStr1 & arr(X) & " "
        Next
        LogError(LogStr1)
    End Sub

    ''' <summary>
    ''' Logs each character as its decimal code followed by a space. Example: "AB" logs "65 66 ".
    ''' </summary>
    Private Sub LogStr(ByRef aStr As String)

        Dim LogString As String = ""
        Dim c As Short

        For c = 1 To Len(aStr)
            LogString = LogString & Asc(Mid(aStr, c, 1)) & " "
        Next
        LogError(LogString)
    End Sub

    ''' <summary>
    ''' Uses the same layout as InterpretFT990Response, but the frequency, flag, RIT and mode
    ''' offsets are 20 bytes higher and the split flag is bit 0 of byte 0.
    ''' </summary>
    Public Sub InterpretFT990_1p2Response(ByRef Buffer) 'FT Serial Protocol
        Dim Hertz As Double
        Dim RITFreq As Short
        Dim BytePosition As Short = 0
        Dim TempMode As String = Mode

        Try
            Dim LocalBuff() As Byte = Buffer
            If IgnorePoll() Then Exit Sub

            ' Frequency is a three-byte big-endian count in hundredths. Example: bytes 1, 134, 160
            ' give 65536 + 34304 + 160 = 100000, which becomes 1000 before the offsets are added.
            Hertz = (LocalBuff(21) * 65536 + LocalBuff(22) * 256 + LocalBuff(23)) / 100 + TrvrOffset + DigiOffset
            If IsConfirmedVFOAFrequency(Hertz) Then
                VFOAFrequency = Hertz
                IsRadioTimeout(RadioNr, False, False)
            Else
                ' An unconfirmed frequency hands off to RxFT8X7Comm(True) and stops here, leaving
                ' VFO B, RIT, split and mode unchanged.
                RxFT8X7Comm(True)
                Exit Sub
            End If

            Hertz = (LocalBuff(37) * 65536 + LocalBuff(38) * 256 + LocalBuff(39)) / 100 + TrvrOffset + DigiOffset
            If IsConfirmedVFOBFrequency(Hertz) Then
                VFOBFrequency = Hertz
            Else
                RxFT8X7Comm(True)
                Exit Sub
            End If

            ' For this radio type the per-VFO fields of radio 2 are 16 bytes further on.
            If RadioInterfaceType = RadioTypes.FT990_1p2 Then BytePosition = (RadioNr - 1) * 16
            IsRITOn = ((LocalBuff(24 + BytePosition) And &H2) <> 0)
            IsXITOn = ((LocalBuff(24 + BytePosition) And &H1) <> 0)
            IsSplit = ((LocalBuff(0) And &H1) <> 0)
            Dim RitVal As Integer = LocalBuff(25 + BytePosition) * 256 + LocalBuff(26 + BytePosition)
            ' RIT is a 16-bit two's-complement value in hundredths. Example: &HFF9C has low 15
            ' bits 32668; Xor &H7FFF gives 99, and (−99 − 1) × 0.01 gives −1.00.
            RITFreq = RitVal And &H7FFF
            RITFrequency = (RITFreq * 0.01)
            RITFreq = RITFreq Xor &H7FFF
            If ((RitVal And &H8000) <> 0) Then RITFrequency = (-RITFreq - 1) * 0.01
            ' Codes outside 0–6 match no Case, so Mode keeps its previous value and no change is
            ' raised.
            Select Case LocalBuff(27 + BytePosition) And &H7F
                Case 0
                    Mode = "LSB"
                Case 1
                    Mode = "USB"
                Case 2
                    Mode = "CW"
                Case 3
                    Mode = "AM"
                Case 4
                    Mode = "FM"
                Case 5
                    Mode = "RTTY"
                Case 6
                    Mode = "AFSK"
            End Select
            If TempMode <> Mode Then
                RaiseModeChange()
            End If

        Catch ex As Exception
            LogError("InterpretFT990_1p2Response - ErrRtn: " & FormatString(Buffer))
            HandleCatError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes the binary status reply: VFO A at bytes 1–3, VFO B at 17–19, RIT/XIT flags, RIT
    ''' offset and mode at 4–7 plus BytePosition, and split at bit 0 of byte 32.
    ''' </summary>
    Public Sub InterpretFT990Response(ByRef Buffer) 'FT Serial Protocol
        Dim Hertz As Double
        Dim RITFreq As Short
        Dim BytePosition As Short = 0
        Dim TempMode As String = Mode

        Try
            Dim LocalBuff() As Byte = Buffer
            If IgnorePoll() Then Exit Sub

            Hertz = (LocalBuff(1) * 65536 + LocalBuff(2) * 256 + LocalBuff(3)) / 100 + TrvrOffset + DigiOffset
            If IsConfirmedVFOAFrequency(Hertz) Then
                VFOAFrequency = Hertz
                IsRadioTimeout(RadioNr, False, False)
            Else
                RxFT8X7Comm(True)
                Exit Sub
            End If

            Hertz = (LocalBuff(17) * 65536 + LocalBuff(18) * 256 + LocalBuff(19)) / 100 + TrvrOffset + DigiOffset
            If IsConfirmedVFOBFrequency(Hertz) Then
                VFOBFrequency = Hertz
            Else
                RxFT8X7Comm(True)
                Exit Sub
            End If

            If RadioInterfaceType = RadioTypes.FT990_1p2 Then BytePosition = (RadioNr - 1) * 16
            IsRITOn = ((LocalBuff(4 + BytePosition) And &H2) <> 0)
            IsXITOn = ((LocalBuff(4 + BytePosition) And &H1) <> 0)
            ' Split is read from the fixed byte 32, without the per-radio BytePosition.
            IsSplit = ((LocalBuff(32) And &H1) <> 0)
            Dim RitVal As Integer = LocalBuff(5 + BytePosition) * 256 + LocalBuff(6 + BytePosition)
            RITFreq = RitVal And &H7FFF
            RITFrequency = (RITFreq * 0.01)
            RITFreq = RITFreq Xor &H7FFF
            If ((RitVal And &H8000) <> 0) Then RITFrequency = (-RITFreq - 1) * 0.01
            Select Case LocalBuff(7 + BytePosition) And &H7F
                Case 0
                    Mode = "LSB"
                Case 1
                    Mode = "USB"
                Case 2
                    Mode = "CW"
                Case 3
                    Mode = "AM"
                Case 4
                    Mode = "FM"
                Case 5
                    Mode = "RTTY"
                Case 6
                    Mode = "AFSK"
            End Select
            If TempMode <> Mode Then
                RaiseModeChange()
            End If

        Catch ex As Exception
            LogError("InterpretFT990Response - ErrRtn: " & FormatString(Buffer))
            HandleCatError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the FT990 decoders, only VFO A passes through IsConfirmedVFOAFrequency: VFO B is
    ''' stored unchecked, and no timeout update or RxFT8X7Comm hand-off happens here.
    ''' </summary>
    Public Sub InterpretFT1000Response(ByRef Buffer) 'FT Serial Protocol
        Dim Hertz As Integer
        Dim RITFreq As Short
        Dim HexChar As Byte
        Dim HexChar1 As Byte
        Dim HexChar2 As Byte
        Dim BytePosition As Short

        Dim TempMode As String = Mode
        Try
            If IgnorePoll() Then Exit Sub

            Dim LocalBuff() As Byte = Buffer
            HexChar = LocalBuff(1)
            HexChar1 = LocalBuff(2)
            HexChar2 = LocalBuff(3)
            ' Byte 32 holds dual receive in bit 1 and split in bit 0.
            IsDualReceive = ((LocalBuff(32) And &H2) <> 0)
            IsSplit = ((LocalBuff(32) And &H1) <> 0)
            IsVFOA = True
            If IsSO2V Then
                ' In the cases where no branch below assigns IsVFOA, this value stands; with dual
                ' receive off it is True.
                IsVFOA = Not (IsSplit And IsDualReceive)

                If IsDualReceive Then   'Main & Sub are both receiving.
                    If IsSplit Then 'Operate in split mode.
                        ' With SO2V, the radio's split and VFO flags are reinterpreted from
                        ' Station.FocusWindowNr and Station.ActiveRadio.RadioNr, so the same
                        ' status bits give different IsSplit/IsVFOA for each window.
                        If Station.FocusWindowNr <> 1 Then
                            IsSplit = False
                            IsVFOA = False
                        Else
                            If Station.ActiveRadio.RadioNr = 1 Then
                                IsSplit = True
                                IsVFOA = True
                            Else
                                IsSplit = False
                                IsVFOA = True
                            End If

                        End If

                    Else    'Dual operation. Both receive the same un-split frequency.
                        If Station.FocusWindowNr = 1 Then
                            IsSplit = False
                            IsVFOA = True
                        Else
                            If Station.ActiveRadio.RadioNr = 1 Then
                                IsSplit = False
                                IsVFOA = False

                            Else
                                IsSplit = True
                                IsVFOA = False
                            End If

                        End If

                    End If
                Else    'We are not in Dual receive.
                    If IsSplit Then
                        If Station.FocusWindowNr = 1 Then 'The focuswindow is on Radio 1
                            IsSplit = True
                            IsVFOA = True
                        Else
                            If Station.ActiveRadio.RadioNr <> 1 Then
                                IsSplit = False
                                IsVFOA = False
                            End If

                        End If
                    Else
                        If Station.FocusWindowNr <> 1 Then
                            If Station.ActiveRadio.RadioNr <> 1 Then
                                IsSplit = True
                                IsVFOA = False
                            End If

                        Else
                            IsSplit = False
                            IsVFOA = True
                        End If

                    End If
                End If
            End If

            Hertz = HexChar * 256 * 256 + HexChar1 * 256 + HexChar2
            Dim LocalVFOAFrequency As Double = (Hertz / 100) + TrvrOffset + DigiOffset
            If IsConfirmedVFOAFrequency(LocalVFOAFrequency) Then VFOAFrequency = LocalVFOAFrequency

            HexChar = LocalBuff(17)
            HexChar1 = LocalBuff(18)
            HexChar2 = LocalBuff(19)
            Hertz = HexChar * 256 * 256 + HexChar1 * 256 + HexChar2
            ' VFO B is stored without a confirmation check.
            VFOBFrequency = (Hertz / 100) + TrvrOffset + DigiOffset

            If RadioInterfaceType = RadioTypes.FT1000MPMK5 Then
                BytePosition = (RadioNr - 1) * 16
            Else
                BytePosition = 0
            End If
            IsRITOn = ((LocalBuff(4 + BytePosition) And &H2) <> 0)
            IsXITOn = ((LocalBuff(4 + BytePosition) And &H1) <> 0)
            HexChar = LocalBuff(5 + BytePosition)
            HexChar1 = LocalBuff(6 + BytePosition)
            Hertz = HexChar * 256 + HexChar1
            RITFreq = Hertz And &H7FFF
            RITFrequency = (RITFreq * 0.01)
            RITFreq = RITFreq Xor &H7FFF
            If ((Hertz And &H8000) <> 0) Then RITFrequency = (-RITFreq - 1) * 0.01
            ' Only the low four bits select the mode here, whereas the FT990 decoders mask seven.
            Select Case LocalBuff(7 + BytePosition) And &HF
                Case 0
                    Mode = "LSB"
                Case 1
                    Mode = "USB"
                Case 2
                    Mode = "CW"
                Case 3
                    Mode = "AM"
                Case 4
                    Mode = "FM"
                Case 5
                    Mode = "RTTY"
                Case 6
                    Mode = "AFSK"
            End Select
            If TempMode <> Mode Then
                RaiseModeChange()
            End If
        Catch ex As Exception
            LogError("InterpretFT1000Response - ErrRtn: " & FormatString(Buffer))
            HandleCatError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Decodes the shorter binary layout with VFO A at bytes 1–3 and VFO B at 10–12. For FT8X0_900s
    ''' the RIT and mode bytes move 9 further on.
    ''' </summary>
    Public Sub InterpretFT8X0_900Response(ByRef Buffer) 'FT Serial Protocol
        Dim LocalBuff() As Byte
        Dim FreqVal As Double
        Dim RITFreq As Short
        Dim TempMode As String = Mode

        Try
            LocalBuff = Buffer

            FreqVal = (LocalBuff(1) * 65536 + LocalBuff(2) * 256 + LocalBuff(3)) / 100 + TrvrOffset + DigiOffset
            If Not IsNumeric(FreqVal) Then Exit Sub

            If IsConfirmedVFOAFrequency(FreqVal) Then
                VFOAFrequency = FreqVal
                IsRadioTimeout(RadioNr, False, False)
            Else
                RxFT8X7Comm(True)
                Exit Sub
            End If
            FreqVal = (LocalBuff(10) * 65536 + LocalBuff(11) * 256 + LocalBuff(12)) / 100 + TrvrOffset + DigiOffset
            If Not IsNumeric(FreqVal) Then Exit Sub

            If IsConfirmedVFOBFrequency(FreqVal) Then
                VFOBFrequency = FreqVal
            Else
                RxFT8X7Comm(True)
                Exit Sub
            End If
            Dim InByteNr As Short = 0

            If RadioInterfaceType = RadioTypes.FT8X0_900s Then InByteNr = 9

            ' The FT450 port always reports RIT and XIT off with a zero offset. Other ports take
            ' RIT-on from any of the bits in &H32 of byte 8.
            If Port.RadioType = RadioPortTypes.FT450 Then
                IsRITOn = False
                IsXITOn = False
                RITFrequency = 0.0R
            Else
                IsRITOn = ((LocalBuff(8) And &H32) <> 0)
                IsXITOn = False
                Dim XRitVal As Double = (LocalBuff(4 + InByteNr) * 256 + LocalBuff(5 + InByteNr))
                RITFreq = XRitVal And &H7FFF
                RITFrequency = (RITFreq * 0.01)
                RITFreq = RITFreq Xor &H7FFF
                If ((XRitVal And &H8000) <> 0) Then RITFrequency = (-RITFreq - 1) * 0.01
            End If


            IsSplit = ((LocalBuff(18) And &H4) <> 0)
            ' VFO A is selected only when both bits in &H60 of byte 18 are clear.
            If (LocalBuff(18) And &H60) = 0 Then IsVFOA = True Else IsVFOA = False

            If RadioInterfaceType = RadioTypes.FT8X0_900Com2 Then
                ' The second radio of this type mirrors its split state onto the other radio.
                OtherRadio().IsSplit = IsSplit

            End If

            ' Only codes 0–4 are mapped; any other value leaves Mode as it was.
            Select Case LocalBuff(6 + InByteNr) And &H7F
                Case 0
                    Mode = "LSB"
                Case 1
                    Mode = "USB"
                Case 2
                    Mode = "CW"
                Case 3
                    Mode = "AM"
                Case 4
                    Mode = "FM"
            End Select

            If TempMode <> Mode Then RaiseModeChange()

            ' Reached only when both frequencies were confirmed, so an unconfirmed reply skips the
            ' SO2V VFO check.
            So2vVfoCheck()
        Catch ex As Exception
            LogError("InterpretFT8X0_900 - ErrRtn: " & FormatString(Buffer))
            HandleCatError(ex)
        End Try
    End Sub

#End Region

End Class

End Namespace
