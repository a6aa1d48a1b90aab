Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>
''' The link to a weak-signal digital program for one radio (DigitalMMTYIo.WSJTCode1/2), kept as a
''' hidden window. It reads the program's UDP messages (WSJTJTDXUDPIP/Port) and its logging TCP
''' link (ExternalLoggingTCPIP/Port): decodes go to the band list (WSJTSpotsList), logged QSOs
''' (ADIF) are logged in the radio's entry window. UDP datagrams are handed to the entry window,
''' which calls processMsg on its own thread.
''' </summary>
Public Class WSJTCode
    Inherits Form

    Private Const Magic As UInteger = &HADBCCBDAUI
    Private Const HeartbeatType As Integer = 0, StatusMessageType As Integer = 1, DecodeType As Integer = 2, LoggedAdifType As Integer = 12

    Private radioNr As Integer = 1
    Private udp As UdpClient
    Private tcp As TcpListener
    Private ReadOnly tcpClients As New List(Of TcpClient)
    Private isClosing As Boolean

    Public Sub New()
        ShowInTaskbar = False
        Text = "WSJT link"
    End Sub

    Private Function Setting(ByVal key As String, ByVal defaultValue As String) As String
        Return GetCYRETECSetting(key & If(radioNr = 2, "2", ""), defaultValue)
    End Function

    ''' <summary>Starts the readers the settings of the radio ask for.</summary>
    Public Sub Initialize(ByVal aRadioNr As Integer)
        radioNr = aRadioNr
        Name = "WSJTCode" & radioNr
        Try
            If CBool(Setting("EnableWSJTJTDXUDPReader", "False")) Then
                Dim port As Integer = CInt(Val(Setting("WSJTJTDXUDPPort", If(radioNr = 2, "2239", "2237"))))
                udp = New UdpClient()
                udp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                udp.Client.Bind(New IPEndPoint(IPAddress.Any, port))
                Dim group As IPAddress = Nothing
                If IPAddress.TryParse(Setting("WSJTJTDXUDPIP", "127.0.0.1"), group) AndAlso group.GetAddressBytes()(0) >= 224 AndAlso group.GetAddressBytes()(0) <= 239 Then
                    udp.JoinMulticastGroup(group)
                End If
                Dim t As New Thread(AddressOf ReadUdp) With {.IsBackground = True, .Name = "WSJT UDP " & radioNr}
                t.Start()
            End If
            If CBool(Setting("EnableExternalLoggingTCP", "False")) Then
                Dim address As IPAddress = IPAddress.Loopback
                IPAddress.TryParse(Setting("ExternalLoggingTCPIP", "127.0.0.1"), address)
                tcp = New TcpListener(address, CInt(Val(Setting("ExternalLoggingTCPPort", If(radioNr = 2, "52006", "52001")))))
                tcp.Start()
                Dim t As New Thread(AddressOf AcceptTcp) With {.IsBackground = True, .Name = "WSJT logging " & radioNr}
                t.Start()
            End If
        Catch ex As Exception
            HandleError(ex, "", "WSJTCode.Initialize radio " & radioNr, "")
        End Try
    End Sub

    Private Sub ReadUdp()
        Dim from As New IPEndPoint(IPAddress.Any, 0)
        Do While Not isClosing
            Try
                Dim data As Byte() = udp.Receive(from)
                Dim window As EntryWindow = If(Station Is Nothing, Nothing, Station.EntryWindowFor(radioNr))
                If window IsNot Nothing Then
                    window.WSJTHandleData(data)
                Else
                    processMsg(data)
                End If
            Catch ex As Exception
                If isClosing Then Exit Do
                HandleError(ex, "", "WSJTCode.ReadUdp", "")
            End Try
        Loop
    End Sub

    Private Sub AcceptTcp()
        Do While Not isClosing
            Try
                Dim client As TcpClient = tcp.AcceptTcpClient()
                SyncLock tcpClients
                    tcpClients.Add(client)
                End SyncLock
                Dim t As New Thread(Sub() ReadTcp(client)) With {.IsBackground = True, .Name = "WSJT logging client"}
                t.Start()
            Catch ex As Exception
                If isClosing Then Exit Do
                HandleError(ex, "", "WSJTCode.AcceptTcp", "")
            End Try
        Loop
    End Sub

    ''' <summary>ADIF records from the logging link, each ended by &lt;EOR&gt;.</summary>
    Private Sub ReadTcp(ByVal client As TcpClient)
        Dim pending As New StringBuilder
        Dim buffer(4095) As Byte
        Try
            Dim stream As NetworkStream = client.GetStream()
            Do While Not isClosing
                Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
                If n = 0 Then Exit Do
                pending.Append(Encoding.UTF8.GetString(buffer, 0, n))
                Dim text As String = pending.ToString()
                Dim endAt As Integer = text.IndexOf("<EOR>", StringComparison.OrdinalIgnoreCase)
                Do While endAt >= 0
                    LogAdif(text.Substring(0, endAt + 5))
                    text = text.Substring(endAt + 5)
                    endAt = text.IndexOf("<EOR>", StringComparison.OrdinalIgnoreCase)
                Loop
                pending.Clear().Append(text)
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Finally
            SyncLock tcpClients
                tcpClients.Remove(client)
            End SyncLock
            client.Close()
        End Try
    End Sub

    ''' <summary>Sends a line to the programs connected on the logging link.</summary>
    Public Sub SendToLinkedPrograms(ByVal aText As String)
        Dim data As Byte() = Encoding.ASCII.GetBytes(aText)
        SyncLock tcpClients
            For Each c As TcpClient In tcpClients
                Try
                    c.GetStream().Write(data, 0, data.Length)
                Catch ex As IOException
                End Try
            Next
        End SyncLock
    End Sub

    Private Sub LogAdif(ByVal adif As String)
        Dim window As EntryWindow = If(Station Is Nothing, Nothing, Station.EntryWindowFor(radioNr))
        If window IsNot Nothing Then window.ImportExternalADIFStringInvoke(adif)
    End Sub

#Region "UDP messages"
    ''' <summary>
    ''' One UDP message of the program (big-endian fields: magic, schema, type, id, then the fields
    ''' of the type). Decodes go to the band list, logged ADIF is logged, the rest is only shown in
    ''' the message list when that is open.
    ''' </summary>
    Public Sub processMsg(ByVal arr() As Byte)
        Try
            Dim r As New MessageReader(arr)
            If r.ReadUInt32() <> Magic Then Return
            r.ReadUInt32() ' schema
            Dim msgType As Integer = CInt(r.ReadUInt32())
            Dim id As String = r.ReadUtf8()
            Dim summary As String = "type " & msgType & " from " & id
            Select Case msgType
                Case DecodeType
                    r.ReadBoolean() ' new
                    Dim msSinceMidnight As UInteger = r.ReadUInt32()
                    Dim snr As Integer = r.ReadInt32()
                    Dim dt As Double = r.ReadDouble()
                    Dim df As UInteger = r.ReadUInt32()
                    Dim aMode As String = r.ReadUtf8()
                    Dim message As String = r.ReadUtf8()
                    Dim at As String = TimeSpan.FromMilliseconds(msSinceMidnight).ToString("hhmmss")
                    summary = String.Format("Decode {0} {1,3} {2,5:0.0} {3,5} {4} {5}", at, snr, dt, df, aMode, message)
                    If radioNr = 2 Then
                        If DigitalMMTYIo.WSJTBandDetails2 IsNot Nothing Then DigitalMMTYIo.WSJTBandDetails2.AddDecode(at, snr, df, message)
                    ElseIf DigitalMMTYIo.WSJTBandDetails1 IsNot Nothing Then
                        DigitalMMTYIo.WSJTBandDetails1.AddDecode(at, snr, df, message)
                    End If
                Case LoggedAdifType
                    Dim adif As String = r.ReadUtf8()
                    summary = "Logged ADIF " & adif
                    LogAdif(adif)
                Case StatusMessageType
                    Dim dialHz As ULong = r.ReadUInt64()
                    summary = String.Format("Status {0:0.000} kHz {1}", dialHz / 1000.0, r.ReadUtf8())
                Case HeartbeatType
                    summary = "Heartbeat " & id
            End Select
            If DigitalMMTYIo.WSJTwin IsNot Nothing AndAlso Not DigitalMMTYIo.WSJTwin.IsDisposed Then DigitalMMTYIo.WSJTwin.AddMessage(summary)
        Catch ex As EndOfStreamException
            ' A message shorter than its type says is dropped.
        Catch ex As Exception
            HandleError(ex, "", "WSJTCode.processMsg", "")
        End Try
    End Sub

    ''' <summary>Reads the big-endian fields of a message (Qt data stream).</summary>
    Friend Class MessageReader
        Private ReadOnly data As Byte()
        Private pos As Integer

        Public Sub New(ByVal bytes As Byte())
            data = bytes
        End Sub

        Private Function Take(ByVal n As Integer) As Byte()
            If pos + n > data.Length Then Throw New EndOfStreamException()
            Dim b(n - 1) As Byte
            Array.Copy(data, pos, b, 0, n)
            pos += n
            If BitConverter.IsLittleEndian Then Array.Reverse(b)
            Return b
        End Function

        Public Function ReadUInt32() As UInteger
            Return BitConverter.ToUInt32(Take(4), 0)
        End Function

        Public Function ReadInt32() As Integer
            Return BitConverter.ToInt32(Take(4), 0)
        End Function

        Public Function ReadUInt64() As ULong
            Return BitConverter.ToUInt64(Take(8), 0)
        End Function

        Public Function ReadDouble() As Double
            Return BitConverter.ToDouble(Take(8), 0)
        End Function

        Public Function ReadBoolean() As Boolean
            Return Take(1)(0) <> 0
        End Function

        ''' <summary>A length (0xFFFFFFFF for null) followed by UTF-8 bytes.</summary>
        Public Function ReadUtf8() As String
            Dim length As UInteger = ReadUInt32()
            If length = UInteger.MaxValue OrElse length = 0 Then Return ""
            If pos + CInt(length) > data.Length Then Throw New EndOfStreamException()
            Dim s As String = Encoding.UTF8.GetString(data, pos, CInt(length))
            pos += CInt(length)
            Return s
        End Function
    End Class
#End Region

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        isClosing = True
        Try
            If udp IsNot Nothing Then udp.Close()
            If tcp IsNot Nothing Then tcp.Stop()
            SyncLock tcpClients
                For Each c As TcpClient In tcpClients
                    c.Close()
                Next
            End SyncLock
        Catch ex As Exception
            HandleError(ex, "", "WSJTCode closing", "")
        End Try
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
