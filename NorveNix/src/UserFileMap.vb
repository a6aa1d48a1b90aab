Imports System.IO
''' <summary>
''' Pairs a resource with its destination path, and subclasses decide how the content is written.
''' </summary>
Public MustInherit Class UserFileMap
    Private _destinationFilePath As String
    Public MustOverride Sub Write()
    Friend ReadOnly Property DestinationFilePath As String
        Get
            Return _destinationFilePath
        End Get
    End Property
    Public Sub New(ByVal destinationFilePath As String)
        _destinationFilePath = destinationFilePath
    End Sub
    ''' <summary>
    ''' File.Delete does not throw when the file is absent.
    ''' </summary>
    Public Sub DeleteDestinationFile()
        File.Delete(DestinationFilePath)
    End Sub
    Public Function DestinationFileExists() As Boolean
        Return File.Exists(DestinationFilePath)
    End Function
End Class
