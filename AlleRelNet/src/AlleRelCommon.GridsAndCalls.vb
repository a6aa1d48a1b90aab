' These are shared helpers for a contest logger: Maidenhead grid conversion and checking, callsign
' splitting, picking which fragment of a call to resend, tag extraction from settings strings,
' rebuilding a Contact from a delimited record, and pulling sections or states out of free-text
' comments. The callsign functions form a chain: BaseCall removes any portable designator, prefix,
' suffix and Calldistrict work on that base call, and ResendString compares the prefix, suffix and
' designator of two calls. Several results depend on module-level settings read at call time, such
' as IsSendPartialCalls, IsDXSpider, IsRun2 and UserDefContest.CCountBandChangesPerPeriod.
Imports AlleRel.BigCty
Imports System.Data.SQLite
Imports AlleRel.PhoneticVarAudio
Imports System.Collections.Concurrent
Imports AlleRel.WinKeyerUSB
Imports AlleRel.iCom
Imports AlleRel.Win4Yaesu
Imports System.Text.RegularExpressions
Imports System.IO.Ports
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports MMShared
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Management
Imports AlleRel.Providers
Imports AlleRel.Audio
Imports System.Text.Encoding
Imports System.Data.Common
Imports System.Math

Imports System.Net.Sockets
Imports AlleRel.LogEdit.EditContact
Imports nIQ
Imports System.Drawing.Drawing2D

Imports VB = Microsoft.VisualBasic
Imports AlleRel.Net
Imports System.Reflection
Imports System.Runtime.Remoting.Channels

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Builds a six-character locator: two field letters, two square digits and two lowercase
    ''' subsquare letters. Input beyond ±90 latitude or ±180 longitude gives an empty string. Worked
    ''' example: dLat 40.5 and dLon 75.3 give "FN20im".
    ''' </summary>
    Function GridFromLatLong(ByVal dLat As Double, ByVal dLon As Double) As String
        GridFromLatLong = ""
        Try
            If Abs(dLat) > 90 Or Abs(dLon) > 180 Then
                Return ""
            End If

            Dim nLong, nLat As Double
            Dim nLo, nLa As Integer

            ' The longitude is negated, so dLon counts west as positive; 75.3 gives field F, as
            ' 75.3°W does in the locator scheme. Example: -75.3/20 + 9 = 5.235 gives index 5,
            ' which is "F", while latitude (40.5/10 + 9 = 13.05) gives "N".
            nLong = (-1.0 * dLon / 20) + 9
            nLat = (dLat / 10) + 9

            nLo = Int(nLong)
            nLa = Int(nLat)
            GridFromLatLong = Chr(nLo + 65) & Chr(nLa + 65)

            ' The fractional part is scaled by ten to pick the square digit. Example: 0.235
            ' becomes 2.35, giving "2", and 0.05 becomes 0.5, giving "0".
            nLong = (nLong - nLo) * 10
            nLat = (nLat - nLa) * 10

            nLo = Int(nLong)
            nLa = Int(nLat)
            GridFromLatLong += Chr(nLo + 48) & Chr(nLa + 48)

            ' Each remaining fraction is split into 24 steps, offset from "a". Example: 0.35*24 =
            ' 8.4 gives "i" and 0.5*24 = 12 gives "m".
            GridFromLatLong += Chr(Int((nLong - nLo) * 24) + 97)
            GridFromLatLong += Chr(Int((nLat - nLa) * 24) + 97)

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Function
    Function GridFromLatLongUC(ByVal dLat As Double, ByVal dLon As Double) As String
        Return UCase(GridFromLatLong(dLat, dLon))
    End Function
    ''' <summary>
    ''' Accepts only when the length argument matches the actual length and is 4 or 6. Letters are
    ''' uppercased first, so lowercase subsquares pass.
    ''' </summary>
    Function IsValidGridCheck(ByVal grid As String, ByVal length As Integer) As Boolean
        IsValidGridCheck = False

        If length <> Len(grid) Then Return False
        If length <> 4 And length <> 6 Then Return False

        grid = UCase(grid)
        If Not ((Mid(grid, 1, 1) >= "A" And Mid(grid, 1, 1) <= "R")) Then Return False
        If Not ((Mid(grid, 2, 1) >= "A" And Mid(grid, 2, 1) <= "R")) Then Return False


        ' IsNumeric alone accepts padded text such as " 5". The Trim and two-character check that
        ' follow reject it.
        If Not (IsNumeric(Mid(grid, 3, 2))) Then Return False
        Dim num As String = Trim(Mid(grid, 3, 2))

        If Not (Len(num) = 2) Then Return False
        If Val(num) < 0 Then Return False
        If Val(num) > 99 Then Return False
        If length = 6 Then
            If Not ((Mid(grid, 5, 1) >= "A" And Mid(grid, 5, 1) <= "X")) Then Return False
            If Not ((Mid(grid, 6, 1) >= "A" And Mid(grid, 6, 1) <= "X")) Then Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns an empty string for an acceptable grid, or the message for the first failing group
    ''' of characters. Each message is stored before its checks, so an early return carries it.
    ''' Example: "FN2A" with length 4 returns the digit message.
    ''' </summary>
    Function ComputeGridErrorString(ByVal grid As String, ByVal length As Integer) As String
        ComputeGridErrorString = ""
        ' "ZZ00" is accepted outright, whatever length is requested.
        If Trim(UCase(grid)) = "ZZ00" Then Return ""
        If length <> Len(grid) Then Return length & " char grid required."
        ComputeGridErrorString = "First two chars must be A-R"
        If UCase(Mid(grid, 1, 1)) < "A" Or UCase(Mid(grid, 1, 1)) > "R" Then Return ComputeGridErrorString
        If UCase(Mid(grid, 2, 1)) < "A" Or UCase(Mid(grid, 2, 1)) > "R" Then Return ComputeGridErrorString

        ComputeGridErrorString = "3rd & 4th chars must be 0-9"
        If Mid(grid, 3, 1) < "0" Or Mid(grid, 3, 1) > "9" Then Return ComputeGridErrorString
        If Mid(grid, 4, 1) < "0" Or Mid(grid, 4, 1) > "9" Then Return ComputeGridErrorString

        ComputeGridErrorString = "5th & 6th chars must be a-x"
        If length = 6 Then
            If UCase(Mid(grid, 5, 1)) < "A" Or UCase(Mid(grid, 5, 1)) > "X" Then Return ComputeGridErrorString
            If UCase(Mid(grid, 6, 1)) < "A" Or UCase(Mid(grid, 6, 1)) > "X" Then Return ComputeGridErrorString
        End If
        ComputeGridErrorString = ""
    End Function
    ''' <summary>
    ''' Identical grid strings return 0 without converting either grid to coordinates.
    ''' </summary>
    Function GridBearing(ByVal fromGrid As String, ByVal toGrid As String) As Single
        If fromGrid = toGrid Then Return 0
        GridBearing = Bearing(LatFromGrid(fromGrid), LongFromGrid(fromGrid), _
                              LatFromGrid(toGrid), LongFromGrid(toGrid))
    End Function
    ''' <summary>
    ''' Returns the base call up to and including its last digit. Example: "K1ABC" gives "K1" and
    ''' "3DA0XX" gives "3DA0". A call whose only digit is its first character gives "", and a call
    ''' with no digit is returned whole.
    ''' </summary>
    Function prefix(ByVal aCall As String) As String

        prefix = ""
        Dim Acall1 As String = BaseCall(aCall)
        For n = Len(Acall1) To 1 Step -1
            If IsNumeric(Mid(Acall1, n, 1)) Then
                If n >= 2 Then prefix = Mid(Acall1, 1, n)
                Exit Function
            End If
        Next n
        prefix = Acall1

    End Function
    ''' <summary>
    ''' Returns the characters after the last digit of the base call. Example: "K1ABC" gives "ABC".
    ''' The result is empty when the call ends in a digit or has no digit.
    ''' </summary>
    Function suffix(ByVal aCall As String) As String

        suffix = ""
        Dim Acall1 As String = BaseCall(aCall)
        For n = Len(Acall1) To 1 Step -1
            If IsNumeric(Mid(Acall1, n, 1)) Then
                If n <> Len(Acall1) Then
                    suffix = Mid(Acall1, n + 1)
                End If
                Exit For
            End If
        Next n
    End Function
    ''' <summary>
    ''' Returns the last digit of the base call as text, or "1" when the call contains no digit.
    ''' </summary>
    Function Calldistrict(ByVal aCall As String) As String
        Dim acall1 As String = BaseCall(aCall)
        For n = Len(acall1) To 1 Step -1
            If isNumeric(acall1.Substring(n - 1, 1)) Then Return acall1.Substring(n - 1, 1)
        Next n
        Return "1"
    End Function
    ''' <summary>
    ''' Strips the portable designator when it stands before or after the call with a slash.
    ''' Example: for "VE3/W1AW" with designator "VE3", the result is "W1AW". Otherwise the call is
    ''' returned unchanged.
    ''' </summary>
    Function BaseCall(ByVal aCall As String) As String
        BaseCall = ""
        Dim portable As String = PortableDesignator(aCall)
        If Len(portable) + 2 = Len(BaseCall) Then Exit Function
        If Left(aCall, Len(portable) + 1) = portable & "/" Then
            BaseCall = Mid(aCall, Len(portable) + 2)
        ElseIf Right(aCall, Len(portable) + 1) = "/" & portable Then
            BaseCall = Mid(aCall, 1, Len(aCall) - Len(portable) - 1)
        Else
            BaseCall = aCall
        End If
    End Function
    ''' <summary>
    ''' Chooses the shortest correction to send after a call was sent wrongly: empty when the calls
    ''' match, the full correct call when the sent call has a "?" or partial calls are disabled.
    ''' </summary>
    Function ResendString(ByVal sentCall As String, ByVal correctCall As String) As String
        ResendString = ""
        If sentCall = correctCall Then Exit Function
        If InStr(sentCall, "?") Then Return correctCall
        If IsSendPartialCalls = False Then Return correctCall
        Dim sPrefix As String = prefix(sentCall)
        Dim sSuffix As String = suffix(sentCall)
        Dim sPortable As String = PortableDesignator(sentCall)
        Dim aPrefix As String = prefix(correctCall)
        Dim aSuffix As String = suffix(correctCall)
        Dim aPortable As String = PortableDesignator(correctCall)

        ' Cases are tried in order, so exactly one part differing selects that part to resend;
        ' when two or more parts differ, the full call goes out.
        Select Case True
            Case (sSuffix = aSuffix) And (sPortable = aPortable)
                Return aPrefix
            Case (sPrefix = aPrefix) And (sPortable = aPortable)
                Return aSuffix
            Case (sPrefix = aPrefix) And (sSuffix = aSuffix)
                If aPortable.Length = 0 Then
                    ' When the correct call has no designator, the slash's place in the sent call
                    ' decides which side to resend. A slash past the combined prefix and suffix
                    ' length means a trailing designator, so the suffix is sent; otherwise the
                    ' prefix is sent.
                    If InStr(sentCall, "/") > (sPrefix.Length + sSuffix.Length) Then
                        ResendString = aSuffix
                    Else
                        ResendString = aPrefix
                    End If
                ElseIf aPortable = Microsoft.VisualBasic.Left(correctCall, Len(aPortable)) Then
                    Return aPortable + "/"
                Else
                    Return "/" + aPortable
                End If
            Case Else
                Return correctCall
        End Select
    End Function
    Function IsPhoneMode(ByVal amode) As Boolean

        Select Case (amode)
            Case "USB", "LSB", "AM", "FM", "SSB"
                Return True
            Case Else
                Return False
        End Select
    End Function
    Function IsCWMode(ByVal amode) As Boolean
        Select Case (amode)
            Case "CW", "CW-R"
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Picks the cluster lookup command by node type. The trailing space lets a caller append an
    ''' argument directly.
    ''' </summary>
    Function BuckString() As String

        If IsDXSpider Then
            Return "sh/qrz "
        End If
        Return "sh/buck "
    End Function
    ''' <summary>
    ''' Returns the first character that is a letter, in its original case, or "" if there is none.
    ''' </summary>
    Function FirstAlpha(ByVal aStr As String) As String
        FirstAlpha = ""
        Dim aChar As String

        For n = 1 To Len(aStr)
            aChar = Mid$(aStr, n, 1)
            If isalpha(UCase(aChar)) Then
                Return aChar
            End If
        Next n
    End Function
    ''' <summary>
    ''' An empty string counts as all alphabetic, because the loop never runs.
    ''' </summary>
    Function AllAlpha(ByVal aStr As String) As Boolean
        AllAlpha = True
        Dim aChar As String

        For n = 1 To Len(aStr)
            aChar = Mid$(aStr, n, 1)
            If Not isalpha(UCase(aChar)) Then
                AllAlpha = False
                Exit For
            End If
        Next n
        Return AllAlpha
    End Function
    ''' <summary>
    ''' Plain string comparison, meant for one uppercase character; callers uppercase before
    ''' calling.
    ''' </summary>
    Function isalpha(c As String) As Boolean
        Return ((c >= "A") And (c <= "Z"))
    End Function
    ''' <summary>
    ''' Replaces a "{H" tag followed by four uppercase hex digits with the two characters they
    ''' encode. Example: "{H4142}" becomes "AB". The seven characters from the tag onward are
    ''' replaced as a unit.
    ''' </summary>
    Private Function ConvertHextoStr(ByVal str As String) As String
        Dim i As Integer
        Dim hStr As String
        Dim xStr As String
        Dim HexValue, HexValueLow As String
        Dim ii As Integer

        i = InStr(str, "{H")
        xStr = Mid(str, i, 7)
        hStr = Mid(xStr, 3, 4)
        For i = 1 To Len(hStr)
            ii = Asc(Mid(hStr, i, 1))
            ' Any character outside 0-9 and A-F, including lowercase hex, leaves the input
            ' unchanged.
            If ii < AscW("0") Or ii > AscW("F") Then
                Return str
            End If
            If ii > AscW("9") And ii < AscW("A") Then
                Return str
            End If
        Next
        HexValue = "&H" & Left(hStr, 2)
        HexValueLow = "&H" & Right(hStr, 2)
        Return Replace(str, xStr, Chr(CInt(HexValue)) & Chr(CInt(HexValueLow)))
    End Function
    ''' <summary>
    ''' The input is uppercased, so "{baud:9600}" also gives "9600".
    ''' </summary>
    Function ExtractbaudRate(ByVal BaudString As String) As String
        ExtractbaudRate = Extract(UCase(BaudString), "{BAUD:", "}")
    End Function
    ''' <summary>
    ''' Returns the text after the first StartTag and before the next EndTag. Example: the defaults
    ''' give "cd" for "ab cd ef". Because Split on an empty EndTag gives the whole string, an
    ''' omitted EndTag returns everything up to the next start tag.
    ''' </summary>
    Function Extract(ByVal TextIN As String, Optional ByVal StartTag As String = " ", Optional ByVal EndTag As String = "") As String
        On Error GoTo Errorhandler
        Dim RetStr As String = ""
        Dim myArray = Split(TextIN, StartTag)
        If Not IsArray(myArray) Then Return RetStr
        ' When StartTag is absent, index 1 does not exist; the error goes to the handler, which
        ' returns "".
        RetStr = myArray(1)
        myArray = Split(RetStr, EndTag)
        If IsArray(myArray) Then
            Return myArray(0)
        Else
            Return ""
        End If

Errorhandler:
        Return ""
    End Function
    Function Run1Run2Value() As Integer
        If IsRun2 Then
            Return 2
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Any value other than 1, including 0, maps to 1.
    ''' </summary>
    Function OtherRadioNr(ByVal RadioNR As Integer) As Integer
        If RadioNR = 1 Then
            Return 2
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Rebuilds a Contact from a delimited record, taking fields in the fixed numbered order. A
    ''' parse failure on any field is reported, and the partly filled contact is still returned.
    ''' </summary>
    Public Function SetNewContact(ByVal datastr As String) As Contact
        Dim result As New Contact
        With result
            Dim tmpstr As String
            Try
                ' First must be same order as output in function Createstring...
                .Timestamp = uTS((NextToken(datastr)))                      '  1
                .CallSign = NextToken(datastr)                              '  2
                .Freq = LocalNum(NextToken(datastr))                        '  3
                .XmitFrequency = LocalNum(NextToken(datastr))               '  4
                .Mode = NextToken(datastr)                                  '  5
                .ContestName = NextToken(datastr)                           '  6
                .SNT = NextToken(datastr)                                   '  7
                .RCV = NextToken(datastr)                                   '  8
                .CountryPrefix = NextToken(datastr)                         '  9
                .StationPrefix = NextToken(datastr)                         ' 10
                .QTH = NextToken(datastr)                                   ' 11
                .Name = NextToken(datastr)                                  ' 12
                .Comment = NextToken(datastr)                               ' 13
                .NR = NextToken(datastr)                                    ' 14
                .Sect = NextToken(datastr)                                  ' 15
                .Prec = NextToken(datastr)                                  ' 16
                .CK = NextToken(datastr)                                    ' 17
                .ZN = NextToken(datastr)                                    ' 18
                .SentNR = NextToken(datastr)                                ' 19
                .Points = NextToken(datastr)                                ' 20
                .IsMultiplier1 = NextToken(datastr)                         ' 21
                .IsMultiplier2 = NextToken(datastr)                         ' 22
                .Power = NextToken(datastr)                                 ' 23
                .Band = LocalNum(NextToken(datastr))                        ' 24
                .WPXPrefix = NextToken(datastr)                             ' 25
                .Exchange1 = NextToken(datastr)                             ' 26
                .RadioNr = NextToken(datastr)                               ' 27
                .Op = NextToken(datastr)                                    ' 28
                .GridSquare = NextToken(datastr)                            ' 29
                .ContestNR = NextToken(datastr)                             ' 30
                ' Only the marker -1 is kept; any other contest number is replaced by the current
                ' contest instance's number.
                If .ContestNR <> -1 Then
                    .ContestNR = Station.CurrentContestInstance.ContestNR
                End If
                .IsMultiplier3 = NextToken(datastr)                         ' 31
                .MiscText = NextToken(datastr)                              ' 32
                .Continent = NextToken(datastr)                             ' 33
                .ContactType = NextToken(datastr)                           ' 34
                .Run1Run2 = NextToken(datastr)                              ' 35
                .RoverLocation = NextToken(datastr)                         ' 36
                .RadioInterfaced = NextToken(datastr)                       ' 37
                ' Field 38 is converted only when it is present, so an empty token leaves the
                ' computer number unset.
                tmpstr = NextToken(datastr)
                If tmpstr <> "" Then
                    .ContactNetworkedCompNr = CInt(tmpstr)                  ' 38
                End If
                .NetBiosName = NextToken(datastr)                           ' 39
                tmpstr = NextToken(datastr)
                Dim flag As Short
                ' "True" and "1" mean original, "False" and "0" mean not original, and any other
                ' text, empty included, counts as original.
                Select Case tmpstr
                    Case "True"
                        flag = 1
                    Case "False"
                        flag = 0
                    Case "1"
                        flag = 1
                    Case "0"
                        flag = 0
                    Case Else
                        flag = 1
                End Select
                .IsOriginal = False ''''' Just precaution
                If flag = 1 Then .IsOriginal = True
                ' A record naming another computer is never marked original, whatever its flag
                ' said.
                If .NetBiosName <> SharedCode.ComputerName() Then
                    .IsOriginal = False
                End If

                .IsRunQSO = NextToken(datastr)                  ' 40
                tmpstr = NextToken(datastr) ' 41 GUID for backondate contacts.
                ' The claimed flag follows only when a GUID is present. A malformed GUID throws,
                ' which ends parsing through the handler below.
                If tmpstr.Length > 1 Then
                    .SetIdProperty(Guid.Parse(tmpstr))
                    .IsClaimedQso = NextToken(datastr)
                End If

            Catch ex As Exception
                SharedCode.HandleError(ex)
                GoTo errorout
            End Try
        End With


        Return result
errorout:
        Return result
    End Function

    ''' <summary>
    ''' In hour mode, both times must have the same hour number and no hour boundary between them,
    ''' so 10:59 and 11:01 do not match. In period mode, the result is true only when ts2 is not
    ''' after ts1 and they lie within the same clock hour.
    ''' </summary>
    Function IsSameHourOrPeriod(ByVal ts1 As DateTime, ByVal ts2 As DateTime) As Boolean
        IsSameHourOrPeriod = False
        If UserDefContest.CCountBandChangesPerPeriod = False Then
            If Hour(ts1) <> Hour(ts2) Then Exit Function
            If Abs(DateDiff("h", ts1, ts2)) > 0 Then Exit Function
            Return True
        Else
            If (ts2 - ts1).TotalSeconds > 0 Then Exit Function
            If Abs(DateDiff("h", ts1, ts2)) > 0 Then Exit Function
            Return True
        End If
    End Function
    ''' <summary>
    ''' The value is inserted verbatim between the tags. Example: ("call", "W1AW") gives
    ''' "&lt;call&gt;W1AW&lt;/call&gt;".
    ''' </summary>
    Function XMLWrap(ByVal key As String, ByVal value As String)
        Return "<" & key & ">" & value & "</" & key & ">"
    End Function
    Function IsValidFrequency(ByVal vData As Double) As Boolean
        IsValidFrequency = False
        If BandIndexFor(vData) = 0 Then Return False
        If vData < BandBottom(BandFor(vData) * 1000) Then Return False
        If vData > BandTop(BandFor(vData) * 1000) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Replaces only the first match, ignoring case, and edits aStr in place. Example: "CQ TEST de
    ''' K1" with match "DE" and substitution "DX" becomes "CQ TEST DX K1".
    ''' </summary>
    Sub SubString(ByRef aStr As String, ByVal match As String, ByVal Substitution As String)
        Dim pos As Integer
        pos = InStr(1, aStr, match, CompareMethod.Text)
        If pos = 0 Then Return
        aStr = Left(aStr, pos - 1) & Substitution & Mid$(aStr, pos + Len(match))
    End Sub
    ''' <summary>
    ''' Turns both decimal separators into "R", so "14.025" and "14,025" both become "14R025".
    ''' </summary>
    Private Function CWDecimal(ByVal Frequency As String) As String
        Return Replace(Replace(Frequency, ".", "R", , -1, CompareMethod.Text), ",", "R", , -1, CompareMethod.Text)
    End Function
    ''' <summary>
    ''' Returns the first space-separated word, with quotes removed, that the SECTION lookup
    ''' accepts. The scan stops with "" at the first empty word, which an empty comment, a leading
    ''' space or two adjacent spaces produce.
    ''' </summary>
    Function SectionFromComment(ByVal Comment As String) As String
        SectionFromComment = ""
        Dim commentWords() As String
        commentWords = Split(Comment)
        On Error Resume Next
        For i = 0 To UBound(commentWords)
            Dim aword As String = commentWords(i)
            On Error GoTo 0
            If Len(aword) = 0 Then Return ""
            aword = RemoveChars(aword, "'")
            aword = RemoveChars(aword, """")
            SectionFromComment = ValidateInLookup("SECTION", aword)
            If Len(SectionFromComment) > 0 Then Return SectionFromComment
        Next
    End Function
    ''' <summary>
    ''' Looks for a two-letter word that the lookup maps to a two-character result. Common words and
    ''' numbers are passed over first.
    ''' </summary>
    Function StateFromComment(ByVal Comment As String) As String

        Try
            StateFromComment = ""
            If Len(Comment) < 2 Then Exit Function
            Dim commentWords() As String
            Dim aword As String
            commentWords = Split(Comment)
            ' The scan runs backward from the second-to-last word, so the final word is not
            ' examined. A one-word comment runs no iterations and returns "".
            For i = UBound(commentWords) - 1 To 0 Step -1
                aword = commentWords(i)
                aword = UCase(aword)
                If Len(aword) = 2 Then
                    Select Case True
                        Case aword = "CW",
                                aword = "dB",
                                aword = "CQ",
                                IsNumeric(aword),
                                aword = "UP",
                                aword = "GL",
                                aword = "FB"
                        Case Else
                            StateFromComment = ValidateInLookup("50SDC14P", aword)
                            If Len(StateFromComment) = 2 Then Exit Function
                    End Select
                End If
            Next
        Catch ex As Exception
            SharedCode.HandleError(ex)
            Return ""
        End Try
    End Function

End Module
End Namespace
