Imports System.IO

Public NotInheritable Class ByteArrayResourceBasedUserFileMap
    Inherits UserFileMap
    Protected _source As Byte()
    Public Sub New(ByVal source As Byte(), ByVal destinationFilePath As String)
        MyBase.New(destinationFilePath)
        _source = source
    End Sub
    Public Overrides Sub Write()
        ' FileShare.ReadWrite lets other readers and writers keep the file open while the resource
        ' bytes are written.
        Using fileStream = New FileStream(DestinationFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
            fileStream.Write(_source, 0, _source.Length)
        End Using
    End Sub
End Class
