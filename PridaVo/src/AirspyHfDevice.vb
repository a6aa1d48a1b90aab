Imports System.Numerics
Imports System.Runtime.InteropServices

''' <summary>
''' ISdrDevice implementation for the native AirspyHF+ (and AirspyHF+ Discovery)
''' receiver, talking directly to libairspyhf via AirspyHfApi.  Samples are
''' delivered at a fixed 912 kHz.
''' </summary>
Friend Class AirspyHfDevice
    Implements ISdrDevice

    ''' <summary>
    ''' Fixed rate: it is set on every StartHW() and is what GetHWSR() reports.
    ''' </summary>
    Private Const SampleRateHz As UInteger = 912000

    ' Device-specific factory crystal-error correction (+3 ppm on this unit).
    ' This compensates for the oscillator, NOT for any external-injection
    ' arrangement - the center frequency stays whatever freq applications set.
    Private Const CalibrationPpb As Integer = 3000

    ' Cached open/start state.
    Private _isHardwareOpen As Boolean = False
    Private _isHardwareStarted As Boolean = False
    ''' <summary>
    ''' Read by StreamCallback on the library's streaming thread without taking _lock.
    ''' </summary>
    Private _isSamplingSuspended As Boolean = False

    ' libairspyhf device handle.
    Private _device As IntPtr = IntPtr.Zero

    ' Current tuning frequency (Hz).  Cached so GetHWLO() does not need a USB
    ' round-trip - set in StartHW() and SetHWLO().
    Private _currentFreqHz As Integer = 0

    ' Persistent settings, loaded in UseLibrary().
    Private _attenuatorDb As Integer = DefaultAttenuatorDb
    ''' <summary>
    ''' Defaults apply until UseLibrary() finds a saved value for the device.
    ''' </summary>
    Private _lnaOn As Boolean = DefaultLnaOn
    Private _agcOn As Boolean = DefaultAgcOn
    Private _settingsPath As String = ""

    Private Const DefaultAttenuatorDb As Integer = 0
    Private Const DefaultLnaOn As Boolean = True
    Private Const DefaultAgcOn As Boolean = False

    ' Keep a reference to the delegate so the GC cannot collect it while the
    ' native callback is still wired up.
    Private _cb As AirspyHfApi.AirspyHfSampleBlockCbFn

    ''' <summary>
    ''' Guards open, start, stop and tuning state. SyncLock is re-entrant, so StartHW and CloseHW
    ''' can call StopHW while holding it. StreamCallback never takes it.
    ''' </summary>
    Private ReadOnly _lock As New Object()

    Public Event SamplesAvailable(sender As Object, ByRef data As Complex(), len As Integer, RadioNr As Integer) _
        Implements ISdrDevice.SamplesAvailable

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

    '-------------------- Open / configure ----------------------------------------------------------------
    Public Sub UseLibrary(fileName As String) Implements ISdrDevice.UseLibrary
        SyncLock _lock
            ' fileName is a "Native_AirspyHF" or "AirspyHF" marker, optionally
            ' followed by the hex serial number of the device to open.
            Dim afterPrefix As String = SharedCode.StripMarkerPrefix(fileName,
                New String() {"Native_AirspyHF", "AirspyHF"})

            Dim ret As Integer
            ' The serial must be hex text. Non-hex text makes Convert.ToUInt64 throw
            ' FormatException, and more than 16 digits throws OverflowException.
            If afterPrefix.Length > 0 Then
                ' Open a specific device by serial number (hex string).
                Dim sn As ULong = Convert.ToUInt64(afterPrefix, 16)
                ret = AirspyHfApi.airspyhf_open_sn(_device, sn)
            Else
                ' Open the first available device.
                ret = AirspyHfApi.airspyhf_open(_device)
            End If
            ' On failure _isHardwareOpen stays False and no settings are loaded, so StartHW() will
            ' throw.
            If ret <> 0 Then
                Throw New ApplicationException(
                    "airspyhf_open" & If(afterPrefix.Length > 0, "_sn", "") & " failed: " & CStr(ret))
            End If

            ' Load settings keyed on serial number.  Prefer the caller-supplied
            ' serial so we find the right file; otherwise fall back to reading
            ' from the open device.
            Dim serialStr As String = afterPrefix
            If serialStr.Length = 0 Then
                Dim pns As New AirspyHfApi.AirspyHfReadPartidSerialnoT()
                ' For example, serial_no(0)=&H1234ABCD and serial_no(1)=&H5 give
                ' "1234ABCD00000005". If the read fails, serialStr stays as it was.
                If AirspyHfApi.airspyhf_board_partid_serialno_read(_device, pns) = 0 AndAlso
                        pns.serial_no IsNot Nothing AndAlso pns.serial_no.Length >= 2 Then
                    ' Serial = serial_no[0] (high) ++ [1] (less-significant), 16 hex digits.
                    serialStr = pns.serial_no(0).ToString("X8") & pns.serial_no(1).ToString("X8")
                End If
            End If
            _settingsPath = SharedCode.NativeDeviceSettingsFilePath("AirspyHF", serialStr, "")
            ' Keys read here must match those written in ShowSettingsDialog().
            Dim saved As Dictionary(Of String, String) = SharedCode.ReadNativeDeviceSettings(_settingsPath)
            ' A missing or non-numeric entry keeps the current field value, which is the default
            ' on first open.
            _attenuatorDb = GetIntSetting(saved, "AttenuatorDb", _attenuatorDb)
            ' Any non-zero stored value means on.
            _lnaOn = (GetIntSetting(saved, "LnaOn", If(_lnaOn, 1, 0)) <> 0)
            _agcOn = (GetIntSetting(saved, "AgcOn", If(_agcOn, 1, 0)) <> 0)

            _isHardwareOpen = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns fallback when key is absent or its text is not an Integer. saved must not be
    ''' Nothing.
    ''' </summary>
    Private Function GetIntSetting(saved As Dictionary(Of String, String), key As String, fallback As Integer) As Integer
        Dim v As String = Nothing
        Dim i As Integer
        If saved.TryGetValue(key, v) AndAlso Integer.TryParse(v, i) Then
            Return i
        Else
            Return fallback
        End If
    End Function

    ''' <summary>
    ''' No hardware action here. Returns 1 once UseLibrary() succeeded, otherwise 0.
    ''' </summary>
    Public Function OpenHW() As Integer Implements ISdrDevice.OpenHW
        ' The device itself is opened in UseLibrary().
        If Not _isHardwareOpen Then Return 0
        Return 1
    End Function

    Public Sub StartHW(freq As Integer) Implements ISdrDevice.StartHW
        SyncLock _lock
            If Not _isHardwareOpen Then
                Throw New InvalidOperationException("StartHW called before UseLibrary/OpenHW")
            End If
            ' Restarting stops the running stream first, so airspyhf_start is never called twice
            ' without a stop.
            If _isHardwareStarted Then StopHW()

            Dim ret As Integer
            ret = AirspyHfApi.airspyhf_set_samplerate(_device, SampleRateHz)
            If ret <> 0 Then
                Throw New ApplicationException("airspyhf_set_samplerate failed: " & CStr(ret))
            End If

            ' Device-specific factory crystal-error correction (+3 ppm).
            ' Does NOT change the requested center frequency.
            AirspyHfApi.airspyhf_set_calibration(_device, CalibrationPpb)

            ' Apply libairspyhf DSP settings (AGC and attenuation are provided
            ' by libairspyhf, not computed in our code).
            AirspyHfApi.airspyhf_set_hf_lna(_device, If(_lnaOn, CByte(1), CByte(0)))
            AirspyHfApi.airspyhf_set_hf_agc(_device, If(_agcOn, CByte(1), CByte(0)))
            ' The library takes attenuation in 6 dB steps. Integer division truncates, so 18 dB
            ' gives step 3 and 20 dB also gives 3. CByte throws OverflowException for results
            ' outside 0..255.
            AirspyHfApi.airspyhf_set_hf_att(_device, CByte(_attenuatorDb \ 6))

            ' CUInt throws OverflowException for a negative freq.
            ret = AirspyHfApi.airspyhf_set_freq(_device, CUInt(freq))
            If ret <> 0 Then
                Throw New ApplicationException("airspyhf_set_freq failed: " & CStr(ret))
            End If

            ' Stored in the field, not a local, so the delegate outlives this call while the
            ' native side holds it.
            _cb = AddressOf StreamCallback
            ret = AirspyHfApi.airspyhf_start(_device, _cb, IntPtr.Zero)
            If ret <> 0 Then
                Throw New ApplicationException("airspyhf_start failed: " & CStr(ret))
            End If

            ' Cache and started flag change only after every step has succeeded.
            _currentFreqHz = freq
            _isHardwareStarted = True
        End SyncLock
    End Sub

    Public Sub StopHW() Implements ISdrDevice.StopHW
        SyncLock _lock
            ' Safe to call repeatedly. A second call does nothing.
            If Not _isHardwareStarted Then Return
            AirspyHfApi.airspyhf_stop(_device)
            _isHardwareStarted = False
        End SyncLock
    End Sub

    Public Sub CloseHW() Implements ISdrDevice.CloseHW
        SyncLock _lock
            If _isHardwareStarted Then StopHW()
            If _isHardwareOpen Then
                AirspyHfApi.airspyhf_close(_device)
                _isHardwareOpen = False
            End If
        End SyncLock
    End Sub

    Public Sub HideGUI() Implements ISdrDevice.HideGUI
        ' No GUI is shown by OpenHW(), so there is nothing to hide.
    End Sub

    ' Settings dialog marshalled onto the UI thread.
    Public Sub ShowGUI() Implements ISdrDevice.ShowGUI
        If SharedCode.MainWindow IsNot Nothing Then
            ' Invoke waits for ShowSettingsDialog to return. With the modal dialog, ShowGUI
            ' returns only after the dialog closes.
            SharedCode.MainWindow.Invoke(Sub() ShowSettingsDialog())
        End If
    End Sub

    ' The generic device-specific settings form is shown modally.
    Public ReadOnly Property IsGuiModal As Boolean Implements ISdrDevice.IsGuiModal
        Get
            Return True
        End Get
    End Property

    ' Opens the generic device-specific settings form, and - on OK - stores
    ' the new settings (applied on the next StartHW()) and persists them to disk.
    Private Sub ShowSettingsDialog()
        ' Range 0..48 in steps of 6 maps to attenuator steps 0..8.
        Dim attenField As New NativeDeviceSettingField(
            "AttenuatorDb", "Attenuator (dB)", 0, 48, _attenuatorDb,
            DefaultAttenuatorDb, 6)
        Dim lnaField As New NativeDeviceSettingField(
            "LnaOn", "LNA Enabled", _lnaOn, DefaultLnaOn)
        Dim agcField As New NativeDeviceSettingField(
            "AgcOn", "AGC Enabled", _agcOn, DefaultAgcOn)

        Dim fields As New List(Of NativeDeviceSettingField) From {attenField, lnaField, agcField}

        Using dlg As New NativeDeviceSettingsForm("AirspyHF Settings", fields, SharedCode.MainWindow)
            If dlg.ShowDialog(SharedCode.MainWindow) = DialogResult.OK Then
                ' New values are not sent to a running stream. They take effect on the next
                ' StartHW().
                _attenuatorDb = attenField.Value
                _lnaOn = (lnaField.Value <> 0)
                _agcOn = (agcField.Value <> 0)

                Dim d As New Dictionary(Of String, String) From {
                    {"AttenuatorDb", _attenuatorDb.ToString()},
                    {"LnaOn", If(_lnaOn, "1", "0")},
                    {"AgcOn", If(_agcOn, "1", "0")}
                }
                SharedCode.WriteNativeDeviceSettings(_settingsPath, d)
            End If
        End Using
    End Sub

    '-------------------- Setpoint accessors --------------------------------------------------------------
    Public Function GetHWLO() As Integer Implements ISdrDevice.GetHWLO
        ' Returns 0 until the first successful StartHW().
        Return _currentFreqHz
    End Function

    Public Sub SetHWLO(freq As Integer) Implements ISdrDevice.SetHWLO
        SyncLock _lock
            If Not _isHardwareOpen Then Return
            ' Tuning a device that is open but not started also starts streaming.
            If Not _isHardwareStarted Then
                ' Device isn't streaming yet; just start it with the new frequency
                ' so the first audio arriving reflects the requested tuning.
                StartHW(freq)
            Else
                ' Tune the actively-running device directly while the stream is
                ' still active - this avoids a Stop/Start cycle.
                If freq <> _currentFreqHz Then
                    ' An unchanged frequency skips the USB call entirely.
                    If AirspyHfApi.airspyhf_set_freq(_device, CUInt(freq)) = 0 Then
                        _currentFreqHz = freq
                    End If
                End If
            End If
        End SyncLock
    End Sub

    Public Function GetHWSR() As Integer Implements ISdrDevice.GetHWSR
        Return SampleRateHz
    End Function

    '-------------------- Native streaming callback -------------------------------------------------------
    Private Function StreamCallback(ByRef transfer As AirspyHfApi.AirspyHfTransferT) As Integer
        ' While suspended, incoming blocks are dropped and no event is raised.
        If _isSamplingSuspended Then Return 0

        Dim nSamples As Integer = transfer.sample_count
        ' An empty block raises no event.
        If nSamples <= 0 Then Return 0

        ' Samples are interleaved [I, Q, I, Q, ...] as single-precision floats.
        Dim floats(nSamples * 2 - 1) As Single
        ' Assumes transfer.samples holds nSamples*2 floats.
        Marshal.Copy(transfer.samples, floats, 0, nSamples * 2)

        ' A fresh array per block, so handlers may keep or replace it.
        Dim data(nSamples - 1) As Complex
        For i As Integer = 0 To nSamples - 1
            Dim re As Single = floats(i * 2)
            Dim im As Single = floats(i * 2 + 1)
            ' Real carries Q and Imaginary carries I. Consumers rely on this order, and swapping
            ' it mirrors the spectrum.
            data(i) = New Complex(im, re)   ' (Q, I)
        Next

        ' Raised on the library's streaming thread, not the UI thread. RadioNr is always 0.
        RaiseEvent SamplesAvailable(Me, data, nSamples, 0)

        Return 0
    End Function

End Class
