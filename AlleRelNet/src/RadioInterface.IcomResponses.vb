Option Strict On

Option Infer Off

Imports System.IO.Ports
Imports AlleRel.AlleRelCommon
Imports DigitalOutput.Hid.Generic
Imports Icom
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports NAudio.Wave

Namespace AlleRel.Net
Partial Public Class RadioInterface

    Private Sub InterpretFT1000MPResponse(ByRef Buffer As Object)
        Static ft1000mpOutOfRange As Boolean
        Dim LastMode As String = Me.Mode

        Try
            ' When IgnorePoll returns True the reply is dropped before any state changes.
            If IgnorePoll() = True Then
                Exit Sub
            End If

            Dim aByte As Byte
            Dim Freq, ChB, ChC, ChD, Value16 As Integer
            Dim b() As Byte
            Dim i16 As Short
            Dim MemStack As Byte
            Dim newFrequency As Double
            ' Reads reach index 33, so the array needs at least 34 bytes. A shorter or non-Byte()
            ' buffer throws into the Catch. Index 32 is read before any state is written.
            b = DirectCast(Buffer, Byte())
            aByte = b(1)
            ChB = b(2)
            ChC = b(3)
            ChD = b(4)
            ' Nothing is 0 for a Byte, so these lines test bit 1 (dual receive) and bit 0 (split)
            ' of byte 32.
            IsDualReceive = (b(32) And 2) <> Nothing
            IsSplit = (b(32) And 1) <> Nothing
            IsVFOA = True
            If IsSO2V = True Then
                ' In SO2V, VFO A is the starting choice unless split and dual receive are both
                ' set. The branches below then override both flags from the focus window and the
                ' active radio number.
                IsVFOA = Not IsSplit OrElse Not IsDualReceive
                If IsDualReceive Then
                    ' RX
                    If IsSplit Then
                        ' TRR :
                        If Station.FocusWindowNr <> 1 Then
                            IsSplit = False
                            IsVFOA = False
                        Else
                            'RX
                            If Station.ActiveRadio.RadioNr = 1 Then
                                IsSplit = True
                                IsVFOA = True
                                'RX
                            Else
                                IsSplit = False
                                IsVFOA = True
                            End If
                        End If
                    Else
                        ' RX :
                        If Station.FocusWindowNr = 1 Then
                            IsSplit = False
                            IsVFOA = True
                        Else
                            'RR
                            If Station.ActiveRadio.RadioNr = 1 Then
                                IsSplit = False
                                IsVFOA = False
                                'TRR :
                            Else
                                IsSplit = True
                                IsVFOA = False
                            End If
                        End If
                    End If
                    '  RR :
                Else
                    ' RR :
                    If IsSplit Then
                        If Station.FocusWindowNr = 1 Then
                            IsSplit = True
                            IsVFOA = True
                        Else
                            ' With split on, no dual receive, focus elsewhere and radio 1 active,
                            ' both flags keep the values set above: split on, VFO A.
                            If Station.ActiveRadio.RadioNr <> 1 Then
                                IsSplit = False
                                IsVFOA = False
                                'RR :
                            End If
                        End If
                        'RRb:
                    Else
                        If Station.FocusWindowNr = 1 Then
                            IsSplit = False
                            IsVFOA = True
                        Else
                            ' With split off, no dual receive, focus elsewhere and radio 1 active,
                            ' split stays off and VFO A stays selected.
                            If Station.ActiveRadio.RadioNr <> 1 Then
                                IsSplit = True
                                IsVFOA = False
                            End If
                        End If
                    End If
                End If
                ' RRb:
            End If

            ' The four bytes form a big-endian word shifted right by four bits. ChD / 16 is a
            ' Double, so CInt rounds the dropped low nibble to nearest even instead of truncating
            ' it. Bytes 00 15 F9 00 give 90000, stored as 900 before the offsets.
            Freq = CInt(aByte * 256 * 256 * 16 + ChB * 256 * 16 + ChC * 16 + ChD / 16)
            newFrequency = Freq / 100 + TrvrOffset + DigiOffset
            If IsConfirmedVFOAFrequency(newFrequency) Then
                VFOAFrequency = newFrequency
            End If

            aByte = b(17)
            ChB = b(18)
            ChC = b(19)
            ChD = b(20)
            Freq = CInt(aByte * 256 * 256 * 16 + ChB * 256 * 16 + ChC * 16 + ChD / 16)
            VFOBFrequency = Freq / 100 + TrvrOffset + DigiOffset

            'Set the RIT Frequency
            If RadioInterfaceType = RadioCodes.kVFORadio Then
                ' The VFO B record starts 16 bytes after VFO A's (frequency at 17 against 1). This
                ' offset makes the RIT flags, RIT word and mode come from the VFO B record.
                Value16 = 16
            Else
                Value16 = 0
            End If

            IsRITOn = (b(9 + Value16) And 2) <> Nothing
            IsXITOn = (b(9 + Value16) And 1) <> Nothing

            ChC = b(5 + Value16)
            ChD = b(6 + Value16)

            ' The RIT word is 16 bits, with bit 15 as the sign and 0.000625 per step, so 16 steps
            ' make 0.01. Raw &H0010 gives 0.01.
            Freq = ChC * 256 + ChD
            i16 = CShort(Freq And &H7FFF)

            RITFrequency = 0.000625# * i16

            ' Negative offsets are read as one's complement. Raw &HFFF0 keeps &H7FF0, the Xor
            ' gives 15, and the result is -0.009375. Raw &HFFFF gives 0.
            i16 = CShort(i16 Xor &H7FFF)
            If (Freq And &H8000) <> 0 Then
                RITFrequency = -0.000625# * i16
            End If

            MemStack = b(7 + Value16)
            ' Only the low nibble is decoded; values 7 to 15 leave Mode unchanged.
            Select Case (CInt(MemStack And &HF))
                Case 0
                    Me.Mode = "LSB"
                Case 1
                    Me.Mode = "USB"
                Case 2
                    Me.Mode = "CW"
                Case 3
                    Me.Mode = "AM"
                Case 4
                    Me.Mode = "FM"
                Case 5
                    Me.Mode = "RTTY"
                Case 6
                    Me.Mode = "AFSK"
            End Select
            If LastMode <> Me.Mode Then
                RaiseModeChange()
            End If

            If (b(33) And &H20) = 0 Then
                If ((b(33) And 8) Or (b(33) And &H40) Or (b(33) And &H10)) <> 0 Then
                    ShowStatus("Not VFO mode! Radio frequency incorrect.", True, False, 1, False)
                    ft1000mpOutOfRange = True
                End If
            ElseIf ft1000mpOutOfRange = True Then
                ShowStatus("", False, False, 1, False)
                ft1000mpOutOfRange = False
            End If

        Catch ex As Exception
            SharedCode.LogError("InterpretFT1000MPResponse - ErrRtn: " + FormatString(Buffer), "", False)
            HandleCatError(ex)
        End Try
    End Sub
    Public Sub InterpretFT920Response(ByRef Buffer As Object)
        Dim LastMode As String = Me.Mode

        Try
            If IgnorePoll() = True Then
                Exit Sub
                '<------------------------------ exit if others are polling

            End If

            Dim aByte As Byte
            Dim hexFrequency As Integer
            Dim ChC, ChD, ChE, Value16 As Integer
            Dim MemStack As Byte
            Dim b() As Byte
            Dim i16 As Short
            b = DirectCast(Buffer, Byte())

            'grab next available byte from Buffer
            aByte = b(1)

            'isolate the first 2 numbers in each command and convert them to a decimal value
            ChC = b(2)
            ChD = b(3)
            ChE = b(4)

            ' Four big-endian binary bytes in thousandths. Bytes 00 0D BB A0 are 900000, which
            ' gives 900 before the offsets.
            hexFrequency = CInt(aByte * 256 * 256 * 256 + ChC * 256 * 256 + ChD * 256 + ChE)
            If IsConfirmedVFOAFrequency(hexFrequency / 1000) Then
                VFOAFrequency = hexFrequency / 1000 + TrvrOffset + DigiOffset
                Dim tempRadioNr As Short = RadioNr
                IsRadioTimeout(tempRadioNr, False, False)
                RadioNr = tempRadioNr
            Else
                ' An unconfirmed VFO A drops the rest of the record, so VFO B, RIT, mode and split
                ' keep their old values.
                RxFT8X7Comm(True)
                Exit Sub
            End If

            aByte = b(15)
            ChC = b(16)
            ChD = b(17)
            ChE = b(18)

            hexFrequency = CInt(aByte * 256 * 256 * 256 + ChC * 256 * 256 + ChD * 256 + ChE)

            If IsConfirmedVFOBFrequency(hexFrequency / 1000) Then
                VFOBFrequency = hexFrequency / 1000 + TrvrOffset + DigiOffset
            Else
                RxFT8X7Comm(True)
                Exit Sub
            End If
            If ((VFOAFrequency - TrvrOffset + DigiOffset > 56000) Or (VFOBFrequency - TrvrOffset + DigiOffset > 56000)) Then
                Exit Sub
            End If

            'Set the RIT Frequency
            Value16 = 0

            If RadioInterfaceType = RadioCodes.kVFORadio Then
                ' The VFO B record starts 14 bytes after VFO A's (frequency at 15 against 1). This
                ' offset moves the RIT and mode reads there.
                Value16 = 14
            End If
            IsRITOn = (b(Value16 + 8) And 2) <> Nothing
            IsXITOn = (b(Value16 + 8) And 1) <> Nothing

            hexFrequency = CInt(b(Value16 + 5) * 256 + b(Value16 + 6))
            i16 = CShort(hexFrequency And &H7FFF)

            ' Steps here are 0.001, so raw &H0064 gives 0.1.
            RITFrequency = i16 * 0.001#

            ' Negative offsets are read as two's complement. Raw &HFF9C keeps &H7F9C, the Xor
            ' gives 99, and (-99 - 1) * 0.001 gives -0.1.
            i16 = CShort(i16 Xor &H7FFF)
            If (hexFrequency And &H8000) <> 0 Then
                RITFrequency = ((-i16) - 1) * 0.001#
            End If

            'grab the Mode from mem stack if mem stack 
            'if not in Mem stack look at Mode byte

            MemStack = b(7 + Value16)
            ' Only the low three bits are decoded. For 0, bit &H40 of the same byte picks USB over
            ' LSB, and 7 leaves Mode unchanged.
            Select Case (CInt(MemStack And &H7))
                Case 0
                    Me.Mode = CType(IIf((MemStack And &H40) = Nothing, "LSB", "USB"), String)
                Case 1
                    Me.Mode = "CW"
                Case 2
                    Me.Mode = "AM"
                Case 3
                    Me.Mode = "FM"
                Case 4
                    Me.Mode = "RTTY"
                Case 5
                    Me.Mode = "RTTY-R"
                Case 6
                    Me.Mode = "DATA-FM"
            End Select
            If LastMode <> Me.Mode Then
                RaiseModeChange()
            End If

            'Do an FT920 Split Operation Query
            IsSplit = (b(28) And 3) <> Nothing
            So2vVfoCheck()
        Catch ex As Exception
            SharedCode.LogError("InterpretFT920Response - ErrRtn: " + FormatString(Buffer), "", False)
            HandleCatError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A volunteered report is 11 bytes, ends in FD and has 00 as the destination address in the
    ''' third byte. It passes the E0 address test below.
    ''' </summary>
    Private Function IsIcomVolunteeredResponse(ByRef aString As String) As Boolean
        ' Determines if a string from the radio is a volunteered response that updates us on the radio's current status.
        ' This can happen when the radio's knob is changed.
        IsIcomVolunteeredResponse = False
        If Len(aString) = 22 Then
            If Right(aString, 2) = "FD" Then
                If Mid(aString, 5, 2) = "00" Then
                    IsIcomVolunteeredResponse = True
                End If
            End If
        End If
    End Function

    Public Sub InterpretIcomResponse(ByRef aStr As Object)
        ' These Statics belong to this instance and keep their values between replies.
        ' icomLastMode2 carries the data-mode value from 26 or 1A into the 01/04 decode.
        Static icomFreqTickCount As Long
        Static IcomFreq As Double
        Static icomLastMode2 As Short
        Dim TempString As String
        Dim IcomCommand As Short
        Dim filterwidth As Short
        Dim sourceData As Short
        Dim value1 As Short

        Dim RXFrequency As Double
        Dim LastMode As String = ""

        Try
            If IsNothing(CmdManager) Then Exit Sub
            ' For types 1 and 2 each reply starts with VFO A selected, even after an 07 D2 report.
            If RadioInterfaceType = RadioCodes.kRelayRadio OrElse RadioInterfaceType = RadioCodes.kNormalRadio Then
                IsVFOA = True
            End If

            ' Replies that arrive before IgnorePollsUntil are dropped entirely.
            If TimeGetTime < IgnorePollsUntil Then Exit Sub


            ' IsNothing(...) = Nothing is True when Mode is set, because Nothing converts to False
            ' here. A Nothing mode leaves LastMode as "", so any mode decoded below then counts as
            ' a change.
            If IsNothing(Me.Mode) = Nothing Then
                LastMode = Me.Mode
            End If

            ' The reply is a hex string, two characters per byte: 1-4 preamble, 5-6 destination,
            ' 7-8 source, 9-10 command, 11-12 first data byte.
            TempString = CStr(aStr)
            ' The Mid calls below assume at least 12 characters, which is six bytes.
            If Len(TempString) < 12 Then
                Exit Sub
            End If

            ' We are sometimes getting 1E79FD that fails the Ok criteria. It is not
            ' clear what this is. Ignore it.
            If Mid(TempString, 11, 2) = "FD" Then
                Exit Sub
            End If

            ' Only frames addressed to E0, or volunteered reports, go on. Everything else is
            ' dropped without counting as a bad reply.
            If Mid(TempString, 5, 2) <> "E0" AndAlso Not IsIcomVolunteeredResponse(TempString) Then
                ' A mode query was answered with 13 characters instead of the 11 that we were expecting.

                ' A mode query can also be satisfied by something other than E0. It turns
                ' out the unaddressed command may have escape characters (00.00 vs 00E000) when they
                ' shouldn't.  So this test wouldn't work. Retained above line for documentation.
                Exit Sub
            End If

            ' The command code occurs beyond two bytes into the string. Extract and convert the command code.
            Dim cmd As String
            cmd = Mid(TempString, 9, 2)
            ' Val with &H parses hex. A pair that is not hex reads as 0 and is handled as command
            ' 00.
            IcomCommand = CShort(Val("&H" + cmd))

            Select Case IcomCommand
                Case &H25
                    ' Command code 25 is the response to two (normally) commands.
                    ' One is asking the radio for the VFOB frequency. The response is
                    ' FEFE(response address)(control addr)E0(command code)(receiver)(24 bit BCD binary freq)FD
                    ' 43                      25          00                          FD
                    ' 42                      25          01                          FD
                    Dim hexFrequency As Double
                    Select Case Port.RadioType
                        Case PortRadioType.IC7610
                            ' Twenty-four characters carry five BCD frequency bytes; the IC-7610
                            ' may also send 26 characters with six.
                            If TempString.Length <> 24 AndAlso TempString.Length <> 26 Then
                                If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                                Exit Sub
                            End If
                            If TempString.Length = 24 Then
                                hexFrequency = DecodeIcomFrequency(Mid(TempString, 13, 10)) + TrvrOffset + DigiOffset
                            Else
                                hexFrequency = DecodeIcomFrequency(Mid(TempString, 13, 12)) + TrvrOffset + DigiOffset
                            End If

                        Case Else

                            If TempString.Length <> 24 Then
                                If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                                Exit Sub
                            End If
                            hexFrequency = DecodeIcomFrequency(Mid(TempString, 13, 10)) + TrvrOffset + DigiOffset
                    End Select

                    ' Only receivers 00 and 01 are stored. Any other value is decoded but changes
                    ' nothing, though the poll timer below still runs.
                    Select Case (Mid(TempString, 11, 2))
                            ' case 01 appears to mean the other receiver as opposed
                            ' to VFOB of the current receiver. For our purposes, this
                            ' is the same thing. Other radio code will take that into account.
                        Case "00"
                            If IsConfirmedVFOAFrequency(hexFrequency) Then
                                VFOAFrequency = hexFrequency
                            End If
                            Dim tempRadioNr As Short = RadioNr
                            IsRadioTimeout(tempRadioNr, False, False)
                            RadioNr = tempRadioNr

                            ' With diversity and dual receive on an IC-7785 or IC-7851, VFO B is
                            ' kept equal to VFO A plus any RIT offset. Rounding to two decimals
                            ' stops a resend over tiny Double differences.
                            If (IsDiversity = True AndAlso IsDualReceive = True AndAlso (Port.RadioType = PortRadioType.IC7785 OrElse Port.RadioType = PortRadioType.IC7851)) AndAlso
                                (RadioInterfaceType = RadioCodes.kRelayRadio OrElse RadioInterfaceType = RadioCodes.kNormalRadio) Then
                                If IsRITOn = True Then
                                    If Math.Round(VFOAFrequency + RITFrequency, 2) = Math.Round(VFOBFrequency, 2) Then
                                        'Nothing
                                    Else
                                        CmdManager.Add(1, IcomBCDByte(VFOAFrequency + RITFrequency, &H25, CType(Port.IcomCode, Byte), 1), "")
                                        ' B is set locally at once, so the next 25 reply finds
                                        ' them equal and does not queue the same command again.
                                        VFOBFrequency = VFOAFrequency + RITFrequency
                                        IcomFreq = VFOAFrequency
                                    End If
                                Else
                                    ' Without RIT, B is rewritten only while A still equals the A
                                    ' value recorded when the RIT branch last wrote B.
                                    If IcomFreq = VFOAFrequency AndAlso VFOAFrequency <> VFOBFrequency Then
                                        CmdManager.Add(1, IcomBCDByte(VFOAFrequency, &H25, CType(Port.IcomCode, Byte), 1), "")
                                        VFOBFrequency = VFOAFrequency
                                    End If
                                End If
                            End If
                        Case "01"
                            If IsConfirmedVFOBFrequency(hexFrequency) Then
                                VFOBFrequency = hexFrequency
                            End If
                    End Select

                    ' If it's more than 130 ms since we last polled, signal an interrupt to process the next poll item.
                    If CLng(TimeGetTime - icomFreqTickCount) > 130L Then
                        InitiateInterrupt()
                    End If

                    icomFreqTickCount = TimeGetTime

                Case &H26
                    ' Command code 26 is the response when we ask for the mode, data mode and filter width.

                    If TempString.Length <> 20 Then
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                        Exit Sub
                    End If
                    ' Types 1 and 2 keep only selector 00 and type 3 keeps only 01. Any other
                    ' selector is decoded by both.
                    Select Case (Mid(TempString, 11, 2))
                        Case "00"
                            If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                        Case "01"
                            If RadioInterfaceType <> RadioCodes.kVFORadio Then Exit Sub

                    End Select

                    'Mode
                    icomLastMode2 = CShort(Val(Mid$(TempString, 15, 2)))

                    ' Val reads the hex pair as decimal, so 12 and 18 match the pairs "12" and
                    ' "18", and a pair containing A to F reads only its leading digits. Unlisted
                    ' values leave Mode unchanged.
                    Select Case CShort(Val(Mid(TempString, 13, 2)))
                        Case 0
                            If icomLastMode2 = 0 Then
                                Mode = "LSB"
                            Else
                                Mode = "AFSK"
                            End If
                        Case 1
                            If icomLastMode2 = 0 Then
                                Mode = "USB"
                            Else
                                Mode = "AFSK-R"
                            End If
                        Case 2
                            Mode = "AM"
                        Case 3
                            Mode = "CW"
                        Case 4
                            Mode = "RTTY"
                        Case 5
                            Mode = "FM"
                        Case 6
                            Mode = "WFM"
                        Case 7
                            Mode = "CW-R"
                        Case 8
                            Mode = "RTTY-R"
                        Case 12, 18
                            Mode = "PSK"
                        Case 13, 19
                            Mode = "PSK-R"
                    End Select

                    If Mode <> LastMode Then
                        RaiseModeChange()
                        InitiateInterrupt()
                    End If
                    sourceData = CShort(Val(Mid(TempString, 17, 2)))
                    ' 1 is wide and 2 is narrow; other filter numbers keep the previous setting.
                    Select Case sourceData
                        Case 1
                            IsBandwidthNarrow = False
                        Case 2
                            IsBandwidthNarrow = True
                    End Select


                Case &H7
                    ' Command code 7 is the query and response to select VFO A or B.
                    ' Note that with ICOM radios, there are up to four VFOs: A, B, Main and Sub,
                    ' knowing that there are multiple VFOs is important.
                    ' Also, a second selectable receiver exists for some rigs where VFO A (Main)
                    ' and B (Sub) can each be diversity receivers.
                    ' FEFE(response address)(control addr)E0(command code)(receiver)FD
                    ' 43                      07                       FD
                    ' 42                      07          00           FD
                    ' 42                      07          01           FD

                    If TempString.Length <> 16 Then
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                        Exit Sub
                    End If

                    Select Case (Mid(TempString, 11, 2))
                        Case "C2"
                            IsDualReceive = Mid(TempString, 13, 2) = "01"
                        Case "D2"
                            IsVFOA = Mid(TempString, 13, 2) = "00"
                    End Select

                Case &H0, &H3, &H5
                    ' Commands that can return a frequency
                    ' Command code 5 is the response when we try to poll the radio to
                    ' get its extended status
                    ' The response is
                    ' FE FE E0(DATAADDR) 5 (4 Byte BCD/Little Endian Array).

                    ' The expected response from polling the radio for its VFOA frequency is
                    ' FE FE E0(DATAADDR) 0 (5 byte BCD/Little Endian Array)FD

                    ' The expected response from polling the radio for its VFOB frequency is
                    ' FE FE E0(DATAADDR) 3 (5 byte BCD/Little Endian Array)FD

                    ' For example to poll address 0x04, here is the request and the response from the radio,
                    ' respectively, for VFO A, VFO B and Update Freq on a IC-7800 radio. 
                    ' Request                Response
                    ' FE FE 04 E0 08 FD,  FE FE E0 04 00 02 00 01 24 01 FD,
                    ' FE FE 04 E0 0a FD,  FE FE E0 04 03 02 00 01 24 01 FD,
                    ' FE FE 04 E0 05 FD,  FE FE E0 04 00 02 00 01 24 01 00 02 00 01 24 01 FD, *

                    If RadioCodes.IsIcomPollingRadio(RadioNr) Then
                        Exit Sub
                    End If

                    ' Twenty characters are the least that holds four frequency bytes plus FD.
                    If Len(TempString) < 20 Then
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                        Exit Sub
                    End If
                    If IsVFOA = True Then
                        Select Case Port.RadioType
                            Case PortRadioType.IC718
                                ' The IC-718 sends four frequency bytes (FD at 19) and other
                                ' models five (FD at 21). A frame with the other model's length is
                                ' dropped.
                                If Mid(TempString, 21, 2) = "FD" Then Exit Sub
                                RXFrequency = DecodeIcomFrequency(Mid(TempString, 11, 8)) + TrvrOffset + DigiOffset
                            Case Else
                                If Mid(TempString, 19, 2) = "FD" Then Exit Sub
                                RXFrequency = DecodeIcomFrequency(Mid(TempString, 11, 10)) + TrvrOffset + DigiOffset
                        End Select
                        ' In split, a frequency equal to VFO B is not stored as A while sending or
                        ' not receiving, unless the main-select code is configured.
                        If Not IsRadioCode(RadioCodes.sSelectMain(RadioNr)) AndAlso RXFrequency = VFOBFrequency AndAlso IsSplit = True Then
                            If SharedCode.IsSending OrElse Not isRX Then Exit Sub
                        End If
                        If IsConfirmedVFOAFrequency(RXFrequency) Then
                            VFOAFrequency = RXFrequency
                        End If
                    Else

                        Select Case Port.RadioType
                            Case PortRadioType.IC718
                                If Mid(TempString, 21, 2) = "FD" Then Exit Sub
                                RXFrequency = DecodeIcomFrequency(Mid(TempString, 11, 8)) + TrvrOffset + DigiOffset
                            Case Else
                                If Mid(TempString, 19, 2) = "FD" Then Exit Sub
                                RXFrequency = DecodeIcomFrequency(Mid(TempString, 11, 10)) + TrvrOffset + DigiOffset
                        End Select

                        ' The same holds for VFO B: a frequency equal to VFO A is not stored while
                        ' sending in split.
                        If Not IsRadioCode(RadioCodes.sSelectMain(RadioNr)) AndAlso RXFrequency = VFOAFrequency AndAlso IsSplit = True Then
                            If SharedCode.IsSending OrElse Not isRX Then Exit Sub
                        End If
                        If Port.RadioType <> PortRadioType.IC9700 Then
                            If IsConfirmedVFOBFrequency(RXFrequency) Then
                                VFOBFrequency = RXFrequency
                            End If
                        Else
                            'For Icom 9700:
                            'If IF command is sent to radio, radio returns both freq.s with single response (if split is off) - just accept it
                            'If split is on or after second IF response, only do update for Sub band (allows split xmit on A/B bands
                            If IcomCnt < 12 Then
                                If IsConfirmedVFOBFrequency(RXFrequency) Then
                                    VFOBFrequency = RXFrequency
                                End If
                            End If
                        End If
                    End If

                    ' If it's more than 200 ms since we last polled, signal an interrupt to process the next poll item.
                    If CLng(TimeGetTime - icomFreqTickCount) > 200L Then
                        InitiateInterrupt()
                    End If

                    icomFreqTickCount = TimeGetTime
                    IsRadioTimeout(RadioNr, False, False)

                Case &HFB
                    ' FB was an acknowledgement that we sent a setfrequency command (code 05) that was OK.
                    ' Now, as of 2.4.0, we do not even consider this.
                    Exit Sub

                Case &HFA
                    Select Case RadioInterfaceType
                        Case RadioCodes.kVFORadio
                            Exit Sub
                        Case Else

                            ' This is the NG response that the operator requested a change to an invalid 
                            ' frequency. FEFE(response address)(control addr)FA , 638000 for example
                            CmdManager.GotBadResponse()
                            Exit Sub
                    End Select


                Case &HF
                    ' Command code 15 can happen when the operator
                    ' presses a button on the radio. The radio reports the split state.
                    ' FE   FE   (dataaddr)   E0   F   00(operation)   FD  ' Split Off
                    ' 42   FE   E0           0f   00                    FD  '= Split OFF
                    ' 42   FE   E0           0f   01                    FD  '<= Split ON


                    If Len(TempString) <> 14 Then
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                        Exit Sub
                    End If

                    ' The report is applied only when the split query code is configured;
                    ' otherwise it changes nothing.
                    If IsRadioCode(RadioCodes.sGetSplit(RadioNr)) Then
                        Select Case Mid(TempString, 11, 2)
                            Case "00"
                                IsSplit = False

                                ' In SO2V with dual receive configured and radio 2 active, the
                                ' split flag is stored inverted.
                                If IsSO2V = True AndAlso IsRadioCode(RadioCodes.sDualRxOn(RadioNr)) AndAlso Station.ActiveRadio.RadioNr = 2 Then
                                    ' Get us to see a split condition if Radio = RR
                                    ' This allows us to reverse a Dual Rx return state
                                    ' similar to the target radio
                                    IsSplit = True
                                End If

                            Case "01"
                                IsSplit = True
                                If IsSO2V = True AndAlso IsRadioCode(RadioCodes.sDualRxOn(RadioNr)) AndAlso Station.ActiveRadio.RadioNr = 2 Then
                                    ' Get us to see a non-split condition if Radio = RR
                                    ' This allows us to reverse a Dual Rx return state
                                    ' similar to the target radio
                                    IsSplit = False
                                End If

                            Case Else
                                ' Any value other than 00 or 01 reads as split off.
                                IsSplit = False
                        End Select
                    End If
                Case &H1, &H4
                    ' Command code 1 is the response when we ask for the mode and selected filter width.
                    ' Command code 4 is the response when we ask for the mode and selected filter width for
                    ' VFO B (main?)
                    ' The reply from polling the radio for its mode using operation 02 when the radio
                    ' is reporting that VFO A is receiver is:
                    ' FEFE(response address)(control addr)E0(command code)(mode)(filter)FD
                    ' 43                       01                            FD
                    ' 42                       01                         03 FD

                    If Len(TempString) < 7 Then
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                        Exit Sub
                    End If

                    ' Unless the data-mode code is configured, the stored data-mode value is
                    ' cleared next, so a stale value cannot turn LSB or USB into AFSK.
                    If RadioCodes.IsIcomPollingRadio(RadioNr) Then Exit Sub


                    ' Byte 5 is the mode and byte 6 is the second selection (CW-L vs CW-W, for example)
                    If IsRadioCode(RadioCodes.sGetDigMode(RadioNr)) = False Then
                        ' Radio not in data mode
                        icomLastMode2 = 0
                    End If

                    ' Mode is decoded only for VFO A on types 1 and 2 or for VFO B on type 3. The
                    ' radio timeout below runs either way.
                    If (IsVFOA = True AndAlso RadioInterfaceType = RadioCodes.kRelayRadio) _
                        OrElse (IsVFOA = False AndAlso RadioInterfaceType = RadioCodes.kVFORadio) _
                        OrElse (IsVFOA = True AndAlso RadioInterfaceType = RadioCodes.kNormalRadio) Then
                        Select Case CShort(Val(Mid(TempString, 11, 2)))
                            Case 0
                                If icomLastMode2 = 0 Then
                                    Mode = "LSB"
                                Else
                                    Mode = "AFSK"
                                End If
                            Case 1
                                If icomLastMode2 = 0 Then
                                    Mode = "USB"
                                Else
                                    Mode = "AFSK-R"
                                End If
                            Case 2
                                Mode = "AM"
                            Case 3
                                Mode = "CW"
                            Case 4
                                Mode = "RTTY"
                            Case 5
                                Mode = "FM"
                            Case 6
                                Mode = "WFM"
                            Case 7
                                Mode = "CW-R"
                            Case 8
                                Mode = "RTTY-R"
                            Case 12, 18
                                Mode = "PSK"
                            Case 13, 19
                                Mode = "PSK-R"
                        End Select
                        ' A missing filter byte reads as 0 and keeps the previous bandwidth.
                        filterwidth = CShort(Val(Mid(TempString, 13, 2)))
                        Select Case Port.RadioType
                            'IC7100 will return different values
                            Case PortRadioType.IC7100
                                ' On the IC-7100, 2 and 4 are wide and 3 and 5 are narrow.
                                Select Case filterwidth
                                    Case 2
                                        IsBandwidthNarrow = False
                                    Case 3
                                        IsBandwidthNarrow = True
                                    Case 4
                                        IsBandwidthNarrow = False
                                    Case 5
                                        IsBandwidthNarrow = True
                                End Select
                            Case Else
                                Select Case filterwidth
                                    Case 1
                                        IsBandwidthNarrow = False
                                    Case 2
                                        IsBandwidthNarrow = True
                                End Select
                        End Select


                        If Mode <> LastMode Then
                            RaiseModeChange()
                            InitiateInterrupt()

                        End If
                    End If

                    Dim tempRadioNr As Short = RadioNr
                    IsRadioTimeout(tempRadioNr, False, False)
                    RadioNr = tempRadioNr
                Case &H14
                    ' Command code 14 is used to process a response to a query of audio gain
                    If Len(TempString) < 18 Then
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                        Exit Sub
                    End If
                    ' The level is two BCD bytes from character 13. Starting at 14 skips the
                    ' leading digit, so "0128" reads as 128. Values outside 0 to 255 are ignored.
                    value1 = CShort(Val(Mid(TempString, 14, 3)))
                    If (value1 > -1 AndAlso value1 < 256) Then
                        AFGain = value1
                    End If

                Case &H16
                    ' Command code 16 is used to process a response to diversity query
                    ' FEFE(response address)(control addr)E0(command code)01FD
                    If Len(TempString) < 16 Then
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                        Exit Sub
                    End If
                    IsDiversity = Mid(TempString, 13, 2) = "01"
                    ' Dual receive is set locally at once, so these commands are queued once per
                    ' change rather than on every diversity reply.
                    If IsDiversity = True AndAlso IsDualReceive = False Then
                        'We cannot be in diversity mode without being in Dual receive mode.
                        'Since almost all icoms change to dual receive when one goes into
                        'diversity, assume the worst an set both the radio to DualRX on
                        CmdManager.Add(3, RadioCodes.sDualRxOn(RadioNr), "")
                        CmdManager.Add(5, RadioCodes.sSplitOff(RadioNr), "")
                        CmdManager.Add(1, RadioCodes.sAEqualB(RadioNr), "")
                        IsDualReceive = True
                        ' Outside SO2R, OtherRadio is marked dual receive as well.
                        If IsSO2R = False Then
                            OtherRadio.IsDualReceive = True
                        End If
                    End If

                Case &H1A
                    ' Command code 1A is used to process a response to a query of the selected filter width
                    ' with a command sub code of 06.
                    ' The response from polling the radio for its selected filter width using subcommand 06 is:
                    ' FE FE E0    42             1A              06            00            12    FD
                    ' addr        control        command code    subcode       filter width  dsp   term code
                    '                                                          (00/01/02)          (normally FD)

                    If RadioCodes.IsIcomPollingRadio(RadioNr) Then
                        Exit Sub
                    End If

                    Select Case Port.RadioType
                        Case PortRadioType.IC705
                            If Len(TempString) < 18 Then
                                If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                                Exit Sub
                            End If
                            ' The IC-705 answers with sub code 04 and others with 06. The value
                            ' from character 13 becomes the data-mode value that the next mode
                            ' decode uses.
                            If 4 <> Val(Mid$(TempString, 11, 2)) Then Exit Sub
                            ' Set the variable to the BW indication.
                            icomLastMode2 = CShort(Val(Mid$(TempString, 13, 2)))
                        Case Else
                            If Len(TempString) < 16 Then
                                If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                                Exit Sub
                            End If
                            If 6 <> Val(Mid$(TempString, 11, 2)) Then Exit Sub
                            ' Set the variable to the BW indication.
                            icomLastMode2 = CShort(Val(Mid$(TempString, 13, 2)))
                    End Select

                Case &H21
                    ' Command code 21 is the response when we ask for the RIT offset (sub code 00)
                    ' or for the RIT on/off state (other sub codes).
                    If Len(TempString) < 14 Then
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                        Exit Sub
                    End If
                    ' Sub code 00 carries a three-byte offset from character 13 and needs 18
                    ' characters; a shorter reply is skipped without a bad-reply count. Other sub
                    ' codes carry the on/off flag.
                    If Val(Mid(TempString, 11, 2)) = 0 Then
                        If Len(TempString) < 18 Then Exit Sub
                        RITFrequency = DecodeIcomRitFreq(Mid(TempString, 13, 6))
                    Else
                        IsRITOn = Not (Val(Mid(TempString, 13, 2)) = 0)
                    End If

                Case &H27
                    ' This is our feature to drag around the spectrum display.
                    ProcessIcomSpectrum(TempString)


                ' Any other command counts as a bad reply except on type 3.
                Case Else

                    If RadioInterfaceType <> RadioCodes.kVFORadio Then CmdManager.GotBadResponse()
                    Exit Sub

            End Select



        Catch ex As Exception
            SharedCode.LogError("InterpretIcomResponse - ErrRtn: " + FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try

    End Sub

#Region "Icom Spectrum"
    Private Sub ProcessIcomSpectrum(ByVal aString As String)
        Try
            ' Exceptions from a handler are shown here and never reach the caller's Catch. With no
            ' handler attached nothing happens.
            RaiseEvent ProcessSpectrum(aString)

        Catch ex As Exception
            ShowMessage(ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Pairs are little-endian BCD, least significant first, and Val reads each as decimal. The sum
    ''' is divided by 1000, so "0000001400" gives 14000. Eight characters use four pairs, more than
    ''' eight use five, and exactly twelve use six.
    ''' </summary>
    Public Function DecodeIcomFrequency(ByRef aString As String) As Double
        Dim ChA, ChB, ChC, ChD As Short
        Dim ChE As Short = 0
        Dim ChF As Short = 0

        ChA = CShort(Val(Mid$(aString, 1, 2)))
        ChB = CShort(Val(Mid$(aString, 3, 2)))
        ChC = CShort(Val(Mid$(aString, 5, 2)))
        ChD = CShort(Val(Mid$(aString, 7, 2)))
        If Len(aString) > 8 Then
            ChE = CShort(Val(Mid$(aString, 9, 2)))
        End If
        If Len(aString) = 12 Then
            ChF = CShort(Val(Mid$(aString, 11, 2)))
        End If
        DecodeIcomFrequency = CDbl((ChF * 10000000000.0#) + (ChE * 100000000.0#) + (ChD * 1000000.0#) + (ChC * 10000.0#) + (ChB * 100.0#) + ChA) / 1000.0#

    End Function

End Class
End Namespace
