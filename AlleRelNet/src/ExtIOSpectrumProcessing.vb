' Connects an ExtIO SDR DLL to the spectrum display. InitializeExtIO loads the DLL, opens it and
' starts the hardware, and sets IsOpen only when that all succeeds. Each block of IQ samples from
' the SamplesAvailable event is gathered into SampleBuffer until it holds FrequencyBins samples.
' RunFFT then windows and transforms the buffer, downsamples it to DisplayBins levels and passes
' them to the matching spectrum window. PreProcessSpectrum turns a dB spectrum into offset integer
' levels for RawLevel and calls PostProcessSpectrum. The IsOpen and sampling-suspended flags gate
' frequency changes and incoming samples, and Close unhooks the event before stopping the
' hardware.
Imports System.Numerics
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks
Imports DSPLib
Imports CYRETECExtIOInterface

Namespace AlleRel.Net
Friend Class ExtIOSpectrumProcessing
    Inherits AbstractSpectrumProcessing

    Public Sub New()
    End Sub


    ''' <summary>
    ''' The SamplesAvailable event of this device is handled by anExtIO_SamplesAvailable.
    ''' InitializeExtIO may take an instance stored under the DLL name instead of creating one, and
    ''' Close sets it back to Nothing.
    ''' </summary>
    Private WithEvents anExtIO As ExtIO = Nothing

    ''' <summary>
    ''' Does nothing unless the device is open. While the flag is True, anExtIO_SamplesAvailable
    ''' drops every incoming block, so a full SampleBuffer is not overwritten.
    ''' </summary>
    Friend Overrides Sub SamplingSuspended(abool As Boolean)
        If Not IsOpen Then Exit Sub
        If anExtIO Is Nothing Then Exit Sub
        anExtIO.IsSamplingSuspended = abool
    End Sub

    Friend Overrides Property IsShutdownInProgress As Boolean
        Get
            Return _IsShutdownInProgress
        End Get
        Set
            ' Passes the flag on to the device. Setting True also suspends sampling, so no more
            ' blocks are processed during shutdown.
            _IsShutdownInProgress = Value
            If anExtIO IsNot Nothing Then anExtIO.IsShutdownInProgress = Value
            If Value = True Then SamplingSuspended(True)

        End Set
    End Property
    ''' <summary>
    ''' Both objects are created again on every InitializeExtIO and cleared in Close. DSPLibFFT
    ''' returns Nothing while aDSPLibFFT is Nothing.
    ''' </summary>
    Friend aDSPLibFFT As DSPLib.FFT
    Friend aDSPLibDSP As DSP
    ''' <summary>
    ''' IsOpen is cleared first and set again only after StartHW succeeds, so any early Return
    ''' leaves the device closed and SetFreq and SetHWLO do nothing.
    ''' </summary>
    Friend Overrides Sub InitializeExtIO(bins As Integer, dbins As Integer, DLLName As String)
        IsOpen = False

        ' If an ExtIO instance is stored under this DLL name, it is reused and its shutdown flag
        ' cleared. Otherwise a new one is made only when none exists yet.
        If DLLName IsNot Nothing AndAlso OldExtIOSpectrumProcessing.ContainsKey(DLLName) Then

            OldExtIOSpectrumProcessing.TryGetValue(DLLName, anExtIO)
            anExtIO.IsShutdownInProgress = False
        ElseIf anExtIO Is Nothing Then
            anExtIO = New ExtIO()
        End If
        aDSPLibFFT = New FFT()
        aDSPLibDSP = New DSP()

        ' A Nothing name is stored as an empty string, so the later Contains calls in
        ' IsDontProcessWhileMinimized and Close never act on Nothing.
        DLLFileName = DLLName
        If DLLFileName Is Nothing Then
            DLLFileName = ""
        End If
        Try
            If IsSDRServerRunning() Then
                MessageBox.Show("SDR Server is running.  Shut down to use I/Q ExtIO DLL interface", "Error loading SDR DLL", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If


            ' Count here is the number of characters in the name.
            If DLLName Is Nothing OrElse DLLName.Count = 0 OrElse DLLName.Count = 0 Then
                MessageBox.Show("No ExtIO DLL specified", "Error loading SDR DLL", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If


            SetImaginaryFirst(DLLName)


            With anExtIO
                Try
                    .UseLibrary(".\" & DLLName)
                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString & vbCrLf & vbCrLf & "You will need to close CYRETEC+ and restart before reopening the spectrum window", "Error loading SDR DLL", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End Try

                ' bins sets the number of samples per FFT, which is also the SampleBuffer size.
                ' dbins takes effect only at the next sample callback, where it is copied into
                ' DisplayBins.
                FrequencyBins = bins
                NewDisplayBins = dbins

                ' OpenHW returning 0 is treated as failure.
                If .OpenHW() = 0 Then
                    MsgBox("Error opening " & DLLName, MsgBoxStyle.Exclamation, "Open Error")
                    Return
                End If
                .HideGUI()

                ' The tuned frequency minus the transverter offset is multiplied by 1000 for
                ' StartHW. For example, 7074 with offset 0 starts at 7074000. A value of 10 or
                ' less falls back to 14200000.
                If Radio.Frequency - Radio.TrvrOffset <= 10 Then
                    .StartHW(14200000)
                Else
                    .StartHW(CInt((Radio.Frequency() - Radio.TrvrOffset) * 1000))
                End If

            End With
            IsOpen = True
        Catch ex As Exception
            ' Errors whose message contains "-1" get a simple open-failure message, and all other
            ' errors go to HandleError.
            If ex.Message.Contains("-1") Then
                MsgBox("Unable to open ExtIO dll: " & DLLFileName, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Error opening dll")
                Exit Sub
            End If
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Sets ImaginaryFirst to True for any name that is not Nothing. AccumulateSamplesCompleted
    ''' then swaps the real and imaginary parts unless IsIQReversed is set.
    ''' </summary>
    Private Sub SetImaginaryFirst(DLLName As String)
        If DLLName Is Nothing Then Exit Sub
        Dim IsImaginaryFirst As Boolean = True

        ImaginaryFirst = True
    End Sub

    ''' <summary>
    ''' Turns one frame of dB levels into non-negative integer levels in RawLevel, then calls
    ''' PostProcessSpectrum. The Finally block marks the display complete on every exit, including
    ''' the early Exit Sub paths.
    ''' </summary>
    Friend Overrides Sub PreProcessSpectrum(name As String, FFTdata() As Double, Optional LowscopeFreq As Double = 0, Optional HighScopeFreq As Double = 0, Optional scalefactor As Double = 0, Optional datacount As Integer = -1)

        Try

            If IsDontProcessWhileMinimized() Then Exit Sub
            Dim thespectrum(Ubound()) As Integer
            ScopeName = name
            Static counter As Long = 0

            ' The scope edges arrive in Hz. They are divided by 1000 and shifted by the
            ' transverter and DigitalMMTYIo offsets.
            LowScopeFrequency = LowscopeFreq / 1000 + Radio.TrvrOffset + DigitalMMTYIo.Offset

            HighScopeFrequency = HighScopeFreq / 1000 + Radio.TrvrOffset + DigitalMMTYIo.Offset

            ' Finds the bin at the tuned frequency, clamped to at least 0. A frequency below the
            ' scope's low edge therefore uses bin 0.
            Dim index As Integer = Min(datacount - 1, Max(0, CInt((Radio.Frequency - LowScopeFrequency) / khzPerPixel)))
            Static DropCount As Integer = 0
            ' If TxSuppressed reports true for the level at that bin, the whole frame is dropped.
            If TxSuppressed(CInt(FFTdata(index)), LowscopeFreq, datacount, -30) Then

                Exit Sub

            End If


            If IFFrequency > 0 Then
                'This part of the code places the center of the spectrumscope
                'on the carrier frequency (mode dependent) if displaying an
                'IF 
                Dim Span = (HighScopeFrequency - LowScopeFrequency)
                LowScopeFrequency = Radio.Frequency - OffsetByMode() - Span / 2
                HighScopeFrequency = Radio.Frequency - OffsetByMode() + Span / 2

            End If

            ScalingFactor = scalefactor

            ' A span under 1 leaves nothing usable to draw, so the frame is rejected.
            If HighScopeFrequency - LowScopeFrequency < 1 Then
                ShowStatus("Err: Hi " & HighScopeFrequency & " Lo " & LowScopeFrequency, False, False, 1, False)
                Exit Sub
            End If


            If SpectrumLevels.Count <> datacount Then
                SpectrumPixels = datacount
                RedimArrays()
            End If

            Dim adder As Integer
            DropCount += 1

            ' Records the highest level and an average used as an offset. When AirspyRefLevel is
            ' below 255, the offset becomes -AirspyRefLevel instead. For example, a reference of
            ' 100 turns a level of -60 into 40.
            Dim HiSignal = 0
            adder = 255
            Dim binLevel As Double
            For i As Integer = 0 To datacount - 1
                binLevel = FFTdata(i)
                If binLevel = 0 Then binLevel = 1.0E-10 'To avoid <log error>
                thespectrum(i) = CInt(binLevel + 0)
                adder += thespectrum(i)
                If thespectrum(i) > HiSignal Then HiSignal = thespectrum(i)
            Next
            adder = CInt(adder / datacount)
            If AirspyRefLevel < 255 Then adder = -AirspyRefLevel
            For i As Integer = 0 To datacount - 1
                ' Results are floored at 0, so the UInt16 parse below can fail only on values
                ' above 65535.
                thespectrum(i) = Math.Max(thespectrum(i) - adder, 0)
            Next


            AdjustSpectrumLevels()


            LastLowScopeFrequency = LowScopeFrequency
            LastHighScopeFrequency = HighScopeFrequency

            Dim asciival As UInt16 = 0
            Dim levelText As String
            For i = 0 To Ubound()

                levelText = CStr(thespectrum(i))

                If UInt16.TryParse(levelText, asciival) Then
                    RawLevel(i) = asciival
                Else
                    LogError(String.Format("There was an error in the data coming from the source. Value '{0}' could not be parsed as a ushort", levelText) & CallStackString(), "", False)
                End If

            Next
            PostProcessSpectrum()
        Catch ex As Exception
            ShowMessage(ex.ToString)
        Finally
            ' Cleared by RunFFT while an FFT is in progress.
            IsDisplayComplete = True
        End Try

    End Sub
    Friend Overridable Function IsNonClosableDLL()

        Return True

    End Function

    Private Function IsDontProcessWhileMinimized()
        ' Returns True only when the DLL name contains "RSP" and the window is minimized. In that
        ' case PreProcessSpectrum skips the frame.
        If DLLFileName.Contains("RSP") AndAlso WindowState = FormWindowState.Minimized Then
            Return True
        End If
        Return False
    End Function

    Friend Overridable Sub SetHWLO(freq As Integer)


        Try

            If anExtIO Is Nothing Then Exit Sub
            If Not IsOpen Then Exit Sub
            anExtIO.SetHWLO(freq)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while the vendor GUI is showing or the hardware is not started. Frequencies above
    ''' Integer.MaxValue cannot pass through CInt, and anything below 10000 is also ignored.
    ''' </summary>
    Friend Overrides Sub SetFreq(aFreq As Long, Optional Spy As SDRSharp.FrontEnds.SpyServer.SpyClient = Nothing)

        Try
            If anExtIO Is Nothing Then Exit Sub
            If Not IsOpen Then Exit Sub

            If GUIIsShowing Then Exit Sub
            If Not anExtIO.IsHardwareStarted Then Exit Sub


            If aFreq > Integer.MaxValue Then Exit Sub
            If aFreq < 10000 Then Exit Sub
            anExtIO.SetHWLO(CInt(aFreq))

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Runs for each block the DLL delivers. When a buffer completes, the FFT runs on this
    ''' callback's thread through RunFFT, not RunFFTThread.
    ''' </summary>
    Friend Sub anExtIO_SamplesAvailable(sender As Object, ByRef data() As Complex, len As Integer, RadioNr As Integer) Handles anExtIO.SamplesAvailable
        Static StatusUpdateCount As Integer = 0


        ' Applies any display bin count set by InitializeExtIO.
        DisplayBins = NewDisplayBins
        If anExtIO.IsSamplingSuspended Then
            Exit Sub
        End If

        If data.Count > 1 Then SamplesReturned = data.Count

        If Not AccumulateSamplesCompleted(data) Then
            CYRETECDebug("Samples Accumulating")

            Exit Sub
            ' There are not yet enough samples
        Else
            CYRETECDebug("Samples Collected")
            RunFFT(SampleBuffer)
        End If

    End Sub

    ''' <summary>
    ''' Runs the FFT on a thread-pool task instead of the caller's thread.
    ''' </summary>
    Friend Overridable Sub RunFFTThread(aBuffer() As Complex)
        Task.Run(Sub() RunFFT(aBuffer))


    End Sub

    Public Sub RunFFT(aBuffer() As Complex)
        IsDisplayComplete = False
        Try
            ' Only spectrum windows whose SpectrumData is this instance are updated.
            For Each sw In AlleRelCommon.SpectrumWindowDictionary
                If sw.Value.SpectrumData IsNot Me Then Continue For
                SetSampleFrequency()
                ' zoomfactor is the number of FFT bins per display bin, at least 1. For example,
                ' 8192 / 1024 gives 8. ExtIOZoomFactor is halved until it is no larger, so 16
                ' becomes 8.
                Dim zoomfactor As Integer = CInt(Math.Max(1.0, FrequencyBins / DisplayBins))
                Do While ExtIOZoomFactor > zoomfactor
                    ExtIOZoomFactor = CInt(ExtIOZoomFactor / 2)
                Loop


                Dim DongleCenterFreq As Double
                If anExtIO Is Nothing Then
                    DongleCenterFreq = (Radio.Frequency() - Radio.TrvrOffset) * 1000
                Else
                    DongleCenterFreq = anExtIO.GetHWLO
                End If


                Static LastDongleCenterfreq As Double = 0
                Dim NewStart As Double

                ' The display start frequency. For example, a centre of 14200000, a sample rate of
                ' 2000000 and both factors equal to 8 give 14200000 - 1000000 = 13200000.
                NewStart = DongleCenterFreq - (SampleFrequency * ExtIOZoomFactor / 2 / zoomfactor)
                ' When the start frequency moves, this frame is dropped, the display is marked
                ' complete and sampling resumes. Only a buffer taken at an unchanged start reaches
                ' the window.
                If LastDongleCenterfreq <> NewStart Then
                    LastDongleCenterfreq = NewStart
                    IsDisplayComplete = True
                    SamplingSuspended(False)
                    Exit Sub
                End If


                Dim LOShiftInBins = CInt(HWLOOffset / 1000 / khzPerPixel)
                If SpectrumPixels <> DisplayBins Then
                    SpectrumPixels = DisplayBins
                    RedimArrays()
                End If


                Dim aSpectrum() As Double = SamplesAvailableProcess(aBuffer, DisplayBins, LOShiftInBins)

                ' The start and end frequencies are corrected by HWLOOffset, and the scale factor
                ' is fixed at 0.390625.
                sw.Value.ProcessSpectrumInvokeComplex(ProcessSpectrumName, aSpectrum, NewStart - HWLOOffset, -HWLOOffset + (DongleCenterFreq + SampleFrequency * ExtIOZoomFactor / 2 / zoomfactor), 0.390625, DisplayBins)
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Friend Overridable Sub SetSampleFrequency()
        SampleFrequency = anExtIO.GetHWSR
    End Sub

    Friend Overridable Function ProcessSpectrumName()
        Return "ExtIO"
    End Function

    ''' <summary>
    ''' The sample buffer
    ''' </summary>
    Private SampleBuffer(0) As Complex
    ''' <summary>
    ''' The sample buffer index
    ''' </summary>
    Private BufferCount As Integer = -1
    ''' <summary>
    ''' Processes the samples received. It accumulates samples until it
    ''' collects enough to run an FFT
    ''' </summary>
    ''' <returns>True if it's time to run FFT, false to wait for more samples</returns>
    Friend Overridable Function AccumulateSamplesCompleted(ByRef data() As Complex) As Boolean
        ' These statics keep their values between callbacks. Every reset path sets BufferCount to
        ' -1 and resumes sampling, so filling restarts from index 0.
        Static LastCenterFreq As Integer = -1
        Static DiscardCount As Integer = 0
        Static LastTime As Long = 0
        Static Buildup As Integer = -1

        Try


            ' Blocks of fewer than 4 samples are not used.
            If data.Count < 4 Then
                Buildup = CInt(TimeGetTime())
                SamplingSuspended(False)
                Return False
            End If

            ' A change in FrequencyBins resizes the buffer and throws away the block that revealed
            ' it.
            If SampleBuffer.Count <> FrequencyBins Then
                ReDim SampleBuffer(0 To FrequencyBins - 1)
                BufferCount = -1
                Buildup = CInt(TimeGetTime())
                SamplingSuspended(False)
                Return False
            End If

            ' A retune of the hardware LO discards any partly filled buffer, so one FFT never
            ' mixes samples from two centre frequencies.
            If LastCenterFreq <> anExtIO.GetHWLO Then
                LastCenterFreq = anExtIO.GetHWLO
                BufferCount = -1
                Buildup = CInt(TimeGetTime())
                SamplingSuspended(False)
                Return False
            End If

            ' While the radio is not receiving, DiscardCount is held at 3. After receive resumes,
            ' three more blocks are discarded (3→2→1→0) before filling starts.
            If Not Station.RadioFor(AssociatedRadioNr).isRX OrElse DiscardCount > 0 Then
                If Not Station.RadioFor(AssociatedRadioNr).isRX Then DiscardCount = 4
                DiscardCount -= 1
                BufferCount = -1
                Buildup = CInt(TimeGetTime())
                SamplingSuspended(False)
                BestCQFreqs = Nothing
                Return False
            End If


            ' Assumes every block has the same length. For example, with 1024-sample blocks and
            ' 4096 bins, the fourth call (BufferCount 3) fills indices 3072 to 4095 and returns
            ' True at i = 1023.
            BufferCount += 1
            Dim sampleIndex As Integer = 0
            Dim ASample As Complex
            Dim count As Integer = data.Count

            For i = 0 To count - 1
                sampleIndex = i + (BufferCount * count)
                If sampleIndex < FrequencyBins Then                'Dont overload the buffer
                    ' The real and imaginary parts are swapped when exactly one of ImaginaryFirst
                    ' and IsIQReversed is set.
                    If (ImaginaryFirst And Not IsIQReversed) Or (Not ImaginaryFirst And IsIQReversed) Then
                        'With EXTIO the imaginary part is fft part is first.
                        ASample = New Complex(data(i).Imaginary, data(i).Real)
                        SampleBuffer(sampleIndex) = ASample
                    Else
                        SampleBuffer(sampleIndex) = data(i)
                    End If
                End If
                If sampleIndex >= FrequencyBins - 1 Then
                    BufferCount = -1
                    ' Suspends sampling, so the filled buffer stays unchanged while the caller
                    ' runs the FFT.
                    SamplingSuspended(True)
                    Buildup = CInt(TimeGetTime())
                    Return True 'Time to run the FFT
                End If
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return False


    End Function
    ''' <summary>
    ''' Returns Nothing on shutdown or when the FFT fails. If an exception occurs, it returns the
    ''' empty array set just below.
    ''' </summary>
    Private Function SamplesAvailableProcess(iqPtr() As Complex, len As Integer, ShiftBins As Integer) As Double()
        ' calculate display data here
        Dim stw As Stopwatch = Stopwatch.StartNew()
        Dim spectrum(-1) As Double
        Try
            Dim Result() As Double = DSPLibFFT(iqPtr)

            CYRETECDebug("FFT Took " & ElapsedMicroSeconds(stw) & " microseconds")
            If IsShuttingDown Then Return Nothing
            If Result Is Nothing Then Return Nothing


            spectrum = DownSample(Result, ExtIOZoomFactor, DisplayBins, ShiftBins)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return spectrum

    End Function
    ''' <summary>
    ''' Applies a Hamming window to the samples in place, which also changes SampleBuffer, then runs
    ''' a forward FFT and converts the result to dBV. The window, its scale factor and the FFT
    ''' initialisation are cached and rebuilt only when the input length changes.
    ''' </summary>
    Private Function DSPLibFFT(inputsignal() As Complex) As Double()
        Dim stw As Stopwatch = Stopwatch.StartNew()
        Dim Magnitude() As Double
        Try

            If IsShutdownInProgress Then Return Nothing
            If aDSPLibFFT Is Nothing Then Return Nothing

            Dim i As Integer
            Dim result() As Complex

            Dim inputsignalCount = inputsignal.Count
            Static WindowArray(1) As Double
            Static LastWindowScaleFactor As Double
            If WindowArray.Count <> inputsignal.Count Then
                WindowArray = DSP.Window.Coefficients(DSP.Window.Type.Hamming, inputsignal.Count)
                LastWindowScaleFactor = DSP.Window.ScaleFactor.Signal(WindowArray)
            End If

            For i = 0 To inputsignal.Count - 1          ' Apply windowing function
                inputsignal(i) = inputsignal(i) * WindowArray(i)
            Next

            Static LastinputsignalCount As Integer = 0
            If inputsignal.Count <> LastinputsignalCount Then
                aDSPLibFFT.Initialize(CUInt(inputsignal.Count), 0UI)   ' Initalize DSP Library FFT Engine

            End If
            LastinputsignalCount = inputsignal.Count
            result = aDSPLibFFT.Execute(inputsignal) ' Perform Forward FFT
            Magnitude = DSP.ConvertComplex.ToMagnitudeDBV(result)  ' Convert Complex to Magnitude
            For i = 0 To inputsignal.Count - 1
                ' Each magnitude is multiplied by the window's signal scale factor, then shifted
                ' up by 30 dB.
                Magnitude(i) = Magnitude(i) * LastWindowScaleFactor + 30
            Next

            CYRETECDebug("After FFT " & ElapsedMicroSeconds(stw))

            Return Magnitude
        Catch ex As Exception
            ShowMessage(ex.ToString)
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Takes DisplayBins groups of zoomfactor points from the FFT output and keeps the peak of each
    ''' group, so narrow signals survive the reduction. Each ShiftBins unit moves the window
    ''' zoomfactor points lower.
    ''' </summary>
    Private Function DownSample(l() As Double, zoomfactor As Integer, bins As Integer, ShiftBins As Integer) As Double()

        ' For example, with 8192 points, zoomfactor 4 and 1024 bins, (8191 - 4096) / 2 = 2047.5
        ' rounds to a start of 2048 with no shift. A shift of 10 gives 2007.5, which rounds to
        ' 2008.
        Dim MyStart = CInt(Math.Max(0, (l.Count - 1 - ((ShiftBins * 2) * zoomfactor) - bins * zoomfactor) / 2))
        Dim MyEnd = Math.Min(l.Count - 1, MyStart - 1 + DisplayBins * zoomfactor)

        Dim asub(DisplayBins - 1) As Integer
        Dim ACount As Integer = 0
        Dim bsub As Integer = 0
        Dim index As Integer = 0
        Dim hiValue As Double = -10 * 10 ^ 21
        Dim ReturnData(bins - 1) As Double
        Try
            For i = MyStart To MyEnd Step zoomfactor
                hiValue = -10 * 10 ^ 21
                For j = 0 To zoomfactor - 1
                    index = i + j
                    If l(index) > hiValue Then hiValue = l(index)
                Next
                ReturnData(bsub) = hiValue
                bsub += 1
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

        Return ReturnData

    End Function
    ''' <summary>
    ''' A windowed-sinc low-pass FIR with 101 taps, a cutoff of 0.14 of the sample rate and a
    ''' Hamming window. The taps are normalised to unity DC gain. The first 100 outputs stay 0, and
    ''' input shorter than 101 samples returns all zeros.
    ''' </summary>
    Friend Function LowPassSINCFilter(ByVal data As Double()) As Double()

        Dim i As Integer
        Dim n As Integer
        Dim filtered(data.Length - 1) As Double


        Dim order As Integer = 100
        Dim FIRCoeffs(order + 1) As Double
        Dim fc As Double = 0.14
        Dim SumCoeff As Double = 0

        'Calculate impulse response
        For i = 0 To order
            If (i - (order / 2) = 0) Then
                FIRCoeffs(i) = ((2 * Math.PI) * fc)
            Else
                FIRCoeffs(i) = (Math.Sin(((2 * Math.PI) * fc) * (i - (order / 2))) / (i - (order / 2)))
            End If
            FIRCoeffs(i) *= (0.54 - (0.46 * Math.Cos(((2 * Math.PI) * i) / order)))    'Hamming window
            SumCoeff += FIRCoeffs(i)
        Next

        'Normalise filter gain
        For i = 0 To order
            FIRCoeffs(i) /= SumCoeff
        Next

        'Apply filter
        For n = order To data.Length - 1
            filtered(n) = 0
            For i = 0 To order
                filtered(n) += (data(n - i) * FIRCoeffs(i))
            Next
        Next

        Return filtered

    End Function
    ''' <summary>
    ''' Stops the hardware while the DLL's own GUI is shown. When the GUI is hidden again, hardware
    ''' restarts at the radio's current frequency. SetFreq is ignored while the GUI flag is set.
    ''' </summary>
    Friend Overrides Sub ShowHideGUI()
        If anExtIO Is Nothing Then Exit Sub
        With anExtIO
            If GUIIsShowing Then
                .HideGUI()
                .StartHW(CInt((Radio.Frequency() - Radio.TrvrOffset) * 1000))
            Else
                .StopHW()
                .ShowGUI()
            End If
        End With
        GUIIsShowing = Not GUIIsShowing
    End Sub

    Friend Overrides Sub Close()
        Try
            If anExtIO Is Nothing Then Exit Sub
            ' Cleared first, so SetFreq, SetHWLO and SamplingSuspended become no-ops during
            ' teardown.
            IsOpen = False

            If DLLFileName.Contains("IC7610") Then
                Dim aHandle As IntPtr = FindWindowContaining("ExtIO_IC7610", False)
                ' WM_CLOSE asks the IC7610 driver window to close itself.
                If aHandle <> 0 Then SafeNativeMethods.SendMessage(aHandle, WM_CLOSE, 0, 0)
            End If

            With anExtIO
                ' The handler is removed before StopHW, so no callback reaches this instance once
                ' the hardware stops.
                RemoveHandler .SamplesAvailable, AddressOf Me.anExtIO_SamplesAvailable

                ' Pumps messages for about 400 ms in total before stopping the hardware.
                For i = 1 To 4

                    Application.DoEvents()
                    CW.sSleep(100)
                Next
                .StopHW()

            End With
            aDSPLibFFT = Nothing

            aDSPLibDSP = Nothing
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' Runs in Finally, so the device reference is dropped even when teardown throws.
            anExtIO = Nothing
        End Try

    End Sub


End Class
End Namespace
