Imports System.IO

''' <summary>
''' The folders of the program and of its user files. The user folder lies under PathRoot (the
''' Documents folder unless set before the first TryInitialize), so a test or a fresh user folder
''' only needs another PathRoot.
''' </summary>
Public MustInherit Class FilePathManagerBase
    Private Const UserFolderName As String = "CYRETEC Logger+ User Files"

    Public Shared Property PathRoot As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

    Public ReadOnly Property FolderPathApplication As String
    Public ReadOnly Property FolderPathApplicationWav As String
    Public ReadOnly Property FolderPathUser As String
    Public ReadOnly Property FolderPathUserAdifCabrilloFiles As String
    Public ReadOnly Property FolderPathUserCallHistoryFiles As String
    Public ReadOnly Property FolderPathUserDatabases As String
    Public ReadOnly Property FolderPathUserAdminDatabaseDDL As String
    Public ReadOnly Property FolderPathUserDXLogDatabaseDDL As String
    Public ReadOnly Property FolderPathUserPacketDatabaseDDL As String
    Public ReadOnly Property FolderPathUserDiagnostics As String
    Public ReadOnly Property FolderPathUserFunctionKeyMacros As String
    Public ReadOnly Property FolderPathUserGoalFiles As String
    Public ReadOnly Property FolderPathUserLettersNumbersFiles As String
    Public ReadOnly Property FolderPathUserPiperExeFiles As String
    Public ReadOnly Property FolderPathUserPiperModelFiles As String
    Public ReadOnly Property FolderPathUserQsoRecordingFiles As String
    Public ReadOnly Property FolderPathUserSkinsAndLayouts As String
    Public ReadOnly Property FolderPathUserSupportFiles As String
    Public ReadOnly Property FolderPathUserSystemFiles As String
    Public ReadOnly Property FolderPathUserTransactionLogs As String
    Public ReadOnly Property FolderPathUserUdc As String
    Public ReadOnly Property FolderPathUserWav As String

    ''' <summary>
    ''' Sets every folder path and creates the user folder. False when that folder can't be made.
    ''' </summary>
    Protected Function TryInitialize() As Boolean
        _FolderPathApplication = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
        _FolderPathApplicationWav = Path.Combine(FolderPathApplication, "Wav")
        _FolderPathUser = Path.Combine(PathRoot, UserFolderName)
        _FolderPathUserAdifCabrilloFiles = Path.Combine(FolderPathUser, "ExportFiles")
        _FolderPathUserCallHistoryFiles = Path.Combine(FolderPathUser, "CallHistory")
        _FolderPathUserDatabases = Path.Combine(FolderPathUser, "Databases")
        _FolderPathUserAdminDatabaseDDL = Path.Combine(FolderPathUserDatabases, "DDL", "Admin")
        _FolderPathUserDXLogDatabaseDDL = Path.Combine(FolderPathUserDatabases, "DDL", "DXLog")
        _FolderPathUserPacketDatabaseDDL = Path.Combine(FolderPathUserDatabases, "DDL", "PacketSpots")
        _FolderPathUserDiagnostics = Path.Combine(FolderPathUser, "Diagnostics")
        _FolderPathUserFunctionKeyMacros = Path.Combine(FolderPathUser, "FunctionKeys")
        _FolderPathUserGoalFiles = Path.Combine(FolderPathUser, "Goals")
        _FolderPathUserLettersNumbersFiles = Path.Combine(FolderPathUser, "LettersNumbers")
        _FolderPathUserPiperExeFiles = Path.Combine(FolderPathUser, "Piper", "Exe")
        _FolderPathUserPiperModelFiles = Path.Combine(FolderPathUser, "Piper", "Models")
        _FolderPathUserQsoRecordingFiles = Path.Combine(FolderPathUser, "QsoRecordings")
        _FolderPathUserSkinsAndLayouts = Path.Combine(FolderPathUser, "SkinsAndLayouts")
        _FolderPathUserSupportFiles = Path.Combine(FolderPathUser, "SupportFiles")
        _FolderPathUserSystemFiles = Path.Combine(FolderPathUser, "SystemFiles")
        _FolderPathUserTransactionLogs = Path.Combine(FolderPathUser, "TransactionLogs")
        _FolderPathUserUdc = Path.Combine(FolderPathUser, "UDC")
        _FolderPathUserWav = Path.Combine(FolderPathUser, "Wav")
        Try
            Directory.CreateDirectory(FolderPathUser)
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One file: its folder and its name.
    ''' </summary>
    Public Class FileDetails
        Public ReadOnly Property DirectoryPath As String
        Public ReadOnly Property FileName As String

        Public Sub New(ByVal directoryPath As String, ByVal fileName As String)
            _DirectoryPath = directoryPath
            _FileName = fileName
        End Sub

        Public ReadOnly Property FilePath As String
            Get
                Return Path.Combine(DirectoryPath, FileName)
            End Get
        End Property

        Public ReadOnly Property Exists As Boolean
            Get
                Return File.Exists(FilePath)
            End Get
        End Property
    End Class
End Class
