' Takes raw radio replies and turns them into the state of this radio interface. RxYaesu1Comm
' appends incoming port text to commstring, cuts it at each ";" and passes replies with known
' two-letter prefixes to InterpretResponse, calling itself again while another terminator remains.
' InterpretFlexResponse dispatches four-character ZZ replies to update frequencies, mode, RIT/XIT,
' gains, diversity, dual receive and the split/VFO state. The ZZSY, ZZRS/ZZMU and ZZSW replies
' only store flags in private fields, which later ZZDE and ZZIF replies read, so results depend on
' the order in which replies arrive.
Imports System.Net.Mime.MediaTypeNames
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Namespace AlleRel.Net
Partial Public Class RadioInterface
#Region "Varibles and Properties"
#Region "Variables - rgfwithRegistry"
    ''' <summary>
    ''' Set from ZZSY on radios other than kFlex6000 and combined with LastDualReceiveFlag when a
    ''' ZZDE reply arrives.
    ''' </summary>
    Private LastZZSYFlag As Boolean
    ''' <summary>
    ''' Set from ZZRS or ZZMU on radios other than kFlex6000, alongside IsDualReceive.
    ''' </summary>
    Private LastDualReceiveFlag As Boolean
    ''' <summary>
    ''' Read only by ZZIF, in dual receive with split off, when the focus window is not 1 and the
    ''' active radio is not 1.
    ''' </summary>
    Private LastZZSWFlag As Boolean
#End Region
#End Region

    ''' <summary>
    ''' Consumes one ";"-terminated reply per call from the shared commstring buffer and recurses
    ''' for the rest; text after the last ";" stays buffered for the next call.
    ''' </summary>
    Private Sub RxYaesu1Comm()

        Try
            commstring = commstring & Port.CYRETECCommPort.InpString
            ' InStr is 1-based and returns 0 when no terminator has arrived yet, so nothing is
            ' consumed.
            Dim index As Short = InStr(commstring, ";")
            ' Only replies with at least three characters before ";" are interpreted, e.g.
            ' "FA00014025000;" gives index 14 and substr keeps the ";".
            If index > 3 Then
                Dim substr As String
                substr = Left(commstring, index)
                Dim comm As String = Left$(commstring, 2)
                Select Case comm
                    ' Replies with other prefixes fall through and are dropped, but are still
                    ' removed from the buffer below.
                    Case "IF", "FA", "FB", "FR", "FT", "OI", "VS", "AG", "RI", "EX", "MG", "VX", "SY", "TX"
                        InterpretResponse(substr)
                    Case Else

                End Select
                ' Drops the handled reply; if the buffer ended at that ";" it becomes empty and
                ' index becomes 0.
                commstring = Mid(commstring, index + 1)
                index = InStr(commstring, ";")
            End If

            ' A terminator at position 1 to 3, e.g. "ID;", marks a fragment too short to be a
            ' reply, so it is discarded without interpretation.
            If index > 0 And index < 4 Then
                commstring = Mid(commstring, InStr(commstring, ";") + 1)
                index = InStr(commstring, ";")
            End If

            ' Recursion continues only while another ";" remains, so each call works through the
            ' buffer one reply at a time.
            If index > 0 Then
                RxYaesu1Comm()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Decodes one ZZ reply, chosen by its first four characters; fields are read at fixed 1-based
    ''' positions with Mid and Val, and any reply that is not listed is ignored.
    ''' </summary>
    Public Sub InterpretFlexResponse(ByRef aStr As [Object])

        Dim thestring As String
        Dim splitflag As Boolean
        Dim vfoafreq, vfobfreq As Double
        ' Captured before decoding so RaiseModeChange fires only when a reply actually changes
        ' Mode.
        Dim oldmode As String = Mode

        Try
            thestring = CStr(aStr)

            Select Case Mid(thestring, 1, 4)
                Case "ZZIF"
                    ' Outside kFlex6000 the ZZIF reply also carries RIT data; an offset field of
                    ' "001500" gives 1500 / 1000 = 1.5.
                    If Port.RadioType <> kFlex6000 Then
                        IsRadioTimeout(RadioNr, False, False)
                        RITFrequency = Val(Mid(thestring, 20, 6)) / 1000
                        IsRITOn = Mid(thestring, 26, 1) = "1"
                        IsXITOn = Mid(thestring, 27, 1) = "1"
                    End If

                    ' The split flag sits at position 36 and is resolved against the station setup
                    ' below.
                    splitflag = Mid(thestring, 36, 1) = "1"
                    ' Without SO2V, split follows the flag and VFO A is always used; in diversity
                    ' VFO A is also always used.
                    If AlleRelCommon.IsSO2V = False Then
                        IsSplit = splitflag
                        IsVFOA = True
                    ElseIf IsDiversity = True Then
                        If splitflag = True Then
                            IsSplit = True
                            IsVFOA = True
                        Else
                            IsSplit = False
                            IsVFOA = True
                        End If
                    ElseIf IsDualReceive = True Then
                        If splitflag = True Then
                            If AlleRelCommon.Station.FocusWindowNr <> 1 Then
                                IsSplit = False
                                IsVFOA = False
                            Else
                                If AlleRelCommon.Station.ActiveRadio.RadioNr = 1 Then
                                    IsSplit = True
                                    IsVFOA = True
                                Else
                                    IsSplit = False
                                    IsVFOA = True
                                End If
                            End If
                        Else ' splitflag = false
                            If AlleRelCommon.Station.FocusWindowNr = 1 Then
                                IsSplit = False
                                IsVFOA = True
                            Else
                                If AlleRelCommon.Station.ActiveRadio.RadioNr = 1 Then
                                    IsSplit = False
                                    IsVFOA = False
                                Else
                                    ' LastZZSWFlag holds the last ZZSW reply.
                                    If LastZZSWFlag Then
                                        IsSplit = False
                                    Else
                                        IsSplit = True
                                    End If
                                    IsVFOA = False
                                End If
                            End If
                        End If
                    Else
                        ' In the remaining case, when the focus window is not 1 and the active
                        ' radio is 1, IsSplit and IsVFOA are left as they were.
                        If splitflag = True Then
                            If AlleRelCommon.Station.FocusWindowNr = 1 Then
                                IsSplit = True
                                IsVFOA = True
                            Else
                                If AlleRelCommon.Station.ActiveRadio.RadioNr = 1 Then
                                    'Do nothing
                                Else
                                    IsSplit = False
                                    IsVFOA = False
                                End If
                            End If
                        Else
                            If AlleRelCommon.Station.FocusWindowNr = 1 Then
                                IsSplit = False
                                IsVFOA = True
                            Else
                                If AlleRelCommon.Station.ActiveRadio.RadioNr = 1 Then
                                    'Do Nothing
                                Else
                                    IsSplit = True
                                    IsVFOA = False
                                End If
                            End If
                        End If
                    End If

                    If Port.RadioType <> kFlex6000 Then
                        ' Frequency is at positions 5 to 15, e.g. "00014025000" gives 14025; the
                        ' transverter and digital offsets are added before the value is checked
                        ' and stored.
                        vfoafreq = Val(Mid(thestring, 5, 11)) / 1000
                        If IsConfirmedVFOAFrequency(vfoafreq + TrvrOffset + DigiOffset) = True Then
                            VFOAFrequency = vfoafreq + TrvrOffset + DigiOffset
                        End If
                        ' VFO-type interfaces skip the mode field here and take mode from ZZME
                        ' instead.
                        If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Select

                        ' Mode code at positions 32 to 33; "01" and "02" both map to USB, and
                        ' codes not listed (including "30") leave Mode unchanged.
                        Select Case Mid(thestring, 32, 2)
                            Case "00"
                                Mode = "LSB"
                            Case "01", "02"
                                Mode = "USB"
                            Case "03"
                                Mode = "CW-R"
                            Case "04"
                                Mode = "CW"
                            Case "05"
                                Mode = "FM"
                            Case "06"
                                Mode = "AM"
                            Case "07"
                                Mode = "AFSK-R"
                            Case "09"
                                Mode = "AFSK"
                        End Select
                        ' On kFlex without SO2R, the other radio object is given the same mode.
                        If Port.RadioType = kFlex Then
                            If AlleRelCommon.IsSO2R = False Then
                                OtherRadio.Mode = Mode
                            End If
                        End If
                        If oldmode <> Mode Then
                            RaiseModeChange()
                        End If
                    End If

                Case "ZZMD"
                    ' ZZMD and ZZME have opposite gates, so each interface type takes its mode
                    ' from only one of the two replies.
                    If RadioInterfaceType = RadioCodes.kVFORadio Then Exit Select

                    Select Case Mid(thestring, 5, 2)
                        Case "00"
                            Mode = "LSB"
                        Case "01", "02"
                            Mode = "USB"
                        Case "03"
                            Mode = "CW-R"
                        Case "04"
                            Mode = "CW"
                        Case "05"
                            Mode = "FM"
                        Case "06"
                            Mode = "AM"
                        Case "07"
                            Mode = "AFSK-R"
                        Case "09"
                            Mode = "AFSK"
                        Case "30"
                            Mode = "RTTY"
                    End Select
                    If oldmode <> Mode Then
                        RaiseModeChange()
                    End If

                Case "ZZME"
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then Exit Select

                    Select Case Mid(thestring, 5, 2)
                        Case "00"
                            Mode = "LSB"
                        Case "01", "02"
                            Mode = "USB"
                        Case "03"
                            Mode = "CW-R"
                        Case "04"
                            Mode = "CW"
                        Case "05"
                            Mode = "FM"
                        Case "06"
                            Mode = "AM"
                        Case "07"
                            Mode = "AFSK-R"
                        Case "09"
                            Mode = "AFSK"
                        Case "30"
                            Mode = "RTTY"
                    End Select
                    If oldmode <> Mode Then
                        RaiseModeChange()
                    End If

                Case "ZZFA"
                    ' ZZFA counts as a sign of life for the radio; ZZFB below updates VFO B
                    ' without that call.
                    IsRadioTimeout(RadioNr, False, False)
                    vfoafreq = Val(Mid(thestring, 5, 11)) / 1000
                    If IsConfirmedVFOAFrequency(vfoafreq + TrvrOffset + DigiOffset) = True Then
                        VFOAFrequency = vfoafreq + TrvrOffset + DigiOffset
                    End If

                Case "ZZFB"
                    vfobfreq = Val(Mid(thestring, 5, 11)) / 1000
                    If IsConfirmedVFOBFrequency(vfobfreq + TrvrOffset + DigiOffset) = True Then
                        VFOBFrequency = vfobfreq + TrvrOffset + DigiOffset
                    End If
                Case "ZZAG"
                    ' Three-digit gain field; Val returns 0 for non-numeric text, so a malformed
                    ' field gives 0.
                    AFGain = CShort(Val(Mid(thestring, 5, 3)))
                Case "ZZDE"
                    ' kFlex6000 reports diversity directly; other radios derive it from the stored
                    ' ZZSY and dual receive flags, so those replies must arrive first for this to
                    ' be current.
                    If Port.RadioType = kFlex6000 Then
                        IsDiversity = Mid(thestring, 5, 1) = "1"
                    Else
                        IsDiversity = LastZZSYFlag AndAlso LastDualReceiveFlag
                    End If

                Case "ZZSY"
                    If Port.RadioType <> kFlex6000 Then
                        LastZZSYFlag = Mid(thestring, 5, 1) = "1"
                    End If

                Case "ZZSW"
                    LastZZSWFlag = Mid(thestring, 5, 1) = "1"
                Case "ZZRS"
                    If Port.RadioType <> kFlex6000 Then
                        LastDualReceiveFlag = Mid(thestring, 5, 1) = "1"
                        IsDualReceive = LastDualReceiveFlag
                    End If

                Case "ZZMB"
                    If Port.RadioType = kFlex6000 Then
                        ' On kFlex6000, dual receive is on when this digit is "0", the inverse of
                        ' the other flags.
                        IsDualReceive = Mid(thestring, 5, 1) = "0"
                    End If
                Case "ZZMU"
                    If Port.RadioType <> kFlex6000 Then
                        LastDualReceiveFlag = Mid(thestring, 5, 1) = "1"
                        IsDualReceive = LastDualReceiveFlag
                    End If

                Case "ZZMG"
                    ' A level of 0 or an unparsable field is ignored and MicLevel keeps its
                    ' previous value.
                    If Val(Mid(thestring, 5, 3)) > 0 Then
                        MicLevel = CShort(Val(Mid(thestring, 5, 3)))
                    End If

                Case "ZZRG"
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        RITFrequency = Val(Mid(thestring, 5, 6)) / 1000
                    End If

                Case "ZZRT"
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        IsRITOn = Mid(thestring, 5, 1) = "1"
                        ' Turning RIT off also clears the offset, so a stale RITFrequency is not
                        ' kept.
                        If IsRITOn = False Then RITFrequency = 0
                    End If

                Case "ZZXS"
                    If RadioInterfaceType <> RadioCodes.kVFORadio Then
                        IsXITOn = Mid(thestring, 5, 1) = "1"
                    End If

                Case "ZZDX"
                    IsDaxOn = Mid(thestring, 5, 1) = "1"

                Case Else

            End Select

        Catch ex As Exception
            ' Logs the raw reply before handling the error; any fields set before the failure stay
            ' set.
            LogError("InterpretFlexResponse - ErrRtn: " & FormatString(aStr), "", False)
            HandleCatError(ex)
        End Try


    End Sub


End Class
End Namespace
