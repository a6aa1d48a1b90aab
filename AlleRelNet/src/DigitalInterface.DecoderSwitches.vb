' These routines switch receive-decoder features for the interface this form serves, chosen by
' MyInterfacenr (1 or 2; other values do nothing). Net, AFC and tone reversal on MMTTY go through
' MMTTYSwitch with a value (8, 4 or &H100), a first argument of 0 in the On routines and 1 in the
' Off routines, and that interface's switch (MTYSwitch1 or Mtyswitch2). Fldigi gets AFC through
' Fldigi1 instead. UnloadFldigi shuts the Fldigi engine down in a set order and clears the state
' that marks it as loaded.
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Threading
Imports System.Data.SQLite
Imports System.Environment

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''If you need to add variables or code for a specifc interface, put them in here

    Public AFCStatus As Boolean

#Region "NetOnOff"

    Public Sub TurnMTYNetOn()
        Dim theData As Long

        'If my InterfaceType is FSK or I have an TinyFSK interface of some kind, don't try to remote key the radio
        'This prevents a ghost interface from appearing while MMTTY is loaded into the RX logger.

        Select Case MyInterfacenr
            Case 1
                If DigitalMMTYIo.MMTTY1Type = "FSK" Then Exit Sub
            Case 2
                If DigitalMMTYIo.MMTTY2Type = "FSK" Then Exit Sub
        End Select

        If mnuNetOnOffwithRun.Checked = True Then
            ' Net is switched only while mnuNetOnOffwithRun is checked. Both branches send the
            ' same value 8 and differ only in the switch they target.
            Select Case MyInterfacenr
                Case 1
                    theData = 8
                    MMTTYSwitch(0, DigitalMMTYIo.MTYSwitch1, theData)
                Case 2
                    theData = 8
                    MMTTYSwitch(0, DigitalMMTYIo.Mtyswitch2, theData)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' This mirrors TurnMTYNetOn with a first argument of 1, but it has no FSK check, so an FSK
    ''' interface still gets the Off call.
    ''' </summary>
    Public Sub TurnMTYNetOff()
        Dim theData As Long

        If mnuNetOnOffwithRun.Checked = True Then
            Select Case MyInterfacenr
                Case 1
                    theData = 8
                    MMTTYSwitch(1, DigitalMMTYIo.MTYSwitch1, theData)
                Case 2
                    theData = 8
                    MMTTYSwitch(1, DigitalMMTYIo.Mtyswitch2, theData)
            End Select
        End If
    End Sub

#End Region

#Region "AFCOnOFF"

    Public Sub TurnMTYAFCOn()
        Dim theData As Long

        Select Case MyInterfacenr
            Case 1
                ' Keyer-type interfaces (TinyFSK, Winkey, nanoIO, Mortty2R) use whichever receiver
                ' TinyFSKReciever names. That receiver then takes the same MMTTY or Fldigi path as
                ' a direct interface. Both interface numbers talk to the same Fldigi1 object.
                Select Case InterfaceType
                    Case "MMTTY"
                        theData = 4
                        MMTTYSwitch(0, DigitalMMTYIo.MTYSwitch1, theData)
                    Case "Fldigi"
                        If Fldigi1 IsNot Nothing Then
                            Fldigi1.bSetAFCStatus(True)
                        End If

                    Case "TinyFSK", "Winkey", "nanoIO", "Mortty2R"
                        Select Case TinyFSKReciever
                            Case "MMTTY"
                                theData = 4
                                MMTTYSwitch(0, DigitalMMTYIo.MTYSwitch1, theData)
                            Case "Fldigi"
                                If Fldigi1 IsNot Nothing Then
                                    Fldigi1.bSetAFCStatus(True)
                                End If

                        End Select

                End Select
            Case 2
                Select Case InterfaceType
                    Case "MMTTY"
                        theData = 4
                        MMTTYSwitch(0, DigitalMMTYIo.Mtyswitch2, theData)
                    Case "Fldigi"
                        If Fldigi1 IsNot Nothing Then
                            Fldigi1.bSetAFCStatus(True)
                        End If

                    Case "TinyFSK", "Winkey", "nanoIO", "Mortty2R"
                        Select Case TinyFSKReciever
                            Case "MMTTY"
                                theData = 4
                                MMTTYSwitch(0, DigitalMMTYIo.Mtyswitch2, theData)
                            Case "Fldigi"
                                If Fldigi1 IsNot Nothing Then
                                    Fldigi1.bSetAFCStatus(True)
                                End If
                        End Select
                End Select
        End Select
        ' This is set True even when no branch matched or Fldigi1 was Nothing, so it records that
        ' AFC was requested rather than confirmed.
        AFCStatus = True
    End Sub

#End Region

#Region "SWAP REVERSE"

    ''Reversing the toneset
    Public Sub TurnMTYRevOn()
        ' &H100 (256) is the reverse value. TurnMTYRevOff sends the same value with a first
        ' argument of 1.
        Dim theData As Long
        Select Case MyInterfacenr
            Case 1
                theData = &H100
                MMTTYSwitch(0, DigitalMMTYIo.MTYSwitch1, theData)
            Case 2
                theData = &H100
                MMTTYSwitch(0, DigitalMMTYIo.Mtyswitch2, theData)
        End Select
    End Sub

    Public Sub TurnMTYRevOff()
        Dim theData As Long
        Select Case MyInterfacenr
            Case 1
                theData = &H100
                MMTTYSwitch(1, DigitalMMTYIo.MTYSwitch1, theData)
            Case 2
                theData = &H100
                MMTTYSwitch(1, DigitalMMTYIo.Mtyswitch2, theData)
        End Select
    End Sub

#End Region

    Public Sub UnloadFldigi()
        If Fldigi1 IsNot Nothing Then
            FldigiHwnd = SharedCode.FindWindowContaining("Fldigi Engine " & MyInterfacenr, False)

            ' If no window titled like "Fldigi Engine 2" is found, only the timers stop. Fldigi1,
            ' FldigiLoaded and InterfaceType keep their values.
            If FldigiHwnd = 0 Then
                FldigiStatusTimer.Enabled = False
                FldigiRXTextTimer.Enabled = False
                Exit Sub
            End If

            ' The window information is saved while the engine window still exists, before the
            ' termination further down.
            SaveFldigiWindowInformation()

            FldigiStatusTimer.Enabled = False
            FldigiRXTextTimer.Enabled = False

            ' Rig control is released and the modem name is read before FldigiTerminate, since
            ' both calls go through Fldigi1. The setting key carries the interface number, for
            ' example "FldigiLastUsedMode1".
            Fldigi1.nReleaseRigControl()

            CommonWithPost.SaveCYRETECSetting("FldigiLastUsedMode" & MyInterfacenr, Fldigi1.sGetModemName)

            sSleep(500)

            FldigiHwnd = 0
            InterfaceType = ""
            Fldigi1.FldigiTerminate()
            ' Fldigi frees its XML-RPC port only when it has ended, a few seconds later (more than
            ' ten on a busy machine); a Fldigi started before that runs without XML-RPC.
            fldigiProcess?.WaitForExit(30000)
            ' The wait lasts at most 30000 ms and is skipped when fldigiProcess is Nothing. The
            ' flags below are cleared whether or not the process has ended by then.
            FldigiLoaded = False
            Fldigi1 = Nothing
        End If
    End Sub

End Class
End Namespace
