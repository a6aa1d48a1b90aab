Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace AlleRel.Net.SDRSharp.FrontEnds.SpyServer

''' <summary>
''' TCP client of a remote spectrum server (the protocol of SpyServerProtocol.vb). Connect says
''' hello and starts a reader that keeps the device info the server answers with; the display
''' (FFT) and channel (IQ) centre frequencies, in Hz, are sent as settings when they change.
''' </summary>
Public Class SpyClient
    Implements IDisposable

    ''' <summary>
    ''' Version 2.0.1700: major in the top byte, minor in the next, build in the low 16 bits.
    ''' </summary>
    Private Const ProtocolVersion As UInteger = (2UI << 24) Or 1700UI
    Private Const ClientName As String = "AlleRel.Net"
    ''' <summary>
    ''' Five UInteger fields of MessageHeader.
    ''' </summary>
    Private Const MessageHeaderSize As Integer = 20
    ''' <summary>
    ''' A larger body than this is taken as a broken stream, and the reader stops.
    ''' </summary>
    Private Const MaxBodySize As UInteger = 1UI << 24

    Private client As TcpClient
    Private stream As NetworkStream
    Private reader As Thread
    Private ReadOnly sendLock As New Object
    Private _displayCenterFrequency As Long
    Private _channelCenterFrequency As Long

    ''' <summary>
    ''' Filled when the server's device-info message arrives; all zero before that.
    ''' </summary>
    Friend _deviceInfo As DeviceInfo

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return client IsNot Nothing AndAlso client.Connected
        End Get
    End Property

    Public Sub Connect(host As String, port As Integer)
        Disconnect()
        client = New TcpClient()
        client.Connect(host, port)
        stream = client.GetStream()
        Dim name As Byte() = Encoding.ASCII.GetBytes(ClientName)
        Dim body As New MemoryStream()
        Using w As New BinaryWriter(body)
            w.Write(ProtocolVersion)
            w.Write(CUInt(name.Length))
            w.Write(name)
        End Using
        SendCommand(CommandType.CMD_HELLO, body.ToArray())
        reader = New Thread(AddressOf ReadMessages) With {.IsBackground = True, .Name = "SpyClient reader"}
        reader.Start(stream)
    End Sub

    Public Sub Disconnect()
        If client Is Nothing Then Exit Sub
        client.Close()
        client = Nothing
        stream = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Disconnect()
    End Sub

    Public Property DisplayCenterFrequency As Long
        Get
            Return _displayCenterFrequency
        End Get
        Set(value As Long)
            _displayCenterFrequency = value
            SetSetting(SettingType.SETTING_FFT_FREQUENCY, CUInt(value))
        End Set
    End Property

    Public Property ChannelCenterFrequency As Long
        Get
            Return _channelCenterFrequency
        End Get
        Set(value As Long)
            _channelCenterFrequency = value
            SetSetting(SettingType.SETTING_IQ_FREQUENCY, CUInt(value))
        End Set
    End Property

    ''' <summary>
    ''' The body is the setting number followed by its value. Nothing is sent while not connected.
    ''' </summary>
    Private Sub SetSetting(setting As SettingType, value As UInteger)
        If Not IsConnected Then Exit Sub
        Dim body(7) As Byte
        BitConverter.GetBytes(CUInt(setting)).CopyTo(body, 0)
        BitConverter.GetBytes(value).CopyTo(body, 4)
        SendCommand(CommandType.CMD_SET_SETTING, body)
    End Sub

    Private Sub SendCommand(command As CommandType, body As Byte())
        Dim header As New CommandHeader With {.CommandType = command, .BodySize = CUInt(body.Length)}
        Dim packet(7 + body.Length) As Byte
        BitConverter.GetBytes(CUInt(header.CommandType)).CopyTo(packet, 0)
        BitConverter.GetBytes(header.BodySize).CopyTo(packet, 4)
        body.CopyTo(packet, 8)
        SyncLock sendLock
            stream.Write(packet, 0, packet.Length)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs until the connection closes. Only the device-info message is kept; every other
    ''' message body is read and dropped.
    ''' </summary>
    Private Sub ReadMessages(state As Object)
        Dim s As NetworkStream = DirectCast(state, NetworkStream)
        Try
            Dim headerBytes(MessageHeaderSize - 1) As Byte
            Do
                If Not ReadExactly(s, headerBytes) Then Exit Do
                Dim header As New MessageHeader With {
                    .ProtocolID = BitConverter.ToUInt32(headerBytes, 0),
                    .MessageType = CType(BitConverter.ToUInt32(headerBytes, 4) And &HFFFFUI, MessageType),
                    .StreamType = CType(BitConverter.ToUInt32(headerBytes, 8), StreamType),
                    .SequenceNumber = BitConverter.ToUInt32(headerBytes, 12),
                    .BodySize = BitConverter.ToUInt32(headerBytes, 16)}
                If header.BodySize > MaxBodySize Then Exit Do
                Dim body(CInt(header.BodySize) - 1) As Byte
                If Not ReadExactly(s, body) Then Exit Do
                If header.MessageType = MessageType.MSG_TYPE_DEVICE_INFO AndAlso body.Length >= 8 Then
                    _deviceInfo = New DeviceInfo With {
                        .DeviceType = CType(BitConverter.ToUInt32(body, 0), DeviceType),
                        .DeviceSerial = BitConverter.ToUInt32(body, 4)}
                End If
            Loop
        Catch ex As IOException
            ' The connection was closed, here or by the server.
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Shared Function ReadExactly(s As NetworkStream, buffer As Byte()) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim n As Integer = s.Read(buffer, done, buffer.Length - done)
            If n = 0 Then Return False
            done += n
        End While
        Return True
    End Function

End Class
End Namespace
