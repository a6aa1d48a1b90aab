Imports System.Data.SQLite

Namespace AlleRel.Net
  Public Class PacketDatabase
    Inherits DBInterface

    Private Sub New() ' Ensure DB instance can't be constructed in other way
      Dim useTransactions As Boolean = True
      Try

        OnStartNew()

        ' Create, Upgrade or Verify the Packet Db, as needed
        Dim DbUpgradeEngine As New DatabaseUpgradeEngine(Me)
        ' A legacy packet file is deleted rather than migrated, which loses its spots. The file is
        ' then created fresh below.
        If DBFileDetails.Exists AndAlso
           DbUpgradeEngine.GetCurrentDBVersion() = 0 Then

          ' Legacy database which doesn't know anything about DB versioning or schema-management
          System.IO.File.Delete(DBFileDetails.FilePath)

        End If

        If Not DBFileDetails.Exists Then
          'We don't want to use transactions for CreateFile, as it messes up the current sqLiteTrans, so say so before doing it
          SQLiteConnection.CreateFile(DBFileDetails.FilePath)
          useTransactions = False
        End If

        ' Verify and Upgrade the DB schema, if needed
        DbUpgradeEngine.UpgradeIfNeeded(useTransactions)


        If Not OpenSQLConnection(DBFileDetails.FilePath) Then
          MsgBox("Could not open " & DBFileDetails.FilePath, MsgBoxStyle.Critical, "Can't Open Database")
          Return
        End If

        ' Every first construction trims the store, so the file never keeps more than the last 60
        ' hours at startup.
        PurgeAllSpotsButLast60HoursFromPacketDb()

        OnEndNew()
        _constructed = True

      Catch ex As Exception
        HandleError(ex)
      End Try
    End Sub

    Protected Overrides Sub OnEndNew()
      MyBase.OnEndNew()

      EnsureSynchronousMode("Off")
    End Sub


    Public Sub RemoveAllFromDB()
      ExecuteNonQueryNewConnection("Delete from PacketSpots")
    End Sub

    Private Sub PurgeAllSpotsButLast60HoursFromPacketDb()
      Dim ts As DateTime = SharedCode.GMTNow()
      ' The cutoff is 60 hours back from GMTNow. A run at 18:00 keeps spots from 06:00 two days
      ' earlier onward.
      Dim tsNewest As DateTime = DateAdd(DateInterval.Hour, -60, ts)

      ' To preserve space in the PacketSpots.db file, this call will purge ALL spots older than 60 hours, and leave
      ' the file holding just the last 60 hours of spots.
      PurgeAllSpotsOlderThanFromPacketDb(tsNewest)
    End Sub

    Friend Sub PurgeAllSpotsOlderThanFromPacketDb(tsOldestSpotToKeep As DateTime)
      ' When spots are not saved, nothing is purged.
      If Not IsSaveSpotsToDatabase Then
        Return
      End If

      Try
        ' The comparison is strict less-than, so a spot stamped exactly at the cutoff is kept.
        Dim stmt As String = $"delete from PacketSpots where (TS < '{AlleRelCommon.uTS(tsOldestSpotToKeep)}')"

        ' The store is marked inactive for the delete. Finally always sets it back to True, even
        ' on failure and whatever it was before.
        SetIsPacketDatabaseActive(False)

        ExecuteNonQueryNewConnection(stmt)

      Catch ex As Exception
        HandleError(ex)

      Finally
        SetIsPacketDatabaseActive(True)
      End Try
    End Sub

    Public Overrides Sub Close()
      ' The store is marked inactive before the base close runs, so readers of
      ' IsPacketDatabaseActive see it as gone first.
      SetIsPacketDatabaseActive(False)

      MyBase.Close()
      If Not (_dbInstance Is Nothing) Then
        _dbInstance = Nothing
      End If
    End Sub

    Public Overrides ReadOnly Property LogicalDbName As String
      Get
        Return "Packet Db"
      End Get
    End Property

    Public Overrides ReadOnly Property FolderPathUserDatabaseDDL As String
      Get
        Return FilePathMgr.FolderPathUserPacketDatabaseDDL
      End Get
    End Property

    Public Overrides ReadOnly Property DBFileDetails As NorveNix.FilePathManagerBase.FileDetails
      Get
        Return FilePathMgr.PacketSpotsDb
      End Get
    End Property


    Private Shared _dbInstance As PacketDatabase = Nothing
    Private _constructed As Boolean = False

    Private Shared _isPacketDatabaseActiveLockObject As Object = New Object
    Private Shared _isPacketDatabaseActive As Boolean = False

    Public Shared ReadOnly Property IsPacketDatabaseActive As Boolean
      Get
        SyncLock _isPacketDatabaseActiveLockObject
          Return _isPacketDatabaseActive
        End SyncLock
      End Get
    End Property

    Private Shared Sub SetIsPacketDatabaseActive(value As Boolean)
      SyncLock _isPacketDatabaseActiveLockObject
        NorveNix.CYRETECTracer.Information("PacketDatabase.SetIsPacketDatabaseActive: new value: {0}, old value {1}", value, _isPacketDatabaseActive)
        _isPacketDatabaseActive = value
      End SyncLock
    End Sub

    Private Shared ReadOnly GetSingletonInstanceSyncObject As New Object
    Public Shared Function GetSingletonInstance() As PacketDatabase
      SyncLock GetSingletonInstanceSyncObject
        If _dbInstance Is Nothing Then
          Dim instance As New PacketDatabase()
          If Not instance._constructed Then
            SetIsPacketDatabaseActive(False)
            Return instance
          End If
          _dbInstance = instance
          ' The flag is set to True only when a new instance is built and opened. Once it is
          ' cached, later calls leave it as it is.
          SetIsPacketDatabaseActive(True)
        End If
        Return _dbInstance
      End SyncLock
    End Function
  End Class
End Namespace
