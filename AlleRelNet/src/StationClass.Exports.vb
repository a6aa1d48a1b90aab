' Writes logged contacts from a SQLite reader to three text exports (EDI in REG1TEST layout, ADIF,
' and a plain listing) and also holds the station's event-raising wrappers, home-country checks,
' grid and bearing helpers, and per-radio current-contact accessors. Each export follows the same
' path: it warns and stops when the reader has no rows, asks for a target file (an empty name
' means cancel), and opens it under a VB file number from FreeFile. It then fills one reused
' Contact from each row and writes one line per contact. In Finally it closes the file and the
' reader and restores the cursor. The EDI export writes a REG1TEST header block each time the band
' differs from the previous row, so rows ordered by band give one header per band.
Imports System.Data.SQLite
Imports NorveNix

Namespace AlleRel.Net
Partial Friend Class StationClass
    ''' <summary>
    ''' Returns True only after every row is written and the completion box is shown. It returns
    ''' False when the reader is empty, when the save dialog is cancelled, or on any exception,
    ''' which is swallowed without a message. Finally still closes the file and the reader on those
    ''' early returns.
    ''' </summary>
    Public Function ExportREG1TESTToFile(ByVal rdr As SQLiteDataReader) As Boolean

        Dim Callinfo As Contact
        ' Starts at 0, so the first row with a nonzero band always triggers a header block.
        Dim LastBand As Single = 0
        Dim sFile As String = ""
        Dim idx As Long
        ' Legacy VB file number from FreeFile, used by FileOpen, PrintLine and FileClose.
        Dim FileNum As Short
        Dim startInfo As New ProcessStartInfo

        Try
            ExportREG1TESTToFile = False
            If Not rdr.HasRows Then
                MsgBox("Nothing to export", MsgBoxStyle.Exclamation, "EDI Export")
                Return False
            End If

            IsResetRadios = True

            ' The suggested file name is the callsign with punctuation stripped (see
            ' MyCallAsFileName) plus ".edi".
            sFile = ChooseFile_SaveDialog("EDI Files (*.edi)|*.edi|All Files(*.*)|*.*", FilePathMgr.FolderPathUserAdifCabrilloFiles, Station.MyCallAsFileName() & ".edi", "EDI Export", True)
            If Len(sFile) = 0 Then Return False

            LastBand = 0
            Using PerformanceTraceHelper.LogStart("ExportREG1TESTToFileCore")
                Cursor.Current = Cursors.WaitCursor

                idx = 0
                Callinfo = New Contact
                ' Copies the current score into the contest instance as the claimed score before
                ' any header is built.
                AlleRelCommon.Station.CurrentContestInstance.ClaimedScore = Score.Score
                FileNum = CShort(FreeFile())
                ' OpenMode.Output creates the file or truncates an existing one.
                FileOpen(FileNum, sFile, OpenMode.Output, OpenAccess.Default, OpenShare.Shared)

                ' List by band - no calc needed
                IsResetRadios = True
                Do While rdr.Read()
                    ' FromRow overwrites the same Contact object on every row instead of
                    ' allocating a new one.
                    Callinfo.FromRow(rdr, True)
                    idx = idx + 1
                    ' Example: rows with bands 144, 144, 420 write a header before the first 144
                    ' row and another before the 420 row.
                    If LastBand <> Callinfo.Band Then
                        LastBand = Callinfo.Band
                        ' The header string ends with its "[QSORecords;n]" line without a trailing
                        ' CRLF, so PrintLine supplies the line break before the first QSO line.
                        PrintLine(FileNum, REG1TESTString(Callinfo.Band))

                    End If

                    ' Integer division makes this true only on every 100th contact: (200 \ 100)
                    ' * 100 = 200, but (201 \ 100) * 100 = 200. This keeps status updates to one per
                    ' hundred rows.
                    If (idx \ 100) * 100 = idx Then
                        ShowStatus("Exporting contact #" & CStr(idx), False, False, 1, False)
                    End If
                    PrintLine(FileNum, Callinfo.REG1TESTString())
                Loop
            End Using
            ' idx counts every row read, because this export skips nothing.
            ShowStatus("Exported " & idx & " contacts to " & sFile, False, False, 1, False)

            ' Notepad is opened on the exported file, with the user folder as its working
            ' directory, once the box is dismissed with OK.
            If CStr(MsgBox("Export complete." & vbCrLf _
                                             & vbCrLf & "Be sure to check your EDI output file (" & sFile & ") before sending." & vbCrLf _
                                             & "The most frequent problem is that the Station information and Contest Selection information was not set properly." & vbCrLf _
                , MsgBoxStyle.Information, "Entry Window - Export EDI File")) = MsgBoxResult.Ok Then
                startInfo.WorkingDirectory = FilePathMgr.FolderPathUser & "\"
                startInfo.FileName = "notepad.exe"
                startInfo.Arguments = sFile
                Process.Start(startInfo)
            End If

            Return True
        Catch ex As Exception
            ' Any failure, including a failed FileOpen, ends here silently with False.
            Return False
        Finally
            Callinfo = Nothing
            FileClose(FileNum)
            CloseSQLiteDataReader(rdr)
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Builds the complete REG1TEST header for one band as a single CRLF-separated string. The
    ''' per-band counts, points, grids, DXCC and best-DX values come from the *ForBand helpers. On
    ''' an exception it calls HandleError and returns whatever text was built up to that point.
    ''' </summary>
    Function REG1TESTString(ByVal Band As Single) As String

        Dim sBand As String
        Dim sBandnum As String
        Dim txt As String = ""

        Try
            txt = "[REG1TEST;1]" & vbCrLf
            txt += "TName=" & CurrentContest.DisplayName & vbCrLf
            ' For VHFNAC both halves of TDate are the start date; for other contests the second
            ' half is the start date plus one day.
            If CurrentContest.Name = "VHFNAC" Then
                txt += "TDate=" & Format(CurrentContestInstance.StartDate, "yyyyMMdd") + ";" & Format(CurrentContestInstance.StartDate, "yyyyMMdd") & vbCrLf
            Else
                txt += "TDate=" & Format(CurrentContestInstance.StartDate, "yyyyMMdd") + ";" & Format(DateAdd(DateInterval.Day, 1, CurrentContestInstance.StartDate), "yyyyMMdd") & vbCrLf
            End If
            txt += "PCall=" & MyCall & vbCrLf
            txt += "PWWLo=" & UCase(GridSquare) & vbCrLf
            txt += "PExch=" & CurrentContestInstance.SentExchange & vbCrLf
            txt += "PAdr1=" & Street1 & vbCrLf
            txt += "PAdr2=" & Street2 & vbCrLf
            txt += "PSect=" & CurrentContestInstance.OperatorCategory & vbCrLf

            ' Band is matched exactly as a stored value. Band 420 is labelled "432 MHz", and the
            ' GHz labels use a decimal comma. sBandnum is the point multiplier used later in
            ' CToSc. Under VHFNAC, bands 2300 through 120000 get multipliers 3 to 10, and every
            ' other case gets 1.
            Select Case Band
                Case 50
                    sBand = "50 MHz"
                    sBandnum = CStr(1)
                Case 70
                    sBand = "70 MHz"
                    sBandnum = CStr(1)
                Case 144
                    sBand = "144 MHz"
                    sBandnum = CStr(1)
                Case 420
                    sBand = "432 MHz"
                    sBandnum = CStr(1)
                Case 1240
                    sBand = "1,3 GHz"
                    sBandnum = CStr(1)
                Case 2300
                    sBand = "2,3 GHz"
                    If CurrentContest.Name = "VHFNAC" Then
                        sBandnum = CStr(3)
                    Else
                        sBandnum = CStr(1)
                    End If
                Case 3300
                    sBand = "3,4 GHz"
                    If CurrentContest.Name = "VHFNAC" Then
                        sBandnum = CStr(4)
                    Else
                        sBandnum = CStr(1)
                    End If
                Case 5650
                    sBand = "5,7 GHz"
                    If CurrentContest.Name = "VHFNAC" Then
                        sBandnum = CStr(5)
                    Else
                        sBandnum = CStr(1)
                    End If
                Case 10000
                    sBand = "10 GHz"
                    If CurrentContest.Name = "VHFNAC" Then
                        sBandnum = CStr(6)
                    Else
                        sBandnum = CStr(1)
                    End If
                Case 24000
                    sBand = "24 GHz"
                    If CurrentContest.Name = "VHFNAC" Then
                        sBandnum = CStr(7)
                    Else
                        sBandnum = CStr(1)
                    End If
                Case 47000
                    sBand = "47 GHz"
                    If CurrentContest.Name = "VHFNAC" Then
                        sBandnum = CStr(8)
                    Else
                        sBandnum = CStr(1)
                    End If
                Case 76000
                    sBand = "76 GHz"
                    If CurrentContest.Name = "VHFNAC" Then
                        sBandnum = CStr(9)
                    Else
                        sBandnum = CStr(1)
                    End If
                Case 120000
                    sBand = "120 GHz"
                    If CurrentContest.Name = "VHFNAC" Then
                        sBandnum = CStr(10)
                    Else
                        sBandnum = CStr(1)
                    End If
                Case 142000
                    sBand = "144 GHz"
                    sBandnum = CStr(1)
                Case 241000
                    sBand = "248 GHz"
                    sBandnum = CStr(1)
                Case 0
                    sBand = "Unknown"
                    sBandnum = CStr(1)
                ' An unlisted band is written as its raw number plus " MHz".
                Case Else
                    sBand = CStr(Band) + " MHz"
                    sBandnum = CStr(1)
            End Select

            txt += "PBand=" & sBand & vbCrLf
            txt += "PClub=" & Trim(Club) & vbCrLf
            txt += "RName=" & Name & vbCrLf
            txt += "RCall=" & MyCall & vbCrLf
            txt += "RAdr1=" & Street1 & vbCrLf
            txt += "RAdr2=" & Street2 & vbCrLf
            txt += "RPoCo=" & Zip & vbCrLf
            txt += "RCity=" & City & vbCrLf
            txt += "RCoun=" & Station.Country & vbCrLf
            txt += "RPhon=" & vbCrLf
            txt += "RHBBS=" & CommonWithPost.GetCYRETECSetting("emailAddress", "") & vbCrLf
            ' Operators are written to MOpe1 only when the category's first nine characters are
            ' not "SINGLE-OP"; otherwise both operator lines are left blank.
            If Left(CurrentContestInstance.OperatorCategory, 9) <> "SINGLE-OP" Then
                txt += "MOpe1=" & CurrentContestInstance.Operators & vbCrLf
                txt += "MOpe2=" & vbCrLf
            Else
                txt += "MOpe1=" & vbCrLf
                txt += "MOpe2=" & vbCrLf
            End If
            txt += "STXEq=" & STXEq & vbCrLf
            txt += "SPowe=" & SPowe & vbCrLf
            txt += "SRXEq=" & STXEq & vbCrLf
            txt += "SAnte=" & SAnte & vbCrLf
            txt += "SAntH=" & SantH1 & ";" & SantH2 & vbCrLf

            ' CQSOs uses the count without duplicates, while the QSORecords line at the end uses
            ' the count including them.
            txt += "CQSOs=" & NumberOfContactsForBand(Band) & ";1" & vbCrLf
            txt += "CQSOP=" & NumberOfPointsForBand(Band) & vbCrLf

            Dim grids As Integer
            ' The grid bonus is 500 per grid for VHFNAC and 0 otherwise, so CWWLB is always 0
            ' outside VHFNAC.
            If CurrentContest.Name = "VHFNAC" Then
                grids = 500
            Else
                grids = 0
            End If
            txt += "CWWLs=" & NumberOfGridsForBand(Band) & ";" & grids & ";1" & vbCrLf
            txt += "CWWLB=" & NumberOfGridsForBand(Band) * grids & vbCrLf
            txt += "CExcs=0;0;1" & vbCrLf
            txt += "CExcB=0" & vbCrLf
            txt += "CDXCs=" & NumberOfDXCCForBand(Band) & ";0;1" & vbCrLf
            txt += "CDXCB=0" & vbCrLf
            ' The total is band points times the band multiplier plus grids times the grid bonus,
            ' with the string multiplier converted implicitly. Example: VHFNAC on 10000 with 20
            ' points and 3 grids gives 20*6 + 3*500 = 1620. Outside VHFNAC the total equals the
            ' band points.
            txt += "CToSc=" & NumberOfPointsForBand(Band) * sBandnum + NumberOfGridsForBand(Band) * grids & vbCrLf

            ' Added the Old DX record to end of file.
            Using rdrdx = BestDXForBand(Band)
                If IsNotObject(rdrdx) Then
                    txt += "CODXC=;;" & vbCrLf
                Else
                    txt += "CODXC=" & rdrdx("Call") & ";" & rdrdx("GridSquare") & ";" & rdrdx("Points") & vbCrLf
                End If

            End Using
            txt += "[Remarks]" & vbCrLf
            txt += Station.CurrentContestInstance.Soapbox & vbCrLf

            ' This must be the last line of the header, because the caller's QSO lines follow it
            ' directly.
            txt += "[QSORecords;" & NumberOfContactsForBandIncDupes(Band) & "]"

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return txt
    End Function

    ''' <summary>
    ''' Writes an ADIF header and then one line per contact, skipping rows flagged IsQTC. Unlike the
    ''' EDI export, it reports errors through HandleError and an error box, and it returns nothing.
    ''' </summary>
    Public Sub ExportADIFToFile(ByVal rdr As SQLiteDataReader, Optional ByVal ContestString As String = "")

        Dim sFile As String = ""
        Dim Callinfo As Contact
        Dim idx As Long
        Dim FileNum As Integer

        IsResetRadios = True

        Try

            If Not rdr.HasRows Then
                MsgBox("Nothing to export", MsgBoxStyle.Exclamation, "ADIF Export")
                Exit Sub
            End If

            idx = 0
            Callinfo = New Contact

            sFile = ChooseFilteredFile("ADIF Files (*.adi)|*.ADI|All Files(*.*)|*.*", Station.MyCallAsFileName() & ".adi", False, FilePathMgr.FolderPathUserAdifCabrilloFiles, "ADIF Export", False, True, False)
            If Len(sFile) = 0 Then Exit Sub

            Using PerformanceTraceHelper.LogStart("ExportADIFToFileCore")
                Cursor.Current = Cursors.WaitCursor

                FileNum = FreeFile()
                FileOpen(FileNum, sFile, OpenMode.Output, OpenAccess.Default, OpenShare.Shared)

                If Len(ContestString) = 0 Then
                    ' With no ContestString, the header text is the contest name, " - " and the
                    ' start date as yyyy-MM-dd.
                    Print(FileNum, ADIFString(CurrentContestInstance.ContestName & " - " & Format(CurrentContestInstance.StartDate, "yyyy-MM-dd")))
                Else
                    ' Print, unlike PrintLine, appends no line break after the header text.
                    Print(FileNum, ADIFString(ContestString))
                End If


                Do While rdr.Read()
                    Callinfo.FromRow(rdr, True)
                    ' QTC rows are neither written nor counted, so idx and the status updates
                    ' reflect only contacts actually written.
                    If Not Callinfo.IsQTC Then
                        idx = idx + 1
                        If (idx \ 100) * 100 = idx Then
                            ShowStatus("Exporting contact #" & CStr(idx), False, False, 1, False)
                        End If
                        PrintLine(FileNum, Callinfo.ADIFString)
                    End If
                Loop
            End Using

            ShowStatus("Exported " & idx & " contacts to " & sFile, False, False, 1, False)
        Catch ex As Exception
            HandleError(ex, "", "", "")
            ' The same "Error opening" text is shown for any exception in the export, not only for
            ' a failed open.
            MsgBox("Error opening " & sFile & " -- Export aborted", MsgBoxStyle.Critical, "Open Error")
        Finally
            Callinfo = Nothing
            FileClose(FileNum)
            CloseSQLiteDataReader(rdr)
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Writes a plain column listing with a header row and opens it in Notepad after a successful
    ''' export. On any exception it shows only an error box and does not call HandleError.
    ''' </summary>
    Public Sub ExportToFile(ByVal rdr As SQLiteDataReader)

        Dim sFile As String = ""
        Dim idx As Long
        Dim FileNum As Integer
        Dim Callinfo As Contact
        IsResetRadios = True
        Dim startInfo As New ProcessStartInfo

        Try
            IsResetRadios = True
            If Not rdr.HasRows Then
                MsgBox("Nothing to export", MsgBoxStyle.Exclamation, "Generic Export")
                Exit Sub
            End If

            sFile = ChooseFilteredFile("Text Files (*.txt)|*.txt|All Files(*.*)|*.*", Station.MyCallAsFileName() & ".txt", False, FilePathMgr.FolderPathUserAdifCabrilloFiles, "Generic Export", False, True, False)
            If Len(sFile) = 0 Then Exit Sub

            Using PerformanceTraceHelper.LogStart("ExportToFileCore")
                Cursor.Current = Cursors.WaitCursor

                idx = 0
                Callinfo = New Contact

                FileNum = FreeFile()
                FileOpen(FileNum, sFile, OpenMode.Output, OpenAccess.Default, OpenShare.Shared)
                ' The header and each row must take the same IsMultiUser branch so the Operator
                ' column lines up: the header adds "  Operator" and each row adds four spaces plus
                ' the operator.
                If IsMultiUser Then
                    PrintLine(FileNum, Callinfo.GenericPrintStringHeader & "  Operator")
                Else
                    PrintLine(FileNum, Callinfo.GenericPrintStringHeader)
                End If
                IsResetRadios = True
                Do While rdr.Read()
                    Callinfo.FromRow(rdr, True)
                    idx = idx + 1
                    If (idx \ 100) * 100 = idx Then
                        ShowStatus("Exporting contact #" & CStr(idx), False, False, 1, False)
                    End If
                    If IsMultiUser Then
                        PrintLine(FileNum, Callinfo.GenericPrintString & "    " & Callinfo.Op)
                    Else
                        PrintLine(FileNum, Callinfo.GenericPrintString)
                    End If

                Loop
            End Using
            ShowStatus("Exported " & idx & " contacts to " & sFile, False, False, 1, False)
            ' Clearing the reference here happens only on success; the Finally block does not
            ' touch Callinfo.
            Callinfo = Nothing

            startInfo.WorkingDirectory = FilePathMgr.FolderPathUser & "\"
            startInfo.FileName = "notepad.exe"
            startInfo.Arguments = sFile
            Process.Start(startInfo)
        Catch ex As Exception
            MsgBox("Error opening " & sFile & " -- Export aborted", MsgBoxStyle.Critical, "Open Error")
        Finally
            FileClose(FileNum)
            CloseSQLiteDataReader(rdr)
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Public Sub RaiseContactDeleted(ByRef CallSign As String, ByRef Freq As Double, ByRef Mode As String)
        RaiseEvent ContactDeleted(CallSign, Freq, Mode)
    End Sub

    Public Sub RaiseContactChanged(ByVal c As Contact)

        RaiseEvent ContactChanged(c)

    End Sub

    Public Event SpotDeleted As SpotDeletedEventHandler

    Public Sub RaiseSpotDeleted(ByVal spots As IEnumerable(Of PacketSpot))
        RaiseEvent SpotDeleted(spots)
    End Sub

    Public Sub RaiseLanguageChanged()

        RaiseEvent LanguageChanged()

    End Sub

    Public Sub RaiseForceSkedsRefresh()
        RaiseEvent ForceSkedsRefresh()
    End Sub

    Public Sub RaiseStartMorseRunner()
        RaiseEvent StartMorseRunner()
    End Sub

    Public Sub RaiseStopMorseRunner()
        RaiseEvent StopMorseRunner()
    End Sub

    Public Sub RaiseLogTableRefreshed()
        RaiseEvent LogTableRefreshed()
    End Sub

    ''' <summary>
    ''' In multi-user mode the multi-op manager, if present, is told first. Then the active radio is
    ''' keyed or unkeyed, and its state is broadcast. Unkeying clears the message shown in that
    ''' radio's entry window.
    ''' </summary>
    Public Sub SetXmit(ByVal aBool As Boolean, Optional ByVal FKeyCaption As String = "")
        If IsMultiUser Then
            If Not MultiOpMgr Is Nothing Then
                MultiOpMgr.SetXmit(aBool, FKeyCaption)
            End If
        End If
        ActiveRadio.SetXmit(aBool)

        If aBool = False Then
            Station.EntryWindowFor(ActiveRadio.RadioNr).dispmsg = ""
        End If
        ActiveRadio.BroadcastInfoIfEnabled(True)

        ' Without SO2R, a second radio that exists is put into receive exactly when the active
        ' radio is not transmitting.
        If Not IsSO2R AndAlso Not IsNotObject(SecondRadio) Then
            SecondRadio.isRX = Not aBool
        End If
    End Sub

    Public Sub RaiseStationSpotted(ByVal p As PacketSpot)

        ' A single spot is wrapped in a one-element array so StationSpotted handlers always
        ' receive a collection.
        RaiseEvent StationSpotted(New PacketSpot() {p})

    End Sub

    Public Sub RaiseStationSpotted(ByVal spots As IEnumerable(Of PacketSpot))

        RaiseEvent StationSpotted(spots)

    End Sub

    Public Sub RaiseMyStationSpotted(ByVal p As PacketSpotMyCQ)

        RaiseEvent MyStationSpotted(p)

    End Sub

    Public Sub RaiseToolTipStyleChanged()
        RaiseEvent ToolTipStyleChanged()
    End Sub

    Public Sub RaiseSpotsRefreshed()
        RaiseEvent SpotsRefreshed()
    End Sub

    Public Sub RaiseStationInstanceChanged()

        RaiseEvent StationInstanceChanged()

    End Sub

    Public Function IsUS() As Boolean
        ' The US check is an exact match on country prefix "K".
        IsUS = MyCountry.CountryPrefix = "K"
    End Function

    Public Function IsPA() As Boolean
        IsPA = MyCountry.CountryPrefix = "PA"
    End Function

    Public Function IsVE() As Boolean
        IsVE = MyCountry.CountryPrefix = "VE"
    End Function

    Public Function IsUSVE() As Boolean
        ' Or evaluates both checks; each only reads MyCountry, so this has no side effect.
        IsUSVE = IsUS() Or IsVE()
    End Function

    Function IsCommonwealth() As Boolean
        Return IsCommonwealthCountry(MyCountry.CountryPrefix)
    End Function

    ''' <summary>
    ''' Unkeys both radios directly, with no multi-op notice or broadcast, unlike SetXmit.
    ''' </summary>
    Sub ClearPTT()
        leftRadio.SetXmit(False)
        rightRadio.SetXmit(False)
    End Sub

    Public Function MyCallArea() As String
        MyCallArea = WpxPrefixFromCall(MyCall)
    End Function

    Public Function MyState() As String
        ' The trimmed ARRL section is mapped to a state using the home country prefix; for VE it
        ' is then mapped again to a VE area.
        MyState = StateForSection(Trim(ARRLSection), MyCountry.CountryPrefix)
        If IsVE() Then MyState = VEAreaForSection(MyState)
    End Function

    Public Function MyStateContest() As Boolean
        ' True when the mapped state equals the contest subtype.
        MyStateContest = MyState() = CurrentContestInstance.SubType
    End Function

    Public Sub RaiseCallStacked(ByVal c As Contact)

        RaiseEvent CallStacked(c)

    End Sub

    ''' <summary>
    ''' Declared without As, so this and the two grid functions below return Object.
    ''' </summary>
    Public Function GridSquareFromLatLong()
        GridSquareFromLatLong = GridFromLatLong(Latitude, Longitude)
    End Function

    Public Function LatFromGridSquare()
        LatFromGridSquare = LatFromGrid(GridSquare)

    End Function

    Public Function LongFromGridSquare()
        LongFromGridSquare = LongFromGrid(GridSquare)
    End Function

    ''' <summary>
    ''' The parameter shadows the GridSquare property, so the target is the argument's grid while
    ''' the origin is the station's own Latitude and Longitude.
    ''' </summary>
    Public Function BearingTo(ByVal GridSquare As String) As Double
        BearingTo = Bearing(Latitude, Longitude, LatFromGrid(GridSquare), LongFromGrid(GridSquare))
    End Function

    Public Sub RaiseContactLogged(ByVal c As Contact)
        RaiseEvent ContactLogged(c)
    End Sub

    Friend Sub RaiseExactCallMatchFound(ByVal aCall As String)

        RaiseEvent ExactCallMatchFound(aCall)

    End Sub

    Friend Sub RaiseIsExactExchMatchFound(ByVal aCall As String, ByVal IsMatch As Boolean)

        RaiseEvent IsExactExchMatchFound(aCall, IsMatch)

    End Sub
    Public Event ResyncCompleted As ResyncCompletedEventHandler

    Public Sub RaiseResyncCompleted()

        RaiseEvent ResyncCompleted()

    End Sub

    ''' <summary>
    ''' Removes each listed punctuation character from the callsign, one character per pass through
    ''' RemoveChars, so "W1AW/P" becomes "W1AWP". It returns Object because it has no As clause; the
    ''' export dialogs append an extension to the result.
    ''' </summary>
    Public Function MyCallAsFileName()

        Dim c As String = "/\" & Chr(34) & "'!@#$%^&*()-_+=;:{[}]|,.?><"
        Dim idx As Integer
        Dim f As String = MyCall
        For idx = 1 To Len(c)
            f = RemoveChars(f, Mid(c, idx, 1))
        Next
        Return f

    End Function

    Public Event SpotRulesChanged As SpotRulesChangedEventHandler

    Friend Sub RaiseSpotRulesChanged()

        RaiseEvent SpotRulesChanged()

    End Sub

    ''' <summary>
    ''' Radio 1 selects the left contact; any other number, including 0, selects the right one.
    ''' </summary>
    Public Function CurrentContact(ByVal RadioNR As Integer) As Contact
        If RadioNR = 1 Then
            Return LeftContact
        Else
            Return RightContact
        End If
    End Function
    ''' <summary>
    ''' Uses the same rule as CurrentContact: 1 sets the left contact, and every other value sets
    ''' the right one.
    ''' </summary>
    Public Sub SetCurrentContact(ByVal RadioNR As Integer, value As Contact)
        If RadioNR = 1 Then
            LeftContact = value
        Else
            RightContact = value
        End If
    End Sub

End Class
End Namespace
