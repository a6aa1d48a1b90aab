Imports System.Data.SQLite

''' <summary>The start's own rules: the databases of a fresh user folder, settings, the country file, where the window takes its first keys.</summary>
<Collection("Logger")>
Public Class StartTests
    Private ReadOnly logger As StartedLogger

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
    End Sub

    <Fact>
    Public Sub AFreshUserFolderGetsItsDatabasesUpgradedToTheLastScript()
        Assert.True(SingletonsInitialized)
        Assert.Empty(logger.StartExceptions)
        Dim folder As String = SharedCode.FilePathMgr.FolderPathUserDatabases
        Dim expected As New Dictionary(Of DBInterface, Integer) From {{AdminDb, 6}, {DXLogDb, 4}, {PacketDb, 3}}
        For Each db As DBInterface In expected.Keys
            Assert.StartsWith(folder, db.DBFileDetails.FilePath)
            Assert.True(db.DBFileDetails.Exists)
            Dim engine As New DatabaseUpgradeEngine(db)
            Assert.Equal(expected(db), engine.GetCurrentDBVersion())
            ' The next start finds nothing newer: no script runs, so no backup is taken.
            engine.UpgradeIfNeeded(True)
            Assert.Equal(expected(db), engine.GetCurrentDBVersion())
        Next
        Assert.Empty(Directory.GetFiles(folder, "*.bkup-*"))
    End Sub

    <Fact>
    Public Sub SettingsFallBackFromTheIniToTheAdminTableToTheCallersDefault()
        ' The Admin table is given its row before the first lookup: the lookup keeps misses.
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Keyy", "TestAdminKey"), New SQLiteParameter("@Section", "TestSection"), New SQLiteParameter("@Default", "admin")}
        AdminDb.ExecuteNonQuery("Insert into Settings (Keyy, Section, [Default]) values (@Keyy, @Section, @Default)", p)

        Assert.Equal("caller", GetCYRETECSetting("TestNoKey", "caller"))
        ' Keys the Admin table doesn't know are read from the INI's Configurer section.
        SharedCode.WritePrivateProfileString("Configurer", "TestIniKey", "ini", CommonWithPost.INIFileName)
        Assert.Equal("ini", GetCYRETECSetting("TestIniKey", "caller"))
        Assert.Equal("admin", GetCYRETECSetting("TestAdminKey", "caller"))
        ' Known keys are read from their own section, and the INI wins.
        SharedCode.WritePrivateProfileString("TestSection", "TestAdminKey", "ini", CommonWithPost.INIFileName)
        Assert.Equal("ini", GetCYRETECSetting("TestAdminKey", "caller"))
    End Sub

    <Fact>
    Public Sub ACallIsResolvedFromTheBundledCountryFile()
        ' Tools > import country list, forced: the bundled file without a file dialog.
        logger.OnUi(Sub() LoadCtyData(True))
        Dim c As New CountryClass
        Assert.True(c.FindCountry("W6YX"))
        ' The zones of the call area (#K: W6(3)[6]) replace the country's own (5, 8).
        Assert.Equal(("K", "NA", 3, 6), (c.CountryPrefix, c.Continent, c.CQZone, c.IARUZone))
        ' The longest prefix wins (EA8 over EA).
        Assert.True(c.FindCountry("EA8XX"))
        Assert.Equal(("EA8", "AF", 33), (c.CountryPrefix, c.Continent, c.CQZone))
        ' A prefix before the call names the country.
        Assert.True(c.FindCountry("DA/K1ABC"))
        Assert.Equal(("DL", "EU", 14), (c.CountryPrefix, c.Continent, c.CQZone))
        Assert.False(c.FindCountry("QQ1ZZ"))
        Assert.Equal("", c.CountryPrefix)
    End Sub

    <Fact>
    Public Sub TheStartedWindowTakesItsFirstKeysInTheCallBox()
        Dim w As EntryWindow = logger.Window
        Assert.Same(w.CallSign, logger.OnUi(Function() w.ActiveControl))
    End Sub
End Class
