' Declares the designer half of the AvailableMultsAndQs form. It releases the designer component
' container when the form is disposed. It declares the menu items, list columns, timers, buttons
' and radio interfaces as WithEvents fields, along with the form's state fields. Band and radio
' choices share one Integer bit layout: the two low bits pick the radio, bits 2 through 27 hold
' one flag per band, and bits 28 to 30 carry radio-number and spot-to-radio flags. Mode choices
' use a separate set of single-bit flags that combine with Or.
Imports System.ComponentModel
Imports System.Threading
Imports System.Data.SQLite
Imports System.Collections.Concurrent
Imports System.Runtime.InteropServices
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime.Caching
Imports BrightIdeasSoftware
Imports AlleRel.Net
Imports System.Runtime.CompilerServices

Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs if disposing the component
        ' container throws, so the base form always gets to release its own resources.
        Try
            ' The container is only disposed on an explicit Dispose call (disposing True), not
            ' during finalization. The Nothing check covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these controls WithEvents lets handlers be attached with Handles clauses and
    ''' re-attached whenever a field is reassigned. Each field is Nothing until it is assigned, so
    ''' code must not touch them before the form's controls are created.
    ''' </summary>
    Friend WithEvents mnu_DeleteSpot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_BlacklistCall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_BlacklistSpotter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_AdvancedSO2V As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_EnableRightClickOnSpot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_So2rFocusFollowsSpot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_TurnRotor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ShowQsAndMults As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SetBands As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BandModeButton As System.Windows.Forms.Button
    Friend WithEvents MultsQsButton As System.Windows.Forms.Button
    Friend WithEvents mnu_SummaryTableBands As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ShowSummaryPanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSizer As System.Windows.Forms.NumericUpDown
    Friend WithEvents OlvColumn1 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn2 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn3 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn4 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn5 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn6 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn8 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents OlvColumn9 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents HotItemToolTipTimer As System.Windows.Forms.Timer
    Friend WithEvents HotItemStartTimer As System.Windows.Forms.Timer
    Friend WithEvents mnu_AutoResizeColumns As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Notes As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Points As BrightIdeasSoftware.OLVColumn
    Friend WithEvents TimeStamp As BrightIdeasSoftware.OLVColumn
    Friend WithEvents SumTbl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PreferredSpotter As BrightIdeasSoftware.OLVColumn
    Friend WithEvents SpecialCallSpot As BrightIdeasSoftware.OLVColumn
    Friend WithEvents HeardRecently As BrightIdeasSoftware.OLVColumn
    Friend WithEvents RecentSpotTimer As System.Windows.Forms.Timer
    Friend WithEvents mnu_QSYToTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PauseLabel As System.Windows.Forms.Label
    Friend WithEvents ProcessSpotsTimer As System.Windows.Forms.Timer
    Friend WithEvents ColumnHeaderMenu As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' The OLVColumn fields around this line are ObjectListView columns. MultList is typed as the
    ''' project's NoHeaderMenuOLV, not as a stock ObjectListView.
    ''' </summary>
    Friend WithEvents MultList As AlleRel.Net.NoHeaderMenuOLV
    Friend WithEvents mnu_Call As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Freq As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Mode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Dir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Mlt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_TS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Spotter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Grid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Sun As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Pts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Star As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Heart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Heard As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Both radio fields are WithEvents, so the form can handle events raised by either radio.
    ''' SelectedRadio, declared below, holds a reference of the same RadioInterface type.
    ''' </summary>
    Friend WithEvents FocusRadio As RadioInterface
    Friend WithEvents NonFocusRadio As RadioInterface
    Friend WithEvents AppStyler As ApplicationStyles

    ''' <summary>
    ''' Because the field is Shared, every instance of this form locks on the same object. Any code
    ''' that uses SyncLock on it is therefore serialized across all instances and threads, not just
    ''' within one form.
    ''' </summary>
    Shared AMQLock As New Object
    Private IsClosing As Boolean
    Public CachedHandle As IntPtr
    Private pointsWorkerThread As Thread
    Private IsPointsWorkerThreadRunning As Boolean
    Private overlaytext As String
    Private overlay As TextOverlay
    Private myowner As Integer
    Private Sort_Order As SortOrder
    Private SecondarySort_Order As SortOrder
    Private LastSortColumn As OLVColumn
    Private LastSecondarySortColumn As OLVColumn
    Private NonFocusLastband As Single
    Private FocusLastband As Single
    Private StartedSumTblCounting As Boolean
    Private SelectedRadio As RadioInterface
    Private LastVisableButton As Int16
    Private LastPacketSpotCallsign As String
    ''' <summary>
    ''' Band table used to display on the comboband button and label
    ''' </summary>
    ''' <remarks></remarks>
    Private LabelBands() As String
    Private LabelTags() As Single
    Private ButtonModes() As String
    Private CurrentContestStr As String
    Private CancelMenuOpen As Boolean
    Private IsFormLoaded As Boolean
    Private BandButtonDisplay As Integer
    Private IsShowSummaryPanel As Boolean
    Private NumProcessors As Long
    Private IgnoreSpotTimer As Boolean
    Private WheelDown As Boolean
    Private LastStn_Call As String
    Private LastStn_Freq As Double
    Private LastStn_Mode As String
    Private LastStnAdd_Call As String
    Private LastStnAdd_Freq As Double
    Private LastStnAdd_Mode As String
    Private LastStnAdd_IsMult As Boolean
    Private PreferredRadioBand As Single
    Private PreferredRadio As Byte

    Private hoveredRowIndex As Integer
    Private LastHoverPS As PacketSpot
    Private HoverY As Integer
    Private IsAMQShuttingDown As Boolean
    Private aNIMB As NonIntrusiveMsgBox
    Private ClickInfo As ListViewHitTestInfo
    Private SpotToDelete As PacketSpot
    Public inst As Integer
    Private mbd As Integer
    Private MyBandsMode As BandSelectionDialog
#Region "Subs"

    ''' <summary>
    ''' Layout of the band/radio selection word. Bits 0-1 pick the radio (0 = all, 1 = focus, 2 =
    ''' non-focus), and RadioBitMask (&amp;H3) extracts them. BandBitMask is Not &amp;H3, so it
    ''' keeps every bit from 2 up, including RadioNr1, RadioNr2 and SpottoRadio. Example:
    ''' &amp;H10000015 And RadioBitMask = 1 (focus radio), and &amp;H10000015 And BandBitMask =
    ''' &amp;H10000014, which is RadioNr1 + Band_3 + Band_1.
    ''' </summary>
    Const AllRadioBand As Integer = &H0
    Const RadioBitMask As Integer = &H3
    Const BandBitMask As Integer = Not RadioBitMask

    Const FocusRadioBand As Integer = &H1
    Const NonFocusRadioBand As Integer = &H2

    ''' <summary>
    ''' Each band takes one bit, starting just above the two radio bits. Band_1 = &amp;H4, Band_2 =
    ''' &amp;H8, and so on up to Band_26 = &amp;H1 &lt;&lt; 27 = &amp;H8000000. Any set of bands can
    ''' be Or-ed into one value without overlapping the radio selection.
    ''' </summary>
    Const Band_1 As Integer = &H1 << 2
    Const Band_2 As Integer = &H1 << 3
    Const Band_3 As Integer = &H1 << 4
    Const Band_4 As Integer = &H1 << 5
    Const Band_5 As Integer = &H1 << 6
    Const Band_6 As Integer = &H1 << 7
    Const Band_7 As Integer = &H1 << 8
    Const Band_8 As Integer = &H1 << 9
    Const Band_9 As Integer = &H1 << 10
    Const Band_10 As Integer = &H1 << 11
    Const Band_11 As Integer = &H1 << 12
    Const Band_12 As Integer = &H1 << 13
    Const Band_13 As Integer = &H1 << 14
    Const Band_14 As Integer = &H1 << 15
    Const Band_15 As Integer = &H1 << 16
    Const Band_16 As Integer = &H1 << 17
    Const Band_17 As Integer = &H1 << 18
    Const Band_18 As Integer = &H1 << 19
    Const Band_19 As Integer = &H1 << 20
    Const Band_20 As Integer = &H1 << 21
    Const Band_21 As Integer = &H1 << 22
    Const Band_22 As Integer = &H1 << 23
    Const Band_23 As Integer = &H1 << 24
    Const Band_24 As Integer = &H1 << 25
    Const Band_25 As Integer = &H1 << 26
    Const Band_26 As Integer = &H1 << 27

    ''' <summary>
    ''' These three flags follow Band_26 in bits 28 to 30, so SpottoRadio = &amp;H40000000. Bit 31,
    ''' the sign bit of Integer, is never assigned, so every constant in this layout is positive.
    ''' </summary>
    Const RadioNr1 As Integer = &H1 << 28
    Const RadioNr2 As Integer = &H1 << 29
    Const SpottoRadio As Integer = &H1 << 30


    ''' <summary>
    ''' Mode flags form their own word, with one bit per mode: CW 1, phone 2, RTTY 4, PSK 8, radio
    ''' &amp;H10, contest &amp;H20. For example, CWMode Or RttyMode = 5. AllModes is zero and means
    ''' no mode bit is set. A test like value And AllModes always gives 0, so only value = AllModes
    ''' can detect it.
    ''' </summary>
    Const AllModes As Integer = &H0
    Const CWMode As Integer = &H1
    Const PhoneMode As Integer = &H2
    Const RttyMode As Integer = &H4
    Const PskMode As Integer = &H8
    Const RadioMode As Integer = &H10
    Const ContestMode As Integer = &H20

    Private IsModeAll As Boolean
    Private IsModeCw As Boolean
    Private IsModePhone As Boolean
    Private IsModeRtty As Boolean
    Private IsModePsk As Boolean
    Private IsModeRadio As Boolean
    Private IsModeContest As Boolean

    Private IsChangingBandSelection As Boolean

    Const PhoneStringConst As String = "PH"
    Private Const ColumnWidthConst As Int16 = 5
    Private Const LabelHeightConst As Int16 = 5
    Private Const TopOfUsableWindowConst As Integer = 35

    Private TlpBp_Width As Int16
    Private TlpBp_X As Int16
    Private NextSortTime As Long


    ''' <summary>
    ''' These arrays are declared without bounds, so they are Nothing until they are sized or
    ''' assigned. Indexing one before that throws a NullReferenceException.
    ''' </summary>
    Private Mults() As Integer
    Private Qs() As Integer
    Private TotalQsPerBand() As Integer
    Private baseFont As Font
    Private boldfont As Font
    ''' <summary>
    ''' Like the arrays above, the list and the spot buffer are Nothing until created. Any code that
    ''' adds to or reads them must run after they are constructed.
    ''' </summary>
    Private OLVSpots As List(Of PacketSpot)
    Private spotBuffer As SpotQueue


    Private NeedToSort As Boolean
    Private LastUserSelectedSpot As PacketSpot
    Private _LastUserSelectedSpotIndex As Integer
    Private _ps_SaveSelectedSpot As PacketSpot
    Private LastClick As Long
    ''' <summary>
    ''' Because this field is typed As Object, member calls on it are late-bound and resolved at run
    ''' time. That only compiles with Option Strict Off, and a wrong member name fails at run time
    ''' rather than at compile time.
    ''' </summary>
    Public dict As Object
#End Region

    Private RowBorderDecor As RowBorderDecoration
    Private rbd As RowBorderDecoration
    Private ItalicizedFont As Font
    Private emptyMsgLabel As Label

End Class
End Namespace
