Option Strict On

Imports System.Threading

''' <summary>
''' Interprocess mutex.
''' Works like a simple lock that is process-safe.
''' </summary>
Public NotInheritable Class SafeMutex
    Private global_mutex As Threading.Mutex = Nothing
    Private gotMutex As Boolean = False

    Sub New(uniqueId As String)
        ' Passing False means creating this does not take the lock; call TryGetMutex first.
        global_mutex = New Mutex(False, uniqueId)
    End Sub

    Public Function TryGetMutex() As Boolean
        Try
            ' Waits at most 3 seconds and returns False if the lock is still held elsewhere.
            gotMutex = global_mutex.WaitOne(TimeSpan.FromSeconds(3), False)
        Catch e As AbandonedMutexException
            ' can happen if another thread/process owning the mutex is aborted
            ' makes sense? for us no, so let's swallow this exception
            gotMutex = True
        End Try
        Return gotMutex
    End Function

    Public Sub Dispose()
        ' A second Dispose does nothing, since the field is cleared.
        If global_mutex IsNot Nothing Then
            If gotMutex Then
                global_mutex.ReleaseMutex()
                gotMutex = False
            End If
            global_mutex.Dispose()
            global_mutex = Nothing
        End If
    End Sub
End Class
