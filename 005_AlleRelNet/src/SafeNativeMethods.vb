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

    <DllImport("user32.dll")>
    Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As SHOW_WINDOW) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As <MarshalAs(UnmanagedType.Bool)> Boolean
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

    <DllImport("winmm.dll")>
    Public Shared Function waveOutGetNumDevs() As UInteger
    End Function

    <DllImport("winmm.dll")>
    Public Shared Function waveInGetNumDevs() As UInteger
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
