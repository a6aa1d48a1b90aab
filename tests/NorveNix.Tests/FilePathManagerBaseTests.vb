Public Class FilePathManagerBaseTests
    Inherits TempFolder

    Private Class PathManager
        Inherits FilePathManagerBase
        Public ReadOnly Initialized As Boolean = TryInitialize()
    End Class

    <Fact>
    Public Sub UserFolderIsMadeUnderPathRoot()
        FilePathManagerBase.PathRoot = Folder
        Dim paths As New PathManager()
        Assert.True(paths.Initialized)
        Assert.True(Directory.Exists(paths.FolderPathUser))
        Assert.StartsWith(Folder, paths.FolderPathUserDatabases)
        Dim db As New FilePathManagerBase.FileDetails(paths.FolderPathUser, "LogError.txt")
        Assert.False(db.Exists)
        File.WriteAllText(db.FilePath, "")
        Assert.True(db.Exists)
    End Sub

    <Fact>
    Public Sub InitializeFailsWhenTheUserFolderCannotBeMade()
        FilePathManagerBase.PathRoot = Path.Combine(Folder, "file")
        File.WriteAllText(FilePathManagerBase.PathRoot, "")
        Assert.False(New PathManager().Initialized)
    End Sub
End Class
