' Keeps the shared state and helper routines for the program's digital-mode side. This includes
' window-message constants, codes posted to a receive engine, and paired fields for interface 1
' and interface 2. MMTTYAFCSetup reads the Mmtty.INI file to set the AFC, net and reverse flags
' and bits in MTYSwitch1 or Mtyswitch2, and MMTTYAFC later toggles bit 4 and posts the whole word
' with RXM_SETSWITCH. MatchResourceFile checks a callsign against up to four lists in a fixed
' order and leaves the answer in Matchedmaster. Other routines find outside windows by title and
' post WM_CLOSE to them, or close the digital interface, RX and WSJTRadio forms and rebuild them
' once the old form variable has been cleared.
Imports System.IO
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports System.Net.Sockets
Imports System.Math

Namespace AlleRel.Net
Module DigitalMMTYIo

    Public frm As Form
    Public Const SB_HORZ As Int32 = 0
    Public Const SB_CTL As Int32 = 2
    Public Const SIF_RANGE As Int32 = &H1&
    Public Const SIF_PAGE As Int32 = &H2&
    Public Const SIF_POS As Int32 = &H4&
    Public Const SIF_DISABLENOSCROLL As Int32 = &H8&
    Public Const SIF_TRACKPOS As Int32 = &H10&
    ''' <summary>
    ''' SIF_ALL combines range, page, position and track position; SIF_DISABLENOSCROLL is not part
    ''' of it and has to be ORed in separately when wanted.
    ''' </summary>
    Public Const SIF_ALL As Int32 = (SIF_RANGE Or SIF_PAGE Or SIF_POS Or SIF_TRACKPOS)
    Public Const WM_VSCROLL As Integer = &H115
    Public Const SB_LINEUP As Integer = 0
    Public Const SB_LINEDOWN As Integer = 1
    Public Const FILE_SHARE_READ As Integer = 1
    Public Const FILE_SHARE_WRITE As Integer = 2
    Public Const OPEN_EXISTING As Integer = 3
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = 128

    Public Const WM_CONTEXTMENU As Integer = &H7B

    Public Const WM_USER As Long = 1024
    Public Const SW_SHOWNORMAL As Integer = 1
    Public Const SW_SHOWMINIMIZED As Integer = 2
    Public Const SW_SHOWMAXIMIZED As Integer = 3
    Public Const WM_CLOSE As Integer = 16

    ''' <summary>
    ''' EndMMTTY posts RXM_EXIT and MMTTYAFC posts RXM_SETSWITCH through XMMR.PostMmttyMessage.
    ''' KillDigitalEngines also uses RXM_SETSPACE (10) as its retry limit, so changing that value
    ''' changes both. The codes are neither contiguous nor sorted (RXM_SUSPEND is 22, RXM_SETMARK is
    ''' 9), so refer to them by name, not by position.
    ''' </summary>
    Public Const RXM_HANDLE As Integer = 0
    Public Const RXM_REQHANDLE As Integer = 1
    Public Const RXM_EXIT As Integer = 2
    Public Const RXM_PTT As Integer = 3
    Public Const RXM_CHAR As Integer = 4
    Public Const RXM_WINPOS As Integer = 5
    Public Const RXM_WIDTH As Integer = 6
    Public Const RXM_REQPARA As Integer = 7
    Public Const RXM_SETBAUD As Integer = 8
    Public Const RXM_SHOWSETUP As Integer = 13
    Public Const RXM_SUSPEND As Integer = 22
    Public Const RXM_SETMARK As Integer = 9
    Public Const RXM_SETSPACE As Integer = 10
    Public Const RXM_SETHAM As Integer = 12
    Public Const RXM_SETSWITCH As Integer = 11
    Public Const RXM_SETVIEW As Integer = 14
    Public Const RXM_SETSQLVL As Integer = 15
    Public Const RXM_PROFILE As Integer = 24
    Public Const RXM_NOTCH As Integer = 23
    Public Const RXM_ENBSHARED As Integer = 29

    ''' <summary>
    ''' Numbered one after another from &amp;H8000 to &amp;H8012, which keeps them apart from the
    ''' RXM codes, all of which are below 30.
    ''' </summary>
    Public Const TXM_HANDLE As Long = &H8000
    Public Const TXM_REQHANDLE As Long = &H8001
    Public Const TXM_START As Long = &H8002
    Public Const TXM_CHAR As Long = &H8003
    Public Const TXM_PTTEVENT As Long = &H8004
    Public Const TXM_WIDTH As Long = &H8005
    Public Const TXM_BAUD As Long = &H8006
    Public Const TXM_MARK As Long = &H8007
    Public Const TXM_SPACE As Long = &H8008
    Public Const TXM_SWITCH As Long = &H8009
    Public Const TXM_VIEW As Long = &H800A
    Public Const TXM_LEVEL As Long = &H800B
    Public Const TXM_FIGEVENT As Integer = &H800C
    Public Const TXM_RESO As Integer = &H800D
    Public Const TXM_LPF As Integer = &H800E
    Public Const TXM_THREAD As Integer = &H800F
    Public Const TXM_PROFILE As Integer = &H8010
    Public Const TXM_NOTCH As Integer = &H8011
    Public Const TXM_DEFSHIFT As Integer = &H8012

    Public PrevResizeX As Long
    Public PrevResizeY As Long
    Public PrevResize2X As Long
    Public PrevResize2Y As Long

    Public WSJTwin As WSJTTest

    Public RRTBLoaded As Boolean = False
    ''' <summary>
    ''' Backing stores for PassStart and PassLength. GetLineText overwrites both on every call that
    ''' finds its line.
    ''' </summary>
    Private _PassStart As Integer
    Private _PassLength As Integer

    Public BandmaporMultClicked As Boolean = False
    Public WSJTBandDetails1 As WSJTSpotsList
    Public WSJTBandDetails2 As WSJTSpotsList

    Public test2 As String

    Public SCQ As Boolean = False


    <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    Public ChannelTextColor As System.Drawing.Color
    Public WindowType As String
    Public rtfRX0RTF As String = ""
    Public rtfRX1RTF As String = ""
    Public rtfRX2RTF As String = ""
    Public rtfRX3RTF As String = ""
    Public rtfRX4RTF As String = ""

    Public OldView1 As Long
    Public OldView2 As Long
    Public MtyView1 As Long
    Public MtyView2 As Long

    Public Mtyswitch2 As Long
    Public MTYSwitch1 As Long

    Public SndCardnum1 As String
    Public SndCardnum2 As String
    Public OldSwitch1 As Long
    Public OldSwitch2 As Long

    Public TextColor As System.Drawing.Color
    Public MasterDtaHighlightColor As System.Drawing.Color

    Public NumberChannels As Integer
    Public txchan As Integer

    Public ret As Long
    Public lpPrevWndProc As Long
    Public hlpPrevWndProc As Long
    ''' <summary>
    ''' Both gHW and hHW are Long, because in VB.NET the As clause applies to every name in the
    ''' list.
    ''' </summary>
    Public gHW, hHW As Long
    Public rgba(3) As Object

    Public PrevTime As String

    Public DigitalMode As Short
    Public DigitalMode2 As Short
    Public DigitalOldMode As Short
    Public DigitalOldMode2 As Short

    Public InsertUsed As Boolean = False
    Public oldStr As String = ""

    Public MacroSetName1 As String
    Public MacroSetName2 As String
    Public setname As String

    Public Offset As Long
    Public Alignfreq As Integer

    Public MMTTYOnTop As Boolean = False

    ''' <summary>
    ''' VB array bounds are upper indexes, so paused, DI1Pause and DI2Pause each have 25 entries, 0
    ''' to 24.
    ''' </summary>
    Public paused(24) As Boolean
    Public macrostr(26) As String
    Public sType(3) As String

    Public MMTTYAFCOn2 As Boolean = False
    Public MMTTYAFCOn1 As Boolean = False
    Public MMTTYNetOn2 As Boolean = False
    Public MMTTYNetOn1 As Boolean = False
    Public ReverseOn1 As Boolean = False
    Public ReverseOn2 As Boolean = False

    Public RTTY1isSending As Boolean = False
    Public RTTY2isSending As Boolean = False
    Public bolDxp38Setup As Boolean = False
    Public ClearGrabWindowonQSY As Boolean = False
    Public ClearGrabWindowonQSYAlways As Boolean = False

    Public DI1Pause(24) As Boolean
    Public DI2Pause(24) As Boolean

    'Message Box Control
    Public DI1RtClicked As Boolean = False
    Public DI2RtClicked As Boolean = False
    Public MacroEdit As Boolean = False

    Public RtClickDontDropCall As Boolean = False
    Public RXWindowaddtoGrab As Boolean = False
    Public bolDXP32TestMode As Boolean = False
    Public EnableAttachedRXWins1 As Boolean = False
    Public EnableAttachedRXWins2 As Boolean = False
    Public EnableRXWinCallPause As Boolean = False
    Public EnableWSJTJTDXUDPReader1 As Boolean = False
    Public EnableWSJTJTDXUDPReader2 As Boolean = False
    Public EnableExternaLogginglTCP1 As Boolean = False
    Public EnableExternaLogginglTCP2 As Boolean = False

    Public SendHamDefault As Boolean = False
    Public AFCoffWithSP As Boolean = False
    Public xmit As Boolean = False

    Public DigExactFreq1 As Double
    Public DigExactFreq2 As Double
    Public LastDigRunChange As String
    Public Dcancel As Boolean = False
    Public OverRideQTCError As Boolean = False
    Public CommandPrompt1 As Boolean = False
    Public CommandPrompt2 As Boolean = False
    Public OpeningDI1 As Boolean = False
    Public OpeningDI2 As Boolean = False
    Public Unloading As Boolean = False
    Public Reloaded As Boolean = False
    ''' <summary>
    ''' Has 266 slots (0 to 265). InitializeWaterfallColorTable fills only 0 to 255, so the slots
    ''' above that keep 0.
    ''' </summary>
    Public WaterfallColorTable(265) As Long

    Public ErrorExitingWAE As Boolean = False
    Public BtnSavedHandled As Boolean = False
    Public StopSave As Boolean = False
    Public AutoTXOffset As Boolean = False
    Public AutoTXOffset2 As Boolean = False

    ''' <summary>
    ''' Shared fonts, created once when the module is first used and obtained through
    ''' AppStyles.CreateOrGetFont.
    ''' </summary>
    Public fBold As Font = AlleRelCommon.AppStyles.CreateOrGetFont("Arial", 10.0F, FontStyle.Bold)
    Public fNormal As Font = AlleRelCommon.AppStyles.CreateOrGetFont("Arial", 10.0F, FontStyle.Regular)

    ''' <summary>
    ''' Returns the largest AutoNR in the lookup table by reading the single row of a max() query.
    ''' The Finally block closes the reader even when Read or the conversion throws. On an empty
    ''' table max() yields NULL, which CInt cannot convert, so the call throws instead of returning
    ''' a number.
    ''' </summary>
    Public Function MaxDbId() As Integer
        Dim reader As SQLiteDataReader = Nothing
        Try
            reader = AlleRelCommon.AdminDb.LookupTable.Select("", "max(AutoNR) as MaxId")
            reader.Read()
            Return CInt(reader("MaxId"))
        Finally
            DBSupport.CloseSQLiteDataReader(reader)
        End Try
    End Function

    ''' <summary>
    ''' XOR of the stored view with the new value gives the bits that differ; for example, old 5 and
    ''' new 4 give 1. Interface numbers other than 1 or 2 leave changedView at 0.
    ''' </summary>
    Public Sub Checkview(NewByte As Long, myinterfacenr As Short)
        Dim changedView As Long
        Select Case myinterfacenr
            Case 1
                changedView = OldView1 Xor NewByte
            Case 2
                changedView = OldView2 Xor NewByte
        End Select
    End Sub

    ''' <summary>
    ''' Asks the host's engine to exit by posting RXM_EXIT, then marks it unloaded. Hostform is
    ''' late-bound, so a host without XMMR or MMTTYLoaded raises a run-time error. The On Error
    ''' handler shows that error in a message box, and MMTTYLoaded is then left unchanged.
    ''' </summary>
    Public Sub EndMMTTY(Hostform As Object)
        On Error GoTo L0
        Hostform.XMMR.PostMmttyMessage(RXM_EXIT, 0)
        Hostform.MMTTYLoaded = 0

        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Finds a window whose title contains aStr and brings it to the front. It returns the window's
    ''' handle, or 0 when none is found, in which case nothing else happens.
    ''' </summary>
    Function FindDigitalEngineAndShow(ByVal aStr As String) As Long
        Dim ret As Long

        ret = CLng(SharedCode.FindWindowContaining(aStr, False))
        FindDigitalEngineAndShow = ret
        If (ret <> 0) Then
            Call SafeNativeMethods.SetForegroundWindow(CType(ret, IntPtr))
        End If
    End Function

    Function gWindowProc( _
                        ByVal hWnd As Long, _
                        ByVal msg As Long, _
                        ByVal wParam As Long, _
                        ByVal lParam As Long _
                        ) As Long

        'Intercept WM_CONTEXTMENU message and
        'return an error code to cancel it.
        'Otherwise forward this message to
        'the original window procedure.

        If msg = WM_CONTEXTMENU Then
            gWindowProc = -1

        Else
            ' lpPrevWndProc must already hold the window procedure that was replaced before this
            ' one is installed; this is the only place in the module that reads it.
            gWindowProc = SafeNativeMethods.CallWindowProc( _
                            lpPrevWndProc, hWnd, _
                            msg, wParam, lParam)
        End If
    End Function

    ''' <summary>
    ''' Builds a 256-step palette running from black through blue, cyan and yellow to white. Each
    ''' loop runs I = 0, 4, ..., 252, which makes 64 entries, so the four bands fill indexes 0-63,
    ''' 64-127, 128-191 and 192-255. Index carries on from one loop to the next and must not be
    ''' reset between them.
    ''' </summary>
    Sub InitializeWaterfallColorTable()
        Dim I As Integer
        Dim Index As Integer = 0

        For I = 0 To 255 Step 4 'Generate 64 shades of blue
            WaterfallColorTable(Index) = RGB(0, 0, I)
            Index = Index + 1
        Next I

        ' The loops stop at 252, so the last entry of each band is overwritten with the exact end
        ' colour; index 63, for example, becomes full blue instead of RGB(0, 0, 252).
        WaterfallColorTable(63) = RGB(0, 0, 255)

        For I = 0 To 255 Step 4 'Generate 64 shades of sky blue
            ' Example: index 70 is the seventh entry of this band, so I = 24 and the colour is
            ' RGB(0, 24, 255).
            WaterfallColorTable(Index) = RGB(0, I, 255)
            Index = Index + 1
        Next I

        WaterfallColorTable(127) = RGB(0, 255, 255)

        For I = 0 To 255 Step 4 'Generate 64 shades of green
            ' Red rises while blue falls, so this band moves from cyan towards yellow. At index
            ' 160, I = 128 and the entry is RGB(128, 255, 127).
            WaterfallColorTable(Index) = RGB(I, 255, 255 - I)
            Index = Index + 1
        Next I

        WaterfallColorTable(191) = RGB(255, 255, 0)

        For I = 0 To 255 Step 4 'Generate 64 shades of yellow
            WaterfallColorTable(Index) = RGB(255, 255, I)
            Index = Index + 1
        Next I

        WaterfallColorTable(255) = RGB(255, 255, 255)
    End Sub

    ''' <summary>
    ''' Converts text one character at a time. Each upper-case letter in the table becomes its
    ''' paired figure character, and each digit becomes its paired letter; for example, "5NN"
    ''' becomes "T,,". Lower case, J, spaces and other characters not in the table pass through
    ''' unchanged. Every output of the replacements is outside the set of patterns its branch tests,
    ''' so no character is converted twice.
    ''' </summary>
    Public Function Letters_Figs(ByVal sBuf As String) As String
        Dim I As Integer
        Dim b As String = ""
        Dim c As String = ""
        Dim d As String

        b = sBuf
        For I = 1 To Len(b)
            d = Mid(b, I, 1)
            If IsNumeric(d) = False Then
                d = Replace(d, "A", "-")
                d = Replace(d, "B", "?")
                d = Replace(d, "C", ":")
                d = Replace(d, "D", "$")
                d = Replace(d, "E", "3")
                d = Replace(d, "F", "!")
                d = Replace(d, "G", "&")
                d = Replace(d, "H", "#")
                d = Replace(d, "I", "8")
                d = Replace(d, "K", "(")
                d = Replace(d, "L", ")")
                d = Replace(d, "M", ".")
                d = Replace(d, "N", ",")
                d = Replace(d, "O", "9")
                d = Replace(d, "P", "0")
                d = Replace(d, "Q", "1")
                d = Replace(d, "R", "4")
                d = Replace(d, "S", "'")
                d = Replace(d, "T", "5")
                d = Replace(d, "U", "7")
                d = Replace(d, "V", ";")
                d = Replace(d, "W", "2")
                d = Replace(d, "X", "/")
                d = Replace(d, "Y", "6")
                d = Replace(d, "Z", """")

            ElseIf IsNumeric(d) = True Then
                d = Replace(d, "0", "P")
                d = Replace(d, "1", "Q")
                d = Replace(d, "2", "W")
                d = Replace(d, "3", "E")
                d = Replace(d, "4", "R")
                d = Replace(d, "5", "T")
                d = Replace(d, "6", "Y")
                d = Replace(d, "7", "U")
                d = Replace(d, "8", "I")
                d = Replace(d, "9", "O")
            End If
            c = c & d
        Next
        Letters_Figs = c
    End Function

    Public charsSent1 As Long
    Public DigitalCallStackMode As CallStackMode = CallStackMode.Disabled
    Public DigitalUserSwappedFocus As Boolean = False

    Enum CallStackMode As Byte
        Disabled
        FIFO                '(i.e. first in first out)
        LIFO                '(i.e. last in first out)
        FIFOWithMultsFirst
    End Enum

    ''' <summary>
    ''' Looks a callsign up in up to four sources, in the order telnet, call history, log and
    ''' master, and stops at the first that reports a match. The outcome goes into the shared
    ''' Matchedmaster flag and is not returned. A source is consulted only when its Use...Match flag
    ''' is set, so with all flags off the result stays False.
    ''' </summary>
    Public Sub MatchResourceFile(ByVal astring As String)

        ' Cleared first so that a match from an earlier call cannot survive into this one.
        Matchedmaster = False

        If UseTelnetMatch Then Matchedmaster = TelnetMatch(astring)

        If Matchedmaster = True Then Exit Sub

        If UseCallHistoryMatch Then Matchedmaster = CallHistoryMatch(astring)

        If Matchedmaster = True Then Exit Sub

        If UseLogMatch Then Matchedmaster = LogSearchMatch(astring)

        If Matchedmaster = True Then Exit Sub

        If UseMasterMatch Then Matchedmaster = MasterMatch(astring)

        If Matchedmaster = True Then Exit Sub


    End Sub


    ''' <summary>
    ''' Asks SuperCheckPartialManager for the master-list calls that partially match the upper-cased
    ''' input, then reports True only if one of them equals the input exactly. The returned list is
    ''' scanned up to its first empty entry, which is treated as the end of the list.
    ''' </summary>
    Public Function MasterMatch(aString As String) As Boolean
        Dim strMasterCalls() As String
        Dim N As Integer

        ' check for Partials
        strMasterCalls = SuperCheckPartialManager.GetPartialMatchCalls(MasterDtaCallsArray.GetInstance().Array, aString.ToUpperInvariant)
        ' The input is upper-cased here as well, so lower-case input such as "dl1abc" is compared
        ' as "DL1ABC".
        aString = aString.ToUpperInvariant

        For N = 0 To UBound(strMasterCalls)
            If strMasterCalls(N) = "" Then Exit For
            If (strMasterCalls(N) = aString) Then
                MasterMatch = True
                Exit Function
            End If
        Next

        MasterMatch = False
        Exit Function

    End Function

    ''' <summary>
    ''' Works like MasterMatch, using the telnet call list. The exact comparison, however, uses
    ''' aString as passed, without upper-casing it, so the caller's spelling has to match the list
    ''' entry character for character.
    ''' </summary>
    Public Function TelnetMatch(aString As String) As Boolean

        Dim strCalls() As String
        Dim N As Integer
        strCalls = SuperCheckPartialManager.GetPartialMatchCalls(TelnetCallsArray.GetInstance().Array, aString.ToUpperInvariant)


        For N = 0 To UBound(strCalls)
            If strCalls(N) = "" Then Exit For
            If strCalls(N) = aString Then
                TelnetMatch = True
                Exit Function
            End If
        Next

        TelnetMatch = False
        Exit Function

    End Function

    ''' <summary>
    ''' Same partial-then-exact scheme over the call-history list. Here too aString is compared as
    ''' given, and the scan stops at the first empty entry.
    ''' </summary>
    Public Function CallHistoryMatch(aString As String) As Boolean

        Dim strCalls() As String
        Dim N As Integer
        strCalls = SuperCheckPartialManager.GetPartialMatchCalls(CallHistoryCallsArray.GetInstance().Array, aString.ToUpperInvariant)

        For N = 0 To UBound(strCalls)
            If strCalls(N) = "" Then Exit For
            If strCalls(N) = aString Then
                CallHistoryMatch = True
                Exit Function
            End If
        Next

        CallHistoryMatch = False
        Exit Function

    End Function

    ''' <summary>
    ''' Copies DBSupport.Calls to an array and scans it for an exact match, with no partial
    ''' pre-filter. The scan ends at the first empty entry, so calls stored after an empty one are
    ''' never compared.
    ''' </summary>
    Public Function LogSearchMatch(aString As String) As Boolean

        Dim strCalls() As String
        Dim N As Integer
        strCalls = DBSupport.Calls.ToArray

        For N = 0 To UBound(strCalls)
            If strCalls(N) = "" Then Exit For
            If strCalls(N) = aString Then
                LogSearchMatch = True
                Exit Function
            End If
        Next

        LogSearchMatch = False
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the smaller of X and Y, clamped so the result is never below 0. For example, Mini(7,
    ''' 3) gives 3 and Mini(-2, 5) gives 0; when the two values are equal, X is used.
    ''' </summary>
    Public Function Mini(ByVal X As Integer, ByVal Y As Integer) As Integer
        If X > Y Then
            If Y < 0 Then Mini = 0 Else Mini = Y
        Else
            If X < 0 Then Mini = 0 Else Mini = X
        End If
    End Function

    Public Function ReadINI(INIFile As String, Section As String, Key As String, sDefault As String) As String
        ' Reorders the arguments for SharedCode.GetPrivateProfileString, which takes the file
        ' last; sDefault is passed through as the fallback value.
        Return SharedCode.GetPrivateProfileString(Section, Key, sDefault, INIFile)
    End Function

    ''' <summary>
    ''' Reads the AFC, TxNet and Rev keys from the Define section of Mmtty.INI for interface 1 or 2
    ''' and sets the matching On flags. It then ORs bits into that interface's switch word: 4 for
    ''' AFC, 8 for TxNet and 256 for Rev. When the INI file does not exist, all three flags are
    ''' cleared, the switch word is left as it was, and the method returns.
    ''' </summary>
    Public Sub MMTTYAFCSetup(ByVal MyInterfaceNr As Short)
        Dim mMMTTYPath As String
        Dim sMmttyInifileName As String
        Dim sSection As String
        Dim sKey As String
        Dim sDefault As String

        Select Case MyInterfaceNr
            Case 1
                mMMTTYPath = MmttyPath1
                'remove \MMTTY\ from path if possible
                If Right(mMMTTYPath, 1) <> "" Then
                    mMMTTYPath = ("" & Left(mMMTTYPath, Len(mMMTTYPath) - 9))
                End If


                ' No separator is added here, so the trimmed path must already end with one. The
                ' interface 2 branch adds its own backslash instead.
                sMmttyInifileName = mMMTTYPath & "Mmtty.INI"
                If Dir(sMmttyInifileName) = "" Then
                    MMTTYAFCOn1 = False
                    MMTTYNetOn1 = False
                    ReverseOn1 = False
                    Exit Sub
                Else

                    sSection = "Define"
                    sKey = "AFC"
                    sDefault = ""

                    Dim sValue As String = ReadINI(sMmttyInifileName, sSection, sKey, sDefault)

                    ' Only a value of exactly 1 turns the flag on. Any other value leaves it
                    ' False, and so does an absent key, because that yields the empty default and
                    ' Val("") is 0. The lock control's colour follows the flag: ForestGreen when
                    ' on, the system control colour otherwise.
                    If sValue <> "" Then MMTTYAFCOn1 = False : DigitalInterface1.FldigiLockCtrl.BackColor = SystemColors.Control

                    If Val(sValue) = 1 Then
                        MMTTYAFCOn1 = True
                        DigitalInterface1.FldigiLockCtrl.BackColor = Color.ForestGreen
                    End If

                    If Val(sValue) = 0 Then
                        MMTTYAFCOn1 = False
                        DigitalInterface1.FldigiLockCtrl.BackColor = SystemColors.Control
                    End If

                    sKey = "TxNet"
                    sDefault = ""

                    Dim NetValue As String = ReadINI(sMmttyInifileName, sSection, sKey, sDefault)

                    ' Same rule for the net flag: only a value of 1 sets it, and an empty or
                    ' different value leaves it False.
                    If NetValue <> "" Then MMTTYNetOn1 = False

                    If Val(NetValue) = 1 Then MMTTYNetOn1 = True

                    If Val(NetValue) = 0 Then MMTTYNetOn1 = False

                    sKey = "Rev"
                    sDefault = ""

                    Dim ReverseVal As String = ReadINI(sMmttyInifileName, sSection, sKey, sDefault)

                    If ReverseVal <> "" Then ReverseOn1 = False

                    If Val(ReverseVal) = 1 Then ReverseOn1 = True

                    If Val(ReverseVal) = 0 Then ReverseOn1 = False

                End If
                ' The bits are ORed in, so bits already present in MTYSwitch1 are kept. Starting
                ' from 0 with AFC and Rev on, for example, the result is 260.
                If MMTTYAFCOn1 = True Then MTYSwitch1 = MTYSwitch1 Or 4
                If MMTTYNetOn1 = True Then MTYSwitch1 = MTYSwitch1 Or 8
                If ReverseOn1 = True Then MTYSwitch1 = MTYSwitch1 Or 256

            Case 2
                mMMTTYPath = MmttyPath2
                'remove \MMTTY\ from path if possible
                If Right(mMMTTYPath, 1) <> "" Then
                    mMMTTYPath = ("" & Left(mMMTTYPath, Len(mMMTTYPath) - 9))
                End If


                sMmttyInifileName = mMMTTYPath & "\Mmtty.INI"

                If Dir(sMmttyInifileName) = "" Then
                    MMTTYAFCOn2 = False
                    MMTTYNetOn2 = False
                    ReverseOn2 = False
                    Exit Sub
                End If

                sSection = "Define"
                sKey = "AFC"
                sDefault = ""

                Dim sValue2 As String = ReadINI(sMmttyInifileName, sSection, sKey, sDefault)

                ' Same rule as for interface 1: only a value of 1 sets the flag. This branch does
                ' not change any control colour.
                If sValue2 <> "" Then MMTTYAFCOn2 = False

                If Val(sValue2) = 1 Then MMTTYAFCOn2 = True

                If Val(sValue2) = 0 Then MMTTYAFCOn2 = False

                sKey = "TxNet"
                sDefault = ""

                Dim sValue3 As String = ReadINI(sMmttyInifileName, sSection, sKey, sDefault)

                If sValue3 <> "" Then MMTTYNetOn2 = False

                If Val(sValue3) = 1 Then MMTTYNetOn2 = True

                If Val(sValue3) = 0 Then MMTTYNetOn2 = False

                sKey = "Rev"
                sDefault = ""

                Dim ReverseVal As String = ReadINI(sMmttyInifileName, sSection, sKey, sDefault)

                If ReverseVal <> "" Then ReverseOn2 = False

                If Val(ReverseVal) = 1 Then ReverseOn2 = True

                If Val(ReverseVal) = 0 Then ReverseOn2 = False

                ' Same bit layout as interface 1, applied to Mtyswitch2.
                If MMTTYAFCOn2 = True Then Mtyswitch2 = Mtyswitch2 Or 4
                If MMTTYNetOn2 = True Then Mtyswitch2 = Mtyswitch2 Or 8
                If ReverseOn2 = True Then Mtyswitch2 = Mtyswitch2 Or 256

        End Select
    End Sub

    ''' <summary>
    ''' Finds a window whose title contains FrmName and changes only its show state, keeping its
    ''' saved position: 0 minimizes it, 1 maximizes it and 2 restores it. Any other State writes the
    ''' placement back unchanged. If no window is found, nothing happens.
    ''' </summary>
    Public Sub MMTTYWindowState(FrmName As String, State As Integer)
        Dim windowHandle As Long = CLng(SharedCode.FindWindowContaining(FrmName, True))
        Dim placement As SafeNativeMethods.WINDOWPLACEMENT

        If windowHandle <> 0 Then
            ' The structure's Length field has to be filled in before GetWindowPlacement is
            ' called; Len gives the size of the structure.
            placement.Length = Len(placement)
            SafeNativeMethods.GetWindowPlacement(CType(windowHandle, IntPtr), placement)
            Select Case State
                Case 0
                    placement.showCmd = SW_SHOWMINIMIZED
                Case 1
                    placement.showCmd = SW_SHOWMAXIMIZED
                Case 2
                    placement.showCmd = SW_SHOWNORMAL
            End Select
            SafeNativeMethods.SetWindowPlacement(CType(windowHandle, IntPtr), placement)
        End If
    End Sub

    ''' <summary>
    ''' Asks a window to close by posting WM_CLOSE. It returns -1 when the handle names a live
    ''' window, and 0 when the handle is 0 or is no longer a window. PostMessage does not wait, so
    ''' -1 means the request was queued, not that the window has closed.
    ''' </summary>
    Public Function EndTask(sWindowHwnd As Long) As Integer
        Dim result As Long
        Dim targetHwnd As Long = sWindowHwnd

        If targetHwnd = 0 Then
            EndTask = 0
        Else
            If SafeNativeMethods.IsWindow(CType(targetHwnd, IntPtr)) <> IntPtr.Zero Then
                Call SafeNativeMethods.PostMessage(CType(targetHwnd, IntPtr), CUInt(WM_CLOSE), IntPtr.Zero, IntPtr.Zero)
                Application.DoEvents()
                result = -1
            Else
                result = 0
            End If
            EndTask = CInt(result)
        End If
    End Function

    ''' <summary>
    ''' Turns AFC on (i = 0) or off (i = 1) for interface intnr by setting or clearing bit 4 of its
    ''' switch word, posting the whole word with RXM_SETSWITCH, and then updating the On flag.
    ''' Turning off is skipped when the flag already says off, while turning on always posts. For
    ''' example, MTYSwitch1 = 12 with i = 1 becomes 8. Other values of i or intnr do nothing, and
    ''' any exception goes to SharedCode.HandleError.
    ''' </summary>
    Public Sub MMTTYAFC(i As Integer, intnr As Short, host As Object)
        Try
            Select Case intnr
                Case 1
                    Select Case i
                        Case 0
                            MTYSwitch1 = MTYSwitch1 Or 4
                            host.XMMR.PostMmttyMessage(RXM_SETSWITCH, MTYSwitch1)
                            MMTTYAFCOn1 = True
                        Case 1
                            If Not MMTTYAFCOn1 Then Exit Sub
                            ' And Not 4 clears only bit 4, so the TxNet (8) and Rev (256) bits
                            ' stay as they were.
                            MTYSwitch1 = MTYSwitch1 And Not 4
                            host.XMMR.PostMmttyMessage(RXM_SETSWITCH, MTYSwitch1)
                            MMTTYAFCOn1 = False
                    End Select
                Case 2
                    Select Case i
                        Case 0
                            Mtyswitch2 = Mtyswitch2 Or 4
                            host.XMMR.PostMmttyMessage(RXM_SETSWITCH, Mtyswitch2)
                            MMTTYAFCOn2 = True
                        Case 1
                            If Not MMTTYAFCOn2 Then Exit Sub
                            Mtyswitch2 = Mtyswitch2 And Not 4
                            host.XMMR.PostMmttyMessage(RXM_SETSWITCH, Mtyswitch2)
                            MMTTYAFCOn2 = False
                    End Select
            End Select
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    Public GrabSpace As Boolean = False
    Public StackAnotherGrabs As Boolean = False
    Public GrabnoDupes As Boolean = False
    Public GrabMasterandPrevCalls As Boolean = False
    Public Macro1Clicked As Boolean = False
    Public Macro2Clicked As Boolean = False

    Public Const EM_GETSEL = &HB0
    Public Const EM_SETSEL = &HB1
    Public Const EM_LINEINDEX = &HBB
    Public Const EM_LINEFROMCHAR = &HC9
    Public Const EM_CHARFROMPOS = &HD7
    Public Structure POINTAPI
        Dim X As Long
        Dim Y As Long
    End Structure

    Public DigitalCallStacking As Boolean = False
    Public FindinGarbage As Boolean = False

    Public DigitalInterface1 As DigitalInterface
    Public DigitalInterface2 As DigitalInterface

    Public DigitalPort As CYRETECPort
    Public DigitalPort2 As CYRETECPort

    Public WSJTRadio1 As WSJTRadio
    Public WSJTRadio2 As WSJTRadio

    Public WSJTRadioNr As Short
    Public Mortty2RRadioNr As Short

    Public WSJTCode1 As WSJTCode
    Public WSJTCode2 As WSJTCode
    Public WSJTMode1 As String
    Public WSJTMode2 As String

    Public DigCallsign As String
    Public MMTTYWindow As String
    Public MMTTY1Type As String
    Public MMTTY2Type As String
    Public MMVARI1Type As String
    Public MMVARI2Type As String
    Public MmttyPath1 As String
    Public MmttyPath2 As String
    Public MMTTYPTTPort1 As String
    Public MMTTYPTTPort2 As String
    Public WindowScroll As String
    Public TextHighlight As String
    Public PSKEngine1ComPortHold As String
    Public PSKEngine2ComPortHold As String

    Public frmMultiRXBrowser1 As Object

    Public frmMultiRXBrowser2 As Object
    Public CWReader1 As Object
    Public CWReader2 As Object

    Public PSKEngine1 As PSKEngine
    Public PSKEngine2 As PSKEngine

    Public QTCWindow1 As QTCWindow
    Public QTCWindow2 As Object

    Public QTCAvailAmt As Short
    Public QTCtoSend As Short
    Public QTCSendCount As Short

    Public QTCNum As String        'our qtc generator number
    Public TotalQSONum As Int32        'total number of QSOs in log
    Public SQTCCall As String
    Public HoldCall As String
    Public HoldQTCMode As String = ""
    Public QTCTuMsgsent As Boolean = False
    Public UseVoiceMsgs As Boolean
    Public Sendingamt As Integer
    ''' <summary>
    ''' Builds a count query over the current contest's log. A self-join on DXLog pairs each contact
    ''' with rows whose NR equals its SentNR, whose RCV is its call and whose ContestNr matches.
    ''' Only contacts with no such row (SentQTCs.nr is null) are kept, and they must also have an
    ''' empty trimmed ContactType, Exchange1 = 'QSO' and a call other than c's.
    ''' </summary>
    Public Sub QTCTest(c As Contact)
        Dim strQTCAvail As String
        strQTCAvail = "Select count(*) as TotAvail from DXLog as CurrentContest LEFT JOIN DXLog as SentQTCs ON"
        strQTCAvail = strQTCAvail & " CurrentContest.SentNR = SentQTCs.NR "
        strQTCAvail = strQTCAvail & " and CurrentContest.Call = SentQTCs.RCV"
        strQTCAvail = strQTCAvail & " and CurrentContest.ContestNr = SentQTCs.ContestNr"
        strQTCAvail = strQTCAvail & " where "
        strQTCAvail = strQTCAvail & "CurrentContest." & Trim(AlleRelCommon.Station.CurrentContest.SQLWhereString())
        strQTCAvail = strQTCAvail & " and SentQTCs.nr is null"
        strQTCAvail = strQTCAvail & " and Trim(CurrentContest.ContactType) = ''"
        strQTCAvail = strQTCAvail & " and CurrentContest.Exchange1 = 'QSO'"
        ' Single quotes in the callsign are doubled so that the literal stays well formed inside
        ' the SQL text.
        strQTCAvail = strQTCAvail & " and CurrentContest.Call <> '" & Replace(c.CallSign, "'", "''") & "'" & " ORDER by CurrentContest.TS"

        ' The Using block disposes the reader even if reading throws.
        Using reader = AlleRelCommon.DXLogDb.ExecuteQuery(strQTCAvail)
            If reader.HasRows Then
                Do While reader.Read()
                Loop
            End If
        End Using

    End Sub

    Public UseDTAFile As Boolean = False
    Public UseDTACombo As Boolean = False


    Public UseTelnetMatch As Boolean = False
    Public UseCallHistoryMatch As Boolean = False
    Public UseMasterMatch As Boolean = False
    Public UseLogMatch As Boolean = False


    Public PauseCalltext As Boolean = False
    Public Matchedmaster As Boolean = False

    Public SFCEnabled1 As Boolean = False
    Public SFCEnabled2 As Boolean = False
    Public MorttyChangeSent As Boolean = False

    ''' <summary>
    ''' For each of six window-title fragments, posts WM_CLOSE to a matching window and searches
    ''' again, repeating while a window is still found, up to RXM_SETSPACE (10) times per fragment.
    ''' PostMessage returns before the window closes, so the same window can be found again and
    ''' receive several close requests. The limit stops the loop from spinning without end on a
    ''' window that stays open.
    ''' </summary>
    Public Sub KillDigitalEngines()
        Dim Hwind As Integer
        Dim f As Int16

        f = 0
        Hwind = SharedCode.FindWindowContaining("RTTY Engine", False)
        Do While Hwind > 0 AndAlso f < RXM_SETSPACE
            SafeNativeMethods.PostMessage(Hwind, CUInt(WM_CLOSE), 0, 0)
            Hwind = SharedCode.FindWindowContaining("RTTY Engine", False)
            f = CShort(f + 1)
        Loop

        f = 0
        Hwind = SharedCode.FindWindowContaining("DI1 RX Window", False)
        Do While Hwind > 0 AndAlso f < RXM_SETSPACE
            SafeNativeMethods.PostMessage(Hwind, CUInt(WM_CLOSE), 0, 0)
            Hwind = SharedCode.FindWindowContaining("DI1 RX Window", False)
            f = CShort(f + 1)
        Loop

        f = 0
        Hwind = SharedCode.FindWindowContaining("DI2 RX Window", False)
        Do While Hwind > 0 AndAlso f < RXM_SETSPACE
            SafeNativeMethods.PostMessage(Hwind, CUInt(WM_CLOSE), 0, 0)
            Hwind = SharedCode.FindWindowContaining("DI2 RX Window", False)
            f = CShort(f + 1)
        Loop

        f = 0
        Hwind = SharedCode.FindWindowContaining("Fldigi Engine", False)
        Do While Hwind > 0 AndAlso f < RXM_SETSPACE
            SafeNativeMethods.PostMessage(Hwind, CUInt(WM_CLOSE), 0, 0)
            ' After the first close, the search widens to any title containing "Fldigi", so later
            ' matches need not contain "Fldigi Engine".
            Hwind = SharedCode.FindWindowContaining("Fldigi", False)
            f = CShort(f + 1)
        Loop

        f = 0
        Hwind = SharedCode.FindWindowContaining("DI1 XX9XX 2Tone", False)
        Do While Hwind > 0 AndAlso f < RXM_SETSPACE
            SafeNativeMethods.PostMessage(Hwind, CUInt(WM_CLOSE), 0, 0)
            Hwind = SharedCode.FindWindowContaining("DI1 XX9XX 2Tone", False)
            f = CShort(f + 1)
        Loop

        f = 0
        Hwind = SharedCode.FindWindowContaining("DI2 XX9XX 2Tone", False)
        Do While Hwind > 0 AndAlso f < RXM_SETSPACE
            SafeNativeMethods.PostMessage(Hwind, CUInt(WM_CLOSE), 0, 0)
            Hwind = SharedCode.FindWindowContaining("DI2 XX9XX 2Tone", False)
            f = CShort(f + 1)
        Loop

    End Sub
    Public UsingWinkeyRTTY(3) As Boolean

    ''' <summary>
    ''' Returns the PTT value from the Define section of Mmtty.INI for interface 1 or 2, using the
    ''' same nine-character trim as MMTTYAFCSetup. It returns "" when the configured path is empty,
    ''' when the INI file does not exist, or for any other interface number.
    ''' </summary>
    Public Function GetMMTTYPTTPort(Interfacenr As Short) As String

        Dim MMTTYPath As String
        Dim mmttyinifilename As String

        Select Case Interfacenr

            Case 1
                MMTTYPath = MmttyPath1


                ' Checked before the trim, because the trim subtracts nine from the length of the
                ' path.
                If MMTTYPath = "" Then
                    GetMMTTYPTTPort = ""
                    Exit Function
                End If

                If Right(MMTTYPath, 1) <> "" Then
                    MMTTYPath = ("" & Left(MMTTYPath, Len(MMTTYPath) - 9))
                End If

                mmttyinifilename = MMTTYPath & "Mmtty.INI"
                If Dir(mmttyinifilename) = "" Then
                    GetMMTTYPTTPort = ""
                Else
                    Dim Section As String
                    Dim Key As String
                    Dim defaultstring As String
                    Section = "Define"
                    Key = "PTT"
                    defaultstring = ""
                    GetMMTTYPTTPort = ReadINI(mmttyinifilename, Section, Key, defaultstring).ToString
                End If
                Exit Function

            Case 2
                MMTTYPath = MmttyPath2

                If MMTTYPath = "" Then
                    GetMMTTYPTTPort = ""
                    Exit Function
                End If

                If Right(MMTTYPath, 1) <> "" Then
                    MMTTYPath = ("" & Left(MMTTYPath, Len(MMTTYPath) - 9))
                End If

                mmttyinifilename = MMTTYPath & "Mmtty.INI"
                If Dir(mmttyinifilename) = "" Then
                    GetMMTTYPTTPort = ""
                Else
                    Dim Section As String
                    Dim Key As String
                    Dim defaultstring As String
                    Section = "Define"
                    Key = "PTT"
                    defaultstring = ""
                    GetMMTTYPTTPort = ReadINI(mmttyinifilename, Section, Key, defaultstring).ToString
                End If
                Exit Function
            Case Else
                GetMMTTYPTTPort = ""
        End Select
    End Function

    ''' <summary>
    ''' Holds the first character index of the line most recently read by GetLineText.
    ''' </summary>
    Public Property PassStart As Integer
        Get
            Return _PassStart
        End Get
        Set(value As Integer)
            _PassStart = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the length of the line most recently read by GetLineText.
    ''' </summary>
    Public Property PassLength As Integer
        Get
            Return _PassLength
        End Get
        Set(value As Integer)
            _PassLength = value
        End Set
    End Property

    Public Function GetLineText(RichTextBox As RichTextBox, ByVal LineNumber As Integer,
    Optional FirstLineNumberIsZero As Boolean = False) As String
        ' if first line is zero:
        If FirstLineNumberIsZero = False Then LineNumber = LineNumber - 1
        ' if a line does not exist:
        If LineNumber < 0 Then Return "Line Does Not Exist"
        If LineNumber >= RichTextBox.Lines.Count Then Return "Line Does Not Exist"

        ' cache the currently selected text:
        Dim SelectionStartCache As Integer = RichTextBox.SelectionStart
        Dim SelectionLengthCache As Integer = RichTextBox.SelectionLength

        ' make selected text visible:
        RichTextBox.HideSelection = False

        ' get line text:
        Dim CharIndex As Integer = RichTextBox.GetFirstCharIndexFromLine(LineNumber)
        Dim CharLength As Integer = RichTextBox.Lines(LineNumber).Length

        ' Stored before the selection is restored, so the same range can be addressed afterwards.
        PassStart = CharIndex
        PassLength = CharLength
        ' select line text:
        RichTextBox.SelectionStart = CharIndex
        RichTextBox.SelectionLength = CharLength

        ' get the selected (line) text:
        Dim LineText As String = RichTextBox.SelectedText

        ' set selected text back to its original state:
        RichTextBox.SelectionStart = SelectionStartCache
        RichTextBox.SelectionLength = SelectionLengthCache

        Return LineText
    End Function

    Public Structure control_pos
        Dim percent_height As Single
        Dim percent_width As Single
        Dim percent_left As Single
        Dim percent_top As Single
    End Structure
    Public Structure DCB
        Dim DCBlength As Long
        Dim BaudRate As Long
        Dim fBitFields As Long 'unsigned long 
        Dim wReserved As Integer
        Dim XonLim As Integer
        Dim XoffLim As Integer
        Dim ByteSize As Byte
        Dim Parity As Byte
        Dim StopBits As Byte
        Dim XonChar As Byte
        Dim XoffChar As Byte
        Dim ErrorChar As Byte
        Dim EofChar As Byte
        Dim EvtChar As Byte
        Dim wReserved1 As Integer
    End Structure

    ''' <summary>
    ''' Closes one of eight RX windows, waits two seconds, creates a new DigitalMultiRXWindow bound
    ''' to the matching interface and slot, marks that slot, and shows the window. RXnR encodes
    ''' interface and slot as two digits: 11-14 use DigitalInterface1 with slots 1-4, and 21-24 use
    ''' DigitalInterface2. For example, 23 rebuilds frmRXWindow23 on DigitalInterface2 with slot 3
    ''' and sets Dig2RXWindowsNumber(2). Other values do nothing. The window variables are Object,
    ''' so close and InitializeHostForm are resolved at run time.
    ''' </summary>
    Public Sub ReopenRXWindowAfterClose(RXnR As Short)
        Select Case RXnR
            'DXp38 window 1
            Case 11
                frmRXWindow11.close()
                CW.sSleep(2000)
                frmRXWindow11 = New DigitalMultiRXWindow
                frmRXWindow11.InitializeHostForm(DigitalInterface1, 1)
                Dig1RXWindowsNumber(0) = 1
                frmRXWindow11.Show()
                Exit Sub

            Case 12
                frmRXWindow12.close()
                CW.sSleep(2000)
                frmRXWindow12 = New DigitalMultiRXWindow
                frmRXWindow12.InitializeHostForm(DigitalInterface1, 2)
                Dig1RXWindowsNumber(1) = 1
                frmRXWindow12.Show()
                Exit Sub

            Case 13
                frmRXWindow13.close()
                CW.sSleep(2000)
                frmRXWindow13 = New DigitalMultiRXWindow
                frmRXWindow13.InitializeHostForm(DigitalInterface1, 3)
                Dig1RXWindowsNumber(2) = 1
                frmRXWindow13.Show()
                Exit Sub

            Case 14
                frmRXWindow14.close()
                CW.sSleep(2000)
                frmRXWindow14 = New DigitalMultiRXWindow
                frmRXWindow14.InitializeHostForm(DigitalInterface1, 4)
                Dig1RXWindowsNumber(3) = 1
                frmRXWindow14.Show()
                Exit Sub


                'DXp38 window 2
            Case 21
                frmRXWindow21.close()
                CW.sSleep(2000)
                frmRXWindow21 = New DigitalMultiRXWindow
                frmRXWindow21.InitializeHostForm(DigitalInterface2, 1)
                Dig2RXWindowsNumber(0) = 1
                frmRXWindow21.Show()
                Exit Sub

            Case 22
                frmRXWindow22.close()
                CW.sSleep(2000)
                frmRXWindow22 = New DigitalMultiRXWindow
                frmRXWindow22.InitializeHostForm(DigitalInterface2, 2)
                Dig2RXWindowsNumber(1) = 1
                frmRXWindow22.Show()
                Exit Sub

            Case 23
                frmRXWindow23.close()
                CW.sSleep(2000)
                frmRXWindow23 = New DigitalMultiRXWindow
                frmRXWindow23.InitializeHostForm(DigitalInterface2, 3)
                Dig2RXWindowsNumber(2) = 1
                frmRXWindow23.Show()
                Exit Sub

            Case 24
                frmRXWindow24.close()
                CW.sSleep(2000)
                frmRXWindow24 = New DigitalMultiRXWindow
                frmRXWindow24.InitializeHostForm(DigitalInterface2, 4)
                Dig2RXWindowsNumber(3) = 1
                frmRXWindow24.Show()
                Exit Sub
        End Select
    End Sub

    Public IntRXLayout As String
    Public Dig1RXWindowsUsed As Short
    Public frmRXWindow11 As Object
    Public frmRXWindow12 As Object
    Public frmRXWindow13 As Object
    Public frmRXWindow14 As Object
    ''' <summary>
    ''' Five entries, 0 to 4; ReopenRXWindowAfterClose uses indexes 0 to 3 for slots 1 to 4,
    ''' matching MaxRXWindowsOpen of 4.
    ''' </summary>
    Public Dig1RXWindowsNumber(4) As Integer

    Public frmRXWindow21 As Object
    Public frmRXWindow22 As Object
    Public frmRXWindow23 As Object
    Public frmRXWindow24 As Object
    Public Dig2RXWindowsNumber(4) As Integer

    Public Dig2RXWindowsUsed As Short
    Public QTCWindowNr As Short
    Public Const MaxRXWindowsOpen As Integer = 4

    Public FTProgram1 As String = ""
    Public FTProgram2 As String = ""

    ''' <summary>
    ''' Scans backwards for the last \ or / and returns everything up to and including it. For
    ''' example, "C:\Logs\day.txt" gives "C:\Logs\" and "dir/sub/" gives "dir/sub/". A path with no
    ''' separator returns "".
    ''' </summary>
    Public Function File_ParsePath(path As String) As String
        'This function finds the actual full path from a full file or path+file. 
        Dim a As String = ""
        Dim i As Short
        For i = Len(path) To 1 Step -1
            If Mid(path, i, 1) = "\" Or Mid(path, i, 1) = "/" Then
                If Mid(path, i, 1) = "\" Then
                    a = Left(path, i - 1) & "\"
                Else
                    a = Left(path, i - 1) & "/"
                End If
                Return a
            End If
        Next
        Return a
    End Function

    Public isCWInterface1 As Boolean = False
    Public isCWInterface2 As Boolean = False

    ''' <summary>
    ''' DI1IsOpen and DI2Isopen record which interfaces existed when ResetDigitalWindows started, so
    ''' that only those are recreated.
    ''' </summary>
    Private DI1IsOpen As Boolean = False

    Private DI2Isopen As Boolean = False

    Private WSJTRadioIsOpen As Boolean = False
    Public WSJTRadioisLoaded As Boolean = False
    Public WSJTRadioReloaded1 As Boolean = False
    Public WSJTRadioReloaded2 As Boolean = False
    Public ClearListonBandChange As Boolean = False
    Public WSJTXisLoaded1 As Boolean = False
    Public WSJTXisLoaded2 As Boolean = False
    Public JTDXisLoaded As Boolean = False
    Public WSJTXisClosing1 As Boolean = False
    Public WSJTXisClosing2 As Boolean = False

    ''' <summary>
    ''' Closes whichever digital interface forms exist, then recreates only those. Each new form
    ''' comes from CreateDigitalInterface, is shown, and gets its fixed name. Both forms are closed
    ''' first; each is then waited for and rebuilt in turn, interface 1 before interface 2. Any
    ''' exception goes to SharedCode.HandleError.
    ''' </summary>
    Public Sub ResetDigitalWindows()
        Try
            DI1IsOpen = False
            DI2Isopen = False
            If DigitalInterface1 IsNot Nothing Then
                DI1IsOpen = True
                DigitalInterface1.Close()
            End If

            If DigitalInterface2 IsNot Nothing Then
                DI2Isopen = True
                DigitalInterface2.Close()
            End If

            If DI1IsOpen = True Then
                ' Pumps messages until the form variable becomes Nothing. Nothing in this method
                ' clears it, so the loop ends only if handling the close sets DigitalInterface1 to
                ' Nothing.
                Do While DigitalInterface1 IsNot Nothing
                    Application.DoEvents()
                Loop

                If DigitalInterface1 Is Nothing Then
                    DigitalInterface1 = CreateDigitalInterface(1)

                    DigitalInterface1.Show()

                    If DigitalInterface1 IsNot Nothing Then
                        DigitalInterface1.myName = "DigitalInterface1"
                        DigitalInterface1.Name = "DigitalInterface1"
                    End If
                End If
            End If

            If DI2Isopen = True Then
                ' Same wait for interface 2: it ends only once DigitalInterface2 has been set to
                ' Nothing while messages are pumped.
                Do While DigitalInterface2 IsNot Nothing
                    Application.DoEvents()
                Loop

                If DigitalInterface2 Is Nothing Then
                    DigitalInterface2 = CreateDigitalInterface(2)

                    DigitalInterface2.Show()

                    If DigitalInterface2 IsNot Nothing Then
                        DigitalInterface2.myName = "DigitalInterface2"
                        DigitalInterface2.Name = "DigitalInterface2"
                    End If
                End If
            End If

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Creates an interface form hosted on EntryWindow with the given index; the form is not shown
    ''' here.
    ''' </summary>
    Private Function CreateDigitalInterface(index As Short) As DigitalInterface
        Dim newDi As DigitalInterface
        newDi = New DigitalInterface
        newDi.InitializeHostform(EntryWindow, index)
        Return newDi
    End Function

    Public isWSJTJTTYMode1 As Boolean = False
    Public isWSJTJTTYMode2 As Boolean = False
    Public DigitalDuelingCQStop As Boolean = False
    Public LoggedviaWSJTJTDX As Boolean = False
    Public HighlightInsertionLine As Boolean = False

    ''' <summary>
    ''' Closes the WSJTRadio form for radio 1 or 2 together with its band list, then waits until the
    ''' form variable has been cleared and a further 1.5 s. It then builds a new form hosted on the
    ''' main entry window for radio 1 or the SO2R window for radio 2. The new radio is switched to
    ''' FT8 mode, left-click on the band buttons is turned off, and the band list reopens if that
    ''' radio's auto-open setting is on. Radio numbers other than 1 and 2, and radios not currently
    ''' open, are ignored.
    ''' </summary>
    Public Sub ReSetWSJTRadio(HstFrm As Form, Radionumber As Short)
        If Radionumber = 0 Then Exit Sub
        Select Case Radionumber

            Case 1

                If WSJTRadio1 Is Nothing Then Exit Sub

                WSJTRadio1.Close()
                If WSJTBandDetails1 IsNot Nothing Then
                    WSJTBandDetails1.Close()
                End If


                ' Spins until WSJTRadio1 is set to Nothing elsewhere; the method cannot continue
                ' until that happens.
                Do While WSJTRadio1 IsNot Nothing
                Loop

                CW.sSleep(1500)
                If WSJTRadio1 Is Nothing Then
                    ' Set before the replacement is built, so it is already True while
                    ' InitializeHostForm and Show run.
                    WSJTRadioReloaded1 = True

                    WSJTRadio1 = New WSJTRadio()

                    WSJTRadio1.InitializeHostForm(AlleRelCommon.MainEntryWindow, 1)

                    WSJTRadio1.Show() 'Force a full polling
                    AlleRelCommon.Station.EntryWindowFor(1).MyRadio.SetMode(
                        AlleRelCommon.ModeClass.RadioModeFor("FT8", 1, -1), False, True)

                    AlleRelCommon.MainEntryWindow.BandButtonLeftClickEnabled.Checked = False

                    ' False is passed as the fallback for the setting, and CBool converts whatever
                    ' value comes back before the test.
                    If CBool(CommonWithPost.GetCYRETECSetting("WSJTJTDXAutoOpenBL1", False)) Then AlleRelCommon.MainEntryWindow.mnu_OpenWSJTBandList_Click(
                        AlleRelCommon.MainEntryWindow, New EventArgs())

                End If

            Case 2

                If WSJTRadio2 Is Nothing Then Exit Sub

                WSJTRadio2.Close()
                If WSJTBandDetails2 IsNot Nothing Then
                    WSJTBandDetails2.Close()
                End If

                ' Spins until WSJTRadio2 is set to Nothing elsewhere, as in the radio 1 branch.
                Do While WSJTRadio2 IsNot Nothing
                Loop

                CW.sSleep(1500)
                If WSJTRadio2 Is Nothing Then

                    WSJTRadioReloaded2 = True

                    WSJTRadio2 = New WSJTRadio()

                    WSJTRadio2.InitializeHostForm(AlleRelCommon.SO2RWindow, 2)

                    WSJTRadio2.Show() 'Force a full polling
                    AlleRelCommon.Station.EntryWindowFor(2).MyRadio.SetMode(
                        AlleRelCommon.ModeClass.RadioModeFor("FT8", 2, -1), False, True)

                    ' Left-click on the band buttons is turned off on the SO2R window, mirroring
                    ' what radio 1 does on the main entry window.
                    AlleRelCommon.SO2RWindow.BandButtonLeftClickEnabled.Checked = False

                    If CBool(CommonWithPost.GetCYRETECSetting("WSJTJTDXAutoOpenBL2", False)) Then AlleRelCommon.SO2RWindow.mnu_OpenWSJTBandList_Click(
                        AlleRelCommon.SO2RWindow, New EventArgs())
                End If
        End Select
    End Sub

End Module
End Namespace
