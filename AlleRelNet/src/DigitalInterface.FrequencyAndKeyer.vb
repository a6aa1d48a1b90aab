' Retunes the radio when a digital mode's audio alignment tone is set, and handles the keyer and
' FSK-device menus on this form. SetaDigitalFrequency reads the alignment tone from settings, or
' hands the frequency to a PSK engine. It then shifts the dial frequency by that tone, with a sign
' chosen by the radio mode. It records the result as the spot frequency on the main window
' (interface 1) or the SO2R window (interface 2) before calling MyRadio.SetFrequency. Each menu
' Click handler turns the clicked item's Tag into an index and passes it to a Set method. That
' method updates a CW-port flag or writes a command to the serial port, keeps the paired menu
' checkmarks exclusive, and saves the choice under a key ending in MyInterfacenr.
Option Explicit On
Imports System.IO.Ports
Imports System.Threading
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paired On/Off menu items whose Checked states the SetWinkey methods below keep opposite to
    ''' each other.
    ''' </summary>
    Friend WithEvents mnuWinkeyDiddleOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWinkeyUOSOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWinkeyUOSOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWinkeyAutoCRLFOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWinkeyAutoCRLFOff As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Works out the dial frequency from the alignment tone AF. The tone is scaled by 1/1000 before
    ''' it is added or subtracted. For example, 14080 with a 2125 tone becomes 14082.125 or
    ''' 14077.875.
    ''' </summary>
    Public Sub SetaDigitalFrequency(TheFrequency As Double)
        Dim Freq As Double
        ' AF stays 0 for MMVARI, and for MMTTY outside DigitalMode 1. The later MMTTY offsets then
        ' add nothing, and the Fldigi paths subtract only the status-derived term.
        Dim AF As Integer
        Dim spottingWasOn As Boolean = False

        Try
            ' Local spotting of all calls is switched off while the radio is retuned. spottingWasOn
            ' records whether it was on, so only a flag this method cleared gets turned back on.
            If IsSpotAllCallsLocally = True Then
                IsSpotAllCallsLocally = False
                spottingWasOn = True
            End If

            Dim BFO As Double
            Dim NewFreq As Double

            ' DigitalMode 1 reads the RTTY-named alignment keys, and every other mode reads
            ' Fldigi's "Other" key. The numbers passed to GetCYRETECSetting are the defaults used
            ' when no value is stored.
            Select Case DigitalMMTYIo.DigitalMode
                Case 1
                    Select Case InterfaceType
                        Case "MMTTY"
                            ' Val parses the stored text, and CInt rounds it to a whole number. A
                            ' missing or non-numeric value gives the default or 0, and does not
                            ' throw.
                            AF = CInt(Val(GetCYRETECSetting("DigitalMMTTYAlignFreq", 2125)))
                        Case "Fldigi"
                            AF = CInt(Val(GetCYRETECSetting("DigitalFLDIGIAlignFreqRTTY", 1500)))
                        Case "MMVARI"
                            ' MMVARI takes no tone from settings. The requested frequency goes
                            ' straight to the PSK engine for this interface number, and nothing is
                            ' done when that engine is Nothing.
                            Select Case MyInterfacenr
                                Case 1
                                    If DigitalMMTYIo.PSKEngine1 IsNot Nothing Then
                                        DigitalMMTYIo.PSKEngine1.SetaDigitalFrequency(TheFrequency)
                                        Exit Select
                                    End If
                                Case 2
                                    If DigitalMMTYIo.PSKEngine2 IsNot Nothing Then
                                        DigitalMMTYIo.PSKEngine2.SetaDigitalFrequency(TheFrequency)
                                        Exit Select
                                    End If
                            End Select
                    End Select
                Case Else
                    Select Case InterfaceType
                        Case "Fldigi"
                            AF = CInt(Val(GetCYRETECSetting("DigitalFLDIGIAlignFreqOther", 1500)))
                        Case "MMVARI"
                            Select Case MyInterfacenr
                                Case 1
                                    If DigitalMMTYIo.PSKEngine1 IsNot Nothing Then
                                        DigitalMMTYIo.PSKEngine1.SetaDigitalFrequency(TheFrequency)
                                    End If
                                Case 2
                                    If DigitalMMTYIo.PSKEngine2 IsNot Nothing Then
                                        DigitalMMTYIo.PSKEngine2.SetaDigitalFrequency(TheFrequency)
                                    End If
                            End Select
                    End Select
            End Select
            ' Freq is the baseline. The Fldigi branches subtract from it, and MMTTY keeps it
            ' unchanged on calls after the first one under AutoTXOffset.
            Freq = TheFrequency

            ' The radio mode of this interface picks the branch. For MMTTY the first group adds
            ' the tone and the second group subtracts it. For Fldigi both groups use the same
            ' subtraction.
            Select Case ModeClass.RadioMode(MyInterfacenr)
                Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                    BFO = AF
                    Select Case InterfaceType
                        Case "MMTTY"
                            ' The tone is posted to MMTTY before the radio is retuned, so both
                            ' follow the same AF value.
                            XMMR.PostMmttyMessage(9, AF) 'mmtty audio frequency
                            Select Case MyInterfacenr
                                Case 1

                                    ' With AutoTXOffset on, the tone is applied only while
                                    ' OpeningDI1 is True, and the flag is then cleared. For
                                    ' example, 14080 with AF 2125 tunes to 14082.125 the first
                                    ' time and to 14080 on later calls. With AutoTXOffset off,
                                    ' every call adds the tone.
                                    If DigitalMMTYIo.AutoTXOffset Then
                                        If DigitalMMTYIo.OpeningDI1 = True Then
                                            Freq = TheFrequency + AF / 1000
                                            DigitalMMTYIo.OpeningDI1 = False
                                        Else
                                            Freq = TheFrequency
                                        End If
                                    Else
                                        Freq = TheFrequency + (AF / 1000)
                                    End If

                                    ' The spot frequency is stored on the main entry window for
                                    ' interface 1, matching the frequency the radio is given.
                                    AlleRelCommon.MainEntryWindow.SpotLocalCallFreq = Freq
                                Case 2
                                    If DigitalMMTYIo.AutoTXOffset Then
                                        ' Same one-shot rule as interface 1, using OpeningDI2. The
                                        ' result is stored on the SO2R window.
                                        If DigitalMMTYIo.OpeningDI2 = True Then
                                            Freq = TheFrequency + AF / 1000
                                            DigitalMMTYIo.OpeningDI2 = False
                                        Else
                                            Freq = TheFrequency
                                        End If
                                    Else
                                        Freq = TheFrequency + (AF / 1000)
                                    End If
                                    AlleRelCommon.SO2RWindow.SpotLocalCallFreq = Freq
                            End Select
                            MyRadio.SetFrequency(Freq, True, False, False, True)
                        Case "Fldigi"
                            If Not Fldigi1 Is Nothing Then
                                ' In DigitalMode 1 the offset is BFO minus half the number that
                                ' Val reads from the seventh character of sGetStatus1 onward. For
                                ' example, AF 1500 and a read value of 170 give 1500 - 85 = 1415,
                                ' so 14080 becomes 14078.585.
                                If DigitalMMTYIo.DigitalMode = 1 Then
                                    Fldigi1.iSetModemCarrier(AF)
                                    ' Mid returns the status text from its seventh character, and
                                    ' Val reads any leading number there. If there are no digits
                                    ' the value is 0, and the shift is the full BFO.
                                    NewFreq = Freq - ((BFO - (Val(Mid(Fldigi1.sGetStatus1(), 7)) / 2)) / 1000)
                                    Select Case MyInterfacenr

                                        Case 1
                                            AlleRelCommon.MainEntryWindow.SpotLocalCallFreq = NewFreq
                                        Case 2
                                            AlleRelCommon.SO2RWindow.SpotLocalCallFreq = NewFreq
                                    End Select
                                    ' DigiOffset is set to 0 before every Fldigi retune. The MMTTY
                                    ' paths never change it.
                                    MyRadio.DigiOffset = 0
                                    MyRadio.SetFrequency(NewFreq, True, False, False, True)
                                Else
                                    Fldigi1.iSetModemCarrier(AF)
                                    ' Outside DigitalMode 1 only the tone is subtracted. For
                                    ' example, 14080 with AF 1500 gives 14078.5.
                                    NewFreq = Freq - ((BFO) / 1000)
                                    Select Case MyInterfacenr

                                        Case 1
                                            AlleRelCommon.MainEntryWindow.SpotLocalCallFreq = NewFreq
                                        Case 2
                                            AlleRelCommon.SO2RWindow.SpotLocalCallFreq = NewFreq
                                    End Select
                                    MyRadio.DigiOffset = 0
                                    MyRadio.SetFrequency(NewFreq, True, False, False, True)
                                End If
                            End If
                    End Select
                ' Mirror of the group above. MMTTY subtracts the tone here, and the Fldigi
                ' formulas are identical to those in the first group.
                Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                    BFO = AF
                    Select Case InterfaceType
                        Case "MMTTY"
                            XMMR.PostMmttyMessage(9, AF) 'mmtty audio frequency
                            Select Case MyInterfacenr
                                Case 1
                                    If DigitalMMTYIo.AutoTXOffset Then
                                        If DigitalMMTYIo.OpeningDI1 = True Then
                                            ' First call after opening with AutoTXOffset on: 14080
                                            ' with AF 2125 gives 14077.875. After that the flag is
                                            ' cleared and the frequency passes unchanged.
                                            Freq = TheFrequency - AF / 1000
                                            DigitalMMTYIo.OpeningDI1 = False
                                        Else
                                            Freq = TheFrequency
                                        End If
                                    Else
                                        Freq = TheFrequency - (AF / 1000)
                                    End If
                                    AlleRelCommon.MainEntryWindow.SpotLocalCallFreq = Freq
                                Case 2
                                    If DigitalMMTYIo.AutoTXOffset Then
                                        If DigitalMMTYIo.OpeningDI2 = True Then
                                            Freq = TheFrequency - AF / 1000
                                            DigitalMMTYIo.OpeningDI2 = False
                                        Else
                                            Freq = TheFrequency
                                        End If
                                    Else
                                        Freq = TheFrequency - (AF / 1000)
                                    End If
                                    AlleRelCommon.SO2RWindow.SpotLocalCallFreq = Freq
                            End Select
                            MyRadio.SetFrequency(Freq, True, False, False, True)
                        Case "Fldigi"
                            If Not Fldigi1 Is Nothing Then
                                If DigitalMMTYIo.DigitalMode = 1 Then
                                    Fldigi1.iSetModemCarrier(AF)
                                    NewFreq = Freq - ((BFO - (Val(Mid(Fldigi1.sGetStatus1(), 7)) / 2)) / 1000)
                                    Select Case MyInterfacenr
                                        Case 1
                                            AlleRelCommon.MainEntryWindow.SpotLocalCallFreq = NewFreq
                                        Case 2
                                            AlleRelCommon.SO2RWindow.SpotLocalCallFreq = NewFreq
                                    End Select
                                    MyRadio.DigiOffset = 0
                                    MyRadio.SetFrequency(NewFreq, True, False, False, True)
                                Else
                                    Fldigi1.iSetModemCarrier(AF)
                                    NewFreq = Freq - ((BFO) / 1000)
                                    Select Case MyInterfacenr
                                        Case 1
                                            AlleRelCommon.MainEntryWindow.SpotLocalCallFreq = NewFreq
                                        Case 2
                                            AlleRelCommon.SO2RWindow.SpotLocalCallFreq = NewFreq
                                    End Select
                                    MyRadio.DigiOffset = 0
                                    MyRadio.SetFrequency(NewFreq, True, False, False, True)
                                End If
                            End If
                    End Select
            End Select
            ' Turns local spotting back on only if this call turned it off.
            If spottingWasOn = True Then
                IsSpotAllCallsLocally = True
            End If
        Catch ex As Exception
            ' Spotting is restored before the error is handled, so a failed retune does not leave
            ' local spotting switched off.
            If spottingWasOn = True Then
                IsSpotAllCallsLocally = True
            End If
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Empties the first receive box, enables Timer2 and returns focus through SetFocusMain(True).
    ''' </summary>
    Private Sub mnuClearCommandWindow_Click(sender As Object, e As EventArgs) Handles mnuClearCommandWindow.Click
        Try
            rtfRX(0).Text = ""
            Timer2.Enabled = True
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only for the TinyFSK, nanoIO and Mortty2R interfaces. Each of them is sent "~~" on the
    ''' serial port for this interface number. Any other interface returns without moving focus to
    ''' rtfTX.
    ''' </summary>
    Private Sub mnuConfigMenu_Click(sender As Object, e As EventArgs) Handles mnuConfigMenu.Click
        Dim s As String = ""

        Try
            If InterfaceType = "TinyFSK" Or InterfaceType = "nanoIO" Or InterfaceType = "Mortty2R" Then
                s = "~~"
                Select Case MyInterfacenr
                    Case 1

                        If Not DigitalMMTYIo.DigitalPort Is Nothing Then
                            ' MorttyChangeSent is cleared here, while SetFSKBaudRate sets it to
                            ' True before sending its command.
                            DigitalMMTYIo.MorttyChangeSent = False
                            RTTYIsSending = True
                            DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = s.ToString
                        End If
                    Case 2
                        ' In this pairing, interface 2 sends "~?" through DigitalPort, the first
                        ' interface's port, rather than DigitalPort2. RTTYIsSending is not set on
                        ' this path.
                        If DigitalMMTYIo.sType(1) = "Mortty2R" And DigitalMMTYIo.sType(2) = "TinyFSK" Then
                            DigitalMMTYIo.MorttyChangeSent = False
                            s = "~?"
                            DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = s.ToString
                        Else
                            If Not DigitalMMTYIo.DigitalPort2 Is Nothing Then
                                DigitalMMTYIo.MorttyChangeSent = False
                                RTTYIsSending = True
                                DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = s.ToString
                            End If
                        End If
                End Select
            Else
                Exit Sub
            End If
            rtfTX.Focus()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the Diddle On item. The item's Tag holds the index. A sender that is not a menu
    ''' item, or a Tag of Nothing, leaves index at 0, which means On. A non-numeric Tag throws in
    ''' CInt, and the error goes to HandleError.
    ''' </summary>
    Private Sub mnuWinkeyDiddle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWinkeyDiddleOn.Click
        Dim index As Integer

        Try
            If TypeOf sender Is System.Windows.Forms.ToolStripMenuItem Then
                index = CInt(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Tag)
            End If

            SetWinkeyDiddle(CShort(index))

        Catch ex As System.Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 enables the flag and index 1 disables it. Any other index changes nothing and saves
    ''' nothing. The key gets the interface number appended, for example "WinkeyDiddle2", so each
    ''' interface keeps its own setting.
    ''' </summary>
    Public Sub SetWinkeyDiddle(ByVal index As Short)
        Try
            Select Case index
                Case 0 'On
                    CW.CWPort.IsWinkeyDiddleEnabled = True
                    mnuWinkeyDiddleOn.Checked = True
                    mnuWinkeyDiddleOff.Checked = False
                    SaveCYRETECSetting("WinkeyDiddle" & (MyInterfacenr), index)
                Case 1 'Off
                    CW.CWPort.IsWinkeyDiddleEnabled = False
                    mnuWinkeyDiddleOn.Checked = False
                    mnuWinkeyDiddleOff.Checked = True
                    SaveCYRETECSetting("WinkeyDiddle" & (MyInterfacenr), index)
            End Select

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both UOS items share this handler, and each one's Tag decides On or Off.
    ''' </summary>
    Private Sub mnuWinkeyUOS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWinkeyUOSOn.Click, mnuWinkeyUOSOff.Click
        Dim index As Integer

        Try
            If TypeOf sender Is System.Windows.Forms.ToolStripMenuItem Then
                index = CInt(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Tag)
            End If

            SetWinkeyUOS(CShort(index))

        Catch ex As System.Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as SetWinkeyDiddle: 0 or 1 sets IsWinkeyUOSEnabled, both checkmarks and the
    ''' per-interface "WinkeyUOS" key. Other values are ignored.
    ''' </summary>
    Public Sub SetWinkeyUOS(ByVal index As Short)
        Try
            Select Case index
                Case 0 'On
                    CW.CWPort.IsWinkeyUOSEnabled = True
                    mnuWinkeyUOSOn.Checked = True
                    mnuWinkeyUOSOff.Checked = False
                    SaveCYRETECSetting("WinkeyUOS" & (MyInterfacenr), index)
                Case 1 'Off
                    CW.CWPort.IsWinkeyUOSEnabled = False
                    mnuWinkeyUOSOn.Checked = False
                    mnuWinkeyUOSOff.Checked = True
                    SaveCYRETECSetting("WinkeyUOS" & (MyInterfacenr), index)
            End Select

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both AutoCRLF items share this handler. The Tag index is passed to SetWinkeyAutoCR.
    ''' </summary>
    Private Sub mnuWinkeyAutoCRLF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWinkeyAutoCRLFOn.Click, mnuWinkeyAutoCRLFOff.Click
        Dim index As Integer

        Try
            If TypeOf sender Is System.Windows.Forms.ToolStripMenuItem Then
                index = CInt(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Tag)
            End If

            SetWinkeyAutoCR(CShort(index))

        Catch ex As System.Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The CW port property and the menu items are named AutoCRLF, but the saved key is
    ''' "WinkeyAutoCR" plus the interface number. Any reader of this setting must use that key.
    ''' </summary>
    Public Sub SetWinkeyAutoCR(ByVal index As Short)
        Try
            Select Case index
                Case 0 'On
                    CW.CWPort.IsWinkeyAutoCRLFEnabled = True
                    mnuWinkeyAutoCRLFOn.Checked = True
                    mnuWinkeyAutoCRLFOff.Checked = False
                    SaveCYRETECSetting("WinkeyAutoCR" & (MyInterfacenr), index)
                Case 1 'Off
                    CW.CWPort.IsWinkeyAutoCRLFEnabled = False
                    mnuWinkeyAutoCRLFOn.Checked = False
                    mnuWinkeyAutoCRLFOff.Checked = True
                    SaveCYRETECSetting("WinkeyAutoCR" & (MyInterfacenr), index)
            End Select

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tunes the radio to the stored frequency for a mode on the current band and clamps it to the
    ''' band edges. "PH" is treated as "SSB", and any mode starting with "PSK" becomes "PSK31"
    ''' before the lookup.
    ''' </summary>
    Public Sub SetLastDigitalFreq(ByVal Mode As String)
        Dim rigbmf As BandModeFrequency = Nothing
        Dim LastDigitalBmf As BandModeFrequency = Nothing
        Dim rig As RadioInterface
        Dim mde As String
        mde = Trim(Mode)
        If mde = "PH" Then mde = "SSB"
        If Strings.Left(mde, 3) = "PSK" Then mde = "PSK31"

        rig = MyRadio()

        ' The empty mode uses the contact mode of the focused window, and "DIG" looks up the RTTY
        ' entry. Any mode not listed leaves rigbmf as Nothing, so the radio is not retuned.
        If LastDigitalBmf Is Nothing Then
            Select Case mde
                Case ""
                    rigbmf = rig.FreqMgr.BandModeFrequencyFor(rig.Frequency, CStr(ModeClass.ContactMode(Station.FocusWindowNr)))
                Case "CW", "SSB"
                    rigbmf = rig.FreqMgr.BandModeFrequencyFor(rig.Frequency, mde)
                Case "RTTY", "PSK31"
                    rigbmf = rig.FreqMgr.BandModeFrequencyFor(rig.Frequency, mde)
                Case "DIG"
                    rigbmf = rig.FreqMgr.BandModeFrequencyFor(rig.Frequency, "RTTY")

            End Select
        Else
            rigbmf = LastDigitalBmf
        End If

        ' TypeName returns "Nothing" for a null reference, so this block runs only when the lookup
        ' found an entry.
        If TypeName(rigbmf) <> "Nothing" Then
            Dim toolow As Boolean = True
            ' The band limits come from the radio's current frequency. For example, if the band
            ' bottom is 14000 and the stored entry is 13990, the radio is tuned to 14000.
            toolow = rigbmf.Frequency < AlleRelCommon.BandBottom(rig.Frequency)

            If toolow = True Then
                rig.SetFrequency(AlleRelCommon.BandBottom(rig.Frequency), True, False, True, True)
            Else
                If rigbmf.Frequency > AlleRelCommon.BandTop(rig.Frequency) Then
                    rig.SetFrequency(AlleRelCommon.BandTop(rig.Frequency), True, False, True, True)
                Else
                    rig.SetFrequency(rigbmf.Frequency, True, False, True, True)
                End If
            End If

        End If
        ' Clears only the local reference. The radio object is untouched.
        rig = Nothing
    End Sub
    ''' <summary>
    ''' Packs two values as low + high * 65536. For example, low 5 and high 2 give 131077. Nothing
    ''' is masked, so a low value above 65535 spills into the high part.
    ''' </summary>
    Private Function MAKELONG(ByVal low As Long, ByVal high As Long) As Long
        MAKELONG = low + high * &H10000
    End Function
    ''' <summary>
    ''' All four baud-rate items share this handler. The current InterfaceType and the item's Tag
    ''' index decide what is sent.
    ''' </summary>
    Private Sub BaudRate_Click(sender As Object, e As EventArgs) Handles BaudRate0.Click, BaudRate1.Click, BaudRate2.Click, BaudRate3.Click
        Dim index As Integer

        Try
            If TypeOf sender Is System.Windows.Forms.ToolStripMenuItem Then
                index = CInt(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Tag)
            End If

            SetFSKBaudRate(InterfaceType, CShort(index))

        Catch ex As System.Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' For the serial FSK devices, index 0 to 2 sends "~4", "~5" or "~7" followed by a carriage
    ''' return. Any other index returns before saving. For Winkey, index 0 to 3 sets the CW port's
    ''' baud value. Other interfaces return without saving.
    ''' </summary>
    Public Sub SetFSKBaudRate(ByVal Intface As String, ByVal index As Short)
        Dim s As String = ""

        Try
            Select Case Intface
                Case "TinyFSK", "nanoIO", "Mortty2R"

                    Select Case index
                        Case 0                          '45.45
                            s = "~4" & Chr(&HD)
                            BaudRate0.Checked = True
                            BaudRate1.Checked = False
                            BaudRate2.Checked = False
                            BaudRate3.Checked = False
                        Case 1                         '50
                            s = "~5" & Chr(&HD)
                            BaudRate0.Checked = False
                            BaudRate1.Checked = True
                            BaudRate2.Checked = False
                            BaudRate3.Checked = False
                        Case 2                          '75
                            s = "~7" & Chr(&HD) 'mortty
                            BaudRate0.Checked = False
                            BaudRate1.Checked = False
                            BaudRate2.Checked = True
                            BaudRate3.Checked = False
                        Case Else
                            Exit Sub
                    End Select
                    ' The choice is saved before the port write, so it is kept even when the port
                    ' for this interface is Nothing.
                    SaveCYRETECSetting("TinyFSKBaudRate" & (MyInterfacenr), index)
                    Select Case MyInterfacenr
                        Case 1

                            If Not DigitalMMTYIo.DigitalPort Is Nothing Then
                                ' MorttyChangeSent and RTTYIsSending are both set before the
                                ' command goes out on the port.
                                DigitalMMTYIo.MorttyChangeSent = True
                                RTTYIsSending = True
                                DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = s.ToString
                            End If
                        Case 2
                            If Not DigitalMMTYIo.DigitalPort2 Is Nothing Then
                                DigitalMMTYIo.MorttyChangeSent = True
                                RTTYIsSending = True
                                DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = s.ToString
                            End If
                    End Select
                Case "Winkey"

                    Select Case index
                        Case 0 '45.45
                            ' Index 0 passes 45 as a whole number, while indexes 1 to 3 pass 50,
                            ' 75 and 100.
                            CW.CWPort.SetBaudRate = 45
                            BaudRate0.Checked = True
                            BaudRate1.Checked = False
                            BaudRate2.Checked = False
                            BaudRate3.Checked = False
                        Case 1 '50
                            CW.CWPort.SetBaudRate = 50
                            BaudRate0.Checked = False
                            BaudRate1.Checked = True
                            BaudRate2.Checked = False
                            BaudRate3.Checked = False
                        Case 2 '75
                            CW.CWPort.SetBaudRate = 75
                            BaudRate0.Checked = False
                            BaudRate1.Checked = False
                            BaudRate2.Checked = True
                            BaudRate3.Checked = False
                        Case 3 '100
                            CW.CWPort.SetBaudRate = 100
                            BaudRate0.Checked = False
                            BaudRate1.Checked = False
                            BaudRate2.Checked = False
                            BaudRate3.Checked = True
                    End Select
                Case Else
                    Exit Sub
            End Select
            ' Reached by both the serial-device path and the Winkey path. The serial path
            ' therefore also saves the index under "WinkeyFSKBaudRate". A Winkey index outside 0
            ' to 3 is saved even though nothing changed.
            SaveCYRETECSetting("WinkeyFSKBaudRate" & (MyInterfacenr), index)

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' All four polarity items share this handler. The Tag index and the current InterfaceType go
    ''' to SetFSKPolarity.
    ''' </summary>
    Private Sub FSKPolarity_Click(sender As Object, e As EventArgs) Handles FSKPolarityNormal.Click, FSKPolarityReversed.Click, FSKPolarityLow.Click, FSKPolarityHigh.Click
        Dim Index As Integer

        Try
            If TypeOf sender Is ToolStripMenuItem Then
                Index = CInt(DirectCast(sender, ToolStripMenuItem).Tag)
            End If

            SetFSKPolarity(InterfaceType, CShort(Index))

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
End Class
End Namespace
