Namespace AlleRel.Net
Partial Public Class RadioInterface

    'Hamlib Radio Properties
    'Hamlib defined modes
    '   RIG_MODE_NONE = 0,          /*!< None. */
    '          RIG_MODE_AM =           (1 <<  0), /*!< Amplitude Modulation */
    '          RIG_MODE_CW =           (1 <<  1), /*!< CW "normal" sideband */
    '          RIG_MODE_USB =          (1 <<  2), /*!< Upper Side Band */
    '          RIG_MODE_LSB =          (1 <<  3), /*!< Lower Side Band */
    '          RIG_MODE_RTTY =         (1 <<  4), /*!< Radio Teletype */
    '          RIG_MODE_FM =           (1 <<  5), /*!< Frequency Modulation */
    '          RIG_MODE_WFM =          (1 <<  6), /*!< Broadcast Wide FM */
    '          RIG_MODE_CWR =          (1 <<  7), /*!< CW "reverse" sideband */
    '          RIG_MODE_RTTYR =        (1 <<  8), /*!< RTTY "reverse" sideband */
    '          RIG_MODE_AMS =          (1 <<  9), /*!< Amplitude Modulation Synchronous */
    '          RIG_MODE_PKTLSB =       (1 << 10), /*!< Packet/Digital LSB mode (dedicated port) */
    '          RIG_MODE_PKTUSB =       (1 << 11), /*!< Packet/Digital USB mode (dedicated port) */
    '          RIG_MODE_PKTFM =        (1 << 12), /*!< Packet/Digital FM mode (dedicated port) */
    '          RIG_MODE_ECSSUSB =      (1 << 13), /*!< Exalted Carrier Single Sideband USB */
    '          RIG_MODE_ECSSLSB =      (1 << 14), /*!< Exalted Carrier Single Sideband LSB */
    '          RIG_MODE_FAX =          (1 << 15), /*!< Facsimile Mode */
    '          RIG_MODE_SAM =          (1 << 16), /*!< Synchronous AM double sideband */
    '          RIG_MODE_SAL =          (1 << 17), /*!< Synchronous AM lower sideband */
    '          RIG_MODE_SAH =          (1 << 18), /*!< Synchronous AM upper (higher) sideband */
    '          RIG_MODE_DSB =          (1 << 19), /*!< Double sideband suppressed carrier */
    '          RIG_MODE_FMN =          (1 << 20), /*!< FM Narrow. Since 2.2.0 */
    '          RIG_MODE_PKTAM =        (1 << 21), /*!< Packet/Digital AM mode (dedicated port). Since 3.1.0 */
    '          RIG_MODE_P25 =          (1 << 22), /*!< Project 25. Since 3.1.0 */
    '          RIG_MODE_DSTAR =        (1 << 23), /*!< D-Star. Since 3.1.0 */
    '          RIG_MODE_DPMR =         (1 << 24), /*!< DPMR. Since 4.0.0 */
    '          RIG_MODE_NXDNVN =       (1 << 25), /*!< NXDN-VN. Since 4.0.0 */
    '          RIG_MODE_NXDN_N =       (1 << 26), /*!< NXDN narrow-band. Since 4.0.0 */
    '          RIG_MODE_DCR =          (1 << 27), /*!< DCR. Since 4.0.0 */
    '          RIG_MODE_AMN =          (1 << 28), /*!< AM Narrow. Since 4.0.2 */
    '          RIG_MODE_PSK =          (1 << 29), /*!< BPSK. Since 4.2.0 */
    '          RIG_MODE_PSKR =         (1 << 30)  /*!< BPSK "reverse" sideband. Since 4.2.0 */
    'RIG_VFO_N(n) == ((n) == 0 ? RIG_VFO_MAIN : \
    '              (n) == 1 ? RIG_VFO_SUB : \
    '              (n) == 2 ? RIG_VFO_A : \
    '              (n) == 3 ? RIG_VFO_B : \
    '              (n) == 4 ? RIG_VFO_C : \
    '              (n) == 5 ? RIG_VFO_TX : \
    '              (n) == 6 ? RIG_VFO_RX : \
    '              (n) == 7 ? RIG_VFO_MEM : RIG_VFO_NONE)

    '#define RIG_VFO_MAIN    RIG_VFO_N(0) /*!< 'MAIN' VFO - with recent common architectures */
    '#define RIG_VFO_SUB     RIG_VFO_N(1) /*!< 'SUB' VFO - with recent dual receiver */
    '#define RIG_VFO_A       RIG_VFO_N(2) /*!< 'A' VFO - with most of rigs having 'A'/'B' VFO */
    '#define RIG_VFO_B       RIG_VFO_N(3) /*!< 'B' VFO - with most of rigs havinf 'A'/'B' VFO */
    Private Sub InterpretHamlibResponse(ByRef astr As Object)
        'Character from Hamlib, f=vfoa frequency, i=vfoa mode, n=is split 0 = not split', q=rit frequency start of each response
        'Buffer should containg something like: 
        '  get_split_freq: Filter
        '  Main: 0
        '  VFO: VFOA
        '  Split Freq (Hz): 00007063000
        '  get_mode: Filter
        '  Main: 0
        '  VFO: VFOA
        '  Mode: LSB
        '  Passband (Hz): 

        '  Filter
        '  Main: 0
        '  VFO: VFOB
        '  Rit (Hz): 0
        '  RPRT 0

        'For CW there is more:
        '✡get_split_freq: Filter
        'Main: 0
        'VFO: VFOA
        'Split Freq (Hz): 14161518
        'get_mode: Filter
        'Main: 0
        'VFO: VFOA
        'Mode: CW
        'Passband (Hz): 400
        'RPRT 0
        '✡get_freq: Filter
        'Main: 0
        'VFO: VFOA
        'Freq (Hz): 14159600

        Static IsThreadRunning As Boolean = False
        Dim buffer As String = ""
        Dim lines As String()
        Dim frequency As String = ""
        Dim SplitFrequency As Integer = 0
        Dim vfo As String = ""
        Dim filter As String = ""
        Dim str2 As String = ""
        Dim nextidx As Integer = 0
        Dim response As String = ""
        Dim LastResponseIdx As Integer = -1
        Try
            'Not sure there is more than one response in the current buffer
            'If there is we'll interpret the first one and try again.
            buffer = CType(astr, String)
            lines = buffer.Split(vbLf)
            ' A buffer starting with "R" is dropped whole, including any later responses it may
            ' hold.
            If Strings.Left(CType(astr, String), 1) = "R" Then Exit Sub 'don't inerpret the response to our VFO ping?

            ' Each pass reads one response: a header line containing "_", its value lines, and the
            ' closing RPRT line. response, frequency, vfo and filter are not reset between passes,
            ' so a trailing response with a header but no RPRT line of its own is applied with the
            ' previous return code. Trailing lines with no header are not applied.
            Do While LastResponseIdx < lines.Length - 1
                For nextidx = LastResponseIdx + 1 To lines.Length - 1
                    str2 = lines(nextidx)
                    Select Case True
                        Case str2.Contains("RPRT")
                            ' "RPRT 0" gives "0". An RPRT line with no space throws and is logged
                            ' by the Catch.
                            response = str2.Split(" "c)(1) 'the return code from Hamlib.
                            Exit For
                        Case str2.Contains("_")
                            frequency = str2
                            SplitFrequency = nextidx
                        Case str2.Contains(":")
                            ' Only the first and second lines after the header are captured. For
                            ' get_mode, the first holds the mode name and the second the passband.
                            ' For the frequency commands, the first holds the value in Hz.
                            If nextidx = SplitFrequency + 1 Then vfo = str2.Split(":"c)(1).Trim()
                            If nextidx = SplitFrequency + 2 Then filter = str2.Split(":"c)(1).Trim()
                        Case Else
                            'ignore

                    End Select
                Next
                ' After Exit For, nextidx is the index of the RPRT line, so the next pass starts
                ' just after it. If the For runs out without finding an RPRT line, nextidx becomes
                ' lines.Length and the Do loop ends.
                If nextidx > lines.Length - 1 AndAlso SplitFrequency <= LastResponseIdx Then Exit Do
                LastResponseIdx = nextidx

                ' A non-zero Hamlib return code stops the rest of the buffer from being read. If
                ' no RPRT line has been seen yet, response is empty and CDbl throws, which ends up
                ' in the Catch.
                If CDbl(response) <> 0 Then
                    'this is an error condition.
                    'could probably be more intelligent about this...
                    'however once should be enough...

                    AlleRelCommon.ShowMessage(frequency & " returned " & response)
                    Exit Sub
                End If


                If frequency.Split(":"c).First = "set_split_vfo" Then Exit Sub 'our response from set split, we'll ignore this
                Select Case frequency 'get set frequency.
                    Case "get_split_freq:"
                        'Remove possible decimal point here
                        'split VFO frequency
                        VFOBFrequency = Val(vfo) / 1000 + TrvrOffset + DigiOffset

                        ' Split is inferred by exact comparison with the stored VFO A value, so it
                        ' depends on an earlier get_freq having set A with the same offsets.
                        IsSplit = Not VFOAFrequency = VFOBFrequency
                    Case "get_freq:"
                        'vfoA

                        VFOAFrequency = Val(vfo) / 1000 + TrvrOffset + DigiOffset

                    Case "get_mode:"
                        'Something to think about doing here is setting default bandwidths below
                        'here the passband is specified as the return after the space in the mode statement (I think)
                        Select Case vfo 'this is the actual mode.
                            Case "LSB"
                                Mode = "LSB"
                                ' Narrow means a passband below 2700 Hz for SSB, 500 Hz for CW and
                                ' RTTY, and 8000 Hz for AM and FM. An empty passband reads as 0
                                ' and counts as narrow. A mode not listed leaves Mode unchanged.
                                IsBandwidthNarrow = Val(filter) < 2700
                            Case "USB"
                                Mode = "USB"
                                IsBandwidthNarrow = Val(filter) < 2700
                            Case "CW"
                                Mode = "CW"
                                IsBandwidthNarrow = Val(filter) < 500
                            Case "CWR"
                                ' Hamlib's CWR is stored as "CW-R", the spelling the other
                                ' interpreters use.
                                Mode = "CW-R"
                                IsBandwidthNarrow = Val(filter) < 500
                            Case "AM"
                                Mode = "AM"
                                IsBandwidthNarrow = Val(filter) < 8000
                            Case "FM"
                                Mode = "FM"
                                IsBandwidthNarrow = Val(filter) < 8000
                            Case "RTTY"
                                Mode = "RTTY"
                                IsBandwidthNarrow = Val(filter) < 500

                        End Select

                    Case "get_rit:"
                        'should probably get RIT frequency and XIT frequency at the same time here
                        'need to see what happens when you issue this command. Also do they need to be in normal or split mode to work.

                        RITFrequency = Val(vfo) / 1000
                    Case Else
                        ' The whole buffer is shown and passed to UnknownResponse, not just the
                        ' unrecognised response.
                        AlleRelCommon.ShowMessage(buffer)
                        AlleRelCommon.ShowMessage(frequency & " not processed " & vfo & " - " & filter)
                        RaiseEvent UnknownResponse(buffer)


                End Select
                ' Every response that gets this far resets the timeout for this radio.
                IsRadioTimeout(RadioNr, False, False)
            Loop
        Catch ex As Exception
            SharedCode.LogError("InterpretHamlibResponse - ErrRtn: " & AlleRelCommon.FormatString(buffer), "", False)
            HandleCatError(ex)

        End Try
    End Sub


    Private Sub InterpretRSResponse(ByRef Buffer As Object)
        'This will be more friendly for Ten-Tec Rigs like the Paragon, it is patterned after the Yaesu mode information.
        Dim str() As String
        Dim s As String
        Dim s1 As String
        Dim CurrentMode As String = Mode
        Try

            s = CStr(Buffer)
            If s.Length < 2 Then
                Exit Sub
            End If
            ' This protocol gives no receiver selection, so VFO A is always taken as the active
            ' one.
            IsVFOA = True
            s1 = Strings.Left(s, 1)

            Select Case s1
                Case "I"
                    ' Mid from position 2 takes the rest of the string, so the mode digit must be
                    ' the whole remainder. "I2" gives USB, while "I21" matches nothing, so Mode
                    ' stays as it was and no event is raised.
                    Select Case Strings.Mid(s, 2, s.Length)
                        Case "1" : Mode = "AM"
                        Case "2" : Mode = "USB"
                        Case "3" : Mode = "LSB"
                        Case "5" : Mode = "CW"
                        Case "6" : Mode = "RTTY"
                        Case "7" : Mode = "AFSK"
                        Case "8" : Mode = "FM"
                        Case Else
                    End Select

                    ' Comparing with the mode saved on entry raises the event only when the mode
                    ' actually changed.
                    If CurrentMode <> Mode Then
                        RaiseModeChange()
                    End If
                Case "F"
                    ' Any F reply resets the timeout, even one too short to be parsed.
                    IsRadioTimeout(RadioNr, False, False)

                    If s.Length > 5 Then
                        ' One value ("F14025000") updates VFO A only, copies A into B and turns
                        ' split off. Two comma-separated values update A and B separately and set
                        ' split. 14025000 Hz becomes 14025.0 kHz before offsets.
                        str = Strings.Split(Strings.Mid(s, 2, s.Length), ",")
                        If UBound(str) = 0 Then
                            ' Dividing the string by 1000 converts it implicitly, so a non-numeric
                            ' field throws and is logged below. The frequency is stored only when
                            ' the confirm check accepts it.
                            If IsConfirmedVFOAFrequency(Val(str(0) / 1000) + TrvrOffset + DigiOffset) Then
                                VFOAFrequency = Val(str(0) / 1000) + TrvrOffset + DigiOffset
                            End If
                            ' B takes A's value even when the confirm check left A unchanged.
                            VFOBFrequency = VFOAFrequency
                            IsSplit = False
                        Else
                            If IsConfirmedVFOAFrequency(Val(str(0) / 1000) + TrvrOffset + DigiOffset) Then
                                VFOAFrequency = Val(str(0) / 1000) + TrvrOffset + DigiOffset
                            End If
                            If IsConfirmedVFOBFrequency(Val(str(1) / 1000) + TrvrOffset + DigiOffset) Then
                                VFOBFrequency = Val(str(1) / 1000) + TrvrOffset + DigiOffset
                            End If
                            IsSplit = True
                        End If
                    End If
                Case Else
                    AlleRelCommon.ShowStatus("Radio Unknown Response: " & Buffer, False, False, 1, False)

            End Select
        Catch ex As Exception
            SharedCode.LogError("InterpretRSResponse - ErrRtn: " & AlleRelCommon.FormatString(Buffer), "", False)
            HandleCatError(ex)
        End Try
    End Sub

    Private Sub InterpretDx77(ByRef Buffer As Object)
        'This handles FTDX-5000 type interfaces
        Dim s As String
        Dim modeCode As String
        Dim f As Double
        Dim CurrentMode As String = Mode

        Try


            s = CStr(Buffer)
            Select Case Strings.Left(s, 4)
                Case "AL3I"
                    If Strings.Len(s) <> 11 Then Exit Sub
                    ' InStr returns a position, which counts as True when non-zero.
                    If Strings.InStr(s, "ON") Then
                        IsSplit = True
                    Else
                        IsSplit = False
                    End If
                Case "AL3G"
                    If Strings.Len(s) <> 13 Then Exit Sub
                    If Strings.InStr(s, "VFOA") Then
                        IsVFOA = True
                    Else
                        IsVFOA = False
                    End If
                Case "AL3H"
                    IsRadioTimeout(RadioNr, False, False)

                    ' The first seven characters are dropped. The rest must be exactly 27
                    ' characters: a two-digit mode code at positions 3-4 and two 10-digit
                    ' frequencies in Hz at 7-16 and 17-26.
                    s = Strings.Mid(s, 8)
                    If Strings.Len(s) <> 27 Then Exit Sub
                    ' The first frequency field belongs to the selected receiver, so the two
                    ' fields swap when VFO B is selected. IsVFOA comes from the last AL3G reply.
                    If IsVFOA Then
                        f = Val(Strings.Mid(s, 7, 10)) / 1000
                        If IsConfirmedVFOAFrequency(f + TrvrOffset + DigiOffset) Then
                            VFOAFrequency = Val(Strings.Mid(s, 7, 10)) / 1000 + TrvrOffset + DigiOffset
                        End If
                        f = Val(Strings.Mid(s, 17, 10)) / 1000
                        If IsConfirmedVFOBFrequency(f + TrvrOffset + DigiOffset) Then
                            VFOBFrequency = Val(Strings.Mid(s, 17, 10)) / 1000 + TrvrOffset + DigiOffset
                        End If
                    Else
                        f = Val(Strings.Mid(s, 7, 10)) / 1000
                        If IsConfirmedVFOBFrequency(f + TrvrOffset + DigiOffset) Then
                            VFOBFrequency = Val(Strings.Mid(s, 7, 10)) / 1000 + TrvrOffset + DigiOffset
                        End If
                        f = Val(Strings.Mid(s, 17, 10)) / 1000
                        If IsConfirmedVFOAFrequency(f + TrvrOffset + DigiOffset) Then
                            VFOAFrequency = Val(Strings.Mid(s, 17, 10)) / 1000 + TrvrOffset + DigiOffset
                        End If
                    End If
                    ' Both frequencies are always updated, but interface type 2 takes the mode
                    ' only while VFO A is selected, and type 3 only while VFO B is.
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        If Not IsVFOA Then Exit Sub
                    End If
                    If RadioInterfaceType = RadioCodes.kVFORadio Then
                        If IsVFOA Then Exit Sub
                    End If
                    modeCode = Strings.Mid(s, 3, 2)
                    Select Case modeCode
                        Case "00" : Mode = "LSB"
                        Case "01" : Mode = "USB"
                        Case "02" : Mode = "CW-R"
                        Case "03" : Mode = "CW"
                        Case "04" : Mode = "AM"
                        Case "05" : Mode = "FM"
                        Case Else
                    End Select

                    If CurrentMode <> Mode Then
                        RaiseModeChange()
                    End If

            End Select
        Catch ex As Exception
            SharedCode.LogError("InterpretDx77Response - ErrRtn: " & AlleRelCommon.FormatString(Buffer), "", False)
            HandleCatError(ex)
        End Try
    End Sub

    Private Function IgnorePoll() As Boolean
        ' This works as a one-shot flag: any non-zero IgnoreSwapsUntil makes exactly one call
        ' return True, and then it is cleared.
        If IgnoreSwapsUntil = 0 Then
            Return False
        End If
        IgnoreSwapsUntil = 0
        Return True
    End Function

    Public Sub InterpretJupiterResponse(ByRef Buffer As Object)
        'Let's do this right. Initially used the string functions but that seems too awkward. Working with it as an array of bytes seems 
        'better and less prone to errors.

        Dim RadioTypeOffset As Int16
        Dim Response() As Byte
        Dim CurrentMode As String = Mode
        Try

            Response = CType(Buffer, Byte())

            ' Every frame is a command letter, fixed-length data, and a carriage return (13) at a
            ' fixed position. A frame without the terminator in that position is ignored.
            Select Case Response(0)
                Case Asc("A")
                    If UBound(Response) < 5 Then Exit Sub
                    If Response(5) = 13 Then
                        ' The frequency is four bytes in Hz, most significant first. Bytes 0, 214,
                        ' 1, 40 give 14025000 Hz, stored as 14025.0 kHz with no transverter or
                        ' digital offset. CDbl on the first byte keeps the product from
                        ' overflowing Integer.
                        VFOAFrequency = ((CDbl(Buffer(1)) * 16777216) + (Buffer(2) * 65536) + (Buffer(3) * 256) + Buffer(4)) / 1000
                    End If
                Case Asc("B")
                    If UBound(Response) < 5 Then Exit Sub
                    If Response(5) = 13 Then
                        VFOBFrequency = ((CDbl(Buffer(1)) * 16777216) + (Buffer(2) * 65536) + (Buffer(3) * 256) + Buffer(4)) / 1000
                    End If
                Case Asc("N")  'response to sending a ";"
                    If UBound(Response) < 2 Then Exit Sub
                    If Response(2) = 13 Then
                        ' The split flag here is the raw byte 1, not the character "1" that the
                        ' Argonaut sends.
                        IsSplit = Response(1) = 1
                    End If
                    ' For interface type 2 the split state is copied to the other radio. This runs
                    ' even when the terminator check failed, so the current value is copied.
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        OtherRadio.IsSplit = IsSplit
                    End If
                Case Asc("O")
                    If UBound(Response) < 2 Then Exit Sub
                    If Response(2) = 13 Then
                        IsSplit = Response(1) = 1
                    End If
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        OtherRadio.IsSplit = IsSplit
                    End If
                Case Asc("M")
                    If UBound(Response) < 3 Then Exit Sub
                    If Response(3) = 13 Then
                        'With the Jupiter (USB) the second byte is always the mode
                        'With the HiQSDR (ethernet) it is the third byte.
                        'This is disappointing.
                        If Port.RadioType = 3 Then
                            RadioTypeOffset = CShort(1)
                        Else
                            RadioTypeOffset = 0
                        End If
                        ' The terminator is still expected at index 3 for both radio types.
                        Select Case Response(1 + RadioTypeOffset)
                            Case Asc("0") : Mode = "AM"
                            Case Asc("1") : Mode = "USB"
                            Case Asc("2") : Mode = "LSB"
                            Case Asc("3") : Mode = "CW"
                            Case Asc("4") : Mode = "FM"
                            Case Asc("5") : Mode = "CW-R"
                            Case Asc("6") : Mode = "RTTY"
                        End Select
                        If CurrentMode <> Mode Then
                            RaiseModeChange()
                        End If
                    End If
                Case Asc("U")
                    If UBound(Response) < 2 Then Exit Sub
                    ' The gain is taken as the raw byte, with no terminator check.
                    AFGain = Response(1)

            End Select


        Catch ex As Exception
            SharedCode.LogError("InterpretJupiterResponse - ErrRtn: " & AlleRelCommon.FormatString(Buffer), "", False)
            HandleCatError(ex)
        End Try


    End Sub

    Public Sub InterpretArgonautResponse(ByRef Buffer As Object)
        Dim CurrentMode As String = Mode
        Dim Response() As Byte

        Dim RadioTypeOffset As Int16

        Try
            Response = CType(Buffer, Byte())
            Select Case Response(0)
                Case Asc("A")
                    If UBound(Response) < 5 Then Exit Sub
                    If Response(5) = 13 Then
                        ' This has the same layout as the Jupiter frequency: four bytes in Hz,
                        ' most significant first, divided down to kHz, with no offsets.
                        VFOAFrequency = ((CDbl(Response(1)) * 16777216) + (Response(2) * 65536) + (Response(3) * 256) + Response(4)) / 1000
                    End If
                Case Asc("B")
                    If UBound(Response) < 5 Then Exit Sub
                    If Response(5) = 13 Then
                        VFOBFrequency = ((CDbl(Response(1)) * 16777216) + (Response(2) * 65536) + (Response(3) * 256) + Response(4)) / 1000
                    End If
                Case Asc("E")
                    If UBound(Response) < 3 Then Exit Sub
                    If Response(3) = 13 Then
                        ' Only an "EV" reply changes the selected VFO. Any byte other than "A"
                        ' selects B.
                        If (Response(1) = Asc("V")) Then
                            IsVFOA = Response(2) = Asc("A")
                        End If
                    End If
                Case Asc("O")
                    If UBound(Response) < 2 Then Exit Sub
                    If Response(2) = 13 Then
                        ' Here the split flag is the character "1", not a raw byte.
                        IsSplit = Response(1) = Asc("1")
                    End If
                Case Asc("M")
                    If UBound(Response) < 3 Then Exit Sub
                    If Response(3) = 13 Then
                        If Port.RadioType = 3 Then
                            RadioTypeOffset = 1
                        Else
                            RadioTypeOffset = 0
                        End If

                        ' Only codes 0 to 4 are known here. Others leave Mode unchanged and raise
                        ' no event.
                        Select Case Response(1 + RadioTypeOffset)
                            Case Asc("0") : Mode = "AM"
                            Case Asc("1") : Mode = "USB"
                            Case Asc("2") : Mode = "LSB"
                            Case Asc("3") : Mode = "CW"
                            Case Asc("4") : Mode = "FM"
                        End Select
                        If CurrentMode <> Mode Then
                            RaiseModeChange()
                        End If
                    End If
            End Select

        Catch ex As Exception
            SharedCode.LogError("InterpretArgonautResponse - ErrRtn: " & AlleRelCommon.FormatString(Buffer), "", False)
            HandleCatError(ex)
        End Try
    End Sub

End Class
End Namespace
