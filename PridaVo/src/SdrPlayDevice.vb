Imports System.Numerics
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports PridaVo.SdrplayApi

''' <summary>
''' SDR device wrapper for the SDRplay RSP1A / RSP1B, using the SDRplay API in-process.
''' A received file name with the "RSP1" prefix (but not "RSP1A" or "Native_SDRplay_RSP1A")
''' selects the original RSP1 (hwVer = 1) instead.
''' </summary>
Friend Class SdrPlayDevice
    Implements ISdrDevice

    ''' <summary>
    ''' Written to devParams.fsFreq before every start.
    ''' </summary>
    Private Const RawAdcRateHz As Double = 6000000.0

    Private Const EffectiveRateBaseHz As Double = 2000000.0

    Private Const DecimationFactor As Byte = 1
    ''' <summary>
    ''' The rate reported to the logger by GetHWSR.
    ''' </summary>
    Private Const SampleRateHz As Double = EffectiveRateBaseHz

    Private _isHardwareOpen As Boolean = False
    Private _isHardwareStarted As Boolean = False
    Private _isSamplingSuspended As Boolean = False

    '' Unmanaged device handle of the selected device, plus the device / channel
    '' parameter struct pointers cached from sdrplay_api_GetDeviceParams.
    Private _dev As IntPtr = IntPtr.Zero

    Private _selectedDevice As SdrplayApi.SdrplayDeviceT
    Private _deviceParamsPtr As IntPtr = IntPtr.Zero
    Private _devParams As SdrplayApi.SdrplayDevParamsT
    Private _chParams As SdrplayApi.SdrplayRxChannelParamsT
    Private _rxChannelAPtr As IntPtr = IntPtr.Zero
    Private _devParamsPtr As IntPtr = IntPtr.Zero

    '' Last requested frequency in Hz.
    Private _currentFreqHz As Integer = 0

    '' Persisted hardware settings (written by the settings dialog, read in 'UseLibrary').
    Private _gainReductionDb As Integer = DefaultGainReductionDb

    Private _lnaState As Integer = DefaultLnaState
    Private _agcEnabled As Boolean = DefaultAgcEnabled
    Private _settingsPath As String = ""

    '' Set in UseLibrary from the device-type prefix of the received file name.
    '' True when the "RSP1" prefix was chosen, selecting the original RSP1 (hwVer = 1)
    '' instead of the RSP1A default.
    Private _isBareRsp1 As Boolean = False

    '' Protects the SDRplay state that gets modified by Open/Close type calls.
    Private ReadOnly _lock As New Object

    ''' <summary>
    ''' Held in a field so the delegates stay referenced for the life of this object while native
    ''' code still calls them. A local copy could be collected during streaming.
    ''' </summary>
    Private _cbFns As SdrplayApi.SdrplayCallbackFnsT

    ''' <summary>
    ''' Used when no settings file value exists, and as the reset values offered by the settings
    ''' dialog.
    ''' </summary>
    Private Const DefaultGainReductionDb As Integer = 56
    Private Const DefaultLnaState As Integer = 0
    Private Const DefaultAgcEnabled As Boolean = True

    Public Event SamplesAvailable As ISdrDevice.SamplesAvailableEventHandler Implements ISdrDevice.SamplesAvailable

    Public ReadOnly Property IsHardwareOpen() As Boolean Implements ISdrDevice.IsHardwareOpen
        Get
            Return (_isHardwareOpen)
        End Get
    End Property

    Public ReadOnly Property IsHardwareStarted() As Boolean Implements ISdrDevice.IsHardwareStarted
        Get
            Return _isHardwareStarted
        End Get
    End Property

    Public Property IsSamplingSuspended() As Boolean Implements ISdrDevice.IsSamplingSuspended
        Get
            Return _isSamplingSuspended
        End Get
        Set(ByVal value As Boolean)
            _isSamplingSuspended = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the native SDRplay API DLL, then opens the SDRplay API, locks the device API, scans the attached devices, selects one and reads its device/channel parameters.
    ''' </summary>
    ''' <param name="fileName">DDS file name - Native_SDRplay_RSP1A_<serial number></param>
    Public Sub UseLibrary(ByVal fileName As String) Implements ISdrDevice.UseLibrary

        ' Serializes this method with StartHW, StopHW, CloseHW and SetHWLO, which all change the
        ' same SDRplay state.
        SyncLock _lock
            Dim apiOpened As Boolean = False
            Dim deviceSelected As Boolean = False
            '' The "RSP1" prefix (which represents the original RSP1) selects an RSP1
            '' rather than the native RSP1A default. This comparison is case insensitive.
            Dim upperName As String = If(fileName, "").ToUpper()
            ' "RSP1" is itself a prefix of "RSP1A", so both RSP1A prefixes must be excluded before
            ' the bare "RSP1" test. A Nothing file name becomes "" and selects the RSP1A path.
            _isBareRsp1 = Not upperName.StartsWith("Native_SDRplay_RSP1A".ToUpper()) _
                AndAlso Not upperName.StartsWith("RSP1A".ToUpper()) _
                AndAlso upperName.StartsWith("RSP1".ToUpper())
            '' Strip fileName's descriptive prefix down to just the serial number.
            Dim requestedSerial As String = SharedCode.StripMarkerPrefix(fileName,
                "Native_SDRplay_RSP1A", "RSP1A", "RSP1")

            Try

                Log("UseLibrary: start, fileName=" & fileName & ", requestedSerial=" & If(requestedSerial.Length > 0, requestedSerial, "(none - first RSP1A found)"))

                '' Pick up whatever sdrplay_api.dll the SDRplay API service has registered.
                LoadSdrplayApiDllByRegistry()

                Log("UseLibrary: calling sdrplay_api_Open")
                Dim result = sdrplay_api_Open()
                Log("UseLibrary: sdrplay_api_Open returned " & ErrName(result))
                If result <> 0 Then
                    Throw New ApplicationException("sdrplay_api_Open failed: " & ErrName(result))
                End If
                apiOpened = True

                Log("UseLibrary: calling sdrplay_api_LockDeviceApi")
                result = sdrplay_api_LockDeviceApi()
                Log("UseLibrary: sdrplay_api_LockDeviceApi returned " & ErrName(result))
                If result <> 0 Then
                    Throw New ApplicationException("sdrplay_api_LockDeviceApi failed: " & ErrName(result))
                End If

                ''  Scan the attached devices and pick the first SDRplay matching hwVer.
                Dim devList(9) As SdrplayApi.SdrplayDeviceT
                Dim numDevs As UInteger = 0
                Log("UseLibrary: calling sdrplay_api_GetDevices")
                ' devList holds 10 entries, matching the maximum of 10UI passed here. The loop
                ' below relies on numDevs never exceeding that.
                result = sdrplay_api_GetDevices(devList, numDevs, 10UI)
                Log("UseLibrary: sdrplay_api_GetDevices returned " & ErrName(result) & ", numDevs=" & numDevs)
                If result <> 0 OrElse CULng(numDevs) = 0 Then
                    sdrplay_api_UnlockDeviceApi()
                    Throw New ApplicationException("sdrplay_api_GetDevices failed or found no devices: " & ErrName(result))
                End If

                ''  Select the device: an original RSP1 (hwVer = 1) or a
                ''  native RSP1A (hwVer = 255) / RSP1B (hwVer = 6).
                ''  When a serial number was embedded in the received
                ''  file name, match it against the enumerated device - otherwise
                ''  simply use the first.
                Dim selectIdx As Integer = -1
                For idx As Integer = 0 To CInt(numDevs) - 1
                    Dim isMatchingHwVer As Boolean
                    If _isBareRsp1 Then
                        isMatchingHwVer = (devList(idx).hwVer = SDRPLAY_RSP1_ID)
                    Else
                        isMatchingHwVer = (devList(idx).hwVer = SDRPLAY_RSP1A_ID OrElse devList(idx).hwVer = SDRPLAY_RSP1B_ID)
                    End If
                    If isMatchingHwVer Then
                        Dim serial As String = SerNoToString(devList(idx).SerNo)
                        Log("UseLibrary: candidate index " & idx & " SerNo=" & serial)
                        ' With no serial requested, the first device of the right hardware version
                        ' wins. Devices of another hwVer are skipped either way.
                        If requestedSerial.Length = 0 Then
                            '' No serial preference - use the first one found.
                            selectIdx = idx
                            Exit For
                        ElseIf String.Equals(serial, requestedSerial, StringComparison.OrdinalIgnoreCase) Then
                            selectIdx = idx
                            Exit For
                        End If
                    End If
                Next
                If selectIdx = -1 Then
                    sdrplay_api_UnlockDeviceApi()
                    Throw New ApplicationException("No " & If(_isBareRsp1, "RSP1", "RSP1A/RSP1B") & If(requestedSerial.Length > 0, " with serial " & requestedSerial, "") & " found among " & numDevs &
                                                   " enumerated SDRplay device(s)")
                End If
                Log("UseLibrary: chose device index " & selectIdx)

                Log("UseLibrary: calling sdrplay_api_SelectDevice")
                result = sdrplay_api_SelectDevice(devList(selectIdx))
                Log("UseLibrary: sdrplay_api_SelectDevice returned " & ErrName(result))
                If result <> 0 Then
                    sdrplay_api_UnlockDeviceApi()
                    Throw New ApplicationException("sdrplay_api_SelectDevice failed: " & ErrName(result))
                End If

                ' The device API lock is released on every path once selection ends. Each failure
                ' branch above unlocks before it throws, because the Catch block does not unlock.
                sdrplay_api_UnlockDeviceApi()
                _selectedDevice = devList(selectIdx)
                deviceSelected = True
                _dev = devList(selectIdx).dev

                Log("UseLibrary: calling sdrplay_api_GetDeviceParams")
                result = sdrplay_api_GetDeviceParams(_dev, _deviceParamsPtr)
                Log("UseLibrary: sdrplay_api_GetDeviceParams returned " & ErrName(result) & ", _deviceParamsPtr=" & _deviceParamsPtr.ToString)

                If result <> 0 OrElse _deviceParamsPtr = IntPtr.Zero Then
                    Throw New ApplicationException("sdrplay_api_GetDeviceParams failed: " & ErrName(result))
                End If

            ''  Read the pointers out of the device params struct and read the structs themselves.
            Dim dp As SdrplayApi.SdrplayDeviceParamsT = CType(Marshal.PtrToStructure(_deviceParamsPtr, GetType(SdrplayApi.SdrplayDeviceParamsT)), SdrplayApi.SdrplayDeviceParamsT)
            ' Both pointers are needed later by ApplyFrequencyAndParams, so a null here stops
            ' before the hardware is marked open.
            If dp.rxChannelA = IntPtr.Zero OrElse dp.devParams = IntPtr.Zero Then
                Throw New ApplicationException("devParams or rxChannelA pointer came back null from sdrplay_api_GetDeviceParams")
            End If
            _devParamsPtr = dp.devParams
            _rxChannelAPtr = dp.rxChannelA

            _devParams = CType(Marshal.PtrToStructure(_devParamsPtr, GetType(SdrplayApi.SdrplayDevParamsT)), SdrplayApi.SdrplayDevParamsT)
            _chParams = CType(Marshal.PtrToStructure(_rxChannelAPtr, GetType(SdrplayApi.SdrplayRxChannelParamsT)), SdrplayApi.SdrplayRxChannelParamsT)

            ''  Pick up the per-device persisted hardware settings, if any.
            _settingsPath = SharedCode.NativeDeviceSettingsFilePath(If(_isBareRsp1, "RSP1", "RSP1A"),
                                                                   SerNoToString(_selectedDevice.SerNo), "")
            Dim savedSettings As Dictionary(Of String, String) = SharedCode.ReadNativeDeviceSettings(_settingsPath)
            ' Missing or unparsable keys keep the current field values, which are the defaults on
            ' first use.
            _gainReductionDb = GetIntSetting(savedSettings, "GainReductionDb", _gainReductionDb)
            _lnaState = GetIntSetting(savedSettings, "LNAState", _lnaState)
            ' Stored as 0/1, but any non-zero integer reads as enabled.
            _agcEnabled = GetIntSetting(savedSettings, "AgcEnabled", If(_agcEnabled, 1, 0)) <> 0
            Log("UseLibrary: loaded settings from " & _settingsPath &
                " - GainReductionDb=" & _gainReductionDb &
                " LNAState=" & _lnaState &
                " AgcEnabled=" & _agcEnabled)

            ' Set only after every step above has succeeded, so OpenHW reports 0 after any
            ' failure.
            _isHardwareOpen = True
            Catch ex As Exception

                If deviceSelected Then sdrplay_api_ReleaseDevice(_selectedDevice)
                '' If we successfully opened the SDRplay API, close it again.
                If apiOpened Then
                    ' Close is called only if sdrplay_api_Open succeeded, so an Open failure is
                    ' not followed by an unmatched Close.
                    sdrplay_api_Close()
                End If
                Throw

            End Try

        End SyncLock
    End Sub

    ''' <summary>
    ''' Reads an integer hardware setting from the supplied key/value map.
    ''' </summary>
    ''' <param name="saved">Key/value map as read from the settings file</param>
    ''' <param name="key">Key to read</param>
    ''' <param name="fallback">Value used when the key is missing or unparsable</param>
    ''' <returns>The parsed integer value or the fallback</returns>
    Private Function GetIntSetting(ByVal saved As Dictionary(Of String, String), ByVal key As String, ByVal fallback As Integer) As Integer
        Dim raw As String = Nothing
        Dim value As Integer
        If saved.TryGetValue(key, raw) AndAlso Integer.TryParse(raw, value) Then
            Return value
        Else
            Return fallback
        End If
    End Function

    Public Function OpenHW() As Integer Implements ISdrDevice.OpenHW

        ' Does no opening itself. It only reports whether UseLibrary completed.
        If _isHardwareOpen = False Then Return (0)
        Return (1)
    End Function

    ''' <summary>
    ''' Applies the parameters, registers the stream callbacks and starts the SDRplay API streaming.
    ''' </summary>
    ''' <param name="freq">Frequency to use in Hz</param>
    Public Sub StartHW(ByVal freq As Integer) Implements ISdrDevice.StartHW

        SyncLock _lock

            Log("StartHW: called with freq=" & freq & " (_isHardwareStarted=" & _isHardwareStarted & ")")
            If Not _isHardwareOpen Then
                Throw New InvalidOperationException("StartHW called before UseLibrary/OpenHW")
            End If

            ' SyncLock is re-entrant on the same thread, so calling StopHW while this lock is held
            ' does not deadlock.
            If _isHardwareStarted Then
                ''This would be weird, but we should tolerate it and fix it.
                StopHW()
            End If

            Log("StartHW: calling ApplyFrequencyAndParams")
            ' Parameters are written into the API's structs before Init, so streaming starts with
            ' them.
            ApplyFrequencyAndParams(freq)
            Log("StartHW: ApplyFrequencyAndParams returned")

            ''  Wire up the payload callbacks. We don't use (but do expect to receive) event callbacks.
            _cbFns.StreamACbFn = AddressOf StreamCallbackA
            _cbFns.StreamBCbFn = AddressOf StreamCallbackB
            _cbFns.EventCbFn = AddressOf EventCallback

            Log("StartHW: calling sdrplay_api_Init")
            Dim Result As Integer = sdrplay_api_Init(_dev, _cbFns, IntPtr.Zero)
            Log("StartHW: sdrplay_api_Init returned " & ErrName(Result))
            If Result <> 0 Then
                Throw New ApplicationException("sdrplay_api_Init failed: " & ErrName(Result))
            End If

            ' Updated only after Init succeeds. On failure GetHWLO keeps returning the previous
            ' frequency.
            _currentFreqHz = freq
            _isHardwareStarted = True
            Log("StartHW: succeeded")
        End SyncLock
    End Sub

    ''' <summary>
    ''' Stops the SDRplay API streaming subsystem. Uninitializes the device, releasing the stream callback.
    ''' </summary>
    Public Sub StopHW() Implements ISdrDevice.StopHW

        SyncLock _lock
            Log("StopHW: called (_isHardwareStarted=" & _isHardwareStarted & ")")
            ' Calling this when not started does nothing, so CloseHW and StartHW may call it
            ' freely.
            If (Not _isHardwareStarted) Then
                Exit Sub
            End If

            Log("StopHW: calling sdrplay_api_Uninit")
            ' The result is only logged. The started flag is cleared even if Uninit fails.
            Dim result As Integer = sdrplay_api_Uninit(_dev)
            Log("StopHW: sdrplay_api_Uninit returned " & ErrName(result))

            _isHardwareStarted = False
        End SyncLock
    End Sub

    ''' <summary>
    ''' Stops the stream if it is running, then releases the SDRplay device and closes the API.
    ''' </summary>
    Public Sub CloseHW() Implements ISdrDevice.CloseHW

        SyncLock _lock
            ' Streaming is stopped before the device is released.
            If _isHardwareStarted Then
                StopHW()
            End If
            If _isHardwareOpen Then
                ' The device is released before the API is closed.
                sdrplay_api_ReleaseDevice(_selectedDevice)
                sdrplay_api_Close()
                _isHardwareOpen = False
            End If
        End SyncLock

    End Sub

    Public Sub HideGUI() Implements ISdrDevice.HideGUI
    End Sub

    '' Shows the hardware settings dialog on the main window's thread.
    Public Sub ShowGUI() Implements ISdrDevice.ShowGUI
        If SharedCode.MainWindow IsNot Nothing Then
            ' Invoke is synchronous, so the caller blocks until the modal dialog closes.
            SharedCode.MainWindow.Invoke(Sub() ShowSettingsDialog())

        End If
    End Sub

    '' The settings dialog is modal.
    Public ReadOnly Property IsGuiModal() As Boolean Implements ISdrDevice.IsGuiModal
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Shows the persisted hardware settings dialog for this device and saves any
    ''' changes back to the per-instance settings file.
    ''' </summary>
    Private Sub ShowSettingsDialog()
        ' Uses the selected device's hwVer. UseLibrary chose that device so that hwVer = 1 exactly
        ' when _isBareRsp1 was set.
        Dim isBareRsp1 As Boolean = (_selectedDevice.hwVer = SDRPLAY_RSP1_ID)
        ' The original RSP1 allows LNA states 0–1, the others 0–9; ApplyFrequencyAndParams clamps
        ' with the same bounds.
        Dim maxLna As Integer = If(isBareRsp1, 1, 9)
        Dim deviceLabel As String = If(isBareRsp1, "RSP1 Settings", "RSP1A Settings")

        Dim gainReductionField As New NativeDeviceSettingField("GainReductionDb", "Gain Reduction (dB)",
                                                              20, 59, _gainReductionDb, DefaultGainReductionDb, 1)
        Dim lnaField As New NativeDeviceSettingField("LNAState", "LNA State",
                                                    0, maxLna, Math.Min(_lnaState, maxLna), DefaultLnaState, 1)
        Dim agcField As New NativeDeviceSettingField("AgcEnabled", "AGC Enabled",
                                                    _agcEnabled, DefaultAgcEnabled)
        Dim settingsFields As New List(Of NativeDeviceSettingField) From {gainReductionField, lnaField, agcField}

        Using settingsForm As New NativeDeviceSettingsForm(deviceLabel, settingsFields, SharedCode.MainWindow)
            If settingsForm.ShowDialog(SharedCode.MainWindow) = DialogResult.OK Then
                ' New values are only stored here. They reach the hardware at the next StartHW,
                ' which SetHWLO skips when the frequency is unchanged.
                _gainReductionDb = gainReductionField.Value
                _lnaState = lnaField.Value
                _agcEnabled = (agcField.Value <> 0)
                Dim Saved As New Dictionary(Of String, String) From {
                    {"GainReductionDb", _gainReductionDb.ToString},
                    {"LNAState", _lnaState.ToString},
                    {"AgcEnabled", If(_agcEnabled, "1", "0")}}
                ' Written only when the dialog is confirmed with OK.
                SharedCode.WriteNativeDeviceSettings(_settingsPath, Saved)
                Log("ShowSettingsDialog: saved GainReductionDb=" & _gainReductionDb &
                    " LNAState=" & _lnaState &
                    " AgcEnabled=" & _agcEnabled &
                    " to " & _settingsPath)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Get current center frequency in Hz.
    ''' </summary>
    ''' <returns>Currently set center frequency in Hz</returns>
    Public Function GetHWLO() As Integer Implements ISdrDevice.GetHWLO
        Return (_currentFreqHz)
    End Function

    ''' <summary>
    ''' Set current center frequency in Hz. This includes restarting the hardware.
    ''' </summary>
    ''' <param name="freq">Frequency to use in Hz</param>
    Public Sub SetHWLO(ByVal freq As Integer) Implements ISdrDevice.SetHWLO

        SyncLock _lock
            Log("SetHWLO: called with freq=" & freq & " (_isHardwareStarted=" & _isHardwareStarted & " _currentFreqHz=" & _currentFreqHz & ")")

            '' If the hardware isn't open, don't try to change frequency.
            If Not _isHardwareOpen Then
                Exit Sub
            End If

            ' Skips the restart only when streaming is already at this frequency. If the hardware
            ' is open but not started, this call starts streaming.
            If _isHardwareStarted AndAlso freq = _currentFreqHz Then
                Exit Sub
            End If

            ' StartHW stops a running stream first, so every frequency change is a full
            ' Uninit/Init cycle.
            StartHW(freq)

        End SyncLock
    End Sub

    ''' <summary>
    ''' Gets the sample rate.
    ''' </summary>
    ''' <returns>Sample rate in Hz</returns>
    Public Function GetHWSR() As Integer Implements ISdrDevice.GetHWSR
        Return CInt(SampleRateHz)
    End Function

    ''' <summary>
    ''' Applies the fixed static parameters, the center frequency and the gain/LNA/AGC settings,
    ''' and writes them back to the device and channel parameter structs.
    ''' </summary>
    ''' <param name="freqHz">Center frequency in Hz</param>
    Private Sub ApplyFrequencyAndParams(ByVal freqHz As Integer)

        ' The ADC runs at 6 MHz, three times the 2 MHz that GetHWSR reports.
        _devParams.fsFreq.fsHz = RawAdcRateHz
        _devParams.ppm = 0.0

        ' Clamp any given LNA state to the valid bounds for the selected device.
        ' The original RSP1 has a narrower LNA state range than the native RSP1A.
        Dim maxLna As Integer = If(_selectedDevice.hwVer = SDRPLAY_RSP1_ID, 1, 9)
        ' Example: a saved LNA state of 7 on an RSP1 is sent as 1, and -2 is sent as 0. The clamp
        ' also keeps the CByte conversion below in range.
        Dim lnaState As Integer = Math.Max(0, Math.Min(maxLna, _lnaState))

        _chParams.tunerParams.rfFreq.rfHz = freqHz
        _chParams.tunerParams.bwType = 600
        _chParams.tunerParams.ifType = 1620
        _chParams.tunerParams.loMode = 1
        _chParams.tunerParams.gain.gRdB = _gainReductionDb
        _chParams.tunerParams.gain.LNAstate = CByte(lnaState)
        _chParams.tunerParams.dcOffsetTuner.dcCal = 0
        _chParams.ctrlParams.decimation.enable = 0
        _chParams.ctrlParams.decimation.decimationFactor = 1
        _chParams.ctrlParams.decimation.wideBandSignal = 1
        _chParams.ctrlParams.dcOffset.DCenable = 0
        _chParams.ctrlParams.dcOffset.IQenable = 0
        _chParams.ctrlParams.agc.enable = If(_agcEnabled, 3, 0)
        _chParams.ctrlParams.agc.setPoint_dBfs = -30

        Log("ApplyFrequencyAndParams: writing devParams to " & _devParamsPtr.ToString)
        ' fDeleteOld is False because the native structs belong to the API and must not be freed
        ' here. The managed copies read in UseLibrary are written back in full, including fields
        ' not set above.
        Marshal.StructureToPtr(_devParams, _devParamsPtr, False)
        Log("ApplyFrequencyAndParams: writing chParams to " & _rxChannelAPtr.ToString)
        Marshal.StructureToPtr(_chParams, _rxChannelAPtr, False)
        Log("ApplyFrequencyAndParams: both writes completed")

    End Sub

    ''' <summary>
    ''' Looks up the sdrplay_api.dll the SDRplay API service has registered
    ''' under HKLM\SOFTWARE\SDRPlay\Service\API Install_Dir and explicitly loads
    ''' that copy. Fails silently, falling back to the normal DLL search.
    ''' </summary>
    Private Sub LoadSdrplayApiDllByRegistry()
        Dim dir As String = Nothing
        Try
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\SDRPlay\Service\API")
                If key IsNot Nothing Then dir = TryCast(key.GetValue("Install_Dir"), String)
            End Using
        Catch
            ' This step is optional - fall back to the
            ' ambiently found 'sdrplay_api.dll'.
        End Try
        If Not String.IsNullOrEmpty(dir) Then
            ' Loading this copy first means the later P/Invoke calls to sdrplay_api.dll bind to
            ' the module already in the process. The return value is ignored, so a failed load
            ' leaves the normal DLL search in effect.
            LoadLibrary(IO.Path.Combine(dir, "x86\sdrplay_api.dll"))
        End If
    End Sub

    ''' <summary>
    ''' Converts an SDRplay API result code to a symbolic name for logging;
    ''' unknown codes fall back to the raw integer.
    ''' </summary>
    ''' <param name="rc">Raw sdrplay_api result code</param>
    ''' <returns>Symbolic name, or rc as text if unknown</returns>
    Private Function ErrName(ByVal rc As Integer) As String
        If [Enum].IsDefined(GetType(SdrplayErr), rc) Then
            Return CType(rc, SdrplayErr).ToString()
        End If
        Return rc.ToString()
    End Function

    ''' <summary>
    ''' SDRplay 'SerNo' is a fixed length byte array with a NUL terminator.
    ''' </summary>
    ''' <param name="serNo">The 'SerNo' array of the 'SdrplayDeviceT' structure.</param>
    ''' <returns>The serial number as a string, stripped of the NUL terminator and all octets beyond.</returns>
    Private Function SerNoToString(ByVal serNo() As Byte) As String
        If serNo Is Nothing Then Return ""
        ' Example: bytes 65, 66, 0, 67 give "AB". With no NUL, the whole array is used.
        Dim len As Integer = Array.IndexOf(serNo, CByte(0))
        If len < 0 Then len = serNo.Length
        Return Text.Encoding.ASCII.GetString(serNo, 0, len)
    End Function

    Private Sub Log(ByVal msg As String)

        Try
            ' The path is relative, so the file lands in the current working directory. Any write
            ' error is swallowed so logging never breaks a device call.
            IO.File.AppendAllText("SdrPlayDeviceCrashLog.txt", SharedCode.TimeGetTime() & " " & msg & Environment.NewLine)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' SDRplay API stream-A sample callback.
    ''' </summary>
    ''' <param name="xi">I samples</param>
    ''' <param name="xq">Q samples</param>
    ''' <param name="params">Stream callback params (time stamps, NCO, etc.)</param>
    ''' <param name="numSamples">Number of samples in the xi/xq arrays</param>
    ''' <param name="reset">Non-zero if the driver thinks the data stream is out of sync</param>
    ''' <param name="cbContext">Opaque context pointer</param>
    Private Sub StreamCallbackA(ByVal xi As IntPtr, ByVal xq As IntPtr,
                                ByRef params As SdrplayApi.SdrplayStreamCbParamsT,
                                ByVal numSamples As UInteger,
                                ByVal reset As UInteger,
                                ByVal cbContext As IntPtr)

        ' The flag is read without the lock. While it is set, whole buffers are dropped, not
        ' queued.
        If _isSamplingSuspended Then Exit Sub

        Dim Count As Integer = CInt(numSamples)
        ' A zero-length buffer raises no event.
        If Count <= 0 Then Exit Sub
        Dim xiManaged(Count - 1) As Short
        Dim xqManaged(Count - 1) As Short

        Marshal.Copy(xi, xiManaged, 0, Count)
        Marshal.Copy(xq, xqManaged, 0, Count)

        Dim cs(Count - 1) As Complex
        For index As Integer = 0 To Count - 1
            ' Each 16-bit sample is scaled by 1/32767, so 32767 maps to 1.0 and -32768 maps to
            ' about -1.00003. The real part is taken from Q and the imaginary part from I.
            cs(index) = New Complex(xqManaged(index) * (1.0 / 32767.0), xiManaged(index) * (1.0 / 32767.0))
        Next
        ' Raised on the thread that invoked this callback, so handlers run there and not on the UI
        ' thread.
        RaiseEvent SamplesAvailable(Me, cs, Count, 0)

    End Sub

    ''' <summary>
    ''' SDRplay API stream-B sample callback; not used in single receive mode.
    ''' </summary>
    ''' <param name="xi">I samples for stream B</param>
    ''' <param name="xq">Q samples for stream B</param>
    ''' <param name="params">Stream callback params</param>
    ''' <param name="numSamples">Number of samples in the xi/xq arrays</param>
    ''' <param name="reset">Non-zero if the driver thinks the data stream is out of sync</param>
    ''' <param name="cbContext">Opaque context pointer</param>
    Private Sub StreamCallbackB(ByVal xi As IntPtr, ByVal xq As IntPtr,
                                ByRef params As SdrplayApi.SdrplayStreamCbParamsT,
                                ByVal numSamples As UInteger,
                                ByVal reset As UInteger,
                                ByVal cbContext As IntPtr)
        '' We've told the API we're using single receive.
    End Sub

    ''' <summary>
    ''' SDRplay API event callback 'EventCbFn'. Events are ignored.
    ''' </summary>
    ''' <param name="eventId">Event code</param>
    ''' <param name="tunerS">Tuner for single/master-only tuners</param>
    ''' <param name="Params">Supplied params from the runtime</param>
    ''' <param name="cbContext">Opaque context pointer</param>
    Private Sub EventCallback(ByVal eventId As Integer, ByVal tunerS As Integer, ByVal Params As IntPtr, ByVal cbContext As IntPtr)

        '' Ignore all callbacks.

    End Sub

End Class
