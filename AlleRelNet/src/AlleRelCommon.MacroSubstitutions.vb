' Expands the braced macro tags of a contest message into the text to send, and carries out the
' station actions that some tags request, all inside the single function StringSubstitutions. The
' text before the first {END} is rewritten pass after pass. Each pass fills in serial numbers, the
' exchange, station data and the caller's b1 to b12 texts, and strips action tags after calling
' into the radio, window, packet, rotor and digital-interface objects. The loop stops once a pass
' changes nothing, so tags produced by an earlier substitution are expanded too. Text after {END}
' goes to the shared EndSubstitutions variable, where this function handles {CONDJUMP}, {FREQUP}
' and {FREQDN}. After the loop, {TTS text is queued for speech, and quoted strings are opened, run
' or typed.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml.Serialization
Imports System.IO.Compression
Imports System.Reflection
Imports System.Data.Common
Imports Microsoft.Win32
Imports System.Timers


Namespace AlleRel.Net
Partial Friend Module AlleRelCommon

    ''' <summary>
    ''' Returns aStr with its macros expanded. The result is set to empty first and only overwritten
    ''' at the very end, so an empty string comes back when aStr is empty, the station call is
    ''' missing, an FKEY body is malformed, an {AUXANTSEL has no closing brace, or an exception is
    ''' caught. b1 to b12 are the texts that replace {F1} to {F12}. IsForCluster skips the '#'
    ''' serial and '*' own-call substitutions. RadioNr picks the half of an {FKEY(...%...)} tag and
    ''' is passed to the status message. Index is only handed on to StartTTS.
    ''' </summary>
    Public Function StringSubstitutions(
                                        aStr As String,
                                        b1 As String,
                                        b2 As String,
                                        b3 As String,
                                        b4 As String,
                                        b5 As String,
                                        b6 As String,
                                        b7 As String,
                                        b8 As String,
                                        Optional b9 As String = "",
                                        Optional b10 As String = "",
                                        Optional b11 As String = "",
                                        Optional b12 As String = "",
                                        Optional IsForCluster As Boolean = False,
                                        Optional RadioNr As Integer = -1,
                                        Optional Index As Short = 0
                                        ) As String

        ' Position of the current {CAT...} tag; every CAT variant below reuses it for its own
        ' search.
        Dim ATStringPos As Integer
        ' Shared by the {COMMENT} and {AUXANTSEL} handling and never reset inside the loop, so a
        ' value left by either of them in an earlier pass is what {COMMENT} sees next; zero means
        ' not yet set.
        Dim EndStringPos As Integer
        ' Text in front of an {FKEY tag, put back in front of whichever half of the tag is chosen.
        Dim BufferStringPart As String
        ' Snapshot of InitialString taken at the start of each pass; the loop ends when a pass
        ' leaves the two equal. Starting it empty makes any non-empty message enter the loop at
        ' least once.
        Dim FinalString As String = ""
        Dim InitialString As String = ""
        ' Reused twice: first for the pieces of aStr split on {END}, then for the two halves of an
        ' FKEY body split on '%'.
        Dim MacroArray() As String
        Dim MacroStringPart As String
        Dim MacroWindow As EntryWindow
        Dim pkt As PacketSpot
        ' Delay count filled by PgDelay or CatDelay; the wait passed on is 50 times this value.
        Dim PgPos As Integer = 0
        Dim SoundString As String
        Dim StringPos1 As Integer
        Dim TempString As String
        Dim ExchangeString As String
        Dim cnt1 As Integer
        Dim backupPos As Integer
        ' Brace depth while scanning an {FKEY tag; it drops back to 0 at the brace that closes the
        ' tag.
        Dim hcnt As Integer = 0

        ' Set before anything else, so every early exit and every caught exception returns an
        ' empty string.
        StringSubstitutions = ""

        Try

            ' Len of Nothing is 0 in VB, so a Nothing aStr also ends here with an empty result.
            If Len(aStr) = 0 Then
                'No string to process
                Exit Function
            End If

            ' Many substitutions below read station data, so without a call sign nothing is
            ' expanded: the user gets a blocking message box and the caller gets an empty string.
            If Station Is Nothing OrElse Station.MyCall Is Nothing OrElse Station.MyCall.Length = 0 Then
                MsgBox("Set up your station info in Config/Station", vbCritical, "Missing Station Info")
                StringSubstitutions = ""
                Exit Function
            End If

            'Get end of message place spaces macros
            MacroArray = Split(aStr, "{END}", , vbTextCompare)
            ' Split returns a single element when there is no {END}; EndSubstitutions is then left
            ' alone and keeps the value it had from an earlier call. Only the part between the
            ' first and second {END} is kept, so with 'a{END}b{END}c' it receives 'b'.
            If UBound(MacroArray) >= 1 Then
                EndSubstitutions = MacroArray(1)
            End If

            'Test for CONDJUMP and simply remove if we are not in xMode
            If SwappedRadios = False Then
                ' {CONDJUMP} is kept only while the radios are swapped; otherwise every copy is
                ' deleted, ignoring case.
                If InStr(1, EndSubstitutions, "{CONDJUMP}", vbTextCompare) > 0 Then
                    EndSubstitutions = Replace(EndSubstitutions, "{CONDJUMP}", "", 1, -1, vbTextCompare)
                End If
            End If

            'BuildMacroArray
            InitialString = MacroArray(0)


            FinalString = ""

            'Test for macro from Function Key call
            StringPos1 = InStr(1, InitialString, "{FKEY", vbTextCompare)

            ' Example with RadioNr 2: for 'XX{FKEY(CQ%TEST)}YY', BufferStringPart becomes 'XX' and
            ' the scan below starts on '{FKEY(CQ%TEST)}YY' at its first brace.
            If StringPos1 > 0 Then
                BufferStringPart = Microsoft.VisualBasic.Left(InitialString, StringPos1 - 1)

                InitialString = Mid(InitialString, StringPos1)

                ' look for a {ID which can be nested}
                For cnt1 = 1 To Len(InitialString)
                    ' Counting braces lets a nested tag such as '{FKEY({CALL}%{NAME})}' end at its
                    ' outer closing brace. If the braces never balance, the For loop ends with
                    ' cnt1 one past the end of the string.
                    TempString = Mid(InitialString, cnt1, 1)
                    If TempString = "{" Then hcnt = hcnt + 1
                    If TempString = "}" Then hcnt = hcnt - 1
                    If hcnt = 0 Then
                        Exit For
                    End If

                Next cnt1

                ' In the example cnt1 is 15, the length of '{FKEY(CQ%TEST)}', so MacroStringPart
                ' receives the trailing 'YY'.
                MacroStringPart = Mid(InitialString, cnt1 + 1, Len(InitialString) - cnt1 + 1)

                InitialString = Microsoft.VisualBasic.Left(InitialString, cnt1)
                InitialString = Replace(InitialString, "{FKEY(", "", 1, -1, vbBinaryCompare)
                ' Keeping the tag, deleting '{FKEY(' and then dropping the last two characters
                ' ')}' leaves the body 'CQ%TEST' in the example.
                InitialString = Microsoft.VisualBasic.Left(InitialString, Len(InitialString) - 2)

                MacroArray = Split(InitialString, "%", -1, vbTextCompare)

                ' The body must hold exactly one '%'. With none or with several, a status message
                ' is shown for RadioNr and the function returns empty.
                If UBound(MacroArray) <> 1 Then
                    UIShowStatus("FKEY macro format incorrect", False, False, RadioNr)
                    StringSubstitutions = ""
                    Exit Function
                End If

                ' RadioNr 0 or 1 takes the text before '%', and RadioNr 2 takes the text after it.
                ' Any other RadioNr, including the default -1, keeps the whole body with its '%'
                ' still inside.
                If (RadioNr = 1) Or (RadioNr = 0) Then
                    InitialString = MacroArray(0)
                End If


                If RadioNr = 2 Then
                    InitialString = MacroArray(1)
                End If

                ' The example gives 'XXTESTYY'. Only the first {FKEY in the message is resolved,
                ' and only here, before the loop starts.
                InitialString = BufferStringPart + InitialString + MacroStringPart
            End If

            ' A sent exchange that begins with '001' is treated as a serial template: every '001'
            ' in it becomes '#', so '001 CA' turns into '# CA', and the '#' step inside the loop
            ' can fill in the real number.
            ExchangeString = Station.CurrentContestInstance.SentExchange
            If Left(ExchangeString, 3) = "001" Then
                ExchangeString = Replace(ExchangeString, "001", "#", 1, -1, vbTextCompare)
            End If

            ' These four handlers run once, before the loop, on the text after FKEY resolution.
            ' Matching tags that appear later through nested substitutions are not passed to them.
            If InStr(1, InitialString, "{VARYMSG1", vbTextCompare) > 0 Then
                SelectMessage(InitialString, indexvarymsg1)
            End If
            If InStr(1, InitialString, "{VARYMSG2", vbTextCompare) > 0 Then
                SelectMessage(InitialString, indexvarymsg2)
            End If
            If InStr(1, InitialString, "{SETWAVDIR", vbTextCompare) > 0 Then
                ChangeWavDir(InitialString)
            End If
            If InStr(1, InitialString, "{TELNET", vbTextCompare) > 0 Then
                SendTelnetCommand(InitialString)
            End If

            ' Restart loop here until we run a clean pass. Nested macros might come back with a
            ' string that also needs to be processed for macro substitutions
            Do While InitialString <> FinalString

                ' A message that keeps growing, such as {F1} whose b1 text contains {F1} again,
                ' would never settle. Past 8000 characters every brace is removed, so no tag can
                ' match any more and the loop can end.
                If Len(InitialString) > 8000 Then
                    InitialString = SharedCode.ReplaceAll(InitialString, "{", "")
                    InitialString = SharedCode.ReplaceAll(InitialString, "}", "")
                    UIShowStatus("Recursive macro? Message text exceeded.", False, False, 1)
                End If

                FinalString = InitialString

                ' An exchange of '?' makes {EXCH} vanish instead of sending a question mark.
                If ExchangeString = "?" Then
                    InitialString = Replace(InitialString, "{EXCH}", "", 1, -1, vbTextCompare)
                Else
                    InitialString = Replace(InitialString, "{EXCH}", ExchangeString, 1, -1, vbTextCompare)
                End If

                ' '#' becomes the serial number only outside cluster text, and only in modes that
                ' are neither CW nor end in 'SB', which leaves out USB and LSB. Both blocks below
                ' run on every pass, so a '#' brought in by a nested macro is filled on the next
                ' pass.
                If Not IsForCluster Then
                    ' The leading-zero block tests the active radio's mode and pads to three
                    ' digits, so serial 7 is sent as '007'. Once it has replaced every '#', the
                    ' unpadded block after it finds nothing left to replace.
                    If IsLeadingZeroFilled Then

                        If ModeClass.ContactMode(Station.ActiveRadio.RadioNr) <> "CW" Then
                            If Right(ModeClass.ContactMode(Station.ActiveRadio.RadioNr), 2) <> "SB" Then
                                'Replace the # macro with the actual contact number being logged.
                                If Len(Station.FocusWindow.CallSign.Text) > 0 Then
                                    'If Edit Qso has call, get the number from Sententry
                                    If ReEditRadioNr = Station.FocusWindow.RadioNr Then
                                        ' A QSO being re-edited on this window's radio sends the
                                        ' stored re-edit serial rather than reserving a new
                                        ' number.
                                        InitialString = Replace(InitialString, "#", Format(DigitalReEditSntNr, "000"), 1, -1, vbTextCompare)
                                    Else
                                        'If sent number isn't reserved, reserve one
                                        If ReservedQSONumber(Station.FocusRadio.RadioNr) = 0 Then
                                            ' SetSerialNumber is called only while the focus radio
                                            ' has no reserved number (0). Once a number is set,
                                            ' later passes and later tags read that same value
                                            ' instead of calling it again.
                                            Station.FocusWindow.SetSerialNumber()
                                        End If
                                        'If the user has edited the sent number after the macro was started, this wont work.
                                        InitialString = Replace(InitialString, "#", Format(ReservedQSONumber(Station.FocusRadio.RadioNr), "000"), 1, -1, vbTextCompare)
                                    End If
                                Else
                                    'No call, get number from last QSO
                                    InitialString = Replace(InitialString, "#", Format(LastContactLogged(Station.FocusRadio.RadioNr).SentNR, "000"), 1, -1, vbTextCompare)
                                End If
                            End If
                        End If
                    End If
                    ' The unpadded block tests the focus window's radio mode and writes serial 7
                    ' as '7'. The number goes straight into Replace, and VB converts it to text
                    ' because Option Strict is off.
                    If Right(ModeClass.ContactMode(Station.FocusWindow.RadioNr), 2) <> "SB" And ModeClass.ContactMode(Station.FocusWindow.RadioNr) <> "CW" Then
                        If Len(Station.FocusWindow.CallSign.Text) > 0 Then
                            'If Edit Qso has call, get the number from Sententry
                            If ReEditRadioNr = Station.FocusWindow.RadioNr Then
                                InitialString = Replace(InitialString, "#", DigitalReEditSntNr, 1, -1, vbTextCompare)
                            Else
                                'If sent number isn't reserved, reserve one
                                If ReservedQSONumber(Station.FocusRadio.RadioNr) = 0 Then
                                    Station.FocusWindow.SetSerialNumber()
                                End If
                                'If the user has edited the sent number after the macro was started, this wont work.
                                InitialString = Replace(InitialString, "#", ReservedQSONumber(Station.FocusWindow.RadioNr), 1, -1, vbTextCompare)
                            End If
                        Else
                            'No call, get number from last QSO
                            InitialString = Replace(InitialString, "#", LastContactLogged(Station.FocusWindow.RadioNr).SentNR, 1, -1, vbTextCompare)
                        End If
                    End If

                End If

                ' Every tag handled below begins with '{', so a pass with no brace left skips them
                ' all; only {EXCH} and '#' above still apply.
                If InStr(InitialString, "{", vbBinaryCompare) > 0 Then

                    'decode a Hex character:
                    If InStr(InitialString, "{H", vbBinaryCompare) > 0 Then
                        ' Hex tags are decoded first in the pass, so the decoded text then goes
                        ' through every later step.
                        InitialString = ConvertHextoStr(InitialString)
                    End If

                    If Not IsForCluster Then
                        ' '*' stands for the own call, except in cluster text or when the message
                        ' contains {MESSAGE}; in those cases '*' is left as typed.
                        If InStr(InitialString, "{MESSAGE}", vbBinaryCompare) = 0 Then
                            InitialString = Replace(InitialString, "*", Station.MyCall, 1, -1, vbTextCompare)
                        End If

                    End If

                    ' These station values are replaced on every pass without a presence test,
                    ' because Replace does nothing when a tag is absent. The '0' format rounds
                    ' distance and bearings to whole numbers.
                    InitialString = Replace(InitialString, "{CLUSTER}", Station.PacketNode, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{GRID}", Station.GridSquare, 1, -1, vbTextCompare)
                    ' {GRID} is the station's own square and {GRIDSQUARE} is the square
                    ' GridSquareFor gives for the active radio. Distance and bearing are measured
                    ' from the first to the second, and {REVGRIDBEARING} takes the two ends the
                    ' other way round.
                    InitialString = Replace(InitialString, "{GRIDSQUARE}", GridSquareFor(Station.ActiveRadio.RadioNr), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{KMGRIDDISTANCE}", Format$(GridDistance(GridSquareFor((Station.ActiveRadio.RadioNr))), "0"), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{GRIDBEARING}", Format$(GridBearing(Station.GridSquare, GridSquareFor((Station.ActiveRadio.RadioNr))), "0"), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{REVGRIDBEARING}", Format$(GridBearing(GridSquareFor(Station.ActiveRadio.RadioNr), Station.GridSquare), "0"), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{MYCALL}", Station.MyCall, 1, -1, vbTextCompare)
                    ' {PREVNR} always uses three-digit padding, unlike the unpadded '#' block.
                    InitialString = Replace(InitialString, "{PREVNR}", Format(LastContactLogged(Station.FocusWindow.RadioNr).SentNR, "000"), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{OPERATOR}", OpOrStationCall(False), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{WAVDIR}", WavDir, 1, -1, vbTextCompare)


                    ' {LDIGFQ} and {RDIGFQ} come from DigExactFreq1 and DigExactFreq2; the
                    ' right-hand one is substituted further down in the pass.
                    InitialString = Replace(InitialString, "{LRMHZ}", Station.leftRadio.MHz(), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{RRMHZ}", Station.rightRadio.MHz(), 1, -1, vbTextCompare)

                    InitialString = Replace(InitialString, "{LDIGFQ}", DigitalMMTYIo.DigExactFreq1, 1, -1, vbTextCompare)


                    ' With no county line set, {ROVERQTH} is filled only in rover mode and
                    ' {COUNTYLINE} is removed. With a county line, {ROVERQTH} is removed and
                    ' {COUNTYLINE} gets the line with every comma turned into '/'.
                    If Len(CountyGridLineStr) = 0 Then
                        If Station.CurrentContestInstance.IsRoverMode Then
                            ' In non-phone modes the QTH text is inserted as it is. In phone modes
                            ' the whole message, with the QTH filled in, is tested as a file name
                            ' under the user wav folder. If that file exists the plain text is
                            ' kept; otherwise ParseUpSSB builds the replacement from the QTH.
                            If Not IsPhoneMode(Station.ActiveRadio.GetOperatingModeStr) Then
                                InitialString = Replace(InitialString, "{ROVERQTH}", Station.RoverQTH, 1, -1, vbTextCompare)
                            Else
                                Dim ttsstr As String
                                ttsstr = Replace(InitialString, "{ROVERQTH}", Station.RoverQTH, 1, -1, vbTextCompare)
                                If IsFilePathValid(SharedCode.FilePathMgr.FolderPathUserWav & "\" & ttsstr) Then
                                    InitialString = Replace(InitialString, "{ROVERQTH}", Station.RoverQTH, 1, -1, vbTextCompare)
                                Else
                                    Dim str As String
                                    str = ParseUpSSB(Chr(29), Chr(29), Station.RoverQTH, -1)
                                    InitialString = Replace(InitialString, "{ROVERQTH}", str, 1, -1, vbTextCompare)
                                End If
                            End If
                        Else
                            InitialString = Replace(InitialString, "{ROVERQTH}", "", 1, -1, vbTextCompare)
                        End If
                        InitialString = Replace(InitialString, "{COUNTYLINE}", "", 1, -1, vbTextCompare)
                    Else
                        InitialString = Replace(InitialString, "{ROVERQTH}", "", 1, -1, vbTextCompare)
                        If Not IsPhoneMode(Station.ActiveRadio.GetOperatingModeStr) Then
                            ' For example, a county line 'ABC,DEF' is sent as 'ABC/DEF'.
                            InitialString = Replace(InitialString, "{COUNTYLINE}", SharedCode.ReplaceAll(CountyGridLineStr, ",", "/"), 1, -1, vbTextCompare)
                        Else
                            Dim wavFileName As String
                            ' The same phone-mode file test as for {ROVERQTH}, applied to the
                            ' message with the county line filled in.
                            wavFileName = Replace(InitialString, "{COUNTYLINE}", SharedCode.ReplaceAll(CountyGridLineStr, ",", "/"), 1, -1, vbTextCompare)
                            If IsFilePathValid(SharedCode.FilePathMgr.FolderPathUserWav & "\" & wavFileName) Then
                                InitialString = Replace(InitialString, "{COUNTYLINE}", SharedCode.ReplaceAll(CountyGridLineStr, ",", "/"), 1, -1, vbTextCompare)
                            Else
                                Dim str2 As String
                                str2 = ParseUpSSB(Chr(29), Chr(29), SharedCode.ReplaceAll(CountyGridLineStr, ",", "/"), -1)
                                InitialString = Replace(InitialString, "{COUNTYLINE}", str2, 1, -1, vbTextCompare)
                            End If
                        End If
                    End If

                    ' {FOCUS} brings the forms to the front for entry window 2 and then for entry
                    ' window 1, setting IsBringAllFormsToFront before each call.
                    If InStr(1, InitialString, "{FOCUS}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{FOCUS}", "", 1, -1, vbTextCompare)

                        IsBringAllFormsToFront = True
                        BringAllFormsToTheFront(Station.EntryWindowFor(2))

                        IsBringAllFormsToFront = True

                        BringAllFormsToTheFront(Station.EntryWindowFor(1))
                    End If

                    ' Accepts {CTRLFn} or {CTRLFnn}. The character at +7 being "}" means one
                    ' digit, so {CTRLF3} sets Key_Nr 2 and removes 8 characters. Otherwise
                    ' {CTRLF12} gives 11, with numbers above 12 taken as 12, and removes 9
                    ' characters. Key_Nr is zero-based.
                    StringPos1 = InStr(1, InitialString, "{CTRLF", vbTextCompare)
                    If StringPos1 > 0 Then
                        If Mid(InitialString, StringPos1 + 7, 1) = "}" Then
                            Key_Nr = (Val(Mid(InitialString, StringPos1 + 6, 1)) - 1)
                            InitialString = Mid(InitialString, 1, StringPos1 - 1) & Mid(InitialString, StringPos1 + 8)
                        ElseIf Mid(InitialString, StringPos1 + 8, 1) = "}" Then
                            Key_Nr = Min(CInt(Val(Mid(InitialString, StringPos1 + 6, 2))), 12) - 1
                            InitialString = Mid(InitialString, 1, StringPos1 - 1) & Mid(InitialString, StringPos1 + 9)
                        End If
                    End If

                    ' This tag and the action tags after it are deleted within the same pass they
                    ' are acted on, so the next pass does not find them and repeat the action.
                    If InStr(1, InitialString, "{STOPTX}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{STOPTX}", "", 1, -1, vbTextCompare)
                        Station.EntryWindowFor(Station.ActiveRadio.RadioNr).StopSending(False, True)
                    End If

                    ' {SPACE} triggers the space handling of the active radio's entry window,
                    ' passing MIVOVIO_special on as the flag.
                    If InStr(1, InitialString, "{SPACE}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{SPACE}", "", 1, -1, vbTextCompare)
                        If MIVOVIO_special = True Then
                            Station.EntryWindowFor(Station.ActiveRadio.RadioNr).SpacePressed(True)
                        Else
                            Station.EntryWindowFor(Station.ActiveRadio.RadioNr).SpacePressed(False)
                        End If
                    End If

                    ' Only marks the exchange as already sent on the active radio's window;
                    ' nothing is inserted into the text.
                    If InStr(1, InitialString, "{EXCHSENT}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{EXCHSENT}", "", 1, -1, vbTextCompare)
                        Station.EntryWindowFor(Station.ActiveRadio.RadioNr).IsExchangeAlreadySent = True
                    End If

                    ' substitute digital exact frequency
                    InitialString = Replace(InitialString, "{RDIGFQ}", DigitalMMTYIo.DigExactFreq2, 1, -1, vbTextCompare)
                    'Process Wipe macro
                    If InStr(1, InitialString, "{WIPE}", vbTextCompare) > 0 Then

                        ' Wipe_Click is called directly, with a new sender object and empty event
                        ' args, as if Wipe had been clicked on the focus window.
                        Station.FocusWindow().Wipe_Click(New Object, New System.EventArgs)
                        'the above restores call to WipedContact - which means F1 isn't blank when wiped, but instead has the wiped call in it.

                        InitialString = Replace(InitialString, "{WIPE}", "", 1, -1, vbTextCompare)
                    End If

                    'Do "Swap Contests"
                    If InStr(1, InitialString, "{SwapContests", vbTextCompare) > 0 Then
                        'Ok, we are swapping contests, not just wiping!
                        'This could just be a Wipe Click, but
                        'there are some issues with how the Wipe_Click() works in a swap contest 
                        'macro that I haven't been able to resolve
                        'so, simply do a new contact, then change contests...

                        MacroWindow = Station.EntryWindowFor(Station.ActiveRadio.RadioNr)
                        MacroWindow.WipedContact = New Contact  ' in case it is a same name Wipe, this prevents saving to wipedcontact in Wipe even though we are doing Wipe_Click.
                        ' Captured before the wipe and the contest swap, so the WAE test further
                        ' down uses the contest that was current when the macro started.
                        Dim mhasCallsigns As Boolean = Station.CurrentContest.IsWAE

                        'this used to be a call to New_Contact, which works, but you lose the call in the wiped_contact
                        Station.FocusWindow().Wipe_Click(New Object, New System.EventArgs)
                        'the above restores call to WipedContact - which means F1 isn't blank when wiped, but instead has the wiped call in it.

                        If InStr(1, InitialString, "{SwapContests}", vbTextCompare) > 0 Then
                            'The actual switch, here just SO2R style switch,
                            ' would be LoadNewContest() followed by a SO EntryWindow.cmdCQ_Click()

                            MacroWindow._mnu_FileContests_Click(MacroWindow._mnu_FileContests_1, New System.EventArgs) ' this does a  Ne2w_Contact with WipedContact added in.
                            InitialString = Replace(InitialString, "{SwapContests}", "", 1, -1, vbTextCompare)

                        ElseIf InStr(1, InitialString, "{SwapContests3}", vbTextCompare) > 0 Then

                            ' Each numbered form maps to the menu entry one lower: {SwapContests3}
                            ' uses _2, {SwapContests4} uses _3, and so on up to {SwapContests6}
                            ' with _5. The plain {SwapContests} above uses _1.
                            MacroWindow._mnu_FileContests_Click(MacroWindow._mnu_FileContests_2, New System.EventArgs)
                            InitialString = Replace(InitialString, "{SwapContests3}", "", 1, -1, vbTextCompare)

                        ElseIf InStr(1, InitialString, "{SwapContests4}", vbTextCompare) > 0 Then

                            MacroWindow._mnu_FileContests_Click(MacroWindow._mnu_FileContests_3, New System.EventArgs)
                            InitialString = Replace(InitialString, "{SwapContests4}", "", 1, -1, vbTextCompare)

                        ElseIf InStr(1, InitialString, "{SwapContests5}", vbTextCompare) > 0 Then
                            MacroWindow._mnu_FileContests_Click(MacroWindow._mnu_FileContests_4, New System.EventArgs)
                            InitialString = Replace(InitialString, "{SwapContests5}", "", 1, -1, vbTextCompare)
                        ElseIf InStr(1, InitialString, "{SwapContests6}", vbTextCompare) > 0 Then
                            MacroWindow._mnu_FileContests_Click(MacroWindow._mnu_FileContests_5, New System.EventArgs)
                            InitialString = Replace(InitialString, "{SwapContests6}", "", 1, -1, vbTextCompare)
                        ElseIf InStr(1, InitialString, "{SwapContests ", vbTextCompare) > 0 Then 'if not valid, could be a string with one or more contest IDs
                            ' Catch-all for '{SwapContests ' followed by contest IDs. The whole
                            ' message, minus that prefix and every '}', is split on spaces, so a
                            ' message of just '{SwapContests 2 3}' gives '2' and '3' to
                            ' LoadSwappedContest. RemoveMacro takes the tag out before the load.
                            Dim ss = Replace(InitialString, "{SwapContests ", "", 1, -1, vbTextCompare).Replace("}", "").Split(" "c)
                            InitialString = RemoveMacro(InitialString, "SwapContests")
                            LoadSwappedContest(ss)
                        End If

                        ' In a WAE contest the restored contact's Exchange1 is cleared, so that
                        ' field is empty after the swap.
                        If mhasCallsigns Then
                            MacroWindow.WipedContact.Exchange1 = ""
                        End If

                        '  We wiped before the swap, so we need to restore the WipedContact to its orig state
                        RestoreWipedContact(MacroWindow, MacroWindow.WipedContact)

                    End If

                    'Process QSYCQ macro
                    If InStr(1, InitialString, "{QSYCQ}", vbTextCompare) > 0 Then
                        ' Looks for a CQ spot on the focus radio's band in its current mode.
                        ' TypeName returns 'Nothing' when no spot is found, so IsAltQPressed is
                        ' set and the QSY happens only when a spot exists.
                        pkt = PacketManager.FindspotOnThisBand(CQLiteral, Station.FocusRadio.Frequency, ModeClass.ContactMode(Station.FocusWindowNr))
                        If TypeName(pkt) = "PacketSpot" Then
                            Station.FocusWindow.IsAltQPressed = True
                            Station.FocusRadio.QsyMainReceiver(pkt, True)

                        End If
                        ' The tag is removed whether or not a spot was found.
                        InitialString = Replace(InitialString, "{QSYCQ}", "", 1, -1, vbTextCompare)


                    End If

                    'Substitute name and space 
                    If InStr(1, InitialString, "{NAMEANDSPACE}", vbTextCompare) > 0 Then
                        ' {NAMEANDSPACE} adds the trailing space only when a name is found, so
                        ' '{NAMEANDSPACE}TU' becomes 'AB TU' for the name 'AB' and just 'TU' when
                        ' there is no name.
                        If Len(Station.ActiveContact.Name) > 0 Then
                            'Use name in F2 if it is exists.
                            InitialString = Replace(InitialString, "{NAMEANDSPACE}", Station.ActiveContact.Name & " ", 1, -1, vbTextCompare)
                        Else
                            'Name isn't in F2. If Yaesu DLL, see if it is in the call history
                            If IsCallHistoryLookup Then
                                ' The call history is looked up by the active contact's call
                                ' before its name is read.
                                Station.ActiveContact.CallHist.Lookup(Station.ActiveContact.CallSign)
                                TempString = Station.ActiveContact.CallHist.name
                            Else
                                TempString = Station.ActiveContact.Name
                            End If
                            ' An empty name replaces the tag with nothing, so no stray space is
                            ' left.
                            If Len(TempString) = 0 Then
                                InitialString = Replace(InitialString, "{NAMEANDSPACE}", TempString, 1, -1, vbTextCompare)
                            Else
                                InitialString = Replace(InitialString, "{NAMEANDSPACE}", TempString & " ", 1, -1, vbTextCompare)
                            End If
                        End If
                    End If

                    'Substitute name alone
                    If InStr(1, InitialString, "{NAME}", vbTextCompare) > 0 Then
                        ' Same order as {NAMEANDSPACE} but with no space: a name already entered
                        ' wins, then the call history name when IsCallHistoryLookup is set,
                        ' otherwise the entered name, which is empty here.
                        If Len(Station.ActiveContact.Name) > 0 Then
                            'Use name in F2 if it is exists.
                            InitialString = Replace(InitialString, "{NAME}", Station.ActiveContact.Name, 1, -1, vbTextCompare)
                        ElseIf IsCallHistoryLookup Then
                            'Name isn't in F2. If Yaesu DLL, use the name in the call history, if it exists.
                            Station.ActiveContact.CallHist.Lookup(Station.ActiveContact.CallSign)
                            InitialString = Replace(InitialString, "{NAME}", Station.ActiveContact.CallHist.name, 1, -1, vbTextCompare)
                        Else
                            InitialString = Replace(InitialString, "{NAME}", Station.ActiveContact.Name, 1, -1, vbTextCompare)
                        End If
                    End If


                    ' name from call history if enabled
                    If InStr(1, InitialString, "{CHNAME}", vbTextCompare) > 0 Then
                        ' {CHNAME} always looks up the call history and ignores any name already
                        ' entered.
                        Station.ActiveContact.CallHist.Lookup(Station.ActiveContact.CallSign)
                        InitialString = Replace(InitialString, "{CHNAME}", Station.ActiveContact.CallHist.name, 1, -1, vbTextCompare)
                    End If

                    'Substitute sent RST - CW only sends the numerics
                    If InStr(1, InitialString, "{SENTRSTCUT}", vbTextCompare) > 0 Then
                        ' Starts from the entered sent report; when the contact has no mode, '599'
                        ' is used instead.
                        TempString = Station.ActiveContact.SNT
                        'Null string passed if caller is something without a mode, an OpCall for example
                        If Station.ActiveContact.Mode Is Nothing Then
                            TempString = "599"
                        End If
                        ' CW cut numbers: a final '99' becomes 'NN' and a final remaining '9'
                        ' becomes 'N', so '599' gives '5NN' and '579' gives '57N'. If the SNT box
                        ' on entry window 1 is hidden, the report is emptied instead.
                        If IsCWMode(Station.ActiveRadio.Mode) Then
                            If Not Station.EntryWindowFor(1).SNTText.Visible Then
                                TempString = ""
                            End If
                            If Right(TempString, 2) = "99" Then
                                TempString = Mid(TempString, 1, Len(TempString) - 2) & "NN"
                            End If
                            If Right(TempString, 1) = "9" Then
                                TempString = Mid(TempString, 1, Len(TempString) - 1) & "N"
                            End If
                        ElseIf IsPhoneMode(Station.ActiveRadio.GetOperatingModeStr) Then
                            ' In phone modes the tag is replaced right here by ParseUpSSB output
                            ' built from the sent report. TempString stays as it was, and the
                            ' replace that follows finds no tag left.
                            Dim str As String
                            str = ParseUpSSB(Chr(29), Chr(29), Station.ActiveContact.SNT, -1)
                            InitialString = Replace(InitialString, "{SENTRSTCUT}", str, 1, -1, vbTextCompare)
                        End If
                        ' An empty report also removes the space after the tag, so 'UR
                        ' {SENTRSTCUT} TU' becomes 'UR TU' rather than leaving two spaces.
                        If TempString = "" Then
                            InitialString = Replace(InitialString, "{SENTRSTCUT} ", TempString, 1, -1, vbTextCompare)
                        Else
                            InitialString = Replace(InitialString, "{SENTRSTCUT}", TempString, 1, -1, vbTextCompare)
                        End If

                    End If

                    'Substitute sent RST
                    If InStr(1, InitialString, "{SENTRST}", vbTextCompare) > 0 Then
                        ' In a phone mode without any {TTS in the message, the sent report goes
                        ' through ParseUpSSB. With {TTS present, or in other modes, the raw report
                        ' is inserted when the SNT box on entry window 1 is visible; otherwise the
                        ' tag and its trailing space are deleted.
                        If IsPhoneMode(Station.ActiveRadio.GetOperatingModeStr) AndAlso InitialString.ToUpper.Contains("{TTS") = False Then
                            Dim str As String
                            str = ParseUpSSB(Chr(29), Chr(29), Station.ActiveContact.SNT, -1)
                            InitialString = Replace(InitialString, "{SENTRST}", str, 1, -1, vbTextCompare)
                        Else
                            If Station.EntryWindowFor(1).SNTText.Visible Then
                                InitialString = Replace(InitialString, "{SENTRST}", Station.ActiveContact.SNT, 1, -1, vbTextCompare)
                            Else
                                InitialString = Replace(InitialString, "{SENTRST} ", "", 1, -1, vbTextCompare)
                            End If
                        End If

                    End If

                    'Remove SPOTME macro
                    If InStr(1, InitialString, "{SPOTME}", vbTextCompare) > 0 Then
                        ' SpotMe(False) runs first, then the tag is removed.
                        SpotMe(False)
                        InitialString = Replace(InitialString, "{SPOTME}", "", 1, -1, vbTextCompare)
                    End If

                    'substitute FREQFULL and FREQCUT
                    InitialString = Replace(InitialString, "{FREQ}", FreqString(Station.ActiveRadio, False, False), 1, -1, vbTextCompare)
                    ' {FREQ} and {FREQROUND} use the active radio and the OTHER tags use the
                    ' inactive one. Judging by which tag passes which flag, the two Booleans given
                    ' to FreqString pick the cut form and the rounded form.
                    InitialString = Replace(InitialString, "{FREQROUND}", FreqString(Station.ActiveRadio, False, True), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{OTHERFREQ}", FreqString(Station.InActiveRadio, False, False), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{OTHERFREQROUND}", FreqString(Station.InActiveRadio, False, True), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{OTHERFREQCUT}", FreqString(Station.InActiveRadio, True, False), 1, -1, vbTextCompare)
                    ' {OTHERMHZ} is built by CWDecimal from the inactive radio's band, and
                    ' {OTHERBAND} by MeterBandFor from its frequency.
                    InitialString = Replace(InitialString, "{OTHERMHZ}", CWDecimal(Station.InActiveRadio.Band), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{OTHERBAND}", MeterBandFor(Station.InActiveRadio.Frequency), 1, -1, vbTextCompare)

                    '  substitute timestamp
                    InitialString = Replace(InitialString, "{TIMESTAMP}", Station.ActiveContact.Timestamp, 1, -1, vbTextCompare)

                    '  substitute last call and exchange
                    InitialString = Replace(InitialString, "{LASTCALL}", LastContactLogged(Station.ActiveRadio.RadioNr).CallSign, 1, -1, vbTextCompare)
                    ' {LASTCALL} takes the last contact logged on the active radio; {LASTEXCH}
                    ' comes from DBSupport.LastQSOExchange.
                    InitialString = Replace(InitialString, "{LASTEXCH}", DBSupport.LastQSOExchange, 1, -1, vbTextCompare)

                    ' remove the TOGGLE macro
                    InitialString = Replace(InitialString, "{TOGGLE}", "", 1, -1, vbTextCompare)

                    '  digital buffer control...

                    '  clear the rx display
                    If InStr(1, InitialString, "{CLRRX}", vbTextCompare) > 0 Then
                        ' Clears receive display 0 of the digital interface and removes the tag.
                        InitialString = Replace(InitialString, "{CLRRX}", "", 1, -1, vbTextCompare)
                        DigitalLoggerIf.DIO_ClearRX(0)
                    End If

                    '  clear the tx buffer
                    If InStr(1, InitialString, "{CLRTX}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{CLRTX}", "", 1, -1, vbTextCompare)
                        DigitalLoggerIf.DIO_ClearTX()
                    End If

                    '  goto QTC receive mode
                    If InStr(1, InitialString, "{DIGQTCR}", vbTextCompare) > 0 Then
                        ' Trim removes leading and trailing spaces from the whole message, not
                        ' only those around the tag.
                        InitialString = Trim(Replace(InitialString, "{DIGQTCR}", "", 1, -1, vbTextCompare))
                        ' Skipped when already in receive QTC mode. VB evaluates And before Or, so
                        ' the first test holds for an EU station in a CW contest or for any SSB
                        ' contest, and RTTY contests take the second branch. Both branches make
                        ' the same menu call.
                        If QTCMode <> "RQTC" Then
                            If Station.MyCountry.Continent = "EU" And Station.CurrentContest.Mode = "CW" Or Station.CurrentContest.Mode = "SSB" Then
                                Station.EntryWindowFor(Station.ActiveRadio.RadioNr).mnu_WAEQTCMode_Click(New Object, New System.EventArgs)
                            ElseIf Station.CurrentContest.Mode = "RTTY" Then
                                Station.EntryWindowFor(Station.ActiveRadio.RadioNr).mnu_WAEQTCMode_Click(New Object, New System.EventArgs)
                            End If
                        End If
                    End If

                    '  goto QTC send mode
                    If InStr(1, InitialString, "{DIGQTCS}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{DIGQTCS}", "", 1, -1, vbTextCompare)
                        If QTCMode <> "SQTC" Then
                            ' The Not covers the whole grouped condition, so the send path runs
                            ' for contests that are neither EU-and-CW nor SSB. After the menu call
                            ' and CW.sSleep(200), and unless ErrorExitingWAE is set, RTTY sets
                            ' QTCWindow1 up for sending, while other modes only focus it.
                            If Not (Station.MyCountry.Continent = "EU" And Station.CurrentContest.Mode = "CW" Or Station.CurrentContest.Mode = "SSB") Then
                                Station.EntryWindowFor(Station.ActiveRadio.RadioNr).mnu_WAEQTCMode_Click(New Object, New System.EventArgs)
                                CW.sSleep(200)
                                If Not DigitalMMTYIo.ErrorExitingWAE Then
                                    If Station.CurrentContest.Mode = "RTTY" Then
                                        If DigitalMMTYIo.QTCWindow1 IsNot Nothing Then
                                            DigitalMMTYIo.QTCWindow1.SetWAEQTCMode()
                                            DigitalMMTYIo.QTCWindow1.SetupWindowSqtc()
                                            DigitalMMTYIo.QTCWindow1.Focus()
                                        End If
                                    Else
                                        If DigitalMMTYIo.QTCWindow1 IsNot Nothing Then
                                            DigitalMMTYIo.QTCWindow1.Focus()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    'Substitute FREQUP macro
                    If InStr(1, EndSubstitutions, "{FREQUP}", vbTextCompare) > 0 Then
                        ' {FREQUP} and {FREQDN} are searched for in EndSubstitutions, not in the
                        ' message, and removed there when acted on. Each therefore moves the
                        ' active radio by PgUpPgDnIncrement once.
                        EndSubstitutions = Replace(EndSubstitutions, "{FREQUP}", "", 1, -1, vbTextCompare)
                        Station.ActiveRadio.SetFrequency(Station.ActiveRadio.Frequency + PgUpPgDnIncrement, False, False, False, True)
                    End If

                    If InStr(1, EndSubstitutions, "{FREQDN}", vbTextCompare) > 0 Then
                        EndSubstitutions = Replace(EndSubstitutions, "{FREQDN}", "", 1, -1, vbTextCompare)
                        Station.ActiveRadio.SetFrequency(Station.ActiveRadio.Frequency - PgUpPgDnIncrement, False, False, False, True)
                    End If

                    'Substitute PgUp macro
                    If InStr(1, InitialString, "{PGUP}", vbTextCompare) > 0 Then
                        ' {PGUP} lowers the active radio's frequency by PgUpPgDnIncrement and
                        ' {PGDN} raises it. Before the move, an optional {PGDELAY in the message
                        ' is read by PgDelay into PgPos, and a positive count is passed to
                        ' CW.sSleep as 50 times PgPos.
                        InitialString = Replace(InitialString, "{PGUP}", "", 1, -1, vbTextCompare)
                        StringPos1 = InStr(1, InitialString, "{PGDELAY", vbTextCompare)
                        If StringPos1 > 0 Then
                            PgPos = 0
                            PgDelay(InitialString, StringPos1, PgPos)
                            If PgPos > 0 Then
                                CW.sSleep((50 * PgPos))
                            End If
                        End If
                        Station.ActiveRadio.SetFrequency(Station.ActiveRadio.Frequency - PgUpPgDnIncrement, False, False, False, True)
                    End If
                    'Substitute PgDn macro
                    If InStr(1, InitialString, "{PGDN}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{PGDN}", "", 1, -1, vbTextCompare)
                        StringPos1 = InStr(1, InitialString, "{PGDELAY", vbTextCompare)
                        If StringPos1 > 0 Then
                            PgPos = 0
                            PgDelay(InitialString, StringPos1, PgPos)
                            If PgPos > 0 Then
                                CW.sSleep((50 * PgPos))
                            End If
                        End If
                        Station.ActiveRadio.SetFrequency(Station.ActiveRadio.Frequency + PgUpPgDnIncrement, False, False, False, True)
                    End If

                    If InStr(1, InitialString, "{RUN}", vbTextCompare) > 0 Then
                        ' Adds a local CQ spot at the active radio's frequency and split, labelled
                        ' with its mode, then sets RunMacroEnabled.
                        Packet.AddCQLiteralRowAndSpot(Station.ActiveRadio.Frequency, "Local spot " & ModeClass.ContactMode(Station.ActiveRadio.RadioNr), Station.ActiveRadio.SplitFrequency, Station.MyCall, True, False)
                        RunMacroEnabled = True
                        InitialString = Replace(InitialString, "{RUN}", "", 1, -1, vbTextCompare)
                    End If

                    'Substitute {COMMENT}
                    StringPos1 = InStr(1, InitialString, "{COMMENT}", vbTextCompare)

                    If StringPos1 > 0 Then

                        ' While EndStringPos is still 0, everything from {COMMENT} to the end of
                        ' the message is taken.
                        If EndStringPos = 0 Then
                            'There is no {END} yet
                            EndStringPos = Len(InitialString)
                        End If

                        'SoundString will be everything after the {COMMENT}
                        SoundString = Mid(InitialString, StringPos1 + 9, EndStringPos - StringPos1 + 10)
                        'Process the track change
                        EditNote(SoundString, False)
                    End If

                    ' Example: in 'TU{COMMENT}hi' (13 characters), StringPos1 is 3 and
                    ' EndStringPos is 13. EditNote gets 'hi', and the 11-character span
                    ' '{COMMENT}hi' starting at 3 is deleted, leaving 'TU'.
                    If StringPos1 > 0 Then 'Remove Sound string
                        'One way or another, we got a string to remove
                        InitialString = Replace(InitialString, Mid(InitialString, StringPos1, EndStringPos - StringPos1 + 1), "", 1, -1, vbTextCompare)

                    End If

                    'S&P
                    If InStr(1, InitialString, "{S&P}", vbTextCompare) > 0 Then
                        ' Deletes the CQ spot at the active radio's frequency before removing the
                        ' tag.
                        PacketManager.DeleteSpot(CQLiteral, Station.ActiveRadio.Frequency)
                        InitialString = Replace(InitialString, "{S&P}", "", 1, -1, vbTextCompare)
                    End If

                    ' {TX} is handled only outside digital modes. A message that is nothing but
                    ' '{TX}', ignoring case and surrounding spaces, sets IsTXOnly before
                    ' SetXmit(True) keys the active radio.
                    If (Not IsDigital()) AndAlso InStr(1, InitialString, "{TX}", vbTextCompare) > 0 Then
                        If (InitialString.Trim.ToUpper = "{TX}") Then
                            'this "string" is just "{TX}" - no other contents.
                            IsTXOnly = True
                        End If
                        InitialString = Replace(InitialString, "{TX}", "", 1, -1, vbTextCompare)
                        Station.ActiveRadio.SetXmit(True)

                    End If

                    '  if JUMPRX macro was used set focus to other radio
                    If InStr(1, InitialString, "{JUMPRX}", vbTextCompare) > 0 Then
                        ' SetFocusOther moves the focus to the other radio after the tag is
                        ' removed.
                        InitialString = Replace(InitialString, "{JUMPRX}", "", 1, -1, vbTextCompare)
                        SetFocusOther()
                    End If

                    If InStr(1, InitialString, "{JUMPRXTX}", vbTextCompare) > 0 Then
                        ' The order is: ForcedSO2RWindow, then SwapRadios, then focus on the entry
                        ' window of whichever radio is active after the swap.
                        InitialString = Replace(InitialString, "{JUMPRXTX}", "", 1, -1, vbTextCompare)
                        ForcedSO2RWindow()
                        Station.SwapRadios()
                        Station.EntryWindowFor(Station.ActiveRadio.RadioNr).SetFocus()
                    End If

                    ' With no call entered, {CALL} falls back to the last call logged. Max maps
                    ' radio number 0 to 1, so the index used is at least 1; the same Max appears
                    ' in the window lookups below.
                    If Len(Station.ActiveContact.CallSign) = 0 Then
                        InitialString = Replace(InitialString, "{CALL}", LastContactLogged(Max(Station.ActiveRadio.RadioNr, 1)).CallSign, 1, -1, vbTextCompare)
                    Else
                        InitialString = Replace(InitialString, "{CALL}", Station.ActiveContact.CallSign, 1, -1, vbTextCompare)
                    End If

                    'ClearRIT
                    If InStr(1, InitialString, "{CLEARRIT}", vbTextCompare) > 0 Then
                        Station.ActiveRadio.ClearRIT()
                        InitialString = Replace(InitialString, "{CLEARRIT}", "", 1, -1, vbTextCompare)
                    End If

                    ' Remove STEREO macros if we are not a Two Radio CW-style Contest
                    If InitialString IsNot Nothing Then
                        ' Outside stereo toggle mode, every stereo tag and every letters-only
                        ' {OTRSP...} tag is stripped here, so the handlers below never see them.
                        ' These removals are case-sensitive. The pattern allows upper-case
                        ' letters, optional white space and more upper-case letters, so '{OTRSPAB
                        ' CD}' matches but a tag containing digits does not.
                        If IsStereoToggleMode = False Then
                            InitialString = SharedCode.ReplaceWithStringComparison(InitialString, "{STEREOON}", "", StringComparison.InvariantCulture)
                            InitialString = SharedCode.ReplaceWithStringComparison(InitialString, "{STEREOOFF}", "", StringComparison.InvariantCulture)
                            InitialString = SharedCode.ReplaceWithStringComparison(InitialString, "{STEREOTOGGLE}", "", StringComparison.InvariantCulture)
                            InitialString = System.Text.RegularExpressions.Regex.Replace(InitialString, "\{OTRSP[A-Z]*\s*[A-Z]*\}", "")

                        End If
                    End If

                    'set STEREO ON
                    If InStr(1, InitialString, "{STEREOON}", vbTextCompare) > 0 Then
                        ' Sets the shared IsTwoRadioDualReceive flag and hands it to
                        ' CYRETECPorts.SetStereo for the focus window. The flag is also written to
                        ' pin 5 of the active radio's control port, unless a DVK is active on that
                        ' radio or there is no port.
                        InitialString = Replace(InitialString, "{STEREOON}", "", 1, -1, vbTextCompare)
                        IsTwoRadioDualReceive = True
                        CYRETECPorts.SetStereo(Station.FocusWindowNr, IsTwoRadioDualReceive)

                        If IsDVKActive(Station.ActiveRadio.RadioNr) = False AndAlso Not IsNotObject(Station.ActiveRadio.RadioControlPort) Then
                            Station.ActiveRadio.RadioControlPort.PinSet(5, IsTwoRadioDualReceive)
                        End If

                    End If
                    'set STEREO OFF
                    If InStr(1, InitialString, "{STEREOOFF}", vbTextCompare) > 0 Then
                        ' Same steps as {STEREOON}, with the flag cleared.
                        InitialString = Replace(InitialString, "{STEREOOFF}", "", 1, -1, vbTextCompare)
                        IsTwoRadioDualReceive = False
                        CYRETECPorts.SetStereo(Station.FocusWindowNr, IsTwoRadioDualReceive)

                        If IsDVKActive(Station.ActiveRadio.RadioNr) = False AndAlso Not IsNotObject(Station.ActiveRadio.RadioControlPort) Then
                            Station.ActiveRadio.RadioControlPort.PinSet(5, IsTwoRadioDualReceive)
                        End If
                    End If

                    'TOGGLE STEREO
                    If InStr(1, InitialString, "{STEREOTOGGLE}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{STEREOTOGGLE}", "", 1, -1, vbTextCompare)
                        ' Without SO2R, the focus radio toggles its own dual receive. With SO2R,
                        ' the shared flag is flipped and pushed out as for {STEREOON`, with the
                        ' DVK check made on the focus window's radio.
                        If Not IsSO2R Then
                            Station.FocusWindow.MyRadio.ToggleDualReceive()
                        Else
                            IsTwoRadioDualReceive = Not IsTwoRadioDualReceive
                            CYRETECPorts.SetStereo(Station.FocusWindowNr, IsTwoRadioDualReceive)

                            If IsDVKActive(Station.FocusWindow.RadioNr) = False AndAlso Not IsNotObject(Station.ActiveRadio.RadioControlPort) Then
                                Station.ActiveRadio.RadioControlPort.PinSet(5, IsTwoRadioDualReceive)
                            End If
                        End If

                    End If

                    ' Otrsp macros
                    StringPos1 = InStr(1, InitialString, "{OTRSPOTHER", vbTextCompare)
                    ' '{OTRSPOTHER' is checked first because '{OTRSP' is a prefix of it. The
                    ' numbers 11 and 6 given to Otrsp are the lengths of those two tag starts.
                    ' Otrsp is called once per pass.
                    If StringPos1 > 0 Then
                        Otrsp(InitialString, StringPos1, Station.FocusWindowNr, 11, True)
                    Else
                        StringPos1 = InStr(1, InitialString, "{OTRSP", vbTextCompare)

                        If StringPos1 > 0 Then
                            Otrsp(InitialString, StringPos1, Station.FocusWindowNr, 6, False)
                        End If
                    End If

                    If InStr(1, InitialString, "{LOGTHENPOP}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{LOGTHENPOP}", "", 1, -1, vbTextCompare)
                        ' {LOGTHENPOP} and {LOGTHENNEXT} both call LogThenPop on the active
                        ' radio's window.
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).LogThenPop()
                    End If

                    If InStr(1, InitialString, "{LOGTHENNEXT}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{LOGTHENNEXT}", "", 1, -1, vbTextCompare)
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).LogThenPop()
                    End If

                    If InStr(1, InitialString, "{LOGTHENGRAB}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{LOGTHENGRAB}", "", 1, -1, vbTextCompare)
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).LogThenGrab()
                    End If

                    If InStr(1, InitialString, "{POPPREVNEEDEDQ}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{POPPREVNEEDEDQ}", "", 1, -1, vbTextCompare)
                        ' The needed-QSO pops use the focus radio, while the log and stack tags
                        ' around them use the active radio.
                        Station.EntryWindowFor(Max(Station.FocusRadio.RadioNr, 1)).PopPrevNeededQ()
                    End If

                    If InStr(1, InitialString, "{POPNEXTNEEDEDQ}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{POPNEXTNEEDEDQ}", "", 1, -1, vbTextCompare)
                        Station.EntryWindowFor(Max(Station.FocusRadio.RadioNr, 1)).PopNextNeededQ()
                    End If

                    'STACKANOTHER macro
                    If InStr(1, InitialString, "{STACKANOTHER}", vbTextCompare) > 0 Then
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).StackAnother()
                        InitialString = Replace(InitialString, "{STACKANOTHER}", "", 1, -1, vbTextCompare)
                    End If

                    'CLRSTACK macro
                    If InStr(1, InitialString, "{CLRSTACK}", vbTextCompare) > 0 Then
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).ClearCallStack()
                        InitialString = Replace(InitialString, "{CLRSTACK}", "", 1, -1, vbTextCompare)
                    End If

                    'SOCALLSTACK macro
                    If InStr(1, InitialString, "{SOCALLSTACK}", vbTextCompare) > 0 Then
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).SOCallStack(False, False)
                        InitialString = Replace(InitialString, "{SOCALLSTACK}", "", 1, -1, vbTextCompare)
                    End If

                    'ANTRX1TOGGLE macro
                    If InStr(1, InitialString, "{ANTRX1TOGGLE}", vbTextCompare) > 0 Then
                        ' RadioAntRxAnt gets the number written in the tag, 1 to 4, for the active
                        ' radio.
                        Station.ActiveRadio.RadioAntRxAnt(1)
                        InitialString = Replace(InitialString, "{ANTRX1TOGGLE}", "", 1, -1, vbTextCompare)
                    End If

                    'ANTRX2TOGGLE macro
                    If InStr(1, InitialString, "{ANTRX2TOGGLE}", vbTextCompare) > 0 Then
                        Station.ActiveRadio.RadioAntRxAnt(2)
                        InitialString = Replace(InitialString, "{ANTRX2TOGGLE}", "", 1, -1, vbTextCompare)
                    End If

                    'ANTRX3TOGGLE macro
                    If InStr(1, InitialString, "{ANTRX3TOGGLE}", vbTextCompare) > 0 Then
                        Station.ActiveRadio.RadioAntRxAnt(3)
                        InitialString = Replace(InitialString, "{ANTRX3TOGGLE}", "", 1, -1, vbTextCompare)
                    End If

                    'ANTRX4TOGGLE macro
                    If InStr(1, InitialString, "{ANTRX4TOGGLE}", vbTextCompare) > 0 Then
                        Station.ActiveRadio.RadioAntRxAnt(4)
                        InitialString = Replace(InitialString, "{ANTRX4TOGGLE}", "", 1, -1, vbTextCompare)
                    End If


                    'ACTIVEAUDIOTOGGLE macro
                    If InStr(1, InitialString, "{ACTIVEAUDIOTOGGLE}", vbTextCompare) > 0 Then
                        ' AFGainToggle gets 0 for the TOGGLE tags, 1 for ON and 2 for OFF. ACTIVE
                        ' tags act on the active radio and INACTIVE tags on the inactive one.
                        Station.ActiveRadio.AFGainToggle(0)
                        InitialString = Replace(InitialString, "{ACTIVEAUDIOTOGGLE}", "", 1, -1, vbTextCompare)
                    End If

                    'INACTIVEAUDIOTOGGLE macro
                    If InStr(1, InitialString, "{INACTIVEAUDIOTOGGLE}", vbTextCompare) > 0 Then
                        Station.InActiveRadio.AFGainToggle(0)
                        InitialString = Replace(InitialString, "{INACTIVEAUDIOTOGGLE}", "", 1, -1, vbTextCompare)
                    End If

                    'ACTIVEAUDIOOFF macro
                    If InStr(1, InitialString, "{ACTIVEAUDIOOFF}", vbTextCompare) > 0 Then
                        Station.ActiveRadio.AFGainToggle(2)
                        InitialString = Replace(InitialString, "{ACTIVEAUDIOOFF}", "", 1, -1, vbTextCompare)
                    End If

                    'INACTIVEAUDIOOFF macro
                    If InStr(1, InitialString, "{INACTIVEAUDIOOFF}", vbTextCompare) > 0 Then
                        Station.InActiveRadio.AFGainToggle(2)
                        InitialString = Replace(InitialString, "{INACTIVEAUDIOOFF}", "", 1, -1, vbTextCompare)
                    End If

                    'ACTIVEAUDIOON macro
                    If InStr(1, InitialString, "{ACTIVEAUDIOON}", vbTextCompare) > 0 Then
                        Station.ActiveRadio.AFGainToggle(1)
                        InitialString = Replace(InitialString, "{ACTIVEAUDIOON}", "", 1, -1, vbTextCompare)
                    End If

                    'INACTIVEAUDIOON macro
                    If InStr(1, InitialString, "{INACTIVEAUDIOON}", vbTextCompare) > 0 Then
                        Station.InActiveRadio.AFGainToggle(1)
                        InitialString = Replace(InitialString, "{INACTIVEAUDIOON}", "", 1, -1, vbTextCompare)
                    End If

                    'BACKUP macro
                    If InStr(1, InitialString, "{BACKUP", vbTextCompare) > 0 Then
                        ' SendReplay is called only for broadcast contacts; this block does not
                        ' itself delete the {BACKUP tag from the text.
                        backupPos = InStr(1, InitialString, "{BACKUP", vbTextCompare)
                        If N1MMIF.IsBroadcastContact = True Then
                            ' backupPos + 8 points past the 7 characters of "{BACKUP" and the one
                            ' character after them.
                            SendReplay(InitialString, backupPos + 8)
                        End If
                    End If

                    '{CAT macros
                    If InStr(1, InitialString, "{CAT", vbTextCompare) > 0 Then
                        ' In a CAT message that contains 'ASC KY' and is sent in CW, '!' becomes
                        ' the call in the focus window, or nothing when it is empty. '#' becomes
                        ' the serial, padded to three digits when IsLeadingZeroFilled. This covers
                        ' CW, which the earlier '#' step leaves out.
                        If InStr(1, InitialString, "ASC KY", vbTextCompare) > 0 Then
                            If ModeClass.ContactMode(Station.ActiveRadio.RadioNr) = "CW" Then
                                If IsLeadingZeroFilled Then
                                    If Len(Station.FocusWindow.CallSign.Text) > 0 Then
                                        'If Edit Qso has call, get the number from Sententry
                                        InitialString = Replace(InitialString, "!", Station.FocusWindow.CallSign.Text, 1, -1, vbTextCompare)
                                        'If the user has edited the sent number after the macro was started, this wont work.
                                        InitialString = Replace(InitialString, "#", Format(ReservedQSONumber(Station.FocusRadio.RadioNr), "000"), 1, -1, vbTextCompare)
                                    Else
                                        'No call, get number from last QSO
                                        InitialString = Replace(InitialString, "!", "", 1, -1, vbTextCompare)
                                        InitialString = Replace(InitialString, "#", Format(LastContactLogged(Station.FocusRadio.RadioNr).SentNR, "000"), 1, -1, vbTextCompare)
                                    End If
                                Else
                                    If Len(Station.FocusWindow.CallSign.Text) > 0 Then
                                        'If Edit Qso has call, get the number from Sententry
                                        InitialString = Replace(InitialString, "!", Station.FocusWindow.CallSign.Text, 1, -1, vbTextCompare)
                                        'If the user has edited the sent number after the macro was started, this wont work.
                                        InitialString = Replace(InitialString, "#", ReservedQSONumber(Station.FocusRadio.RadioNr), 1, -1, vbTextCompare)
                                    Else
                                        'No call, get number from last QSO
                                        InitialString = Replace(InitialString, "!", "", 1, -1, vbTextCompare)
                                        InitialString = Replace(InitialString, "#", LastContactLogged(Station.FocusRadio.RadioNr).SentNR, 1, -1, vbTextCompare)
                                    End If
                                End If

                            End If
                        End If

                        ' PgPos is reset so that a delay from an earlier tag is not reused.
                        ' CatDelay may set it from a {CATDELAY tag, and the wait runs after all
                        ' CAT commands of this pass.
                        PgPos = 0
                        ATStringPos = InStr(1, InitialString, "{CATDELAY", vbTextCompare)

                        If ATStringPos > 0 Then
                            CatDelay(InitialString, ATStringPos, PgPos)
                        End If

                        ' RemoveInvalidCatCmds works on the whole message before any command is
                        ' sent.
                        RemoveInvalidCatCmds(InitialString)

                        'CAT1HEX
                        ATStringPos = InStr(1, InitialString, "{CAT1HEX", vbTextCompare)
                        ' Each CAT form passes a radio number and the length of its tag start: 8
                        ' for '{CAT1HEX', 9 for '{CATA1HEX' or '{CATI1HEX', 10 for '{CATACTHEX'.
                        ' Each form is looked up once per pass, so a repeated form is left for a
                        ' later pass.
                        If ATStringPos > 0 Then
                            CatHex(InitialString, ATStringPos, 1, 8)
                        End If

                        'CAT2HEX
                        ATStringPos = InStr(1, InitialString, "{CAT2HEX", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatHex(InitialString, ATStringPos, 2, 8)
                        End If

                        'CAT1ASC
                        ATStringPos = InStr(1, InitialString, "{CAT1ASC", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatAsc(InitialString, ATStringPos, 1, 8)
                        End If

                        'CAT2ASC
                        ATStringPos = InStr(1, InitialString, "{CAT2ASC", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatAsc(InitialString, ATStringPos, 2, 8)
                        End If


                        '-----------------Addition A processing of CAT1HEX----------------------

                        'CATA1HEX
                        ATStringPos = InStr(1, InitialString, "{CATA1HEX", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatHex(InitialString, ATStringPos, 1, 9)
                        End If

                        'CATA2HEX
                        ATStringPos = InStr(1, InitialString, "{CATA2HEX", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatHex(InitialString, ATStringPos, 2, 9)
                        End If

                        'CATA1ASC
                        ATStringPos = InStr(1, InitialString, "{CATA1ASC", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatAsc(InitialString, ATStringPos, 1, 9)
                        End If

                        'CATA2ASC
                        ATStringPos = InStr(1, InitialString, "{CATA2ASC", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatAsc(InitialString, ATStringPos, 2, 9)
                        End If

                        '-----------------Addition I processing of CAT1HEX----------------------

                        'CATI1HEX
                        ATStringPos = InStr(1, InitialString, "{CATI1HEX", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatHex(InitialString, ATStringPos, 1, 9)
                        End If

                        'CATI2HEX
                        ATStringPos = InStr(1, InitialString, "{CATI2HEX", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatHex(InitialString, ATStringPos, 2, 9)
                        End If

                        'CATI1ASC
                        ATStringPos = InStr(1, InitialString, "{CATI1ASC", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatAsc(InitialString, ATStringPos, 1, 9)
                        End If

                        'CATI2ASC
                        ATStringPos = InStr(1, InitialString, "{CATI2ASC", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatAsc(InitialString, ATStringPos, 2, 9)
                        End If

                        'CATACTASC
                        ATStringPos = InStr(1, InitialString, "{CATACTASC", vbTextCompare)
                        ' The ACT forms go to whichever radio is active at the time.
                        If ATStringPos > 0 Then
                            CatAsc(InitialString, ATStringPos, Station.ActiveRadio.RadioNr, 10)
                        End If

                        'CATACTHEX
                        ATStringPos = InStr(1, InitialString, "{CATACTHEX", vbTextCompare)
                        If ATStringPos > 0 Then
                            CatHex(InitialString, ATStringPos, Station.ActiveRadio.RadioNr, 10)
                        End If

                        If PgPos > 0 Then
                            ' KillTime gets 50 times the CATDELAY count, the same scale used for
                            ' the PGUP and PGDN wait.
                            KillTime(50 * PgPos)
                        End If
                    End If

                    'Remove turn rotor macro
                    If InStr(1, InitialString, "{TURNROTOR}", vbTextCompare) > 0 Then
                        ' {TURNROTOR} calls TurnRotor(False) and {LONGPATH} calls TurnRotor(True)
                        ' on the active radio's window.
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).TurnRotor(False)
                        InitialString = Replace(InitialString, "{TURNROTOR}", "", 1, -1, vbTextCompare)
                    End If

                    If InStr(1, InitialString, "{LONGPATH}", vbTextCompare) > 0 Then
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).TurnRotor(True)
                        InitialString = Replace(InitialString, "{LONGPATH}", "", 1, -1, vbTextCompare)
                    End If

                    'Remove STOPROTOR macro
                    If InStr(1, InitialString, "{STOPROTOR}", vbTextCompare) > 0 Then
                        ' {STOPROTOR} calls the window's stop-rotor menu handler directly.
                        Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).mnu_StopRotor_Click(New Object, New System.EventArgs)
                        InitialString = Replace(InitialString, "{STOPROTOR}", "", 1, -1, vbTextCompare)
                    End If


                    'ENABLEAFC
                    If InStr(1, InitialString, "{ENABLEAFC}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{ENABLEAFC}", "", 1, -1, vbTextCompare)
                        ' Only digital interfaces 1 and 2 are handled; for any other intInterface
                        ' value the tag is simply dropped. Going by the tag names, SetAFCStatus
                        ' and SetNetStatus take 0 to enable and 1 to disable.
                        Select Case DigitalLoggerIf.intInterface
                            Case 1
                                If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                                    DigitalMMTYIo.DigitalInterface1.SetAFCStatus(0)
                                End If
                            Case 2
                                If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                                    DigitalMMTYIo.DigitalInterface2.SetAFCStatus(0)
                                End If
                        End Select
                    End If

                    'DISABLEAFC
                    If InStr(1, InitialString, "{DISABLEAFC}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{DISABLEAFC}", "", 1, -1, vbTextCompare)
                        Select Case DigitalLoggerIf.intInterface
                            Case 1
                                If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                                    DigitalMMTYIo.DigitalInterface1.SetAFCStatus(1)
                                End If
                            Case 2
                                If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                                    DigitalMMTYIo.DigitalInterface2.SetAFCStatus(1)
                                End If
                        End Select
                    End If

                    'ENABLENET
                    If InStr(1, InitialString, "{ENABLENET}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{ENABLENET}", "", 1, -1, vbTextCompare)
                        Select Case DigitalLoggerIf.intInterface
                            Case 1
                                If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                                    DigitalMMTYIo.DigitalInterface1.SetNetStatus(0)
                                End If
                            Case 2
                                If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                                    DigitalMMTYIo.DigitalInterface2.SetNetStatus(0)
                                End If
                        End Select
                    End If

                    'DISABLENET
                    If InStr(1, InitialString, "{DISABLENET}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{DISABLENET}", "", 1, -1, vbTextCompare)
                        Select Case DigitalLoggerIf.intInterface
                            Case 1
                                If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                                    DigitalMMTYIo.DigitalInterface1.SetNetStatus(1)
                                End If
                            Case 2
                                If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                                    DigitalMMTYIo.DigitalInterface2.SetNetStatus(1)
                                End If
                        End Select
                    End If


                    ' Puts the focus window back in its callsign box.
                    If InStr(1, InitialString, "{CTRLHOME}", vbTextCompare) > 0 Then
                        InitialString = Replace(InitialString, "{CTRLHOME}", "", 1, -1, vbTextCompare)
                        Station.FocusWindow.SelectCallsignBox()
                    End If

                    ' The pass tags are expanded only in multi-user mode; otherwise
                    ' {LASTPASSEDFREQ}, {PASS ...} and {PASSMSG ...} stay in the text.
                    If IsMultiUserAndNotShuttingDown() = True Then
                        If InStr(1, InitialString, "{LASTPASSEDFREQ}", vbTextCompare) > 0 Then
                            Dim f = LastFrequencyPassed(Station.ActiveRadio.RadioNr)
                            If Not IsPhoneMode(Station.ActiveRadio.GetOperatingModeStr) Then
                                ' A frequency within 0.06 of a whole number is sent with no
                                ' decimals; otherwise it gets one decimal, with 'R' in place of
                                ' the point. So 14025.02 gives '14025' and 14025.5 gives
                                ' '14025R5'. Phone modes pass the whole-number frequency to
                                ' ParseUpSSB instead.
                                If Math.Abs(f - CInt(f)) < 0.06 Then
                                    'this means freq was not rounded down to nearest khz so it is safe to print without decimals
                                    InitialString = Replace(InitialString, "{LASTPASSEDFREQ}", CInt(f), 1, -1, vbTextCompare)
                                Else
                                    InitialString = Replace(InitialString, "{LASTPASSEDFREQ}", Replace(Format(f, "0.0"), ".", "R"), 1, -1, vbTextCompare)
                                End If
                            Else
                                Dim ss As String = ParseUpSSB(Chr(29), Chr(29), "", CInt(f))
                                InitialString = Replace(InitialString, "{LASTPASSEDFREQ}", ss, 1, -1, vbTextCompare)
                            End If
                        End If

                        If InStr(1, InitialString, "{PASS ", vbTextCompare) > 0 Then
                            ' Each fixed band form passes the number written in the tag to
                            ' PassOrCQFrequencyStringForFreq. Every branch uppercases the whole
                            ' message before a case-sensitive replace, so the rest of the text is
                            ' sent in capitals too. Any other '{PASS ' form falls to the final
                            ' Else, which reads a computer name out of the tag.
                            If InStr(1, InitialString, "{PASS 1800}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 1800}", MultiOpMgr.PassOrCQFrequencyStringForFreq(1800), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 3500}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 3500}", MultiOpMgr.PassOrCQFrequencyStringForFreq(3500), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 7000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 7000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(7000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 14000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 14000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(14000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 21000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 21000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(21000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 28000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 28000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(28000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 50000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 50000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(50000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 144000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 144000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(144000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 222000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 222000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(222000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 420000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 420000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(420000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 1240000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 1240000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(1240000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 2300000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 2300000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(2300000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 3300000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 3300000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(3300000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 5650000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 5650000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(5650000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 10000000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 10000000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(10000000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 24000000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 24000000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(24000000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 47000000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 47000000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(47000000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 75500000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 75500000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(75500000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 122250000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 122250000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(122250000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 134000000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 134000000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(134000000), 1, -1, vbBinaryCompare)
                            ElseIf InStr(1, InitialString, "{PASS 241000000}", vbTextCompare) > 0 Then
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), "{PASS 241000000}", MultiOpMgr.PassOrCQFrequencyStringForFreq(241000000), 1, -1, vbBinaryCompare)
                            Else
                                'PASS send by macro
                                InitialString = Replace(SharedCode.UCase(InitialString), MacroForPassMessage("PASS ", InitialString), MultiOpMgr.PassOrCQFrequencyString(ComputerNameForPassMessage("PASS", InitialString)), 1, -1, vbBinaryCompare)
                            End If
                        End If

                        ' {PASSMSG ...} is removed from the text, and PassCurrentLastQSO is called
                        ' with the station for that band, or with the named computer's station in
                        ' the Else branch. Only the bands 1800 to 28000 have fixed forms here.
                        If InStr(1, InitialString, "{PASSMSG ", vbTextCompare) > 0 Then
                            If InStr(1, InitialString, "{PASSMSG 1800}", vbTextCompare) > 0 Then
                                InitialString = Replace(InitialString, "{PASSMSG 1800}", "", 1, -1, vbTextCompare)
                                Dim sst As MultiStation = MultiOpMgr.StationForFreq(1800, False, "")
                                PassCurrentLastQSO(sst)
                            ElseIf InStr(1, InitialString, "{PASSMSG 3500}", vbTextCompare) > 0 Then
                                InitialString = Replace(InitialString, "{PASSMSG 3500}", "", 1, -1, vbTextCompare)
                                Dim sst As MultiStation = MultiOpMgr.StationForFreq(3500, False, "")
                                PassCurrentLastQSO(sst)
                            ElseIf InStr(1, InitialString, "{PASSMSG 7000}", vbTextCompare) > 0 Then
                                InitialString = Replace(InitialString, "{PASSMSG 7000}", "", 1, -1, vbTextCompare)
                                Dim sst As MultiStation = MultiOpMgr.StationForFreq(7000, False, "")
                                PassCurrentLastQSO(sst)
                            ElseIf InStr(1, InitialString, "{PASSMSG 14000}", vbTextCompare) > 0 Then
                                InitialString = Replace(InitialString, "{PASSMSG 14000}", "", 1, -1, vbTextCompare)
                                Dim sst As MultiStation = MultiOpMgr.StationForFreq(14000, False, "")
                                PassCurrentLastQSO(sst)
                            ElseIf InStr(1, InitialString, "{PASSMSG 21000}", vbTextCompare) > 0 Then
                                InitialString = Replace(InitialString, "{PASSMSG 21000}", "", 1, -1, vbTextCompare)
                                Dim sst As MultiStation = MultiOpMgr.StationForFreq(21000, False, "")
                                PassCurrentLastQSO(sst)
                            ElseIf InStr(1, InitialString, "{PASSMSG 28000}", vbTextCompare) > 0 Then
                                InitialString = Replace(InitialString, "{PASSMSG 28000}", "", 1, -1, vbTextCompare)
                                Dim sst As MultiStation = MultiOpMgr.StationForFreq(28000, False, "")
                                PassCurrentLastQSO(sst)
                            Else
                                ' In the named form, the station is looked up and passed before
                                ' the tag is removed.
                                Dim sst As MultiStation = MultiOpMgr.StationNamed(ComputerNameForPassMessage("PASSMSG", InitialString))
                                PassCurrentLastQSO(sst)
                                InitialString = Replace(InitialString, MacroForPassMessage("PASSMSG", InitialString), "", 1, -1, vbBinaryCompare)
                            End If
                        End If
                    End If



                    'Put the various Control character substitutions here
                    InitialString = Replace(InitialString, "{CTRL-A}", Chr(1), 1, -1, vbTextCompare)
                    ' {CTRL-A} to {CTRL-Z} become characters 1 to 26 in letter order. {ENTER}
                    ' cannot match inside {ENTERLF} because of its closing brace, so the order of
                    ' those two lines does not matter.
                    InitialString = Replace(InitialString, "{CTRL-B}", Chr(2), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-C}", Chr(3), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-D}", Chr(4), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-E}", Chr(5), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-F}", Chr(6), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-G}", Chr(7), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-H}", Chr(8), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-I}", Chr(9), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-J}", Chr(10), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-K}", Chr(11), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-L}", Chr(12), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-M}", Chr(13), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-N}", Chr(14), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-O}", Chr(15), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-P}", Chr(16), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-Q}", Chr(17), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-R}", Chr(18), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-S}", Chr(19), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-T}", Chr(20), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-U}", Chr(21), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-V}", Chr(22), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-W}", Chr(23), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-X}", Chr(24), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-Y}", Chr(25), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{CTRL-Z}", Chr(26), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{ENTER}", Chr(13), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{ENTERLF}", Chr(13) & Chr(10), 1, -1, vbTextCompare)
                    ' {ESC} becomes character 27.
                    InitialString = Replace(InitialString, "{ESC}", Chr(27), 1, -1, vbTextCompare)

                    'Put the {DATE} substitions here
                    InitialString = Replace(InitialString, "{DATE}", Date.Now.Date, 1, -1, vbTextCompare)
                    ' {DATE} is today's date as VB converts it to text, and {DATE1} is day, month
                    ' and two-digit year separated by dots. {DAYTIME} is ten digits of local time,
                    ' yyMMdd then HHmm. {DATEGMT} and {TIMEGMT} use GMTNow.
                    InitialString = Replace(InitialString, "{DATE1}", Format(Date.Now, "dd.MM.yy"), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DAYTIME}", Format(Date.Now, "yyMMdd") & Format(Date.Now, "HHmm"), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DATEGMT}", CStr(SharedCode.GMTNow()), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{TIMEGMT}", Format(SharedCode.GMTNow(), "HH:mm:ss"), 1, -1, vbTextCompare)


                    'Put the {TIME} substitions here
                    InitialString = Replace(InitialString, "{PREVTIME}", Format(LastTimeLogged(Station.FocusWindow.RadioNr), "0000"), 1, -1, vbTextCompare)

                    ' With the digital time routine, {TIME2} depends on whether a call is entered;
                    ' otherwise it is the current GMT time as four digits.
                    If UsesDigitalTimeRoutine Then
                        If Len(Station.FocusWindow.CallSign.Text) > 0 Then
                            ' With a call entered, {TIME2} takes its text from the contact's
                            ' MiscText through String.Format. With no call, it uses the last
                            ' logged time padded to four digits, so 905 becomes '0905'.
                            InitialString = Replace(InitialString, "{TIME2}", String.Format(Station.ActiveContact.MiscText, "0000"), 1, -1, vbTextCompare)
                        Else
                            TempString = Format(LastTimeLogged(Station.FocusWindow.RadioNr), "0000")
                            InitialString = Replace(InitialString, "{TIME2}", TempString, 1, -1, vbTextCompare)
                        End If
                    Else
                        'Must pad a zero and drop seconds.
                        InitialString = Replace(InitialString, "{TIME2}", Format(SharedCode.GMTNow(), "HHmm"), 1, -1, vbTextCompare)
                    End If

                    'Put the macro substitutions here
                    InitialString = Replace(InitialString, "{F1}", b1, 1, -1, vbTextCompare)
                    ' {F1} cannot match inside {F10} to {F12} because of its closing brace. The b
                    ' texts put in may hold tags of their own, and the next pass expands them.
                    InitialString = Replace(InitialString, "{F2}", b2, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F3}", b3, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F4}", b4, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F5}", b5, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F6}", b6, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F7}", b7, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F8}", b8, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F9}", b9, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F10}", b10, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F11}", b11, 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{F12}", b12, 1, -1, vbTextCompare)

                    '  substitute digital interface macros
                    ' {DI16} - {DI20} for digital extension
                    InitialString = Replace(InitialString, "{DI1}", DigitalMMTYIo.macrostr(0), 1, -1, vbTextCompare)
                    ' {DIn} maps to macrostr(n - 1): {DI1} reads index 0 and {DI24} index 23.
                    InitialString = Replace(InitialString, "{DI2}", DigitalMMTYIo.macrostr(1), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI3}", DigitalMMTYIo.macrostr(2), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI4}", DigitalMMTYIo.macrostr(3), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI5}", DigitalMMTYIo.macrostr(4), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI6}", DigitalMMTYIo.macrostr(5), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI7}", DigitalMMTYIo.macrostr(6), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI8}", DigitalMMTYIo.macrostr(7), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI9}", DigitalMMTYIo.macrostr(8), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI10}", DigitalMMTYIo.macrostr(9), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI11}", DigitalMMTYIo.macrostr(10), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI12}", DigitalMMTYIo.macrostr(11), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI13}", DigitalMMTYIo.macrostr(12), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI14}", DigitalMMTYIo.macrostr(13), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI15}", DigitalMMTYIo.macrostr(14), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI16}", DigitalMMTYIo.macrostr(15), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI17}", DigitalMMTYIo.macrostr(16), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI18}", DigitalMMTYIo.macrostr(17), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI19}", DigitalMMTYIo.macrostr(18), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI20}", DigitalMMTYIo.macrostr(19), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI21}", DigitalMMTYIo.macrostr(20), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI22}", DigitalMMTYIo.macrostr(21), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI23}", DigitalMMTYIo.macrostr(22), 1, -1, vbTextCompare)
                    InitialString = Replace(InitialString, "{DI24}", DigitalMMTYIo.macrostr(23), 1, -1, vbTextCompare)

                    StringPos1 = InStr(1, InitialString, "{AUXANTSEL", vbTextCompare)

                    If StringPos1 > 0 Then
                        ' The closing brace is searched for from 10 characters on. InStr returns 0
                        ' when there is none, which is below StringPos1, so the message is
                        ' dropped, an error box is shown and an empty string is returned.
                        EndStringPos = InStr(StringPos1 + 10, InitialString, "}", vbBinaryCompare)
                        If EndStringPos < StringPos1 Then
                            InitialString = ""
                            MsgBox("Error: ANTSEL macro command end terminator missing.")
                            Exit Function
                        End If
                        ' The number starts one character after the 10-character '{AUXANTSEL'. For
                        ' '{AUXANTSEL 5}' at position 1, EndStringPos is 13 and '5' is read from
                        ' position 12.
                        If IsNumeric(Mid(InitialString, StringPos1 + 11, EndStringPos - (StringPos1 + 11))) Then
                            Antsel = CInt(Mid(InitialString, StringPos1 + 11, EndStringPos - (StringPos1 + 11)))
                        End If
                        ' Only values from 0 to 64 are looked up in AntennaMapper and broadcast;
                        ' Antsel and AntselName are reset afterwards.
                        If ((Antsel >= 0) AndAlso (Antsel <= 64)) Then
                            AntselName = AntennaMapper.AntennaNameFor(Antsel)
                            Station.ActiveRadio.BroadcastInfoIfEnabled(False)
                        End If

                        ' Left keeps the text before the tag and Right the text after its brace,
                        ' so the example becomes empty.
                        InitialString = Left(InitialString, StringPos1 - 1) & Right(InitialString, Len(InitialString) - EndStringPos)
                        Antsel = -1
                        AntselName = ""
                    End If

                End If

                'A substitution may have been made.
                'Must process it once more in order to catch
                'Nested macro definition. Like NAME within SEND03 macro
            Loop

            '*********  Sound String processing

            'Test for a {TTS or {TTS1 string. If the string is present,...
            'Assume the "string" to be converted to speech is the actual string.
            'Run it through the substitutions so we can speak dynamic persoanl content.

            If InitialString IsNot Nothing Then
                ' Everything from here runs once, after the loop, on the fully expanded text. Each
                ' of the three phonetics tables is loaded on first use, while it is still empty.
                If InitialString.ToUpper.Contains("{TTS") Then
                    Dim ttsstring As String
                    If PHONETICS.Count = 0 Then
                        LoadPhonetics()
                    End If
                    If LetterPHONETICS.Count = 0 Then
                        LoadAltLetters()
                    End If
                    If AltPHONETICS.Count = 0 Then
                        LoadAltPhonetics()
                    End If
                    If InitialString.ToUpper.Contains("{SPLITNR}") Then
                        ' The test uses upper case and the replace ignores case, so {SplitNr} is
                        ' matched however it is written.
                        InitialString = Replace(InitialString, "{SplitNr}", SplitNr(), 1, -1, vbTextCompare)
                    End If

                    If InitialString.ToUpper.Contains("{SPACENR}") Then
                        InitialString = Replace(InitialString, "{SpaceNr}", SpaceNr(), 1, -1, vbTextCompare)
                    End If

                    If InitialString.ToUpper.Contains("{SPACECALL}") Then
                        InitialString = Replace(InitialString, "{SpaceCall}", SpaceCall(), 1, -1, vbTextCompare)

                    End If
                    ' This second test is case-sensitive. A '!' or {SPACECALL} in the text records
                    ' the active call as TTSCallSent on the focus window.
                    If InitialString.Contains("{TTS") Then
                        If InitialString.Contains("!") OrElse InitialString.ToUpper.Contains("{SPACECALL}") Then
                            Station.FocusWindow.TTSCallSent = Station.ActiveContact.CallSign
                        End If
                    End If
                    ' A serial is reserved before speaking, in the same way as in the '#' step.
                    If ReservedQSONumber(Station.FocusRadio.RadioNr) = 0 Then
                        Station.FocusWindow.SetSerialNumber()
                    End If
                    PiperTime = CInt(TimeGetTime)
                    ' Numeric piper files are deleted only when PiperFiles is empty.
                    If PiperFiles.Count = 0 Then
                        DeleteAllNumericPiperFiles()
                    End If

                    ' Copied into a local so the lambda below speaks this text, even though
                    ' InitialString is overwritten straight after.
                    ttsstring = InitialString

                    ' Disk space is checked on the first character of the wav folder path, with
                    ' 5000000 as the required amount.
                    If IsEnoughDiskSpace((Left(SharedCode.FilePathMgr.FolderPathUserWav & "\" & "PIPER\", 1)), 5000000) Then
                        If IsPhoneMode(Station.ActiveRadio.Mode) Then
                            ' A new task starts when none is running; otherwise the speech is
                            ' chained with ContinueWith, so messages are spoken one after another
                            ' in the order of calls.
                            If ttsTask Is Nothing OrElse ttsTask.IsCompleted Then
                                ttsTask = System.Threading.Tasks.Task.Run(Sub() StartTTS(ttsstring, Index))
                            Else
                                ttsTask = ttsTask.ContinueWith(Sub(task) StartTTS(ttsstring, Index))
                            End If
                            ' When speech was queued, 'ttshandled' replaces the message and is
                            ' what the caller receives.
                            InitialString = "ttshandled"
                        Else
                            ' In non-phone modes, and when disk space is short, only a message box
                            ' is shown and the expanded text, {TTS included, carries on to the
                            ' quote handling.
                            System.Windows.Forms.MessageBox.Show("{TTS} only works in" & ChrW(160) & "phone" & ChrW(160) & "modes.", "Wrong Mode", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly)
                        End If
                    Else
                        System.Windows.Forms.MessageBox.Show("Error: Not enough disk space to use text to speech." & vbCr & "  {TTS} is disabled", "Limited Disk Space", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly)
                    End If
                End If
            End If

            ' Cycle through the string looking for MMVARI, MMTTY or webpage requests.
            ' Close to a rework of ExtractQuotedString, but that starts over at
            ' the edited beginning, and we need to find every instance of quoted

            If InitialString IsNot Nothing Then
                ' Each round of the loop takes out one quoted string. The loop ends when no quote
                ' is left or when ExtractQuotedString returns empty.
                While InitialString.Contains(Chr(34))  ' Quote is ChrW(34)
                    ' We do not process the UCase version of the string because the
                    ' string we post wants the original capitalization of the many
                    ' available strings.
                    Dim quoted As String = ExtractQuotedString(InitialString)
                    If quoted = "" Then Exit While
                    Dim upperQuoted As String = quoted.ToUpper

                    If quoted.Length > 0 Then
                        ' Text starting with HTTP is opened through the shell, text containing
                        ' .EXE or .BAT is run as a program, and anything else is typed as
                        ' keystrokes with SendKeys.
                        If Microsoft.VisualBasic.Left(upperQuoted, 4) = "HTTP" Then
                            Process.Start(New ProcessStartInfo(quoted) With {.UseShellExecute = True})
                        ElseIf upperQuoted.Contains(".EXE") OrElse upperQuoted.Contains(".BAT") Then
                            RunProgramWithParameters(quoted)
                        Else
                            SendKeys.Send(quoted)
                        End If
                        ' Every copy of the quoted text is removed together with its quotes, so
                        ' each distinct string acts once.
                        InitialString = Replace(InitialString, Chr(34) & quoted & Chr(34), "", 1, -1, vbTextCompare)
                    End If

                End While
            End If
            ' Reached only when no exception occurred; otherwise the empty string set at the start
            ' is returned.
            StringSubstitutions = InitialString

        Catch ex As Exception
            ' The error is reported with the original aStr for context.
            SharedCode.HandleError(ex, "", "StringSubstitutions - " & aStr, "")
        End Try


    End Function

End Module

End Namespace
