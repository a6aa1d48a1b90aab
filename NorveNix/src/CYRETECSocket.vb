' Extends a socket so that finished synchronous receives, completed asynchronous receives and
' started asynchronous sends can each be logged with the payload decoded as ASCII. Each entry
' starts with a header giving the call site and both endpoints. The two delegates given at
' construction control logging: the check is asked before every log, and the action gets the
' finished text. EndReceive expects the state passed to BeginReceive to be a StateObject.
Imports System.Text
Imports System.Net.Sockets

''' <summary>
''' Overloads hides the base methods by signature, so only calls made through a CYRETECSocket
''' reference are logged.
''' </summary>
Public NotInheritable Class CYRETECSocket
    Inherits Socket

    Private ReadOnly _loggingAction As Action(Of String)

    ''' <summary>
    ''' Called on every logged operation, so logging can be switched on or off while the socket is
    ''' open.
    ''' </summary>
    Private ReadOnly _loggingCheck As Func(Of Boolean)

    Public Sub New(addressFamily As AddressFamily, socketType As SocketType, protocolType As ProtocolType, loggingCheck As Func(Of Boolean), loggingAction As Action(Of String))
        MyBase.New(addressFamily, socketType, protocolType)

        ' Turns off Nagle batching, so small sends go out at once.
        NoDelay = True

        _loggingAction = loggingAction
        _loggingCheck = loggingCheck
    End Sub

    Public Overloads Function EndReceive(asyncResult As IAsyncResult) As Integer
        ' The base call runs first, so an exception from it propagates before any logging, and
        ' bytesCount is known for decoding.
        Dim bytesCount = MyBase.EndReceive(asyncResult)
        If _loggingCheck.Invoke() Then
            If Me.Connected Then 'trying to prevent multiple disposed exceptions with the logging
                ' DirectCast throws if the async state is not a StateObject, but only when logging
                ' is on and the socket is connected.
                Dim state = DirectCast(asyncResult.AsyncState, StateObject)
                Dim sb As New StringBuilder
                AppendDetailsString(sb, "CYRETECSocket.EndReceive")
                ' Decoding starts at index 0 of the state buffer, so the logged text matches the
                ' data only when the receive began at offset 0.
                sb.Append(Encoding.ASCII.GetString(state.GetBuffer, 0, bytesCount))
                _loggingAction.Invoke(sb.ToString)
            End If
        End If
        Return bytesCount
    End Function

    Public Overloads Function Receive(buffer As Byte(), offset As Integer, size As Integer, socketFlags As SocketFlags) As Integer
        Dim bytesCount = MyBase.Receive(buffer, offset, size, socketFlags)
        If _loggingCheck.Invoke() Then
            Dim sb As New StringBuilder
            AppendDetailsString(sb, "CYRETECSocket.Receive")
            ' Only the bytes actually read are decoded: with offset 4 and 10 bytes read, buffer(4)
            ' through buffer(13) are logged.
            sb.Append(Encoding.ASCII.GetString(buffer, offset, bytesCount))
            _loggingAction.Invoke(sb.ToString)
        End If
        Return bytesCount
    End Function

    Public Overloads Function BeginSend(buffer As Byte(), offset As Integer, size As Integer, socketFlags As SocketFlags, callback As AsyncCallback, state As Object) As IAsyncResult
        Dim result = MyBase.BeginSend(buffer, offset, size, socketFlags, callback, state)
        If _loggingCheck.Invoke() Then
            Dim sb As New StringBuilder
            AppendDetailsString(sb, "CYRETECSocket.BeginSend")
            ' Logs the size bytes that were requested, not the number actually sent, because the
            ' send has not completed yet.
            sb.Append(Encoding.ASCII.GetString(buffer, offset, size))
            _loggingAction.Invoke(sb.ToString)
        End If
        Return result
    End Function

    Private Sub AppendDetailsString(sb As StringBuilder, codeLocation As String)
        Dim RemoteEndPoint As String = "N/A"
        Dim LocalEndPoint As String = "N/A"

        Try
            ' RemoteEndPoint is read only while connected, but LocalEndPoint is always tried. Any
            ' exception leaves that value as "N/A".
            If Me.Connected Then
                RemoteEndPoint = Me.RemoteEndPoint.ToString()
            End If
            LocalEndPoint = Me.LocalEndPoint.ToString()
        Catch ex As Exception
            'eating these so it doesn't break the main code
        End Try

        ' With both values unknown, the header reads "CYRETECSocket.Receive. LocalEndPoint: N/A,
        ' RemoteEndPoint: N/A" plus a newline, and the payload follows it.
        sb.AppendFormat("{0}. LocalEndPoint: {1}, RemoteEndPoint: {2}", codeLocation, LocalEndPoint, RemoteEndPoint).AppendLine()
    End Sub
End Class
