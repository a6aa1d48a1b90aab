' Holds the numeric radio-model codes and the per-radio tables of command strings, and fills those
' tables for a chosen model. SetUpRadioCodes first checks that the station, the radio and its port
' exist. It then wipes the radio's tables through LoadRadioCommandDefaults, runs the per-family
' setup routines and the filter setup in a fixed order, and falls back to Kenwood codes if no info
' command results. Every command table and most flags are arrays of three slots indexed by radio
' number, so the commands for each radio sit side by side in shared module state. DefaultIcomCode
' and BCDToByte are standalone helpers: one gives per-model Icom defaults, the other packs decimal
' digits two to a byte.
Option Explicit On

Namespace AlleRel.Net
Partial Module RadioCodes
    ''' <summary>
    ''' Per-radio Short slot, indices 0 to 2 like the command tables below; DefaultIcomCode returns
    ''' per-model values of the same Short type.
    ''' </summary>
    Public kIcomCode() As Short = New Short(2) {}

    Public Const kNone As Short = 0
    ''' <summary>
    ''' Model codes are grouped by family in fixed bands: Kenwood 100–199, Yaesu 200–299, Icom
    ''' 300–499, TenTec 500–549 and Flex 550–569. The kMin/kMax pairs mark those bands, so a new
    ''' model must take an unused number inside its family's band for tests against these bounds to
    ''' place it correctly.
    ''' </summary>
    Public Const kMinRadioCode As Short = 50
    Public Const kRs2000 As Short = 50
    Public Const kHamlib As Short = 55
    Public Const kDx77 As Short = 90
    Public Const kMinKenwood As Short = 100
    Public Const kMaxKenwood As Short = 199
    Public Const kKenwood As Short = 100
    Public Const kKenwoodSlow As Short = 101
    Public Const kTS480 As Short = 118
    Public Const kTS590 As Short = 120
    Public Const kTS890 As Short = 125
    Public Const kTS2000 As Short = 130
    Public Const kTS940 As Short = 140
    Public Const kTS990 As Short = 145
    Public Const kK2 As Short = 180
    Public Const kK3 As Short = 181
    Public Const kKX3 As Short = 182
    Public Const kK4 As Short = 183
    Public Const kExpertSDR As Short = 190
    Public Const kMinYaesu As Short = 200
    Public Const kMaxYaesu As Short = 299
    Public Const kFT100 As Short = 200
    Public Const kFTDX10 As Short = 201
    Public Const kFT450 As Short = 202
    Public Const kFTX1 As Short = 203
    Public Const kFT80c As Short = 204
    Public Const kFT757gxii As Short = 205
    Public Const kFT710 As Short = 206
    Public Const kFT817 As Short = 210
    Public Const kFT840 As Short = 215
    Public Const kFT847 As Short = 220
    Public Const kFT857 As Short = 225
    Public Const kFT890 As Short = 230
    Public Const kFT891 As Short = 231
    Public Const kFT897 As Short = 233
    Public Const kFT900 As Short = 235
    Public Const kFT920 As Short = 237
    Public Const kFT950 As Short = 240
    Public Const kFT990 As Short = 242
    Public Const kFT991 As Short = 243
    Public Const kFT991a As Short = 244
    Public Const kFT990_1p2 As Short = 245
    Public Const kFTDX101D As Short = 250
    Public Const kFT1000 As Short = 255
    Public Const kFT1000MP As Short = 256
    Public Const kFT1000MPSteppIR As Short = 257
    Public Const kFTDX1200 As Short = 270
    Public Const kFT2000 As Short = 272
    Public Const kFTDX3000 As Short = 283
    Public Const kFTDX5000 As Short = 285
    Public Const kFTDX9000 As Short = 290
    Public Const kMinIcom As Short = 300
    Public Const kMaxIcom As Short = 499
    Public Const kIC706 As Short = 300
    Public Const kIC706MKII As Short = 301
    Public Const kIC718 As Short = 302
    Public Const kIC275 As Short = 303
    Public Const kIC706MKIIG As Short = 304
    Public Const kIC475 As Short = 305
    Public Const kIC703 As Short = 306
    Public Const kIC707 As Short = 307
    Public Const kIC725 As Short = 308
    Public Const kIC726 As Short = 309
    Public Const kIC728 As Short = 310
    Public Const kIC705 As Short = 311
    Public Const kIC78 As Short = 312
    Public Const kIC735 As Short = 320
    Public Const kIC9100 As Short = 325
    Public Const kIC736 As Short = 330
    Public Const kIC821 As Short = 331
    Public Const kIC7300 As Short = 335
    Public Const kIC7300MK2 As Short = 336
    Public Const kIC737 As Short = 340
    Public Const kIC738 As Short = 341
    Public Const kIC746 As Short = 344
    Public Const kIC746Pro As Short = 345
    Public Const kIC7410 As Short = 346
    Public Const kIC751 As Short = 350
    Public Const kIC905 As Short = 351
    Public Const kIC756 As Short = 360
    Public Const kIC756Pro As Short = 370
    Public Const kIC756Pro2 As Short = 373
    Public Const kIC756Pro3 As Short = 374
    Public Const kIC761 As Short = 376
    Public Const kIC765 As Short = 380
    Public Const kIC7700 As Short = 381
    Public Const kIC775 As Short = 390
    Public Const kIC910 As Short = 391
    Public Const kIC7100 As Short = 392
    Public Const kIC7200 As Short = 393
    Public Const kIC7600 As Short = 394
    Public Const kIC781 As Short = 395
    Public Const kIC7000 As Short = 396
    Public Const kIC7800 As Short = 397
    Public Const kIC1275 As Short = 398
    Public Const kIC7610 As Short = 399
    Public Const kIC7760 As Short = 400
    Public Const kIC7850_51 As Short = 410
    Public Const kIC9700 As Short = 460
    ''' <summary>
    ''' kXiegu_G90 (498) and kOmniVI (499) sit at the top of the Icom band, so they fall within
    ''' kMinIcom to kMaxIcom, and DefaultIcomCode gives both of them values.
    ''' </summary>
    Public Const kXiegu_G90 As Short = 498
    Public Const kOmniVI As Short = 499
    Public Const kMinTenTec As Short = 500
    Public Const kMaxTenTec As Short = 549
    Public Const kOrion As Short = 500
    Public Const kEagle As Short = 510
    Public Const kJupiter As Short = 520
    Public Const kOmniVII As Short = 525
    Public Const kArgonaut As Short = 540
    Public Const kMinFlex As Short = 550
    Public Const kMaxFlex As Short = 569
    Public Const kFlexRX2 As Short = 550
    Public Const kFlex As Short = 551
    Public Const kFlex6000 As Short = 552
    ''' <summary>
    ''' Upper limit checked by SetUpRadioCodes; it equals kMaxFlex, so any code above the Flex band
    ''' is rejected there.
    ''' </summary>
    Public Const kMaxRadioCode As Short = 569
    ''' <summary>
    ''' These four values form a separate scale from the model codes; kNoRadio shares the value 0
    ''' with kNone.
    ''' </summary>
    Public Const kNoRadio As Short = 0
    Public Const kNormalRadio As Short = 1
    Public Const kRelayRadio As Short = 2
    Public Const kVFORadio As Short = 3

    ''' <summary>
    ''' Declared without As, so these constants are Integer. Set commands use 1 to 6 and get
    ''' commands 33 to 46, with kSetGetCmdTypeBounds (32) lying between them, so any value above 32
    ''' is a get.
    ''' </summary>
    Public Const kSetFrequency = 1
    Public Const kSetMode = 2
    Public Const kSetVFO = 3
    Public Const kSetRit = 4
    Public Const kSetSplit = 5
    Public Const kSetRadioCodec = 6
    Public Const kSetGetCmdTypeBounds = 32
    Public Const kGetAFGain = 33
    Public Const kGetSplit = 34
    Public Const kGetRit = 35
    Public Const kGetFrequency = 36
    Public Const kGetMode = 37
    Public Const kGetRitStatus = 38
    Public Const kGetFrequencyVfoA = 39
    Public Const kGetFrequencyVfoB = 40
    Public Const kGetModeVfoA = 41
    Public Const kGetModeVfoB = 42
    Public Const kGetDualWatch = 43
    Public Const kGetVfoSelected = 44
    Public Const kGetDigMode = 45
    Public Const kGetDiversity = 46
    ''' <summary>
    ''' Each command table has one slot per radio, indices 0 to 2. A slot holds either a String
    ''' command or an Object array (sPowerOn and sGetInfo are given arrays when reset), so code
    ''' reading a slot must not assume a String.
    ''' </summary>
    Public sPowerOn As Object() = New Object(2) {}
    Public sInitRadio As Object() = New Object(2) {}
    Public sDeInitRadio As Object() = New Object(2) {}
    Public sGetInfo As Object() = New Object(2) {}
    Public sGetMode As Object() = New Object(2) {}
    Public sGetRit As Object() = New Object(2) {}
    Public sGetRitStatus As Object() = New Object(2) {}
    Public sGetDigMode As Object() = New Object(2) {}
    Public sGetAFGain As Object() = New Object(2) {}
    Public sGetFlags As Object() = New Object(2) {}
    Public sSSBNarrow As Object() = New Object(2) {}
    Public sSSBWide As Object() = New Object(2) {}
    Public sDigiNarrow As Object() = New Object(2) {}
    Public sDigiWide As Object() = New Object(2) {}
    Public sLSBNarrow As Object() = New Object(2) {}
    Public sLSBWide As Object() = New Object(2) {}
    Public sCWNarrow As Object() = New Object(2) {}
    Public sCWWide As Object() = New Object(2) {}
    Public sCWMode As Object() = New Object(2) {}
    Public sUSBMode As Object() = New Object(2) {}
    Public sLSBMode As Object() = New Object(2) {}
    Public sRTTYMode As Object() = New Object(2) {}
    Public sRTTYrMode As Object() = New Object(2) {}
    Public sPSKMode As Object() = New Object(2) {}
    Public sPSKrMode As Object() = New Object(2) {}
    Public sAFSKMode As Object() = New Object(2) {}
    Public sAFSKrMode As Object() = New Object(2) {}
    Public sAMMode As Object() = New Object(2) {}
    Public sFMMode As Object() = New Object(2) {}
    Public sClearRIT As Object() = New Object(2) {}
    Public sRITOn As Object() = New Object(2) {}
    Public sRITOff As Object() = New Object(2) {}
    Public sXITOn As Object() = New Object(2) {}
    Public sXITOff As Object() = New Object(2) {}
    Public sXMITOn As Object() = New Object(2) {}
    Public sXMITOff As Object() = New Object(2) {}
    Public sXMITMXOn As Object() = New Object(2) {}
    Public sXMITMXOff As Object() = New Object(2) {}
    Public sVFOARx As Object() = New Object(2) {}
    Public sVFOATx As Object() = New Object(2) {}
    Public sVFOBRx As Object() = New Object(2) {}
    Public sVFOBTx As Object() = New Object(2) {}
    Public sSplitOn As Object() = New Object(2) {}
    Public sSplitOff As Object() = New Object(2) {}
    Public sSwapVfos As Object() = New Object(2) {}
    Public sDualRxOff As Object() = New Object(2) {}
    Public sDualRxOn As Object() = New Object(2) {}
    Public sAEqualB As Object() = New Object(2) {}
    Public sSelectMain As Object() = New Object(2) {}
    Public sSelectSub As Object() = New Object(2) {}
    Public sAnt1 As Object() = New Object(2) {}
    Public sAnt1Rx As Object() = New Object(2) {}
    Public sAnt2 As Object() = New Object(2) {}
    Public sAnt2Rx As Object() = New Object(2) {}
    Public sAnt3 As Object() = New Object(2) {}
    Public sAnt3Rx As Object() = New Object(2) {}
    Public sAnt4 As Object() = New Object(2) {}
    Public sAnt4Rx As Object() = New Object(2) {}
    Public sMacroCmd As Object() = New Object(2) {}
    Public sDvkCodecOn As Object() = New Object(2) {}
    Public sDvkCodecOff As Object() = New Object(2) {}
    Public sDataCodecOn As Object() = New Object(2) {}
    Public sDataCodecOff As Object() = New Object(2) {}
    Public sDiversityOn As Object() = New Object(2) {}
    Public sDiversityOff As Object() = New Object(2) {}
    Public sGetDax As Object() = New Object(2) {}
    Public sAfskInputEnable As Object() = New Object(2) {}
    Public sGetSplit As Object() = New Object(2) {}
    Public sGetVfoAFreq As Object() = New Object(2) {}
    Public sGetVfoBFreq As Object() = New Object(2) {}
    Public sGetVfoAMode As Object() = New Object(2) {}
    Public sGetVfoBMode As Object() = New Object(2) {}
    Public sStopDvk As Object() = New Object(2) {}
    Public sGetDualWatch As Object() = New Object(2) {}
    Public sGetDiversity As Object() = New Object(2) {}
    Public sGetVfoSelected As Object() = New Object(2) {}
    Public sGetMicSelection As Object() = New Object(2) {}
    ''' <summary>
    ''' IsIcomPollingRadio, IsIcomSpectrumScopeRadio and IsFlexSpectrumScopeRadio are kept per
    ''' radio, but IsSo2VRadio and IsSo2V2rRadio are single values shared by all radios.
    ''' </summary>
    Public IsIcomPollingRadio() As Boolean = New Boolean(2) {}
    Public IsSo2VRadio As Boolean
    Public IsSo2V2rRadio As Boolean
    Public IsIcomSpectrumScopeRadio() As Boolean = New Boolean(2) {}
    Public IsFlexSpectrumScopeRadio() As Boolean = New Boolean(2) {}

    ''' <summary>
    ''' Maps a model code to its default Icom code with one Case per model. Any code not listed,
    ''' including every non-Icom model and kNone, yields 0. kIC7000 and kXiegu_G90 share 112, and
    ''' kIC735 and kOmniVI share 4. aRadioType is ByRef but is never changed.
    ''' </summary>
    Public Function DefaultIcomCode(ByRef aRadioType As Short) As Short
        Select Case aRadioType
            Case kIC78
                DefaultIcomCode = 98
            Case kIC703
                DefaultIcomCode = 104
            Case kIC706
                DefaultIcomCode = 72
            Case kIC706MKII
                DefaultIcomCode = 78
            Case kIC706MKIIG
                DefaultIcomCode = 88
            Case kIC718
                DefaultIcomCode = 94
            Case kIC275
                DefaultIcomCode = 16
            Case kIC475
                DefaultIcomCode = 20
            Case kIC705
                DefaultIcomCode = 164
            Case kIC707
                DefaultIcomCode = 62
            Case kIC725
                ' kGetFrequencyVfoB only supplies its numeric value here, 40; in the same way
                ' kGetVfoSelected gives 44 and kGetRitStatus gives 38 further down.
                DefaultIcomCode = kGetFrequencyVfoB
            Case kIC726
                DefaultIcomCode = 48
            Case kIC728
                DefaultIcomCode = 56
            Case kIC735
                DefaultIcomCode = 4
            Case kIC736
                DefaultIcomCode = 64
            Case kIC737
                DefaultIcomCode = 60
            Case kIC738
                DefaultIcomCode = 68
            Case kIC746
                DefaultIcomCode = 86
            Case kIC746Pro
                DefaultIcomCode = 102
            Case kIC751
                DefaultIcomCode = 28
            Case kIC756
                DefaultIcomCode = 80
            Case kIC756Pro
                DefaultIcomCode = 92
            Case kIC756Pro2
                DefaultIcomCode = 100
            Case kIC756Pro3
                DefaultIcomCode = 110
            Case kIC761
                DefaultIcomCode = 30
            Case kIC765
                DefaultIcomCode = kGetVfoSelected
            Case kIC775
                DefaultIcomCode = 70
            Case kIC781
                DefaultIcomCode = kGetRitStatus
            Case kIC821
                DefaultIcomCode = 76
            Case kIC910
                DefaultIcomCode = 96
            Case kIC7000, kXiegu_G90
                DefaultIcomCode = 112
            Case kIC7100
                DefaultIcomCode = 136
            Case kIC7200
                DefaultIcomCode = 118
            Case kIC7300
                DefaultIcomCode = 148
            Case kIC7300MK2
                DefaultIcomCode = 182
            Case kIC7410
                DefaultIcomCode = 128
            Case kIC7600
                DefaultIcomCode = 122
            Case kIC7610
                DefaultIcomCode = 152
            Case kIC7760
                DefaultIcomCode = 178
            Case kIC7700
                DefaultIcomCode = 116
            Case kIC7800
                DefaultIcomCode = 106
            Case kIC7850_51
                DefaultIcomCode = 142
            Case kIC1275
                DefaultIcomCode = 24
            Case kIC9100
                DefaultIcomCode = 124
            Case kIC9700
                DefaultIcomCode = 162
            Case kIC905
                DefaultIcomCode = 172
            Case kOmniVI
                DefaultIcomCode = 4
            Case Else
                DefaultIcomCode = 0
        End Select
    End Function

    ''' <summary>
    ''' Returns prompt text for editing a filter command; by its wording, a single space entered by
    ''' the user asks for the default command to be restored.
    ''' </summary>
    Private Function FilterMsg() As String

        Return "Input the filter radio command for the radio in the displayed format." & vbCrLf & vbCrLf & "To reset to the default radio command, enter a space then click OK."
    End Function

    ''' <summary>
    ''' Packs two decimal digits of Number into one BCD byte, with the more significant digit in the
    ''' high nibble. Math.Abs drops the sign and Format pads to ten digits, so position 0 takes the
    ''' units and tens and position 1 the next pair up. Example: 14074000 becomes "0014074000", and
    ''' positions 0 to 4 give 0x00, 0x40, 0x07, 0x14, 0x00, that is 0, 64, 7, 20, 0.
    ''' </summary>
    Public Function BCDToByte(ByRef Number As Integer, ByRef position As Short) As Byte
        ' Mid is 1-based, so position p reads characters 10-2p and 9-2p, and only positions 0 to 4
        ' are in range. Position 5 asks for character 0, and Mid raises an ArgumentException.
        Dim t1 As String = Mid(Format(Math.Abs(Number), "0000000000"), 10 - position * 2, 1)
        Dim t2 As String = Mid(Format(Math.Abs(Number), "0000000000"), 10 - position * 2 - 1, 1)
        ' Multiplying the tens digit by 16 shifts it into the high nibble; with digits 0 to 9 the
        ' sum is at most 153, so CByte cannot overflow.
        BCDToByte = CByte(16 * CShort(t2) + CShort(t1))
    End Function

    ''' <summary>
    ''' Rebuilds the command tables of radio RadioNR for model rCode. The three null checks return
    ''' before anything is reset, so a missing station, radio or port leaves the previous commands
    ''' in place.
    ''' </summary>
    Public Sub SetUpRadioCodes(ByRef rCode As Integer, ByRef RadioNR As Short)

        If IsNothing(Station) Then Exit Sub

        If IsNothing(Station.RadioFor(RadioNR)) Then Exit Sub

        If IsNothing(Station.RadioFor(RadioNR).Port) Then Exit Sub

        ' The reset comes before the range check, so an out-of-range rCode still clears the
        ' tables. The method then exits with sGetInfo holding an empty array rather than Nothing,
        ' and neither the warning nor the Kenwood fallback happens.
        LoadRadioCommandDefaults(RadioNR)

        If rCode < 0 Or rCode > kMaxRadioCode Then Exit Sub

        ' LoadRadioCommandDefaults does not clear sPowerOn, so it is emptied here before the
        ' family routines run.
        sPowerOn(RadioNR) = New Object() {}

        ' Each family routine receives rCode, whatever the family, and they run in this order.
        ' SetUpWideNarrow follows and takes only the radio number.
        SetUpKenwoodCodes(rCode, RadioNR)
        SetUpYaesuCodes(rCode, RadioNR)
        SetUpIcomCodes(rCode, RadioNR)
        SetUpTentecCodes(rCode, RadioNR)
        SetUpOtherCodes(rCode, RadioNR)
        SetUpWideNarrow(RadioNR)


        ' LoadRadioCommandDefaults stored an empty array in sGetInfo, so this branch runs only if
        ' one of the calls above left it as Nothing; that case is reported as an invalid radio
        ' type.
        If IsNothing(sGetInfo(RadioNR)) Then
            ' OrElse short-circuits, so Station.RadioFor(2) is read only when RadioNR is 2 or
            ' more. Radios 0 and 1 always get the warning, and radio 2 gets it unless its
            ' interface is ManualMode.
            If RadioNR < 2 OrElse Station.RadioFor(2).RadioInterfaceType <> RadioInterface.RadioInterfaceTypes.ManualMode Then
                MsgBox("Invalid RadioType number for Radio # " & CStr(RadioNR) & " stored in the *.INI file." & vbCrLf & "Click OK, then reselect this radio in Configurer.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle), "Set Up Radio Codes")
            End If

            ' Falls back to the generic Kenwood code (100), so the radio still has a command set
            ' whether or not the warning was shown.
            SetUpKenwoodCodes(kKenwood, RadioNR)

        End If
    End Sub

    ''' <summary>
    ''' Clears each command table slot for RadioNR to an empty string, except sGetInfo, which
    ''' becomes an empty Object array. Because that array is not Nothing, SetUpRadioCodes can tell a
    ''' radio whose setup left sGetInfo as Nothing from one that was only reset. sPowerOn, sGetDax
    ''' and sGetMicSelection are not touched here and keep their earlier values.
    ''' </summary>
    Public Sub LoadRadioCommandDefaults(ByRef RadioNR As Short)
        sInitRadio(RadioNR) = ""
        sDeInitRadio(RadioNR) = ""

        sGetInfo(RadioNR) = New Object() {}

        sGetMode(RadioNR) = ""
        sGetAFGain(RadioNR) = ""
        sGetRit(RadioNR) = ""
        sGetRitStatus(RadioNR) = ""
        sGetDigMode(RadioNR) = ""
        sGetFlags(RadioNR) = ""
        sSSBNarrow(RadioNR) = ""
        sSSBWide(RadioNR) = ""
        sDigiNarrow(RadioNR) = ""
        sDigiWide(RadioNR) = ""
        sLSBNarrow(RadioNR) = ""
        sLSBWide(RadioNR) = ""
        sCWNarrow(RadioNR) = ""
        sCWWide(RadioNR) = ""
        sCWMode(RadioNR) = ""
        sUSBMode(RadioNR) = ""
        sLSBMode(RadioNR) = ""
        sRTTYMode(RadioNR) = ""
        sRTTYrMode(RadioNR) = ""
        sPSKMode(RadioNR) = ""
        sPSKrMode(RadioNR) = ""
        sAFSKMode(RadioNR) = ""
        sAFSKrMode(RadioNR) = ""
        sAMMode(RadioNR) = ""
        sFMMode(RadioNR) = ""
        sClearRIT(RadioNR) = ""
        sRITOn(RadioNR) = ""
        sRITOff(RadioNR) = ""
        sXITOn(RadioNR) = ""
        sXITOff(RadioNR) = ""
        sXMITMXOn(RadioNR) = ""
        sXMITMXOff(RadioNR) = ""
        sXMITOn(RadioNR) = ""
        sXMITOff(RadioNR) = ""
        sVFOARx(RadioNR) = ""
        sVFOATx(RadioNR) = ""
        sVFOBRx(RadioNR) = ""
        sVFOBTx(RadioNR) = ""
        sSplitOn(RadioNR) = ""
        sSplitOff(RadioNR) = ""
        sSwapVfos(RadioNR) = ""
        sDualRxOff(RadioNR) = ""
        sAEqualB(RadioNR) = ""
        sDualRxOn(RadioNR) = ""
        sSelectMain(RadioNR) = ""
        sSelectSub(RadioNR) = ""
        sAnt1(RadioNR) = ""
        sAnt1Rx(RadioNR) = ""
        sAnt2(RadioNR) = ""
        sAnt2Rx(RadioNR) = ""
        sAnt3(RadioNR) = ""
        sAnt3Rx(RadioNR) = ""
        sAnt4(RadioNR) = ""
        sAnt4Rx(RadioNR) = ""
        sMacroCmd(RadioNR) = ""
        sDvkCodecOn(RadioNR) = ""
        sDvkCodecOff(RadioNR) = ""
        sDataCodecOn(RadioNR) = ""
        sDataCodecOff(RadioNR) = ""
        sDiversityOn(RadioNR) = ""
        sDiversityOff(RadioNR) = ""
        sAfskInputEnable(RadioNR) = ""
        sGetSplit(RadioNR) = ""
        sGetVfoAFreq(RadioNR) = ""
        sGetVfoBFreq(RadioNR) = ""
        sGetDualWatch(RadioNR) = ""
        sGetDiversity(RadioNR) = ""
        sGetVfoSelected(RadioNR) = ""
        sGetVfoAMode(RadioNR) = ""
        sGetVfoBMode(RadioNR) = ""
        sStopDvk(RadioNR) = ""

        ' These two flags are shared rather than per radio, so resetting one radio also clears
        ' them for all other radios.
        IsSo2VRadio = False
        IsSo2V2rRadio = False
        IsIcomPollingRadio(RadioNR) = False
        IsIcomSpectrumScopeRadio(RadioNR) = False
        IsFlexSpectrumScopeRadio(RadioNR) = False

    End Sub



End Module
End Namespace
