Imports System.Runtime.InteropServices
Imports System.Text

Namespace AlleRel.Net
''' <summary>
''' The Windows functions the logger calls to place and close other programs' windows, read the
''' keyboard and count sound devices, and the interface of the CW reader's exchange DLL. Where the
''' system has no such function (no user32, kernel32 or winmm), the calls marked so below do the same
''' work in managed code; the others throw DllNotFoundException or EntryPointNotFoundException, which
''' their callers catch.
''' </summary>
Friend NotInheritable Class SafeNativeMethods

    Private Sub New()
    End Sub

    Public Const WM_SETREDRAW As UInteger = &HBUI

    Public Enum SHOW_WINDOW As Integer
        SW_MINIMIZE = 6
        SW_RESTORE = 9
    End Enum

    <StructLayout(LayoutKind.Sequential)>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure WINDOWPLACEMENT
        Public Length As Integer
        Public flags As Integer
        Public showCmd As Integer
        Public ptMinPosition As POINTAPI
        Public ptMaxPosition As POINTAPI
        Public rcNormalPosition As RECT
    End Structure

    Public Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean

#Region "user32"

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="ShowWindow")>
    Private Shared Function NativeShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As SHOW_WINDOW) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    ''' <summary>Minimizes or restores a window; does nothing where the system has no such call.</summary>
    Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As SHOW_WINDOW) As Boolean
        Try
            Return NativeShowWindow(hWnd, nCmdShow)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            Return False
        End Try
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowRect")>
    Private Shared Function NativeGetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    ''' <summary>
    ''' The window's rectangle on the screen; without user32, this program's window from the
    ''' framework and another program's window (an X window id) from the X display.
    ''' </summary>
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
        Try
            Return NativeGetWindowRect(hWnd, lpRect)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            Dim c As Control = Control.FromHandle(hWnd)
            Dim r As Rectangle
            If c IsNot Nothing Then
                r = If(c.Parent Is Nothing, c.Bounds, c.Parent.RectangleToScreen(c.Bounds))
            ElseIf Not XWindowRect(hWnd, r) Then
                Return False
            End If
            lpRect = New RECT With {.Left = r.Left, .Top = r.Top, .Right = r.Right, .Bottom = r.Bottom}
            Return True
        End Try
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetWindow(ByVal hWnd As IntPtr, ByVal uCmd As UInteger) As IntPtr
    End Function

    ''' <summary>
    ''' SetWindowLongPtr where Windows has it (64-bit), else SetWindowLong.
    ''' </summary>
    Public Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As IntPtr) As IntPtr
        If IntPtr.Size = 8 Then Return SetWindowLongPtr64(hWnd, nIndex, dwNewLong)
        Return New IntPtr(SetWindowLong32(hWnd, nIndex, dwNewLong.ToInt32()))
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowLong")>
    Private Shared Function SetWindowLong32(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowLongPtr")>
    Private Shared Function SetWindowLongPtr64(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function SetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    ''' <summary>
    ''' Nonzero when the handle is a window.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Shared Function IsWindow(ByVal hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Public Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function CallWindowProc(ByVal lpPrevWndFunc As IntPtr, ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Public Shared Function EnumWindows(ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function GetWindowText(ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function GetWindowTextLength(ByVal hWnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The title of a top-level window.
    ''' </summary>
    Public Shared Function WindowTitle(ByVal hWnd As IntPtr) As String
        Dim length As Integer = GetWindowTextLength(hWnd)
        If length <= 0 Then Return ""
        Dim sb As New StringBuilder(length + 1)
        GetWindowText(hWnd, sb, sb.Capacity)
        Return sb.ToString()
    End Function

    <DllImport("user32.dll", EntryPoint:="GetForegroundWindow")>
    Private Shared Function NativeGetForegroundWindow() As IntPtr
    End Function

    ''' <summary>
    ''' The window that has the keyboard; without user32, this program's active form (or zero).
    ''' </summary>
    Public Shared Function GetForegroundWindow() As IntPtr
        Try
            Return NativeGetForegroundWindow()
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            Dim f As Form = Form.ActiveForm
            Return If(f Is Nothing, IntPtr.Zero, f.Handle)
        End Try
    End Function

    <DllImport("user32.dll", EntryPoint:="GetKeyboardState")>
    Private Shared Function NativeGetKeyboardState(ByVal lpKeyState As Byte()) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    ''' <summary>
    ''' Fills 256 key states (high bit set = key down). Without user32 the modifier keys are read
    ''' from the framework, left and right alike.
    ''' </summary>
    Public Shared Function GetKeyboardState(ByVal lpKeyState As Byte()) As Boolean
        Try
            Return NativeGetKeyboardState(lpKeyState)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            Array.Clear(lpKeyState, 0, lpKeyState.Length)
            Dim modifiers As Keys = Control.ModifierKeys
            If (modifiers And Keys.Shift) = Keys.Shift Then SetDown(lpKeyState, Keys.ShiftKey, Keys.LShiftKey, Keys.RShiftKey)
            If (modifiers And Keys.Control) = Keys.Control Then SetDown(lpKeyState, Keys.ControlKey, Keys.LControlKey, Keys.RControlKey)
            If (modifiers And Keys.Alt) = Keys.Alt Then SetDown(lpKeyState, Keys.Menu, Keys.LMenu, Keys.RMenu)
            Return True
        End Try
    End Function

    Private Shared Sub SetDown(ByVal lpKeyState As Byte(), ParamArray keyCodes() As Keys)
        For Each k As Keys In keyCodes
            If CInt(k) < lpKeyState.Length Then lpKeyState(CInt(k)) = &H80
        Next
    End Sub

#End Region

    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
    Public Shared Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As String) As Integer
    End Function

#Region "kernel32"

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function GetModuleHandle(ByVal lpModuleName As String) As IntPtr
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi)>
    Public Shared Function GetProcAddress(ByVal hModule As IntPtr, ByVal procName As String) As IntPtr
    End Function

    ''' <summary>
    ''' The current UTC date and time in fields (managed, so it works on every system).
    ''' </summary>
    Public Shared Sub GetSystemTime(ByRef lpSystemTime As SYSTEMTIME)
        Dim now As Date = DateTime.UtcNow
        lpSystemTime.wYear = CShort(now.Year)
        lpSystemTime.wMonth = CShort(now.Month)
        lpSystemTime.wDayOfWeek = CShort(now.DayOfWeek)
        lpSystemTime.wDay = CShort(now.Day)
        lpSystemTime.wHour = CShort(now.Hour)
        lpSystemTime.wMinute = CShort(now.Minute)
        lpSystemTime.wSecond = CShort(now.Second)
        lpSystemTime.wMilliseconds = CShort(now.Millisecond)
    End Sub

    Private Const ES_CONTINUOUS As UInteger = &H80000000UI
    Private Const ES_SYSTEM_REQUIRED As UInteger = &H1UI

    <DllImport("kernel32.dll")>
    Private Shared Function SetThreadExecutionState(ByVal esFlags As UInteger) As UInteger
    End Function

    ''' <summary>
    ''' Keeps Windows from going to sleep while the logger runs; nothing to do elsewhere.
    ''' </summary>
    Public Shared Sub PreventShutdown()
        Try
            SetThreadExecutionState(ES_CONTINUOUS Or ES_SYSTEM_REQUIRED)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
        End Try
    End Sub

#End Region

#Region "winmm"

    <DllImport("winmm.dll", EntryPoint:="waveOutGetNumDevs")>
    Private Shared Function NativeWaveOutGetNumDevs() As UInteger
    End Function

    <DllImport("winmm.dll", EntryPoint:="waveInGetNumDevs")>
    Private Shared Function NativeWaveInGetNumDevs() As UInteger
    End Function

    ''' <summary>The number of sound output devices; none where the system has no winmm.</summary>
    Public Shared Function waveOutGetNumDevs() As UInteger
        Try
            Return NativeWaveOutGetNumDevs()
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Return 0
        End Try
    End Function

    ''' <summary>The number of sound input devices; none where the system has no winmm.</summary>
    Public Shared Function waveInGetNumDevs() As UInteger
        Try
            Return NativeWaveInGetNumDevs()
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Return 0
        End Try
    End Function

#End Region

#Region "libX11"

    <DllImport("libX11")>
    Private Shared Function XOpenDisplay(ByVal displayName As IntPtr) As IntPtr
    End Function

    <DllImport("libX11")>
    Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function

    <DllImport("libX11")>
    Private Shared Function XDefaultRootWindow(ByVal display As IntPtr) As IntPtr
    End Function

    <DllImport("libX11")>
    Private Shared Function XQueryTree(ByVal display As IntPtr, ByVal w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As UInteger) As Integer
    End Function

    <DllImport("libX11")>
    Private Shared Function XFetchName(ByVal display As IntPtr, ByVal w As IntPtr, ByRef name As IntPtr) As Integer
    End Function

    <DllImport("libX11")>
    Private Shared Function XFree(ByVal data As IntPtr) As Integer
    End Function

    <DllImport("libX11")>
    Private Shared Function XGetGeometry(ByVal display As IntPtr, ByVal w As IntPtr, ByRef root As IntPtr, ByRef x As Integer, ByRef y As Integer, ByRef width As UInteger, ByRef height As UInteger, ByRef border As UInteger, ByRef depth As UInteger) As Integer
    End Function

    <DllImport("libX11")>
    Private Shared Function XTranslateCoordinates(ByVal display As IntPtr, ByVal source As IntPtr, ByVal dest As IntPtr, ByVal sourceX As Integer, ByVal sourceY As Integer, ByRef destX As Integer, ByRef destY As Integer, ByRef child As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' An X window's rectangle on the screen; False without an X display or such a window.
    ''' </summary>
    Private Shared Function XWindowRect(ByVal w As IntPtr, ByRef r As Rectangle) As Boolean
        Dim display As IntPtr
        Try
            display = XOpenDisplay(IntPtr.Zero)
        Catch ex As DllNotFoundException
            Return False
        End Try
        If display = IntPtr.Zero Then Return False
        Try
            Dim root, child As IntPtr
            Dim x, y, screenX, screenY As Integer
            Dim width, height, border, depth As UInteger
            If XGetGeometry(display, w, root, x, y, width, height, border, depth) = 0 Then Return False
            XTranslateCoordinates(display, w, root, 0, 0, screenX, screenY, child)
            r = New Rectangle(screenX, screenY, CInt(width), CInt(height))
            Return True
        Finally
            XCloseDisplay(display)
        End Try
    End Function

    ''' <summary>
    ''' Where there is no EnumWindows, the X display's top-level windows (those of other programs
    ''' too, and the ones a window manager frames): the first whose title the match accepts, or
    ''' IntPtr.Zero; also Zero without an X display.
    ''' </summary>
    Public Shared Function XTopLevelWindow(ByVal match As Func(Of String, Boolean)) As IntPtr
        Dim display As IntPtr
        Try
            display = XOpenDisplay(IntPtr.Zero)
        Catch ex As DllNotFoundException
            Return IntPtr.Zero
        End Try
        If display = IntPtr.Zero Then Return IntPtr.Zero
        Try
            Return XChildWindow(display, XDefaultRootWindow(display), match, 2)
        Finally
            XCloseDisplay(display)
        End Try
    End Function

    Private Shared Function XChildWindow(ByVal display As IntPtr, ByVal parentWindow As IntPtr, ByVal match As Func(Of String, Boolean), ByVal depth As Integer) As IntPtr
        Dim root, parent, children As IntPtr
        Dim count As UInteger
        If depth = 0 OrElse XQueryTree(display, parentWindow, root, parent, children, count) = 0 Then Return IntPtr.Zero
        Try
            For i As Integer = 0 To CInt(count) - 1
                Dim w As IntPtr = Marshal.ReadIntPtr(children, i * IntPtr.Size)
                Dim name As IntPtr
                If XFetchName(display, w, name) <> 0 AndAlso name <> IntPtr.Zero Then
                    Dim title As String = Marshal.PtrToStringAnsi(name)
                    XFree(name)
                    If match(title) Then Return w
                End If
                Dim framed As IntPtr = XChildWindow(display, w, match, depth - 1)
                If framed <> IntPtr.Zero Then Return framed
            Next
        Finally
            If children <> IntPtr.Zero Then XFree(children)
        End Try
        Return IntPtr.Zero
    End Function

#End Region

#Region "CW reader exchange DLL"

    ''' <summary>
    ''' Connects to the CW reader of window 1 or 2; 0 when it fails.
    ''' </summary>
    <DllImport("DxsoftExchange.dll")>
    Public Shared Function DxsoftExchangeInit(ByVal channel As Integer) As Integer
    End Function

    ''' <summary>
    ''' The next decoded character of the channel, 0 when there is none.
    ''' </summary>
    <DllImport("DxsoftExchange.dll")>
    Public Shared Function DxsoftGetSymFromRxBufferEx(ByVal channel As Integer) As Integer
    End Function

#End Region

End Class
End Namespace
