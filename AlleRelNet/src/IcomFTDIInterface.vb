' Reads IQ sample blocks from an IC-7610 over an FTDI D3XX USB link and raises SamplesAvailable
' with them as complex values. OpenConnection finds a device, Open and Close track which radio
' numbers use the one shared handle, and the device is really closed only when no radio still
' holds it. ReadBuffer is called repeatedly under a lock; it sends a start command through
' WriteCommand when the radio number changes, then reads raw bytes into Samples. ConvertSamples
' turns those bytes into ComplexSamples, and handlers receive that same reused array.
Imports System.Numerics
Imports System.Threading
Imports FTD3XX_NET
Imports FTD3XX_NET.FTDI

Namespace AlleRel.Net
Public Class IcomFTDIInterface
    ''' <summary>
    ''' len is the number of complex samples in data, and data is ComplexSamples itself, which the
    ''' next read overwrites.
    ''' </summary>
    Public Delegate Sub SamplesAvailableEventHandler(ByVal sender As Object, ByRef data() As Complex, ByVal len As Integer, ByVal RadioNr As Integer)

    Private LockObject As New Object
    Public anFTDI As New FTDI

    Public Samples(1) As Byte
    Public Event SamplesAvailable As SamplesAvailableEventHandler

    Friend ComplexSamples(1) As Complex
    Friend Property IsShutdownInProgress As Boolean = False
    Friend Property SelectedSerialNumber As String = ""
    Friend Property FailureCount As Integer = 0
    Private Property IsMainOpen As Boolean
    Private Property IsSubOpen As Boolean
    Private Property AlreadyReading As Boolean = False
    Private Property LastRadioNR As Integer = 0

    ''' <summary>
    ''' If the call throws, the message is shown and 0 is returned, since numDevs is still at its
    ''' default.
    ''' </summary>
    Public Function GetNumberOfDevicesConnected() As Integer
        Dim numDevs As UInt32
        Try
            anFTDI.GetNumberOfDevicesConnected(numDevs)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return numDevs
    End Function

    ''' <summary>
    ''' Nr is compared with the 1-based position in the whole device list, counting every device, so
    ''' a device is returned only if it sits at that position and its description contains IC-7610.
    ''' Failure or no match returns Nothing.
    ''' </summary>
    Friend Function OpenConnection(ByVal Nr As Integer) As FT_DEVICE_INFO
        Dim ftStatus As FT_STATUS = FT_STATUS.FT_OK
        Dim aFTDI As New FTDI
        Dim numDevs As UInt32 = 0
        Dim index As UInt32 = 0
        ftStatus = aFTDI.CreateDeviceInfoList(numDevs)
        If (ftStatus <> FT_STATUS.FT_OK) Then
            MsgBox("FTDI SDR interface: CreateDeviceInfoList failed! ftStatus= " & ftStatus, MsgBoxStyle.Critical, "FTDI Open Error")
            Return Nothing
        End If
        If (numDevs = 0) Then
            MsgBox("FTDI SDR interface: CreateDeviceInfoList No devices connected!", MsgBoxStyle.Critical, "FTDI Open Error")
            Return Nothing
        End If
        Dim connectedDevices As List(Of FT_DEVICE_INFO) = Nothing
        ftStatus = aFTDI.GetDeviceInfoList(connectedDevices)
        If (ftStatus <> FT_STATUS.FT_OK) Then
            MsgBox("FTDI SDR interface: GetDeviceInfoList failed! ftStatus= " & ftStatus, MsgBoxStyle.Critical, "FTDI Open Error")
            Return Nothing
        End If
        ShowMessage("D3XX DEVICES CONNECTED:" & vbCrLf)

        Dim n = 1
        For Each deviceInfo As FT_DEVICE_INFO In connectedDevices
            Dim ser_num As String = aFTDI.GetSerialNumber(deviceInfo)
            Dim description As String = aFTDI.GetDescription(deviceInfo)
            ShowMessage("DEVICE " & index)
            ShowMessage("SerialNumber " & ser_num)
            ShowMessage("Description " & description)
            ShowMessage("Flags " & deviceInfo.Flags)
            ShowMessage("LocId " & deviceInfo.LocId)
            ShowMessage("ID " & deviceInfo.ID)
            ShowMessage("Type " & deviceInfo.Type)
            If description.Contains("IC-7610") And n = Nr Then
                Return deviceInfo
            End If
            index += 1
            n += 1

        Next deviceInfo
        Return Nothing
    End Function
    ''' <summary>
    ''' With IsSO2R set, only IsMainOpen is used, so both radios share one flag.
    ''' </summary>
    Private Sub SetIsOpenFlag(ByVal Nr As Integer)
        If IsSO2R Then
            IsMainOpen = True
            IsSubOpen = False
        Else
            If Nr = 1 Then
                IsMainOpen = True
            Else
                IsSubOpen = True
            End If
        End If
    End Sub
    Private Sub SetIsClosedFlag(Nr As Integer)
        If IsSO2R Then
            IsMainOpen = False
            IsSubOpen = False
        Else
            If Nr = 1 Then
                IsMainOpen = False
            Else
                IsSubOpen = False
            End If
        End If
    End Sub
    Private Function IsOpen() As Boolean
        Return IsMainOpen OrElse IsSubOpen
    End Function

    Friend Function GetSerialNumber(deviceInfo As FT_DEVICE_INFO) As String
        Return anFTDI.GetSerialNumber(deviceInfo)
    End Function

    ''' <summary>
    ''' If the handle is already open, astring is ignored and only this radio's flag is set, so a
    ''' second radio reuses the existing connection.
    ''' </summary>
    Friend Function Open(ByVal astring As String, ByVal Nr As Integer) As FT_STATUS
        If IsOpen() Then
            SetIsOpenFlag(Nr)
            Return FT_STATUS.FT_OK
        End If
        Dim ftStatus As FT_STATUS = anFTDI.OpenBySerialNumber(astring)
        ' This is recorded even when the open fails.
        SelectedSerialNumber = astring
        If (ftStatus <> FT_STATUS.FT_OK) Then
            Return ftStatus
        End If
        SetIsOpenFlag(Nr)
        Return ftStatus
    End Function

    ''' <summary>
    ''' Only this radio's flag is cleared. IQ output is stopped and the device closed once no flag
    ''' remains, and LastRadioNR is reset so the next ReadBuffer sends the start command again.
    ''' </summary>
    Public Function Close(RadioNr As Integer) As FT_STATUS
        Dim ftStatus As FT_STATUS
        If Not IsOpen() Then
            Return ftStatus
        End If
        SetIsClosedFlag(RadioNr)
        If Not IsOpen() Then
            StartStopIQ(0)
            ftStatus = anFTDI.Close()
            LastRadioNR = 0
        End If
        Return ftStatus
    End Function

    ''' <summary>
    ''' buffsize counts complex samples at 4 bytes each. For example, buffsize 1024 reads 4096 bytes
    ''' and yields 1024 values.
    ''' </summary>
    Friend Sub ReadBuffer(ByVal buffsize As Integer, ByVal RadioNr As Integer)
        Static CrashDiag As Integer = -1

        Try
            SyncLock LockObject
                If Not IsOpen() Then
                    Return
                End If
                ' Switching radios sends the start command with the new number and pauses briefly
                ' before reading.
                If LastRadioNR <> RadioNr Then
                    StartStopIQ(RadioNr)
                    CW.sSleep(10)
                End If
                LastRadioNR = RadioNr

                Dim bytesRead As Integer = 0
                Dim stopWatch As New Stopwatch
                stopWatch.Start()

                ' The buffers are reallocated only when buffsize changes, so handlers keep getting
                ' the same array between changes.
                If Samples.Count() <> (4 * buffsize) Then
                    ReDim Samples(4 * buffsize - 1)
                    ReDim ComplexSamples(buffsize - 1)
                End If

                Dim pipeOut As Byte = &H84 'unsigned char

                Dim ftStatus As FT_STATUS = anFTDI.ReadPipe(pipeOut, Samples, buffsize * 4, bytesRead)
                If (ftStatus <> FT_STATUS.FT_OK) Then
                    anFTDI.AbortPipe(pipeOut)
                    FailureCount += 1
                    ShowMessage(TimeGetTime() & " Spectrum: aborted read on FTDI pipe for radio with FTDI serial # " & SelectedSerialNumber)
                End If
                ' After more than 50 failed reads, this radio is closed and the counter restarts.
                If FailureCount > 50 Then
                    Close(RadioNr)
                    FailureCount = 0
                End If
                ' Failed or short reads return without raising the event, so partial blocks are
                ' dropped.
                If ftStatus <> FT_STATUS.FT_OK OrElse bytesRead < buffsize * 4 Then
                    Return
                End If

                ConvertSamples(buffsize)

                RaiseEvent SamplesAvailable(Me, ComplexSamples, buffsize, RadioNr)
            End SyncLock
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Each 4-byte group holds two Int16 values in machine byte order, imaginary first and then
    ''' real. For example, bytes 00 40 00 C0 give i = 16384 and r = -16384, which scale to about
    ''' Complex(-0.50002, 0.50002).
    ''' </summary>
    Friend Sub ConvertSamples(ByVal buffsize As Integer)

        Dim r As Integer
        Dim i As Integer
        Dim count As Integer = 0
        Dim scale As Double = 1 / 32767

        For q = 0 To (4 * buffsize - 1) Step 4
            i = BitConverter.ToInt16(Samples, q)
            r = BitConverter.ToInt16(Samples, q + 2)
            ComplexSamples(count) = New Complex(r * scale, i * scale)
            count += 1
        Next

    End Sub

    Friend Function WriteCommand(ByVal aCommand() As Byte) As FT_STATUS
        Dim pipeIn As Byte = &H2
        Dim commandLen As Integer = aCommand.Count
        Dim bytesWritten As UInt32
        Dim ol As NativeOverlapped
        ' FT_IO_PENDING counts as success once WaitAsync finishes, but that status is still what
        ' gets returned.
        Dim ftStatus As FT_STATUS = anFTDI.WritePipeAsync(pipeIn, aCommand, commandLen, bytesWritten, ol)
        If (ftStatus <> FT_STATUS.FT_OK) Then
            If ftStatus = FT_STATUS.FT_IO_PENDING Then
                anFTDI.WaitAsync(ol, bytesWritten, True)
            Else
                ' Any other failure aborts the pipe and closes both radio numbers, so the device
                ' handle is released.
                anFTDI.AbortPipe(pipeIn)
                ShowMessage("FTDI SDR interface: WriteCommand failed: " & BitConverter.ToString(aCommand))
                Close(1)
                Close(2)
            End If
        End If
        Return ftStatus
    End Function

    ''' <summary>
    ''' The radio number goes in the seventh byte. ReadBuffer passes the active radio, and Close
    ''' passes 0.
    ''' </summary>
    Friend Sub StartStopIQ(aRadioNr As Integer)
        Dim aCommand() As Byte = {&HFE, &HFE, &H98, &HE0, &H1A, &HB, aRadioNr, &HFD, &HFF}
        WriteCommand(aCommand)
    End Sub

End Class
End Namespace
