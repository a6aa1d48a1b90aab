' Holds the program's shared state (the rotor manager, main form, colors and settings) and the
' helpers the forms use. Win32 declarations cover window z-order, bringing a window to the front
' and ANSI registry access. SetColors themes a form's top-level controls, giving buttons
' ButtonColor and everything else FormBackColor, and picks black or white text through
' ForeColorFor and Islightcolor. Rotors and MainRotorForm must be assigned before SetFocusMain or
' ShowStatus is called.
Option Explicit On

Imports System.Threading
Imports Microsoft.Win32
Imports NorveNix.SharedLib
Imports System.Drawing

Module RotorModule

    Public INIFileName As String
    ''' <summary>
    ''' Shared by the forms; Setup reads and writes each port's rotor settings through it.
    ''' </summary>
    Public Rotors As RotorManager
    Public UserDir As String
    Public MainRotorForm As RotorForm

    Public Declare Function SetWindowPos Lib "user32" (ByVal Hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Public Const SWP_NOMOVE As Short = 2
    Public Const SWP_NOSIZE As Short = 1
    ''' <summary>
    ''' With both flags set (2 Or 1 = 3), SetWindowPos ignores the X, Y, cx and cy arguments, so
    ''' only the z-order changes.
    ''' </summary>
    Public Const FLAGS As Integer = SWP_NOMOVE Or SWP_NOSIZE
    ''' <summary>
    ''' Special hWndInsertAfter values that put a window above all others or return it among
    ''' non-topmost windows.
    ''' </summary>
    Public Const HWND_TOPMOST As Short = -1
    Public Const HWND_NOTOPMOST As Short = -2
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    Public Const REG_SZ As Integer = 1
    Public Const REG_DWORD As Integer = 4

    ''' <summary>
    ''' Predefined registry root handles, passed as hKey to the Reg* functions below.
    ''' </summary>
    Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Public Const HKEY_USERS As Integer = &H80000003

    Public Const KEY_QUERY_VALUE As Integer = &H1
    Public Const KEY_SET_VALUE As Integer = &H2
    Public Const KEY_ALL_ACCESS As Integer = &H3F

    Public Const ERROR_NONE As Short = 0
    Public Const ERROR_BADDB As Short = 1
    Public Const ERROR_BADKEY As Short = 2
    Public Const ERROR_CANTOPEN As Short = 3
    Public Const ERROR_CANTREAD As Short = 4
    Public Const ERROR_CANTWRITE As Short = 5
    Public Const ERROR_OUTOFMEMORY As Short = 6
    Public Const ERROR_ARENA_TRASHED As Short = 7
    Public Const ERROR_ACCESS_DENIED As Short = 8
    Public Const ERROR_INVALID_PARAMETERS As Short = 87
    Public Const ERROR_NO_MORE_ITEMS As Short = 259

    Public FormBackColor As Color
    Public ButtonColor As Color
    Public ipaddrs() As String

    ''' <summary>
    ''' Values equal the positions in the Setup rotor-type drop-down, so a SelectedIndex doubles as
    ''' a code.
    ''' </summary>
    Public Enum RotorTypeCode As Integer
        NoRotor = 0
        RT21 = 1
        M2Orion = 2
        Prosistel = 3
        Alfaspid = 4
        Yaesu = 5
        RC2800PA = 6
        RotorEZ = 7
        AlfaSpidROT2 = 8
        ProsistelC = 9
        ProsistelD = 10
        RC2800PX = 11
        DCU = 12
    End Enum

    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Public Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, _
        ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    ''' <summary>
    ''' Three bindings of the same RegQueryValueExA entry with different lpData types: a string
    ''' buffer, an Integer for DWORD data, and a plain Integer that lets the caller pass no buffer.
    ''' </summary>
    Public Declare Function RegQueryValueExString Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Public Declare Function RegQueryValueExLong Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer

    Public Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
    ''' <summary>
    ''' Two bindings of RegSetValueExA, one for string data and one for DWORD data; cbData must give
    ''' the byte length of lpValue.
    ''' </summary>
    Public Declare Function RegSetValueExString Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpValue As String, ByVal cbData As Integer) As Integer
    Public Declare Function RegSetValueExLong Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpValue As Integer, ByVal cbData As Integer) As Integer

    Public Const REG_OPTION_NON_VOLATILE As Short = 0
    Public IsAlwaysOnTop As Boolean
    Public [Namespace] As String
    Public PollSeconds As Single
    Public RotorTypeName() As String
    Public RotationLimit As Short
    Public IsMouseDown As Boolean

    Public Function AppVersion() As String
        AppVersion = My.Application.Info.Version.ToString
    End Function

    Public Function AppDescription() As String
        Dim BuildDate As String
        Dim BuildTime As String
        ' The executable's last write time is used as the build date and time that are displayed.
        BuildDate = IO.File.GetLastWriteTime(Application.ExecutablePath).ToShortDateString
        BuildTime = IO.File.GetLastWriteTime(Application.ExecutablePath).ToLongTimeString
        ' The version text comes from SharedLib's AppVersion, not from the AppVersion function
        ' above.
        AppDescription = My.Application.Info.AssemblyName & " - Version " & NorveNix.SharedLib.AppVersion() &
            vbCrLf & "Built: " & BuildDate & " " & BuildTime

    End Function

    Public Sub SetFocusMain()
        Dim i As Integer

        ' A zero handle means there is no window to raise, so the call is skipped; its result is
        ' not checked.
        If Rotors.Hwnd <> 0 Then
            i = SetForegroundWindow(CType(Rotors.Hwnd, IntPtr))
        End If

    End Sub

    Public Sub ShowStatus(ByRef aString As String)
        ' Needs MainRotorForm to be assigned first.
        MainRotorForm._StatusBar1_Panel1.Text = aString
    End Sub

    Public Sub sSleep(ByRef lngMilliSec As Integer)

        ' Blocks the calling thread; on the UI thread the window stops repainting until the sleep
        ' ends.
        Thread.Sleep(lngMilliSec)

    End Sub

    Public Function SetTopMostWindow(ByRef Hwnd As Integer, ByRef Topmost As Boolean) As Integer

        If Topmost = True Then 'Set to TopMost window 
            SetTopMostWindow = SetWindowPos(Hwnd, HWND_TOPMOST, 0, 0, 0, 0, FLAGS)
        Else ' Set to NonTopMost window 
            SetTopMostWindow = SetWindowPos(Hwnd, HWND_NOTOPMOST, 0, 0, 0, 0, FLAGS)
            ' The non-topmost branch returns 0 whatever SetWindowPos reported; only the topmost
            ' branch passes its result back.
            SetTopMostWindow = 0
        End If
    End Function

    Public Sub SetColors(ByVal aForm As Form)
        Dim c As Control
        aForm.BackColor = FormBackColor

        ' Only the form's direct controls are visited; controls inside containers keep their own
        ' colors, while the container itself gets FormBackColor.
        For Each c In aForm.Controls
            Select Case True
                Case TypeOf (c) Is Button
                    c.BackColor = ButtonColor
                    ButtonColor = c.BackColor

                Case c.HasChildren
                    c.BackColor = FormBackColor

                Case Else
                    c.BackColor = FormBackColor

            End Select
            ' Text color follows the back color just set, so buttons and other controls each get a
            ' contrasting text color.
            c.ForeColor = ForeColorFor(c.BackColor)
        Next

    End Sub

    Friend Function ForeColorFor(ByVal aBackcolor As Color) As Color

        If Islightcolor(aBackcolor) Then
            ForeColorFor = Color.FromArgb(0, 0, 0)
        Else
            ForeColorFor = Color.FromArgb(255, 255, 255)
        End If
    End Function

    Friend Function Islightcolor(ByVal aColor As Color) As Boolean

        ' A color counts as light when the channel sum exceeds 384, half of the 765 maximum. For
        ' example, (200, 200, 0) sums to 400 and gets black text, while mid-grey (128, 128, 128)
        ' sums to exactly 384 and gets white.
        Islightcolor = CInt(aColor.R) + CInt(aColor.G) + CInt(aColor.B) > 384
    End Function

End Module
