' Loads the distinct Call values from the CallHist table of the admin database into a
' de-duplicated string array and serves it through a read-locked property. The one instance is
' created on the first GetInstance call, and its constructor does the first load. LoadCurrentData
' can be run again to replace the array; readers always get a whole array, because only the
' finished reference is swapped under the write lock.
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.Threading

Namespace AlleRel.Net
Public Class CallHistoryCallsArray
  Public Shared Function GetInstance() As CallHistoryCallsArray
    Static _instance As CallHistoryCallsArray = New CallHistoryCallsArray
    Return _instance
  End Function
  Private _callHistoryCalls As String() = Nothing
  Private ReadOnly [lock] As ReaderWriterLockSlim = New ReaderWriterLockSlim
  Private Sub New()
    LoadCurrentData()
  End Sub

  Public ReadOnly Property Array As String()
    Get
      If [lock].TryEnterReadLock(Timeout.Infinite) Then
        Try
          Return Me._callHistoryCalls
        Finally
          [lock].ExitReadLock()
        End Try
      End If
      Return Nothing
    End Get
  End Property

  Public Sub LoadCurrentData()
    Dim reader As SQLiteDataReader = Nothing
    Try
      reader = AlleRelCommon.AdminDb.ExecuteQuery("select distinct Call from CallHist")
      Dim dbCall As String
      ' A HashSet drops repeated calls, and the order of the resulting array is unspecified.
      Dim listOfCallHistoryCalls As HashSet(Of String) = New HashSet(Of String)
      While reader.Read()
        dbCall = CStr(reader.Item("Call"))
        listOfCallHistoryCalls.Add(dbCall)
      End While

      ' The query and the set are finished before locking, so readers wait only for the reference
      ' swap.
      If [lock].TryEnterWriteLock(Timeout.Infinite) Then
        Try
          Me._callHistoryCalls = listOfCallHistoryCalls.ToArray()
        Finally
          [lock].ExitWriteLock()
        End Try
      End If
    Finally
      CloseSQLiteDataReader(reader)
    End Try
  End Sub
End Class
End Namespace
