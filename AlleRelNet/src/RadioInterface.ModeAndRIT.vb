' Switches a radio between operating modes and toggles RIT and XIT by choosing per-radio command
' text from the RadioCodes tables and handing it to Output or to the command manager.
' OpenCloseDigi runs when the mode changes. For CW or SSB it closes the digital port unless that
' radio's digital interface is loading. For RTTY or PSK it reloads the port, reads back the mode
' ModeClass now holds for the radio, and forces SetMode with it. SetMode normalises the requested
' mode, skips an unchanged mode unless forced, builds the command, dispatches it by radio-type
' family, then records Mode and raises ModeChange. The RIT and XIT toggles pick the on or off code
' from the current flag and then call GetInformation.
Imports System.IO.Ports


Namespace AlleRel.Net
Partial Public Class RadioInterface

#Region "Public Functions"
    ''' <summary>
    ''' Every path returns ret, which is never reassigned, so the result is always an empty string.
    ''' The work is done through the entry window, ModeClass, SetMode and the digital interfaces.
    ''' Spotfrequency defaults to 0.0 and is passed unchanged to SetaDigitalFrequency.
    ''' </summary>
    Friend Function OpenCloseDigi(ByRef amode As String, Optional ByRef Spotfrequency As Double = 0.0) As String


        Dim ret As String = ""
        Dim radioobject As Object
        ' The Radio interface is about to be inned or turned to a different mode


        Select Case amode
            ' A radio whose digital interface exists and reports LOADING returns here with nothing
            ' closed. A missing interface, or a RadioNr other than 1 or 2, goes straight on to
            ' closing the port.
            Case "CW", "USB", "LSB"
                Select Case RadioNr
                    Case 1
                        If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                            If DigitalMMTYIo.DigitalInterface1.LOADING = True Then
                                Return ret
                            End If

                        End If
                    Case 2
                        If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                            If DigitalMMTYIo.DigitalInterface2.LOADING = True Then
                                Return ret
                            End If
                        End If
                End Select


                AlleRelCommon.Station.EntryWindowFor(RadioNr).CloseDigitalPortforModeChange()
            ' The port is going to be used for something else.  Before we toss you overboard,
            ' Place the real frequency back on the display.
            Case "RTTY", "PSK31", "PSK63", "PSK125", "PSK250"
                ' In every inner branch the same three steps run: reload the port for amode, read
                ' ModeClass.RadioMode(RadioNr, -1), and pass that to SetMode with force True. The
                ' command is therefore resent even when Me.Mode already matches. A RadioNr other
                ' than 1 or 2 does nothing for digital modes.
                Select Case RadioNr
                    Case 1
                        If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then

                            ' The five cases are identical, and the outer Case already limits
                            ' amode to these names, so one of them always runs.
                            Select Case amode
                                Case "RTTY"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)
                                Case "PSK31"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)
                                Case "PSK63"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)
                                Case "PSK125"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)
                                Case "PSK250"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)
                            End Select
                            If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                                DigitalMMTYIo.DigitalInterface1.SetaDigitalFrequency(Spotfrequency)
                            End If

                        Else
                            ' No interface existed before this reload. OpeningDI1 is set True only
                            ' on this path and only if the reload left an interface in place; it
                            ' is never set when one already existed.
                            AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                            radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                            SetMode(CStr(radioobject), True)
                            If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                                DigitalMMTYIo.OpeningDI1 = True
                                DigitalMMTYIo.DigitalInterface1.SetaDigitalFrequency(Spotfrequency)
                            End If
                        End If
                    ' Radio 2 mirrors radio 1 step for step, using DigitalInterface2 and
                    ' OpeningDI2.
                    Case 2
                        If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                            Select Case amode
                                Case "RTTY"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)
                                Case "PSK31"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)

                                Case "PSK63"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)

                                Case "PSK125"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)

                                Case "PSK250"
                                    AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                                    radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                                    SetMode(CStr(radioobject), True)

                            End Select
                            If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                                DigitalMMTYIo.DigitalInterface2.SetaDigitalFrequency(Spotfrequency)
                            End If
                        Else
                            AlleRelCommon.Station.EntryWindowFor(RadioNr).ReInitializeDigitalPortorLoad(amode)
                            radioobject = AlleRelCommon.ModeClass.RadioMode(RadioNr, -1)
                            SetMode(CStr(radioobject), True)
                            If DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                                DigitalMMTYIo.OpeningDI2 = True
                                DigitalMMTYIo.DigitalInterface2.SetaDigitalFrequency(Spotfrequency)
                            End If
                        End If
                End Select
        End Select

        Return ret

    End Function
    ''' <summary>
    ''' Returns the upper-cased, trimmed mode with SSB resolved. The value is captured before CW
    ''' becomes CW-R, so "cw" returns "CW" even on a reversed radio. The return is empty for blank
    ''' input or when an exception is thrown before that point. Exceptions go to HandleError and
    ''' never reach the caller.
    ''' </summary>
    Friend Function SetMode(ByRef amode As String, Optional ByRef force As Boolean = False, Optional ByRef UseCmdManager As Boolean = True) As String


        Dim mycmd As Object = ""
        Dim msg As Byte()

        Dim rettext As String
        rettext = ""
        Try

            ' Not quite sure why this is needed
            Dim temp As String = UCase(amode).Trim
            ' Blank or whitespace input leaves rettext empty and sends nothing; no ModeChange is
            ' raised.
            If temp.Length < 1 Then
                Exit Try
            End If
            ' SSB is resolved from the current frequency. 7050 is below 8000.0 and becomes LSB,
            ' while 14200 and exactly 8000.0 become USB.
            If temp = "SSB" Then
                If Frequency() < 8000.0 Then
                    temp = "LSB"
                Else
                    temp = "USB"
                End If
            End If


            rettext = temp
            ' Without a radio only local state changes: Mode, the FreqMgr entry for VFOAFrequency
            ' when a FreqMgr exists, the interrupt and the event. The CW-R mapping is not applied
            ' on this path.
            If RadioInterfaceType = RadioCodes.kNoRadio Then
                Me.Mode = temp

                If (IsNothing(FreqMgr)) Then

                Else
                    FreqMgr.AddReplace(Mode, VFOAFrequency, "")
                End If
                InitiateInterrupt()
                RaiseEvent ModeChange()
                Exit Try

            End If


            ' Reversal is applied before the equality test. A reversed radio therefore stores CW-R
            ' in Me.Mode, and a later request for CW compares equal to it.
            If temp = "CW" Then
                If AlleRelCommon.IsReverseCw(RadioNr) Then
                    temp = "CW-R"
                End If
            End If

            ' Don't bother to set the radio if we are already in the specified mode
            If Me.Mode = temp Then

                ' Without force, an unchanged mode exits with no output and no event.
                ' OpenCloseDigi passes True to get past this check.
                If force = False Then
                    Exit Try


                End If
            End If


            ' Select Case takes the first match, so kIC735 and kOmniVI get the bare mode code even
            ' if their values lie inside kMinIcom To kMaxIcom. A mode not listed here leaves mycmd
            ' as an empty string, which is still handed on below.
            Select Case temp
                Case "CW"
                    ' kOrion sends the mode code and a bandwidth code joined by a carriage return.
                    ' The Icom range sends one code chosen by IsBandwidthNarrow, and for CW the
                    ' wide choice is sCWMode itself.
                    Select Case Port.RadioType
                        Case kIC735, kOmniVI
                            mycmd = RadioCodes.sCWMode(RadioNr)
                        Case kOrion
                            If IsBandwidthNarrow Then
                                mycmd = RadioCodes.sCWMode(RadioNr) & vbCr & RadioCodes.sCWNarrow(RadioNr)
                            Else
                                mycmd = RadioCodes.sCWMode(RadioNr) & vbCr & RadioCodes.sCWWide(RadioNr)
                            End If
                        Case kMinIcom To kMaxIcom
                            If IsBandwidthNarrow Then
                                mycmd = RadioCodes.sCWNarrow(RadioNr)
                            Else
                                mycmd = RadioCodes.sCWMode(RadioNr)
                            End If
                        Case Else
                            mycmd = RadioCodes.sCWMode(RadioNr)
                    End Select
                ' CW-R uses exactly the same codes as CW, so the reversal is not carried in the
                ' command text.
                Case "CW-R"
                    Select Case Port.RadioType
                        Case kIC735, kOmniVI
                            mycmd = RadioCodes.sCWMode(RadioNr)
                        Case kOrion
                            If IsBandwidthNarrow Then
                                mycmd = RadioCodes.sCWMode(RadioNr) & vbCr & RadioCodes.sCWNarrow(RadioNr)
                            Else
                                mycmd = RadioCodes.sCWMode(RadioNr) & vbCr & RadioCodes.sCWWide(RadioNr)
                            End If
                        Case kMinIcom To kMaxIcom
                            If IsBandwidthNarrow Then
                                mycmd = RadioCodes.sCWNarrow(RadioNr)
                            Else
                                mycmd = RadioCodes.sCWMode(RadioNr)
                            End If
                        Case Else
                            mycmd = RadioCodes.sCWMode(RadioNr)
                    End Select
                ' For the Icom range only the SSB bandwidth code is sent, never sUSBMode. The same
                ' pattern applies to LSB with the LSB bandwidth codes.
                Case "USB"
                    Select Case Port.RadioType
                        Case kIC735, kOmniVI
                            mycmd = RadioCodes.sUSBMode(RadioNr)
                        Case kOrion
                            If IsBandwidthNarrow Then
                                mycmd = RadioCodes.sUSBMode(RadioNr) & vbCr & RadioCodes.sSSBNarrow(RadioNr)
                            Else
                                mycmd = RadioCodes.sUSBMode(RadioNr) & vbCr & RadioCodes.sSSBWide(RadioNr)
                            End If
                        Case kMinIcom To kMaxIcom
                            If IsBandwidthNarrow Then
                                mycmd = RadioCodes.sSSBNarrow(RadioNr)
                            Else
                                mycmd = RadioCodes.sSSBWide(RadioNr)
                            End If
                        Case Else
                            mycmd = RadioCodes.sUSBMode(RadioNr)
                    End Select
                Case "LSB"
                    Select Case Port.RadioType
                        Case kIC735, kOmniVI
                            mycmd = RadioCodes.sLSBMode(RadioNr)
                        Case kOrion
                            If IsBandwidthNarrow Then
                                mycmd = RadioCodes.sLSBMode(RadioNr) & vbCr & RadioCodes.sLSBNarrow(RadioNr)
                            Else
                                mycmd = RadioCodes.sLSBMode(RadioNr) & vbCr & RadioCodes.sLSBWide(RadioNr)
                            End If
                        Case kMinIcom To kMaxIcom
                            If IsBandwidthNarrow Then
                                mycmd = RadioCodes.sLSBNarrow(RadioNr)
                            Else
                                mycmd = RadioCodes.sLSBWide(RadioNr)
                            End If
                        Case Else
                            mycmd = RadioCodes.sLSBMode(RadioNr)
                    End Select
                ' Digital, AM and FM modes use one table entry for every radio type, with no
                ' bandwidth variant.
                Case "RTTY"
                    mycmd = RadioCodes.sRTTYMode(RadioNr)
                Case "RTTY-R"
                    mycmd = RadioCodes.sRTTYrMode(RadioNr)
                Case "PSK"
                    mycmd = RadioCodes.sPSKMode(RadioNr)
                Case "PSK-R"
                    mycmd = RadioCodes.sPSKrMode(RadioNr)
                Case "AFSK"
                    mycmd = RadioCodes.sAFSKMode(RadioNr)
                Case "AFSK-R"
                    mycmd = RadioCodes.sAFSKrMode(RadioNr)
                Case "AM"
                    mycmd = RadioCodes.sAMMode(RadioNr)
                Case "FM"
                    mycmd = RadioCodes.sFMMode(RadioNr)
            End Select

            ' For an Elecraft K3 / K3s the compmand format is identical to the format for USB or LSB
            ' So when we send a MM command we retrurn a SM command.

            If Port.RadioType = kOrion AndAlso RadioInterfaceType = RadioCodes.kVFORadio Then
                ' This applies only to kOrion with a kVFORadio interface. Every "MM" substring in
                ' the command becomes "SM".
                mycmd = Replace(mycmd, "MM", "SM")
            End If


            ' If the port is a LPT port, then we want an array instead of string
            Select Case Port.RadioType
                ' A kVFORadio command that is not a string is copied element by element into a
                ' byte array. Element 3 gets its high bit set, so 0x05 becomes 0x85. The array
                ' needs at least four elements; a shorter one throws, lands in HandleError, and
                ' leaves Mode unchanged.
                Case kMinYaesu To kMaxYaesu

                    If RadioInterfaceType = RadioCodes.kVFORadio AndAlso TypeName(mycmd) <> "String" Then

                        ReDim msg(UBound(mycmd))
                        Dim I As Int16
                        For I = 0 To UBound(mycmd)
                            msg(I) = mycmd(I)
                        Next
                        ' Turn on active low DCD bit to mute transmitter.
                        msg(3) = msg(3) Or &H80  ' Turn on active low 

                        Output(msg)
                    Else
                        Output(mycmd)
                    End If


                    ' If the port is a Yaesu, then we want to send the mode to the command manager
                    ' unless there isn't one.  This is used by something like the K3 that outputs
                    ' multiple commands for the mode change.
                Case kMinIcom To kMaxIcom
                    ' With no CmdManager the method exits before Mode is updated or ModeChange is
                    ' raised. It still returns rettext.
                    If IsNothing(CmdManager) Then
                        Exit Try

                    End If
                    ' Entries under key 2 are removed even when the command is then sent directly.
                    ' Repeated calls therefore never leave more than one mode command under that
                    ' key. ClearRIT uses key 4, so it is not affected.
                    CmdManager.RemoveAll(2)
                    If UseCmdManager = True Then

                        CmdManager.Add(2, mycmd, "")
                    Else
                        Output(mycmd)
                    End If


                ' Hamlib commands are sent with a line feed appended.
                Case kHamlib
                    Output(mycmd & vbLf)
                Case Else   ' Send everything else out unchanged.
                    ' String commands, and anything not named "Variant()", are sent only when Len
                    ' is above zero. An unknown mode's empty command is therefore dropped here,
                    ' while the "Variant()" case is sent without a length test.
                    Select Case TypeName(mycmd)
                        Case "String"
                            If Len(mycmd) > 0 Then
                                Output(mycmd)
                            End If
                        Case "Variant()"
                            Output(mycmd)
                        Case Else
                            If Len(mycmd) > 0 Then
                                Output(mycmd)
                            End If
                    End Select
            End Select

            ' Mode is recorded only after the command has been handed out. A throw anywhere above
            ' leaves the previous mode and raises no event.
            Me.Mode = temp
            RaiseEvent ModeChange()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

        Return rettext

    End Function
    ''' <summary>
    ''' Nothing happens unless the table holds a radio code for this radio. Icom radios queue the
    ''' code under key 4 and drop it silently when there is no CmdManager. Unlike the toggles,
    ''' GetInformation is not called afterwards.
    ''' </summary>
    Public Sub ClearRIT()
        If IsRadioCode(RadioCodes.sClearRIT(RadioNr)) Then
            If IsIcom() Then
                If Not IsNothing(CmdManager) Then
                    CmdManager.Add(4, RadioCodes.sClearRIT(RadioNr), "")
                End If
            Else
                Output(RadioCodes.sClearRIT(RadioNr))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both the on and off codes must be radio codes, or nothing is sent. IsRITOn is not flipped
    ''' here; GetInformation is called after the output. There is no Port check, unlike ToggleXIT.
    ''' </summary>
    Public Sub ToggleRIT()
        If IsRadioCode(RadioCodes.sRITOn(RadioNr)) AndAlso IsRadioCode(RadioCodes.sRITOff(RadioNr)) Then
            If IsRITOn Then
                Output(RadioCodes.sRITOff(RadioNr))
            Else
                Output(RadioCodes.sRITOn(RadioNr))
            End If
            GetInformation()
        End If
    End Sub
    Public Sub ToggleXIT()

        ' Returns immediately when there is no Port, before any code lookup.
        If IsNothing(Port) Then Exit Sub
        If IsRadioCode(RadioCodes.sXITOff(RadioNr)) AndAlso IsRadioCode(RadioCodes.sXITOn(RadioNr)) Then
            If IsXITOn Then
                Output(RadioCodes.sXITOff(RadioNr))
            Else
                Output(RadioCodes.sXITOn(RadioNr))
            End If
            GetInformation()
            ' After GetInformation, only kOrion also flips IsXITOn locally, so the next toggle
            ' picks the opposite code.
            If Port.RadioType = kOrion Then
                IsXITOn = Not IsXITOn

            End If
        End If



    End Sub
#End Region
End Class
End Namespace
