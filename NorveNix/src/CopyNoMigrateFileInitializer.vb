Public NotInheritable Class CopyNoMigrateFileInitializer
    Inherits CopyOrMigrateFileInitializer
    Public Sub New(ByVal userFileMap As UserFileMap)
        MyBase.New(userFileMap)
    End Sub
    ''' <summary>
    ''' Left empty, so an existing file is kept exactly as it is.
    ''' </summary>
    Protected Overrides Sub Migrate()
    End Sub
End Class
