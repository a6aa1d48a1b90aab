' FilePathManager is the single process-wide object that hands out FileDetails entries for the
' application's fixed files. Each entry pairs a folder path from FilePathManagerBase with a fixed
' file name. Every property builds its entry on first read, caches it in a private field and
' returns that same object afterwards. The constructor runs TryInitialize, and if that returns
' False it stops execution with End, so GetInstance is the only way to obtain the object. Only two
' members change cached state: ResetTransactionLog drops the transaction log entry so its name is
' read again, and ChangeDxLogDbName swaps in a new DX log database entry.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.IO
Imports NorveNix

Namespace AlleRel.Net


''' <summary>
''' A small data holder that pairs a text payload with a validity flag. Nothing in this class ties
''' the two together, so callers must set each one themselves.
''' </summary>
Public Class GrittyMessage

  ''' <summary>
  ''' The defaults mean a freshly created message reports Valid = False with empty Data until a
  ''' caller fills both in.
  ''' </summary>
  Public Property Data As String = ""
  Public Property Valid As Boolean = False

End Class


''' <summary>
''' Central Singleton to provide access to all filename/filepath
''' information.  No routine use of this module should form strings
''' containing a filePath for any reason.
''' </summary>
Public NotInheritable Class FilePathManager
  Inherits FilePathManagerBase

  ''' <summary>
  ''' Private, so no code outside this class can create a second instance, and GetInstance is the
  ''' only entry point.
  ''' </summary>
  Private Sub New()
    ' A failed initialization does not throw to the caller. End stops the program at this point,
    ' so GetInstance never returns an instance whose TryInitialize reported failure.
    If Not TryInitialize() Then
      End
    End If
  End Sub

  ''' <summary>
  ''' Singleton implementation, this will never be Nothing.
  ''' Is not guaranteed to be initialized
  ''' </summary>
  Public Shared Function GetInstance() As FilePathManager
    ' A Static local with an initializer is created on the first call only, and Visual Basic
    ' guards that initializer so concurrent first calls still produce one object. Every later call
    ' returns the same reference.
    Static instance As New FilePathManager
    Return instance
  End Function

#Region " Support File Details "

  ''' <summary>Hardcoded location (for now, an issue with a dll)</summary>
  Private _Master_Scp As FileDetails
  ''' <summary>
  ''' This shows the pattern every file property below repeats. On the first read a FileDetails is
  ''' built from the folder path as it is at that moment, stored in the backing field, and then
  ''' returned unchanged on later reads.
  ''' </summary>
  Public ReadOnly Property Master_Scp As FileDetails
    Get
      ' Once the field is set, later changes to FolderPathUserSupportFiles do not reach this
      ' entry. Nothing in this class clears the field.
      If _Master_Scp Is Nothing Then
        _Master_Scp = New FileDetails(FolderPathUserSupportFiles, "master.scp")
      End If
      Return _Master_Scp
    End Get
  End Property

  ''' <summary>Hardcoded location (for now, an issue with a dll)</summary>
  Private _Wl_cty_Dat As FileDetails
  Public ReadOnly Property Wl_cty_Dat As FileDetails
    Get
      If _Wl_cty_Dat Is Nothing Then
        _Wl_cty_Dat = New FileDetails(FolderPathUserSupportFiles, "wl_cty.dat")
      End If
      Return _Wl_cty_Dat
    End Get
  End Property

  ''' <summary>Hardcoded location (for now, an issue with local/roaming)</summary>
  Private _lastinit_donotedit_txt As FileDetails
  ''' <summary>
  ''' This entry sits directly in FolderPathUser, not in the support-files subfolder that most other
  ''' entries use.
  ''' </summary>
  Public ReadOnly Property Lastinit_donotedit_txt As FileDetails
    Get
      If _lastinit_donotedit_txt Is Nothing Then
        _lastinit_donotedit_txt = New FileDetails(FolderPathUser, "lastinit_donotedit.txt")
      End If
      Return _lastinit_donotedit_txt
    End Get
  End Property

  ''' <summary>ARRL Sections sec file</summary>
  Private _Arrl_Sections As FileDetails
  ''' <summary>
  ''' This is one of many .sec files, all resolved under FolderPathUserSupportFiles. Only the file
  ''' name differs between them.
  ''' </summary>
  Public ReadOnly Property ArrlSections As FileDetails
    Get
      If _Arrl_Sections Is Nothing Then
        _Arrl_Sections = New FileDetails(FolderPathUserSupportFiles, "ARRLSections.sec")
      End If
      Return _Arrl_Sections
    End Get
  End Property

#End Region

#Region " WAV File Details "

  ''' <summary>Hardcoded location (for now, an issue with a dll)</summary>
  Private _assist_wav As FileDetails
  ''' <summary>
  ''' The WAV entries resolve against FolderPathApplicationWav, an application folder rather than
  ''' one of the user folders used by most other entries.
  ''' </summary>
  Public ReadOnly Property Assist_wav As FileDetails
    Get
      If _assist_wav Is Nothing Then
        _assist_wav = New FileDetails(FolderPathApplicationWav, "Assist.wav")
      End If
      Return _assist_wav
    End Get
  End Property

  ''' <summary>Hardcoded location (for now, an issue with a dll)</summary>
  Private _empty_wav As FileDetails
  Public ReadOnly Property Empty_wav As FileDetails
    Get
      If _empty_wav Is Nothing Then
        _empty_wav = New FileDetails(FolderPathApplicationWav, "Empty.wav")
      End If
      Return _empty_wav
    End Get
  End Property

  Private _DefaultSetting As FileDetails
  ''' <summary>
  ''' Although it is grouped with the WAV files, this is a text file resolved under
  ''' FolderPathUserSystemFiles.
  ''' </summary>
  Public ReadOnly Property DefaultSetting As FileDetails
    Get
      If _DefaultSetting Is Nothing Then
        _DefaultSetting = New FileDetails(FolderPathUserSystemFiles, "DefaultSettings.txt")
      End If
      Return _DefaultSetting
    End Get
  End Property

#End Region

#Region " Log File Details "

  Private _transactionLog As FileDetails
  ''' <summary>
  ''' This is the only entry whose file name is not a literal. Because the name is read once and
  ''' cached, a caller that changes the backup log name must call ResetTransactionLog before reading
  ''' this property again.
  ''' </summary>
  Public ReadOnly Property TransactionLog As FileDetails
    Get
      If _transactionLog Is Nothing Then
        ' The file name comes from AlleRelCommon.BackupLogName at the moment of the first read. A
        ' later change to that name has no effect until ResetTransactionLog clears the cache.
        _transactionLog = New FileDetails(FolderPathUserTransactionLogs, AlleRelCommon.BackupLogName)
      End If
      Return _transactionLog
    End Get
  End Property

  ''' <summary>
  ''' This is to undo the current saved transaction log.  This is needed because the startup
  ''' assumes that N1MMLConfig.GetInstance.DefaultBackupLogName is valid.
  ''' </summary>
  Public Sub ResetTransactionLog()
    ' The next TransactionLog read builds a fresh FileDetails from the current BackupLogName. Any
    ' FileDetails a caller already holds keeps pointing at the old name.
    _transactionLog = Nothing
  End Sub

#End Region

#Region " 'Do_Not_Use_Or_Erase.s3db' "

  Private _donotuseorerase As FileDetails
  ''' <summary>
  ''' Not sure what this file is.  it is not yet used, but exists in the dev middleware
  ''' </summary>
  Public ReadOnly Property DoNotUseorErase As FileDetails
    Get
      If _donotuseorerase Is Nothing Then
        ' This entry resolves to the same databases folder as the DX log, packet spots and admin
        ' databases.
        _donotuseorerase = New FileDetails(FolderPathUserDatabases, "Do_Not_Use_Or_Erase.s3db")
      End If
      Return _donotuseorerase
    End Get
  End Property

#End Region

#Region " DxLog Db Details "

  Private _dxLogDb As FileDetails
  ''' <summary>
  ''' The default name is used only until ChangeDxLogDbName runs. After that, this property returns
  ''' the replacement entry, because the field is no longer Nothing.
  ''' </summary>
  Public ReadOnly Property DxLogDb As FileDetails
    Get
      If _dxLogDb Is Nothing Then
        _dxLogDb = New FileDetails(FolderPathUserDatabases, "CYRETEC DXLog.s3db")
      End If
      Return _dxLogDb
    End Get
  End Property

  Private _dxLogDatabaseBaseDDL As FileDetails
  ''' <summary>
  ''' The DX log DDL scripts are numbered 0001 to 0004 and all live in
  ''' FolderPathUserDXLogDatabaseDDL. The number in each property name is the way to tell them
  ''' apart.
  ''' </summary>
  Public ReadOnly Property FileDxLogDatabaseDDL_0001_initial_schema_and_data As FileDetails
    Get
      If _dxLogDatabaseBaseDDL Is Nothing Then
        _dxLogDatabaseBaseDDL = New FileDetails(FolderPathUserDXLogDatabaseDDL, "0001_initial_schema_and_data.sql")
      End If
      Return _dxLogDatabaseBaseDDL
    End Get
  End Property

  Private _dxLogDatabase0002DDL As FileDetails
  Public ReadOnly Property FileDxLogDatabaseDDL_0002_updates As FileDetails
    Get
      If _dxLogDatabase0002DDL Is Nothing Then
        _dxLogDatabase0002DDL = New FileDetails(FolderPathUserDXLogDatabaseDDL, "0002_updates.sql")
      End If
      Return _dxLogDatabase0002DDL
    End Get
  End Property

  Private _dxLogDatabase0003DDL As FileDetails
  ''' <summary>
  ''' The property name carries only the number, but the file name has an extra suffix,
  ''' "0003_updates_Skeds_Table.sql". When locating the file on disk, search by the string here, not
  ''' by the property name.
  ''' </summary>
  Public ReadOnly Property FileDxLogDatabaseDDL_0003_updates As FileDetails
    Get
      If _dxLogDatabase0003DDL Is Nothing Then
        _dxLogDatabase0003DDL = New FileDetails(FolderPathUserDXLogDatabaseDDL, "0003_updates_Skeds_Table.sql")
      End If
      Return _dxLogDatabase0003DDL
    End Get
  End Property


  Private _dxLogDatabase0004DDL As FileDetails
  Public ReadOnly Property FileDxLogDatabaseDDL_0004_updates As FileDetails
    Get
      If _dxLogDatabase0004DDL Is Nothing Then
        ' Like 0003, this file name adds a "_Skeds_Table" suffix that the property name does not
        ' show.
        _dxLogDatabase0004DDL = New FileDetails(FolderPathUserDXLogDatabaseDDL, "0004_updates_Skeds_Table.sql")
      End If
      Return _dxLogDatabase0004DDL
    End Get
  End Property

  ''' <summary>
  ''' Unlike the lazy getters, this overwrites the cached DX log entry every time it is called, even
  ''' when one already exists.
  ''' </summary>
  Public Sub ChangeDxLogDbName(newName As String)
    ' Only the final file name part is kept. For example, "D:\Logs\Contest.s3db" becomes
    ' "Contest.s3db", so the database always ends up in the user databases folder, whatever folder
    ' the caller passed.
    newName = Path.GetFileName(newName)
    ' The folder comes from FilePathMgr rather than from this instance's own inherited
    ' FolderPathUserDatabases property, which the lazy getter above uses.
    _dxLogDb = New FileDetails(FilePathMgr.FolderPathUserDatabases, newName)
  End Sub

#End Region

#Region " Packet Spots Db Details "

  Private _packetSpotsDb As FileDetails
  ''' <summary>
  ''' The packet spots database shares FolderPathUserDatabases with the DX log and admin databases,
  ''' but its DDL scripts come from a separate folder.
  ''' </summary>
  Public ReadOnly Property PacketSpotsDb As FileDetails
    Get
      If _packetSpotsDb Is Nothing Then
        _packetSpotsDb = New FileDetails(FolderPathUserDatabases, "CYRETEC Packet Spots.s3db")
      End If
      Return _packetSpotsDb
    End Get
  End Property

  Private _filePacketDatabaseBaseDDL As FileDetails
  ''' <summary>
  ''' The file name "0001_initial_schema_and_data.sql" is also used by the DX log and admin scripts.
  ''' Those are different files only because each database has its own DDL folder.
  ''' </summary>
  Public ReadOnly Property FilePacketDatabaseDDL_0001_initial_schema_and_data As FileDetails
    Get
      If _filePacketDatabaseBaseDDL Is Nothing Then
        _filePacketDatabaseBaseDDL = New FileDetails(FolderPathUserPacketDatabaseDDL, "0001_initial_schema_and_data.sql")
      End If
      Return _filePacketDatabaseBaseDDL
    End Get
  End Property

  Private _filePacket0002DDL As FileDetails
  Public ReadOnly Property FilePacketDatabaseDDL_0002_updates As FileDetails
    Get
      If _filePacket0002DDL Is Nothing Then
        _filePacket0002DDL = New FileDetails(FolderPathUserPacketDatabaseDDL, "0002_updates.sql")
      End If
      Return _filePacket0002DDL
    End Get
  End Property

  Private _filePacket0003DDL As FileDetails
  Public ReadOnly Property FilePacketDatabaseDDL_0003_updates As FileDetails
    Get
      If _filePacket0003DDL Is Nothing Then
        ' The property name says "updates", but the file it points to is
        ' "0003_add_spotcount_table.sql".
        _filePacket0003DDL = New FileDetails(FolderPathUserPacketDatabaseDDL, "0003_add_spotcount_table.sql")
      End If
      Return _filePacket0003DDL
    End Get
  End Property

#End Region

#Region " Admin Db Details "

  Private _adminDb As FileDetails
  ''' <summary>
  ''' The admin database has the longest script chain in this class, with six DDL entries from 0001
  ''' to 0006, all under FolderPathUserAdminDatabaseDDL.
  ''' </summary>
  Public ReadOnly Property AdminDb As FileDetails
    Get
      If _adminDb Is Nothing Then
        _adminDb = New FileDetails(FolderPathUserDatabases, "CYRETEC Admin.s3db")
      End If
      Return _adminDb
    End Get
  End Property

  Private _adminDatabaseBaseDDL As FileDetails
  Public ReadOnly Property FileAdminDatabaseDDL_0001_initial_schema_and_data As FileDetails
    Get
      If _adminDatabaseBaseDDL Is Nothing Then
        _adminDatabaseBaseDDL = New FileDetails(FolderPathUserAdminDatabaseDDL, "0001_initial_schema_and_data.sql")
      End If
      Return _adminDatabaseBaseDDL
    End Get
  End Property

  Private _adminDatabase0002DDL As FileDetails
  Public ReadOnly Property FileAdminDatabaseDDL_0002_updates As FileDetails
    Get
      If _adminDatabase0002DDL Is Nothing Then
        _adminDatabase0002DDL = New FileDetails(FolderPathUserAdminDatabaseDDL, "0002_updates.sql")
      End If
      Return _adminDatabase0002DDL
    End Get
  End Property

  Private _adminDatabase0003DDL As FileDetails
  Public ReadOnly Property FileAdminDatabaseDDL_0003_updates As FileDetails
    Get
      If _adminDatabase0003DDL Is Nothing Then
        ' The file name carries a "_PACKET_Buttons" suffix that the property name does not show.
        _adminDatabase0003DDL = New FileDetails(FolderPathUserAdminDatabaseDDL, "0003_updates_PACKET_Buttons.sql")
      End If
      Return _adminDatabase0003DDL
    End Get
  End Property

  Private _adminDatabase0004DDL As FileDetails
  Public ReadOnly Property FileAdminDatabaseDDL_0004_updates As FileDetails
    Get
      If _adminDatabase0004DDL Is Nothing Then
        ' The file name carries an "_Antennas_Table" suffix that the property name does not show.
        _adminDatabase0004DDL = New FileDetails(FolderPathUserAdminDatabaseDDL, "0004_updates_Antennas_Table.sql")
      End If
      Return _adminDatabase0004DDL
    End Get
  End Property

  Private _adminDatabase0005DDL As FileDetails
  Public ReadOnly Property FileAdminDatabaseDDL_0005_updates As FileDetails
    Get
      If _adminDatabase0005DDL Is Nothing Then
        _adminDatabase0005DDL = New FileDetails(FolderPathUserAdminDatabaseDDL, "0005_updates.sql")
      End If
      Return _adminDatabase0005DDL
    End Get
  End Property

  Private _adminDatabase0006DDL As FileDetails
  Public ReadOnly Property FileAdminDatabaseDDL_0006_updates As FileDetails
    Get
      If _adminDatabase0006DDL Is Nothing Then
        _adminDatabase0006DDL = New FileDetails(FolderPathUserAdminDatabaseDDL, "0006_updates.sql")
      End If
      Return _adminDatabase0006DDL
    End Get
  End Property

#End Region

#Region " Commonly referenced Folders and Files "

  Private _logger_Ini As FileDetails
  ''' <summary>
  ''' Both .ini entries in this region resolve directly under FolderPathUser, beside LogError.txt
  ''' and the lastinit file.
  ''' </summary>
  Public ReadOnly Property Logger_Ini As FileDetails
    Get
      If _logger_Ini Is Nothing Then
        _logger_Ini = New FileDetails(FolderPathUser, "CYRETEC Logger.ini")
      End If
      Return _logger_Ini
    End Get
  End Property

  Private _scorereporting_Ini As FileDetails
  Public ReadOnly Property ScoreReporting_Ini As FileDetails
    Get
      If _scorereporting_Ini Is Nothing Then
        _scorereporting_Ini = New FileDetails(FolderPathUser, "realtimescorereport.ini")
      End If
      Return _scorereporting_Ini
    End Get
  End Property

#End Region

#Region " Added for CTESTWIN Replacement "

  Private _QSOPartyCounty As FileDetails
  ''' <summary>
  ''' The .sec entries in this region all sit in FolderPathUserSupportFiles. Some property names
  ''' differ from their file names, for example Ukr maps to "Ukrainian.sec" and EXCHPOINT maps to
  ''' "Exchpoints.sec".
  ''' </summary>
  Public ReadOnly Property QSOPartyCounty As FileDetails
    Get
      If _QSOPartyCounty Is Nothing Then
        _QSOPartyCounty = New FileDetails(FolderPathUserSupportFiles, "QSOParty.sec")
      End If
      Return _QSOPartyCounty
    End Get
  End Property

  Private _BARTG As FileDetails
  Public ReadOnly Property BARTG As FileDetails
    Get
      If _BARTG Is Nothing Then
        _BARTG = New FileDetails(FolderPathUserSupportFiles, "BARTG.sec")
      End If
      Return _BARTG
    End Get
  End Property

  Private _EXCHPOINT As FileDetails
  Public ReadOnly Property EXCHPOINT As FileDetails
    Get
      If _EXCHPOINT Is Nothing Then
        _EXCHPOINT = New FileDetails(FolderPathUserSupportFiles, "Exchpoints.sec")
      End If
      Return _EXCHPOINT
    End Get
  End Property

  Private _CT As FileDetails
  Public ReadOnly Property CT As FileDetails
    Get
      If _CT Is Nothing Then
        _CT = New FileDetails(FolderPathUserSupportFiles, "CT.sec")
      End If
      Return _CT
    End Get
  End Property

  Private _EUAREACDS As FileDetails
  Public ReadOnly Property EUAREACDS As FileDetails
    Get
      If _EUAREACDS Is Nothing Then
        _EUAREACDS = New FileDetails(FolderPathUserSupportFiles, "EUAREACDS.sec")
      End If
      Return _EUAREACDS
    End Get
  End Property

  Private _HACounties As FileDetails
  Public ReadOnly Property HACounties As FileDetails
    Get
      If _HACounties Is Nothing Then
        _HACounties = New FileDetails(FolderPathUserSupportFiles, "HACounties.sec")
      End If
      Return _HACounties
    End Get
  End Property

  Private _PAProvincie As FileDetails
  Public ReadOnly Property PAProvincie As FileDetails
    Get
      If _PAProvincie Is Nothing Then
        _PAProvincie = New FileDetails(FolderPathUserSupportFiles, "PAProvincie.sec")
      End If
      Return _PAProvincie
    End Get
  End Property

  Private _WWPmc As FileDetails
  Public ReadOnly Property WWPmc As FileDetails
    Get
      If _WWPmc Is Nothing Then
        _WWPmc = New FileDetails(FolderPathUserSupportFiles, "wwpmc.sec")
      End If
      Return _WWPmc
    End Get
  End Property

  Private _RDAC As FileDetails
  Public ReadOnly Property RDAC As FileDetails
    Get
      If _RDAC Is Nothing Then
        _RDAC = New FileDetails(FolderPathUserSupportFiles, "RDAC.sec")
      End If
      Return _RDAC
    End Get
  End Property

  Private _EUDXC As FileDetails
  Public ReadOnly Property EUDXC As FileDetails
    Get
      If _EUDXC Is Nothing Then
        _EUDXC = New FileDetails(FolderPathUserSupportFiles, "EUDXC.sec")
      End If
      Return _EUDXC
    End Get
  End Property

  Private _OKOMDX As FileDetails
  Public ReadOnly Property OKOMDX As FileDetails
    Get
      If _OKOMDX Is Nothing Then
        _OKOMDX = New FileDetails(FolderPathUserSupportFiles, "OKOMDX.sec")
      End If
      Return _OKOMDX
    End Get
  End Property

  Private _UDC_HELP As FileDetails
  Public ReadOnly Property UDC_HELP As FileDetails
    Get
      If _UDC_HELP Is Nothing Then
        ' This is the only entry in this region that resolves against FolderPathUserUdc instead of
        ' the support-files folder, and it is a .txt file, not a .sec file.
        _UDC_HELP = New FileDetails(FolderPathUserUdc, "_UDC_HELP.txt")
      End If
      Return _UDC_HELP
    End Get
  End Property

  Private _JA As FileDetails
  Public ReadOnly Property JA As FileDetails
    Get
      If _JA Is Nothing Then
        _JA = New FileDetails(FolderPathUserSupportFiles, "JA.sec")
      End If
      Return _JA
    End Get
  End Property

  Private _KDAC As FileDetails
  Public ReadOnly Property KDAC As FileDetails
    Get
      If _KDAC Is Nothing Then
        _KDAC = New FileDetails(FolderPathUserSupportFiles, "KDAC.sec")
      End If
      Return _KDAC
    End Get
  End Property

  Private _Naur As FileDetails
  Public ReadOnly Property Naur As FileDetails
    Get
      If _Naur Is Nothing Then
        _Naur = New FileDetails(FolderPathUserSupportFiles, "Naur.sec")
      End If
      Return _Naur
    End Get
  End Property

  Private _Oblast As FileDetails
  Public ReadOnly Property Oblast As FileDetails
    Get
      If _Oblast Is Nothing Then
        _Oblast = New FileDetails(FolderPathUserSupportFiles, "oblast.sec")
      End If
      Return _Oblast
    End Get
  End Property

  Private _Ukr As FileDetails
  Public ReadOnly Property Ukr As FileDetails
    Get
      If _Ukr Is Nothing Then
        _Ukr = New FileDetails(FolderPathUserSupportFiles, "Ukrainian.sec")
      End If
      Return _Ukr
    End Get
  End Property

  Private _Wae As FileDetails
  Public ReadOnly Property Wae As FileDetails
    Get
      If _Wae Is Nothing Then
        _Wae = New FileDetails(FolderPathUserSupportFiles, "WAE.sec")
      End If
      Return _Wae
    End Get
  End Property

  Private _StatesAndProvinces As FileDetails
  Public ReadOnly Property StatesAndProvinces As FileDetails
    Get
      If _StatesAndProvinces Is Nothing Then
        _StatesAndProvinces = New FileDetails(FolderPathUserSupportFiles, "StatesAndProvinces.sec")
      End If
      Return _StatesAndProvinces
    End Get
  End Property

#End Region

#Region " Callsign Details "

  Private _callsignPat As FileDetails
  ''' <summary>
  ''' The callsign pattern file sits in the support-files folder alongside the .sec files.
  ''' </summary>
  Public ReadOnly Property CallsignPat As FileDetails
    Get
      If _callsignPat Is Nothing Then
        _callsignPat = New FileDetails(FolderPathUserSupportFiles, "callsign.pat")
      End If
      Return _callsignPat
    End Get
  End Property

#End Region

#Region " MorseRunner Ahk File Details "

  Private _morseRunnerAhkFile As FileDetails
  Public ReadOnly Property MorseRunnerAhkFile As FileDetails
    Get
      If _morseRunnerAhkFile Is Nothing Then
        _morseRunnerAhkFile = New FileDetails(FolderPathUserSupportFiles, "MorseRunner-N1MMLPlus.ahk")
      End If
      Return _morseRunnerAhkFile
    End Get
  End Property

#End Region

#Region " LogError and LogErrorBak "

  Private _logErrorTxt As FileDetails
  Public ReadOnly Property LogErrorTxt As FileDetails
    Get
      If _logErrorTxt Is Nothing Then
        ' The error log and its backup are separate cached entries in the same folder. Nothing in
        ' this class moves or copies one to the other.
        _logErrorTxt = New FileDetails(FolderPathUser, "LogError.txt")
      End If
      Return _logErrorTxt
    End Get
  End Property

  Private _logErrorBakTxt As FileDetails
  Public ReadOnly Property LogErrorBakTxt As FileDetails
    Get
      If _logErrorBakTxt Is Nothing Then
        _logErrorBakTxt = New FileDetails(FolderPathUser, "LogErrorBak.txt")
      End If
      Return _logErrorBakTxt
    End Get
  End Property

#End Region

#Region " Network Client Trace File "

  Private _udpClientTraceFile As FileDetails
  ''' <summary>
  ''' The public name is spelled "Upd", while its field uses "udp". Callers must use
  ''' UpdClientTraceFile. Both trace files share the base name "NetworkTraces" and differ only by
  ''' extension.
  ''' </summary>
  Public ReadOnly Property UpdClientTraceFile As FileDetails
    Get
      If _udpClientTraceFile Is Nothing Then
        _udpClientTraceFile = New FileDetails(FolderPathUserDiagnostics, "NetworkTraces.udp")
      End If
      Return _udpClientTraceFile
    End Get
  End Property

  Private _tcpClientTraceFile As FileDetails
  Public ReadOnly Property TcpClientTraceFile As FileDetails
    Get
      If _tcpClientTraceFile Is Nothing Then
        _tcpClientTraceFile = New FileDetails(FolderPathUserDiagnostics, "NetworkTraces.tcp")
      End If
      Return _tcpClientTraceFile
    End Get
  End Property

#End Region

#Region " Function Key Default Message Files "

  Private _defaultCWMessages As FileDetails
  ''' <summary>
  ''' There is one default macro file for each of the three modes, CW, SSB and Digi, all in
  ''' FolderPathUserFunctionKeyMacros. Each file name contains spaces, so any caller that builds a
  ''' command line from these paths has to allow for that.
  ''' </summary>
  Public ReadOnly Property DefaultCWMessages As FileDetails
    Get
      If _defaultCWMessages Is Nothing Then
        _defaultCWMessages = New FileDetails(FolderPathUserFunctionKeyMacros, "CW Default Messages.mc")
      End If
      Return _defaultCWMessages
    End Get
  End Property

  Private _defaultSSBMessages As FileDetails
  Public ReadOnly Property DefaultSSBMessages As FileDetails
    Get
      If _defaultSSBMessages Is Nothing Then
        _defaultSSBMessages = New FileDetails(FolderPathUserFunctionKeyMacros, "SSB Default Messages.mc")
      End If
      Return _defaultSSBMessages
    End Get
  End Property

  Private _defaultDigiMessages As FileDetails
  Public ReadOnly Property DefaultDigiMessages As FileDetails
    Get
      If _defaultDigiMessages Is Nothing Then
        _defaultDigiMessages = New FileDetails(FolderPathUserFunctionKeyMacros, "Digi Default Messages.mc")
      End If
      Return _defaultDigiMessages
    End Get
  End Property

#End Region

End Class

End Namespace
