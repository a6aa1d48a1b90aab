Imports AlleRel.Net

Imports NorveNix.CwMacro
Imports NorveNix
Imports NorveNix.CW
Imports System.Data.SQLite
Imports System.IO
Imports System.Globalization
Imports System.Net
Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "Import"


    Public Sub ImportADIFString(ADIFStrng As String)
        Dim m As Contact

        Dim count As Long

        Dim LastUserInfoItem As String = ""
        Dim DupCount As Long = 0
        Dim Rejected As Long
        Dim Start As Long
        Dim GrpSz As Integer = 20000
        Dim BatchList As New List(Of Contact)

        Try

            Using TraceContext = NorveNix.PerformanceTraceHelper.LogStart("ImportADIFStringCore", New Object() {})


                TimeOffFound = False
                QSODateOffFound = False

                Dim txt As String
                txt = ADIFStrng

                If InStr(1, txt, "TIME_OFF", CompareMethod.Text) > 0 Then
                    TimeOffFound = True
                End If

                If InStr(1, txt, "QSO_DATE_OFF", CompareMethod.Text) > 0 Then
                    QSODateOffFound = True
                End If

                Dim EndOfHeader = 0
                Dim intendedStartOfQso As Integer

                If txt.IndexOf("<EOH>", 0, StringComparison.InvariantCultureIgnoreCase) > 0 Then
                    EndOfHeader = txt.IndexOf("<"c, txt.IndexOf("<EOH>", StringComparison.InvariantCultureIgnoreCase) + 5)
                End If
                intendedStartOfQso = EndOfHeader

                m = New Contact
                While True
                    EndOfHeader = txt.IndexOf("<", EndOfHeader, StringComparison.InvariantCultureIgnoreCase)
                    If EndOfHeader = -1 Then
                        Exit While
                    End If
                    intendedStartOfQso = txt.IndexOf("<EOR>", EndOfHeader, StringComparison.InvariantCultureIgnoreCase)
                    If intendedStartOfQso = -1 Then
                        Exit While
                    End If
                    intendedStartOfQso = intendedStartOfQso + 5

                    Dim start_of_name As Integer
                    Dim end_of_name_start_of_value As Integer
                    Dim start_of_next_value As Integer
                    Dim end_of_value As Integer
                    start_of_name = EndOfHeader
                    While True
                        start_of_name = txt.IndexOf("<"c, start_of_name)
                        end_of_name_start_of_value = txt.IndexOf(">"c, start_of_name)
                        Dim tag As String = txt.Substring(start_of_name + 1, end_of_name_start_of_value - start_of_name - 1)
                        If tag.Equals("eoh", StringComparison.InvariantCultureIgnoreCase) Then
                            start_of_name = end_of_name_start_of_value

                        ElseIf tag.Equals("eor", StringComparison.InvariantCultureIgnoreCase) Then

                            m.ContestName = Station.CurrentContest.Name
                            m.ContestNR = Station.CurrentContestInstance.ContestNR


                            If m.Mode = "SSB" Then
                                If m.Freq < 14000 Then
                                    m.Mode = "LSB"
                                Else
                                    m.Mode = "USB"
                                End If
                            End If


                            BatchList.Add(m)

                            m = New Contact
                            count += 1

                            If count Mod 1000 = 0 Then
                                ShowStatus("Reading contact # " & count, False, False, 1, False)
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            Exit While

                        Else
                            Dim a_name_and_length() As String = tag.Split(":"c)
                            Dim name = a_name_and_length(0).ToUpperInvariant()
                            Dim length = a_name_and_length(1)


                            start_of_next_value = end_of_name_start_of_value + 1
                            end_of_value = start_of_next_value + Integer.Parse(length, NumberFormatInfo.InvariantInfo)
                            Dim value = txt.Substring(start_of_next_value, end_of_value - start_of_next_value)
                            Try
                                LastUserInfoItem = ProcessNextADIFVariable(m, name, value)
                            Catch ex As Exception
                                MsgBox("Error in ADIF file. Call=" & m.CallSign & ", ADIF element: " & name & " , Value: " & value & ". Nothing has been written to the database. Please correct the error and import again.", MsgBoxStyle.Critical, "Import Error!")
                                ShowStatus("Import failed.", False, False, 1, False)
                                Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
                                m = Nothing
                                Exit Sub

                            End Try

                            If LastUserInfoItem = "**ERROR**" Then
                                ShowStatus("Import failed.", False, False, 1, False)
                                Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
                                m = Nothing
                                Exit Sub
                            End If
                            start_of_name = end_of_value
                        End If

                    End While

                    EndOfHeader = intendedStartOfQso
                End While

                ShowStatus("Done reading " & count & " contacts.", False, False, 1, False)
                Dim grp() As Contact = Nothing
                Start = 0
                While Start < BatchList.Count
                    grp = BatchList.Skip(Start).Take(GrpSz).ToArray()
                    Try
                        ShowStatus("Writing contact # " & Start, False, False, 1, False)
                        DXLogDb.BeginTransaction()
                        DupCount = 0
                        For Each m In grp
                            Dim SelStr As String = "Select count(*) as cnt from DXLog where TS = '" & uTS(m.Timestamp) & "' and Call = '" & Replace(m.CallSign, "'", "''") & "'"
                            Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery(SelStr)
                                reader.Read()
                                If reader("cnt") > 0 Then
                                    DupCount += 1
                                    If RetryTS(m) Is Nothing Then
                                        MsgBox("You cannot have two contacts in the same database with the same timestamp and callsign " & vbCrLf &
                                               "The duplicate key is " & m.Timestamp & " - " & m.CallSign, MsgBoxStyle.Critical, "Invalid ADIF data" & vbCrLf & "ADIF import has been aborted without changing this database.")
                                        DXLogDb.RollbackTransaction()
                                        Exit Sub
                                    End If
                                End If
                            End Using
                            If m.ToRow(Nothing, False, True, False, Nothing, True, False) Then
                                Rejected += 1
                            End If
                        Next
                        If DupCount > 0 Then
                            If MsgBox(DupCount & " duplilcates (Timestamp & Callsign) were found and adjusted to allow insertion" & vbCrLf &
                                      "These can be legitimate if the same station was worked at the same time by two stations of a Multi- Multi operation." & vbCrLf &
                                      "Usually they indicate a duplicate file has been imported  Removing these duplicates will be very tedious." & vbCrLf & vbCrLf &
                                      "Do you want to keep these duplicates?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.OkCancel, "Duplicates Found!") = MsgBoxResult.Ok Then
                                DXLogDb.CommitTransaction()
                            Else
                                DXLogDb.RollbackTransaction()
                                Exit Sub
                            End If
                        Else
                            DXLogDb.CommitTransaction()
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    Catch e As Exception
                        DXLogDb.RollbackTransaction()
                        Throw
                    End Try
                    Start += grp.Count
                End While
            End Using
            ShowStatus(Start & " QSOs written, " & Rejected & " rej/dupes", False, False, 1, False)
            If Rejected > 0 And Rejected = Start Then
                MsgBox("Every QSO read contains an error." & vbCr & vbCr & "This is usually caused by the the user attempting to import duplicate contacts into the current database or contest.  " & vbCr & "Create a new database and import again.", MsgBoxStyle.Information, "ADIF Import")
            ElseIf Rejected > 0 Then
                MsgBox(Start & " QSOs read with " & Rejected & " errors detected." & vbCr & vbCr & "The errors can be caused by duplicate contacts already loaded into this database or incorrect input file.  ", MsgBoxStyle.Information, "ADIF Import")

            End If
            Station.RaiseContestChanged(Station.CurrentContest.Name, Station.CurrentContestInstance.ContestNR)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
            MsgBox("The most common cause of errors is that the contacts have already been loaded into this database in this or another contest. Duplicates are caused by duplicate timestamp and call.", MsgBoxStyle.Information, "ADIF Import")
        Finally
            m = Nothing
        End Try
    End Sub
#End Region

    Friend Function IsASpectrumWindowOpen() As Boolean
        Return SpectrumWindowDictionary.Count > 0
    End Function

    Friend Function ReadSetting(WindowSectionName As String, key As String, value As String) As String
        Return DigitalMMTYIo.ReadINI(CommonWithPost.INIFileName, WindowSectionName, key, value)
    End Function

    Friend Sub WriteSetting(WindowSectionName As String, key As String, value As String)
        SharedCode.WriteIni(CommonWithPost.INIFileName, WindowSectionName, key, value)
    End Sub

    Public Function ComputeMode(ByRef Comment As String, freq As Double, ByRef spotter As String, Optional ByRef IsBasedOnNormalMode As Boolean = False) As String
        Dim TempMode As String = ""

        Select Case True
            Case Comment.Contains("RTT")
                TempMode = "RTTY"
            Case Comment.Contains("OTHER")
                TempMode = "RTTY"
            Case InStr(UCase(Comment), "PSK") > 0
                Select Case True
                    Case InStr(Comment, "63") > 0
                        TempMode = "PSK63"
                    Case InStr(Comment, "125") > 0
                        TempMode = "PSK125"
                    Case Else
                        TempMode = "PSK31"
                End Select
            Case Comment.Contains("FT8")
                TempMode = "FT8"
            Case Comment.Contains("FT4")
                TempMode = "FT4"
            Case Comment.Contains("FT2")
                TempMode = "FT2"
            Case InStr(spotter, "#") > 0
                TempMode = "CW"
            Case TempMode.Length = 0 And Comment.Contains("SB")
                Select Case True
                    Case Comment.Contains("USB")
                        TempMode = "USB"
                    Case Comment.Contains("LSB")
                        TempMode = "LSB"
                    Case Comment.Contains("SSB")
                        If freq < 8000 Then
                            TempMode = "LSB"
                        Else
                            TempMode = "USB"
                        End If
                End Select
            Case Comment.Contains("CW") And (" " & Comment).Contains(" CW")
                TempMode = "CW"

        End Select

        'If none of the first tests assigned a Mode, assign the normal Mode for the frequency.

        If TempMode.Length = 0 Then
            TempMode = NormalMode(freq)
            IsBasedOnNormalMode = True
        End If

        Return TempMode
    End Function

    Public Function PhModeToUsbLsb(aFreq As Double, aMode As String) As String
        Dim TempMode As String = ""

        Select Case aMode
            Case "PH"
                If aFreq * 1000 < 8000 Then
                    TempMode = "LSB"
                Else
                    TempMode = "USB"
                End If
        End Select
        Return TempMode
    End Function

    Public Function ParseQSX(aStr As String) As Double
        Dim ans = 0.0
        Dim tmp As String
        tmp = UCase(aStr)
        Select Case True
            Case InStr(tmp, "QSX") > 0
                ans = ParseFreq(tmp, "QSX")
            Case InStr(tmp, "UP") > 0
                ans = ParseFreq(tmp, "UP")
            Case InStr(tmp, "DOWN") > 0
                ans = -1 * ParseFreq(tmp, "DOWN")
            Case InStr(tmp, "DN") > 0
                ans = -1 * ParseFreq(tmp, "DN")
            Case InStr(tmp, "U") > 0
                ans = ParseFreq(tmp, "U")
            Case InStr(tmp, "D") > 0
                ans = -1 * ParseFreq(tmp, "D")
        End Select
        If InStr(tmp, "QSX") = 0 Then
            If Math.Abs(ans) > 100 Then
                ans = 0.0
            End If
        End If
        Return ans

    End Function

    Public Function ParseFreq(aStr As String, findStr As String) As Double
        Dim ans As Double

        Try
            ans = 0.0
            Dim c_n As Integer
            Dim freqstring() As String
            c_n = InStr(aStr, findStr)
            If c_n > 1 Then
' error trap to ensure that findStr does not find a " D" that is part of a Grid FN30
' 3 chars D and no. and then case mode D.
                If Mid(aStr, c_n - 1, 1) <> " " Then
                    GoTo out
                End If
            End If
            If findStr = "DN" Or findStr = "D" Then
                If IsValidGridCheck(Trim(Mid(aStr, InStr(aStr, findStr), 4)), 4) Then
                    GoTo out
                End If
            End If
            freqstring = Split(Trim(Mid(aStr, InStr(aStr, findStr) + Len(findStr))), " ")
            Dim T_freq As Double

            If UBound(freqstring) < 0 Then
                ans = 0.0
                GoTo out
            End If

            If IsNumeric(freqstring(0)) = False Then
                ans = 0.0
                GoTo out
            End If

            T_freq = Math.Abs(Val(freqstring(0)))

            'Odd command exists: 13 CW. Added test to protect. Only "U" or "D" is allowed without "."
            If Len(freqstring(0)) > 4 And InStr(freqstring(0), ".") > 0 And Right(freqstring(0), 2) <> ".5" And MeterBandFor(T_freq * 1000) > 0 Then
                ans = T_freq * 1000
            Else
                ans = T_freq
            End If

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
            GoTo out
        End Try

        Return ans

out:    ans = 0.0
        Return ans

    End Function

    Public Sub DownloadMorseRunner()
        Try

            Dim FileLength As Integer = 0
            Dim Countdown As Integer = 0
            Dim aWeb As New System.Net.WebClient

            Dim supportFileName As String = mr_filename

            Try
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            Catch
                Exit Sub
            End Try

            If My.Computer.FileSystem.FileExists(FilePathMgr.FolderPathUserSupportFiles & "\" & supportFileName) Then
                Dim fInfo As New IO.FileInfo(FilePathMgr.FolderPathUserSupportFiles & "\" & supportFileName)
                FileLength = CInt(fInfo.Length)
            End If

            If FileLength < 1000000 Then
                SupportFileDownloader(supportFileName, "MorseRunner")
                Do While Countdown < 60
                    If System.IO.File.Exists(FilePathMgr.FolderPathUserSupportFiles & "\" & supportFileName) Then Exit Do
                    CW.sSleep(1000)
                    Countdown += 1
                Loop
            End If

            If Not System.IO.File.Exists(FilePathMgr.FolderPathUserSupportFiles & "\" & supportFileName) Then
                System.Windows.Forms.MessageBox.Show("MorseRunner File Download Error",
                                                     "MorseRunner File Download Error",
                                                     Windows.Forms.MessageBoxButtons.OK,
                                                     Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            supportFileName = mrdb_filename
            FileLength = 0
            Countdown = 0
            If My.Computer.FileSystem.FileExists(FilePathMgr.FolderPathUserSupportFiles & "\" & supportFileName) Then
                Dim fInfo As New IO.FileInfo(FilePathMgr.FolderPathUserSupportFiles & "\" & supportFileName)
                FileLength = CInt(fInfo.Length)
            End If

            If FileLength > 400000 Or FileLength < 10 Then
                SupportFileDownloader(supportFileName, "MorseRunner Call Database")
                Do While Countdown < 60
                    If System.IO.File.Exists(FilePathMgr.FolderPathUserSupportFiles & "\" & supportFileName) Then Exit Do
                    CW.sSleep(1000)
                    Countdown += 1
                Loop
            End If

            If Not System.IO.File.Exists(FilePathMgr.FolderPathUserSupportFiles & "\" & supportFileName) Then
                System.Windows.Forms.MessageBox.Show("MorseRunner File Download Error",
                                                     "MorseRunner Database File Download Error",
                                                     Windows.Forms.MessageBoxButtons.OK,
                                                     Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message,
                                                 "MorseRunner File Download Error",
                                                 Windows.Forms.MessageBoxButtons.OK,
                                                 Windows.Forms.MessageBoxIcon.Exclamation)
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub
    Public Sub SupportFileDownloader(aFileName As String, comment As String)

        Dim Buffer As String = ""
        Dim QueryString = ""
        Dim C_n As Integer = 0
        Dim HtmlModifiedDateGMT As String = ""
        Dim HtmlPostID As String = ""
        Dim HtmlFileURL As String = ""

        Dim aWeb As New System.Net.WebClient

        Try
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Catch
            Exit Sub
        End Try

        Try
            QueryString = CYRETECLibPrefix & "_getdownloadlink.php?category=supportfiles&order=post_modified_gmt%20DESC"
            QueryString = QueryString & "&where=(left(post_title,LENGTH('" & aFileName & "'))='" & aFileName & "')"
            Buffer = aWeb.DownloadString(QueryString)
        Catch
            Exit Sub
        End Try

        If InStr(Buffer, "file count:0<br>") > 0 Then
            Exit Sub
        End If

        HtmlModifiedDateGMT = Buffer.Substring(InStr(Buffer, "ModifiedDateGMT:") + 15)
        C_n = InStr(HtmlModifiedDateGMT, "<br>") - 1
        HtmlModifiedDateGMT = Microsoft.VisualBasic.Left(HtmlModifiedDateGMT, C_n)

        HtmlPostID = Buffer.Substring(InStr(Buffer, "PostID:") + 6)
        C_n = InStr(HtmlPostID, "<br>") - 1
        Increment_DownloadCount(Microsoft.VisualBasic.Left(HtmlPostID, C_n))

        HtmlFileURL = Buffer.Substring(InStr(Buffer, "FileURL:") + 7)
        C_n = InStr(HtmlFileURL, "<br>") - 1
        Dim Address = New System.UriBuilder(Microsoft.VisualBasic.Left(HtmlFileURL, C_n))
        aWeb.DownloadFileAsync(Address.Uri, FilePathMgr.FolderPathUserSupportFiles & "\" & aFileName)

        System.Windows.Forms.MessageBox.Show("CYRETEC+ is downloading " & comment & ". This a large file And may take As Long As one minute To complete. " & vbCrLf & vbCrLf &
"This Is a one-time Event. Please be patient.",
                                             "Download " & comment,
                                             Windows.Forms.MessageBoxButtons.OK,
                                             Windows.Forms.MessageBoxIcon.Asterisk)
        sSleep(5000)
        Do While aWeb.IsBusy
            sSleep(1000)
        Loop

    End Sub

    Public Sub DownloadWorldMap()
        Try

            Dim Buffer As String = ""
            Dim QueryString = ""
            Dim C_n As Integer = 0
            Dim HtmlModifiedDateGMT As String = ""
            Dim HtmlPostID As String = ""
            Dim HtmlFileURL As String = ""
            Dim worldmap_filename As String = "WorldLoRes.png"
            Dim FileLength As Integer = 0
            Dim aWeb As New System.Net.WebClient

            Try
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            Catch
                Exit Sub
            End Try

            If My.Computer.FileSystem.FileExists(WorldMapFname) Then
                Dim fInfo As New IO.FileInfo(WorldMapFname)
                FileLength = CInt(fInfo.Length)
            End If


            If FileLength < 300000 Then
                Try
                    QueryString = CYRETECLibPrefix & "_getdownloadlink.php?category=supportfiles&order=post_modified_gmt%20DESC"
                    QueryString = QueryString & "&where=(left(post_title, LENGTH('" & worldmap_filename & "'))='" & worldmap_filename & "')"
                    Buffer = aWeb.DownloadString(QueryString)
                Catch
                    Exit Sub
                End Try

                If InStr(Buffer, "file count:0<br>") > 0 Then
                    Exit Sub
                End If

                HtmlModifiedDateGMT = Buffer.Substring(InStr(Buffer, "ModifiedDateGMT:") + 15)
                C_n = InStr(HtmlModifiedDateGMT, "<br>") - 1
                HtmlModifiedDateGMT = Microsoft.VisualBasic.Left(HtmlModifiedDateGMT, C_n)

                HtmlPostID = Buffer.Substring(InStr(Buffer, "PostID:") + 6)
                C_n = InStr(HtmlPostID, "<br>") - 1
                Increment_DownloadCount(Microsoft.VisualBasic.Left(HtmlPostID, C_n))

                HtmlFileURL = Buffer.Substring(InStr(Buffer, "FileURL:") + 7)
                C_n = InStr(HtmlFileURL, "<br>") - 1
                Dim Address = New System.UriBuilder(Microsoft.VisualBasic.Left(HtmlFileURL, C_n))
                AddHandler aWeb.DownloadFileCompleted, AddressOf Download_map_completed
                aWeb.DownloadFileAsync(Address.Uri, FilePathMgr.FolderPathUserSupportFiles & "\" & worldmap_filename)

                System.Windows.Forms.MessageBox.Show("CYRETEC+ is downloading a new Gray Line world map. This a large file and may take as long as one minute to complete. " & vbCrLf & vbCrLf &
    "This is a one-time event. Please be patient.",
                                                     "Download New Gray Line World Map",
                                                     Windows.Forms.MessageBoxButtons.OK,
                                                     Windows.Forms.MessageBoxIcon.Asterisk)
                sSleep(5000)


            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message,
                                                 "World Map File Download Error",
                                                 Windows.Forms.MessageBoxButtons.OK,
                                                 Windows.Forms.MessageBoxIcon.Exclamation)
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub


    Public Sub Download_map_completed(ByVal sender As Object,
    ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        If e.Cancelled Or (Not e.Error Is Nothing) Then
            ' Warn user about the error.
            MsgBox("Problem downloading map" & If(e.Error Is Nothing, "", e.Error.ToString))
        End If
    End Sub

    Public Function IsEnoughDiskSpace(DriveLetter As String, SpaceNeeded As Long) As Boolean
        Dim ans As Boolean = False
        Dim drive As New DriveInfo(DriveLetter)
        If drive.IsReady Then
            ans = SpaceNeeded < drive.AvailableFreeSpace

        End If
        Return ans

    End Function
    Public Sub DownloadPiperExe()
        Try

            Dim Buffer As String = ""
            Dim QueryString = ""
            Dim C_n As Integer = 0
            Dim HtmlModifiedDateGMT As String = ""
            Dim HtmlPostID As String = ""
            Dim HtmlFileURL As String = ""
            Dim aWeb As New System.Net.WebClient
            Dim mapFile As String = "PiperExe.zip"

            Try
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            Catch
                Exit Sub
            End Try

            Try
                QueryString = CYRETECLibPrefix & "_getdownloadlink.php?category=supportfiles&order=post_modified_gmt%20DESC"
                QueryString = QueryString & "&where=(left(post_title, LENGTH('" & mapFile & "'))='" & mapFile & "')"
                Buffer = aWeb.DownloadString(QueryString)
            Catch
                Exit Sub
            End Try

            If InStr(Buffer, "file count:0<br>") > 0 Then
                Exit Sub
            End If

            HtmlModifiedDateGMT = Buffer.Substring(InStr(Buffer, "ModifiedDateGMT:") + 15)
            C_n = InStr(HtmlModifiedDateGMT, "<br>") - 1
            HtmlModifiedDateGMT = Microsoft.VisualBasic.Left(HtmlModifiedDateGMT, C_n)

            HtmlPostID = Buffer.Substring(InStr(Buffer, "PostID:") + 6)
            C_n = InStr(HtmlPostID, "<br>") - 1
            Increment_DownloadCount(Microsoft.VisualBasic.Left(HtmlPostID, C_n))

            HtmlFileURL = Buffer.Substring(InStr(Buffer, "FileURL:") + 7)
            C_n = InStr(HtmlFileURL, "<br>") - 1
            Dim Address = New System.UriBuilder(Microsoft.VisualBasic.Left(HtmlFileURL, C_n))
            aWeb.DownloadFileAsync(Address.Uri, FilePathMgr.FolderPathUserPiperExeFiles & "\" & mapFile)
            sSleep(5000)

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message,
                                                 "PiperExe.zip Download Error",
                                                 Windows.Forms.MessageBoxButtons.OK,
                                                 Windows.Forms.MessageBoxIcon.Exclamation)
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub

End Module
End Namespace
