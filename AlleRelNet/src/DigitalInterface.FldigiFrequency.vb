' Keeps fldigi's rig mode and main frequency in step with the radio used by this digital
' interface, and shows the resulting operating frequency in the form caption. FldigiUpdateFreq
' reads mode, frequency and offset through MyRadio(). It sends a rig mode to Fldigi1 only when the
' mode changes, and sends a derived frequency string only when it differs from the last one sent.
' It then writes DigExactFreq1 or DigExactFreq2 on DigitalMMTYIo, chosen by MyInterfacenr.
' FldigiWaterFallMode and OldRadioFreq carry the last values sent from one call to the next, and
' FraRX_MouseMove acts on the receive channel under MouseIndex.
Imports RawInput_dll
Imports UxTheme
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports AlleRel.Net.clsSCP


Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only compared against "Radio"; when equal, the caption shows the plain radio frequency
    ''' instead of adding or subtracting the modem carrier.
    ''' </summary>
    Private DisplayCaptionFreq As String

    ''' <summary>
    ''' Must be True before FldigiUpdateFreq does any work.
    ''' </summary>
    Private FldigiLoaded As Boolean
    ''' <summary>
    ''' Last radio mode that produced a rig-mode call to fldigi; while it matches the current mode
    ''' that step is skipped. Modes outside the mapped list never set it, so they are checked again
    ''' on every call.
    ''' </summary>
    Private FldigiWaterFallMode As String

    ''' <summary>
    ''' Last frequency string sent to fldigi, including the leading space that Str adds; an equal
    ''' new string is not resent.
    ''' </summary>
    Private OldRadioFreq As String

    ''' <summary>
    ''' Returns early while transmitting, before fldigi is loaded, or when Fldigi1 is Nothing; the
    ''' no-radio frequency refresh runs before the Fldigi1 check. With MyInterfacenr other than 1 or
    ''' 2, DigFreq keeps its default of 0 and no caption is written.
    ''' </summary>
    Public Sub FldigiUpdateFreq()
        Dim NewDigFreq As String
        Dim DisplayFreq As String
        Dim DigFreq As Double
        Dim DigMode As String = ""

        Try
            If DigitalMMTYIo.xmit Then Exit Sub

            If Not FldigiLoaded Then Exit Sub

            If MyRadio().FreqMgr IsNot Nothing Then
                MyRadio().UpdateNoRadioFrequency()
            End If

            If Fldigi1 Is Nothing Then Exit Sub

            ' Without automatic offset for this interface, any leftover DigiOffset is cleared so
            ' the later frequency step uses the plain radio frequency.
            Select Case MyInterfacenr
                Case 1
                    If DigitalMMTYIo.AutoTXOffset = False Then
                        If Val(MyRadio().DigiOffset) <> 0 Then
                            MyRadio().DigiOffset = 0
                        End If
                    End If
                Case 2
                    If DigitalMMTYIo.AutoTXOffset2 = False Then
                        If Val(MyRadio().DigiOffset) <> 0 Then
                            MyRadio().DigiOffset = 0
                        End If
                    End If
            End Select

            DigMode = MyRadio().Mode

            If FldigiWaterFallMode = DigMode Then GoTo ModeOK


            ' Reversed digital modes map to the opposite sideband: PSK-R and AFSK go to LSB, while
            ' PSK and AFSK-R go to USB.
            Select Case DigMode
                Case "USB", "PSK", "AFSK-R"
                    Fldigi1.sSetRigMode("USB")
                    FldigiWaterFallMode = DigMode
                Case "RTTY-R"
                    Fldigi1.sSetRigMode("RTTYR")
                    FldigiWaterFallMode = DigMode
                Case "LSB", "PSK-R", "AFSK"
                    Fldigi1.sSetRigMode("LSB")
                    FldigiWaterFallMode = DigMode
                Case "RTTY"
                    Fldigi1.sSetRigMode("RTTY")
                    FldigiWaterFallMode = DigMode
                Case "CW"
                    Fldigi1.sSetRigMode("CW")
                    FldigiWaterFallMode = DigMode
                Case "CW-R"
                    Fldigi1.sSetRigMode("CW-R")
                    FldigiWaterFallMode = DigMode
            End Select
ModeOK:
            ' With automatic offset on, DigiOffset becomes the modem carrier divided by 1000, for
            ' example 1500 gives 1.5. It is negated only for the LSB group while fldigi's modem is
            ' RTTY. Radio modes RTTY and RTTY-R fall to Case Else and get 0.
            Select Case MyInterfacenr
                Case 1
                    If DigitalMMTYIo.AutoTXOffset Then
                        Select Case MyRadio().Mode
                            Case "USB", "PSK", "AFSK-R", "CW-R"
                                If (Fldigi1.sGetModemName = "RTTY") Then
                                    MyRadio().DigiOffset = Fldigi1.iGetModemCarrier / 1000
                                Else
                                    MyRadio().DigiOffset = Fldigi1.iGetModemCarrier / 1000
                                End If
                            Case "LSB", "PSK-R", "AFSK", "CW"
                                If (Fldigi1.sGetModemName = "RTTY") Then
                                    MyRadio().DigiOffset = -(Fldigi1.iGetModemCarrier / 1000)
                                Else
                                    MyRadio().DigiOffset = Fldigi1.iGetModemCarrier / 1000
                                End If
                            Case Else
                                MyRadio().DigiOffset = 0
                        End Select
                    End If
                Case 2
                    If DigitalMMTYIo.AutoTXOffset2 Then
                        Select Case MyRadio().Mode
                            Case "USB", "PSK", "AFSK-R", "CW-R"
                                If (Fldigi1.sGetModemName = "RTTY") Then
                                    MyRadio().DigiOffset = Fldigi1.iGetModemCarrier / 1000
                                Else
                                    MyRadio().DigiOffset = Fldigi1.iGetModemCarrier / 1000
                                End If
                            Case "LSB", "PSK-R", "AFSK", "CW"
                                If (Fldigi1.sGetModemName = "RTTY") Then
                                    MyRadio().DigiOffset = -(Fldigi1.iGetModemCarrier / 1000)
                                Else
                                    MyRadio().DigiOffset = Fldigi1.iGetModemCarrier / 1000
                                End If
                            Case Else
                                MyRadio().DigiOffset = 0
                        End Select
                    End If
            End Select
            ' Both groups subtract DigiOffset, so its sign alone sets the direction; for example
            ' 14071.5 minus 1.5 sends 14070. A mode in neither list leaves DigFreq at 0.
            Select Case MyInterfacenr
                Case 1
                    If DigitalMMTYIo.AutoTXOffset Then
                        Select Case DigMode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                DigFreq = MyRadio().Frequency - MyRadio().DigiOffset
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                DigFreq = MyRadio().Frequency - MyRadio().DigiOffset
                        End Select
                    Else
                        DigFreq = MyRadio().Frequency
                    End If
                Case 2
                    If DigitalMMTYIo.AutoTXOffset2 Then
                        Select Case DigMode
                            Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                                DigFreq = MyRadio().Frequency - MyRadio().DigiOffset
                            Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                                DigFreq = MyRadio().Frequency - MyRadio().DigiOffset
                        End Select
                    Else
                        DigFreq = MyRadio().Frequency
                    End If
            End Select


            ' Pads CStr(DigFreq) with zeros so that, once the point is removed, the string reads
            ' DigFreq times 1000. For example, 14070.5 has length 7 and is above 10000, so it
            ' becomes " 14070.500" and then " 14070500"; 7040 has length 4 and becomes " 7040000".
            DisplayFreq = CStr(DigFreq)
            Select Case Len(DisplayFreq)
                Case 4
                    NewDigFreq = Str(DisplayFreq) + "000"
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                Case 5
                    NewDigFreq = Str(DisplayFreq) + "000"
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                ' Inside a Case, 6 And (DigFreq < 10000) is evaluated bitwise with True as -1. It
                ' gives 6 when the comparison holds and 0 otherwise, so this arm takes length 6
                ' only below 10000; for example, 7040.1 becomes " 7040100".
                Case 6 And DigFreq < 10000
                    NewDigFreq = Str(DisplayFreq) + "00"
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                Case 6 And DigFreq > 10000
                    NewDigFreq = Str(DisplayFreq) + "000"
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                Case 7 And DigFreq < 10000
                    NewDigFreq = Str(DisplayFreq) + "0"
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                Case 7 And DigFreq > 10000
                    NewDigFreq = Str(DisplayFreq) + "00"
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                ' A length-8 value below 10000 already has three decimals, for example 3580.125
                ' gives " 3580125"; at or above 10000 it falls to the plain Case 8 and gains one
                ' zero.
                Case 8 And DigFreq < 10000
                    NewDigFreq = Str(DisplayFreq)
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                Case 8
                    NewDigFreq = Str(DisplayFreq) + "0"
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                Case 9
                    NewDigFreq = Str(DisplayFreq)
                    NewDigFreq = Replace(NewDigFreq, ".", "")
                ' Unlisted lengths, such as 1 to 3 or 10 and more, give "0" through implicit
                ' conversion.
                Case Else
                    NewDigFreq = 0
            End Select


            ' Val ignores the leading space from Str, so fldigi receives the plain number.
            If NewDigFreq <> OldRadioFreq Then
                Fldigi1.dSetMainFrequency(Val(NewDigFreq))
                OldRadioFreq = NewDigFreq
            End If

            Select Case MyInterfacenr
                Case 1
                    ' Automatic offset, a "Radio" caption setting, and the RTTY modes all show the
                    ' radio frequency as is. Otherwise the carrier divided by 1000 is added for
                    ' the USB group and subtracted for the LSB group, and a radio frequency of 0
                    ' or less shows 0. For example, 14070 in USB with carrier 1500 shows 14071.5.
                    If DigitalMMTYIo.AutoTXOffset Or DisplayCaptionFreq = "Radio" Then
                        DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency
                    Else
                        If (MyRadio().Mode = "RTTY") Or (MyRadio().Mode = "RTTY-R") Then
                            DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency
                        Else
                            Select Case MyRadio().Mode
                                Case "USB", "PSK", "AFSK-R", "CW-R"
                                    If MyRadio().Frequency > 0 Then
                                        DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency + (Fldigi1.iGetModemCarrier / 1000)
                                    Else
                                        DigitalMMTYIo.DigExactFreq1 = 0
                                    End If
                                Case "LSB", "PSK-R", "AFSK", "CW"
                                    If MyRadio().Frequency > 0 Then
                                        DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency - (Fldigi1.iGetModemCarrier / 1000)
                                    Else
                                        DigitalMMTYIo.DigExactFreq1 = 0
                                    End If
                                Case Else
                                    DigitalMMTYIo.DigExactFreq1 = MyRadio().Frequency
                            End Select
                        End If
                    End If
                    ' "#####.00" always prints two decimals, for example "14071.50  DI1"; a zero
                    ' value prints ".00".
                    Me.Text = DigitalMMTYIo.DigExactFreq1.ToString("#####.00") & "  DI" & MyInterfacenr & " " & InterfaceType & " - " & Fldigi1.sGetModemName
                Case 2
                    ' Same rules as interface 1, written to DigExactFreq2 and governed by
                    ' AutoTXOffset2.
                    If DigitalMMTYIo.AutoTXOffset2 Or DisplayCaptionFreq = "Radio" Then
                        DigitalMMTYIo.DigExactFreq2 = MyRadio().Frequency
                    Else
                        If (MyRadio().Mode = "RTTY") Or (MyRadio().Mode = "RTTY-R") Then
                            DigitalMMTYIo.DigExactFreq2 = MyRadio().Frequency
                        Else
                            Select Case MyRadio().Mode
                                Case "USB", "PSK", "AFSK-R", "CW-R"
                                    If MyRadio().Frequency > 0 Then
                                        DigitalMMTYIo.DigExactFreq2 = MyRadio().Frequency + (Fldigi1.iGetModemCarrier / 1000)
                                    Else
                                        DigitalMMTYIo.DigExactFreq2 = 0
                                    End If
                                Case "LSB", "PSK-R", "AFSK", "CW"
                                    If MyRadio().Frequency > 0 Then
                                        DigitalMMTYIo.DigExactFreq2 = MyRadio().Frequency - (Fldigi1.iGetModemCarrier / 1000)
                                    Else
                                        DigitalMMTYIo.DigExactFreq2 = 0
                                    End If
                                Case Else
                                    DigitalMMTYIo.DigExactFreq2 = MyRadio().Frequency
                            End Select
                        End If
                    End If

                    Me.Text = DigitalMMTYIo.DigExactFreq2.ToString("#####.00") & "  DI" & MyInterfacenr & " " & InterfaceType & " - " & Fldigi1.sGetModemName

            End Select

        Catch ex As Exception
            ' Any exception goes to HandleError; updates made before it, such as a mode or
            ' frequency already sent, stay in place.
            HandleError(ex, "", "", "")

        End Try


    End Sub
    ''' <summary>
    ''' Acts only when the channel under the mouse is paused, the QTC mode is "QSO" and the window
    ''' scroll setting is "Scrolling"; it then calls ChannelpauseRtn for that channel with the
    ''' string "False".
    ''' </summary>
    Private Sub FraRX_MouseMove(sender As Object, e As MouseEventArgs)
        Try
            ' Uses the DI2Pause flags for interface 2 and DI1Pause for any other number, both
            ' indexed by MouseIndex.
            If If(MyInterfacenr = 2, DigitalMMTYIo.DI2Pause(MouseIndex), DigitalMMTYIo.DI1Pause(MouseIndex)) = True Then
                If QTCMode = "QSO" Then
                    If DigitalMMTYIo.WindowScroll = "Scrolling" Then
                        ChannelpauseRtn(MouseIndex, "False")
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
End Class

End Namespace
