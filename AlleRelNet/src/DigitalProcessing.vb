' Turns text received from digital-mode interfaces into display output and grabbed callsigns, one
' channel index at a time. RxComData takes each received chunk, holds it in a per-interface pause
' buffer while reception is paused, then prints it one character at a time through PrintToRxWindow
' and accumulates it in sChar through callbuffer. When a word ends, the word is checked as a
' callsign, colored by contact status through HighlightWords, and pushed into the host form's
' Calltext list by CallTextList. With garbage search on, callbuffer instead matches two-character
' tails through MasterMatchinGarbage and sets AlreadyColored so RxComData skips its own check. A
' separate ring buffer takes TCP messages in TCPDataArrival and drains them in DequeueMessages on
' the host's timer; InitHostForm and GrittyInitialize must run first, since the other methods
' dereference Hostform and the buffer slots.
Imports System.Collections.Concurrent
Imports System.Text.RegularExpressions

Namespace AlleRel.Net
Partial Public Class DigitalProcessing

    ''' <summary>
    ''' Late-bound host form. Its myName and name values select most branches below, and its members
    ''' (rtfRX, Calltext, timers) are resolved only at run time.
    ''' </summary>
    Private Hostform As Object
    ''' <summary>
    ''' Chooses which interface form, 1 or 2, receives grabbed calls when the host is the multi-RX
    ''' window (see CallTextList).
    ''' </summary>
    Public ParentNr As Short

    Public Structure Element
        Dim Charactor As String
        Dim Newline As Boolean
        Dim MinProbability As Single
        Dim Weak As Boolean
        Dim DeleteCount As Integer
        Dim WordKind As String
    End Structure


    Public Structure GrittyExchange
        Dim Word As String
        Dim Kind As String
        Dim Shift As String
        Dim Pos As Short

    End Structure

    Private Newline As Boolean = False
    ''' <summary>
    ''' Per-channel holding buffers used while reception is paused. pausestring serves hosts other
    ''' than the two interface forms, and DI1pausestring and DI2pausestring serve DigitalInterface1
    ''' and DigitalInterface2. Each array has 25 slots, indexes 0 to 24, which covers channel
    ''' indexes up to 24.
    ''' </summary>
    Private pausestring(24) As String
    Private DI1pausestring(24) As String
    Private DI2pausestring(24) As String
    ''' <summary>
    ''' Per-channel accumulator for the word currently being received. It is cleared at each word
    ''' end in RxComData and reset to a single space by callbuffer when it filters.
    ''' </summary>
    Private sChar(24) As String
    ''' <summary>
    ''' Set after a lone CR or LF has been printed, so that the next consecutive lone CR or LF is
    ''' dropped in PrintToRxWindow. This collapses runs of blank lines.
    ''' </summary>
    Private striplfs As Boolean = False

    ''' <summary>
    ''' Contact-status color of the most recently examined call. A branch that sets no color leaves
    ''' the previous value in place.
    ''' </summary>
    Private lLastColor As Color
    ''' <summary>
    ''' bcnt counts garbage-search matches and FoundCall holds the latest match. Both are reset
    ''' whenever sChar is cleared.
    ''' </summary>
    Private bcnt As Integer
    Private FoundCall As String

    ''' <summary>
    ''' Assigned in CallTextList from ParentNr. If ParentNr is neither 1 nor 2, it keeps whatever it
    ''' held before.
    ''' </summary>
    Private RootHostform As Object

    Private Const EM_SCROLL As Integer = &HB5
    Private Const WM_SETREDRAW As Int32 = &H400
    Private Const EM_CHARFROMPOS As Int64 = &HD7&
    Private Const EM_GETLINECOUNT = &HBA
    Private Const EM_GETFIRSTVISIBLELINE = &HCE

    Private ColorColl As Collection
    Private Const LF_FACESIZE As Integer = 32

    Private Const EM_SETCHARFORMAT As Int64 = &H400& + 68
    Private Const CFM_BACKCOLOR = 67108864
    Private Const CFM_AUTOBACKCOLOR = CFM_BACKCOLOR
    ''' <summary>
    ''' Set when MasterMatchinGarbage has already highlighted and grabbed a call from the current
    ''' word, so that the end-of-word check in RxComData skips it. RxComData resets it at every word
    ''' end.
    ''' </summary>
    Private AlreadyColored As Boolean = False
    Private Const SCF_SELECTION = &H1
    Public Const TCPSection As String = "TCP"
    Public Const TCPPortKey As String = "TCPPort"


    Private ParsedMessage As Element
    Private ParsedExchangeMessage As GrittyExchange
    Private Quote As String
    Private ErrorLogExistsFlag As Boolean = False
    ''' <summary>
    ''' The buffer array is declared with this upper bound, so it has 65 slots, 0 to 64.
    ''' </summary>
    Private Const MessageBufferSize As Integer = 64
    ''' <summary>
    ''' Ring buffer of received TCP messages. TCPDataArrival fills it and DequeueMessages drains it,
    ''' and each slot's Valid flag marks it as occupied.
    ''' </summary>
    Private MessageBufferArray(MessageBufferSize) As GrittyMessage
    ''' <summary>
    ''' Both pointers wrap back to 1, not 0, after passing MessageBufferSize. Slot 0 is therefore
    ''' used only on the first pass after GrittyInitialize, and afterwards the ring cycles over
    ''' slots 1 to 64.
    ''' </summary>
    Private MessageBufferInPtr As Integer
    Private MessageBufferOutPtr As Integer
    ''' <summary>
    ''' Re-entrancy guard for DequeueMessages. Application.DoEvents inside its loop can let a timer
    ''' call it again before the first call finishes.
    ''' </summary>
    Private DequeueinProgress As Boolean = False
    Private LastErrorDescription As String
    Private PrevCharWasNewline As Boolean = False
    Private NonNewlineCount As Integer
    Private theLine As String 'this varible is made into a global so it can be inspected when there is a vb run-time error and the program terminates 
    Private theMessage As String 'this variable is also global for the same reason as theLine

    ''' <summary>
    ''' Selects this interface's entry in DigitalMMTYIo.sType and which CommandPrompt flag (1 or 2)
    ''' a Winkey prompt sets.
    ''' </summary>
    Private MyInterfaceNr As Integer
    Private MyInterfaceType As String

    ''' <summary>
    ''' Must be called before any other member, because nearly every method dereferences Hostform.
    ''' With the default Parent of 0, CallTextList assigns no RootHostform for the multi-RX window.
    ''' </summary>
    Public Sub InitHostForm(ByVal theHostForm As Object, ByVal iInterface As Integer, Optional ByVal Parent As Integer = 0, Optional ByVal MyIntType As String = "")

        Hostform = theHostForm
        ParentNr = Parent
        MyInterfaceNr = iInterface
        MyInterfaceType = MyIntType

    End Sub

    ''' <summary>
    ''' Appends the new text to sChar(Index) and decides whether to search it for calls. On channels
    ''' 0 and 4 it first detects a command prompt, which ends transmission, and skips parsing for
    ''' raw-data interface types. After that it either runs the garbage search on the last two
    ''' characters or simply caps the buffer at 12 characters.
    ''' </summary>
    Private Sub callbuffer(ByVal sMsg As String, ByVal Index As Integer)

        Dim CallCharacter As Boolean = True

        Dim [partial](24) As String


        Try

            ' Only a lone backspace is handled here. It removes the last buffered character, then
            ' becomes an empty string so that nothing is appended.
            If sMsg = Chr(8) Then
                If Len(sChar(Index)) > 0 Then
                    sChar(Index) = Left(sChar(Index), Len(sChar(Index)) - 1)
                End If
                sMsg = Replace(sMsg, Chr(8), "")
            End If

            'assume we are collecting just letters, numbers, dash, minus and slash
            sChar(Index) = sChar(Index) & sMsg

            ' Line-break characters are removed so that the buffer holds only the word text.
            sChar(Index) = Replace(sChar(Index), vbCr, "")
            sChar(Index) = Replace(sChar(Index), vbCrLf, "")
            sChar(Index) = Replace(sChar(Index), vbCrLf, "")
            sChar(Index) = Replace(sChar(Index), vbLf, "")

            ' Command-prompt detection applies only to channels 0 and 4. The test reduces to the
            ' buffer containing either "cmd" or "d:", which also covers the "cmd:" and "md:"
            ' cases.
            If Index = 0 Or Index = 4 Then
                If sChar(Index) = "cmd:" Or InStr(sChar(Index), "cmd:") > 0 Or
                           InStr(sChar(Index), "cmd") > 0 Or
                           InStr(sChar(Index), "md:") > 0 Or
                           InStr(sChar(Index), "d:") > 0 Then  ' Command prompt, don't know how to get rid of it

                    ' For DigitalInterface1 with an Other, TinyFSK or Mortty2R interface, the
                    ' prompt marks the end of transmission. CommandPrompt1 is set, the host
                    ' finishes transmit-off, and the main entry window's dot colors are reset.
                    If (Index = 4 Or Index = 0) AndAlso Hostform.myName = "DigitalInterface1" Then
                        If DigitalMMTYIo.sType(1) = "Other" Or DigitalMMTYIo.sType(1) = "TinyFSK" Or DigitalMMTYIo.sType(1) = "Mortty2R" Then
                            sMsg = Replace(sMsg, vbLf, "")
                            DigitalMMTYIo.CommandPrompt1 = True

                            Call Hostform.FinishXmitOff()
                            If MainEntryWindow IsNot Nothing Then
                                MainEntryWindow.SetDotColors(False)
                            End If
                        End If
                    End If

                    ' Channel 4 triggers the interface 2 handling regardless of host or type,
                    ' while channel 0 needs a DigitalInterface2 host with a matching sType(2). For
                    ' example, a prompt on channel 4 of DigitalInterface1 with a TinyFSK type sets
                    ' both CommandPrompt1 and CommandPrompt2.
                    If Index = 4 Or ((Index = 0 And Hostform.myName = "DigitalInterface2") AndAlso (DigitalMMTYIo.sType(2) = "Other" Or DigitalMMTYIo.sType(2) = "TinyFSK" Or DigitalMMTYIo.sType(2) = "Mortty2R")) Then

                        DigitalMMTYIo.CommandPrompt2 = True

                        Call Hostform.FinishXmitOff()
                        If SO2RWindow IsNot Nothing Then
                            SO2RWindow.SetDotColors(False)
                        End If
                    End If

                    If CW.CWPort.IsWinKey And Not Station.ActiveRadio.IsCWMode Then ' If the Winkey port and we are transmitting Digital, set the PTT lead on
                        CW.CWPort.WinkeyObj.SetBufPTT(False, True)
                    End If

                    ' The buffer is reset to a single space rather than emptied. The Trim in
                    ' RxComData discards that space at the next word end.
                    sChar(Index) = " "
                    bcnt = 0
                    FoundCall = ""
                    Exit Sub
                Else

                    ' A "]" in the buffer of a Winkey interface sets that interface's prompt flag.
                    ' There is no exit here: channel 0 leaves in the next check, while channel 4
                    ' goes on to the garbage search.
                    If (Index = 0 Or Index = 4) And DigitalMMTYIo.sType(MyInterfaceNr) = "Winkey" Then
                        If sChar(Index) = "]" Or InStr(sChar(Index), "]") > 0 Then
                            Select Case MyInterfaceNr
                                Case 1
                                    DigitalMMTYIo.CommandPrompt1 = True
                                Case 2
                                    DigitalMMTYIo.CommandPrompt2 = True
                            End Select
                        End If
                    End If

                    ' For these raw-data types on channel 0, the buffer is cleared on every
                    ' character, so no callsign ever accumulates there.
                    If Index = 0 And (DigitalMMTYIo.sType(MyInterfaceNr) = "Other" Or DigitalMMTYIo.sType(MyInterfaceNr) = "TinyFSK" Or
                        DigitalMMTYIo.sType(MyInterfaceNr) = "Winkey" Or
                        DigitalMMTYIo.sType(MyInterfaceNr) = "MorttyV5") Then ' This sType was placed into the sType array in DigitalInterface1 or 2.vb for the configured interface
                        sChar(Index) = " " ' Nothing to look for so ....
                        bcnt = 0
                        FoundCall = ""
                        Exit Sub
                    End If        ' End of raw data, no need to parse for callsigns

                End If 'command prompt on digital

            End If ' interface 0 or interface 4

            ' Garbage search tries to find a known call inside unbroken text as it arrives, rather
            ' than waiting for a word end.
            Select Case DigitalMMTYIo.FindinGarbage
                Case Is = True

                    ' Unbroken text longer than 12 characters is discarded. The 13th character
                    ' without a space or line break empties the buffer.
                    If Len(sChar(Index)) > 12 Then
                        sChar(Index) = " "
                        bcnt = 0
                        FoundCall = ""
                        Exit Sub
                    End If

                    ' Dir$ returns an empty string when the file is absent, and this is checked on
                    ' every received character. A missing file turns the feature off, saves that
                    ' setting and stops processing.
                    If Dir$(FilePathMgr.FolderPathUserSupportFiles & "\" & Station.CurrentContest.MasterDTA) = "" Then
                        MsgBox(Station.CurrentContest.MasterDTA & " not found in " & FilePathMgr.FolderPathUserSupportFiles & " " &
                                     "-- download from the internet and try again." & vbCrLf &
                                     "Finding calls in Garbage has been disabled!", MsgBoxStyle.Critical, "MASTER.scp Error")
                        DigitalMMTYIo.FindinGarbage = False
                        SaveCYRETECSetting("FindCallsinGarbage", DigitalMMTYIo.FindinGarbage)
                        Exit Sub
                    End If

                    ' The nested Case tests together mean exactly two characters. For example, a
                    ' buffer " K1A" gives "1A", which is uppercased and used as the partial-match
                    ' key against the whole buffer.
                    [partial](Index) = Microsoft.VisualBasic.Right(sChar(Index), 2)
                    Dim currenttime As Integer
                    currenttime = TimeGetTime()
                    Select Case Len([partial](Index))
                        Case Is > 1  ' two letters
                            Select Case Len([partial](Index))
                                Case Is < 3
                                    MasterMatchinGarbage(sChar(Index), UCase([partial](Index)), Index)
                                    [partial](Index) = ""
                            End Select  ' Two letters
                    End Select
                Case Else
                    ' Without garbage search, the buffer is still emptied once it exceeds 12
                    ' characters, so it cannot grow without bound between word ends.
                    If Len(sChar(Index)) > 12 Then  ' I just want to clean out Garbage every now and then.
                        sChar(Index) = " "
                        bcnt = 0
                        FoundCall = ""
                    End If
            End Select


        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a grabbed call to the Calltext list of the interface form, which holds at most 7
    ''' entries, after a chain of filters. The filters exclude reader and browser hosts,
    ''' transmission outside SO2R, dupes when GrabnoDupes is set, the own call, the active contact,
    ''' calls containing the own call, and, optionally, calls that are neither in the master list
    ''' nor previously worked.
    ''' </summary>
    Public Sub CallTextList(ByVal SCall As String)

        Try

            ' These hosts never feed the grab list.
            If Hostform.myName = "PSKEngine1" _
            Or Hostform.myName = "PSKEngine2" _
            Or Hostform.myName = "frmMultiRXBrowser1" _
            Or Hostform.myName = "frmMultiRXBrowser2" _
            Or Hostform.myName = "CWReader1" _
            Or Hostform.myName = "CWReader2" Then 'add (but exclude) all CW and Digital RX windows

                Exit Sub

            ElseIf Hostform.name <> "DigitalMultiRXWindow" Then
            End If

            ' While transmitting outside SO2R, calls are dropped unless the station call is still
            ' N0CALL.
            If AlleRelCommon.IsSO2R = False And DigitalMMTYIo.xmit = True Then
                If Station.MyCall <> "N0CALL" Then
                    Exit Sub  ' In a SO2R Multi Ops situation we don't want to grab calls not addressed to our station. SO2R Mult-Ops we process calls addressed by the other op.
                End If
            End If

            'check to see if call is dupe. if so don't record it.
            If DigitalLoggerIf.DigitalDupe(SCall, Station.ActiveRadio.RadioNr) = True AndAlso DigitalMMTYIo.GrabnoDupes = True Then
                Exit Sub
            End If
            If SCall = Station.MyCall Then Exit Sub 'don't grab my own Callsign.
            If SCall = Station.ActiveContact.CallSign Then
                Exit Sub
            End If

            If InStr(SCall, Station.MyCall) > 0 Then
                Exit Sub 'Don't collect a call that contains our call.  Skip, for example, CALL going to CALL/QRP
            End If

            ' When GrabMasterandPrevCalls is set, a call is kept only if MatchResourceFile reports
            ' a master match or the call is a dupe, meaning it was previously worked.
            ' MatchResourceFile also leaves Matchedmaster in place for later reads such as in
            ' HighlightWords.
            If DigitalMMTYIo.GrabMasterandPrevCalls = True Then
                Dim dupe As Boolean
                dupe = DigitalLoggerIf.DigitalDupe(SCall, Station.ActiveRadio.RadioNr)
                DigitalMMTYIo.MatchResourceFile(SCall)
                If DigitalMMTYIo.Matchedmaster = False AndAlso dupe = False Then
                    Exit Sub 'If Master.scp couldn't match the call and it was not a previous contact then we don't want to collect it
                End If
            End If

            Dim numitems As Integer
            Dim replacestring As String
            ' The multi-RX window has no list of its own, so calls go to the root interface form
            ' chosen by ParentNr.
            If Hostform.name = "DigitalMultiRXWindow" Then

                If DigitalMMTYIo.RXWindowaddtoGrab = False Then Exit Sub

                ' The call minus its last character is removed first, so a partial grab gives way
                ' to the full call. For example, adding "K1ABC" removes an earlier "K1AB".
                replacestring = Microsoft.VisualBasic.Left(SCall, Len(SCall) - 1) ' The call we want to remove before adding


                Select Case ParentNr
                    Case Is = 1
                        RootHostform = DigitalMMTYIo.DigitalInterface1
                    Case Is = 2
                        RootHostform = DigitalMMTYIo.DigitalInterface2
                End Select

                ' Sort order 0 keeps the newest call at the top. An existing entry is moved to
                ' index 0, and otherwise the new call is inserted at 0 after the entry at index 6
                ' is dropped once there are 7 or more.
                Select Case RootHostform.GrabWindSortOrder
                    Case Is = 0
                        Dim i As Int32
                        ' Iterating backwards keeps RemoveAt from shifting items that have not
                        ' been checked yet.
                        For i = RootHostform.Calltext.Items.Count - 1 To 0 Step -1
                            If RootHostform.Calltext.Items(i) = replacestring Then ' Strip out the partial call
                                RootHostform.Calltext.Items.RemoveAt(i)
                            End If
                        Next
                        numitems = RootHostform.Calltext.Items.Count - 1
                        For i = 0 To numitems
                            If RootHostform.Calltext.Items(i) = SCall Then
                                RootHostform.Calltext.Items.RemoveAt(i)
                                RootHostform.Calltext.Items.Insert(0, SCall)
                                RootHostform.Calltext.SetSelected(0, True)
                                Exit Sub
                            End If
                        Next

                        If RootHostform.Calltext.Items.Count >= 7 Then
                            RootHostform.Calltext.Items.RemoveAt(6)
                        End If
                        RootHostform.Calltext.Items.Insert(0, SCall)
                        RootHostform.Calltext.SetSelected(0, True)

                    ' Sort order 1 keeps the newest call at the bottom. At 7 or more entries the
                    ' oldest, at index 0, is dropped before appending. For example, 7 entries plus
                    ' a new call gives 7, with the new call last. Selection still goes to index 0.
                    Case Is = 1

                        Dim i As Int32
                        For i = RootHostform.Calltext.Items.Count - 1 To 0 Step -1
                            If RootHostform.Calltext.Items(i) = replacestring Then ' Strip out the partial call
                                RootHostform.Calltext.Items.RemoveAt(i)
                            End If
                        Next
                        numitems = RootHostform.Calltext.Items.Count - 1
                        For i = 0 To numitems
                            If RootHostform.Calltext.Items(i) = SCall Then
                                RootHostform.Calltext.Items.RemoveAt(i)
                                RootHostform.Calltext.Items.Insert(RootHostform.Calltext.Items.Count, SCall) ' Add the call to remove the restring call and add it to the end of the list
                                RootHostform.Calltext.SetSelected(0, True)
                                Exit Sub
                            End If
                        Next
                        If RootHostform.Calltext.Items.Count >= 7 Then
                            RootHostform.Calltext.Items.RemoveAt(0)
                        End If
                        RootHostform.Calltext.Items.Insert(RootHostform.Calltext.Items.Count, SCall)
                        RootHostform.Calltext.SetSelected(0, True)
                End Select
            Else

                ' The same two ordering rules as above, applied to the host form's own list.
                replacestring = Microsoft.VisualBasic.Left(SCall, Len(SCall) - 1) ' The call we want to remove before adding

                Select Case Hostform.GrabWindSortOrder
                    Case Is = 0
                        Dim i As Int32
                        For i = Hostform.Calltext.Items.Count - 1 To 0 Step -1
                            If Hostform.Calltext.Items(i) = replacestring Then ' Strip out the partial call
                                Hostform.Calltext.Items.RemoveAt(i)
                            End If
                        Next
                        numitems = Hostform.Calltext.Items.Count - 1
                        For i = 0 To numitems
                            If Hostform.Calltext.Items(i) = SCall Then
                                Hostform.Calltext.Items.RemoveAt(i)
                                Hostform.Calltext.Items.Insert(0, SCall)
                                Hostform.Calltext.SetSelected(0, True)
                                Exit Sub
                            End If
                        Next

                        If Hostform.Calltext.Items.Count >= 7 Then
                            Hostform.Calltext.Items.RemoveAt(6)
                        End If
                        Hostform.Calltext.Items.Insert(0, SCall)
                        Hostform.Calltext.SetSelected(0, True)

                    Case Is = 1
                        Dim i As Int32
                        For i = Hostform.Calltext.Items.Count - 1 To 0 Step -1
                            If Hostform.Calltext.Items(i) = replacestring Then ' Strip out the partial call
                                Hostform.Calltext.Items.RemoveAt(i)
                            End If
                        Next
                        numitems = Hostform.Calltext.Items.Count - 1
                        For i = 0 To numitems
                            If Hostform.Calltext.Items(i) = SCall Then
                                Hostform.Calltext.Items.RemoveAt(i)
                                Hostform.Calltext.Items.Insert(Hostform.Calltext.Items.Count, SCall) ' Add the call to remove the restring call and add it to the end of the list
                                Hostform.Calltext.SetSelected(0, True)
                                Exit Sub
                            End If
                        Next
                        If Hostform.Calltext.Items.Count >= 7 Then
                            Hostform.Calltext.Items.RemoveAt(0)
                        End If
                        Hostform.Calltext.Items.Insert(Hostform.Calltext.Items.Count, SCall)
                        Hostform.Calltext.SetSelected(0, True)
                End Select

            End If

        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub
    'highlights specific words in the text boxes
    Public Sub HighlightWords(ByVal rtb As RichTextBox, ByVal sFindString As String, ByVal lColor As Color, ByVal slength As Integer, Optional ByVal removeHighlight As Boolean = False, Optional ByVal isScrollBackBuffer As Boolean = False) 'this subroutine higlights found callsigns in a particular color.
        ' Called by PrintTextToWindow
        ' Change the text of a specific part of the RichTextBox without moving the view
        ' on the RichTextBox.

        Dim iPos As Integer                   ' where we last found our text
        Dim sText As String                  ' spare copy of the contents of the window
        Dim lSearchLen As Integer            ' length of the find string
        Dim lOldStart As Long
        Dim lOldLength As Long


        sText = rtb.Text                               ' because we get/set the text a lot, making it faster
        lOldStart = rtb.SelectionStart                    ' note where the user was previously, so we can put it back nicely
        lOldLength = rtb.SelectionLength                  ' same for selection length as the user may have selected something
        lSearchLen = Len(sFindString)                 ' because we search the length a lot, making it faster


        ' The search start limits highlighting to the tail of the text: in Scrolling mode, and for
        ' the scrollback box, it is the text length minus DigitalMMTYIo.Mini of the text length
        ' and slength. In NonScrolling mode, for the target box, the search starts at the text
        ' end.
        Select Case DigitalMMTYIo.WindowScroll

            Case Is = "Scrolling"
                iPos = rtb.Find(sFindString, sText.Length - DigitalMMTYIo.Mini(sText.Length, slength), RichTextBoxFinds.None) ' First, find it
            Case Is = "NonScrolling"
                If isScrollBackBuffer Then
                    iPos = rtb.Find(sFindString, sText.Length - DigitalMMTYIo.Mini(sText.Length, slength), RichTextBoxFinds.None) ' First, find it
                Else
                    iPos = rtb.Find(sFindString, sText.Length, RichTextBoxFinds.None) ' First, find it
                End If
        End Select

        If iPos > -1 Then                              ' then found it.
            Dim Trans As System.Drawing.Color
            Trans = System.Drawing.ColorTranslator.FromWin32(Val(&H1FCE1))
            ' here's where we set the bits to be selected and colored.

            DoWhileSuspendLayout(rtb, Sub()
                                          ' Each occurrence after the first match is colored in
                                          ' turn, with the next search starting just past the
                                          ' previous match.
                                          Do While iPos > -1                  ' cycle through selecting each copy of this string and coloring it.
                                              rtb.SelectionStart = iPos
                                              ' With removeHighlight, the found text gets lColor
                                              ' as its foreground and the standard window
                                              ' background, and the TextHighlight mode is ignored.
                                              If removeHighlight Then
                                                  rtb.SelectionColor = lColor
                                                  rtb.SelectionBackColor = AppStyles.DiRxBackColor
                                              Else
                                                  ' TextHighlight chooses whether the status color
                                                  ' goes to the foreground or the background. With
                                                  ' UseDTACombo and no master match, the other channel
                                                  ' gets MasterDtaHighlightColor. Matchedmaster is
                                                  ' read as earlier code left it, and in RxComData the
                                                  ' CallTextList call that may refresh it runs after
                                                  ' this highlight.
                                                  Select Case DigitalMMTYIo.TextHighlight
                                                      Case Is = "Foreground"
                                                          rtb.SelectionColor = lColor
                                                          If DigitalMMTYIo.UseDTACombo = True Then
                                                              If Not DigitalMMTYIo.Matchedmaster Then
                                                                  rtb.SelectionBackColor = DigitalMMTYIo.MasterDtaHighlightColor
                                                              End If
                                                          End If
                                                      Case Is = "Background"
                                                          rtb.SelectionBackColor = lColor
                                                          If DigitalMMTYIo.UseDTACombo = True Then
                                                              If Not DigitalMMTYIo.Matchedmaster Then
                                                                  rtb.SelectionColor = DigitalMMTYIo.MasterDtaHighlightColor
                                                              End If
                                                          End If
                                                  End Select
                                              End If

                                              rtb.SelectionLength = lSearchLen

                                              ' The loop stops when a match reaches the end of the
                                              ' text, so Find is never started at or beyond the
                                              ' length. For example, with 100 characters and a
                                              ' 5-character match at 95, 95 + 5 reaches 100 and
                                              ' the loop exits.
                                              If iPos + lSearchLen >= sText.Length Then Exit Do

                                              iPos = rtb.Find(sFindString, iPos + lSearchLen, RichTextBoxFinds.None)
                                          Loop

                                          ' The user's original selection is restored so that
                                          ' coloring does not move the caret.
                                          rtb.SelectionStart = lOldStart                    ' put the start/end back to where we had it.
                                          rtb.SelectionLength = lOldLength
                                      End Sub)

        End If

    End Sub

    ''' <summary>
    ''' Looks up master calls that partially match bString and tests whether each one appears inside
    ''' the trimmed, uppercased aString, walking the result until the first Nothing entry. With
    ''' MouseOver, it returns the last contained match, or aString itself if none is found.
    ''' Otherwise the first contained match is colored, grabbed through CallTextList and marked in
    ''' AlreadyColored, and the function returns an empty string.
    ''' </summary>
    Public Function MasterMatchinGarbage(ByVal aString As String, ByVal bString As String, ByVal Index As Integer, Optional ByVal MouseOver As Boolean = False) As String

        Dim item As Integer

        Try
            If aString = "" Then
                MasterMatchinGarbage = ""
                Exit Function
            End If

            MasterMatchinGarbage = ""
            Dim array() As String
            ' The key is uppercased with the invariant culture, so the match does not depend on
            ' the machine's locale.
            array = SuperCheckPartialManager.GetPartialMatchCalls(MasterDtaCallsArray.GetInstance.Array, bString.ToUpperInvariant())
            For item = 0 To UBound(array)
                If array(item) = Nothing Then
                    Exit For
                End If

                Select Case MouseOver
                    Case Is = True
                        ' The test is containment, not equality. For example, aString " k1abc"
                        ' becomes "K1ABC", which matches a candidate "K1AB" as well as "K1ABC".
                        If InStr(Trim(UCase(aString)), array(item)) > 0 Then
                            MasterMatchinGarbage = array(item)
                        End If

                    Case Else
                        If InStr(Trim(UCase(aString)), array(item)) > 0 Then

                            bcnt = bcnt + 1
                            FoundCall = array(item)

                            If FoundCall <> "" Then

                                ' The status color comes from radio 1 or 2 according to the host.
                                ' For the multi-RX window it follows the channel range, 11 to 14
                                ' or 21 to 24. Any other index leaves lLastColor unchanged.
                                Select Case Hostform.name
                                    Case Is = "DigitalInterface1"
                                        lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(FoundCall, 1)
                                    Case Is = "DigitalInterface2"
                                        lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(FoundCall, 2)
                                    Case Is = "DigitalMultiRXWindow"
                                        Select Case Index
                                            Case 11 To 14
                                                lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(FoundCall, 1)
                                            Case 21 To 24
                                                lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(FoundCall, 2)
                                        End Select
                                End Select

                                ' Channel 0 of these raw-data interface types is neither colored
                                ' nor grabbed. This list includes nanoIO, which callbuffer's
                                ' early-exit list does not.
                                If Index = 0 And
                             (DigitalMMTYIo.sType(MyInterfaceNr) = "Other" Or DigitalMMTYIo.sType(MyInterfaceNr) = "TinyFSK" Or
                             DigitalMMTYIo.sType(MyInterfaceNr) = "Winkey" Or
                             DigitalMMTYIo.sType(MyInterfaceNr) = "nanoIO") Then
                                    'Do nothing at this time as we are not coloring compressed data
                                Else
                                    ' removeHighlight True sets the status color as foreground
                                    ' with the normal background. The search covers the last 20
                                    ' characters of this channel's box.
                                    HighlightWords(Hostform.rtfRX(Index), FoundCall, lLastColor, 20, True)

                                    CallTextList(FoundCall)

                                    AlreadyColored = True

                                End If

                                ' Only the first contained match is handled per call, and the
                                ' return value stays an empty string.
                                Exit Function
                            End If
                        End If
                End Select
            Next item
            ' An empty result at this point means no match was found. Only the MouseOver path then
            ' falls back to the original text.
            If MasterMatchinGarbage = "" Then ' Master didn't find a match
                If MouseOver = True Then
                    MasterMatchinGarbage = aString
                End If
            End If
        Catch ex As Exception
            HandleError(ex)
            MasterMatchinGarbage = ""
        End Try
    End Function
    ''' <summary>
    ''' Appends held text to the buffer for the given interface: 0 for generic hosts, 1 and 2 for
    ''' the interface forms. Any other Interf value drops the text.
    ''' </summary>
    Public Sub pausertn(ByVal sMsg As String, ByVal Index As Integer, Optional ByVal Interf As Short = 0)
        Select Case Interf
            Case Is = 0  ' A value of one is DigitalInterface1.  0 is DigitalmultiRX Window meaning called with no value
                pausestring(Index) = pausestring(Index) & sMsg
            Case Is = 1
                DI1pausestring(Index) = DI1pausestring(Index) & sMsg
            Case Is = 2
                DI2pausestring(Index) = DI2pausestring(Index) & sMsg
        End Select
    End Sub
    ''' <summary>
    ''' All three cases write the same DigitalMMTYIo.paused(Index), so Interf only limits the call
    ''' to values 0 to 2. RxComData reads DI1Pause or DI2Pause for the interface forms and paused
    ''' only for other hosts.
    ''' </summary>
    Public Sub pausevar(ByVal pause1 As Boolean, ByVal Index As Integer, Optional ByVal Interf As Short = 0) 'this is called if we are paused.  need to examine buffer for errors
        Select Case Interf
            Case Is = 0
                DigitalMMTYIo.paused(Index) = pause1
            Case Is = 1
                DigitalMMTYIo.paused(Index) = pause1
            Case Is = 2
                DigitalMMTYIo.paused(Index) = pause1
        End Select
    End Sub
    ''' <summary>
    ''' Displays one piece of received text, usually a single character because RxComData splits
    ''' chunks, in rtfRX(Index). It handles backspace, optional logging to a file, line-break
    ''' collapsing, trimming to size and coloring, then appends according to the host and the
    ''' WindowScroll mode.
    ''' </summary>
    Public Sub PrintToRxWindow(ByVal sMsg As String, ByVal Index As Integer)

        Dim lLen As Long

        Try

            If DigitalMMTYIo.Unloading = True Then Exit Sub

            ' Index = 0     primary radio 1, multi/single.
            ' Index = 1     secondary radio 1, multi/singleb
            ' Index = 4		primary radio 2, MultiMulti
            ' Index = 5		secondary radio 2, MultiMulti
            ' Index = 11-14 Minowa Channels
            ' Index = 21-24 Minowa Channels

            sMsg = Replace(sMsg, Chr(&H81), "")
            ' These characters are dropped before any display or logging.
            sMsg = Replace(sMsg, Chr(&H4), "")
            sMsg = Replace(sMsg, Chr(&H7), "")

            ' A backspace deletes the window's last character once the text is longer than 2
            ' characters. ReadOnly is lifted only around the edit and then restored.
            If sMsg = Chr(8) Then
                With Hostform.rtfRX(Index)
                    If Len(.Text) > 2 Then
                        .selectionstart = Len(.text) - 1
                        .SelectionLength = 1
                        .ReadOnly = False
                        .SelectedText = ""
                        .ReadOnly = True
                    End If

                End With
            End If

            ' A backspace is never printed or logged as a character.
            If sMsg = Chr(8) Then
                sMsg = ""
                Exit Sub
            End If

            ' Logging covers channels 0 and 4 while the menu item is checked. It happens before
            ' line-break collapsing, so the file receives every CR and LF.
            If DigitalMMTYIo.DigitalInterface1 IsNot Nothing AndAlso Hostform.myName = "DigitalInterface1" Then
                If (DigitalMMTYIo.DigitalInterface1.mnuTextOutput.Checked = True AndAlso Index = 0) Or (DigitalMMTYIo.DigitalInterface1.mnuTextOutput.Checked = True AndAlso Index = 4) Then
                    System.IO.File.AppendAllText(DigitalLoggerIf.DI1TextOutputFilename, sMsg)
                End If
            End If

            If DigitalMMTYIo.DigitalInterface2 IsNot Nothing AndAlso Hostform.myName = "DigitalInterface2" Then
                If (DigitalMMTYIo.DigitalInterface2.mnuTextOutput.Checked = True AndAlso Index = 0) Or (DigitalMMTYIo.DigitalInterface2.mnuTextOutput.Checked = True AndAlso Index = 4) Then
                    System.IO.File.AppendAllText(DigitalLoggerIf.DI2TextOutputFilename, sMsg)
                End If
            End If

            ' For Fldigi, a lone CR is dropped and a CRLF chunk becomes a single LF.
            If MyInterfaceType = "Fldigi" Then
                If sMsg = vbCr Then
                    sMsg = Replace(sMsg, vbCr, "")
                End If
                If sMsg = vbCrLf Then
                    sMsg = Replace(sMsg, vbCrLf, vbLf)
                End If
            End If

            ' Collapses consecutive lone line breaks. For example, the input CR, LF, "A" prints
            ' CR, drops LF because the empty result exits below, and then prints "A", which clears
            ' striplfs. Any chunk that is not a lone CR or LF, including multi-character chunks,
            ' clears the flag.
            If sMsg = vbCr Or sMsg = vbLf Then
                If striplfs = False Then
                    striplfs = True
                Else
                    If striplfs = True Then
                        sMsg = Replace(sMsg, vbCr, "")
                        sMsg = Replace(sMsg, vbLf, "")
                    End If
                End If
            Else
                striplfs = False
            End If

            If sMsg = vbNullString Then Exit Sub
            ' Mono's text boxes break a line at LF only (after a lone CR the text runs on over the
            ' line), so there the line break printed is an LF.
            If sMsg = vbCr AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then sMsg = vbLf

            If Hostform.rtfrx(Index) Is Nothing Then Exit Sub

            ' Once the window holds more than 5000 characters, the first 500 are removed. For
            ' example, 5001 characters drop to 4501 before the append.
            lLen = 5000
            If Len(Hostform.rtfRX(Index).text) > lLen Then
                Dim trimBox As RichTextBox = Hostform.rtfRX(Index)
                DoWhileSuspendLayout(trimBox, Sub()
                                                  trimBox.SelectionStart = 0
                                                  trimBox.SelectionLength = 500
                                                  trimBox.ReadOnly = False
                                                  trimBox.SelectedText = ""
                                                  trimBox.ReadOnly = True
                                              End Sub)
            End If


            ' Browser windows use the channel text color and all other hosts use the general text
            ' color. A disposed host stops processing here.
            If Hostform.myName = "frmMultiRXBrowser1" _
                Or Hostform.myName = "frmMultiRXBrowser2" Then
                If Hostform.IsDisposed = False Then
                    Hostform.rtfRX(Index).SelectionColor = DigitalMMTYIo.ChannelTextColor
                Else
                    Exit Sub
                End If
            Else
                If Hostform.IsDisposed = False Then
                    Hostform.rtfRX(Index).SelectionColor = DigitalMMTYIo.TextColor
                Else
                    Exit Sub
                End If
            End If

            ' Browser and CW reader windows append at the end with the normal background, and
            ' moving the selection to the end first makes the appended text take these colors.
            If Hostform.myName = "frmMultiRXBrowser1" _
                Or Hostform.myName = "frmMultiRXBrowser2" _
                Or Hostform.myName = "CWReader1" _
                Or Hostform.myName = "CWReader2" Then

                If Hostform.IsDisposed = False Then
                    Hostform.Cursor = Cursors.Arrow
                    Hostform.rtfRX(Index).wordwrap = True
                    Hostform.rtfRX(Index).Selectionbackcolor = AppStyles.DiRxBackColor
                    Hostform.rtfRX(Index).SelectionLength = 1
                    Hostform.rtfRX(Index).HideSelection = False
                    Hostform.rtfRX(Index).SelectionStart = Hostform.rtfRX(Index).Text.Length
                    Hostform.rtfRX(Index).AppendText(sMsg)
                End If


            Else

                ' On the interface forms, indexes above 6, and channel 0 of raw-data types, append
                ' directly and skip the scroll-mode logic.
                If Hostform.myName = "DigitalInterface1" Or Hostform.myName = "DigitalInterface2" Then
                    Select Case True
                        Case Index > 6
                            Hostform.Cursor = Cursors.Arrow
                            Hostform.rtfRX(Index).wordwrap = True
                            Hostform.rtfRX(Index).Selectionbackcolor = AppStyles.DiRxBackColor
                            Hostform.rtfRX(Index).SelectionLength = 1
                            Hostform.rtfRX(Index).HideSelection = False
                            Hostform.rtfRX(Index).SelectionStart = Hostform.rtfRX(Index).Text.Length
                            Hostform.rtfRX(Index).AppendText(sMsg)
                            Exit Sub
                        Case Index = 0 AndAlso (DigitalMMTYIo.sType(MyInterfaceNr) = "Other" Or DigitalMMTYIo.sType(MyInterfaceNr) = "TinyFSK" Or DigitalMMTYIo.sType(MyInterfaceNr) = "Winkey" Or DigitalMMTYIo.sType(MyInterfaceNr) = "nanoIO" Or DigitalMMTYIo.sType(MyInterfaceNr) = "MorttyV5")
                            Hostform.Cursor = Cursors.Arrow
                            Hostform.rtfRX(Index).wordwrap = True
                            Hostform.rtfRX(Index).Selectionbackcolor = AppStyles.DiRxBackColor
                            Hostform.rtfRX(Index).SelectionLength = 1
                            Hostform.rtfRX(Index).HideSelection = False
                            Hostform.rtfRX(Index).SelectionStart = Hostform.rtfRX(Index).Text.Length
                            Hostform.rtfRX(Index).AppendText(sMsg)
                            Exit Sub
                    End Select
                End If

                ' Scrolling appends in place with both scroll bars. NonScrolling copies the text
                ' to the scrollback box rtfRX(6), trimmed like above, and hands it to the host's
                ' AddText for the target box. Any other WindowScroll value prints nothing here.
                Select Case DigitalMMTYIo.WindowScroll
                    Case Is = "Scrolling"
                        Hostform.Cursor = Cursors.Arrow
                        Hostform.rtfRX(Index).scrollbars = 3
                        Hostform.rtfRX(Index).wordwrap = True
                        Hostform.rtfRX(Index).Selectionbackcolor = AppStyles.DiRxBackColor
                        Hostform.rtfRX(Index).SelectionLength = 1
                        Hostform.rtfRX(Index).HideSelection = False
                        Hostform.rtfRX(Index).SelectionStart = Hostform.rtfRX(Index).Text.Length
                        Hostform.rtfRX(Index).AppendText(sMsg)
                    Case Is = "NonScrolling"
                        Hostform.Cursor = Cursors.Arrow
                        lLen = 5000
                        If Len(Hostform.rtfRX(6).Text) > lLen Then
                            Dim scrollbackBox As RichTextBox = Hostform.rtfRX(6)
                            DoWhileSuspendLayout(scrollbackBox, Sub()
                                                                    scrollbackBox.SelectionStart = 0
                                                                    scrollbackBox.SelectionLength = 500
                                                                    scrollbackBox.ReadOnly = False
                                                                    scrollbackBox.SelectedText = ""
                                                                    scrollbackBox.ReadOnly = True
                                                                End Sub)
                        End If

                        Hostform.rtfRX(6).Selectionbackcolor = AppStyles.DiRxBackColor
                        Hostform.rtfRX(6).SelectionLength = 1
                        Hostform.rtfRX(6).HideSelection = False
                        Hostform.rtfRX(6).SelectionStart = Hostform.rtfRX(6).Text.Length
                        Hostform.rtfRX(6).AppendText(sMsg)

                        Hostform.rtfRX(Index).Selectionbackcolor = AppStyles.DiRxBackColor
                        Hostform.rtfRX(Index).wordwrap = False
                        Hostform.rtfRX(Index).scrollbars = RichTextBoxScrollBars.None
                        Hostform.AddText(sMsg, Index)
                End Select
            End If

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes every Calltext entry equal to SCall, iterating backwards so removals do not skip
    ''' entries. Multi-RX and engine hosts are excluded by name.
    ''' </summary>
    Public Sub RemoveCallfromList(ByVal SCall As String)

        'This sub removes duplicate calls that are seen in the time change.

        Dim i As Int32

        Try

            If Hostform.name = "DigitalMultiRXWindow" Or Hostform.name = "PSKEngine" Or Hostform.name = "PSKEngine2" Or Hostform.name = "MMVARIRXBrowser" Then
                Exit Sub
            End If

            Dim numitems As Integer = Hostform.Calltext.Items.Count - 1

            For i = numitems To 0 Step -1
                ' Each entry is compared by selecting it, so the loop moves the selection and
                ' leaves it at the last index checked.
                Hostform.Calltext.selectedindex = i
                If Hostform.Calltext.SelectedItem = SCall Then
                    Hostform.Calltext.Items.RemoveAt(i)
                End If
            Next

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a mouse point to a character index and expands left and right to delimiters to pick the
    ''' word there. The first pass treats "/" as part of the word. If the result is not a valid
    ''' call, Verify is set and the scan repeats with "/" as a delimiter, and that second result is
    ''' returned as it is. In RQTC mode both passes stop at space, line breaks, "-" and "/".
    ''' </summary>
    Public Function GetWordUnderMouse(ByRef Rtf As RichTextBox, ByVal X As Integer, ByVal Y As Integer) As String
        Dim pointToClick As New Point  'This class defines a point to click.
        Dim ClickPos As Integer        'This should contain the Char index that the cursor clicked on.
        Dim slen As Integer
        Dim i As Long
        Dim ichar As String
        Dim ilen As Long
        Dim aList As String
        Dim Verify As Boolean = False


        pointToClick.X = X
        pointToClick.Y = Y
        ' A click at character 0 exits below with this Nothing value, not an empty string.
        GetWordUnderMouse = Nothing
acquire:
        With Rtf
            If .Text Is Nothing Then
                GetWordUnderMouse = ""
                Exit Function 'Without this we get a null reference error if we run 1% AFH and click once on the RichTextBox.
            End If

            slen = Len(.Text)
            aList = .Text ' Assign the RichTextBox.Text to the list
            ClickPos = Rtf.GetCharIndexFromPosition(pointToClick)
            If ClickPos > 0 Then
                ' Mid is 1-based, so ClickPos + 1 is the clicked character itself. A click on a
                ' line break returns an empty string.
                If Mid(.Text, ClickPos + 1, 1) = vbLf Or Mid(.Text, ClickPos + 1, 1) = vbCr Then 'if char is lf or cr, return none
                    GetWordUnderMouse = ""
                    Exit Function
                End If
            End If

            If ClickPos <= 0 Then
                Exit Function
            End If
            ' The leftward scan starts at the clicked character and stops on a delimiter, leaving
            ' ilen at the delimiter's position or at 0.
            ilen = ClickPos + 1

            Do While ilen >= 1
                ichar = Mid(Rtf.Text, ilen, 1)
                Select Case True
                    Case AlleRelCommon.QTCMode = "RQTC"
                        Select Case ichar
                            Case " ", vbCr, vbLf, "-", "/" 'Added "/" for callsigns containing slash
                                Exit Do
                        End Select

                    Case Verify
                        Select Case ichar
                            Case " ", vbCr, vbLf, "-", "(", ")", ",", ".", "/" 'Added "/" for callsigns containing slash
                                Exit Do
                        End Select

                    Case Else
                        Select Case ichar
                            Case " ", vbCr, vbLf, "-", "(", ")", ",", "."
                                Exit Do
                        End Select
                End Select

                ilen = ilen - 1

            Loop
            ' The word starts one past the delimiter, or at position 1 when the scan reached the
            ' start of the text.
            If ilen <= 1 Then
                ilen = 0
            End If
            ilen = ilen + 1
            ' If no delimiter is found, the loop ends with i one past the text end. The decrement
            ' below then makes i the last character either way.
            For i = ClickPos + 1 To slen
                ichar = Mid(aList, i, 1)
                Select Case True

                    Case AlleRelCommon.QTCMode = "RQTC"
                        Select Case ichar
                            Case " ", vbCr, vbLf, "-", "/" 'Added "/" for callsigns containing slash
                                Exit For
                        End Select

                    Case Verify
                        Select Case ichar
                            Case " ", vbCr, vbLf, "-", "(", ")", ",", "/", "."  'Added "/" for callsigns containing slash
                                Exit For
                        End Select

                    Case Else
                        Select Case ichar
                            Case " ", vbCr, vbLf, "-", "(", ")", ",", "."
                                Exit For
                        End Select
                End Select

            Next i
            i = i - 1
            ' For example, in "de K1AB now" with a click on "A", ilen ends at 4 and i at 7, giving
            ' "K1AB".
            If ilen <= i Then
                GetWordUnderMouse = Trim(Mid(aList, ilen, i - ilen + 1))
            End If

        End With
        GetWordUnderMouse = ScrubSelectedData(GetWordUnderMouse)


        If Verify = True Then
            Verify = False
            GetWordUnderMouse = ScrubSelectedData(GetWordUnderMouse)
            Exit Function
        End If

        ' A valid call is returned at once, and otherwise the scan repeats once with the stricter
        ' delimiters. For example, "599/K1AB" may yield just the part on the clicked side of "/".
        If IsValidCall(GetWordUnderMouse) = True Then
            Verify = False
            GetWordUnderMouse = ScrubSelectedData(GetWordUnderMouse)
            Exit Function
        Else
            Verify = True
        End If

        GoTo acquire
    End Function
    ''' <summary>
    ''' Flow: pause buffering, then per-character display, then the call buffer, then the
    ''' end-of-word callsign check.
    ''' </summary>
    Public Sub RxComData(ByVal sMsg As String, ByVal Index As Integer)  ' This used to be MMVARIRXData.  It is now re-written for all rx data
        'this sub will use a pause() and pausestring() array to cause the string to be displayed when fully received passed the end of line, cr(lf), space, or null, character

        ' Index = 0     primary radio 1, multi/single.
        ' Index = 1     secondary radio 1, multi/singleb
        ' Index = 4		primary radio 2, MultiMulti
        ' Index = 5		secondary radio 2, MultiMulti
        ' Index = 11-14 Minowa Channels
        ' Index = 21-24 Minowa Channels


        Dim Callsign As String

        Try

            ' Only text that starts with "#" has its "#" characters turned into line breaks, and
            ' then every "#" in the chunk is replaced.
            If Microsoft.VisualBasic.Left(sMsg, 1) = "#" Then
                sMsg = Replace(sMsg, "#", vbCrLf)
            End If

            ' While the host's pause flag is set, incoming text is only stored. On the first chunk
            ' after the pause ends, the stored text is prepended so it is shown and parsed in
            ' order.
            Select Case Hostform.name
                Case "DigitalInterface1"
                    If DigitalMMTYIo.DI1Pause(Index) Then
                        pausertn(sMsg, Index, 1)
                        Exit Sub
                    Else
                        If Len(DI1pausestring(Index)) > 0 Then
                            sMsg = DI1pausestring(Index) & sMsg
                            DI1pausestring(Index) = ""
                        End If
                    End If
                Case "DigitalInterface2"
                    If DigitalMMTYIo.DI2Pause(Index) Then
                        pausertn(sMsg, Index, 2)
                        Exit Sub
                    Else
                        If Len(DI2pausestring(Index)) > 0 Then
                            sMsg = DI2pausestring(Index) & sMsg
                            DI2pausestring(Index) = ""
                        End If
                    End If
                Case Else
                    If DigitalMMTYIo.paused(Index) Then
                        pausertn(sMsg, Index, 0)
                        Exit Sub
                    Else
                        If Len(pausestring(Index)) > 0 Then
                            sMsg = pausestring(Index) & sMsg
                            pausestring(Index) = ""
                        End If
                    End If
            End Select

            ' Multi-character chunks are printed one character at a time so that the line-break
            ' and backspace handling in PrintToRxWindow applies per character. callbuffer still
            ' sees the whole chunk once.
            If Len(sMsg) > 1 Then
                ' Fix for command center issue.
                If InStr(sMsg, "cmd:") > 0 Then
                    sMsg = Replace(sMsg, vbLf, "")
                    sMsg = vbCr & sMsg
                End If

                For i = 1 To Len(sMsg)
                    PrintToRxWindow(Mid(sMsg, i, 1), Index)
                Next
                callbuffer(sMsg, Index)
            Else
                PrintToRxWindow(sMsg, Index)
                callbuffer(sMsg, Index)
            End If


            ' A word ends only when the chunk is exactly a space or a line break, so a
            ' multi-character chunk never triggers this check unless it is exactly CRLF. The
            ' buffered word is uppercased, trimmed and cleared before it is validated.
            If sMsg = " " OrElse sMsg = vbLf OrElse sMsg = vbCr OrElse sMsg = vbCrLf OrElse sMsg = vbCrLf Then
                Callsign = UCase(Trim(sChar(Index)))
                sChar(Index) = ""
                FoundCall = ""
                bcnt = 0
                If ValidChars(Callsign) = False Then
                    Callsign = ""
                    AlreadyColored = False
                    Exit Sub
                End If

                ' Words already colored by the garbage search are skipped. AlreadyColored is reset
                ' below for the next word.
                If AlreadyColored = False Then
                    If IsValidCall(Callsign) = True Then
                        Callsign = Trimcall(Callsign)

                        ' Browser windows color by radio 1 or 2, show the call in their CallSign
                        ' box and stop here.
                        If Hostform.myName = "frmMultiRXBrowser1" Then
                            lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(Callsign, 1)
                            If DigitalLoggerIf.Pregood = False Then Exit Sub
                            HighlightWords(Hostform.rtfRX(Index), Callsign, lLastColor, 20)
                            Hostform.CallSign(Index).Text = ""
                            Hostform.CallSign(Index).Text = Callsign
                            Hostform.CallSign(Index).ForeColor = lLastColor
                            If IsValidCall(Callsign) Then
                                CallTextList(Callsign)
                            End If
                            Callsign = ""
                            Exit Sub
                        End If

                        If Hostform.myName = "frmMultiRXBrowser2" Then
                            lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(Callsign, 2)
                            If DigitalLoggerIf.Pregood = False Then Exit Sub
                            HighlightWords(Hostform.rtfRX(Index), Callsign, lLastColor, 20)
                            Hostform.CallSign(Index).Text = ""
                            Hostform.CallSign(Index).Text = Callsign
                            Hostform.CallSign(Index).ForeColor = lLastColor
                            If IsValidCall(Callsign) Then
                                CallTextList(Callsign)
                            End If
                            Callsign = ""
                            Exit Sub
                        End If


                        ' The Minowa channel ranges choose the radio. Other indexes choose it by
                        ' host name.
                        Select Case Index
                            Case 11 To 14
                                lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(Callsign, 1)

                            Case 21 To 24
                                lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(Callsign, 2)

                            Case Else

                                Select Case Hostform.name
                                    Case Is = "DigitalInterface1"
                                        lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(Callsign, 1)
                                    Case Is = "DigitalInterface2"
                                        lLastColor = DigitalLoggerIf.DIO_GetContactStatusColor(Callsign, 2)
                                End Select
                        End Select
                        ' Pregood, as set by the status color lookup, gates all highlighting and
                        ' grabbing of this call.
                        If DigitalLoggerIf.Pregood = False Then Exit Sub

                        If Index = 0 And
                         (DigitalMMTYIo.sType(MyInterfaceNr) = "Other" Or DigitalMMTYIo.sType(MyInterfaceNr) = "TinyFSK" Or
                         DigitalMMTYIo.sType(MyInterfaceNr) = "Winkey" Or
                         DigitalMMTYIo.sType(MyInterfaceNr) = "nanoIO" Or
                         DigitalMMTYIo.sType(MyInterfaceNr) = "MorttyV5") Then
                            'Do nothing at this time as we are not coloring compressed data
                        Else
                            HighlightWords(Hostform.rtfRX(Index), Callsign, lLastColor, 20)
                            ' In NonScrolling mode the scrollback box is highlighted too,
                            ' searching its last 20 characters because isScrollBackBuffer is True.
                            If DigitalMMTYIo.WindowScroll = "NonScrolling" Then 'If we are NOT using scrolling then add to our NEW BSR
                                HighlightWords(Hostform.rtfRX(6), Callsign, lLastColor, 20, False, True) 'TARGET WINDOW SCROLLBACK
                            End If
                            If IsValidCall(Callsign) Then
                                CallTextList(Callsign)
                            End If
                        End If
                    End If
                    Callsign = ""
                End If
                AlreadyColored = False
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' For example, " k1ab" followed by CRLF becomes "K1AB".
    ''' </summary>
    Public Function ScrubSelectedData(ByVal sBuf As String) As String
        sBuf = Replace(sBuf, vbCr, "")
        sBuf = Replace(sBuf, vbLf, "")
        ScrubSelectedData = UCase(Trim(sBuf))              ' Make it uppercase so it gets a better match

    End Function
    ''' <summary>
    ''' Shortens long calls to three characters past their last digit. Calls containing "/" or
    ''' shorter than 7 characters are returned unchanged, and so are calls with no digit. For
    ''' example, "K1ABCXY" has its last digit at position 2 and becomes "K1ABC".
    ''' </summary>
    Private Function Trimcall(ByVal SCall As String) As String

        If InStr(SCall, "/") > 0 Then Return SCall
        If Len(SCall) < 7 Then Return SCall

        Dim i As Integer

        Trimcall = SCall
        For i = 1 To Len(SCall)
            If IsNumeric(Mid$(SCall, i, 1)) Then
                Trimcall = Left(SCall, i + 3)
            End If
        Next

        Return Trimcall

    End Function

    ''' <summary>
    ''' After this, late-bound uses of Hostform fail. Methods with Try blocks pass the error to
    ''' HandleError.
    ''' </summary>
    Public Sub CloseHostForm()

        Hostform = Nothing

    End Sub
    ''' <summary>
    ''' Must run before TCPDataArrival and DeQuote. It fills slots 0 to 64 with empty, invalid
    ''' messages, resets both ring pointers to 0 and sets Quote, which DeQuote compares against.
    ''' </summary>
    Public Sub GrittyInitialize()
        Dim i As Integer
        Try
            Quote = Chr(34)
            ErrorLogExistsFlag = False
            PrevCharWasNewline = False
            NonNewlineCount = 0
            For i = 0 To MessageBufferSize
                MessageBufferArray(i) = New GrittyMessage
                MessageBufferArray(i).Data = ""
                MessageBufferArray(i).Valid = False
            Next
            MessageBufferInPtr = 0
            MessageBufferOutPtr = 0
            DequeueinProgress = False
            LastErrorDescription = "Error"
            theMessage = ""
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Strips one pair of surrounding double quotes, and only when both ends are quotes. For
    ''' example, a quoted "abc" gives abc and a pair of quotes alone gives an empty string, while
    ''' text shorter than 2 characters or with a quote at one end only is returned unchanged.
    ''' </summary>
    Public Function DeQuote(ByVal theComponent As String) As String
        Try
            DeQuote = theComponent
            If Len(theComponent) < 2 Then Exit Function
            If Mid(theComponent, 1, 1) = Quote Then
                If Mid(theComponent, Len(theComponent), 1) = Quote Then
                    If Len(theComponent) < 3 Then
                        DeQuote = ""
                    Else
                        DeQuote = Mid(theComponent, 2, Len(theComponent) - 2)
                    End If
                End If
            End If
        Catch ex As Exception
            DeQuote = ""
            HandleError(ex)
        End Try
    End Function
    ''' <summary>
    ''' Stores the message in the slot at the in pointer only if that slot is free. When the ring is
    ''' full, the message is dropped. It then starts the host's DequeueTimer with a 1 ms interval so
    ''' that DequeueMessages runs soon. The parameter hides the field of the same name.
    ''' </summary>
    Public Sub TCPDataArrival(ByVal theMessage As String)
        Try
            If MessageBufferArray(MessageBufferInPtr).Valid = False Then
                MessageBufferArray(MessageBufferInPtr).Data = theMessage
                MessageBufferArray(MessageBufferInPtr).Valid = True
                MessageBufferInPtr = MessageBufferInPtr + 1
                If MessageBufferInPtr > MessageBufferSize Then
                    MessageBufferInPtr = 1
                End If
                Hostform.DequeueTimer.Interval = 1
                Hostform.DequeueTimer.Enabled = True
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Drains occupied slots in order, passing each one to ParseMessage, and lets UI events run
    ''' between messages. The backup timer is enabled afterwards. If ParseMessage throws, that slot
    ''' stays valid and is parsed again on the next call, and the guard is cleared so that call can
    ''' proceed.
    ''' </summary>
    Public Sub DequeueMessages()
        Try
            If DequeueinProgress Then Exit Sub
            DequeueinProgress = True
            While MessageBufferArray(MessageBufferOutPtr).Valid
                ParseMessage(MessageBufferArray(MessageBufferOutPtr).Data)
                MessageBufferArray(MessageBufferOutPtr).Valid = False
                MessageBufferOutPtr = MessageBufferOutPtr + 1
                If MessageBufferOutPtr > MessageBufferSize Then
                    MessageBufferOutPtr = 1
                End If
                Application.DoEvents()
            End While
            DequeueinProgress = False
            Hostform.DequeueBackupTimer.Enabled = True
        Catch ex As Exception
            HandleError(ex)
            DequeueinProgress = False
        End Try
    End Sub
    ''' <summary>
    ''' Forwards decoded text to the host. On Error Resume Next ignores any failure, including a
    ''' host that has already been released by CloseHostForm.
    ''' </summary>
    Public Sub ConveyDecodedRTTY(ByVal theRTTY As String)
        On Error Resume Next
        Hostform.GrittyRxCharacter(theRTTY)
    End Sub
End Class
End Namespace
