Public Class UserFileInitializerTests
    Inherits TempFolder

    Private Class CountingMigrateInitializer
        Inherits CopyOrMigrateFileInitializer
        Public Migrations As Integer
        Public Sub New(map As UserFileMap)
            MyBase.New(map)
        End Sub
        Protected Overrides Sub Migrate()
            Migrations += 1
        End Sub
    End Class

    <Fact>
    Public Sub ForceCopyReplacesTheWholeFileEveryTime()
        Dim path As String = IO.Path.Combine(Folder, "CT.sec")
        File.WriteAllText(path, "a much longer file the user edited")
        Call New ForceCopyFileInitializer(New StringResourceBasedUserFileMap("CT", path)).InitializeFile()
        Assert.Equal("CT", File.ReadAllText(path))
    End Sub

    <Fact>
    Public Sub CopyNoMigrateWritesAMissingFileAndKeepsAnExistingOne()
        Dim path As String = IO.Path.Combine(Folder, "master.scp")
        Call New CopyNoMigrateFileInitializer(New ByteArrayResourceBasedUserFileMap({65, 66}, path)).InitializeFile()
        Assert.Equal("AB", File.ReadAllText(path))
        File.WriteAllText(path, "user")
        Call New CopyNoMigrateFileInitializer(New ByteArrayResourceBasedUserFileMap({65, 66}, path)).InitializeFile()
        Assert.Equal("user", File.ReadAllText(path))
    End Sub

    <Fact>
    Public Sub CopyOrMigrateMigratesOnlyAnExistingFile()
        Dim path As String = IO.Path.Combine(Folder, "Logger.ini")
        Dim initializer As New CountingMigrateInitializer(New StringResourceBasedUserFileMap("[Settings]", path))
        initializer.InitializeFile()
        Assert.Equal(0, initializer.Migrations)
        initializer.InitializeFile()
        Assert.Equal(1, initializer.Migrations)
        Assert.Equal("[Settings]", File.ReadAllText(path))
    End Sub

    <Fact>
    Public Sub FileInUseIsRetriedOtherErrorsPassThrough()
        Dim calls As Integer = 0
        Assert.True(SharedLib.InvokeActionWithRetryForFileInUseException(Sub()
                                                                             calls += 1
                                                                             If calls < 3 Then Throw New IOException("in use")
                                                                         End Sub, 3, 1))
        calls = 0
        Assert.False(SharedLib.InvokeActionWithRetryForFileInUseException(Sub()
                                                                              calls += 1
                                                                              Throw New IOException("in use")
                                                                          End Sub, 3, 1))
        Assert.Equal(3, calls)
        Assert.Throws(Of UnauthorizedAccessException)(Sub() SharedLib.InvokeActionWithRetryForFileInUseException(Sub() Throw New UnauthorizedAccessException(), 3, 1))
    End Sub
End Class
