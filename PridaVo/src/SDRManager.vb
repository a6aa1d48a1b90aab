Imports System.IO
Imports System.Threading

''' <summary>
''' Finds the SDRs (the one named on the command line, else every ExtIO plug-in in the program's
''' folder and every native device attached), opens them, and hands each SpectrumCmd the UDP
''' listener receives to the SDR whose DLL name it carries. The constructor does no I/O: the
''' command line is read after it runs.
''' </summary>
Friend Class SDRManager
    Friend ReadOnly SDRs As New List(Of SDRServer)
    Public WithEvents UDPListener As New UDPHandler
    ''' <summary>
    ''' A fatal error; raised on the thread that created the manager (the window's), after the
    ''' current work there is done.
    ''' </summary>
    Friend Event Shutdown(anStr As String)

    Friend ReadOnly AppFolder As String = Path.GetDirectoryName(GetType(SDRManager).Assembly.Location)
    Private ReadOnly UIContext As SynchronizationContext = SynchronizationContext.Current

    Friend Sub AddAllSDRs()
        If StartDLLName.Length > 0 Then
            SDRs.Add(New SDRServer(FileNameAsStored(StartDLLName)))
            Exit Sub
        End If
        For Each file As String In Directory.GetFiles(AppFolder, "*.dll").OrderBy(Function(f) f)
            Dim name As String = Path.GetFileName(file)
            If name.StartsWith("EXTIO", StringComparison.OrdinalIgnoreCase) AndAlso Not name.Contains("IC7610") Then SDRs.Add(New SDRServer(name))
        Next
        AddNativeSDRs()
    End Sub

    ''' <summary>
    ''' The command line arrives upper-cased: a plug-in's name is given back the spelling of the
    ''' file in the program's folder, which a case-sensitive file system needs.
    ''' </summary>
    Private Function FileNameAsStored(name As String) As String
        Dim bare As String = StripDotBackslash(name)
        For Each file As String In Directory.GetFiles(AppFolder)
            If String.Equals(Path.GetFileName(file), bare, StringComparison.OrdinalIgnoreCase) Then Return Path.GetFileName(file)
        Next
        Return bare
    End Function

    Private Shared Function StripDotBackslash(name As String) As String
        If name.StartsWith(".\") Then Return name.Substring(2)
        Return name
    End Function

    ''' <summary>
    ''' Native devices by their marker and serial number; a library that is not installed adds none.
    ''' </summary>
    Private Sub AddNativeSDRs()
        Try
            Dim count As Integer = AirspyHfApi.airspyhf_list_devices(Nothing, 0)
            If count > 0 Then
                Dim serials(count - 1) As ULong
                count = AirspyHfApi.airspyhf_list_devices(serials, count)
                For i As Integer = 0 To count - 1
                    SDRs.Add(New SDRServer(NativeAirspyHfMarker & "_" & serials(i).ToString("X16")))
                Next
            End If
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
        End Try
        Try
            If SdrplayApi.sdrplay_api_Open() <> 0 Then Exit Sub
            SdrplayApi.sdrplay_api_LockDeviceApi()
            Dim devices(9) As SdrplayApi.SdrplayDeviceT
            Dim numDevs As UInteger = 0
            If SdrplayApi.sdrplay_api_GetDevices(devices, numDevs, 10UI) = 0 Then
                For i As Integer = 0 To CInt(numDevs) - 1
                    Dim serial As String = Text.Encoding.ASCII.GetString(devices(i).SerNo).Split(ChrW(0))(0)
                    Select Case devices(i).hwVer
                        Case SdrplayApi.SDRPLAY_RSP1A_ID, SdrplayApi.SDRPLAY_RSP1B_ID
                            SDRs.Add(New SDRServer(NativeSdrPlayMarker & "_" & serial))
                        Case SdrplayApi.SDRPLAY_RSP1_ID
                            SDRs.Add(New SDRServer(NativeSdrPlayMarkerShortAlt & "_" & serial))
                        Case SdrplayApi.SDRPLAY_RSPduo_ID
                            SDRs.Add(New SDRServer(NativeSdrPlayDuoMarker & "_" & serial))
                    End Select
                Next
            End If
            SdrplayApi.sdrplay_api_UnlockDeviceApi()
            SdrplayApi.sdrplay_api_Close()
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
        End Try
    End Sub

    ''' <summary>
    ''' Starts listening, then loads and opens each SDR (not started). An SDR that fails is logged
    ''' and left closed; when none opens, Shutdown is raised.
    ''' </summary>
    Friend Sub StartAllSDRs()
        UDPListener.Initialize()
        Dim failures As New List(Of String)
        For Each sdr As SDRServer In SDRs
            Try
                sdr.Open(AppFolder)
            Catch ex As Exception
                failures.Add(sdr.DLLFilename & ": " & ex.Message)
                LogError("Logerror.txt", "Unable to open " & sdr.DLLFilename & vbCrLf & ex.ToString)
            End Try
        Next
        If SDRs.Count > 0 AndAlso failures.Count = SDRs.Count Then RaiseShutdown("Unable to open any SDR" & vbCrLf & String.Join(vbCrLf, failures))
    End Sub

    ''' <summary>
    ''' The SDR a command names: DLL names match without regard to case or a leading ".\".
    ''' </summary>
    Friend Function FindSDR(dllName As String) As SDRServer
        Dim bare As String = StripDotBackslash(dllName)
        Return SDRs.FirstOrDefault(Function(s) String.Equals(StripDotBackslash(s.DLLFilename), bare, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Arguments in the listener's delegate order. A command naming no SDR here is ignored; a device
    ''' that fails to start or retune is fatal.
    ''' </summary>
    Private Sub UDPListener_UDPMessage(Freq As Double, FrequencyBins As Integer, RadioNr As Integer, DLLName As String, DisplayBins As Integer, ZoomIn As Boolean, ZoomOut As Boolean, RefLevel As Integer, IPAddr As String, ZoomIndex As Integer) Handles UDPListener.UDPMessage
        Dim sdr As SDRServer = FindSDR(DLLName)
        If sdr Is Nothing Then Exit Sub
        Try
            sdr.SetParms(DLLName, Freq, RadioNr, FrequencyBins, DisplayBins, ZoomIn, ZoomOut, RefLevel, IPAddr, ZoomIndex)
        Catch ex As Exception
            LogError("Logerror.txt", sdr.DLLFilename & vbCrLf & ex.ToString)
            RaiseShutdown(sdr.DLLFilename & ": " & ex.Message)
        End Try
    End Sub

    Private Sub RaiseShutdown(anStr As String)
        If UIContext Is Nothing Then
            RaiseEvent Shutdown(anStr)
        Else
            UIContext.Post(Sub(state) RaiseEvent Shutdown(anStr), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Stops and closes every SDR, then stops listening.
    ''' </summary>
    Friend Sub Close()
        For Each sdr As SDRServer In SDRs
            Try
                sdr.Close()
            Catch ex As Exception
                LogError("Logerror.txt", "Closing " & sdr.DLLFilename & vbCrLf & ex.ToString)
            End Try
        Next
        UDPListener.Close()
    End Sub
End Class
