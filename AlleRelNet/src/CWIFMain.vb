' Runs the port-monitoring side of the program: it refuses to start if another CWIF copy is
' running, otherwise creates a UDP listener, builds one PortManager per detected serial port and
' per present parallel port, and starts a background thread running each manager's WaitLoop.
' PortMgr and Threadtask are parallel arrays shared by every routine here, with slot i of
' Threadtask running PortMgr(i).WaitLoop, and slots that get no manager stay Nothing so each loop
' skips them. Every manager gets the same listener plus a back-reference from its cwprt. A Reset
' event from the listener schedules a one-shot timer that closes all ports and rebuilds them from
' scratch, while Shutdown stops the listener before closing the ports.
Imports System.Math
Imports System.Runtime.ConstrainedExecution
Imports System.Threading
Imports AlleRel.Net

Namespace AlleRel.Net
Module CWIFMain

    Public CWIFUIForm As SerialPortMonitor
    Public Comm As PortManager
    Private aStr As String
    Public Const comEvReceive As Integer = 2
    Public Const comReadError As Integer = 8020
    ''' <summary>
    ''' Starts with two empty slots; SetUpPorts replaces it with one slot per serial port name, and
    ''' AddAPort and the parallel-port pass grow it with ReDim Preserve, each time together with
    ''' Threadtask.
    ''' </summary>
    Public PortMgr(1) As PortManager
    Public Threadtask(1) As Thread
    ''' <summary>
    ''' Set by CloseAll and cleared in this module only at the end of Reset, so it stays True while
    ''' ports are being rebuilt.
    ''' </summary>
    Public IsShuttingDown As Boolean = False

    Public WithEvents UDPListener As UDPClass

    Public Sub CWIFStart()
        Try
            ' A second copy calls Shutdown and returns without creating the listener or any port
            ' manager.
            If SharedCode.IsRunning("CWIF") Then
                MsgBox("CWIF is already running.  This copy will exit.", MsgBoxStyle.Exclamation, "Program is already running")
                Shutdown()
                Exit Sub
            End If
            CWIFStartup()
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try
    End Sub

    Private Sub CWIFStartup()

        Try
            ' The listener must exist before SetUpPorts because every PortManager is handed this
            ' instance through .udp; it is started only after all port threads are running.
            UDPListener = New UDPClass
            SetUpPorts()
            UDPListener.Start()
            ' ShutdownTimer was created unscheduled, and an infinite due time keeps it from ever
            ' firing Shutdown.
            ShutdownTimer.Change(System.Threading.Timeout.Infinite, 0)
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a monitor for one port unless a manager with the same ComOrLptPortNum already exists.
    ''' Example: with slots 0 to 2 in use, both arrays grow to 0 to 3 and the new manager and its
    ''' thread, named like COM7, go in slot 3.
    ''' </summary>
    Public Sub AddAPort(ByVal aPortNumber As Integer)
        Try
            Dim cnt As Integer
            Dim loopcntr As Integer

            cnt = UBound(PortMgr)
            For loopcntr = 0 To cnt
                If PortMgr(loopcntr) IsNot Nothing Then
                    If aPortNumber = PortMgr(loopcntr).ComOrLptPortNum Then
                        Exit Sub
                    End If
                End If
            Next
            cnt += 1
            ReDim Preserve PortMgr(cnt)
            ReDim Preserve Threadtask(cnt)

            PortMgr(cnt) = New PortManager
            With PortMgr(cnt)
                .udp = UDPListener
                .Initialize(aPortNumber)
                ' The manager's cwprt gets a reference back to its owning manager, set after
                ' Initialize has run.
                .cwprt.PortMgr = PortMgr(cnt)
            End With
            Threadtask(cnt) = New System.Threading.Thread(AddressOf PortMgr(cnt).WaitLoop)
            ' Background threads do not keep the process alive once the foreground threads end.
            Threadtask(cnt).IsBackground = True
            Threadtask(cnt).Name = "COM" & aPortNumber
            Threadtask(cnt).Start()

        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try
    End Sub

    Private Sub SetUpPorts()
        Try
            Dim cnt As Integer
            Dim LastComNumber As Integer
            Dim loopcntr As Integer
            Dim LptNumber As Integer
            Dim portnames() As String
            Dim portnumber As Integer

            ' Names are sorted as strings, so COM10 comes before COM2, and slot order follows this
            ' sort rather than the port number.
            portnames = SafeSerialPort.GetPortNames
            Array.Sort(portnames)
            cnt = UBound(portnames)
            ' Plain ReDim discards the earlier managers without closing them, which is why Reset
            ' calls CloseAll before calling this.
            ReDim PortMgr(cnt)
            ReDim Threadtask(cnt)

            For loopcntr = 0 To cnt
                portnumber = SharedCode.PortNumberFrom(portnames(loopcntr))
                ' A name with no usable number leaves its slot Nothing and starts no thread.
                If portnumber = 0 Then
                    Continue For
                End If
                PortMgr(loopcntr) = New PortManager
                With PortMgr(loopcntr)
                    .udp = UDPListener
                    .Initialize(portnumber)
                    .cwprt.PortMgr = PortMgr(loopcntr)
                End With
                Threadtask(loopcntr) = New System.Threading.Thread(AddressOf PortMgr(loopcntr).WaitLoop)
                Threadtask(loopcntr).IsBackground = True
                Threadtask(loopcntr).Name = portnames(loopcntr)
                Threadtask(loopcntr).Start()
                ' Index of the last slot that got a manager; parallel ports are placed after it.
                LastComNumber = loopcntr
            Next
            ' LPT1 to LPT3 use port numbers 101 to 103 and sit at index LastComNumber plus their
            ' number. Example: COM1 and COM3 fill slots 0 and 1, so LPT1 goes in slot 2 as 101,
            ' and LPT3, if LPT2 is absent, goes in slot 4 with slot 3 left Nothing.
            For LptNumber = 1 To 3
                If SharedCode.ParallelPortExists("LPT" & LptNumber) = False Then
                    Continue For
                End If
                ReDim Preserve PortMgr(LastComNumber + LptNumber)
                ReDim Preserve Threadtask(LastComNumber + LptNumber)
                PortMgr(LastComNumber + LptNumber) = New PortManager
                With PortMgr(LastComNumber + LptNumber)
                    .udp = UDPListener
                    .Initialize(100 + LptNumber)
                    .cwprt.PortMgr = PortMgr(LastComNumber + LptNumber)
                End With
                Threadtask(LastComNumber + LptNumber) = New System.Threading.Thread(AddressOf PortMgr(LastComNumber + LptNumber).WaitLoop)
                Threadtask(LastComNumber + LptNumber).IsBackground = True
                Threadtask(LastComNumber + LptNumber).Name = "LPT" & LptNumber
                Threadtask(LastComNumber + LptNumber).Start()

            Next
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try
    End Sub

    Private Sub CloseAll()
        Try
            IsShuttingDown = True
            For Each port As PortManager In PortMgr
                ' TypeName returns "Nothing" for an empty slot, which is how unused entries are
                ' skipped.
                If TypeName(port) = "Nothing" Then Continue For
                port.Shutdown()
            Next
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the serial port object of the first manager whose PortNum equals index, compared
    ''' late-bound since index is an Object; returns Nothing when no slot matches or an error is
    ''' handled.
    ''' </summary>
    Public Function CommPortFor(ByVal index As Object) As SafeSerialPort
        Try
            Dim loopcntr As Integer
            Dim cnt As Integer

            cnt = UBound(PortMgr)
            For loopcntr = 0 To cnt
                If TypeName(PortMgr(loopcntr)) = "Nothing" Then
                    Continue For
                End If
                If PortMgr(loopcntr).PortNum = index Then
                    Return PortMgr(loopcntr).cwprt.CommPort
                End If
            Next
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try
        Return Nothing
    End Function

    Public Sub Shutdown()
        Try
            ' The listener is stopped before the port managers are closed.
            If Not AlleRelCommon.IsNotObject(UDPListener) Then
                UDPListener.StopThread()
            End If

            CW.sSleep(100)
            CloseAll()
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Both timers are built with only a callback, so neither fires until Change gives it a due
    ''' time.
    ''' </summary>
    Public WithEvents ShutdownTimer As Threading.Timer = New Threading.Timer(Sub() Shutdown())
    Public WithEvents ResetTimer As Threading.Timer = New Threading.Timer(Sub() Reset())

    Private Sub UDPListener_Reset() Handles UDPListener.Reset
        ' A one-shot 1 ms timer runs Reset on a thread-pool thread, so the rebuild happens outside
        ' the listener's event handler.
        ResetTimer.Change(1, System.Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Closes every manager, rebuilds both arrays from the current port list, clears
    ''' IsShuttingDown, then reports slot 0's port number and open state to the listener.
    ''' </summary>
    Private Sub Reset()
        Try
            CloseAll()
            SetUpPorts()
            IsShuttingDown = False
            CW.sSleep(2000)
            UDPListener.PortOpenChgd(PortMgr(0).PortNum, PortMgr(0).IsOpen)
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try
    End Sub


    Public Function SerialPortExists(PortName As String) As Boolean
        Dim portnames() As String

        Try
            portnames = SafeSerialPort.GetPortNames
            For Each aPortname As String In portnames
                ' Compared against the names the system reports at call time; a handled error
                ' gives False.
                If aPortname = PortName Then
                    Return True
                End If
            Next
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try

        Return False

    End Function

End Module
End Namespace
