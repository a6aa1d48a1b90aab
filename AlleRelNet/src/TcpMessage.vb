Option Explicit On
Option Strict On

Namespace AlleRel.Net
    Public Class TcpMessage
        Public Property MessageType As WSJTRadio.TcpMessageType
        Public Property Text As String
        Public Property TextLength As Int32 'This is an int32 in the datagram.
        ''' <summary>
        ''' Text starts empty rather than Nothing, matching the zero TextLength.
        ''' </summary>
        Public Sub New()
            Text = ""
            TextLength = 0
        End Sub
    End Class
End Namespace
