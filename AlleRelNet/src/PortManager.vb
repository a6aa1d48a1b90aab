Imports System.IO.Ports
Imports System.Threading

Namespace AlleRel.Net
''' <summary>
''' One hardware port of CWIFMain (COMn, or LPTn as 100 + n) and the thread that serves it
''' (WaitLoop): it reads what the port receives and hands it to the main entry window with the
''' logger's port number in front, and it carries out the orders UDPClass passes on (settings,
''' open, lines, data). The logger names the port by its own number (PortNum) in the
''' CommPortandPortNum order.
''' </summary>
Public Class PortManager

    Public udp As UDPClass
    Public cwprt As CWInt
    Public Property ComOrLptPortNum As Integer
    Public Property PortNum As Integer
    Public Property IsOpen As Boolean
    ''' <summary>When set, what is written to and read from the port is reported to the serial port monitor.</summary>
    Public Property IsLogging As Boolean
    Public ReadOnly Property SerialPort As SafeSerialPort

    Public Event PortWrite(ByVal text As String)
    Public Event PortRead(ByVal text As String)

    Private isStopping As Boolean

    ''' <summary>The port thread serving the logger's port PortNum, or Nothing.</summary>
    Public Shared Function ForPortNum(ByVal aPortNum As Integer) As PortManager
        If CWIFMain.PortMgr Is Nothing OrElse aPortNum = 0 Then Return Nothing
        Return CWIFMain.PortMgr.FirstOrDefault(Function(m) m IsNot Nothing AndAlso m.PortNum = aPortNum)
    End Function

    ''' <summary>The port thread of a hardware port (COM number, or 100 + LPT number), or Nothing.</summary>
    Public Shared Function ForHardware(ByVal aComOrLptPortNum As Integer) As PortManager
        If CWIFMain.PortMgr Is Nothing Then Return Nothing
        Return CWIFMain.PortMgr.FirstOrDefault(Function(m) m IsNot Nothing AndAlso m.ComOrLptPortNum = aComOrLptPortNum)
    End Function

    Public Sub Initialize(ByVal aComOrLptPortNum As Integer)
        ComOrLptPortNum = aComOrLptPortNum
        If aComOrLptPortNum < 100 Then
            _SerialPort = New SafeSerialPort With {.PortName = "COM" & aComOrLptPortNum, .PortNum = aComOrLptPortNum}
        End If
        cwprt = New CWInt With {.PortMgr = Me}
    End Sub

    Public Sub RaisePortWrite(ByVal text As String)
        RaiseEvent PortWrite(text)
    End Sub

    ''' <summary>Reads the port until Shutdown.</summary>
    Public Sub WaitLoop()
        Dim buffer(4095) As Byte
        Do While Not isStopping
            Try
                If SerialPort IsNot Nothing AndAlso SerialPort.IsOpen AndAlso SerialPort.BytesToRead > 0 Then
                    Dim n As Integer = SerialPort.Read(buffer, 0, Math.Min(buffer.Length, SerialPort.BytesToRead))
                    If n > 0 Then Deliver(buffer, n)
                Else
                    Thread.Sleep(10)
                End If
            Catch ex As Exception
                If isStopping Then Exit Do
                HandleError(ex, "COM" & ComOrLptPortNum, "PortManager.WaitLoop", "")
                Thread.Sleep(500)
            End Try
        Loop
    End Sub

    Private Sub Deliver(ByVal buffer() As Byte, ByVal count As Integer)
        Dim prefix As Byte() = System.Text.Encoding.ASCII.GetBytes(Format(PortNum, "00"))
        Dim message(prefix.Length + count - 1) As Byte
        prefix.CopyTo(message, 0)
        Array.Copy(buffer, 0, message, prefix.Length, count)
        If IsLogging Then RaiseEvent PortRead(System.Text.Encoding.ASCII.GetString(buffer, 0, count))
        If MainEntryWindow IsNot Nothing Then
            MainEntryWindow.HandleMessage(message)
        ElseIf CW.CWPort IsNot Nothing Then
            CW.CWPort.HandleMessage(message)
        End If
    End Sub

    ''' <summary>Carries out one order of the logger for this port.</summary>
    Public Sub Apply(ByVal setting As String, ByVal value As String)
        If SerialPort Is Nothing AndAlso setting <> "PortOpen" Then Return
        Select Case setting
            Case "Settings"
                ' "9600,N,8,1"
                Dim parts() As String = value.Split(","c)
                If parts.Length >= 1 Then SerialPort.BaudRate = CInt(Val(parts(0)))
                If parts.Length >= 2 Then SerialPort.Parity = ParityFor(parts(1))
                If parts.Length >= 3 Then SerialPort.DataBits = CInt(Val(parts(2)))
                If parts.Length >= 4 Then SerialPort.StopBits = If(Trim(parts(3)) = "2", StopBits.Two, If(Trim(parts(3)) = "1.5", StopBits.OnePointFive, StopBits.One))
            Case "PortOpen"
                If SerialPort IsNot Nothing Then
                    If CBool(value) AndAlso Not SerialPort.IsOpen Then
                        SerialPort.OpenWithRetry()
                    ElseIf Not CBool(value) AndAlso SerialPort.IsOpen Then
                        SerialPort.Close()
                    End If
                    IsOpen = SerialPort.IsOpen
                End If
                If udp IsNot Nothing Then udp.PortOpenChgd(PortNum, IsOpen)
            Case "DTREnable"
                SerialPort.DtrEnable = CBool(value)
            Case "RTSEnable"
                SerialPort.RtsEnable = CBool(value)
            Case "Handshaking"
                SerialPort.Handshake = CType(CInt(Val(value)), Handshake)
        End Select
    End Sub

    Private Shared Function ParityFor(ByVal letter As String) As Parity
        Select Case UCase(Trim(letter))
            Case "E" : Return Parity.Even
            Case "O" : Return Parity.Odd
            Case "M" : Return Parity.Mark
            Case "S" : Return Parity.Space
            Case Else : Return Parity.None
        End Select
    End Function

    Public Sub Write(ByVal data() As Byte)
        If SerialPort Is Nothing OrElse Not SerialPort.IsOpen Then Return
        SerialPort.Write(data, 0, data.Length)
        If IsLogging Then RaisePortWrite(System.Text.Encoding.ASCII.GetString(data))
    End Sub

    Public Sub Shutdown()
        isStopping = True
        Try
            If cwprt IsNot Nothing Then cwprt.StopSending()
            If SerialPort IsNot Nothing AndAlso SerialPort.IsOpen Then SerialPort.Close()
        Catch ex As Exception
            HandleError(ex, "COM" & ComOrLptPortNum, "PortManager.Shutdown", "")
        End Try
        IsOpen = False
    End Sub

End Class
End Namespace
