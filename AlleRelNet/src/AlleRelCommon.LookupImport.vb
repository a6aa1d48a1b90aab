' Imports lookup tables into AdminDb.LookupTable from text files or embedded string resources, and
' also holds small helpers for killing processes by name under .NET or Mono, routing status text
' to a radio's entry window, and choosing a signal report for a mode. An import reads a header
' line carrying Type= and an optional SubType= and opens a transaction. It can clear the matching
' section, then inserts one Name/Value row per data line, starting a new section whenever a later
' line carries Type=. The transaction commits at the end and rolls back on an exception.
' GetLookupType and GetSubType parse those header values for both importers.
Option Explicit On

Imports AlleRel.Net.Utilities.SharedCode
Imports AlleRel.Net.Utilities.DBSupport
Imports AlleRel.Net.Utilities.SharedDatabase

Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports AlleRel.Net.Internal3rd


Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "Import Logs"
    ''' <summary>
    ''' Waits up to five seconds for each process to end; a process that already exited or refuses
    ''' the kill throws, and the empty Catch lets the loop go on to the next one.
    ''' </summary>
    Sub KillAllPridaVos()
        For Each proc As Process In ProcessesByName("PridaVo")
            Try
                proc.Kill()
                proc.WaitForExit(5000)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The running processes of a program, by its name. Mono runs a program as "mono Name.exe", a
    ''' process of Mono's own name: there the program is the one its command line names.
    ''' </summary>
    Function ProcessesByName(ByVal name As String) As Process()
        ' Type.GetType("Mono.Runtime") is non-null only under Mono, where processes report the
        ' runtime's own name, so there every process is scanned and matched, ignoring case, by the
        ' program its command line runs.
        If Type.GetType("Mono.Runtime") Is Nothing Then Return Process.GetProcessesByName(name)
        Return Process.GetProcesses().Where(Function(p) String.Equals(MonoProgramName(p), name, StringComparison.OrdinalIgnoreCase)).ToArray
    End Function

    ''' <summary>The program a Mono process runs (its first argument that is no option), else the process's name.</summary>
    Private Function MonoProgramName(ByVal p As Process) As String
        Try
            ' /proc/<pid>/cmdline separates arguments with NUL characters. Example:
            ' "mono\0-O=all\0/opt/app/PridaVo.exe\0" splits into mono, -O=all,
            ' /opt/app/PridaVo.exe and an empty string.
            Dim args As String() = File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0))
            ' A process not started through mono keeps its own ProcessName.
            If Not Path.GetFileName(args(0)).StartsWith("mono") Then Return p.ProcessName
            ' Options starting with "-" are skipped, so the example yields "PridaVo"; with no
            ' other argument, FirstOrDefault gives Nothing and the process matches no name.
            Return Path.GetFileNameWithoutExtension(args.Skip(1).FirstOrDefault(Function(a) Not a.StartsWith("-")))
        Catch ex As Exception
            ' The process ended meanwhile.
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Does nothing when there is no Station or no radio object for that number; otherwise it asks
    ''' that radio's entry window to kill the radio through its Invoke method.
    ''' </summary>
    Sub HandleKillRadio(RadioNr As Integer)
        If Station Is Nothing Then Exit Sub
        If IsNotObject(Station.RadioFor(RadioNr)) Then Exit Sub

        Dim er As EntryWindow
        er = Station.EntryWindowFor(RadioNr)
        er.KillTheRadioInvoke()

    End Sub

    ''' <summary>
    ''' Sends the text to the entry window of radio RadioNR (default 1) through ShowStatusInvoke;
    ''' MakeClick_Unused is never read. It exits quietly while Station or the window is missing, so
    ''' callers need not check first.
    ''' </summary>
    Sub ShowStatus(aStr As String, Optional warning As Boolean = False, Optional MakeClick_Unused As Boolean = False, Optional RadioNR As Integer = 1, Optional ShowInUserText As Boolean = False)
        If Station Is Nothing Then Exit Sub
        If IsNotObject(Station.EntryWindowFor(RadioNR)) Then Exit Sub
        Station.EntryWindowFor(RadioNR).ShowStatusInvoke(aStr, warning, ShowInUserText)
    End Sub

    ''' <summary>
    ''' Calls ShowInStatusBar directly instead of the Invoke variant and does not test Station for
    ''' Nothing, so Station must already exist.
    ''' </summary>
    Public Sub UIShowStatus(aStr As String, Optional warning As Boolean = False, Optional MakeClick_Unused As Boolean = False, Optional RadioNR As Integer = 1)
        If IsNotObject(Station.EntryWindowFor(RadioNR)) Then Exit Sub
        Station.EntryWindowFor(RadioNR).ShowInStatusBar(aStr, warning, False)
    End Sub

    ''' <summary>
    ''' Shows RollingRTB; any exception goes to HandleError.
    ''' </summary>
    Sub Pause()
        Dim sw As Stopwatch
        Try
            sw = Stopwatch.StartNew
            RollingRTB.Show()

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counts through sCount + eCount = 20,000,000 steps and reports the elapsed microseconds. ex
    ''' starts at 1 and grows while it is &lt;= count, so the message shows 20,000,001.
    ''' </summary>
    Sub TimeFrag()
        Dim ex As Integer = 0
        Dim sCount As Integer = 10000000
        Dim eCount As Integer = 10000000
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim count As Integer = sCount + eCount

        ex = 1
        Do While ex <= count
            ex += 1
        Loop

        MsgBox("Time = " & ElapsedMicroSeconds(sw) & " microseconds for " & ex & " executions.")
    End Sub

    ''' <summary>
    ''' Returns True only after the whole file has committed. Exit Function paths return the Boolean
    ''' default, False.
    ''' </summary>
    Public Function ImportLookup(FileName As String, Optional LookupType As String = "", Optional IsRequireSubType As Boolean = False, Optional Delete As Boolean = True,
                       Optional IsSetUpper As Boolean = True, Optional ReportMissingFile As Boolean = True) As Boolean
        Dim aStr, BinName, Name, Value As String
        Dim subType As String = ""

        Try
            ' ReportMissingFile = False lets callers probe for optional files without a message
            ' box.
            If Not IsFilePathValid(FileName) Then
                If ReportMissingFile Then MsgBox("Missing file in program directory: " & FileName & "  ")
                Return False
            End If
            ' FileShare.ReadWrite lets the file be read while another process holds it open for
            ' writing.
            Using stream As New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using sr As New StreamReader(stream)
                    Dim success As Boolean = False
                    ' Seeding aStr with "'" forces at least one read. Lines are skipped until one
                    ' whose trimmed text starts with an uppercase "T"; if the stream ends first,
                    ' the last line read is taken as the header.
                    aStr = "'"
                    Do Until Left(Trim(aStr), 1) = "T"
                        aStr = sr.ReadLine
                        If sr.Peek = -1 Then
                            Exit Do
                        End If
                    Loop
                    ' A header without SUBTYPE= ends the import here, before any transaction is
                    ' opened.
                    If IsRequireSubType And InStr(UCase(aStr), "SUBTYPE=") = 0 Then
                        MsgBox("First line of file must identify the type of file.  E.g. Type=QSOPARTY, SubType=CA  The name can be up to 9 characters.",
                        vbCritical, "File error")
                        Exit Function
                    End If

                    aStr = ReplaceAll(aStr, vbTab, " ")
                    BinName = GetLookupType(aStr)

                    ' A header type other than the requested LookupType stops the import before
                    ' anything is deleted or written.
                    If Len(LookupType) > 0 And UCase(BinName) <> UCase(LookupType) Then
                        Exit Function
                    End If
                    If InStr(UCase(aStr), "SUBTYPE=") > 0 Then subType = GetSubType(aStr)
                    ' The header section's DeleteSection and DeleteByType run after
                    ' BeginTransaction, so a later rollback undoes them.
                    AdminDb.BeginTransaction()
                    If Delete Then
                        DeleteSection(BinName, subType)
                    End If

                    ' For files whose name contains STATESAND, every row of the type is dropped
                    ' whatever its subtype, beyond what DeleteSection removes.
                    If InStr(UCase(FileName), "STATESAND") > 0 Then AdminDb.LookupTable.DeleteByType(BinName)

                    Do While sr.Peek <> -1
                        aStr = sr.ReadLine 'Get an entire line from the file
                        aStr = ReplaceAll(aStr, vbTab, " ")
                        If IsSetUpper Then aStr = UCase(aStr)
                        If Left(aStr, 1) <> "'" And Len(Trim(aStr)) <> 0 Then 'ignore lines starting with '
                            ' "TYPE=" also matches inside "SUBTYPE=", so a line with either one
                            ' starts a new section, and subType resets to empty when that line has
                            ' none.
                            If InStr(UCase(aStr), "TYPE=") > 0 Then  'We have a type change.  We must be in the right type
                                BinName = GetLookupType(aStr)
                                ' A mid-file type mismatch commits the rows already inserted and
                                ' then returns False.
                                If Len(LookupType) > 0 And UCase(BinName) <> UCase(LookupType) Then
                                    MsgBox("Invalid Type: " & BinName & " found in file. Aborting", vbCritical, "Error importing " & FileName)
                                    AdminDb.CommitTransaction()
                                    Exit Function
                                End If
                                If InStr(UCase(aStr), "SUBTYPE=") > 0 Then subType = GetSubType(aStr) Else subType = ""
                                If Delete Then
                                    DeleteSection(BinName, subType)
                                End If

                                If InStr(UCase(FileName), "STATESAND") > 0 Then AdminDb.LookupTable.DeleteByType(BinName)

                                ShowStatus("Loading " & BinName & " - " & subType)
                            Else
                                Name = FirstToken(aStr, " ")
                                Value = ""

                                ' How the value is parsed depends on the section. For KeyMapsName
                                ' it is everything after Name plus one separator, keeping inner
                                ' spaces: with Name "ALT-F1" (6 characters), "ALT-F1 CQ TEST"
                                ' gives "CQ TEST". FAVORITES stores BaseCall of the name with an
                                ' empty value.
                                Select Case BinName
                                    Case KeyMapsName
                                        If Name.Length < aStr.Length Then
                                            Value = aStr.Substring(Name.Length + 1)
                                        End If
                                    Case "FAVORITES"
                                        Value = ""
                                        Name = AlleRel.Net.BaseCall(Name)
                                    Case Else
                                        Value = LastToken(aStr, " ")
                                End Select
                                ' Lines whose name comes out empty are skipped.
                                If Len(Name) > 0 Then
                                    AdminDb.LookupTable.InsertInto(BinName, Name, Value, subType)
                                End If
                            End If
                        End If
                    Loop
                    AdminDb.CommitTransaction()
                    success = True
                    ShowStatus("Import Complete")
                    Return True
                End Using 'sr
            End Using 'Stream


        Catch ex As Exception
            ' Any read, parse or insert failure is reported, and the rollback undoes the deletes
            ' and inserts made inside the transaction.
            HandleError(ex)
            AdminDb.RollbackTransaction()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Works like ImportLookup but reads a named string resource. Its first line is always the
    ''' header, with no search for a "T" line and no comment skipping there, and every value is the
    ''' last token, with no KeyMaps or FAVORITES handling.
    ''' </summary>
    Public Function ImportLookupFromResources(ResourcesName As String, Optional LookupType As String = "", Optional IsRequireSubType As Boolean = False, Optional Delete As Boolean = True,
                       Optional IsSetUpper As Boolean = True) As Boolean
        Dim aStr As String
        Dim BinName As String = ""
        Dim subType As String = ""
        Dim Name As String
        Dim Value As String
        Dim DataStartToggle As Boolean = False

        Try
            ' For a missing resource GetString returns Nothing, so Split throws and the Catch
            ' returns False.
            aStr = My.Resources.ResourceManager.GetString(ResourcesName)
            ' Splitting on vbCr alone leaves the vbLf of each CRLF at the start of the next line;
            ' the Trim on data lines removes it.
            Dim sr = aStr.Split(vbCr)
            For Each line As String In sr
                ' DataStartToggle becomes True after the first line, so that line alone is parsed
                ' as the header, whatever it contains.
                If Not DataStartToggle Then
                    If IsRequireSubType And InStr(UCase(line), "SUBTYPE=") = 0 Then
                        MsgBox("First line of file must identify the type of file.  E.g. Type=QSOPARTY, SubType=CA  The name can be up to 9 characters.",
                        vbCritical, "File error")
                        Exit Function
                    End If

                    line = ReplaceAll(line, vbTab, " ")
                    BinName = GetLookupType(line)

                    If Len(LookupType) > 0 And UCase(BinName) <> UCase(LookupType) Then
                        Exit Function
                    End If
                    If InStr(UCase(line), "SUBTYPE=") > 0 Then subType = GetSubType(line)
                    AdminDb.BeginTransaction()
                    If Delete Then
                        DeleteSection(BinName, subType)
                    End If


                    If InStr(UCase(ResourcesName), "STATESAND") > 0 Then AdminDb.LookupTable.DeleteByType(BinName)
                    DataStartToggle = True
                Else
                    line = ReplaceAll(line, vbTab, " ").Trim()
                    If IsSetUpper Then line = UCase(line)
                    If Left(line, 1) <> "'" And Len(Trim(line)) <> 0 Then 'ignore lines starting with '
                        If InStr(UCase(line), "TYPE=") > 0 Then  'We have a type change.  We must be in the right type
                            BinName = GetLookupType(line)
                            If Len(LookupType) > 0 And UCase(BinName) <> UCase(LookupType) Then
                                MsgBox("Invalid Type: " & BinName & " found in file. Aborting", vbCritical, "Error importing " & ResourcesName)
                                AdminDb.CommitTransaction()
                                Exit Function
                            End If
                            If InStr(UCase(line), "SUBTYPE=") > 0 Then subType = GetSubType(line) Else subType = ""

                            If Delete Then
                                DeleteSection(BinName, subType)
                            End If

                            If InStr(UCase(ResourcesName), "STATESAND") > 0 Then AdminDb.LookupTable.DeleteByType(BinName)
                            ShowStatus("Loading " & BinName & " - " & subType)
                        Else
                            Name = FirstToken(line, " ")
                            Value = LastToken(line, " ")
                            If Len(Name) > 0 Then
                                AdminDb.LookupTable.InsertInto(BinName, Name, Value, subType)
                            End If
                        End If
                    End If

                End If
            Next
            AdminDb.CommitTransaction()
            ImportLookupFromResources = True
            ShowStatus("Import Complete")
            Return True

        Catch ex As Exception
            HandleError(ex)
            AdminDb.RollbackTransaction()
            Return False
        End Try

    End Function

    '----------------------------------------------------------------------------------------------------------
    Function IsFilePathValid(path) As Boolean

        ' Any path containing the pair "\/" is rejected before its existence is checked.
        If InStr(path, "\/") > 0 Then
            Return False
        End If
        Return File.Exists(path)

    End Function
#End Region

#Region "Misc Support"
    ''' <summary>
    ''' Takes the text after the first "TYPE=" (ignoring case), trims and uppercases it, and keeps
    ''' at most 9 characters before taking the first token. Because "TYPE=" also occurs in
    ''' "SUBTYPE=", the header "SubType=CA Type=X" yields "CA".
    ''' </summary>
    Function GetLookupType(ByVal aStr) As String
        Dim i As Integer = InStr(UCase(aStr), "TYPE=")
        Dim tmpStr As String = Mid(aStr, i + 5)
        tmpStr = Trim(tmpStr)
        tmpStr = Left(UCase(tmpStr), 9)
        Return (FirstToken(tmpStr, " "))
    End Function

    ''' <summary>
    ''' Same parse after "SUBTYPE=", eight characters long: "Type=QSOPARTY SubType=CA" gives "CA".
    ''' </summary>
    Function GetSubType(ByVal aStr) As String
        Dim i As Integer = InStr(UCase(aStr), "SUBTYPE=")
        Dim tmpStr As String = Mid(aStr, i + 8)
        tmpStr = Trim(tmpStr)
        tmpStr = Left(UCase(tmpStr), 9)
        Return (FirstToken(tmpStr, " "))
    End Function

    ''' <summary>
    ''' CW and the listed digital modes get the three-part "599" report, and every other mode, such
    ''' as SSB, gets "59". The match is case-sensitive, so "cw" gives "59".
    ''' </summary>
    Public Function RSTForMode(aString As String) As String
        Select Case aString
            Case "CW", "CW-R", "RTTY", "PSK31", "PSK63", "PSK125", "PSK250", "QPSK31", "QPSK63", "QPSK125", "QPSK250", "FSK", "GMSK", "DOMINO", "HELL", "FMHELL",
                     "HELL80", "MT63", "THOR", "THRB", "THRBX", "OLIVIA",
                     "MFSK8", "MFSK16", "FT8", "FT4", "FT2"
                RSTForMode = "599"
            Case Else
                RSTForMode = "59"
        End Select
    End Function

#End Region


End Module
End Namespace
