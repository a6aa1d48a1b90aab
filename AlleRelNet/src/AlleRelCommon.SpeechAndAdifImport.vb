' Turns text into speech by driving an external Piper process and caching the WAV files it writes
' per message and voice settings, and imports ADIF log files into the contact log; it also holds
' helpers for alternate phonetic letters, operator key maps and routing messages to windows. TTS
' is the entry point: PiperExeForSpeed picks or creates a process record for the current settings,
' then TTS_exe either reuses a cached WAV found by FindPiperMessage or writes the text to the
' process and reads the output name back through ReadTTS. AllPiperProcesses tracks processes,
' while PiperFiles, guarded by PiperFilesLock, tracks generated files and is pruned by
' DeleteOldFiles on a background task. ImportADIF parses the whole file into a list of contacts
' first and only then writes them in transactions of up to 20000 contacts.
Imports System.Data.SQLite
Imports System.Diagnostics.CodeAnalysis
Imports System.Globalization
Imports System.IO
Imports NorveNix
Imports NorveNix.SharedLib

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Loads PHONETICS default values and then overrides with any values in the LOOKUP
    ''' table. This method was written to support users repeating contacts with dependent
    ''' stations.
    ''' </summary>
    Public Sub LoadAltLetters()
        Try
            ' Copying the defaults on every load means a lookup row deleted from the table falls
            ' back to its default next time, and the default dictionary itself is never altered.
            LetterPHONETICS = New Dictionary(Of String, String)(LetterPHONETICSDefault)
            Using rdr As SQLiteDataReader = AdminDb.ExecuteQuery("Select * from lookup where type='ALTLETTER'")
                While rdr.Read
                    ' Each ALTLETTER row adds or replaces the entry keyed by its abbreviation; if
                    ' two rows share an abbreviation, the one read last wins.
                    LetterPHONETICS(rdr.Item("abbreviation")) = rdr.Item("key")
                End While
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    '   TTS additions Start

    Private Function PiperExeForSpeed(ByVal speed As Single, ByVal msg As String) As PiperFile
        ' A record matches only when speed, trim threshold, model and both noise settings all
        ' equal the current globals; the msg argument plays no part in the match.
        For Each item As PiperFile In AllPiperProcesses
            With item
                If (.Speed = speed) AndAlso (.Trim = TTSTrimThreshold) AndAlso (.Model = PiperModelName) AndAlso
                    (.noise_w = TTS_noise_w) AndAlso (.noise_scale = TTS_noise_scale) Then
                    Return item
                End If

            End With
        Next
        ' With no match, a record with no process is added, so TTS_exe starts a process for it on
        ' first use.
        Dim pf As New PiperFile
        pf.Speed = speed
        pf.Trim = TTSTrimThreshold
        pf.Model = PiperModelName
        pf.noise_w = TTS_noise_w
        pf.noise_scale = TTS_noise_scale
        pf.LastUsed = GMTNow()
        pf.proc = Nothing
        AllPiperProcesses.Add(pf)

        Return pf
    End Function

    Public Function TTS_exe(proc As Process, aStr As String, pf As PiperFile) As String
        ' Returns the path of the WAV for aStr, or an empty string if anything throws.
        Dim outWav As String = Nothing
        NAudioPlayer.IsConcatenateWavFiles = False
        Try
            ' FindPiperMessage registers a new message without a file name, so Filename can be
            ' Nothing here; the existence test below then checks the folder path alone, which is
            ' not a file, and Piper is run.
            Dim PiperSafeFn As String = FindPiperMessage(aStr, TTSVoiceSpeed).Filename
            PiperWavFolder = FilePathMgr.FolderPathUserWav & "\PIPER\"

            ' A file already produced for the same text and voice settings skips Piper entirely.
            If Not File.Exists(PiperWavFolder & PiperSafeFn) Then
                ' A new process is started only when none exists, it was never configured, or it
                ' has exited; an old one is first dropped from the tracking list and ended.
                If (proc Is Nothing) OrElse (proc.StartInfo.FileName = "") OrElse (proc.HasExited = True) Then
                    If proc IsNot Nothing Then
                        KillaTTSProcess(proc)
                    End If
                    proc = New Process()
                    TTS_Process = proc

                    With proc
                        .StartInfo.WorkingDirectory = FilePathMgr.FolderPathUserPiperExeFiles
                        .StartInfo.FileName = PiperExeFileName

                        ' The model path and output directory are relative to the working
                        ' directory set above, and the voice speed is passed as the length_scale.
                        .StartInfo.Arguments = $" -m ""..\PiperModelFiles\{PiperModelName}.onnx"" --length_scale {uNum(TTSVoiceSpeed)} --noise_w {uNum(TTS_noise_w)} --noise_scale {uNum(TTS_noise_scale)} --output_dir ..\wav\piper "

                        .StartInfo.UseShellExecute = False
                        ' Redirected input and output let one running process take many requests,
                        ' one line of text each, and report each output file back.
                        .StartInfo.RedirectStandardInput = True
                        .StartInfo.RedirectStandardOutput = True
                        .StartInfo.CreateNoWindow = True
                        .Start()
                    End With

                    ' The started process also gets an entry of its own so ShutdownTTSProcesses
                    ' and KillaTTSProcess can find it.
                    Dim pfile = New PiperFile
                    pfile.proc = proc
                    pfile.Speed = TTSVoiceSpeed
                    pfile.noise_w = TTS_noise_w
                    pfile.noise_scale = TTS_noise_scale
                    AllPiperProcesses.Add(pfile)
                End If
                ' Storing the process on the caller's record lets the next PiperExeForSpeed match
                ' reuse it instead of starting another.
                pf.proc = proc
                LastVoiceSpeed = TTSVoiceSpeed
                With proc
                    ' One line of text goes in per request and ReadTTS consumes one line of
                    ' output, so writes and reads must stay paired or later requests would read
                    ' the wrong file name.
                    .StandardInput.WriteLine(aStr)
                    .PriorityClass = ProcessPriorityClass.High

                    Try
                        ' ReadTTS runs through the retry helper for file-in-use errors; access
                        ' denied is reported rather than rethrown, and any other error propagates
                        ' to the outer handler.
                        InvokeActionWithRetryForFileInUseException(Sub()
                                                                       outWav = ReadTTS(proc, aStr, LastVoiceSpeed)
                                                                   End Sub, 5UI, 10)
                    Catch ex1 As UnauthorizedAccessException
                        WriteAccessDeniedNimbMessage("Read_TTS")
                    Catch
                        Throw
                    End Try
                    ' A missing output file is reported, but its path is still returned to the
                    ' caller.
                    If Not File.Exists(outWav) Then
                        ShowMessage(outWav & " was not created.  This can be caused by a bad ONNX model.", AppStyles.MultColor)
                    End If
                End With
            Else
                outWav = PiperWavFolder & PiperSafeFn
            End If

            Return outWav
        Catch ex As Exception
            HandleError(ex)
            Return ""
        End Try
    End Function

    Public Function TTS(ByVal aStr As String) As String
        ' A model name of "None" turns speech off; blank text also yields an empty path.
        If PiperModelName = "None" Then
            Return ""
        End If
        If aStr.Trim = "" Then
            Return ""
        End If
        ' Without a configured executable, piper.exe in the user's Piper folder is assumed.
        If PiperExeFileName = "" Then PiperExeFileName = FilePathMgr.FolderPathUserPiperExeFiles & "\piper.exe"
        ' The installation check runs only while no process exists yet.
        If TTS_Process Is Nothing AndAlso Not File.Exists(PiperExeFileName) Then
            MessageBox.Show(Station.EntryWindowFor(My.Enums.RadioNr.One), PiperExeFileName & " is not installed.", "Install Piper.Exe before using TTS macro.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return ""
        End If
        Dim pfile As PiperFile = PiperExeForSpeed(TTSVoiceSpeed, aStr)
        Return TTS_exe(pfile.proc, aStr, pfile)
    End Function

    Public Sub ShutdownTTSProcesses()
        ' A HashSet is used because several records can hold the same process (the per-setting
        ' record and the one added in TTS_exe), and each process must be ended once.
        Dim pHashset As New HashSet(Of Process)
        For Each PiperFile As PiperFile In AllPiperProcesses.AsEnumerable.Reverse
            pHashset.Add(PiperFile.proc)
        Next
        For Each proc As Process In pHashset
            KillaTTSProcess(proc)
        Next
        ' Clearing after the loop also drops records whose process was Nothing.
        AllPiperProcesses.Clear()
        pHashset.Clear()
    End Sub

    Public Sub KillaTTSProcess(proc As Process)
        With proc
            ' Enumerable.Reverse buffers the list, so entries can be removed from
            ' AllPiperProcesses while iterating.
            For Each PiperFile As PiperFile In AllPiperProcesses.AsEnumerable.Reverse
                If PiperFile.proc Is proc Then
                    AllPiperProcesses.Remove(PiperFile)
                End If
            Next

            ' Only a process that was started and is still running has its streams closed and is
            ' killed.
            If proc IsNot Nothing AndAlso proc.StartInfo.FileName <> "" AndAlso proc.HasExited = False Then
                .StandardInput.Close()
                .StandardOutput.Close()
                ' Closing the input can let the process end by itself, so HasExited is checked
                ' again before Kill.
                If proc.HasExited = False Then
                    proc.Kill()
                End If
                proc.Dispose()
                proc = Nothing
            End If
        End With
    End Sub

    Public Function ReadTTS(ByVal proc As Process, ByVal aStr As String, LastVoiceSpeed As Single) As String
        ' Blocks until Piper prints the path of the file it wrote; only the name is kept, since
        ' cached files are looked up under PiperWavFolder.
        Dim PiperFn As String = IO.Path.GetFileName(proc.StandardOutput.ReadLine())
        If BELNETEC_special Then
            WriteAllTextToFileCreateOrOverwrite(FilePathMgr.FolderPathUser & "\temp.txt", "x")
        End If
        ' Recording the name against text and speed is what lets a later identical request take
        ' the cached branch in TTS_exe.
        AddFileToCollection(PiperFn, aStr, LastVoiceSpeed)
        ReadTTS = PiperWavFolder & PiperFn
    End Function

    Private Sub AddFileToCollection(fn As String, msg As String, speed As Single)
        ' This normally returns the record TTS_exe already created for the text, so that record is
        ' filled in rather than a second one added.
        Dim pFile = FindPiperMessage(msg, speed)
        pFile.Filename = fn
        pFile.Speed = speed
        pFile.Model = PiperModelName
        pFile.Trim = TTSTrimThreshold
        pFile.noise_w = TTS_noise_w
        pFile.noise_scale = TTS_noise_scale
        pFile.Message = msg
        ' LastUsed starts the five-minute window that DeleteOldFiles measures; it is set when the
        ' file is produced, not when a cached file is reused.
        pFile.LastUsed = GMTNow()

        ' Every newly produced file triggers a prune of the old ones.
        DeleteOldFiles()
    End Sub

    ''' <summary>
    ''' Guards PiperFiles, which the background prune and FindPiperMessage both read and change.
    ''' </summary>
    Private ReadOnly PiperFilesLock As New Object

    Private Sub DeleteOldFiles()
        ' Runs on the thread pool so deleting files does not hold up speech.
        Task.Run(Sub()
                     SyncLock PiperFilesLock
                     For Each PiperFile As PiperFile In PiperFiles.AsEnumerable.Reverse
                         ' Records without a file name are messages still being produced and are
                         ' kept.
                         If PiperFile.Filename IsNot Nothing Then
                             ' Example: a record last used 301 seconds ago loses its file and is
                             ' removed; at exactly 300 seconds it stays.
                             If (GMTNow() - PiperFile.LastUsed).TotalSeconds > 300 Then  ' Don't delete if less than 5 minutes old
                                 If File.Exists(PiperWavFolder & PiperFile.Filename) Then
                                     File.Delete(PiperWavFolder & PiperFile.Filename)
                                 End If
                                 PiperFiles.Remove(PiperFile)
                             End If
                         End If
                     Next
                     End SyncLock
                 End Sub)

    End Sub
    '   TTS additions End


    Private Function FindPiperMessage(msg As String, speed As Single) As PiperFile
        ' Scanning and adding happen under the lock so the background prune cannot change the list
        ' mid-scan.
        SyncLock PiperFilesLock
        For Each PiperMessage As PiperFile In PiperFiles
            With PiperMessage
                ' The cache key is the text plus all five voice settings; changing any one of them
                ' produces a new record and a new file.
                If .Message = msg AndAlso .Speed = speed AndAlso .Model = PiperModelName AndAlso
                   .noise_w = TTS_noise_w AndAlso .noise_scale = TTS_noise_scale AndAlso .Trim = TTSTrimThreshold Then
                    Return PiperMessage
                End If
            End With
        Next
        ' A new record has no Filename or LastUsed until AddFileToCollection fills them in.
        Dim pFile = New PiperFile

        pFile.Message = msg
        pFile.Speed = speed
        pFile.Model = PiperModelName
        pFile.noise_w = TTS_noise_w
        pFile.noise_scale = TTS_noise_scale
        pFile.Trim = TTSTrimThreshold

        PiperFiles.Add(pFile)

        Return pFile
        End SyncLock
    End Function
    ''' <summary>
    ''' Loads the operator call-specified keymap.  If not found
    ''' use the default keymap.
    ''' </summary>
    Public Sub LoadOperatorKeyMaps(ByVal oper As String)
        ' The map file is named after the operator's call, in the skins and layouts folder.
        Dim CallMapName As String = FilePathMgr.FolderPathUserSkinsAndLayouts & "\" & oper & ".Map"

        If File.Exists(CallMapName) Then
            ImportLookup(CallMapName, KeyMapsName, True, True, False, True)
        Else
            ' When the operator has no map file, the key map section is deleted rather than
            ' imported.
            DeleteSection(KeyMapsName, "")
        End If
        Dim MyEntryWindow As EntryWindow = Station.EntryWindowFor(My.Enums.RadioNr.One)
        ' Radio one's entry window remaps its keys so the imported or cleared map takes effect.
        MyEntryWindow.RemapKeyCode(0, False, False, False, True)

    End Sub

    ''' <summary>
    ''' Deletes WAV files in the Piper folder whose base name is 19 characters long and whose
    ''' numeric value is above a fixed threshold; all other names are left alone.
    ''' </summary>
    Private Sub DeleteAllNumericPiperFiles()
        Dim myFiles As String() = IO.Directory.GetFiles(FilePathMgr.FolderPathUserWav & "\PIPER\", "*.wav")
        For Each nextFile As String In myFiles
            Dim fileNameToDelete As FileInfo = New FileInfo(nextFile)
            ' fn(0) is the text before the first dot, so "name.wav" gives "name".
            Dim fn As String() = Split(fileNameToDelete.Name, ".")
            ' Val reads only leading digits, so a name starting with a letter gives 0 and is
            ' skipped.
            If Val(fn(0)) > 1757590000000000000 Then  ' 2025
                If fn(0).Length = 19 Then
                    Try
                        ' A failed delete is reported and the loop moves on to the next file.
                        fileNameToDelete.Delete()
                    Catch ex As Exception
                        HandleError(ex, "Error deleting " & fileNameToDelete.Name & ": " & ex.Message)
                    End Try
                End If
            End If
        Next
    End Sub

    Public Sub SaveOperatorKeyMaps(ByVal oper As String)

        Dim KeyMapTable As New DataTable
        Dim keyCol As List(Of DataColumn) = Nothing

        keyCol = New List(Of DataColumn)
        ' The Key column, capped at 1000 characters, is handed to GetDataTable together with the
        ' rows of type KeyMapsName.
        Dim pc As New DataColumn("Key", GetType(String))
        pc.MaxLength = 1000
        keyCol.Add(pc)
        KeyMapTable = DBInterface.GetDataTable(KeyMapTable, AdminDb.LookupTable.SelectByType(KeyMapsName, "AutoNr", ""), keyCol)
        Dim CallMapName As String = FilePathMgr.FolderPathUserSkinsAndLayouts & "\" & oper & ".Map"

        ' FileMode.Create truncates an existing map, so the file holds only the current rows.
        Using FStream = New FileStream(CallMapName, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)

            ' A header line comes first, then each row as abbreviation, a space and key, in the
            ' form LoadOperatorKeyMaps reads back through ImportLookup.
            Dim buf As Byte() = StrToByteArray("Type=KEYMAPS  SubType=" & vbCrLf)
            FStream.Write(buf, 0, buf.Length)

            For i = 0 To KeyMapTable.Rows.Count - 1
                buf = StrToByteArray(KeyMapTable.Rows(i)("Abbreviation") & " " & KeyMapTable.Rows(i)("Key") & vbCrLf)
                FStream.Write(buf, 0, buf.Length)
            Next i
            FStream.Close()
        End Using

    End Sub


    ''' <summary>
    ''' Appends an asterisk, so "abc" becomes "abc*".
    ''' </summary>
    Public Function Wildcard(ByVal aString As String) As String
        Dim Temp As String

        Temp = aString & "*"
        Return Temp
    End Function

    ''' <summary>
    ''' This and the three methods below only raise station events; whichever windows handle them
    ''' decide what is shown.
    ''' </summary>
    Public Sub AudioPlayBackTimerStartStop(StartStop As Boolean)
        Station.RaiseAudioPlayBackTimerStartStop(StartStop)
    End Sub

    Public Sub ShowAudioMonitorMessage(ByVal aStr As String, ByVal aColor As Color)
        Station.RaiseAudioMonitorMessageArrived(aStr, aColor)
    End Sub

    Public Sub ShowAudioPlayerMessage(ByVal aStr As String, ByVal aColor As Color)
        Station.RaiseAudioPlayerMessageArrived(aStr, aColor)
    End Sub

    Public Sub ShowAudioRecorderMessage(ByVal aStr As String, ByVal aColor As Color)
        Station.RaiseAudioRecorderMessageArrived(aStr, aColor)
    End Sub
    ''' <summary>
    ''' The message is raised in black only while an InfoWindow is open; otherwise it is dropped.
    ''' </summary>
    Public Sub ShowMessage(ByVal aStr As String)

        Dim MyInfoWindow As InfoWindow = Nothing

        If SharedLib.TryGetFormIfOpen(MyInfoWindow) Then
            Station.RaiseMessageArrived(aStr, Color.Black)
        End If

    End Sub

    ''' <summary>
    ''' Shows the message only for two fixed station calls and only while an InfoWindow is open.
    ''' </summary>
    Public Sub ShowMessage_K3CTN1MM(ByVal aStr As String)

        If Station.MyCall = "SOLVEVAN" OrElse Station.MyCall = "CYRETEC" Then
            Dim MyInfoWindow As InfoWindow = Nothing

            If SharedLib.TryGetFormIfOpen(MyInfoWindow) Then
                Station.RaiseMessageArrived(aStr, Color.Black)
            End If
        End If

    End Sub
    Public Sub ShowMessage(ByVal aStr As String, ByVal aColor As Color)

        Dim MyInfoWindow As InfoWindow = Nothing

        If SharedLib.TryGetFormIfOpen(MyInfoWindow) Then
            Station.RaiseMessageArrived(aStr, aColor)
        End If
    End Sub

    ''' <summary>
    ''' Network messages are raised only while the NetworkStatus form is open.
    ''' </summary>
    Public Sub ShowNetworkMessage(ByVal aStr As String, ByVal aColor As Color)

        Dim MyNetworkStatus As NetworkStatus = Nothing

        If SharedLib.TryGetFormIfOpen(MyNetworkStatus) Then
            Station.RaiseNetworkMessageArrived(aStr, aColor)
        End If
    End Sub
    ''' <summary>
    ''' Non-empty text gets a GMTNow time prefix, such as "14:05:09 - text"; empty text clears the
    ''' status line.
    ''' </summary>
    Public Sub ShowInfoStatus(ByVal aStr As String)

        Dim MyInfoWindow As InfoWindow = Nothing

        If SharedLib.TryGetFormIfOpen(MyInfoWindow) Then
            If aStr.Length > 0 Then
                Station.RaiseInfoWindowStatusText(Format(GMTNow, "HH:mm:ss") & " - " & aStr)
            Else
                Station.RaiseInfoWindowStatusText("")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Both parameters are ignored; any key press returns focus to the main window.
    ''' </summary>
    Public Sub Handle_Form_KeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer)
        SetFocusMain(True)
    End Sub

    ''' <summary>
    ''' Already in two-window mode, the existing second window is returned; otherwise it is created
    ''' if missing, the mode flag is set and the current contest is loaded before it is shown.
    ''' </summary>
    Public Function ForcedSO2RWindow() As EntryWindow
        If IsTwoWindow Then Return SO2RWindow
        If IsNotObject(SO2RWindow) Then SO2RWindow = New EntryWindow
        IsTwoWindow = True

        ' Update data
        SO2RWindow.stn_ContestChanged(Station.CurrentContest, False)
        SO2RWindow.Show()

        On Error GoTo 0
        ForcedSO2RWindow = SO2RWindow
        Exit Function
    End Function

#Region "Tracing"
    Public Sub Trace(ByVal aStr As String, ByVal Traceflag As TraceOption)
        Exit Sub
    End Sub
    Public Sub TraceStart(ByVal aStr As String, ByVal Traceflag As TraceOption)
        Exit Sub
    End Sub
    Public Sub TraceEnd(ByVal aStr As String, ByVal Traceflag As TraceOption)
        Exit Sub
    End Sub

#End Region

    ''' <summary>
    ''' Parses every record into a list first, so a parse error aborts before anything is written;
    ''' the list is then written in batches, each in its own transaction, and a failing batch rolls
    ''' back only itself.
    ''' </summary>
    <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Sub ImportADIF(ByVal FileName As String)

        Dim Contact As Contact
        Dim ADIFEor As Integer
        Dim Rowx As Long

        Dim ts As String = ""
        Dim rej As Int64
        Dim duplicates As Long = 0
        ' Batch size example: 45000 contacts are written as 20000, 20000 and 5000.
        Dim commitSize As Integer = 20000
        Dim dupList As New List(Of Contact)
        Try
            ' These global flags are set from a search of the whole file, not per record.
            TimeOffFound = False
            QSODateOffFound = False
            rowX = 0

            ' Dir returns an empty string when the file does not exist.
            If Len(Dir(FileName)) = 0 Then
                MsgBox(FileName & " not found.", MsgBoxStyle.Critical, "File not found")
                Exit Sub
            End If

            Using ImportTotal = PerformanceTraceHelper.LogStart("ImportADIFCore")

                Dim Content As String = Nothing
                Using fStream As New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Using StreamReader As New StreamReader(fStream)
                        Content = StreamReader.ReadToEnd()
                    End Using
                End Using


                ' The search is case-insensitive and covers the whole text, so the tag appearing
                ' anywhere sets the flag.
                If InStr(1, Content, "TIME_OFF", vbTextCompare) > 0 Then
                    TimeOffFound = True
                End If

                If InStr(1, Content, "QSO_DATE_OFF", vbTextCompare) > 0 Then
                    QSODateOffFound = True
                End If


                Dim ADIFCurrent As Integer = 0
                ' Records start at the first '<' after <EOH>; with no header, or one at position
                ' 0, parsing starts at 0.
                If Content.IndexOf("<EOH>", 0, StringComparison.InvariantCultureIgnoreCase) > 0 Then
                    ' Adding 5 skips past the five characters of "<EOH>".
                    ADIFCurrent = Content.IndexOf("<"c, Content.IndexOf("<EOH>", StringComparison.InvariantCultureIgnoreCase) + 5)
                End If
                ADIFEor = ADIFCurrent

                Contact = New Contact

                While True
                    ' Each record begins at the next '<' after the previous record's end.
                    ADIFCurrent = Content.IndexOf("<", ADIFCurrent, StringComparison.InvariantCultureIgnoreCase)

                    If ADIFCurrent = -1 Then Exit While
                    ' A record needs a closing <EOR>; text after the last one is ignored, and
                    ' ADIFEor is moved past the tag so the outer loop resumes after it.
                    ADIFEor = Content.IndexOf("<EOR>", ADIFCurrent, StringComparison.InvariantCultureIgnoreCase)
                    If ADIFEor = -1 Then Exit While
                    ADIFEor += 5
                    Dim ADFIStartIdx As Integer = ADIFCurrent
                    While True

                        ' get search strings
                        Dim ADIFTextStart As Integer = Content.IndexOf("<"c, ADFIStartIdx)
                        ' The tag text between '<' and '>' is the field name and length, such as
                        ' "MODE:3", or the end marker "eor".
                        ADFIStartIdx = Content.IndexOf(">"c, ADIFTextStart)
                        Dim VariableCurrent As String = Content.Substring(ADIFTextStart + 1, ADFIStartIdx - ADIFTextStart - 1)

                        If VariableCurrent.Equals("eoh", StringComparison.InvariantCultureIgnoreCase) Then
                            'just ignore this
                        Else

                            ' At the end of a record the current contest's name and number are
                            ' stamped on the contact.
                            If VariableCurrent.Equals("eor", StringComparison.InvariantCultureIgnoreCase) Then
                                Contact.ContestName = Station.CurrentContest.Name
                                Contact.ContestNR = Station.CurrentContestInstance.ContestNR
                                ' A WAE contact without a type (QSO, RQTC, SQTC) is a QSO, as the
                                ' contest's rules take a typed one.
                                If Station.CurrentContest.IsWAE Then Station.CurrentContest.QsoErrorString(Contact)
                                ' SSB is split by frequency: Freq 7050 gives LSB, Freq 14200 gives
                                ' USB, and exactly 14000 gives USB.
                                If Contact.Mode = "SSB" Then
                                    If Contact.Freq < CDbl(14000) Then
                                        Contact.Mode = "LSB"
                                    Else
                                        Contact.Mode = "USB"
                                    End If
                                End If

                                ' A record is kept only with a call longer than one character and
                                ' a timestamp after 1900; skipped records do not advance rowX.
                                If Contact.CallSign.Length > 1 AndAlso Contact.Timestamp > #1900-01-01# Then
                                    dupList.Add(Contact)  '  add contact to list
                                    Contact = New Contact  ' start with a new contact
                                    rowX += 1
                                Else
                                    ShowStatus("Skipping bad row #" & rowX, False, False, 1, False)
                                    Contact = New Contact  ' start with a new contact
                                End If
                                ' Status shows when the count is a multiple of 1000, and DoEvents
                                ' keeps the UI responsive during long reads.
                                If rowX Mod 1000 = 0 Then ' Update status every 1000 QSOs
                                    ShowStatus("Reading contact # " & rowX, False, False, 1, False)
                                    System.Windows.Forms.Application.DoEvents()
                                End If

                                ' Leaves the field loop; the outer loop continues from ADIFEor.
                                Exit While

                            Else
                                Dim ADIFVariable As String = ""
                                Dim ADIFValue As String = ""
                                Dim ADIFValueEnd As Integer
                                Try
                                    ' Example: "<MODE:3>SSB" gives name MODE and length 3, and the
                                    ' value is the three characters right after '>'; a third part
                                    ' such as a type letter is ignored.
                                    Dim s = VariableCurrent.Split(":"c)
                                    ADIFVariable = s(0).ToUpperInvariant
                                    Dim ADIFValueLength As String = s(1)
                                    ' ADIFValueEnd is the index just past the value, where the
                                    ' search for the next tag starts.
                                    ADIFValueEnd = ADFIStartIdx + 1 + Integer.Parse(ADIFValueLength,
                                                                               NumberFormatInfo.InvariantInfo)

                                    ADIFValue = Content.Substring(ADFIStartIdx + 1, ADIFValueEnd - ADFIStartIdx - 1)

                                Catch fe As FormatException
                                    MsgBox("Error in ADIF file. Format exception " & "Call=" & Contact.CallSign & ", ADIF element " & ADIFVariable & ". Nothing has been written to the database. Please correct the error And import again.", MsgBoxStyle.Critical, "Import Error!")
                                    ShowStatus("Import failed.", False, False, 1, False)
                                    Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
                                    Contact = Nothing
                                    Exit Sub
                                Catch ex As Exception
                                    HandleError(ex)
                                    ADIFValueEnd = ADFIStartIdx + 1
                                End Try

                                Try
                                    ' ProcessNextADIFVariable fills the contact from one field; a
                                    ' throw or a "**ERROR**" result ends the import with nothing
                                    ' written.
                                    ts = ProcessNextADIFVariable(Contact, ADIFVariable, ADIFValue)
                                Catch
                                    MsgBox("Error in ADIF file. " & "Call=" & Contact.CallSign & ", ADIF element " & ADIFVariable & " , Value: " & ADIFValue & ". Nothing has been written to the database. Please correct the error And import again.", MsgBoxStyle.Critical, "Import Error!")
                                    ShowStatus("Import failed.", False, False, 1, False)
                                    Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
                                    Contact = Nothing
                                    Exit Sub


                                End Try
                                If ts = "**ERROR**" Then
                                    ShowStatus("Import failed.", False, False, 1, False)
                                    Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
                                    Contact = Nothing
                                    Exit Sub
                                End If

                                'continue while-loop at next variable
                                ADFIStartIdx = ADIFValueEnd

                            End If
                        End If
                    End While

                    'continue with next data set
                    ADIFCurrent = ADIFEor
                End While

                ShowStatus("Done reading " & rowX & " contacts.", False, False, 1, False)

                'Finished loading list, now loop through and add to DB
                Dim commitList() As Contact = Nothing
                ' rowX is reused as the offset of the next batch in the list.
                rowX = 0
                While rowX < dupList.Count
                    commitList = dupList.Skip(CInt(rowX)).Take(commitSize).ToArray
                    Try
                        ShowStatus("Writing contact # " & rowX, False, False, 1, False)
                        ' Each batch has its own transaction, so earlier committed batches survive
                        ' a later abort.
                        DXLogDb.BeginTransaction()
                        duplicates = 0
                        For Each Contact2 In commitList
                            ' Looks for an existing row with the same timestamp and call; single
                            ' quotes in the call are doubled for the SQL literal.
                            Dim SqlString1 As String = "Select count(*) as cnt from DXLog where TS = '" & uTS(Contact2.Timestamp) & "' and Call = '" & Replace(Contact2.CallSign, "'", "''") & "'"
                            Using counter = DXLogDb.ExecuteQuery(SqlString1)
                                counter.Read()
                                If counter.Item("cnt") > 0 Then
                                    duplicates += 1
                                    ' A Nothing result from RetryTS rolls back this batch and ends
                                    ' the import.
                                    If RetryTS(Contact2) Is Nothing Then
                                        MsgBox("You cannot have two contacts in the same database with the same timestamp and callsign " & vbCrLf &
                                            "The duplicate key is " & Contact2.Timestamp & " - " & Contact2.CallSign, MsgBoxStyle.Critical, "Invalid ADIF data" & vbCrLf & "ADIF import has been aborted without changing this database.")

                                        DXLogDb.RollbackTransaction()
                                        Exit Sub
                                    End If
                                End If
                            End Using
                            ' ToRow returning True counts the contact as rejected.
                            If Contact2.ToRow(Nothing, False, True, False, Nothing, True, False) Then
                                rej += 1
                            End If
                        Next
                        If duplicates > 0 Then
                            ' Cancel is the default button; it rolls back this batch and ends the
                            ' import, while earlier batches stay committed.
                            If (MsgBox(duplicates & " duplicates (Timestamp & Callsign) were found and adjusted to allow insertion" & vbCrLf & "These can be legitimate if the same station was worked at the same time by two stations of a Multi- Multi operation." & vbCrLf & "Usually they indicate a duplicate file has been imported  Removing these duplicates will be very tedious." & vbCrLf & vbCrLf & "Do you want to keep these duplicates?", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "Duplicates Found!") = MsgBoxResult.Ok) Then
                                DXLogDb.CommitTransaction()
                            Else
                                DXLogDb.RollbackTransaction()
                                Exit Sub
                            End If
                        Else
                            DXLogDb.CommitTransaction()
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    Catch ex As Exception
                        ' An exception rolls back this batch and ends the import; batches already
                        ' committed stay.
                        DXLogDb.RollbackTransaction()
                        HandleError(ex)
                        ShowStatus("Import failed.", False, False, 1, False)
                        Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
                        Exit Sub
                    End Try

                    ' Advances by the real batch length, which is smaller for the last batch.
                    rowX += commitList.Count
                End While

            End Using

            ShowStatus(rowX & " QSOs written, " & rej & " rej/dupes", False, False, 1, False)

            ' Separates the case where every written contact was rejected from the case where only
            ' some were.
            If ((rej > 0) And (rej = rowX)) Then
                MsgBox("Every QSO read contains an error." & vbCr & vbCr &
                    "This is usually caused by the the user attempting to import duplicate contacts into the current database or contest.  " & vbCr &
                    "Create a new database and import again." _
                    , MsgBoxStyle.Information, "ADIF Import")
            ElseIf (rej > 0) Then
                MsgBox(CStr(rowX) & " QSOs read with " & CStr(rej) & " errors detected." & vbCr & vbCr &
                   "The errors can be caused by duplicate contacts already loaded into this database or incorrect input file.  " _
                   , MsgBoxStyle.Information, "ADIF Import")
            End If
            ' Announces the contest change so views reload the imported contacts.
            Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
        Catch ex As Exception
            HandleError(ex)
            MsgBox("The most common cause of errors is that the contacts have already been loaded into this database in this or another contest. Duplicates are caused by duplicate timestamp and call.", MsgBoxStyle.Information, "ADIF Import")
        Finally
            Contact = Nothing
        End Try
    End Sub


End Module
End Namespace
