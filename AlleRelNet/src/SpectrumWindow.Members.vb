Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting
Imports AlleRel.Net.SDRSharp.FrontEnds.SpyServer

Namespace AlleRel.Net
''' <summary>
''' The spectrum window's set-up and the members its other pieces and other windows call: the
''' source (a processing object chosen by the "SourceCategory" setting of the window's section),
''' its radio, the window's settings, the chart series and the frequency mapping.
''' </summary>
Partial Public Class SpectrumWindow

    Private titleSvc As Services.TitleBarService

    ''' <summary>The waterfall's working bitmap and the one shown (frbm and tobm).</summary>
    Private ReadOnly Property fr_bm As Bitmap
        Get
            Return frbm?.Bitmap
        End Get
    End Property

    Private ReadOnly Property to_bm As Bitmap
        Get
            Return tobm?.Bitmap
        End Get
    End Property

#Region "Settings"

    ''' <summary>
    ''' The INI section of this window: its name, "SpectrumWindow" for the first window and
    ''' "SpectrumWindow 2" and so on for the others (ShowAWindow names them by key).
    ''' </summary>
    Friend Function WindowSectionName() As String
        Return If(String.IsNullOrEmpty(Name), "SpectrumWindow", Name)
    End Function

    Friend Function ReadSetting(ByVal key As String, ByVal value As Object) As String
        Return AlleRelCommon.ReadSetting(WindowSectionName(), key, CStr(value))
    End Function

    Friend Sub WriteSetting(ByVal key As String, ByVal value As Object)
        AlleRelCommon.WriteSetting(WindowSectionName(), key, CStr(value))
    End Sub

    ''' <summary>Writes what ReadSettings reads, under the same keys.</summary>
    Private Sub WriteSettingsPrim()
        If SpectrumData Is Nothing Then Exit Sub
        WriteSetting("SpotStatus", SpotStatus.Text)
        WriteSetting("StaticSensitivity", StaticSenstivitySlider.Value)
        WriteSetting("BarOrColumn", BarOrColumn.Text)
        WriteSetting("IsSnapToSignal", IsSnapToSignal)
        WriteSetting("IsSpectrumClickMakeActive", AlleRelCommon.SpectrumClickMakeActive)
        WriteSetting("IsRadio1", SpectrumData.AssociatedRadioNr = 1)
        WriteSetting("IsWaterfallShown", ShowWaterfallMenuItem.Checked)
        WriteSetting("IsShowSpots", ShowSpotsCheckBox.Checked)
        WriteSetting("IsShowSignals", ShowSignalsCheckBox.Checked)
        WriteSetting("ShowDupes", ShowDupes.Checked)
        WriteSetting("ShowNonDupeSignals", ShowNonDupeSignals.Checked)
        WriteSetting("ShowDupeSignals", ShowDupeSignals.Checked)
        WriteSetting("ShowOnlyHeard", ShowOnlyHeard.Checked)
        WriteSetting("ShowOnlyUnknownSignals", ShowOnlyUnknownSignals.Checked)
        WriteSetting("IsAntiSmear", SpectrumData.IsAntiSmear)
        WriteSetting("IsHideControls", IsHideControls)
        WriteSetting("NoiseFloor", SpectrumData.DynamicNoiseFloor)
        WriteSetting("IsLineNoiseFloor", ShowNoiseFloorAsLine.Checked)
        WriteSetting("IsShowInstantaneousSignals", ShowInstantaneousMenuItem.Checked)
        WriteSetting("dbMaximum", ymaximum)
        WriteSetting("Contrast", ContrastSlider.Value)
        WriteSetting("HighContrastBackground", HighContrastBackground)
        WriteSetting("AssociatedRadioNr", SpectrumData.AssociatedRadioNr)
        WriteSetting("ExternalSourceName", ExternalSourceMenuItem.Text)
        WriteSetting("SourceName", SpectrumData.SourceName)
        WriteSetting("IsRelayingSpectrum", SpectrumData.IsRelayingSpectrum)
        WriteSetting("IPList", RelayPortMenuItemTextBox.Text)
        WriteSetting("WinName", WinName)
        WriteSetting("SourceCategory", SpectrumData.SourceCategory)
        WriteSetting("SignalDecaySeconds", SpectrumData.SignalDecaySeconds)
        WriteSetting("IsReverseFrequencyScale", ReverseFrequencyScaleMenuItem.Checked)
        WriteSetting("SelfSpotSignals", SelfSpotSignals.Checked)
        WriteSetting("UseAlternateSignalDetector", AlternateSignalDetectorMenuItem.Checked)
        WriteSetting("UseAlternateSSBSignalDetector", UseAlternateSSBSignalDetectorMenuItem.Checked)
        WriteSetting("AllowSettingFixedEdges", AllowSettingFixedEdgesMenuItem.Checked)
        WriteSetting("AirspyCenterMode", CenterModeMenuItem.Checked)
        WriteSetting("AirspyScrollingMode", FixedModeScrollingMenuItem.Checked)
        WriteSetting("AirspyFixedMode", FixedModeMenuItem.Checked)
        WriteSetting("RespectModeSubbands", RespectModeSubbandsToolStripMenuItem.Checked)
        WriteSetting("AirspyConnectionAddress", AirspyConnectionAddress.Text)
        WriteSetting("IFFrequency", uNum(SpectrumData.IFFrequency))
        WriteSetting("ExtIOZoomFactor", SpectrumData.ExtIOZoomFactor)
        WriteSetting("FrequencyBins", FrequencyBinsComboBox.Text)
        WriteSetting("DisplayBins", DisplayBinsComboBox.Text)
        WriteSetting("SelectedDLL", DLLComboBox.Text)
        WriteSetting("SDRServerConnectionAddress", SpectrumData.SDRServerConnectionAddress)
        WriteSetting("StartDLLFileName", SpectrumData.StartDLLFileName)
        WriteSetting("AirspyRefLevel", SpectrumData.AirspyRefLevel)
        WriteSetting("UseSDRServer", UseSDRServerCheckbox.Checked)
        WriteSetting("WhichSpots", SpectrumData.WhichSpots)
        WriteSetting("WhichRedSignalMarkers", SpectrumData.WhichRedSignalMarkers)
        Dim zoom As Integer
        For Each pair In {"CW", "SSB", "DIGI"}
            If SpectrumData.ZoomByModeDictionary.TryGetValue(pair, zoom) Then WriteSetting(pair & "Zoom", zoom)
        Next
    End Sub

#End Region

#Region "Source and radio"

    ''' <summary>
    ''' Makes the processing object for the window's source, gives it the associated radio and
    ''' reads the window's settings. Called at load and again when the source changes.
    ''' </summary>
    Private Sub SetUpRadio()
        If aNIMB Is Nothing Then aNIMB = New NonIntrusiveMsgBox(Me, 0, 10000, False)
        Dim category As String = ReadSetting("SourceCategory", "External")
        Dim radioNr As Integer = CInt(Val(ReadSetting("AssociatedRadioNr", If(IsAssociatedRadio1AlreadyDefined(), 2, 1))))
        If radioNr < 1 OrElse radioNr > 2 Then radioNr = 1
        SpectrumData = NewSpectrumProcessing(category)
        Radio = Station.RadioFor(radioNr)
        SpectrumData.Radio = Radio
        SpectrumData.AssociatedRadioNr = radioNr
        LoadDLLComboBox()
        ReadSettings()
        SpectrumData.Radio = Radio
        SpectrumData.StaticSensitivity = StaticSenstivitySlider.Value / 100.0F
        SourceRadio1MenuItem.Checked = (category = "Radio 1")
        SourceRadio2MenuItem.Checked = (category = "Radio 2")
        AirspySourceMenuItem.Checked = (category = "Airspy HF+")
        IQViaExtIODllToolStripMenuItem.Checked = (category = "I/Q via ExtIO dll")
        IC7610IQViaFTDIDLL.Checked = (category = "IC7610 I/Q via FTDI dll")
        SourceSendingToPortMenuItem.Checked = (category = "External")
        Radio1MenuItem.Checked = (radioNr = 1)
        Radio2MenuItem.Checked = (radioNr = 2)
        ShowSignalsCheckBox.Checked = IsShowSignals
        ShowSpotsCheckBox.Checked = IsShowSpots
        SpectrumTab.Visible = Not IsHideControls
        SizeToggle.Text = If(IsHideControls, "<", ">")
        Splitter.Panel2Collapsed = Not ShowWaterfallMenuItem.Checked
        If MyGuid = "" Then MyGuid = Guid.NewGuid().ToString()
        AlleRelCommon.SpectrumWindowDictionary(MyGuid) = Me
        SetupColors()
        Appstyler_FontsChanged()
        Appstyler_ColorsChanged()
        SizeChart()
        ClearBitmaps()
        EnableDisableIQAndServerControls()
        IsLoaded = True
        If category = "Airspy HF+" Then AirspyConnect_Click(Me, EventArgs.Empty)
        If SpectrumData.UseSDRServer AndAlso Not SpectrumData.IsSDRServerRunning() Then StartSDRServerInBackground(False)
    End Sub

    ''' <summary>The processing object for a source category (as the settings dialog names them).</summary>
    Private Shared Function NewSpectrumProcessing(ByVal category As String) As AbstractSpectrumProcessing
        Select Case category
            Case "Radio 1", "Radio 2" : Return New Icom7300SpectrumProcessing With {.SourceCategory = category}
            Case "Airspy HF+" : Return New AirspySpectrumProcessing With {.SourceCategory = category}
            Case "I/Q via ExtIO dll" : Return New ExtIOSpectrumProcessing With {.SourceCategory = category}
            Case "IC7610 I/Q via FTDI dll" : Return New IC7610SpectrumProcessing With {.SourceCategory = category}
            Case Else : Return New WaterfallBandmapSpectrumProcessing With {.SourceCategory = "External"}
        End Select
    End Function

    ''' <summary>
    ''' Switches the window to another source: the settings are kept, the old source is closed
    ''' and a new one set up.
    ''' </summary>
    Private Sub ChangeSource(ByVal category As String)
        Try
            If SpectrumData IsNot Nothing Then
                SpectrumData.SourceCategory = category
                WriteSettingsPrim()
                SpyDisconnect()
                SpectrumData.Close()
                SpectrumData.CloseSDRServer(False)
            End If
            WriteSetting("SourceCategory", category)
            SetUpRadio()
            StartExtIO()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub StartSDRServerInBackground(ByVal force As Boolean)
        Dim data As AbstractSpectrumProcessing = SpectrumData
        If data Is Nothing Then Exit Sub
        Dim t As New Thread(Sub() data.StartSDRServer(0, force)) With {.IsBackground = True, .Name = "Start SDR server"}
        t.Start()
    End Sub

    ''' <summary>True when another open spectrum window already shows radio 1.</summary>
    Private Function IsAssociatedRadio1AlreadyDefined() As Boolean
        If AlleRelCommon.SpectrumWindowDictionary Is Nothing Then Return False
        For Each w As SpectrumWindow In AlleRelCommon.SpectrumWindowDictionary.Values
            If w IsNot Me AndAlso w.SpectrumData IsNot Nothing AndAlso w.SpectrumData.AssociatedRadioNr = 1 Then Return True
        Next
        Return False
    End Function

    Private Function IsK4() As Boolean
        Return Radio IsNot Nothing AndAlso Radio.RadioType = RadioCodes.kK4
    End Function

    ''' <summary>The ExtIO dll to start: the one named when it is in the program folder, else the first found.</summary>
    Private Function FindSpectrumDLL(ByVal dllName As String) As String
        If Len(dllName) > 0 AndAlso IO.File.Exists(IO.Path.Combine(FilePathMgr.FolderPathApplication, dllName)) Then Return dllName
        If DLLComboBox.Items.Count > 0 Then Return CStr(DLLComboBox.Items(0))
        Return dllName
    End Function

    Private Sub SpyDisconnect()
        If spy Is Nothing Then Exit Sub
        Try
            spy.Disconnect()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        spy = Nothing
    End Sub

    ''' <summary>The I/Q tab works for the I/Q sources, the server fields when the server is used.</summary>
    Private Sub EnableDisableIQAndServerControls()
        If SpectrumData Is Nothing Then Exit Sub
        Dim isIQ As Boolean = TypeOf SpectrumData Is ExtIOSpectrumProcessing
        DLLComboBox.Enabled = isIQ AndAlso Not UseSDRServerCheckbox.Checked
        FrequencyBinsComboBox.Enabled = isIQ OrElse UseSDRServerCheckbox.Checked
        DisplayBinsComboBox.Enabled = FrequencyBinsComboBox.Enabled
        ReverseIQCheckBox.Enabled = isIQ
        ShowHideGUIButton.Enabled = isIQ
        SDRServerConnectionAddress.Enabled = UseSDRServerCheckbox.Checked
        SDRServerConnect.Enabled = UseSDRServerCheckbox.Checked
        StartDLL.Enabled = UseSDRServerCheckbox.Checked
        AirspyConnectionAddress.Enabled = AirspySourceMenuItem.Checked
        AirspyConnect.Enabled = AirspySourceMenuItem.Checked
        IFFrequencyTextBox.Enabled = AirspySourceMenuItem.Checked
    End Sub

    ''' <summary>Sends the radio's frequency to a source the program tunes (server, spy server, dll).</summary>
    Private Sub TuneSource()
        If SpectrumData Is Nothing OrElse Radio Is Nothing Then Exit Sub
        SpectrumData.SetFreq(CLng((Radio.Frequency() - Radio.TrvrOffset) * 1000), spy)
    End Sub

#End Region

#Region "Data in"

    ''' <summary>A frame of levels (text) from a source other than the radio (UDP, TCP).</summary>
    Friend Sub ProcessSpectrumInvoke(ByVal ScopeName As String, ByVal data As String, ByVal low As Double, ByVal high As Double,
                                     ByVal scale As Double, ByVal count As Integer)
        Dim d As AbstractSpectrumProcessing = SpectrumData
        If d Is Nothing OrElse IsSpectrumShuttingDown OrElse IgnoreSpectrumData Then Exit Sub
        d.ProcessSpectrum(ScopeName, data, low, high, scale, count)
    End Sub

    ''' <summary>A frame of levels computed from I/Q samples (edges in Hz).</summary>
    Friend Sub ProcessSpectrumInvokeComplex(ByVal ScopeName As String, ByVal data As Double(), ByVal low As Double, ByVal high As Double,
                                            ByVal scale As Double, ByVal count As Integer)
        Dim d As AbstractSpectrumProcessing = SpectrumData
        If d Is Nothing OrElse IsSpectrumShuttingDown OrElse IgnoreSpectrumData Then Exit Sub
        d.ProcessSpectrum(ScopeName, data, low, high, scale, count)
    End Sub

    ''' <summary>Tunes the radio to the next signal above (or below) its frequency.</summary>
    Friend Sub SignalAbove(ByVal makeActive As Boolean)
        If SpectrumData Is Nothing OrElse Radio Is Nothing Then Exit Sub
        Dim f As Double = SpectrumData.SignalAbove(Radio.Frequency())
        If f > 0 AndAlso f <> Radio.Frequency() Then Radio.SetFrequency(f, makeActive)
    End Sub

    Friend Sub SignalBelow(ByVal makeActive As Boolean)
        If SpectrumData Is Nothing OrElse Radio Is Nothing Then Exit Sub
        Dim f As Double = SpectrumData.SignalBelow(Radio.Frequency())
        If f > 0 AndAlso f <> Radio.Frequency() Then Radio.SetFrequency(f, makeActive)
    End Sub

#End Region

#Region "Chart"

    ''' <summary>
    ''' The layout: "Bar" puts frequency up the window, "Column" across it, "Auto" picks by the
    ''' window's shape.
    ''' </summary>
    Friend Function IsBarChart() As Boolean
        Select Case BarOrColumn.Text
            Case "Bar" : Return True
            Case "Column" : Return False
            Case Else : Return Height > Width
        End Select
    End Function

    ''' <summary>
    ''' Places the controls the designer leaves over the middle of the chart, once the window is
    ''' shown at its size: the controls tab at the window's right beside chart and waterfall, the
    ''' toggle that hides it at the chart's right edge below the legend, the font sizer, zoom and the
    ''' sliders at the chart's bottom right, the Center button at the window's bottom left. Anchored,
    ''' they keep their places as the window and the splitter move.
    ''' </summary>
    Private Sub ArrangeControls()
        SpectrumTab.Dock = DockStyle.Right
        ' Docked before the splitter fills what is left of the window.
        SpectrumTab.SendToBack()
        PlaceAt(CenterButton, 0, ClientSize.Height - CenterButton.Height, AnchorStyles.Bottom Or AnchorStyles.Left)
        Dim w As Integer = Splitter.Panel1.Width
        Dim y As Integer = Splitter.Panel1.Height - 2 * Font.Height - StaticSenstivitySlider.Height
        Dim bottomRight As AnchorStyles = AnchorStyles.Bottom Or AnchorStyles.Right
        PlaceAt(SizeToggle, w - SizeToggle.Width, (Splitter.Panel1.Height - SizeToggle.Height) \ 2, AnchorStyles.Right)
        PlaceAt(StaticSenstivitySlider, w - StaticSenstivitySlider.Width, y, bottomRight)
        PlaceAt(StaticLabel, StaticSenstivitySlider.Left - StaticLabel.Width, y, bottomRight)
        y -= ContrastSlider.Height + 4
        PlaceAt(ContrastSlider, w - ContrastSlider.Width, y, bottomRight)
        PlaceAt(ContrastLabel, ContrastSlider.Left - ContrastLabel.Width, y, bottomRight)
        PlaceAt(ZoomOut, ContrastLabel.Left - ZoomOut.Width - 8, y, bottomRight)
        PlaceAt(ZoomIn, ZoomOut.Left - ZoomIn.Width - 4, y, bottomRight)
        PlaceAt(FontSizer, ZoomIn.Left - FontSizer.Width - 8, y, bottomRight)
    End Sub

    Private Shared Sub PlaceAt(ByVal c As Control, ByVal x As Integer, ByVal y As Integer, ByVal anchor As AnchorStyles)
        c.Anchor = anchor
        c.Location = New Point(x, y)
    End Sub

    ''' <summary>The chart series of this name, made when it is not there yet.</summary>
    Private Function AddSeries(ByVal seriesName As String, ByVal legend As String, ByVal aColor As Color) As Series
        Dim s As Series = Spectrum.Series.FindByName(seriesName)
        If s Is Nothing Then
            s = New Series(seriesName)
            Spectrum.Series.Add(s)
        End If
        s.ChartType = ChartType
        s.LegendText = legend
        s.IsVisibleInLegend = Len(legend) > 0
        s.Color = aColor
        If s.ChartArea = "" AndAlso Spectrum.ChartAreas.Count > 0 Then s.ChartArea = Spectrum.ChartAreas(0).Name
        Return s
    End Function

    Private Sub RemoveSpectrumSeries()
        For Each s As Series In Spectrum.Series.ToList
            Spectrum.Series.Remove(s)
        Next
        Average = Nothing
        Instant = Nothing
        CurrFreq = Nothing
        Spots = Nothing
        sigs = Nothing
    End Sub

    ''' <summary>The receiver passband above the dial frequency, in kHz (below for LSB).</summary>
    Private Function BandwidthSpacingAbove() As Double
        Return BandwidthSpacing("USB", "LSB")
    End Function

    Private Function BandwidthSpacingBelow() As Double
        Return BandwidthSpacing("LSB", "USB")
    End Function

    ''' <summary>
    ''' The passband on one side of the dial: the SSB width in the mode whose sideband lies there,
    ''' none in the other sideband, the narrow or wide half-width in any other mode.
    ''' </summary>
    Private Function BandwidthSpacing(ByVal sidebandHere As String, ByVal sidebandThere As String) As Double
        Select Case Radio.Mode
            Case sidebandHere : Return SpectrumData.CQSSBWidth()
            Case sidebandThere : Return 0
            Case Else : Return If(Radio.IsBandwidthNarrow, 0.125, 0.25)
        End Select
    End Function

    Private Function CurrentDisplayFrequency() As Double
        If Radio Is Nothing Then Return 0
        Return Radio.Frequency()
    End Function

    ''' <summary>A spot's label colour: CQ, multiplier, dupe or workable station.</summary>
    Private Function CallColor(ByVal spot As PacketSpot) As Color
        If spot.IsCQ() Then Return CQColor
        If spot.IsDupe() Then Return DupeColor
        If spot.IsMult() Then Return MultColor
        If spot.IsWorkable() Then Return QColor
        Return Spectrum.ForeColor
    End Function

    ''' <summary>The frequency (kHz) at a point of the chart or the waterfall, 0 outside the scale.</summary>
    Private Function FrequencyAt(ByVal p As Point, ByVal onWaterfall As Boolean) As Double
        If Spectrum.ChartAreas.Count = 0 Then Return 0
        With Spectrum.ChartAreas(0).AxisX
            Dim lo As Double = .Minimum, hi As Double = .Maximum
            If hi <= lo Then Return 0
            If IsBarChart() Then
                Dim h As Integer = If(onWaterfall, Waterfall.Height, Spectrum.Height)
                If h <= 1 Then Return 0
                Dim f As Double = p.Y / (h - 1)
                If Not AlleRelCommon.IsReverseUpDown Then f = 1 - f
                Return lo + f * (hi - lo)
            End If
            Dim left As Double = .ValueToPixelPosition(lo), right As Double = .ValueToPixelPosition(hi)
            If right = left Then Return 0
            Return lo + (p.X - left) / (right - left) * (hi - lo)
        End With
    End Function

#End Region

End Class
End Namespace
