Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics

''' <summary>
''' One SDR served to the logger. DLLFilename names an ExtIO plug-in or, by its marker prefix, a
''' native device. After SetParms each FrequencyBins samples become one Spectrum message of
''' DisplayBins levels, sent to the requester's UDP port 13064 on the device's sample thread.
''' </summary>
Friend Class SDRServer
    Friend Const SpectrumPort As Integer = 13064
    ''' <summary>
    ''' The scaling factor the logger's own ExtIO path reports with its spectra.
    ''' </summary>
    Friend Const SpectrumScalingFactor As Double = 0.390625

    Friend WithEvents anExtIO As ISdrDevice
    Friend ReadOnly Property DLLFilename As String
    Friend Property IsGUIOpen As Boolean = False
    Friend Property TotalBuffersReceived As Long = 0
    ''' <summary>
    ''' The address of the requester the spectra go to; empty until the first SetParms.
    ''' </summary>
    Friend Property Owner As String = ""
    Friend Property ExtIOZoomFactor As Integer = 1

    Private RequestedFrequency As Integer = 0
    Private SourceName As String = ""
    Private FrequencyBins As Integer = 0
    Private DisplayBins As Integer = 0
    Private RefLevel As Integer = 255
    Private SampleBuffer(-1) As Complex
    Private BufferCount As Integer = 0
    Private BufferLO As Integer = 0
    Private Window(-1) As Double
    Private ReadOnly SpectrumSender As New UdpClient

    Friend Sub New(dllName As String)
        DLLFilename = dllName
        Select Case True
            Case StartsWithAnyMarker(dllName, NativeSdrPlayDuoMarker, NativeSdrPlayDuoMarkerShort)
                anExtIO = New SdrPlayDuoDevice
            Case StartsWithAnyMarker(dllName, NativeSdrPlayMarker, NativeSdrPlayMarkerShort, NativeSdrPlayMarkerShortAlt)
                anExtIO = New SdrPlayDevice
            Case StartsWithAnyMarker(dllName, NativeAirspyHfMarker, NativeAirspyHfMarkerShort)
                anExtIO = New AirspyHfDevice
            Case Else
                anExtIO = New ExtioSdrDevice
        End Select
    End Sub

    Friend ReadOnly Property SampleFrequency As Integer
        Get
            Return anExtIO.GetHWSR
        End Get
    End Property

    ''' <summary>
    ''' The tuned frequency in Hz while started, else the last one asked for.
    ''' </summary>
    Friend ReadOnly Property Frequency As Integer
        Get
            Return If(anExtIO.IsHardwareStarted, anExtIO.GetHWLO, RequestedFrequency)
        End Get
    End Property

    ''' <summary>
    ''' Loads and opens the device without starting it. An ExtIO plug-in is looked for in folder.
    ''' </summary>
    Friend Sub Open(folder As String)
        If TypeOf anExtIO Is ExtioSdrDevice Then
            anExtIO.UseLibrary(Path.Combine(folder, DLLFilename))
        Else
            anExtIO.UseLibrary(DLLFilename)
        End If
        If anExtIO.OpenHW() = 0 Then Throw New ApplicationException("Error opening " & DLLFilename)
    End Sub

    ''' <summary>
    ''' Takes a request: the spectra go to ipAddr, named dll, and the device is started or retuned
    ''' to freq Hz. zoomIndex is the number of FFT bins per display bin (at least 1), halved until
    ''' it no longer exceeds FrequencyBins / DisplayBins. The radio number and zoom flags take no part.
    ''' </summary>
    Friend Sub SetParms(dll As String, freq As Double, radioNr As Integer, frequencyBins As Integer, displayBins As Integer, zoomIn As Boolean, zoomOut As Boolean, refLevel As Integer, ipAddr As String, zoomIndex As Integer)
        SyncLock SpectrumSender
            SourceName = dll
            Me.FrequencyBins = frequencyBins
            Me.DisplayBins = displayBins
            Me.RefLevel = refLevel
            Owner = ipAddr
            ExtIOZoomFactor = Math.Max(1, zoomIndex)
            RequestedFrequency = CInt(freq)
        End SyncLock
        If Not anExtIO.IsHardwareOpen OrElse IsGUIOpen Then Exit Sub
        If Not anExtIO.IsHardwareStarted Then
            anExtIO.StartHW(RequestedFrequency)
        ElseIf anExtIO.GetHWLO <> RequestedFrequency Then
            anExtIO.SetHWLO(RequestedFrequency)
        End If
    End Sub

    ''' <summary>
    ''' A modal settings dialog is shown and a started device restarted so the new settings apply.
    ''' A plug-in's own window is toggled: the device is stopped while it shows, and started again
    ''' when it is hidden.
    ''' </summary>
    Friend Sub HideShowGUI()
        If anExtIO.IsGuiModal Then
            anExtIO.ShowGUI()
            If anExtIO.IsHardwareStarted Then anExtIO.StartHW(anExtIO.GetHWLO)
        ElseIf IsGUIOpen Then
            anExtIO.HideGUI()
            anExtIO.StartHW(RequestedFrequency)
            IsGUIOpen = False
        Else
            anExtIO.StopHW()
            anExtIO.ShowGUI()
            IsGUIOpen = True
        End If
    End Sub

    Friend Sub Close()
        If IsGUIOpen Then anExtIO.HideGUI()
        anExtIO.StopHW()
        anExtIO.CloseHW()
        SpectrumSender.Close()
    End Sub

    ''' <summary>
    ''' Raised on the device's thread. Real carries Q and Imaginary carries I; the buffer holds I + jQ.
    ''' A retune starts the buffer again, so one frame never mixes two LO frequencies. Samples
    ''' before the device reports itself started are dropped: a native device streams before it
    ''' sets the LO that GetHWLO gives.
    ''' </summary>
    Private Sub anExtIO_SamplesAvailable(sender As Object, ByRef data() As Complex, len As Integer, RadioNr As Integer) Handles anExtIO.SamplesAvailable
        TotalBuffersReceived += 1
        Try
            If Owner.Length = 0 OrElse FrequencyBins < 2 OrElse DisplayBins < 1 OrElse Not anExtIO.IsHardwareStarted Then Exit Sub
            If SampleBuffer.Length <> FrequencyBins OrElse BufferLO <> anExtIO.GetHWLO Then
                ReDim SampleBuffer(FrequencyBins - 1)
                BufferCount = 0
                BufferLO = anExtIO.GetHWLO
            End If
            For i As Integer = 0 To Math.Min(len, data.Length) - 1
                SampleBuffer(BufferCount) = New Complex(data(i).Imaginary, data(i).Real)
                BufferCount += 1
                If BufferCount = SampleBuffer.Length Then
                    SendSpectrum(SampleBuffer)
                    BufferCount = 0
                End If
            Next
        Catch ex As Exception
            LogError("Logerror.txt", DLLFilename & ": " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Hamming window, FFT, levels in dB (lowest frequency first), the middle DisplayBins *
    ''' ExtIOZoomFactor bins reduced to DisplayBins by taking each group's peak, then the floor taken
    ''' off as the logger's own ExtIO path does: the mean level, or -RefLevel when RefLevel is below
    ''' 255, counts as 0 and lower levels clamp to 0. Edges go in kHz.
    ''' </summary>
    Private Sub SendSpectrum(samples() As Complex)
        Dim n As Integer = samples.Length
        Dim bins As Integer = DisplayBins
        Dim zoomfactor As Integer = CInt(Math.Max(1.0, n / bins))
        Do While ExtIOZoomFactor > zoomfactor
            ExtIOZoomFactor \= 2
        Loop
        Dim zoom As Integer = ExtIOZoomFactor

        If Window.Length <> n Then Window = New FftSharp.Windows.Hamming().Create(n)
        Dim gain As Double = n * Window.Average
        For i As Integer = 0 To n - 1
            samples(i) *= Window(i)
        Next
        FftSharp.FFT.Forward(samples)
        Dim levels(n - 1) As Double
        For i As Integer = 0 To n - 1
            levels(i) = 20 * Math.Log10(Math.Max(samples(i).Magnitude / gain, 0.0000000001)) + 30
        Next
        levels = FftSharp.FFT.FftShift(levels)

        Dim first As Integer = Math.Max(0, (n - bins * zoom) \ 2)
        Dim display(bins - 1) As Double
        For j As Integer = 0 To bins - 1
            display(j) = Double.MinValue
            For k As Integer = first + j * zoom To Math.Min(n, first + (j + 1) * zoom) - 1
                display(j) = Math.Max(display(j), levels(k))
            Next
        Next
        Dim floor As Double = If(RefLevel < 255, -RefLevel, display.Where(Function(v) v > Double.MinValue).DefaultIfEmpty(0).Average)
        Dim values As String = String.Join(",", display.Select(Function(v) CInt(Math.Min(UShort.MaxValue, Math.Max(0, v - floor))).ToString(CultureInfo.InvariantCulture)))

        Dim halfSpan As Double = SampleFrequency * zoom / 2 / zoomfactor
        Dim message As Byte()
        Using ms As New MemoryStream
            Using writer As Xml.XmlWriter = NewWriter(ms)
                writer.WriteStartElement("Spectrum")
                WriteXMLElement(writer, "Name", SourceName)
                WriteXMLElement(writer, "LowScopeFrequency", ((BufferLO - halfSpan) / 1000).ToString(CultureInfo.InvariantCulture))
                WriteXMLElement(writer, "HighScopeFrequency", ((BufferLO + halfSpan) / 1000).ToString(CultureInfo.InvariantCulture))
                WriteXMLElement(writer, "ScalingFactor", SpectrumScalingFactor.ToString(CultureInfo.InvariantCulture))
                WriteXMLElement(writer, "DataCount", bins.ToString(CultureInfo.InvariantCulture))
                WriteXMLElement(writer, "SpectrumData", values)
                writer.WriteEndElement()
            End Using
            message = ms.ToArray
        End Using
        SyncLock SpectrumSender
            SpectrumSender.Send(message, message.Length, Owner, SpectrumPort)
        End SyncLock
    End Sub
End Class
