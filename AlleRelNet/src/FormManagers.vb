' Listens on UDP port 13010 for rotor headings and routes each to a window per rotor name, and
' keeps a list of rich text boxes added to a form. The RotorManager constructor starts an
' asynchronous receive; each callback parses "name@heading", updates a known rotor's window or
' asks the UI thread to create one, then starts the next receive unless shutdown is under way, so
' one receive is pending at a time. RichTextBoxCollection creates each box, puts it both in its
' own list and in the host form's controls, and tags it with its 1-based position.
Imports System.Data.SQLite
Imports NorveNix

Imports NorveNix.SharedLib
Imports AlleRel.Net.SharedCode
Imports System.ComponentModel
Imports System.Text
Imports System.Net
Imports System.Net.Sockets


Namespace AlleRel.Net
Public Class RotorManager
    Dim RotorUdpClient As CYRETECUdpClient
    ''' <summary>
    ''' Any address and port 0 accept a datagram from any sender; EndReceive overwrites this with
    ''' the actual sender.
    ''' </summary>
    Dim RemoteIpEndPoint As New IPEndPoint(IPAddress.Any, 0)

    Public Sub New()
        Try
            ' If the port is taken the SocketException below only shows a warning, the field stays
            ' Nothing and no receive is started.
            RotorUdpClient = New CYRETECUdpClient(13010, AddressOf IsNetworkTracingEnabledCheck, AddressOf LogUdpNetworkTraceMessageIfEnabled)
            RotorUdpClient.BeginReceive(AddressOf HandleRotorUDPMessage, RotorUdpClient)
        Catch ex As SocketException
            MsgBox("Another program is using UDP port 13010. " &
              "If you are using CYRETEC Rotor, this will effect rotor operation." & vbCrLf &
              "Stop CYRETEC Logger and the other program using the port, " &
              "then restart CYRETEC Logger to correct this." & vbCrLf &
              "If you are not using CYRETEC Rotor, then this problem will have no effect", vbExclamation)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub HandleRotorUDPMessage(ByVal state As IAsyncResult)
        Dim receiveBytes As [Byte]()
        Dim aStr As String = ""
        Dim degrees As Integer

        Try
            ' Without a client or its socket the loop stops here with no further receive.
            If RotorUdpClient Is Nothing Then Exit Sub
            If RotorUdpClient.Client Is Nothing Then Exit Sub

            receiveBytes = RotorUdpClient.EndReceive(state, RemoteIpEndPoint)
            aStr = Encoding.ASCII.GetString(receiveBytes)
            Dim aa() As String
            ' A message without "@" has no second part, so aa(1) throws and is handled by the
            ' Catch below.
            aa = Split(aStr, "@")
            Dim RotorName As String = Trim(aa(0))
            Dim DegreesText As String = Trim(aa(1))
            Dim L As Integer = Len(DegreesText)
            degrees = 0
            ' An empty heading leaves degrees at 0 and the rotor is still updated.
            If L > 0 Then
                ' A heading ending in "?", or one that is not numeric, skips the display but still
                ' reaches the next receive.
                If Right(DegreesText, 1) = "?" Then
                    GoTo EndRotor
                End If
                If Not IsNumeric(DegreesText) Then GoTo EndRotor
                ' The text is in tenths of a degree: "1234" gives 123.4 and CInt rounds it to 123.
                degrees = CInt(CSng(DegreesText) / 10.0)
            End If
            ' A negative index means no window is registered for this name yet.
            Dim Index As Integer = AlleRelCommon.RotorFormMgr.GetIndex(RotorName)
            If Index >= 0 Then
                AlleRelCommon.RotorFormInstance(Index).ShowRotorInvoke(degrees, RotorName, False)

            Else 'Need to add new rotor window
                ' Unknown rotors get a window only when network rotors are set to be displayed;
                ' otherwise the heading is dropped. The window is made and shown on the UI thread:
                ' shown from this thread, which has no message loop, it would never be drawn. This
                ' thread is never the UI thread, so the call is always posted and awaited: while the
                ' entry window's Load (which starts the rotor program) runs, Mono reports no
                ' InvokeRequired and its Invoke runs the call on this thread.
                If AlleRelCommon.IsDisplayNetworkRotors Then
                    With AlleRelCommon.MainEntryWindow
                        .EndInvoke(.BeginInvoke(Sub()
                                                    ' Add can return a negative index, in which case
                                                    ' nothing is shown.
                                                    Index = AlleRelCommon.RotorFormMgr.Add(RotorName)
                                                    If Index >= 0 Then
                                                        AlleRelCommon.RotorFormInstance(Index).ShowRotorInvoke(degrees, RotorName, True)
                                                    End If
                                                End Sub))
                    End With
                End If
            End If
' Reached both after a display and after a skipped heading, so every datagram is followed by one
' new receive.
EndRotor:
            If CWIFMain.IsShuttingDown = True Then Exit Sub
            RotorUdpClient.BeginReceive(AddressOf HandleRotorUDPMessage, RotorUdpClient)
        Catch ex As Exception
            ' Errors with Err.Number 10054 are cleared without logging; all others are logged with
            ' the received text.
            If Err.Number = 10054 Then
                Err.Clear()
            Else
                LogError("HandleRotorUDPMessage aStr = " + aStr, "", False)
                HandleError(ex, "", "", "")
            End If
            ' The receive is started again after an error so one bad datagram does not end
            ' listening; a failure to start it is only reported.
            If CWIFMain.IsShuttingDown = True Then Exit Sub
            If RotorUdpClient Is Nothing OrElse RotorUdpClient.Client Is Nothing Then Exit Sub
            Try
                RotorUdpClient.BeginReceive(AddressOf HandleRotorUDPMessage, RotorUdpClient)
            Catch ex2 As Exception
                HandleError(ex2, "", "", "")
            End Try
        End Try
    End Sub
End Class

Public Class RichTextBoxCollection
    Inherits CollectionBase
    Private ReadOnly HostForm As Form
    ''' <summary>
    ''' Goes up with each AddNewRTB; unlike Count it is not lowered when items are removed through
    ''' the base list.
    ''' </summary>
    Private num_boxes As Integer

    Public Function AddNewRTB() As RichTextBox
        Dim box As New RichTextBox
        MyBase.List.Add(box)
        HostForm.Controls.Add(box)
        ' Set after the add, so the first box gets Tag 1, the second Tag 2.
        box.Tag = MyBase.Count
        num_boxes = num_boxes + 1
        Return box
    End Function

    Sub New(ByVal host As Form)
        HostForm = host
        num_boxes = 0
    End Sub

    Default Public Overloads ReadOnly Property Item(ByVal Index As Integer) As RichTextBox
        Get
            ' An index outside the list throws, and an item that is not a RichTextBox fails the
            ' cast.
            Return DirectCast(MyBase.List.Item(Index), RichTextBox)
        End Get
    End Property
End Class

End Namespace
