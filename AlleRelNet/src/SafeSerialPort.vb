' Wraps a single System.IO.Ports.SerialPort so that callers share one lock object around opening,
' closing, reading, discarding and status checks. Writes run on a short-lived background thread,
' and the caller waits at most 500 ms for each one. If a write is still blocked after that, the
' class swaps in a new port and a new lock, copying only the port name, so later callers are not
' held up by the stuck write. Port settings pass straight through to whichever port object is
' current. Pin changes are re-raised with a caller-assigned port number attached.
Namespace AlleRel.Net
Public Class SafeSerialPort
    ''' <summary>
    ''' Adds the PortNum value to the library's pin-changed arguments, so one handler can serve
    ''' several wrapped ports.
    ''' </summary>
    Event PinChanged(ByVal sender As Object, ByVal e As IO.Ports.SerialPinChangedEventArgs, ByVal portnumber As Integer)

    ''' <summary>
    ''' WithEvents means that when AbandonWedgedPort assigns a new port here, the PinChanged handler
    ''' below is attached to the new instance.
    ''' </summary>
    Private WithEvents _serialport As New IO.Ports.SerialPort
    ''' <summary>
    ''' Guards port calls. It is replaced when a port is abandoned, so new callers do not queue
    ''' behind a lock still held by a stuck write thread.
    ''' </summary>
    Private _seriallock As New Object
    Private _portnum As Integer
    ''' <summary>
    ''' Set only by Open when the port really ended up open, and cleared by Close. It is read back
    ''' through CYRETECOpenedPort.
    ''' </summary>
    Private _n1mmopenedport As Boolean = False

    Sub Dispose()
        ' Disposes only the port object that is current at the time of the call.
        _serialport.Dispose()
    End Sub

    Public Sub Open()
        SyncLock _seriallock
            _serialport.Open()
        End SyncLock
        ' This check runs outside the lock. If _serialport.Open throws, the flag keeps its
        ' previous value.
        If IsOpen Then
            _n1mmopenedport = True
        End If
    End Sub

    Public Sub OpenWithRetry()
        ' Makes up to five attempts. On attempts 1 to 4, access or invalid-operation errors are
        ' caught and CW.sSleep(200) is called before the next try. On attempt 5 the When filters
        ' are false, so the error reaches the caller. Other exception types reach the caller on
        ' the first attempt.
        For retrycount = 1 To 5
            Try
                Open()
                Exit For
            Catch ex As UnauthorizedAccessException When retrycount < 5
                CW.sSleep(200)
            Catch ex As InvalidOperationException When retrycount < 5
                CW.sSleep(200)
            End Try
        Next
    End Sub

    Public Sub Close()
        SyncLock _seriallock
            _serialport.Close()
            _n1mmopenedport = False
        End SyncLock
    End Sub

    ''' <summary>
    ''' Abandoning means the fields point at a new port with default settings plus the old name.
    ''' Baud rate, handshake and other settings must be set again before reopening. The old port
    ''' object is left with the thread that is still writing to it.
    ''' </summary>
    Private Sub AbandonWedgedPort(ByVal wedgedPort As IO.Ports.SerialPort)
        Dim oldportname As String = wedgedPort.PortName
        ' it's no good anymore, so start over
        _seriallock = New Object
        _serialport = New IO.Ports.SerialPort
        _serialport.PortName = oldportname
    End Sub

    Public Function CYRETECOpenedPort() As Boolean
        Return _n1mmopenedport
    End Function

    Public Sub DiscardInBuffer()
        SyncLock _seriallock
            _serialport.DiscardInBuffer()
        End SyncLock
    End Sub

    Public Sub DiscardOutBuffer()
        SyncLock _seriallock
            _serialport.DiscardOutBuffer()
        End SyncLock
    End Sub

    Public Sub Write(ByVal str As String)

        ' The port and lock are copied to locals so the thread uses the pair current at call time,
        ' even if another call swaps the fields meanwhile.
        Dim localport = _serialport
        Dim locallock = _seriallock
        Dim writeThread As New Threading.Thread(Sub()
                                                    Try
                                                        SyncLock locallock
                                                            localport.Write(str)
                                                        End SyncLock
                                                    Catch
                                                        ' port may have closed because of error, or worse; port has been abandoned and the
                                                        ' locallock object disposed while our thread was still working.
                                                        ' in any event, nothing more we can do.
                                                    End Try
                                                End Sub)
        ' A background thread does not keep the process alive if the write never returns.
        writeThread.IsBackground = True
        writeThread.Start()
        ' Join returns False when the thread is still running after 500 ms. In that case the
        ' caller returns without knowing whether the data was sent, and the port is abandoned.
        If Not writeThread.Join(500) Then ' > 500ms to write is wedged
            AbandonWedgedPort(localport)
        End If
    End Sub


    Public Sub Write(ByVal buffer() As Byte, ByVal offst As Integer, ByVal count As Integer)
        ' Same pattern as the string overload: the port and lock are captured, the write runs on a
        ' background thread, and the port is abandoned after 500 ms without completion.
        Dim localport = _serialport
        Dim locallock = _seriallock
        Dim writeThread As New Threading.Thread(Sub()
                                                    Try
                                                        SyncLock locallock
                                                            localport.Write(buffer, offst, count)
                                                        End SyncLock
                                                    Catch
                                                        ' port may have closed because of error, or worse; port has been abandoned and the
                                                        ' locallock object disposed while our thread was still working.
                                                        ' in any event, nothing more we can do.
                                                    End Try
                                                End Sub)
        writeThread.IsBackground = True
        writeThread.Start()
        If Not writeThread.Join(500) Then ' > 500ms to write is wedged
            AbandonWedgedPort(localport)
        End If
    End Sub


    Public Function Read(ByVal bytearray() As Byte, ByVal offset As Integer, ByVal length As Integer) As Integer
        ' The read runs under the shared lock, so a blocking read delays writes to the same port
        ' until ReadTimeout expires or data arrives.
        SyncLock _seriallock
            Return _serialport.Read(bytearray, offset, length)
        End SyncLock
    End Function

    Public Function ReadByte() As Integer
        SyncLock _seriallock
            Return _serialport.ReadByte
        End SyncLock
    End Function

    Public Function ReadChar() As Integer
        SyncLock _seriallock
            Return _serialport.ReadChar
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the port names in first-seen order, with duplicates removed after cleaning.
    ''' </summary>
    Public Shared Function GetPortNames() As String()
        Dim portarraylist As New ArrayList
        Dim portnamearray() As String
        portnamearray = System.IO.Ports.SerialPort.GetPortNames
        ' Mono lists device paths (/dev/ttyS0) and opens a port name as a path: here the COMn ports
        ' are the links of that name in the working folder.
        If IO.Path.DirectorySeparatorChar = "/"c Then portnamearray = IO.Directory.GetFiles(".", "COM*").Select(Function(f) IO.Path.GetFileName(f)).ToArray
        For index = 0 To UBound(portnamearray)
            ' Removes every run of characters outside "0" (0x30) to "z" (0x7A). For example,
            ' "COM3" followed by a stray control character becomes "COM3", so it then matches a
            ' genuine "COM3" and counts as a duplicate.
            portnamearray(index) = System.Text.RegularExpressions.Regex.Replace(portnamearray(index), "[^\u0030-\u007A]+", String.Empty)
            If portarraylist.Contains(portnamearray(index)) = False Then
                portarraylist.Add(portnamearray(index))
            Else
                ' The message appears once per DupePortWarning reset, not once per duplicate. The
                ' joined list mixes names already cleaned in earlier iterations with the raw names
                ' still to come.
                If DupePortWarning = False Then
                    DupePortWarning = True
                    Dim ports As String = String.Join(",", portnamearray)
                    MsgBox("Windows reports duplicate COM ports. If the duplicate ports are used, it may cause a problem in Contest Station." + vbCr + vbCr + "Windows system registry contains these port names:" + ports + vbCr + vbCr + "The Windows device driver writes this registry entry. Update the Windows drivers for the device causing the duplicate port names.", MsgBoxStyle.Exclamation)
                End If
            End If

        Next
        ' The ArrayList is converted back into a typed String array of the unique names.
        portnamearray = portarraylist.ToArray(GetType(String))
        Return portnamearray
    End Function

    Public Property ReceivedBytesThreshold As Integer
        Get
            ' Settings like this one pass through without the lock and act on the port object that
            ' is current at the time, including a replacement created by AbandonWedgedPort.
            Return _serialport.ReceivedBytesThreshold
        End Get
        Set(ByVal value As Integer)
            _serialport.ReceivedBytesThreshold = value
        End Set
    End Property

    Public Property BaudRate As Integer
        Get
            Return _serialport.BaudRate
        End Get
        Set(ByVal value As Integer)
            _serialport.BaudRate = value
        End Set
    End Property

    Public Property DataBits As Integer
        Get
            Return _serialport.DataBits
        End Get
        Set(ByVal value As Integer)
            _serialport.DataBits = value
        End Set
    End Property


    Public Property ReadTimeout As Integer
        Get
            Return _serialport.ReadTimeout
        End Get
        Set(ByVal value As Integer)
            _serialport.ReadTimeout = value
        End Set
    End Property

    Public Property WriteTimeout As Integer
        Get
            Return _serialport.WriteTimeout
        End Get
        Set(ByVal value As Integer)
            _serialport.WriteTimeout = value
        End Set
    End Property

    Public Property StopBits As IO.Ports.StopBits
        Get
            Return _serialport.StopBits
        End Get
        Set(ByVal value As IO.Ports.StopBits)
            _serialport.StopBits = value
        End Set
    End Property

    Public Property DtrEnable As Boolean
        Get
            Return _serialport.DtrEnable
        End Get
        Set(ByVal value As Boolean)
            _serialport.DtrEnable = value
        End Set
    End Property

    Public Property RtsEnable As Boolean
        Get
            Return _serialport.RtsEnable
        End Get
        Set(ByVal value As Boolean)
            _serialport.RtsEnable = value
        End Set
    End Property

    Public Property Encoding As System.Text.Encoding
        Get
            Return _serialport.Encoding
        End Get
        Set(ByVal value As System.Text.Encoding)
            _serialport.Encoding = value
        End Set
    End Property

    Public Property Handshake As IO.Ports.Handshake
        Get
            Return _serialport.Handshake
        End Get
        Set(ByVal value As IO.Ports.Handshake)
            _serialport.Handshake = value
        End Set
    End Property

    Public ReadOnly Property BytesToRead As Integer
        Get
            ' Unlike the settings, this reading is taken under the lock, so it waits for any read
            ' or close in progress.
            SyncLock _seriallock
                Return _serialport.BytesToRead
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property CtsHolding As Boolean
        Get
            ' Pin state is read without the lock, so it can be checked while a read is blocked.
            Return _serialport.CtsHolding
        End Get
    End Property

    Public ReadOnly Property DsrHolding As Boolean
        Get
            Return _serialport.DsrHolding
        End Get
    End Property

    Public ReadOnly Property CDHolding As Boolean
        Get
            Return _serialport.CDHolding
        End Get
    End Property

    Public ReadOnly Property IsOpen As Boolean
        Get
            SyncLock _seriallock
                Return _serialport.IsOpen
            End SyncLock
        End Get
    End Property

    Public Property PortNum As Integer
        Get
            ' Not derived from PortName. It holds whatever number the owner assigns and is used
            ' only to tag PinChanged events.
            Return _portnum
        End Get
        Set(ByVal value As Integer)
            _portnum = value
        End Set
    End Property

    Public Property PortName As String
        Get
            Return _serialport.PortName
        End Get
        Set(ByVal value As String)
            _serialport.PortName = value
        End Set
    End Property

    Public Property Parity As IO.Ports.Parity
        Get
            Return _serialport.Parity
        End Get
        Set(value As IO.Ports.Parity)
            _serialport.Parity = value
        End Set
    End Property

    Private Sub _serialport_PinChanged(sender As Object, e As System.IO.Ports.SerialPinChangedEventArgs) Handles _serialport.PinChanged
        ' Events from a port that is no longer open are dropped. IsOpen takes the lock, so this
        ' handler can wait for a read in progress to finish.
        If IsOpen Then
            RaiseEvent PinChanged(sender, e, PortNum)
        End If
    End Sub
End Class
End Namespace
