' Switches the current radio's digital-mode interface to the mode the caller names, such as when
' the user moves between screens. It first derives a sideband index for the MMVARI engine from the
' radio mode, then closes any open CW reader so its serial port is free. It then branches on
' RadioNr and on whether that radio's digital interface window already exists. With a window, it
' rebinds the digital port and has the window swap engines through PSKRTTYSwap. Without one, it
' stores the choice in settings and opens the window through its menu handler. Every path writes
' the chosen program and a mode number (1 for RTTY, 2 to 5 for PSK, 26 for JTTY) to settings and
' to DigitalMode or DigitalMode2.
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports AlleRel.AlleRelCommon
Imports MMTTYLibrary
Imports System.IO.Ports
Imports System.Data.Common
Imports Microsoft.VisualBasic.CompilerServices
Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "Callbacks"
#Region "Start Interfaces"

    ''' <summary>
    ''' Mode is expected to be "RTTY", "PSK31", "PSK63", "PSK125", "PSK250" or "JTTY", and it is
    ''' only read, though passed ByRef. Any other text leaves currentmode empty and matches no mode
    ''' branch, so the call only closes CW readers and may rebind the port. RadioNr chooses between
    ''' radio 1 and radio 2; any other value does nothing beyond the CW reader close.
    ''' </summary>
    Public Sub ReInitializeDigitalPortorLoad(ByRef Mode As String)

        ' Receives the port looked up for the interface. It is copied into DigitalPort or
        ' DigitalPort2 only when the lookup returned an object.
        Dim digiport2 As CYRETECPort
        ' Read once from the DigitalType1 setting, defaulting to "None". When it is "None", the
        ' no-window paths skip opening the interface window. The SO2V/SO2R branch of radio 2
        ' overwrites it with DigitalType2.
        Dim DigitalType As String
        ' Starts empty, so a Mode outside the listed cases matches neither sideband list below.
        Dim currentmode As String = ""
        ' Sideband index for the MMVARI mode selector: 6 for the upper-sideband group, 5 for the
        ' lower one. It stays at the Short default of 0 when the mode text is in neither group.
        Dim InStatePSKMode As Short
        ' Index 0 to 3 for PSK31 through PSK250. It serves both as the MMVARI speed selector index
        ' and, plus 2, as the stored digital mode number.
        Dim PSKSpeed As Short

        ' An exception anywhere ends the switch and goes to the handler. Settings saved before the
        ' failing step stay saved, so storage can hold part of a switch.
        Try

            'This entire block of code came from the "Start" Sub.  It is basically the same thing.  Just a few tweaks to handle switching 
            'between screens.  
            DigitalType = GetCYRETECSetting("DigitalType1", "None")

            'Added to workaround long-standing bug in MMTTY interface
            Select Case Mode
                ' For RTTY, the radio mode to apply comes from RTTYRadioMode for the current
                ' radio.
                Case "RTTY"
                    currentmode = AlleRelCommon.ModeClass.RTTYRadioMode(RadioNr)
                Case "PSK31", "PSK63", "PSK125", "PSK250", "JTTY"
                    currentmode = AlleRelCommon.ModeClass(RadioNr)
            End Select

            ' "No Change" means the radio keeps its mode, so the sideband comes from the radio's
            ' present mode. Example: MyRadio.Mode "LSB" gives 5, and the next Select matches
            ' nothing, so 5 stays.
            If currentmode = "No Change" Then
                Select Case MyRadio.Mode
                    Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                        InStatePSKMode = 6
                    Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                        InStatePSKMode = 5
                End Select
            End If

            ' A concrete mode sets the index directly: "RTTY-R" gives 6, "AFSK" gives 5. The
            ' reversed RTTY, AFSK and CW variants group with USB, while PSK-R groups with LSB.
            Select Case currentmode
                Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                    InStatePSKMode = 6
                Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                    InStatePSKMode = 5
            End Select

            'Release the serial ports so the new can be created.
            If Not CWReader1 Is Nothing And isCWInterface1 Then CWReader1.Close()
            ' Each CW reader is closed only when it exists and its CW-interface flag is set; And
            ' evaluates both operands. Closing happens before any interface work, which frees the
            ' serial ports for the ports set up below.
            If Not CWReader2 Is Nothing And isCWInterface2 Then CWReader2.Close()


            ' Radio 1 uses DigitalInterface1, DigitalPort, DigitalMode, PSKEngine1 and settings
            ' ending in 1. Radio 2 mirrors this with the 2-suffixed names.
            Select Case RadioNr

                Case 1

                    ' With the window already open, the switch is done in place: the port is
                    ' rebound and the window swaps engines. LoadButtons is not called and the menu
                    ' handler is not run on this path.
                    If Not DigitalInterface1 Is Nothing Then
                        ' The port lookup happens only when at least one digital port is
                        ' configured.
                        If CYRETECPorts.DigitalCount > 0 Then
                            digiport2 = CYRETECPorts.DigitalPortForDigitalInterface(1)
                            ' TypeName returns "Nothing" for a null reference, so DigitalPort
                            ' keeps its previous value when no port is assigned to interface 1.
                            If TypeName(digiport2) <> "Nothing" Then DigitalPort = digiport2
                        End If

                        Select Case Mode
                            Case "RTTY"
                                ' The preferred RTTY program is read on each call and defaults to
                                ' MMTTY. A value that matches none of these cases leaves
                                ' everything unchanged for RTTY.
                                Select Case GetCYRETECSetting("PreferredRTTYInterface", "MMTTY")
                                    Case "MMVARI"

                                        ' If the MMVARI engine is already running, only its mode
                                        ' selector moves to the sideband index, and no settings
                                        ' are written.
                                        If Not PSKEngine1 Is Nothing Then
                                            PSKEngine1.ModeSelect0.SelectedIndex = InStatePSKMode
                                        Else
                                            ' Otherwise the choice is stored, DigitalMode becomes
                                            ' 1 for RTTY, and the window swaps to engine slot 1
                                            ' before the selector is set. PSKMODE11 keeps the
                                            ' sideband index, e.g. 6 for a USB radio mode.
                                            SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                                            SaveCYRETECSetting("DigitalMode1", 1)
                                            SaveCYRETECSetting("PSKMODE11", InStatePSKMode)
                                            DigitalMode = 1
                                            ' PSKRTTYSwap's first argument follows the chosen
                                            ' program: 0 for MMTTY, 1 for MMVARI, 2 for Fldigi and
                                            ' 3 for the other programs and JTTY. Every call in
                                            ' this method passes 1 as the second argument.
                                            DigitalInterface1.PSKRTTYSwap(1, 1)
                                            PSKEngine1.ModeSelect0.SelectedIndex = InStatePSKMode
                                        End If


                                    Case "MMTTY"
                                        SaveCYRETECSetting("DILastUsedInterface1", "MMTTY")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        DigitalInterface1.PSKRTTYSwap(0, 1)

                                    Case "FLDIGI"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Fldigi")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        ' Fldigi's last-used mode is set to RTTY so the two
                                        ' settings agree with DigitalMode1.
                                        SaveCYRETECSetting("FldigiLastUsedMode1", "RTTY")
                                        DigitalInterface1.PSKRTTYSwap(2, 1)

                                    ' The remaining RTTY programs (Other, Dxp38, TinyFSK, nanoIO,
                                    ' Winkey) all use engine slot 3. They differ only in the name
                                    ' saved as the last-used interface.
                                    Case "Other"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Other")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        DigitalInterface1.PSKRTTYSwap(3, 1)

                                    Case "Dxp38"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Dxp38")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        DigitalInterface1.PSKRTTYSwap(3, 1)

                                    Case "TinyFSK"
                                        SaveCYRETECSetting("DILastUsedInterface1", "TinyFSK")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        DigitalInterface1.PSKRTTYSwap(3, 1)

                                    Case "nanoIO"
                                        SaveCYRETECSetting("DILastUsedInterface1", "nanoIO")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        DigitalInterface1.PSKRTTYSwap(3, 1)

                                    Case "Winkey"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Winkey")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        DigitalInterface1.PSKRTTYSwap(3, 1)
                                End Select
                            ' Each PSK mode maps to a speed index, and DigitalMode becomes that
                            ' index plus 2. So PSK31 through PSK250 give 2 through 5, between
                            ' RTTY's 1 and JTTY's 26.
                            Case "PSK31", "PSK63", "PSK125", "PSK250"

                                Select Case Mode
                                    Case "PSK31" : PSKSpeed = 0
                                    Case "PSK63" : PSKSpeed = 1
                                    Case "PSK125" : PSKSpeed = 2
                                    Case "PSK250" : PSKSpeed = 3
                                End Select
                                ' The preferred PSK program defaults to MMVARI. Only MMVARI and
                                ' FLDIGI are handled here, so any other value leaves the PSK mode
                                ' unchanged.
                                Select Case GetCYRETECSetting("PreferredPSKInterface", "MMVARI")

                                    Case "MMVARI"
                                        If Not PSKEngine1 Is Nothing Then
                                            ' Mode selector index 4 is used for every PSK speed,
                                            ' and Speed0 takes the speed index, e.g. PSK63 gives
                                            ' 1.
                                            PSKEngine1.ModeSelect0.SelectedIndex = 4
                                            PSKEngine1.Speed0.SelectedIndex = PSKSpeed
                                        Else
                                            SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                                            ' The saved value is PSKSpeed + 2, the same value
                                            ' DigitalMode is given below, e.g. PSK125 gives
                                            ' 2 + 2 = 4, and PSK31 gives 0 + 2 = 2.
                                            SaveCYRETECSetting("DigitalMode1", CShort(PSKSpeed + 2))
                                            SaveCYRETECSetting("PSKMODE11", 4)
                                            SaveCYRETECSetting("PSKSpeed11", PSKSpeed)
                                            DigitalMode = CShort(PSKSpeed + 2)
                                            ' The window swaps to MMVARI (slot 1) before either
                                            ' selector is set; the selectors then get mode index 4
                                            ' and the speed index.
                                            DigitalInterface1.PSKRTTYSwap(1, 1)
                                            PSKEngine1.ModeSelect0.SelectedIndex = 4
                                            PSKEngine1.Speed0.SelectedIndex = PSKSpeed
                                        End If

                                    ' For Fldigi, the method stores the mode number and a
                                    ' "B"-prefixed mode name and swaps to slot 2. No speed index
                                    ' is written.
                                    Case "FLDIGI"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Fldigi")
                                        SaveCYRETECSetting("DigitalMode1", CShort(PSKSpeed + 2))
                                        DigitalMode = CShort(PSKSpeed + 2)
                                        ' Fldigi's mode is stored as "B" plus the mode text, so
                                        ' PSK125 becomes "BPSK125".
                                        SaveCYRETECSetting("FldigiLastUsedMode1", "B" & Mode)
                                        DigitalInterface1.PSKRTTYSwap(2, 1)
                                End Select

                            ' JTTY ignores both preferred-program settings. It always records
                            ' WSJTX-JTTY, mode number 26 and engine slot 3.
                            Case "JTTY"
                                SaveCYRETECSetting("DILastUsedInterface1", "WSJTX-JTTY")
                                SaveCYRETECSetting("DigitalMode1", 26)
                                DigitalMode = 26
                                DigitalInterface1.PSKRTTYSwap(3, 1)
                        End Select
                    Else

                        ' Without a window, the choice is only stored. The window is then opened
                        ' through its menu handler when DigitalType1 is not "None", and
                        ' LoadButtons(False, True, False) runs. Settings are written first, so
                        ' storage already holds the new choice when the handler runs.
                        Select Case Mode
                            Case "RTTY"
                                Select Case GetCYRETECSetting("PreferredRTTYInterface", "MMTTY")
                                    Case "MMTTY"
                                        SaveCYRETECSetting("DILastUsedInterface1", "MMTTY")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        ' With DigitalType1 set to "None", the settings are still
                                        ' saved and the buttons still reload, but no window opens.
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "MMVARI"
                                        SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        SaveCYRETECSetting("PSKMODE11", InStatePSKMode)
                                        DigitalMode = 1
                                        ' In the MMVARI case, LoadButtons runs before the menu
                                        ' handler, the reverse of the order used for the other
                                        ' programs.
                                        LoadButtons(False, True, False)
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                    Case "FLDIGI"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Fldigi")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    ' As on the windowed path, the last RTTY cases store only
                                    ' their own name and mode 1; no engine slot is chosen here.
                                    Case "Other"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Other")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "Dxp38"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Dxp38")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "TinyFSK"
                                        SaveCYRETECSetting("DILastUsedInterface1", "TinyFSK")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "nanoIO"
                                        SaveCYRETECSetting("DILastUsedInterface1", "nanoIO")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "Winkey"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Winkey")
                                        SaveCYRETECSetting("DigitalMode1", 1)
                                        DigitalMode = 1
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                End Select
                            Case "PSK31", "PSK63", "PSK125", "PSK250"

                                Select Case Mode
                                    Case "PSK31" : PSKSpeed = 0
                                    Case "PSK63" : PSKSpeed = 1
                                    Case "PSK125" : PSKSpeed = 2
                                    Case "PSK250" : PSKSpeed = 3
                                End Select
                                Select Case GetCYRETECSetting("PreferredPSKInterface", "MMVARI")

                                    ' With no running engine to update, mode index 4 and the speed
                                    ' index are only stored, in PSKMODE11 and PSKSpeed11.
                                    Case "MMVARI"
                                        SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                                        ' As above: the saved value is PSKSpeed + 2, the same
                                        ' value the field becomes.
                                        SaveCYRETECSetting("DigitalMode1", CShort(PSKSpeed + 2))
                                        SaveCYRETECSetting("PSKMODE11", 4)
                                        SaveCYRETECSetting("PSKSpeed11", PSKSpeed)
                                        DigitalMode = CShort(PSKSpeed + 2)
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "FLDIGI"
                                        SaveCYRETECSetting("DILastUsedInterface1", "Fldigi")
                                        SaveCYRETECSetting("DigitalMode1", CShort(PSKSpeed + 2))
                                        ' Fldigi gets the same "B"-prefixed mode name as on the
                                        ' windowed path, e.g. "BPSK31" for PSK31.
                                        SaveCYRETECSetting("FldigiLastUsedMode1", "B" & Mode)
                                        DigitalMode = CShort(PSKSpeed + 2)
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                End Select
                            ' JTTY with no window stores mode 26 and WSJTX-JTTY, then opens the
                            ' window if DigitalType1 allows.
                            Case "JTTY"
                                SaveCYRETECSetting("DILastUsedInterface1", "WSJTX-JTTY")
                                SaveCYRETECSetting("DigitalMode1", 26)
                                DigitalMode = 26
                                If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                LoadButtons(False, True, False)
                        End Select
                    End If

                ' Radio 2 is handled only in the setups tested below. Otherwise nothing happens
                ' beyond the CW reader close.
                Case 2
                    ' The radio-2 branches are tried in order: radio 2's own window, then a single
                    ' shared digital port, then SO2V or SO2R operation.
                    If IsTwoWindow And Not DigitalInterface2 Is Nothing Then
                        If CYRETECPorts.DigitalCount > 0 Then
                            digiport2 = CYRETECPorts.DigitalPortForDigitalInterface(2)
                            ' As for radio 1, DigitalPort2 is replaced only when a port object
                            ' came back for interface 2.
                            If TypeName(digiport2) <> "Nothing" Then DigitalPort2 = digiport2
                        End If

                        Select Case Mode
                            Case "RTTY"
                                Select Case GetCYRETECSetting("PreferredRTTYInterface", "MMTTY")
                                    Case "MMVARI"

                                        ' PSKEngine2 and the PSKMODE21 and PSKSpeed21 settings
                                        ' play the same roles for radio 2 as their radio-1
                                        ' counterparts.
                                        If Not PSKEngine2 Is Nothing Then
                                            PSKEngine2.ModeSelect0.SelectedIndex = InStatePSKMode
                                        Else

                                            SaveCYRETECSetting("DILastUsedInterface2", "MMVARI")
                                            SaveCYRETECSetting("DigitalMode2", 1)
                                            SaveCYRETECSetting("PSKMODE21", InStatePSKMode)
                                            DigitalMode2 = 1
                                            DigitalInterface2.PSKRTTYSwap(1, 1)
                                            PSKEngine2.ModeSelect0.SelectedIndex = InStatePSKMode
                                        End If

                                    Case "MMTTY"
                                        SaveCYRETECSetting("DILastUsedInterface2", "MMTTY")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        ' MMTTY for radio 2 also uses engine slot 0, with the
                                        ' choice recorded under the 2-suffixed settings.
                                        DigitalInterface2.PSKRTTYSwap(0, 1)

                                    ' As for radio 1, Fldigi gets RTTY as its last-used mode for
                                    ' radio 2.
                                    Case "FLDIGI"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Fldigi")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        SaveCYRETECSetting("FldigiLastUsedMode2", "RTTY")
                                        DigitalInterface2.PSKRTTYSwap(2, 1)

                                    Case "Other"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Other")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalInterface2.PSKRTTYSwap(3, 1)

                                    Case "Dxp38"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Dxp38")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalInterface2.PSKRTTYSwap(3, 1)

                                    Case "TinyFSK"
                                        SaveCYRETECSetting("DILastUsedInterface2", "TinyFSK")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalInterface2.PSKRTTYSwap(3, 1)

                                    Case "nanoIO"
                                        SaveCYRETECSetting("DILastUsedInterface2", "nanoIO")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalInterface2.PSKRTTYSwap(3, 1)

                                    Case "Winkey"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Winkey")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalInterface2.PSKRTTYSwap(3, 1)

                                End Select
                            Case "PSK31", "PSK63", "PSK125", "PSK250"

                                Select Case Mode
                                    Case "PSK31" : PSKSpeed = 0
                                    Case "PSK63" : PSKSpeed = 1
                                    Case "PSK125" : PSKSpeed = 2
                                    Case "PSK250" : PSKSpeed = 3
                                End Select
                                Select Case GetCYRETECSetting("PreferredPSKInterface", "MMVARI")

                                    Case "MMVARI"
                                        If Not PSKEngine2 Is Nothing Then
                                            ' A running radio-2 MMVARI engine is only moved to
                                            ' mode index 4 and the speed index; no settings are
                                            ' written.
                                            PSKEngine2.ModeSelect0.SelectedIndex = 4
                                            PSKEngine2.Speed0.SelectedIndex = PSKSpeed
                                        Else
                                            SaveCYRETECSetting("DILastUsedInterface2", "MMVARI")
                                            ' The stored value is PSKSpeed + 2, the same value
                                            ' DigitalMode2 is given below.
                                            SaveCYRETECSetting("DigitalMode2", CShort(PSKSpeed + 2))
                                            SaveCYRETECSetting("PSKMODE21", 4)
                                            SaveCYRETECSetting("PSKSpeed21", PSKSpeed)
                                            DigitalMode2 = CShort(PSKSpeed + 2)
                                            DigitalInterface2.PSKRTTYSwap(1, 1)
                                            PSKEngine2.ModeSelect0.SelectedIndex = 4
                                            PSKEngine2.Speed0.SelectedIndex = PSKSpeed

                                        End If

                                    ' For Fldigi on radio 2, DigitalMode2 is the speed index plus
                                    ' 2, e.g. 3 for PSK63, and Fldigi's mode is stored as
                                    ' "BPSK63".
                                    Case "FLDIGI"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Fldigi")
                                        SaveCYRETECSetting("DigitalMode2", CShort(PSKSpeed + 2))
                                        DigitalMode2 = CShort(PSKSpeed + 2)
                                        SaveCYRETECSetting("FldigiLastUsedMode2", "B" & Mode)
                                        DigitalInterface2.PSKRTTYSwap(2, 1)

                                End Select
                            Case "JTTY"
                                SaveCYRETECSetting("DILastUsedInterface2", "WSJTX-JTTY")
                                SaveCYRETECSetting("DigitalMode2", 26)
                                DigitalMode2 = 26
                                DigitalInterface2.PSKRTTYSwap(3, 1)
                        End Select
                    ElseIf IsTwoWindow And Not DigitalInterface1 Is Nothing And CYRETECPorts.DigitalCount = 1 Then
                        DigitalMode2 = DigitalMode
                    ElseIf IsTwoWindow And IsSO2V Or IsSO2R Then
                        ' Port rebinding works as above, and DigitalPort2 is left as it was when
                        ' no port is assigned to interface 2.
                        If CYRETECPorts.DigitalCount > 0 Then
                            digiport2 = CYRETECPorts.DigitalPortForDigitalInterface(2)
                            If TypeName(digiport2) <> "Nothing" Then DigitalPort2 = digiport2
                        End If

                        ' This path stores radio-2 settings and opens the interface window through
                        ' mnu_WindowDigitalInterface1_Click, the handler used for radio 1. It runs
                        ' only when DigitalType2 is not "None".
                        Select Case Mode
                            Case "RTTY"
                                Select Case GetCYRETECSetting("PreferredRTTYInterface", "MMTTY")
                                    ' Both "MMTTY" and "OTHER" record MMTTY as the last-used
                                    ' interface for radio 2.
                                    Case "MMTTY", "OTHER"
                                        SaveCYRETECSetting("DILastUsedInterface2", "MMTTY")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        ' In this branch DigitalType is reread from DigitalType2
                                        ' before deciding whether to open the window for radio 2,
                                        ' in the RTTY, PSK and JTTY cases alike.
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "MMVARI"
                                        SaveCYRETECSetting("DILastUsedInterface2", "MMVARI")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        ' PSKMODE21 receives the sideband index even though
                                        ' DigitalMode2 is 1 here, e.g. 5 when the radio mode is
                                        ' LSB.
                                        SaveCYRETECSetting("PSKMODE21", InStatePSKMode)
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "FLDIGI"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Fldigi")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        ' Fldigi's last-used mode for radio 2 is set to RTTY,
                                        ' matching DigitalMode2 = 1.
                                        SaveCYRETECSetting("FldigiLastUsedMode2", "RTTY")
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "Other"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Other")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "Dxp38"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Dxp38")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "TinyFSK"
                                        SaveCYRETECSetting("DILastUsedInterface2", "TinyFSK")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "nanoIO"
                                        SaveCYRETECSetting("DILastUsedInterface2", "nanoIO")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "Winkey"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Winkey")
                                        SaveCYRETECSetting("DigitalMode2", 1)
                                        DigitalMode2 = 1
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                End Select
                            ' PSK handling follows radio 1's no-window path with 2-suffixed
                            ' settings. For example, PSK250 gives speed index 3 and DigitalMode2 =
                            ' 5.
                            Case "PSK31", "PSK63", "PSK125", "PSK250"

                                Select Case Mode
                                    Case "PSK31" : PSKSpeed = 0
                                    Case "PSK63" : PSKSpeed = 1
                                    Case "PSK125" : PSKSpeed = 2
                                    Case "PSK250" : PSKSpeed = 3
                                End Select
                                Select Case GetCYRETECSetting("PreferredPSKInterface", "MMVARI")

                                    ' No engine exists to update on this path, so mode index 4 and
                                    ' the speed are only stored, in PSKMODE21 and PSKSpeed21.
                                    Case "MMVARI"
                                        SaveCYRETECSetting("DILastUsedInterface2", "MMVARI")
                                        SaveCYRETECSetting("DigitalMode2", CShort(PSKSpeed + 2))
                                        SaveCYRETECSetting("PSKMODE21", 4)
                                        SaveCYRETECSetting("PSKSpeed21", PSKSpeed)
                                        DigitalMode2 = CShort(PSKSpeed + 2)
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                    Case "FLDIGI"
                                        SaveCYRETECSetting("DILastUsedInterface2", "Fldigi")
                                        SaveCYRETECSetting("DigitalMode2", CShort(PSKSpeed + 2))
                                        ' For example, PSK125 stores DigitalMode2 = 4 and
                                        ' "BPSK125" as radio 2's Fldigi mode.
                                        SaveCYRETECSetting("FldigiLastUsedMode2", "B" & Mode)
                                        DigitalMode2 = CShort(PSKSpeed + 2)
                                        DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                        If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                        LoadButtons(False, True, False)
                                End Select
                            ' JTTY stores mode 26 and WSJTX-JTTY for radio 2, whatever the
                            ' preferred programs are, then opens the window only if DigitalType2
                            ' allows.
                            Case "JTTY"
                                SaveCYRETECSetting("DILastUsedInterface2", "WSJTX-JTTY")
                                SaveCYRETECSetting("DigitalMode2", 26)
                                DigitalMode2 = 26
                                DigitalType = GetCYRETECSetting("DigitalType2", "None")
                                If DigitalType <> "None" Then mnu_WindowDigitalInterface1_Click(mnu_WindowDigitalInterface1, New System.EventArgs)
                                LoadButtons(False, True, False)
                        End Select
                    End If

            End Select

        Catch ex As System.Exception
            ' Errors from any branch, including setting writes, engine selector changes and window
            ' handlers, are passed to HandleError with three empty strings.
            HandleError(ex, "", "", "")
        End Try

    End Sub

#End Region

#End Region


 End Class
 End Namespace
