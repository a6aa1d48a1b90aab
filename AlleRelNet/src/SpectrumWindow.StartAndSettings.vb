' Holds the spectrum window's display and radio-geometry state, its startup helpers, settings
' loading and shutdown. ReadSettings pushes each stored value into menu check states and into
' SpectrumData, so SpectrumData must exist first (it returns early otherwise), and it ends by
' filling the per-mode zoom table. The UI thread builds the layout once load and show finish. On
' FormClosed the window disconnects its sources, saves settings and splitter position, removes
' itself from the shared window dictionary by MyGuid, and only then drops SpectrumData. Settings
' are written through a wrapper that restores INIFileName even when writing throws.
Imports System.Windows.Forms.DataVisualization.Charting
Imports AlleRel.Net.SDRSharp.FrontEnds.SpyServer

Imports NorveNix.SharedCode

Namespace AlleRel.Net
Partial Public Class SpectrumWindow
    Inherits CYRETECBaseForm

    'This section deals with the appearance of the spectrum

    Private WasMinimized As Boolean = False

    Private WithEvents Appstyler As ApplicationStyles = AlleRelCommon.AppStyles
    Private dashValues() As Single = {20, 5}
    ''' <summary>
    ''' Alpha 235 of 255 makes the one-pixel pen nearly opaque.
    ''' </summary>
    Private bluepen As New Pen(Color.FromArgb(235, Color.DeepSkyBlue), 1)
    ''' <summary>
    ''' Alpha 128 of 255 makes the fill about half transparent, so whatever is underneath stays
    ''' visible.
    ''' </summary>
    Private CQFreqBrush As New SolidBrush(Color.FromArgb(128, Color.DeepSkyBlue))
    Private CQFreqTextBrush As New SolidBrush(Color.White)

    Public IsLoaded As Boolean = False

    Private LockObject As New Object()     ' object's type determines its ability to lock

    Private yinterval As Integer = 10
    Private yminimum As Integer = -1
    Private ymaximum As Integer = 50
    Private LastIQWarning As Long = 0
    Private LastDisplayTime As Integer = 0
    Private LoadFinishedTime As Integer = 0
    Private ToolTipDisplayedAt = 2000000000

    ''' <summary>
    ''' Upper bound 1 gives two elements, indices 0 and 1.
    ''' </summary>
    Private HeardIt() As Integer = New Integer(1) {}
    Private HeardItDecrement As Integer = 5
    Private IsShowSignals As Boolean = False
    Public IsSpectrumShuttingDown As Boolean = False
    Public WinName As String = "Unknown"
    ''' <summary>
    ''' Read once at construction with a default of 0; ReadSettings reads it again with a default of
    ''' 2, so a missing key ends up as 2 after settings load.
    ''' </summary>
    Private HighContrastBackground As Integer = Val(ReadSetting("HighContrastBackground", "0"))
    Private IsDeletingThisWindow As Boolean = False

    ' to increase efficiency when spectrum display is inactive, must ignore spectrum data until central know that user
    ' is looking at spectrum display again

    Public MyGuid As String = ""
    Private lastcrash As Integer = 99999999

    Private IgnoreSpectrumData As Boolean = False
    Public CachedHandle As IntPtr = 0

    Private MultColor As Color = AlleRelCommon.AppStyles.MultColor
    Private MultiMultColor As Color = AlleRelCommon.AppStyles.MultiMultColor
    Private DupeColor As Color = AlleRelCommon.AppStyles.DupeColor
    Private QColor As Color = AlleRelCommon.AppStyles.QColor
    Private CQColor As Color = AlleRelCommon.AppStyles.CQColor
    Private LastSpotClicked As String = ""

    ''' <summary>
    ''' Upper bound 499 gives 500 entries, indices 0 to 499; ColorInteger has the same length.
    ''' </summary>
    Private ColorArray(499) As Color
    Private ColorInteger(499) As Integer

    ' This section handles the radio relationship

    Private LeftAxis As Long = 0
    Private RightAxis As Long = 0
    Private LeftScopePixel As Long = 0
    Private RightScopePixel As Long = 0
    Private LastRightmostFreq As Double = 0
    Private LastTopmostFreq As Double = 0
    Private BarSplitterDistance As Integer = 0
    Private ColumnSplitterDistance As Integer = 0
    Private OldRadioFrequency As Double = 0
    Private WaterfallMouseFrequency As Double = 0
    Private LastCursorFollowMouseMoveTime As Long = 0
    Private PriorSampledRadioFrequency As Double = 0
    Private LastRadioFrequencyChangeTime As Long = 0
    Private LastSignalJumpFreq As Double = 0
    Private LastSignalJumpTime As Long = 0
    Private SetCursorToCenter As Boolean = False
    Private ResizingInProgress As Boolean = True
    Private OriginalBand As Single = 0
    Private OriginalLowerEdge As Double = 0
    Private OriginalHigherEdge As Double = 0
    Private ShowInstSigZeros As Boolean = False
    Private max_signal_spread As Double = 0

    ''' <summary>
    ''' Starts at the construction time rather than zero.
    ''' </summary>
    Private LastUpdate As Integer = AlleRelCommon.TimeGetTime
    Private about_to_shutdown As Boolean = False
    Private WithEvents SDRTimer As New System.Windows.Forms.Timer
    Private IsSettingsDialogOpen As Boolean = False
    Private GearIcon As String = ChrW(&HE115)
    Private Property WasBar As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Both panels' controls are copied into lists before either collection is cleared, so neither
    ''' collection is changed while it is being enumerated. Each control keeps its order within its
    ''' group, and calling this twice restores the original layout. Any exception goes to
    ''' HandleError.
    ''' </summary>
    Private Sub SwapPanels()
        Try
            Dim L1 = New List(Of Control)
            Dim L2 = New List(Of Control)
            For Each c As Control In Splitter.Panel1.Controls
                L1.Add(c)
            Next
            For Each c As Control In Splitter.Panel2.Controls
                L2.Add(c)
            Next
            Splitter.Panel1.Controls.Clear()
            Splitter.Panel2.Controls.Clear()
            For Each c In L2
                Splitter.Panel1.Controls.Add(c)
            Next
            For Each c In L1
                Splitter.Panel2.Controls.Add(c)
            Next
        Catch ex As Exception
            NorveNix.SharedCode.HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the Z1; command on the spectrum TCP link only when IsK4 is true; for other radios
    ''' nothing is sent.
    ''' </summary>
    Private Sub StartK4IfNecessary()
        If IsK4() Then
            Radio.tcpSpectrum.SendCmd("Z1;")
        End If
    End Sub

    ''' <summary>
    ''' Runs after the form has loaded and been shown, and marshals ArrangeControls onto the UI
    ''' thread through InvokeIfRequired.
    ''' </summary>
    Protected Overrides Sub DoAdditionalWorkAfterLoadAndShown()

        InvokeIfRequired(Me, AddressOf ArrangeControls)

    End Sub

    ''' <summary>
    ''' The list is cleared first, so repeated calls do not duplicate entries. Dir with a pattern
    ''' returns the first matching file name, and each later Dir() call with no arguments returns
    ''' the next one, ending with an empty string.
    ''' </summary>
    Private Sub LoadDLLComboBox()
        Dim EXTIO As String

        DLLComboBox.Items.Clear()

        EXTIO = Dir(FilePathMgr.FolderPathApplication & "\EXTIO*.dll")
        While EXTIO <> ""
            If EXTIO.Length > 0 Then
                If Not EXTIO.Contains("IC7610") Then 'Not recommended (IC7610 treated as a special case)
                    DLLComboBox.Items.Add(EXTIO)
                End If
            End If
            EXTIO = Dir()
        End While
    End Sub

    ''' <summary>
    ''' Only an ExtIOSpectrumProcessing source is initialised, and not once shutdown has begun. Any
    ''' combo box whose SelectedIndex is -1 passes Nothing as its SelectedItem.
    ''' </summary>
    Private Sub StartExtIO()
        If TypeOf (SpectrumData) Is ExtIOSpectrumProcessing Then
            If CWIFMain.IsShuttingDown Then
                Exit Sub
            End If
            SpectrumData.InitializeExtIO(FrequencyBinsComboBox.SelectedItem, DisplayBinsComboBox.SelectedItem, DLLComboBox.SelectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Each boolean setting becomes True only when its stored text equals TRUE, ignoring case, so
    ''' any other text, such as 1 or yes, reads as False.
    ''' </summary>
    Private Sub ReadSettings()

        Try
            If SpectrumData Is Nothing Then Exit Sub
            SpotStatusString = ReadSetting("SpotStatus", "All Spots")
            StaticSensitivityString = ReadSetting("StaticSensitivity", "1")
            BarOrColumnString = ReadSetting("BarOrColumn", "Auto")
            IsSnapToSignal = UCase(ReadSetting("IsSnapToSignal", "True")) = "TRUE"
            SnapToSignalMenuItem.Checked = IsSnapToSignal
            ' The default is the current value, so a missing key leaves SpectrumClickMakeActive
            ' unchanged.
            AlleRelCommon.SpectrumClickMakeActive = UCase(ReadSetting("IsSpectrumClickMakeActive", AlleRelCommon.SpectrumClickMakeActive)) = "TRUE"
            IsRadio1 = UCase(ReadSetting("IsRadio1", "False")) = "TRUE"
            ShowWaterfallMenuItem.Checked = UCase(ReadSetting("IsWaterfallShown", "True")) = "TRUE"
            IsShowSpots = UCase(ReadSetting("IsShowSpots", "True")) = "TRUE"
            IsShowSignals = UCase(ReadSetting("IsShowSignals", "True")) = "TRUE"
            ShowDupes.Checked = UCase(ReadSetting("ShowDupes", "False")) = "TRUE"
            ShowNonDupeSignals.Checked = UCase(ReadSetting("ShowNonDupeSignals", "True")) = "TRUE"
            ShowDupeSignals.Checked = UCase(ReadSetting("ShowDupeSignals", "True")) = "TRUE"
            ShowOnlyHeard.Checked = UCase(ReadSetting("ShowOnlyHeard", "False")) = "TRUE"
            ShowOnlyUnknownSignals.Checked = UCase(ReadSetting("ShowOnlyUnknownSignals", "False")) = "TRUE"
            SpectrumData.IsAntiSmear = UCase(ReadSetting("IsAntiSmear", "False")) = "TRUE"
            IsHideControls = UCase(ReadSetting("IsHideControls", "False")) = "TRUE"
            ' A missing key gives 50, but a stored NaN or a value above 100000 falls back to 3.
            NoiseFloor = ReadSetting("NoiseFloor", "50")
            If NoiseFloor = "NaN" Then
                NoiseFloor = 3
            End If
            If NoiseFloor > 100000 Then
                NoiseFloor = 3
            End If
            ShowNoiseFloorAsLine.Checked = UCase(ReadSetting("IsLineNoiseFloor", "True")) = "TRUE"
            ShowInstantaneousMenuItem.Checked = UCase(ReadSetting("IsShowInstantaneousSignals", "True")) = "TRUE"
            dbMaximum = ReadSetting("dbMaximum", "50")
            ContrastSlider.Value = Val(ReadSetting("Contrast", "60"))
            HighContrastBackground = Val(ReadSetting("HighContrastBackground", "2"))

            ' If another window already claims radio 1, this window defaults to radio 2; a stored
            ' AssociatedRadioNr still takes precedence.
            If IsAssociatedRadio1AlreadyDefined() = True Then
                SpectrumData.AssociatedRadioNr = ReadSetting("AssociatedRadioNr", 2)
            Else
                SpectrumData.AssociatedRadioNr = ReadSetting("AssociatedRadioNr", 1)
            End If

            SpectrumData.ExternalSourceName = ReadSetting("ExternalSourceName", "(Enter name by which this source will be known to other computers.)")
            ExternalSourceMenuItem.Text = SpectrumData.ExternalSourceName

            SpectrumData.SourceName = ReadSetting("SourceName", "Enter source name")
            InputSourceNameMenuItem.Text = SpectrumData.SourceName

            SpectrumData.IsRelayingSpectrum = (ReadSetting("IsRelayingSpectrum", "False").ToUpper = "TRUE")
            NoRelayOptionMenuItem.Checked = Not SpectrumData.IsRelayingSpectrum
            RelayOnPortMenuItem.Checked = SpectrumData.IsRelayingSpectrum

            SpectrumData.IPList = ReadSetting("IPList", "Enter List of IP Addresses")
            RelayPortMenuItemTextBox.Text = SpectrumData.IPList

            ' The GUID is made once per instance and kept on later reads; FormClosed uses it as
            ' the key to remove this window from the shared dictionary.
            If MyGuid = "" Then MyGuid = Guid.NewGuid().ToString()
            WinName = ReadSetting("WinName", "Unknown")

            Dim NotTooFar As Boolean = True

            SpectrumData.SourceCategory = ReadSetting("SourceCategory", "External")
            SpectrumData.SignalDecaySeconds = ReadSetting("SignalDecaySeconds", 2)

            ReverseFrequencyScaleMenuItem.Checked = UCase(ReadSetting("IsReverseFrequencyScale", "True")) = "TRUE"

            SelfSpotSignals.Checked = UCase(ReadSetting("SelfSpotSignals", "False")) = "TRUE"
            AlternateSignalDetectorMenuItem.Checked = UCase(ReadSetting("UseAlternateSignalDetector", "False")) = "TRUE"
            SpectrumData.UseAlternateSignaDetection = AlternateSignalDetectorMenuItem.Checked
            UseAlternateSSBSignalDetectorMenuItem.Checked = UCase(ReadSetting("UseAlternateSSBSignalDetector", "False")) = "TRUE"
            SpectrumData.UseAlternateSSBSignalDetection = UseAlternateSSBSignalDetectorMenuItem.Checked

            AllowSettingFixedEdgesMenuItem.Checked = UCase(ReadSetting("AllowSettingFixedEdges", "False")) = "TRUE"

            CenterModeMenuItem.Checked = UCase(ReadSetting("AirspyCenterMode", "False")) = "TRUE"
            FixedModeScrollingMenuItem.Checked = UCase(ReadSetting("AirspyScrollingMode", "True")) = "TRUE"
            FixedModeMenuItem.Checked = UCase(ReadSetting("AirspyFixedMode", "False")) = "TRUE"
            RespectModeSubbandsToolStripMenuItem.Checked = UCase(ReadSetting("RespectModeSubbands", "True")) = "TRUE"

            AirspyConnectionAddress.Text = ReadSetting("AirspyConnectionAddress", "127.0.0.1:5555")

            IFFrequencyTextBox.Text = ReadSetting("IFFrequency", "0")
            ' The text is parsed into IFFrequency and then written back with two decimals, so a
            ' parsed 455 is shown as 455.00.
            SpectrumData.IFFrequency = uDecimal(IFFrequencyTextBox.Text)
            IFFrequencyTextBox.Text = SpectrumData.IFFrequency.ToString("F2")

            ' Values below 1 are clamped, so a stored 0 becomes 1. Non-numeric text makes CInt
            ' throw, which skips the remaining settings and reaches HandleError.
            SpectrumData.ExtIOZoomFactor = Math.Max(1, CInt(ReadSetting("ExtIOZoomFactor", 1)))
            ' FindString returns -1 when no item starts with the stored text, which leaves the box
            ' with no selection.
            FrequencyBinsComboBox.SelectedIndex = FrequencyBinsComboBox.FindString(ReadSetting("FrequencyBins", "65536"))
            ' Windows replaces the selected text only in a box that has its window (the I/Q tab
            ' shown); Mono replaced it in any, so every load asked the source for 1048576 bins.
            If FrequencyBinsComboBox.IsHandleCreated Then FrequencyBinsComboBox.SelectedText = "1048576"
            DisplayBinsComboBox.SelectedIndex = DisplayBinsComboBox.FindString(ReadSetting("DisplayBins", "1024"))
            DLLComboBox.SelectedIndex = DLLComboBox.FindString(ReadSetting("SelectedDLL", ""))
            SpectrumData.IsIQReversed = ReverseIQCheckBox.Checked

            ' This takes the checkbox's state as it stands at this point; the stored UseSDRServer
            ' value is applied to the checkbox further down.
            SpectrumData.UseSDRServer = UseSDRServerCheckbox.Checked
            SpectrumData.SDRServerConnectionAddress = ReadSetting("SDRServerConnectionAddress", "127.0.0.1")
            SDRServerConnectionAddress.Text = SpectrumData.SDRServerConnectionAddress
            SpectrumData.StartDLLFileName = ReadSetting("StartDLLFileName", "")
            If SpectrumData.UseSDRServer Then
                ' A stored DLL name passes through FindSpectrumDLL only when the SDR server is in
                ' use.
                SpectrumData.StartDLLFileName = FindSpectrumDLL(SpectrumData.StartDLLFileName)
            End If

            StartDLL.Text = SpectrumData.StartDLLFileName
            SpectrumData.AirspyRefLevel = ReadSetting("AirspyRefLevel", 255)

            UseSDRServerCheckbox.Checked = UCase(ReadSetting("UseSDRServer", "False")) = "TRUE"

            ' An External source with a start DLL name turns the checkbox on, whatever
            ' UseSDRServer says.
            If SpectrumData.SourceCategory = "External" And SpectrumData.StartDLLFileName.Length > 0 Then
                UseSDRServerCheckbox.Checked = True
            End If

            SpectrumData.WhichSpots = ReadSetting("WhichSpots", "All")
            SpectrumData.WhichRedSignalMarkers = ReadSetting("WhichRedSignalMarkers", "All")

            ReadZoomByMode()
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Adds CW, SSB and DIGI zoom entries, each defaulting to 1 when unset.
    ''' </summary>
    Private Sub ReadZoomByMode()
        With SpectrumData
            .ZoomByModeDictionary.Add("CW", Val(ReadSetting("CWZoom", 1)))
            .ZoomByModeDictionary.Add("SSB", Val(ReadSetting("SSBZoom", 1)))
            .ZoomByModeDictionary.Add("DIGI", Val(ReadSetting("DIGIZoom", 1)))
        End With
    End Sub

    ''' <summary>
    ''' Sources are disconnected and closed first, and settings are written while SpectrumData is
    ''' still set. SpectrumData is cleared last because the calls above go through it. Any exception
    ''' goes to HandleError, so the steps after it are skipped.
    ''' </summary>
    Private Sub SpectrumWindow_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            SpyDisconnect()
            SpectrumData.CloseSDRServer(False)

            titleSvc?.Detach()

            WriteSettings()
            SaveSplitter()
            Dim SWTemp As SpectrumWindow = Nothing
            ' TryRemove returns False without throwing when the key is absent; the removed window
            ' placed in SWTemp is not used.
            AlleRelCommon.SpectrumWindowDictionary.TryRemove(MyGuid, SWTemp)
            If IsDeletingThisWindow Then
                ' This runs after WriteSettings, so a deleted window's section is removed even
                ' though it was just written.
                RemovePrivateProfileSection(WindowSectionName(), INIFileName)
            End If
            ' Only frbm is tested, and both bitmaps are disposed together.
            If Not frbm Is Nothing Then
                frbm.Dispose()
                tobm.Dispose()
            End If
            SpectrumData = Nothing
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the distance for the current chart type, bar or column, is saved at close.
    ''' </summary>
    Private Sub SaveSplitter()
        If IsBarChart() Then
            WriteSetting("BarSplitterDistance", BarSplitterDistance)
        Else
            WriteSetting("ColumnSplitterDistance", ColumnSplitterDistance)
        End If
    End Sub

    ''' <summary>
    ''' Make sure INIFileName shadowed variables are maintained 
    ''' </summary>
    Private Sub WriteSettings()
        ' INIFileName is saved before the write and restored in Finally. The empty Catch swallows
        ' any failure from WriteSettingsPrim, so it never reaches the caller's error handling.
        Dim SaveINIFileName As String = INIFileName
        Try
            WriteSettingsPrim()
        Catch
        Finally
            INIFileName = SaveINIFileName
        End Try
    End Sub

End Class
End Namespace
