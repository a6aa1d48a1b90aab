Imports System.Numerics
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Global.CYRETECExtIOInterface

    ''' <summary>
    ''' Loads an ExtIO receiver plug-in library and drives it: InitHW, OpenHW, StartHW, StopHW,
    ''' CloseHW, SetHWLO, GetHWLO, GetHWSR, SetCallback, ShowGUI and HideGUI are looked up by name
    ''' (LoadLibrary on Windows, dlopen elsewhere). Each block the plug-in hands to its callback is
    ''' raised as SamplesAvailable on the plug-in's own thread, Real = Q and Imaginary = I, as the
    ''' native devices deliver them. The plug-in's "long" is 32 bits.
    ''' </summary>
    Public Class ExtIO

        Public Event SamplesAvailable(sender As Object, ByRef data() As Complex, len As Integer, RadioNr As Integer)

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)>
        Private Delegate Function InitHWFn(name As StringBuilder, model As StringBuilder, ByRef type As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
        <UnmanagedFunctionPointer(CallingConvention.StdCall)>
        Private Delegate Function BoolFn() As <MarshalAs(UnmanagedType.I1)> Boolean
        <UnmanagedFunctionPointer(CallingConvention.StdCall)>
        Private Delegate Function IntFn() As Integer
        <UnmanagedFunctionPointer(CallingConvention.StdCall)>
        Private Delegate Function IntIntFn(value As Integer) As Integer
        <UnmanagedFunctionPointer(CallingConvention.StdCall)>
        Private Delegate Sub VoidFn()
        <UnmanagedFunctionPointer(CallingConvention.StdCall)>
        Private Delegate Function ExtIOCallback(cnt As Integer, status As Integer, IQoffs As Single, IQdata As IntPtr) As Integer
        <UnmanagedFunctionPointer(CallingConvention.StdCall)>
        Private Delegate Sub SetCallbackFn(callback As ExtIOCallback)

        <DllImport("libdl.so.2")>
        Private Shared Function dlopen(fileName As String, flags As Integer) As IntPtr
        End Function
        <DllImport("libdl.so.2")>
        Private Shared Function dlsym(handle As IntPtr, name As String) As IntPtr
        End Function
        <DllImport("libdl.so.2")>
        Private Shared Function dlerror() As IntPtr
        End Function
        <DllImport("kernel32", CharSet:=CharSet.Ansi, SetLastError:=True)>
        Private Shared Function LoadLibrary(fileName As String) As IntPtr
        End Function
        <DllImport("kernel32", CharSet:=CharSet.Ansi)>
        Private Shared Function GetProcAddress(handle As IntPtr, name As String) As IntPtr
        End Function

        Private hLib As IntPtr = IntPtr.Zero
        Private _OpenHW As BoolFn
        Private _StartHW, _SetHWLO As IntIntFn
        Private _GetHWLO, _GetHWSR As IntFn
        Private _StopHW, _CloseHW, _ShowGUI, _HideGUI As VoidFn
        ''' <summary>
        ''' Held in a field so the delegate stays alive while the plug-in keeps its pointer.
        ''' </summary>
        Private _Callback As ExtIOCallback
        ''' <summary>
        ''' The sample format InitHW reports: 3 = 16-bit, 6 = 32-bit integer, 7 = 32-bit float pairs.
        ''' </summary>
        Private SampleType As Integer = 3

        Public ReadOnly Property IsHardwareOpen As Boolean = False
        Public ReadOnly Property IsHardwareStarted As Boolean = False
        ''' <summary>
        ''' While set, blocks from the plug-in are dropped.
        ''' </summary>
        Public Property IsSamplingSuspended As Boolean = False
        Public Property IsShutdownInProgress As Boolean = False

        Private Shared ReadOnly IsUnix As Boolean = Environment.OSVersion.Platform = PlatformID.Unix OrElse Environment.OSVersion.Platform = PlatformID.MacOSX

        ''' <summary>
        ''' Loads the plug-in, hands it the callback and calls InitHW. Backslashes in the path are
        ''' taken as folder separators on Unix, so ".\ExtIO_x.dll" names a file in the current folder.
        ''' </summary>
        Public Sub UseLibrary(fileName As String)
            If IsUnix Then
                hLib = dlopen(fileName.Replace("\"c, "/"c), 2)  ' RTLD_NOW
                If hLib = IntPtr.Zero Then Throw New DllNotFoundException("Unable to load " & fileName & ": " & Marshal.PtrToStringAnsi(dlerror()))
            Else
                hLib = LoadLibrary(fileName)
                If hLib = IntPtr.Zero Then Throw New DllNotFoundException("Unable to load " & fileName & ": error " & Marshal.GetLastWin32Error())
            End If
            Dim InitHW As InitHWFn = GetFunction(Of InitHWFn)("InitHW", True)
            Dim SetCallback As SetCallbackFn = GetFunction(Of SetCallbackFn)("SetCallback", True)
            _OpenHW = GetFunction(Of BoolFn)("OpenHW", True)
            _StartHW = GetFunction(Of IntIntFn)("StartHW", True)
            _StopHW = GetFunction(Of VoidFn)("StopHW", True)
            _CloseHW = GetFunction(Of VoidFn)("CloseHW", True)
            _SetHWLO = GetFunction(Of IntIntFn)("SetHWLO", True)
            _GetHWLO = GetFunction(Of IntFn)("GetHWLO", True)
            _GetHWSR = GetFunction(Of IntFn)("GetHWSR", False)
            _ShowGUI = GetFunction(Of VoidFn)("ShowGUI", False)
            _HideGUI = GetFunction(Of VoidFn)("HideGUI", False)

            Dim name As New StringBuilder(256)
            Dim model As New StringBuilder(256)
            If Not InitHW(name, model, SampleType) Then Throw New ApplicationException("InitHW failed in " & fileName)
            _Callback = AddressOf OnSamples
            SetCallback(_Callback)
        End Sub

        Private Function GetFunction(Of T As Class)(name As String, required As Boolean) As T
            Dim p As IntPtr = If(IsUnix, dlsym(hLib, name), GetProcAddress(hLib, name))
            If p = IntPtr.Zero Then
                If required Then Throw New EntryPointNotFoundException(name & " is not exported by the ExtIO library")
                Return Nothing
            End If
            Return CType(CObj(Marshal.GetDelegateForFunctionPointer(p, GetType(T))), T)
        End Function

        ''' <summary>
        ''' Returns 1 when the plug-in opened its hardware, 0 when it failed or no library is loaded.
        ''' </summary>
        Public Function OpenHW() As Integer
            If _OpenHW Is Nothing Then Return 0
            _IsHardwareOpen = _OpenHW()
            Return If(_IsHardwareOpen, 1, 0)
        End Function

        ''' <summary>
        ''' Starts streaming at freq Hz. A negative answer from the plug-in throws with that number.
        ''' </summary>
        Public Sub StartHW(freq As Integer)
            Dim blockSize As Integer = _StartHW(freq)
            If blockSize < 0 Then Throw New ApplicationException("StartHW returned " & blockSize)
            _IsHardwareStarted = True
        End Sub

        Public Sub StopHW()
            If Not IsHardwareStarted Then Exit Sub
            _StopHW()
            _IsHardwareStarted = False
        End Sub

        Public Sub CloseHW()
            StopHW()
            If Not IsHardwareOpen Then Exit Sub
            _CloseHW()
            _IsHardwareOpen = False
        End Sub

        Public Sub ShowGUI()
            If _ShowGUI IsNot Nothing Then _ShowGUI()
        End Sub

        Public Sub HideGUI()
            If _HideGUI IsNot Nothing Then _HideGUI()
        End Sub

        Public Function GetHWLO() As Integer
            If _GetHWLO Is Nothing Then Return 0
            Return _GetHWLO()
        End Function

        Public Sub SetHWLO(freq As Integer)
            If _SetHWLO IsNot Nothing Then _SetHWLO(freq)
        End Sub

        Public Function GetHWSR() As Integer
            If _GetHWSR Is Nothing Then Return 0
            Return _GetHWSR()
        End Function

        ''' <summary>
        ''' The plug-in's callback. A negative or zero count is a status message and carries no data.
        ''' </summary>
        Private Function OnSamples(cnt As Integer, status As Integer, IQoffs As Single, IQdata As IntPtr) As Integer
            Try
                If cnt <= 0 OrElse IQdata = IntPtr.Zero OrElse IsSamplingSuspended OrElse IsShutdownInProgress Then Return 0
                Dim data(cnt - 1) As Complex
                Select Case SampleType
                    Case 3
                        Dim raw(cnt * 2 - 1) As Short
                        Marshal.Copy(IQdata, raw, 0, raw.Length)
                        For i As Integer = 0 To cnt - 1
                            data(i) = New Complex(raw(2 * i + 1) / 32768.0, raw(2 * i) / 32768.0)
                        Next
                    Case 6
                        Dim raw(cnt * 2 - 1) As Integer
                        Marshal.Copy(IQdata, raw, 0, raw.Length)
                        For i As Integer = 0 To cnt - 1
                            data(i) = New Complex(raw(2 * i + 1) / 2147483648.0, raw(2 * i) / 2147483648.0)
                        Next
                    Case 7
                        Dim raw(cnt * 2 - 1) As Single
                        Marshal.Copy(IQdata, raw, 0, raw.Length)
                        For i As Integer = 0 To cnt - 1
                            data(i) = New Complex(raw(2 * i + 1), raw(2 * i))
                        Next
                    Case Else
                        Return 0
                End Select
                RaiseEvent SamplesAvailable(Me, data, cnt, 0)
            Catch ex As Exception
                ' An exception must not travel back into the plug-in's thread.
            End Try
            Return 0
        End Function
    End Class
End Namespace
