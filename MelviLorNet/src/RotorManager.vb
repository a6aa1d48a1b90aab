Imports System.Net
Imports System.Text
Imports System.Xml.Linq
Imports NorveNix

''' <summary>
''' The rotors on Com1..Com16 and the logger's link: orders come as XML datagrams on UDP
''' StartPort (12040), headings go back as description@tenths to UDP 13010 at each of ipaddrs.
''' </summary>
Friend Class RotorManager
    Public Const HeadingPort As Integer = 13010
    Private ReadOnly rotorList(16) As Rotor
    Private ReadOnly listener As CYRETECUdpClient
    Private ReadOnly sender As New CYRETECUdpClient(AddressOf IsNetworkTracingEnabledCheck, AddressOf LogUdpNetworkTraceMessageIfEnabled)
    Public StartPort As Integer
    ''' <summary>The logger's window handle, 0 until it sends one.</summary>
    Public Hwnd As Long

    Public Sub New()
        StartPort = CInt(Val(GetPrivateSetting("Settings", "StartPort", "12040")))
        ipaddrs = Split(GetPrivateSetting("Settings", "HeadingTo", "127.0.0.1"), " ")
        PollSeconds = CSng(Val(GetPrivateSetting("Settings", "PollSeconds", "1")))
        RotationLimit = CShort(Val(GetPrivateSetting("Settings", "RotationLimit", "360")))
        For i As Short = 1 To 16
            rotorList(i) = New Rotor(i)
            rotorList(i).OpenPort()
        Next
        listener = New CYRETECUdpClient(StartPort, AddressOf IsNetworkTracingEnabledCheck, AddressOf LogUdpNetworkTraceMessageIfEnabled)
    End Sub

    ''' <summary>Takes the logger's orders, those sent since the port opened first; the main window calls it once its handle exists.</summary>
    Public Sub Listen()
        listener.BeginReceive(AddressOf HandleDatagram, Nothing)
    End Sub

    ''' <summary>The rotor of Com i, for 1..16 never Nothing.</summary>
    Default Public ReadOnly Property Item(ByVal i As Integer) As Rotor
        Get
            Return rotorList(i)
        End Get
    End Property

    ''' <summary>The rotor of Com i, or Nothing when that port was never set up.</summary>
    Public Function RotorFor(ByVal i As Integer) As Rotor
        If rotorList(i).RotorType < 0 Then Return Nothing
        Return rotorList(i)
    End Function

    Public Sub WriteStartPort(ByVal port As Integer)
        WritePrivateProfileString("Settings", "StartPort", CStr(port), INIFileName)
    End Sub

    ''' <summary>The set-up rotors whose description is the name, or all of them for "*".</summary>
    Private Function RotorsNamed(ByVal name As String) As IEnumerable(Of Rotor)
        name = Trim(name)
        Return rotorList.Skip(1).Where(Function(r) r.RotorType > 0 AndAlso (name = "*" OrElse String.Equals(r.Description, name, StringComparison.OrdinalIgnoreCase)))
    End Function

    Private Sub HandleDatagram(ByVal state As IAsyncResult)
        Dim remote As New IPEndPoint(IPAddress.Any, 0)
        Dim bytes As Byte()
        Try
            bytes = listener.EndReceive(state, remote)
        Catch ex As ObjectDisposedException
            Exit Sub
        End Try
        Try
            HandleMessage(Encoding.ASCII.GetString(bytes))
        Catch ex As Exception
            LogError("Rotor order not understood: " & ex.Message)
        End Try
        Try
            listener.BeginReceive(AddressOf HandleDatagram, Nothing)
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>
    ''' Obeys one order of the logger: goazi (turn), stop, hwnd, stopprogram, or a list of
    ''' colours (FormBackColor, ButtonBackColor).
    ''' </summary>
    Private Sub HandleMessage(ByVal text As String)
        Dim msg As XElement = XElement.Parse(text)
        If msg.Element("goazi") IsNot Nothing Then
            Dim bearing As Double = Val(msg.Element("goazi").Value)
            Dim offset As Double = Val(CStr(msg.Element("offset")))
            Dim bidirectional As Boolean = Val(CStr(msg.Element("bidirectional"))) <> 0
            For Each r As Rotor In RotorsNamed(CStr(msg.Element("rotor")))
                r.GoAzi(r.TargetFor(bearing, offset, bidirectional))
            Next
        ElseIf msg.Element("stop") IsNot Nothing Then
            For Each r As Rotor In RotorsNamed(CStr(msg.Element("stop").Element("rotor")))
                r.StopRotor()
            Next
        ElseIf msg.Element("hwnd") IsNot Nothing Then
            Hwnd = CLng(Val(msg.Element("hwnd").Value))
        ElseIf msg.Element("stopprogram") IsNot Nothing Then
            If MainRotorForm IsNot Nothing Then MainRotorForm.BeginInvoke(New MethodInvoker(AddressOf MainRotorForm.Close))
        Else
            For Each e As XElement In msg.DescendantsAndSelf()
                Select Case e.Name.LocalName.ToLowerInvariant()
                    Case "formbackcolor" : FormBackColor = ColorFrom(e.Value)
                    Case "buttonbackcolor" : ButtonColor = ColorFrom(e.Value)
                End Select
            Next
            If MainRotorForm IsNot Nothing Then MainRotorForm.BeginInvoke(New MethodInvoker(Sub() SetColors(MainRotorForm)))
        End If
    End Sub

    ''' <summary>A colour as a number (ARGB), a name or #RRGGBB.</summary>
    Private Shared Function ColorFrom(ByVal value As String) As Color
        Dim argb As Integer
        If Integer.TryParse(value, argb) Then Return Color.FromArgb(argb)
        Return ColorTranslator.FromHtml(value.Trim())
    End Function

    Public Sub ReportHeading(ByVal r As Rotor)
        Dim data As Byte() = Encoding.ASCII.GetBytes(r.HeadingReport())
        For Each host As String In ipaddrs
            Try
                sender.Send(data, data.Length, New IPEndPoint(Dns.GetHostAddresses(host)(0), HeadingPort))
            Catch ex As Exception
                LogError("Heading report to " & host & " failed: " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>Stops listening and closes every port.</summary>
    Public Sub Close()
        listener.Close()
        For i As Integer = 1 To 16
            rotorList(i).ClosePort()
        Next
        sender.Close()
    End Sub
End Class
