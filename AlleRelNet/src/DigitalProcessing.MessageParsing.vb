Namespace AlleRel.Net
Partial Public Class DigitalProcessing

    ''' <summary>
    ''' Handles one message of the decoder's TCP link (queued by TCPDataArrival). The link's
    ''' message format is not known here, so the text is taken as decoded characters, with its
    ''' quotes removed, and handed to the host window as ConveyDecodedRTTY does.
    ''' </summary>
    Private Sub ParseMessage(ByVal aMessage As String)
        theMessage = aMessage
        If String.IsNullOrEmpty(aMessage) Then Exit Sub
        ConveyDecodedRTTY(DeQuote(aMessage))
    End Sub

End Class
End Namespace
