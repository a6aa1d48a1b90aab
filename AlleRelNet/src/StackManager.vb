Namespace AlleRel.Net
''' <summary>
''' The call stack (Station.Stack): calls noted while a contact is in progress, here or sent by a
''' networked station (STACKCALL), worked first in, first out. The entry window shows the next one
''' in its call frame.
''' </summary>
Public Class StackManager

    Private ReadOnly stacked As New List(Of Contact)

    Public ReadOnly Property count As Integer
        Get
            SyncLock stacked
                Return stacked.Count
            End SyncLock
        End Get
    End Property

    ''' <summary>Stacks a copy of the contact; a call already on the stack is stacked once.</summary>
    Public Sub StackContact(ByVal aContact As Contact)
        If aContact Is Nothing OrElse Len(Trim(aContact.CallSign)) = 0 Then Return
        Dim c As New Contact
        c.CopyFrom(aContact)
        SyncLock stacked
            stacked.RemoveAll(Function(s) s.CallSign = c.CallSign)
            stacked.Add(c)
        End SyncLock
    End Sub

    ''' <summary>Takes the oldest stacked contact off the stack, or Nothing.</summary>
    Public Function PopContact() As Contact
        SyncLock stacked
            If stacked.Count = 0 Then Return Nothing
            Dim c As Contact = stacked(0)
            stacked.RemoveAt(0)
            Return c
        End SyncLock
    End Function

    ''' <summary>The call to show for the stack: the oldest stacked call, or "".</summary>
    Public Function DisplayCall() As String
        SyncLock stacked
            Return If(stacked.Count = 0, "", stacked(0).CallSign)
        End SyncLock
    End Function

    ''' <summary>
    ''' The oldest stacked contact whose frequency is within tuning range of aFreq (taken off the
    ''' stack unless IsPeek), or Nothing.
    ''' </summary>
    Public Function FindNear(ByVal aFreq As Double, ByVal IsPeek As Boolean) As Contact
        SyncLock stacked
            Dim c As Contact = stacked.FirstOrDefault(Function(s) IsNear(s.Freq, aFreq))
            If c IsNot Nothing AndAlso Not IsPeek Then stacked.Remove(c)
            Return c
        End SyncLock
    End Function

End Class
End Namespace
