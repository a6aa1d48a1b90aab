' Drives the macro editor, waterfall colour loading and callsign-highlight choice on the digital
' setup form. Choosing a program in Macrotype maps it to a set name, clears the buttons and calls
' LoadMacros, which fills the shared macrostr and macrocapstr arrays and the Macro buttons from a
' SQLite reader. A button press goes through MacroClick to macro_Click, which copies that slot
' into the edit fields and records macroindex. Macrosave_Click writes the edits back into the
' arrays, passes macroindex and setname1 to savemacro, then reloads, so a slot must be opened
' before saving.
Imports AlleRel.Net
Imports System.Data.SQLite
Imports AlleRel.Net.AlleRelCommon

Namespace AlleRel.Net
Partial Public Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every keystroke, storing the offset text together with the current scrollbar
    ''' position so the two settings stay paired.
    ''' </summary>
    Private Sub TXOffset2_TextChanged(sender As Object, e As EventArgs) Handles TXOffset2.TextChanged
        Try
            SaveSetupSetting("PSKTXClockFq2", TXOffset2.Text)
            SaveSetupSetting("PSKTXClockSlVal2", HScrollBar21.Value)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Each stored value is a Win32 colour integer that ColorTranslator.FromWin32 unpacks with red
    ''' in the low byte, so a stored 255 gives pure red. Val reads only the leading number, so a
    ''' non-numeric value becomes 0, which is black.
    ''' </summary>
    Private Sub LoadColors()
        Try
            ' Setting keys do not follow control order: the W swatches read colours 0, 1 and 6 to
            ' 11, the S swatches read 12 to 17, and the M swatches read 2 to 5.
            WColor0.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor0", "0"))))
            WColor1.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor1", "16776960"))))
            WColor2.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor6", "65535"))))
            WColor3.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor7", "33023"))))
            WColor4.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor8", "8388863"))))
            WColor5.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor9", "255"))))
            WColor6.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor10", "255"))))
            WColor7.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor11", "255"))))
            SColor0.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor12", "0"))))
            SColor1.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor13", "65280"))))
            SColor2.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor14", "16777215"))))
            SColor3.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor15", "8421504"))))
            SColor4.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor16", "16776960"))))
            SColor5.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor17", "16711680"))))
            MColor0.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor2", "16777215"))))
            MColor1.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor3", "255"))))
            MColor2.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor4", "16776960"))))
            MColor3.BackColor = ColorTranslator.FromWin32(CInt(Val(GetCYRETECSetting("PSKWaterfallColor5", "16711680"))))

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Loads one macro set into the buttons. Each row that is not hidden fills the next free slot:
    ''' its substituted abbreviation becomes the caption, its key becomes the text and its AutoNr is
    ''' stored beside it.
    ''' </summary>
    Private Sub LoadMacros(name As String)
        Dim MacroCaption As Object
        Dim drCurrentRecord As SQLiteDataReader = Nothing
        Dim sbSQL As New System.Text.StringBuilder
        Dim KEY As String
        Dim AutoNr As Long
        Dim i As Short

        Try
            ' "Select" is the placeholder entry, so no set is loaded and setname1 keeps its
            ' previous value.
            If name = "Select" Then Exit Sub
            ' setname1 is assigned before the name is checked, so an unrecognised name still
            ' becomes the set that Macrosave_Click later saves under.
            setname1 = name
            ' Maps each set name to the button group stored in the lookup table.
            ' Macrotype_TextChanged passes "Other" for the long Other option text.
            Select Case name
                Case "MMVARI"
                    drCurrentRecord = AdminDb.LookupTable.GetReaderByMacroButtonName("PSKBUTTON")
                Case "MMTTY,Fldigi"
                    drCurrentRecord = AdminDb.LookupTable.GetReaderByMacroButtonName("RTTY1BTN")
                Case "Other"
                    drCurrentRecord = AdminDb.LookupTable.GetReaderByMacroButtonName("RTTY2BTN")
                Case "Dxp38"
                    drCurrentRecord = AdminDb.LookupTable.GetReaderByMacroButtonName("RTTY3BTN")
                Case Else
                    Exit Sub
            End Select
            ' i counts only the rows that are shown, so slots are packed from 0 upward in reader
            ' order whatever the AutoNr values are.
            i = 0
            While drCurrentRecord.Read
                ' A leading "#" in the abbreviation hides the row, and a hidden row does not use
                ' up a slot.
                If Microsoft.VisualBasic.Left(NullsOk(drCurrentRecord![abbreviation]), 1) <> "#" Then
                    MacroCaption =
                                    CaptionSubstitution(NullsOk(drCurrentRecord![abbreviation]))
                    macrocapstr(i) = MacroCaption
                    macrostr(i, 0) = NullsOk(drCurrentRecord![key])
                    macrostr(i, 1) = NullsOk(drCurrentRecord![AutoNr])
                    Macro(i).Text = macrocapstr(i)
                    ' "-" is the stored marker for an empty macro, so the tooltip shows "Empty"
                    ' instead of the dash.
                    If macrostr(i, 0) = "-" Then
                        ToolTip.SetToolTip(Macro(i), "Empty")
                    Else
                        ToolTip.SetToolTip(Macro(i), macrostr(i, 0))
                    End If
                    i = i + 1S
                End If
            End While
            EndSubstitutions = ""
            Exit Sub

        Catch ex As System.IndexOutOfRangeException
            MsgBox("There is an issue with the number of macro's " &
                        "you are trying to load. This usually indicates you are" &
                        " trying to load to many macro's for the number of " &
                        "macro buttons you have chosen.")
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' Also runs on the early Exit Sub paths, so drCurrentRecord can still be Nothing here.
            CloseSQLiteDataReader(drCurrentRecord)
        End Try
    End Sub
    ''' <summary>
    ''' Shared MouseDown handler for all macro buttons. Each button's Tag holds its slot number; if
    ''' sender is not a Button, Index stays 0 and slot 0 is opened.
    ''' </summary>
    Public Sub MacroClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Macro15.MouseDown,
        Macro18.MouseDown, Macro17.MouseDown, Macro16.MouseDown, Macro19.MouseDown, Macro20.MouseDown, Macro21.MouseDown,
        Macro22.MouseDown, Macro26.MouseDown, Macro24.MouseDown, Macro25.MouseDown, Macro23.MouseDown, Macro14.MouseDown,
        Macro13.MouseDown, Macro9.MouseDown, Macro10.MouseDown, Macro8.MouseDown, Macro12.MouseDown,
        Macro11.MouseDown, Macro7.MouseDown, Macro6.MouseDown, Macro5.MouseDown, Macro3.MouseDown,
        Macro2.MouseDown, Macro4.MouseDown, Macro1.MouseDown, Macro0.MouseDown

        Dim Index As Integer

        Try
            If TypeOf sender Is Button Then
                Index = CType(sender, Button).Tag
            End If
            Call macro_Click(Index)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
    ''' <summary>
    ''' Copies the chosen slot into the editor. It sets macroindex last, and Macrosave_Click relies
    ''' on that value to decide which slot to write.
    ''' </summary>
    Private Sub macro_Click(ByVal Index As Integer)
        Try

            ' With no program chosen no set is loaded, so the editor is left as it is.
            If Macrotype.Text = "Select" Then Exit Sub

            macroframe.Enabled = True

            ' Turns the "-" empty marker back into a blank edit box.
            If macrostr(Index, 0) = "-" Then
                Macrotext.Text = ""
            Else
                Macrotext.Text = macrostr(Index, 0)
            End If
            ' A slot with no stored caption falls back to the button's current text, and that text
            ' is written into the array.
            If macrocapstr(Index) = "" Then
                macrocapstr(Index) = Macro(Index).Text
            End If
            MacroCaption.Text = macrocapstr(Index)

            macroindex = Index
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
    ''' <summary>
    ''' Fills Combo1 with the tokens that can be inserted into macro text. Items are appended
    ''' without clearing the list, so each call adds another full copy.
    ''' </summary>
    Private Sub Macroadd()
        Combo1.Items.Add("{TX}")
        Combo1.Items.Add("{RX}")
        Combo1.Items.Add("{STOPTX}")
        Combo1.Items.Add("{MYCALL}")
        Combo1.Items.Add("{CALL}")
        Combo1.Items.Add("{EXCH}")
        Combo1.Items.Add("{ENTER}")
        Combo1.Items.Add("{ENTERLF}")
        Combo1.Items.Add("{ESC}")
        Combo1.Items.Add("{GRAB}")
        Combo1.Items.Add("{DELALL}")
        Combo1.Items.Add("{DELTOP}")
        Combo1.Items.Add("{DELSEL}")
        Combo1.Items.Add("{LOG}")
        Combo1.Items.Add("{SCQ}")
        Combo1.Items.Add("{CLRRX}")
        Combo1.Items.Add("{CLRTX}")
        Combo1.Items.Add("{FILE:xxxx}")
        Combo1.Items.Add("!")
        Combo1.Items.Add("#")
        Combo1.Items.Add("*")
        Combo1.Items.Add("{END}")
        Combo1.Items.Add("{DATE}")
        Combo1.Items.Add("{DATE1}")
        Combo1.Items.Add("{DAYTIME}")
        Combo1.Items.Add("{DATEGMT}")
        Combo1.Items.Add("{TIME}")
        Combo1.Items.Add("{TIME1}")
        Combo1.Items.Add("{TIME2}")
        Combo1.Items.Add("{TIMEGMT}")
        Combo1.Items.Add("{TIMESTAMP}")
        Combo1.Items.Add("{GRID}")
        Combo1.Items.Add("{GRIDSQUARE}")
        Combo1.Items.Add("{KMGRIDDISTANCE}")
        Combo1.Items.Add("{GRIDBEARING}")
        Combo1.Items.Add("{REVGRIDBEARING}")
        Combo1.Items.Add("{OPERATOR}")
        Combo1.Items.Add("{ALIGN}")
        Combo1.Items.Add("{LRMHZ}")
        Combo1.Items.Add("{RRMHZ}")
        Combo1.Items.Add("{LDIGFQ}")
        Combo1.Items.Add("{RDIGFQ}")
        Combo1.Items.Add("{FREQ}")
        Combo1.Items.Add("{OTHERFREQ}")
        Combo1.Items.Add("{OTHERFREQCUT}")
        Combo1.Items.Add("{OTHERBAND}")
        Combo1.Items.Add("{OTHERMHZ}")
        Combo1.Items.Add("{JUMPRX}")
        Combo1.Items.Add("{JUMPRXTX}")
        Combo1.Items.Add("{PGUP}")
        Combo1.Items.Add("{PGDN}")
        Combo1.Items.Add("{RUN}")
        Combo1.Items.Add("{S&P}")
        Combo1.Items.Add("{COMMENT}")
        Combo1.Items.Add("{ADVSO2RON}")
        Combo1.Items.Add("{ADVSO2ROFF}")
        Combo1.Items.Add("{CLEARRIT}")
        Combo1.Items.Add("{WIPE}")
        Combo1.Items.Add("{SENTRST}")
        Combo1.Items.Add("{PREVNR}")
        Combo1.Items.Add("{PREVTIME}")
        Combo1.Items.Add("{LASTCALL}")
        Combo1.Items.Add("{LASTEXCH}")
        Combo1.Items.Add("{CLUSTER}")
        Combo1.Items.Add("{NAME}")
        Combo1.Items.Add("{CHNAME}")
        Combo1.Items.Add("{NAMEANDSPACE}")
        Combo1.Items.Add("{LOGTHENPOP}")
        Combo1.Items.Add("{LOGTHENGRAB}")
        Combo1.Items.Add("{STACKANOTHER}")
        Combo1.Items.Add("{SOCALLSTACK}")
        Combo1.Items.Add("{ALT-T}")
        Combo1.Items.Add("{ALT-Q}")
        Combo1.Items.Add("{ANTRX1TOGGLE}")
        Combo1.Items.Add("{ANTRX2TOGGLE}")
        Combo1.Items.Add("{ANTRX3TOGGLE}")
        Combo1.Items.Add("{ANTRX4TOGGLE}")
        Combo1.Items.Add("{CAT1HEX xxxx}")
        Combo1.Items.Add("{CAT2HEX xxxx}")
        Combo1.Items.Add("{CAT1ASC xxxx}")
        Combo1.Items.Add("{CAT2ASC xxxx}")
        Combo1.Items.Add("{CATA1HEX xxxx}")
        Combo1.Items.Add("{CATA2HEX xxxx}")
        Combo1.Items.Add("{CATA1ASC xxxx}")
        Combo1.Items.Add("{CATA2ASC xxxx}")
        Combo1.Items.Add("{CATI1HEX xxxx}")
        Combo1.Items.Add("{CATI2HEX xxxx}")
        Combo1.Items.Add("{CATI1ASC xxxx}")
        Combo1.Items.Add("{CATI2ASC xxxx}")
        Combo1.Items.Add("{CATDELAY #}")
        Combo1.Items.Add("{PROFILE0}")
        Combo1.Items.Add("{PROFILE1}")
        Combo1.Items.Add("{PROFILE2}")
        Combo1.Items.Add("{PROFILE3}")
        Combo1.Items.Add("{PROFILE4}")
        Combo1.Items.Add("{PROFILE5}")
        Combo1.Items.Add("{PROFILE6}")
        Combo1.Items.Add("{PROFILE7}")
        Combo1.Items.Add("{PROFILE8}")
        ' Str puts a leading space before non-negative numbers, which Trim removes. For example, i
        ' = 5 gives "{PASS 5}" followed by "{PASSMSG 5}", for 0 through 15.
        For i = 0 To 15
            Combo1.Items.Add("{PASS " & Trim(Str(i)) & "}")
            Combo1.Items.Add("{PASSMSG " & Trim(Str(i)) & "}")
        Next
        Combo1.Items.Add("{PASS 1800}")
        Combo1.Items.Add("{PASS 3500}")
        Combo1.Items.Add("{PASS 7000}")
        Combo1.Items.Add("{PASS 14000}")
        Combo1.Items.Add("{PASS 21000}")
        Combo1.Items.Add("{PASS 28000}")
        Combo1.Items.Add("{PASSMSG 1800}")
        Combo1.Items.Add("{PASSMSG 3500}")
        Combo1.Items.Add("{PASSMSG 7000}")
        Combo1.Items.Add("{PASSMSG 14000}")
        Combo1.Items.Add("{PASSMSG 21000}")
        Combo1.Items.Add("{PASSMSG 28000}")


        ' Adds {DI1} through {DI24}.
        For i = 1 To 24
            Combo1.Items.Add("{DI" & Trim(Str(i)) & "}")
        Next
        ' Character codes 65 to 90 are A to Z, giving {CTRL-A} through {CTRL-Z}.
        For cc = 65 To 90
            Combo1.Items.Add("{CTRL-" & Chr(cc) & "}")
        Next
        ' Adds the function-key tokens {F1} through {F12}.
        For i = 1 To 12
            Combo1.Items.Add("{F" & Trim(Str(i)) & "}")
        Next

    End Sub
    ''' <summary>
    ''' Writes the edited text and caption into slot macroindex, saves it, and reloads the whole
    ''' set.
    ''' </summary>
    Private Sub Macrosave_Click(sender As System.Object, e As System.EventArgs) Handles Macrosave.Click
        Dim tempcaptionstr(26) As String
        Try

            tempcaptionstr(macroindex) = Macrotext.Text
            ' An empty macro is stored as the "-" marker that LoadMacros and macro_Click treat as
            ' empty.
            If Macrotext.Text = "" Then Macrotext.Text = "-"
            ' Removes line breaks so the stored macro is a single line.
            Macrotext.Text = Replace(Macrotext.Text, vbCrLf, "")

            macrostr(macroindex, 0) = Macrotext.Text
            ' Captions are cut to 9 characters. For example, "CQ CONTEST" (10 characters) is
            ' stored as "CQ CONTES".
            If Len(MacroCaption.Text) > 9 Then
                MacroCaption.Text = Microsoft.VisualBasic.Left(MacroCaption.Text, 9)
            End If
            ' An empty caption becomes a single space, so it is not treated as blank and replaced
            ' from the button text the next time the slot is opened.
            If MacroCaption.Text = "" Then
                MacroCaption.Text = " "
            End If
            macrocapstr(macroindex) = MacroCaption.Text

            If macrostr(macroindex, 0) = "-" Then
                ToolTip.SetToolTip(Macro(macroindex), "Empty")
            Else
                ToolTip.SetToolTip(Macro(macroindex), macrostr(macroindex, 0))
            End If
            ToolTip.SetToolTip(Macro(macroindex), macrostr(macroindex, 0))

            ' Persists the slot under setname1, the set last passed to LoadMacros. The reload then
            ' rebuilds every caption and tooltip from the stored rows, including caption
            ' substitution.
            savemacro(macroindex, setname1)
            LoadMacros(setname1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Maps the program chosen in the combo to a macro set and reloads the buttons. TNCButtons is
    ''' shown only for the Other group and Dxp38.
    ''' </summary>
    Private Sub Macrotype_TextChanged(sender As System.Object, e As System.EventArgs) Handles Macrotype.TextChanged
        Dim setname As String = ""
        Try

            ' Skips the reload while LOADING is set.
            If LOADING Then Exit Sub


            Select Case Macrotype.Text
                Case "MMTTY,Fldigi"
                    setname = "MMTTY,Fldigi"
                    TNCButtons.Visible = False
                    macroframe.Enabled = True

                ' Every program in this group shares the single "Other" set.
                Case "Other,TinyFSK,Winkey,nanoIO,Morttyv5"
                    setname = "Other"
                    TNCButtons.Visible = True
                    macroframe.Enabled = True
                Case "MMVARI"
                    setname = "MMVARI"
                    TNCButtons.Visible = False
                    macroframe.Enabled = True
                Case "Dxp38"
                    setname = "Dxp38"
                    TNCButtons.Visible = True
                    macroframe.Enabled = True
                ' Leaves setname empty. The buttons are still cleared, and LoadMacros then sets
                ' setname1 to "" and exits without reading rows.
                Case Else
                    macroframe.Enabled = False
            End Select
            Clear_Macros()
            LoadMacros(setname)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Wired only to Option40 and Option41 clicks, so the Option42 branch runs only if this fires
    ''' while neither of those is checked. It saves 0, 1 or 2 to UseMasterDTAFile and enables the
    ''' resource checkboxes for 1 and 2.
    ''' </summary>
    Private Sub Option4_Click(sender As Object, e As EventArgs) Handles Option40.Click, Option41.Click
        Try

            If Option40.Checked = True Then
                Label6.Text = "Using Generic Routines will highlight anything that passes the " &
                             " callsign validity check routines. "
                SaveSetupSetting("UseMasterDTAFile", 0)
                UseCallHistory.Enabled = False
                UseTelnet.Enabled = False
                UseMasterscp.Enabled = False
                UseLoggedCalls.Enabled = False
            ElseIf Option41.Checked = True Then
                Label6.Text =
                    "Using these resources will highlight only calls that are listed in the checked resources. " &
                    "All other calls will not " &
                    "be highlighted."
                SaveSetupSetting("UseMasterDTAFile", 1)
                UseCallHistory.Enabled = True
                UseTelnet.Enabled = True
                UseMasterscp.Enabled = True
                UseLoggedCalls.Enabled = True
            ElseIf Option42.Checked = True Then
                Label6.Text =
                    "Using Combination Routines will highlight calls that are listed in the checked resources in the " &
                    "selected highlight method. Calls that are not in the checked resources will be highlighted Yellow " &
                    "in reverse highlight of what you are using."
                SaveSetupSetting("UseMasterDTAFile", 2)
                UseCallHistory.Enabled = True
                UseTelnet.Enabled = True
                UseMasterscp.Enabled = True
                UseLoggedCalls.Enabled = True
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
End Class
End Namespace
