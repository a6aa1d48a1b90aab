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

    <Fact>
    Public Sub AFailingUpgradeScriptStopsTheUpgradeBeforeTheNextScript()
        ' Script 1 adds a column its table already has; script 2 is sound.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(logger.UserRoot, "ScriptedDb")).FullName
        File.WriteAllText(Path.Combine(folder, "0001_a.sql"), "BEGIN TRANSACTION; CREATE TABLE T(a); ALTER TABLE T ADD COLUMN a; PRAGMA user_version = 1; COMMIT;")
        File.WriteAllText(Path.Combine(folder, "0002_b.sql"), "BEGIN TRANSACTION; CREATE TABLE U(b); PRAGMA user_version = 2; COMMIT;")
        Dim db As New ScriptedDb(folder)
        SQLiteConnection.CreateFile(db.DBFileDetails.FilePath)
        Dim engine As New DatabaseUpgradeEngine(db)
        logger.OnUi(Sub() Assert.Throws(Of SQLiteException)(Sub() engine.UpgradeIfNeeded(False)))
        ' Script 2 has not run over the missing step 1, so the next start tries script 1 again.
        Assert.Equal(0, engine.GetCurrentDBVersion())
    End Sub

    <Fact>
    Public Sub TheDefaultsVersionIsReadPastABlankLine()
        Dim defaults As String = SharedCode.FilePathMgr.DefaultSetting.FilePath
        Dim given As Byte() = File.ReadAllBytes(defaults)
        Try
            File.WriteAllText(defaults, "; Default settings" & vbCrLf & vbCrLf & "General,Version,348" & vbCrLf)
            Assert.Equal(348, AlleRelCommon.GetDefaultsVersionNumber())
        Finally
            File.WriteAllBytes(defaults, given)
        End Try
    End Sub

    ''' <summary>A database file beside the upgrade scripts of its folder.</summary>
    Private NotInheritable Class ScriptedDb
        Inherits DBInterface
        Private ReadOnly folder As String

        Public Sub New(ByVal folder As String)
            Me.folder = folder
        End Sub

        Public Overrides ReadOnly Property LogicalDbName As String
            Get
                Return "Scripted"
            End Get
        End Property

        Public Overrides ReadOnly Property FolderPathUserDatabaseDDL As String
            Get
                Return folder
            End Get
        End Property

        Public Overrides ReadOnly Property DBFileDetails As NorveNix.FilePathManagerBase.FileDetails
            Get
                Return New NorveNix.FilePathManagerBase.FileDetails(folder, "Scripted.s3db")
            End Get
        End Property
    End Class
End Class
