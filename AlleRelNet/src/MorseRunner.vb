' Drives an external simulator window by sending it Windows messages. A window handle is either
' passed to the constructor or found by caption in InitializeConnection, and the command methods
' then target that handle. Simple commands go as SendMessage calls with custom message numbers and
' zero or integer parameters. Text values go through SendStringData as a WM_COPYDATA packet whose
' dwData names the target field. Almost every command is dropped while the handle is zero, so
' calls made before connecting or after SetEnd have no effect. SetListenMode stores the audio mode
' that MuteListenMode later restores, and SetText remembers the last callsign so it is not resent.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text

Namespace AlleRel.Net
Public Class MorseRunner
    ''' <summary>
    ''' Command numbers understood by the target window. The ones used with SendStringData travel as
    ''' COPYDATASTRUCT.dwData, not as message numbers, and the QRN to LIDS values travel as the
    ''' wParam of WM_SETBC.
    ''' </summary>
    Private WM_STOP As UInt32 = &H8002
    Private WM_CQWW As UInt32 = &H8003
    Private WM_CQWPX As UInt32 = &H8004
    Private WM_SETMYCALL As UInt32 = &H8005
    Private WM_SETMYZONE As UInt32 = &H8006
    Private WM_SETCALL As UInt32 = &H8007
    Private WM_SETRST As UInt32 = &H8008
    Private WM_SETNR As UInt32 = &H8009
    Private WM_SETCWSPEED As UInt32 = &H800A
    Private WM_SETAUDIO As UInt32 = &H800B
    Private WM_GETTXSTATUS As UInt32 = &H800C
    Private WM_SETMSGCQ As UInt32 = &H800D
    Private WM_SETMSGNR As UInt32 = &H800E
    Private WM_SETMSGTU As UInt32 = &H800F
    Private WM_SETACTIVITY As UInt32 = &H8010
    Private WM_SETQRN As UInt32 = &H8011
    Private WM_SETQRM As UInt32 = &H8012
    Private WM_SETQSB As UInt32 = &H8013
    Private WM_SETFLUTTER As UInt32 = &H8014
    Private WM_SETLIDS As UInt32 = &H8015
    Private WM_SETBC As UInt32 = &H8016
    Private WM_RITUP As UInt32 = &H8017
    Private WM_RITDOWN As UInt32 = &H8018
    Private WM_VOLUMEUP As UInt32 = &H8019
    Private WM_VOLUMEDOWN As UInt32 = &H801A
    Private WM_BWUP As UInt32 = &H801B
    Private WM_BWDOWN As UInt32 = &H801C
    Private WM_END As UInt32 = &H801D
    Private WM_SETDURATION As UInt32 = &H801E
    Private WM_PITCHUP As UInt32 = &H8020
    Private WM_PITCHDOWN As UInt32 = &H8021
    Private WM_PITCHSET As UInt32 = &H8022

    ' Copy Data Structure
    Public Const WM_COPYDATA As Integer = &H4A
    ''' <summary>
    ''' Used only as a dwData command code in SetFrequency, not as a message number.
    ''' </summary>
    Public Const WM_SETFREQUENCY As Integer = &H801F

    ' Documented WM_KEY Messages - these are for Virtual Keys
    Private Const WM_KEYDOWN As UInt32 = &H100
    ''' <summary>
    ''' Standard Win32 text messages that GetWindowTextRaw uses to size a buffer and then fill it.
    ''' </summary>
    Private Const WM_GETTEXT As UInt32 = &HD
    Private Const WM_GETTEXTLENGTH As UInt32 = &HE

    ''' <summary>
    ''' Target window handle, where zero means not connected. It is set by the constructor or
    ''' InitializeConnection and cleared by SetEnd, and the command methods skip sending while it is
    ''' zero.
    ''' </summary>
    Private mrHandle As IntPtr
    ''' <summary>
    ''' Chooses which caption InitializeConnection searches for (1 gives the R1 caption, any other
    ''' value the R2 caption) and which slot SetEnd clears.
    ''' </summary>
    Private radioNr As Integer = 0
    ''' <summary>
    ''' Last callsign passed to SetText. It starts empty, so a first call with any non-empty
    ''' callsign sends it.
    ''' </summary>
    Private _lastCall As String = String.Empty
    ''' <summary>
    ''' Audio mode from the last connected SetListenMode call, which MuteListenMode(False) restores.
    ''' It is zero until SetListenMode stores one.
    ''' </summary>
    Private listenMode As Integer
    ''' <summary>
    ''' While False, MuteListenMode does nothing.
    ''' </summary>
    Private _mute As Boolean = False

    ''' <summary>
    ''' Finds a top-level window by exact caption, with any class, and returns zero when none
    ''' matches.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindow", SetLastError:=True)>
    Private Shared Function FindWindowByCaption(ByVal ZeroOnly As IntPtr, ByVal lpWindowName As String) As IntPtr
    End Function

    ''' <summary>
    ''' PostMessage queues the message and returns at once, whereas SendMessage waits until the
    ''' target has handled it.
    ''' </summary>
    <DllImport("User32.Dll", EntryPoint:="PostMessageA")>
    Private Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal msg As UInt32, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Overload for WM_COPYDATA. The struct is passed by reference, so the target receives a
    ''' pointer to it, with lpData converted to an ANSI string.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="SendMessage")>
    Public Shared Function SendMessage(ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByRef lParam As COPYDATASTRUCT) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As String) As Integer
    End Function

    ''' <summary>
    ''' Overload for WM_GETTEXT, where the target window writes its text into the StringBuilder.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, <Out()> ByVal lParam As StringBuilder) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="GetClassName", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GetClassName(ByVal hWnd As IntPtr, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer
    End Function

    ''' <summary>
    ''' With a parent handle, returns the next direct child after hwndChildAfter, or zero when no
    ''' more remain.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindowEx")>
    Public Shared Function FindWindowEx(ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    End Function

    ''' <summary>
    ''' A zero mainWindow leaves the object unconnected until InitializeConnection finds the window.
    ''' </summary>
    Public Sub New(ByVal RadioNumber As Integer, ByVal mainWindow As IntPtr)
        radioNr = RadioNumber
        mrHandle = mainWindow
    End Sub

    ''' <summary>
    ''' Reports only whether a handle is held and does not check that the window still exists.
    ''' </summary>
    Public Function CheckConnection() As Boolean
        If mrHandle = IntPtr.Zero Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Searches by caption only when no handle is held, making up to 20 attempts. An existing
    ''' handle counts as success without any search. Returns whether a handle is now held.
    ''' </summary>
    Public Function InitializeConnection() As Boolean
        Dim retries As Integer = 20
        If mrHandle = IntPtr.Zero Then
            Do While mrHandle = IntPtr.Zero AndAlso retries > 0
                If mrHandle = IntPtr.Zero Then
                    CW.sSleep(500)
                End If
                If radioNr = 1 Then
                    mrHandle = FindWindowByCaption(IntPtr.Zero, "Morse Runner:  R1")
                Else
                    mrHandle = FindWindowByCaption(IntPtr.Zero, "Morse Runner:  R2")
                End If
                retries -= 1
            Loop
        End If
        If mrHandle = IntPtr.Zero Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Property Mute As Boolean
        Get
            Return _mute
        End Get
        Set(ByVal value As Boolean)
            _mute = value
        End Set
    End Property

    ''' <summary>
    ''' Posts WM_KEYDOWN with the key code as wParam and zero lParam. Because the message is posted,
    ''' this returns before the window has processed the key.
    ''' </summary>
    Public Sub SendKeyDown(ByVal desiredKey As Keys)
        If Not mrHandle = IntPtr.Zero Then
            If desiredKey = Keys.Up OrElse desiredKey = Keys.Down Then
                PostMessage(mrHandle, WM_KEYDOWN, CInt(desiredKey), 0)
            Else
                PostMessage(mrHandle, WM_KEYDOWN, CInt(desiredKey), 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the callsign only when it differs from the previous one, while RST and number are sent
    ''' on every call. Two calls with the same callsign send it once and send RST and number twice.
    ''' </summary>
    Public Sub SetText(ByVal callsign As String, ByVal rst As String, ByVal number As String)
        If _lastCall <> callsign Then
            SendStringData(mrHandle, WM_SETCALL, callsign)
        End If
        ' Updated even when nothing was sent, including while the handle is zero, so a callsign
        ' given while disconnected is not sent later unless it changes.
        _lastCall = callsign
        SendStringData(mrHandle, WM_SETRST, rst)
        SendStringData(mrHandle, WM_SETNR, number)
    End Sub

    Public Sub SetMyCallsign(ByVal callsign As String)
        SendStringData(mrHandle, WM_SETMYCALL, callsign)
    End Sub

    Public Sub SetMyCQZone(ByVal cqzone As String)
        SendStringData(mrHandle, WM_SETMYZONE, cqzone)
    End Sub

    Public Sub SetMSGCQ(ByVal cqMsg As String)
        SendStringData(mrHandle, WM_SETMSGCQ, cqMsg)
    End Sub

    Public Sub SetMSGNR(ByVal nrMsg As String)
        SendStringData(mrHandle, WM_SETMSGNR, nrMsg)
    End Sub

    Public Sub SetMSGTU(ByVal tuMsg As String)
        SendStringData(mrHandle, WM_SETMSGTU, tuMsg)
    End Sub

    Public Sub SetCWSpeed(ByVal newSpeed As String)
        SendStringData(mrHandle, WM_SETCWSPEED, newSpeed)
    End Sub

    ''' <summary>
    ''' Formatted with one decimal and a period separator whatever the user's culture, so 3531 is
    ''' sent as "3531.0".
    ''' </summary>
    Public Sub SetFrequency(ByVal newFrequency As Double)
        SendStringData(mrHandle, WM_SETFREQUENCY, newFrequency.ToString("0.0", CultureInfo.GetCultureInfo("en-US")))
    End Sub

    ''' <summary>
    ''' Stores the mode only when connected, then sends it as the lParam of WM_SETAUDIO.
    ''' </summary>
    Public Sub SetListenMode(ByVal mrListenMode As Integer)
        CW.sSleep(50)
        If Not mrHandle = IntPtr.Zero Then
            listenMode = mrListenMode
            SendMessage(mrHandle, WM_SETAUDIO, IntPtr.Zero, CType(mrListenMode, IntPtr))
        End If
    End Sub

    ''' <summary>
    ''' Acts only when connected and Mute is True. True sends audio value 3, and False resends the
    ''' mode saved by SetListenMode.
    ''' </summary>
    Public Sub MuteListenMode(ByVal yes As Boolean)
        If Not mrHandle = IntPtr.Zero AndAlso Mute Then
            If yes Then
                SendMessage(mrHandle, WM_SETAUDIO, IntPtr.Zero, CType(3, IntPtr))
                CW.sSleep(100)
            Else
                CW.sSleep(100)
                SendMessage(mrHandle, WM_SETAUDIO, IntPtr.Zero, CType(listenMode, IntPtr))
            End If
        End If
    End Sub

    Public Sub SetRITUP()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_RITUP, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Sub SetRITDOWN()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_RITDOWN, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' Walks the direct children of hParent one by one, passing the previous child back to
    ''' FindWindowEx. Stops at the first zero result or after maxCount handles, so a maxCount of
    ''' zero or less returns an empty list.
    ''' </summary>
    Private Function GetAllChildrenWindowHandles(ByVal hParent As IntPtr, ByVal maxCount As Integer) As List(Of IntPtr)
        Dim [handles] As New List(Of IntPtr)
        Dim ct As Integer = 0
        Dim prevChild As IntPtr = IntPtr.Zero
        Dim currChild As IntPtr = IntPtr.Zero
        Do While ct < maxCount
            currChild = FindWindowEx(hParent, prevChild, Nothing, Nothing)
            If currChild = IntPtr.Zero Then
                Exit Do
            End If
            [handles].Add(currChild)
            prevChild = currChild
            ct += 1
        Loop
        Return [handles]
    End Function

    ''' <summary>
    ''' Asks for the text length first and allocates one extra slot for the terminating null. The
    ''' buffer capacity is passed as wParam so the window writes no more than that, and a window
    ''' with no text yields an empty string.
    ''' </summary>
    Public Function GetWindowTextRaw(ByVal hwnd As IntPtr) As String
        Dim length As Integer = SendMessage(hwnd, WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero)
        Dim sb As New StringBuilder(length + 1)
        SendMessage(hwnd, WM_GETTEXT, CType(sb.Capacity, IntPtr), sb)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns True only when the window replies exactly 1 to WM_GETTXSTATUS. Any other reply, or
    ''' having no handle, gives False.
    ''' </summary>
    Public Function CheckTXStatus() As Boolean
        If mrHandle = IntPtr.Zero Then
            Return False
        Else
            Return SendMessage(mrHandle, WM_GETTXSTATUS, IntPtr.Zero, IntPtr.Zero) = 1
        End If
    End Function

    ''' <summary>
    ''' SendMessage is synchronous, so the start request has been handled by the window before the
    ''' call returns.
    ''' </summary>
    Public Sub StartCQWW()
        If mrHandle <> IntPtr.Zero Then
            SendMessage(mrHandle, WM_CQWW, IntPtr.Zero, IntPtr.Zero)
        End If
        CW.sSleep(500)
    End Sub

    Public Sub StopContest()
        If mrHandle <> IntPtr.Zero Then
            SendMessage(mrHandle, WM_STOP, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Sub StartCQWPX()
        If mrHandle <> IntPtr.Zero Then
            SendMessage(mrHandle, WM_CQWPX, IntPtr.Zero, IntPtr.Zero)
        End If
        CW.sSleep(500)
    End Sub

    ''' <summary>
    ''' Packs msg into a COPYDATASTRUCT whose dwData carries the command number given as wParam,
    ''' then sends it as WM_COPYDATA so the target can tell fields apart by dwData. Does nothing for
    ''' a zero handle, and the string setters rely on this check.
    ''' </summary>
    Public Sub SendStringData(ByVal hWnd As IntPtr, ByVal wParam As UInt32, ByVal msg As String)
        If Not hWnd = IntPtr.Zero Then
            ' cbData counts the bytes of msg in Encoding.Default plus one for the null terminator
            ' that LPStr marshalling appends, so "599" gives 3 + 1 = 4.
            Dim byteCount As Integer = Encoding.Default.GetBytes(msg).Length
            Dim cds As COPYDATASTRUCT
            cds.dwData = CType(wParam, IntPtr)
            cds.lpData = msg
            cds.cbData = byteCount + 1
            SendMessage(CInt(hWnd), WM_COPYDATA, 0, cds)
        End If
    End Sub

    ''' <summary>
    ''' Each recognised name maps to its own sub-command number, sent as the wParam of WM_SETBC with
    ''' lParam 1 for on and 0 for off. Any other name sends nothing.
    ''' </summary>
    Public Sub SetBandConditions(ByVal bcType As String, ByVal bcValue As Boolean)
        If Not mrHandle = IntPtr.Zero Then
            Dim bcInt As Integer = If(bcValue, 1, 0)
            Select Case bcType
                Case "QRM"
                    SendMessage(mrHandle, WM_SETBC, CType(WM_SETQRM, IntPtr), CType(bcInt, IntPtr))
                Case "QRN"
                    SendMessage(mrHandle, WM_SETBC, CType(WM_SETQRN, IntPtr), CType(bcInt, IntPtr))
                Case "QSB"
                    SendMessage(mrHandle, WM_SETBC, CType(WM_SETQSB, IntPtr), CType(bcInt, IntPtr))
                Case "FLUTTER"
                    SendMessage(mrHandle, WM_SETBC, CType(WM_SETFLUTTER, IntPtr), CType(bcInt, IntPtr))
                Case "LIDS"
                    SendMessage(mrHandle, WM_SETBC, CType(WM_SETLIDS, IntPtr), CType(bcInt, IntPtr))
            End Select
        End If
    End Sub

    Public Sub SetContestActivity(ByVal newActivity As Integer)
        SendStringData(mrHandle, WM_SETACTIVITY, newActivity.ToString())
    End Sub

    Public Sub SetDuration(ByVal newDuration As Integer)
        SendStringData(mrHandle, WM_SETDURATION, newDuration.ToString())
    End Sub

    Public Sub SetVolumeUp()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_VOLUMEUP, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Sub SetVolumeDown()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_VOLUMEDOWN, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Sub SetBWUp()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_BWUP, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Sub SetBWDown()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_BWDOWN, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Sub SetPitchUp()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_PITCHUP, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Sub SetPitchDown()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_PITCHDOWN, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Sub SetPitch(ByVal newPitch As String)
        If Not mrHandle = IntPtr.Zero Then
            SendStringData(mrHandle, WM_PITCHSET, newPitch.ToString())
        End If
    End Sub

    ''' <summary>
    ''' After telling the window to end, clears the handle and this radio's entry in
    ''' AlleRelCommon.morseRunnerProcess. Later commands are then dropped until InitializeConnection
    ''' finds a window again.
    ''' </summary>
    Public Sub SetEnd()
        If Not mrHandle = IntPtr.Zero Then
            SendMessage(mrHandle, WM_END, IntPtr.Zero, IntPtr.Zero)
            mrHandle = IntPtr.Zero
            AlleRelCommon.morseRunnerProcess(radioNr) = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the Win32 COPYDATASTRUCT layout of a pointer-sized tag, a byte count and a data
    ''' pointer, with the data marshalled here as an ANSI string.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Public dwData As IntPtr
        Public cbData As Integer
        <MarshalAs(UnmanagedType.LPStr)>
        Public lpData As String
    End Structure

End Class
End Namespace
