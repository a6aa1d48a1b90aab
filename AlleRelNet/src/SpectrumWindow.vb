' Declares one part of the partial SpectrumWindow form: the designer-managed controls for its
' context menu and settings tabs, plus private state for the chart series, colours, bitmaps,
' drawing surfaces, a radio link and a SpyClient. No methods appear here. All parts of a partial
' class share one set of fields, so any part of SpectrumWindow can read or reassign what is
' declared here. The Charting import lets Series be named without its namespace.
Imports System.Windows.Forms.DataVisualization.Charting
Imports AlleRel.Net.SDRSharp.FrontEnds.SpyServer

Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SpectrumWindow
    Inherits CYRETECBaseForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The Windows Forms Designer maintains these fields. Handles clauses bind to a WithEvents
    ''' field by its name, so renaming one means updating every clause and reference that uses the
    ''' old name.
    ''' </summary>
    Friend WithEvents SpectrumContextStrip As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' Friend access lets any code in this assembly, not only the form itself, reach these controls
    ''' directly.
    ''' </summary>
    Friend WithEvents ResetMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssociatedRadioMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Radio1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Radio2MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpectumSourceMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceRadio1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceRadio2MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceSendingToPortMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ToolStripTextBox hosts an editable text box inside the menu, so its Text property holds
    ''' whatever the user typed, as a String.
    ''' </summary>
    Friend WithEvents InputSourceNameMenuItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents RelayOptionsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoRelayOptionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelayOnPortMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelayPortMenuItemTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ReverseFrequencyScaleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteThisWindowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenANewWindowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceNameMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExternalSourceMenuItem As System.Windows.Forms.ToolStripTextBox
    ''' <summary>
    ''' One ToolTip component can serve many controls: each control's tip text is set through the
    ''' ToolTip's SetToolTip method, not through a property on the control.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FindCQFreqAboveMenuItiem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindCQFreqBelowMenuItiem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowStatsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetScreenSizeFactorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripFactor1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripFactor2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripFactor3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SIgnalDecayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FastDecayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MediumDecayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SlowDecayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToggleBackgroundColorMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AntiSmearMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpotStatus As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowDupes As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents AirspySourceLabel As System.Windows.Forms.Label
    Friend WithEvents AirspyConnectionAddress As System.Windows.Forms.TextBox
    Friend WithEvents AirspyConnect As System.Windows.Forms.Button
    Friend WithEvents IFFrequencyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AirspyIFFreqLabel As System.Windows.Forms.Label
    Friend WithEvents RespectModeSubbandsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents DLLComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ReverseIQCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IQViaExtIODllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FrequencyBinsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ShowHideGUIButton As System.Windows.Forms.Button
    Friend WithEvents SampleRateLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayBinsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents StoppedLabel As System.Windows.Forms.Label
    Friend WithEvents IC7610IQViaFTDIDLL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CQFreqButton As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents FixedFreqMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CenterButton As System.Windows.Forms.Button
    Friend WithEvents SDRServerConnectionAddress As System.Windows.Forms.TextBox
    Friend WithEvents UseSDRServerCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents SeparatorLine As System.Windows.Forms.PictureBox
    Friend WithEvents SDRServerSectionLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SDRServerConnect As System.Windows.Forms.Button
    Friend WithEvents DLLNameLabel As System.Windows.Forms.Label
    Friend WithEvents StartDLL As System.Windows.Forms.TextBox
    Friend WithEvents ShowInstantaneousMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuSetFocus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomSpotsMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Reassigning a WithEvents field moves every Handles-bound handler to the new object, and
    ''' setting it to Nothing detaches them. Swapping Radio or SpectrumData therefore needs no
    ''' AddHandler or RemoveHandler.
    ''' </summary>
    Friend WithEvents Radio As RadioInterface

    ''' <summary>
    ''' Dim at class level declares a Private field, so this field and the ones below are reachable
    ''' only from SpectrumWindow's own parts. BaseFont, being a reference type, is Nothing until
    ''' assigned.
    ''' </summary>
    Dim BaseFont As Font
    ''' <summary>
    ''' Each of these String fields starts as Nothing until it is first assigned.
    ''' </summary>
    Dim SpotStatusString As String
    Dim StaticSensitivityString As String
    Dim BarOrColumnString As String
    ''' <summary>
    ''' These Boolean fields start False and stay False until code assigns them.
    ''' </summary>
    Dim IsSnapToSignal As Boolean
    Dim IsRadio1 As Boolean
    Dim IsShowSpots As Boolean
    Dim IsHideControls As Boolean
    ''' <summary>
    ''' NoiseFloor and dbMaximum start as Nothing until they are first assigned.
    ''' </summary>
    Dim NoiseFloor As String
    Dim dbMaximum As String

    ''' <summary>
    ''' Until it is assigned, ChartType holds the enum's zero value, SeriesChartType.Point.
    ''' </summary>
    Dim ChartType As DataVisualization.Charting.SeriesChartType

    'sdr# style references to the chart series

    Dim Average As Series
    ''' <summary>
    ''' Holding each Series in its own field gives direct access to it, with no name lookup in a
    ''' chart's Series collection. Each field is Nothing until a Series is assigned to it.
    ''' </summary>
    Dim Instant As Series
    Dim Spots As Series
    Dim CurrFreq As Series
    Dim sigs As Series

    ''' <summary>
    ''' Color is a structure, so each of these fields starts as Color.Empty until assigned.
    ''' Color.Empty has an alpha of zero and so paints nothing visible.
    ''' </summary>
    Dim AverageColor As Color
    Dim InstantColor As Color
    Dim CurrentFreqColor As Color
    Dim SecondRadioColor As Color
    Dim TxColor As Color
    Dim SpotsColor As Color
    Dim SignalsColor As Color
    Dim SigsMarkerColor As Color

    ''' <summary>
    ''' Both DirectBitmap fields start as Nothing, so anything done through them needs an instance
    ''' assigned first.
    ''' </summary>
    Dim frbm As DirectBitmap
    Dim tobm As DirectBitmap


    ''' <summary>
    ''' Point is a structure, so both fields start at (0, 0) rather than Nothing.
    ''' </summary>
    Dim LastCursorFollowPosition As Point
    Dim PriorSampledCursorScreenPos As Point
    ''' <summary>
    ''' spy starts as Nothing, so calls through it need an instance assigned first.
    ''' </summary>
    Dim spy As SpyClient
    ''' <summary>
    ''' As an Integer, LastDisplay starts at 0 until it is assigned.
    ''' </summary>
    Dim LastDisplay As Integer
    ''' <summary>
    ''' A Graphics object draws only onto the surface it was created from. If that bitmap is
    ''' replaced, the Graphics has to be created again. It also holds a native handle and is
    ''' disposable.
    ''' </summary>
    Dim togr As Graphics
    ''' <summary>
    ''' frgr follows the same rules as togr: it draws only onto the surface it was created from, and
    ''' it starts as Nothing.
    ''' </summary>
    Dim frgr As Graphics
    ''' <summary>
    ''' The field starts as Nothing, so declaring it does not create a SpectrumDialog.
    ''' </summary>
    Dim SettingsDialog As SpectrumDialog
    ''' <summary>
    ''' SplitterPanel is the type of a SplitContainer's Panel1 and Panel2, so these two fields can
    ''' refer to the halves of a split without going through the container. Both start as Nothing.
    ''' </summary>
    Private _spectrumPanel As SplitterPanel
    Private _waterfallPanel As SplitterPanel

End Class
End Namespace
