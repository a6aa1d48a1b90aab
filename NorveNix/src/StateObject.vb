Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' VB array bounds are upper indexes, so buffer holds BufferSize + 1 bytes (10001).
''' </summary>
Public Class StateObject
    Implements IAsyncResultStateObject
    ' Client socket.
    Public workSocket As Socket = Nothing
    ' Size of receive buffer.
    Public Const BufferSize As Integer = 10000
    ' Receive buffer.

    Public buffer(BufferSize) As Byte
    ' Received data string.
    Public sb As New StringBuilder

    Public Function GetBuffer() As Byte() Implements IAsyncResultStateObject.GetBuffer
        Return buffer
    End Function
End Class
