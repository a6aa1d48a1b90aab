' Wraps a List(Of T) so that several threads can use it, guarding every member with one
' reader-writer lock. Count, Item, ForEach, FindAll and ToList share the read lock, while Add,
' Insert, Remove, RemoveAt and Clear each take the write lock alone. Each call is atomic on its
' own, but a sequence such as reading Count and then indexing is not, because another thread may
' change the list between the two calls. FindAll and ToList return copies that the caller can use
' without the lock.
Option Strict On

Imports System.Collections.Generic
Imports System.Threading
Imports System.Diagnostics

Public Class SimplifiedConcurrentList(Of T)

    Private list As List(Of T) = Nothing
    ''' <summary>
    ''' Created with the default no-recursion policy, so a thread that already holds this lock
    ''' cannot enter it again.
    ''' </summary>
    Private ReadOnly lock As New ReaderWriterLockSlim()

    ' constructor
    Sub New()
        MyBase.New()
        list = New List(Of T)
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            ' A timeout of -1 waits without limit, so the code after this block is reached only in
            ' the case that the assertion flags. The Finally releases the lock after the return
            ' value has been read.
            If lock.TryEnterReadLock(-1) Then
                Try
                    Return list.Count
                Finally
                    lock.ExitReadLock()
                End Try
            End If

            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
            Return -1
        End Get
    End Property

    Default ReadOnly Property Item(index As Integer) As T
        Get
            If lock.TryEnterReadLock(-1) Then
                Try
                    ' An index outside 0 to Count-1 throws ArgumentOutOfRangeException to the
                    ' caller, and the Finally still releases the read lock.
                    Return list(index)
                Finally
                    lock.ExitReadLock()
                End Try
            End If

            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
            Return Nothing
        End Get
    End Property

    Public Sub Add(item As T)
        If lock.TryEnterWriteLock(-1) Then
            Try
                list.Add(item)
            Finally
                lock.ExitWriteLock()
            End Try
        Else
            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
        End If
    End Sub

    Public Sub Insert(index As Integer, item As T)
        If lock.TryEnterWriteLock(-1) Then
            Try
                list.Insert(index, item)
            Finally
                lock.ExitWriteLock()
            End Try
        Else
            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
        End If
    End Sub

    ''' <summary>
    ''' Removes only the first element equal to item, and returns False if no element matches.
    ''' </summary>
    Public Function Remove(item As T) As Boolean
        If lock.TryEnterWriteLock(-1) Then
            Try
                Return list.Remove(item)
            Finally
                lock.ExitWriteLock()
            End Try
        End If

        Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
        Return False
    End Function

    Public Sub RemoveAt(index As Integer)
        If lock.TryEnterWriteLock(-1) Then
            Try
                list.RemoveAt(index)
            Finally
                lock.ExitWriteLock()
            End Try
        Else
            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
        End If
    End Sub

    Public Sub ForEach(action As Action(Of T))
        If lock.TryEnterReadLock(-1) Then
            Try
                ' The action runs while the read lock is held, so it must not call back into this
                ' list: re-entering the lock on the same thread throws LockRecursionException, and
                ' a slow action blocks all writers.
                list.ForEach(action)
            Finally
                lock.ExitReadLock()
            End Try
        Else
            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
        End If
    End Sub

    Public Sub Clear()
        If lock.TryEnterWriteLock(-1) Then
            Try
                list.Clear()
            Finally
                lock.ExitWriteLock()
            End Try
        Else
            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
        End If
    End Sub

    Public Function FindAll(match As Predicate(Of T)) As List(Of T)
        If lock.TryEnterReadLock(-1) Then
            Try
                Return list.FindAll(match)
            Finally
                lock.ExitReadLock()
            End Try
        Else
            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
            Return Nothing
        End If
    End Function

    Public Function ToList() As List(Of T)
        If lock.TryEnterReadLock(-1) Then
            Try
                Return list.ToList()
            Finally
                lock.ExitReadLock()
            End Try
        Else
            Debug.Assert(False, "we assume we never get here. If we do, we need to investigate why (de XX9DEV)")
            Return Nothing
        End If
    End Function

End Class
