' Turns CAT replies from the radio into RadioInterface state. Text replies are read by fixed
' character positions into the VFO, split, RIT/XIT, gain, VOX and mode properties: Yaesu-style
' two-letter commands go through InterpretYaesu4Response, and Kenwood-style IF strings go through
' KenwoodIFResponse. The binary receivers for several Yaesu models move whatever bytes are waiting
' on the port into a buffer field kept per model. They cut fixed-length packets from that buffer
' and pass them to InterpretResponse. Because the buffers live in fields, bytes left over from one
' call are joined to the bytes read in the next call, and the ReDim to an empty array is what
' discards them. A change of mode is reported by RaiseModeChange or by the ModeChange event.
Imports System.IO.Ports
Imports NAudio
Imports NAudio.Wave
Imports NAudio.CoreAudioApi
Imports NAudio.Wave.SampleProviders
Imports AlleRel.Net

Namespace AlleRel.Net
Partial Public Class RadioInterface
    
    ''' <summary>
    ''' Chooses a branch from the first two characters, checks the reply length where a branch needs
    ''' it, and then writes the fields read at fixed 1-based positions (Mid). A conversion error
    ''' anywhere, such as a non-digit reaching CShort or CDbl, goes to the Catch block and not to
    ''' the length-error path.
    ''' </summary>
    Public Sub InterpretYaesu4Response(ByRef aStr As Object)
        ' The mode is captured before any parsing so that the IF and OI branches can tell whether
        ' their mode decode changed it.
        Dim mymode As String = Me.Mode

        Try

            Dim astr1 As String = CStr(aStr)

            Select Case Mid(astr1, 1, 2)
                Case "VS" 'Which VFO is active
                    ' A valid reply such as "VS1;" is exactly 4 characters long, and its third
                    ' character selects the VFO: "0" means VFO A and anything else means VFO B.
                    If Len(astr1) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretYaesu4Response - VS string length error: " & astr1, "", False)
                        Exit Sub
                    End If

                    ' A VFO radio ignores this reply, and the check runs only after the length
                    ' check, so a malformed reply is still logged.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    If Mid(astr1, 3, 1) = "0" Then
                        Me.IsVFOA = True
                    Else
                        Me.IsVFOA = False
                    End If

                    ' A relay radio mirrors the active VFO onto OtherRadio so that both interfaces
                    ' agree.
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        OtherRadio.IsVFOA = Me.IsVFOA
                    End If

                Case "FT" 'Is radio in Split mode
                    If Len(astr1) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretYaesu4Response - FT string length error: " & astr1, "", False)
                        Exit Sub
                    End If

                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    ' Split is mirrored onto OtherRadio for every interface type that reaches this
                    ' point, not only for relay radios.
                    If Mid(astr1, 3, 1) = "0" Then
                        Me.IsSplit = False
                        OtherRadio.IsSplit = Me.IsSplit
                    Else
                        Me.IsSplit = True
                        OtherRadio.IsSplit = Me.IsSplit
                    End If

                Case "AG"
                    ' In this branch the type check comes before the length check, so a VFO radio
                    ' never logs a malformed AG reply.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    If Len(astr1) <> 7 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretYaesu4Response - AG string length error: " & astr1, "", False)
                        Exit Sub
                    End If

                    ' For example, "AG0128;" sets AFGain to 128. A reply whose third character is
                    ' not "0" passes the length check but changes nothing.
                    If Mid(astr1, 3, 1) = "0" Then
                        Me.AFGain = CShort(Mid(astr1, 4, 3))
                    End If

                Case "MG"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    If Len(astr1) <> 6 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretYaesu4Response - MG string length error: " & astr1, "", False)
                        Exit Sub
                    End If

                    ' For example, "MG050;" sets MicLevel to 50. A level of zero is ignored, so
                    ' MicLevel never becomes 0 from this reply.
                    If CShort(Mid(astr1, 3, 3)) > 0 Then
                        Me.MicLevel = CShort(Mid(astr1, 3, 3))
                    End If
                Case "VX"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    ' The length is not checked here. While sending, a reply showing VOX off does
                    ' not clear Vox, so only an idle radio can turn it off.
                    If CShort(Mid(astr1, 3, 1)) = 1 Then
                        Me.Vox = True
                    Else
                        If Not IsSending Then
                            Me.Vox = False
                        End If

                    End If
                Case "IF" 'Which frequency is active
                    ' The reply is a 28-character frame: characters 6 to 14 hold the frequency, 15
                    ' the RIT sign, 16 to 19 the RIT digits, 20 and 21 the RIT and XIT flags, 22
                    ' the mode code and 23 the VFO/memory flag.
                    If Len(astr1) <> 28 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretYaesu4Response - IF string length error: " & astr1, "", False)
                        Exit Sub
                    End If

                    ' The nine digits are divided by 1000, so "014074000" becomes 14074.
                    Dim IFFreq = CDbl(Mid(astr1, 6, 9)) / 1000
                    Dim TempFreq = IFFreq + Me.TrvrOffset + Me.DigiOffset
                    ' The transverter and digital offsets are added before the value is confirmed,
                    ' and the same sum is stored, so VFOAFrequency always includes both offsets.
                    If IsConfirmedVFOAFrequency(TempFreq) Then
                        Me.VFOAFrequency = IFFreq + Me.TrvrOffset + Me.DigiOffset
                    End If
                    ' The timeout bookkeeping runs on every well-formed IF reply, whether or not
                    ' the frequency was accepted and before the VFO-mode check.
                    IsRadioTimeout(Me.RadioNr, False, False)

                    ' A non-zero character 23 stops the decode after the frequency, so RIT, XIT
                    ' and mode keep their old values until the radio is back in VFO mode.
                    If CDbl(Mid(astr1, 23, 1)) <> 0 Then
                        ShowStatus("Put the radio in VFO mode", False, False, 1, False)
                        Exit Sub
                    End If

                    ' A VFO radio takes only the frequency from IF; the RIT, flag and mode fields
                    ' are left to the other interface.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        Exit Sub
                    End If

                    ' Val reads four digits, so "0150" gives 0.15. The sign at character 15 is
                    ' applied next, and "-" turns that into -0.15.
                    Me.RITFrequency = Val(Mid(astr1, 16, 4)) / 1000

                    If Mid(astr1, 15, 1) = "-" Then
                        Me.RITFrequency = Me.RITFrequency * -1
                    End If

                    If Mid(astr1, 20, 1) = "1" Then
                        Me.IsRITOn = True
                    Else
                        Me.IsRITOn = False
                    End If

                    If Mid(astr1, 21, 1) = "1" Then
                        Me.IsXITOn = True
                    Else
                        Me.IsXITOn = False
                    End If

                    ' Codes 4/B and 5/D both give FM and AM respectively. Any code not listed
                    ' leaves Mode unchanged.
                    Select Case Mid(astr1, 22, 1)
                        Case "1"
                            Me.Mode = "LSB"
                        Case "2"
                            Me.Mode = "USB"
                        Case "3"
                            Me.Mode = "CW"
                        Case "4", "B"
                            Me.Mode = "FM"
                        Case "5", "D"
                            Me.Mode = "AM"
                        Case "6"
                            Me.Mode = "RTTY"
                        Case "7"
                            Me.Mode = "CW-R"
                        Case "8"
                            Me.Mode = "AFSK"
                        Case "9"
                            Me.Mode = "RTTY-R"
                        Case "C"
                            Me.Mode = "AFSK-R"
                    End Select
                    ' RaiseModeChange fires only when the decoded mode differs from the mode
                    ' captured on entry to the method.
                    If mymode <> Me.Mode Then
                        RaiseModeChange()
                    End If

                Case "OI" 'What is VFO-B frequency
                    ' OI uses the same 28-character layout as IF but writes VFOBFrequency and
                    ' makes no timeout call.
                    If Len(astr1) <> 28 Then
                        ShowStatus("Radio sent invalid CAT data!", False, False, 1, False)
                        LogError("InterpretYaesu4Response - OI string length error: " & astr1, "", False)
                        Exit Sub
                    End If

                    Dim IFFreq = CDbl(Mid(astr1, 6, 9)) / 1000
                    Dim TempFreq = IFFreq + Me.TrvrOffset + Me.DigiOffset
                    If IsConfirmedVFOBFrequency(TempFreq) Then
                        Me.VFOBFrequency = IFFreq + Me.TrvrOffset + Me.DigiOffset
                    End If
                    If CDbl(Mid(astr1, 23, 1)) <> 0 Then
                        ShowStatus("Put the radio in VFO mode", False, False, 1, False)
                        Exit Sub
                    End If

                    ' The guard is the reverse of the IF branch: only a VFO radio goes on to
                    ' decode RIT, XIT and mode from the VFO B reply.
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        Exit Sub
                    End If


                    Me.RITFrequency = Val(Mid(astr1, 16, 4)) / 1000

                    If Mid(astr1, 15, 1) = "-" Then
                        Me.RITFrequency = Me.RITFrequency * -1
                    End If

                    If Mid(astr1, 20, 1) = "1" Then
                        Me.IsRITOn = True
                    Else
                        Me.IsRITOn = False
                    End If

                    If Mid(astr1, 21, 1) = "1" Then
                        Me.IsXITOn = True
                    Else
                        Me.IsXITOn = False
                    End If

                    Select Case Mid(astr1, 22, 1)
                        Case "1"
                            Me.Mode = "LSB"
                        Case "2"
                            Me.Mode = "USB"
                        Case "3"
                            Me.Mode = "CW"
                        Case "4", "B"
                            Me.Mode = "FM"
                        Case "5", "D"
                            Me.Mode = "AM"
                        Case "6"
                            Me.Mode = "RTTY"
                        Case "7"
                            Me.Mode = "CW-R"
                        Case "8"
                            Me.Mode = "AFSK"
                        Case "9"
                            Me.Mode = "RTTY-R"
                        Case "C"
                            Me.Mode = "AFSK-R"
                    End Select
                    If mymode <> Me.Mode Then
                        RaiseModeChange()
                    End If


                ' A reply with an unrecognised prefix is both raised to listeners and logged. The
                ' method does not try to resynchronise the stream.
                Case Else
                    RaiseEvent UnknownResponse(astr1)
                    LogError("InterpretYaesu4Response - UnknownResponse: " & astr1, "", False)
            End Select

        Catch ex As Exception
            ' The original object is formatted for the log before HandleCatError deals with the
            ' exception.
            LogError("InterpretYaesu4Response - ErrRtn: " & FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the last IF string that was fully decoded, and is compared against the next one to
    ''' decide whether ModeChange fires.
    ''' </summary>
    Private LastKenwoodIF As String

    ''' <summary>
    ''' Reads a Kenwood-style IF string by fixed positions: split at character 33, VFO at 31, RIT at
    ''' 18 or 19, the RIT and XIT flags at 24 and 25, and the mode at 30. For an Elecraft K2 only
    ''' VFO, split and RIT are updated, and the mode and change event are skipped.
    ''' </summary>
    Public Sub KenwoodIFResponse(ByRef aString As Object, ByVal IsDataMode As Boolean)
        Dim IsDataMode0, IsDataMode1, IsData2 As Boolean

        If Port.RadioType <> RadioType.Elecraft_K2 Then
            Me.IsSplit = (Mid(aString, 33, 1) = "1")
            Me.IsVFOA = (Mid(aString, 31, 1) = "0")
        Else
            ' When SO2V is off on a K2, VFO A is always active and only split is read. When SO2V
            ' is on, SO2V_Split_VfoA decides both values.
            If IsSO2V = False Then
                Me.IsVFOA = True
                Me.IsSplit = (Mid(aString, 33, 1) = "1")
            Else
                ' The locals start from the current VFO and split values and are written back
                ' after the call, so whatever SO2V_Split_VfoA leaves in them becomes the new
                ' state.
                IsDataMode0 = Me.IsVFOA
                IsDataMode1 = Me.IsSplit
                IsData2 = (Mid(aString, 33, 1) = "1")
                SO2V_Split_VfoA(IsData2, IsDataMode0, IsDataMode1)
                Me.IsVFOA = IsDataMode0
                Me.IsSplit = IsDataMode1
            End If
        End If

        ' The TS-590SG RIT field is read as six characters from position 18 and every other radio
        ' as five from 19. Val stops at the first non-numeric character, so "+0150" gives 0.15.
        If Port.RadioType <> RadioType.Kenwood_TS590SG Then
            Me.RITFrequency = Val(Mid(aString, 19, 5)) / 1000
        Else
            Me.RITFrequency = Val(Mid(aString, 18, 6)) / 1000
        End If

        Me.IsRITOn = (Mid(aString, 24, 1) = "1")
        Me.IsXITOn = (Mid(aString, 25, 1) = "1")

        If Port.RadioType <> RadioType.Elecraft_K2 Then
            ' Each interface decodes the mode only for its own VFO: a relay radio stops when VFO B
            ' is active, and a VFO radio stops when VFO A is active. An early exit also leaves
            ' LastKenwoodIF unchanged.
            If RadioInterfaceType = RadioCodes.kRelayRadio AndAlso Me.IsVFOA = False Then Exit Sub 'NOTE: WE ARE NOT CHECKING RADIO NR. IF THERE IS A PROBLEM, THIS IS IT
            If RadioInterfaceType = RadioCodes.kVFORadio AndAlso Me.IsVFOA = True Then Exit Sub

            ' The Icom data-mode flag and the FT-100 model each remap some codes to AFSK modes. A
            ' code outside 1 to 9 leaves Mode unchanged.
            Select Case Mid(aString, 30, 1)
                Case "1"
                    If IsDataMode AndAlso Port.RadioType = RadioType.Icom Then
                        Me.Mode = "AFSK" 'In data mode, IC-706 represents data as LSB 
                    Else
                        Me.Mode = "LSB"
                    End If
                Case "2"
                    If IsDataMode AndAlso Port.RadioType = RadioType.Icom Then
                        Me.Mode = "AFSK-R" 'In data mode, IC-706 represents data as LSB. We should assume USB  
                    Else
                        Me.Mode = "USB"
                    End If
                Case "3"
                    Me.Mode = "CW"
                Case "4"
                    Me.Mode = "FM"
                Case "5"
                    Me.Mode = "AM"
                Case "6"
                    If Port.RadioType = RadioType.FT_100 Then
                        Me.Mode = "AFSK"
                    Else
                        Me.Mode = "RTTY"
                    End If
                Case "7"
                    Me.Mode = "CW-R"
                Case "8"
                    Me.Mode = "TUNE"
                Case "9"
                    If Port.RadioType = RadioType.FT_100 Then
                        Me.Mode = "AFSK-R"
                    Else
                        Me.Mode = "RTTY-R"
                    End If
            End Select
            ' For an FT-100, a relay radio pushes its decoded mode onto OtherRadio.
            If RadioInterfaceType = RadioCodes.kRelayRadio AndAlso Port.RadioType = RadioType.FT_100 Then
                OtherRadio.Mode = Me.Mode
            End If
            ' Only the text from character 19 onward is compared, so a change in any later field
            ' (RIT, flags, VFO, split or mode) raises ModeChange, while a change in the first 18
            ' characters alone does not.
            If Mid(LastKenwoodIF, 19) <> Mid(aString, 19) Then
                RaiseEvent ModeChange() 'in RadioInterface coming from all radio's, we do not check for a specific radio
            End If
            LastKenwoodIF = aString
        End If
    End Sub

    ''' <summary>
    ''' This buffer is Nothing until the receiver first runs, and afterwards it is emptied after
    ''' every read.
    ''' </summary>
    Private BytesReceivedFT990_1p2 As Byte()

    ''' <summary>
    ''' Reads the 1492-byte reply of the FT-990. The whole reply has to be present in one call,
    ''' because any other count is thrown away.
    ''' </summary>
    Private Sub RXFT990_1p2Comm(Optional ByVal ClearBuffer As Boolean = False)

        Dim ExpectedBytes As Short
        ExpectedBytes = 1492

        Try
            ' The first call only creates the empty buffer and reads nothing, so the port is
            ' drained from the second call onward.
            If IsNothing(BytesReceivedFT990_1p2) Then
                ReDim BytesReceivedFT990_1p2(-1)
                Exit Sub
            End If

            ' Clearing requests the information again through FT840_990GetInformation and then
            ' discards anything already buffered.
            If ClearBuffer Then
                FT840_990GetInformation(True, True)
                ReDim BytesReceivedFT990_1p2(-1)
                Exit Sub
            End If

            ' The loop runs while InBufferCount is non-zero, appending one byte at a time until
            ' the port reports no waiting bytes.
            While (Port.CYRETECCommPort.InBufferCount)
                BytesReceivedFT990_1p2 = ConcatByte(BytesReceivedFT990_1p2, Port.CYRETECCommPort.InpByte)
            End While

            ' Both shorter and longer counts are discarded without decoding, so a reply split
            ' across two calls is lost.
            If BytesReceivedFT990_1p2.Length = ExpectedBytes Then
                InterpretResponse(BytesReceivedFT990_1p2)
                ReDim BytesReceivedFT990_1p2(-1)
            Else
                ReDim BytesReceivedFT990_1p2(-1)
                Exit Sub
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private BytesReceivedFT8X7 As Byte()

    ''' <summary>
    ''' Reads fixed-size packets whose size depends on the model and keeps any partial tail for the
    ''' next call, unlike the FT-990 receiver.
    ''' </summary>
    Private Sub RxFT8X7Comm(Optional ByVal ClearBuffer As Boolean = False)
        Dim ExpectedBytes As Short

        Try
            ' ClearBuffer is honoured only for the FT-2000, the FT-450 and the default models. For
            ' the FT-900/897/817ND, FT-857 and FTdx1200 it is ignored and a normal read follows.
            Select Case Port.RadioType
                Case RadioType.FT_2000
                    ExpectedBytes = 37
                    If ClearBuffer = True Then
                        FT840_990GetInformation(True, False)
                        ReDim BytesReceivedFT8X7(-1)
                        Exit Sub
                    End If
                Case RadioType.FT_450
                    ExpectedBytes = 36
                    If ClearBuffer = True Then
                        FT840_990GetInformation(True, False)
                        ReDim BytesReceivedFT8X7(-1)
                        Exit Sub
                    End If
                Case RadioType.FT_900, RadioType.FT_897, RadioType.FT_817ND
                    ExpectedBytes = 7
                Case RadioType.FT_857
                    ExpectedBytes = 40
                Case RadioType.FTdx1200
                    ExpectedBytes = 5
                Case Else
                    ExpectedBytes = 23
                    If ClearBuffer = True Then
                        FT840_990GetInformation(True, False)
                        ReDim BytesReceivedFT8X7(-1)
                        Exit Sub
                    End If
            End Select

            If IsNothing(BytesReceivedFT8X7) Then
                ReDim BytesReceivedFT8X7(-1)
            End If

            While (Port.CYRETECCommPort.InBufferCount)
                BytesReceivedFT8X7 = ConcatByte(BytesReceivedFT8X7, Port.CYRETECCommPort.InpByte)
            End While

            ' A buffer holding more than one packet but fewer than two is treated as out of step
            ' and dropped. The default models also request the information again. For example, an
            ' FT-900 buffer of 10 bytes (expected 7) is dropped, while 14 bytes passes through.
            If BytesReceivedFT8X7.Length > ExpectedBytes Then
                Select Case Port.RadioType
                    Case RadioType.FT_900, RadioType.FT_897, RadioType.FT_817ND, RadioType.FT_857, RadioType.FTdx1200
                        If BytesReceivedFT8X7.Length < ExpectedBytes + ExpectedBytes Then
                            ReDim BytesReceivedFT8X7(-1)
                            Exit Sub
                        End If
                    Case Else
                        If BytesReceivedFT8X7.Length < ExpectedBytes + ExpectedBytes Then
                            FT840_990GetInformation(True, False)
                            ReDim BytesReceivedFT8X7(-1)
                            Exit Sub
                        End If
                End Select
            End If

            ' An exact packet is decoded and the buffer emptied. A longer buffer has its first
            ' packet decoded and keeps the rest.
            If BytesReceivedFT8X7.Length = ExpectedBytes Then
                InterpretResponse(BytesReceivedFT8X7)
                ReDim BytesReceivedFT8X7(-1)
            ElseIf BytesReceivedFT8X7.Length > ExpectedBytes Then
                InterpretResponse(LeftByte(BytesReceivedFT8X7, ExpectedBytes))
                BytesReceivedFT8X7 = RightByte(BytesReceivedFT8X7, BytesReceivedFT8X7.Length - ExpectedBytes)
            End If

            ' This decodes or recurses while at least one whole packet remains, so every complete
            ' packet is decoded in this call. A shorter tail stays in the buffer and is joined to
            ' the next bytes read.
            If BytesReceivedFT8X7.Length > ExpectedBytes AndAlso BytesReceivedFT8X7.Length < ExpectedBytes + ExpectedBytes Then
                InterpretResponse(LeftByte(BytesReceivedFT8X7, ExpectedBytes))
                BytesReceivedFT8X7 = RightByte(BytesReceivedFT8X7, BytesReceivedFT8X7.Length - ExpectedBytes)
            ElseIf BytesReceivedFT8X7.Length > ExpectedBytes - 1 Then
                RxFT8X7Comm()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Keeps a reference to the last 345-byte block that was checked, valid or not, because ReDim
    ''' gives BytesReceivedFt80c a new array and leaves the old one alone.
    ''' </summary>
    Private ReceivingBytes As Byte()

    Private BytesReceivedFt80c() As Byte

    ''' <summary>
    ''' Reads a 345-byte block, accepts it only if it passes fixed byte checks, and decodes just its
    ''' first 32 bytes.
    ''' </summary>
    Private Sub RxFt80cComm()
        Try

            If IsNothing(BytesReceivedFt80c) Then
                ReDim BytesReceivedFt80c(-1)
            End If

            While (Port.CYRETECCommPort.InBufferCount)
                BytesReceivedFt80c = ConcatByte(BytesReceivedFt80c, Port.CYRETECCommPort.InpByte)
            End While

            ' Any count other than exactly 345 is discarded, including a partial block that a
            ' later read would have completed.
            If BytesReceivedFt80c.Length = 345 Then
                ReceivingBytes = BytesReceivedFt80c
                Dim DataOK As Boolean = True
                If ReceivingBytes(1) <> 0 Then DataOK = False
                If ReceivingBytes(0) <> ReceivingBytes(7) Then DataOK = False
                If ReceivingBytes(13) <> ReceivingBytes(24) Then DataOK = False
                ' Byte 1 must already be 0 from the earlier check, so with And evaluating both
                ' sides this fails only when bytes 8 and 16 are both non-zero.
                If (ReceivingBytes(1) <> ReceivingBytes(8)) And (ReceivingBytes(1) <> ReceivingBytes(16)) Then DataOK = False
                If ReceivingBytes(9) = 0 AndAlso ReceivingBytes(10) = 0 AndAlso _
                   ReceivingBytes(11) = 0 AndAlso ReceivingBytes(12) = 0 Then DataOK = False
                If ReceivingBytes(17) = 0 AndAlso ReceivingBytes(18) = 0 AndAlso _
                   ReceivingBytes(19) = 0 AndAlso ReceivingBytes(20) = 0 Then DataOK = False

                If DataOK = False Then
                    ReDim BytesReceivedFt80c(-1)
                    ShowStatus("Radio Data Error", False, False, 1, False)
                    ' The error text stays on screen for 400 ms and is then cleared. The sleep
                    ' blocks the thread running this receiver for that time.
                    CW.sSleep(400)
                    ShowStatus("", False, False, 1, False)
                    Exit Sub
                End If

                ' Only the first 32 bytes of the validated block reach InterpretResponse, and the
                ' rest are discarded with the buffer.
                InterpretResponse(LeftByte(BytesReceivedFt80c, 32))
                IsRadioTimeout(Me.RadioNr, False, False)
                ReDim BytesReceivedFt80c(-1)
            Else
                ReDim BytesReceivedFt80c(-1)
                Exit Sub
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private BytesReceivedft757GXII() As Byte

    ''' <summary>
    ''' Reads 75-byte packets, decodes every complete one in the buffer and keeps a shorter tail for
    ''' the next call.
    ''' </summary>
    Private Sub RxFt757GXIIComm()
        Dim ExpectedBytes As Short

        ExpectedBytes = 75

        Try

            If IsNothing(BytesReceivedft757GXII) Then
                ReDim BytesReceivedft757GXII(-1)
            End If

            While (Port.CYRETECCommPort.InBufferCount)
                BytesReceivedft757GXII = ConcatByte(BytesReceivedft757GXII, Port.CYRETECCommPort.InpByte)
            End While

            ' IsRadioTimeout is called only when the buffer is exactly one packet long, not when a
            ' packet is cut from a longer buffer.
            If BytesReceivedft757GXII.Length = ExpectedBytes Then
                InterpretResponse(BytesReceivedft757GXII)
                IsRadioTimeout(Me.RadioNr, False, False)
                ReDim BytesReceivedft757GXII(-1)
            ElseIf BytesReceivedft757GXII.Length > ExpectedBytes Then
                InterpretResponse(LeftByte(BytesReceivedft757GXII, ExpectedBytes))
                BytesReceivedft757GXII = RightByte(BytesReceivedft757GXII, BytesReceivedft757GXII.Length - ExpectedBytes)
            End If

            ' The method recurses while at least one full packet remains, and each recursion
            ' drains the port again. For example, 160 bytes gives a decode with 85 left, then a
            ' recursion that decodes again with 10 left, which is kept.
            If BytesReceivedft757GXII.Length > ExpectedBytes - 1 Then
                RxFt757GXIIComm()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub


End Class
End Namespace
