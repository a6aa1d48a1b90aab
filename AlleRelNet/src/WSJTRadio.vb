Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>
''' The companion of a digital program for one radio: starts the program the settings name
''' (WSJTJTDXPath1/2 with WSJTJTDXCmdline1/2) unless it runs already, shows its state, and passes
''' orders (JTTY commands such as &lt;ABORT&gt;) to it over the radio's logging link.
''' </summary>
Public Class WSJTRadio
    Inherits Form

    ''' <summary>The kind of a message on the link (TcpMessage).</summary>
    Public Enum TcpMessageType
        Command = 0
    End Enum

    Private hostForm As Form
    Private radioNr As Integer = 1
    Private program As Process
    Private ReadOnly State As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        ClientSize = New Size(300, 60)
        ShowInTaskbar = False
        Controls.Add(State)
    End Sub

    Public Sub InitializeHostForm(ByVal aHostForm As Form, ByVal aRadioNr As Integer)
        hostForm = aHostForm
        radioNr = aRadioNr
        Name = "WSJTRadio" & radioNr
        Text = "Digital program - radio " & radioNr
        If hostForm IsNot Nothing AndAlso Not hostForm.IsDisposed Then Owner = hostForm
        DigitalMMTYIo.WSJTRadioNr = CShort(radioNr)
        DigitalMMTYIo.WSJTRadioisLoaded = True
        Dim path As String = GetCYRETECSetting("WSJTJTDXPath" & radioNr, "Not Set")
        Dim arguments As String = GetCYRETECSetting("WSJTJTDXCmdline" & radioNr, "Not Set")
        If arguments = "Not Set" Then arguments = ""
        Try
            If path = "Not Set" OrElse Not IO.File.Exists(path) Then
                State.Text = "No program set for radio " & radioNr
            ElseIf Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(path)).Length > 0 Then
                State.Text = IO.Path.GetFileName(path) & " is running"
            Else
                program = Process.Start(New ProcessStartInfo(path, arguments) With {.UseShellExecute = False, .WorkingDirectory = IO.Path.GetDirectoryName(path)})
                State.Text = IO.Path.GetFileName(path) & " started"
            End If
        Catch ex As Exception
            State.Text = "Could not start " & path
            HandleError(ex, "", "WSJTRadio " & path, "")
        End Try
    End Sub

    ''' <summary>Sends an order to the digital program on the radio's logging link.</summary>
    Public Sub JTTYTCPOutput(ByVal command As String)
        Dim link As WSJTCode = If(radioNr = 2, DigitalMMTYIo.WSJTCode2, DigitalMMTYIo.WSJTCode1)
        If link IsNot Nothing Then link.SendToLinkedPrograms(command)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        DigitalMMTYIo.WSJTRadioisLoaded = False
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
