' Handles spectrum frames from an external SDR bridge and sends it tuning commands over UDP.
' PreProcessSpectrum runs under a lock: it converts FLEX edges from Hz to kHz, rejects a bad span
' or count mismatch, may drop a frame while transmitting, then parses the levels into RawLevel.
' Tuning runs SetFreq, which throttles, then SendInfo and SendSpectrumCmd, which fills ServerIP
' and ServerPort and starts a task per valid server entry. Each task takes UDPsocketLock, connects
' the shared UDPsocket to every listed entry and sends the XML from GetExtIOParms. SendData
' replaces the socket after a failed send.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports AlleRel.Net.SDRSharp.FrontEnds.SpyServer
Namespace AlleRel.Net
Class WaterfallBandmapSpectrumProcessing
        Inherits AbstractSpectrumProcessing
        ''' <summary>
        ''' Serializes PreProcessSpectrum calls on this instance, so one frame's edges, array sizes
        ''' and levels are not interleaved with another's.
        ''' </summary>
        Dim LockObject As New Object

        Friend Overrides Sub PreProcessSpectrum(ByVal name As String,
                                                ByVal dataString As String,
                                                Optional ByVal LowscopeFreq As Double = 0,
                                                Optional ByVal HighScopeFreq As Double = 0,
                                                Optional ByVal scalefactor As Double = 0,
                                                Optional ByVal datacount As Integer = -1)
            ' Static in an instance method, so the 10-message cap counts per instance for its
            ' whole lifetime.
            Static Errorcount As Integer
            SyncLock LockObject
                Try
                    ScopeName = name

                    LowScopeFrequency = LowscopeFreq
                    HighScopeFrequency = HighScopeFreq

                    Dim stringdata() As String = Split(dataString, ",")


                    ScalingFactor = scalefactor

                    ' FLEX scopes report frequencies in Hz; convert to kHz.

                    If LowScopeFrequency > 180000 AndAlso RadioCodes.IsFlexSpectrumScopeRadio(1) Then
                        ' E.g. 14074000 Hz becomes 14074 kHz.
                        LowScopeFrequency /= 1000
                        HighScopeFrequency /= 1000
                        ScalingFactor /= 100000 ' This is needed so the ScalingFactor leads to the ReferenceLevel really stored
                        ' and change with the zoom level
                    End If

                    ' This uses the low edge in kHz, as converted above, clamped into
                    ' 0..datacount-1. It is indexed only after the count check, so it always falls
                    ' inside stringdata.
                    Dim actValueOffset As Integer = CInt(Min(datacount - 1, Max(0, CInt(((Radio.Frequency - LowScopeFrequency) / khzPerPixel)))))
                    If HighScopeFrequency - LowScopeFrequency < 1 Then ' too large receive filter selected and radio reports back invalid scope range?
                        ShowStatus("Err: Hi " & CStr(HighScopeFrequency) & " Lo " & CStr(LowScopeFrequency), False, False, 1, False)
                    Return
                End If

                ' Every later index into stringdata, including actValueOffset and the pixel loop,
                ' relies on this count check.
                If datacount <> stringdata.Count Then
                    ' limit error logging per session
                    If Errorcount < 10 Then
                        Errorcount += 1
                        LogError("Overrun/Underrun: " & ScopeName & " cnt =" & CStr(stringdata.Count), "", False)
                    End If

                    Return
                End If
                    ' Arrays are resized only when the bin count differs from the previous
                    ' frame's.
                    If SpectrumPixels <> datacount Then
                        SpectrumPixels = datacount
                        RedimArrays()
                    End If

                    ' A suppressed frame returns before RawLevel or the stored last edges change.
                    If TxSuppressed(stringdata(actValueOffset), LowScopeFrequency, datacount, 240) Then
                        Return
                    End If

                    ' Called while LastLowScopeFrequency and LastHighScopeFrequency still hold the
                    ' previous frame's edges.
                    AdjustSpectrumLevels()

                    LastLowScopeFrequency = LowScopeFrequency
                    LastHighScopeFrequency = HighScopeFrequency

                For pixel As Integer = 0 To Ubound()
                    Dim value As UShort = 0
                    Dim sValue = stringdata(pixel).Trim()
                    ' A value that fails to parse is logged and that pixel keeps its previous
                    ' level.
                    If UShort.TryParse(sValue, value) Then
                        RawLevel(pixel) = value
                    Else
                        LogError(
                            String.Format(
                                "There was an error in the stringData coming from the source. Value '{0}' could not be parsed as a ushort",
                                sValue) & NorveNix.SharedLib.CallStackString(), "", False)
                    End If
                Next

                ' The test uses the raw argument, not the converted edge; below 100 the levels are
                ' stored but PostProcessSpectrum is not called.
                If LowscopeFreq < 100 Then Return

                PostProcessSpectrum()
            Catch ex As Exception
                ShowMessage("Datacount was: " & datacount & vbCrLf & ex.ToString)
            End Try
        End SyncLock
        End Sub

        Friend Overrides Sub SetFreq(ByVal aFreq As Long, Optional Spy As SpyClient = Nothing)
            Static llasttic As Long = 0
            ' Frequencies above 2147483647 or below 10000 return at once without sending.
            If aFreq > 2147483647 OrElse aFreq < 10000 Then
                Return
            End If
            ' limit Spectrum zooming rate; a source just taken as the window's own is tuned at once
            If CurrentFrequency <> aFreq OrElse IsAutoConfig OrElse TimeGetTime - llasttic >= 10000 Then
                ' Cleared so the forced send happens only once; e.g. the same frequency again 3000
                ' ticks later sends nothing, but after 10000 it is resent.
                IsAutoConfig = False
                CurrentFrequency = aFreq
                SendInfo()
                llasttic = TimeGetTime
            End If
        End Sub


    Friend Overrides Sub SendInfo()
        SendSpectrumCmd()
    End Sub

    ''' <summary>
    ''' Walks the comma-separated server list: an empty entry ends the walk and entries without a
    ''' dot are skipped. Each remaining entry sets ServerIP and ServerPort, with the port defaulting
    ''' to 13065 and a nonzero AssignedPort overriding it, and starts one broadcast task if the
    ''' address parses.
    ''' </summary>
    Friend Overrides Sub SendSpectrumCmd()
        ' Note the WritexmlElement() method uses a string for the value, not a float or double
        ' so we have to use Ctsr() to convert any numeric value. Otherwise if the current region
        ' setting is a comma in stead of a dot, say for Europe, the , will cause a conversion error.
        Try
            Dim IPList() As String = SDRServerConnectionAddress.Split(",")


            For Each ipEntry As String In IPList
                If ipEntry.Length = 0 Then Exit For
                If ipEntry.Contains(".") Then

                    ' These fields must be set before a task runs, since
                    ' ThreadedBroadcastExtIOParms returns early while ServerIP is empty or
                    ' ServerPort is 0.
                    ServerIP = ipEntry.Split(":").First
                    ServerIP = ForceToIP(ServerIP)

                    Dim portlist() As String = Split(ipEntry, ":")
                    If portlist.Count = 1 Then
                        ServerPort = 13065
                    Else
                        ServerPort = CInt(Val(portlist(1)))
                    End If

                    If AssignedPort <> 0 Then
                        ServerPort = AssignedPort
                    End If
                    Dim address As IPAddress = Nothing

                    If IPAddress.TryParse(ServerIP, address) Then
                        BroadcastExtIOParms(Me)
                    Else
                        ShowStatus("Invalid ip addr: " & ServerIP, False, False, 1, False)
                    End If

                End If
            Next
        Catch ex As Exception
            ShowMessage("Error in IPList: " & ServerIPs)
        End Try

    End Sub


    ''' <summary>
    ''' Builds one SpectrumCmd XML element with a child per setting and returns it decoded as a
    ''' UTF-8 string.
    ''' </summary>
    Public Function GetExtIOParms(ByVal afreq As Double) As String


        Dim result As String

        Using ms As New MemoryStream
            Dim writer As XmlWriter = NewWriter(ms)
            ' Both zoom flags are cleared before they are written, so each command reports False
            ' and resets them.
            ZoomingIn = False
            ZoomingOut = False
            With writer
                .WriteStartElement("SpectrumCmd")
                WriteXMLElement(writer, "Frequency", CStr(afreq))

                WriteXMLElement(writer, "RadioNr", CStr(Radio.RadioNr))
                WriteXMLElement(writer, "DisplayBins", NewDisplayBins.ToString())
                WriteXMLElement(writer, "DLLName", SourceName)
                WriteXMLElement(writer, "FrequencyBins", FrequencyBins.ToString())
                WriteXMLElement(writer, "ZoomIn", ZoomingIn.ToString())
                WriteXMLElement(writer, "ZoomOut", ZoomingOut.ToString())
                WriteXMLElement(writer, "RefLevel", CStr(AirspyRefLevel))
                WriteXMLElement(writer, "ZoomIndex", CStr(ZoomIndex))
                .WriteEndElement()
                ' Closing flushes the writer, so ms.ToArray below holds the whole element.
                .Close()
            End With
            result = Encoding.UTF8.GetString(ms.ToArray)
        End Using
        Return result
    End Function

    ''' <summary>
    ''' One client shared by all senders; SendData swaps in a new one after a failed send, so the
    ''' next connect starts fresh.
    ''' </summary>
    Dim UDPsocket As New UdpClient
    ''' <summary>
    ''' Each listed server starts a sender task. One sender at a time sets the server fields,
    ''' connects and sends, so no command goes out through another sender's connection.
    ''' </summary>
    Dim UDPsocketLock As New Object

    ''' <summary>
    ''' Connect fixes the default remote endpoint that SendData's Send uses; a failure is only
    ''' reported, so the send that follows still runs.
    ''' </summary>
    Private Sub UDPSocketConnect(ByVal astring As String, ByVal bstring As String)
        Try
            UDPsocket.Connect(astring, CInt(bstring))
        Catch ex As System.Net.Sockets.SocketException
            ShowMessage($"SocketException connecting to: {astring}:{bstring}")

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    Public Sub SendData(ByVal aStr As String)
        Dim resetsocket As Boolean = False
        Try
            UDPsocket.Send(NorveNix.SharedLib.StrToByteArray(aStr), Len(aStr))
        Catch ex As System.Net.Sockets.SocketException When ex.SocketErrorCode = SocketError.ConnectionRefused AndAlso Type.GetType("Mono.Runtime") IsNot Nothing
            ' Linux fails this send with the refusal of an earlier one (the server not yet listening when the window
            ' opened) and leaves it unsent, so the first source's tune was lost: it goes out once more.
            UDPsocket.Send(NorveNix.SharedLib.StrToByteArray(aStr), Len(aStr))
        Catch ex As System.Net.Sockets.SocketException
            resetsocket = True
            ShowMessage("CYRETECSocket Exception sending: " & aStr & ". Check your network connection.")
            UDPsocket.Close()
        Catch ex As InvalidOperationException
            resetsocket = True
            ShowMessage("Invalid Operation Exception sending: " & aStr & ". Check your network connection.")
            UDPsocket.Close()
        Catch ex As Exception
            resetsocket = True
            HandleError(ex, "", "", "")
            UDPsocket.Close()
        Finally
            ' Every failure other than the Mono retry closes the client, and it is replaced here.
            If resetsocket Then
                UDPsocket = New UdpClient
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the broadcast on the thread pool so the caller does not wait for the startup delay or
    ''' the network; the Try catches only a failure to start the task.
    ''' </summary>
    Public Sub BroadcastExtIOParms(ByVal spectrum As AbstractSpectrumProcessing)
        Try
            Task.Run(Sub() ThreadedBroadcastExtIOParms(spectrum))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Public Sub ThreadedBroadcastExtIOParms(ByVal Spectrum As WaterfallBandmapSpectrumProcessing)
        ' Per instance: only the first broadcast waits one second, and only when the address list
        ' contains 127.0.0.1.
        Static DelayFirstConnect As Boolean = True

        With Spectrum
            If DelayFirstConnect And SDRServerConnectionAddress.Contains("127.0.0.1") Then
                CW.sSleep(1000)
            End If
            DelayFirstConnect = False

            ServerIPs = SDRServerConnectionAddress

            ' Nothing is sent until SendSpectrumCmd has filled the server fields.
            If .ServerIP.Length = 0 OrElse .ServerPort = 0 Then Return

            Try
                Dim IPList() As String = .ServerIPs.Split(",")

                ' The lock covers the whole list, so one sender's field updates, connects and
                ' sends for every entry finish before another sender starts.
                SyncLock UDPsocketLock
                ' Unlike SendSpectrumCmd, this loop does not skip entries without a dot; an
                ' address that does not parse is reported instead.
                For Each ipEntry As String In IPList
                    If ipEntry.Length = 0 Then Exit For
                    .ServerIP = ipEntry.Split(":").First
                    .ServerIP = ForceToIP(.ServerIP)

                    Dim portlist() As String = Split(ipEntry, ":")
                    If portlist.Count = 1 Then
                        .ServerPort = 13065
                    Else
                        .ServerPort = CInt(Val(portlist(1)))
                    End If

                    If AssignedPort <> 0 Then
                        .ServerPort = AssignedPort
                    End If

                    Dim address As IPAddress = Nothing

                    If IPAddress.TryParse(.ServerIP, address) Then
                        UDPSocketConnect(.ServerIP, .ServerPort)
                        ' Each entry gets a fresh connect and the XML for CurrentFrequency.
                        SendData(.GetExtIOParms(CurrentFrequency))
                    Else
                        ShowStatus("Invalid ip addr: " & .ServerIP, False, False, 1, False)
                    End If
                Next
                End SyncLock
            Catch ex As Exception
                ShowMessage("Error in IPList: " & .ServerIPs)
            End Try

        End With
    End Sub
    ''' <summary>
    ''' CloseSDRServer runs only while IsShutdownInProgress is set, before the base class closes.
    ''' </summary>
    Friend Overrides Sub Close()
        If IsShutdownInProgress Then
            CloseSDRServer(False)
        End If
        MyBase.Close()
    End Sub
End Class
End Namespace
