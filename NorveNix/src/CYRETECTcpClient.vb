' Logs text the caller has already read from or written to a TcpClient, adding the same header
' layout that CYRETECSocket uses. The caller decodes the message. These helpers only build and
' forward the log entry when the given check returns true.
Imports System.Text
Imports System.Net.Sockets

Public Module CYRETECTcpClient

    ''' <summary>
    ''' The check runs once per call, and when it returns false no string is built.
    ''' </summary>
    Public Sub TraceAfterReadIfEnabled(client As TcpClient, message As String, loggingCheck As Func(Of Boolean), loggingAction As Action(Of String))
        If loggingCheck.Invoke() Then
            Dim sb As New StringBuilder
            AppendDetailsString(sb, client, "CYRETECTcpClient.TraceAfterRead")
            sb.Append(message)
            loggingAction.Invoke(sb.ToString)
        End If
    End Sub

    Public Sub TraceAfterWriteIfEnabled(client As TcpClient, message As String, loggingCheck As Func(Of Boolean), loggingAction As Action(Of String))
        If loggingCheck.Invoke() Then
            Dim sb As New StringBuilder
            AppendDetailsString(sb, client, "CYRETECTcpClient.TraceAfterWrite")
            sb.Append(message)
            loggingAction.Invoke(sb.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Endpoints are read through client.Client. If an exception is thrown, or the client is not
    ''' connected, the remote value stays "N/A".
    ''' </summary>
    Private Sub AppendDetailsString(sb As StringBuilder, client As TcpClient, codeLocation As String)
        Dim RemoteEndPoint As String = "N/A"
        Dim LocalEndPoint As String = "N/A"

        Try
            If client.Connected Then
                RemoteEndPoint = client.Client.RemoteEndPoint.ToString()
            End If
            LocalEndPoint = client.Client.LocalEndPoint.ToString()
        Catch ex As Exception
            'eating these so it doesn't break the main code
        End Try

        sb.AppendFormat("{0}. LocalEndPoint: {1}, RemoteEndPoint: {2}", codeLocation, LocalEndPoint, RemoteEndPoint).AppendLine()
    End Sub

End Module
