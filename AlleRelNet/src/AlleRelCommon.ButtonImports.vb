' Replaces or saves rows of `AdminDb.LookupTable` as text files, and adds small helpers for
' yielding the CPU while sending, the SQTC running number, radio-type checks, the transaction log
' and rotor commands. Each import shows a file dialog, deletes every existing row of its lookup
' type, then reads the file line by line with a `FreeFile` number and inserts one row per accepted
' line. Each export opens a `SelectByType` reader, asks for a target file and writes one line per
' row. In every import and export, `Finally` closes the file number and resets the working
' directory to `AppPath`, including after an early `Return`.
Imports System.Data.SQLite
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports AlleRel.Providers
Imports My.Resources
Imports NorveNix.SharedLib

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Loads telnet button macros into the PACKET lookup type. Each non-blank line is "code,text":
    ''' the code is everything before the first comma and the text is everything after it, so the
    ''' text may hold more commas. Lines with no comma, or with nothing after the comma, are
    ''' skipped.
    ''' </summary>
    Sub ImportTelnetButtons()

        Dim s2 As String
        Dim FileToImport As String
        Dim Code As String
        Dim Text As String = ""
        Dim TnrTelnet As Integer

        Try
            TnrTelnet = FreeFile()

            Using MyOpenFileDialog As New OpenFileDialog()
                With MyOpenFileDialog
                    .InitialDirectory = FilePathMgr.FolderPathUserFunctionKeyMacros
                    .Title = "Import Telnet Button File"
                    .Filter = "Macro files (*.txt)|*.txt|" +
                              "All files (*.*)|*.*"
                    .FileName = ""
                End With
                If MyOpenFileDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If

                If Len(MyOpenFileDialog.FileName) = 0 Then
                    Return
                End If
                FileToImport = MyOpenFileDialog.FileName
            End Using

            ' Existing PACKET rows are deleted before the file is opened and read. The import
            ' therefore replaces the set rather than merging into it, and an error part way
            ' through leaves only the rows inserted so far.
            AdminDb.LookupTable.DeleteByType("PACKET")

            FileOpen(TnrTelnet, FileToImport, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            Do Until EOF(TnrTelnet)
                s2 = LineInput(TnrTelnet)
                If Not s2 = "" Then
                    ' Example: "CQ,CQ TEST,DE" has length 13 and Code "CQ", so `Right` takes
                    ' 13-2-1 = 10 characters, giving "CQ TEST,DE".
                    Code = Split(s2, ",")(0)
                    Text = ""
                    If Len(s2) > Len(Code) Then
                        Text = Right(s2, Len(s2) - Len(Code) - 1)
                    End If
                    If Code <> "" And Text <> "" Then
                        ' A warning is shown for each over-long line, but the line is still
                        ' stored, cut by `Left` to `MaxSizeAbbreviationLen` for the code and 1000
                        ' for the text.
                        If Len(Code) > MaxSizeAbbreviationLen Then
                            MsgBox("The maximum size of the text field is " & MaxSizeAbbreviationLen & " characters." &
                                   vbCr & "This text string will been truncated." & vbCr & Code,
                                   vbExclamation)
                        End If
                        If Len(Text) > 1000 Then
                            MsgBox("The maximum size of the text field is " & 1000 & " characters." & vbCr &
                                   "This text string will been truncated." & vbCr & Text, vbExclamation)
                        End If
                        AdminDb.LookupTable.InsertInto("PACKET", Left(Code, MaxSizeAbbreviationLen),
                                                            Left(Text, 1000))
                    End If
                End If
            Loop
            Dim frm As TelnetClient = Nothing
            ' Button captions are refreshed only when a `TelnetClient` window is open; otherwise
            ' the new rows are stored silently.
            If IsWindowOpen(Of TelnetClient)() AndAlso TryGetFormIfOpen(frm) Then
                frm.RefreshButtons()
            End If

            ShowStatus("Telnet buttons imported", False, False, 1, False)
        Catch ex As Exception

            ' Errors with `Err.Number` 32755 are swallowed with no message; every other error
            ' shows `Err.Description`.
            If Err.Number <> 32755 Then
                MsgBox(Err.Description, CType((MsgBoxStyle.OkOnly + vbCritical), MsgBoxStyle))
            End If
        Finally
            FileClose(TnrTelnet)
            ChDir(AppPath)
        End Try


    End Sub


    ''' <summary>
    ''' Works like `ImportTelnetButtons`, with these differences: the lookup type comes from `Typ`,
    ''' the text is capped at 255 characters instead of 1000, and no window is refreshed afterwards.
    ''' </summary>
    Sub ImportBandmapButtons(ByVal Typ As String)

        Dim s2 As String
        Dim FileToImport As String
        Dim Code As String
        Dim Text As String = ""
        Dim Tnr As Integer

        Try
            Tnr = FreeFile()

            Using MyOpenFileDialog As New OpenFileDialog()
                With MyOpenFileDialog
                    .InitialDirectory = FilePathMgr.FolderPathUserFunctionKeyMacros
                    .Title = "Import " + Typ + " Button File"
                    .Filter = "Macro files (*.txt)|*.txt|" +
                              "All files (*.*)|*.*"
                    .FileName = ""
                End With
                If MyOpenFileDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If

                If Len(MyOpenFileDialog.FileName) = 0 Then
                    Return
                End If
                FileToImport = MyOpenFileDialog.FileName
            End Using

            ' All rows of type `Typ` are removed before reading, so the chosen file becomes the
            ' complete set for that type.
            AdminDb.LookupTable.DeleteByType(Typ)

            FileOpen(Tnr, FileToImport, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            Do Until EOF(Tnr)
                s2 = LineInput(Tnr)
                If Not s2 = "" Then
                    Code = Split(s2, ",")(0)
                    Text = ""
                    If Len(s2) > Len(Code) Then
                        Text = Right(s2, Len(s2) - Len(Code) - 1)
                    End If
                    If Code <> "" And Text <> "" Then
                        If Len(Code) > MaxSizeAbbreviationLen Then
                            MsgBox("The maximum size of the text field is " & MaxSizeAbbreviationLen & " characters." &
                                   vbCr & "This text string will been truncated." & vbCr & Code, vbExclamation)
                        End If
                        If Len(Text) > 255 Then
                            MsgBox("The maximum size of the text field is " & 255 & " characters." & vbCr &
                                   "This text string will been truncated." & vbCr & Text, vbExclamation)
                        End If
                        AdminDb.LookupTable.InsertInto(Typ, Left(Code, MaxSizeAbbreviationLen),
                                                            Left(Text, 255))
                    End If
                End If
            Loop

            ShowStatus(Typ + " buttons imported", False, False, 1, False)
        Catch ex As Exception

            If Err.Number <> 32755 Then
                MsgBox(Err.Description, CType((MsgBoxStyle.OkOnly + vbCritical), MsgBoxStyle))
            End If
        Finally
            FileClose(Tnr)
            ChDir(AppPath)
        End Try


    End Sub

    ''' <summary>
    ''' Writes each BADSPOTS abbreviation, trimmed, one per line. This is the format
    ''' `ImportBlacklistCalls` reads back.
    ''' </summary>
    Sub ExportBlacklistCalls()
        Dim FileToExport As String
        Dim tnr As Integer
        Dim Call1 As String
        Dim Counter As Long
        ShowStatus("", False, False, 1, False)

        Try

            tnr = FreeFile()

            ' The reader is opened before the dialog. Cancelling returns through both `Using`
            ' blocks, which disposes the reader without creating any file.
            Using dr = AdminDb.LookupTable.SelectByType("BADSPOTS", "", "")
                Using MyOpenFileDialog As New SaveFileDialog()
                    With MyOpenFileDialog
                        .Title = "Save Blacklist Calls File"
                        .Filter = "Blacklist file (*.txt)|*.txt|" +
                                  "All files (*.*)|*.*"
                        .FileName = "Blacklist.txt"
                    End With

                    If MyOpenFileDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                        Return
                    End If

                    If Len(MyOpenFileDialog.FileName) = 0 Then
                        Return
                    End If
                    FileToExport = MyOpenFileDialog.FileName

                End Using

                ChDir(AppPath)

                FileOpen(tnr, FileToExport, OpenMode.Output, OpenAccess.Default, OpenShare.Shared)
                ' The output file is already created and truncated here. When there are no rows,
                ' the file stays empty and no status message is shown.
                If Not dr.HasRows Then
                    Return
                End If
                Do While (dr.Read())
                    Call1 = NullsOk(dr("abbreviation"))
                    PrintLine(tnr, Trim(Call1))
                    Counter += 1
                Loop

            End Using

            ShowStatus(Counter & " blacklist calls exported", False, False, 1, False)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally

            FileClose(tnr)
            ChDir(AppPath)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces all BADSPOTS rows with the lines of a text file. Lines starting with "#" and empty
    ''' lines are skipped. Each remaining line is upper-cased as a whole, without trimming, and
    ''' stored with `CurrentOperator` and the current time as its text.
    ''' </summary>
    Sub ImportBlacklistCalls()
        ShowStatus("", False, False, 1, False)
        Dim tnr As Integer
        Try
            Dim Counter As Long = 0
            Dim FileToImport As String
            Dim s As String
            tnr = FreeFile()

            Using MyOpenFileDialog As New OpenFileDialog()
                With MyOpenFileDialog
                    .Title = "Open Blacklist Calls File"
                    .Filter = "Blacklist file (*.txt)|*.txt|" +
                              "All files (*.*)|*.*"
                    .FileName = "Blacklist.txt"
                End With
                If MyOpenFileDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If

                If Len(MyOpenFileDialog.FileName) = 0 Then

                    Return
                End If
                FileToImport = MyOpenFileDialog.FileName

            End Using

            ChDir(AppPath)
            AdminDb.LookupTable.DeleteByType("BADSPOTS")

            FileOpen(tnr, FileToImport, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            Do Until EOF(tnr)
                s = LineInput(tnr)
                ' `And` evaluates both tests, which is harmless here because `Left` of an empty
                ' string returns "".
                If Not Left(s, 1) = "#" And Not s = "" Then
                    s = UCase(s)
                    AdminDb.LookupTable.InsertInto("BADSPOTS", s, CurrentOperator & " " & Now())
                    Counter = Counter + 1
                End If
            Loop

            ' The count covers only the lines that were inserted; skipped comment and blank lines
            ' are not counted.
            MsgBox(Counter & " blacklist calls imported")
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally

            FileClose(tnr)
            ChDir(AppPath)

        End Try
    End Sub

    ''' <summary>
    ''' Writes NODE rows as "abbreviation,key" lines, both trimmed, which `ImportTelnetClusters`
    ''' splits back on the comma.
    ''' </summary>
    Sub ExportTelnetClusters()
        Dim FileToExport As String
        Dim tnr As Integer
        Dim SaveFileDialog1 As New SaveFileDialog
        ShowStatus("", False, False, 1, False)

        Try
            Dim Short1 As String
            Dim Long1 As String
            Dim Counter As Long

            tnr = FreeFile()

            Using dr = AdminDb.LookupTable.SelectByType("NODE", "AutoNR", "")
                With SaveFileDialog1
                    .InitialDirectory = FilePathMgr.FolderPathUserAdifCabrilloFiles
                    .Title = "Export Telnet Clusters File"
                    .Filter = "Clusters file (*.txt)|*.txt|" +
                              "All files (*.*)|*.*"
                    .FileName = "Clusters.txt"
                    .CheckFileExists = False
                End With
                SaveFileDialog1.ShowDialog()
                If Len(SaveFileDialog1.FileName) = 0 Then Return
                FileToExport = SaveFileDialog1.FileName
                ' The export goes ahead only when the chosen path contains the initial directory
                ' text, compared case-insensitively. For example, a file saved directly inside
                ' `FolderPathUserAdifCabrilloFiles` passes, while one saved on another drive
                ' returns without writing anything.
                If Not FileToExport.ToUpper.Contains(SaveFileDialog1.InitialDirectory.ToUpper) Then
                    Return
                End If

                ' `OpenShare.LockWrite` stops other processes from writing the file while it is
                ' being exported.
                FileOpen(tnr, FileToExport, OpenMode.Output, OpenAccess.Default, OpenShare.LockWrite)

                If Not dr.HasRows Then
                    Return
                End If
                Do While (dr.Read())
                    Short1 = NullsOk(dr("abbreviation"))
                    Long1 = NullsOk(dr("key"))
                    PrintLine(tnr, (Trim(Short1) + "," + Trim(Long1)))
                    Counter += 1
                Loop

            End Using

            ShowStatus(CStr(Counter) + " telnet clusters exported", False, False, 1, False)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            FileClose(tnr)
            ChDir(AppPath)
        End Try


    End Sub

    ''' <summary>
    ''' Replaces all NODE rows with pairs read from a text file. Comment and blank lines are
    ''' skipped, and each line is upper-cased before it is split.
    ''' </summary>
    Sub ImportTelnetClusters()
        ShowStatus("", False, False, 1, False)
        Dim tnr As Integer
        Try
            Dim Counter As Long

            Dim FileToImport As String

            Dim s As String
            Dim Short1 As String
            Dim Long1 As String
            Dim Parts() As String

            tnr = FreeFile()

            Using MyOpenFileDialog As New OpenFileDialog()
                With MyOpenFileDialog
                    .InitialDirectory = FilePathMgr.FolderPathUserAdifCabrilloFiles
                    .Title = "Import Telnet Clusters File"
                    .Filter = "Clusters file (*.txt)|*.txt|" +
                              "All files (*.*)|*.*"
                    .FileName = "Clusters.txt"
                End With
                If MyOpenFileDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If

                If Len(MyOpenFileDialog.FileName) = 0 Then

                    Return
                End If
                FileToImport = MyOpenFileDialog.FileName
            End Using

            AdminDb.LookupTable.DeleteByType("NODE")

            FileOpen(tnr, FileToImport, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            Do Until EOF(tnr)
                s = LineInput(tnr)
                If Not Left(s, 1) = "#" And Not s = "" Then
                    s = UCase(s)
                    ' The delimiter is chosen in order: "=" first, then ";", then ",". For
                    ' example, "AB=CD,EF" splits on "=" and keeps "CD,EF" as the long part.
                    If InStr(s, "=") > 0 Then
                        Parts = Split(s, "=")
                    ElseIf InStr(s, ";") > 0 Then
                        Parts = Split(s, ";")
                    Else
                        Parts = Split(s, ",")
                    End If
                    ' Only the first two fields are used, so "A,B,C" stores "A" and "B". A line
                    ' with no delimiter yields a single field, and reading `Parts(1)` raises a
                    ' subscript error. That error ends the import, with the rows inserted before
                    ' it kept.
                    Short1 = Trim(Parts(0))
                    Long1 = Trim(Parts(1))
                    If Not Short1 = "" And Not Long1 = "" Then
                        AdminDb.LookupTable.InsertInto("NODE", Short1, Long1)
                        Counter = Counter + 1
                    End If
                End If
            Loop

            Dim frm As TelnetClient = Nothing
            ' The cluster selection is reloaded, and the status count shown, only when a
            ' `TelnetClient` form is open.
            If TryGetFormIfOpen(frm) Then
                frm.LoadStoredClusterSelection()
                ShowStatus(CStr(Counter) + " telnet clusters imported", False, False, 1, False)

            End If


        Catch ex As Exception
            Select Case Err.Number
                ' Error 9 is Visual Basic's subscript-out-of-range number, raised here by the
                ' missing second field.
                Case 9
                    MsgBox(
                        "No delimiter found in one of the lines to import." + vbCrLf +
                        "Please update the file to import and try again.", CType((MsgBoxStyle.OkOnly + vbCritical), MsgBoxStyle))
                Case 32755
                Case Else
                    MsgBox(Err.Description, CType((MsgBoxStyle.OkOnly + vbCritical), MsgBoxStyle))
            End Select

        Finally
            FileClose(tnr)
            ChDir(AppPath)
        End Try

    End Sub

    Private lastSleepTime As Long
    ''' <summary>
    ''' Yields a little CPU time while sending, and only on a single-processor machine. It returns
    ''' at once when nothing is being sent, or when a Winkey is in use and `Mode` begins with "CW".
    ''' </summary>
    Public Sub ReleaseControl(Optional ByRef Mode As String = "NotCW", Optional ByRef UsingWinkey As Boolean = False)
        If Not IsSending Then Return
        If NumberOfProcessorsAvailable > 1 Then Return

        If UsingWinkey AndAlso Left(Mode, 2) = "CW" Then Exit Sub

        Dim timeNow As Long = TimeGetTime
        ' lastSleepTime is shared between calls and starts at 0, so the first call sleeps. After that,
        ' sSleep(1) runs only when more than 10 TimeGetTime units have passed since the last
        ' sleep.
        If timeNow - lastSleepTime > 10 Then
            sSleep(1)
            lastSleepTime = timeNow
        End If

    End Sub

    ''' <summary>
    ''' Looks for the last SQTC sent in this Contest Instance. This gives us a running number for later Contest Instances. 
    ''' </summary>
    ''' <returns>Running SQTC number.</returns>
    Public Function LastSQTCSent(ByVal c As Contact) As Integer

        ' Scans DXLog rows of the current contest, newest `TS` first, for rows whose `Exchange1`
        ' is "SQTC". Returns 0 when there are no rows or no SQTC row.
        Dim SQLQuery As String
        Dim LastSQTC As Integer
        Dim bad As Boolean = True

        SQLQuery = "Select * from DXLog where " & Station.CurrentContest.SQLWhereString & " order by TS desc"

        Using dr = DXLogDb.ExecuteQuery(SQLQuery)

            If Not dr.HasRows Then
                Return 0
            End If
            ' `bad` is cleared before each test and set again when the row is not SQTC. Leaving
            ' the loop with `bad` False therefore means the reader is positioned on a matching
            ' row.
            Do While dr.Read AndAlso bad = True
                bad = False

                If dr("Exchange1") = "SQTC" Then

                    Exit Do
                End If
                bad = True
            Loop
            If bad Then
                Return 0
            End If

            ' The leading "/"-separated token of `MiscText` is read with `Val`, so "12/3" gives 12
            ' and a non-numeric start gives 0.
            LastSQTC = CInt(Val(FirstToken(CStr(dr("MiscText")), "/")))
            ' A value below 1 triggers one more search. The next older SQTC row's number is then
            ' returned as read, even if it is also below 1.
            If LastSQTC < 1 Then
                Do While dr.Read
                    bad = False

                    If dr("Exchange1") = "SQTC" Then
                        Exit Do
                    End If

                    bad = True
                Loop
                If bad Then
                    Return 0
                End If
                LastSQTC = CInt(Val(FirstToken(CStr(dr("MiscText")), "/")))
            End If
        End Using

        Return LastSQTC

    End Function


    ''' <summary>
    ''' Returns true if the Focus station is a radio interface attached to digital radio.
    ''' </summary>
    Public Function IsDigitalRadioNr() As Boolean
        Dim rc As Boolean
        ' `And` and `OrElse` give True only for focus window 1 with `DigitalInterface1` set, or
        ' window 2 with `DigitalInterface2` set. Any other window number gives False.
        rc = (Station.FocusWindowNr = 1 And DigitalInterface1 IsNot Nothing) _
            OrElse (Station.FocusWindowNr = 2 And DigitalInterface2 IsNot Nothing)
        Return rc
    End Function

    ''' <summary>
    ''' Returns true if Radio 1 or Radio 2 are interface radios.
    ''' </summary>
    Public Function IsDigital() As Boolean
        Return DigitalInterface1 IsNot Nothing Or DigitalInterface2 IsNot Nothing
    End Function

    ''' <summary>
    ''' Returns true if the radio is a DVK, either RTTY or a VOIPDVK.
    ''' </summary>
    Public Function IsDVKActive(ByVal RadioNR As Integer) As Boolean
        Dim rc As Boolean = False

        ' The port lookup result is passed to `IsNotObject` first; the method returns False unless
        ' that check lets it read `IsDVK`.
        Dim tempPort As CYRETECPort = CYRETECPorts.LPTPortFor(RadioNR)
        If Not IsNotObject(tempPort) Then
            rc = CYRETECPorts.LPTPortFor(RadioNR).IsDVK
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Each call appends `aStr` as one line to the transaction log file, and does so only while
    ''' `IsKeepTransactionLog` is set.
    ''' </summary>
    Public Sub BackupLog(ByVal aStr As String)
        If IsKeepTransactionLog Then
            AppendTextLineToFile(FilePathMgr.TransactionLog.FilePath, aStr)
        End If
    End Sub

    Public Function BackupLogName() As String
        ' The name is built as "<database file name> - <contest name> - <start date from uDate> -
        ' <ContestNR>.TRN".
        Return IO.Path.GetFileName(DXLogDb.FileName) & " - " &
            Station.CurrentContest.Name & " - " &
            uDate(Station.CurrentContestInstance.StartDate) & " - " & Station.CurrentContestInstance.ContestNR & ".TRN"
    End Function


    Public Sub MelviLor(ByVal aCommand As String, ByVal RadioNR As Integer)

        NewMelviLor(aCommand, RadioNR)

    End Sub

    ''' <summary>
    ''' Looks up the ports, offset, bidirectional flag and band for the radio's antenna code, then
    ''' sends the same command to each comma-separated port.
    ''' </summary>
    Public Sub NewMelviLor(ByVal aCommand As String, ByVal RadioNR As Integer)
        Try

            ' Antenna Rotor is on, send it a command
            Dim Antennas As String
            Dim MB() As String
            Dim Offset As Double
            Dim Bidirectional As Boolean

            Antennas = AntennaMapper.PortFor(Station.RadioFor(RadioNR).AntennaCode)
            Offset = AntennaMapper.OffsetFor(Station.RadioFor(RadioNR).AntennaCode)
            Bidirectional = AntennaMapper.BidirectionalFor(Station.RadioFor(RadioNR).AntennaCode)
            Dim qrgBand As Double = Station.RadioFor(RadioNR).Band

            MB = Split(Antennas, ",")

            If UBound(MB) < 0 Then
                MB = Split("-1", " ")
            End If
            ' A first entry of "-1" is replaced by a single "*" entry, so the command is sent once
            ' with "*" as the port.
            If MB(0) = "-1" Then
                MB = Split("*", " ")
            End If


            For x = 0 To UBound(MB)

                ' "AR:0" stops the rotor. Any other command takes its azimuth from the fourth
                ' character onwards, so "AR:270" turns to 270 with the antenna's offset and
                ' bidirectional flag applied.
                If aCommand = "AR:0" Then
                    N1MMIF.NewStopRotor(MB(x), qrgBand)
                Else
                    N1MMIF.NewGoAzi(Val(Mid(aCommand, 4)), MB(x), Offset, Bidirectional, qrgBand)
                End If
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Forwards the command and radio number to `MelviLor`, sending any exception to `HandleError`.
    ''' </summary>
    Sub RotorCommand(ByVal aControl As TextBox, ByVal Direction As String, ByVal aCommand As String, ByVal RadioNR As Integer)
        Try
            MelviLor(aCommand, RadioNR)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

End Module
End Namespace
