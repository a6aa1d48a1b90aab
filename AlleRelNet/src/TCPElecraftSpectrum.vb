' Sends text commands to a radio over TCP and turns the binary spectrum frames it streams back
' into scope updates. SendCmd reads host and port from the caller's port settings and chains each
' command onto a task queue. MakeATCP, under a lock, opens or reuses one AsyncTcpClient whose
' receive callback is TCPRxFlexData. That callback assembles fixed-size frames that begin with a
' four-byte marker and passes each full frame to ProcessFlexData, which may answer with a command
' or convert the levels and hand them to RouteSpectrumData for the open spectrum windows.
' Connection state lives in tcpconn and OldIPandPort, which SendCmd, MakeATCP and Close all use.
Imports System
Imports System.Text
Imports System.Text.RegularExpressions
Imports AlleRelCommon

Imports IQ

Namespace AlleRel.Net


    Public Class TCPElecraftSpectrum

        ''' <summary>
        ''' Supplies the TCP address read by SendCmd and the radio number used in source names.
        ''' </summary>
        Private caller As RadioInterface
        Private tcp As AsyncTcpClient                          'class that sets up the tcp connection
        Private TCPConnection As Boolean                       'indicates whether there currently is an open tcp connection
        Private ConnectIP As String
        Private IPandPort() As String
        ''' <summary>
        ''' Host and port of the last successful connection, compared by MakeATCP on each command;
        ''' New and Close set both entries to "0".
        ''' </summary>
        Private OldIPandPort(2) As String
        ''' <summary>
        ''' Set and cleared only inside MakeATCP, but read by SendCmd for its return value.
        ''' </summary>
        Private tcpconn As Boolean = False
        ''' <summary>
        ''' syncLockObject serializes MakeATCP, while cmdQueueLock guards replacing cmdQueue, the
        ''' tail of the command chain; the chain starts as an already completed task so the first
        ''' command runs at once.
        ''' </summary>
        Private syncLockObject As New Object()
        Private cmdQueueLock As New Object()
        Private cmdQueue As Task = Task.FromResult(True)

        Public Sub New(ByRef mine As RadioInterface)
            caller = mine
            tcp = New AsyncTcpClient
            OldIPandPort(0) = "0"
            OldIPandPort(1) = "0"
        End Sub
        ''' <summary>
        ''' Resetting OldIPandPort makes the next MakeATCP see a changed address and build a fresh
        ''' client even though tcpconn is not cleared here.
        ''' </summary>
        Public Sub Close()
            If tcp IsNot Nothing Then
                tcp.Close()
            End If
            OldIPandPort(0) = "0"
            OldIPandPort(1) = "0"
        End Sub

        ''' <summary>
        ''' Returns False without queuing anything unless TCPAddress is exactly "host:port" with a
        ''' numeric port from 0 to 65535; for "host:7373" the command is queued for port 7374.
        ''' </summary>
        Public Function SendCmd(aRadioCmd As String) As Boolean
            Dim btmp As String = caller.Port.TCPAddress
            Dim parts() As String = Split(btmp, ":")
            If parts.Count <> 2 Then
                Return False
            End If
            If Not IsNumeric(parts(1)) Then
                Return False
            End If
            If Val(parts(1)) < 0 Then
                Return False
            End If
            If Val(parts(1)) > 65535 Then
                Return False
            End If
            'Ncat runs on port 1 more than TELNET. This may be a bug in Ncat.
            parts(1) = CStr(CInt(parts(1)) + 1)
            ' Commands run one at a time in arrival order.
            SyncLock cmdQueueLock
                ' ContinueWith runs the next command whatever the previous task's outcome, so a
                ' command that threw does not stop later ones.
                cmdQueue = cmdQueue.ContinueWith(Sub(x) MakeATCP(parts, aRadioCmd), TaskScheduler.Default)
            End SyncLock
            ' The result reflects tcpconn as left by earlier commands, because the command just
            ' queued may not have run yet; the first command after startup therefore returns False
            ' even when it later connects and sends.
            If Not tcpconn Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Ensures a connection to the given host and port and sends one command. It reuses the
        ''' open client when the address is unchanged and otherwise replaces it and reconnects.
        ''' </summary>
        Private Sub MakeATCP(parts() As String, Cmd As String)
            Dim Retvalue As Boolean
            SyncLock syncLockObject
                IPandPort = parts
                ' Either no connection exists or the host or port changed since the last connect:
                ' the old client is closed, replaced and the link marked down, then the code waits
                ' one second before connecting.
                If (Not tcpconn) OrElse ((IPandPort(0) <> OldIPandPort(0)) Or (IPandPort(1) <> OldIPandPort(1))) Then
                    tcp.Close()
                    tcp = New AsyncTcpClient
                    tcpconn = False
                    sSleep(1000)
                End If
                If Not tcpconn Then
                    ' The host name is resolved first, and TCPRxFlexData is registered as the
                    ' receive callback for this connection.
                    ConnectIP = Utility.GetIPFromHostName(IPandPort(0))
                    TCPConnection = tcp.TryConnect(ConnectIP, IPandPort(1), 15, AddressOf TCPRxFlexData)
                    If TCPConnection Then
                        tcpconn = True
                        ' A cloned copy is stored so the saved address stays separate from the
                        ' array that was passed in.
                        OldIPandPort = CType(IPandPort.Clone(), String())
                        ' After a fresh connect the command is sent only after a one-second pause.
                        sSleep(1000)
                        Retvalue = tcp.Senddata(Cmd)
                    End If
                Else
                    Retvalue = tcp.Senddata(Cmd)
                End If
                ' Retvalue stays False when the connect attempt fails, but tcpconn is then False
                ' too, so only a failed send on an open link closes the client; the next command
                ' then reconnects.
                If (Not Retvalue) AndAlso tcpconn Then
                    tcp.Close()
                    tcpconn = False
                End If
            End SyncLock
        End Sub

#Region "Spectrumprocessing"

        ''' <summary>
        ''' Static state keeps a partly received frame across callbacks. bytesGathered counts the frame bytes
        ''' gathered so far, and zero means the next marker is still to be found.
        ''' </summary>
        Private Sub TCPRxFlexData(arr() As Byte, aStr As String, bytesread As Integer)
            ' One frame is 4162 bytes, indices 0 to 4161, and ProcessFlexData reads fields at
            ' fixed offsets within it.
            Static spectrumdata(4161) As Byte
            Static bytesGathered As Integer = 0
            Dim length As Integer
            ' Read position in arr for the current callback, advanced as bytes are copied into the
            ' frame.
            Dim rx_data As Integer = 0
            Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            Dim markerposition As Integer = 0

            Try
                Do
                    If bytesGathered > 0 Then
                        ' Continuing a partial frame copies whichever is smaller: the bytes the
                        ' frame still needs or the bytes left in arr after rx_data.
                        length = Min(spectrumdata.Length - bytesGathered, arr.Length - rx_data)
                        System.Buffer.BlockCopy(arr, rx_data, spectrumdata, bytesGathered, length)
                    Else
                        ' With no frame in progress, a chunk under four bytes cannot hold the
                        ' marker and is dropped, as is a chunk with no marker; bytes before the
                        ' marker are skipped.
                        If arr.Length < 4 Then
                            bytesGathered = 0
                            rx_data = 0
                            Return
                        End If
                        markerposition = MarkerPos(arr, rx_data)
                        If markerposition < 0 Then
                            bytesGathered = 0
                            rx_data = 0
                            Return
                        End If
                        rx_data = markerposition
                        ' This works out to the smaller of 4162 and the count of bytes from the
                        ' marker to the end of arr.
                        length = Min(Min(spectrumdata.Length, arr.Length), arr.Count() - markerposition)
                        System.Buffer.BlockCopy(arr, markerposition, spectrumdata, bytesGathered, length)
                    End If
                    bytesGathered = bytesGathered + length
                    rx_data += length
                    ' Example: a 3000-byte chunk with the marker at 0 leaves bytesGathered at 3000
                    ' and returns. A following 2000-byte chunk supplies 1162 bytes to complete the
                    ' frame, which is processed, and the loop then searches the remaining 838
                    ' bytes for the next marker.
                    If bytesGathered < spectrumdata.Length Then
                        rx_data = 0
                        Return
                    End If
                    If bytesGathered = spectrumdata.Length Then
                        ProcessFlexData(spectrumdata)
                        bytesGathered = 0
                    End If
                    If bytesGathered > spectrumdata.Length Then
                        MessageBox.Show("Error processing flex data!")
                    End If
                Loop While rx_data < arr.Length
                rx_data = 0
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Cuts the frame into fields at fixed offsets, several of them ASCII text. It then either
        ''' answers with a command and drops the frame, or converts the 4096 level bytes at offset
        ''' 64 and routes them.
        ''' </summary>
        Private Sub ProcessFlexData(spectrumdata() As Byte)
            Dim spec As String = ""
            Dim levelbuff(1023) As Integer
            ' Per-pan toggles kept across frames, with index 0 for pan A and index 1 for pan B.
            Static IsPanA(1) As Boolean
            Dim PayLoad(3) As Byte
            Dim RBW(0) As Byte
            Dim DBStep(0) As Byte
            Dim Pan(0) As Byte
            Dim Autoscale(5) As Byte
            Dim Center(10) As Byte
            Dim autoref(4) As Byte
            Dim rangeenable(0) As Byte
            Dim minspectrum(4095) As Byte
            Dim EndMarker(1) As Byte

            Dim spectrumPan As String = ""
            Try
                System.Buffer.BlockCopy(spectrumdata, 00, PayLoad, 0, 4)
                System.Buffer.BlockCopy(spectrumdata, 04, RBW, 0, 1)
                System.Buffer.BlockCopy(spectrumdata, 05, RBW, 0, 1)
                System.Buffer.BlockCopy(spectrumdata, 06, Pan, 0, 1)
                System.Buffer.BlockCopy(spectrumdata, 07, Autoscale, 0, 6)
                System.Buffer.BlockCopy(spectrumdata, 11, Center, 0, 11)
                System.Buffer.BlockCopy(spectrumdata, 24, autoref, 0, 5)
                System.Buffer.BlockCopy(spectrumdata, 63, rangeenable, 0, 1)
                System.Buffer.BlockCopy(spectrumdata, 64, minspectrum, 0, 4096)
                System.Buffer.BlockCopy(spectrumdata, 4160, EndMarker, 0, 2)
                spectrumPan = Encoding.ASCII.GetString(Pan)
                ' Frames for pan Y or Z only trigger the matching "Y0" or "Z0" command and are
                ' never displayed.
                If spectrumPan = "Y" Then
                    SendCmd("Y0")
                    Return
                End If
                If (spectrumPan = "Z") Then
                    SendCmd("Z0")
                    Return
                End If
                'The spectrum data does not indicate waht pan we are looking at
                'Lets just allow this for Omnivv and not for a radio that can receives more then two pans
                If Not IsSO2V AndAlso spectrumPan = "B" Then
                    ' Forcing IsPanA(1) to False means the toggle below always turns it True, so
                    ' while IsSO2V is False these B frames send B0 and are never routed.
                    SendCmd("B0")
                    IsPanA(1) = False
                End If
                If (spectrumPan = "A") Then
                    ' Each toggle drops every other frame of that pan: starting from False, the
                    ' first A frame sets True and returns, and the second sets False and is
                    ' routed.
                    IsPanA(0) = Not IsPanA(0)
                    If IsPanA(0) Then
                        Return
                    End If
                End If
                If (spectrumPan = "B") Then
                    IsPanA(1) = Not IsPanA(1)
                    If IsPanA(1) Then
                        Return
                    End If
                End If
                ' Five ASCII bytes at offset 24 give the threshold for ConvertLevels; text that is
                ' not a number throws, and the Catch drops the frame.
                Dim specstrength As Double = CLng(Encoding.ASCII.GetString(autoref))
                ConvertLevels(minspectrum, levelbuff, specstrength)
                ' The name must match a window's SourceName to be displayed; pan B is always named
                ' for radio 2 whatever RadioNr holds.
                spec = "Radio " & caller.RadioNr & " Pan " & Encoding.ASCII.GetString(Pan)
                If spec.Contains("Pan B") Then
                    spec = "Radio 2 Pan " & Encoding.ASCII.GetString(Pan)
                End If

                Dim aspan As Int64 = CLng(Encoding.ASCII.GetString(Autoscale))
                ' Example: Autoscale text "050000" and Center text "00000140250" give a span of
                ' 50000 and a center of 14025, so the limits become 14000 and 14050.
                Dim centerfreq As Double = Val(Encoding.ASCII.GetString(Center)) / 10
                RouteSpectrumData(spec, levelbuff, centerfreq - aspan / 2000, centerfreq + aspan / 2000, 0.05, levelbuff.Count)
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Example: levels 0, 12 and 7 become "0,12,7".
        ''' </summary>
        Friend Function CSVScopeString(ByVal levels() As Integer) As String
            Return String.Join(",", levels)
        End Function

        ''' <summary>
        ''' Fills levels with one value per four payload bytes, taking the larger of two clamped
        ''' 16-bit big-endian readings. Example: bytes 01 2C give 300, and with autoref 250 the
        ''' reading becomes 50, while 200 would become 0.
        ''' </summary>
        Private Sub ConvertLevels(payload() As Byte, levels() As Integer, autoref As Long)
            Dim wrd(3) As Byte
            Dim temp As Integer
            Try
                ' 1024 levels at four bytes each use all 4096 bytes of minspectrum.
                For ii As Integer = 0 To levels.Length - 1
                    wrd(0) = payload(ii * 4 + 1)
                    ' The bytes are swapped into wrd so that BitConverter, on a little-endian
                    ' host, reads the pair as big-endian; wrd(2) and wrd(3) stay zero and are not
                    ' read by ToInt16.
                    wrd(1) = payload(ii * 4)

                    levels(ii) = BitConverter.ToInt16(wrd, 0)
                    If levels(ii) < autoref Then
                        levels(ii) = 0
                    Else
                        levels(ii) = -1 * (autoref - levels(ii))
                    End If

                    wrd(0) = payload(ii * 4 + 3)
                    wrd(1) = payload(ii * 4 + 2)
                    temp = BitConverter.ToInt16(wrd, 0)
                    If temp < autoref Then
                        temp = 0
                    Else
                        temp = -1 * (autoref - temp)
                    End If
                    ' Only the larger of the two clamped readings is kept for this point.
                    If temp > levels(ii) Then
                        levels(ii) = temp
                    End If
                Next
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Returns the index of the largest value. Index 0 is never compared, so 0 comes back for a
        ''' one-element array or when no later value exceeds -32767.
        ''' </summary>
        Private Function Maxlevel(spectrumdata() As Integer) As Integer
            Dim maxlevel1 As Integer
            Dim maxlevelptr As Integer

            maxlevel1 = -32767
            maxlevelptr = 0
            For ii = 1 To spectrumdata.Count - 1
                If spectrumdata(ii) > maxlevel1 Then
                    maxlevel1 = spectrumdata(ii)
                    maxlevelptr = ii
                End If
            Next
            Return maxlevelptr
        End Function

        ''' <summary>
        ''' Mirror of Maxlevel that returns the index of the smallest value, again skipping index 0
        ''' and starting from 32767.
        ''' </summary>
        Private Function minlevel(spectrumdata() As Integer) As Integer
            Dim maxlevel1 As Integer
            Dim maxlevelptr As Integer

            maxlevel1 = 32767
            maxlevelptr = 0
            For ii = 1 To spectrumdata.Count - 1
                If spectrumdata(ii) < maxlevel1 Then
                    maxlevel1 = spectrumdata(ii)
                    maxlevelptr = ii
                End If
            Next
            Return maxlevelptr
        End Function

        ''' <summary>
        ''' Gives the levels, as CSV text, to every loaded window whose source is ScopeName. It lets
        ''' a waiting External window claim the name, or otherwise records an unheard name once.
        ''' </summary>
        Public Sub RouteSpectrumData(ScopeName As String, levels() As Integer, LowScopeFrequency As Double, HighScopeFrequency As Double, ScaleFactor As Double, DataCount As Integer)
            Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            ' ToList iterates over a new list, so windows added or removed during the loop do not
            ' disturb it.
            For Each item In SpectrumWindowDictionary.ToList()
                If item.Value.IsDisposed Then Continue For
                If item.Value.Disposing Then Continue For
                If item.Value.SpectrumData Is Nothing Then Continue For

                If item.Value.SpectrumData.SourceName = ScopeName Then
                    'found a matching source, process that data and we are done
                    If item.Value.IsSpectrumShuttingDown Then Continue For
                    If Not item.Value.IsLoaded Then Continue For
                    ' A window whose own name still contains "Enter" is waiting for configuration
                    ' and receives no data.
                    If item.Value.SpectrumData.SourceName.Contains("Enter") Then Continue For

                    item.Value.ProcessSpectrumInvoke(ScopeName, CSVScopeString(levels), LowScopeFrequency, HighScopeFrequency, ScaleFactor, DataCount)
                Else
                    'if the source names do not match, check the source Category from the form, but ONLY if category is 'External'
                    'Then update/create sources in the list
                    If item.Value.SpectrumData.SourceCategory <> "External" Then Continue For


                    'if this source is waiting for auto configuration, give it this scope name
                    If item.Value.SpectrumData.SourceName.Contains("Enter") Then
                        ' Exit Sub ends the whole loop, so windows later in the list get nothing
                        ' for this frame.
                        item.Value.SpectrumData.IsAutoConfig = True
                        item.Value.SpectrumData.SourceName = ScopeName
                        Exit Sub
                    End If

                    ' The shared HashSet keeps the status message to the first time a name is
                    ' heard, even though this branch runs once per non-matching External window.
                    If Not N1MMIF.SourceHashset.Contains(ScopeName) Then
                        ShowStatus(ScopeName & " - new spectrum source heard", False, False, 1, False)
                        N1MMIF.SourceHashset.Add(ScopeName)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the start of the first FF FE 01 00 sequence at or after index, or -1 if none
        ''' exists; starting at index+3 keeps all four compared bytes inside the buffer.
        ''' </summary>
        Public Function MarkerPos(buff() As Byte, ByVal index As Integer) As Integer
            For buffloc As Integer = index + 3 To buff.Length - 1 Step 1
                If buff(buffloc - 3) = &HFF AndAlso buff(buffloc - 2) = &HFE AndAlso buff(buffloc - 1) = &H1 AndAlso buff(buffloc - 0) = &H0 Then
                    Return buffloc - 3
                End If
            Next
            Return -1
        End Function

#End Region

    End Class
End Namespace
