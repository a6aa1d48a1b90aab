' Handles split switching, frequency selection and state broadcasting for one radio. SetSplit
' sends model-specific split or TX-VFO commands, either queued through CmdManager or written with
' Output. It then updates IsSplit, also on OtherRadio for relay and VFO radios, and calls
' InitiateInterrupt. InitiateInterrupt reports antenna changes, calls BroadcastInfoIfEnabled,
' raises RadioInterrupt and checks for spots when Frequency() moves. Frequency, RadioFrequency and
' SplitFrequency choose between VFOAFrequency and VFOBFrequency from RadioInterfaceType,
' Port.RadioType and IsVFOA. BroadcastInfoIfEnabled sends XMLDescription only when a tracked value
' differs from the last one it recorded.
Imports System.Data.SQLite
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports Microsoft.VisualBasic.DateInterval
Imports NorveNix.SharedCode
Imports AlleRel.Net.AlleRelCommon
Imports AlleRel.Net.SQLiteCommand

Namespace AlleRel.Net
    Partial Public Class RadioInterface

#Region "Class Variable Declarations"
#End Region

#Region " Common method declarations "

        ''' <summary>
        ''' Tells Radio to transmit in Split mode.
        ''' </summary>
        ''' <remarks></remarks>
        Sub SetSplit(ByRef aBool As Boolean)
            'code to annouce SPLIT status when (de)activated.
            If aBool = True Then
                ' The announcement runs only when split is being turned on, and it comes before
                ' the RIG early exit, so it plays for every interface type.
                If IsPlayIsSplitEnabled Then
                    StartCwAnnounce("ISSPLIT")
                End If
            End If
            ' A RIG interface only records the flag and raises the interrupt: no command is sent,
            ' and OtherRadio is left unchanged.
            If RadioInterfaceType = RadioInterfaceTypes.RIG Then
                IsSplit = aBool
                InitiateInterrupt()
                Exit Sub
            End If

            ' When the radio has a split-on command, it is used. Otherwise split is done by moving
            ' transmit to the other VFO with the sVFOATx and sVFOBTx commands further down.
            If IsRadioCode(sSplitOn(CInt(RadioNr))) Then
                Dim aPort As Short

                If aBool = True Then ' going to SPLIT ?
                    aPort = Port.RadioType
                    ' Radio types 300 to 499 are queued through CmdManager with first argument 5,
                    ' not written directly with Output.
                    If aPort >= 300 And aPort <= 499 Then
                        ' For a kVFORadio that has a dual-receive command the sense is inverted:
                        ' turning split on sends the split-off command.
                        If RadioInterfaceType = RadioCodes.kVFORadio _
                            AndAlso IsRadioCode(sDualRxOn(CInt(RadioNr))) Then
                            If Not IsNothing(CmdManager) Then CmdManager.Add(5, sSplitOff(CInt(RadioNr)), "")
                        Else
                            ' On IC7610 and IC7760, diversity is switched off before split is
                            ' enabled. The other radio's flag is cleared too unless IsSO2R is set.
                            If Port.RadioType = kIC7610 _
                                OrElse Port.RadioType = kIC7760 Then
                                If IsDiversity Then
                                    CmdManager.Add(3, sDiversityOff(CInt(RadioNr)), "")
                                    IsDiversity = False
                                    If IsSO2R = False Then
                                        OtherRadio.IsDiversity = False
                                    End If
                                End If
                            End If
                            If Not IsNothing(CmdManager) Then CmdManager.Add(5, sSplitOn(CInt(RadioNr)), "")
                        End If
                    ElseIf aPort = 255 Or aPort = 256 Then
                        If RadioInterfaceType = RadioCodes.kVFORadio Then
                            Output(sSplitOff(CInt(RadioNr)))
                        Else
                            Output(sSplitOn(CInt(RadioNr)))
                        End If
                    Else
                        Output(sSplitOn(CInt(RadioNr)))
                    End If
                Else
                    ' going to Simplex
                    aPort = Port.RadioType
                    ' Going back to simplex mirrors the branches above, with every on and off
                    ' command swapped.
                    If aPort >= 300 And aPort <= 499 Then
                        If RadioInterfaceType = RadioCodes.kVFORadio _
                            AndAlso IsRadioCode(sDualRxOn(CInt(RadioNr))) Then
                            If Not IsNothing(CmdManager) Then CmdManager.Add(5, sSplitOn(CInt(RadioNr)), "")
                        Else
                            If Not IsNothing(CmdManager) Then CmdManager.Add(5, sSplitOff(CInt(RadioNr)), "")
                        End If
                    ElseIf aPort = 255 Or aPort = 256 Then
                        If RadioInterfaceType = RadioCodes.kVFORadio Then
                            Output(sSplitOn(CInt(RadioNr)))
                        Else
                            Output(sSplitOff(CInt(RadioNr)))
                        End If
                    Else
                        Output(sSplitOff(CInt(RadioNr)))
                    End If
                End If
            Else
                ' Without a split command the choice is made from IsVFOA. Example: turning split
                ' on with VFO A selected sends sVFOBTx, while returning to simplex with A selected
                ' sends sVFOATx, so transmit follows the receive VFO.
                If aBool And IsVFOA Then
                    Output(sVFOBTx(CInt(RadioNr)))
                ElseIf aBool And (Not IsVFOA) Then
                    Output(sVFOATx(CInt(RadioNr)))
                ElseIf Not aBool And IsVFOA Then
                    Output(sVFOATx(CInt(RadioNr)))
                ElseIf Not aBool And (Not IsVFOA) Then
                    Output(sVFOBTx(CInt(RadioNr)))
                End If
            End If

            ' State is stored only after the commands are issued. For relay and VFO radios both
            ' interface objects describe one rig, so OtherRadio gets the same flag and its own
            ' interrupt.
            IsSplit = aBool
            If RadioInterfaceType = RadioCodes.kRelayRadio Or RadioInterfaceType = RadioCodes.kVFORadio Then OtherRadio.IsSplit = aBool
            InitiateInterrupt()
            If RadioInterfaceType = RadioCodes.kRelayRadio Or RadioInterfaceType = RadioCodes.kVFORadio Then OtherRadio.InitiateInterrupt()
        End Sub

        ''' <summary>
        ''' Returns the VFO on which the user is entering data (VFOA when not in SPLIT), or when the radio is monitoring spots (A-only radio), or when VFOB has not yet been assigned a frequency or mode (e.g. K3 not set to SO2R)
        ''' <para>In SPLIT mode the frequency displayed in the entrycon is the TX frequency and VFOB is the RX frequency</para>
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>This method is not the same as the Radio UI code</remarks>
        Function Frequency() As Double
            'This is used in a number of places (txradio, update entry window) to make the display show the correct frequency
            Frequency = VFOAFrequency

            ' The result starts as VFOAFrequency. RIG and unlisted interface types keep that
            ' value.
            Select Case RadioInterfaceType
                Case RadioInterfaceTypes.RIG
                Case RadioCodes.kNormalRadio 'SO2RDirect
                    Select Case Port.RadioType
                        ' These listed models always report VFOAFrequency here, whatever IsVFOA
                        ' says.
                        Case kFT817, kFT840, kFT847, kFT857, kFT890, kFT897, kFT900, kFT990, kFT990_1p2, kFT1000, kFT1000MP
                            'for VFOB == A, K3 only answers on the command queried.
                        Case Else
                            ' Side effect: the first time VFO B is selected with VFOBFrequency
                            ' still 0, VFOBFrequency is seeded from A. Example: A = 14025 and B =
                            ' 0 sets B to 14025 and returns 14025.
                            If Not (IsVFOA) Then
                                ' this is only done once to store initially VFOB frequency. 
                                If VFOBFrequency = 0 Then VFOBFrequency = VFOAFrequency
                                Frequency = VFOBFrequency
                            End If
                    End Select
                ' A VFO radio always shows VFOBFrequency, whatever IsVFOA says.
                Case RadioCodes.kVFORadio
                    'in all SO2R modes:
                    'ElecraftK3, YaesuFT2000 always set VFOB mode.
                    'K3 K3S vfoB mode set at initialization. (Yaesu FT2000 can not by done)
                    Frequency = VFOBFrequency
            End Select
        End Function

        Public Function RadioFrequency() As Double
            RadioFrequency = 0
            ' Removes transverter and digital offsets from the displayed value. Upper-side modes
            ' subtract the signed sum, lower-side modes add its absolute value. Example: VFOA
            ' 14070 with offsets 0 and 1.5 gives 14068.5 in USB and 14071.5 in LSB. A mode in
            ' neither list leaves the result at 0.
            If (TrvrOffset + DigiOffset) <> 0 Then
                Select Case Mode
                    Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                        RadioFrequency = VFOAFrequency - TrvrOffset - DigiOffset
                    Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                        RadioFrequency = VFOAFrequency + Math.Abs(TrvrOffset + DigiOffset)
                End Select
            Else
                RadioFrequency = VFOAFrequency
            End If

            ' The same VFO selection as Frequency() applies, with the same offset rule, except
            ' that VFOBFrequency is never seeded here.
            Select Case RadioInterfaceType
                Case RadioInterfaceTypes.RIG
                Case RadioCodes.kNormalRadio 'SO2RDirect
                    Select Case Port.RadioType
                        Case kFT817, kFT840, kFT847, kFT857, kFT890, kFT897, kFT900, kFT990, kFT990_1p2, kFT1000, kFT1000MP
                            'for VFOB == A, K3 only answers on the command queried.
                        Case Else
                            If Not (IsVFOA) Then
                                If (TrvrOffset + DigiOffset) <> 0 Then
                                    Select Case Mode
                                        Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                            RadioFrequency = VFOBFrequency - TrvrOffset - DigiOffset
                                        Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                            If Not (IsVFOA) Then
                                                RadioFrequency = VFOBFrequency + Math.Abs(TrvrOffset + DigiOffset)
                                            End If
                                    End Select
                                Else
                                    If Not (IsVFOA) Then RadioFrequency = VFOBFrequency
                                End If
                            End If
                    End Select
                ' A VFO radio always converts VFOBFrequency, with the same mode-dependent offset
                ' rule.
                Case RadioCodes.kVFORadio
                    ' in all SO2R modes:
                    'ElecraftK3, YaesuFT2000 always set VFOB mode.
                    'K3 K3S vfoB mode set at initialization. (Yaesu FT2000 can not by done)

                    If (TrvrOffset + DigiOffset) <> 0 Then
                        Select Case Mode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                RadioFrequency = VFOBFrequency - TrvrOffset - DigiOffset
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                RadioFrequency = VFOBFrequency + Math.Abs(TrvrOffset + DigiOffset)
                        End Select
                    Else
                        RadioFrequency = VFOBFrequency
                    End If
            End Select
        End Function

        Public Function SplitFrequency() As Double
            ' See similar code in VFOForXmit();
            SplitFrequency = 0

            ' The starting value is the VFO that Frequency() would normally show: B for a VFO
            ' radio, A otherwise.
            If RadioInterfaceType = RadioCodes.kVFORadio Then
                SplitFrequency = VFOBFrequency
            Else
                SplitFrequency = VFOAFrequency
            End If

            ' In split, RIG and SO2RDirect switch to VFO B only when A is selected, so with B
            ' selected the result stays VFOAFrequency. A relay radio uses B, and a VFO radio flips
            ' to A.
            If IsSplit Then
                Select Case RadioInterfaceType
                    Case RadioInterfaceTypes.RIG, RadioInterfaceTypes.SO2RDirect
                        If IsVFOA Then
                            SplitFrequency = VFOBFrequency
                        End If
                    Case RadioCodes.kRelayRadio
                        SplitFrequency = VFOBFrequency
                    Case RadioCodes.kVFORadio
                        SplitFrequency = VFOAFrequency
                End Select
            End If

        End Function
        Function MHz() As Integer
            ' When Frequency() is above the value BandTop returns for it, that value is used.
            ' Otherwise the frequency is rounded by CLng and integer-divided by 1000. Example:
            ' 14025.3 gives 14025 \ 1000 = 14.
            If Frequency() > BandTop(Frequency(), "") Then
                MHz = CInt(BandTop(Frequency(), ""))
            Else
                MHz = CInt(CLng(Frequency()) \ 1000)
            End If
        End Function

        Public Function DXSpiderString() As String
            ' Produces text of the form "on <bottom>/<top>", with both band limits formatted
            ' without decimals.
            DXSpiderString = "on " + Microsoft.VisualBasic.Strings.Format(BandBottom(Frequency(), ""), "0") + "/" + Microsoft.VisualBasic.Strings.Format(BandTop(Frequency(), ""), "0")
        End Function


        ''' <summary>
        ''' SPLIT itnerrupt handler
        ''' </summary>
        ''' <remarks>
        ''' 2019-06-22. Interrupt handler moved to radio interface itself
        ''' </remarks>
        Sub InitiateInterrupt()

            Dim s As String
            ' Static locals in this instance method keep their value between calls. The starting
            ' value of -1 makes the first call report the antenna.
            Static oldantennamap As Short = -1

            ' Antenna Interrupt notification
            If oldantennamap <> AntennaCode Then
                s = AlleRelCommon.AntennaMapper.AntennaNameFor(AntennaCode)
                ' The placeholder name is not shown on the status line.
                If s = "No Antenna Defined" Then
                Else
                    AlleRelCommon.ShowStatus(s, False, False, RadioNr, False)
                End If
                oldantennamap = AntennaCode
            End If
            ' 20180517 broadcast radio setup if true
            BroadcastInfoIfEnabled()

            ' Raise the event to be caught by others
            RaiseEvent RadioInterrupt()

            ' Check for a 'moved' radio (band or whatever)
            Static Dim oldFreq As Double = 0

            ' A spot check is raised only when the frequency changed since the previous call and
            ' TimeGetTime() has passed nextPSQSYUpdate.
            If Frequency() <> oldFreq Then
                If TimeGetTime() > nextPSQSYUpdate Then
                    Station.RaiseCheckForSpotAtFrequency(Frequency(), RadioNr, False, True)
                End If
            End If
            ' oldFreq is updated even when the time check failed, so a change made during that
            ' hold-off is not checked again on a later call.
            oldFreq = Frequency()
        End Sub

        ''' <summary>
        ''' Shares radio interface information with other CYRETEC+ stations, for example the radio server can send this to a packet cluster server for display in a browser-based radio monitor
        ''' </summary>
        ''' <param name="force">Set this to True to force the radio interface information to be sent regardless</param>
        Public Sub BroadcastInfoIfEnabled(Optional ByRef force As Boolean = False)
            ' These statics hold the last state compared and saved below, kept per RadioInterface
            ' object, and are the basis for change detection.
            Static lastXMLFrequency As Double
            Static lastXMLTXFrequency As Double
            Static lastXMLMode As String
            Static lastXMLOp As String
            Static lastXMLRunSP As Boolean
            Static lastXMLAnt As Short
            Static lastXMLFocusRadio As Integer
            Static lastXMLIsStereo As Boolean
            Static lastXMLActiveRadioNr As Integer
            Static lastXMLActiveIsSplit As Boolean
            Static lastXMLAuxAnt As Integer
            Static lastXMLAuxAntName As String
            Static lastXMLConnected As Boolean

            ' Check UDP broadcast
            If IsNotObject(N1MMIF) Then Exit Sub
            ' FKeyCaption is refreshed on every enabled call, but it is not among the compared
            ' values, so a caption change alone does not trigger a send.
            If N1MMIF.IsBroadcastRadio = True Then
                FKeyCaption = Station.EntryWindowFor(RadioNr).dispmsg
                Dim isChanged As Boolean = force
                ' In SO1V operation radio 2 never broadcasts.
                If IsSO1V Then
                    If RadioNr = 2 Then Exit Sub
                End If
                Dim ew = Station.EntryWindowFor(RadioNr)

                ' Check for changes
                If lastXMLFrequency <> Frequency() Then isChanged = True
                ' Each comparison below can set isChanged. The force parameter starts it as True,
                ' so a forced call always passes the check.
                If lastXMLTXFrequency <> TXFreq() Then isChanged = True
                If lastXMLMode <> Mode Then isChanged = True
                If lastXMLOp <> CurrentOperator Then isChanged = True
                If lastXMLRunSP <> ew.RunBox.Checked Then isChanged = True
                If lastXMLAnt <> AntennaCode Then isChanged = True
                If lastXMLFocusRadio <> Station.FocusWindowNr Then isChanged = True
                ' The stereo state is the text after the first character of oldstereovalue,
                ' compared case-insensitively with "TRUE".
                If lastXMLIsStereo <> (oldstereovalue.Substring(1).ToUpper = "TRUE") Then isChanged = True
                If lastXMLActiveRadioNr <> Station.ActiveRadio.RadioNr Then isChanged = True
                If lastXMLActiveIsSplit <> Station.ActiveRadio.IsSplit Then isChanged = True
                If lastXMLAuxAnt <> Antsel Then isChanged = True
                If lastXMLAuxAntName <> AntselName Then isChanged = True
                If lastXMLConnected <> IsConnected() Then isChanged = True
                ' Return if nothing changed
                If isChanged = False Then Exit Sub
                ' Save non-frequency states
                lastXMLFrequency = Frequency()
                ' The snapshot is saved before the validity checks below. So when Mode is Nothing
                ' or a frequency is 0, the state still counts as recorded and is not sent until it
                ' changes again.
                lastXMLTXFrequency = TXFreq()
                lastXMLMode = Mode
                lastXMLOp = CurrentOperator
                lastXMLRunSP = ew.RunBox.Checked
                lastXMLAnt = AntennaCode

                lastXMLFocusRadio = Station.FocusWindowNr
                lastXMLIsStereo = (oldstereovalue.Substring(1).ToUpper = "TRUE")
                lastXMLActiveRadioNr = Station.ActiveRadio.RadioNr
                lastXMLActiveIsSplit = Station.ActiveRadio.IsSplit
                lastXMLAuxAnt = Antsel
                lastXMLAuxAntName = AntselName
                lastXMLConnected = IsConnected()

                ' A state with no mode or a zero receive or transmit frequency is never broadcast.
                If Mode Is Nothing Then Exit Sub
                If Frequency() = 0 Then Exit Sub
                If TXFreq() = 0 Then Exit Sub

                ' The XML is built only after a change has been found and the values checked, then
                ' handed to N1MMIF.
                N1MMIF.BroadcastRadioIfEnabled(XMLDescription())
                ' 2019-07-08 update radio UI to reflect operational state, SO2V on SO1V is excepted
                InvokeIfRequired(ew, Sub()
                                     End Sub)
            End If
        End Sub

        Public Function XMLDescription() As String
            Dim aStr As String = ""

            XMLDescription = ""
            Try
                Using ms As New MemoryStream()
                    ' The writer wraps the in-memory stream, and the stream's bytes become the
                    ' returned text.
                    Dim xw As XmlWriter = NewWriter(ms)
                    With xw
                        .WriteStartElement("RadioInfo")
                        WriteXMLElement(xw, "app", "CYRETEC")
                        WriteXMLElement(xw, "StationName", WebUtility.HtmlEncode(Utility.LocalHostName()))
                        WriteXMLElement(xw, "RadioNr", CInt(RadioNr))
                        ' Frequencies are multiplied by 100 and written as whole numbers. Example:
                        ' 14025.3 becomes "1402530".
                        WriteXMLElement(xw, "Freq", Microsoft.VisualBasic.Strings.Format(Frequency() * 100, "0"))
                        WriteXMLElement(xw, "TXFreq", Microsoft.VisualBasic.Strings.Format(TXFreq() * 100, "0"))
                        WriteXMLElement(xw, "Mode", Mode)
                        WriteXMLElement(xw, "mycall", Station.MyCall)
                        WriteXMLElement(xw, "OpCall", CurrentOperator)
                        WriteXMLElement(xw, "IsRunning", Station.EntryWindowFor(RadioNr).btnRun.Checked)
                        ' FocusEntry writes the focus window handle as text, while EntryWindowHwnd
                        ' writes this radio's entry window handle converted with CInt.
                        WriteXMLElement(xw, "FocusEntry", Station.FocusWindow.Handle.ToString)

                        WriteXMLElement(xw, "EntryWindowHwnd", CInt(Station.EntryWindowFor(RadioNr).Handle))
                        WriteXMLElement(xw, "Antenna", CInt(AntennaCode))
                        WriteXMLElement(xw, "Rotors", AntennaMapper.PortFor(Station.RadioFor(RadioNr).AntennaCode))
                        WriteXMLElement(xw, "FocusRadioNr", Station.FocusWindowNr.ToString)
                        WriteXMLElement(xw, "IsStereo", oldstereovalue.Substring(1))
                        ' IsSplit and ActiveRadioNr describe Station.ActiveRadio, not necessarily
                        ' this radio.
                        WriteXMLElement(xw, "IsSplit", Station.ActiveRadio.IsSplit)
                        WriteXMLElement(xw, "ActiveRadioNr", CInt(Station.ActiveRadio.RadioNr))

                        ' IsTransmitting is the inverse of isRX.
                        WriteXMLElement(xw, "IsTransmitting", Not isRX)
                        WriteXMLElement(xw, "FunctionKeyCaption", FKeyCaption)
                        WriteXMLElement(xw, "RadioName", name)
                        WriteXMLElement(xw, "AuxAntSelected", Antsel)
                        WriteXMLElement(xw, "AuxAntSelectedName", AntselName)
                        WriteXMLElement(xw, "IsConnected", IsConnected())

                        .WriteEndElement()
                        ' Closing the writer flushes it, which must happen before ms.ToArray reads
                        ' the bytes.
                        .Close()
                    End With
                    ' The bytes are decoded as UTF-8 to form the returned string.
                    XMLDescription = Encoding.UTF8.GetString(ms.ToArray)
                End Using
            Catch ex As Exception
                ' On any exception the error is reported with the current frequencies, and the
                ' function returns the empty string it was given at the start.
                HandleError(ex, "", "aStr = " & aStr & " Utility.LocalHostName = " & Utility.LocalHostName() &
                            " Frequency() = " & Frequency() & " TXFreq() = " & TXFreq(), "")
            End Try

        End Function
#End Region

    End Class
End Namespace
