Imports System.Net.Sockets
Imports System.Text

Namespace AlleRel.Net
    ''' <summary>
    ''' One per pending read; buffer holds BufferSize + 1 bytes (10001), as VB bounds are inclusive.
    ''' </summary>
    Friend Class StateObject
        ' Client socket.
        Public workSocket As Socket = Nothing
        ' Size of receive buffer.
        Public Const BufferSize As Integer = 10000
        ' Receive buffer.
        Public buffer(BufferSize) As Byte
        ' Received data string.
        Public sb As New StringBuilder
    End Class 'StateObject
End Namespace
