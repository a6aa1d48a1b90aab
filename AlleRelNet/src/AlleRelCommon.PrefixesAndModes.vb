' Turns amateur-radio call signs, Maidenhead grid locators and section codes into regions and
' coordinates, and sorts frequencies into mode segments. Call-sign work runs through
' WpxPrefixFromCall. VKStateFromCallsign reads the prefix digit, and the VK coordinate functions
' turn a state or call into a position. The VE functions normalise the prefix with
' VEBasePrefixPrim before a table lookup, and each keeps its last call and result in module
' fields. Frequency tests index the CWBands and DigiBands rows through BandIndexFor, digital wins
' over CW, and NormalMode builds on both. Longitudes here are west-positive and east-negative.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ' Used to allow FormlState.ApplyOnLoadState to add a random offset of up to +/-MaxRandomizationValue to the
    ' size and position of modeless forms to allow their relative advantages over a contest to be compared
    ' over many runs, so anyone using this facility needs to analyse their log over several runs

    Private Function LongitudeOfVKState(ByVal CallSign As String)
        ' A call with no state digit gives "", so LongitudeForVKState returns its 360 sentinel;
        ' anything beyond 180 is replaced by -135, so this never returns a sentinel.
        LongitudeOfVKState = LongitudeForVKState(VKStateFromCallsign(CallSign))
        If Math.Abs(LongitudeOfVKState) > 180 Then LongitudeOfVKState = -135
    End Function

    Public Function LatitudeForVKState(ByVal StateOrCallSign As String) As Double
        ' 180 is the out-of-range result for input shorter than two characters; the state codes
        ' below are checked before the string is treated as a call sign.
        LatitudeForVKState = 180.0

        If Len(StateOrCallSign) < 2 Then GoTo LatitudeForVKState_
        Select Case StateOrCallSign
            Case "ACT"
                LatitudeForVKState = -35.306944
            Case "NSW"
                LatitudeForVKState = -33.859972
            Case "VIC"
                LatitudeForVKState = -37.813611
            Case "QLD"
                LatitudeForVKState = -27.467778
            Case "SA"
                LatitudeForVKState = -34.929
            Case "WA"
                LatitudeForVKState = -31.952222
            Case "TAS"
                LatitudeForVKState = -42.880556
            Case "NT"
                LatitudeForVKState = -12.45
            Case Else
                ' Anything that is not one of the eight state codes is passed on whole, as a call
                ' sign, to LatitudeOfVKState.
                LatitudeForVKState = LatitudeOfVKState(StateOrCallSign)
        End Select
LatitudeForVKState_:
    End Function

    Public Function LongitudeForVKState(ByVal StateOrCallSign As String) As Double

        ' 360 is the out-of-range result for input shorter than two characters. The state values
        ' are negative because longitudes east of Greenwich are negative in this module, matching
        ' LongFromGrid.
        LongitudeForVKState = 360.0
        If Len(StateOrCallSign) < 2 Then GoTo LongitudeForVKState_

        Select Case StateOrCallSign
            Case "ACT"
                LongitudeForVKState = -149.124297
            Case "NSW"
                LongitudeForVKState = -151.211111
            Case "VIC"
                LongitudeForVKState = -144.963056
            Case "QLD"
                LongitudeForVKState = -153.027778
            Case "SA"
                LongitudeForVKState = -138.601
            Case "WA"
                LongitudeForVKState = -115.858889
            Case "TAS"
                LongitudeForVKState = -147.325
            Case "NT"
                LongitudeForVKState = -130.833333
            Case Else
                ' Names other than state codes are resolved through the call's prefix digit. For
                ' example, "VK2ABC" gives NSW and -151.211111, and a call with no digit 1 to 8
                ' gives -135.
                LongitudeForVKState = LongitudeOfVKState(StateOrCallSign)
        End Select
LongitudeForVKState_:
    End Function

    Public Function LongFromGrid(ByVal grid As String) As Double

        Dim Long_Renamed As Double
        Dim First As String
        Dim Second As String
        Dim Third As Double
        Dim Fourth As String
        Dim Fifth As Double

        ' Trimming and upper-casing let lower-case or padded locators parse the same way; anything
        ' under four characters returns 0.
        grid = UCase(Trim(grid))

        If Len(grid) < 4 Then
            LongFromGrid = 0
            Exit Function
        End If

        First = Left(grid, 1)
        Second = Mid(grid, 3, 1)
        ' The field letter counts 20 degrees and the square digit 2 degrees, measured eastward
        ' from the antimeridian.
        Long_Renamed = (Asc(First) - Asc("A")) * 20 + Val(Second) * 2

        If Len(grid) >= 5 Then
            Fourth = Mid(grid, 5, 1)
            Fifth = 1 / 24.0
        Else
            ' Without a subsquare, "M" adds 12/12 = 1 degree, the middle of the 2-degree square. A
            ' real subsquare adds its 1/12-degree step plus 1/24 to reach that subsquare's centre.
            Fourth = "M"
            Fifth = 0
        End If

        Third = (Asc(Fourth) - Asc("A")) / 12 + Fifth
        Long_Renamed = Long_Renamed + Third

        ' Subtracting from 180 gives west-positive longitude. For example, "FN20" gives 5*20 + 2*2
        ' + 1 = 105 and returns 75; "FN20AA" returns about 75.958.
        LongFromGrid = 180 - Long_Renamed
    End Function

    Public Function LatFromGrid(ByVal grid As String) As Double

        Dim Lat As Double
        Dim First As String
        Dim Second As String
        Dim Third As Double
        Dim Fourth As String
        Dim Fifth As Double

        grid = UCase(Trim(grid))

        If Len(grid) < 4 Then
            LatFromGrid = 0
            Exit Function
        End If

        First = Mid(grid, 2, 1)
        Second = Mid(grid, 4, 1)
        ' The second letter counts 10 degrees and the second digit 1 degree, measured northward
        ' from the south pole.
        Lat = (Asc(First) - Asc("A")) * 10 + Val(Second) * 1

        ' The latitude subsquare is the sixth character, so a five-character locator refines
        ' longitude only and latitude stays at the square centre.
        If Len(grid) >= 6 Then
            Fourth = Mid(grid, 6, 1)
            Fifth = 1 / 48.0
        Else
            Fourth = "M"
            Fifth = 0
        End If

        Third = (Asc(Fourth) - Asc("A")) / 24 + Fifth
        Lat = Lat + Third

        ' Default "M" adds 0.5, the centre of the 1-degree square. For example, "FN20" gives 130 +
        ' 0 + 0.5 - 90 = 40.5.
        LatFromGrid = Lat - 90
    End Function

    ''' <summary>
    ''' Remembers only the last call and its result, so repeated calls with the same sign skip the
    ''' database lookup.
    ''' </summary>
    Private VEProvinceFromCallsign_CallSign As String
    Private VEProvinceFromCallsign_Result As String

    Public Function VEProvinceFromCallsign(ByVal CallSign As String) As String
        ' A hit returns the stored result; a miss records the new call at once, and the result is
        ' stored at the label below.
        If VEProvinceFromCallsign_CallSign = CallSign Then
            VEProvinceFromCallsign = VEProvinceFromCallsign_Result
            Exit Function
        Else
            VEProvinceFromCallsign_CallSign = CallSign
        End If
        VEProvinceFromCallsign = ""
        If Len(CallSign) < 3 Then GoTo VEProvinceFromCallsign_
        ' The call's WPX prefix is normalised to a VE, VO or VY form, then looked up in the
        ' VEPREFIX table; an unrecognised prefix normalises to "" first.
        VEProvinceFromCallsign = DBSupport.ValidateInLookup("VEPREFIX", VEBasePrefixPrim(WpxPrefixFromCall(CallSign)), "", False)
VEProvinceFromCallsign_:
        VEProvinceFromCallsign_Result = VEProvinceFromCallsign
    End Function

    ''' <summary>
    ''' One-entry memo for the section lookup, filled the same way as the province memo.
    ''' </summary>
    Private VESectionFromCallsign_CallSign As String
    Private VESectionFromCallsign_Result As String

    Public Function VESectionFromCallsign(ByVal CallSign As String) As String
        If VESectionFromCallsign_CallSign = CallSign Then
            VESectionFromCallsign = VESectionFromCallsign_Result
            Exit Function
        Else
            VESectionFromCallsign_CallSign = CallSign
        End If
        VESectionFromCallsign = "" 'Default is no Section
        If Len(CallSign) < 3 Then GoTo VESectionFromCallsign_ 'Have at least the Prefix
        VESectionFromCallsign = DBSupport.ValidateInLookup("9P", VEBasePrefixPrim(WpxPrefixFromCall(CallSign)), "", False)

        ' An "ON" section is turned into "" before it is cached, so later hits return "" too.
        If VESectionFromCallsign = "ON" Then VESectionFromCallsign = ""
VESectionFromCallsign_:
        VESectionFromCallsign_Result = VESectionFromCallsign
    End Function

    Public Function VEBasePrefixPrim(ByVal prefix As String) As String
        VEBasePrefixPrim = ""
        ' Only the two-letter starts listed are accepted; any other prefix returns "".
        Select Case Left(prefix, 2)
            Case "CI", "CY", "CZ", "XJ", "XK", "XN", "XO", "VO", "VD", "VE", "VY", "VY", "VA", "VB", "VC", "VF", "VG", "VX", "CF", "CG", "CH", "CJ", "CK", "XL", "XM", "XN"
            Case Else
                Exit Function 'not a valid prefix
        End Select

        ' These starts fold to "VO" and the CI/CZ/XK/XO/VY/VF group to "VY", keeping the rest of
        ' the prefix. For example, "CZ1" becomes "VY1" and "VA3" becomes "VE3".
        If Left(prefix, 2) = "CH" Or Left(prefix, 2) = "CY" Or Left(prefix, 2) = "XJ" Or Left(prefix, 2) = "XN" Or Left(prefix, 2) = "VO" Or Left(prefix, 2) = "VD" Then
            VEBasePrefixPrim = "VO" & Mid(prefix, 3)
            Exit Function
        End If
        If Left(prefix, 2) = "CI" Or Left(prefix, 2) = "CZ" Or Left(prefix, 2) = "XK" Or Left(prefix, 2) = "XO" Or Left(prefix, 2) = "VY" Or Left(prefix, 2) = "VF" Then
            VEBasePrefixPrim = "VY" & Mid(prefix, 3)
        Else
            VEBasePrefixPrim = "VE" & Mid(prefix, 3)
        End If
    End Function

    Public Function VKStateFromCallsign(ByVal CallSign As String) As String
        VKStateFromCallsign = ""
        ' Only the prefix's last digit is tested, not its letters, so any call whose prefix ends
        ' in 1 to 8 gets a state name. For example, "VK3XY" gives "VIC".
        Select Case Right(WpxPrefixFromCall(CallSign), 1)
            Case "1"
                VKStateFromCallsign = "ACT"
            Case "2"
                VKStateFromCallsign = "NSW"
            Case "3"
                VKStateFromCallsign = "VIC"
            Case "4"
                VKStateFromCallsign = "QLD"
            Case "5"
                VKStateFromCallsign = "SA"
            Case "6"
                VKStateFromCallsign = "WA"
            Case "7"
                VKStateFromCallsign = "TAS"
            Case "8"
                VKStateFromCallsign = "NT"
        End Select
VKStateFromCallsign_:
    End Function

    Public Function WpxPrefixFromCall(ByVal szCall As String) As String
        Dim pr As String
        Dim ip As Integer
        Dim szMain As String
        Dim szSuff As String
        Dim szRet As String
        szMain = ""
        szSuff = ""
        szRet = ""
        szCall = UCase(szCall)
        If Len(szCall) < 2 Then

            WpxPrefixFromCall = szRet
            Exit Function
        End If
        ' The call goes through CallExceptions before any splitting.
        szCall = CallExceptions(szCall)
        ip = InStr(szCall, "/")
        If ip > 0 Then
            szMain = Left(szCall, ip - 1)
            szSuff = Right(szCall, Len(szCall) - ip)
            ' Text after the first slash is used as the prefix only when it is shorter than the
            ' main call and not a number. For example, "W1ABC/VE3" uses "VE3", and "W1ABC/4" keeps
            ' "W1ABC".
            If Len(szMain) > Len(szSuff) And Not IsNumeric(szSuff) Then
                pr = szSuff
            Else
                pr = szMain
            End If
        Else
            pr = szCall
        End If
        If Len(pr) < 2 Then

            WpxPrefixFromCall = szRet
            Exit Function
        End If
        ' The first two characters are always kept, even digits as in "4X4", and any digits
        ' straight after them are added. So "VE3ABC" gives "VE3" and "JA1XYZ" gives "JA1".
        szRet = Left(pr, 2)
        pr = Right(pr, Len(pr) - 2)
        While Left(pr, 1) Like "#"
            szRet = szRet + Left(pr, 1)
            pr = Right(pr, Len(pr) - 1)
        End While
        If Left(pr, 1) = "/" And Not (Right(szRet, 1) Like "#") Then
            szRet = szRet + "0"
        End If
        If Len(szSuff) = 1 And IsNumeric(szSuff) Then
            ' A single-digit portable suffix replaces the prefix's last character. For example,
            ' "W1ABC/4" gives "W4".
            szRet = Left(szRet, Len(szRet) - 1) + szSuff
        End If
        If Right(szRet, 1) Like "#" Then

            WpxPrefixFromCall = UCase(szRet)
            Exit Function
        Else
            If Len(szRet) = 2 Then
                ' A two-letter result with no digit gets "0" added. For example, "RAEM" gives
                ' "RA0".
                szRet = szRet + "0"

                WpxPrefixFromCall = szRet
                Exit Function
            End If

            WpxPrefixFromCall = ""
            Exit Function
        End If
    End Function

    ' A function to check if two frequencies are near each other taking into account the tuning tolerance. Defaults to the tolerance but can be scaled by a factor
    Public Function IsNear(ByVal AFreq As Double, ByVal bFreq As Double, Optional ByVal Factor As Integer = 1) As Boolean
        Dim Tolerance As Double
        ' Factor widens the window in whole multiples of the tolerance, and both ends count as
        ' near. With a tolerance of 0.1 and Factor 2, 14000.2 is near 14000.0.
        Tolerance = TuningTolerance() * Factor

        IsNear = (AFreq >= (bFreq - Tolerance)) And (AFreq <= (bFreq + Tolerance))
    End Function

    Public Function RandOffset() As Double

        Static RandomizationInitialised As Boolean
        Dim Randomized As Integer
        ' Return a random offset of +/-30 or +/-60 Hz stored in kHz
        If Not RandomizationInitialised Then
            ' The generator is seeded and MaxRandomizationValue set only on the first call; the
            ' static flag keeps this from repeating.
            Randomize()
            MaxRandomizationValue = 60
            RandomizationInitialised = True
        End If

        ' Values 0 and 1 give -0.030 and -0.060 kHz. Values 2 and 3 give MaxSizeAbbreviationLen
        ' times 1 or 2, divided by 1000.
        Randomized = Int(4 * Rnd())
        If Randomized < 2 Then
            RandOffset = (-30 * (Randomized + 1)) / 1000
        Else
            RandOffset = (MaxSizeAbbreviationLen * (Randomized - 1)) / 1000
        End If

    End Function

    Public Function NormalMode(ByVal AFreq As Double) As String
        ' Digital is tested first, so a frequency inside both the digital and CW ranges is called
        ' RTTY. Otherwise, non-CW frequencies below 8000 kHz get LSB and higher ones USB; for
        ' example, 7100 gives LSB and 14200 gives USB.
        If IsDigi(AFreq) Then
            NormalMode = "RTTY"
        ElseIf IsCW(AFreq) Then
            NormalMode = "CW"
        Else
            If AFreq < 8000.0 Then
                NormalMode = "LSB"
            Else
                NormalMode = "USB"
            End If
        End If
    End Function

    Public Function IsOutOfBand(aFreq As Double) As Boolean
        ' Out of band means either BandBottom finds no band (0.0), or BandTop gives the same value
        ' it gives for InvalidBandTop.
        Return 0.0 = BandBottom(aFreq, "") OrElse BandTop(aFreq, "") = BandTop(InvalidBandTop, "")
    End Function

    ' A function to test if a frequency is in a CW portion of a band as defined by CWBands array. Set by Config dialog calling SaveBands
    Public Function IsCW(ByVal AFreq As Double) As Boolean
        Dim Band As Integer
        Band = BandIndexFor(AFreq)
        IsCW = False
        If IsDigi(AFreq) Then Exit Function 'In Test tones case, frequency can be in for example both CW and RTTY portions. This function must give precedence to digital mode
        ' The CW range includes its lower edge and excludes its upper edge, while IsDigi includes
        ' both edges.
        If AFreq < CWBands(Band, 0) Then Exit Function
        If AFreq >= CWBands(Band, 1) Then Exit Function
        IsCW = True
    End Function
    ' A function to test if a frequency is in a Digital portion of a band as defined by DigiBands array. Set by Config dialog calling SaveBands
    Public Function IsDigi(ByVal AFreq As Double) As Boolean
        Dim Band As Integer
        Band = BandIndexFor(AFreq)
        IsDigi = False
        ' Both edges of the digital range count as inside it.
        If AFreq < DigiBands(Band, 0) Then Exit Function
        If AFreq > DigiBands(Band, 1) Then Exit Function
        IsDigi = True
    End Function
    ' A function to test if a frequency is in an SSB portion of a band, i.e. neither CW nor Digital
    Public Function IsSSB(ByVal AFreq As Double) As Boolean
        IsSSB = False
        If IsCW(AFreq) Then Exit Function
        If IsDigi(AFreq) Then Exit Function
        IsSSB = True
    End Function

    Public Function PortableDesignator(ByVal aCall As String) As String
        Dim n As Integer
        Dim SubKeys() As String
        PortableDesignator = ""
        n = InStr(aCall, "/")
        ' Returns "" when there is no slash, when it comes first, or when it comes last.
        If n < 2 Then Exit Function
        If n = Len(aCall) Then Exit Function
        SubKeys = Split(aCall, "/")
        ' Only the first two parts are compared, and a tie returns the second. For example,
        ' "W1ABC/P" gives "P" and "VE3/W1ABC" gives "VE3".
        PortableDesignator = If(Len(SubKeys(0)) < Len(SubKeys(1)), SubKeys(0), SubKeys(1))
    End Function

    Public Function StateForSection(ByVal aStr As String, ByVal prefix As String) As String

        StateForSection = ""
        Select Case Trim(aStr)
            ' Blank and DX sections map to "". PAC maps to HI only when the prefix is exactly
            ' "KH6" and is "" otherwise.
            Case "", "DX"
            Case "EMA", "WMA"
                StateForSection = "MA"
            Case "ENY", "NLI", "NNY", "WNY"
                StateForSection = "NY"
            Case "EPA", "WPA"
                StateForSection = "PA"
            Case "EWA", "WWA"
                StateForSection = "WA"
            Case "MDC"
                StateForSection = "MD"
            Case "NFL", "SFL", "WCF"
                StateForSection = "FL"
            Case "NNJ", "SNJ"
                StateForSection = "NJ"
            Case "NTX", "STX", "WTX"
                StateForSection = "TX"
            Case "EB", "LAX", "ORG", "SB", "SCV", "SDG", "SF", "SJV", "SV"
                StateForSection = "CA"
            Case "PAC"
                If prefix = "KH6" Then StateForSection = "HI"
            Case Else
                ' Any other section is assumed to be a state code already and is returned trimmed.
                ' For example, "CT" gives "CT".
                StateForSection = Trim(aStr)
        End Select


    End Function

    Public Function VEAreaForSection(ByVal aStr As String) As String
        Select Case Trim(aStr)
            ' The Ontario sections map to "ON". The match uses trimmed text, but any other value
            ' is returned untrimmed, exactly as given.
            Case "GTA", "GH", "ONE", "ONN", "ONS"
                VEAreaForSection = "ON"
            Case Else
                VEAreaForSection = aStr
        End Select
    End Function

End Module
End Namespace
