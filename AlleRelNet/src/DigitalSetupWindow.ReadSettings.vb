' Loads the digital-mode setup form's stored settings into its controls, reading each value with
' CommonWithPost.GetCYRETECSetting(key, default). The values are text, and they are converted by
' Val, by implicit Boolean conversion or by radio-button selection. The method also fills the
' FIFO, tuning-centre and sample-rate drop-downs with their fixed choices. When one of the two
' grab-window QSY clearing options is stored True, the method writes back to the settings through
' SaveSetupSetting. Every step runs inside one Try, so the first failing conversion or
' out-of-range assignment ends the load and hands the exception to SharedCode.HandleError.
Namespace AlleRel.Net
Partial Public Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs top to bottom with no return value. Controls are set in order, so any control after a
    ''' failing step keeps whatever value it already had.
    ''' </summary>
    Private Sub Read()
        Dim res As Boolean
        Dim t As Integer
        Dim BAUD As Double
        Dim FifoIdx As Integer
        Dim answer As Object

        Try
            ' Val turns the stored text into a number; a value outside the slider's
            ' Minimum..Maximum makes the Value setter throw, which skips all later settings.
            SquelchLev.Value = Val(CommonWithPost.GetCYRETECSetting("PSKSquelchlevel", 300))

            AFCSlider.Value = Val(CommonWithPost.GetCYRETECSetting("PSKAFCSearch", 50))

            ' FifoIdx first holds the font size here and is reassigned from UseMasterDTAFile
            ' further down.
            FifoIdx = Val(CommonWithPost.GetCYRETECSetting("Digiwindowfontsize", 10))
            Dim n1mmfont As String = CommonWithPost.GetCYRETECSetting("Digiwindowfont", "Microsoft Sans Serif")

            macroframe.Enabled = False
            Slider1.Value = Val(CommonWithPost.GetCYRETECSetting("PSKDigitalOutput", "100"))

            ' Keeps the numeric box showing the same output level as the slider just loaded.
            Text3.Text = Slider1.Value
            Dim SerialSnd As String = CommonWithPost.GetCYRETECSetting("PSKCWIDString", "None")
            ' "None" is the stored marker for no CWID string: the box is then disabled and shows a
            ' prompt, while a real string is shown and its check box ticked.
            If SerialSnd <> "None" Then
                Text1.Text = SerialSnd
                Check1.Checked = True
            Else
                Text1.Enabled = False
                Text1.Text = "Enter CWID String"
            End If

            ' Setting Checked from a string relies on VB's implicit conversion, so only text such
            ' as "True" or "False" converts; other text throws and ends the load.
            HPF.Checked = CommonWithPost.GetCYRETECSetting("PSKSHPFStatus", CStr(False))

            ' The same PSKAFCLevel key is read twice, once as the text shown and once as the
            ' scroll bar position, so both controls start in agreement.
            Text2.Text = CommonWithPost.GetCYRETECSetting("PSKAFCLevel", 12)
            HScrollBar1.Value = Val(CommonWithPost.GetCYRETECSetting("PSKAFCLevel", 12))

            Combo4.Text = CommonWithPost.GetCYRETECSetting("PSKNumberofChannels", 2)

            Check2.Checked = CommonWithPost.GetCYRETECSetting("DigitalSendSpaceonCallClick", False)
            Check13.Checked = CommonWithPost.GetCYRETECSetting("DigitalSendSpaceonGrab", False)
            Check14.Checked = CommonWithPost.GetCYRETECSetting("DigitalGrabnoDupes", False)

            chkClearGrabonCQ.Checked = CommonWithPost.GetCYRETECSetting("ClearGrabOnCQ", CStr(False))
            Check3.Checked = CommonWithPost.GetCYRETECSetting("MMTTYSendHamDefault", CStr(False))

            Check4.Checked = CommonWithPost.GetCYRETECSetting("MMTTYTurnAFCoffWithSP", CStr(False))
            Check6.Checked = CommonWithPost.GetCYRETECSetting("SendAltOwithAltG", CStr(False))

            Check16.Checked = CommonWithPost.GetCYRETECSetting("FindCallsinGarbage", CStr(False))

            chkGrabMasterandPrevCalls.Checked = CommonWithPost.GetCYRETECSetting("GrabMasterandPrevCalls", CStr(False))


            Dim highlightstyle As String = CommonWithPost.GetCYRETECSetting("DigitalTextHighlighting", "Foreground")
            ' A stored value other than Foreground or Background leaves both highlight radio
            ' buttons as they already were.
            Select Case highlightstyle
                Case "Foreground"
                    HighlightSelection1.Checked = True
                    HighlightSelection2.Checked = False
                Case "Background"
                    HighlightSelection1.Checked = False
                    HighlightSelection2.Checked = True
            End Select

            chkHighlighInsertion.Checked = CommonWithPost.GetCYRETECSetting("UseGreyInsertion", CStr(False))

            BAUD = Val(CommonWithPost.GetCYRETECSetting("PSKwSoundCH1", 0))

            ' Maps the stored channel 1 choice to a radio button: 0 to Option10, 1 to Option11, 2
            ' to Option12; e.g. stored "2" gives Option12. Any other number selects none.
            If BAUD = 0 Then
                Option10.Checked = True
            Else
                If BAUD = 2 Then
                    Option12.Checked = True
                Else
                    If BAUD = 1 Then
                        Option11.Checked = True
                    End If
                End If
            End If

            ' Same 0/1/2 mapping for channel 2, onto Option20, Option21 and Option22.
            BAUD = Val(CommonWithPost.GetCYRETECSetting("PSKwSoundCH2", 0))

            If BAUD = 0 Then
                Option20.Checked = True
            Else
                If BAUD = 2 Then
                    Option22.Checked = True
                Else
                    If BAUD = 1 Then
                        Option21.Checked = True
                    End If
                End If
            End If


            ' The macro type box is reset to its prompt on every load rather than restored from
            ' settings.
            Macrotype.Text = "Select"

            Check8.Checked = CommonWithPost.GetCYRETECSetting("PSKMFSKHandelCenter", CStr(False))
            Check9.Checked = CommonWithPost.GetCYRETECSetting("PSKMFSKMetricSquelch", CStr(False))
            Check7.Checked = CommonWithPost.GetCYRETECSetting("PSKTNCSoftwareControl", CStr(False))


            chkStackAnotherGrabs.Checked = CommonWithPost.GetCYRETECSetting("StackAnotherGrabs", CStr(False))

            SFC1Enabled.Checked = CommonWithPost.GetCYRETECSetting("DigitalSFCEnabled1", CStr(False))
            SFC2Enabled.Checked = CommonWithPost.GetCYRETECSetting("DigitalSFCEnabled2", CStr(False))
            SFCFrequency1.Text = CommonWithPost.GetCYRETECSetting("DigitalSFCFrequency1", "0")
            SFCFrequency2.Text = CommonWithPost.GetCYRETECSetting("DigitalSFCFrequency2", "0")
            ' Stored SFC frequencies use a leading B for plus and A for minus, e.g. "B50" becomes
            ' "+50". Replace swaps every B (or A) in the text, not only the first character.
            If Strings.Left(SFCFrequency1.Text, 1) = "B" Then
                SFCFrequency1.Text = Replace(SFCFrequency1.Text, "B", "+")
            End If
            If Strings.Left(SFCFrequency1.Text, 1) = "A" Then
                SFCFrequency1.Text = Replace(SFCFrequency1.Text, "A", "-")
            End If
            If Strings.Left(SFCFrequency2.Text, 1) = "B" Then
                SFCFrequency2.Text = Replace(SFCFrequency2.Text, "B", "+")
            End If
            If Strings.Left(SFCFrequency2.Text, 1) = "A" Then
                SFCFrequency2.Text = Replace(SFCFrequency2.Text, "A", "-")
            End If

            RTTYSpectLowerFrq.Text = CommonWithPost.GetCYRETECSetting("PSKRTTYSpectrumLowerFrq", 250)
            RTTYSpectUpperFrq.Text = CommonWithPost.GetCYRETECSetting("PSKRTTYSpectrumUpperFrq", 2700)
            OtherSpectLowerFrq.Text = CommonWithPost.GetCYRETECSetting("PSKOtherSpectrumLowerFrq", 250)
            OtherSpectUpperFrq.Text = CommonWithPost.GetCYRETECSetting("PSKOtherSpectrumUpperFrq", 2700)

            RTTYAlignfreq.Text = CommonWithPost.GetCYRETECSetting("DigitalMMTTYAlignFreq", 2125)
            MMVARIAlignFreqRtty.Text = CommonWithPost.GetCYRETECSetting("DigitalMMVARIAlignFreqRTTY", 1500)
            MMVARIAlignFreqOther.Text = CommonWithPost.GetCYRETECSetting("DigitalMMVARIAlignFreqOther", 1500)
            FldigiAlignFreqRtty.Text = CommonWithPost.GetCYRETECSetting("DigitalFLDIGIAlignFreqRTTY", 1500)
            FldigiAlignFreqOther.Text = CommonWithPost.GetCYRETECSetting("DigitalFLDIGIAlignFreqOther", 1500)

            ' The mode may be stored as "True"/"False" or as a number. True maps to 1 and False to
            ' 0, and numeric text overrides both, e.g. "2" gives 2. For any other text FifoIdx
            ' keeps the font size read at the top, and no case below matches unless that size is
            ' 0, 1 or 2.
            answer = CommonWithPost.GetCYRETECSetting("UseMasterDTAFile", 0)
            If answer = "True" Then FifoIdx = 1
            If answer = "False" Then FifoIdx = 0
            If IsNumeric(answer) Then FifoIdx = CInt(answer)
            Select Case FifoIdx
                ' Mode 0 (generic routines) disables the four resource check boxes and leaves
                ' their Checked state unread.
                Case 0
                    Option40.Checked = True
                    Option41.Checked = False
                    UseCallHistory.Enabled = False
                    UseTelnet.Enabled = False
                    UseMasterscp.Enabled = False
                    UseLoggedCalls.Enabled = False
                    Option42.Checked = False
                    Label6.Text = "Using Generic Routines will highlight anything that passes the  callsign validity check routines. "
                ' Mode 1 enables the resource check boxes and restores which ones are ticked.
                Case 1
                    Option40.Checked = False
                    Option41.Checked = True
                    UseCallHistory.Enabled = True
                    UseTelnet.Enabled = True
                    UseMasterscp.Enabled = True
                    UseLoggedCalls.Enabled = True
                    UseTelnet.Checked = CommonWithPost.GetCYRETECSetting("UseTelnetMatch", "False")
                    UseCallHistory.Checked = CommonWithPost.GetCYRETECSetting("UseCallHistoryMatch", "False")
                    UseMasterscp.Checked = CommonWithPost.GetCYRETECSetting("UseMasterMatch", "False")
                    UseLoggedCalls.Checked = CommonWithPost.GetCYRETECSetting("UseLogMatch", "False")
                    Option42.Checked = False
                    Label6.Text = "Using these resources will highlight only calls that are listed in the checked resources. All other calls will not be highlighted."
                ' Mode 2 enables and restores the same boxes as mode 1 but selects Option42
                ' instead of Option41.
                Case 2
                    Option40.Checked = False
                    Option41.Checked = False
                    UseCallHistory.Enabled = True
                    UseTelnet.Enabled = True
                    UseMasterscp.Enabled = True
                    UseLoggedCalls.Enabled = True
                    UseTelnet.Checked = CommonWithPost.GetCYRETECSetting("UseTelnetMatch", "False")
                    UseCallHistory.Checked = CommonWithPost.GetCYRETECSetting("UseCallHistoryMatch", "False")
                    UseMasterscp.Checked = CommonWithPost.GetCYRETECSetting("UseMasterMatch", "False")
                    UseLoggedCalls.Checked = CommonWithPost.GetCYRETECSetting("UseLogMatch", "False")
                    Option42.Checked = True
                    Label6.Text = "Using Combination Routines will highlight calls that are listed in the checked resources in the selected highlight method. Calls that are not in the checked resources will be highlighted Yellow in reverse highlight of what you are using."

            End Select

            ' The two QSY clearing options exclude each other. When this one is stored True, the
            ' ALWAYS option is unchecked and disabled, and it is saved as False.
            res = CommonWithPost.GetCYRETECSetting("ClearGrabWindowonQSY", CStr(False))
            Select Case res
                Case False
                    chkIfQSYwipesthenClear.Checked = False
                    chkQSYWillAlwaysClear.Enabled = True
                Case True
                    chkIfQSYwipesthenClear.Checked = True
                    chkQSYWillAlwaysClear.Checked = False
                    chkQSYWillAlwaysClear.Enabled = False
                    SaveSetupSetting("ClearGrabWindowonQSYALWAYS", False)
            End Select
            ' The mirror rule for the ALWAYS option: when True it unchecks and disables the other
            ' option and saves that option as False.
            res = CommonWithPost.GetCYRETECSetting("ClearGrabWindowonQSYALWAYS", CStr(False))
            Select Case res
                Case False
                    chkIfQSYwipesthenClear.Enabled = True
                    chkIfQSYwipesthenClear.Enabled = True
                Case True
                    chkQSYWillAlwaysClear.Checked = True
                    chkIfQSYwipesthenClear.Checked = False
                    chkIfQSYwipesthenClear.Enabled = False
                    SaveSetupSetting("ClearGrabWindowonQSY", False)
            End Select

            ' The RX and TX clock values are kept in base1, base12, base2 and base22; the same
            ' four keys are read again below as display text for the boxes.
            base1 = Val(CommonWithPost.GetCYRETECSetting("PSKRXClockFq1", 11025))
            base12 = Val(CommonWithPost.GetCYRETECSetting("PSKTXClockFq1", 0))
            base2 = Val(CommonWithPost.GetCYRETECSetting("PSKRXClockFq2", 11025))
            base22 = Val(CommonWithPost.GetCYRETECSetting("PSKTXClockFq2", 0))

            ' Scroll bar positions throw if the stored number is outside each bar's range.
            HScrollBar10.Value = Val(CommonWithPost.GetCYRETECSetting("PSKRXClockSlVal1", 500))
            HScrollBar20.Value = Val(CommonWithPost.GetCYRETECSetting("PSKTXClockSlVal1", 500))
            HScrollBar11.Value = Val(CommonWithPost.GetCYRETECSetting("PSKRXClockSlVal2", 500))
            HScrollBar21.Value = Val(CommonWithPost.GetCYRETECSetting("PSKTXClockSlVal2", 500))

            ' The rate is shown as text here; the drop-down's list of standard rates is only added
            ' at the end of the method.
            List30.Text = Val(CommonWithPost.GetCYRETECSetting("PSKRXClockFq1", 11025))
            TXOffset1.Text = Val(CommonWithPost.GetCYRETECSetting("PSKTXClockFq1", 0))
            List31.Text = Val(CommonWithPost.GetCYRETECSetting("PSKRXClockFq2", 11025))
            TXOffset2.Text = Val(CommonWithPost.GetCYRETECSetting("PSKTXClockFq2", 0))

            ' Stored names map to display labels, e.g. Medium1 shows as "Control Menus". An
            ' unrecognised name leaves the combo text unchanged.
            Dim mmTTYWindowStyle As String = CommonWithPost.GetCYRETECSetting("MMTTY Window Size", "Normal")
            Select Case mmTTYWindowStyle
                Case "Normal"
                    DefaultMMTTYWindow.Text = "Normal"
                Case "Small"
                    DefaultMMTTYWindow.Text = "Small"
                Case "Medium1"
                    DefaultMMTTYWindow.Text = "Control Menus"
                Case "Medium2"
                    DefaultMMTTYWindow.Text = "Control Buttons"
            End Select

            ' res is Boolean, so each stored "True"/"False" string is converted on assignment
            ' before it sets the check box.
            res = CommonWithPost.GetCYRETECSetting("MMTTY On Top", "True")
            MMTTYTOP.Checked = res
            res = CommonWithPost.GetCYRETECSetting("MMVARI On Top", "False")
            MMVARITOP.Checked = res
            res = CommonWithPost.GetCYRETECSetting("FLDIGI On Top", "False")
            FLDIGITOP.Checked = res

            DefaultRTTYInt.Text = CommonWithPost.GetCYRETECSetting("PreferredRTTYInterface", "MMVARI")
            DefaultPSKInt.Text = CommonWithPost.GetCYRETECSetting("PreferredPSKInterface", "MMVARI")

            DefaultWindowScroll.Text = CommonWithPost.GetCYRETECSetting("DigitalWindowScroll", "NonScrolling")

            ' These DXP38 combo indexes must lie within each control's existing items, or the
            ' SelectedIndex setter throws.
            cmbFilterWidth.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("DXP38FilterWidth", "2"))
            txtPTTDelay.Text = CommonWithPost.GetCYRETECSetting("DXP38PTTDelay", "1")
            txtPTTOffDelay.Text = CommonWithPost.GetCYRETECSetting("DXP38PTToffDelay", "1")
            txtSquelchLevel.Text = CommonWithPost.GetCYRETECSetting("DXP38SquelchLevel", "20")
            cmbDXP38BaudRate.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("DXP38BaudRate", "0"))
            cmbDXP38USOS.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("DXP38USOS", "0"))
            cmbDXP38RFGain.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("DXP38RFGain", "0"))
            DXP38MarkFreq.Text = CommonWithPost.GetCYRETECSetting("DXP38MarkFreq", "2125")
            DXP38SpaceFreq.Text = CommonWithPost.GetCYRETECSetting("DXP38SpaceFreq", "2295")
            DXP38Shift.Text = CommonWithPost.GetCYRETECSetting("DXP38Shift", "170")
            cmbDXP38TuningInd.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("DXP38TuningInd", "1"))
            ' Adds 71 entries, -35 to 35. Items are appended each time Read runs, so the list must
            ' start empty to avoid repeats.
            For t = -35 To 35
                cmbDXP38TuningindCenter.Items.Add(CStr(t))
            Next
            ' The stored centre value passes through Val, so text such as "5x" shows as 5.
            cmbDXP38TuningindCenter.Text = Val(CommonWithPost.GetCYRETECSetting("DXP38TuningIndCenter", "0"))

            BAUD = Val(CommonWithPost.GetCYRETECSetting("DXP38NorInvTones", "0"))

            ' DXP38 tones: 0 selects normal, 1 selects inverted, and any other value changes
            ' neither.
            If BAUD = 0 Then
                DXP38NorInvTones0.Checked = True
            Else
                If BAUD = 1 Then
                    DXP38NorInvTones1.Checked = True
                End If
            End If
            cmbDXP38FSKPolarity.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("DXP38FSKPolarity", "0"))
            cmbDXP38Echo.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("DXP38Echo", "0"))
            Dim xResString As String = CommonWithPost.GetCYRETECSetting("DisplayCaptionFreq", "Exact")
            ' "Radio" ticks Check12 and "Exact" clears it; other text leaves it unchanged.
            Select Case xResString
                Case "Radio"
                    Check12.Checked = True
                Case "Exact"
                    Check12.Checked = False
            End Select
            ' These two options default to True when no setting is stored, unlike most check boxes
            ' above.
            chkRXWindowtoGrab.Checked = CommonWithPost.GetCYRETECSetting("RXWindowaddtoGrab", True)
            chkDuelingCQStop.Checked = CommonWithPost.GetCYRETECSetting("DigitalDuelingCQStop", True)

            'FIFO Buffers
            Dim i As Integer = 0
            ' Step 4 from 4 to 32 gives eight sizes (4, 8, …, 32), indexes 0 to 7. For example,
            ' index 3 is 16.
            For t = 4 To 32 Step 4
                List10.Items.Add(t)
                i += 1
            Next
            For t = 4 To 32 Step 4
                List20.Items.Add(t)
                i += 1
            Next

            ' SelectedIndex needs the items just added, and an index above 7 throws. The Text
            ' assignment that follows then overrides the displayed value with the separately
            ' stored FIFO size.
            List10.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("PSKRXFifoIndex1", 3))
            List10.Text = Val(CommonWithPost.GetCYRETECSetting("PSKRXFifo1", 12))
            List20.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("PSKTXFifoIndex1", 2))
            List20.Text = Val(CommonWithPost.GetCYRETECSetting("PSKTXFifo1", 6))
            ' Channel 2's RX and TX FIFO lists get the same eight sizes before their indexes are
            ' restored.
            For t = 4 To 32 Step 4
                List11.Items.Add(t)
                i += 1
            Next

            For t = 4 To 32 Step 4
                List21.Items.Add(t)
                i += 1
            Next

            List11.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("PSKRXFifoIndex2", 3))
            List11.Text = Val(CommonWithPost.GetCYRETECSetting("PSKRXFifo2", 12))
            List21.SelectedIndex = Val(CommonWithPost.GetCYRETECSetting("PSKTXFifoIndex2", 2))
            List21.Text = Val(CommonWithPost.GetCYRETECSetting("PSKTXFifo2", 6))

            ' Standard sample rates offered in the channel 1 RX clock drop-down, in ascending
            ' order.
            List30.Items.Add(6000)
            List30.Items.Add(8000)
            List30.Items.Add(11025)
            List30.Items.Add(11100)
            List30.Items.Add(12000)
            List30.Items.Add(18000)
            List30.Items.Add(22050)
            List30.Items.Add(24000)
            List30.Items.Add(44100)
            List30.Items.Add(48000)
            List30.Items.Add(150000)

            ' Channel 2 gets the same eleven rates.
            List31.Items.Add(6000)
            List31.Items.Add(8000)
            List31.Items.Add(11025)
            List31.Items.Add(11100)
            List31.Items.Add(12000)
            List31.Items.Add(18000)
            List31.Items.Add(22050)
            List31.Items.Add(24000)
            List31.Items.Add(44100)
            List31.Items.Add(48000)
            List31.Items.Add(150000)


        Catch ex As Exception
            ' Any failure above lands here, and the controls not yet set keep their current
            ' values.
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

End Class
End Namespace
