' Turns raw band-scope sweeps into display levels, signal lists and quiet "CQ" spots, and manages
' an external SDR server process. Subclasses override the empty hooks (PreProcessSpectrum,
' SetFreq, SendSpectrumCmd and others), fill RawLevel for each sweep, then call
' PostProcessSpectrum. PostProcessSpectrum checks for static crashes, merges RawLevel into
' decaying SpectrumLevels, builds running sums, throttles display rate, counts signals and then
' raises ShowWaterfall and ShowSpectrum. All per-pixel arrays are sized by RedimArrays from
' SpectrumPixels, and SignalAbove, SignalBelow and PostProcessSpectrum share LockObject so a
' lookup never sees a half-updated sweep. Raw sweeps can also be relayed as XML to a list of
' network addresses.
#Region "Imports"

Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml


#End Region

Namespace AlleRel.Net
''' <summary>
''' Instantiable base type: the hook members have empty bodies and do nothing unless a subclass
''' overrides them, so callers can invoke any of them on every scope type without checking which one
''' it is.
''' </summary>
Public Class AbstractSpectrumProcessing

#Region "Variable definitions"

    ''' <summary>
    ''' Sweeps per second, measured by IsThrottled over each block of 10 arrivals; it stays 0 until
    ''' the first block completes. PostProcessSpectrum divides by it to size per-sweep decay steps,
    ''' and uses it to age CQCumulativeLevels only when it exceeds 0.5.
    ''' </summary>
    Friend Overridable Property RefreshRate As Double = 0

    ''' <summary>
    ''' Sweeps per second that arrived at least one display interval after the last processed sweep,
    ''' measured over the same 10-arrival block as RefreshRate.
    ''' </summary>
    Friend Overridable Property ProcessedRate As Single = 0

    ''' <summary>
    ''' Created on first use by CountSignals when UseAlternateSSBSignalDetection is set;
    ''' AdjustSpectrumLevels replaces it for one hard-coded station call sign when the radio is
    ''' retuned.
    ''' </summary>
    Private FrameBuffer As SpectrumFrameBuffer

    ''' <summary>
    ''' Both counts are handed unchanged to every new SpectrumFrameBuffer.
    ''' </summary>
    Private AccumulateFrameCount As Integer = 1
    Private TotalDirectionFrames As Integer = 90

    ''' <summary>
    ''' Arrivals and processed sweeps in the current measuring block; IsThrottled resets both to 0
    ''' after every 10th arrival.
    ''' </summary>
    Private DataArrivalCount As Integer = 0
    Private ProcessedCount As Integer = 0
    ''' <summary>
    ''' Millisecond tick at which the current 10-arrival block began; it starts at construction
    ''' time, so the first RefreshRate also covers any delay before sweeps start arriving.
    ''' </summary>
    Private ArrivalIntervalStart As Long = TimeGetTime()

    ''' <summary>
    ''' Crash sweeps in the current 10-frame block; PostProcessSpectrum turns it into
    ''' StaticCrashPercent, each crash frame being worth 10 percent.
    ''' </summary>
    Private StaticCrashCount As Integer = 0

    Public Event ShowSpectrum()
    Public Event ShowWaterfall()
    Public Event StaticCrash()
    Public Event IcomFixedEdge(Range As String, EdgeNumber As String, LowerEdge As Double, HigherEdge As Double)

    Public Radio As RadioInterface
    ''' <summary>
    ''' While positive, each PostProcessSpectrum call decrements it and returns after the crash
    ''' bookkeeping, so that sweep never reaches the display arrays.
    ''' </summary>
    Private SampleSkipCount As Integer = 0
    ''' <summary>
    ''' Serializes PostProcessSpectrum against SignalAbove and SignalBelow so a frequency lookup
    ''' never reads arrays that are halfway through an update.
    ''' </summary>
    Private LockObject As New Object
    ''' <summary>
    ''' The server process launched by StartSDRServer; CloseSDRServer stops it and clears this
    ''' reference.
    ''' </summary>
    Private StartedProcess As Process = Nothing
    Public IsAntiSmear As Boolean = False
    ''' <summary>
    ''' Scratch pixel index computed by UpdateDictionary for the frequency being recorded.
    ''' </summary>
    Private FreqToPixel As Integer
    ''' <summary>
    ''' Signals keyed by frequency for the alternate SSB detection path; CountSignals drops entries
    ''' whose RemoveMe returns true for the current GMT time and copies the remainder into
    ''' IdentifiedSignals.
    ''' </summary>
    Friend ManagedSignals As New Dictionary(Of Double, CorrelatedSignal)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Number of pixels per sweep; it is -1 until a subclass sets it, and Ubound and RedimArrays
    ''' are both derived from it.
    ''' </summary>
    Friend Overridable Property SpectrumPixels As Integer = -1
    Friend Overridable Property LowScopeFrequency As Double = 0
    Friend Overridable Property HighScopeFrequency As Double = 0

    ''' <summary>
    ''' Level a pixel must exceed to count as a signal. PostProcessSpectrum overwrites it with
    ''' DynamicNoiseFloor after every non-crash sweep, so any value set elsewhere only holds until
    ''' then.
    ''' </summary>
    Friend Overridable Property SpectrumSignalThreshold As Single = 3


    ''' <summary>
    ''' Scope edges of the previous sweep; AdjustSpectrumLevels compares them with the current edges
    ''' to decide between clearing the arrays and scrolling them.
    ''' </summary>
    Friend Overridable Property LastLowScopeFrequency As Double = 0
    Friend Overridable Property LastHighScopeFrequency As Double = 0

    ''' <summary>
    ''' Noise floor in raw level units. PostProcessSpectrum treats a pixel as live only above 1.05
    ''' times this value, and CheckForNewDynamicNoiseFloor reruns the quiet-spot search whenever it
    ''' changes.
    ''' </summary>
    Friend Overridable Property DynamicNoiseFloor As Single = 5.3333335

    ''' <summary>
    ''' Mean of SpectrumLevels over all pixels for the last processed sweep; AveragedB is the same
    ''' mean multiplied by ScalingFactor and is printed in the CQFrequency status message.
    ''' </summary>
    Friend Overridable Property AverageSignalStrength As Double = 0
    Friend Overridable Property AveragedB As Double = 0

    ''' <summary>
    ''' PostProcessSpectrum zeroes TotalSig at the start of every sweep and copies it into
    ''' LastTotalSig once the sweep passes the crash check.
    ''' </summary>
    Friend Overridable Property TotalSig As Integer = 0
    Friend Overridable Property LastTotalSig As Integer = 0

    ''' <summary>
    ''' Sum of SpectrumLevels across the sweep; being an Integer, each running total is rounded when
    ''' stored.
    ''' </summary>
    Friend Overridable Property TotalSignalStrength As Integer = 0

    Friend Overridable Property IsFixedModeSpectrumDisplay As Boolean = True

    ''' <summary>
    ''' When true, SignalAbove and SignalBelow skip any signal whose pixel has not been refreshed by
    ''' a strong reading within the last 1000 ms, according to LastHeard.
    ''' </summary>
    Friend Overridable Property IsRecentSignalsOnly = False

    ''' <summary>
    ''' Count of valid leading entries in IdentifiedSignals; entries past it are either zeroed or
    ''' ignored by the lookups.
    ''' </summary>
    Friend Overridable Property SignalCount As Integer = 0

    ''' <summary>
    ''' Fraction of pixels that must rise above both the previous sweep and the threshold for a
    ''' sweep to count as a static crash; with 1024 pixels, 0.4 gives 409.6, so 410 rising pixels
    ''' are needed.
    ''' </summary>
    Friend Overridable Property StaticSensitivity As Single = 0.4

    ''' <summary>
    ''' Converts raw levels to dB; at 5/16, a raw 64 becomes 20 dB, which PostProcessSpectrum turns
    ''' into a linear power of 10^(20/10) = 100 for CumulativeLevels.
    ''' </summary>
    Friend Overridable Property ScalingFactor As Double = 5 / 16

    Friend Overridable Property ScopeName As String = "Unnamed Scope"
    Friend Overridable Property SourceName As String = "Unnamed Source"
    Friend Overridable Property SourceCategory As String = "Radio 1"

    Friend Overridable Property ExternalSourceName As String = "Unnamed Source"

    Friend Overridable Property IsRelayingSpectrum As Boolean = False

    Friend Overridable Property AirspyServerAddress As String

    Friend Overridable Property IsAutoConfig As Boolean = False

    ''' <summary>
    ''' -1 means no sample rate has been set.
    ''' </summary>
    Friend Overridable Property SampleFrequency As Double = -1

    Friend Overridable Property AssociatedRadioNr As Integer = 1

    Friend Overridable Property StaticCrashPercent As Single = 0

    Friend Overridable Property IFFrequency As Double = 0

    Friend Overridable Property StartDLLFileName As String = ""
    ''' <summary>
    ''' -1 means no frequency has been recorded yet.
    ''' </summary>
    Friend CurrentFrequency As Double = -1

    Friend Overridable Property WhichSpots As String = ""
    Friend Overridable Property WhichRedSignalMarkers As String = ""
    Friend Overridable Property UseSDRServer As Boolean
    Friend AssignedPort As Integer = 0
    ''' <summary>
    ''' Stores the last zoom index for each mode family under the keys "CW", "SSB" and "DIGI";
    ''' UpdateZoomByModeDictionary writes it and ModeChange reads it.
    ''' </summary>
    Friend ZoomByModeDictionary As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Once true, StartSDRServer returns early unless it is called with force, so repeated calls do
    ''' not keep launching servers.
    ''' </summary>
    Friend IsAlreadyTriedSDRServerStart As Boolean = False

    ''' <summary>
    ''' An address of the form "host:port" makes StartSDRServer use that port and record it in
    ''' AssignedPort; the default has no port part, so one is assigned instead.
    ''' </summary>
    Friend Property SDRServerConnectionAddress As String = "127.0.0.1"

    Friend Overridable Property HWLOOffset As Int64 = 0

    ''' <summary>
    ''' Upper limit on processed sweeps per second; at 40, sweeps arriving less than 1000 / 40 = 25
    ''' ms after the last processed one are throttled.
    ''' </summary>
    Friend Overridable Property MaxAllowedDisplayRate As Integer = 40
    ''' <summary>
    ''' Time for a held peak to fall back to the noise floor; PostProcessSpectrum spreads the drop
    ''' over SignalDecaySeconds times RefreshRate sweeps.
    ''' </summary>
    Friend Overridable Property SignalDecaySeconds As Single = 4
    ''' <summary>
    ''' When true, FindSignalAbove and FindSignalBelow round phone signal frequencies to the nearest
    ''' 0.5 kHz instead of 0.1 kHz.
    ''' </summary>
    Friend Overridable Property RoundSigsToNearest05kHz As Boolean = False
    Friend Overridable Property UseAlternateSSBSignalDetection As Boolean = False

    Friend Overridable Property AirspyRefLevel As Integer = 255
    ''' <summary>
    ''' Backing value for ZoomIndex, kept between 1 and 10 by UpdateZoomByModeDictionary.
    ''' </summary>
    Dim mvarZoomIndex As Integer = 1

    ''' <summary>
    ''' Reading returns the current index. Setting it clamps the value and also records it as the
    ''' zoom for the current mode family, so that ModeChange can restore it later.
    ''' </summary>
    Public Property ZoomIndex() As Double
        Get
            ZoomIndex = mvarZoomIndex
        End Get
        Set(ByVal value As Double)
            ' The Double value is rounded to an Integer when passed; 2.6, for example, is stored
            ' as 3.
            UpdateZoomByModeDictionary(value)
        End Set
    End Property

    Friend Overridable Property AvgAirspyRefLevel As Integer = 128
    Friend Overridable Property FrequencyBins As Integer = 0
    Friend Overridable Property DisplayBins As Integer = 1024
    Friend Overridable Property NewDisplayBins As Integer = 1024
    Friend Overridable Property ExtIOZoomFactor As Integer = 1

    Friend Overridable Property IsIntegratedSDR As Boolean = False

    Friend Overridable Property IsIQReversed As Boolean = False

    Friend Overridable Property ImaginaryFirst As Boolean = True
    Friend Overridable Property LastRXTime As Int64 = 0
    Friend Overridable Property MinimumDisplayInterval As Integer = 130
    ''' <summary>
    ''' Backing field for IsShutdownInProgress; it is Friend, so other code can also change it
    ''' without going through the property.
    ''' </summary>
    Friend _IsShutdownInProgress As Boolean = False
    Friend Overridable Property IsShutdownInProgress As Boolean
        Get
            Return _IsShutdownInProgress
        End Get
        Set(value As Boolean)
            _IsShutdownInProgress = value
        End Set
    End Property
    Friend ZoomingIn As Boolean = False
    Friend ZoomingOut As Boolean = False

    Friend Overridable Property SamplesReturned As Integer = 0

    Friend Overridable Property GUIIsShowing As Boolean = False

    Friend Overridable Property DLLFileName As String = ""

    Friend Overridable Property IsDisplayComplete() As Object = True

    Friend Overridable Property IsOpen() As Object = False

    Friend Overridable Property WindowState() As Object = FormWindowState.Normal

    ''' <summary>
    ''' Backing for UseAlternateSignaDetection; CountSignals reads UseAlternateSSBSignalDetection,
    ''' which is a separate flag.
    ''' </summary>
    Private _UseAlternateSignalDetection As Boolean = False
    Friend Overridable Property UseAlternateSignaDetection As Boolean
        Get
            Return _UseAlternateSignalDetection
        End Get
        Set(value As Boolean)
            _UseAlternateSignalDetection = value
        End Set
    End Property

    ''' <summary>
    ''' Maps a pixel index to a persistence count. UpdateDictionary adds 3 per detection up to 10
    ''' times max(RefreshRate, 3), and each AlternateCountSignals pass subtracts 1 and drops entries
    ''' that would fall to 0. A new pixel enters at 2, ends that pass at 1, and disappears on the
    ''' next pass unless it is detected again (1 + 3 - 1 = 3).
    ''' </summary>
    Friend SignalFreqCounts As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Display levels with peak hold: a new strong reading jumps straight up, then falls by
    ''' DecayVal each sweep. Like the other per-pixel arrays here, it holds two elements until
    ''' RedimArrays sizes it to SpectrumPixels.
    ''' </summary>
    Friend SpectrumLevels(1) As Single
    ''' <summary>
    ''' Inclusive running total of linear power 10^(dB/10) over pixels above the threshold, so the
    ''' difference between two entries gives the power between two pixels in constant time.
    ''' </summary>
    Friend CumulativeLevels(1) As Single
    ''' <summary>
    ''' Running total across pixels of each pixel's excess over the noise floor, aged over about 60
    ''' seconds of sweeps; FindMultipleCQFrequencies differences it to score quiet windows.
    ''' </summary>
    Friend CQCumulativeLevels(1) As Double
    ''' <summary>
    ''' Amount each held display level drops per sweep; Single.MaxValue makes a level fall straight
    ''' to 0 as soon as it is next decayed.
    ''' </summary>
    Friend DecayVal(1) As Single
    ''' <summary>
    ''' RawLevel of the last non-crash sweep, used to count rising pixels in crash detection.
    ''' </summary>
    Friend PriorSweep(1) As UShort
    ''' <summary>
    ''' Raw levels of the current sweep, written by the subclass before PostProcessSpectrum runs and
    ''' also relayed by BroadcastSpectrum.
    ''' </summary>
    Friend RawLevel(1) As UShort
    ''' <summary>
    ''' Detected signal frequencies in kHz; only the first SignalCount entries are valid.
    ''' </summary>
    Friend IdentifiedSignals(1) As Double
    ''' <summary>
    ''' TimeGetTime tick at which each pixel last took a new peak above the noise floor.
    ''' </summary>
    Friend LastHeard(1) As Integer

    ''' <summary>
    ''' Tick at which the last sweep passed the throttle.
    ''' </summary>
    Private LastProcessedSpectrum As Integer = 0
    ''' <summary>
    ''' Count of sweeps seen; crash detection is skipped for the first 10 so that PriorSweep holds
    ''' real data before pixels are compared against it.
    ''' </summary>
    Private TotalSamplesReceived As Long = 0

    Friend Overridable Property IP As String = ""
    Friend Overridable Property ServerIP As String = ""
    Friend Overridable Property Port As Integer = 0
    Friend Overridable Property ServerPort As Integer = 0
    Friend Overridable Property IPList As String = ""
    Friend Overridable Property ServerIPs As String = ""

#End Region

#Region "Event Firing Methods"
    ''' <summary>
    ''' Hook that PostProcessSpectrum calls with False on each early return; it does nothing here.
    ''' </summary>
    Friend Overridable Sub SamplingSuspended(abool As Boolean)
    End Sub
    ''' <summary>
    ''' Only the declaring class may raise its events, so subclasses use these wrappers to raise
    ''' them.
    ''' </summary>
    Friend Sub RaiseShowSpectrum()
        RaiseEvent ShowSpectrum()
    End Sub

    Friend Sub RaiseShowWaterfall()
        RaiseEvent ShowWaterfall()
    End Sub

    Friend Sub RaiseStaticCrash()
        RaiseEvent StaticCrash()
    End Sub

    Friend Sub RaiseIcomFixedEdgeEvent(Range As String, EdgeNumber As String, LowerEdge As Double, HigherEdge As Double)
        RaiseEvent IcomFixedEdge(Range, EdgeNumber, LowerEdge, HigherEdge)
    End Sub

#End Region

    ''' <summary>
    ''' Overridable hooks with empty bodies; scope types that need them supply the behaviour.
    ''' </summary>
    Friend Overridable Sub InitializeExtIO(bins As Integer, dbins As Integer, DLLName As String)
    End Sub
    Friend Overridable Sub SetFreq(ByVal aFreq As Long, Optional ByVal Spy As SDRSharp.FrontEnds.SpyServer.SpyClient = Nothing)
    End Sub
    Friend Overridable Sub SendInfo()
    End Sub
    Friend Overridable Sub ShowHideGUI()
    End Sub
    Friend Overridable Sub Close()
    End Sub

#Region "Spectrum Processing Methods"

    ''' <summary>
    ''' Adds the radio's transverter offset to both scope edges before handing the sweep on, so all
    ''' later frequency work is in on-air kHz.
    ''' </summary>
    Friend Sub ProcessSpectrum(ScopeName As String, dataString As String, Optional LowscopeFreq As Double = 0, Optional HighScopeFreq As Double = 0, Optional scalefactor As Double = 0, Optional datacount As Integer = -1)
        PreProcessSpectrum(ScopeName, dataString, LowscopeFreq + Radio.TrvrOffset, HighScopeFreq + Radio.TrvrOffset, scalefactor, datacount)
    End Sub

    ''' <summary>
    ''' Same as the string overload, but for numeric sweep data.
    ''' </summary>
    Friend Sub ProcessSpectrum(ScopeName As String, data As Double(), Optional LowscopeFreq As Double = 0, Optional HighScopeFreq As Double = 0, Optional scalefactor As Double = 0, Optional datacount As Integer = -1, Optional ShiftBins As Integer = 0)
        PreProcessSpectrum(ScopeName, data, LowscopeFreq + Radio.TrvrOffset, HighScopeFreq + Radio.TrvrOffset, scalefactor, datacount)
    End Sub

    ''' <summary>
    ''' The static LastMode starts as "?", which matches no mode, so the first call always restores
    ''' the stored zoom for the current mode family and sends the spectrum command. Later calls act
    ''' only when the mode actually changes, and a family with no stored zoom keeps the current
    ''' index.
    ''' </summary>
    Friend Sub ModeChange()
        Static LastMode As String = "?"

        Dim newMode = AlleRelCommon.ModeClass.ContactMode(Radio.RadioNr)
        If newMode <> LastMode Then
            Select Case newMode
                Case "CW" : If ZoomByModeDictionary.ContainsKey("CW") Then mvarZoomIndex = ZoomByModeDictionary("CW")
                Case "USB", "LSB" : If ZoomByModeDictionary.ContainsKey("SSB") Then mvarZoomIndex = ZoomByModeDictionary("SSB")
                Case Else : If ZoomByModeDictionary.ContainsKey("DIGI") Then mvarZoomIndex = ZoomByModeDictionary("DIGI")
            End Select
            LastMode = newMode
            SendSpectrumCmd()
        End If

    End Sub

    Friend Overridable Sub SendSpectrumCmd()
    End Sub
    Friend Overridable Sub PreProcessSpectrum(ScopeName As String, dataString As String, Optional LowscopeFreq As Double = 0, Optional HighScopeFreq As Double = 0, Optional scalefactor As Double = 0, Optional datacount As Integer = -1)
    End Sub

    ''' <summary>
    ''' Call once per sweep. It updates the rate statistics and reports whether the sweep came too
    ''' soon after the last processed one. With 10 arrivals in 500 ms, RefreshRate = 10000 / 500 =
    ''' 20. With the default limit of 40, a sweep 20 ms after the last processed one returns True
    ''' and leaves LastProcessedSpectrum unchanged, so the next sweep is measured from the same
    ''' point.
    ''' </summary>
    Friend Function IsThrottled() As Boolean
        Dim Now As Integer = TimeGetTime()
        DataArrivalCount += 1
        ' Counts a sweep as processed before the throttle decision below, so ProcessedRate
        ' reflects sweeps that were allowed through.
        If Now - LastProcessedSpectrum > 1000 / MaxAllowedDisplayRate Then
            ProcessedCount += 1
        End If
        If DataArrivalCount = 10 Then
            RefreshRate = 10000 / Math.Max(1, Now - ArrivalIntervalStart)
            ProcessedRate = (ProcessedCount * 1000) / Math.Max(1, Now - ArrivalIntervalStart)
            ArrivalIntervalStart = Now
            DataArrivalCount = 0
            ProcessedCount = 0
        End If
        If Now - LastProcessedSpectrum < 1000 / MaxAllowedDisplayRate Then
            IsThrottled = True
        Else
            LastProcessedSpectrum = Now
            IsThrottled = False
        End If
    End Function

    ''' <summary>
    ''' Clamps the index to 1..10 (12 becomes 10, 0 becomes 1) and stores it under the family of the
    ''' mode for AssociatedRadioNr: "CW", "SSB" for USB or LSB, and "DIGI" for anything else.
    ''' </summary>
    Friend Sub UpdateZoomByModeDictionary(value As Integer)
        Dim Mode As String = AlleRelCommon.ModeClass.ContactMode(AssociatedRadioNr)
        mvarZoomIndex = value
        If mvarZoomIndex > 10 Then mvarZoomIndex = 10
        If mvarZoomIndex < 1 Then mvarZoomIndex = 1

        Try
            Select Case Mode
                Case "CW" : ZoomByModeDictionary("CW") = mvarZoomIndex
                Case "USB", "LSB" : ZoomByModeDictionary("SSB") = mvarZoomIndex
                Case Else : ZoomByModeDictionary("DIGI") = mvarZoomIndex
            End Select
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True, and wipes the first datacount pixels of the display, raw and decay arrays,
    ''' while the associated radio transmits and for 240 ms after its last transmission. It also
    ''' discards BestCQFreqs so lookups fall back to detected signals. datacount must not exceed the
    ''' array length.
    ''' </summary>
    Friend Function TxSuppressed(level As Integer, LowScopeFreq As Double, datacount As Integer, TxDetectionLevel As Integer) As Boolean
        Dim TimeAfterTxSuppressionMS As Integer = 240 ' to allow for the bleed over plus Tx/Rx time
        ' this value is lower than the allowed rate of 5 sweeps per second. Should prevent unnecessary dropping of data,

        If Not AlleRelCommon.Station.RadioFor(AssociatedRadioNr).isRX Then
            For i As Integer = 0 To datacount - 1
                SpectrumLevels(i) = 0
                RawLevel(i) = 0
                DecayVal(i) = 0
            Next
            BestCQFreqs = Nothing
            Return True ' No new spectrum data when tx'ing
        End If

        If TimeGetTime() - AlleRelCommon.Station.RadioFor(AssociatedRadioNr).LastTXTime < TimeAfterTxSuppressionMS Then
            For i As Integer = 0 To datacount - 1
                SpectrumLevels(i) = 0
                RawLevel(i) = 0
                DecayVal(i) = 0
            Next
            BestCQFreqs = Nothing
            Return True ' Yes, in this case, the scope can't detect a tx so far below fs/2, but we don't know which
            'spectral ranges were affected essentially noise and normal tx
        End If

        Return False
    End Function

    Friend Overridable Sub PreProcessSpectrum(ScopeName As String, data As Double(), Optional LowscopeFreq As Double = 0, Optional HighScopeFreq As Double = 0, Optional scalefactor As Double = 0, Optional datacount As Integer = -1)
    End Sub

    ''' <summary>
    ''' Width of one pixel in kHz, for example 50 kHz over 1000 pixels gives 0.05. It returns 1 when
    ''' the high edge is not above the low edge, so callers do not divide a zero or negative span.
    ''' </summary>
    Friend Function khzPerPixel() As Double
        If HighScopeFrequency <= LowScopeFrequency Then
            Return 1
        End If
        Return ((HighScopeFrequency - LowScopeFrequency) / SpectrumPixels)
    End Function

    ''' <summary>
    ''' Gives each new buffer this instance as its owner, so any frames it held before are dropped
    ''' with the old buffer.
    ''' </summary>
    Private Sub CreateNewSpectrumFrameBuffer()
        FrameBuffer = New SpectrumFrameBuffer(AccumulateFrameCount, TotalDirectionFrames, Me)
    End Sub

    Friend Function Bandwidth() As Double
        Return (HighScopeFrequency - LowScopeFrequency)
    End Function

    ''' <summary>
    ''' Keeps stored levels lined up with frequency when the scope moves. If the span width changed,
    ''' or anti-smear is on and the radio was retuned, it clears the display and CQ levels and
    ''' returns. Otherwise it scrolls SpectrumLevels and DecayVal by the number of pixels the low
    ''' edge moved. LastLowScopeFrequency and LastHighScopeFrequency must still hold the previous
    ''' sweep's edges when this runs.
    ''' </summary>
    Friend Sub AdjustSpectrumLevels()
        Static LastSpectrumFrequency As Double = 0

        If LastHighScopeFrequency - LastLowScopeFrequency <> HighScopeFrequency - LowScopeFrequency OrElse
       (IsAntiSmear = True AndAlso LastSpectrumFrequency <> Radio.Frequency()) Then
            For scopex As Integer = 0 To Ubound()
                SpectrumLevels(scopex) = 0
                CQCumulativeLevels(scopex) = 0
            Next
            LastSpectrumFrequency = Radio.Frequency()
            Return
        End If
        ' For one hard-coded station call sign, a retune also discards the frame buffer.
        If AlleRelCommon.Station.MyCall = "CYRETEC" AndAlso LastSpectrumFrequency <> Radio.Frequency() Then
            CreateNewSpectrumFrameBuffer()
        End If

        ' If the spectrum of the radio changed then we have to move the
        'spectrum data around to keep the CQ values correct.
        LastSpectrumFrequency = Radio.Frequency()
        If LowScopeFrequency > LastLowScopeFrequency Then
            ' Tuning upwards. Need to shift spectrum down to keep the CQs proper
            Dim i As Integer = 0
            ' Rounded pixel shift; a low edge moving up 1 kHz at 0.05 kHz per pixel shifts 20
            ' pixels, so pixel 20 moves to pixel 0 and the top 20 pixels are zeroed.
            Dim PixelsShifted As Integer = (LowScopeFrequency - LastLowScopeFrequency) / khzPerPixel()
            Dim j As Integer = 0
            j = 0
            For i = 0 To Ubound()
                ' CQCumulativeLevels is cleared rather than shifted because each entry is a total
                ' counted from pixel 0, which changes whenever the low edge moves.
                CQCumulativeLevels(i) = 0
                If i >= PixelsShifted Then
                    SpectrumLevels(j) = SpectrumLevels(i)
                    DecayVal(j) = DecayVal(i)
                    j += 1
                Else
                    SpectrumLevels(i) = 0
                    DecayVal(i) = 0
                End If
            Next
            For k As Integer = j To Ubound()
                SpectrumLevels(k) = 0
                DecayVal(k) = 0
            Next
        ElseIf LowScopeFrequency < LastLowScopeFrequency Then
            ' Tuning downwards. Need to shift spectrum up.
            Dim i As Integer = 0
            ' Moving the low edge down 1 kHz at 0.05 kHz per pixel gives 20; j starts 20 below the
            ' top, each pixel from the top down takes the value 20 below it, and pixels 0 to 19
            ' are zeroed.
            Dim PixelsShifted As Integer = (LastLowScopeFrequency - LowScopeFrequency) / khzPerPixel()
            Dim j As Integer = Ubound() - PixelsShifted
            For i = Ubound() To 0 Step -1
                CQCumulativeLevels(i) = 0
                If i >= PixelsShifted Then
                    SpectrumLevels(i) = SpectrumLevels(j)
                    DecayVal(i) = DecayVal(j)
                    j -= 1
                Else
                    SpectrumLevels(i) = 0
                    DecayVal(i) = 0
                End If
            Next
        Else
            ' Other changes, this will most lilely be due to a mode change or a bandwidth change
            ' Do nothing for now
        End If

    End Sub

    ''' <summary>
    ''' Finds the next frequency above aFreq. When a quiet-spot list exists, it returns the lowest
    ''' quiet-spot start above aFreq + 0.4 kHz (aFreq - 0.4 in LSB), plus the mode adjustment and in
    ''' LSB the SSB width, or aFreq itself if none qualifies. Without that list, it returns the
    ''' nearest detected signal more than one pixel above aFreq, limited to the scope and band top.
    ''' Errors return aFreq.
    ''' </summary>
    Friend Function SignalAbove(ByVal aFreq As Double) As Double
        SyncLock LockObject
            Try
                Dim now As Integer = AlleRelCommon.TimeGetTime()
                Dim best As Double = 1.0E+40
                Dim i As Integer
                If BestCQFreqs IsNot Nothing Then
                    Dim signalWidth As Double = 0.4
                    If Radio.Mode = "LSB" Then
                        signalWidth = -0.4
                    End If
                    Dim CandidateFreq As Double = Double.MaxValue
                    For idx = 0 To BestCQFreqs.Count - 1
                        If BestCQFreqs(idx).Value > aFreq + signalWidth Then
                            If BestCQFreqs(idx).Value < CandidateFreq Then
                                CandidateFreq = BestCQFreqs(idx).Value + RadioModeWidthAdj(Radio.Mode)
                            End If
                        End If
                    Next
                    If CandidateFreq = Double.MaxValue Then
                        Return aFreq

                    Else
                        If Radio.Mode = "LSB" Then
                            CandidateFreq += CQSSBWidth()

                        End If
                        Return CandidateFreq
                    End If

                Else
                    For i = 0 To SignalCount - 1
                        If aFreq + khzPerPixel() < IdentifiedSignals(i) AndAlso IdentifiedSignals(i) <> 0 Then
                            ' Maps the signal to its pixel, clamped to the array, to check
                            ' LastHeard; with the low edge at 14000 kHz and 0.05 kHz per pixel,
                            ' 14025.3 kHz becomes pixel 506.
                            If Not (IsRecentSignalsOnly AndAlso (LastHeard(AlleRelCommon.Max(0, AlleRelCommon.Min(Ubound(), (IdentifiedSignals(i) - LowScopeFrequency) / khzPerPixel()))) + 1000 < now)) Then
                                If IdentifiedSignals(i) < best Then
                                    best = IdentifiedSignals(i)
                                End If
                            End If
                        End If
                    Next
                End If

                ' A best still at 1.0E+40 means no signal was found above aFreq, so the scope's
                ' top edge (or band top, whichever is lower) is returned.
                If best > HighScopeFrequency Then
                    Return Math.Min(HighScopeFrequency, AlleRelCommon.BandTop(aFreq))
                End If

                Return Math.Min(best, AlleRelCommon.BandTop(aFreq))
            Catch ex As Exception
                HandleError(ex)
            End Try
            Return aFreq
        End SyncLock

    End Function

    Private Function PrivateSignalAbove(aFreq, levels) As Double
        Static LastAboveFreq As Double = 0.0#
        Static LastSigSpectrumFreq As Integer = 0
        Static LastSigWidth As Double = 0.0#
        Dim now As Integer = AlleRelCommon.TimeGetTime()
        Dim nearestSig As Double

        If LowScopeFrequency = 0 Then Return aFreq

        If aFreq < LowScopeFrequency Then
            Return aFreq
        End If

        Dim padding As Single = 0
        If AlleRelCommon.ModeClass.IsPhone(Radio.RadioNr) Then
            padding = 2
        Else
            padding = 0.15
        End If
        If aFreq < LastAboveFreq Then
            LastSigWidth = 0
        End If
        LastAboveFreq = aFreq
        padding = Math.Max(padding, LastSigWidth * 1)
        If aFreq + padding > HighScopeFrequency Then Return HighScopeFrequency
        Dim NumPointsAboveSig As Integer = Math.Max(1, 0.5 / khzPerPixel)
        Dim StartScanSig As Integer = (aFreq + padding - LowScopeFrequency) / khzPerPixel
        Dim i As Integer

        Dim j As Integer

        Dim potentialSig As Double

        For i = Math.Max(StartScanSig + 1, 0) To Ubound()
            If levels(i) > SpectrumSignalThreshold Then
                potentialSig = LowScopeFrequency + (khzPerPixel * (i))
                For j = i To Math.Min(SpectrumPixels - 3, i + NumPointsAboveSig)
                    If levels(j + 1) > levels(j) OrElse
                        (levels(j + 2) > levels(j + 1) AndAlso
                        levels(j + 1) > SpectrumSignalThreshold) Then
                        potentialSig = LowScopeFrequency + (khzPerPixel * (j + 1))
                    Else
                        LastSigSpectrumFreq = levels(j)
                        LastSigWidth = (j - i + 1) * khzPerPixel
                        Exit For
                    End If
                Next

                If potentialSig > AlleRelCommon.BandTop(aFreq) Then
                    Return AlleRelCommon.BandTop(aFreq)
                Else
                    If AlleRelCommon.ModeClass.IsPhone(Radio.RadioNr) Then
                        Return Math.Round(potentialSig - 0.3, 1)
                    Else
                        Return potentialSig
                    End If
                End If
            End If
        Next

        Return Math.Min(HighScopeFrequency, AlleRelCommon.BandTop(aFreq))

    End Function


#End Region

#Region "SignalBelow"
    ''' <summary>
    ''' Mirror of SignalAbove. Without a quiet-spot list, it returns the highest detected signal
    ''' more than one pixel below aFreq, no lower than the band bottom, and the scope's low edge
    ''' when none is found. With the list, in LSB the search point first drops by the SSB width and
    ''' is raised again afterwards. For example, at 7150 kHz with wide bandwidth it searches below
    ''' 7147.3 - 0.4 = 7146.9, and a spot at 7140 is returned as 7142.7.
    ''' </summary>
    Friend Function SignalBelow(ByVal aFreq As Double) As Double
        SyncLock LockObject
            If Me.BestCQFreqs Is Nothing Then
                Dim best As Double = 0.0#
                Dim now As Integer = AlleRelCommon.TimeGetTime()
                For i As Integer = 0 To SignalCount - 1
                    If Not aFreq - khzPerPixel() <= IdentifiedSignals(i) Then
                        If IdentifiedSignals(i) = 0 Then
                            Continue For
                        End If
                        If IsRecentSignalsOnly AndAlso (LastHeard(AlleRelCommon.Max(0, AlleRelCommon.Min(Ubound(), (IdentifiedSignals(i) - LowScopeFrequency) / khzPerPixel()))) + 1000 < now) Then
                            Continue For
                        End If

                        If IdentifiedSignals(i) > best Then
                            best = IdentifiedSignals(i)
                        End If
                    End If
                Next
                If best < LowScopeFrequency Then
                    Return Math.Max(LowScopeFrequency, AlleRelCommon.BandBottom(aFreq))
                End If
                Return Math.Max(best, AlleRelCommon.BandBottom(aFreq))
            Else
                Dim closestBelow As Double = 0.0#
                Dim searchBand As Double = aFreq

                Dim signalWidth As Double = -0.4
                If Radio.Mode = "LSB" Then
                    searchBand = searchBand - CQSSBWidth()
                End If
                For idx = 0 To BestCQFreqs.Count - 1
                    If BestCQFreqs(idx).Value < searchBand + signalWidth Then
                        If BestCQFreqs(idx).Value > closestBelow Then
                            closestBelow = BestCQFreqs(idx).Value + RadioModeWidthAdj(Radio.Mode)

                        End If
                    End If
                Next
                If closestBelow = 0 Then
                    Return aFreq
                End If
                If Radio.Mode = "LSB" Then
                    closestBelow += CQSSBWidth()

                End If
                Return closestBelow
            End If
        End SyncLock

    End Function

    ''' <summary>
    ''' SSB window width in kHz: 2 when the radio uses its narrow bandwidth, otherwise 2.7.
    ''' </summary>
    Friend Function CQSSBWidth() As Double
        If Radio.IsBandwidthNarrow Then
            Return 2
        End If
        Return 2.7
    End Function
    ''' <summary>
    ''' Offset added to a quiet-spot start. It is 0 for SSB. For other modes it is half of the 0.25
    ''' or 0.5 kHz window that CheckForNewDynamicNoiseFloor searches with, which moves the start to
    ''' the window centre.
    ''' </summary>
    Private Function RadioModeWidthAdj(aMode As String) As Double
        Select Case aMode
            Case "LSB", "USB"
                Return 0
            Case Else
                If Radio.IsBandwidthNarrow Then
                    Return 0.125
                End If
                Return 0.25
        End Select
    End Function
    Private Function PrivateSignalBelow(aFreq, ByRef levels) As Double
        Static RTTYDistance As Double = 0
        Static LastSigFreq As Double = 0

        Dim now As Integer = TimeGetTime()

        If LowScopeFrequency = 0 Then Return aFreq


        If aFreq > HighScopeFrequency Then
            Return aFreq
        End If

        Dim NumPointsBelowSig As Integer = Math.Max(1, 0.5 / khzPerPixel)
        Dim padding As Single = 0
        If IsRTTYSignal(aFreq) Then
            padding = RTTYDistance + 0.5
        Else
            If (AlleRelCommon.ModeClass.IsPhone(Radio.RadioNr)) Then
                padding = Math.Max(2, RTTYDistance * 1)

            Else
                If (Radio.Mode = "RTTY" OrElse Radio.Mode = "AFSK" OrElse Radio.Mode = "RTTY-R" OrElse Radio.Mode = "AFSK-R") Then
                    padding = RTTYDistance + 0.5
                Else
                    padding = Math.Max(0.15, RTTYDistance * 1)
                End If

            End If

        End If
        If aFreq > LastSigFreq Then
            RTTYDistance = 0
        End If
        LastSigFreq = aFreq


        If aFreq - padding < LowScopeFrequency Then
            Return LowScopeFrequency
        End If


        Dim StartScanSig As Integer = (aFreq - padding - LowScopeFrequency) / khzPerPixel
        Dim i As Integer
        Dim j As Integer

        Dim potentialSig As Double

        For i = Math.Min(StartScanSig - 1, Ubound()) To 1 Step -1
            If levels(i) > SpectrumSignalThreshold Then
                potentialSig = LowScopeFrequency + (khzPerPixel * i)
                For j = Math.Max(2, i) To Math.Max(2, i - NumPointsBelowSig) Step -1
                    If levels(j - 1) > levels(j) OrElse
                        (levels(j - 2) > levels(j - 1) AndAlso
                        levels(j - 1) > SpectrumSignalThreshold) Then
                        potentialSig = LowScopeFrequency + (khzPerPixel * (j - 1))
                    Else
                        RTTYDistance = -1 * (j - i - 1) * khzPerPixel()

                        Exit For
                    End If
                Next

                If potentialSig < AlleRelCommon.BandBottom(aFreq) Then
                    Return AlleRelCommon.BandBottom(aFreq)
                Else
                    If AlleRelCommon.ModeClass.IsPhone(Radio.RadioNr) Then
                        Return Math.Round(potentialSig + 0.3, 1)
                    Else
                        Return potentialSig
                    End If
                End If
            End If
        Next

        Return Math.Max(LowScopeFrequency, AlleRelCommon.BandBottom(aFreq))


    End Function
#End Region

    ''' <summary>
    ''' Frequency of the strongest displayed pixel; the strict comparison keeps the first pixel on a
    ''' tie. Levels are compared after rounding to an Integer, and the low edge is returned if no
    ''' level exceeds -1.
    ''' </summary>
    Public Function BandscopeStrongestSignal() As Double
        Dim level As Integer = -1
        Dim index As Integer = 0

        For i As Integer = 0 To Ubound()
            If Me.SpectrumLevels(i) > level Then
                level = Me.SpectrumLevels(i)
                index = i
            End If
        Next
        Return (LowScopeFrequency + khzPerPixel() * index)

    End Function
    ''' <summary>
    ''' Finds the quietest stretch of one Bandwidth between the radio frequency and the band or
    ''' scope edge, searching up or down as requested. A window slides one pixel at a time, each
    ''' pixel counting at least NoiseFloor, and keeps the lowest total. It returns the function's
    ''' initial value, LowScopeFrequency, if an error is caught.
    ''' </summary>
    Public Function CQFrequency(Bandwidth As Double, Optional IsLookingUp As Boolean = True) As Double
        CQFrequency = LowScopeFrequency
        Try


            Dim idx As Integer
            Dim Lowest As Double
            Dim NoiseFloor As Integer
            Dim bestStart As Double
            Dim lowestSum As Integer

            Dim searchBandLowFreq As Double
            Dim searchBandHiFreq As Double

            If IsLookingUp Then
                searchBandLowFreq = Radio.Frequency
                searchBandHiFreq = Math.Min(HighScopeFrequency, AlleRelCommon.BandTop(Radio.Frequency, Radio.Mode))
            Else
                searchBandLowFreq = Math.Max(LowScopeFrequency, AlleRelCommon.BandBottom(Radio.Frequency, Radio.Mode))
                searchBandHiFreq = Radio.Frequency
            End If
            ' Window width in whole pixels, at least 1; 2.7 kHz at 0.05 kHz per pixel gives 54.
            Dim bandwidthPixels As Integer = AlleRelCommon.Max((Bandwidth / khzPerPixel), 1)
            ' A window wider than the whole scope cannot slide, so the far edge of the search
            ' range is returned.
            If bandwidthPixels > Ubound() Then
                If IsLookingUp Then
                    Return searchBandHiFreq
                End If
                Return searchBandLowFreq
            End If


            lowestSum = 2000000000
            Dim Sum As Integer
            Sum = 0
            NoiseFloor = DynamicNoiseFloor * ScalingFactor

            bestStart = searchBandLowFreq

            Dim windowStart As Integer = (searchBandLowFreq - LowScopeFrequency) / khzPerPixel()


            Dim windowEnd As Integer = Math.Min(Ubound(), windowStart + bandwidthPixels - 1)
            ' Fills the first window; only windows reached by sliding are compared with lowestSum.
            For idx = windowStart To windowEnd
                Sum += AlleRelCommon.Max(SpectrumLevels(idx), NoiseFloor)

            Next
            Dim dataOffset As Double

            For dataOffset = windowStart + bandwidthPixels To ((searchBandHiFreq - LowScopeFrequency) / khzPerPixel()) - 1
                Sum -= AlleRelCommon.Max(SpectrumLevels(dataOffset - bandwidthPixels), NoiseFloor)
                Sum += AlleRelCommon.Max(SpectrumLevels(dataOffset), NoiseFloor)
                If Sum < lowestSum Then
                    lowestSum = Sum

                    ' Places the result 0.45 of a window below the window's newest pixel; with a
                    ' 54-pixel window ending at pixel 600 that is pixel 575.7.
                    bestStart = LowScopeFrequency + khzPerPixel() * (dataOffset - (0.45 * bandwidthPixels))
                End If

            Next

            ' Average level per pixel in dB, used only for the status message.
            Lowest = lowestSum / bandwidthPixels * ScalingFactor 'Do a weighted average to take into account partial data.

            ShowMessage("CQ: " & bestStart.ToString("N2") & ", dB: " & Lowest.ToString("N1") & " , Average: " & AveragedB.ToString("N1"))
            ' Looking up, an unchanged bestStart means the window never slid, so the top of the
            ' search range is returned.
            If (IsLookingUp AndAlso bestStart = searchBandLowFreq) Then
                Return searchBandHiFreq
            End If
            ' In LSB the window's upper edge is returned.
            If Radio.Mode = "LSB" Then
                Return bestStart + Bandwidth
            End If
            Return bestStart

        Catch ex As Exception
            HandleError(ex)
        End Try

    End Function

    ''' <summary>
    ''' Up to MaxCQFreqs pairs of (window level, window start kHz). Nothing means no quiet-spot
    ''' search is in force, which makes SignalAbove and SignalBelow use IdentifiedSignals; a band
    ''' change or transmit clears it. Slots that have never been filled hold Highestlevel and
    ''' frequency 0.
    ''' </summary>
    Friend BestCQFreqs As List(Of KeyValuePair(Of Double, Double)) = Nothing
    ''' <summary>
    ''' Key that marks a quiet-spot slot as never filled; any real window level is below it.
    ''' </summary>
    Friend Highestlevel As Double = Double.MaxValue ' Double
    Private Const MaxCQFreqs As Integer = 5

    ''' <summary>
    ''' Rebuilds BestCQFreqs over the whole band part of the scope, scoring each Bandwidth window in
    ''' constant time from CQCumulativeLevels. It offers every window to TryAddCQFreq, sorts the
    ''' list quietest first, and returns the best position the same way CQFrequency does, with the
    ''' LSB upper-edge rule. Errors leave the return value at LowScopeFrequency.
    ''' </summary>
    Public Function FindMultipleCQFrequencies(Bandwidth As Double) As Double
        FindMultipleCQFrequencies = LowScopeFrequency
        Dim NoiseFloor As Integer
        Dim searchBandLowFreq As Double
        Dim searchBandHiFreq As Double
        ' A local copy of the mode, so the LSB adjustment at the end matches the mode in force
        ' when the search began.
        Dim radioMode As String = Radio.Mode ' get a local copy so it won't change after selecting a frequency.
        Try

            InitializeBestCQFreqs()
            searchBandLowFreq = Math.Max(LowScopeFrequency, AlleRelCommon.BandBottom(Radio.Frequency, Radio.Mode))
            searchBandHiFreq = Math.Min(HighScopeFrequency, AlleRelCommon.BandTop(Radio.Frequency, Radio.Mode))
            Dim bandwidthPixels As Integer = AlleRelCommon.Max((Bandwidth / khzPerPixel), 1)
            If bandwidthPixels > Ubound() Then
                Return searchBandLowFreq
            End If


            Dim lowestSum As Double = Highestlevel
            Dim CurrentSum As Double = 0
            NoiseFloor = DynamicNoiseFloor * ScalingFactor

            Dim bestStart As Double = searchBandLowFreq

            Dim windowStart As Integer = (searchBandLowFreq - LowScopeFrequency) / khzPerPixel()
            Dim windowEnd As Integer = Math.Min(Ubound(), windowStart + 2 * bandwidthPixels - 1)
            Dim dataOffset As Double
            For dataOffset = windowStart + 1 * bandwidthPixels To ((searchBandHiFreq - LowScopeFrequency) / khzPerPixel()) - 1

                ' Aged excess noise over the window of bandwidthPixels pixels ending at
                ' dataOffset, as the difference of two running totals.
                CurrentSum = Me.CQCumulativeLevels(dataOffset) - Me.CQCumulativeLevels(dataOffset - bandwidthPixels)
                ' The window's start frequency is what gets stored, which is why SignalAbove and
                ' SignalBelow add RadioModeWidthAdj to it.
                TryAddCQFreq(CurrentSum, LowScopeFrequency + khzPerPixel() * (dataOffset - bandwidthPixels), Bandwidth)
                If CurrentSum < lowestSum Then
                    lowestSum = CurrentSum

                    bestStart = LowScopeFrequency + khzPerPixel() * (dataOffset - (0.45 * bandwidthPixels))
                End If

            Next

            Dim Lowest As Double = lowestSum / bandwidthPixels 'Do a weighted average to take into account partial data.

            Dim best As Double = Lowest * ScalingFactor

            BestCQFreqs.Sort(Function(x, y) x.Key.CompareTo(y.Key))
            If radioMode = "LSB" Then
                Return bestStart + Bandwidth
            End If

            Return bestStart


        Catch ex As Exception
            HandleError(ex)
        End Try

    End Function

    ''' <summary>
    ''' Fills the list with MaxCQFreqs unused slots so that TryAddCQFreq always has an entry to
    ''' replace; the count stays at five because every add follows a remove.
    ''' </summary>
    Friend Sub InitializeBestCQFreqs()
        BestCQFreqs = New List(Of KeyValuePair(Of Double, Double))
        For idx = 1 To MaxCQFreqs
            BestCQFreqs.Add(New KeyValuePair(Of Double, Double)(Highestlevel, 0))
        Next
    End Sub
    ''' <summary>
    ''' Keeps the list to the quietest windows that do not overlap. If a stored window starts within
    ''' one bandwidth of freq, only the quieter of the two is kept. Otherwise the new window
    ''' replaces the last-indexed entry that is louder. For example, with levels 10, 20 and three
    ''' unused slots, a non-overlapping 15 replaces the last unused slot. Replaced entries are
    ''' appended, so the order is only settled by the sort afterwards.
    ''' </summary>
    Private Sub TryAddCQFreq(level As Double, freq As Double, bandwidth As Double)
        For idx = BestCQFreqs.Count - 1 To 0 Step -1
            Dim BestCQFreq = BestCQFreqs(idx)
            If BestCQFreq.Value > freq - bandwidth AndAlso BestCQFreq.Value < freq + bandwidth Then
                If level >= BestCQFreq.Key Then
                    Return
                End If
                Dim L As Double = BestCQFreq.Key
                Dim F As Double = BestCQFreq.Value
                BestCQFreqs.RemoveAt(idx)
                BestCQFreqs.Add(New KeyValuePair(Of Double, Double)(level, freq))
                Return
            End If
        Next
        For idx = BestCQFreqs.Count - 1 To 0 Step -1
            Dim BestCQFreq = BestCQFreqs(idx)
            If level < BestCQFreq.Key Then
                Dim L As Double = BestCQFreq.Key
                Dim F As Double = BestCQFreq.Value
                BestCQFreqs.RemoveAt(idx)
                BestCQFreqs.Add(New KeyValuePair(Of Double, Double)(level, freq))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Processes one completed sweep. In order, it resets the quiet spots on a band change, relays
    ''' the raw sweep, rechecks the noise floor, detects a static crash and returns early on one,
    ''' merges RawLevel into the display and cumulative arrays, saves PriorSweep, and, unless
    ''' throttled, counts signals and raises the display events. Static locals persist for each
    ''' instance between calls.
    ''' </summary>
    Friend Sub PostProcessSpectrum()
        Dim StaticCrashFrameCount As Integer
        Try
            SyncLock LockObject
                Static frameCount As Integer = 0

                Static lastFullFrameTime As Integer = 0
                Static AverageNoise As Double
                Static LastFreq As Double = 0
                Static lastLowScopeFreq As Double = 0

                Dim NewSigSentence As String

                Dim now As Integer = TimeGetTime()

                Dim sw = System.Diagnostics.Stopwatch.StartNew()

                Dim i As Integer
                Dim oldNoise As Double = 0
                Dim NewNoise As Double = 0
                StaticCrashFrameCount = 0
                TotalSig = 0
                ' Leaving the band discards quiet spots that belong to the old band.
                If AlleRelCommon.BandFor(LastFreq) <> AlleRelCommon.BandFor(Radio.Frequency()) Then
                    BestCQFreqs = Nothing
                End If
                ' Relaying happens before the crash and throttle checks, so listeners receive
                ' every raw sweep.
                If IsRelayingSpectrum Then
                    BroadcastSpectrum()
                End If
                TotalSignalStrength = 0
                TotalSamplesReceived += 1

                CheckForNewDynamicNoiseFloor()

                If (AlleRelCommon.Station.MyCall = "N1MMXX") Then
                    For i = 0 To Ubound()
                        If RawLevel(i) > SpectrumSignalThreshold Then StaticCrashFrameCount += 1
                    Next
                    AlleRelCommon.ShowMessage(StaticCrashFrameCount)
                    StaticCrashFrameCount += SpectrumPixels / 2
                    If TotalSig > 2.25 * LastTotalSig Then
                        StaticCrashFrameCount = 10000
                    End If
                Else
                    ' Every station except one hard-coded call sign counts pixels that rose since
                    ' the last non-crash sweep and exceed the signal threshold.
                    For i = 0 To Ubound()
                        If RawLevel(i) > PriorSweep(i) AndAlso RawLevel(i) > SpectrumSignalThreshold Then
                            StaticCrashFrameCount += 1
                        End If
                    Next
                End If

                ' Every 10 frames, StaticCrashPercent becomes the number of crash frames times 10,
                ' so 3 crash frames give 30, and the count starts over.
                If frameCount >= 10 Then
                    StaticCrashPercent = StaticCrashCount * 10
                    StaticCrashCount = 0
                    frameCount = 0
                End If
                frameCount += 1
                If SampleSkipCount > 0 Then
                    'uhhh.....doesn't this mean that we'll skip data?
                    SampleSkipCount -= 1
                    SamplingSuspended(False)
                    Return
                End If
                ' A crash needs more rising pixels than StaticSensitivity times SpectrumPixels,
                ' and at least 11 sweeps received. A crash sweep never reaches the display arrays
                ' or PriorSweep, so the next sweep is compared with the last normal one, and only
                ' ShowSpectrum is raised, and only if the scope or radio moved.
                If StaticCrashFrameCount > StaticSensitivity * SpectrumPixels AndAlso
                   (TotalSamplesReceived > 10) Then

                    RaiseStaticCrash()

                    StaticCrashCount += 1

                    If (LowScopeFrequency <> lastLowScopeFreq) OrElse Radio.Frequency() <> LastFreq Then
                        LastFreq = Radio.Frequency()
                        lastLowScopeFreq = LowScopeFrequency
                        RaiseShowSpectrum()
                    End If
                    SamplingSuspended(False)
                    Return
                End If

                LastTotalSig = TotalSig

                For i = 0 To Ubound()
                    ' Manage and updated new data into the display values.
                    If RawLevel(i) >= SpectrumLevels(i) AndAlso RawLevel(i) > (DynamicNoiseFloor * 1.05) Then
                        LastHeard(i) = now
                        SpectrumLevels(i) = 1 * RawLevel(i)
                        DecayVal(i) = (RawLevel(i) - DynamicNoiseFloor) / (SignalDecaySeconds * RefreshRate)
                    ElseIf SpectrumLevels(i) >= DynamicNoiseFloor * 1.05 Then
                        SpectrumLevels(i) = Math.Max(0, SpectrumLevels(i) - DecayVal(i))
                    Else
                        ' Near-floor pixels follow the raw level directly. Single.MaxValue means
                        ' that if the floor later drops so that this level counts as held, it goes
                        ' straight to 0 instead of lingering.
                        SpectrumLevels(i) = RawLevel(i)
                        DecayVal(i) = Single.MaxValue
                    End If
                    TotalSignalStrength += SpectrumLevels(i)

                    ' Pixel 0 restarts both running totals for this sweep; every other pixel
                    ' carries on from the previous pixel's CumulativeLevels total.
                    If i = 0 Then
                        CumulativeLevels(i) = 0
                        CQCumulativeLevels(i) = 0
                    Else
                        CumulativeLevels(i) = CumulativeLevels(i - 1)
                    End If

                    If SpectrumLevels(i) > SpectrumSignalThreshold Then
                        CumulativeLevels(i) += 10 ^ (SpectrumLevels(i) * ScalingFactor / 10)

                    End If

                    ' NewNoise accumulates across pixels, so each CQCumulativeLevels entry ages
                    ' toward 60 times RefreshRate times the total excess from pixel 0 to i.
                    ' Subtracting 1/(60 times RefreshRate) of the stored value each sweep makes
                    ' this about a one-minute average.
                    NewNoise += Math.Max(0, RawLevel(i) - DynamicNoiseFloor)
                    If RefreshRate > 0.5 Then
                        oldNoise = Me.CQCumulativeLevels(i) / (60 * RefreshRate)
                    Else
                        oldNoise = 0
                    End If

                    Me.CQCumulativeLevels(i) += NewNoise - oldNoise
                Next

                ' Remember the last operating frequency and the last scope values.
                LastFreq = Radio.Frequency()
                lastLowScopeFreq = LowScopeFrequency

                AverageSignalStrength = TotalSignalStrength / SpectrumPixels
                AveragedB = AverageSignalStrength * ScalingFactor

                ' The threshold follows the floor every sweep, so signal tests in the next lookups
                ' use the current floor.
                SpectrumSignalThreshold = DynamicNoiseFloor

                ' PriorSweep is refreshed only for non-crash sweeps.
                Array.Copy(RawLevel, PriorSweep, PriorSweep.Count)

                CYRETECDebug("Postprocesstime= " + CStr(ElapsedMicroSeconds(sw)))

                ' Throttled sweeps still update the display arrays above but skip signal counting
                ' and display events; the two scope types named here always proceed.
                If IsThrottled() AndAlso
                Not TypeOf Me Is IC7610SpectrumProcessing AndAlso
                Not TypeOf Me Is ExtIOSpectrumProcessing Then
                    SamplingSuspended(False)

                    Return
                End If
                CountSignals()

            End SyncLock
            ' Raised after LockObject is released, so handlers run without holding it.
            RaiseShowWaterfall()
            RaiseShowSpectrum()

        Catch ex As Exception
            ' Any error is shown as a message instead of propagating to the caller that delivered
            ' the sweep.
            ShowMessage(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reruns the quiet-spot search whenever DynamicNoiseFloor has changed since the last check,
    ''' but only while BestCQFreqs holds at least one filled slot. The window is 2 or 2.7 kHz in SSB
    ''' and 0.25 or 0.5 kHz otherwise, narrow or wide according to the radio's bandwidth. The loop
    ''' exits after the first filled slot, so at most one search runs per call.
    ''' </summary>
    Private Sub CheckForNewDynamicNoiseFloor()
        If BestCQFreqs IsNot Nothing Then 'enforce first calc of dynamic for display.
            Static LastDynamic As Single = 0
            If DynamicNoiseFloor = LastDynamic Then Exit Sub
            LastDynamic = DynamicNoiseFloor
            For idx = 0 To BestCQFreqs.Count - 1
                If BestCQFreqs(idx).Key <> Highestlevel Then  'item found
                    If Radio.IsSSBMode() Then
                        If Radio.IsBandwidthNarrow() Then
                            FindMultipleCQFrequencies(2)
                            Exit For
                        Else
                            FindMultipleCQFrequencies(2.7)
                            Exit For
                        End If
                    Else
                        If Radio.IsBandwidthNarrow() Then
                            FindMultipleCQFrequencies(0.25)
                            Exit For
                        Else
                            FindMultipleCQFrequencies(0.5)
                            Exit For
                        End If

                    End If
                End If
            Next
        End If
    End Sub

#Region "CountSignals"

    ''' <summary>
    ''' Records a detection at the rounded pixel for freq, clamped to the array, but only if that
    ''' pixel's raw level is above the threshold. The cap is 10 times max(RefreshRate, 3): 200 at 20
    ''' sweeps per second and 30 at 2.
    ''' </summary>
    Private Sub UpdateDictionary(freq As Double)
        Dim count As Integer

        Dim refreshFactor As Double = AlleRelCommon.Max(CInt(RefreshRate), 3)
        FreqToPixel = AlleRelCommon.Max(0, AlleRelCommon.Min(Ubound(), CInt((freq - LowScopeFrequency) / khzPerPixel())))

        If RawLevel(FreqToPixel) > SpectrumSignalThreshold Then

            If SignalFreqCounts.TryGetValue(FreqToPixel, count) Then
                SignalFreqCounts.Item(FreqToPixel) = AlleRelCommon.Min(count + 3, refreshFactor * 10)
            Else
                SignalFreqCounts.Add(FreqToPixel, 2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the detector. The alternate SSB path adds every sweep to FrameBuffer, searches for
    ''' signals on every 4th sweep, prunes expired ManagedSignals and copies their frequencies into
    ''' IdentifiedSignals. Otherwise AlternateCountSignals scans SpectrumLevels. The static sample
    ''' counter is kept for each instance.
    ''' </summary>
    Private Sub CountSignals()
        Static SignalCountSampleCount As Integer = 0

        Dim CQFrequency As Double = 0
        Dim modeLocal As String = Radio.Mode
        Try
            If UseAlternateSSBSignalDetection Then
                If (FrameBuffer Is Nothing) Then
                    CreateNewSpectrumFrameBuffer()
                End If

                FrameBuffer.AddRow(RawLevel, DynamicNoiseFloor)

                SignalCountSampleCount += 1
                If SignalCountSampleCount >= 4 Then
                    'Necessary to deal with Closure rules.
                    Dim CurrentTime As DateTime
                    FrameBuffer.FindAllSignals()
                    SignalCountSampleCount = 0
                    SignalCount = 0
                    CurrentTime = SharedCode.GMTNow()
                    ' Keys to remove are collected into an array first, because removing from a
                    ' Dictionary while enumerating it throws.
                    Dim RemoveList As Array = (From kvp In ManagedSignals Where kvp.Value.RemoveMe(CurrentTime) Select kvp.Key).ToArray()
                    For Each k In RemoveList
                        ManagedSignals.Remove(k)
                    Next
                    Dim signalIndex As Integer
                    For Each kvp In ManagedSignals
                        IdentifiedSignals(signalIndex) = kvp.Value.Frequency
                        SignalCount += 1
                        signalIndex += 1
                    Next
                End If
                Return
            End If

            AlternateCountSignals()

        Catch ex As Exception
            HandleError(ex)

        End Try

    End Sub
    ''' <summary>
    ''' Last valid pixel index; while SpectrumPixels is -1 it is -2, so every loop to Ubound() runs
    ''' zero times.
    ''' </summary>
    Friend Function Ubound() As Integer
        Ubound = SpectrumPixels - 1
    End Function

    ''' <summary>
    ''' Walks the scope from one edge, finding one signal at a time and jumping past it. In USB it
    ''' starts at the low edge and moves up 3 kHz after each find. In other modes it starts at the
    ''' high edge and moves down 3 kHz for phone or 0.4 kHz otherwise. The walk stops at the band or
    ''' scope edge. Afterwards the rest of IdentifiedSignals is zeroed and the persistence counts
    ''' are aged.
    ''' </summary>
    Private Sub AlternateCountSignals()
        Static LastFreqLow As Double
        Static LastFreqHigh As Double

        Dim CurrentSignalBandwidth As Double = 0
        Dim CQFrequency As Double = 0

        Dim newList As Dictionary(Of Integer, Integer)

        Try
            Dim modeLocal = Radio.Mode 'get this now in case it changes during the processing

            ' Persistence counts are keyed by pixel, so they are cleared when either scope edge
            ' moves and the pixels cover different frequencies.
            If LastFreqLow <> LowScopeFrequency OrElse LastFreqHigh <> HighScopeFrequency Then
                SignalFreqCounts.Clear()

            End If
            SignalCount = 0

            ' Detection window in kHz: 0.25, or 0.8 for phone modes.
            CurrentSignalBandwidth = 0.25 ' Better margain of error
            If AlleRelCommon.ModeClass.IsPhone(Radio.RadioNr) Then
                CurrentSignalBandwidth = 0.8
            End If


            If modeLocal <> "USB" Then
                'Do lower end signals
                'Do LSB and CW
                'Start at HighScopeFrequency and look for signals going down in frequency.
                CQFrequency = HighScopeFrequency
                For i = 0 To Ubound()
                    If CQFrequency <= LowScopeFrequency OrElse CQFrequency <= AlleRelCommon.BandBottom(Radio.Frequency()) Then
                        Exit For
                    End If
                    ' Identify the next signal
                    CQFrequency = Me.FindSignalBelow(CQFrequency, CurrentSignalBandwidth).Frequency

                    If CQFrequency <= LowScopeFrequency Then
                        Exit For
                    End If
                    IdentifiedSignals(i) = CQFrequency
                    SignalCount += 1
                    UpdateDictionary(CQFrequency)
                    If AlleRelCommon.ModeClass.IsPhone(Radio.RadioNr) Then

                        CQFrequency -= 3 ' Skip down. New
                    Else
                        CQFrequency -= 0.4 ' Skip down ' New
                    End If
                Next
            Else
                ' Do USB
                CQFrequency = LowScopeFrequency
                For i = 0 To Ubound()
                    If CQFrequency >= HighScopeFrequency OrElse CQFrequency >= AlleRelCommon.BandTop(Radio.Frequency()) Then
                        Exit For
                    End If
                    ' Identify the next signal
                    CQFrequency = Me.FindSignalAbove(CQFrequency, CurrentSignalBandwidth).Frequency
                    If CQFrequency >= HighScopeFrequency OrElse CQFrequency <= 0 Then
                        Exit For
                    End If

                    IdentifiedSignals(i) = CQFrequency
                    SignalCount += 1
                    UpdateDictionary(CQFrequency)

                    If CQFrequency <= 0 Then Exit For
                    CQFrequency += 3 ' Skip ahead

                Next
            End If

            For i = Math.Max(0, SignalCount) To Ubound()
                IdentifiedSignals(i) = 0
            Next

            newList = New Dictionary(Of Integer, Integer)

            For Each v In SignalFreqCounts
                If v.Value > 1 Then
                    newList(v.Key) = v.Value - 1
                End If
            Next

            SignalFreqCounts = newList
            LastFreqLow = LowScopeFrequency
            LastFreqHigh = HighScopeFrequency


        Catch ex As Exception
            HandleError(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Slides a window of the given width upward from aFreq's pixel, summing power with
    ''' TotalSignalPower, and stops at the first window weaker than the one before it, that is, just
    ''' past a peak. If no pixel on the way exceeded the threshold, it returns an unfilled
    ''' SpectrumSignal. Reaching the top returns HighScopeFrequency, which ends the caller's walk.
    ''' Otherwise the result is the pixel before the stop, less 0.3 kHz: 14230.87 kHz becomes
    ''' 14230.6, or 14230.5 with 0.5 kHz rounding.
    ''' </summary>
    Private Function FindSignalAbove(aFreq As Double, width As Double) As SpectrumSignal
        Static bestSignal As New SpectrumSignal

        Dim thisSignal As New SpectrumSignal
        Try


            Dim windowSize As Integer = width / khzPerPixel()

            Dim windowStart As Integer = (aFreq - LowScopeFrequency) / khzPerPixel()
            Dim windowPower As Single = TotalSignalPower(windowStart, windowSize)

            Dim nextWindowPower As Single = 0
            Dim signalFound As Boolean = False
            If aFreq < bestSignal.Frequency Then
                bestSignal.Frequency = 0
                bestSignal.SignalPower = Single.PositiveInfinity

            End If
            Dim i As Integer
            For i = AlleRelCommon.Min(Ubound(), AlleRelCommon.Max(1, windowStart + 1)) To (Ubound() - windowSize / 2)
                nextWindowPower = TotalSignalPower(i, windowSize)
                If SpectrumLevels(i) > SpectrumSignalThreshold Then
                    signalFound = True

                End If


                If nextWindowPower < windowPower And windowPower > 0 Then
                    Exit For
                End If
                windowPower = nextWindowPower
            Next
            If Not signalFound Then
                Return thisSignal

            End If

            thisSignal.SignalPower = windowPower

            If i >= Ubound() OrElse i > CInt(Ubound() - windowSize / 2) Then
                thisSignal.Frequency = HighScopeFrequency
            Else
                If RoundSigsToNearest05kHz Then
                    thisSignal.Frequency = Math.Round(((FreqForPixelPos(i - 1)) - 0.3) / 0.5) * 0.5
                Else
                    thisSignal.Frequency = Math.Round(FreqForPixelPos(i - 1) - 0.3, 1)
                End If

            End If
            bestSignal = thisSignal
            Return thisSignal


        Catch ex As Exception
            HandleError(ex)

        End Try
        Return thisSignal
    End Function

    ''' <summary>
    ''' Downward twin of FindSignalAbove. The first window ends at aFreq's pixel, and windows move
    ''' down until the power drops. A final power of 0 returns frequency 0, which ends the caller's
    ''' walk. Phone reports the window's upper edge plus 0.3 kHz, rounded to 0.1 or 0.5 kHz; CW
    ''' reports the strongest pixel within width above the stop; other modes report the window's
    ''' upper edge.
    ''' </summary>
    Private Function FindSignalBelow(aFreq As Double, width As Double) As SpectrumSignal
        Dim thisSignal As New SpectrumSignal
        Try


            Dim windowSize As Integer = width / khzPerPixel()

            Dim windowStart As Integer = AlleRelCommon.Min(Ubound(), AlleRelCommon.Max(0, (aFreq - LowScopeFrequency) / khzPerPixel() - windowSize))
            Dim windowPower As Single = TotalSignalPower(windowStart, windowSize)
            Dim nextWindowPower As Single = 0

            Dim i As Integer
            For i = AlleRelCommon.Min(windowStart - 1, Ubound() - windowSize / 2) To 0 Step -1
                nextWindowPower = TotalSignalPower(i, windowSize)
                If nextWindowPower < windowPower And windowPower > 0 Then
                    Exit For
                End If
                windowPower = nextWindowPower
            Next
            thisSignal.SignalPower = windowPower
            If windowPower = 0 Then
                thisSignal.Frequency = 0


            Else
                If AlleRelCommon.ModeClass.IsPhone(Radio.RadioNr) = True Then
                    If RoundSigsToNearest05kHz Then
                        thisSignal.Frequency = Math.Round((FreqForPixelPos(i + 1 + windowSize) + 0.3) / 0.5) * 0.5
                    Else
                        thisSignal.Frequency = Math.Round(FreqForPixelPos(i + 1 + windowSize) + 0.3, 1)
                    End If
                ElseIf AlleRelCommon.ModeClass.IsCW(Radio.RadioNr) = True Then
                    thisSignal.Frequency = SignalPeakFrequencyAbove(i + 1, width)
                Else
                    thisSignal.Frequency = FreqForPixelPos(i + 1 + windowSize)
                End If


            End If


            Return thisSignal

        Catch ex As Exception
            HandleError(ex)

        End Try
        Return thisSignal
    End Function

    ''' <summary>
    ''' Returns the frequency of the strongest SpectrumLevels pixel from index up to width kHz above
    ''' it, clamped to the array; ties keep the lower pixel, and a negative index returns 0.
    ''' </summary>
    Private Function SignalPeakFrequencyAbove(index, width)
        Dim j
        Dim maxLevel As Double = -1
        Dim maxIndex As Integer

        If index < 0 Then
            Return (0)
        End If

        For j = index To AlleRelCommon.Min(Ubound(), index + width / khzPerPixel())
            If SpectrumLevels(j) > maxLevel Then
                maxLevel = SpectrumLevels(j)
                maxIndex = j
            End If
        Next
        SignalPeakFrequencyAbove = FreqForPixelPos(maxIndex)
    End Function

    ''' <summary>
    ''' Converts a pixel index to kHz, never below the low edge; index -3 returns LowScopeFrequency.
    ''' </summary>
    Friend Function FreqForPixelPos(ByVal index As Integer) As Double
        Return Math.Max(LowScopeFrequency, LowScopeFrequency + index * khzPerPixel)
    End Function

    ''' <summary>
    ''' Power in pixels index+1 through index+width, taken as a difference of CumulativeLevels; near
    ''' the top edge the clamp shortens the window. Index 100 and width 10 give
    ''' CumulativeLevels(110) - CumulativeLevels(100), and a negative index gives 0.
    ''' </summary>
    Private Function TotalSignalPower(ByVal index As Integer, ByVal width As Integer) As Double
        Try
            If index < 0 Then Return (0)
            Return (CumulativeLevels(AlleRelCommon.Min(Ubound(), index + width)) - CumulativeLevels(AlleRelCommon.Min(Ubound(), index)))
        Catch ex As Exception
            HandleError(ex, "", "index = " & index & " - width = " & width)
        End Try

        Return 0
    End Function

#End Region

    ''' <summary>
    ''' Treats freq as the upper tone of an RTTY pair when it lies in a digital segment, pixels are
    ''' finer than 0.056 kHz, and the pixel 0.17 kHz lower is within 75 to 125 percent of its level.
    ''' At 0.05 kHz per pixel and pixel 500, the comparison pixel is 500 - 3.4 = 496.6, rounded to
    ''' 497. Anything out of range returns False.
    ''' </summary>
    Friend Function IsRTTYSignal(freq As Double) As Boolean
        IsRTTYSignal = False

        Try
            If AlleRelCommon.IsDigi(freq) Then
                Dim pegVal As Integer = (freq - LowScopeFrequency) / khzPerPixel()
                If khzPerPixel() > 0.056 Then
                    Exit Function
                End If
                Dim MarkPeakIndex As Integer = pegVal - (0.17 / khzPerPixel)
                If MarkPeakIndex < 0 Then Exit Function
                If pegVal < 0 OrElse pegVal > Ubound Then Exit Function
                If SpectrumLevels(MarkPeakIndex) < SpectrumLevels(pegVal) * 0.75 Then Exit Function
                If SpectrumLevels(MarkPeakIndex) > SpectrumLevels(pegVal) * 1.25 Then Exit Function
                Return True
            End If

        Catch ex As Exception
            HandleError(ex)
        End Try

    End Function

#Region "Broadcast Spectrum"

    ''' <summary>
    ''' Serializes the raw, not the display, levels as comma-separated values.
    ''' </summary>
    Friend Function CSVScopeString() As String

        Return String.Join(",", RawLevel)

    End Function

    ''' <summary>
    ''' IPList holds comma-separated "host[:port]" entries; entries without a dot are skipped, and
    ''' an empty entry ends the loop, so "a,,b" reaches only a. Each destination is written into the
    ''' IP and Port properties just before this instance is passed to BroadcastScope, so those
    ''' properties hold the last entry afterwards. Val turns a non-numeric port into 0.
    ''' </summary>
    Public Sub BroadcastSpectrum()
        Try
            Dim ipEntries = IPList.Split(",")
            For Each entry In ipEntries
                If entry.Length = 0 Then Exit For
                If entry.Contains(".") Then
                    IP = entry.Split(":").First
                    IP = SharedCode.ForceToIP(IP)
                    Dim values As String() = Split(entry, ":")
                    If values.Count = 1 Then
                        Port = 13064
                    Else
                        Port = Val(values(1))
                    End If
                    Dim parsedAddress As IPAddress = Nothing
                    Dim isIP As Boolean = IPAddress.TryParse(IP, parsedAddress)
                    If isIP Then
                        AlleRelCommon.N1MMIF.BroadcastScope(Me)
                    Else
                        AlleRelCommon.ShowStatus("Invalid ip addr: " & IP)
                    End If
                End If
            Next


        Catch ex As Exception
            AlleRelCommon.ShowMessage("Error in IPList: " & IPList)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a Spectrum XML element with the source name, scope edges, scale, pixel count and CSV
    ''' data, formatted in the current culture. The writer is closed before the stream is read so
    ''' that all buffered output is included.
    ''' </summary>
    Public Function GetBroadcastDataString() As String
        Using mystream As New MemoryStream()
            Dim writer As XmlWriter = SharedCode.NewWriter(mystream)

            With writer
                .WriteStartElement("Spectrum")
                AlleRelCommon.WriteXMLElement(writer, "Name", ExternalSourceName)
                AlleRelCommon.WriteXMLElement(writer, "LowScopeFrequency", LowScopeFrequency.ToString)
                AlleRelCommon.WriteXMLElement(writer, "HighScopeFrequency", HighScopeFrequency.ToString)
                AlleRelCommon.WriteXMLElement(writer, "ScalingFactor", ScalingFactor.ToString)
                AlleRelCommon.WriteXMLElement(writer, "DataCount", SpectrumPixels.ToString)
                AlleRelCommon.WriteXMLElement(writer, "SpectrumData", CSVScopeString())
                .WriteEndElement()
                .Close()
            End With
            Return System.Text.Encoding.UTF8.GetString(mystream.ToArray())
        End Using

    End Function

#End Region

    ''' <summary>
    ''' Stops only the process this instance started: it asks the main window to close, waits up to
    ''' 2 seconds, kills the process if it is still running and then forgets it.
    ''' </summary>
    Friend Sub CloseSDRServer(Optional force As Boolean = False)
        SyncLock (AlleRelCommon.CloseSDRsyncLockObject)

            If (StartedProcess Is Nothing) Then
                Return
            End If
            If (StartedProcess.HasExited) Then
                Return
            End If
            If (StartedProcess.CloseMainWindow) Then
                StartedProcess.WaitForExit(2000)

            End If
            If Not StartedProcess.HasExited Then
                StartedProcess.Kill()

            End If

            StartedProcess = Nothing
        End SyncLock
    End Sub
    ''' <summary>
    ''' Launches the server executable from the application folder, with a port taken from
    ''' SDRServerConnectionAddress, else AssignedPort, else the next shared port; the port argument
    ''' itself is replaced. It then polls every 100 ms, for up to 1020 tries, until a process with
    ''' that name appears, and sends the current frequency. If the file is missing or no process
    ''' appears, it shows a message box with the path.
    ''' </summary>
    Public Sub StartSDRServer(Optional port As Integer = 13065, Optional force As Boolean = False)
        SyncLock (AlleRelCommon.StartSDRsyncLockObject)
            Dim si As New ProcessStartInfo
            Dim fullPath As String = ""
            Try
                If (Not StartedProcess Is Nothing) Then
                    If Not IsAlreadyTriedSDRServerStart Then
                        CloseSDRServer(True)
                        sSleep(1000)

                    End If

                End If


                ' After one attempt, further calls do nothing unless force is set.
                If IsAlreadyTriedSDRServerStart And force = False Then Exit Sub
                IsAlreadyTriedSDRServerStart = True


                If SourceName = "Enter source name" Or SourceName = "" Then

                    si.Arguments = "/StartAll"
                End If

                ' By its full path and with the system's separator: Mono looks for a file name in
                ' its own current folder and starts nothing in a folder named with a backslash.
                si.WindowStyle = ProcessWindowStyle.Minimized
                si.WorkingDirectory = FilePathMgr.FolderPathApplication & IO.Path.DirectorySeparatorChar
                si.FileName = si.WorkingDirectory & "PridaVo.exe"
                fullPath = si.FileName
                IsAlreadyTriedSDRServerStart = True
                port = 0
                Dim parts As String() = SDRServerConnectionAddress.Split(":")
                If parts.Length = 2 Then
                    port = CInt(parts(1))
                    AssignedPort = port
                End If
                If AssignedPort = 0 Then
                    AssignedPort = AlleRelCommon.NextAssignedSDRPort()
                End If
                ' When the SDR server is used on port 13065, every running server process is
                ' closed first.
                If UseSDRServer = True AndAlso AssignedPort = 13065 Then CloseAllSDRServers()
                If port = 0 Then port = AssignedPort
                If StartDLLFileName = "" OrElse StartDLLFileName.ToUpper = "STARTALL" Then
                    si.Arguments = "/StartAll" & " /Port:" & port
                Else
                    si.Arguments = " /Port:" & port & " /DLLName:" & StartDLLFileName & " /RadioNr:" & AssociatedRadioNr

                End If

                If IO.File.Exists(si.FileName) Then
                    StartedProcess = Process.Start(si)
                    For i = 1 To 1020
                        sSleep(100)

                        If IsSDRServerRunning() Then
                            AlleRelCommon.AutoStartedSDRServer = True
                            If Radio IsNot Nothing Then
                                ' The frequency less the transverter offset is multiplied by 1000,
                                ' giving the unit SetFreq takes.
                                SetFreq((Radio.Frequency() - Radio.TrvrOffset) * 1000)
                            End If

                            Return
                        End If

                    Next
                End If
                MsgBox("PridaVo not found at: " & vbCrLf & fullPath)
            Catch ex As Exception
                HandleError(ex)
            End Try
        End SyncLock

    End Sub
    ''' <summary>
    ''' True if any process with the server's name is running, including ones this instance did not
    ''' start.
    ''' </summary>
    Friend Function IsSDRServerRunning() As Boolean
        Dim name As String = "PridaVo"
        Return AlleRelCommon.ProcessesByName(name).Count > 0

    End Function
    ''' <summary>
    ''' Closes every server process by name: it asks each window to close, waits 2 seconds, kills it
    ''' if needed and then waits with no time limit for it to exit. It shares the lock used by
    ''' CloseSDRServer.
    ''' </summary>
    Friend Sub CloseAllSDRServers()
        SyncLock (AlleRelCommon.CloseSDRsyncLockObject)
            For Each serverProcess In AlleRelCommon.ProcessesByName("PridaVo")
                If (serverProcess.CloseMainWindow()) Then
                    serverProcess.WaitForExit(2000)
                End If
                If Not (serverProcess.HasExited) Then
                    serverProcess.Kill()

                End If
                serverProcess.WaitForExit()
            Next

        End SyncLock
    End Sub


    ''' <summary>
    ''' Band of the scope's centre frequency, not of the radio's.
    ''' </summary>
    Public Function Band() As Single

        Band = AlleRelCommon.BandFor((LowScopeFrequency + HighScopeFrequency) / 2)
    End Function

#Region "Stuff I don't use any more"
    Private Function StandardDeviation(data As Double()) As Double
        Dim std As Double = 1.0E+40
        Try
            Dim avg As Double
            avg = data.Average
            Dim d(data.Count - 1) As Double
            For i As Integer = 0 To data.Count - 1
                d(i) = Math.Pow(data(i) - avg, 2)
            Next
            std = Math.Sqrt(d.Average)
        Catch ex As Exception
            HandleError(ex)
        End Try
        Return std
    End Function

#End Region

#Region "New stuff "
    ''' <summary>
    ''' Resizes every per-pixel array to SpectrumPixels and zeroes them, since ReDim without
    ''' Preserve discards the contents; call it whenever SpectrumPixels changes and before the next
    ''' sweep.
    ''' </summary>
    Friend Sub RedimArrays()
        ReDim RawLevel(Ubound())
        ReDim SpectrumLevels(Ubound())
        ReDim DecayVal(Ubound())
        ReDim PriorSweep(Ubound())
        ReDim IdentifiedSignals(Ubound())
        ReDim LastHeard(Ubound())
        ReDim CumulativeLevels(Ubound())
        ReDim CQCumulativeLevels(Ubound())
        For i = 0 To Ubound()
            CQCumulativeLevels(i) = 0
        Next
    End Sub
    ''' <summary>
    ''' Only the listed radio types can report a reversed spectrum, and only with a nonzero IF
    ''' frequency and the frequency less the transverter offset below 38000.
    ''' </summary>
    Friend Function IsReversedSpectrum() As Boolean
        Select Case Radio.RadioType
            Case 180, 181, 182, 183
                If Me.IFFrequency = 0 Then Return False
                Return Radio.Frequency - Radio.TrvrOffset < 38000
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' The same radio types return their mode-dependent offset; every other type returns 0.
    ''' </summary>
    Friend Function OffsetByMode() As Double
        Select Case Radio.RadioType
            Case 180, 181, 182, 183
                Return Radio.SDRModeOffset
            Case Else
                Return 0
        End Select
    End Function
#End Region

End Class
End Namespace
