Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting
Imports AlleRel.Net.SDRSharp.FrontEnds.SpyServer

Namespace AlleRel.Net
''' <summary>
''' The spectrum window's drawing (the chart after each processed frame, a line of waterfall per
''' frame) and its controls: mouse tuning, zoom, the source and display options.
''' </summary>
Partial Public Class SpectrumWindow

    Private IsSpectrumUpdatePending As Integer
    Private IsWaterfallUpdatePending As Integer

#Region "Drawing"

    ''' <summary>Raised on the processing thread; the chart is redrawn on the window's thread.</summary>
    Private Sub SpectrumData_ShowSpectrum() Handles SpectrumData.ShowSpectrum
        If Not IsHandleCreated OrElse IsSpectrumShuttingDown Then Exit Sub
        If Interlocked.Exchange(IsSpectrumUpdatePending, 1) = 1 Then Exit Sub
        BeginInvoke(Sub()
                        IsSpectrumUpdatePending = 0
                        UpdateSpectrumDisplay()
                    End Sub)
    End Sub

    Private Sub SpectrumData_ShowWaterfall() Handles SpectrumData.ShowWaterfall
        If Not IsHandleCreated OrElse IsSpectrumShuttingDown Then Exit Sub
        If Interlocked.Exchange(IsWaterfallUpdatePending, 1) = 1 Then Exit Sub
        BeginInvoke(Sub()
                        IsWaterfallUpdatePending = 0
                        DrawWaterfallLine()
                    End Sub)
    End Sub

    Private Sub SpectrumData_StaticCrash() Handles SpectrumData.StaticCrash
        If Not IsHandleCreated OrElse IsSpectrumShuttingDown Then Exit Sub
        BeginInvoke(Sub()
                        If SpectrumData IsNot Nothing Then StaticSensitivityWarning.Visible = SpectrumData.StaticCrashPercent > 90
                    End Sub)
    End Sub

    ''' <summary>
    ''' Redraws the chart from the processed levels: signal traces (with the red markers when
    ''' asked), spots, the receive and transmit passbands and the noise floor.
    ''' </summary>
    Private Sub UpdateSpectrumDisplay()
        Try
            If SpectrumData Is Nothing OrElse Radio Is Nothing OrElse IsSpectrumShuttingDown OrElse IgnoreSpectrumData Then Exit Sub
            If WindowState = FormWindowState.Minimized OrElse SpectrumData.SpectrumPixels < 2 Then Exit Sub
            If Average Is Nothing OrElse Instant Is Nothing OrElse CurrFreq Is Nothing Then SetupSeries()
            SetupChart()
            For Each s As Series In Spectrum.Series
                s.Points.Clear()
            Next
            Dim tx As Series = Spectrum.Series.FindByName("Tx Frequency")
            If tx IsNot Nothing Then Spectrum.Series.Remove(tx)
            With Spectrum.ChartAreas(0).AxisX
                LeftAxis = CLng(.ValueToPixelPosition(.Minimum))
                RightAxis = CLng(.ValueToPixelPosition(.Maximum))
                If LeftScopePixel = 0 AndAlso RightScopePixel = 0 Then
                    LeftScopePixel = CLng(.ValueToPixelPosition(SpectrumData.LowScopeFrequency))
                    RightScopePixel = CLng(.ValueToPixelPosition(SpectrumData.HighScopeFrequency))
                End If
            End With
            If HeardIt.Length <> SpectrumData.Ubound() + 1 Then ReDim Preserve HeardIt(Math.Max(1, SpectrumData.Ubound() + 1))
            max_signal_spread = TuningTolerance()
            If ShowSignalsCheckBox.Checked Then
                PlotRedDotSeries()
                If sigs IsNot Nothing Then PlotSignalArray()
            Else
                PlotNonRedDotSeries()
            End If
            If ShowSpotsCheckBox.Checked AndAlso Spots IsNot Nothing Then PlotSpots(Spots)
            PlotRxAndTxFrequencies()
            NoiseFloorLabel.Text = Format(SpectrumData.DynamicNoiseFloor * SpectrumData.ScalingFactor, "0.0") & " dB"
            SpectrumBandwidthWarning.Visible = SpectrumData.Bandwidth() > 1000
            If SelfSpotSignals.Checked Then AddSignalSpots()
            LastDisplayTime = AlleRelCommon.TimeGetTime()
            ' The chart stays hidden (as the designer leaves it) until there is a frame to show.
            Spectrum.Visible = True
            Spectrum.Invalidate()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the waterfall on by one line (down, or right in the bar layout) and draws the newest
    ''' levels in the contrast colours; a retuned display first scrolls sideways.
    ''' </summary>
    Private Sub DrawWaterfallLine()
        Try
            If SpectrumData Is Nothing OrElse tobm Is Nothing OrElse Not ShowWaterfallMenuItem.Checked Then Exit Sub
            If SpectrumData.SpectrumPixels < 2 OrElse WindowState = FormWindowState.Minimized Then Exit Sub
            If frbm.Width <> Math.Max(1, Waterfall.Width) OrElse frbm.Height <> Math.Max(1, Waterfall.Height) Then ClearBitmaps()
            If CheckForFreqChange() Then Array.Copy(frbm.Bits, tobm.Bits, tobm.Bits.Length)
            Dim w As Integer = tobm.Width, h As Integer = tobm.Height
            Dim bits As Integer() = tobm.Bits
            Dim lineLength As Integer = If(IsBarChart(), h, w)
            Dim line(lineLength - 1) As Integer
            For i As Integer = 0 To lineLength - 1
                Dim p As Point = If(IsBarChart(), New Point(0, i), New Point(i, 0))
                line(i) = WaterfallColorAt(FrequencyAt(p, True))
            Next
            If IsBarChart() Then
                For y As Integer = 0 To h - 1
                    Array.Copy(bits, y * w, bits, y * w + 1, w - 1)
                    bits(y * w) = line(y)
                Next
            Else
                Array.Copy(bits, 0, bits, w, w * (h - 1))
                Array.Copy(line, 0, bits, 0, w)
            End If
            Waterfall.Invalidate()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>The colour of the level at a frequency: contrast plus about 8 steps per dB.</summary>
    Private Function WaterfallColorAt(ByVal freq As Double) As Integer
        Dim background As Integer = Math.Max(0, Math.Min(499, ContrastSlider.Value))
        If freq < SpectrumData.LowScopeFrequency OrElse freq > SpectrumData.HighScopeFrequency Then Return ColorInteger(background)
        Dim bin As Integer = CInt(Math.Max(0, Math.Min(SpectrumData.Ubound(), (freq - SpectrumData.LowScopeFrequency) / SpectrumData.khzPerPixel())))
        If bin >= SpectrumData.SpectrumLevels.Length Then Return ColorInteger(background)
        Dim dB As Double = SpectrumData.SpectrumLevels(bin) * SpectrumData.ScalingFactor
        Return ColorInteger(CInt(Math.Max(0, Math.Min(499, ContrastSlider.Value + dB * 499 / Math.Max(1, ymaximum)))))
    End Function

    ''' <summary>Marks the receive frequency on the waterfall.</summary>
    Private Sub Waterfall_Paint(sender As Object, e As PaintEventArgs) Handles Waterfall.Paint
        If SpectrumData Is Nothing OrElse Radio Is Nothing OrElse Spectrum.ChartAreas.Count = 0 Then Exit Sub
        Dim f As Double = CurrentDisplayFrequency()
        With Spectrum.ChartAreas(0).AxisX
            If f < .Minimum OrElse f > .Maximum Then Exit Sub
            Using pen As New Pen(Color.FromArgb(160, CurrentFreqColor), 1)
                pen.DashPattern = dashValues
                If IsBarChart() Then
                    Dim frac As Double = (f - .Minimum) / (.Maximum - .Minimum)
                    If Not AlleRelCommon.IsReverseUpDown Then frac = 1 - frac
                    Dim y As Single = CSng(frac * (Waterfall.Height - 1))
                    e.Graphics.DrawLine(pen, 0, y, Waterfall.Width, y)
                Else
                    Dim x As Single = CSng(.ValueToPixelPosition(f))
                    e.Graphics.DrawLine(pen, x, 0, x, Waterfall.Height)
                End If
            End Using
        End With
        If WaterfallMouseFrequency > 0 Then
            TextRenderer.DrawText(e.Graphics, Format(WaterfallMouseFrequency, "0.00"), Font, New Point(2, 2), Color.White)
        End If
    End Sub

    ''' <summary>Writes the best CQ frequency the scope found in the chart's corner.</summary>
    Private Sub Spectrum_Paint(sender As Object, e As PaintEventArgs) Handles Spectrum.Paint
        If SpectrumData Is Nothing OrElse Radio Is Nothing Then Exit Sub
        If SpectrumData.StaticCrashPercent > 0 AndAlso StaticSensitivityWarning.Visible Then
            TextRenderer.DrawText(e.Graphics, "Static " & Format(SpectrumData.StaticCrashPercent, "0") & "%", Font, New Point(4, 4), Color.Red)
        End If
    End Sub

#End Region

#Region "Mouse"

    Private Sub Spectrum_MouseMove(sender As Object, e As MouseEventArgs) Handles Spectrum.MouseMove
        ShowFrequencyTip(Spectrum, e.Location, False)
    End Sub

    Private Sub Waterfall_MouseMove(sender As Object, e As MouseEventArgs) Handles Waterfall.MouseMove
        ShowFrequencyTip(Waterfall, e.Location, True)
        Waterfall.Invalidate()
    End Sub

    ''' <summary>Shows the frequency under the mouse and the spot there, if any.</summary>
    Private Sub ShowFrequencyTip(ByVal c As Control, ByVal p As Point, ByVal onWaterfall As Boolean)
        If SpectrumData Is Nothing OrElse PacketManager Is Nothing Then Exit Sub
        WaterfallMouseFrequency = FrequencyAt(p, onWaterfall)
        LastCursorFollowMouseMoveTime = AlleRelCommon.TimeGetTime()
        If WaterfallMouseFrequency <= 0 Then Exit Sub
        Dim tip As String = Format(WaterfallMouseFrequency, "0.00")
        Dim spot As PacketSpot = PacketManager.TryFindBestSpotAtFrequency(WaterfallMouseFrequency, False)
        If spot IsNot Nothing AndAlso Math.Abs(spot.Freq - WaterfallMouseFrequency) <= TuningTolerance() * 2 Then tip &= "  " & spot.CallSign
        If ToolTip1.GetToolTip(c) <> tip Then ToolTip1.SetToolTip(c, tip)
    End Sub

    Private Sub Spectrum_MouseLeave(sender As Object, e As EventArgs) Handles Spectrum.MouseLeave
        WaterfallMouseFrequency = 0
        ToolTip1.SetToolTip(Spectrum, "")
    End Sub

    Private Sub Waterfall_MouseLeave(sender As Object, e As EventArgs) Handles Waterfall.MouseLeave
        WaterfallMouseFrequency = 0
        ToolTip1.SetToolTip(Waterfall, "")
        Waterfall.Invalidate()
    End Sub

    Private Sub Spectrum_MouseUp(sender As Object, e As MouseEventArgs) Handles Spectrum.MouseUp
        If e.Button = MouseButtons.Left Then TuneToPoint(e.Location, False)
    End Sub

    Private Sub Waterfall_MouseUp(sender As Object, e As MouseEventArgs) Handles Waterfall.MouseUp
        If e.Button = MouseButtons.Left Then
            TuneToPoint(e.Location, True)
        ElseIf e.Button = MouseButtons.Right Then
            SpectrumContextStrip.Show(Waterfall, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' A click tunes the associated radio there: to a spot clicked on (selecting it), else to the
    ''' nearest signal when Snap to Signal is on, else to the point itself.
    ''' </summary>
    Private Sub TuneToPoint(ByVal p As Point, ByVal onWaterfall As Boolean)
        Try
            If SpectrumData Is Nothing OrElse Radio Is Nothing Then Exit Sub
            Dim f As Double = FrequencyAt(p, onWaterfall)
            If f <= 0 Then Exit Sub
            LastSpotClicked = ""
            Dim spot As PacketSpot = If(PacketManager Is Nothing, Nothing, PacketManager.TryFindBestSpotAtFrequency(f, False))
            If spot IsNot Nothing AndAlso Math.Abs(spot.Freq - f) <= TuningTolerance() Then
                LastSpotClicked = spot.CallSign
                Station.SelectedSpot = spot
                Station.RaiseSelectSpot(Radio.RadioNr, AlleRelCommon.SpectrumClickMakeActive)
                Exit Sub
            End If
            If IsSnapToSignal Then
                Dim best As Double = 0
                For i As Integer = 0 To SpectrumData.SignalCount - 1
                    Dim s As Double = SpectrumData.IdentifiedSignals(i)
                    If s > 0 AndAlso Math.Abs(s - f) <= TuningTolerance() * 2 AndAlso (best = 0 OrElse Math.Abs(s - f) < Math.Abs(best - f)) Then best = s
                Next
                If best > 0 Then f = best
            End If
            Radio.SetFrequency(Math.Round(f, 2), AlleRelCommon.SpectrumClickMakeActive)
            PriorSampledRadioFrequency = f
            LastRadioFrequencyChangeTime = AlleRelCommon.TimeGetTime()
            If AlleRelCommon.SpectrumClickMakeActive Then SetFocusMainInvoker()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>The wheel tunes the radio in small steps (50 Hz on CW and digital, 500 Hz on phone).</summary>
    Private Sub TuneByWheel(ByVal e As MouseEventArgs)
        If Radio Is Nothing Then Exit Sub
        Dim stepKHz As Double = If(Radio.Mode = "USB" OrElse Radio.Mode = "LSB", 0.5, 0.05)
        Radio.SetFrequency(Math.Round(Radio.Frequency() + Math.Sign(e.Delta) * stepKHz, 2), AlleRelCommon.SpectrumClickMakeActive)
    End Sub

    Private Sub Spectrum_MouseWheel(sender As Object, e As MouseEventArgs) Handles Spectrum.MouseWheel
        TuneByWheel(e)
    End Sub

    Private Sub Waterfall_MouseWheel(sender As Object, e As MouseEventArgs) Handles Waterfall.MouseWheel
        TuneByWheel(e)
    End Sub

    Private Sub SpectrumWindow_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        SetFocusMainInvoker()
    End Sub

    ''' <summary>Typing goes to the entry window.</summary>
    Private Sub SpectrumWindow_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        SetFocusMainInvoker()
    End Sub

#End Region

#Region "Zoom and tuning controls"

    ''' <summary>
    ''' Zoom steps the display's FFT bins per display bin (ZoomIndex, kept per mode); a source the
    ''' program tunes is told at once, and an I/Q dll narrows its span.
    ''' </summary>
    Private Sub Zoom(ByVal zoomingIn As Boolean)
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.ZoomIndex = SpectrumData.ZoomIndex + If(zoomingIn, 1, -1)
        If TypeOf SpectrumData Is ExtIOSpectrumProcessing Then
            SpectrumData.ExtIOZoomFactor = CInt(Math.Max(1, If(zoomingIn, SpectrumData.ExtIOZoomFactor * 2, SpectrumData.ExtIOZoomFactor \ 2)))
        End If
        SpectrumData.SendSpectrumCmd()
        SpectrumData.ZoomingIn = zoomingIn
        SpectrumData.ZoomingOut = Not zoomingIn
        LeftScopePixel = 0
        RightScopePixel = 0
        ToolTip1.SetToolTip(ZoomIn, "Zoom " & SpectrumData.ZoomIndex)
        SetFocusMainInvoker()
    End Sub

    Private Sub ZoomIn_Click(sender As Object, e As EventArgs) Handles ZoomIn.Click
        Zoom(True)
    End Sub

    Private Sub ZoomOut_Click(sender As Object, e As EventArgs) Handles ZoomOut.Click
        Zoom(False)
    End Sub

    Private Sub ZoomIn_MouseWheel(sender As Object, e As MouseEventArgs) Handles ZoomIn.MouseWheel, ZoomOut.MouseWheel
        Zoom(e.Delta > 0)
    End Sub

    ''' <summary>Centres the display (and the mouse) on the radio's frequency.</summary>
    Private Sub CenterButton_Click(sender As Object, e As EventArgs) Handles CenterButton.Click
        TuneSource()
        SetCursorToCenter = True
        LeftScopePixel = 0
        RightScopePixel = 0
        SetCursorToMid()
    End Sub

    ''' <summary>Left click: the best free frequency to call CQ above the radio; right: below.</summary>
    Private Sub CQFreqButton_Click(sender As Object, e As EventArgs) Handles CQFreqButton.Click
        GoToCQFrequency(True)
    End Sub

    Private Sub CQFreqButton_MouseDown(sender As Object, e As MouseEventArgs) Handles CQFreqButton.MouseDown
        If e.Button = MouseButtons.Right Then GoToCQFrequency(False)
    End Sub

    Private Sub GoToCQFrequency(ByVal isLookingUp As Boolean)
        If SpectrumData Is Nothing OrElse Radio Is Nothing Then Exit Sub
        Dim width As Double = If(Radio.Mode = "USB" OrElse Radio.Mode = "LSB", SpectrumData.CQSSBWidth(), If(Radio.IsBandwidthNarrow, 0.25, 0.5))
        Dim f As Double = SpectrumData.CQFrequency(width, isLookingUp)
        If f > 0 Then Radio.SetFrequency(f, True)
        SetFocusMainInvoker()
    End Sub

    ''' <summary>
    ''' Follows the radio: a retuned radio retunes a source the program tunes; the caption and the
    ''' static warning are kept current.
    ''' </summary>
    Private Sub SDRTimer_Tick(sender As Object, e As EventArgs) Handles SDRTimer.Tick
        Try
            If SpectrumData Is Nothing OrElse Radio Is Nothing OrElse IsSpectrumShuttingDown Then Exit Sub
            Dim f As Double = Radio.Frequency()
            If f <> OldRadioFrequency Then
                OldRadioFrequency = f
                LastRadioFrequencyChangeTime = AlleRelCommon.TimeGetTime()
                If Not TypeOf SpectrumData Is Icom7300SpectrumProcessing Then TuneSource()
                Waterfall.Invalidate()
            End If
            ' The first source heard becomes the window's source (IsAutoConfig): tune it to the radio.
            If SpectrumData.IsAutoConfig Then TuneSource()
            If AlleRelCommon.TimeGetTime() - LastUpdate > 1000 Then
                LastUpdate = AlleRelCommon.TimeGetTime()
                SizeChart()
                StoppedLabel.Visible = SpectrumData.GUIIsShowing
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region

#Region "Radio"

    Private Sub Radio_InitializationComplete() Handles Radio.InitializationComplete
        If Not IsHandleCreated Then Exit Sub
        If InvokeRequired Then
            BeginInvoke(Sub() Radio_InitializationComplete())
            Exit Sub
        End If
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.Radio = Radio
        StartK4IfNecessary()
        TuneSource()
        SizeChart()
    End Sub

    Private Sub Radio_ModeChange() Handles Radio.ModeChange
        If SpectrumData IsNot Nothing Then SpectrumData.ModeChange()
    End Sub

    ''' <summary>Scope frames the radio sends over its control port (Icom CI-V).</summary>
    Private Sub Radio_ProcessSpectrum(ByVal SpectrumString As String) Handles Radio.ProcessSpectrum
        If SpectrumData Is Nothing OrElse Not TypeOf SpectrumData Is Icom7300SpectrumProcessing Then Exit Sub
        If IsSpectrumShuttingDown OrElse IgnoreSpectrumData Then Exit Sub
        SpectrumData.ProcessSpectrum("Radio " & Radio.RadioNr, SpectrumString)
    End Sub

    Private Sub Radio_RadioInterrupt() Handles Radio.RadioInterrupt
        If Radio Is Nothing Then Exit Sub
        If Radio.Frequency() <> PriorSampledRadioFrequency Then
            PriorSampledRadioFrequency = Radio.Frequency()
            LastRadioFrequencyChangeTime = AlleRelCommon.TimeGetTime()
        End If
    End Sub

#End Region

#Region "Window"

    Private Sub SpectrumWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        IsSpectrumShuttingDown = True
        SDRTimer.Stop()
        If SpectrumData IsNot Nothing Then SpectrumData.Close()
    End Sub

    Private Sub SpectrumWindow_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            If WindowState = FormWindowState.Minimized Then
                WasMinimized = True
                IgnoreSpectrumData = True
                Exit Sub
            End If
            IgnoreSpectrumData = False
            WasMinimized = False
            If SpectrumData Is Nothing OrElse ResizingInProgress Then Exit Sub
            If IsBarChart() <> WasBar Then
                WasBar = IsBarChart()
                SizeChart()
                SetupSeries()
            End If
            ClearBitmaps()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub Splitter_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles Splitter.SplitterMoved
        If ResizingInProgress OrElse SpectrumData Is Nothing Then Exit Sub
        If IsBarChart() Then
            BarSplitterDistance = Splitter.SplitterDistance
        Else
            ColumnSplitterDistance = Splitter.SplitterDistance
        End If
        SaveSplitter()
        ClearBitmaps()
    End Sub

    Private Sub SizeToggle_Click(sender As Object, e As EventArgs) Handles SizeToggle.Click
        IsHideControls = Not IsHideControls
        SpectrumTab.Visible = Not IsHideControls
        SizeToggle.Text = If(IsHideControls, "<", ">")
        WriteSetting("IsHideControls", IsHideControls)
        SetFocusMainInvoker()
    End Sub

    Private Sub SpectrumTab_DrawItem(sender As Object, e As DrawItemEventArgs) Handles SpectrumTab.DrawItem
        DrawTabCaption(SpectrumTab, e, BackColor, ForeColor)
    End Sub

    Private Sub FontSizer_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer.ValueChanged
        If Not IsLoaded Then Exit Sub
        AppStyles.SetAdjustedFont(Name, CInt(FontSizer.Value))
        Appstyler_FontsChanged()
        SetFocusMainInvoker()
    End Sub

    Private Sub Appstyler_ColorsChanged() Handles Appstyler.ColorsChanged
        If InvokeRequired Then
            BeginInvoke(Sub() Appstyler_ColorsChanged())
            Exit Sub
        End If
        ForeColor = If(HighContrastBackground = 0, Appstyler.GridForeColor, ForeColorFor(If(HighContrastBackground = 1, Color.AliceBlue, Color.Black)))
        Spectrum.ForeColor = ForeColor
        SpectrumTab.DrawMode = TabDrawMode.OwnerDrawFixed
        FontSizer.Visible = IsShowFontSizers
        If SpectrumData IsNot Nothing Then SetupSeries()
        Spectrum.Invalidate()
    End Sub

    Private Sub Appstyler_FontsChanged() Handles Appstyler.FontsChanged
        If InvokeRequired Then
            BeginInvoke(Sub() Appstyler_FontsChanged())
            Exit Sub
        End If
        BaseFont = Appstyler.AdjustedFont(Name, Appstyler.SmallFont)
        If IsLoaded Then FontSizer.Value = Math.Max(FontSizer.Minimum, Math.Min(FontSizer.Maximum, Appstyler.GetFontSizeAdjustment(Name)))
    End Sub

    Private Sub aNIMB_NIMBClosed() Handles aNIMB.NIMBClosed
        SetFocusMainInvoker()
    End Sub

#End Region

#Region "Sliders"

    Private Sub ContrastSlider_MouseEnter(sender As Object, e As EventArgs) Handles ContrastSlider.MouseEnter
        ToolTip1.SetToolTip(ContrastSlider, "Contrast " & ContrastSlider.Value)
    End Sub

    Private Sub ContrastSlider_MouseLeave(sender As Object, e As EventArgs) Handles ContrastSlider.MouseLeave
        SetFocusMainInvoker()
    End Sub

    Private Sub ContrastSlider_MouseUp(sender As Object, e As MouseEventArgs) Handles ContrastSlider.MouseUp
        WriteSetting("Contrast", ContrastSlider.Value)
        ClearBitmaps()
        SetFocusMainInvoker()
    End Sub

    Private Sub StaticSenstivitySlider_ValueChanged(sender As Object, e As EventArgs) Handles StaticSenstivitySlider.ValueChanged
        If SpectrumData IsNot Nothing Then SpectrumData.StaticSensitivity = StaticSenstivitySlider.Value / 100.0F
    End Sub

    Private Sub StaticSenstivitySlider_MouseEnter(sender As Object, e As EventArgs) Handles StaticSenstivitySlider.MouseEnter
        ToolTip1.SetToolTip(StaticSenstivitySlider, "Static crash sensitivity " & StaticSenstivitySlider.Value & "%")
    End Sub

    Private Sub StaticSenstivitySlider_MouseLeave(sender As Object, e As EventArgs) Handles StaticSenstivitySlider.MouseLeave
        SetFocusMainInvoker()
    End Sub

    Private Sub StaticSenstivitySlider_MouseUp(sender As Object, e As MouseEventArgs) Handles StaticSenstivitySlider.MouseUp
        WriteSetting("StaticSensitivity", StaticSenstivitySlider.Value)
        SetFocusMainInvoker()
    End Sub

#End Region

#Region "Source"

    Friend Sub SourceRadio1MenuItem_Click(sender As Object, e As EventArgs) Handles SourceRadio1MenuItem.Click
        ChangeSource("Radio 1")
    End Sub

    Friend Sub SourceRadio2MenuItem_Click(sender As Object, e As EventArgs) Handles SourceRadio2MenuItem.Click
        ChangeSource("Radio 2")
    End Sub

    Private Sub AirspySourceMenuItem_Click(sender As Object, e As EventArgs) Handles AirspySourceMenuItem.Click
        ChangeSource("Airspy HF+")
    End Sub

    Friend Sub IQViaExtIODllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IQViaExtIODllToolStripMenuItem.Click
        ChangeSource("I/Q via ExtIO dll")
    End Sub

    Private Sub IC7610IQViaFTDIDLL_Click(sender As Object, e As EventArgs) Handles IC7610IQViaFTDIDLL.Click
        ChangeSource("IC7610 I/Q via FTDI dll")
    End Sub

    ''' <summary>Gives the window the radio its source now names (radio 1 or 2).</summary>
    Friend Sub AssociatedRadioMenuItem_Click(sender As Object, e As EventArgs)
        If SpectrumData Is Nothing Then Exit Sub
        Radio = Station.RadioFor(SpectrumData.AssociatedRadioNr)
        SpectrumData.Radio = Radio
        Radio1MenuItem.Checked = (SpectrumData.AssociatedRadioNr = 1)
        Radio2MenuItem.Checked = (SpectrumData.AssociatedRadioNr = 2)
        WriteSetting("AssociatedRadioNr", SpectrumData.AssociatedRadioNr)
        SizeChart()
    End Sub

    Private Sub RadioMenuItem_Click(sender As Object, e As EventArgs) Handles Radio1MenuItem.Click, Radio2MenuItem.Click
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.AssociatedRadioNr = If(sender Is Radio1MenuItem, 1, 2)
        AssociatedRadioMenuItem_Click(sender, e)
    End Sub

    ''' <summary>Connects to the spy server at AirspyConnectionAddress (host:port).</summary>
    Private Sub AirspyConnect_Click(sender As Object, e As EventArgs) Handles AirspyConnect.Click
        Try
            Dim parts As String() = AirspyConnectionAddress.Text.Split(":"c)
            Dim port As Integer = If(parts.Length > 1, CInt(Val(parts(1))), 5555)
            SpyDisconnect()
            spy = New SpyClient
            spy.Connect(parts(0), port)
            If SpectrumData IsNot Nothing Then SpectrumData.AirspyServerAddress = AirspyConnectionAddress.Text
            WriteSetting("AirspyConnectionAddress", AirspyConnectionAddress.Text)
            TuneSource()
            SizeChart()
        Catch ex As Exception
            spy = Nothing
            ShowStatus("Spy server connection to " & AirspyConnectionAddress.Text & " failed: " & ex.Message, True, False, 1, False)
        End Try
    End Sub

    Private Sub IFFrequencyTextBox_LostFocus(sender As Object, e As EventArgs) Handles IFFrequencyTextBox.LostFocus
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.IFFrequency = uDecimal(IFFrequencyTextBox.Text)
        IFFrequencyTextBox.Text = SpectrumData.IFFrequency.ToString("F2")
        WriteSetting("IFFrequency", uNum(SpectrumData.IFFrequency))
    End Sub

    Private Sub DLLComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DLLComboBox.SelectedIndexChanged
        If Not IsLoaded OrElse SpectrumData Is Nothing Then Exit Sub
        WriteSetting("SelectedDLL", DLLComboBox.Text)
        SpectrumData.DLLFileName = DLLComboBox.Text
        SizeChart()
    End Sub

    ''' <summary>Both bin boxes: the bins the settings select at load reach the source too; a change by hand is also saved and sent.</summary>
    Private Sub DisplayBinsComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DisplayBinsComboBox.SelectedIndexChanged
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.NewDisplayBins = CInt(Val(DisplayBinsComboBox.Text))
        If Not IsLoaded Then Exit Sub
        WriteSetting("DisplayBins", DisplayBinsComboBox.Text)
        SpectrumData.SendSpectrumCmd()
    End Sub

    Private Sub FrequencyBinsComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FrequencyBinsComboBox.SelectedIndexChanged
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.FrequencyBins = CInt(Val(FrequencyBinsComboBox.Text))
        If Not IsLoaded Then Exit Sub
        WriteSetting("FrequencyBins", FrequencyBinsComboBox.Text)
        SpectrumData.SendSpectrumCmd()
    End Sub

    Private Sub ReverseIQCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ReverseIQCheckBox.CheckedChanged
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.IsIQReversed = ReverseIQCheckBox.Checked
        If IsLoaded Then WriteSetting("ReverseIQ", ReverseIQCheckBox.Checked)
    End Sub

    Private Sub ShowHideGUIButton_Click(sender As Object, e As EventArgs) Handles ShowHideGUIButton.Click
        If SpectrumData IsNot Nothing Then SpectrumData.ShowHideGUI()
    End Sub

    Private Sub UseSDRServerCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles UseSDRServerCheckbox.CheckedChanged
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.UseSDRServer = UseSDRServerCheckbox.Checked
        EnableDisableIQAndServerControls()
        If IsLoaded Then WriteSetting("UseSDRServer", UseSDRServerCheckbox.Checked)
    End Sub

    ''' <summary>Ticking the box by hand starts the SDR server for this window.</summary>
    Private Sub UseSDRServerCheckbox_Click(sender As Object, e As EventArgs) Handles UseSDRServerCheckbox.Click
        If SpectrumData IsNot Nothing AndAlso UseSDRServerCheckbox.Checked AndAlso Not SpectrumData.IsSDRServerRunning() Then
            StartSDRServerInBackground(True)
        End If
    End Sub

    Private Sub SDRServerConnect_Click(sender As Object, e As EventArgs) Handles SDRServerConnect.Click
        If SpectrumData Is Nothing Then Exit Sub
        SpectrumData.SDRServerConnectionAddress = SDRServerConnectionAddress.Text
        UseSDRServerCheckbox.Checked = True
        StartSDRServerInBackground(True)
        TuneSource()
    End Sub

    Private Sub SDRServerConnectionAddress_TextChanged(sender As Object, e As EventArgs) Handles SDRServerConnectionAddress.TextChanged
        If Not IsLoaded OrElse SpectrumData Is Nothing Then Exit Sub
        SpectrumData.SDRServerConnectionAddress = SDRServerConnectionAddress.Text
        WriteSetting("SDRServerConnectionAddress", SDRServerConnectionAddress.Text)
    End Sub

    Private Sub StartDLL_TextChanged(sender As Object, e As EventArgs) Handles StartDLL.TextChanged
        If Not IsLoaded OrElse SpectrumData Is Nothing Then Exit Sub
        SpectrumData.StartDLLFileName = StartDLL.Text
        WriteSetting("StartDLLFileName", StartDLL.Text)
    End Sub

#End Region

#Region "Menu options"

    Private Sub SettingsMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsMenuItem.Click
        If IsSettingsDialogOpen OrElse SpectrumData Is Nothing Then Exit Sub
        IsSettingsDialogOpen = True
        Try
            Dim before As String = SpectrumData.SourceCategory
            Using dlg As New SpectrumDialog With {.SpectrumData = SpectrumData, .CallingSpectrumWindow = Me}
                dlg.ShowDialog(Me)
            End Using
            If SpectrumData IsNot Nothing Then
                If SpectrumData.SourceCategory <> before AndAlso NewSpectrumProcessing(SpectrumData.SourceCategory).GetType() IsNot SpectrumData.GetType() Then
                    ChangeSource(SpectrumData.SourceCategory)
                Else
                    WriteSettingsPrim()
                    SizeChart()
                    SetupSeries()
                End If
            End If
        Finally
            IsSettingsDialogOpen = False
        End Try
    End Sub

    Private Sub AlternateSignalDetectorMenuItem_Click(sender As Object, e As EventArgs) Handles AlternateSignalDetectorMenuItem.Click
        SpectrumData.UseAlternateSignaDetection = AlternateSignalDetectorMenuItem.Checked
        WriteSetting("UseAlternateSignalDetector", AlternateSignalDetectorMenuItem.Checked)
        SetFocusMainInvoker()
    End Sub

    Private Sub UseAlternateSSBSignalDetectorMenuItem_Click(sender As Object, e As EventArgs) Handles UseAlternateSSBSignalDetectorMenuItem.Click
        SpectrumData.UseAlternateSSBSignalDetection = UseAlternateSSBSignalDetectorMenuItem.Checked
        WriteSetting("UseAlternateSSBSignalDetector", UseAlternateSSBSignalDetectorMenuItem.Checked)
        SetFocusMainInvoker()
    End Sub

    Private Sub RoundSSBSigsToNearest05KHzMenuItem_Click(sender As Object, e As EventArgs) Handles RoundSSBSigsToNearest05KHzMenuItem.Click
        SpectrumData.RoundSigsToNearest05kHz = RoundSSBSigsToNearest05KHzMenuItem.Checked
        SetFocusMainInvoker()
    End Sub

    ''' <summary>Centre, fixed with scrolling and fixed are the three ways the display follows the radio.</summary>
    Private Sub ScrollingMode_Click(sender As Object, e As EventArgs) Handles CenterModeMenuItem.Click, FixedModeScrollingMenuItem.Click, FixedModeMenuItem.Click
        CenterModeMenuItem.Checked = (sender Is CenterModeMenuItem)
        FixedModeScrollingMenuItem.Checked = (sender Is FixedModeScrollingMenuItem)
        FixedModeMenuItem.Checked = (sender Is FixedModeMenuItem)
        FixedFreqMenuItem.Enabled = FixedModeMenuItem.Checked
        SpectrumData.IsFixedModeSpectrumDisplay = Not CenterModeMenuItem.Checked
        WriteSetting("AirspyCenterMode", CenterModeMenuItem.Checked)
        WriteSetting("AirspyScrollingMode", FixedModeScrollingMenuItem.Checked)
        WriteSetting("AirspyFixedMode", FixedModeMenuItem.Checked)
        TuneSource()
        SetFocusMainInvoker()
    End Sub

    ''' <summary>In fixed mode the display stays where the radio is now.</summary>
    Private Sub FixedFreqMenuItem_Click(sender As Object, e As EventArgs) Handles FixedFreqMenuItem.Click
        TuneSource()
        SetFocusMainInvoker()
    End Sub

    Private Sub ShowInstantaneousMenuItem_Click(sender As Object, e As EventArgs) Handles ShowInstantaneousMenuItem.Click
        ShowInstantaneousMenuItem.Checked = Not ShowInstantaneousMenuItem.Checked
        WriteSetting("IsShowInstantaneousSignals", ShowInstantaneousMenuItem.Checked)
        SetFocusMainInvoker()
    End Sub

    Private Sub ShowNoiseFloorAsLine_Click(sender As Object, e As EventArgs) Handles ShowNoiseFloorAsLine.Click
        ShowNoiseFloorAsLine.Checked = Not ShowNoiseFloorAsLine.Checked
        WriteSetting("IsLineNoiseFloor", ShowNoiseFloorAsLine.Checked)
        SetupSeries()
        SetFocusMainInvoker()
    End Sub

    Private Sub ShowWaterfallMenuItem_Click(sender As Object, e As EventArgs) Handles ShowWaterfallMenuItem.Click
        Splitter.Panel2Collapsed = Not ShowWaterfallMenuItem.Checked
        WriteSetting("IsWaterfallShown", ShowWaterfallMenuItem.Checked)
        ClearBitmaps()
        SetFocusMainInvoker()
    End Sub

    Private Sub ToolStripMenuSetFocus_Click(sender As Object, e As EventArgs) Handles ToolStripMenuSetFocus.Click
        AlleRelCommon.SpectrumClickMakeActive = Not AlleRelCommon.SpectrumClickMakeActive
        ToolStripMenuSetFocus.Checked = AlleRelCommon.SpectrumClickMakeActive
        WriteSetting("IsSpectrumClickMakeActive", AlleRelCommon.SpectrumClickMakeActive)
    End Sub

#End Region

End Class
End Namespace
