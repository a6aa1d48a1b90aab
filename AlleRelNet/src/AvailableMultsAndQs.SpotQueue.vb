' Buffers spot add and remove requests from any thread for ordered processing, and supplies a list
' view that paints with less flicker and reports scrolling. Callers enqueue batches tagged as
' additions or removals. ProcessAll later drains them in arrival order under a lock, passing each
' batch to the matching callback. HasPending reports whether work is waiting.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading
Imports BrightIdeasSoftware
Imports AlleRel.Net
Imports Message = System.Windows.Forms.Message


Namespace AlleRel.Net

Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

#Region "Delegates"
    Private Delegate Function GrabMultListSpotDelegate(Increasing As Boolean,
                                                       TopList As Boolean) As PacketSpot

    Private Delegate Sub StnSpotted(ps As PacketSpot)

    Private Delegate Sub ShutdownDelegate()

#End Region

#Region "Events"


#End Region

End Class

Friend Class DoubleBufferedListView
    Inherits ListView

    Private Const WM_MOUSEWHEEL As Integer = &H20A
    Private Const WM_VSCROLL As Integer = &H115

    Public Event Scroll As ScrollEventHandler

    Public Sub New()
        ' Together these styles make the control paint into an off-screen buffer, which cuts
        ' flicker during frequent updates.
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Protected Overridable Sub OnScroll(e As ScrollEventArgs)
        RaiseEvent Scroll(Me, e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The base control handles the message first, so Scroll handlers see the list already
        ' moved; they receive Nothing as the event arguments.
        MyBase.WndProc(m)

        If m.Msg = WM_VSCROLL OrElse m.Msg = WM_MOUSEWHEEL Then _
            OnScroll(Nothing)

        If m.Msg = WM_NCLBUTTONDOWN Then 'user is left clicking in the title bar, so right clicking will work.
            SetFocusMain(True)
        End If
    End Sub

End Class

Public Class SpotQueue

    Private Enum SpotAction
        Add
        Remove
    End Enum

    Private Class SpotEvent
        Public Property Action As SpotAction
        Public Property Spots As IEnumerable(Of PacketSpot)
    End Class

    ''' <summary>
    ''' Holds batches in arrival order; enqueue and dequeue can run on different threads without
    ''' further locking.
    ''' </summary>
    Private ReadOnly queue As New Concurrent.ConcurrentQueue(Of SpotEvent)
    Private ReadOnly processingLock As New Object()   ' lock object, handles serializing ProcessAll() calls

    ' Queue spots to be added
    Public Sub EnqueueAdd(spots As IEnumerable(Of PacketSpot))
        ' Missing or empty batches are dropped here, so ProcessAll never receives them; the
        ' sequence itself is stored as given.
        If spots Is Nothing OrElse spots.Count = 0 Then Return
        queue.Enqueue(New SpotEvent With {
                      .Action = SpotAction.Add,
                      .Spots = spots
                     })
    End Sub

    ' Queue spots to be removed
    Public Sub EnqueueRemove(spots As IEnumerable(Of PacketSpot))
        If spots Is Nothing OrElse spots.Count = 0 Then Return
        queue.Enqueue(New SpotEvent With {
                      .Action = SpotAction.Remove,
                      .Spots = spots
                     })
    End Sub

    ' Block until all pending spots are processed (thread-safe to prevent reentrancy issues)
    Public Sub ProcessAll(
        processAdd As Action(Of IEnumerable(Of PacketSpot)),
        processRemove As Action(Of IEnumerable(Of PacketSpot))
    )

        SyncLock processingLock
            Dim args As SpotEvent = Nothing

            ' Loops until the queue is empty, including batches other threads enqueue during
            ' processing; a second caller waits on the lock until this drain ends.
            While queue.TryDequeue(args)
                Try
                    Select Case args.Action

                        Case SpotAction.Add
                            ' With no callback, the batch is still dequeued and then discarded.
                            If processAdd IsNot Nothing Then
                                processAdd(args.Spots)
                            End If

                        Case SpotAction.Remove
                            If processRemove IsNot Nothing Then
                                processRemove(args.Spots)
                            End If

                    End Select
                Catch ex As Exception
                    ' A failing batch is reported and skipped, so the remaining batches still run.
                    HandleError(ex, "", "", "")
                End Try
            End While
        End SyncLock
    End Sub

    Public ReadOnly Property HasPending As Boolean
        Get
            Return Not queue.IsEmpty
        End Get
    End Property
End Class
End Namespace
