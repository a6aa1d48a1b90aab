' Band-button handling for the entry window: it turns a clicked band button (a band frequency plus
' a mode title) into a tuned frequency and a radio mode on the focused radio. Label_Click is the
' acting path. It first looks for a stored band/mode frequency in the radio's FreqMgr, clamps it
' to the band edges, and switches the mode. When no stored entry exists it falls back to the
' CWBands, SSBBands and DigiBands tables. GetButtonClickFreq computes the same frequency without
' touching the radio. The band-panel helpers share the IsBPTreadActive flag with the background
' band-panel update.
Imports System.Threading.Tasks
Imports AlleRel.AlleRelCommon
Imports System.Threading.Thread
Imports System.Data.SQLite
Imports Booth

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Button title for phone. Both Label_Click and TranslateBandButtonTitleToRadioMode turn it
    ''' into "SSB".
    ''' </summary>
    Private Const PhoneStringConst As String = "PH"

    ''' <summary>
    ''' Tunes the radio and sets its mode for a band button. ModeStr is ByRef, so the caller gets
    ''' back the normalised mode ("PH" becomes "SSB", "PSK" becomes "PSK31"). A non-Nothing bmf
    ''' skips the FreqMgr lookup and is used as is.
    ''' </summary>
    Friend Sub Label_Click(ByRef BandFreq As Single, ByRef ModeStr As String, ByRef radio As RadioInterface, Optional bmf As BandModeFrequency = Nothing)

        Dim bmf2 As BandModeFrequency = Nothing
        Dim radioType As Short

        ' Without a port object the radio type is kNone. That keeps the K3/KX3 pause below from
        ' firing.
        If Not IsNotObject(Station.FocusRadio.Port) Then
            radioType = Station.FocusRadio.Port.RadioType
        Else
            radioType = RadioCodes.kNone
        End If

        ModeStr = Trim(ModeStr)
        If ModeStr = PhoneStringConst Then ModeStr = "SSB"
        If ModeStr = "PSK" Then ModeStr = "PSK31"

        ' Mode before any change. Later it decides whether the frequency must be set again after
        ' SetMode.
        Dim SaveMode = Station.FocusRadio.Mode

        ' Split is switched off before retuning, so the new frequency is not applied on top of a
        ' split setup.
        If Station.FocusRadio.IsSplit = True Then
            Station.FocusRadio.SetSplit(False)
        End If

        With radio
            ' An empty ModeStr looks up the focused window's current contact mode. Any mode not
            ' listed (for example "CW-R" or "USB") leaves bmf2 as Nothing and takes the table
            ' fallback.
            If bmf Is Nothing Then
                Select Case ModeStr
                    Case ""
                        bmf2 = .FreqMgr.BandModeFrequencyFor(BandFreq, ModeClass.ContactMode(Station.FocusWindowNr))
                    Case "CW", "SSB"
                        bmf2 = .FreqMgr.BandModeFrequencyFor(BandFreq, ModeStr)
                    Case "RTTY", "PSK31"
                        bmf2 = .FreqMgr.BandModeFrequencyFor(BandFreq, ModeStr)
                    ' "DIG" defaults to RTTY only when the window is in neither RTTY nor any PSK
                    ' mode. If it already is, bmf2 stays Nothing and the fallback path runs with
                    ' ModeStr still "DIG".
                    Case "DIG"
                        If ModeClass.ContactMode(Station.FocusWindowNr) <> "RTTY" Then
                            If Strings.Left(ModeClass.ContactMode(Station.FocusWindowNr), 3) <> "PSK" Then
                                Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad("RTTY")
                                .SetMode(ModeClass.RadioMode(Station.FocusWindowNr), True, True)
                                bmf2 = .FreqMgr.BandModeFrequencyFor(BandFreq, "RTTY")
                            End If
                        End If
                End Select
            Else
                bmf2 = bmf
            End If


            ' TypeName returns "Nothing" for a null reference, so this is a test that a stored
            ' band/mode frequency was found.
            If TypeName(bmf2) <> "Nothing" Then
                ' Clamps the stored frequency into the band. If it lies below BandBottom, the
                ' radio is tuned to BandBottom; above BandTop it goes to BandTop; otherwise the
                ' stored value is used unchanged.
                If bmf2.Frequency < BandBottom(BandFreq, "") Then
                    .SetFrequency(BandBottom(BandFreq, ""), True, False, True, True)
                ElseIf bmf2.Frequency > BandTop(BandFreq, "") Then
                    .SetFrequency(BandTop(BandFreq, ""), True, False, True, True)
                Else
                    .SetFrequency(bmf2.Frequency, True, False, True, True)
                End If

                ' K3 and KX3 radios get a CW.sSleep(300) pause between the frequency and mode
                ' commands.
                If radioType = RadioCodes.kK3 Or radioType = RadioCodes.kKX3 Then CW.sSleep(300)

                ' Switches on the stored entry's mode, not on ModeStr. A stored mode other than
                ' CW, USB, LSB, RTTY or PSK31 changes no mode here.
                Select Case bmf2.Mode
                    Case "CW", "USB", "LSB"
                        Select Case Station.FocusWindowNr
                            Case 1
                                ' If the digital interface of the focused window is still loading,
                                ' the whole click is abandoned after the frequency change, with
                                ' the mode left as it was. If no interface exists, the window's
                                ' digital mode is reset to 0.
                                If Not DigitalMMTYIo.DigitalInterface1 Is Nothing Then
                                    If DigitalMMTYIo.DigitalInterface1.LOADING Then
                                        Exit Sub
                                    End If
                                Else
                                    DigitalMMTYIo.DigitalMode = 0
                                End If
                            Case 2
                                If Not DigitalMMTYIo.DigitalInterface2 Is Nothing Then
                                    If DigitalMMTYIo.DigitalInterface2.LOADING Then
                                        Exit Sub
                                    End If
                                Else
                                    DigitalMMTYIo.DigitalMode2 = 0
                                End If
                        End Select
                        ' Closes the digital port before SetMode, so a switch to CW or sideband
                        ' leaves no digital session open.
                        Station.EntryWindowFor(Station.FocusWindowNr).CloseDigitalPortforModeChange()
                        .SetMode(bmf2.Mode, True, True)

                    Case "RTTY", "PSK31"
                        Select Case Station.FocusWindowNr
                            Case 1
                                If Not DigitalMMTYIo.DigitalInterface1 Is Nothing Then
                                    ' With an interface already present, only an explicit "RTTY"
                                    ' or "PSK31" ModeStr reloads it. An empty ModeStr that
                                    ' resolved to a digital entry does nothing here.
                                    Select Case ModeStr
                                        Case "RTTY"
                                            Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                            .SetMode(ModeClass.RadioMode(Station.FocusWindowNr), True, True)
                                        Case "PSK31"
                                            Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                            .SetMode(ModeClass.RadioMode(Station.FocusWindowNr), True, True)
                                    End Select
                                Else
                                    Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                    .SetMode(ModeClass.RadioMode(Station.FocusWindowNr), True, True)
                                End If
                            Case 2
                                If Not DigitalMMTYIo.DigitalInterface2 Is Nothing Then
                                    Select Case ModeStr
                                        Case "RTTY"
                                            Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                            .SetMode(ModeClass.RadioMode(Station.FocusWindowNr), True, True)
                                        Case "PSK31"
                                            Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                            .SetMode(ModeClass.RadioMode(Station.FocusWindowNr), True, True)
                                    End Select
                                Else
                                    Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                    .SetMode(ModeClass.RadioMode(Station.FocusWindowNr), True, True)
                                End If
                        End Select
                End Select
                ' After a mode change, the same clamped frequency is sent again, so the final
                ' tuned value is set after SetMode.
                If bmf2.Mode <> SaveMode Then
                    If bmf2.Frequency < BandBottom(BandFreq, "") Then
                        .SetFrequency(BandBottom(BandFreq, ""), True, False, True, True)
                    ElseIf bmf2.Frequency > BandTop(BandFreq, "") Then
                        .SetFrequency(BandTop(BandFreq, ""), True, False, True, True)
                    Else
                        .SetFrequency(bmf2.Frequency, True, False, True, True)
                    End If
                End If
            Else
                ' Fallback when no stored entry exists: the first column of the band's row in the
                ' mode table. In DigiBands, 0 means no digital frequency, so the CW table is used
                ' instead.
                Select Case ModeStr
                    Case "CW", "CW-R"
                        .SetFrequency(CWBands(BandIndexFor(BandFreq), 0), True, False, False, True)
                    Case "LSB", "USB", "SSB"
                        .SetFrequency(SSBBands(BandIndexFor(BandFreq), 0), True, False, False, True)
                    Case Else
                        If DigiBands(BandIndexFor(BandFreq), 0) = 0 Then
                            .SetFrequency(CWBands(BandIndexFor(BandFreq), 0), True, False, False, True)
                        Else
                            .SetFrequency(DigiBands(BandIndexFor(BandFreq), 0), True, False, False, True)
                        End If
                End Select

                If radioType = RadioCodes.kK3 Or radioType = RadioCodes.kKX3 Then CW.sSleep(300)

                ' Same loading guard and port handling as above, but keyed on ModeStr. Digital
                ' modes are reloaded only when the window's DigitalMode differs: 1 stands for RTTY
                ' and 2 for PSK31. For example, RTTY with DigitalMode = 1 skips the reload.
                Select Case ModeStr
                    Case "", "CW", "SSB"
                        Select Case Station.FocusWindowNr
                            Case 1
                                If Not DigitalMMTYIo.DigitalInterface1 Is Nothing Then
                                    If DigitalMMTYIo.DigitalInterface1.LOADING Then
                                        Exit Sub
                                    End If
                                Else
                                    DigitalMMTYIo.DigitalMode = 0
                                End If
                            Case 2
                                If Not DigitalMMTYIo.DigitalInterface2 Is Nothing Then
                                    If DigitalMMTYIo.DigitalInterface2.LOADING Then
                                        Exit Sub
                                    End If
                                Else
                                    DigitalMMTYIo.DigitalMode2 = 0
                                End If
                        End Select
                        Station.EntryWindowFor(Station.FocusWindowNr).CloseDigitalPortforModeChange()
                    Case "RTTY", "PSK31"
                        Select Case Station.FocusWindowNr
                            Case 1
                                If Not DigitalMMTYIo.DigitalInterface1 Is Nothing Then
                                    Select Case ModeStr
                                        Case "RTTY"
                                            If DigitalMMTYIo.DigitalMode = 1 Then
                                            Else
                                                Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                            End If
                                        Case "PSK31"
                                            If DigitalMMTYIo.DigitalMode = 2 Then
                                            Else
                                                Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                            End If
                                    End Select
                                Else
                                    Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                End If
                            Case 2
                                If Not DigitalMMTYIo.DigitalInterface2 Is Nothing Then
                                    Select Case ModeStr
                                        Case "RTTY"
                                            If DigitalMMTYIo.DigitalMode2 = 1 Then
                                            Else
                                                Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                            End If
                                        Case "PSK31"
                                            If DigitalMMTYIo.DigitalMode2 = 2 Then
                                            Else
                                                Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                            End If
                                    End Select
                                Else
                                    Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(ModeStr)
                                End If
                        End Select
                End Select

                ' SetMode receives ModeStr itself. An empty ModeStr or "DIG" is passed on
                ' unchanged.
                .SetMode(ModeStr, True, True)
                ' The re-tune after a mode change is chosen by the window's ContactMode, not
                ' ModeStr, so it follows whatever mode the window ended up in.
                If ModeStr <> SaveMode Then
                    Select Case ModeClass.ContactMode(Station.FocusWindowNr)
                        Case "CW", "CW-R"
                            .SetFrequency(CWBands(BandIndexFor(BandFreq), 0), True, False, False, True)
                        Case "LSB", "USB", "SSB"
                            .SetFrequency(SSBBands(BandIndexFor(BandFreq), 0), True, False, False, True)
                        Case Else
                            If DigiBands(BandIndexFor(BandFreq), 0) = 0 Then
                                .SetFrequency(CWBands(BandIndexFor(BandFreq), 0), True, False, False, True)
                            Else
                                .SetFrequency(DigiBands(BandIndexFor(BandFreq), 0), True, False, False, True)
                            End If
                    End Select
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Maps a band-button title to a radio mode after trimming. Unlike Label_Click, it also maps
    ''' "CW/DIG" to "CW" and "DIG" to "RTTY". Any other title is returned trimmed but otherwise as
    ''' is.
    ''' </summary>
    Private Function TranslateBandButtonTitleToRadioMode(ButtonMode As String) As String

        Dim buttonModeConverted = ""

        ButtonMode = ButtonMode.Trim

        If ButtonMode = PhoneStringConst Then
            buttonModeConverted = "SSB"
        ElseIf ButtonMode = "PSK" Then
            buttonModeConverted = "PSK31"
        ElseIf ButtonMode = "CW/DIG" Then
            buttonModeConverted = "CW"
        ElseIf ButtonMode = "DIG" Then
            buttonModeConverted = "RTTY"
        Else
            buttonModeConverted = ButtonMode
        End If

        Return buttonModeConverted
    End Function

    ''' <summary>
    ''' Computes the frequency a band-button click would tune to, without sending anything to the
    ''' radio. ModeStr is ByRef and comes back translated.
    ''' </summary>
    Private Function GetButtonClickFreq(ByRef BandFreq As Single, ByRef ModeStr As String) As Double

        Dim bmf2 As BandModeFrequency = Nothing
        Dim RadioType As Short

        ModeStr = TranslateBandButtonTitleToRadioMode(ModeStr)

        Dim freqToReturn As Double = 0

        If Not IsNotObject(Station.FocusRadio.Port) Then
            RadioType = Station.FocusRadio.Port.RadioType
        Else
            RadioType = RadioCodes.kNone
        End If

        Dim SaveMode = Station.FocusRadio.Mode
        With Station.FocusRadio

            ' Only "", "CW", "SSB", "RTTY" and "PSK31" are looked up in FreqMgr. Any other
            ' translated mode goes straight to the table fallback.
            Select Case ModeStr
                Case ""
                    bmf2 = .FreqMgr.BandModeFrequencyFor(BandFreq, ModeClass.ContactMode(Station.FocusWindowNr))
                Case "CW", "SSB"
                    bmf2 = .FreqMgr.BandModeFrequencyFor(BandFreq, ModeStr)
                Case "RTTY", "PSK31"
                    bmf2 = .FreqMgr.BandModeFrequencyFor(BandFreq, ModeStr)
            End Select

            ' Same band-edge clamp as Label_Click. For example, a stored value above BandTop
            ' returns BandTop.
            If TypeName(bmf2) <> "Nothing" Then
                If bmf2.Frequency < BandBottom(BandFreq, "") Then
                    freqToReturn = BandBottom(BandFreq, "")
                ElseIf bmf2.Frequency > BandTop(BandFreq, "") Then
                    freqToReturn = BandTop(BandFreq, "")
                Else
                    freqToReturn = bmf2.Frequency
                End If
            Else

                ' The fallback is chosen by the window's ContactMode rather than by ModeStr, as in
                ' Label_Click's re-tune step. An empty DigiBands entry (0) falls back to the CW
                ' table.
                Select Case ModeClass.ContactMode(Station.FocusWindowNr)
                    Case "CW", "CW-R"
                        freqToReturn = CWBands(BandIndexFor(BandFreq), 0)
                    Case "LSB", "USB", "SSB"
                        freqToReturn = SSBBands(BandIndexFor(BandFreq), 0)
                    Case Else
                        If DigiBands(BandIndexFor(BandFreq), 0) = 0 Then
                            freqToReturn = CWBands(BandIndexFor(BandFreq), 0)
                        Else
                            freqToReturn = DigiBands(BandIndexFor(BandFreq), 0)
                        End If
                End Select
            End If

        End With

        Return freqToReturn
    End Function

    ''' <summary>
    ''' Paints every tagged band label in the dupe colours, with a fore colour picked for contrast.
    ''' This happens only when Force is set or the callsign box is empty.
    ''' </summary>
    Private Sub ClearBandPanelLabelColors(Optional Force As Boolean = False)
        ' Returns while the background band-panel update is running, so this method does not
        ' repaint labels during that update.
        If IsBPTreadActive Then
            Exit Sub
        End If
        If TlpBandLabels Is Nothing Then
            Exit Sub
        End If
        If Force = True OrElse Len(CallSign.Text) <= 0 Then
            For Each myLabel In TlpBandLabels.Controls

                ' Only labels with a non-empty Tag are repainted. Untagged labels in the table
                ' keep their colours.
                If myLabel.Tag <> "" Then

                    myLabel.backcolor = AppStyles.DupeBackColor
                    myLabel.forecolor = ForeColorFor(AppStyles.DupeBackColor)

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Starts a background band-panel update for the callsign currently in ct. It starts only when
    ''' the layout enables it and there is a real callsign to check.
    ''' </summary>
    Private Sub ShowNeededMultsForContest()

        Try

            ' The bit with value 16 in EntryWinLayout gates the whole update. When it is clear,
            ' nothing runs.
            If (EntryWinLayout And 16) = 0 Then
                Exit Sub
            End If

            If IsBPTreadActive Then
                Exit Sub
            End If

            ' An empty or purely numeric callsign does not start the update.
            If Len(ct.CallSign) = 0 Then
                Exit Sub
            End If

            If IsNumeric(ct.CallSign) Then
                Exit Sub
            End If

            ' A dupe in an all-band contest does not start the update.
            If ct.IsDupe() And Station.CurrentContest.IsAllBand() Then
                Exit Sub
            End If

            ' The flag is set before the task starts, so a call arriving meanwhile exits at the
            ' earlier check, and ClearBandPanelLabelColors stays idle too. This method never
            ' resets the flag.
            IsBPTreadActive = True
            ' Task.Run returns at once. An exception thrown inside ThreadedUpdateBandPanel is not
            ' caught by this Try block or passed to HandleError.
            Task.Run(Sub() ThreadedUpdateBandPanel())

            'update Band panel if configured for multiband collection

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

End Class
End Namespace
