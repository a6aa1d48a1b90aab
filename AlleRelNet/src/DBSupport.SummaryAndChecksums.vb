' Builds a printable score summary sheet for the current contest and station, and runs the log
' queries used to keep networked stations in step. SetOfQs is the shared source of contacts: it
' selects one computer's contacts inside a time window. ComputeCheckSum turns those rows into one
' CRC32 value, and SendQs sends each row to another computer through MultiOpMgr. DeleteQsFor
' removes non-original rows from a matching window and then clears the multiplier and dupe caches.
' Readers opened with DXLogDb.ExecuteQuery are closed with CloseSQLiteDataReader in Finally
' blocks, except the one SetOfQs returns, which its caller must close.
Option Explicit On
Option Strict Off

Imports AlleRel.Net.SharedCode
Imports System.Data.SQLite
Imports NorveNix

Namespace AlleRel.Net
Partial Module DBSupport

    ''' <summary>
    ''' Stops early when the score recordset has no rows or the file dialog is cancelled. Otherwise
    ''' it writes, in order, a centred title, the category and station lines, the ScoreClass
    ''' description, an optional bonus block, blank Rig and Antennas lines, the wrapped soapbox and
    ''' a signed declaration. File holds the legacy file number, and zero means no file is open.
    ''' </summary>
    Public Sub PrintScoreSummary()

        ' Prints out a quick score summary for the current station.
        ' This is stored in a file called ScoreSummary.txt
        ' It also prints out a bunch of things for a contest entry or 2 sheet.
        Dim File As Integer = 0
        Try


            Dim Count As Integer = 1
            Dim FileName As String
            Dim message As String

            ' If no q's have been made, do nothing.
            Using dr As SQLiteDataReader = DBSupport.ScoreRecordset(False)
                ' The Using block closes this check's reader before the file dialog opens.
                If dr.HasRows = False Then
                    MsgBox("Nothing to export", MsgBoxStyle.Exclamation, "Score Summary Export")
                    Exit Sub
                End If
            End Using

            FileName = ChooseFilteredFile("Summary Files (*.txt)|*.txt|All Files(*.*)|*.*", Station.MyCallAsFileName & "ScoreSummary.txt", False, FilePathMgr.FolderPathUserAdifCabrilloFiles, "Score Summary Export", False, True, False)
            ' A cancelled dialog returns an empty name, so nothing is written.
            If Len(FileName) = 0 Then Exit Sub

            ' Once File is nonzero, the Catch block knows there is a handle to close.
            File = FreeFile()

            FileOpen(File, FileName, OpenMode.Output, OpenAccess.Default, OpenShare.Shared)

            message = Station.CurrentContest.Name
            ' For QSO parties the subtype is put in front of the name, giving "subtype name", and
            ' that combined text is also what CabrilloVersionFor receives below.
            If Station.CurrentContestInstance.ContestName = "QSOPARTY" Then
                message = Station.CurrentContestInstance.SubType & " " & message
            End If
            Dim count1 As Integer = Len(message)
            ' Centres the title by right-aligning it. For a 3-character message the title is 17
            ' characters and the width is CInt(25 + 23/2) = CInt(36.5), which is 36 under VB's
            ' round-to-even. That leaves 19 leading spaces.
            PrintLine(File, AsNumCol(message & " Summary Sheet", CInt(25 + (20 + count1) / 2)))
            PrintLine(File, "")

            PrintLine(File, "       Start Date : " & Format(Station.CurrentContestInstance.StartDate, "yyyy-MM-dd"))
            PrintLine(File, "")
            PrintLine(File, "    CallSign Used : " & Station.MyCall)
            PrintLine(File, "      Operator(s) : " & Station.CurrentContestInstance.Operators)
            PrintLine(File, "")
            PrintLine(File, "Operator Category : " & Station.CurrentContestInstance.OperatorCategory)
            PrintLine(File, "             Band : " & Station.CurrentContestInstance.BandCategory)
            PrintLine(File, "            Power : " & Station.CurrentContestInstance.PowerCategory)
            PrintLine(File, "             Mode : " & Station.CurrentContestInstance.ModeCategory)
            ' The overlay line is printed only when a real overlay category is set.
            If Station.CurrentContestInstance.OverlayCategory <> "N/A" Then
                PrintLine(File, "Overlay Category : " & Station.CurrentContestInstance.OverlayCategory)
            End If
            ' Station, assisted, transmitter and time categories appear only when the Cabrillo
            ' version for this contest is not "2.0".
            If CabrilloVersionFor(message, Station.CurrentContestInstance.SubType) <> "2.0" Then
                PrintLine(File, "          Station : " & Station.CurrentContestInstance.StationCategory)
                PrintLine(File, "         Assisted : " & Station.CurrentContestInstance.AssistedCategory)
                PrintLine(File, "      Transmitter : " & Station.CurrentContestInstance.TransmitterCategory)
                If Station.CurrentContestInstance.TimeCategory <> "N/A" Then
                    PrintLine(File, "             Time : " & Station.CurrentContestInstance.TimeCategory)
                End If
            End If

            PrintLine(File, "    Sent Exchange : " & Station.CurrentContestInstance.SentExchange)
            PrintLine(File, "       Gridsquare : " & Station.GridSquare)
            PrintLine(File, "")
            PrintLine(File, "             Name : " & Station.Name)
            PrintLine(File, "          Address : " & Station.Street1)
            ' A second street line is printed only when present, indented 19 spaces so it lines up
            ' under the value column.
            If Len(Station.Street2) <> 0 Then
                PrintLine(File, "                   " & Station.Street2)
            End If
            PrintLine(File, "   City/State/Zip : " & Station.City & "  " & Station.State & "  " & Station.Zip)
            PrintLine(File, "          Country : " & Station.Country)
            PrintLine(File, "")
            PrintLine(File, "     ARRL Section : " & Station.ARRLSection)
            PrintLine(File, "        Club/Team : " & Station.Club)
            PrintLine(File, "            Email : " & CommonWithPost.GetCYRETECSetting("emailAddress", ""))
            PrintLine(File, "         Software : CYRETEC Logger+ " & SharedLib.AppVersion())

            PrintLine(File, "")
            ' Replaces the shared Score object with a fresh one built from a new score recordset,
            ' so later users of Score see this instance.
            Score = New ScoreClass
            Score.init(ScoreRecordset(False))
            PrintLine(File, Score.PrintDescription)
            ' The bonus block appears only for QSO parties that have a bonus callsign or positive
            ' bonus points. The callsign and QSO lines additionally need a callsign.
            If Station.CurrentContestInstance.ContestName = "QSOPARTY" And (Len(BonusStationCallsign) > 0 Or BonusStationPoints > 0) Then
                PrintLine(File, "")
                PrintLine(File, "")
                PrintLine(File, "      Bonus Station Summary")
                If Len(BonusStationCallsign) > 0 Then
                    PrintLine(File, "        Callsign(s) : " & BonusStationCallsign)
                    PrintLine(File, "               QSOs : " & BonusStationQsos)
                End If
                PrintLine(File, "             Bonus Points : " & BonusStationPoints)
                PrintLine(File, "")
                PrintLine(File, "")
            End If



            ' Rig and antenna details are left blank to be filled in by hand.
            PrintLine(File, "              Rig : ")
            PrintLine(File, "")
            PrintLine(File, "         Antennas : ")
            PrintLine(File, "")

            PrintLine(File, "          Soapbox : ")
            ' Wraps the soapbox into 60-character lines, each indented two spaces. A 130-character
            ' soapbox prints characters 1-60, 61-120 and 121-130, after which Count is 181 and the
            ' loop exits. An empty soapbox makes Mid return "", so nothing is printed.
            Do While Len(Mid(Station.CurrentContestInstance.Soapbox, Count, 60)) > 0
                PrintLine(File, "  " & Mid(Station.CurrentContestInstance.Soapbox, Count, 60))
                Count = Count + 60
                If Count > Len(Station.CurrentContestInstance.Soapbox) Then Exit Do
            Loop

            PrintLine(File, "")
            PrintLine(File, "")
            PrintLine(File, "  I have observed all competition rules as well as all regulations")
            PrintLine(File, "  established for amateur radio in my country. My report is")
            PrintLine(File, "  correct and true to the best of my knowledge. I agree to be")
            PrintLine(File, "  bound by the decisions of the Contest Committee.")
            PrintLine(File, "")
            PrintLine(File, "")
            PrintLine(File, "")
            ' The signing date uses local time, not GMT.
            PrintLine(File, "  Date : " & Format(Now, "yyyy-MM-dd") & "        Signature : ")
            PrintLine(File, "")

            FileClose(File)
            ' Resetting File to zero stops the Catch block from closing the handle a second time
            ' if a later step fails.
            File = 0
            MsgBox(FileName & " created.", MsgBoxStyle.Information, "Print Score Summary")
            ShowSpecialInstructions()

        Catch ex As Exception
            If File <> 0 Then FileClose(File)
            HandleError(ex, "", "", "")
        End Try

    End Sub


    ''' <summary>
    ''' Pads on the left with width spaces and keeps the rightmost width characters. For example,
    ''' "42" with width 5 gives "   42", while longer text loses characters from its left end.
    ''' Nothing yields "".
    ''' </summary>
    Private Function AsNumCol(ByVal str As Object, Optional ByVal width As Integer = 10) As String

        AsNumCol = ""
        If IsNothing(str) = False Then
            Return Right(Space(width) & str, width)
        End If

    End Function

    ''' <summary>
    ''' Reads from the Target schema's ContestInstance table when asked, otherwise from the main
    ''' one. An aggregate without GROUP BY always yields one row, so an empty table still takes the
    ''' Read branch, with a NULL passed through NullsOk and Val.
    ''' </summary>
    Public Function MaxContestId(Optional TargetContestInstance As Boolean = False) As Integer

        ' Get the maximum ContestId from the ContestInstance table.
        Dim dr As SQLiteDataReader = Nothing
        Try
            If TargetContestInstance = True Then
                dr = DXLogDb.ExecuteQuery("select max(ContestID) as MaxID from Target.ContestInstance")
            Else
                dr = DXLogDb.ExecuteQuery("select max(ContestID) as MaxID from ContestInstance")
            End If
            If dr.Read = True Then
                Return CInt(Val(NullsOk(dr.Item("MaxID"))))
            Else
                Return 0
            End If
        Finally
            CloseSQLiteDataReader(dr)
        End Try

    End Function

    ''' <summary>
    ''' Reports existence by whether the query returns a first row. The ID is embedded in the SQL as
    ''' a quoted literal.
    ''' </summary>
    Public Function IsContestIdExist(ByVal TargetContestId As Integer, ByVal UseTarget As Boolean) As Boolean

        ' Checks if a ContestInstance record exists for a given ContestId
        Dim dr As SQLiteDataReader = Nothing
        Dim SqlText As String
        Try
            If UseTarget = True Then
                SqlText = "Select * from Target.ContestInstance where ContestID = '" & TargetContestId & "'"
            Else
                SqlText = "Select * from ContestInstance where ContestID = '" & TargetContestId & "'"
            End If

            dr = DXLogDb.ExecuteQuery(SqlText)
            If dr.Read <> True Then
                Return False
            End If
            Return True
        Finally
            CloseSQLiteDataReader(dr)
        End Try
    End Function

    ''' <summary>
    ''' Ensures the deleted-contacts contest definition exists, then a ContestInstance row with
    ''' ContestNR -1. AddChangeContest runs on every call, but the instance row is inserted only
    ''' when none with ContestNR -1 exists, so repeated calls do not add duplicates.
    ''' </summary>
    Public Sub AddDeletedContest()

        Dim dr As SQLiteDataReader = Nothing
        Dim lastID As Integer

        AddChangeContest("DELETEDQS", "Deleted Qs", "DELETEDQ", "MIXED", 1, "N/A", "N/A", "N/A", 1, 1, "2.0")

        Dim SqlText As String = "select * from contestinstance where contestnr = -1"
        Try
            ' The new row takes the next ContestID after the current maximum; if the maximum is 7,
            ' it gets 8.
            lastID = MaxContestId(False) + 1
            dr = DXLogDb.ExecuteQuery(SqlText)
            If dr.HasRows = False Then
                SqlText = "insert into ContestInstance (ContestID, ContestName, StartDate, OperatorCategory, BandCategory, PowerCategory, ModeCategory, " & _
                          " OverlayCategory, SentExchange, Operators, ContestNR, Soapbox) "

                ' Fixed placeholder values fill the required columns. ContestNR -1 is what the
                ' rest of this module uses to recognise deleted contacts.
                SqlText = SqlText & " values (" & lastID & ",'DELETEDQS', '1900-01-01', 'SINGLE-OP', 'ALL', 'HIGH', 'MIXED', 'N/A', '001', ' ', -1, ' ')"
                DXLogDb.ExecuteNonQuery(SqlText)

            End If
        Finally
            CloseSQLiteDataReader(dr)
        End Try
    End Sub


    ''' <summary>
    ''' Builds one canonical text from every row SetOfQs returns, in ts then call order, and returns
    ''' its CRC32. Columns are appended with no separator, and NULLs add nothing, so NULL and empty
    ''' text produce the same checksum.
    ''' </summary>
    Function ComputeCheckSum(ByVal ts As Date, ByVal aComputerName As String, ByVal NumMinutes As Integer, ByVal ntwk As Boolean) As Long

        ' Computes CheckSum for database
        Dim sb As New Text.StringBuilder
        Dim i As Integer
        Dim qRecord As Contact
        Dim fieldNum As Integer
        Try
            Using sr As SQLiteDataReader = SetOfQs(ts, aComputerName, NumMinutes, ntwk)
                With sr
                    ' The return value is overwritten by the CRC32 at the end, even after an
                    ' error.
                    ComputeCheckSum = 0
                    qRecord = New Contact
                    fieldNum = 0
                    Do Until .Read = False
                        ' The timestamp goes through uTS instead of default date formatting, so
                        ' each computer builds identical text for the same time.
                        sb.Append(uTS(CDate(.Item(0))))
                        ' Indexes 1 to 42 cover every column after TS in the SetOfQs select list.
                        For i = 1 To (46 - 4) ' adjusted for newly added fields in FromRow that aren't stored in DB but are
                            Select Case .GetName(i).ToUpperInvariant
                                ' These computed or local-only columns are skipped so they cannot
                                ' change the checksum.
                                Case "COUNTRYPREFIX",
                                 "POINTS",
                                 "ISMULTIPLIER1",
                                 "ISMULTIPLIER2",
                                 "ISMULTIPLIER3",
                                 "WPXPREFIX",
                                 "CONTINENT",
                                 "ISORIGINAL"
                                    Continue For
                            End Select
                            ' On the first pass ContestNR is found by name and its index is stored
                            ' in fieldNum. fieldNum is not reset per row, so later columns and
                            ' rows match it by index. Either way ContestNR adds "-1" only for
                            ' deleted contacts and nothing for any other contest number.
                            If fieldNum = 0 Then
                                If UCase(.GetName(i)) = "CONTESTNR" Then
                                    If .Item(i) = -1 Then
                                        sb.Append("-1")
                                    End If
                                    fieldNum = i
                                Else
                                    If TypeName(.Item(i)) <> "DBNull" Then
                                        sb.Append(CStr(.Item(i)))
                                    Else
                                        If .GetName(i) = "IsMultiplier3" Then
                                            sb.Append("0")
                                        End If

                                    End If

                                End If
                            Else
                                If fieldNum = i Then
                                    If .Item(i) = -1 Then
                                        sb.Append("-1")
                                    End If
                                Else
                                    If TypeName(.Item(i)) <> "DBNull" Then
                                        sb.Append(CStr(.Item(i)))
                                    Else
                                        If .GetName(i) = "IsMultiplier3" Then
                                            sb.Append("0")
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Loop
                End With
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        ' On an error, the checksum covers whatever text was gathered before the failure.
        ComputeCheckSum = CRC32(sb.ToString)
    End Function
    ''' <summary>
    ''' Adds the trimmed text in 4-character chunks, each packed low byte first from character
    ''' codes, onto the seed c. The four appended spaces fill a short last chunk. For "AB" with c =
    ''' 0, the single chunk is 65 + 256*66 + 65536*32 + 16777216*32 = 538985025, and since ll starts
    ''' at 0 no 2^31 is subtracted, so that is the result.
    ''' </summary>
    Function hashit(ByVal X, ByVal c) As Long

        ' the last 4 bytes are added, starting with byte number 1
        ' V. 2.4 replace loop test "i <= size - 4" by "i <= size". This reflects the fact that
        ' MID pads the string with blank, so hashit is equal for strings which differ
        ' only by the number of blank strings

        Dim s As String
        Dim i As Integer, size As Integer
        Dim ll As Long, LL1 As Long

        s = Trim(X)
        size = Len(s)
        s = s & "    "

        ll = c

        For i = 1 To size Step 4

            LL1 = Asc(Mid(s, i, 1)) + 256.0 * Asc(Mid(s, i + 1, 1)) + _
                  65536.0 * Asc(Mid(s, i + 2, 1)) + 16777216.0 * Asc(Mid(s, i + 3, 1))

            ' The operations here wipe out the most significant bit, thus preventing an
            ' overflow error
            If ll > 0 Then ll = ll - 2147483648.0
            ll = ll + LL1

        Next i

        hashit = ll

    End Function

    ''' <summary>
    ''' The query always selects the local computer's contacts in the window, while aComputerName
    ''' only names the receiver. One Contact object is refilled by FromRow for each row before it is
    ''' sent.
    ''' </summary>
    Public Sub SendQs(ByVal ts As Date, ByVal aComputerName As String, ByVal NumMinutes As Integer, ByVal ntwk As Boolean)


        ' Replaces Qs from checksum failure ts to now
        Dim qRecord As Contact
        Dim sr As SQLiteDataReader = Nothing
        Try
            sr = SetOfQs(ts, MultiOpMgr.MyStation.ComputerName, NumMinutes, ntwk) ' Get all the Qs we have from this station from the checksum failure to now
            qRecord = New Contact

            With sr
                Do Until .Read = False
                    qRecord.FromRow(sr, True)
                    MultiOpMgr.SendReSyncQSO(qRecord, aComputerName, #1/1/1900#)
                Loop
            End With
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(sr)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the newest TS logged by that computer in the current contest instance. The aggregate
    ''' always gives one row, with NULL when there are no matches, and in that case the fallback
    ''' stays: GMT now minus 3 days for this computer, or minus 1 day for others. Single quotes in
    ''' the name are doubled for the SQL literal.
    ''' </summary>
    Public Function LastQSOTimeForStation(ByVal aComputerName As String, Optional ByVal ntwk As Boolean = False) As Date

        Dim fmDate As Date
        If MultiOpMgr.MyStation.ComputerName = aComputerName Then
            fmDate = DateAdd(DateInterval.Day, -3, GMTNow)
        Else
            fmDate = DateAdd(DateInterval.Day, -1, GMTNow)
        End If
        Dim dr As SQLiteDataReader = Nothing
        Dim SqlText As String = "select max(TS) as MAXTS from dxlog where " & _
            Station.CurrentContestInstance.SQLWhereString() & " and NetBiosName = '" & Replace(aComputerName, "'", "''") & "'"
        Try
            dr = DXLogDb.ExecuteQuery(SqlText)
            If dr.HasRows Then
                dr.Read()
                Dim ts As Object = dr.Item("MAXTS")
                If IsDBNull(ts) = False Then
                    fmDate = CDate(ts)
                End If
            End If
        Finally
            CloseSQLiteDataReader(dr)
        End Try
        Return fmDate
    End Function

    ''' <summary>
    ''' The window is half-open. With ts at 12:00 and NumMinutes 10, rows from 12:00 up to but not
    ''' including 12:10 are returned. ContestName is the current contest's name as a literal, not a
    ''' stored column, and the caller owns and must close the returned reader.
    ''' </summary>
    Public Function SetOfQs(ByVal ts As Date, ByVal aComputerName As String, ByVal NumMinutes As Integer, ByVal ntwk As Boolean) As SQLiteDataReader

        ' Get all the Qs we have from this station from the checksum failure to now
        Dim SqlText As String = "select TS, Call, Freq, QSXFreq, Mode, '" & Replace(Station.CurrentContest.Name, "'", "''") & "' as ContestName" & _
                ", SNT, RCV, CountryPrefix, StationPrefix, QTH, Name, Comment, NR, Sect, Prec, CK, Zn, SentNR, Points" &
             ", IsMultiplier1, IsMultiplier2, Power, Band, WPXPrefix, Exchange1, RadioNR, Operator, GridSquare" &
             ", contestnr, IsMultiplier3, MiscText, ContactType, Run1Run2, Continent, RoverLocation, RadioInterfaced" &
             ", NetworkedCompNr, IsOriginal, NetBiosName, IsRunQSO, ID, CLAIMEDQSO"
        SqlText = SqlText & " from dxlog where (ts >= '" & uTS(ts) & "' and ts < '" & uTS(DateAdd("n", NumMinutes, ts)) & "') and"
        SqlText = SqlText & " (" & Station.CurrentContestInstance.SQLWhereString & ")"
        SqlText = SqlText & " and NetBiosName = '" & Replace(aComputerName, "'", "''") & "' order by ts, call"
        SetOfQs = DXLogDb.ExecuteQuery(SqlText)
    End Function

    ''' <summary>
    ''' Finds the earliest TS by ascending order with limit 1. It returns the fixed fallback date
    ''' when the log is empty or the query fails.
    ''' </summary>
    Friend Function FirstContactTS() As Date

        Dim dr As SQLiteDataReader = Nothing

        Try
            dr = DXLogDb.ExecuteQuery(String.Format("Select TS from DXLog where {0} Order by TS limit 1", Station.CurrentContestInstance.SQLWhereString))
            If dr.Read() Then
                Return CDate(dr.Item("TS"))
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(dr)
        End Try
        Return #1/1/1900#
    End Function

    ''' <summary>
    ''' OptionVal 0 to 2 ignore OptionStr. 3 appends OptionStr directly after the instance filter,
    ''' so it must begin with its own connector such as " and ...". 4 adds radio 1, and any other
    ''' value adds radio 2.
    ''' </summary>
    Friend Function LastContactTS(Optional ByVal OptionVal As Byte = 0, Optional ByVal OptionStr As String = "") As Date

        Dim dr As SQLiteDataReader = Nothing
        Try
            Select Case OptionVal
                Case 0, 1, 2
                    dr = DXLogDb.ExecuteQuery(String.Format("Select TS from DXLog where {0} Order by TS Desc limit 1", Station.CurrentContestInstance.SQLWhereString))
                Case 3
                    dr = DXLogDb.ExecuteQuery(String.Format("Select TS from DXLog where {0}" & OptionStr & " Order by TS Desc limit 1", Station.CurrentContestInstance.SQLWhereString))
                Case 4
                    dr = DXLogDb.ExecuteQuery(String.Format("Select TS from DXLog where {0}" & OptionStr & " and RadioNr = 1 Order by TS Desc limit 1", Station.CurrentContestInstance.SQLWhereString))
                Case Else
                    dr = DXLogDb.ExecuteQuery(String.Format("Select TS from DXLog where {0}" & OptionStr & " and RadioNr = 2 Order by TS Desc limit 1", Station.CurrentContestInstance.SQLWhereString))

            End Select
            If dr.Read() Then
                Return CDate(dr.Item("TS"))
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(dr)
        End Try
        Return #1/1/1900#

    End Function

    ''' <summary>
    ''' Uses the same half-open window and computer filter as SetOfQs. Rows are matched by the
    ''' contest filter or ContestNr -1, and only rows with IsOriginal=0 are removed. The deletion is
    ''' first written to the backup log. The multiplier and dupe caches are cleared afterwards
    ''' because they may still count the removed rows.
    ''' </summary>
    Public Sub DeleteQsFor(ByVal ts As Date, ByVal aComputerName As String, ByVal NumMinutes As Integer, ByVal ntwk As Boolean)

        ' Replaces Qs from checksum given Qs
        Try
            Dim SqlText As String
            SqlText = "Delete from dxlog where  "
            SqlText = SqlText & " ts >= '" & uTS(ts) & "' and ts < '" & uTS(DateAdd("n", NumMinutes, ts)) & "' and ("
            SqlText = SqlText & Station.CurrentContest.SQLWhereString() & " Or ContestNr = -1)"

            SqlText = SqlText & " and NetBiosName = '" & Replace(aComputerName, "'", "''") & "'"
            SqlText = SqlText & " and IsOriginal=0"

            BackupLog(String.Format("# {0}: Deleting Qs for Station {1} from {2} to {3}", GMTNow, aComputerName, uTS(ts), uTS(DateAdd("n", NumMinutes, ts))))
            DXLogDb.ExecuteNonQuery(SqlText)
            ClearAllMultiplierAndDupeCaches()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub


End Module
End Namespace
