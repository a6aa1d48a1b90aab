Public MustInherit Class CopyOrMigrateFileInitializer
    Inherits UserFileInitializer
    Protected Sub New(ByVal userFileMap As UserFileMap)
        MyBase.New(userFileMap)
    End Sub
    ''' <summary>
    ''' Copies the resource only when the file is missing. Otherwise it migrates.
    ''' </summary>
    Public Overrides Sub InitializeFile()
        MyBase.CopyOrMigrate()
    End Sub
End Class
