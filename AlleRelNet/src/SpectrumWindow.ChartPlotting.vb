' Sets up the spectrum chart's axes and fills its series from SpectrumData on each refresh.
' SetupChart picks the visible frequency window, the tick spacing and the Y range. The two plot
' routines then walk the spectrum bins, adding points to the Average and Instant series and
' updating the per-bin HeardIt counters. PlotSignalArray filters the identified signals against
' PacketManager spots, stamps nearby spots as heard and draws markers in the sigs series. The plot
' routines drop bins outside the AxisX limits that SetupChart writes, so they always follow the
' last window it set; the helpers at the end reset spot LastHeard stamps and post placeholder
' spots for strong unclaimed signals.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D
Imports NAudio
Imports NAudio.Wave


Namespace AlleRel.Net
Partial Public Class SpectrumWindow

    Inherits CYRETECBaseForm


    ''' <summary>
    ''' Computes the X window from the scope limits, the radio frequency and state kept from earlier
    ''' calls, then applies the fonts, tick intervals, Y range and grid styling to the first chart
    ''' area.
    ''' </summary>
    Private Sub SetupChart()

        Spectrum.Legends(0).Docking = Docking.Right

        ' Static locals keep their values between calls. lower and upper hold the axis limits from
        ' the previous call, so the waterfall branch can compare widths.
        Static lower As Double = 0
        Static upper As Double = 0
        ' The initializer runs only on the first call, so the band edges come from the radio
        ' frequency at that moment; later calls update these values at the end of the With block.
        Static LastLowerLimit As Double = AlleRelCommon.BandBottom(Radio.Frequency(), "")
        Static LastUpperLimit As Double = AlleRelCommon.BandTop(Radio.Frequency(), "")

        ' Half the full scope span. It is used as the width of the tracking window and as the base
        ' for the 20% and 80% thresholds.
        Dim LocalScopeWidth As Double = (SpectrumData.HighScopeFrequency - SpectrumData.LowScopeFrequency) / 2

        Dim ChartLowerLimit As Double = LastLowerLimit
        Dim ChartUpperLimit As Double = LastUpperLimit

        With Spectrum.ChartAreas(0)
            '-- area is Spectrum scope or can be used for Waterfall drawing
            If Me.IsBarChart And AlleRelCommon.IsReverseUpDown = False Then
                .AxisX.IsReversed = True
            Else
                .AxisX.IsReversed = False
            End If
            .AxisX.Title = ""
            .AxisX.LineWidth = 1

            .AxisX.Minimum = SpectrumData.LowScopeFrequency
            .AxisX.Maximum = SpectrumData.HighScopeFrequency

            '-- frequencies are in KHz, so limited to 30,000 .. 0
            If Radio.Frequency() - LastLowerLimit > LocalScopeWidth * 0.8 + 0.5 Then ChartLowerLimit = Math.Max(Radio.Frequency() - LocalScopeWidth * 0.25, AlleRelCommon.BandBottom(Radio.Frequency(), ""))
            ' With the check above, the window shifts only when the radio moves more than 80% of
            ' the width, or less than 20%, past the last lower limit (0.5 kHz hysteresis).
            ' Example: scope 100 kHz gives a width of 50. With a last lower limit of 7000 and the
            ' radio at 7041, 41 > 40.5, so the lower limit becomes 7028.5. At 7009, 9 < 9.5, so it
            ' becomes 6971.5, unless the band bottom is higher.
            If Radio.Frequency() - LastLowerLimit < LocalScopeWidth * 0.2 - 0.5 Then ChartLowerLimit = Math.Max(Radio.Frequency() - LocalScopeWidth * 0.75, AlleRelCommon.BandBottom(Radio.Frequency(), ""))
            ' The upper limit always sits one width above the lower limit, whichever branch ran.
            ChartUpperLimit = ChartLowerLimit + LocalScopeWidth

            LastUpperLimit = ChartUpperLimit
            LastLowerLimit = ChartLowerLimit

            .AxisX.Minimum = ChartLowerLimit
            .AxisX.Maximum = ChartUpperLimit

            ' With the waterfall shown, the limits are widened outward to whole kHz so the axis
            ' sits on integer values.
            If Waterfall.Visible = True Then
                .AxisX.Minimum = Math.Floor(SpectrumData.LowScopeFrequency)
                .AxisX.Maximum = Math.Ceiling(SpectrumData.HighScopeFrequency)

                ' Both widths are converted to Long. space1 is the previous call's axis width,
                ' which is zero on the first call.
                Dim space1 As Long = upper - lower
                Dim space2 As Long = .AxisX.Maximum - .AxisX.Minimum
                ' If rounding changed the width by exactly 1 kHz from the last call, Maximum is
                ' nudged to restore the old width. Example: previous 14000..14100 (100), now
                ' 14000..14099 (99), so Maximum becomes 14100. Larger differences keep the new
                ' width.
                Select Case True
                    Case space1 - space2 = 0
                        Exit Select
                    Case space1 - space2 = 1
                        .AxisX.Maximum += 1
                        Exit Select
                    Case space1 - space2 = -1
                        .AxisX.Maximum -= 1
                        Exit Select
                    Case Else
                        Exit Select
                End Select
            Else
                .AxisX.Minimum = SpectrumData.LowScopeFrequency
                .AxisX.Maximum = SpectrumData.HighScopeFrequency
            End If
            ' Stores the final limits for the width comparison on the next call.
            lower = .AxisX.Minimum
            upper = .AxisX.Maximum

            .AxisX.TitleFont = BaseFont
            .AxisY.TitleFont = BaseFont

            .AxisX.LabelStyle.Font = BaseFont
            .AxisY.LabelStyle.Font = BaseFont

            Dim LocalBandWidth As Double = SpectrumData.HighScopeFrequency - SpectrumData.LowScopeFrequency
            ' Chooses the label and major tick spacing from the full scope span, with minor ticks
            ' at a tenth or a fifth of it. Example: a 48 kHz span gives interval 5 and minor ticks
            ' every 1 kHz. A 200 kHz span gives 50 and 10.
            Select Case True
                Case LocalBandWidth <= 20
                    .AxisX.Interval = 1
                    .AxisX.MajorTickMark.Interval = .AxisX.Interval
                    .AxisX.MinorTickMark.Interval = 0.1 * .AxisX.Interval
                    Exit Select
                Case LocalBandWidth <= 50
                    .AxisX.Interval = 5
                    .AxisX.MajorTickMark.Interval = .AxisX.Interval
                    .AxisX.MinorTickMark.Interval = 0.2 * .AxisX.Interval
                    Exit Select
                Case LocalBandWidth <= 100
                    .AxisX.Interval = 10
                    .AxisX.MajorTickMark.Interval = .AxisX.Interval
                    .AxisX.MinorTickMark.Interval = 0.1 * .AxisX.Interval
                    Exit Select
                Case LocalBandWidth <= 500
                    .AxisX.Interval = 50
                    .AxisX.MajorTickMark.Interval = .AxisX.Interval
                    .AxisX.MinorTickMark.Interval = 0.2 * .AxisX.Interval
                    Exit Select
                Case Else
                    .AxisX.Interval = 100
                    .AxisX.MajorTickMark.Interval = .AxisX.Interval
                    .AxisX.MinorTickMark.Interval = 0.1 * .AxisX.Interval
                    Exit Select
            End Select

            .AxisY.Interval = yinterval
            ' The Y floor is 0 only in noise-floor-line mode when the signal bar chart is not
            ' active. Otherwise it is -1.
            If IsShowSignals AndAlso IsBarChart() Then
                .AxisY.Minimum = -1
            Else
                If ShowNoiseFloorAsLine.Checked = True Then
                    .AxisY.Minimum = 0
                Else
                    .AxisY.Minimum = -1
                End If
            End If
            .AxisY.Maximum = ymaximum

            .AxisX.LineColor = Me.ForeColor
            .AxisX.MajorGrid.Enabled = True
            .AxisX.MinorGrid.Enabled = True
            ' Minor grid lines are drawn in the form's background colour while the minor tick
            ' marks stay in the foreground colour.
            .AxisX.MinorGrid.LineColor = Me.BackColor
            .AxisX.MajorTickMark.Enabled = True
            .AxisX.MinorTickMark.Enabled = .AxisX.MinorGrid.Enabled
            .AxisX.MinorTickMark.LineColor = Me.ForeColor
            .AxisX.MajorTickMark.LineColor = Me.ForeColor
            .AxisX.MajorTickMark.Size = 3

            .AxisX.LabelAutoFitStyle = LabelAutoFitStyles.StaggeredLabels
            .AxisX.IsLabelAutoFit = True
        End With
      End Sub

    ''' <summary>
    ''' Walks the spectrum bins with a stride and adds Average and Instant points for bins inside
    ''' the current X axis. It updates HeardIt according to the dupe and unknown-only menu options.
    ''' </summary>
    Private Sub PlotRedDotSeries()

        ' A zero pixel span means no stride can be computed, so nothing is plotted.
        If RightScopePixel - LeftScopePixel = 0 Then Exit Sub
        ' The stride keeps about one point per pixel, with at least 300 pixels assumed. The Double
        ' result is rounded into the Integer. Example: Ubound 1199 and width 400 gives 2.9975, so
        ' the stride is 3. A width of 200 is raised to 300, giving 3.997, so the stride is 4.
        Dim factor As Integer = Math.Max(1, SpectrumData.Ubound() / Math.Max(300, RightScopePixel - LeftScopePixel))
        For a As Integer = 0 To SpectrumData.Ubound Step factor
            ' The loop indexes RawLevel up to Ubound, so it stops as soon as RawLevel is shorter
            ' than the pixel count.
            If SpectrumData.RawLevel.Count < SpectrumData.SpectrumPixels Then Exit For 'Resolves an Index Out of Bounds Exception
            ' Bin index to kHz. Example: low 14000 at 0.05 kHz per pixel puts bin 200 at 14010.
            Dim dFreq As Double = SpectrumData.LowScopeFrequency + (a * SpectrumData.khzPerPixel())
            If dFreq < Spectrum.ChartAreas(0).AxisX.Minimum Then Continue For
            If dFreq > Spectrum.ChartAreas(0).AxisX.Maximum Then Continue For
            ' Select Case True takes the first true case. With both dupe and unknown-only checked,
            ' no case matches and the bin adds nothing.
            Select Case True
                Case ShowDupeSignals.Checked = True AndAlso ShowOnlyUnknownSignals.Checked = False
                    ' Levels above the threshold are plotted scaled. Below it, a zero point is
                    ' added only when ShowInstSigZeros is set, so gaps appear otherwise.
                    If SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold Then
                        Average.Points.AddXY(dFreq, SpectrumData.ScalingFactor * (SpectrumData.SpectrumLevels(a)))
                    Else
                        If ShowInstSigZeros Then
                            Average.Points.AddXY(dFreq, 0)
                        End If
                    End If

                    ' HeardIt is reset to 1000 when the averaged level is above both the raw level
                    ' and the threshold. Otherwise it falls by HeardItDecrement while it is still
                    ' positive.
                    If SpectrumData.SpectrumLevels(a) > SpectrumData.RawLevel(a) AndAlso SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold Then
                        HeardIt(a) = 1000
                    Else
                        If HeardIt(a) > 0 Then HeardIt(a) -= HeardItDecrement
                    End If

                    If ShowInstantaneousMenuItem.Checked Then
                        If ShowInstSigZeros OrElse SpectrumData.RawLevel(a) > 0 Then
                            Instant.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.RawLevel(a))
                        End If
                    End If
                Case ShowDupeSignals.Checked = False AndAlso ShowOnlyUnknownSignals.Checked = False
                    If SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold Then
                        Average.Points.AddXY(dFreq, SpectrumData.ScalingFactor * (SpectrumData.SpectrumLevels(a)))
                    Else
                        If ShowInstSigZeros Then
                            Average.Points.AddXY(dFreq, 0)
                        End If
                    End If

                    ' HeardIt for this bin is left untouched where the only spots within
                    ' max_signal_spread are non-workable.
                    If Not AlleRelCommon.PacketManager.IsOnlyNonWorkableSpotAtFrequency(dFreq, max_signal_spread) Then
                        If SpectrumData.SpectrumLevels(a) > SpectrumData.RawLevel(a) AndAlso SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold Then
                            HeardIt(a) = 1000
                        Else
                            If HeardIt(a) > 0 Then HeardIt(a) -= HeardItDecrement
                        End If
                    End If

                    If ShowInstantaneousMenuItem.Checked Then
                        If ShowInstSigZeros OrElse SpectrumData.RawLevel(a) > 0 Then
                            Instant.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.RawLevel(a))
                        End If
                    End If
                Case ShowDupeSignals.Checked = False AndAlso ShowOnlyUnknownSignals.Checked = True
                    If SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold Then
                        Average.Points.AddXY(dFreq, SpectrumData.ScalingFactor * (SpectrumData.SpectrumLevels(a)))
                    Else
                        If ShowInstSigZeros Then
                            Average.Points.AddXY(dFreq, 0)
                        End If
                    End If

                    'If there is an entity on the bandmap in the vicinity of this signal then do not
                    'bother heardit processing
                    If AlleRelCommon.PacketManager.GetAvailableSpotsInTuningRange(dFreq, False, AlleRelCommon.TuningTolerance() * 2).Count = 0 Then
                        ' In unknown-only mode HeardIt is never reset to 1000. It only decays, and
                        ' only where no spot lies within twice the tuning tolerance.
                        If Not (SpectrumData.SpectrumLevels(a) > SpectrumData.RawLevel(a) AndAlso SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold) Then
                            If HeardIt(a) > 0 Then HeardIt(a) -= HeardItDecrement
                        End If
                    End If

                    If ShowInstantaneousMenuItem.Checked Then
                        If ShowInstSigZeros OrElse SpectrumData.RawLevel(a) > 0 Then
                            Instant.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.RawLevel(a))
                        End If
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Has the same stride and axis filtering as PlotRedDotSeries. Here a bin gets an Average level
    ''' point only when its averaged level is above both the raw level and the threshold. In the two
    ''' filtered modes, excluded bins are skipped entirely, so they get no points and no HeardIt
    ''' change.
    ''' </summary>
    Private Sub PlotNonRedDotSeries()

        If RightScopePixel - LeftScopePixel = 0 Then Exit Sub
        Dim a As Integer
        Dim factor As Integer = Math.Max(1, SpectrumData.Ubound / Math.Max(300, RightScopePixel - LeftScopePixel))
        For b As Integer = 0 To SpectrumData.Ubound Step factor
            If SpectrumData.RawLevel.Count < SpectrumData.SpectrumPixels Then Exit For 'Resolves an Array Index Out of Bounds crash.
            'Layer 1 will be the average data (I know at this point it
            '               hasn't been averaged yet) 

            Dim dFreq As Double = SpectrumData.LowScopeFrequency + (b * SpectrumData.khzPerPixel())
            If dFreq < Spectrum.ChartAreas(0).AxisX.Minimum Then Continue For
            If dFreq > Spectrum.ChartAreas(0).AxisX.Maximum Then Continue For

            ' a aliases the loop index, so the level and HeardIt lookups use the same bin.
            a = b

            Select Case True
                Case ShowDupeSignals.Checked = True AndAlso ShowOnlyUnknownSignals.Checked = False
                    If SpectrumData.SpectrumLevels(a) > SpectrumData.RawLevel(a) AndAlso SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold Then

                        Average.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.SpectrumLevels(a))
                        HeardIt(a) = 1000
                    Else
                        If ShowInstSigZeros Then
                            Average.Points.AddXY(dFreq, 0)
                        End If

                        If HeardIt(a) > 0 Then HeardIt(a) -= HeardItDecrement
                    End If

                    If ShowInstantaneousMenuItem.Checked Then
                        If ShowInstSigZeros OrElse SpectrumData.RawLevel(a) > 0 Then
                            Instant.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.RawLevel(a))
                        End If
                    End If

                Case ShowDupeSignals.Checked = False AndAlso ShowOnlyUnknownSignals.Checked = False
                    ' Bins holding only non-workable spots are dropped before any Average, Instant
                    ' or HeardIt work.
                    If AlleRelCommon.PacketManager.IsOnlyNonWorkableSpotAtFrequency(dFreq, max_signal_spread) Then Continue For

                    If SpectrumData.SpectrumLevels(a) > SpectrumData.RawLevel(a) AndAlso SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold Then
                        Average.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.SpectrumLevels(a))
                        HeardIt(a) = 1000
                    Else
                        If HeardIt(a) > 0 Then HeardIt(a) -= HeardItDecrement
                        If ShowInstSigZeros Then
                            Average.Points.AddXY(dFreq, 0)
                        End If
                    End If

                    If ShowInstantaneousMenuItem.Checked Then
                        If ShowInstSigZeros OrElse SpectrumData.RawLevel(a) > 0 Then
                            Instant.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.RawLevel(a))
                        End If
                    End If

                Case ShowDupeSignals.Checked = False AndAlso ShowOnlyUnknownSignals.Checked = True
                    'Only Unknown Signals are Drawn
                    'If there is an entity on the bandmap in the vicinity of this signal then do not
                    'bother heardit processing
                    If AlleRelCommon.PacketManager.GetAvailableSpotsInTuningRange(dFreq, False, AlleRelCommon.TuningTolerance() * 2).Count > 0 Then
                        ' Any spot within twice the tuning tolerance removes the bin from all
                        ' three updates.
                        Continue For
                    End If

                    ' In this mode a qualifying bin is plotted but HeardIt is not reset to 1000.
                    ' It only decays in the else branch.
                    If SpectrumData.SpectrumLevels(a) > SpectrumData.RawLevel(a) AndAlso SpectrumData.SpectrumLevels(a) > SpectrumData.SpectrumSignalThreshold Then
                        Average.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.SpectrumLevels(a))
                    Else
                        If ShowInstSigZeros Then
                            Average.Points.AddXY(dFreq, 0)
                        End If

                        If HeardIt(a) > 0 Then HeardIt(a) -= HeardItDecrement
                    End If

                    If ShowInstantaneousMenuItem.Checked Then
                        If ShowInstSigZeros OrElse SpectrumData.RawLevel(a) > 0 Then
                            Instant.Points.AddXY(dFreq, SpectrumData.ScalingFactor * SpectrumData.RawLevel(a))
                        End If
                    End If
            End Select

        Next b
    End Sub

    ''' <summary>
    ''' Makes two passes over IdentifiedSignals. The first zeroes, in place, the entries rejected by
    ''' the WhichRedSignalMarkers filter and stamps nearby spots as heard. The second adds a marker
    ''' for every entry still above zero.
    ''' </summary>
    Private Sub PlotSignalArray()
        Dim i As Integer = 0

        Try

            For i = 0 To SpectrumData.SignalCount - 1
                Dim Temp As Double = SpectrumData.IdentifiedSignals(i)

                Select Case SpectrumData.WhichRedSignalMarkers

                    ' A signal is kept if a workable spot is at its frequency, or if no spot lies
                    ' within twice the tuning tolerance. Otherwise it is zeroed.
                    Case "Mults+Qs+Unknown"
                        If Not AlleRelCommon.PacketManager.IsWorkableSpotAtFrequency(Temp, 0) Then
                            If AlleRelCommon.PacketManager.GetAvailableSpotsInTuningRange(Temp, False, AlleRelCommon.TuningTolerance() * 2).Count > 0 Then
                                SpectrumData.IdentifiedSignals(i) = 0 'Unknown, Dupe, or W/A - Do not Draw Red Diamond
                            End If
                        End If
                    Case "Mults+Unknown"
                        If Not AlleRelCommon.PacketManager.IsmultAtFrequency(Temp, 0) Then
                            If AlleRelCommon.PacketManager.GetAvailableSpotsInTuningRange(Temp, False, AlleRelCommon.TuningTolerance() * 2).Count > 0 Then
                                SpectrumData.IdentifiedSignals(i) = 0 'Unknown, Dupe, Q, or W/A - Do not Draw Red Diamond
                            End If
                        End If
                    ' Only signals with a multiplier spot at their frequency survive, whether or
                    ' not other spots are nearby.
                    Case "Mults Only"
                        If Not AlleRelCommon.PacketManager.IsmultAtFrequency(Temp, 0) Then
                            SpectrumData.IdentifiedSignals(i) = 0 'Q, Unknown, Dupe or W/A - Do not Draw Red Diamond
                        End If
                    Case "Only Unknown Signals"
                        If AlleRelCommon.PacketManager.GetAvailableSpotsInTuningRange(Temp, False, AlleRelCommon.TuningTolerance() * 2).Count > 0 Then
                            SpectrumData.IdentifiedSignals(i) = 0 'Q, Mult, Dupe, or W/A - Do not Draw Red Diamond
                        End If
                    Case True
                End Select

                ' Runs for every signal, including ones just zeroed, because it uses the saved
                ' Temp. The window here is one tuning tolerance, not two.
                For Each entity As PacketSpot In AlleRelCommon.PacketManager.GetAvailableSpotsInTuningRange(Temp, False, AlleRelCommon.TuningTolerance())
                    entity.LastHeard = AlleRelCommon.TimeGetTime
                Next
            Next

            sigs.Color = Me.BackColor

            If Me.IsBarChart Then
                sigs.MarkerStyle = MarkerStyle.Diamond
                sigs.MarkerSize = 7
            Else
                If Me.ShowNoiseFloorAsLine.Checked = True Then
                    sigs.MarkerStyle = MarkerStyle.Square
                    sigs.MarkerSize = 11
                Else
                    sigs.MarkerStyle = MarkerStyle.Triangle
                    sigs.MarkerSize = 7
                End If
            End If

            sigs.MarkerColor = Color.DeepSkyBlue
            ' The second assignment overrides the first, so markers start red.
            sigs.MarkerColor = Color.Red

            ' Counts only the points actually added, which lets the marker of the point just added
            ' be recoloured even when zeroed entries make i run ahead.
            Dim pointIndex As Integer = 0
            For i = 0 To SpectrumData.SignalCount - 1
                If (SpectrumData.IdentifiedSignals(i) > 0) Then
                    sigs.Points.AddXY(SpectrumData.IdentifiedSignals(i), 0)
                    ' Signals that SpectrumData reports as RTTY are redrawn in the instantaneous
                    ' trace colour.
                    If SpectrumData.IsRTTYSignal(SpectrumData.IdentifiedSignals(i)) Then
                        sigs.Points(pointIndex).MarkerColor = Me.InstantColor
                    End If

                    pointIndex += 1
                End If
            Next
        Catch ex As Exception

            ' The index and count are reported for the log. Signals after the failing one are not
            ' plotted on this pass.
            SharedCode.HandleError(ex, "", "i = " & i & " SignalCount = " & SpectrumData.SignalCount, "")

        End Try

    End Sub

    ''' <summary>
    ''' Sets LastHeard to -1000000 on every spot between the scope limits, replacing the TimeGetTime
    ''' stamps that PlotSignalArray writes.
    ''' </summary>
    Private Sub ClearLastHeard()
        ' this removes the star from a call sign that is displayed on the screen
        For Each entity As PacketSpot In AlleRelCommon.PacketManager.GetAllSpotsForFrequencyRange(SpectrumData.LowScopeFrequency, SpectrumData.HighScopeFrequency, Nothing)
            entity.LastHeard = -1000000
        Next
    End Sub

    ''' <summary>
    ''' Turns frequently seen spectrum positions into placeholder spots, for positions that have no
    ''' spot within one tuning tolerance.
    ''' </summary>
    Private Sub AddSignalSpots()
        'add possible signals to the spot list

        Try
            For Each sig As KeyValuePair(Of Integer, Integer) In SpectrumData.SignalFreqCounts

                ' A bucket needs more than 10 counts, so a count of 11 is the first that
                ' qualifies.
                If sig.Value > 10 Then
                    ' The key is a pixel index. Example: key 240 at 0.05 kHz per pixel from 7000
                    ' gives 7012.0 kHz, and the call sign becomes "@7012.0".
                    Dim TempFreq As Double = sig.Key * kHzPerPixel() + SpectrumData.LowScopeFrequency

                    If AlleRelCommon.PacketManager.GetAvailableSpotsInTuningRange(TempFreq, False, AlleRelCommon.TuningTolerance()).Count = 0 Then
                        Dim SigPacket As New PacketSpot
                        With SigPacket
                            .CallSign = "@" & Format(TempFreq, "0.0")
                            .Timestamp = SharedCode.GMTNow()
                            ' The comment records the bin's averaged level, scaled and rounded to
                            ' a whole number.
                            .Comment = "Spectrum Scope " & CInt(SpectrumData.SpectrumLevels(sig.Key) * SpectrumData.ScalingFactor) & " dB"
                            .Freq = TempFreq
                            .Spotter = AlleRelCommon.Station.MyCall

                            ' The spot is passed to entry window 1 through its invoke method
                            ' rather than added to PacketManager here.
                            AlleRelCommon.Station.EntryWindowFor(1).SpotStationInvoke(SigPacket)
                        End With
                    End If
                End If

            Next

        Catch ex As Exception
            ' An exception ends the loop, so the buckets not yet visited produce no spots on this
            ' call.
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub


End Class
End Namespace
