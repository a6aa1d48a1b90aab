''' <summary>
''' An implementer hands out its byte buffer through GetBuffer.
''' </summary>
Public Interface IAsyncResultStateObject
    Function GetBuffer() As Byte()
End Interface
