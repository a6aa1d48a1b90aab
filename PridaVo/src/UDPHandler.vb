' Listens for UDP datagrams holding an XML SpectrumCmd element, turns its child elements into
' tuning and display values, and raises UDPMessage with them and the sender's address. Initialize
' opens the client and starts one asynchronous receive. Each HandleUDPMessage callback ends that
' receive, parses the message, raises the event, then starts the next receive in its Finally
' block, so receiving goes on until Close sets the client to Nothing. ClientLock is shared by
' Close and the callback's receive steps, so neither sees the other's half-done work.
Imports System
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Public Class UDPHandler

    Private ReceivingUdpClient As UdpClient = Nothing
    ''' <summary>
    ''' Held by Close and round the handler's receive calls: a close while a message is handled
    ''' never meets a half-closed or vanished client.
    ''' </summary>
    Private ReadOnly ClientLock As New Object
    Private ReuseOption As Integer = 4
    ''' <summary>
    ''' Replaced in Initialize by PassedPort whenever that string is non-empty.
    ''' </summary>
    Public ReceivePort As Integer = 13065                         ' The ports to be used to receive incoming UDP Messages

    Public Event UDPMessage As UDPMessageEventHandler
    ''' <summary>
    ''' Each parameter mirrors a SpectrumCmd child element; one missing from a message arrives with
    ''' its default from HandleUDPMessage, for example RadioNr 1 and RefLevel 255.
    ''' </summary>
    Public Delegate Sub UDPMessageEventHandler(Freq As Double, Frequencybins As Integer, RadioNr As Integer, DLLName As String, DisplayBins As Integer, ZoomIn As Boolean, ZoomOut As Boolean, RefLevel As Integer, IPAddr As String, zoomfactor As Integer)

    Public Sub Initialize()
        Try
            ' CInt on a non-numeric PassedPort throws, and the general Catch below reports it
            ' through HandleError with no client opened.
            If PassedPort.Length > 0 Then
                ReceivePort = CInt(PassedPort)
            End If
            If ReceivingUdpClient Is Nothing Then
                ReceivingUdpClient = New UdpClient(ReceivePort)
            End If
            ReceivingUdpClient.BeginReceive(AddressOf HandleUDPMessage, ReceivingUdpClient)
        Catch ex As SocketException
            ' A port already in use only shows the message box and returns, without calling
            ' HandleError.
            If ex.ErrorCode = 10048 Then           ' already in use.
                MsgBox("Receiving UDP Socket " & ReceivePort & " is already in use", MsgBoxStyle.Exclamation, "CYRETECSocket error")
                Exit Sub
            End If
            HandleError(ex, "", "", "")
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub HandleUDPMessage(ByVal state As IAsyncResult)
        Dim Data As Byte() = New Byte() {}
        Dim Source As IPEndPoint = New IPEndPoint(IPAddress.Any, 0)
        ' These defaults are what the event carries for any element the message leaves out.
        Dim freq As Double = 0
        Dim radionr As Integer = 1
        Dim node As String = ""
        Dim frequencybins As Integer = 0
        Dim refLevel As Integer = 255
        Dim dll As String = ""
        Dim displaybins As Integer = 0
        Dim zoomfactor As Integer = 0
        Dim ZoomIn As Boolean = False
        Dim ZoomOut As Boolean = False


        SyncLock ClientLock
            ' A callback that runs after Close finds Nothing here and returns without starting
            ' another receive, which ends the loop.
            If ReceivingUdpClient Is Nothing OrElse ReceivingUdpClient.Client Is Nothing Then Exit Sub
            Try
                ' EndReceive fills Source with the sender's endpoint, whose address is later
                ' passed on as IPAddr.
                Data = ReceivingUdpClient.EndReceive(state, Source)
            Catch ex As ObjectDisposedException
                Exit Sub
            Catch ex As SocketException When ex.SocketErrorCode = SocketError.Interrupted
                ' Mono's form of the same close: a pending receive ends "interrupted".
                Exit Sub
            End Try
        End SyncLock

        ' Bytes are decoded as ASCII, so any byte above 127 becomes '?'. With CheckCharacters off,
        ' the reader accepts characters XML forbids, and each value then passes through
        ' CleanInvalidXmlChars.
        Using r As XmlReader = XmlReader.Create(New StringReader(Encoding.ASCII.GetString(Data)), New XmlReaderSettings With {.CheckCharacters = False})

            Try
                Dim mySource As IPAddress = Source.Address

                ' node is set only on Element nodes, so this loop steps past the declaration and
                ' whitespace and stops at the root element.
                While r.Read
                    Select Case r.NodeType
                        Case XmlNodeType.Element
                            node = r.Name
                    End Select
                    If node <> "" Then
                        Exit While
                    End If
                End While


                ' Any other root ends handling without raising the event; the Finally block still
                ' starts the next receive.
                If node <> "SpectrumCmd" Then Exit Try
                ' Each recognised start element is followed by r.Read to step onto its text node.
                ' If an element appears twice, its last value wins.
                While r.Read
                    If r.IsStartElement Then
                        Select Case r.Name
                            Case "Frequency"
                                r.Read()
                                ' Val reads the leading number and ignores the rest, so
                                ' "14074.5kHz" gives 14074.5, and text with no number gives 0.
                                freq = Val(CleanInvalidXmlChars(r.Value))
                            Case "RadioNr"
                                r.Read()
                                radionr = Val(CleanInvalidXmlChars(r.Value))
                            Case "DisplayBins"
                                r.Read()
                                displaybins = Val(CleanInvalidXmlChars(r.Value))
                            Case "DLLName"
                                r.Read()
                                dll = CleanInvalidXmlChars(r.Value)
                            Case "FrequencyBins"
                                r.Read()
                                frequencybins = Val(CleanInvalidXmlChars(r.Value))
                            Case "ZoomIn"
                                r.Read()
                                ' This converts the string to Boolean implicitly: "True" and
                                ' "False" work, and "1" counts as True. Other text throws, so no
                                ' event is raised for that message.
                                ZoomIn = CleanInvalidXmlChars(r.Value)
                            Case "ZoomOut"
                                r.Read()
                                ZoomOut = CleanInvalidXmlChars(r.Value)
                            Case "ZoomIndex"
                                r.Read()
                                ' Unlike the Val fields, ZoomIndex and RefLevel are converted
                                ' directly, so non-numeric text throws instead of becoming 0.
                                zoomfactor = CleanInvalidXmlChars(r.Value)
                            Case "RefLevel"
                                r.Read()
                                refLevel = CleanInvalidXmlChars(r.Value)
                        End Select
                    End If
                End While
                ' This is raised on the receive callback's thread, so handlers run there as well.
                RaiseEvent UDPMessage(freq, frequencybins, radionr, dll, displaybins, ZoomIn, ZoomOut, refLevel, mySource.ToString, zoomfactor)

            Catch ex As Exception
                HandleError(ex, "", "", "")
            Finally
                ' Closed while this message was handled: nothing more to receive.
                SyncLock ClientLock
                    ' Every message starts the next receive here, even one that failed or was
                    ' ignored.
                    If ReceivingUdpClient IsNot Nothing Then ReceivingUdpClient.BeginReceive(AddressOf HandleUDPMessage, ReceivingUdpClient)
                End SyncLock
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Holding ClientLock keeps this from running between the callback's Nothing check and its
    ''' EndReceive. Closing ends the pending receive, and its callback then exits at that check. A
    ''' second call returns at once.
    ''' </summary>
    Public Sub Close()
        Try
            SyncLock ClientLock
                If ReceivingUdpClient Is Nothing Then
                    Exit Sub
                End If
                With ReceivingUdpClient
                    .Close()
                    .Dispose()
                End With
                ' With the field reset, a later Initialize creates a fresh client.
                ReceivingUdpClient = Nothing
            End SyncLock
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Public Function CleanInvalidXmlChars(ByVal valueOrAttribute As String) As String
        Return NorveNix.SharedCode.CleanInvalidXmlChars(valueOrAttribute)
    End Function

End Class
