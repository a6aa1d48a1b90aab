' Declares delegate signatures nested in EntryWindow, all private to the form except AddPSFunc,
' together with a NumericUpDown subclass whose mouse-wheel handling is switched off.
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports AlleRel.Net

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    Private Delegate Sub btnstopclickDelegate(ByVal aobj As Object, ByVal aevents As EventArgs)
    Private Delegate Sub SetMode(ByVal aMode As String)
    Private Delegate Sub AltT()
    Private Delegate Sub MessageArrived(ByVal aStr As String, ByVal aColor As Color)
    Private Delegate Sub StringSubstitute(ByVal aString As String)
    Private Delegate Sub DisplayBPColors()
    Private Delegate Sub RadioCommand(ByRef aStr As String)
    ''' <summary>
    ''' Several parameters are ByRef, so a method called directly through this delegate can change
    ''' the caller's variables.
    ''' </summary>
    Private Delegate Sub SetFreq(ByVal AFreq As Double, ByVal radionr As Integer, ByRef MakeActive As Boolean, ByRef IsLeaveSplit As Boolean, ByRef SwitchVFOB4SettingFreq As Boolean, ByRef RemoveIcomCmds As Boolean, ByVal UseFocusInvoker As Boolean)
    Private Delegate Sub QsyReceiverDelegate(ps As PacketSpot, SO2VMakeActive As Boolean)
    Private Delegate Sub SpacePressedDelegate()
    Private Delegate Sub DataArrival(ByVal stn As MultiStation, ByVal dataType As String, ByVal dataStr As String)
    Private Delegate Sub PacketSpotDeleteDelegate(ByVal callsign As String, ByVal freq As Double)
    Private Delegate Sub StopPlayDelegate()
    Private Delegate Sub StationSpottedArrived(spots As IEnumerable(Of PacketSpot))
    Private Delegate Sub NIMBAppendText(str As String, aColor As Color, Clear As Boolean)
    Private Delegate Sub SetDotColorsDelegate()
    Private Delegate Sub HandleCommFunc(ByVal PortNum As Integer)
    Private Delegate Sub Ocomm()
    Private Delegate Sub MultiLogDelegate(ByVal aFunc As String, ByVal aStr As String)
    Private Delegate Sub StopSendingDelegate(ByRef KeepRepeat As Boolean, ByVal EscPressed As Boolean)
    Private Delegate Sub UpdateBdPanel()

    ''' <summary>
    ''' Being Public, this type can be used outside EntryWindow to hold a method that takes a
    ''' PacketSpot.
    ''' </summary>
    Public Delegate Sub AddPSFunc(ByVal ps As PacketSpot)
End Class

Public Class CYRETECNumericUpDown
    Inherits NumericUpDown

    ''' <summary>
    ''' The empty override skips the base handling, so scrolling over the control neither changes
    ''' its value nor raises the MouseWheel event.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        ' do nothing
    End Sub
End Class

End Namespace
