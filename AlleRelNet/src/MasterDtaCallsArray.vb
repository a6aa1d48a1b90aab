' Reads a contest's call-list file into a de-duplicated string array, skipping lines that start
' with "#", and serves it through a read-locked property. GetInstance creates the single instance
' under a lock, and its constructor does the first load; InitializeData can be rerun to rebuild
' the array. For the WRTC contest, an empty file is used and created if absent, and a visible
' SuperCheckPartial form has its cached items invalidated. Otherwise, the file name comes from
' MasterDTAFor for the contest and subtype, falling back to the master SCP path when
' IsFilePathValid rejects it.
Imports System.IO
Imports System.Threading
Imports System.Collections.Generic


Namespace AlleRel.Net
Public Class MasterDtaCallsArray
  Private Shared _instance As MasterDtaCallsArray = Nothing
  Private Shared ReadOnly _instanceLock As Object = New Object()
  Private _masterDtaCallsArray As String() = Nothing
  Private ReadOnly [lock] As ReaderWriterLockSlim = New ReaderWriterLockSlim

  Private Sub New()
    InitializeData()
  End Sub

  Public ReadOnly Property Array As String()
    Get
      If [lock].TryEnterReadLock(Timeout.Infinite) Then
        Try
          Return Me._masterDtaCallsArray
        Finally
          [lock].ExitReadLock()
        End Try
      End If
      Return Nothing
    End Get
  End Property

  Public Shared Function GetInstance() As MasterDtaCallsArray
    ' Locking the whole check-and-create means two first calls at once still build only one
    ' instance and load the file once.
    SyncLock _instanceLock
      If _instance Is Nothing Then
        _instance = New MasterDtaCallsArray()
      End If
      Return _instance
    End SyncLock
  End Function

  Public Sub InitializeData()
    Dim line As String = Nothing
    Dim masterDTA As String
    Dim listOfMasterCalls As HashSet(Of String) = New HashSet(Of String)

    If AlleRelCommon.Station.CurrentContest.Name = "WRTC" Then
      Dim filePath As String = FilePathMgr.FolderPathUserSupportFiles + "\emptyforwrtc.scp"
      If Not File.Exists(filePath) Then File.WriteAllText(filePath, "")
      masterDTA = filePath
      Dim formInstance As SuperCheckPartial = Nothing
      If TryGetFormIfVisible(Of SuperCheckPartial)(formInstance) Then
        formInstance.InvalidateAllCachedItems()
      End If
    Else
      masterDTA = FilePathMgr.FolderPathUserSupportFiles + "\" & MasterDTAFor(AlleRelCommon.Station.CurrentContest.Name, AlleRelCommon.Station.CurrentContestInstance.SubType)
    End If
    If Not AlleRelCommon.IsFilePathValid(masterDTA) Then
      masterDTA = SharedCode.FilePathMgr.Master_Scp.FilePath
    End If
    ' FileShare.ReadWrite lets the file open even while another handle has it open for writing.
    Using fs As FileStream = New FileStream(masterDTA, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
      Using reader As StreamReader = New StreamReader(fs)
        line = reader.ReadLine()
        While Not line Is Nothing
          ' An empty line does not start with "#", so it is kept as an empty-string entry.
          If line.StartsWith("#") Then
            'ignore lines that start with hash as they are comments
          Else
            listOfMasterCalls.Add(line)
          End If
          line = reader.ReadLine()
        End While
      End Using
    End Using

    ' The set is filled before locking, so readers are blocked only while the new array reference
    ' is stored.
    If [lock].TryEnterWriteLock(Timeout.Infinite) Then
      Try
        Me._masterDtaCallsArray = listOfMasterCalls.ToArray()
      Finally
        [lock].ExitWriteLock()
      End Try
    End If
  End Sub
End Class
End Namespace
