Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Numerics

''' <summary>
''' Claims the first RSPduo found and drives the one tuner the API assigns to it. Every method that
''' changes device state serializes on _lock, so open, start, stop and close never overlap.
''' </summary>
Friend Class SdrPlayDuoDevice
    Implements ISdrDevice

#Region "Configuration"
    ' Temporary: when True, treat the RSPduo as an RSP1A (Master mode, 2 MHz).
    ' Set to False later if we want to use the RSPduo's own ADC rate and
    ' run in Slave mode (which forces the rate to 6 MSps internally).
    Private Const TestAgainstRSP1A As Boolean = False

    Private Const RawAdcRateHz As Double = 6000000
    Private Const EffectiveRateBaseHz As Double = 2000000

    ' Decimation factor applied on the RSPduo's internal 6 MSps ADC.
    ' Only factors 1, 2, 4(, and maybe 8) appear to keep the SDRplay API happy
    ' via ApplyFrequencyAndParams/Init. Keep this at 1 unless that behavior
    ' changes in a later SDRplay library version.
    Private Const DecimationFactor As Byte = 1

    ' Sample rate the host app sees from GetHWSR() and the SamplesAvailable events.
    Private Const SampleRateHz As Double = 2000000
#End Region

#Region "Fields"
    Private _isHardwareOpen As Boolean = False
    Private _isHardwareStarted As Boolean = False
    Private _isSamplingSuspended As Boolean = False

    ' Device handle returned by sdrplay_api_SelectDevice
    Private _dev As IntPtr = IntPtr.Zero

    ' Native API "selectable device" struct (obtained from sdrplay_api_GetDevices,
    ' then filled in by sdrplay_api_SelectDevice via our ByRef call)
    Private _selectedDevice As SdrplayApi.SdrplayDeviceT

    ' The devParams and per-channel params block, as obtained from
    ' sdrplay_api_GetDeviceParams, stays valid for this session (we
    ' deliberately never call sdrplay_api_GetDeviceParams again with the
    ' same dev)
    Private _deviceParamsPtr As IntPtr = IntPtr.Zero
    Private _devParams As SdrplayApi.SdrplayDevParamsT
    Private _chParams As SdrplayApi.SdrplayRxChannelParamsT
    Private _rxChannelPtr As IntPtr = IntPtr.Zero
    Private _devParamsPtr As IntPtr = IntPtr.Zero

    Private _currentFreqHz As Integer = 0

    Private _assignedTuner As Integer = 0   ' 1 = tunerA, 2 = tunerB
    Private _assignedRspDuoMode As Integer = 0 ' 0x01=single, 0x04=master, 0x08=slave

    ' Current user-configurable receive settings (loaded from the device's
    ' settings file; edited via the settings dialog).
    Private _gainReductionDb As Integer = DefaultGainReductionDb
    Private _lnaState As Integer = DefaultLnaState
    Private _agcEnabled As Boolean = DefaultAgcEnabled

    ' Per-channel settings file path (carries a _A or _B suffix).
    Private _settingsPath As String = ""

    ' Defaults for receive settings.
    Private Const DefaultGainReductionDb As Integer = 56
    Private Const DefaultLnaState As Integer = 0
    Private Const DefaultAgcEnabled As Boolean = True

    Private _cbFns As SdrplayApi.SdrplayCallbackFnsT = New SdrplayApi.SdrplayCallbackFnsT()
    Private ReadOnly _lock As New Object()
#End Region

    Public ReadOnly Property IsHardwareOpen As Boolean Implements ISdrDevice.IsHardwareOpen
        Get
            Return _isHardwareOpen
        End Get
    End Property

    Public ReadOnly Property IsHardwareStarted As Boolean Implements ISdrDevice.IsHardwareStarted
        Get
            Return _isHardwareStarted
        End Get
    End Property

    Public Property IsSamplingSuspended As Boolean Implements ISdrDevice.IsSamplingSuspended
        Get
            Return _isSamplingSuspended
        End Get
        Set(value As Boolean)
            _isSamplingSuspended = value
        End Set
    End Property

    Public Sub UseLibrary(fileName As String) Implements ISdrDevice.UseLibrary
        ' The order matters: load the DLL, open, lock, enumerate, select, unlock, then fetch
        ' params. Each failure before the unlock unlocks first, because the Catch below does not
        ' unlock.
        SyncLock _lock
            Dim rc As Integer
            Dim openedApi As Boolean = False
            Dim selectedDev As Boolean = False

            Try
                Log($"UseLibrary: start, fileName={fileName}")
                ' This runs before the first p/Invoke, so later calls by DLL name bind to the
                ' library already loaded from the registry path. When there is no registry value,
                ' normal DLL search applies.
                LoadSdrplayApiDllByRegistry()

                rc = SdrplayApi.sdrplay_api_Open()
                Log($"UseLibrary: sdrplay_api_Open returned {ErrName(rc)}")
                If rc <> 0 Then
                    Throw New ApplicationException($"sdrplay_api_Open failed: {ErrName(rc)}")
                End If
                ' Set only after Open succeeds, so the Catch closes the API only when it was
                ' actually opened.
                openedApi = True

                rc = SdrplayApi.sdrplay_api_LockDeviceApi()
                Log($"UseLibrary: sdrplay_api_LockDeviceApi returned {ErrName(rc)}")
                If rc <> 0 Then
                    Throw New ApplicationException($"sdrplay_api_LockDeviceApi failed: {ErrName(rc)}")
                End If

                ' Enumerate connected devices using the array-based round-trip.
                Dim devices(9) As SdrplayApi.SdrplayDeviceT
                Dim numDevs As UInteger = 0
                ' The array has 10 slots (0 to 9), and its length is passed as the maximum count,
                ' so no more than 10 devices are ever returned.
                rc = SdrplayApi.sdrplay_api_GetDevices(devices, numDevs, CType(devices.Length, UInteger))
                Log($"UseLibrary: sdrplay_api_GetDevices returned {ErrName(rc)}, numDevs={numDevs}")
                If rc <> 0 OrElse numDevs = 0UI Then
                    SdrplayApi.sdrplay_api_UnlockDeviceApi()
                    Throw New ApplicationException($"sdrplay_api_GetDevices failed or found no devices: {ErrName(rc)}")
                End If

                ' Pick the first RSPduo (hwVer=3).
                Dim selectedIndex As Integer = -1
                For i As Integer = 0 To CInt(numDevs) - 1
                    ' The first match wins, so with two RSPduos connected the second one is never
                    ' chosen.
                    If devices(i).hwVer = SdrplayApi.SDRPLAY_RSPduo_ID Then
                        selectedIndex = i
                        Exit For
                    End If
                Next

                If selectedIndex = -1 Then
                    SdrplayApi.sdrplay_api_UnlockDeviceApi()
                    Throw New ApplicationException($"No RSPduo found among {numDevs} enumerated SDRplay device(s)")
                End If

                Log($"UseLibrary: chose device index {selectedIndex}, incoming tuner={devices(selectedIndex).tuner} rspDuoMode={devices(selectedIndex).rspDuoMode}")

                ' Fill in which tuner/mode we want with sdrplay_api_SelectDevice,
                ' and set the sample frequency.
                _selectedDevice = devices(selectedIndex)

                ' This is set before SelectDevice so the API sees the requested rate when it makes
                ' the selection.
                _selectedDevice.rspDuoSampleFreq = EffectiveRateBaseHz

                rc = SdrplayApi.sdrplay_api_SelectDevice(_selectedDevice)
                Log($"UseLibrary: sdrplay_api_SelectDevice returned {ErrName(rc)}")
                If rc <> 0 Then
                    SdrplayApi.sdrplay_api_UnlockDeviceApi()
                    Throw New ApplicationException($"sdrplay_api_SelectDevice failed: {ErrName(rc)}")
                End If

                ' dev/tuner/rspDuoMode are now "current" from the API's point of
                ' view, and all of these remain stable for this session.
                SdrplayApi.sdrplay_api_UnlockDeviceApi()
                selectedDev = True

                ' These are read only after SelectDevice, because the ByRef call fills in dev,
                ' tuner and rspDuoMode.
                _dev = _selectedDevice.dev
                _assignedTuner = _selectedDevice.tuner
                _assignedRspDuoMode = _selectedDevice.rspDuoMode
                Log($"UseLibrary: assigned tuner={_assignedTuner} (A=1/B=2) rspDuoMode={_assignedRspDuoMode} (Master=4/Slave=8/Single=1)")

                ' Obtain the device parameters pointer, which stays valid for the
                ' rest of this session - we never call sdrplay_api_GetDeviceParams
                ' a second time with the same dev.
                rc = SdrplayApi.sdrplay_api_GetDeviceParams(_dev, _deviceParamsPtr)
                Log($"UseLibrary: sdrplay_api_GetDeviceParams returned {ErrName(rc)}, _deviceParamsPtr={_deviceParamsPtr.ToString()}")
                ' A zero pointer counts as a failure even when rc is 0, since every later read
                ' goes through it.
                If rc <> 0 OrElse _deviceParamsPtr = IntPtr.Zero Then
                    Throw New ApplicationException($"sdrplay_api_GetDeviceParams failed: {ErrName(rc)}")
                End If

            ' PtrToStructure copies the data. _devParams and _chParams are therefore snapshots,
            ' and edits to them reach the device only through StructureToPtr in
            ' ApplyFrequencyAndParams.
            Dim objDev As Object = Marshal.PtrToStructure(_deviceParamsPtr, GetType(SdrplayApi.SdrplayDeviceParamsT))
            Dim dev As SdrplayApi.SdrplayDeviceParamsT = If(objDev Is Nothing, New SdrplayApi.SdrplayDeviceParamsT(), CType(objDev, SdrplayApi.SdrplayDeviceParamsT))

            If dev.rxChannelA = IntPtr.Zero OrElse dev.devParams = IntPtr.Zero Then
                Throw New ApplicationException("devParams or rxChannelA pointer came back null from sdrplay_api_GetDeviceParams")
            End If
            _devParamsPtr = dev.devParams

            ' Pick this tuner's channel (B for tuner B, otherwise A).
            _rxChannelPtr = If(_assignedTuner = SdrplayApi.SDRPLAY_TUNER_B AndAlso dev.rxChannelB <> IntPtr.Zero, dev.rxChannelB, dev.rxChannelA)
            Log($"UseLibrary: using rxChannel{If(_rxChannelPtr = dev.rxChannelB, "B", "A")} at {_rxChannelPtr.ToString()}")

            _devParams = CType(Marshal.PtrToStructure(_devParamsPtr, GetType(SdrplayApi.SdrplayDevParamsT)), SdrplayApi.SdrplayDevParamsT)
            _chParams = CType(Marshal.PtrToStructure(_rxChannelPtr, GetType(SdrplayApi.SdrplayRxChannelParamsT)), SdrplayApi.SdrplayRxChannelParamsT)

            ' Load this channel's saved settings (a separate settings file per
            ' tuner, using the channel's _A/_B suffix).
            Dim chSuffix As String = If(_assignedTuner = SdrplayApi.SDRPLAY_TUNER_B, "_B", "_A")
            _settingsPath = SharedCode.NativeDeviceSettingsFilePath("RSPduo", SerNoToString(_selectedDevice.SerNo), chSuffix)
            Dim saved As Dictionary(Of String, String) = SharedCode.ReadNativeDeviceSettings(_settingsPath)
            ' A missing key or an unparsable value keeps the current default. AgcEnabled is stored
            ' as 0 or 1, and any nonzero number reads as enabled.
            _gainReductionDb = GetIntSetting(saved, "GainReductionDb", _gainReductionDb)
            _lnaState = GetIntSetting(saved, "LNAState", _lnaState)
            _agcEnabled = (GetIntSetting(saved, "AgcEnabled", If(_agcEnabled, 1, 0)) <> 0)
            Log($"UseLibrary: loaded settings from {_settingsPath} - GainReductionDb={_gainReductionDb} LNAState={_lnaState} AgcEnabled={_agcEnabled}")

            ' This is set last, so any exception above leaves the device marked as not open.
            _isHardwareOpen = True
            Catch ex As Exception
                Log("UseLibrary: caught exception: " & ex.Message)
                If selectedDev Then
                    Log("UseLibrary: cleaning up - calling sdrplay_api_ReleaseDevice")
                    SdrplayApi.sdrplay_api_ReleaseDevice(_selectedDevice)
                End If
                If openedApi Then
                    Log("UseLibrary: cleaning up - calling sdrplay_api_Close")
                    SdrplayApi.sdrplay_api_Close()
                End If
                Throw
            End Try
        End SyncLock
    End Sub

    Private Function GetIntSetting(saved As Dictionary(Of String, String), key As String, fallback As Integer) As Integer
        Dim value As String = Nothing
        Dim parsed As Integer
        ' saved must not be Nothing. TryGetValue would throw on it.
        If saved.TryGetValue(key, value) AndAlso Integer.TryParse(value, parsed) Then
            Return parsed
        End If
        Return fallback
    End Function

    ''' <summary>
    ''' This only reports state and opens nothing: it returns 1 after a successful UseLibrary and 0
    ''' otherwise.
    ''' </summary>
    Public Function OpenHW() As Integer Implements ISdrDevice.OpenHW
        If _isHardwareOpen Then
            Return 1
        End If
        Return 0
    End Function

    Public Sub StartHW(freq As Integer) Implements ISdrDevice.StartHW
        SyncLock _lock
            Log($"StartHW: called with freq={freq} (_isHardwareStarted={_isHardwareStarted})")

            If _isHardwareOpen = False Then
                ' Should never happen
                Throw New InvalidOperationException("StartHW called before UseLibrary/OpenHW")
            End If

            ' A second StartHW is a full Uninit/Init restart. StopHW takes _lock again on this
            ' thread, which SyncLock allows.
            If _isHardwareStarted Then
                StopHW()
            End If

            ' Apply device-level params (the rate depends on mode, see
            ' ApplyFrequencyAndParams) and all channel params (frequency,
            ' gain, decimation, etc.)
            ApplyFrequencyAndParams(freq)

            ' Our tuner's stream goes to StreamCallback; the other tuner's
            ' stream goes to UnusedStreamCallback.
            If _assignedTuner = SdrplayApi.SDRPLAY_TUNER_B Then
                ' The callbacks must be in _cbFns before Init, which receives the struct. Keeping
                ' the delegates in a field means they stay reachable for as long as this object
                ' does.
                _cbFns.StreamBCbFn = AddressOf StreamCallback
                _cbFns.StreamACbFn = AddressOf UnusedStreamCallback
            Else
                _cbFns.StreamACbFn = AddressOf StreamCallback
                _cbFns.StreamBCbFn = AddressOf UnusedStreamCallback
            End If
            _cbFns.EventCbFn = AddressOf EventCallback

            Log("StartHW: calling sdrplay_api_Init")
            Dim rc As Integer = SdrplayApi.sdrplay_api_Init(_dev, _cbFns, IntPtr.Zero)
            Log($"StartHW: sdrplay_api_Init returned {ErrName(rc)}")
            If rc <> 0 Then
                Throw New ApplicationException($"sdrplay_api_Init failed: {ErrName(rc)}")
            End If

            ' These are updated only after Init succeeds. A failed start leaves _isHardwareStarted
            ' False, so the next SetHWLO retries.
            _currentFreqHz = freq
            _isHardwareStarted = True
            Log("StartHW: succeeded")
        End SyncLock
    End Sub

    Public Sub StopHW() Implements ISdrDevice.StopHW
        SyncLock _lock
            Log($"StopHW: called (_isHardwareStarted={_isHardwareStarted})")

            If _isHardwareStarted = False Then
                Return
            End If

            ' The return code is only logged. The started flag is cleared even if Uninit fails.
            Dim rc As Integer = SdrplayApi.sdrplay_api_Uninit(_dev)
            Log($"StopHW: sdrplay_api_Uninit returned {ErrName(rc)}")
            _isHardwareStarted = False
        End SyncLock
    End Sub

    Public Sub CloseHW() Implements ISdrDevice.CloseHW
        SyncLock _lock
            Log($"CloseHW: called (_isHardwareOpen={_isHardwareOpen} _isHardwareStarted={_isHardwareStarted})")

            ' The order is stop streaming, release the device, then close the API.
            If _isHardwareStarted Then
                StopHW()
            End If

            If _isHardwareOpen Then
                Dim rc As Integer
                rc = SdrplayApi.sdrplay_api_ReleaseDevice(_selectedDevice)
                Log($"CloseHW: sdrplay_api_ReleaseDevice returned {ErrName(rc)}")
                rc = SdrplayApi.sdrplay_api_Close()
                Log($"CloseHW: sdrplay_api_Close returned {ErrName(rc)}")
                _isHardwareOpen = False
            End If
        End SyncLock
    End Sub

    Public Sub HideGUI() Implements ISdrDevice.HideGUI
        ' Nothing to hide; the settings dialog is modal.
    End Sub

    ' Shows the modal settings dialog (Gain Reduction, LNA State, AGC) on the
    ' main window's thread.
    Public Sub ShowGUI() Implements ISdrDevice.ShowGUI
        If SharedCode.MainWindow IsNot Nothing Then
            ' Invoke blocks the caller until the modal dialog closes. When there is no main
            ' window, nothing is shown.
            SharedCode.MainWindow.Invoke(Sub()
                                             ShowSettingsDialog()
                                         End Sub)
        End If
    End Sub

    Public ReadOnly Property IsGuiModal As Boolean Implements ISdrDevice.IsGuiModal
        Get
            Return True
        End Get
    End Property

    ' Show the settings dialog and save any changed settings for this channel.
    Private Sub ShowSettingsDialog()
        Dim chName As String = If(_assignedTuner = SdrplayApi.SDRPLAY_TUNER_B, "B", "A")

        ' Gain reduction is limited to 20 to 59 dB and LNA state to 0 to 9, in steps of 1.
        Dim gainField As New NativeDeviceSettingField("GainReductionDb", "Gain Reduction (dB)", 20, 59, _gainReductionDb, DefaultGainReductionDb, 1)
        Dim lnaField As New NativeDeviceSettingField("LNAState", "LNA State", 0, 9, _lnaState, DefaultLnaState, 1)
        Dim agcField As New NativeDeviceSettingField("AgcEnabled", "AGC Enabled", _agcEnabled, DefaultAgcEnabled)

        Dim fields As New List(Of NativeDeviceSettingField) From {gainField, lnaField, agcField}

        Using dlg As New NativeDeviceSettingsForm($"RSPduo Settings (Tuner {chName})", fields, SharedCode.MainWindow)
            ' Cancel leaves every setting unchanged. Saved values reach the hardware only at the
            ' next StartHW, because ApplyFrequencyAndParams is the only place they are written.
            If dlg.ShowDialog(SharedCode.MainWindow) = DialogResult.OK Then
                _gainReductionDb = gainField.Value
                _lnaState = lnaField.Value
                _agcEnabled = (agcField.Value <> 0)

                Dim toSave As New Dictionary(Of String, String) From {
                    {"GainReductionDb", _gainReductionDb.ToString()},
                    {"LNAState", _lnaState.ToString()},
                    {"AgcEnabled", If(_agcEnabled, "1", "0")}}
                SharedCode.WriteNativeDeviceSettings(_settingsPath, toSave)
                Log($"ShowSettingsDialog: saved GainReductionDb={_gainReductionDb} LNAState={_lnaState} AgcEnabled={_agcEnabled} to {_settingsPath}")
            End If
        End Using
    End Sub

    Public Function GetHWLO() As Integer Implements ISdrDevice.GetHWLO
        Return _currentFreqHz
    End Function

    ''' <summary>
    ''' The same frequency on a running device does nothing, and any other case does a full restart.
    ''' Calls before UseLibrary are ignored.
    ''' </summary>
    Public Sub SetHWLO(freq As Integer) Implements ISdrDevice.SetHWLO
        Log($"SetHWLO: called with freq={freq} (_isHardwareStarted={_isHardwareStarted} _currentFreqHz={_currentFreqHz})")
        If _isHardwareOpen Then
            If _isHardwareStarted = False OrElse freq <> _currentFreqHz Then
                StartHW(freq)
            End If
        End If
    End Sub

    Public Function GetHWSR() As Integer Implements ISdrDevice.GetHWSR
        Return CInt(EffectiveRateBaseHz)
    End Function

    Public Event SamplesAvailable As ISdrDevice.SamplesAvailableEventHandler Implements ISdrDevice.SamplesAvailable


#Region "Member Functions"
    ' Applies the requested receive settings (LO frequency and RSPduo channel
    ' params), writing the params blocks back to the device.
    '
    ' The device-level sample rate (fsFreq.fsHz) is set to the raw 6 MSps ADC
    ' rate, except in Slave mode, where the Master owns the rate and it must
    ' not be changed here.
    Private Sub ApplyFrequencyAndParams(freqHz As Integer)
        Log($"ApplyFrequencyAndParams: called with freqHz={freqHz} _assignedRspDuoMode={_assignedRspDuoMode}")

        ' In Slave mode the rate is set by the Master, so leave it alone
        If _assignedRspDuoMode <> SdrplayApi.SDRPLAY_RSPDUOMODE_SLAVE Then
            Log($"ApplyFrequencyAndParams: not a pure Slave, setting fsFreq.fsHz={RawAdcRateHz}")
            _devParams.fsFreq.fsHz = RawAdcRateHz
            _devParams.ppm = 0
        Else
            Log("ApplyFrequencyAndParams: pure Slave, leaving fsFreq.fsHz untouched")
        End If

        ' Everything below is channel-level params, which are always ours to change.
        _chParams.tunerParams.rfFreq.rfHz = freqHz

        ' 600 kHz bandwidth, 1.620 MHz low IF, automatic LO mode
        _chParams.tunerParams.bwType = 600
        _chParams.tunerParams.ifType = 1620
        _chParams.tunerParams.loMode = 1

        _chParams.tunerParams.gain.gRdB = _gainReductionDb
        ' CByte throws OverflowException for values outside 0 to 255, which could come from a
        ' hand-edited settings file.
        _chParams.tunerParams.gain.LNAstate = CByte(_lnaState)
        _chParams.tunerParams.dcOffsetTuner.dcCal = 0

        ' Output is 2 MSPS, so no decimation
        _chParams.ctrlParams.decimation.enable = 0
        _chParams.ctrlParams.decimation.decimationFactor = DecimationFactor
        _chParams.ctrlParams.decimation.wideBandSignal = 1

        _chParams.ctrlParams.dcOffset.DCenable = 0
        _chParams.ctrlParams.dcOffset.IQenable = 0
        ' 5 Hz AGC when enabled, otherwise AGC off
        _chParams.ctrlParams.agc.enable = If(_agcEnabled, 3, 0)
        _chParams.ctrlParams.agc.setPoint_dBfs = -30

        ' Write the params back to the native structures so they take effect
        Log($"ApplyFrequencyAndParams: writing devParams to {_devParamsPtr.ToString()}")
        ' With fDeleteOld False, the native block the API owns is overwritten in place and not
        ' freed first.
        Marshal.StructureToPtr(_devParams, _devParamsPtr, False)
        Log($"ApplyFrequencyAndParams: writing chParams to {_rxChannelPtr.ToString()}")
        Marshal.StructureToPtr(_chParams, _rxChannelPtr, False)
        Log("ApplyFrequencyAndParams: both writes completed")
    End Sub

    ' Find the API DLL via the registry (its path can vary) so that its p/Invokes work
    Private Sub LoadSdrplayApiDllByRegistry()
        Dim installDir As String = Nothing

        Try
            Using key = Registry.LocalMachine.OpenSubKey("SOFTWARE\SDRPlay\Service\API")
                If key IsNot Nothing Then installDir = TryCast(key.GetValue("Install_Dir"), String)
            End Using
        Catch
        End Try

        If Not String.IsNullOrEmpty(installDir) Then
            SdrplayApi.LoadLibrary(System.IO.Path.Combine(installDir, "x86\sdrplay_api.dll"))
        End If
    End Sub


    ' Gets the name of an SDRplay API error code, or the number if it has none
    Private Function ErrName(rc As Integer) As String
        ' Codes the enum does not define come back as the plain number. For example, 42 gives
        ' "42".
        If [Enum].IsDefined(GetType(SdrplayApi.SdrplayErr), rc) Then
            Return CType(rc, SdrplayApi.SdrplayErr).ToString()
        End If
        Return rc.ToString()
    End Function

    Private Function SerNoToString(serNo As Byte()) As String
        ' SerNo is a fixed byte buffer padded with nulls. Bytes up to the first 0 are the serial,
        ' and without a 0 the whole array is used.
        If serNo Is Nothing Then Return ""

        Dim nul As Integer = Array.IndexOf(serNo, CType(0, Byte))
        If nul < 0 Then nul = serNo.Length

        Return System.Text.Encoding.ASCII.GetString(serNo, 0, nul)
    End Function

    Private Sub Log(msg As String)
        Try
            ' The relative path puts the log in the process's current directory. Errors are
            ' swallowed so that logging never breaks a device call.
            System.IO.File.AppendAllText("SdrPlayDuoDeviceCrashLog.txt",
                SharedCode.TimeGetTime() & " " & msg & Environment.NewLine)
        Catch
        End Try
    End Sub

    ' Called with each chunk of data: xi points to the I samples and xq to the
    ' Q samples. The reset flag and stream params are not used here.
    Private Sub StreamCallback(xi As IntPtr,
                               xq As IntPtr,
                               ByRef params As SdrplayApi.SdrplayStreamCbParamsT,
                               numSamples As UInteger,
                               reset As UInteger,
                               cbContext As IntPtr)

        ' Chunks that arrive while suspended are dropped, not buffered.
        If _isSamplingSuspended Then
            Return
        End If

        ' CInt throws OverflowException if numSamples is above Integer.MaxValue.
        Dim sampleCount As Integer = CInt(numSamples) ' should be 32-bit for our purposes

        ' The xi and xq callback params are always native type "int16_t", or "short"
        ' in VB.NET-speak
        If sampleCount > 0 Then
            ' Both arrays are sized to the chunk, so each chunk allocates three new arrays.
            Dim xi_array As Int16() = New Int16(sampleCount - 1) {}
            Dim xq_array As Int16() = New Int16(sampleCount - 1) {}
            Marshal.Copy(xi, xi_array, 0, sampleCount)
            Marshal.Copy(xq, xq_array, 0, sampleCount)

            Dim samples(sampleCount - 1) As Complex
            For i As Integer = 0 To sampleCount - 1
                ' Dividing by 32767 maps full-scale 32767 to 1.0 and 16384 to about 0.50002. The
                ' value -32768 lands just below -1.0, at about -1.00003.
                samples(i) = New Complex(xq_array(i) * (1.0 / Short.MaxValue),
                                         xi_array(i) * (1.0 / Short.MaxValue))
            Next i
            ' The event is raised on whichever thread the native API calls back on, so handlers
            ' must not touch UI controls directly.
            RaiseEvent SamplesAvailable(Me, samples, sampleCount, 0)
        End If
    End Sub

    Private Sub UnusedStreamCallback(xi As IntPtr,
                                     xq As IntPtr,
                                     ByRef params As SdrplayApi.SdrplayStreamCbParamsT,
                                     numSamples As UInteger,
                                     reset As UInteger,
                                     cbContext As IntPtr)
        ' Receives the other tuner's stream, which this device doesn't use
    End Sub

    ' Ignore events - they don't seem to be changing anything we need to know here
    Private Sub EventCallback(eventId As Integer, tunerS As Integer, params As IntPtr, cbContext As IntPtr)
    End Sub
#End Region

End Class
