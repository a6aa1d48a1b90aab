Option Strict Off
Option Explicit On

Imports System.IO.Ports

Namespace AlleRel.Net
Partial Public Class RadioInterface
#Region "Yaesu"
    ''' <summary>
    ''' Decodes one reply from the radio by its first two characters and updates this object's
    ''' state: which VFO is active, split, dual receive, VFO frequencies, gains, VOX, diversity,
    ''' transmit state, RIT/XIT and mode. Each case checks a fixed length, reads fields at fixed
    ''' 1-based positions, and for relay or VFO radios copies some results onto OtherRadio. Any
    ''' conversion failure, such as CShort on a non-digit, drops into the Catch, which logs the
    ''' reply and passes the exception to HandleCatError.
    ''' </summary>
    Public Sub InterpretYaesu3Response(ByRef aStr As Object)
        Dim msg As String
        Dim NewFrequency As Double
        Dim SubCommand As String
        ' Captured before any parsing so the IF and OI cases can raise a mode change only when the
        ' decoded mode differs from the mode on entry.
        Dim PreviousMode As String = Me.Mode
        ' Set only in the FR "00" case when IsSO2V is true.
        Dim vfo2 As Boolean

        ' aStr is an Object, so the concatenation depends on Option Strict Off converting it to
        ' text.
        TraceRadioLog("InterpretYaesu3Response() ." & aStr & ".", True)

        Try
            msg = aStr
            ' Mid is 1-based, so this takes the first two characters; every field position below
            ' counts from 1 in the same way.
            SubCommand = Mid(msg, 1, 2)

            Select Case SubCommand
                Case "VS"
                    ' VFO-type interfaces ignore this reply entirely. Exit Sub also skips the
                    ' So2vVfoCheck after the Select.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    If Len(msg) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!")
                        LogError("InterpretYaesu3Response - VS string length error: " & msg)
                        Exit Sub
                    End If
                    ' Only the third character matters. "0" selects VFO A and any other character
                    ' selects B, so "VS1" plus one more character gives IsVFOA = False.
                    IsVFOA = Mid(msg, 3, 1) = "0"
                    If RadioInterfaceType = RadioCodes.kRelayRadio Then
                        OtherRadio.IsVFOA = IsVFOA
                    End If
                Case "FR"
                    If Len(msg) <> 5 Then
                        ShowStatus("Radio sent invalid CAT data!", True)
                        LogError("InterpretYaesu3Response - FR string length error: " & msg)
                        Exit Sub
                    End If
                    ' Characters 3-4 pick the receiver layout. A value outside the four listed
                    ' leaves IsDualReceive and IsVFOA unchanged, but the mirroring below still
                    ' runs.
                    Select Case Mid(msg, 3, 2)
                        Case "01"
                            IsDualReceive = False         'check if we need to do SO2R
                            IsVFOA = True                    'main receiver is on VFO A
                        Case "11"
                            IsDualReceive = False
                            IsVFOA = True
                        Case "00"
                            IsDualReceive = True
                            ' With dual receive in SO2V operation the current VFO choice is kept;
                            ' otherwise the main receiver is assumed to be on VFO A.
                            If IsSO2V Then
                                vfo2 = IsVFOA
                            Else
                                IsVFOA = True
                            End If
                        Case "10"
                            IsDualReceive = False    'dual receive is off
                            IsVFOA = False       'main receiver is on VFO B
                    End Select

                    ' Mirrored for every interface type except the normal radio, so both relay and
                    ' VFO radios receive it.
                    If RadioInterfaceType <> RadioCodes.kNormalRadio Then
                        OtherRadio.IsDualReceive = IsDualReceive
                    End If
                Case "FT"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    If Len(msg) <> 4 Then
                        ShowStatus("Radio sent invalid CAT data!")
                        LogError("InterpretYaesu3Response - FT string length error: " & msg)
                        Exit Sub
                    End If
                    If IsSO2V Then
                        ' The one-box model reads the third character directly as the split flag.
                        ' Other models derive split from which VFO is transmitting.
                        If Port.RadioType = RadioTypes.YaesuFT3000OneBox Then
                            IsSplit = Mid(msg, 3, 1) = "1"
                        Else
                            ' After this call the current IsVFOA and IsSplit are copied to
                            ' OtherRadio, so both radio objects agree on the SO2V state.
                            SO2V_Split_VfoA(Mid(msg, 3, 1) = "1", IsVFOA, IsSplit)
                            OtherRadio.IsVFOA = IsVFOA
                            OtherRadio.IsSplit = IsSplit
                            TraceRadioLog("FT SO2V: IsVFOA = " & IsVFOA & "  IsSplit = " & IsSplit, True)
                        End If
                    Else
                        If Port.RadioType = RadioTypes.YaesuFT3000OneBox Then
                            IsSplit = Mid(msg, 3, 1) = "1"
                        Else
                            ' Split means the transmit VFO differs from the receive VFO. For
                            ' example, IsVFOA True with "1" gives True <> False = True (split);
                            ' IsVFOA True with "0" gives True <> True = False.
                            IsSplit = IsVFOA <> (Mid(msg, 3, 1) = "0")
                        End If
                        If RadioInterfaceType = RadioCodes.kRelayRadio Then
                            OtherRadio.IsSplit = IsSplit
                        End If
                        TraceRadioLog("FT SO1V: IsVFOA = " & IsVFOA & "  IsSplit = " & IsSplit, True)
                    End If
                Case "FA"                  'Read the VFO-A frequency
                    ' Two letters, nine digits and one more character make exactly 12. No status
                    ' message is shown here, unlike most other cases.
                    If Len(msg) <> 12 Then
                        LogError("InterpretYaesu3Response - FA string length error: " & msg)
                        Exit Sub
                    End If
                    'If this rig is in diversity stereo mode from an earlier split command, fix it here.
                    If IsDiversity AndAlso IsDualReceive AndAlso Port.RadioType = RadioTypes.YaesuFT5000 Then
                        'Split has to be set off before the frequency is set.
                        If RadioInterfaceType = RadioCodes.kRelayRadio OrElse RadioInterfaceType = RadioCodes.kNormalRadio Then
                            ' This uses the VFO A value from before this reply is parsed. Rounding
                            ' to two decimals avoids resending FB over tiny floating differences.
                            ' If the values differ, VFO B is set to match and the local copy is
                            ' updated without waiting for an FB reply.
                            If Math.Round(VFOAFrequency, 2) <> Math.Round(VFOBFrequency, 2) Then
                                ' The inverse of the parse below. For example, 14025.0 × 1000
                                ' formats to "FB014025000", and the ";" terminates the command.
                                Output(Format(VFOAFrequency * 1000, "FB000000000") & ";")
                                VFOBFrequency = VFOAFrequency
                            End If
                        End If
                    End If

                    ' Nine digits divided by 1000. For example, "014025000" becomes 14025.0, the
                    ' same scale the Output call above multiplies back out.
                    NewFrequency = CDbl(Mid(msg, 3, 9)) / 1000
                    ' Exit Select leaves only this case, so the one-box So2vVfoCheck after the
                    ' Select still runs, unlike the Exit Sub paths.
                    If Not IsConfirmedVFOAFrequency(CDbl(NewFrequency + TrvrOffset + DigiOffset)) Then Exit Select
                    ' The transverter and digital offsets are added here, so the stored value
                    ' differs from what the radio reported whenever either offset is nonzero.
                    VFOAFrequency = NewFrequency + TrvrOffset + DigiOffset
                    TraceRadioLog("InterpretYaesu3Response FA VFOA= " & VFOAFrequency, True)
                Case "FB"
                    If Len(msg) <> 12 Then
                        LogError("InterpretYaesu3Response - FB string length error: " & msg)
                        Exit Sub
                    End If
                    NewFrequency = CDbl(Mid(msg, 3, 9)) / 1000
                    If Not IsConfirmedVFOBFrequency(CDbl(NewFrequency + TrvrOffset + DigiOffset)) Then Exit Select
                    VFOBFrequency = NewFrequency + TrvrOffset + DigiOffset
                    TraceRadioLog("InterpretYaesu3Response FB VFOB= " & VFOBFrequency, True)
                Case "AG"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    If Len(msg) <> 7 Then
                        ShowStatus("Radio sent invalid CAT data!")
                        LogError("InterpretYaesu3Response - AG string length error: " & msg)
                        Exit Sub
                    End If

                    ' A third character other than "0" refers to the sub receiver, which is not
                    ' tracked. For example, "AG0128" plus one more character sets AFGain to 128.
                    If Mid(msg, 3, 1) <> "0" Then Exit Select    'Sub receiver info.
                    AFGain = CShort(Mid(msg, 4, 3))
                Case "MG"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    If Len(msg) <> 6 Then
                        ShowStatus("Radio sent invalid CAT data!")
                        LogError("InterpretYaesu3Response - MG string length error: " & msg)
                        Exit Sub
                    End If

                    ' A zero reading leaves MicLevel unchanged.
                    If CShort(Mid(msg, 3, 3)) <= 0 Then Exit Select

                    MicLevel = CShort(Mid(msg, 3, 3))

                Case "VX"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    ' No length check is made. A non-digit third character makes CShort throw,
                    ' which the Catch handles.
                    If CShort(Mid(msg, 3, 1)) = 1 Then      'Vox is sometime an CYRETEC controlled variable in our CW/SSG programs
                        Vox = True
                    Else
                        ' While sending, a "VOX off" reply is ignored so Vox is not cleared
                        ' mid-transmission.
                        If IsSending Then Exit Select
                        Vox = False   'need this for some radio's that don't answer the MX command
                    End If
                Case "SY"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    ' A wrong length exits silently, with no status message or log entry.
                    If Len(msg) <> 4 Then Exit Sub
                    If CShort(Mid(msg, 3, 1)) = 1 Then
                        IsDiversity = True
                    Else
                        IsDiversity = False
                    End If
                Case "TX"
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                    If Len(msg) <> 4 Then Exit Sub
                    ' A third character of 0 means receiving; any other digit means transmitting.
                    isRX = CShort(Mid(msg, 3, 1)) = 0
                Case "IF"
                    ' Two layouts: 28 characters for most models, and 30 for the FTDX101, whose
                    ' fields sit two positions later and which also carries the VFO A frequency.
                    If Port.RadioType <> RadioTypes.YaesuFTDX101 Then
                        If Len(msg) <> 28 Then
                            ShowStatus("Radio sent invalid CAT data!")
                            LogError("InterpretYaesu3Response - IF string length error: " & msg)
                            Exit Sub
                        End If

                        ' Called only after the length check passes, and before the VFO-mode
                        ' check.
                        IsRadioTimeout(RadioNr, False, False)

                        ' String-to-number comparison under Option Strict Off. A nonzero
                        ' memory/VFO field shows the status and exits before the mode is read, so
                        ' no mode change is raised.
                        If Mid(msg, 23, 1) <> 0 Then
                            ShowStatus("Put the radio in VFO mode")
                            Exit Sub
                        End If
                        ' VFO-type interfaces stop after the timeout call and take no RIT or mode
                        ' data from this reply.
                        If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub

                        ' Four RIT digits divided by 1000, with the sign taken from the preceding
                        ' character. For example, "-" then "0150" gives -0.15.
                        RITFrequency = Val(Mid(msg, 16, 4)) / 1000
                        If Mid(msg, 15, 1) = "-" Then RITFrequency = RITFrequency * -1
                        IsRITOn = Mid(msg, 20, 1) = "1"
                        IsXITOn = Mid(msg, 21, 1) = "1"

                        ' Some mode characters map to the same name ("4"/"B" and "5"/"D"). An
                        ' unlisted character leaves Mode as it was.
                        Select Case Mid(msg, 22, 1)
                            Case "1"
                                Me.Mode = "LSB"
                            Case "2"
                                Me.Mode = "USB"
                            Case "3"
                                Me.Mode = "CW"
                            Case "4", "B"
                                Me.Mode = "FM"
                            Case "5", "D"
                                Me.Mode = "AM"
                            Case "6"
                                Me.Mode = "RTTY"
                            Case "7"
                                Me.Mode = "CW-R"
                            Case "8"
                                Me.Mode = "AFSK"
                            Case "9"
                                Me.Mode = "RTTY-R"
                            Case "C"
                                Me.Mode = "AFSK-R"
                        End Select
                    Else
                        If Len(msg) <> 30 Then
                            ShowStatus("Radio sent invalid CAT data!")
                            LogError("InterpretYaesu3Response - IF string length error: " & msg)
                            Exit Sub
                        End If

                        IsRadioTimeout(RadioNr, False, False)

                        If Mid(msg, 25, 1) <> 0 Then
                            ShowStatus("Put the radio in VFO mode")
                            Exit Sub
                        End If
                        ' Characters 8-16 hold the VFO A frequency, scaled and offset as in the FA
                        ' case.
                        NewFrequency = CDbl(Mid(msg, 8, 9)) / 1000
                        If IsConfirmedVFOAFrequency(CDbl(NewFrequency + TrvrOffset + DigiOffset)) Then
                            VFOAFrequency = NewFrequency + TrvrOffset + DigiOffset
                            TraceRadioLog("InterpretYaesu3Response IF VFOA= " & VFOAFrequency, True)
                        End If

                        ' On a VFO-type interface the frequency above is still stored, but RIT and
                        ' mode are skipped, and Exit Sub also skips So2vVfoCheck.
                        If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Sub
                        RITFrequency = Val(Mid(msg, 18, 4)) / 1000
                        If Mid(msg, 17, 1) = "-" Then RITFrequency = RITFrequency * -1
                        IsRITOn = Mid(msg, 22, 1) = "1"
                        IsXITOn = Mid(msg, 23, 1) = "1"
                        Select Case Mid(msg, 24, 1)
                            Case "1"
                                Me.Mode = "LSB"
                            Case "2"
                                Me.Mode = "USB"
                            Case "3"
                                Me.Mode = "CW"
                            Case "4", "B"
                                Me.Mode = "FM"
                            Case "5", "D"
                                Me.Mode = "AM"
                            Case "6"
                                Me.Mode = "RTTY"
                            Case "7"
                                Me.Mode = "CW-R"
                            Case "8"
                                Me.Mode = "AFSK"
                            Case "9"
                                Me.Mode = "RTTY-R"
                            Case "C"
                                Me.Mode = "AFSK-R"
                        End Select
                    End If
                    TraceRadioLog("InterpretYaesu3Response IF; IsRITOn = " & IsRITOn & "  IsXITOn = " & IsXITOn & "  Mode = " & Mode, True)
                    ' PreviousMode was read at entry, so the event fires only on an actual change
                    ' caused by this reply.
                    If Mode <> PreviousMode Then
                        RaiseModeChange()
                    End If

                ' OI has the same layout as IF but describes the other VFO. It makes no
                ' IsRadioTimeout call.
                Case "OI"
                    If Port.RadioType <> RadioTypes.YaesuFTDX101 Then
                        If Len(msg) <> 28 Then
                            ShowStatus("Radio sent invalid CAT data!")
                            LogError("InterpretYaesu3Response - OI string length error: " & msg)
                            Exit Sub
                        End If

                        If Mid(msg, 23, 1) <> 0 Then
                            ShowStatus("Put the radio in VFO mode")
                            Exit Sub
                        End If

                        ' Only VFO-type interfaces go on to read RIT and mode here; every other
                        ' type exits at this point.
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then Exit Sub
                        RITFrequency = Val(Mid(msg, 16, 4)) / 1000
                        If Mid(msg, 15, 1) = "-" Then RITFrequency = RITFrequency * -1
                        IsRITOn = Mid(msg, 20, 1) = "1"
                        IsXITOn = Mid(msg, 21, 1) = "1"

                        Select Case Mid(msg, 22, 1)
                            Case "1"
                                Me.Mode = "LSB"
                            Case "2"
                                Me.Mode = "USB"
                            Case "3"
                                Me.Mode = "CW"
                            Case "4", "B"
                                Me.Mode = "FM"
                            Case "5", "D"
                                Me.Mode = "AM"
                            Case "6"
                                Me.Mode = "RTTY"
                            Case "7"
                                Me.Mode = "CW-R"
                            Case "8"
                                Me.Mode = "AFSK"
                            Case "9"
                                Me.Mode = "RTTY-R"
                            Case "C"
                                Me.Mode = "AFSK-R"
                        End Select
                    Else
                        If Len(msg) <> 30 Then
                            ShowStatus("Radio sent invalid CAT data!")
                            LogError("InterpretYaesu3Response - OI string length error: " & msg)
                            Exit Sub
                        End If
                        ' On the FTDX101 this reply carries the VFO B frequency, stored only if
                        ' IsConfirmedVFOBFrequency accepts it.
                        NewFrequency = CDbl(Mid(msg, 8, 9)) / 1000
                        If IsConfirmedVFOBFrequency(CDbl(NewFrequency + TrvrOffset + DigiOffset)) Then
                            VFOBFrequency = NewFrequency + TrvrOffset + DigiOffset
                            TraceRadioLog("InterpretYaesu3Response OI VFOB= " & VFOBFrequency, True)
                        End If

                        ' As in the shorter layout, only VFO-type interfaces continue past this
                        ' check.
                        If RadioInterfaceType <> RadioCodes.kVFORadio Then Exit Sub
                        RITFrequency = Val(Mid(msg, 18, 4)) / 1000
                        If Mid(msg, 17, 1) = "-" Then RITFrequency = RITFrequency * -1
                        IsRITOn = Mid(msg, 22, 1) = "1"
                        IsXITOn = Mid(msg, 23, 1) = "1"
                        Select Case Mid(msg, 24, 1)
                            Case "1"
                                Me.Mode = "LSB"
                            Case "2"
                                Me.Mode = "USB"
                            Case "3"
                                Me.Mode = "CW"
                            Case "4", "B"
                                Me.Mode = "FM"
                            Case "5", "D"
                                Me.Mode = "AM"
                            Case "6"
                                Me.Mode = "RTTY"
                            Case "7"
                                Me.Mode = "CW-R"
                            Case "8"
                                Me.Mode = "AFSK"
                            Case "9"
                                Me.Mode = "RTTY-R"
                            Case "C"
                                Me.Mode = "AFSK-R"
                        End Select
                    End If

                    TraceRadioLog("InterpretYaesu3Response OI; IsRITOn = " & IsRITOn & "  IsXITOn = " & IsXITOn & "  Mode = " & Mode, True)
                    If Mode <> PreviousMode Then
                        RaiseModeChange()
                    End If


                Case Else
                    ' Unrecognised prefixes are passed to listeners through the event and logged
                    ' in both logs. The Select then ends normally, so the one-box check below
                    ' still runs.
                    RaiseEvent UnknownResponse(msg)
                    LogError("InterpretYaesu3Response - UnknownResponse: " & msg)
                    TraceRadioLog("InterpretYaesu3Response - UnknownResponse: " & msg, True)
            End Select
            ' Runs after any case that finishes the Select or uses Exit Select, but not after an
            ' Exit Sub or an exception.
            If Port.RadioType = RadioTypes.YaesuFT3000OneBox Then
                So2vVfoCheck()
            End If


        Catch ex As Exception
            ' FormatString is applied to the raw aStr because msg may not have been assigned when
            ' the failure occurred.
            LogError("InterpretYaesu3Response - ErrRtn: " & FormatString(aStr))
            HandleCatError(ex)
        End Try

    End Sub
#End Region

End Class
End Namespace
