' Draws and maintains the waterfall and spectrum chart for the spectrum window. SetupColors fills
' ColorArray with a 500-step color gradient, and FillBackground, ClearBitmaps, BitMapBackColor and
' CheckForFreqChange all take the background color from it, indexed by ContrastSlider, so
' SetupColors must run before any of them. ClearBitmaps creates and blanks the pair of waterfall
' bitmaps. CheckForFreqChange scrolls the waterfall content when the chart's X-axis minimum moves.
' Both zero the scope pixel bounds, and while those are zero ShiftScaleFactor returns 1.0.
' SizeChart sets the splitter layout and window title, and SetupSeries rebuilds the chart series
' and applies one of three color themes chosen by HighContrastBackground.
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports AlleRel.Net.SDRSharp.FrontEnds
Imports NorveNix
Imports System.Text

Namespace AlleRel.Net
Partial Public Class SpectrumWindow
    Inherits AlleRel.Net.CYRETECBaseForm

    ''' <summary>
    ''' Used to detect a frequency change in the spectrum display.
    ''' </summary>
    ''' <returns>True if a frequecy change was detected. Otherwise False.
    ''' 
    ''' </returns>
    ''' <remarks>The routine detects if the current rig frequency has changed compared to the frequency when the routine was called last time.</remarks>
    Private Function CheckForFreqChange() As Boolean

        ' Static locals keep their values between calls on this instance. CurLowFreq is the X-axis
        ' minimum at the last scroll and starts at 0, and PrevBand lets a band switch be absorbed
        ' by one call.
        Static CurLowFreq As Double = 0
        Static PrevHighFreq As Double = 0
        Static PrevBand As Int64 = 0

        Dim UpdatedSrc As Rectangle
        Dim UpdatedDest As Rectangle
        Dim NewScrollArea As Rectangle
        Dim OffsetPixels As Integer = 0
        Dim FreqChange As Boolean = True

        Try

            ' A band change returns False without scrolling and without updating CurLowFreq, so
            ' the next call measures its offset from the minimum stored before the band change.
            If PrevBand <> Radio.Band Then
                PrevBand = CLng(Radio.Band)

                Return False

            End If

            ' Exact Double comparison: an unchanged minimum means there is nothing to scroll.
            If Spectrum.ChartAreas(0).AxisX.Minimum = CurLowFreq Then Return False

            ' The frequency shift is converted to pixels, and 0.5 is added before CInt, which
            ' rounds halves to even. Example: the minimum moves from 14000 to 14001 with
            ' OffsetScaleFactor 1 and 0.5 kHz per pixel, giving 2 + 0.5 = 2.5, so CInt returns 2.
            ' A downward shift of the same size gives -1.5, which becomes -2.
            OffsetPixels = CInt((Spectrum.ChartAreas(0).AxisX.Minimum - CurLowFreq) * OffsetScaleFactor() / kHzPerPixel() + 0.5)
            CurLowFreq = Spectrum.ChartAreas(0).AxisX.Minimum  'Keep track
            PrevHighFreq = Spectrum.ChartAreas(0).AxisX.Maximum

            ' Scroll the current waterfall bitmap, fill in appropriate scroll area.

            Using gr = Graphics.FromImage(fr_bm)
                ' fr_bm is cleared to the background color first, so any part that the shifted
                ' copy does not cover stays background. Negative slider values fall back to index
                ' 0.
                gr.Clear(ColorArray(Max(0, ContrastSlider.Value)))
                'We set up and copy the "to" bitmap in the background, and then write the entire visible bitmap at once, avoiding flashing!

                If IsBarChart() Then
                    ' Waterfall and Spectrum scroll horizontally in BarChart
                    Dim YY As Int32 = 0
                    ' In bar chart mode, YY is the axis edge where newly exposed rows appear;
                    ' IsReverseUpDown decides whether it is LeftAxis or RightAxis.
                    If IsReverseUpDown Then
                        YY = CInt(LeftAxis)
                    Else
                        YY = CInt(RightAxis)
                    End If
                    If OffsetPixels > 0 Then
                        ' A positive offset takes the source from OffsetPixels rows down, which
                        ' moves the image up by that many rows. The strip to repaint ends at YY.
                        UpdatedSrc = New Rectangle(0, Math.Abs(OffsetPixels), fr_bm.Width, fr_bm.Height)     'Copy with offset
                        UpdatedDest = New Rectangle(0, 0, fr_bm.Width, fr_bm.Height)
                        NewScrollArea = New Rectangle(0, YY - Math.Abs(OffsetPixels), fr_bm.Width - 1, fr_bm.Height)  'Background clear area "on top"
                    Else
                        ' A negative offset moves the image down by |OffsetPixels| rows, which
                        ' exposes that many rows at the top.
                        UpdatedSrc = New Rectangle(0, 0, fr_bm.Width, fr_bm.Height)     'After scroll there is a "blank" area we need to fill with background
                        UpdatedDest = New Rectangle(0, Math.Abs(OffsetPixels), fr_bm.Width, fr_bm.Height)
                        NewScrollArea = New Rectangle(0, 0, fr_bm.Width - 1, Math.Abs(OffsetPixels))
                    End If
                Else
                    ' Waterfall and Spectrum scroll vertically in ParallelChart
                    If OffsetPixels > 0 Then
                        ' In parallel chart mode a positive offset moves the columns left, and the
                        ' exposed strip starts OffsetPixels to the left of RightAxis. Row 0 is
                        ' excluded from the strip.
                        UpdatedSrc = New Rectangle(Math.Abs(OffsetPixels), 0, fr_bm.Width, fr_bm.Height)    'Copy with offset
                        UpdatedDest = New Rectangle(0, 0, fr_bm.Width, fr_bm.Height)
                        NewScrollArea = New Rectangle(CInt(RightAxis - Math.Abs(OffsetPixels)), 1, fr_bm.Width, fr_bm.Height)  'Background clear area "on the right"
                    Else
                        UpdatedSrc = New Rectangle(0, 0, fr_bm.Width, fr_bm.Height)     'After scroll there is a "blank" area we need to fill with background
                        UpdatedDest = New Rectangle(Math.Abs(OffsetPixels), 0, fr_bm.Width, fr_bm.Height)
                        ' A negative offset moves the columns right and exposes the leftmost
                        ' |OffsetPixels| columns.
                        NewScrollArea = New Rectangle(0, 1, Math.Abs(OffsetPixels), fr_bm.Height)
                    End If
                End If
                ' gr draws into fr_bm, so the shifted content of to_bm lands there. Only the
                ' freshly exposed strip of to_bm is repainted below; the caller copies fr_bm to
                ' to_bm, the image the waterfall shows, after a scroll.
                gr.DrawImage(to_bm, UpdatedDest, UpdatedSrc, GraphicsUnit.Pixel)    'Copy the scrollable part into place
                UpdatedSrc = New Rectangle(0, 0, fr_bm.Width, fr_bm.Height)
                UpdatedDest = New Rectangle(0, 0, fr_bm.Width, fr_bm.Height)

                Using gto = Graphics.FromImage(to_bm)     'Now fill the backgound while preserving "copied" picture, 
                    ' this makes for a seamless waterfall
                    FillBackground(gto, NewScrollArea)
                End Using
            End Using

            ' Zeroing both bounds makes ShiftScaleFactor return 1.0 until the scope pixels are
            ' calculated again.
            LeftScopePixel = 0  'Trigger recalculate of Scope Pixels
            RightScopePixel = 0

        Catch ex As Exception
            ' Any exception is shown, logged with the thread details and flattened exception text,
            ' and then ignored, and the method still returns FreqChange.
            Dim Msg As String = "RTE in CheckForFreqChange() - ignored"
            ShowMessage(Msg)
            LogError(Msg & vbCrLf & DetailsForLogging(Thread.CurrentThread) & vbCrLf & FlattenExceptionForLogging(ex), "", False)

        End Try

        ' FreqChange is True on every path that gets here, that is, after a real scroll or after a
        ' caught exception.
        Return FreqChange
    End Function

    ''' <summary>
    ''' Helper used to erase the input bitmap with the background color.
    ''' </summary>
    ''' <param name="gr"></param>
    ''' <param name="aRect"></param>
    ''' <remarks></remarks>
    Private Sub FillBackground(gr As Graphics, aRect As Rectangle)

        ' The brush uses the same slider-indexed color as gr.Clear in CheckForFreqChange, so
        ' filled strips match the cleared background. It is disposed right after the fill.
        Dim bkgndbrush As New SolidBrush(ColorArray(Max(0, ContrastSlider.Value)))

        gr.FillRectangle(bkgndbrush, aRect)
        bkgndbrush.Dispose()

    End Sub

    Private Function ShiftScaleFactor() As Double
        ' A span of less than one pixel, including the zeroed reset state, returns 1.0 instead of
        ' a near-zero ratio. Otherwise the result is the scope span divided by SpectrumPixels,
        ' e.g. Left 100, Right 900 and 1600 pixels give 0.5.
        If Math.Abs(RightScopePixel - LeftScopePixel) < 1 Then Return 1.0
        Return Math.Abs((RightScopePixel - LeftScopePixel) / SpectrumData.SpectrumPixels)
    End Function

    Private Function OffsetScaleFactor() As Double
        ' The result is plot pixels per displayed frequency unit times scope frequency per
        ' spectrum pixel. Example: axis span 800 px, displayed span 200, scope span 400 and 1600
        ' spectrum pixels give 800/200*400/1600 = 1.0.
        Dim DeltaFreqDisplay As Double = Spectrum.ChartAreas(0).AxisX.Maximum - Spectrum.ChartAreas(0).AxisX.Minimum
        Return (RightAxis - LeftAxis) / DeltaFreqDisplay * (SpectrumData.HighScopeFrequency - SpectrumData.LowScopeFrequency) / SpectrumData.SpectrumPixels
    End Function

    Private Function kHzPerPixel() As Double
        Return SpectrumData.khzPerPixel()
    End Function

    ''' <summary>
    ''' Cleans up the bitmaps used by the waterfall.
    ''' </summary>
    ''' <remarks>Should be called after changing the size of the bitmaps.</remarks>
    Private Sub ClearBitmaps()
        ' The size is clamped to at least 1x1, so a control with zero width or height still gets
        ' bitmaps of valid size.
        Dim w As Integer = Math.Max(1, Waterfall.Width)
        Dim h As Integer = Math.Max(1, Waterfall.Height)

        ' Only tobm is tested, but both bitmaps are disposed together, and the control's image is
        ' detached before they are replaced.
        If Not (tobm Is Nothing) Then
            tobm.Dispose()
            frbm.Dispose()
            Waterfall.Image = Nothing
        End If

        frbm = New DirectBitmap(w, h)
        tobm = New DirectBitmap(w, h)

        ' One full-size rectangle is used to blank both new bitmaps with the current background
        ' color.
        Dim aRect As New Rectangle(0, 0, w, h)

        Dim gr As Graphics = Graphics.FromImage(fr_bm)
        FillBackground(gr, aRect)
        gr.Dispose()
        gr = Graphics.FromImage(to_bm)
        FillBackground(gr, aRect)
        gr.Dispose()

        ' The waterfall control displays to_bm.
        Waterfall.Image = to_bm

        RightScopePixel = 0 ' Trigger recalculate of Scope Pixels
        LeftScopePixel = 0  ' Trigger recalculate of Scope Pixels

    End Sub

    ''' <summary>
    ''' SliderValue goes through CInt, so it must convert to a number, and negative values map to
    ''' index 0.
    ''' </summary>
    Private Function BitMapBackColor(SliderValue As Object) As Color
        Return ColorArray(Max(0, CInt(SliderValue)))
    End Function

    ''' <summary>
    ''' Setup the different colors used by the waterfall.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupColors()

        ' The brush's two end colors are placeholders; the InterpolationColors assignment below
        ' replaces them.
        Using lgBrush As LinearGradientBrush = New LinearGradientBrush(New Rectangle(0, 0, 500, 1),                ' Sets up and draws a 500 x 1 color bitmap to map the color gradient out of.
            Color.Black, Color.Black, 0.0F)

            Dim aBlend As ColorBlend = New ColorBlend()

            ' Seven colors at positions 0, 1/6 … 1. A ColorBlend needs as many positions as
            ' colors, starting at 0 and ending at 1.
            aBlend.Colors = New Color() _
        {
          Color.Black,
          Color.Blue,
          Color.AliceBlue,
          Color.Lime,
          Color.Yellow,
          Color.Orange,
          Color.Red
        }

            ' Give a position for each color in the aBlend
            aBlend.Positions = New Single() _
           {
             0.0F,
             1.0F / 6.0F,
             2.0F / 6.0F,
             3.0F / 6.0F,
             4.0F / 6.0F,
             5.0F / 6.0F,
             6.0F / 6.0F
           }

            lgBrush.InterpolationColors = aBlend
            Dim colorbm As New Bitmap(500, 1)

            Dim gr As Graphics = Graphics.FromImage(colorbm)
            gr.FillRectangle(lgBrush, New Rectangle(0, 0, 500, 1))
            gr.Dispose()
            ' Each of the 500 pixels is sampled. Index 0 is black, index 499 is at the red end,
            ' and pure blue falls near index 83 (500/6). ColorInteger holds the ARGB integer of
            ' each entry.
            For i = 0 To 499
                ColorArray(i) = colorbm.GetPixel(i, 0)
                ColorInteger(i) = ColorArray(i).ToArgb()
            Next
            colorbm.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Adjust the size of the waterveall according to the current settings which can change
    ''' at run time.
    ''' </summary>
    ''' <remarks>Should be called after changes to the Bar Chart settings.</remarks>
    Private Sub SizeChart()

        ' A vertical SplitContainer orientation places the panels side by side. Bar chart mode and
        ' parallel mode each restore their own saved splitter distance.
        If IsBarChart() Then
            Splitter.Orientation = Orientation.Vertical
            Splitter.RightToLeft = RightToLeft.No
            Splitter.FixedPanel = FixedPanel.None
            Splitter.SplitterDistance = BarSplitterDistance
            SpectrumContextStrip.RightToLeft = Windows.Forms.RightToLeft.No
            SizeToggle.RightToLeft = RightToLeft.No

        Else
            Splitter.Orientation = Orientation.Horizontal
            Splitter.SplitterDistance = ColumnSplitterDistance
            Splitter.RightToLeft = RightToLeft.No

        End If

        ' The warning is shown only when StaticCrashPercent is above 90.
        StaticSensitivityWarning.Visible = SpectrumData.StaticCrashPercent > 90

        Dim Title As StringBuilder = New StringBuilder()
        With Title
            .Append(SpectrumData.ScopeName)

            If Not SpectrumData.UseSDRServer Then
                ' " (External)" is added only when the server is not used, the source name lacks
                ' "Unnamed" and the category lacks "Radio ".
                If Not SpectrumData.SourceName.Contains("Unnamed") AndAlso Not SpectrumData.SourceCategory.Contains("Radio ") Then
                    .Append(" (External)")
                End If
            End If

            If AirspySourceMenuItem.Checked AndAlso Not spy Is Nothing Then
                .Append(" ")
                .Append(spy._deviceInfo.DeviceSerial)
                .Append(" @ ")
                .Append(AirspyConnectionAddress.Text)
            End If

            If SpectrumData.UseSDRServer Then .Append(" via SDR Server")

            If IQViaExtIODllToolStripMenuItem.Checked Then
                ' With the ExtIO option checked but no DLL selected, Exit Sub leaves before the
                ' window title or the toggle colors are set, so both keep their previous values.
                If DLLComboBox.SelectedIndex < 0 Then Exit Sub
                ' The name is upper-cased so matching ignores case. Select Case True takes the
                ' first matching Case, so a name containing both "RSP1" and "RSP2" gets " for
                ' RSP1".
                Dim DllName As Object = DLLComboBox.SelectedItem.ToUpper
                Select Case True
                    Case DllName.Contains("RSP1")
                        .Append(" for RSP1")
                    Case DllName.Contains("RSP2")
                        .Append(" for RSP2")
                    Case DllName.Contains("AIRSPY")
                        .Append(" for Airspy HF+")
                    Case Else
                        .Append(" for ")
                        .Append(DLLComboBox.SelectedItem)

                End Select
            End If

            ' The radio number is appended unless "Radio " already appears in the title. Example:
            ' a ScopeName of "Scope" with radio 2 produces "Scope (Radio 2)".
            If Not Title.ToString.Contains("Radio ") Then           ' we have multiple radios defined 
                .Append(" (Radio ")
                .Append(SpectrumData.AssociatedRadioNr)
                .Append(")")
            End If

            ' The title is assigned only when it differs from the current Text, which avoids
            ' needless caption updates.
            If Not (Title.ToString() = Text) Then
                Text = Title.ToString
            End If
            ' The second pair of assignments replaces the first, so the toggle ends up with the
            ' colors of SelfSpotSignals.
            SizeToggle.BackColor = StaticLabel.BackColor                        'Change the color of the toggle on the colorbloc "spectrum" form
            SizeToggle.ForeColor = StaticLabel.ForeColor
            SizeToggle.BackColor = SelfSpotSignals.BackColor
            SizeToggle.ForeColor = SelfSpotSignals.ForeColor


        End With

    End Sub

    Private Sub SetupSeries()

        ' Area-style traces, configured at the end of this method, are used only outside bar chart
        ' mode and when the noise-floor option is checked.
        ShowInstSigZeros = ShowNoiseFloorAsLine.Checked And Not IsBarChart()

        ' Existing series are removed first, so calling this repeatedly does not pile up
        ' duplicates.
        RemoveSpectrumSeries()

        ' The colors passed here are the values from before the theme Select below runs, so a
        ' theme change shows in the series only on the next call.
        Average = AddSeries("Average", "Avg", AverageColor)
        Instant = AddSeries("Instantaneous", "Instant", InstantColor)
        CurrFreq = AddSeries("Current Frequency", "Rx Freq", CurrentFreqColor)
        ' The VFO B series is added only when IsSO1V is False, and no reference to it is kept.
        If Not IsSO1V Then
            AddSeries("2nd Radio", "VFO B", SecondRadioColor)
        End If

        If ShowSignalsCheckBox.Checked Then
            SignalGroupBox.Text = "Show These Red Markers"
        Else
            SignalGroupBox.Text = "Show These Signal Traces"
        End If

        If IsBarChart() Then
            SpotGroupBox.Text = "Show These Spots on Right"
        Else
            SpotGroupBox.Text = "Show These Spots at Top"
        End If

        ' The spots series is created only when WhichSpots is not "None"; otherwise the Spots
        ' field is left as it was.
        If SpectrumData.WhichSpots <> "None" Then
            Spots = AddSeries("Spots", "Spots", SpotsColor)

            Spots.MarkerStyle = DataVisualization.Charting.MarkerStyle.Diamond
            Spots.MarkerColor = Spectrum.ForeColor
            Spots.LabelForeColor = Spectrum.ForeColor

            Spots.SmartLabelStyle.Enabled = True
            Spots.SmartLabelStyle.CalloutLineWidth = 1
            Spots.SmartLabelStyle.CalloutStyle = DataVisualization.Charting.LabelCalloutStyle.None
            Spots.SmartLabelStyle.CalloutLineColor = ForeColorFor(Spectrum.BackColor)
            Spots.SmartLabelStyle.CalloutLineAnchorCapStyle = DataVisualization.Charting.LineAnchorCapStyle.Square
            ' Markers may overlap labels only in bar chart mode, and labels that overlap each
            ' other are hidden.
            Spots.SmartLabelStyle.IsMarkerOverlappingAllowed = IsBarChart()
            Spots.SmartLabelStyle.AllowOutsidePlotArea = CType(-1, DataVisualization.Charting.LabelOutsidePlotAreaStyle)
            Spots.SmartLabelStyle.IsOverlappedHidden = True

            Spots.BackGradientStyle = DataVisualization.Charting.GradientStyle.TopBottom
            Spots.BackSecondaryColor = Spectrum.BackColor

            If IsBarChart() Then
                ' In bar chart mode spot labels are placed to the right of the bars.
                Spots.CustomProperties = "BarLabelStyle = Right"
            End If
        End If

        ' The signals series exists only while its checkbox is checked.
        If ShowSignalsCheckBox.Checked Then
            sigs = AddSeries("Signals", "", Me.ForeColor)
        End If

        ' Each of the three cases sets the form, chart and series colors; any other value of
        ' HighContrastBackground leaves them unchanged.
        Select Case HighContrastBackground
            Case 0
                BackColor = Appstyler.GridMainColor
                Spectrum.BackColor = BackColor
                Spectrum.ChartAreas(0).BackColor = BackColor
                Spectrum.ChartAreas(0).BackGradientStyle = DataVisualization.Charting.GradientStyle.None

                Spectrum.BackGradientStyle = DataVisualization.Charting.GradientStyle.None
                Spectrum.ChartAreas(0).BackSecondaryColor = BackColor
                Spectrum.BackSecondaryColor = BackColor

                AverageColor = Color.DeepSkyBlue
                InstantColor = ForeColorFor(BackColor)
                CurrentFreqColor = Color.FromArgb(CByte(255), Color.Green)
                SecondRadioColor = Color.FromArgb(CByte(128), Appstyler.HighlightColor)
                TxColor = Color.Red
                ' SignalsColor is read here before this case reassigns it, so SpotsColor is the
                ' previous SignalsColor at alpha 50.
                SpotsColor = Color.FromArgb(CByte(50), SignalsColor)
                SignalsColor = BackColor
                SigsMarkerColor = Me.ForeColor

                MultColor = AppStyles.MultColor
                MultiMultColor = AppStyles.MultiMultColor
                DupeColor = AppStyles.DupeColor
                QColor = AppStyles.QColor
                CQColor = AppStyles.CQColor

                CQColor = AppStyles.CQColor

            Case 1
                BackColor = Color.AliceBlue
                Spectrum.BackColor = BackColor
                Spectrum.ChartAreas(0).BackColor = BackColor
                Spectrum.ChartAreas(0).BackGradientStyle = DataVisualization.Charting.GradientStyle.TopBottom

                Spectrum.BackGradientStyle = DataVisualization.Charting.GradientStyle.None
                Spectrum.ChartAreas(0).BackSecondaryColor = BackColor
                Spectrum.BackSecondaryColor = BackColor

                AverageColor = Color.DeepSkyBlue
                InstantColor = Color.Black
                CurrentFreqColor = Color.FromArgb(CByte(255), Color.Green)
                SecondRadioColor = Color.FromArgb(CByte(128), Appstyler.HighlightColor)
                TxColor = Color.Red
                SpotsColor = Color.FromArgb(CByte(50), SignalsColor)
                SignalsColor = BackColor
                SigsMarkerColor = Me.ForeColor

                MultColor = AppStyles.MultColor
                MultiMultColor = AppStyles.MultiMultColor
                DupeColor = AppStyles.DupeColor
                QColor = AppStyles.QColor

            ' Only this dark theme sets the axis and grid line colors, so after switching to
            ' another theme they keep the faint white set here.
            Case 2
                BackColor = Color.Black
                Spectrum.BackColor = BackColor
                Spectrum.ChartAreas(0).BackColor = BackColor
                Spectrum.ChartAreas(0).BackGradientStyle = DataVisualization.Charting.GradientStyle.TopBottom

                Spectrum.BackGradientStyle = DataVisualization.Charting.GradientStyle.TopBottom
                Spectrum.ChartAreas(0).BackSecondaryColor = Color.Black
                Spectrum.BackSecondaryColor = Color.Black
                ' This assignment replaces the black chart-area background set above with a
                ' translucent blue.
                Spectrum.ChartAreas(0).BackColor = Color.FromArgb(CByte(20), Color.Blue)

                AverageColor = Color.DeepSkyBlue
                InstantColor = Color.White
                CurrentFreqColor = Color.FromArgb(CByte(255), Color.Green)
                SecondRadioColor = Color.FromArgb(CByte(128), Appstyler.HighlightColor)
                TxColor = Color.Red
                SpotsColor = Color.FromArgb(CByte(50), Color.White)
                SignalsColor = BackColor
                SigsMarkerColor = Me.ForeColor

                MultColor = AppStyles.MultColor
                MultiMultColor = AppStyles.MultiMultColor
                DupeColor = AppStyles.DupeColor
                QColor = Color.DeepSkyBlue
                CQColor = AppStyles.CQColor

                Spectrum.ChartAreas(0).AxisY.LineColor = Color.FromArgb(CInt((CByte(32))), Color.White)
                Spectrum.ChartAreas(0).AxisX.LineColor = Spectrum.ChartAreas(0).AxisY.LineColor

                Spectrum.ChartAreas(0).AxisY.MajorGrid.LineColor = Spectrum.ChartAreas(0).AxisY.LineColor
                Spectrum.ChartAreas(0).AxisX.MajorGrid.LineColor = Spectrum.ChartAreas(0).AxisY.LineColor

        End Select

        SpotGroupBox.BackColor = BackColor
        SpotGroupBox.ForeColor = Me.ForeColor

        SignalGroupBox.BackColor = BackColor
        SignalGroupBox.ForeColor = Me.ForeColor

        ' Instant becomes a filled area with a vertical gradient, and Average becomes a filled
        ' area in the QColor style color.
        If ShowInstSigZeros Then

            With Instant
                .ChartType = DataVisualization.Charting.SeriesChartType.Area
                .BorderColor = Color.White
                .Color = Color.DeepSkyBlue
                .BackSecondaryColor = Color.DarkBlue
                .BackGradientStyle = DataVisualization.Charting.GradientStyle.TopBottom
            End With

            With Average

                .ChartType = DataVisualization.Charting.SeriesChartType.Area
                .Color = Appstyler.QColor
                .BorderWidth = 1

            End With

        End If

    End Sub
End Class
End Namespace
