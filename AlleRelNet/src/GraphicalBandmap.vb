' Holds the shared state of a partial bandmap class: pens, graphics surfaces, frequency tracking
' values, button and label collections, painting flags and per-station concurrent dictionaries,
' with no methods of its own.
Imports System.Collections.Concurrent
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic.PowerPacks

Namespace AlleRel.Net
Partial Public Class GraphicalBandmap

    ''' <summary>
    ''' Matches the GDI SRCCOPY raster operation, which copies source pixels straight to the
    ''' destination.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020
    Dim MessageLabelLastShown As Integer

    Friend WithEvents DialTrackingTimer As System.Windows.Forms.Timer

    Public pm As PacketSpotManager
    Public oldfreq As Double
    Public oldradiofreq As Double
    Public OldCQFreq As Double
    Public OldQSXFreq As Double
    Public OldFreqBand As Integer
    Dim myowner As Long

    Dim ForcePaintBandmap As Boolean
    Dim AssumedBandwidth As String

    Private bandmapMessage As String

    Private blackPen As Pen
    Private redPen As Pen
    Private OutOfBandPen As Pen
    Private CWPen As Pen
    Private SSBPen As Pen
    Private NetworkedStationPen As Pen
    Private DigiPen As Pen
    Private AltColorPen As Pen
    Private RxColorPen As Pen
    Private TxColorPen As Pen

    Dim f As Graphics, g As Graphics

    Dim SelectedPacketSpot As PacketSpot
    Dim IsMenuItemInProgress As Boolean

    ''' <summary>
    ''' As a constant it is fixed at compile time, unlike Numbuttons, which is a separate field that
    ''' can change.
    ''' </summary>
    Const Maxbuttons As Integer = 36
    Dim Numbuttons As Integer
    Dim RadioButtons() As System.Windows.Forms.Button

    Public baseFreq As Double
    Public oldbaseFreq As Double
    Public MaxFreq As Double

    Dim StepSize As Long
    Dim LastStepSize As Double
    Dim lastfreq As Double
    Dim LastFrequencyPainted As Double
    Dim ForceTicks As Boolean
    Dim ClickIndex As Short

    Dim Initializing As Boolean
    Dim AlreadyPainting As Boolean

    Private Line1X1 As Integer
    Private Line1Y1 As Integer

    Dim Callsign As LabelCollection
    Dim Freqlbl As LabelCollection

    Dim AdjustedSmallFont As Font
    Dim AdjustedBoldFont As Font

    Dim IsFormLoaded As Boolean

    Private aNIMB As NonIntrusiveMsgBox
    Dim LastPaint As Integer

    ''' <summary>
    ''' ConcurrentDictionary allows reads and writes from several threads without external locking;
    ''' both dictionaries are keyed by string, one holding a frequency and one a label per key.
    ''' </summary>
    Dim dictRemoteStationPreviouslyPaintedAtFreq As ConcurrentDictionary(Of String, Double)
    Dim dictRemoteStationArrowLabel As ConcurrentDictionary(Of String, Label)
    Public dict

#Region "Bandmap Helper Functions"

    ''' <summary>
    ''' Standard Windows message that turns a window's redrawing off or back on.
    ''' </summary>
    Const WM_SETREDRAW = 11

#End Region

End Class
End Namespace
