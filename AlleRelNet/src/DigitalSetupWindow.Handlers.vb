Imports System.IO
Imports AlleRel.Net.DigitalMMTYIo

Namespace AlleRel.Net
Partial Public Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set while a routine moves a slider and its text box together, so the two do not echo.
    ''' </summary>
    Private Adjusting As Boolean

#Region "Routines"

    ''' <summary>
    ''' Saves a setting from this window and notes that the digital windows must reload.
    ''' </summary>
    Private Sub SaveSetupSetting(ByVal key As String, ByVal value As Object)
        SaveCYRETECSetting(key, value)
        If Not LOADING Then SettingsHaveChanged = True
    End Sub

    ''' <summary>
    ''' The lookup-table name of a macro set, as LoadMacros reads it.
    ''' </summary>
    Private Shared Function MacroButtonName(ByVal setname As String) As String
        Select Case setname
            Case "MMVARI"
                Return "PSKBUTTON"
            Case "MMTTY,Fldigi"
                Return "RTTY1BTN"
            Case "Other"
                Return "RTTY2BTN"
            Case "Dxp38"
                Return "RTTY3BTN"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Writes one button of a macro set back into its lookup row (a new row when the slot had
    ''' none). An empty macro is stored as "-".
    ''' </summary>
    Private Sub savemacro(ByVal index As Long, ByVal setname As String)
        Dim buttonName As String = MacroButtonName(setname)
        If buttonName = "" Then Exit Sub
        Dim key As String = macrostr(index, 0)
        If Len(key) = 0 Then key = "-"
        If IsNumeric(macrostr(index, 1)) Then
            AdminDb.LookupTable.ReplaceInto(CInt(macrostr(index, 1)), buttonName, macrocapstr(index), key, String.Empty)
        Else
            AdminDb.LookupTable.InsertInto(buttonName, macrocapstr(index), key)
        End If
    End Sub

    ''' <summary>
    ''' Empties the buttons and the edit boxes before another set is loaded.
    ''' </summary>
    Private Sub Clear_Macros()
        For i As Integer = 0 To 26
            macrostr(i, 0) = ""
            macrostr(i, 1) = ""
            macrocapstr(i) = ""
            If Macro(i) IsNot Nothing Then
                Macro(i).Text = ""
                ToolTip.SetToolTip(Macro(i), "")
            End If
        Next
        Macrotext.Text = ""
        MacroCaption.Text = ""
    End Sub

    ''' <summary>
    ''' Shows the rows of macro buttons the chosen count asks for: 0, 8, 16 or 24.
    ''' </summary>
    Private Sub ShowMacroRows(ByVal count As Integer)
        Macroframe1.Visible = count >= 8
        Macroframe2.Visible = count >= 16
        Macroframe3.Visible = count >= 24
    End Sub

    Private Sub FillSoundDevices()
        Dim outputs() As String = {"Default"}
        Dim inputs() As String = {"Default"}
        Try
            outputs = NAudioPlayer.GetOutputDevices("WaveOut").Split(","c)
            inputs = NAudioPlayer.GetInputDevices("WaveIn").Split(","c)
        Catch ex As Exception
            ' No sound system to ask: only the default device is offered.
        End Try
        Dim wasLoading As Boolean = LOADING
        LOADING = True
        FillSoundPair(DI1Combo30, DI1Combo31, "PSKSoundCardNum1", outputs, inputs)
        FillSoundPair(DI2Combo30, DI2Combo31, "PSKSoundCardNum2", outputs, inputs)
        LOADING = wasLoading
    End Sub

    Private Shared Sub FillSoundPair(ByVal outBox As ComboBox, ByVal inBox As ComboBox, ByVal key As String, ByVal outputs() As String, ByVal inputs() As String)
        outBox.Items.Clear()
        outBox.Items.AddRange(outputs)
        inBox.Items.Clear()
        inBox.Items.AddRange(inputs)
        ' Stored as "output,input" device numbers, as the MMVARI engine reads it.
        Dim parts() As String = Split(Replace(GetCYRETECSetting(key, "0,0"), "+", ","), ",")
        outBox.SelectedIndex = Math.Min(CInt(Val(parts(0))), outputs.Length - 1)
        inBox.SelectedIndex = Math.Min(CInt(Val(If(parts.Length > 1, parts(1), "0"))), inputs.Length - 1)
    End Sub

    Private Function Levels() As Integer()
        Return {SigLevel0, SigLevel1, SigLevel2, SigLevel3, SigLevel4, SigLevel5}
    End Function

    Private Sub SetLevel(ByVal i As Integer, ByVal value As Integer)
        Select Case i
            Case 0 : SigLevel0 = value
            Case 1 : SigLevel1 = value
            Case 2 : SigLevel2 = value
            Case 3 : SigLevel3 = value
            Case 4 : SigLevel4 = value
            Case 5 : SigLevel5 = value
        End Select
    End Sub

    ''' <summary>
    ''' Reads the six waterfall levels, stored as "A10A60A134A192A220A240".
    ''' </summary>
    Private Sub LoadLevels()
        Dim parts() As String = Split(GetCYRETECSetting("PSKWaterLevelSettings", "A10A60A134A192A220A240"), "A")
        Dim defaults() As Integer = {10, 60, 134, 192, 220, 240}
        For i As Integer = 0 To 5
            SetLevel(i, If(parts.Length > i + 1, CInt(Val(parts(i + 1))), defaults(i)))
        Next
    End Sub

    ''' <summary>
    ''' Asks for a colour for one of the waterfall labels and stores it as a Win32 colour.
    ''' </summary>
    Private Sub PickColor(ByVal box As Label, ByVal key As String)
        ColorDialog.Color = box.BackColor
        If ColorDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        box.BackColor = ColorDialog.Color
        SaveSetupSetting(key, ColorTranslator.ToWin32(ColorDialog.Color))
        pictlevel.Invalidate()
    End Sub

    ''' <summary>
    ''' The macro set that belongs to the open interface's engine.
    ''' </summary>
    Private Shared Function MacroSetFor(ByVal interfaceType As String) As String
        Select Case interfaceType
            Case "MMVARI"
                Return "MMVARI"
            Case "MMTTY", "Fldigi"
                Return "MMTTY,Fldigi"
            Case "Dxp38"
                Return "Dxp38"
            Case Nothing, ""
                Return "Select"
        End Select
        Return "Other,TinyFSK,Winkey,nanoIO,Morttyv5"
    End Function

    Private Shared Function SignedOffset(ByVal text As String) As String
        ' Stored with a leading B for plus and A for minus, as Read decodes it.
        text = Trim(text)
        If Strings.Left(text, 1) = "+" Then Return "B" & Mid(text, 2)
        If Strings.Left(text, 1) = "-" Then Return "A" & Mid(text, 2)
        Return text
    End Function

    ''' <summary>
    ''' Saves every setting this window shows, including those without a handler of their own.
    ''' </summary>
    Private Sub SaveAll()
        SaveSetupSetting("PSKSquelchlevel", SquelchLev.Value)
        SaveSetupSetting("PSKAFCSearch", AFCSlider.Value)
        SaveSetupSetting("PSKDigitalOutput", Slider1.Value)
        SaveSetupSetting("PSKAFCLevel", HScrollBar1.Value)
        SaveSetupSetting("PSKCWIDString", If(Check1.Checked, Text1.Text, "None"))
        SaveSetupSetting("PSKSHPFStatus", HPF.Checked)
        SaveSetupSetting("PSKNumberofChannels", Combo4.Text)
        SaveSetupSetting("DigitalSendSpaceonCallClick", Check2.Checked)
        SaveSetupSetting("DigitalSendSpaceonGrab", Check13.Checked)
        SaveSetupSetting("DigitalGrabnoDupes", Check14.Checked)
        SaveSetupSetting("ClearGrabOnCQ", chkClearGrabonCQ.Checked)
        SaveSetupSetting("MMTTYSendHamDefault", Check3.Checked)
        SaveSetupSetting("MMTTYTurnAFCoffWithSP", Check4.Checked)
        SaveSetupSetting("SendAltOwithAltG", Check6.Checked)
        SaveSetupSetting("FindCallsinGarbage", Check16.Checked)
        SaveSetupSetting("GrabMasterandPrevCalls", chkGrabMasterandPrevCalls.Checked)
        SaveSetupSetting("DigitalTextHighlighting", If(HighlightSelection2.Checked, "Background", "Foreground"))
        SaveSetupSetting("UseGreyInsertion", chkHighlighInsertion.Checked)
        SaveSetupSetting("PSKMFSKHandelCenter", Check8.Checked)
        SaveSetupSetting("PSKMFSKMetricSquelch", Check9.Checked)
        SaveSetupSetting("PSKTNCSoftwareControl", Check7.Checked)
        SaveSetupSetting("StackAnotherGrabs", chkStackAnotherGrabs.Checked)
        SaveSetupSetting("DigitalSFCEnabled1", SFC1Enabled.Checked)
        SaveSetupSetting("DigitalSFCEnabled2", SFC2Enabled.Checked)
        SaveSetupSetting("DigitalSFCFrequency1", SignedOffset(SFCFrequency1.Text))
        SaveSetupSetting("DigitalSFCFrequency2", SignedOffset(SFCFrequency2.Text))
        SaveSetupSetting("PSKRTTYSpectrumLowerFrq", RTTYSpectLowerFrq.Text)
        SaveSetupSetting("PSKRTTYSpectrumUpperFrq", RTTYSpectUpperFrq.Text)
        SaveSetupSetting("PSKOtherSpectrumLowerFrq", OtherSpectLowerFrq.Text)
        SaveSetupSetting("PSKOtherSpectrumUpperFrq", OtherSpectUpperFrq.Text)
        SaveSetupSetting("DigitalMMTTYAlignFreq", RTTYAlignfreq.Text)
        SaveSetupSetting("DigitalMMVARIAlignFreqRTTY", MMVARIAlignFreqRtty.Text)
        SaveSetupSetting("DigitalMMVARIAlignFreqOther", MMVARIAlignFreqOther.Text)
        SaveSetupSetting("DigitalFLDIGIAlignFreqRTTY", FldigiAlignFreqRtty.Text)
        SaveSetupSetting("DigitalFLDIGIAlignFreqOther", FldigiAlignFreqOther.Text)
        SaveSetupSetting("UseMasterDTAFile", If(Option42.Checked, 2, If(Option41.Checked, 1, 0)))
        SaveSetupSetting("UseTelnetMatch", UseTelnet.Checked)
        SaveSetupSetting("UseCallHistoryMatch", UseCallHistory.Checked)
        SaveSetupSetting("UseMasterMatch", UseMasterscp.Checked)
        SaveSetupSetting("UseLogMatch", UseLoggedCalls.Checked)
        SaveSetupSetting("ClearGrabWindowonQSY", chkIfQSYwipesthenClear.Checked)
        SaveSetupSetting("ClearGrabWindowonQSYALWAYS", chkQSYWillAlwaysClear.Checked)
        SaveSetupSetting("MMTTY On Top", MMTTYTOP.Checked)
        SaveSetupSetting("MMVARI On Top", MMVARITOP.Checked)
        SaveSetupSetting("FLDIGI On Top", FLDIGITOP.Checked)
        SaveSetupSetting("PreferredRTTYInterface", DefaultRTTYInt.Text)
        SaveSetupSetting("PreferredPSKInterface", DefaultPSKInt.Text)
        SaveSetupSetting("DigitalWindowScroll", DefaultWindowScroll.Text)
        SaveSetupSetting("DisplayCaptionFreq", If(Check12.Checked, "Radio", "Exact"))
        SaveSetupSetting("RXWindowaddtoGrab", chkRXWindowtoGrab.Checked)
        SaveSetupSetting("DigitalDuelingCQStop", chkDuelingCQStop.Checked)
        SaveSetupSetting("DXP38FilterWidth", cmbFilterWidth.SelectedIndex)
        SaveSetupSetting("DXP38PTTDelay", txtPTTDelay.Text)
        SaveSetupSetting("DXP38PTToffDelay", txtPTTOffDelay.Text)
        SaveSetupSetting("DXP38SquelchLevel", txtSquelchLevel.Text)
        SaveSetupSetting("DXP38BaudRate", cmbDXP38BaudRate.SelectedIndex)
        SaveSetupSetting("DXP38USOS", cmbDXP38USOS.SelectedIndex)
        SaveSetupSetting("DXP38RFGain", cmbDXP38RFGain.SelectedIndex)
        SaveSetupSetting("DXP38MarkFreq", DXP38MarkFreq.Text)
        SaveSetupSetting("DXP38SpaceFreq", DXP38SpaceFreq.Text)
        SaveSetupSetting("DXP38Shift", DXP38Shift.Text)
        SaveSetupSetting("DXP38TuningInd", cmbDXP38TuningInd.SelectedIndex)
        SaveSetupSetting("DXP38TuningIndCenter", cmbDXP38TuningindCenter.Text)
        SaveSetupSetting("DXP38NorInvTones", If(DXP38NorInvTones1.Checked, 1, 0))
        SaveSetupSetting("DXP38FSKPolarity", cmbDXP38FSKPolarity.SelectedIndex)
        SaveSetupSetting("DXP38Echo", cmbDXP38Echo.SelectedIndex)
        Select Case DefaultMMTTYWindow.Text
            Case "Control Menus"
                SaveSetupSetting("MMTTY Window Size", "Medium1")
            Case "Control Buttons"
                SaveSetupSetting("MMTTY Window Size", "Medium2")
            Case "Normal", "Small"
                SaveSetupSetting("MMTTY Window Size", DefaultMMTTYWindow.Text)
        End Select
    End Sub

#End Region

#Region "Form"

    Private Sub DigitalSetupWindow_Load(sender As Object, e As EventArgs) Handles Me.Load
        LOADING = True
        Try
            RestoreFormPosition(Me)
            Dim buttons() As Button = {Macro0, Macro1, Macro2, Macro3, Macro4, Macro5, Macro6, Macro7, Macro8, Macro9, Macro10, Macro11, Macro12,
                                       Macro13, Macro14, Macro15, Macro16, Macro17, Macro18, Macro19, Macro20, Macro21, Macro22, Macro23, Macro24, Macro25, Macro26}
            buttons.CopyTo(Macro, 0)
            Macroadd()
            LoadColors()
            LoadLevels()
            FillSoundDevices()
            Read()
            ' Read gives the clocks as stored; the sliders hold the fine part around whole rates.
            base1 = CLng(base1 - (HScrollBar10.Value - 500) / 100)
            base12 = CLng(base12 - (HScrollBar20.Value - 500) / 100)
            base2 = CLng(base2 - (HScrollBar11.Value - 500) / 100)
            base22 = CLng(base22 - (HScrollBar21.Value - 500) / 100)
            Combo2.Text = GetCYRETECSetting("NumberofMacros", "24")
            ShowMacroRows(CInt(Val(Combo2.Text)))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            LOADING = False
        End Try
        ' A right click on a macro button of an interface window opens its set for editing.
        If MacroEdit Then
            MacroEdit = False
            Dim di As DigitalInterface = If(intInterface = 2 AndAlso DigitalInterface2 IsNot Nothing, DigitalInterface2, DigitalInterface1)
            SSTab1.SelectedTab = TabPage3
            If di IsNot Nothing Then Macrotype.Text = MacroSetFor(di.InterfaceType)
        End If
    End Sub

    Private Sub DigitalSetupWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        pictlevel.Invalidate()
    End Sub

    Private Sub DigitalSetupWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        SaveFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Once settings have changed, the open interface windows are rebuilt so they use them.
    ''' </summary>
    Private Sub DigitalSetupWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not SettingsHaveChanged Then Exit Sub
        SettingsHaveChanged = False
        Try
            ResetDigitalWindows()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub DigitalSetupWindow_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        If Not ContainsFocus Then Activate()
    End Sub

    Private Sub DigitalSetupWindow_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        userDPI = CInt(e.Graphics.DpiX)
    End Sub

    Private Sub DigitalSetupWindow_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If SSTab1 Is Nothing Then Exit Sub
        SSTab1.Size = New Size(Math.Max(100, ClientSize.Width - 8), Math.Max(100, ClientSize.Height - 8))
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave1.Click, cmdSave2.Click, cmdSave3.Click, cmdSave4.Click, cmdSave6.Click
        Try
            SaveAll()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Close()
    End Sub

    ''' <summary>
    ''' On the macro page, the set of the open interface is loaded when none is chosen yet.
    ''' </summary>
    Private Sub SSTab1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SSTab1.SelectedIndexChanged
        If SSTab1.SelectedTab Is TabPage3 AndAlso Macrotype.Text = "Select" Then
            Dim di As DigitalInterface = If(DigitalInterface1, DigitalInterface2)
            If di IsNot Nothing Then Macrotype.Text = MacroSetFor(di.InterfaceType)
        ElseIf SSTab1.SelectedTab Is TabPage2 Then
            pictlevel.Invalidate()
        End If
    End Sub

    Private Sub MMVARIPanes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MMVARIPanes.SelectedIndexChanged
        ' Sound cards can come and go while the window is open.
        FillSoundDevices()
    End Sub

#End Region

#Region "General page"

    Private Sub SettingCheck_Click(sender As Object, e As EventArgs) Handles Check2.Click, Check3.Click, Check4.Click, Check6.Click, Check7.Click, Check8.Click, Check9.Click, Check13.Click, Check14.Click, Check16.Click, HPF.Click, chkClearGrabonCQ.Click, MMTTYTOP.Click, MMVARITOP.Click, FLDIGITOP.Click, SFC1Enabled.Click, SFC2Enabled.Click
        Dim box As CheckBox = CType(sender, CheckBox)
        Dim key As String = ""
        Select Case box.Name
            Case "Check2" : key = "DigitalSendSpaceonCallClick"
            Case "Check3" : key = "MMTTYSendHamDefault"
            Case "Check4" : key = "MMTTYTurnAFCoffWithSP"
            Case "Check6" : key = "SendAltOwithAltG"
            Case "Check7" : key = "PSKTNCSoftwareControl"
            Case "Check8" : key = "PSKMFSKHandelCenter"
            Case "Check9" : key = "PSKMFSKMetricSquelch"
            Case "Check13" : key = "DigitalSendSpaceonGrab"
            Case "Check14" : key = "DigitalGrabnoDupes"
            Case "Check16" : key = "FindCallsinGarbage"
            Case "HPF" : key = "PSKSHPFStatus"
            Case "chkClearGrabonCQ" : key = "ClearGrabOnCQ"
            Case "MMTTYTOP" : key = "MMTTY On Top"
            Case "MMVARITOP" : key = "MMVARI On Top"
            Case "FLDIGITOP" : key = "FLDIGI On Top"
            Case "SFC1Enabled" : key = "DigitalSFCEnabled1"
            Case "SFC2Enabled" : key = "DigitalSFCEnabled2"
        End Select
        If key <> "" Then SaveSetupSetting(key, box.Checked)
    End Sub

    Private Sub Check12_Click(sender As Object, e As EventArgs) Handles Check12.Click
        SaveSetupSetting("DisplayCaptionFreq", If(Check12.Checked, "Radio", "Exact"))
    End Sub

    Private Sub chkRXWindowtoGrab_Click(sender As Object, e As EventArgs) Handles chkRXWindowtoGrab.Click
        RXWindowaddtoGrab = chkRXWindowtoGrab.Checked
        SaveSetupSetting("RXWindowaddtoGrab", RXWindowaddtoGrab)
    End Sub

    ''' <summary>
    ''' The two QSY clear options exclude each other, as Read keeps them.
    ''' </summary>
    Private Sub chkIfQSYwipesthenClear_Click(sender As Object, e As EventArgs) Handles chkIfQSYwipesthenClear.Click
        SaveSetupSetting("ClearGrabWindowonQSY", chkIfQSYwipesthenClear.Checked)
        If chkIfQSYwipesthenClear.Checked Then
            chkQSYWillAlwaysClear.Checked = False
            SaveSetupSetting("ClearGrabWindowonQSYALWAYS", False)
        End If
        chkQSYWillAlwaysClear.Enabled = Not chkIfQSYwipesthenClear.Checked
    End Sub

    Private Sub chkQSYWillAlwaysClear_Click(sender As Object, e As EventArgs) Handles chkQSYWillAlwaysClear.Click
        SaveSetupSetting("ClearGrabWindowonQSYALWAYS", chkQSYWillAlwaysClear.Checked)
        If chkQSYWillAlwaysClear.Checked Then
            chkIfQSYwipesthenClear.Checked = False
            SaveSetupSetting("ClearGrabWindowonQSY", False)
        End If
        chkIfQSYwipesthenClear.Enabled = Not chkQSYWillAlwaysClear.Checked
    End Sub

    Private Sub HighlightSelection_Click(sender As Object, e As EventArgs) Handles HighlightSelection1.Click, HighlightSelection2.Click
        ' Foreground and background highlighting exclude each other.
        HighlightSelection1.Checked = (sender Is HighlightSelection1)
        HighlightSelection2.Checked = (sender Is HighlightSelection2)
        TextHighlight = If(HighlightSelection2.Checked, "Background", "Foreground")
        SaveSetupSetting("DigitalTextHighlighting", TextHighlight)
    End Sub

    Private Sub cmdMasterDtaHighlightColor_Click(sender As Object, e As EventArgs) Handles cmdMasterDtaHighlightColor.Click
        ColorDialog.Color = MasterDtaHighlightColor
        If ColorDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        MasterDtaHighlightColor = ColorDialog.Color
        SaveSetupSetting("MasterDtaHighlightColor", ColorTranslator.ToWin32(ColorDialog.Color))
    End Sub

    Private Sub DefaultMMTTYWindow_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DefaultMMTTYWindow.SelectedIndexChanged
        If LOADING Then Exit Sub
        Dim size() As String = {"Normal", "Small", "Medium1", "Medium2"}
        If DefaultMMTTYWindow.SelectedIndex >= 0 Then SaveSetupSetting("MMTTY Window Size", size(DefaultMMTTYWindow.SelectedIndex))
    End Sub

    Private Sub DefaultPSKInt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DefaultPSKInt.SelectedIndexChanged
        If Not LOADING Then SaveSetupSetting("PreferredPSKInterface", DefaultPSKInt.Text)
    End Sub

    Private Sub DefaultRTTYInt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DefaultRTTYInt.SelectedIndexChanged
        If Not LOADING Then SaveSetupSetting("PreferredRTTYInterface", DefaultRTTYInt.Text)
    End Sub

    Private Sub AlignFreq_KeyUp(sender As Object, e As KeyEventArgs) Handles RTTYAlignfreq.KeyUp, MMVARIAlignFreqRtty.KeyUp, MMVARIAlignFreqOther.KeyUp, FldigiAlignFreqRtty.KeyUp, FldigiAlignFreqOther.KeyUp
        Dim box As TextBox = CType(sender, TextBox)
        If Not IsNumeric(box.Text) Then Exit Sub
        Select Case box.Name
            Case "RTTYAlignfreq" : SaveSetupSetting("DigitalMMTTYAlignFreq", box.Text)
            Case "MMVARIAlignFreqRtty" : SaveSetupSetting("DigitalMMVARIAlignFreqRTTY", box.Text)
            Case "MMVARIAlignFreqOther" : SaveSetupSetting("DigitalMMVARIAlignFreqOther", box.Text)
            Case "FldigiAlignFreqRtty" : SaveSetupSetting("DigitalFLDIGIAlignFreqRTTY", box.Text)
            Case "FldigiAlignFreqOther" : SaveSetupSetting("DigitalFLDIGIAlignFreqOther", box.Text)
        End Select
    End Sub

    Private Sub SFCFrequency_LostFocus(sender As Object, e As EventArgs) Handles SFCFrequency1.LostFocus, SFCFrequency2.LostFocus
        Dim box As TextBox = CType(sender, TextBox)
        SaveSetupSetting(If(box Is SFCFrequency2, "DigitalSFCFrequency2", "DigitalSFCFrequency1"), SignedOffset(box.Text))
    End Sub

#End Region

#Region "MMVARI page"

    Private Sub Check1_Click(sender As Object, e As EventArgs) Handles Check1.Click
        Text1.Enabled = Check1.Checked
        If Check1.Checked AndAlso Text1.Text = "Enter CWID String" Then Text1.Text = ""
        SaveSetupSetting("PSKCWIDString", If(Check1.Checked, Text1.Text, "None"))
    End Sub

    Private Sub Text1_TextChanged(sender As Object, e As EventArgs) Handles Text1.TextChanged
        If Not LOADING AndAlso Check1.Checked Then SaveSetupSetting("PSKCWIDString", Text1.Text)
    End Sub

    Private Sub Combo4_TextChanged(sender As Object, e As EventArgs) Handles Combo4.TextChanged
        If Not LOADING AndAlso IsNumeric(Combo4.Text) Then SaveSetupSetting("PSKNumberofChannels", Combo4.Text)
    End Sub

    Private Sub SquelchLev_ValueChanged(sender As Object, e As EventArgs) Handles SquelchLev.ValueChanged
        If Not LOADING Then SaveSetupSetting("PSKSquelchlevel", SquelchLev.Value)
    End Sub

    Private Sub AFCSlider_ValueChanged(sender As Object, e As EventArgs) Handles AFCSlider.ValueChanged
        If Not LOADING Then SaveSetupSetting("PSKAFCSearch", AFCSlider.Value)
    End Sub

    Private Sub HScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar1.ValueChanged
        If Adjusting Then Exit Sub
        Adjusting = True
        Text2.Text = CStr(HScrollBar1.Value)
        Adjusting = False
        If Not LOADING Then SaveSetupSetting("PSKAFCLevel", HScrollBar1.Value)
    End Sub

    Private Sub Text2_TextChanged(sender As Object, e As EventArgs) Handles Text2.TextChanged
        If Adjusting OrElse Not IsNumeric(Text2.Text) Then Exit Sub
        Adjusting = True
        HScrollBar1.Value = CInt(Math.Max(HScrollBar1.Minimum, Math.Min(HScrollBar1.Maximum - HScrollBar1.LargeChange + 1, Val(Text2.Text))))
        Adjusting = False
        If Not LOADING Then SaveSetupSetting("PSKAFCLevel", Text2.Text)
    End Sub

    Private Sub Slider1_ValueChanged(sender As Object, e As EventArgs) Handles Slider1.ValueChanged
        If Adjusting Then Exit Sub
        Adjusting = True
        Text3.Text = CStr(Slider1.Value)
        Adjusting = False
        If Not LOADING Then SaveSetupSetting("PSKDigitalOutput", Slider1.Value)
    End Sub

    Private Sub Text3_TextChanged(sender As Object, e As EventArgs) Handles Text3.TextChanged
        If Adjusting OrElse Not IsNumeric(Text3.Text) Then Exit Sub
        Adjusting = True
        Slider1.Value = CInt(Math.Max(Slider1.Minimum, Math.Min(Slider1.Maximum, Val(Text3.Text))))
        Adjusting = False
        If Not LOADING Then SaveSetupSetting("PSKDigitalOutput", Slider1.Value)
    End Sub

    Private Sub SoundChannel_Click(sender As Object, e As EventArgs) Handles Option10.Click, Option11.Click, Option12.Click, Option20.Click, Option21.Click, Option22.Click
        ' Option1x are interface 1's channel (0, 1, 2), Option2x interface 2's.
        Dim name As String = CType(sender, RadioButton).Name
        SaveSetupSetting("PSKwSoundCH" & Mid(name, 7, 1), CInt(Mid(name, 8, 1)))
    End Sub

    Private Sub SoundCard_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DI1Combo30.SelectedIndexChanged, DI1Combo31.SelectedIndexChanged, DI2Combo30.SelectedIndexChanged, DI2Combo31.SelectedIndexChanged
        If LOADING Then Exit Sub
        If sender Is DI2Combo30 OrElse sender Is DI2Combo31 Then
            SaveSetupSetting("PSKSoundCardNum2", Math.Max(0, DI2Combo30.SelectedIndex) & "," & Math.Max(0, DI2Combo31.SelectedIndex))
        Else
            SaveSetupSetting("PSKSoundCardNum1", Math.Max(0, DI1Combo30.SelectedIndex) & "," & Math.Max(0, DI1Combo31.SelectedIndex))
        End If
    End Sub

    ''' <summary>
    ''' The RX clock boxes hold the sound card's rate; choosing or typing one makes it the whole
    ''' rate the slider fine-tunes around (in 0.01 Hz steps, 500 being no correction).
    ''' </summary>
    Private Sub RXClock_Changed(sender As Object, e As EventArgs) Handles List30.SelectedIndexChanged, List30.TextChanged, List31.SelectedIndexChanged, List31.TextChanged
        If LOADING OrElse Adjusting Then Exit Sub
        Dim box As ComboBox = CType(sender, ComboBox)
        If Not IsNumeric(box.Text) Then Exit Sub
        Dim nr As String = If(box Is List31, "2", "1")
        Dim bar As HScrollBar = If(box Is List31, HScrollBar11, HScrollBar10)
        If box Is List31 Then base2 = CLng(Val(box.Text)) Else base1 = CLng(Val(box.Text))
        Adjusting = True
        bar.Value = 500
        Adjusting = False
        SaveSetupSetting("PSKRXClockFq" & nr, box.Text)
        SaveSetupSetting("PSKRXClockSlVal" & nr, 500)
    End Sub

    Private Sub RXClockBar_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar10.ValueChanged, HScrollBar11.ValueChanged
        If LOADING OrElse Adjusting Then Exit Sub
        Dim two As Boolean = sender Is HScrollBar11
        Dim bar As HScrollBar = CType(sender, HScrollBar)
        Dim clock As String = Format(If(two, base2, base1) + (bar.Value - 500) / 100, "0.00")
        Adjusting = True
        If two Then List31.Text = clock Else List30.Text = clock
        Adjusting = False
        SaveSetupSetting("PSKRXClockFq" & If(two, "2", "1"), clock)
        SaveSetupSetting("PSKRXClockSlVal" & If(two, "2", "1"), bar.Value)
    End Sub

    Private Sub TXClockBar_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar20.ValueChanged, HScrollBar21.ValueChanged
        If LOADING Then Exit Sub
        ' Writing the offset box saves it with the slider value through its TextChanged.
        If sender Is HScrollBar21 Then
            TXOffset2.Text = Format(base22 + (HScrollBar21.Value - 500) / 100, "0.00")
        Else
            TXOffset1.Text = Format(base12 + (HScrollBar20.Value - 500) / 100, "0.00")
        End If
    End Sub

    Private Sub TXOffset1_TextChanged(sender As Object, e As EventArgs) Handles TXOffset1.TextChanged
        If LOADING Then Exit Sub
        SaveSetupSetting("PSKTXClockFq1", TXOffset1.Text)
        SaveSetupSetting("PSKTXClockSlVal1", HScrollBar20.Value)
    End Sub

    Private Sub Fifo_TextChanged(sender As Object, e As EventArgs) Handles List10.TextChanged, List11.TextChanged, List20.TextChanged, List21.TextChanged
        If LOADING Then Exit Sub
        Dim box As ComboBox = CType(sender, ComboBox)
        If Not IsNumeric(box.Text) Then Exit Sub
        ' List1x are the RX FIFOs, List2x the TX FIFOs; the last digit is the interface.
        Dim key As String = If(Mid(box.Name, 5, 1) = "1", "PSKRXFifo", "PSKTXFifo")
        Dim nr As String = If(Mid(box.Name, 6, 1) = "0", "1", "2")
        SaveSetupSetting(key & nr, box.Text)
        If box.SelectedIndex >= 0 Then SaveSetupSetting(Replace(key, "Fifo", "FifoIndex") & nr, box.SelectedIndex)
    End Sub

#End Region

#Region "Waterfall colours and levels"

    ''' <summary>
    ''' The colour labels and their setting numbers, as LoadColors reads them.
    ''' </summary>
    Private Sub ColorLabel_Click(sender As Object, e As EventArgs) Handles WColor0.Click, WColor1.Click, WColor2.Click, WColor3.Click, WColor4.Click, WColor5.Click, WColor6.Click, WColor7.Click,
        SColor0.Click, SColor1.Click, SColor2.Click, SColor3.Click, SColor4.Click, SColor5.Click, MColor0.Click, MColor1.Click, MColor2.Click, MColor3.Click
        Dim box As Label = CType(sender, Label)
        Dim n As Integer = CInt(Mid(box.Name, 7))
        Select Case Strings.Left(box.Name, 1)
            Case "W"
                If n >= 2 Then n += 4
            Case "S"
                n += 12
            Case "M"
                n += 2
        End Select
        PickColor(box, "PSKWaterfallColor" & n)
    End Sub

    Private Sub DefaultColors_Click(sender As Object, e As EventArgs) Handles DefaultColors.Click
        Dim defaults() As String = {"0", "16776960", "16777215", "255", "16776960", "16711680", "65535", "33023", "8388863", "255", "255", "255",
                                    "0", "65280", "16777215", "8421504", "16776960", "16711680"}
        For i As Integer = 0 To defaults.Length - 1
            SaveSetupSetting("PSKWaterfallColor" & i, defaults(i))
        Next
        SaveSetupSetting("PSKWaterLevelSettings", "A10A60A134A192A220A240")
        LoadColors()
        LoadLevels()
        pictlevel.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws the six waterfall levels over 0 to 255: each band in its waterfall colour, each
    ''' level as a line that can be dragged.
    ''' </summary>
    Private Sub pictlevel_Paint(sender As Object, e As PaintEventArgs) Handles pictlevel.Paint
        Dim w As Integer = Math.Max(1, pictlevel.ClientSize.Width)
        Dim h As Integer = pictlevel.ClientSize.Height
        Dim lv() As Integer = Levels()
        Dim bands() As Label = {WColor0, WColor2, WColor3, WColor4, WColor5, WColor6, WColor7}
        Dim x0 As Integer = 0
        For i As Integer = 0 To 6
            Dim x1 As Integer = If(i < 6, lv(i) * w \ 256, w)
            Using b As New SolidBrush(bands(i).BackColor)
                e.Graphics.FillRectangle(b, x0, 0, Math.Max(0, x1 - x0), h)
            End Using
            x0 = x1
        Next
        For i As Integer = 0 To 5
            Dim x As Integer = lv(i) * w \ 256
            e.Graphics.DrawLine(If(i = indicator, Pens.Red, Pens.Black), x, 0, x, h)
        Next
    End Sub

    Private Sub pictlevel_MouseDown(sender As Object, e As MouseEventArgs) Handles pictlevel.MouseDown
        ' The level nearest the pointer is the one dragged.
        Dim w As Integer = Math.Max(1, pictlevel.ClientSize.Width)
        Dim lv() As Integer = Levels()
        Dim best As Integer = 0
        For i As Integer = 1 To 5
            If Math.Abs(lv(i) * w \ 256 - e.X) < Math.Abs(lv(best) * w \ 256 - e.X) Then best = i
        Next
        indicator = best
        oldPos = e.X
        pictlevel.Invalidate()
    End Sub

    Private Sub pictlevel_MouseMove(sender As Object, e As MouseEventArgs) Handles pictlevel.MouseMove
        If e.Button <> MouseButtons.Left OrElse e.X = oldPos Then Exit Sub
        Dim lv() As Integer = Levels()
        Dim low As Integer = If(indicator > 0, lv(indicator - 1) + 1, 0)
        Dim high As Integer = If(indicator < 5, lv(indicator + 1) - 1, 255)
        SetLevel(indicator, Math.Max(low, Math.Min(high, e.X * 256 \ Math.Max(1, pictlevel.ClientSize.Width))))
        oldPos = e.X
        pictlevel.Invalidate()
    End Sub

    Private Sub pictlevel_MouseUp(sender As Object, e As MouseEventArgs) Handles pictlevel.MouseUp
        Dim text As String = ""
        For Each v As Integer In Levels()
            text &= "A" & v
        Next
        SaveSetupSetting("PSKWaterLevelSettings", text)
    End Sub

#End Region

#Region "Macro page"

    Private Sub Combo1_DoubleClick(sender As Object, e As EventArgs) Handles Combo1.DoubleClick
        If Combo1.SelectedItem Is Nothing Then Exit Sub
        Macrotext.SelectedText = CStr(Combo1.SelectedItem)
        Macrotext.Focus()
    End Sub

    Private Sub Combo2_TextChanged(sender As Object, e As EventArgs) Handles Combo2.TextChanged
        If Not IsNumeric(Combo2.Text) Then Exit Sub
        ShowMacroRows(CInt(Val(Combo2.Text)))
        If Not LOADING Then SaveSetupSetting("NumberofMacros", Combo2.Text)
    End Sub

    ''' <summary>
    ''' Reads a macro set from a text file, one button a line as "caption" Tab "macro", into the
    ''' chosen set.
    ''' </summary>
    Private Sub cmbIOMacros0_Click(sender As Object, e As EventArgs) Handles cmbIOMacros0.Click
        Try
            If MacroButtonName(setname1) = "" Then
                MsgBox("Please select a macro set first.", MsgBoxStyle.Information, Text)
                Exit Sub
            End If
            Using dlg As New OpenFileDialog With {.Title = "Import Macros", .Filter = "Macro Files (*.txt)|*.txt|All files (*.*)|*.*"}
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim lines() As String = File.ReadAllLines(dlg.FileName)
                For i As Integer = 0 To Math.Min(lines.Length, 27) - 1
                    Dim parts() As String = Split(lines(i), vbTab)
                    macrocapstr(i) = parts(0)
                    macrostr(i, 0) = If(parts.Length > 1, parts(1), "-")
                    savemacro(i, setname1)
                Next
            End Using
            LoadMacros(setname1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub cmbIOMacros1_Click(sender As Object, e As EventArgs) Handles cmbIOMacros1.Click
        Try
            If MacroButtonName(setname1) = "" Then
                MsgBox("Please select a macro set first.", MsgBoxStyle.Information, Text)
                Exit Sub
            End If
            Using dlg As New SaveFileDialog With {.Title = "Export Macros", .Filter = "Macro Files (*.txt)|*.txt|All files (*.*)|*.*", .FileName = MacroButtonName(setname1) & ".txt"}
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim lines As New List(Of String)
                For i As Integer = 0 To 26
                    If Len(macrostr(i, 0)) = 0 AndAlso Len(macrocapstr(i)) = 0 Then Exit For
                    lines.Add(macrocapstr(i) & vbTab & macrostr(i, 0))
                Next
                File.WriteAllLines(dlg.FileName, lines)
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region

End Class
End Namespace
