' Provides a modal settings dialog where the user picks one spectrum source for a calling
' SpectrumWindow and edits that source's options. On load, LoadForm copies the current
' AbstractSpectrumProcessing object (SpectrumData) and several of the caller's controls into the
' form, checks one source radio button based on the object's type, and shows only the controls
' that source uses. Mouse presses on source-affecting controls set IsRestartSpectrumRequired. OK
' validates, may ask for a program shutdown, and copies values back into SpectrumData and the
' caller. Set SpectrumData and CallingSpectrumWindow before the form loads, because loading
' dereferences both.
Imports System.ComponentModel
Imports IF_DLL

Namespace AlleRel.Net
Public Class SpectrumDialog

    ''' <summary>
    ''' The caller sets this processing object before the dialog loads. The dialog reads it in
    ''' CopySettingsFromSpectrumData and writes it in CopySettingsToSpectrumData. Its runtime type
    ''' decides which source button starts out checked.
    ''' </summary>
    Public SpectrumData As AbstractSpectrumProcessing
    ''' <summary>
    ''' The window that opened the dialog. The dialog reads display options from its controls and
    ''' writes them back on OK. It also calls its menu-item handlers so the window's own state
    ''' matches the chosen source.
    ''' </summary>
    Public CallingSpectrumWindow As SpectrumWindow
    ''' <summary>
    ''' Set only by SetRadioButton when the incoming processing object is an
    ''' ExtIOSpectrumProcessing. This makes OK ask for a program shutdown even if the user moves to
    ''' another source.
    ''' </summary>
    Private IsProgramShutdownRequired As Boolean = False
    ''' <summary>
    ''' Starts False and becomes True on any mouse press on a source button or on a field that
    ''' affects the running spectrum. It is never reset, so one press is enough for OK to apply the
    ''' source settings. A value changed by keyboard only leaves it False.
    ''' </summary>
    Private IsRestartSpectrumRequired As Boolean = False

    ''' <summary>
    ''' Raised by the shared style object whenever the application colour scheme changes, so the
    ''' open dialog repaints without being reopened.
    ''' </summary>
    Private Sub AppStyler_ColorsChanged() Handles AppStyler.ColorsChanged
        SetColors()
    End Sub
    ''' <summary>
    ''' Applies the common form fonts first, then overrides the controls that must match others:
    ''' group-box and radio labels follow ExtIODLLLabel, the input combo follows DLLComboBox, and
    ''' every source radio button uses the medium application font.
    ''' </summary>
    Private Sub AppStyler_FontsChanged() Handles AppStyler.FontsChanged
        AlleRelCommon.SetFormFonts(Me.Controls)
        RadioGroupBox.Font = ExtIODLLLabel.Font
        AssociatedRadioIs1.Font = RadioGroupBox.Font
        AssociatedRadioIs2.Font = AssociatedRadioIs1.Font
        InputSourceComboBox.Font = DLLComboBox.Font
        SDRServerButton.Font = AppStyler.MediumFont
        WaterfallBandmapButton.Font = SDRServerButton.Font
        AirspyButton.Font = SDRServerButton.Font
        IC7610Button.Font = SDRServerButton.Font
        Radio1Button.Font = SDRServerButton.Font
        Radio2Button.Font = SDRServerButton.Font
        ExtIOButton.Font = SDRServerButton.Font

    End Sub

    ''' <summary>
    ''' Rebuilds the input-source list from the shared N1MMIF source set each time the dropdown
    ''' opens. This keeps newly reported sources current. The current text is saved before
    ''' Items.Clear and restored afterwards, so a typed or previously chosen value survives the
    ''' reload even if it is not in the set.
    ''' </summary>
    Private Sub InputSourceComboBoxLoad()
        Try
            Dim DllArray() As String = AlleRelCommon.N1MMIF.SourceHashset.ToArray

            Dim t As String = InputSourceComboBox.Text
            InputSourceComboBox.Items.Clear()
            For Each sitem As String In DllArray
                InputSourceComboBox.Items.Add(sitem)
            Next
            InputSourceComboBox.Text = t
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Decides the form's DialogResult and then applies the settings. A non-empty validation
    ''' message keeps the dialog open by setting the result to None. Retry tells the caller a
    ''' shutdown was accepted, and OK means a normal apply. If no restart-relevant control was
    ''' pressed, the result is forced back to None, but the display settings are still copied before
    ''' closing.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Dim InvalidMessage As String = ""
        Try
            InvalidMessage = ValidateSettings()
            If InvalidMessage.Length > 0 Then
                MessageBox.Show(Me, InvalidMessage)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If
            ' A shutdown is needed if the dialog opened on an ExtIO source or if the ExtIO source
            ' is the one now chosen. For example, switching from ExtIO to another source still
            ' sets ShutdownRequiredNow through IsProgramShutdownRequired.
            Dim ShutdownRequiredNow As Boolean = IsProgramShutdownRequired
            If ExtIOButton.Checked = True Then
                ShutdownRequiredNow = True
            End If
            If ShutdownRequiredNow Then
                ' Answering No leaves the dialog open without copying anything.
                If MsgBox("This operation requires that CYRETEC+ close without saving other window settings. Is that ok?", MsgBoxStyle.YesNo, "Shutdown Required") = MsgBoxResult.No Then
                    Exit Sub
                End If
                Me.DialogResult = System.Windows.Forms.DialogResult.Retry
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
            If Not IsRestartSpectrumRequired Then
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            End If
            ' The copy runs after DialogResult is set, because the ExtIO path inside it marks the
            ' main program as shutting down.
            CopySettingsToSpectrumData()
            Me.Close()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Cancel closes the dialog without copying anything back to SpectrumData or the calling
    ''' window.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SpectrumDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadForm()

    End Sub

    ''' <summary>
    ''' The seven source buttons share one handler. Any change in which one is checked re-runs the
    ''' show/hide layout, including the uncheck event of the button being left.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SDRServerButton.CheckedChanged, ExtIOButton.CheckedChanged, Radio1Button.CheckedChanged, Radio2Button.CheckedChanged, WaterfallBandmapButton.CheckedChanged, AirspyButton.CheckedChanged, IC7610Button.CheckedChanged
        HideShowSpectrumsSourceControls()

    End Sub

    ''' <summary>
    ''' Records that the user touched a source selector. OK relies on this flag to decide whether to
    ''' restart the spectrum with the new source settings.
    ''' </summary>
    Private Sub RadioButton_MouseDown(sender As Object, e As MouseEventArgs) Handles IC7610Button.MouseDown, AirspyButton.MouseDown, ExtIOButton.MouseDown, Radio1Button.MouseDown, Radio2Button.MouseDown, SDRServerButton.MouseDown, WaterfallBandmapButton.MouseDown
        IsRestartSpectrumRequired = True
    End Sub

    ''' <summary>
    ''' Saves size and position on every close path, including OK, Cancel and the error close in
    ''' ShowHideGUIButton_Click, so the next open restores them.
    ''' </summary>
    Private Sub SpectrumDialog_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        SaveFormWindowState(Me, "", "")
        SaveFormPosition(Me, "", "")
    End Sub

    ''' <summary>
    ''' Re-reads the shared style object and reapplies fonts on every resize, so the overrides in
    ''' AppStyler_FontsChanged stay in effect after layout changes.
    ''' </summary>
    Private Sub SpectrumDialog_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        AppStyler = AlleRelCommon.AppStyles
        AppStyler_FontsChanged()

    End Sub

    Private Sub FrequencyBins_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FrequencyBins.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Choosing a DLL copies its file name into the input-source box, so for DLL-based sources the
    ''' name shown there is the DLL name.
    ''' </summary>
    Private Sub DLLComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DLLComboBox.SelectedIndexChanged
        InputSourceComboBox.Text = DLLComboBox.Text

    End Sub

    Private Sub AssociatedRadioIs1_CheckedChanged(sender As Object, e As EventArgs) Handles AssociatedRadioIs1.CheckedChanged
        HideShowSpectrumsSourceControls()

    End Sub

    Private Sub AssociatedRadioIs2_CheckedChanged(sender As Object, e As EventArgs) Handles AssociatedRadioIs2.CheckedChanged
        HideShowSpectrumsSourceControls()

    End Sub

    ''' <summary>
    ''' Refreshes the list only when the user opens the dropdown, not on load.
    ''' </summary>
    Private Sub InputSourceComboBox_DropDown(sender As Object, e As EventArgs) Handles InputSourceComboBox.DropDown
        InputSourceComboBoxLoad()
    End Sub

    Private Sub FrequencyBins_MouseDown(sender As Object, e As MouseEventArgs) Handles FrequencyBins.MouseDown
        IsRestartSpectrumRequired = True
    End Sub

    Private Sub DLLComboBox_MouseDown(sender As Object, e As MouseEventArgs) Handles DLLComboBox.MouseDown
        IsRestartSpectrumRequired = True
    End Sub

    Private Sub InputSourceComboBox_MouseDown(sender As Object, e As MouseEventArgs) Handles InputSourceComboBox.MouseDown
        IsRestartSpectrumRequired = True
    End Sub

    Private Sub SDRServerConnectionAddress_MouseDown(sender As Object, e As MouseEventArgs) Handles SDRServerConnectionAddress.MouseDown
        IsRestartSpectrumRequired = True
    End Sub

    Private Sub AirspyConnectionAddress_MouseDown(sender As Object, e As MouseEventArgs) Handles AirspyConnectionAddress.MouseDown
        IsRestartSpectrumRequired = True
    End Sub

    Private Sub IFFrequencyTextBox_MouseDown(sender As Object, e As MouseEventArgs) Handles IFFrequencyTextBox.MouseDown
        IsRestartSpectrumRequired = True
    End Sub

    ''' <summary>
    ''' Sets the title from the calling window and fixes the width. The height is derived from the
    ''' OK button's position plus a 100-pixel margin. It then lays out the source controls, applies
    ''' strings and styles, restores the saved position, and finally reads the current settings. The
    ''' dialog is made TopMost so it stays above the spectrum window while open.
    ''' </summary>
    Private Sub LoadForm()
        Try
            Text = "Spectrum Setup for " & CallingSpectrumWindow.Text
            Width = 1280
            Height = OK_Button.Top + OK_Button.Height + 100
            HideShowSpectrumsSourceControls()
            ' Past a fixed cutoff date the ExtIO source button is hidden, so new selections of
            ' that source become unavailable.
            If Date.Now > New DateTime(2024, 1, 31) Then
                ExtIOButton.Visible = False
            End If
            SetLocalStrings(Me, False)
            AppStyler = AlleRelCommon.AppStyles
            SetColors()
            RestoreFormPosition(Me, "", "")
            RestoreFormWindowState(Me, "", "")

            TopMost = True
            ' Runs last, after layout and styling, so the radio buttons it checks trigger a final
            ' layout pass with everything styled.
            CopySettingsFromSpectrumData()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Dir with a wildcard returns the first matching file name in the application folder. Each
    ''' later Dir() call returns the next match, and it returns an empty string when none remain,
    ''' which ends the loop. File names containing IC7610 are skipped because that source has its
    ''' own button.
    ''' </summary>
    Private Sub LoadDLLComboBox()
        Dim filename As String
        DLLComboBox.Items.Clear()
        filename = Dir(SharedCode.FilePathMgr.FolderPathApplication() & "\EXTIO*.dll")
        Do While filename <> ""
            If filename.Length > 0 AndAlso filename.Contains("IC7610") = False Then DLLComboBox.Items.Add(filename)
            filename = Dir() ' Get next entry.
        Loop
    End Sub

    ''' <summary>
    ''' SetRadioButton runs before the Try so the source-specific branch below sees the right
    ''' checked button. The input-source text is first set from SourceName, then replaced by
    ''' StartDLLFileName when that is non-empty and different. For example, a source named A with
    ''' DLL B ends up showing B.
    ''' </summary>
    Private Sub CopySettingsFromSpectrumData()
        SetRadioButton()

        InputSourceComboBox.Text = SpectrumData.SourceName

        Try
            With SpectrumData
                If .StartDLLFileName.Length > 0 AndAlso .StartDLLFileName <> InputSourceComboBox.Text Then InputSourceComboBox.Text = .StartDLLFileName
                DisplayBinsComboBox.Text = CallingSpectrumWindow.DisplayBinsComboBox.Text
                ' Both radio boxes are assigned from the same number, so an AssociatedRadioNr
                ' other than 1 or 2 leaves neither checked.
                AssociatedRadioIs1.Checked = .AssociatedRadioNr = 1
                AssociatedRadioIs2.Checked = .AssociatedRadioNr = 2
                FrequencyBins.Text = .FrequencyBins
                BarOrColumn.Text = CallingSpectrumWindow.BarOrColumn.Text
                IFFrequencyTextBox.Text = .IFFrequency
                ReverseIQCheckBox.Checked = .IsIQReversed
                SampleRate.Text = .SampleFrequency
                AirspyConnectionAddress.Text = CallingSpectrumWindow.AirspyConnectionAddress.Text
                SpotsYouCanHearCheckbox.Checked = CallingSpectrumWindow.ShowOnlyHeard.Checked
                SpotsToShow.Text = .WhichSpots
                RedMarkersToShow.Text = .WhichRedSignalMarkers

                'All other spectrum sources
                Dim StartDate As Date = AlleRelCommon.Station.CurrentContestInstance.StartDate
                StartDate.AddHours(9)
                ' Select Case True runs the first branch whose button is checked. Only the SDR
                ' server and ExtIO branches copy anything beyond the common fields above.
                Select Case True

                    Case SDRServerButton.Checked 'CYRETEC Spectum Server
                        CopySDRServerSettingsFromSpectrumData()

                    Case WaterfallBandmapButton.Checked
                        CopyExternalSettingsFromSpectrumData()

                    Case AirspyButton.Checked
                        CopySpyServerSettingsFromSpectrumData()

                    Case IC7610Button.Checked
                        CopyIC7610SettingsFromSpectrumData()

                    Case Radio1Button.Checked

                        CopyRadio1SettingsFromSpectrumData()

                    Case Radio2Button.Checked
                        CopyRadio2SettingsFromSpectrumData()

                    Case ExtIOButton.Checked
                        CopyIQSettingsFromSpectrumData()

                End Select
            End With

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The order of the cases matters. A processing object with UseSDRServer set selects the SDR
    ''' server button whatever its type. Only otherwise is the object's concrete type tested. A type
    ''' matching none of the cases leaves every source button unchanged.
    ''' </summary>
    Private Sub SetRadioButton()
        With SpectrumData
            Select Case True
                Case .UseSDRServer 'CYRETEC Spectrum Server 
                    SDRServerButton.Checked = True

                Case TypeOf SpectrumData Is WaterfallBandmapSpectrumProcessing
                    WaterfallBandmapButton.Checked = True

                Case TypeOf SpectrumData Is AirspySpectrumProcessing

                    AirspyButton.Checked = True

                Case TypeOf SpectrumData Is IC7610SpectrumProcessing
                    IC7610Button.Checked = True

                ' For this type, the radio button is chosen by the associated radio number: 1
                ' checks Radio1Button and 2 checks Radio2Button. Any other number leaves both
                ' unchecked.
                Case TypeOf SpectrumData Is Icom7300SpectrumProcessing
                    Radio1Button.Checked = .AssociatedRadioNr = 1
                    Radio2Button.Checked = .AssociatedRadioNr = 2

                Case TypeOf SpectrumData Is ExtIOSpectrumProcessing

                    ExtIOButton.Checked = True
                    IsProgramShutdownRequired = True

            End Select
        End With

    End Sub

    ''' <summary>
    ''' DLLComboBox.SelectedText replaces the selected text in the combo's edit box rather than
    ''' picking a list item. The input source first gets SourceName. It is overwritten with
    ''' StartDLLFileName only when that name is found among the DLL list entries, which
    ''' LoadDLLComboBox filled when the SDR server controls were shown.
    ''' </summary>
    Private Sub CopySDRServerSettingsFromSpectrumData()
        With SpectrumData
            DLLComboBox.SelectedText = .StartDLLFileName
            InputSourceComboBox.Text = .SourceName
            If InputSourceComboBox.Text <> .StartDLLFileName Then
                For Each st As String In DLLComboBox.Items
                    If st = .StartDLLFileName Then
                        InputSourceComboBox.Text = .StartDLLFileName
                        Exit For
                    End If
                Next
            End If
            SDRServerConnectionAddress.Text = .SDRServerConnectionAddress
        End With
    End Sub

    Private Sub CopyExternalSettingsFromSpectrumData()
        With SpectrumData

        End With
    End Sub

    Private Sub CopySpyServerSettingsFromSpectrumData()
        With SpectrumData
        End With
    End Sub

    Private Sub CopyIC7610SettingsFromSpectrumData()
        With SpectrumData
        End With
    End Sub

    Private Sub CopyRadio1SettingsFromSpectrumData()
    End Sub
    Private Sub CopyRadio2SettingsFromSpectrumData()
        With SpectrumData
        End With
    End Sub

    ''' <summary>
    ''' Only the DLL name is restored for the ExtIO source. The input-source box keeps the value set
    ''' in CopySettingsFromSpectrumData.
    ''' </summary>
    Private Sub CopyIQSettingsFromSpectrumData()
        With SpectrumData

            DLLComboBox.SelectedText = .StartDLLFileName

        End With
    End Sub

    ''' <summary>
    ''' Spot filters, associated radio and display options are always applied, and
    ''' AssociatedRadioMenuItem_Click is invoked so the calling window acts on the new radio number.
    ''' Everything after the IsRestartSpectrumRequired check changes the running source and is
    ''' skipped when no restart-relevant control was pressed. UseSDRServer is cleared here and set
    ''' again only by the SDR server branch, so choosing any other source turns it off.
    ''' </summary>
    Private Sub CopySettingsToSpectrumData()

        Try
            With SpectrumData
                .WhichSpots = SpotsToShow.Text
                .WhichRedSignalMarkers = RedMarkersToShow.Text
                CallingSpectrumWindow.ShowSignalsCheckBox.Checked = True
                If AssociatedRadioIs1.Checked Then
                    .AssociatedRadioNr = 1
                End If
                If AssociatedRadioIs2.Checked Then
                    .AssociatedRadioNr = 2
                End If
                CallingSpectrumWindow.AssociatedRadioMenuItem_Click(Me, New EventArgs)

                CallingSpectrumWindow.BarOrColumn.Text = CStr(BarOrColumn.SelectedItem)
                CallingSpectrumWindow.DisplayBinsComboBox.Text = DisplayBinsComboBox.Text
                CallingSpectrumWindow.ShowOnlyHeard.Checked = SpotsYouCanHearCheckbox.Checked
                If IsRestartSpectrumRequired = False Then Exit Sub
                CallingSpectrumWindow.FrequencyBinsComboBox.Text = FrequencyBins.Text
                ' Val parses the leading numeric part of the text and returns 0 for non-numeric
                ' text, so an empty box stores 0 bins.
                SpectrumData.FrequencyBins = Val(FrequencyBins.Text)
                .UseSDRServer = False
                CallingSpectrumWindow.UseSDRServerCheckbox.Checked = False
                .IsIQReversed = ReverseIQCheckBox.Checked
                ' Any state other than radio 1 checked, including neither box checked, binds the
                ' window to the right radio.
                If AssociatedRadioIs1.Checked Then
                    CallingSpectrumWindow.Radio = AlleRelCommon.Station.leftRadio

                Else
                    CallingSpectrumWindow.Radio = AlleRelCommon.Station.rightRadio
                End If

                'All other spectrum sources
                Select Case True

                    Case SDRServerButton.Checked 'CYRETEC Spectum Server
                        CopySDRServerSettingsToSpectrumData()

                    Case WaterfallBandmapButton.Checked
                        CopyExternalSettingsToSpectrumData()

                    Case AirspyButton.Checked
                        CopySpyServerSettingsToSpectrumData()

                    Case IC7610Button.Checked
                        CopyIC7610SettingsToSpectrumData()

                    Case Radio1Button.Checked

                        CopyRadio1SettingsToSpectrumData()

                    Case Radio2Button.Checked

                        CopyRadio2SettingsToSpectrumData()

                    Case ExtIOButton.Checked
                        CopyIQSettingsToSpectrumData()

                End Select
            End With

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a default port when the address has no colon. The port is 13064 plus the associated
    ''' radio number, so radio 1 gives 13065 and radio 2 gives 13066. The completed text is stored,
    ''' then split again so ServerPort holds the numeric part after the colon. This relies on
    ''' ValidateSDRServerSettings having already rejected more than one colon or a non-numeric port.
    ''' </summary>
    Private Sub CopySDRServerSettingsToSpectrumData()

        With SpectrumData

            .StartDLLFileName = DLLComboBox.Text

            Dim s() = SDRServerConnectionAddress.Text.Split(":")
            If s.Count < 2 Then
                SDRServerConnectionAddress.Text += ":" & (13064 + .AssociatedRadioNr) '13064, 13065
            End If
            .SDRServerConnectionAddress = SDRServerConnectionAddress.Text
            s = .SDRServerConnectionAddress.Split(":")
            .ServerPort = CInt(s(1))


            ' The SDR server source is recorded under the same "External" category as the
            ' waterfall bandmap source. UseSDRServer is what distinguishes it when the dialog is
            ' reopened.
            .SourceCategory = "External"
            CallingSpectrumWindow.WriteSetting("SourceCategory", SpectrumData.SourceCategory)

            .UseSDRServer = True
            With CallingSpectrumWindow
                .InputSourceNameMenuItem.Text = InputSourceComboBox.Text
                .StartDLL.Text = InputSourceComboBox.Text

                .IQViaExtIODllToolStripMenuItem.Checked = False

                .SourceSendingToPortMenuItem.Checked = True
                .UseSDRServerCheckbox.Checked = True

            End With
        End With
    End Sub

    ''' <summary>
    ''' Clears the DLL name, so CopySettingsFromSpectrumData will later show SourceName for this
    ''' source, and mirrors the empty DLL name into the window's StartDLL field.
    ''' </summary>
    Private Sub CopyExternalSettingsToSpectrumData()
        With SpectrumData
            .SourceCategory = "External"
            .StartDLLFileName = ""
            .SourceName = InputSourceComboBox.Text
            With CallingSpectrumWindow
                .WriteSetting("SourceCategory", SpectrumData.SourceCategory)
                .WriteSetting("SourceCategory", SpectrumData.SourceCategory)
                .StartDLL.Text = SpectrumData.StartDLLFileName
            End With

        End With
    End Sub

    ''' <summary>
    ''' The IF frequency goes through Val, so non-numeric text is stored as 0. The window's address
    ''' and frequency boxes receive the raw text so they match what the user typed.
    ''' </summary>
    Private Sub CopySpyServerSettingsToSpectrumData()
        With SpectrumData
            .SourceCategory = "Airspy HF+"
            CallingSpectrumWindow.AirspyConnectionAddress.Text = AirspyConnectionAddress.Text
            SpectrumData.IFFrequency = Val(IFFrequencyTextBox.Text)
            CallingSpectrumWindow.IFFrequencyTextBox.Text = IFFrequencyTextBox.Text
            CallingSpectrumWindow.WriteSetting("SourceCategory", .SourceCategory)
        End With

    End Sub

    Private Sub CopyIC7610SettingsToSpectrumData()

        With SpectrumData
            .SourceCategory = "IC7610 I/Q via FTDI dll"
            CallingSpectrumWindow.WriteSetting("SourceCategory", .SourceCategory)
        End With
    End Sub

    ''' <summary>
    ''' After recording the category, the window's own Radio 1 source menu handler is called so that
    ''' the window performs the source switch itself.
    ''' </summary>
    Private Sub CopyRadio1SettingsToSpectrumData()
        With SpectrumData
            .SourceCategory = "Radio 1"
            CallingSpectrumWindow.WriteSetting("SourceCategory", .SourceCategory)
        End With
        CallingSpectrumWindow.SourceRadio1MenuItem_Click(Me, New EventArgs)

    End Sub
    Private Sub CopyRadio2SettingsToSpectrumData()
        With SpectrumData
            .SourceCategory = "Radio 2"
            CallingSpectrumWindow.WriteSetting("SourceCategory", .SourceCategory)
        End With
        CallingSpectrumWindow.SourceRadio2MenuItem_Click(Me, New EventArgs)

    End Sub
    ''' <summary>
    ''' Sets the main program's IsShuttingDown flag before invoking the window's ExtIO menu handler.
    ''' This matches the shutdown prompt that OK always shows when this source is chosen.
    ''' </summary>
    Private Sub CopyIQSettingsToSpectrumData()
        With SpectrumData
            .SourceCategory = "I/Q via ExtIO dll"
            .StartDLLFileName = InputSourceComboBox.Text
            CallingSpectrumWindow.WriteSetting("SourceCategory", .SourceCategory)
            CallingSpectrumWindow.SourceNameMenuItem.Text = "I/Q via ExtIO dll"
            CWIFMain.IsShuttingDown = True
            CallingSpectrumWindow.IQViaExtIODllToolStripMenuItem_Click(Me, New EventArgs)
        End With
    End Sub

    ''' <summary>
    ''' Returns an empty string when the settings are acceptable. Otherwise it returns one or more
    ''' CRLF-terminated messages that OK shows before keeping the dialog open. Each per-source
    ''' validator takes the message so far and returns it with its own text appended. Only the SDR
    ''' server branch currently adds checks.
    ''' </summary>
    Private Function ValidateSettings() As String
        Dim InvalidMessage As String = ""
        Try
            Select Case True

                Case SDRServerButton.Checked 'CYRETEC Spectum Server
                    InvalidMessage = ValidateSDRServerSettings(InvalidMessage)
                    If DLLComboBox.Text.Length = 0 Then InvalidMessage += "You must specify a dll to start" & vbCrLf

                Case WaterfallBandmapButton.Checked
                    InvalidMessage = ValidateExternalSettings(InvalidMessage)

                Case AirspyButton.Checked
                    InvalidMessage = ValidateSpyServerSettings(InvalidMessage)


                Case IC7610Button.Checked
                    InvalidMessage = ValidateIC7610Settings(InvalidMessage)
                Case Radio1Button.Checked
                    InvalidMessage = ValidateRadio1Settings(InvalidMessage)

                Case Radio2Button.Checked
                    InvalidMessage = ValidateRadio2Settings(InvalidMessage)

                Case ExtIOButton.Checked
                    InvalidMessage = ValidateIQSettings(InvalidMessage)

            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


        Return InvalidMessage
    End Function

    ''' <summary>
    ''' Accepts an IP address with an optional port, such as an address alone or an address followed
    ''' by :13065. The text is split on colons: more than two parts, or a first part that
    ''' IPAddress.TryParse rejects, fails at once, so host names and IPv6 literals are rejected.
    ''' Empty text splits into one empty part and also fails.
    ''' </summary>
    Private Function ValidateSDRServerSettings(ByVal InvalidMessage As String) As String
        Dim strArr() As String
        Dim ValidIPAddress As System.Net.IPAddress = Nothing
        Try
            strArr = SDRServerConnectionAddress.Text.Split(":")

            If strArr.Length < 1 OrElse
               strArr.Length > 2 OrElse
               Not System.Net.IPAddress.TryParse(strArr(0), ValidIPAddress) Then

                InvalidMessage &= "Invalid SDR Server Connection address:" & SDRServerConnectionAddress.Text & vbCrLf
                Return InvalidMessage
            End If
            If strArr.Length = 2 AndAlso Not IsNumeric(strArr(1)) Then
                InvalidMessage &= "Invalid SDR Server Connection port:" & strArr(1) & vbCrLf
                Return InvalidMessage
            End If
            If strArr.Length = 2 Then
                ' The string is compared with a number through implicit conversion. A port of 0
                ' fails the first test and 70000 fails the second, so only 1 to 65535 passes.
                If strArr(1) <= 0 OrElse
                    Val(strArr(1)) > 65535 Then
                    InvalidMessage &= "Invalid SDR Server Connection port:" & strArr(1) & vbCrLf
                    Return InvalidMessage
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


        Return InvalidMessage
    End Function

    Private Function ValidateExternalSettings(ByVal InvalidMessage As String) As String

        Return InvalidMessage
    End Function

    Private Function ValidateSpyServerSettings(ByVal InvalidMessage As String) As String

        Return InvalidMessage
    End Function

    Private Function ValidateIC7610Settings(ByVal InvalidMessage As String) As String

        Return InvalidMessage
    End Function

    Private Function ValidateRadio1Settings(ByVal InvalidMessage As String) As String

        Return InvalidMessage
    End Function

    Private Function ValidateRadio2Settings(ByVal InvalidMessage As String) As String

        Return InvalidMessage
    End Function

    Private Function ValidateIQSettings(ByVal InvalidMessage As String) As String

        Return InvalidMessage
    End Function

    Private Sub SetColors()
        Try
            AlleRelCommon.SetFormColors(Me, Controls)
            Me.BackColor = AlleRelCommon.AppStyles.FormBackColor
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Hides every control inside SourceOptionsGroupBox, then lets the Show routine for the checked
    ''' source reveal its own controls. Some of these routines also move controls into the slots of
    ''' hidden ones. OK and Cancel are repositioned 50 pixels above the bottom of the client area on
    ''' each call, so they follow resizing.
    ''' </summary>
    Private Sub HideShowSpectrumsSourceControls()
        For Each m As Control In SourceOptionsGroupBox.Controls
            m.Visible = False
        Next
        OK_Button.Visible = True
        Cancel_Button.Visible = OK_Button.Visible
        OK_Button.Top = Me.ClientSize.Height - OK_Button.Height - 50
        Cancel_Button.Top = OK_Button.Top

        Select Case True
            Case SDRServerButton.Checked 'CYRETEC Spectum Server
                ShowPridaVoControls()

            Case WaterfallBandmapButton.Checked
                ShowExternalControls()

            Case AirspyButton.Checked
                ShowAirspyControls()

            Case IC7610Button.Checked
                ShowIC7610Controls()

            Case Radio1Button.Checked
                ShowNativeRadio1Controls()


            Case Radio2Button.Checked
                ShowNativeRadio2Controls()

            Case ExtIOButton.Checked
                ShowIQviaExtIOControls()

        End Select
        ' When neither radio has type kIC7610 or kIC7760, the IC7610 source is unchecked and disabled.
        If AlleRelCommon.Station.leftRadio.RadioType <> RadioCodes.kIC7610 AndAlso
            AlleRelCommon.Station.leftRadio.RadioType <> RadioCodes.kIC7760 AndAlso
            AlleRelCommon.Station.rightRadio.RadioType <> RadioCodes.kIC7610 AndAlso
            AlleRelCommon.Station.rightRadio.RadioType <> RadioCodes.kIC7760 Then
            IC7610Button.Checked = False
            IC7610Button.Enabled = False
        End If


        ' Radio1Button is enabled only while radio 1 is the associated radio. When
        ' IsIcomSpectrumScopeRadio(1) returns False, the button is also unchecked. The same logic
        ' applies to radio 2 below.
        If RadioCodes.IsIcomSpectrumScopeRadio(1) Then
            Radio1Button.Enabled = AssociatedRadioIs1.Checked
        Else
            Radio1Button.Enabled = AssociatedRadioIs1.Checked
            Radio1Button.Checked = False
        End If

        If RadioCodes.IsIcomSpectrumScopeRadio(2) Then
            Radio2Button.Enabled = AssociatedRadioIs2.Checked
        Else
            Radio2Button.Enabled = AssociatedRadioIs2.Checked
            Radio2Button.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the DLL, input-source, address and frequency-bin controls for the SDR server source.
    ''' It reloads the DLL list each time, so DLL files added since the last display appear.
    ''' </summary>
    Private Sub ShowPridaVoControls()
        ExtIODLLLabel.Visible = True
        DLLComboBox.Visible = True
        ExternalSourceLabel.Visible = True
        InputSourceComboBox.Visible = True
        SDRServerConnectionAddress.Visible = True
        SDRServerConnAddrLabel.Visible = True
        FrequencyBins.Visible = True
        FreqBinsLabel.Visible = True
        LoadDLLComboBox()
    End Sub

    Private Sub ShowExternalControls()
        ExternalSourceLabel.Visible = True
        InputSourceComboBox.Visible = True
    End Sub

    ''' <summary>
    ''' The ExtIO DLL and input-source controls are hidden for this source, so the four address and
    ''' frequency controls are moved to those controls' vertical positions and take their place in
    ''' the layout.
    ''' </summary>
    Private Sub ShowAirspyControls()
        AirspySourceLabel.Visible = True
        AirspySourceLabel.Top = ExtIODLLLabel.Top
        AirspyConnectionAddress.Visible = True
        AirspyConnectionAddress.Top = DLLComboBox.Top
        AirspyIFFreqLabel.Visible = True
        AirspyIFFreqLabel.Top = ExternalSourceLabel.Top
        IFFrequencyTextBox.Visible = True
        IFFrequencyTextBox.Top = InputSourceComboBox.Top
        FrequencyBins.Visible = True
        FreqBinsLabel.Visible = True
    End Sub

    Private Sub ShowIC7610Controls()

        FrequencyBins.Visible = True
        FreqBinsLabel.Visible = True
    End Sub

    Private Sub ShowNativeRadio1Controls()

    End Sub

    Private Sub ShowNativeRadio2Controls()

    End Sub

    ''' <summary>
    ''' The show/hide GUI button appears only when the live processing object is an
    ''' ExtIOSpectrumProcessing. Choosing ExtIO for another source type shows the DLL selection but
    ''' no GUI toggle. The stopped label is placed 20 pixels below the input-source row, and the
    ''' reverse-I/Q box 10 pixels below the frequency-bins label.
    ''' </summary>
    Private Sub ShowIQviaExtIOControls()

        ExtIODLLLabel.Visible = True
        DLLComboBox.Visible = True
        FrequencyBins.Visible = True
        FreqBinsLabel.Visible = True
        ReverseIQCheckBox.Visible = True
        ShowHideGUIButton.Visible = TypeOf SpectrumData Is ExtIOSpectrumProcessing
        ShowHideGUIButton.Top = ExternalSourceLabel.Top
        StoppedLabel.Top = InputSourceComboBox.Top + 20
        ReverseIQCheckBox.Top = FreqBinsLabel.Top + FreqBinsLabel.Height + 10
        LoadDLLComboBox()

    End Sub

    ''' <summary>
    ''' Toggles the external DLL's own window through SpectrumData. Any exception shows an error and
    ''' closes the dialog, which saves its position through the Closing handler. On success,
    ''' GUIIsShowing decides whether the stopped label is visible and whether the button offers to
    ''' close or open that window.
    ''' </summary>
    Private Sub ShowHideGUIButton_Click(sender As Object, e As EventArgs) Handles ShowHideGUIButton.Click
        Try
            If TypeOf SpectrumData Is ExtIOSpectrumProcessing Then SpectrumData.ShowHideGUI()
        Catch
            MsgBox(SpectrumData.DLLFileName & " threw an exception. Closing Spectrum Window", MsgBoxStyle.Critical, "ExtIO Error")
            Me.Close()
            Exit Sub
        End Try

        StoppedLabel.ForeColor = AppStyler.MultColor
        StoppedLabel.Visible = SpectrumData.GUIIsShowing
        If SpectrumData.GUIIsShowing Then
            ShowHideGUIButton.Text = "CLOSE this SDR's own UI"
        Else
            ShowHideGUIButton.Text = "OPEN this SDR's own UI"
        End If

    End Sub

End Class
End Namespace
