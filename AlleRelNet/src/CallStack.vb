Namespace AlleRel.Net
''' <summary>
''' The call stack window of an entry window: calls heard while a contact is in progress (Stack
''' Another, digital call stacking), worked first in, first out. A mult call goes ahead of the
''' other calls, and with digital LIFO stacking a new call goes on top. The entry window's
''' NumCallsStacked and CallsStacked follow the list; closing the window drops the stack.
''' </summary>
Public Class CallStack
    Inherits CYRETECBaseForm

    Private ReadOnly CallList As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    ''' <summary>How many calls at the top of the list are mults.</summary>
    Private MultCount As Integer
    Private Host As EntryWindow

    Public Sub New()
        Name = "CallStack"
        Text = "Call Stack"
        ClientSize = New Size(160, 160)
        ShowInTaskbar = False
        Controls.Add(CallList)
    End Sub

    ''' <summary>Ties the stack to the entry window of radio RadioNr.</summary>
    Public Sub Initialize(ByVal RadioNr As Integer)
        Host = Station.EntryWindowFor(RadioNr)
        Text = "Call Stack " & RadioNr
        RestoreFormPosition(Me, " " & RadioNr)
    End Sub

    ''' <summary>Stacks a call (once); IsMult puts it ahead of the calls that are no mults.</summary>
    Public Sub AddCallstoList(ByVal aCall As String, Optional ByVal IsMult As Boolean = False)
        aCall = UCase(Trim(aCall))
        If aCall.Length = 0 Then Exit Sub
        RemoveCall(aCall)
        If IsMult Then
            CallList.Items.Insert(MultCount, aCall)
            MultCount += 1
        ElseIf DigitalMMTYIo.DigitalCallStacking AndAlso DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.LIFO Then
            CallList.Items.Insert(MultCount, aCall)
        Else
            CallList.Items.Add(aCall)
        End If
        Counted()
    End Sub

    ''' <summary>
    ''' Takes the next call off the stack ("" when empty). The emptied stack closes unless KeepOpen
    ''' (a call is stacked again at once).
    ''' </summary>
    Public Function GetNextCallFromStack(Optional ByVal KeepOpen As Boolean = False) As String
        If CallList.Items.Count = 0 Then Return ""
        Dim aCall As String = CStr(CallList.Items(0))
        DeletefromTop()
        If CallList.Items.Count = 0 AndAlso Not KeepOpen Then Close()
        Return aCall
    End Function

    Public Sub DeletefromTop()
        If CallList.Items.Count = 0 Then Exit Sub
        CallList.Items.RemoveAt(0)
        If MultCount > 0 Then MultCount -= 1
        Counted()
    End Sub

    Public Sub DeleteCallFromList(ByVal aCall As String)
        RemoveCall(UCase(Trim(aCall)))
        Counted()
    End Sub

    Public Sub ClearStackandClose()
        CallList.Items.Clear()
        MultCount = 0
        Counted()
        Close()
    End Sub

    Private Sub RemoveCall(ByVal aCall As String)
        Dim i As Integer = CallList.Items.IndexOf(aCall)
        If i < 0 Then Exit Sub
        CallList.Items.RemoveAt(i)
        If i < MultCount Then MultCount -= 1
    End Sub

    Private Sub Counted()
        If Host Is Nothing Then Exit Sub
        Host.NumCallsStacked = CallList.Items.Count
        Host.CallsStacked = (CallList.Items.Count > 0)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        CallList.Items.Clear()
        MultCount = 0
        Counted()
        If Host IsNot Nothing Then
            SaveFormPosition(Me, " " & Host.RadioNr)
            Host.CallstackClosed()
        End If
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
