Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports AlleRel.AlleRelCommon

Namespace AlleRel.Net
Partial Class Audio
    Inherits SingletonWinform

    Private IsFormLoaded As Boolean
    Private DownloadFileArray As ArrayList

    Friend WithEvents AnnouncementsOutputDevice As ComboBox
    Friend WithEvents DupeCWText As TextBox
    Friend WithEvents PlayDupeEnabled As Button
    Friend WithEvents PlayQSOErrorEnabled As Button
    Friend WithEvents QSOErrorCWText As TextBox
    Friend WithEvents PlayMultiMultEnabled As Button
    Friend WithEvents MultiMultCWText As TextBox
    Friend WithEvents PlayMultEnabled As Button
    Friend WithEvents MultCWText As TextBox
    Friend WithEvents PlayIsSplitEnabled As Button
    Friend WithEvents IsSplitCWText As TextBox
    Friend WithEvents PiperLabel1 As Label
    Friend WithEvents PiperComboBox As ComboBox
    Friend WithEvents DownloadButton As Button

#Region "PiperSpecificCode"

    Private Sub BuildDownloadArray()

        DownloadFileArray.Clear()

        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/ryan/low/en_US-ryan-low.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/ryan/low/en_US-ryan-low.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/alan/low/en_GB-alan-low.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/alan/low/en_GB-alan-low.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/alba/medium/en_GB-alba-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/alba/medium/en_GB-alba-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/aru/medium/en_GB-aru-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/aru/medium/en_GB-aru-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/cori/medium/en_GB-cori-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/cori/medium/en_GB-cori-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/jenny_dioco/medium/en_GB-jenny_dioco-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/jenny_dioco/medium/en_GB-jenny_dioco-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/northern_english_male/medium/en_GB-northern_english_male-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/northern_english_male/medium/en_GB-northern_english_male-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/semaine/medium/en_GB-semaine-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/semaine/medium/en_GB-semaine-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/southern_english_female/low/en_GB-southern_english_female-low.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/southern_english_female/low/en_GB-southern_english_female-low.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/vctk/medium/en_GB-vctk-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_GB/vctk/medium/en_GB-vctk-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/amy/low/en_US-amy-low.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/amy/low/en_US-amy-low.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/arctic/medium/en_US-arctic-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/arctic/medium/en_US-arctic-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/danny/low/en_US-danny-low.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/danny/low/en_US-danny-low.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/hfc_female/medium/en_US-hfc_female-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/hfc_female/medium/en_US-hfc_female-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/hfc_male/medium/en_US-hfc_male-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/hfc_male/medium/en_US-hfc_male-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/joe/medium/en_US-joe-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/joe/medium/en_US-joe-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/john/medium/en_US-john-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/john/medium/en_US-john-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/kathleen/low/en_US-kathleen-low.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/kathleen/low/en_US-kathleen-low.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/kristin/medium/en_US-kristin-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/kristin/medium/en_US-kristin-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/kusal/medium/en_US-kusal-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/kusal/medium/en_US-kusal-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/lessac/low/en_US-lessac-low.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/lessac/low/en_US-lessac-low.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/reza_ibrahim/medium/en_US-reza_ibrahim-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/reza_ibrahim/medium/en_US-reza_ibrahim-medium.onnx")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/sam/medium/en_US-sam-medium.onnx.json")
        DownloadFileArray.Add("https://huggingface.co/rhasspy/piper-voices/resolve/main/en/en_US/sam/medium/en_US-sam-medium.onnx")

        DownloadFileArray.Add("https://voices.example/piper-voice-models/releases/download/bobby/en_US-bobby-medium.onnx")
        DownloadFileArray.Add("https://voices.example/piper-voice-models/releases/download/bobby/en_US-bobby-medium.onnx.json")
        DownloadFileArray.Add("https://voices.example/piper-voice-models/releases/download/carl/en_US-carl-medium.onnx.json")
        DownloadFileArray.Add("https://voices.example/piper-voice-models/releases/download/carl/en_US-carl-medium.onnx")
        DownloadFileArray.Add("https://voices.example/piper-voice-models/releases/download/eminem/en_US-eminem-medium.onnx")
        DownloadFileArray.Add("https://voices.example/piper-voice-models/releases/download/eminem/en_US-eminem-medium.onnx.json")
        DownloadFileArray.Add("https://voices.example/piper-voice-models/releases/download/patrick/en_US-patrick-medium.onnx")
        DownloadFileArray.Add("https://voices.example/piper-voice-models/releases/download/patrick/en_US-patrick-medium.onnx.json")

    End Sub

    Private Sub Download_Click(sender As Object, e As EventArgs)

        Dim Files As Integer
        Dim DownloadResponse As Integer
        Dim DownloadAllResponse As Integer
        Dim fileNr As Integer


        Try

            If Not Directory.Exists(SharedCode.FilePathMgr.FolderPathUserPiperModelFiles) Then
                Directory.CreateDirectory(SharedCode.FilePathMgr.FolderPathUserPiperModelFiles)
            End If

            DownloadButton.Text = "Downloading...."
            AudioTabControl.Enabled = False
            PiperLabel1.Enabled = False
            PiperComboBox.Enabled = False

            Dim IsUserPiperExeFilesExeFileExists As Boolean = IsFilePathValid(SharedCode.FilePathMgr.FolderPathUserPiperExeFiles & "\" & "piper.exe")
            If Not IsUserPiperExeFilesExeFileExists Then
                DownloadPiperFiles("https://downloads.example/uploads/PiperExe.zip", True)
                ZipFile.ExtractToDirectory(SharedCode.FilePathMgr.FolderPathUserPiperExeFiles & "\piperexe.zip", SharedCode.FilePathMgr.FolderPathUserPiperExeFiles)
                If File.Exists(SharedCode.FilePathMgr.FolderPathUserPiperExeFiles & "\piperexe.zip") Then
                    File.Delete(SharedCode.FilePathMgr.FolderPathUserPiperExeFiles & "\piperexe.zip")
                End If
            End If

            If Not IsEnoughDiskSpace(Strings.Left(SharedCode.FilePathMgr.FolderPathUserPiperModelFiles, 1), 1900000000) Then   ' and 1.9GB is not totally enough to move forward
                DownloadPiperFiles(DownloadFileArray(0), False)
                DownloadPiperFiles(DownloadFileArray(1), False)
                PopulatePiperCombo()
                DownloadButton.Text = "Limited disk space, Exit...."
                ShowStatus("Limited disk space - exit", False, False, 1, False)
                AudioTabControl.Enabled = True
                PiperLabel1.Enabled = True
                PiperComboBox.Enabled = True
                Return
            End If

            fileNr = 2
            BuildDownloadArray()
            DownloadPiperFiles(DownloadFileArray(0), False)
            DownloadPiperFiles(DownloadFileArray(1), False)
            DownloadResponse = GetResponse(fileNr, DownloadFileArray.Count / 2)

            DownloadAllResponse = 0
            Select Case DownloadResponse
                Case 1
                    For Files = 2 To DownloadFileArray.Count - 1 Step 2
                        DownloadPiperFiles(DownloadFileArray(Files), False)
                        fileNr += 1
                        DownloadPiperFiles(DownloadFileArray(Files + 1), False)
                        fileNr += 1
                        If DownloadAllResponse = 0 Then DownloadResponse = GetResponse(fileNr, DownloadFileArray.Count / 2)
                        If DownloadResponse = 3 Then Exit For
                        If DownloadResponse = 2 Then DownloadAllResponse = 1 ' Yes to All
                    Next
                Case 2
                    For Files = 2 To DownloadFileArray.Count - 1
                        DownloadPiperFiles(DownloadFileArray(Files), False)
                    Next
            End Select

            PopulatePiperCombo()
            DownloadButton.Text = "Download Model Files"
            ShowStatus("Download Complete", False, False, 1, False)

        Catch ex As Exception

            HandleError(ex, "", "", "")
            DownloadButton.Text = "Download Model Files"

        Finally
            AudioTabControl.Enabled = True
            PiperLabel1.Enabled = True
            PiperComboBox.Enabled = True
        End Try

    End Sub

    Private Sub DownloadPiperFiles(baseUrl As String, Optional Exe As Boolean = False)

        Try
            Using webClient As New WebClient()

            Dim filename As String = Path.GetFileName(baseUrl)
            Dim filepath As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserPiperModelFiles, filename)
            If Exe Then
                filepath = Path.Combine(SharedCode.FilePathMgr.FolderPathUserPiperExeFiles, "piperexe.zip")
            End If

            ShowStatus("Downloading: " & filename, False, False, 1, False)
            Application.DoEvents()
            webClient.DownloadFile(New Uri(baseUrl), filepath)
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me("ModelFile Download Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub AsyncDownloadPiperFiles(baseUrl As String, Optional Exe As Boolean = False)

        Try
            Dim webClient As New WebClient()

            Dim filename As String = Path.GetFileName(baseUrl)
            Dim filepath As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserPiperModelFiles, filename)
            Dim uri As New UriBuilder(baseUrl)
            If Exe Then
                filepath = Path.Combine(SharedCode.FilePathMgr.FolderPathUserPiperExeFiles, "piperexe.zip")
            End If

            ShowStatus("Downloading: " & filename, False, False, 1, False)
            Application.DoEvents()
            AddHandler webClient.DownloadFileCompleted, AddressOf Download_piper_completed
            webClient.DownloadFileAsync(uri.Uri, filepath)

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me("ModelFile Download Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub Download_piper_completed(sender As Object, e As AsyncCompletedEventArgs)

        If e.Cancelled = True Or e.Error IsNot Nothing Then
            MsgBox(Me("CTYFILEDNLOADERR"))
        End If

    End Sub

    Private Sub PopulatePiperCombo()

        Dim folderPath As String = SharedCode.FilePathMgr.FolderPathUserPiperModelFiles
        Dim file As String

        PiperComboBox.Items.Clear()
        PiperComboBox.Items.Add("None")

        ' Check if the directory exists
        If Directory.Exists(folderPath) Then
            ' Get all files with .onnx extension from the specified folder
            Dim onnxFiles As String() = Directory.GetFiles(folderPath, "*.onnx")
            ' Add each file to the ComboBox
            For Each file In onnxFiles
                PiperComboBox.Items.Add(Replace(Path.GetFileName(file), ".onnx", "", 1, -1, CompareMethod.Text))
            Next
        Else
            ' Handle the case where the directory does not exist
            MessageBox.Show("The PiperModelFiles directory does not exist: " & folderPath, "Directory Not Found", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Got this far, check for what is currently selected
        Dim i As Int16
        For i = 0 To PiperComboBox.Items.Count - 1
            If PiperComboBox.Items(i).ToString.Trim = PiperModelName Then PiperComboBox.SelectedIndex = i
        Next

    End Sub

    Private Sub PiperComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PiperComboBox.SelectedIndexChanged
        If IsFormLoaded Then
            If PiperComboBox.SelectedIndex >= 0 Then
                PiperModelName = PiperComboBox.SelectedItem.ToString
                SaveCYRETECSetting("Piper Model", PiperModelName)
                SetFocusMain(True)
            End If
        End If
    End Sub

#End Region

#Region "Playback"

    Private Sub ComboBoxAddChange(index As Integer, clist As ComboBox, name As String, data As Integer)

        If clist.Items.Count <= index Then
            clist.Items.Add(New ItemName_Data(name, data))
        Else
            clist.Items(index) = New ItemName_Data(name, data)
        End If

    End Sub

    Private Sub ConcatenateWavFiles_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ConcatenateWavFiles.CheckedChanged
        If NAudioPlayer.IsAudioFormOpen Then         'Determines is Audio form is actually open
            NAudioPlayer.IsConcatenateWavFiles = ConcatenateWavFiles.Checked
            SaveCYRETECSetting("Concatenate WaveFiles", ConcatenateWavFiles.Checked)
            SetFocusMain(True)
        End If
    End Sub

    Private Sub Radio1MicMute_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Radio1MicMute.CheckedChanged
        NAudioPlayer.IsRadio1MicMute = Radio1MicMute.Checked
        SaveCYRETECSetting("Radio1 MuteMic", Radio1MicMute.Checked)
        RadioCodecMicMuteMessageRecordMonitor()
    End Sub

    Private Sub Radio2MicMute_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Radio2MicMute.CheckedChanged
        NAudioPlayer.IsRadio2MicMute = Radio2MicMute.Checked
        SaveCYRETECSetting("Radio2 MuteMic", Radio2MicMute.Checked)
        RadioCodecMicMuteMessageRecordMonitor()
    End Sub

    Private Sub RadioCodecCheck1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioCodecCheck1.CheckedChanged
        Station.leftRadio.IsRadioCodec = RadioCodecCheck1.Checked
        If SO2RNaudioOption < 3 Then  ' RadioCodec doesn't work with 3 Operators - first radio and second radio are a combo
            Station.rightRadio.IsRadioCodec = RadioCodecCheck1.Checked
        End If
        SetFocusMain(True)
    End Sub

    Private Sub RadioCodecCheck2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioCodecCheck2.CheckedChanged
        Station.rightRadio.IsRadioCodec = RadioCodecCheck2.Checked
        SetFocusMain(True)
    End Sub

#End Region

#Region "Custom CWText"

    Private Sub Form_LostFocus(sender As Object, e As EventArgs) Handles Me.Deactivate

        SaveCYRETECSetting("Dupe String", DupeCWText.Text.Trim)
        AlleRelCommon.DupeCWString = GetDupeString()

        SaveCYRETECSetting("QSOError String", QSOErrorCWText.Text.Trim)
        AlleRelCommon.QSOErrorCWString = GetQSOErrorString()

        SaveCYRETECSetting("Mult String", MultCWText.Text.Trim)
        AlleRelCommon.MultCWString = GetMultString()

        SaveCYRETECSetting("MultiMult String", MultiMultCWText.Text.Trim)
        AlleRelCommon.MultiMultCWString = GetMultiMultString()

        SaveCYRETECSetting("IsSplit String", IsSplitCWText.Text.Trim)
        AlleRelCommon.IsSplitCWString = GetIsSplitString()

    End Sub

    Private Sub PlayDupeCW_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayDupeCW.Click
        CWSound.Announcement = AlleRelCommon.DupeCWString
        SetFocusMain(True)
    End Sub

    Private Sub PlayDupeEnabled_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayDupeEnabled.Click
        If PlayDupeEnabled.Text = "Disabled" Then
            AlleRelCommon.IsPlayDupeEnabled = True
        Else
            AlleRelCommon.IsPlayDupeEnabled = False
        End If
        SetAnnounceButton()

        SaveCYRETECSetting("Play Dupe Sound", AlleRelCommon.IsPlayDupeEnabled)
        SetFocusMain(True)
    End Sub

    Private Sub PlayQSOError_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayQSOErrorCW.Click
        CWSound.Announcement = AlleRelCommon.QSOErrorCWString
        SetFocusMain(True)
    End Sub

    Private Sub PlayQSOErrorEnabled_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayQSOErrorEnabled.Click
        If PlayQSOErrorEnabled.Text = "Disabled" Then
            AlleRelCommon.IsPlayQSOErrorEnabled = True
        Else
            AlleRelCommon.IsPlayQSOErrorEnabled = False
        End If
        SetAnnounceButton()

        SaveCYRETECSetting("Play QSOError Sound", AlleRelCommon.IsPlayQSOErrorEnabled)
        SetFocusMain(True)
    End Sub

    Private Sub PlayMult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayMultCW.Click
        CWSound.Announcement = AlleRelCommon.MultCWString
        SetFocusMain(True)
    End Sub

    Private Sub PlayMultEnabled_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayMultEnabled.Click
        If PlayMultEnabled.Text = "Disabled" Then
            AlleRelCommon.IsPlayMultEnabled = True
        Else
            AlleRelCommon.IsPlayMultEnabled = False
        End If
        SetAnnounceButton()

        SaveCYRETECSetting("Play Mult Sound", AlleRelCommon.IsPlayMultEnabled)
        SetFocusMain(True)
    End Sub

    Private Sub PlayMultiMult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayMultiMultCW.Click
        CWSound.Announcement = AlleRelCommon.MultiMultCWString
        SetFocusMain(True)
    End Sub

    Private Sub PlayMultiMultEnabled_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayMultiMultEnabled.Click
        If PlayMultiMultEnabled.Text = "Disabled" Then
            AlleRelCommon.IsPlayMultiMultEnabled = True
        Else
            AlleRelCommon.IsPlayMultiMultEnabled = False
        End If
        SetAnnounceButton()

        SaveCYRETECSetting("Play MultiMult Sound", AlleRelCommon.IsPlayMultiMultEnabled)
        SetFocusMain(True)
    End Sub

    Private Sub PlayIsSplit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayIsSplitCW.Click
        CWSound.Announcement = AlleRelCommon.IsSplitCWString
        SetFocusMain(True)
    End Sub

    Private Sub PlayIsSplitEnabled_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayIsSplitEnabled.Click
        If PlayIsSplitEnabled.Text = "Disabled" Then
            AlleRelCommon.IsPlayIsSplitEnabled = True
        Else
            AlleRelCommon.IsPlayIsSplitEnabled = False
        End If
        SetAnnounceButton()

        SaveCYRETECSetting("Play IsSplit Sound", AlleRelCommon.IsPlayIsSplitEnabled)
        SetFocusMain(True)
    End Sub

#End Region

#Region "Audio Codecs"

    Private Sub AnnouncementsOutputDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AnnouncementsOutputDevice.SelectedIndexChanged

        If IsFormLoaded Then
            If AnnouncementsOutputDevice.SelectedIndex >= 0 Then
                AnnounceAudioCard = Max(AnnouncementsOutputDevice.SelectedIndex - 1, 0) 'loop will set back to -1.
                If AnnouncementsOutputDevice.SelectedIndex = 0 Then
                    If AnnouncementsOutputDevice.Items.Count > 1 Then
                        SetMixerDevices(AnnouncementsOutputDevice.Items.Item(1).ToString, True, 1)
                    End If
                Else
                    SetMixerDevices(AnnouncementsOutputDevice.SelectedItem.ToString, True, 1)
                End If
                SaveCYRETECSetting("Announcement Sound Card String", AnnouncementsOutputDevice.SelectedItem.ToString)
                CWSound = New CWSoundGenerator()
                SetFocusMain(True)
            End If
        End If
    End Sub

    Private Sub Radio1OutputDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Radio1OutputDevice.SelectedIndexChanged
        If IsFormLoaded Then
            If Radio1OutputDevice.SelectedIndex >= 0 Then
                TXNaudioCard1 = Max(Radio1OutputDevice.SelectedIndex - 1, 0) 'loop will set back to -1.
                If Radio1OutputDevice.SelectedIndex = 0 Then
                    If Radio1OutputDevice.Items.Count > 1 Then
                        SetMixerDevices(Radio1OutputDevice.Items.Item(1).ToString, True, 1)
                    End If
                Else
                    SetMixerDevices(Radio1OutputDevice.SelectedItem.ToString, True, 1)
                End If

                SaveCYRETECSetting("TX Sound Card 1 String", Radio1OutputDevice.SelectedItem.ToString)
                RadioCodecCheck1.Checked = False
                Station.leftRadio.IsRadioCodec = False
                If (SO2RNaudioOption < 3) Then  ' RadioCodec doesn't work with 3 Operators - first radio and second radio are a combo
                    Station.rightRadio.IsRadioCodec = False
                End If
                SetPlaybackLabels()
                SetFocusMain(True)
            End If
        End If
    End Sub


    Private Sub Radio2OutputDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Radio2OutputDevice.SelectedIndexChanged
        If IsFormLoaded Then
            If Radio2OutputDevice.SelectedIndex >= 0 Then
                TXNaudioCard2 = Max(Radio2OutputDevice.SelectedIndex - 1, 0) 'loop will set back to -1.
                If Radio2OutputDevice.SelectedIndex = 0 Then
                    If Radio2OutputDevice.Items.Count > 1 Then
                        SetMixerDevices(Radio2OutputDevice.Items.Item(1).ToString, True, 2)
                    End If
                Else
                    SetMixerDevices(Radio2OutputDevice.SelectedItem.ToString, True, 2)
                End If
                SaveCYRETECSetting("TX Sound Card 2 String", Radio2OutputDevice.SelectedItem.ToString)
                ' RadioCodec doesn't work with 3 Operators - first radio and second radio are a combo
                If SO2RNaudioOption > 2 Then
                    RadioCodecCheck2.Checked = False
                    Station.rightRadio.IsRadioCodec = False
                End If
                SetPlaybackLabels()
                SetFocusMain(True)
            End If
        End If
    End Sub

#End Region


End Class
End Namespace
