' Switches the radio's filter between narrow and wide according to the current mode, and keeps
' antenna selection and rotor windows in step with the band the radio is on. Bands are cached in
' fields, so rotor windows are rebuilt and the antenna is re-chosen only when the band changes
' (the split frequency is used when split), when the rotor display setting changes, or when a
' caller forces it. Each new AntennaCode is pushed to the CYRETEC ports and, if one exists, to the
' antenna control port. RemoveRotorForms must run before AddRotorForms, because AddRotorForms
' skips rotors that are already registered and appends to AllRotorDesc.
Option Explicit On
Imports System.Math


Namespace AlleRel.Net

Partial Public Class RadioInterface

#Region "PropertiesAndVariables"

    ''' <summary>
    ''' Band for which setLPTPort last chose an antenna; any other band, or force, triggers a new
    ''' choice.
    ''' </summary>
    Private OldLPTRadio2Band As Single


#End Region

#Region "BandwidthManagement"


    ''' <summary>
    ''' Flips IsBandwidthNarrow and sends the matching wide or narrow filter setting; modes not
    ''' listed fall through to the digital settings.
    ''' </summary>
    Public Sub ToggleBandwidth()

        Dim cMode As String = CStr(AlleRelCommon.ModeClass.RadioMode(RadioNr, -1))

        If IsBandwidthNarrow Then

            Select Case cMode

                Case "CW", "CW-R"
                    SetCWWide()

                Case "LSB"
                    SetLSBWide()

                Case "USB"
                    SetSSBWide()

                Case "AFSK", "AFSK-R"
                    ' Icom radios without the digital filter command are left unchanged for AFSK,
                    ' while PSK is left unchanged on every Icom.
                    If Not (IsIcom() AndAlso Not IsIcomWithDigitalFilterCommand()) Then
                        SetDigiWide()
                    End If

                Case "PSK", "PSK-R"
                    If Not IsIcom() Then
                        SetDigiWide()
                    End If

                Case Else
                    SetDigiWide()

            End Select
            ' The flag flips even when no filter command was sent, so the next toggle still goes
            ' the other way.
            IsBandwidthNarrow = False

        Else
            Select Case cMode

                Case "CW", "CW-R"
                    SetCWNarrow()

                Case "LSB"
                    SetLSBNarrow()

                Case "USB"
                    SetSSBNarrow()

                Case "AFSK", "AFSK-R"
                    If Not (IsIcom() AndAlso Not IsIcomWithDigitalFilterCommand()) Then
                        SetDigiNarrow()
                    End If

                Case "PSK", "PSK-R"
                    If Not IsIcom() Then
                        SetDigiNarrow()
                    End If

                Case Else
                    SetDigiNarrow()

            End Select
            IsBandwidthNarrow = True
        End If

        ' Raised after either branch so listeners can refresh their view of the mode and filter.
        RaiseEvent ModeChange()

    End Sub


#End Region

#Region "RotorAndAntennaProperties"
    ''' <summary>
    ''' Band for which rotor windows were last built by SetRotorForms.
    ''' </summary>
    Private OldRotorFormsBand As Single


    Public Sub SetRotorForms()
        Dim reset As Boolean = False
        Dim radioFreq As Double
        If IsSplit() Then
            radioFreq = SplitFrequency()
        Else
            radioFreq = Me.Frequency()
        End If
        ' A change in the rotor display setting forces a rebuild even when the band is unchanged.
        If AlleRelCommon.IsDisplayMyRotors <> OldDisplayMyRotors Then
            reset = True
            OldDisplayMyRotors = AlleRelCommon.IsDisplayMyRotors
        End If
        If AlleRelCommon.BandFor(radioFreq) <> OldRotorFormsBand OrElse reset = True Then
            OldRotorFormsBand = AlleRelCommon.BandFor(radioFreq)
            ' Remove comes first so AddRotorForms does not skip rotors already registered for the
            ' old band.
            Me.RemoveRotorForms()
            Me.AddRotorForms()
            'we need to activate the old foreground window to put focus back on the main form
            Dim FGWindow As IntPtr = SafeNativeMethods.GetForegroundWindow()
            ' Reactivates the window that is in the foreground at this point, running on the focus
            ' window's thread.
            NorveNix.SharedCode.InvokeIfRequired(CType(AlleRelCommon.Station.FocusWindow(), Control), Sub() Activate(FGWindow))
        End If

    End Sub

    ''' <summary>
    ''' Does nothing while network rotors are shown, so AllRotorDesc is kept in that case.
    ''' </summary>
    Public Sub RemoveRotorForms(Optional ByVal setname As String = "")
        If Not AlleRelCommon.IsDisplayNetworkRotors Then

            If Me.AllRotorDesc <> "" Then
                ' AllRotorDesc is built with a leading comma, so the first element after Split is
                ' empty.
                Dim Rotors() As String = Split(Me.AllRotorDesc, ",")
                For rcount As Short = 0 To UBound(Rotors)
                    Dim index As Short = AlleRelCommon.RotorFormMgr.Remove(Rotors(rcount))
                    If index >= 0 Then
                        ' Each window is hidden rather than closed, and its position is saved
                        ' under setname so RestoreFormPosition can bring it back.
                        AlleRelCommon.RotorFormInstance(index).Visible = False
                        SaveFormPosition(AlleRelCommon.RotorFormInstance(index), AlleRelCommon.RotorFormInstance(index).Text, setname)
                    End If
                Next rcount
            End If
            Me.AllRotorDesc = ""
        End If
    End Sub

    Public Sub AddRotorForms(Optional ByVal setname As String = "")
        Dim count As Short = 0
        Dim RadioFreq As Double
        If Me.IsSplit Then
            RadioFreq = SplitFrequency()
        Else
            RadioFreq = Frequency()
        End If

        If AlleRelCommon.IsDisplayMyRotors AndAlso Not AlleRelCommon.IsDisplayNetworkRotors Then

            Dim index As Short
            Dim Rotors() As String = Nothing
            Dim StartingAntennaCode As Short = Me.AntennaCode
            Dim CurrentAntennaNum As Short = -1

            ' Passing -1 asks for the first antenna for the band.
            CurrentAntennaNum = AlleRelCommon.AntennaMapper.NextAntennaForBand(CurrentAntennaNum, RadioFreq)

            ' Rotor windows are only built when the radio's current antenna is that first antenna;
            ' otherwise nothing is added.
            If CurrentAntennaNum <> StartingAntennaCode Then
                Exit Sub
            End If

            ' Walks every antenna for the band until the cycle returns to the start. For example,
            ' with antennas 2, 5 and 7 and AntennaCode 2, it handles 2, then 5, then 7, and stops
            ' when 2 comes back.
            Do
                'Keep track of the LoopCount so we can avoid probing Missing Antennae too damned often
                count += CShort(1)
                ' Caps the walk at 64 passes in case NextAntennaForBand never returns to the
                ' starting code.
                If (count > 64) Then
                    LogError("Emergency Do Loop breakout in SetRotorForms triggered", , False)
                    MsgBox("A serious rotor-related error has occurred in SetRotorForms. Please create a bug report with this information", MsgBoxStyle.Critical)
                    Exit Sub
                End If

                Me.CurrentRotorDesc = AlleRelCommon.AntennaMapper.PortFor(CurrentAntennaNum)
                If Me.CurrentRotorDesc <> "" Then
                    Rotors = Split(Me.CurrentRotorDesc, ",")
                    For rcount As Short = 0 To UBound(Rotors)

                        ' A "-1" entry in the port list marks a slot with no rotor.
                        If (Rotors(rcount) = "-1") Then
                            Continue For
                        End If
                        ' A rotor shared by several antennas gets one window, because only names
                        ' that are not yet registered are added.
                        If AlleRelCommon.RotorFormMgr.GetIndex(Rotors(rcount)) < 0 Then
                            index = AlleRelCommon.RotorFormMgr.Add(Rotors(rcount))
                            ' The name is appended before the index is checked, so a failed Add is
                            ' still listed for RemoveRotorForms.
                            Me.AllRotorDesc += "," & Rotors(rcount)

                            If index >= 0 Then
                                AlleRelCommon.RotorFormInstance(index).Text = Rotors(rcount)
                                AlleRelCommon.RotorFormInstance(index).Show()
                                AlleRelCommon.RotorFormInstance(index).Description = Rotors(rcount)
                                AlleRelCommon.RotorFormInstance(index).AziLabel.Text = ""
                                ' A bearing of -1 clears the line until a real bearing arrives.
                                AlleRelCommon.RotorFormInstance(index).SetBearingLine(-1)
                                RestoreFormPosition(AlleRelCommon.RotorFormInstance(index), AlleRelCommon.RotorFormInstance(index).Text, setname)
                            Else
                                LogError("SetRotorForms: MAXROTORS exceeded")
                            End If
                        End If
                    Next rcount
                End If
                CurrentAntennaNum = AlleRelCommon.AntennaMapper.NextAntennaForBand(CurrentAntennaNum, RadioFreq)
            Loop Until CurrentAntennaNum = StartingAntennaCode
        End If
    End Sub

    ''' <summary>
    ''' Re-chooses the first antenna for the band when the band changes or force is set, then drives
    ''' the hardware that selects it.
    ''' </summary>
    Public Sub setLPTPort(ByRef force As Boolean)
        Dim RadioFreq As Double
        If IsSplit() Then
            RadioFreq = SplitFrequency()
        Else
            RadioFreq = Me.Frequency()
        End If
        If AlleRelCommon.BandFor(RadioFreq) <> OldLPTRadio2Band OrElse force Then
            OldLPTRadio2Band = AlleRelCommon.BandFor(RadioFreq)
            Me.AntennaCode = AlleRelCommon.AntennaMapper.NextAntennaForBand(-1, RadioFreq)

            AlleRelCommon.CYRETECPorts.SetAntenna(Me.RadioNr, Me.AntennaCode)

            ' Antenna control and the status display are updated only in SO2R or for the active
            ' radio, and only when a radio control port exists.
            If (AlleRelCommon.IsSO2R OrElse IsActive()) AndAlso Not AlleRelCommon.IsNotObject(Me.RadioControlPort) Then

                ' A DVK-capable LPT port for this radio ends the update here, so the antenna
                ' control port and status are not touched.
                If (Not AlleRelCommon.IsNotObject(AlleRelCommon.CYRETECPorts.LPTPortFor(Me.RadioNr))) AndAlso AlleRelCommon.CYRETECPorts.LPTPortFor(Me.RadioNr).IsDVK Then
                    Exit Sub
                End If

                If Not AlleRelCommon.IsNotObject(Me.AntennaControlPort) Then
                    ' Codes above 15 are still sent to the CYRETEC ports above, but not to the
                    ' antenna control port.
                    If (Me.AntennaCode <= 15) Then
                        Me.AntennaControlPort.SetAntennaCode(Me.AntennaCode)
                    End If
                End If
                AlleRelCommon.ShowStatus(AlleRelCommon.AntennaMapper.AntennaNameFor(Me.AntennaCode), False, False, Me.RadioNr, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Steps to the next antenna for the band and returns its name; returns an empty string while
    ''' sending or when not receiving.
    ''' </summary>
    Public Function NextAntenna(Optional ByVal OtherRadioAntennaCode As Short = -2) As String
        Dim descr As String = ""

        If IsSending Then
            Return descr
        End If

        If Not Me.isRX Then
            Return descr
        End If

        ' A -1 from the other radio becomes -2, which no antenna code matches, so no clash is
        ' detected in that case.
        If OtherRadioAntennaCode = -1 Then
            OtherRadioAntennaCode = -2
        End If

        Me.AntennaCode = AlleRelCommon.AntennaMapper.NextAntennaForBand(Me.AntennaCode, Frequency)

        ' Skips past the other radio's antenna once; no second check follows.
        If Me.AntennaCode = OtherRadioAntennaCode Then
            Me.AntennaCode = AlleRelCommon.AntennaMapper.NextAntennaForBand(Me.AntennaCode, Me.Frequency)
        End If

        ' Refreshes CurrentRotorDesc so the rotor ports follow the newly chosen antenna.
        Me.CurrentRotorDesc = AlleRelCommon.AntennaMapper.PortFor(Me.AntennaCode)

        AlleRelCommon.CYRETECPorts.SetAntenna(Me.RadioNr, Me.AntennaCode)

        If Not AlleRelCommon.IsNotObject(Me.AntennaControlPort) Then
            Me.AntennaControlPort.SetAntennaCode(Me.AntennaCode)
        End If

        descr = AlleRelCommon.AntennaMapper.AntennaNameFor(Me.AntennaCode)

        BroadcastInfoIfEnabled(False)

        Return descr

    End Function

    ''' <summary>
    ''' Works like NextAntenna, but picks the antenna for the band that suits the station direction
    ''' StnDir.
    ''' </summary>
    Public Function FindBestAntenna(ByVal StnDir As Short, Optional ByVal OtherRadioAntennaCode As Short = -2) As String

        Dim descr As String = ""

        If IsSending Then
            Return descr
        End If

        If Not Me.isRX Then
            Return descr
        End If

        If OtherRadioAntennaCode = -1 Then
            OtherRadioAntennaCode = -2
        End If

        Me.AntennaCode = AlleRelCommon.AntennaMapper.AntennaForBandAndDir(Me.AntennaCode, Me.Frequency, StnDir)

        ' On a clash with the other radio, falls back to cycling by band rather than by direction.
        If Me.AntennaCode = OtherRadioAntennaCode Then
            Me.AntennaCode = AlleRelCommon.AntennaMapper.NextAntennaForBand(Me.AntennaCode, Me.Frequency)
        End If

        Me.CurrentRotorDesc = AlleRelCommon.AntennaMapper.PortFor(Me.AntennaCode)

        AlleRelCommon.CYRETECPorts.SetAntenna(Me.RadioNr, Me.AntennaCode)

        If Not AlleRelCommon.IsNotObject(Me.AntennaControlPort) Then
            Me.AntennaControlPort.SetAntennaCode(Me.AntennaCode)
        End If

        descr = AlleRelCommon.AntennaMapper.AntennaNameFor(Me.AntennaCode)

        BroadcastInfoIfEnabled(False)

        Return descr

    End Function

    Public Sub SaveTrvrOffset()

        ' Stores the transverter offset under a key that includes the radio number, so each radio
        ' keeps its own offset.
        CommonWithPost.SaveCYRETECSetting("OffsetRadio " & Me.RadioNr, AlleRelCommon.uNum(Me.TrvrOffset))

    End Sub

#End Region


End Class

End Namespace
