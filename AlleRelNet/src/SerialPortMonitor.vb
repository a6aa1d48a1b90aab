Imports System.Drawing
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>
''' Shows what goes through the ports of CWIFMain while it is open: text written to a port
''' ("port &lt;") and received from it ("port &gt;").
''' </summary>
Public Class SerialPortMonitor
    Inherits SingletonWinform

    Private ReadOnly Traffic As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .Font = New Font(FontFamily.GenericMonospace, 9.0!)}
    Private ReadOnly watched As New List(Of PortManager)

    Public Sub New()
        Name = "SerialPortMonitor"
        Text = "Serial Port Monitor"
        ClientSize = New Size(520, 300)
        Controls.Add(Traffic)
        If CWIFMain.PortMgr IsNot Nothing Then
            For Each mgr As PortManager In CWIFMain.PortMgr
                If mgr Is Nothing Then Continue For
                mgr.IsLogging = True
                AddHandler mgr.PortWrite, AddressOf PortWrite
                AddHandler mgr.PortRead, AddressOf PortRead
                watched.Add(mgr)
            Next
        End If
    End Sub

    Private Sub PortWrite(ByVal text As String)
        Append(" < " & text)
    End Sub

    Private Sub PortRead(ByVal text As String)
        Append(" > " & text)
    End Sub

    Private Sub Append(ByVal line As String)
        If IsDisposed OrElse Not IsHandleCreated Then Return
        BeginInvoke(Sub()
                        Traffic.AppendText(Format(Now, "HH:mm:ss.fff") & line.Replace(vbCr, "\r").Replace(vbLf, "\n") & vbLf)
                        If Traffic.TextLength > 200000 Then Traffic.Text = Traffic.Text.Substring(100000)
                    End Sub)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        For Each mgr As PortManager In watched
            mgr.IsLogging = False
            RemoveHandler mgr.PortWrite, AddressOf PortWrite
            RemoveHandler mgr.PortRead, AddressOf PortRead
        Next
        watched.Clear()
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
