Namespace AlleRel.Net
Public Class SpectrumFrameBuffer : Implements IDisposable
    Private ShortTerm(,) As UShort = New UShort(0, 0) {}
    Private PriorShortTerm() As UShort = New UShort(0) {}
    Private DirectionArray(,) As UShort = New UShort(0, 0) {}
    Public Property Disposed As Boolean = False
    Private SpectrumData As AbstractSpectrumProcessing
    Private CorrelationArray() As Integer = New Integer(0) {}
    Private LowScopeFrequency As Double = 0
    Private kHzPerPixel As Double = 0
    Private _dsize As Integer = 0
    Private _stsize As Integer = 0
    Private _nextrow As Integer = 0
    Private _nextstrow As Integer = 0
    Private _spectrumubound As Integer = 0
    Private _scalefactor As Double = 1
    Private FiftydBLevel As Integer = 1
    Private IsUSB As Boolean = False
    Private MinWidthStd As Integer = 1

    Public Sub AddRow(spectrumdata() As UShort, NoiseFloor As Single)
        ' Adds a single row of spectrum data to the short term buffer. Once the short term buffer is filled, it computes
        ' the direction data
        Dim stindex As Integer = NextSTRow()
        For i As Integer = 0 To _spectrumubound
            ' Levels at or below NoiseFloor are stored as 0 and add nothing to the average.
            If spectrumdata(i) > NoiseFloor Then
                ShortTerm(stindex, i) = spectrumdata(i)
            Else
                ShortTerm(stindex, i) = 0
            End If
        Next

        ' NextSTRow advances before returning, so row 0 is written last in each cycle of _stsize
        ' rows. Averaging runs once per cycle, or on every row when _stsize is 1.
        If stindex = 0 Then
            ComputeDirectionData()
        End If
    End Sub

    Private Sub ComputeDirectionData()
        Dim row As Integer

        ' Step 1. average data in the short term array
        For i = 0 To _spectrumubound
            ' The sums go into row 0 as UShort, so _stsize times the largest level must stay
            ' within 65535. For example, levels 10, 12 and 15 average to Round(37 / 3) = 12.
            For st = 1 To _stsize - 1
                ShortTerm(0, i) += ShortTerm(st, i)
            Next
        Next
        If _stsize > 1 Then
            For i = 0 To _spectrumubound
                ShortTerm(0, i) = Math.Round(CType(ShortTerm(0, i), Double) / CType(_stsize, Double))
            Next
        End If

        ' Step 2: determine directions
        row = NextRow()
        For i = 0 To _spectrumubound
            ' A bin is marked 1 only when its average rose strictly; equal or falling both give 0.
            If ShortTerm(0, i) > PriorShortTerm(i) Then
                DirectionArray(row, i) = 1
            Else
                DirectionArray(row, i) = 0
            End If
            If ShortTerm(0, i) = PriorShortTerm(i) Then
                DirectionArray(row, i) = 0
            End If
        Next

        ' step 3. populate prior short term array
        ' This is necessary to "track" through time
        CopyShortTermtoPrior()
    End Sub

    Private Function MinWidthInBins(TargetBin As Integer, StartPos As Integer, StopPos As Integer) As Integer
        ' returns the minimum signal width in freq bins
        Dim MaxSignalLevel As Single = 0.0
        Dim MinWidth As Integer
        For d = TargetBin + StartPos To TargetBin + StopPos
            ' The highest level in the window is kept.
            If SpectrumData.SpectrumLevels(d) > MaxSignalLevel Then
                MaxSignalLevel = SpectrumData.SpectrumLevels(d)
            End If
        Next
        ' determine min width:
        ' these values come from a LOT of tests
        ' for strong signals (s9+), the bandwidth (typically 6 kHz),

        ' April 2017: new min bandwidth algorithm. Set min bandwidth based on signal level 
        ' the stronger the signal the bigger the min bandwidth
        If MaxSignalLevel > 0.8 * FiftydBLevel Then
            ' At 0.1 kHz per pixel the tiers give 60, 40, 20, 8 and 4 bins.
            MinWidth = CInt(6 / kHzPerPixel)
        ElseIf MaxSignalLevel > 0.6 * FiftydBLevel Then
            MinWidth = CInt(4 / kHzPerPixel)
        ElseIf MaxSignalLevel > 0.4 * FiftydBLevel Then
            MinWidth = CInt(2 / kHzPerPixel)
        ElseIf MaxSignalLevel > 0.2 * FiftydBLevel Then
            MinWidth = CInt(0.8 / kHzPerPixel)
        Else
            MinWidth = CInt(0.4 / kHzPerPixel)
        End If
        Return MinWidth
    End Function

    Private Sub CopyShortTermtoPrior()
        For l = 0 To _spectrumubound
            PriorShortTerm(l) = ShortTerm(0, l)
        Next
    End Sub

    Public Function CalculateCorrelationAgainstTargetBin(TargetBin As Integer, StartPos As Integer, StopPos As Integer) As CorrelatedSignal
        ' Correlates against a target bin.
        ' TargetBin is the bin with the highest spectrum data
        '  It doesn't necessarily have to consider the local peak. It seems to work out ok in empirical testing
        ' StartPos is the lowest bin tested (recommend -20)
        ' StopPos is the highest bin (e.g. +20)

        Dim ReturnedSignal As New CorrelatedSignal

        Try
            ' ReDim gives StopPos - StartPos + 2 slots. Offset f from the target goes to index f -
            ' StartPos, so the target is index -StartPos; with -20 and 20 the target is index 20,
            ' and index 41 is never counted and stays 0.
            ReDim CorrelationArray(StopPos - StartPos + 1)

            'Step 1: find a correlation count for each bin and compute counts
            For rd = 0 To _dsize - 1
                For f = StartPos To StopPos
                    ' Rows where the target did not rise add nothing for any bin, so counts record
                    ' only rises shared with the target, and the target's own count equals its
                    ' number of rising rows.
                    If DirectionArray(rd, TargetBin) = 0 Then
                        Exit For ' we ignore the case where the DA direction doesn't change
                    End If

                    If DirectionArray(rd, TargetBin + f) = DirectionArray(rd, TargetBin) Then
                        CorrelationArray(f - StartPos) += 1
                    End If
                Next
            Next

            ' Step 2: find lower and upper boundaries
            ' First, is width enough?
            If CorrelationArray(0 - StartPos) = 0 Then
                ' The target's own count is the number of rows where it rose, so 0 means it never
                ' rose.
                Return Nothing
            End If

            ' From Target Bin to low end
            ' If CorrelationArray(0 - StartPos) is 0 then the target bin was incorrectly chosen
            For f = 0 - StartPos To 0 Step -1
                ' Edges are indices into CorrelationArray, not bin offsets. The threshold is half
                ' the count at index -StartPos + 1, the bin just above the target.
                If CorrelationArray(f) <= 0.5 * CorrelationArray(0 - StartPos + 1) Then
                    ReturnedSignal.LowerEdge = f
                    Exit For
                End If
            Next
            If ReturnedSignal.LowerEdge < 0 Then
                Return Nothing
            End If

            'From Target Bin to high end
            For f = StopPos + 1 To CorrelationArray.GetUpperBound(0)
                If CorrelationArray(f) <= 0.5 * CorrelationArray(0 - StartPos + 1) Then
                    ReturnedSignal.UpperEdge = f
                    Exit For
                End If
            Next

            If ReturnedSignal.UpperEdge < 0 Then
                Return Nothing
            End If

            ' Step 3: test if width is enough
            If (ReturnedSignal.UpperEdge - ReturnedSignal.LowerEdge) < MinWidthInBins(TargetBin, StartPos, StopPos) Then
                Return Nothing
            End If

            ' Step 5: Determine the freq of the signal
            ' We computed a correlation count for every spectrum bin. The max correlation count is the most
            ' amount of times we see a pair of adjacent bins +/- clipbandwidth (300 Hz) from it
            ' both moving in the same direction. If two strong signals were close together, the correlation
            ' count for the stronger signal would be higher because most times the correlation is examined, 
            ' the CW signals are both going the same direction...

            ' So the problem is which correlation count maximum do we choose. The strongest, or the first
            ' max found - here's we'd choose the left most.... but neither one seems to work reliably.

            ' So we will now compute the frequency as those of the concentrated correlation count. From the low
            ' end of the correlation to the center + UpperEdge/2

            If IsUSB Then
                ' LowScopeFrequency + Targetbin is the starting point for the signal
                ' Starting point + LowerEdge is the first bin with meaningful power counts
                ReturnedSignal.Frequency = LowScopeFrequency + ((TargetBin + StartPos + ReturnedSignal.LowerEdge) * kHzPerPixel)

            Else
                ' TargetBin + StartPos + edge turns the index back into an absolute bin. With
                ' TargetBin 100, StartPos -20, UpperEdge 25 and 0.1 kHz per pixel, this gives
                ' LowScopeFrequency + 10.5 kHz. Any mode except exactly "USB" takes this path.
                ReturnedSignal.Frequency = LowScopeFrequency + ((TargetBin + StartPos + ReturnedSignal.UpperEdge) * kHzPerPixel)
            End If

            ' With StartPos -20 the index is 20, which is the target itself.
            ReturnedSignal.CorrelationCount = CorrelationArray(0 - StartPos)
        Catch ex As Exception
            ' Any exception, such as a window reaching past the spectrum, ends here, and
            ' Nothing is returned.
            HandleError(ex, "", "", "")
            Return Nothing
        End Try
        Return ReturnedSignal
    End Function

    Public Function FindAllSignals() As Dictionary(Of Double, CorrelatedSignal)
        Dim ListOfSignals As New List(Of CorrelatedSignal)
        Dim ReturnedSignal As CorrelatedSignal
        ' Now we go through the spectrum to find signals and get peak frequencies

        Dim maxrbw As Integer = 0.5 / kHzPerPixel
        ' At 0.1 kHz per pixel the scan steps 5 bins and the base radius is 20 bins. The loop
        ' bounds use only this base radius.
        Dim maxWidth As Integer = 2.0 / kHzPerPixel
        Dim minWidth As Integer = MinWidthStd  ' rule of thumb: radiuswidth is min
        Dim radiuswidth As Integer = maxWidth  ' we need to initialize it, because we leap through with a variable

        Try
            For t = radiuswidth + 1 To _spectrumubound - radiuswidth Step maxrbw
                minWidth = MinWidthInBins(t, -maxWidth, maxWidth)
                ' The radius grows beyond 2 kHz when the level calls for a wider minimum width,
                ' but never past either end of the spectrum.
                radiuswidth = Math.Min(Max(maxWidth, minWidth), Math.Min(t, _spectrumubound - t))
                ReturnedSignal = CalculateCorrelationAgainstTargetBin(t, -radiuswidth, radiuswidth)
                If ReturnedSignal IsNot Nothing Then
                    'Slot spots on 0.5 boundaries.
                    ReturnedSignal.Slot = (Math.Round(ReturnedSignal.Frequency / 0.5) * 0.5)
                    ' Slot rounds to the nearest 0.5 kHz, with halves going to even; for example,
                    ' 7012.26 becomes 7012.5.
                    ReturnedSignal.LastUpdateTS = GMTNow
                    AddToManagedSignals(ReturnedSignal)
                    ' Changing t inside the For loop moves the scan on by UpperEdge bins plus the
                    ' normal step.
                    t += ReturnedSignal.UpperEdge
                End If
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

        Return SpectrumData.ManagedSignals
    End Function

    Private Sub AddToManagedSignals(ByRef aSignal As CorrelatedSignal)
        Dim AtSameTuneSPot As CorrelatedSignal = Nothing
        Dim AtHigherTuneSpot As CorrelatedSignal = Nothing
        Dim AtLowerTuneSpot As CorrelatedSignal = Nothing

        Try
            ' if the correlated frequency is already in Managed signals, we simply update the timestamp on the key signal
            ' don't add to the key, simply replace the value.
            ' First, see if we already have at the same tune spot:
            If SpectrumData.ManagedSignals.ContainsKey(aSignal.Slot) Then
                AtSameTuneSPot = SpectrumData.ManagedSignals(aSignal.Slot)
            End If

            ' Keys are multiples of 0.5, which a Double holds exactly, so Slot ± 0.5 finds
            ' neighbours by plain equality.
            If AtSameTuneSPot IsNot Nothing Then
                ' Only a strictly higher count replaces the stored signal; on a tie the stored one
                ' stays and only gets the new timestamp.
                If AtSameTuneSPot.CorrelationCount < aSignal.CorrelationCount Then
                    SpectrumData.ManagedSignals.Remove(aSignal.Slot)
                    SpectrumData.ManagedSignals.Add(aSignal.Slot, aSignal)
                Else
                    AtSameTuneSPot.LastUpdateTS = aSignal.LastUpdateTS
                End If
            End If

            ' Check for a stronger signal above our signal
            If SpectrumData.ManagedSignals.ContainsKey(aSignal.Slot + 0.5) Then
                AtHigherTuneSpot = SpectrumData.ManagedSignals(aSignal.Slot + 0.5)
            End If
            If AtHigherTuneSpot IsNot Nothing Then
                If AtHigherTuneSpot.CorrelationCount < aSignal.CorrelationCount Then
                    ' remove the weaker signal
                    SpectrumData.ManagedSignals.Remove(AtHigherTuneSpot.Slot)
                End If
            End If

            ' Check for a stronger signal below our signal
            If SpectrumData.ManagedSignals.ContainsKey(aSignal.Slot - 0.5) Then
                AtLowerTuneSpot = SpectrumData.ManagedSignals(aSignal.Slot - 0.5)
            End If
            If AtLowerTuneSpot IsNot Nothing Then
                If AtLowerTuneSpot.CorrelationCount < aSignal.CorrelationCount Then
                    ' remove the weaker signal
                    SpectrumData.ManagedSignals.Remove(AtLowerTuneSpot.Slot)
                End If
            End If

            ' Finally, if we aren't in the list already, add our slot to the list. Never delete anything here.
            If AtSameTuneSPot Is Nothing AndAlso Not SpectrumData.ManagedSignals.ContainsKey(aSignal.Slot + 0.5) AndAlso Not SpectrumData.ManagedSignals.ContainsKey(aSignal.Slot - 0.5) Then
                ' Neighbours are checked after removal, so if a weaker neighbour was
                ' removed, this signal takes its place in this call.
                SpectrumData.ManagedSignals.Add(aSignal.Slot, aSignal)
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Sub New(ShortTermSize As Integer, DirectionSize As Integer, SpectrumDataObject As AbstractSpectrumProcessing)
        SpectrumData = SpectrumDataObject
        ' ShortTermSize and DirectionSize must be at least 1. Scope frequency, scale, pixel width
        ' and mode are read only here, so a change on the radio needs a new buffer.
        ReDim ShortTerm(ShortTermSize - 1, SpectrumData.Ubound)
        ReDim PriorShortTerm(SpectrumData.Ubound)
        ReDim DirectionArray(DirectionSize - 1, SpectrumData.Ubound)
        _stsize = ShortTermSize
        _dsize = DirectionSize
        _spectrumubound = SpectrumData.Ubound
        _scalefactor = SpectrumData.ScalingFactor
        ' With ScalingFactor 0.5 this is 100.
        FiftydBLevel = CInt(50 / SpectrumData.ScalingFactor)
        LowScopeFrequency = SpectrumData.LowScopeFrequency
        kHzPerPixel = SpectrumData.khzPerPixel
        If SpectrumData.Radio.Mode = "USB" Then
            IsUSB = True
        End If
        ' At 0.1 kHz per pixel this is 17 bins.
        MinWidthStd = CInt(1.7 / kHzPerPixel)
    End Sub

    ''' <summary>
    ''' Advances before returning, so the ring keeps the last _dsize cycles and overwrites the
    ''' oldest.
    ''' </summary>
    Private Function NextRow() As Integer
        ' return the next row for use in the direction buffer
        _nextrow += 1
        If _nextrow >= _dsize Then
            _nextrow = 0
        End If
        Return _nextrow
    End Function

    Private Function NextSTRow() As Integer
        _nextstrow += 1
        If _nextstrow >= _stsize Then
            _nextstrow = 0
        End If
        Return _nextstrow
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Disposed Then Return
        ' Only sets the flag; nothing is released here.
        Disposed = True
    End Sub

    Friend Function FreqForPixelPos(index As Integer) As Double
        ' Negative indices are clamped to LowScopeFrequency.
        Return Math.Max(LowScopeFrequency, LowScopeFrequency + (index * kHzPerPixel))
    End Function

End Class

' This is a form of signal difference. It is different from a WD plot, because the theory of
' correlation only applies to two co-centered normal distributions, not a general CW signal
' 
' The Correlator looks at the CW pulses and should be peaked in the center of the FFT pulse. If there isn't enough power
' in the area around the pulse, it won't find a peak. 

Public Class CorrelatedSignal
    ''' <summary>
    ''' -1 marks an edge that was not found.
    ''' </summary>
    Public Property LowerEdge As Integer = -1
    Public Property UpperEdge As Integer = -1
    Public Property Frequency As Double = 0
    Public Property Slot As Double = 0
    Public Property LastUpdateTS As Date
    Public Property CorrelationCount As Integer
    Public Function RemoveMe(ts As Date)
        RemoveMe = False
        ' True once more than 10 seconds have passed since LastUpdateTS.
        If LastUpdateTS.AddSeconds(10) < ts Then
            RemoveMe = True
        End If
    End Function
End Class

End Namespace
