Imports NorveNix
Imports SharedCode

Namespace AlleRel.Net
Public Module UserFileInitializationManager


    ''' <summary>
    ''' Runs once at startup, in three stages: trim the logs, create the user folders, then write
    ''' the bundled files into them. Every step is repeatable: CreateDirectory does nothing for a
    ''' folder that already exists, and the initializers run again on every start.
    ''' </summary>
    Public Sub InitializeAllUserFiles()

        ' FROM THIS POINT ON COM CODE MUST NOT BE RUN .... WILL MISCONFIGURE USER REGISTRY!!!!!!

        ' Be aware of the two special cases here, where the file exists, but the existing file must be moved.
        ' These special conditions have been removed, so we don't want to deal with legacy users.
        '   CYRETEC_Logger.ini existed before being moved to cyretec.ini, in a couple of releases.
        '   Callsign.pat existed before being moved to User.
        ' If the copy is done twice, that should be OK, if there are no renames.

        SharedLib.LimitTextFileSizeIfNeeded(SharedCode.FilePathMgr.LogErrorTxt.FilePath, 512000, SharedCode.FilePathMgr.LogErrorBakTxt.FilePath, 1024 * 1024 * 10)

        ' Unlike the error log call above, the two trace files pass an empty second path and a
        ' zero second limit. 1024 * 1024 * 10 is 10,485,760 bytes, against 512,000 bytes for the
        ' error log.
        SharedLib.LimitTextFileSizeIfNeeded(SharedCode.FilePathMgr.UpdClientTraceFile.FilePath, 1024 * 1024 * 10, "", 0)
        SharedLib.LimitTextFileSizeIfNeeded(SharedCode.FilePathMgr.TcpClientTraceFile.FilePath, 1024 * 1024 * 10, "", 0)

        ' User folders should already be initialized via the EnsureStartupFoldersExist call.
        ' But making them extra-certain they exist here.  The probability, however, is extremely low.
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserUdc)
        ' CreateDirectory also creates any missing parent folders and throws if the path cannot be
        ' created. A failure here stops startup before any file is copied.
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserFunctionKeyMacros)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserSkinsAndLayouts)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserSupportFiles)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserWav)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserLettersNumbersFiles)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserDatabases)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserTransactionLogs)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserPacketDatabaseDDL)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserAdminDatabaseDDL)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserDXLogDatabaseDDL)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserSystemFiles)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserCallHistoryFiles)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserGoalFiles)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserAdifCabrilloFiles)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserQsoRecordingFiles)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserDiagnostics)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserPiperModelFiles)
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserPiperExeFiles)
        ' The PIPER folder is built by appending to FolderPathUserWav rather than taken from
        ' FilePathMgr. This call alone would also create FolderPathUserWav if it were missing.
        IO.Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserWav & "\PIPER")

        ' Files and folders on the 'User Start Folder' Must ALWAYS be updated.  
        ' Do not add anything to IoSupportFiles, or IoDefaultFiles with path(s) pointing directly into the User Start Folder.

        ' Force Copy:  Files in these lists will be overwritten with the version in the Program Start Folder,
        '              unless the files already exist and 'Preserve on Update' is set.

        ' IoSupportFiles consists of files that must exist in the Folders Under User
        ' They will be used by their assigned code at application runtime.
        ' (Files in the root of the User Folder (such as the Hamlib.dll) still go on the FilePathMgr Class.)

        ' These files could be reloaded by the user after an update (if, for example, their data files got messed up.)
        ' If the data files are bad, they should also probably apply the default settings file after restoring the data files.

        Dim IoSupportFiles As New List(Of UserFileInitializer)
        ' Master_Scp and Wl_cty use CopyNoMigrate, not ForceCopy like the other reference tables
        ' below. A copy the user already has is kept, not replaced by the bundled one.
        IoSupportFiles.Add(New CopyNoMigrateFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.MASTER1, SharedCode.FilePathMgr.Master_Scp.FilePath)))
        IoSupportFiles.Add(New CopyNoMigrateFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.wl_cty, SharedCode.FilePathMgr.Wl_cty_Dat.FilePath)))
        ' The ForceCopy entries from here on are rewritten from the bundled resource on each
        ' start, so edits to them do not survive a restart unless 'Preserve on Update' applies.
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.StatesAndProvinces, SharedCode.FilePathMgr.StatesAndProvinces.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.ARRLSections, SharedCode.FilePathMgr.ArrlSections.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.QSOParty, SharedCode.FilePathMgr.QSOPartyCounty.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.bartg, SharedCode.FilePathMgr.BARTG.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.Exchpoints, SharedCode.FilePathMgr.EXCHPOINT.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.CT, SharedCode.FilePathMgr.CT.FilePath)))
        ' This one is no longer needed. Use UdcSupportFiles instead.
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.EUAREACDS, SharedCode.FilePathMgr.EUAREACDS.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.EUDXC, SharedCode.FilePathMgr.EUDXC.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.HACounties, SharedCode.FilePathMgr.HACounties.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.PAProvincie, SharedCode.FilePathMgr.PAProvincie.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.callsign, SharedCode.FilePathMgr.CallsignPat.FilePath)))
        ' Text resources such as DefaultSettings and the UDC help go through
        ' StringResourceBasedUserFileMap. Binary resources go through the ByteArray map. Pick the
        ' map that matches the resource's type when adding an entry.
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.DefaultSettings, SharedCode.FilePathMgr.DefaultSetting.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.wwpmc, SharedCode.FilePathMgr.WWPmc.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.Naur, SharedCode.FilePathMgr.Naur.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.WAE, SharedCode.FilePathMgr.Wae.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.oblast, SharedCode.FilePathMgr.Oblast.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.RDAC, SharedCode.FilePathMgr.RDAC.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.OKOMDX, SharedCode.FilePathMgr.OKOMDX.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources._UDC_Help, SharedCode.FilePathMgr.UDC_HELP.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.KDAC, SharedCode.FilePathMgr.KDAC.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New ByteArrayResourceBasedUserFileMap(My.Resources.Ukrainian, SharedCode.FilePathMgr.Ukr.FilePath)))


        ' File is 'special case', contains user data.

        IoSupportFiles.Add(New CopyNoMigrateFileInitializer(New StringResourceBasedUserFileMap(My.Resources.CYRETEC_Logger, SharedCode.FilePathMgr.Logger_Ini.FilePath)))
        ' Migration:  User places Logger.ini
        ' No copy here. ScoreReporting is considered user data and should never be overwritten if present.
        IoSupportFiles.Add(New CopyNoMigrateFileInitializer(New StringResourceBasedUserFileMap(My.Resources.RealtimeScoreReport, SharedCode.FilePathMgr.ScoreReporting_Ini.FilePath)))
        ' The SSB, Digi and CW message templates are user-editable, so they are only written when
        ' absent, the same as the ini files above.
        IoSupportFiles.Add(New CopyNoMigrateFileInitializer(New StringResourceBasedUserFileMap(My.Resources.SSBDefaultMessages, SharedCode.FilePathMgr.DefaultSSBMessages.FilePath)))
        IoSupportFiles.Add(New CopyNoMigrateFileInitializer(New StringResourceBasedUserFileMap(My.Resources.DigiDefaultMessages, SharedCode.FilePathMgr.DefaultDigiMessages.FilePath)))
        IoSupportFiles.Add(New CopyNoMigrateFileInitializer(New StringResourceBasedUserFileMap(My.Resources.CWDefaultMessages, SharedCode.FilePathMgr.DefaultCWMessages.FilePath)))

        ' Database DDL FIles
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.PacketSpotsDDL_0001_initial_schema_and_data, SharedCode.FilePathMgr.FilePacketDatabaseDDL_0001_initial_schema_and_data.FilePath)))
        ' Each numbered schema script needs its own resource and FilePathMgr entry. A new update
        ' script only reaches the user DDL folders once a line is added here, and its folder must
        ' be among those created above.
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.AdminDDL_0001_initial_schema_and_data, SharedCode.FilePathMgr.FileAdminDatabaseDDL_0001_initial_schema_and_data.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.DXLogDDL_0001_initial_schema_and_data, SharedCode.FilePathMgr.FileDxLogDatabaseDDL_0001_initial_schema_and_data.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.PacketSpotsDDL_0002_updates, SharedCode.FilePathMgr.FilePacketDatabaseDDL_0002_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.PacketSpotsDDL_0003_updates, SharedCode.FilePathMgr.FilePacketDatabaseDDL_0003_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.DXLogDDL_0002_updates, SharedCode.FilePathMgr.FileDxLogDatabaseDDL_0002_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.DXLogDDL_0003_updates, SharedCode.FilePathMgr.FileDxLogDatabaseDDL_0003_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.DXLogDDL_0004_updates, SharedCode.FilePathMgr.FileDxLogDatabaseDDL_0004_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.AdminDDL_0002_updates, SharedCode.FilePathMgr.FileAdminDatabaseDDL_0002_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.AdminDDL_0003_updates, SharedCode.FilePathMgr.FileAdminDatabaseDDL_0003_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.AdminDDL_0004_updates, SharedCode.FilePathMgr.FileAdminDatabaseDDL_0004_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.AdminDDL_0005_updates, SharedCode.FilePathMgr.FileAdminDatabaseDDL_0005_updates.FilePath)))
        IoSupportFiles.Add(New ForceCopyFileInitializer(New StringResourceBasedUserFileMap(My.Resources.AdminDDL_0006_updates, SharedCode.FilePathMgr.FileAdminDatabaseDDL_0006_updates.FilePath)))

        ' Entries run in list order with no exception handling. If one InitializeFile throws, the
        ' entries after it are not written and the exception passes to the caller.
        For Each file As UserFileInitializer In IoSupportFiles
            file.InitializeFile()
        Next

        Return
    End Sub

End Module
End Namespace
