Imports System.IO

Public NotInheritable Class StringResourceBasedUserFileMap
    Inherits UserFileMap
    Protected _source As String
    Public Sub New(ByVal source As String, ByVal destinationPath As String)
        MyBase.New(destinationPath)
        _source = source
    End Sub
    Public Overrides Sub Write()
        Using fileStream = New FileStream(DestinationFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
            ' StreamWriter writes UTF-8 without a byte order mark. Disposing it flushes and closes
            ' the file stream.
            Using writer = New StreamWriter(fileStream)
                writer.Write(_source)
            End Using
        End Using
    End Sub
End Class
