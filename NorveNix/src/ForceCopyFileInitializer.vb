Public NotInheritable Class ForceCopyFileInitializer
    Inherits UserFileInitializer
    Public Sub New(ByVal userFileMap As UserFileMap)
        MyBase.New(userFileMap)
    End Sub
    ''' <summary>
    ''' Replaces the file from the resource every time, even when it already exists.
    ''' </summary>
    Public Overrides Sub InitializeFile()
        MyBase.ForcedCopy()
    End Sub
End Class
