' Clears the entry window after a frequency change, keeps the call-stack option menus in step with
' shared flags, expands macros in exchange and spot-comment text, and shuts down a digital
' interface when the mode stops being digital. QSYWipe reads the focus radio's split state, the
' run checkbox, the next button to send, and any QSO error for the radio. From these it decides
' whether to clear the entry through the Edit > Wipe menu handler. ConvSaveLastExch keeps a static
' copy of the last expanded exchange so it can be resent when no serial number is reserved.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports FluidKit.Controls
Imports AlleRel.Net.FTDI
Imports AlleRel.Net.IQDev
Imports NAudio
Imports System.Windows.Forms.DataVisualization.Charting
Imports CompareMethod = Microsoft.VisualBasic.CompareMethod
Imports System.Runtime.CompilerServices

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm
#Region "QSY declarations"
    Private Sub QSYWipe()
        Dim TmpStr As String
        Dim ContestName As String
        ContestName = ""
        ' The contact is spotted and the band panel colours are cleared before any wipe decision,
        ' so both happen even when the entry is kept.
        ct.SpotContact()
        ClearBandPanelLabelColors(True)
        ' An empty error string means the entry is a loggable contact. The callsign is read before
        ' the wipe so the status line can still name it as not logged.
        If Len(AlleRelCommon.Station.CurrentContest.QsoErrorString(RadioNr)) = 0 Then
            TmpStr = ct.CallSign
            ContestName = AlleRelCommon.Station.CurrentContest.Name
            ' In split mode, a non-dupe whose next button is the exchange is kept so the exchange
            ' can still be sent. Every other case is wiped.
            If AlleRelCommon.Station.FocusRadio.IsSplit = False OrElse (NextButtonToSend() <> AlleRelCommon.ExchangeButton) OrElse (ct.IsDupe) Then
                mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs)
                AlleRelCommon.ShowStatus(TmpStr & Me("WASNOTLOGGED"), True, False, RadioNr)
            End If
            ' For these two RTTY contests, the digital callsign holder is also emptied. This only
            ' happens on the no-error path.
            If ContestName = "ANARTSRTTY" Or ContestName = "BARTGSRTTY" Then
                DigitalMMTYIo.DigCallsign = ""
            End If
        Else
            ' If the entry has an error, it is wiped when split, not running and nothing is
            ' pending. The inner branch also wipes when not split, when running, or when my-call
            ' is next. A split, non-running entry with another button pending, such as the
            ' exchange, is left intact.
            If AlleRelCommon.Station.FocusRadio.IsSplit = True AndAlso RunBox.CheckState = System.Windows.Forms.CheckState.Unchecked AndAlso NextButtonToSend() = NoButton Then
                mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs())
            Else
                If AlleRelCommon.Station.FocusRadio.IsSplit = False OrElse Me.RunBox.CheckState <> System.Windows.Forms.CheckState.Unchecked OrElse Me.NextButtonToSend() = AlleRelCommon.MyCallButton Then
                    mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs())
                End If
            End If
        End If
        ' The grab window is cleared only when the option is set and the station is in a digital
        ' mode. The grab window uses the focus window number, while RX is always cleared on index
        ' 0.
        If DigitalMMTYIo.ClearGrabWindowonQSY = True Then
            If AlleRelCommon.IsDigital Then
                DigitalLoggerIf.DIO_ClearGrabWindow(AlleRelCommon.Station.FocusWindowNr)
                DigitalLoggerIf.DIO_ClearRX(0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Exactly one item of the pair shows as selected: item 4 when stack call frequency is ignored,
    ''' item 5 otherwise.
    ''' </summary>
    Private Sub SetCallStackFreqCheckmark()
        If AlleRelCommon.IsIgnoreStackCallFrequency Then
            Me._mnu_CallStackOptions_4.Checked = True
            Me._mnu_CallStackOptions_5.Checked = False
        Else
            Me._mnu_CallStackOptions_4.Checked = False
            Me._mnu_CallStackOptions_5.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' The mapping is inverted compared with the method above: a true flag checks item 7 and
    ''' unchecks item 6.
    ''' </summary>
    Private Sub SetWipePartnerCallsignCheckmark()
        If AlleRelCommon.IsWipePartnerCallsign Then
            Me._mnu_CallStackOptions_6.Checked = False
            Me._mnu_CallStackOptions_7.Checked = True
        Else
            Me._mnu_CallStackOptions_6.Checked = True
            Me._mnu_CallStackOptions_7.Checked = False
        End If
    End Sub
    Private Sub SetPartnerLoggingCheckmark()
        If AlleRelCommon.IsPartnerLogging Then
            Me._mnu_CallStackOptions_8.Checked = False
            Me._mnu_CallStackOptions_9.Checked = True
        Else
            Me._mnu_CallStackOptions_8.Checked = True
            Me._mnu_CallStackOptions_9.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Any value other than 1, 2 or 3 leaves all three checkmarks as they were.
    ''' </summary>
    Private Sub SetCallStackRadioOptionCheckmark()
        Select Case IsSendCallStackTargetRadio
            Case 1
                Me._mnu_CallStackOptions_1.Checked = True
                Me._mnu_CallStackOptions_2.Checked = False
                Me._mnu_CallStackOptions_3.Checked = False
            Case 2
                Me._mnu_CallStackOptions_1.Checked = False
                Me._mnu_CallStackOptions_2.Checked = True
                Me._mnu_CallStackOptions_3.Checked = False
            Case 3
                Me._mnu_CallStackOptions_1.Checked = False
                Me._mnu_CallStackOptions_2.Checked = False
                Me._mnu_CallStackOptions_3.Checked = True
        End Select
    End Sub
    ''' <summary>
    ''' Works on aStr in place. "#" is first rewritten to {EXCH}, and text without {EXCH} returns
    ''' unchanged. For example, reserved number 7 formats to "007", which is substituted into the
    ''' text. The expanded text is stored, then cut-number styled per the CW port setting.
    ''' </summary>
    Private Sub ConvSaveLastExch(ByRef aStr As String)
        ' Holds the last expanded exchange before number cutting, across calls. Storing it uncut
        ' lets a resend apply the current cut style exactly once.
        Static ExchString As String

        If aStr = "" Then
            Exit Sub
        End If
        aStr = Replace(aStr, "#", "{EXCH}", , , CompareMethod.Text)

        If InStr(1, aStr, "{EXCH}", CompareMethod.Text) = 0 Then Exit Sub

        Dim NextNr As String
        ' The "000" pattern zero-pads, so 7 becomes "007" and 1234 stays "1234". Only a reserved
        ' number of zero produces "000".
        NextNr = Format(AlleRelCommon.ReservedQSONumber(RadioNr), "000")
        ' With no reserved number, the whole of aStr is replaced by the stored exchange, not just
        ' the macro. The status line reports the resend only outside SO2R.
        If NextNr = "000" Then
            If AlleRelCommon.IsSO2R = False Then
                AlleRelCommon.ShowStatus(Me("SENDSTOREDEXCH") & ExchString, False, False, RadioNr)
            End If
            aStr = CW.CutNumbers(CW.CWPort.CutNumberStyle, ExchString)
            Exit Sub
        End If

        aStr = Replace(aStr, "{EXCH}", CW.CutNumbers(CW.CutStyle.NoCut, NextNr, True), , , CompareMethod.Text)
        aStr = Replace(aStr, "{LASTEXCH}", CW.CutNumbers(CW.CutStyle.NoCut, DBSupport.LastQSOExchange), , , CompareMethod.Text)
        ExchString = aStr
        aStr = CW.CutNumbers(CW.CWPort.CutNumberStyle, aStr)
    End Sub

    ''' <summary>
    ''' Placeholders are filled into a copy of the comment from the contact's grid, section, mode,
    ''' zone, exchange and misc fields. The zone is converted with CStr before substitution.
    ''' </summary>
    Private Function ExpandSpotComment(ByRef SpotComment As String, ByRef c As Contact) As String
        Dim TmpStr As String
        TmpStr = SpotComment
        AlleRelCommon.SubString(TmpStr, "{GRID}", c.GridSquare)
        AlleRelCommon.SubString(TmpStr, "{SECT}", c.Sect)
        AlleRelCommon.SubString(TmpStr, "{MODE}", c.Mode)
        AlleRelCommon.SubString(TmpStr, "{ZONE}", CStr(c.ZN))
        AlleRelCommon.SubString(TmpStr, "{EXCH}", c.Exchange1)
        AlleRelCommon.SubString(TmpStr, "{MISC}", c.MiscText)

        ExpandSpotComment = TmpStr
    End Function

#End Region

#Region "Misc Functions and Procedures"

    Sub CloseDigitalPortforModeChange()
        Try
            ' AllPortsAvailable is always True, so the tests below only check whether IsSO1V or
            ' IsSO2V is set, and otherwise whether IsSO2R is set.
            Dim AllPortsAvailable As Boolean = True

            If AllPortsAvailable = AlleRelCommon.IsSO1V OrElse AllPortsAvailable = AlleRelCommon.IsSO2V Then
                If DigitalMMTYIo.WSJTRadioisLoaded Then
                    AlleRelCommon.MainEntryWindow.NIMBAppendTextInvoke("Closing WSJT-X/JTDX window so digital window can be used." _
                        , Me.ForeColor, True)
                    WSJTRadio.Close()
                    CW.sSleep(1000)
                End If
            ElseIf AllPortsAvailable = AlleRelCommon.IsSO2R Then

                ' In SO2R, the WSJT-X/JTDX window is closed only when it belongs to the current
                ' radio. Both radio cases do the same work.
                Select Case RadioNr
                    Case 1
                        If RadioNr = DigitalMMTYIo.WSJTRadioNr And DigitalMMTYIo.WSJTRadioisLoaded = True Then
                            AlleRelCommon.MainEntryWindow.NIMBAppendTextInvoke("Closing WSJT-X/JTDX window so digital window can be used.." _
                            , Me.ForeColor, True)
                            WSJTRadio.Close()
                            CW.sSleep(1000)
                        End If
                    Case 2
                        If RadioNr = DigitalMMTYIo.WSJTRadioNr And DigitalMMTYIo.WSJTRadioisLoaded = True Then
                            AlleRelCommon.MainEntryWindow.NIMBAppendTextInvoke("Closing WSJT-X/JTDX window so digital window can be used.." _
                            , Me.ForeColor, True)
                            WSJTRadio.Close()
                            CW.sSleep(1000)
                        End If
                End Select
            End If

            ' For the current radio, this resets its digital mode to 0, clears the title, closes
            ' its interface, zeroes both offsets and saves the transverter offset.
            Select Case RadioNr
                Case 1
                    If DigitalMMTYIo.DigitalInterface1 IsNot Nothing Then
                        DigitalMMTYIo.DigitalMode = 0
                        aNIMB.Title.Text = ""
                        NIMBAppendTextInvoke("Digital Interface closing - Mode Is no longer digital" & vbCrLf &
                                             "If this Is unexpected, check the Band Plan", Me.ForeColor, True)
                        DigitalMMTYIo.DigitalInterface1.Close()
                        Me.MyRadio.DigiOffset = 0
                        Me.MyRadio.TrvrOffset = 0
                        Me.MyRadio.SaveTrvrOffset()
                    End If
                Case 2
                    If AlleRelCommon.IsTwoWindow And DigitalMMTYIo.DigitalInterface2 IsNot Nothing Then
                        DigitalMMTYIo.DigitalMode2 = 0
                        aNIMB.Title.Text = ""
                        NIMBAppendTextInvoke("Digital Interface closing - Mode Is no longer digital" & vbCrLf &
                                             "If this Is unexpected, check the Band Plan", Me.ForeColor, True)
                        DigitalMMTYIo.DigitalInterface2.Close()
                        Me.MyRadio.DigiOffset = 0
                        Me.MyRadio.TrvrOffset = 0
                        Me.MyRadio.SaveTrvrOffset()
                    End If
                    ' With two windows and a single digital port, radio 2 has its mode and offsets
                    ' reset. In this case interface 1 is not closed.
                    If AlleRelCommon.IsTwoWindow And DigitalMMTYIo.DigitalInterface1 IsNot Nothing And AlleRelCommon.CYRETECPorts.DigitalCount = 1 Then
                        DigitalMMTYIo.DigitalMode2 = 0
                        Me.MyRadio.DigiOffset = 0
                        Me.MyRadio.TrvrOffset = 0
                        Me.MyRadio.SaveTrvrOffset()
                    End If
            End Select

        Catch ex As Exception
            ' Any exception is passed to HandleError, and the steps after the failing one are
            ' skipped.
            Call HandleError(ex)
        End Try
    End Sub

#End Region
End Class
End Namespace
