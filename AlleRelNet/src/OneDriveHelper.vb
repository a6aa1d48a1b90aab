Imports System.IO
Imports System.Runtime.InteropServices

Namespace AlleRel.Net
Public Module OneDriveHelper

    ' P/Invoke for GetFileAttributesW (Unicode version handles long paths)
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Function GetFileAttributesW(lpFileName As String) As UInteger
    End Function

    '' FILE_ATTRIBUTE_PINNED - File marked as always available offline (i.e. Don't remove the cloud icon until everything is "in sync")
    Private Const FILE_ATTRIBUTE_PINNED As UInteger = &H80000
    '' FILE_ATTRIBUTE_REPARSE_POINT - Placeholder files/folders are implemented as reparse points
    Private Const FILE_ATTRIBUTE_REPARSE_POINT As UInteger = &H400
    '' FILE_ATTRIBUTE_RECALL_ON_OPEN - File blocks are not present locally (i.e. File has not been downloaded from OneDrive)
    Private Const FILE_ATTRIBUTE_RECALL_ON_OPEN As UInteger = &H40000
    '' FILE_ATTRIBUTE_RECALL_ON_DATA_ACCESS - Actual file data is not present locally
    Private Const FILE_ATTRIBUTE_RECALL_ON_DATA_ACCESS As UInteger = &H400000
    '' FILE_ATTRIBUTE_OFFLINE - File has been deemed as cold data and moved to cloudstorage
    Private Const FILE_ATTRIBUTE_OFFLINE As UInteger = &H1000

    ''' <summary>
    ''' GetFileAttributesW returns all bits set when it fails, so this value can never be a real
    ''' attribute set.
    ''' </summary>
    Private Const INVALID_FILE_ATTRIBUTES As UInteger = &HFFFFFFFFUI

    Public Function IsCloudPlaceholder(ByVal path As String) As Boolean
        '' We simply manage path(s) I think everything will be ok...
        If String.IsNullOrEmpty(path) OrElse (Not File.Exists(path) AndAlso Not Directory.Exists(path)) Then Return False
        Dim attributes = GetFileAttributesW(path)
        ' An unreadable path counts as not a placeholder rather than raising an error.
        If attributes = INVALID_FILE_ATTRIBUTES Then Return False

        '' Our test...
        Dim isOffline = (attributes And FILE_ATTRIBUTE_OFFLINE) <> 0
        Dim isReparsePoint = (attributes And FILE_ATTRIBUTE_REPARSE_POINT) <> 0
        Dim isRecallOnOpen = (attributes And FILE_ATTRIBUTE_RECALL_ON_OPEN) <> 0
        Dim isRecallOnDataAccess = (attributes And FILE_ATTRIBUTE_RECALL_ON_DATA_ACCESS) <> 0

        ' Any one flag is enough. Every reparse point counts, not only cloud placeholders, so
        ' junctions and symbolic links also return True.
        Return isReparsePoint OrElse isRecallOnOpen OrElse isRecallOnDataAccess OrElse isOffline

    End Function

    ''' <summary>
    ''' Returns True if the path starts with a OneDrive root from the environment, or if "OneDrive"
    ''' appears anywhere in it, ignoring case, including in a file name.
    ''' </summary>
    Public Function IsLikelyOneDrivePath(ByVal path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        Dim actualPath = FilePathMgr.FolderPathUser & path
        Dim oneDrivePaths As New List(Of String)()
        '' Add all known OneDrive environment variable roots
        Dim known1 = Environment.GetEnvironmentVariable("OneDriveConsumer")
        Dim known2 = Environment.GetEnvironmentVariable("OneDriveCommercial")
        Dim known3 = Environment.GetEnvironmentVariable("OneDrive")
        If Not String.IsNullOrEmpty(known1) Then oneDrivePaths.Add(known1)
        If Not String.IsNullOrEmpty(known2) Then oneDrivePaths.Add(known2)
        If Not String.IsNullOrEmpty(known3) Then oneDrivePaths.Add(known3)

        '' Check if the requested path is inside any known OneDrive root
        For Each oneDriveRoot In oneDrivePaths
            Try
                ' The root gets the same FolderPathUser prefix as the path, so the StartsWith test
                ' compares like with like.
                Dim rootPath = FilePathMgr.FolderPathUser & oneDriveRoot
                If actualPath.StartsWith(rootPath, StringComparison.OrdinalIgnoreCase) Then
                    Return True '' Got it.
                End If
            Catch
                '' Ignore invalid env vars
            End Try
        Next

        '' Fallback: check if any directory segment is named "OneDrive" (e.g., "Documents - OneDrive")
        Return actualPath.IndexOf("OneDrive", StringComparison.OrdinalIgnoreCase) >= 0
    End Function

    ''' <summary>
    ''' The path-name test runs first, so attributes are read only when the name gives no match.
    ''' </summary>
    Public Function IsCloudSyncRisk(ByVal dbPath As String) As Boolean
        Return IsLikelyOneDrivePath(dbPath) OrElse IsCloudPlaceholder(dbPath)
    End Function

    Public Function PinFolderToDevice(ByVal folderPath As String) As Boolean
        If Not Directory.Exists(folderPath) Then Return False
        ' One failed item sets this False, but the walk goes on, so the remaining items are still
        ' pinned.
        Dim successCount As Boolean = True
        Try
            '' Pin the folder itself
            If Not PinItemToDevice(folderPath) Then successCount = False
            '' Pin all files recursively
            For Each filePath In Directory.EnumerateFiles(folderPath, "*", SearchOption.AllDirectories)
                If Not PinItemToDevice(filePath) Then successCount = False
            Next
            '' Pin all subdirectories recursively
            For Each dirPath In Directory.EnumerateDirectories(folderPath, "*", SearchOption.AllDirectories)
                If Not PinItemToDevice(dirPath) Then successCount = False
            Next
        Catch ex As Exception
            ' An exception during enumeration stops the walk. Items pinned before it stay pinned,
            ' and the result is False.
            HandleError(ex)
            Return False
        End Try
        Return successCount
    End Function

    Private Function PinItemToDevice(ByVal path As String) As Boolean
        Dim attributes = GetFileAttributesW(path)
        If attributes = INVALID_FILE_ATTRIBUTES Then Return False
        ' OR keeps the existing flags; for example, &H20 becomes &H80020.
        Dim pinnedAttributes = attributes Or FILE_ATTRIBUTE_PINNED
        '' Set the attributes directly, keeping the existing ones and adding the pinned flag
        Return SetFileAttributesW(path, pinnedAttributes)
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Function SetFileAttributesW(ByVal lpFileName As String, ByVal dwFileAttributes As UInteger) As Boolean
    End Function

    Public Function PinFolderToDeviceViaAttrib(ByVal folderPath As String) As Boolean
        If Not Directory.Exists(folderPath) Then Return False
        Try
            '' Run: attrib +P "folderPath" /S /D
            '' +P = pin/always available offline
            '' /S = recursive (all subfolders and files)
            '' /D = process directories too.
            Dim psi As New ProcessStartInfo() With {
                .FileName = "attrib.exe",
                .Arguments = $"+P ""{folderPath}"" /S /D",
                .UseShellExecute = False,
                .CreateNoWindow = True,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True
            }
            Using proc As Process = Process.Start(psi)
                proc.BeginOutputReadLine()
                proc.BeginErrorReadLine()
                ' If attrib is still running after the timeout, reading ExitCode throws, and the
                ' Catch turns that into False.
                proc.WaitForExit(10000) ' 10 second timeout
                Return proc.ExitCode = 0
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Patterns are separated by commas. A file matched by two patterns is counted twice and may be
    ''' listed twice.
    ''' </summary>
    Public Function GetUnpinnedCloudFiles(ByVal folderPath As String, Optional ByVal searchPattern As String = "*.s3db,*.db,*.db-wal,*.db-shm") As List(Of String)
        Dim unpinnedFiles As New List(Of String)()
        ' A missing folder gives an empty list and shows no message.
        If Not Directory.Exists(folderPath) Then Return unpinnedFiles
        Dim totalCount As Integer = 0
        '' Split search pattern by comma to handle multiple patterns
        For Each pattern In searchPattern.Split(","c)
            ' A pattern that fails is skipped without notice. Files already found under it, and
            ' results from the other patterns, are kept.
            Try
                For Each filePath In Directory.EnumerateFiles(folderPath, pattern.Trim(), SearchOption.AllDirectories)
                    If IsCloudPlaceholder(filePath) Then unpinnedFiles.Add(filePath)
                    ' Counts every matched file, whether or not it is a placeholder.
                    totalCount += 1
                Next
            Catch
            End Try
        Next
        ShowMessage($"{totalCount} Files found in user directory tree.")
        Return unpinnedFiles
    End Function


    Public Sub CheckForOneDrive()
        Dim userFolderPath = FilePathMgr.FolderPathUser
        Dim isLikelyOneDrive = IsLikelyOneDrivePath(userFolderPath)
        ShowMessage($"IsLikelyOneDrivePath: {isLikelyOneDrive}")
        ' "*.*" checks every file in the tree, not only database files.
        Dim unpinned2 = GetUnpinnedCloudFiles(userFolderPath, "*.*")
        ShowMessage($"Unpinned files found: {unpinned2.Count}")
        For Each file In unpinned2
            ShowMessage(file)
        Next
    End Sub


    ''' <summary>
    ''' Get the ACTUAL Documents path from Windows, not affected by FilePathMgr.PathRoot manipulation
    ''' </summary>
    Public Function GetActualDocumentsPath() As String
        '' Read the real Windows Documents folder path, not affected by our FilePathMgr.PathRoot manipulation
        Return Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    End Function


    ''' <summary>
    ''' Proactive OneDrive detection - checks ACTUAL Documents folder location
    ''' </summary>
    Public Function IsDocumentsOnOneDrive() As Boolean
        '' Get the ACTUAL Documents folder location
        Dim actualDocuments = GetActualDocumentsPath()
        '' Test if the real Documents path is on OneDrive
        Return IsLikelyOneDrivePath(actualDocuments)
    End Function


End Module
End Namespace
