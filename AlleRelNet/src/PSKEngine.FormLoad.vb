' Configures the MMVARI engine when this form loads, for interface 1 or 2 as held in
' MyInterfaceNr, which InitHostForm sets. Per-interface settings decide which COM port and which
' line, RTS or DTR, keys PTT, and whether an FSK port name replaces that port. Those values and
' the current AFC and NET button states are then written into the MMVARI object. The window layout
' is restored next, and multi-channel receive may start. GetViewIndex turns the current view type
' into an index.
Imports NorveNix

Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs in two Try blocks. The first has only a Finally, so an exception in engine setup leaves
    ''' the handler after ResetFPCR and skips the layout and multi-RX block. The second reports
    ''' errors through HandleError.
    ''' </summary>
    Private Sub PSKEngine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim hWnd As Int32
        ' bMask is never changed, so the top-most test further down reduces to MMVARIOnTop being
        ' True.
        Dim bMask As Boolean = True

        Localization.SetLocalStrings(Me, False)

        Try

            LOADING = True

            ' Set True only as the last step of the second Try block, so it stays False if any
            ' earlier step throws.
            IsFormLoaded = False

            AppStyler = AppStyles

            g_dwHandle = MMVARI.dwHandle

            MMVARI.wFFTType = 1

            Text = "PSK Engine"
            setHW()

            ' Keys include the interface number, so interface 2 reads "MMVARI2Type" with "AFSK" as
            ' default. The default port type "Select" matches none of the FSK cases below, so no
            ' FSK port name is chosen.
            FSKPortType = GetCYRETECSetting("MMVARIFSKPortType" & MyInterfaceNr, "Select")
            MMVARIType = GetCYRETECSetting("MMVARI" & MyInterfaceNr & "Type", "AFSK")
            Dim TmpPort As CYRETECPort
            ' The FSK selection further down tests these per-interface copies, not MMVARIType.
            Select Case MyInterfaceNr
                Case 1
                    MMVARI1Type = MMVARIType
                Case 2
                    MMVARI2Type = MMVARIType
            End Select


            Initialize()

            Cursor = Cursors.Arrow

            Select Case MyInterfaceNr
                Case 1
                    PSKEngine1.Name = "PSKEngine1"
                    DigitalLoggerIf.DIO_InterfaceVariable(1)
                    ' TinyFSK and Winkey interfaces skip the COM port lookup and get PortStr
                    ' "NONE" with no PTT line.
                    If DigitalInterface1.InterfaceType <> "TinyFSK" AndAlso DigitalInterface1.InterfaceType <> "Winkey" Then
                        TmpPort = CYRETECPorts.DigitalPortForDigitalInterface(1)

                        ' TypeName gives "Nothing" for a null reference, so a failed lookup leaves
                        ' any earlier DigitalPort in place.
                        If TypeName(TmpPort) <> ("Nothing") Then
                            DigitalPort = TmpPort
                        End If

                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> ("Nothing") Then
                            PSKPort = DigitalPort.ComPortNum.ToString
                            ' Setting keys are zero-based, so COM3 reads "RTSFunction2". RTS is
                            ' checked first and wins when both lines are set to PTT. SignalLine 1
                            ' means RTS, 2 means DTR and 0 means none.
                            PrtFunct = GetCYRETECSetting("RTSFunction" & Trim(Str(PSKPort - 1)), "Handshake")
                            If PrtFunct = "PTT" Then
                                SignalLine = 1
                            Else
                                PrtFunct = GetCYRETECSetting("DTRFunction" & Trim(Str(PSKPort - 1)), "Handshake")
                                If PrtFunct = "PTT" Then
                                    SignalLine = 2
                                Else
                                    SignalLine = 0
                                End If
                            End If
                            ' Str puts a leading space before a positive number, so Trim is
                            ' needed: port 3 gives "COM3".
                            PortStr = "COM" & Trim(Str(PSKPort))
                        Else
                            PortStr = "NONE"
                            PSKPort = 0
                            SignalLine = 0
                        End If

                        If IsNotObject(DigitalPort) = False Then
                            ' With TNC control on, PTT through this port is dropped: PortStr
                            ' becomes "NONE" and the port is closed.
                            If TNCControl = True Then
                                PortStr = "NONE"
                                PSKPort = 0
                                SignalLine = 0
                                If DigitalPort IsNot Nothing Then
                                    DigitalPort.ClosePort()
                                End If
                            End If
                        End If
                        ' A port whose number is still assigned is closed before PortStr reaches
                        ' MMVARI.strPTTPort further down.
                        If PSKPort > 0 Then
                            If DigitalPort IsNot Nothing Then
                                DigitalPort.ClosePort()
                            End If
                        End If
                    Else
                        PortStr = "NONE"
                        PSKPort = 0
                        SignalLine = 0
                    End If
                ' Mirrors interface 1, using DigitalInterface2 and DigitalPort2.
                Case 2
                    PSKEngine2.Name = "PSKEngine2"
                    DigitalLoggerIf.DIO_InterfaceVariable(2)
                    If DigitalInterface2.InterfaceType <> "TinyFSK" AndAlso DigitalInterface2.InterfaceType <> "Winkey" Then
                        TmpPort = CYRETECPorts.DigitalPortForDigitalInterface(2)
                        If TypeName(TmpPort) <> ("Nothing") Then
                            DigitalPort2 = TmpPort
                        End If

                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) <> ("Nothing") Then
                            PSKPort = DigitalPort2.ComPortNum.ToString
                            PrtFunct = GetCYRETECSetting("RTSFunction" & Trim(Str(PSKPort - 1)), "Handshake")
                            If PrtFunct = "PTT" Then
                                SignalLine = 1
                            Else
                                PrtFunct = GetCYRETECSetting("DTRFunction" & Trim(Str(PSKPort - 1)), "Handshake")
                                If PrtFunct = "PTT" Then
                                    SignalLine = 2
                                Else
                                    SignalLine = 0
                                End If
                            End If
                            PortStr = "COM" & Trim(Str(PSKPort))
                        Else
                            PortStr = "NONE"
                            PSKPort = 0
                            SignalLine = 0
                        End If

                        If DigitalPort2 IsNot Nothing AndAlso TNCControl = True Then
                            PortStr = "NONE"
                            PSKPort = 0
                            SignalLine = 0
                            If DigitalPort2 IsNot Nothing Then
                                DigitalPort2.ClosePort()
                            End If
                        End If
                        If PSKPort > 0 Then
                            If DigitalPort2 IsNot Nothing Then
                                DigitalPort2.ClosePort()
                            End If
                        End If
                    Else
                        PortStr = "NONE"
                        PSKPort = 0
                        SignalLine = 0
                    End If

            End Select
            AppStyler_ColorsChanged()

            ' Cleared first, so it ends True only when one of the FSK branches below matches.
            MMVARI.bCOMFSK = False

            Select Case MyInterfaceNr
                Case 1
                    ' An FSK branch overrides the COM port name found above. For example,
                    ' interface 1 with port type "EXTFSK64" gives PortStr "EXTFSK164". Any other
                    ' port type leaves the COM name in place.
                    If MMVARI1Type = "FSK" AndAlso FSKPortType = "EXTFSK" Then
                        PortStr = "EXTFSK1"
                        If MMVARI1Type = "FSK" Then MMVARI.bCOMFSK = True
                        SetFSKSettings()
                    ElseIf MMVARI1Type = "FSK" AndAlso FSKPortType = "EXTFSK64" Then
                        PortStr = "EXTFSK164"
                        If MMVARI1Type = "FSK" Then MMVARI.bCOMFSK = True
                        SetFSKSettings()
                    ElseIf MMVARI1Type = "FSK" AndAlso FSKPortType = "FSK8250" Then
                        PortStr = "MMVARIFSK1"
                        If MMVARI1Type = "FSK" Then MMVARI.bCOMFSK = True
                        SetFSKSettings()
                    ElseIf MMVARI1Type = "FSK" AndAlso FSKPortType = "TinyFSK" Then
                        PortStr = "TinyFSK1"
                        If MMVARI1Type = "FSK" Then MMVARI.bCOMFSK = True
                        SetFSKSettings()
                    End If
                Case 2
                    If MMVARI2Type = "FSK" AndAlso FSKPortType = "EXTFSK" Then
                        PortStr = "EXTFSK2"
                        If MMVARI2Type = "FSK" Then MMVARI.bCOMFSK = True
                        SetFSKSettings()
                    ElseIf MMVARI2Type = "FSK" AndAlso FSKPortType = "EXTFSK64" Then
                        PortStr = "EXTFSK264"
                        If MMVARI2Type = "FSK" Then MMVARI.bCOMFSK = True
                        SetFSKSettings()
                    ElseIf MMVARI2Type = "FSK" AndAlso FSKPortType = "FSK8250" Then
                        PortStr = "MMVARIFSK2"
                        If MMVARI2Type = "FSK" Then MMVARI.bCOMFSK = True
                        SetFSKSettings()
                    ElseIf MMVARI2Type = "FSK" AndAlso FSKPortType = "TinyFSK" Then
                        PortStr = "TinyFSK2"
                        If MMVARI2Type = "FSK" Then MMVARI.bCOMFSK = True
                        SetFSKSettings()
                    End If
            End Select

            ' Defaults to True when the setting is absent.
            MMVARIOnTop = CBool(GetCYRETECSetting("MMVARI On Top", True))
            Select Case MMVARIOnTop
                Case True
                    If MMVARIOnTop = bMask Then Me.TopMost = True
                Case False
                    Me.TopMost = False
            End Select

            MMVARI.strPTTPort = PortStr

            ' SignalLine 0 writes neither element, so bPTTLines keeps whatever values it already
            ' had.
            Select Case SignalLine
                Case 1
                    MMVARI.bPTTLines(0) = 1
                    MMVARI.bPTTLines(1) = 0
                Case 2
                    MMVARI.bPTTLines(0) = 0
                    MMVARI.bPTTLines(1) = 1
            End Select

            ' Button states are copied at load time. AFCStatus mirrors only the first AFC button.
            MMVARI.bNET = BtnNET.CtlState

            MMVARI.bAFC(0) = CShort(BtnAFC0.CtlState)
            AFCStatus = BtnAFC0.CtlState
            MMVARI.bAFC(1) = CShort(BtnAFC1.CtlState)
            MMVARI.bAFC(2) = CShort(BtnAFC2.CtlState)
            MMVARI.bAFC(3) = CShort(BtnAFC3.CtlState)

            Timer1.Enabled = False

            LOADING = False

            MMVARI.bActive = True

        Finally
            ' Runs whether or not engine setup threw, after the MMVARI calls above.
            SharedLib.ResetFPCR()


        End Try

        Try
            UseMultiRX = False
            RestoreFormSize(Me, "", "")
            RestoreFormPosition(Me, "", "")
            RestoreFormWindowState(Me, "", "")

            SetupPSKChannels()


            Visible = True
            Timer2.Enabled = True

            ' Multi-channel receive starts only when the setting is on and DigitalMMTYIo reports
            ' exactly one channel.
            If CBool(GetCYRETECSetting("PSKUseMultiRX", False)) AndAlso DigitalMMTYIo.NumberChannels = 1 Then
                MMVARI.wAFCWidth = 200
                Select Case MyInterfaceNr
                    Case 1

                        ' Pumps messages and loops until a window whose title contains "MMVARI-1
                        ' Mode" exists. There is no timeout, so Load does not return until that
                        ' window appears. hWnd starts at 0, so the loop always calls the search at
                        ' least once.
                        Do Until (hWnd <> 0)
                            hWnd = FindWindowContaining("MMVARI-1 Mode", False)
                            Application.DoEvents()
                        Loop
                    Case 2
                        Do Until (hWnd <> 0)
                            hWnd = FindWindowContaining("MMVARI-2 Mode", False)
                            Application.DoEvents()
                        Loop
                End Select

                ' Defaults to 10 channels. A non-numeric value gives 0, and the loop below then
                ' sets no carriers.
                TotalMultiRxChannels = CInt(Val(GetCYRETECSetting("PSKMultiRXNumofChannels", 10)))
                For intX As Int32 = 1 To TotalMultiRxChannels
                    ' Channels 1 through the count each get carrier value 250.
                    MMVARI.wRxCarrier(CShort(intX)) = 250
                Next
                ' Waits one second, then opens multi-channel receive through the same handler the
                ' menu item uses.
                sSleep(1000)
                mnuMultiChanRX_Click(Me, New System.EventArgs)
            Else
                UseMultiRX = False
            End If

            SetFocusMain(True)

            IsFormLoaded = True

        Catch ex As System.Runtime.InteropServices.SEHException
            ' &H80004005 is E_FAIL. SEH errors with any other code are passed to HandleError
            ' without a message.
            If ex.ErrorCode = &H80004005 Then
                ' Style 0 + 16 shows an OK button with the critical icon. HandleError still runs
                ' for this error after the box closes.
                MsgBox("This error is caused by Windows blocking connection to the MMVARI .dll file. " &
                  "The simpleist fix for this is to run CYRETEC Logger using the Run as Administrator setting. " &
                  "Right click on the AlleRel.net.exe file and select Properties. " &
                  "Next Click on the Compatibility tab. In the middle of that tab there is a checkbox that says Run as Administrator. " &
                  "Place a checkmark in that box and then save.", 0 + 16)
            End If
            HandleError(ex, "", "", "")
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Public Function GetViewIndex() As Integer
        Try
            ' A wType of 0 or 1, or any negative value, is returned unchanged. Otherwise the
            ' result is wCollectType plus one, so wType 3 with wCollectType 1 gives 2.
            If XMMVView.wType < 2 Then GetViewIndex = XMMVView.wType Else GetViewIndex = MMVARI.wCollectType + 1
        Catch ex As Exception
            HandleError(ex, "", "", "")
            ' Returns whatever value was assigned before the error, or 0 if none was.
            Return GetViewIndex
        End Try
    End Function


    ''' <summary>
    ''' Stores the host form, the parent number (0 when omitted) and the interface number. The Load
    ''' handler branches on that interface number. RadioNr gets the same value as MyInterfaceNr.
    ''' </summary>
    Public Sub InitHostForm(ByVal theHostForm As Object, ByVal Interfacenr As Short, Optional ByVal Parent As Short = 0)
        Try
            Hostform = theHostForm
            ParentNr = Parent
            MyInterfaceNr = Interfacenr
            RadioNr = Interfacenr
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub



End Class
End Namespace
