' Switches this PSK form's transmitter on and off, shows receive-channel frequencies in the
' multi-receive browser, and ties Timer1 to form activation. Starting transmission waits out the
' active radio's PTT delay, makes this form's radio active and calls Station.SetXmit before
' raising the shared flags MMVARI.bTX, RTTYIsSending and IsSending. Stopping runs StopTX and
' returns focus to the main window. MyInterfaceNr, either 1 or 2, chooses which DigitalInterface
' and MultiRX browser controls every method updates.
Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    Public WithEvents BtnTX As AxMMVARILib.AxXMMVBtn

    ''' <summary>
    ''' Unlike cmbTX_Click, this calls EnableDataCodec on MyRadio before the PTT delay, passes an
    ''' empty message to SetXmit, clears BtnTXOff.CtlState and does not set RTTY1isSending or
    ''' RTTY2isSending.
    ''' </summary>
    Public Sub BtnTXLeftClick()
        Try
            Macro1Clicked = True
            BtnTXOff.CtlState = False
            MyRadio().EnableDataCodec()

            ' The sleep happens only for a positive delay, so a delay of zero or less keys up at
            ' once.
            If AlleRelCommon.Station.ActiveRadio.PTTDelay() > 0 Then
                Call sSleep(AlleRelCommon.Station.ActiveRadio.PTTDelay())
            End If

            MyRadio().MakeActiveRadio()
            AlleRelCommon.Station.SetXmit(True, "")


            If MMVARIType = "AFSK" Then
                AlleRelCommon.Station.ActiveRadio.EnableDataCodec()
            End If

            MMVARI.bTX = True
            RTTYIsSending = True
            IsSending = True
            ' If MyInterfaceNr is neither 1 nor 2, the sending flags above are still set but no
            ' interface controls change.
            Select Case MyInterfaceNr
                Case 1
                    DigitalInterface1.cmdAbort.Font = fNormal
                    DigitalInterface1.cmdTX.Font = fBold
                    DigitalInterface1.rtfTX.Focus()
                    Macro1Clicked = False
                Case 2
                    DigitalInterface2.cmdAbort.Font = fNormal
                    DigitalInterface2.cmdTX.Font = fBold
                    DigitalInterface2.rtfTX.Focus()
                    Macro2Clicked = False

            End Select
            ' Restores the caption that the right-click handler changes to "Tone".
            BtnTX.Caption = "TX"
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub BtnTX_OnRButtonClick(sender As System.Object, e As System.EventArgs)
        Try
            ' A right click only calls SetTX with 4 and relabels the button; none of the sending
            ' flags or the PTT sequence from the left-click path run here.
            MMVARI.SetTX(4)
            BtnTX.Caption = "Tone"
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub BtnTXOff_OnLButtonClick(sender As System.Object, e As System.EventArgs) Handles BtnTXOff.OnLButtonClick
        Try
            StopTX()
            ' wBufferCount is zeroed after StopTX, and the button state and caption are reset so
            ' the next left click starts from "TX".
            MMVARI.wBufferCount = 0
            BtnTX.Caption = "TX"
            BtnTX.CtlState = False
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Stops transmission like the TX-off button but leaves MMVARI.wBufferCount and BtnTX
    ''' untouched.
    ''' </summary>
    Sub cmbRX_Click()
        Try
            StopTX()
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' msg is forwarded to SetXmit. With btn True focus goes to the main window, otherwise to the
    ''' interface's rtfTX box, but only while its window is not minimized.
    ''' </summary>
    Public Sub cmbTX_Click(Optional ByVal msg As String = "", Optional ByVal btn As Boolean = True)
        Try
            Macro1Clicked = True
            If AlleRelCommon.Station.ActiveRadio.PTTDelay() > 0 Then
                Call sSleep(AlleRelCommon.Station.ActiveRadio.PTTDelay())
            End If

            MyRadio().MakeActiveRadio()

            If MMVARIType = "AFSK" Then
                AlleRelCommon.Station.ActiveRadio.EnableDataCodec()
            End If

            AlleRelCommon.Station.SetXmit(True, msg)
            MMVARI.bTX = True
            RTTYIsSending = True
            IsSending = True
            Select Case MyInterfaceNr
                Case 1
                    DigitalInterface1.cmdAbort.Font = fNormal
                    DigitalInterface1.cmdTX.Font = fBold
                    RTTY1isSending = True
                    If btn Then
                        SetFocusMain(True)
                    Else
                        If MainEntryWindow.WindowState <> FormWindowState.Minimized Then DigitalInterface1.rtfTX.Focus()
                    End If
                    Macro1Clicked = False
                Case 2
                    DigitalInterface2.cmdAbort.Font = fNormal
                    DigitalInterface2.cmdTX.Font = fBold
                    RTTY2isSending = True
                    If btn Then
                        SetFocusMain(True)
                    Else
                        If SO2RWindow.WindowState <> FormWindowState.Minimized Then DigitalInterface2.rtfTX.Focus()
                    End If
                    Macro2Clicked = False

            End Select
            BtnTX.Caption = "TX"

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 is ignored, so channels start at 1; wFreq is an offset added to or subtracted from
    ''' XMMVVIEWRadioFreq according to the radio mode.
    ''' </summary>
    Public Sub ControlMultiRXFrequency(ByVal Index As Integer, ByVal wFreq As Integer)
        If Unloading Then Exit Sub

        Dim sFreq As String, sShow As String
        Dim wfreq1 As Integer
        Dim wLen As Integer

        Try

            sFreq = ""
            If Index = 0 Then Exit Sub

            ' Example: radio at 14070000 with wFreq 1000 in USB gives "14071000", in LSB gives
            ' "14069000". Modes not listed, or ShowAudioFreqOnly, leave sFreq empty.
            If ShowAudioFreqOnly = False Then
                Select Case MyRadio().Mode
                    Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                        sFreq = Trim(CStr(XMMVVIEWRadioFreq + wFreq))
                    Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                        sFreq = Trim(CStr(XMMVVIEWRadioFreq - wFreq))
                End Select
            End If


            wLen = Len(Trim(sFreq))
            ' For 7 to 9 digits the dot is placed so six digits always follow it: 14071000 becomes
            ' "14.071000", 7039000 becomes "7.039000". Any other length, including an empty sFreq,
            ' shows Str(wFreq), which carries a leading space for non-negative values.
            Select Case wLen
                Case 7
                    sShow = Microsoft.VisualBasic.Left(sFreq, 1) + "." + Microsoft.VisualBasic.Right(sFreq, Len(sFreq) - 1)
                Case 8
                    sShow = Microsoft.VisualBasic.Left(sFreq, 2) + "." + Microsoft.VisualBasic.Right(sFreq, Len(sFreq) - 2)
                Case 9
                    sShow = Microsoft.VisualBasic.Left(sFreq, 3) + "." + Microsoft.VisualBasic.Right(sFreq, Len(sFreq) - 3)
                Case Else
                    sShow = Str(wFreq)
            End Select

            ' DoEvents lets pending window messages run, so other handlers may execute before the
            ' text box is written.
            System.Windows.Forms.Application.DoEvents()

            Select Case MyInterfaceNr
                Case 1
                    If frmMultiRXBrowser1 IsNot Nothing Then
                        ' After the text is cleared the selection is empty, so setting
                        ' SelectionColor makes the appended frequency appear in blue.
                        frmMultiRXBrowser1.ChannelFrequency(Index).text = ""
                        frmMultiRXBrowser1.ChannelFrequency(Index).SelectionStart = 0
                        frmMultiRXBrowser1.ChannelFrequency(Index).SelectionLength = Len(frmMultiRXBrowser1.ChannelFrequency(Index).Text)
                        frmMultiRXBrowser1.ChannelFrequency(Index).SelectionColor = Color.Blue
                        frmMultiRXBrowser1.ChannelFrequency(Index).AppendText(sShow)
                    End If
                Case 2
                    If frmMultiRXBrowser2 IsNot Nothing Then
                        frmMultiRXBrowser2.ChannelFrequency(Index).text = ""
                        frmMultiRXBrowser2.ChannelFrequency(Index).SelectionStart = 0
                        frmMultiRXBrowser2.ChannelFrequency(Index).SelectionLength = Len(frmMultiRXBrowser2.ChannelFrequency(Index).Text)
                        frmMultiRXBrowser2.ChannelFrequency(Index).SelectionColor = Color.Blue
                        frmMultiRXBrowser2.ChannelFrequency(Index).AppendText(sShow)
                    End If
            End Select

            ' UpdatingRXFreq is True only while the carrier is checked and possibly reset.
            UpdatingRXFreq = True
            wfreq1 = MMVARI.wRxCarrier(CShort(Index))
            ' Columns 1 and 3 of FreqAry act as exclusive bounds and column 2 as the reset value:
            ' with 500, 1500 and 2500, a carrier of 2500 or 2600 becomes 1500 while 1200 is kept.
            ' CShort throws above 32767, which is caught by HandleError.
            If wfreq1 >= FreqAry(Index, 3) Or wfreq1 <= FreqAry(Index, 1) Then
                MMVARI.wRxCarrier(CShort(Index)) = CShort(FreqAry(Index, 2))
            End If
            UpdatingRXFreq = False

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Activation records this window's number as the station's focus window and calls
    ''' DIO_InterfaceVariable with it; Timer1 runs only while the form is active, since Deactivate
    ''' stops it.
    ''' </summary>
    Private Sub PSKEngine_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            Select Case MyInterfaceNr
                Case 1
                    AlleRelCommon.Station.FocusWindowNr = 1
                    DIO_InterfaceVariable(1)
                Case 2
                    AlleRelCommon.Station.FocusWindowNr = 2
                    DIO_InterfaceVariable(2)
            End Select

            Timer1.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub PSKEngine_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Timer1.Enabled = False
    End Sub

    Private Sub PSKEngine_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

End Class
End Namespace
