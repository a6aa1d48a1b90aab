' Draws the spectrum chart's overlays and spot labels, and handles the window's checkboxes and
' menu items. PlotRxAndTxFrequencies rebuilds the X-axis strip lines on each call and adds marker
' points: out-of-band shading, a passband band around the receive frequency, a second-radio point
' and a transmit marker. PlotSpots asks PacketManager for spots in the visible range and filters
' them by the WhichSpots mode and, optionally, by whether a signal was heard nearby. It then adds
' labeled points, staggering the labels so neighbours do not overlap. Most handlers end with
' SetFocusMainInvoker, which hands keyboard focus back to the station's focus window.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting

Namespace AlleRel.Net
Partial Public Class SpectrumWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Called on each redraw, so the strip lines are rebuilt from scratch. The CurrFreq, "2nd
    ''' Radio" and "Tx Frequency" series only receive new points here.
    ''' </summary>
    Public Sub PlotRxAndTxFrequencies()
        With Spectrum
            ' Every band, rx and tx strip is re-added to the X axis on each call, so the strips are
            ' cleared first. Without clearing they would pile up.
            .ChartAreas(0).AxisY.StripLines.Clear()
            .ChartAreas(0).AxisX.StripLines.Clear()

            Dim rxfrequency As Double = CurrentDisplayFrequency()
            If IsShowSignals AndAlso rxfrequency <> 0 Then
                ' Two points at the top of the Y axis mark the upper and lower passband edges in
                ' the CurrFreq series.
                CurrFreq.Points.AddXY(rxfrequency + BandwidthSpacingAbove(), .ChartAreas(0).AxisY.Maximum)
                CurrFreq.Points.AddXY(rxfrequency - BandwidthSpacingBelow(), .ChartAreas(0).AxisY.Maximum)
                Dim InnerLeft As Double = .ChartAreas(0).AxisX.Minimum
                Dim InnerRight As Double = .ChartAreas(0).AxisX.Maximum

                ' The band is looked up from the right edge of the view first, and a result of 0
                ' makes it retry from the left edge. The band's top is then derived from the
                ' bottom that was found.
                Dim LowOverflow As Double = AlleRelCommon.BandBottom(InnerRight, "")
                If LowOverflow = 0 Then
                    LowOverflow = AlleRelCommon.BandBottom(InnerLeft, "")
                End If

                Dim temp As Double = LowOverflow
                Dim HighOverflow As Double = AlleRelCommon.BandTop(LowOverflow, "")

                ' Example: with a view of 13990–14400 and a band of 14000–14350, the first strip
                ' starts at 13990 and is 10 wide, and the second starts at 14350 and is 50 wide. A
                ' view fully inside the band gets neither strip.
                If HighOverflow <> 1.0E+20 Then
                    If temp > InnerLeft Then
                        Dim sl As New StripLine
                        sl.StripWidth = temp - InnerLeft
                        sl.IntervalOffset = InnerLeft
                        ' The red fade runs across the frequency axis direction chosen by the
                        ' layout. In bar charts it fades left-right from red to the background,
                        ' and otherwise top-bottom from the background to red.
                        If IsBarChart() Then
                            sl.BackGradientStyle = GradientStyle.LeftRight
                            sl.BackColor = Color.FromArgb(156, Color.Red)
                            sl.BackSecondaryColor = BackColor
                        Else
                            sl.BackGradientStyle = GradientStyle.TopBottom
                            sl.BackColor = BackColor
                            sl.BackSecondaryColor = Color.FromArgb(156, Color.Red)
                        End If
                        .ChartAreas(0).AxisX.StripLines.Add(sl)
                    End If

                    If HighOverflow < InnerRight Then
                        Dim sl As New StripLine
                        sl.StripWidth = InnerRight - HighOverflow
                        sl.IntervalOffset = HighOverflow
                        If IsBarChart() Then
                            sl.BackGradientStyle = GradientStyle.LeftRight
                            sl.BackColor = Color.FromArgb(156, Color.Red)
                            sl.BackSecondaryColor = BackColor
                        Else
                            sl.BackGradientStyle = GradientStyle.TopBottom
                            sl.BackColor = BackColor
                            sl.BackSecondaryColor = Color.FromArgb(156, Color.Red)
                        End If

                        .ChartAreas(0).AxisX.StripLines.Add(sl)
                    End If
                Else 'all of the displayed spectrum space is out of band
                    Dim sl As New StripLine
                    sl.StripWidth = InnerRight - InnerLeft
                    sl.IntervalOffset = InnerLeft
                    If IsBarChart() Then
                        sl.BackGradientStyle = GradientStyle.LeftRight
                        sl.BackColor = Color.FromArgb(156, Color.Red)
                        sl.BackSecondaryColor = BackColor
                    Else
                        sl.BackGradientStyle = GradientStyle.TopBottom
                        sl.BackColor = BackColor
                        sl.BackSecondaryColor = Color.FromArgb(156, Color.Red)
                    End If
                    .ChartAreas(0).AxisX.StripLines.Add(sl)
                End If

                ' The passband strip starts at rx − below and is above + below wide, so it matches
                ' the two CurrFreq edge points added earlier.
                Dim sh As New StripLine
                sh.StripWidth = BandwidthSpacingAbove() + BandwidthSpacingBelow()
                sh.IntervalOffset = rxfrequency - BandwidthSpacingBelow()
                ' A lighter alpha (32) is used on light backgrounds and a stronger one (64) on
                ' dark backgrounds so the band stays visible on either.
                If AlleRelCommon.Islightcolor(BackColor) Then
                    sh.BackColor = Color.FromArgb(32, CurrentFreqColor)
                Else
                    sh.BackColor = Color.FromArgb(64, CurrentFreqColor)
                End If

                If IsBarChart() Then
                    .ChartAreas(0).AxisX.StripLines.Add(sh)
                Else
                    .ChartAreas(0).AxisX.StripLines.Add(sh)
                End If

                ' These properties are set after the strip is added, and they still apply because
                ' the collection holds the same StripLine object. HighContrastBackground value 2
                ' leaves the fill solid.
                If HighContrastBackground <> 2 Then
                    sh.BackSecondaryColor = BackColor
                    sh.BackGradientStyle = GradientStyle.TopBottom
                End If
            Else
                CurrFreq.Points.AddXY(rxfrequency, .ChartAreas(0).AxisY.Maximum)
            End If

            ' The second-radio marker appears only when neither SO1V nor SO2R is active, and only
            ' if VFO B differs from VFO A.
            If IsSO1V = False And IsSO2R = False Then
                If Radio.VFOAFrequency <> Radio.VFOBFrequency Then
                    Spectrum.Series("2nd Radio").Points.AddXY(Radio.VFOBFrequency, .ChartAreas(0).AxisY.Maximum)
                End If
            End If

            ' The transmit marker is drawn only when the transmit frequency differs from the
            ' receive frequency.
            If Radio.TXFreq <> Radio.Frequency Then
                AddSeries("Tx Frequency", "Tx Freq", Color.FromArgb(156, Color.Red))
                ' Inside the scope's range the transmit frequency gets edge points and a tinted
                ' passband strip like the receive one. Outside it, only a single point at Y = 50
                ' is added.
                If Radio.TXFreq >= SpectrumData.LowScopeFrequency And Radio.TXFreq <= SpectrumData.HighScopeFrequency Then
                    If IsShowSignals Then
                        Dim sh As New StripLine
                        Spectrum.Series("Tx Frequency").Points.AddXY(Radio.TXFreq + BandwidthSpacingAbove(), .ChartAreas(0).AxisY.Maximum)
                        Spectrum.Series("Tx Frequency").Points.AddXY(Radio.TXFreq - BandwidthSpacingBelow(), .ChartAreas(0).AxisY.Maximum)
                        sh.StripWidth = BandwidthSpacingAbove() + BandwidthSpacingBelow()
                        sh.IntervalOffset = Radio.TXFreq - BandwidthSpacingBelow()
                        ' The strip takes its tint from the series colour set by AddSeries, at
                        ' alpha 32 or 64 depending on the background.
                        If AlleRelCommon.Islightcolor(BackColor) Then
                            sh.BackColor = Color.FromArgb(32, Spectrum.Series("Tx Frequency").Color)
                        Else
                            sh.BackColor = Color.FromArgb(64, Spectrum.Series("Tx Frequency").Color)
                        End If

                        If IsBarChart() Then
                            .ChartAreas(0).AxisX.StripLines.Add(sh)
                        Else
                            .ChartAreas(0).AxisX.StripLines.Add(sh)
                        End If

                        If HighContrastBackground <> 2 Then
                            sh.BackSecondaryColor = BackColor
                            sh.BackGradientStyle = GradientStyle.TopBottom
                        End If
                    End If
                Else
                    Spectrum.Series("Tx Frequency").Points.AddXY(Radio.TXFreq, 50)
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Moves the mouse pointer onto the current radio frequency, halfway across the waterfall's
    ''' other dimension.
    ''' </summary>
    Public Sub SetCursorToMid()
        ' Pending window messages are processed before the pixel position is read, so the layout
        ' the conversion depends on is current.
        Application.DoEvents()
        CW.sSleep(300)
        Application.DoEvents()

        Dim controlmiddle As Point
        ' In bar charts the frequency axis runs vertically, so the frequency's pixel becomes the Y
        ' coordinate and X is the waterfall's horizontal middle. Otherwise the pixel becomes X.
        If IsBarChart() Then
            Dim y As Integer = CInt(Spectrum.ChartAreas(0).AxisX.ValueToPixelPosition(SpectrumData.Radio.Frequency))
            controlmiddle = New Point(CInt(Waterfall.Width / 2), y)
        Else
            Dim x As Integer = CInt(Spectrum.ChartAreas(0).AxisX.ValueToPixelPosition(SpectrumData.Radio.Frequency))
            controlmiddle = New Point(x, CInt(Waterfall.Height / 2))
        End If

        ' The point is in waterfall client coordinates and has to be converted to screen
        ' coordinates before it can be assigned to Cursor.Position.
        Dim screenmiddle As Point = Waterfall.PointToScreen(controlmiddle)
        System.Windows.Forms.Cursor.Position = screenmiddle
    End Sub

    ''' <summary>
    ''' Labels are set through Points(j), with j counting from zero over plotted spots only. The
    ''' series must therefore arrive empty for each label to land on the point just added.
    ''' </summary>
    Private Sub PlotSpots(Spots As Series)
        Dim j As Integer = 0
        Dim LabelVerticalOffset As Integer = 0
        Dim LastBottomFreq As Double = SpectrumData.LowScopeFrequency
        Dim spotlabelwasdisplayed As Boolean = False

        ' InnerPlotPosition is a percentage of the chart, so it is scaled to pixels with a floor
        ' of 50. Example: 40% of an 800-pixel chart gives 320.
        Dim LabelInnerPlotWidth As Single = System.Math.Max(50, Spectrum.ChartAreas(0).InnerPlotPosition.Width * Spectrum.Width / 100.0F)
        Dim LabelInnerPlotHeight As Single = System.Math.Max(50, Spectrum.ChartAreas(0).InnerPlotPosition.Height * Spectrum.Height / 100.0F)
        ' These Static locals keep their values between calls and record when the radio frequency
        ' last changed, for the zoom behaviour below.
        Static LastRadioFrequency As Double = 0
        Static LastChangeTime As Long = AlleRelCommon.TimeGetTime
        Try
            If IsBarChart Then
                LabelVerticalOffset = CInt(LabelInnerPlotWidth)
            End If

            ' The label stacking state is reset on every call, even when the method exits early.
            LastRightmostFreq = 0

            If SpectrumData.WhichSpots = "None" Then
                Exit Sub
            End If

            Dim MinFreq As Double = Spectrum.ChartAreas(0).AxisX.Minimum
            Dim MaxFreq As Double = Spectrum.ChartAreas(0).AxisX.Maximum

            ' A view narrower than 2 axis units is treated as too small to place spots.
            If Math.Abs(MinFreq - MaxFreq) < 2 Then
                Exit Sub
            End If

            If LastRadioFrequency <> Radio.Frequency Then
                LastChangeTime = AlleRelCommon.TimeGetTime
            End If

            LastRadioFrequency = Radio.Frequency
            ' Zoom mode applies only for 3000 TimeGetTime units after a frequency change, and only
            ' when more than one spot lies within ±1 of the radio frequency. In that case the
            ' query range narrows to that ±1 window.
            If ZoomSpotsMenuItem.Checked AndAlso AlleRelCommon.TimeGetTime - LastChangeTime < 3000 AndAlso PacketManager.GetAllSpotsForFrequencyRange(Radio.Frequency - 1, Radio.Frequency + 1, Nothing).Count > 1 Then
                MinFreq = Radio.Frequency - 1
                MaxFreq = Radio.Frequency + 1
            End If
            For Each spot As PacketSpot In PacketManager.GetAllSpotsForFrequencyRange(MinFreq, MaxFreq, Nothing)
                Dim plotthespot As Boolean = False
                ' Convert spot frequency to plotted frequency and determine if it is within range
                Dim SpotIndex As Integer = CInt(System.Math.Max(0, System.Math.Min(SpectrumData.Ubound, (spot.Freq - SpectrumData.LowScopeFrequency) / SpectrumData.khzPerPixel)))
                plotthespot = False
                SpotIndex = CInt(System.Math.Max(0, System.Math.Min(SpectrumData.Ubound, (spot.Freq - SpectrumData.LowScopeFrequency) / SpectrumData.khzPerPixel)))

                ' In heard-only mode a spot must first have a signal heard near its bin. The
                ' SpotIndex < Ubound check excludes spots clamped onto the top bin. Any unknown
                ' WhichSpots value leaves plotthespot False.
                If ShowOnlyHeard.Checked AndAlso SpotIndex < SpectrumData.Ubound AndAlso SpotIndex >= 0 AndAlso HeardItNearHere(SpotIndex) Then
                    Select Case SpectrumData.WhichSpots
                        Case "None"
                            plotthespot = False
                        Case "All"
                            plotthespot = True
                        Case "Mults"
                            plotthespot = spot.IsMult
                        Case "Mults+Qs"
                            plotthespot = Not spot.IsDupe AndAlso spot.IsWorkable
                        Case Else
                    End Select
                End If

                If ShowOnlyHeard.Checked = False Then
                    Select Case SpectrumData.WhichSpots
                        Case "None"
                            plotthespot = False
                        Case "All"
                            plotthespot = True
                        Case "Mults"
                            plotthespot = spot.IsMult
                        Case "Mults+Qs"
                            plotthespot = Not spot.IsDupe AndAlso spot.IsWorkable
                        Case Else
                    End Select
                End If

                Dim spotlabeloffset As Double = 0
                Spots.Font = BaseFont

                If plotthespot Then
                    ' The measured label size includes a leading space so the stacking math allows
                    ' for the gap before the callsign.
                    Dim labelsize As Size = TextRenderer.MeasureText(" " + spot.CallSign, Spots.Font)
                    Dim InnerPlotPixelsPerHz As Double = 0
                    If IsBarChart() Then 'vertical (bar) display
                        ' This is the number of pixels per frequency unit along the vertical axis,
                        ' used to convert the label height into a frequency distance.
                        InnerPlotPixelsPerHz = (Spectrum.ChartAreas(0).InnerPlotPosition.Height * Spectrum.Height / 100.0F) / (Spectrum.ChartAreas(0).AxisX.Maximum - Spectrum.ChartAreas(0).AxisX.Minimum)
                        'Calculating a pixel offset to back up the point by the size of the label
                        If spot.Freq > LastRightmostFreq + (labelsize.Height + 1) / InnerPlotPixelsPerHz Then
                            ' A spot clear of the previous group restarts its label at the full
                            ' inner width, the rightmost position.
                            LabelVerticalOffset = CInt(LabelInnerPlotWidth)
                            LastRightmostFreq = spot.Freq
                        End If
                        ' The remaining offset becomes a Y value of at most 50. Example: a width
                        ' of 300 and an offset of 300 give 50. After an 80-pixel label the offset
                        ' is 220, so a crowded next spot gets about 36.7.
                        spotlabeloffset = System.Math.Min(50, 50.0 * LabelVerticalOffset / LabelInnerPlotWidth)
                        ' Each crowded label consumes its own width, so the next one moves further
                        ' left, stopping at 0.
                        LabelVerticalOffset = System.Math.Max(LabelVerticalOffset - labelsize.Width, 0)

                        LastBottomFreq = spot.Freq
                    Else ' horizontal (default) display
                        ' A fixed seven-M width is used so horizontal spacing does not depend on
                        ' each callsign's length.
                        labelsize = TextRenderer.MeasureText("MMMMMMM", Spots.Font)
                        InnerPlotPixelsPerHz = (Spectrum.ChartAreas(0).InnerPlotPosition.Width * Spectrum.Width / 100.0F) / (Spectrum.ChartAreas(0).AxisX.Maximum - Spectrum.ChartAreas(0).AxisX.Minimum)
                        ' The current stacking offset is used for this spot and then advanced by
                        ' one label height for the next.
                        spotlabeloffset = LabelVerticalOffset
                        'vertical offset of a spot label on wrap-around is an experimentally determined fudge factor
                        LabelVerticalOffset = CInt(LabelVerticalOffset + 50.0F * ((labelsize.Height - 1) / LabelInnerPlotHeight))
                        ' A spot far enough in pixels from the last spot placed at offset 0 starts
                        ' a new stack at offset 0.
                        If (spot.Freq - LastBottomFreq) * InnerPlotPixelsPerHz > labelsize.Width + 10 Then ' + 10 for good measure
                            LabelVerticalOffset = 0
                        End If

                        ' Stacks are capped at half of ymaximum and then wrap back to the top row.
                        If LabelVerticalOffset > 0.5 * ymaximum Then LabelVerticalOffset = 0

                        ' A spot placed at offset 0 becomes the reference for measuring the next
                        ' spot's gap.
                        If LabelVerticalOffset = 0 Then LastBottomFreq = spot.Freq
                    End If

                    If IsBarChart() Then
                        Spots.Points.AddXY(spot.Freq, spotlabeloffset)
                    Else
                        ' Labels hang down from 90% of ymaximum, so each stacked offset moves a
                        ' label lower.
                        Spots.Points.AddXY(spot.Freq, 0.9 * ymaximum - spotlabeloffset)
                    End If

                    Spots.Points(j).Label = spot.CallSign
                    If spot.SpottedByPreferredSpotter Then
                        Spots.Points(j).LabelBackColor = Appstyler.HighlightColor
                    End If
                    Spots.Points(j).LabelForeColor = CallColor(spot)

                    ' Spots within 1 of the radio frequency or the waterfall mouse frequency get a
                    ' bordered label, and a larger font in zoom mode.
                    If IsNear(spot.Freq, Radio.Frequency, 1) Or IsNear(spot.Freq, WaterfallMouseFrequency, 1) Then
                        If ZoomSpotsMenuItem.Checked Then
                            Spots.Points(j).LabelBorderWidth = 4
                        Else
                            Spots.Points(j).LabelBorderWidth = 1
                        End If
                        ' For spots from a preferred spotter the border contrasts with the window
                        ' background. Other spots use a semi-transparent version of the label
                        ' colour.
                        If spot.SpottedByPreferredSpotter Then
                            Spots.Points(j).LabelBorderColor = AlleRelCommon.ForeColorFor(BackColor)
                        Else
                            Spots.Points(j).LabelBorderColor = Color.FromArgb(192, Spots.Points(j).LabelForeColor)
                        End If
                        If ZoomSpotsMenuItem.Checked AndAlso Not IsBarChart() Then Spots.Points(j).Font = New System.Drawing.Font(Spots.Points(j).Font.FontFamily, 20)
                        Spots.Points(j).LabelBorderDashStyle = ChartDashStyle.Solid
                        If ZoomSpotsMenuItem.Checked Then
                            Spots.Points(j).LabelBorderWidth = 4
                        Else
                            Spots.Points(j).LabelBorderWidth = 2
                        End If
                    End If

                    ' j advances only when a point was added, keeping it aligned with the series
                    ' indices.
                    j += 1
                End If
            Next
        Catch ex As Exception
            ' An exception ends the loop, but points already added stay in the series.
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    ' Return true if a signal has been heard at one of the bins of the current tuning tolerance width.
    Private Function HeardItNearHere(index As Integer) As Boolean
        ' The bins checked extend on each side by the tuning tolerance in bins, rounded up.
        ' Example: a tolerance of 0.1 at 0.05 per pixel gives 2, so bins index−2 to index+2 are
        ' checked.
        Dim binsaroundme As Double = Math.Ceiling(TuningTolerance() / kHzPerPixel())
        For i As Integer = CInt(index - binsaroundme) To CInt(index + binsaroundme)
            ' Indices outside HeardIt are skipped, and the first bin with a positive count ends
            ' the search.
            If i >= 0 AndAlso i <= HeardIt.Count - 1 AndAlso HeardIt(i) > 0 Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Each of these handlers only returns keyboard focus to the focus window.
    ''' </summary>
    Private Sub ShowSpotsCheckbox_CheckedChanged(sender As Object, e As EventArgs)
        SetFocusMainInvoker()
    End Sub
    Private Sub SnapToSignal_CheckedChanged(sender As Object, e As EventArgs)
        SetFocusMainInvoker()
    End Sub
    Private Sub SpectrumControlsTLP_Scroll(sender As Object, e As ScrollEventArgs) Handles SpectrumControlsTLP.Scroll
        SetFocusMainInvoker()
    End Sub
    Private Sub ToggleBackgroundColorMenuItem_Click(sender As Object, e As EventArgs) Handles ToggleBackgroundColorMenuItem.Click
        Try
            ' The setting cycles 0 → 1 → 2 → 0. Colours are then reapplied, and value 2 stops the
            ' passband strips from getting a gradient.
            HighContrastBackground += 1
            If HighContrastBackground > 2 Then HighContrastBackground = 0

            Appstyler_ColorsChanged()
            SetFocusMainInvoker()
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SetFocusMainInvoker()
        ' The invoke is made only when the focus window can process invoke calls, which avoids
        ' calling into a window that is not ready.
        If IsReadyToProcessInvokeCalls(AlleRelCommon.Station.FocusWindow) Then
            GenericInvoker(AlleRelCommon.Station.FocusWindow, "GrabJustFocus")
        End If
    End Sub
    Private Sub NoiseFloorLabel_Click(sender As Object, e As EventArgs) Handles NoiseFloorLabel.Click
        SetFocusMainInvoker()
    End Sub

    Private Sub SpectrumWindow_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        ' This flag stays True for the whole drag and is cleared in ResizeEnd.
        ResizingInProgress = True
    End Sub
    Public Sub SetMinimized()
        Me.WindowState = FormWindowState.Minimized

    End Sub
    Private Sub SpectrumWindow_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' After a resize ends, controls are re-enabled, the form is made visible and radio
        ' initialization is rerun before focus goes back to the focus window.
        EnableDisableIQAndServerControls()
        Me.Visible = True
        ResizingInProgress = False
        Radio_InitializationComplete()
        SetFocusMainInvoker()
    End Sub
    Private Sub SpectumSourceMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles SpectumSourceMenuItem.DropDownOpening
        ' Each source item is enabled only when RadioCodes reports a spectrum scope for that radio
        ' number. Radio 2 also requires SO2R.
        SourceRadio1MenuItem.Enabled = RadioCodes.IsIcomSpectrumScopeRadio(1)
        SourceRadio2MenuItem.Enabled = RadioCodes.IsIcomSpectrumScopeRadio(2) AndAlso IsSO2R
    End Sub
    Private Sub AntiSmearMenuItem_Click(sender As Object, e As EventArgs) Handles AntiSmearMenuItem.Click
        ' The menu item's check is flipped here and copied into SpectrumData so the scope data
        ' uses the new anti-smear setting.
        AntiSmearMenuItem.Checked = Not AntiSmearMenuItem.Checked
        SpectrumData.IsAntiSmear = AntiSmearMenuItem.Checked
        SetFocusMainInvoker()
    End Sub
    Private Sub ShowOnlyUnknownSignals_CheckedChanged(sender As Object, e As EventArgs) Handles ShowOnlyUnknownSignals.CheckedChanged
        ' Setting another checkbox's Checked raises its own handler. Unchecking non-dupe sets
        ' unknown-only to True, which is already set, so no further event fires.
        If ShowOnlyUnknownSignals.Checked Then
            ShowDupeSignals.Checked = False
            ShowNonDupeSignals.Checked = False
        Else
            ShowNonDupeSignals.Checked = True
        End If
        SetFocusMainInvoker()
    End Sub
    Private Sub ShowDupeSignals_CheckedChanged(sender As Object, e As EventArgs) Handles ShowDupeSignals.CheckedChanged
        If ShowDupeSignals.Checked Then ShowOnlyUnknownSignals.Checked = False
        SetFocusMainInvoker()
    End Sub

    Private Sub ShowNonDupeSignals_CheckedChanged(sender As Object, e As EventArgs) Handles ShowNonDupeSignals.CheckedChanged
        ' Unknown-only is always the opposite of non-dupe, so one of the two is always shown.
        If ShowNonDupeSignals.Checked Then
            ShowOnlyUnknownSignals.Checked = False
        Else
            ShowOnlyUnknownSignals.Checked = True
        End If
        SetFocusMainInvoker()
    End Sub
    Private Sub ShowSpotsCheckBox_CheckedChanged_1(sender As Object, e As EventArgs) Handles ShowSpotsCheckBox.CheckedChanged
        ' Dupes and heard-only depend on spots being shown, so they are cleared with it. Their
        ' handlers re-check show spots when either is turned on.
        If Not ShowSpotsCheckBox.Checked Then
            ShowDupes.Checked = False
            ShowOnlyHeard.Checked = False
        End If
        SetFocusMainInvoker()
    End Sub
    Private Sub ShowDupes_CheckedChanged(sender As Object, e As EventArgs) Handles ShowDupes.CheckedChanged
        If ShowDupes.Checked Then ShowSpotsCheckBox.Checked = True
        SetFocusMainInvoker()
    End Sub
    Private Sub HelpMenuItem_Click(sender As Object, e As EventArgs) Handles HelpMenuItem.Click
        ShowHelp(25)
    End Sub
    Private Sub SelfSpotSignals_Click(sender As Object, e As EventArgs) Handles SelfSpotSignals.Click
        ' The menu state is saved under "SelfSpotSignals" as the string form of the boolean.
        WriteSetting("SelfSpotSignals", CStr(SelfSpotSignals.Checked))
        SetFocusMainInvoker()
    End Sub
    Private Sub SnapToSignalMenuItem_Click(sender As Object, e As EventArgs) Handles SnapToSignalMenuItem.Click
        SnapToSignalMenuItem.Checked = Not SnapToSignalMenuItem.Checked
        IsSnapToSignal = SnapToSignalMenuItem.Checked
        SetFocusMainInvoker()
    End Sub
    Private Sub ShowOnlyHeard_CheckedChanged(sender As Object, e As EventArgs) Handles ShowOnlyHeard.CheckedChanged
        If ShowOnlyHeard.Checked AndAlso Not ShowSpotsCheckBox.Checked Then ShowSpotsCheckBox.Checked = True
        SetFocusMainInvoker()
    End Sub
    Private Sub ShowSignalsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowSignalsCheckBox.CheckedChanged
        SetFocusMainInvoker()
    End Sub
    Private Sub RelayPortMenuItemTextBox_MouseEnter(sender As Object, e As EventArgs) Handles RelayPortMenuItemTextBox.MouseEnter
        ' Text containing "e.g." or "Enter" is treated as a hint and cleared when the pointer
        ' enters, so the user can type straight away.
        If RelayPortMenuItemTextBox.Text.Contains("e.g.") OrElse RelayPortMenuItemTextBox.Text.Contains("Enter") Then
            RelayPortMenuItemTextBox.Text = ""
        End If
    End Sub
    Private Sub IsRecentSignalsOnlyMenuItem_Click(sender As Object, e As EventArgs) Handles IsRecentSignalsOnlyMenuItem.Click
        SpectrumData.IsRecentSignalsOnly = IsRecentSignalsOnlyMenuItem.Checked
        SetFocusMainInvoker()
    End Sub

    Private Sub SpectrumContextStrip_Opening(sender As Object, e As CancelEventArgs) Handles SpectrumContextStrip.Opening
        ' Removal is enabled only after a spot click has been recorded. The focus item's text
        ' names the associated radio number and is disabled under SO1V.
        RemoveThisSpotMenuItem.Enabled = (LastSpotClicked <> "")
        ToolStripMenuSetFocus.Text = "Force focus to Entry Window " & SpectrumData.AssociatedRadioNr & " when changing frequency"
        ReverseFrequencyScaleMenuItem.Checked = IsReverseUpDown
        ToolStripMenuSetFocus.Checked = SpectrumClickMakeActive
        ToolStripMenuSetFocus.Enabled = Not IsSO1V
    End Sub

    Private Sub RemoveThisSpotMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveThisSpotMenuItem.Click
        If LastSpotClicked <> "" Then
            ' Deletion is passed to entry window 1 together with the scope's low frequency.
            Station.EntryWindowFor(1).DeleteSpotInvoke(LastSpotClicked, SpectrumData.LowScopeFrequency)
            SetFocusMainInvoker()
        End If
    End Sub
End Class
End Namespace
