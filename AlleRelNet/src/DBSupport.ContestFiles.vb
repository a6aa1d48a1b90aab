' Stores and reads per-contest settings in two SQLite databases: the AdminDb lookup table (band
' options, call-history flags, blacklisted calls and spotters, imported section lists), the
' AdminDb FileNames table (which call-history, master, message and goals files a contest uses),
' and the DXLogDb Contest and ContestInstance tables. The FileNames setters share one pattern:
' escape the text, build a WHERE clause that filters on subtype only when one is given, select to
' see whether a row exists, then insert a full row or update one column. The matching getters run
' the same WHERE clause and fall back to a default name or an empty string. Each reader is closed
' in a Finally block, so a Return inside Try still releases it.
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Module DBSupport

    Public Sub UpgradeLookupTableFrom_YVResource(Optional ByVal Force As Boolean = False)
        ' The import runs when the "YV"/"YV1" lookup check returns an empty string or when Force
        ' is True; it is skipped only when the check finds a value and Force is False. VB's And
        ' does not short-circuit, so ValidateInLookup is called even when Force is True.
        If Not (Len(ValidateInLookup("YV", "YV1", "", False)) > 0 And Force = False) Then
            ImportLookupFromResources("_YV", "", False, True, True)
        End If
    End Sub

    Public Sub UpgradeUDCSections()
        If UserDefContest.CMultWindowType <> "OFF" Then
            ' Each type listed in the Case lines falls through with no action, so only types not
            ' named here are imported from a user file.
            Select Case UserDefContest.CMultWindowType
                Case "13P", "48S14P", "48SDC14P", "49S8P", "49S8PCA", "50SDC8P", "50S8P", "50S8PCA", "50S10P", "50S13P", "50S13PCY0", "50S14PVT"
                Case "50S13PLA"
                Case "50S14P", "50SDC14P", "50S14PNT", "50SDC10P", "71SEC13WB", "50SDC13P", "50SDC13PK" ' 71SEC13WB does not get upgraded.
                Case "50S13RAC"
                Case "50S13MO", "50SSSP", "50S9P", "50S11P"
                Case "", "50SNOLAB", "50S13P7QP"
                Case "50s7QInSt", "50S13PIN", "50SDEInSt", "50SINInSt", "50S14PNEW", "50SNEInSt", "50SDC13P2", "50S0P", "9P", "ARRL8VE", "ARRL160", "50SDC14PX"
                Case Else
                    ' Dir returns an empty string when the file is absent. For a type "XYZ", the
                    ' path checked is FolderPathUserSupportFiles & "\XYZ.sec", and the same string
                    ' is used both as the file to import and as the lookup type name.
                    If Len(Dir(FilePathMgr.FolderPathUserSupportFiles & "\" & UserDefContest.CMultWindowType & ".sec")) > 0 Then
                        ImportLookup(FilePathMgr.FolderPathUserSupportFiles & "\" & UserDefContest.CMultWindowType & ".sec", UserDefContest.CMultWindowType, False, True, True, True)
                    Else
                        ' A missing .sec file is reported to the user and the method returns
                        ' without importing anything.
                        MsgBox("File " & UserDefContest.CMultWindowType & ".sec for User Defined Contest name " & UserDefContest.CName & " was not found in " & FilePathMgr.FolderPathUserSupportFiles & " folder.")
                    End If
            End Select
        End If
    End Sub

    Public Function ReadMasterDTA(ByVal aString As String, ByVal IsReverse As Boolean, Optional ByVal readlimit As Integer = 12000) As String

        Dim rData As String = ""

1:
        Return rData

    End Function

    Public Sub CloseMasterDTA()

    End Sub

    Public Sub SetBandOption(ContestName As String, SubType As String, ParamName As String, Key As Integer)

        ' Deleting before inserting leaves at most one row per ParamName, SubType and ContestName
        ' from this method, so calling it again replaces the option instead of adding a duplicate.
        AdminDb.LookupTable.DeleteByTypeAndSubTypeAndAbbreviation(ParamName, SubType, ContestName)
        ' The integer is stored as text with CStr; GetBandOption turns it back into an integer
        ' with CInt.
        AdminDb.LookupTable.InsertInto(ParamName, ContestName, CStr(Key), SubType)

    End Sub

    ''' <summary>
    ''' Returns 0 when no row exists for the ParamName, SubType and ContestName. Otherwise it
    ''' returns the "Key" column of the first row, so a stored "3" comes back as 3.
    ''' </summary>
    Public Function GetBandOption(ContestName As String, SubType As String, ParamName As String) As Integer

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim rVal As Integer

1:
        Try
2:
            rVal = 0
3:
            SQLDataReader = AdminDb.LookupTable.SelectByTypeAndSubTypeAndAbbreviation(ParamName, SubType, ContestName, "", "Key")
4:
            ' The early Return still runs the Finally block, so the reader is closed on this path
            ' too.
            If SQLDataReader.HasRows = False Then
5:              Return rVal
            End If
6:          SQLDataReader.Read()
7:          rVal = CInt(SQLDataReader("Key"))
8:
        Finally
9:
            CloseSQLiteDataReader(SQLDataReader)
        End Try
10:
        Return rVal

    End Function

    ''' <summary>
    ''' True when the lookup table has a "CHCONTEST" row for the given subtype, with the contest
    ''' name passed as the key argument.
    ''' </summary>
    Friend Function IsCallHistUsedForThisContest(ByVal ContestNameStr As String, ByVal ContestSubTypeStr As String) As Boolean

        Dim SQLDataReader As SQLiteDataReader = Nothing

1:
        Try
2:
            SQLDataReader = AdminDb.LookupTable.SelectByTypeAndSubTypeAndKey("CHCONTEST", ContestSubTypeStr, ContestNameStr, "", "")
3:
            If SQLDataReader.HasRows Then Return True Else Return False
4:
        Catch ex As Exception
5:
            ' Any exception is reported through HandleError and turned into a False result instead
            ' of being rethrown.
            HandleError(ex, "", "", "")
6:
            Return False
7:
        Finally
8:
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Function

    ''' <summary>
    ''' True when any "CHCONTEST" row exists at all, whatever its contest or subtype.
    ''' </summary>
    Friend Function IsCallHistFoundInLookup() As Boolean
        Dim SQLDataReader As SQLiteDataReader = Nothing

1:
        Try
2:
            SQLDataReader = AdminDb.LookupTable.SelectByType("CHCONTEST", "Key", "")
3:
            If SQLDataReader.HasRows Then Return True Else Return False
4:
        Catch ex As Exception
5:
            HandleError(ex, "", "", "")
6:
            Return False
7:
        Finally
8:
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Function

    ''' <summary>
    ''' Upserts the CallHist column of the FileNames row for this contest and subtype. A new row
    ''' gets empty strings in every other file column.
    ''' </summary>
    Public Sub SetCallHistoryFile(ByVal ContestName As String, ByVal SubType As String, ByVal FileName As String)

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim SubTypeList As String
        Dim MasterDTA As String = ""
        Dim CWMessages As String = ""
        Dim SSBMessages As String = ""
        Dim DigiMessages As String = ""
        Dim Goals As String = ""

        ' Doubling apostrophes keeps the values inside the single-quoted SQL literals built below;
        ' this must happen before any concatenation.
        ContestName = EscapeSqlText(ContestName)
        SubType = EscapeSqlText(SubType)
        FileName = EscapeSqlText(FileName)

        ' SubTypeList carries the closing quote of the ContestName literal. For ContestName "CQWW"
        ' and SubType "CW" the clause ends "where ContestName = 'CQWW' and SubType = 'CW'". With a
        ' blank subtype it ends "where ContestName = 'CQWW'", which matches every subtype of that
        ' contest.
        If Len(Trim$(SubType)) > 0 Then
            SubTypeList = "' and SubType = '" & SubType & "'"
        Else
            SubTypeList = "'"
        End If
        SQLstring = "Select ContestName from FileNames where ContestName = '" & ContestName & SubTypeList

        Try
            SQLDataReader = AdminDb.ExecuteQuery(SQLstring)

            ' An existing row is detected only by HasRows; the reader is never read here. It
            ' exists only to choose between Insert and Update.
            If Not SQLDataReader.HasRows Then
                SQLstring = "Insert into FileNames (ContestName, SubType, MasterDTA, CallHist, CWMessages, SSBMessages, DigiMessages, Goals)"
                SQLstring = SQLstring & " values ('" & ContestName & "', '" & SubType & "', '" & MasterDTA & "', '" & FileName & "', '" & CWMessages & "', '" & SSBMessages & "', '" & DigiMessages & "', '" & Goals & "')"
            Else
                ' With a blank subtype this Update changes CallHist on every FileNames row for the
                ' contest. The update branch stores the trimmed file name.
                SQLstring = "Update FileNames set CallHist = '" & Trim$(FileName) & "' where ContestName  = '" & ContestName & SubTypeList
            End If

            AdminDb.ExecuteNonQuery(SQLstring)

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Sub

    ''' <summary>
    ''' Returns "" when no FileNames row matches. With a blank subtype and several matching rows,
    ''' the value comes from whichever row the reader returns first.
    ''' </summary>
    Public Function CallHistFor(ByVal ContestName As String, ByVal SubType As String) As String

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim SubTypeList As String

        ContestName = EscapeSqlText(ContestName)
        SubType = EscapeSqlText(SubType)

        If Len(Trim$(SubType)) > 0 Then
            SubTypeList = "' and SubType = '" & SubType & "'"
        Else
            SubTypeList = "'"
        End If
        SQLstring = "Select CallHist from FileNames where ContestName = '" & ContestName & SubTypeList

        Try
            SQLDataReader = AdminDb.ExecuteQuery(SQLstring)

            If Not SQLDataReader.HasRows Then
                Return ""
            End If

            SQLDataReader.Read()
            Return NullsOk(SQLDataReader("CallHist"))

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Function

    ''' <summary>
    ''' Index selects the message file column: 0 is SSB, 1 is CW, 2 is Digi. A blank FileName is
    ''' replaced by that mode's "Default Messages.mc" name before storing.
    ''' </summary>
    Public Sub SetFunctionKeyFile(ByVal ContestName As String, ByVal FileName As String, ByVal Index As Integer, ByVal SubType As String)

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim SubTypeList As String
        Dim MasterDTA As String = ""
        Dim CallHist As String = ""
        Dim CWMessages As String = ""
        Dim SSBMessages As String = ""
        Dim DigiMessages As String = ""
        Dim Goals As String = ""

        ContestName = EscapeSqlText(ContestName)
        SubType = EscapeSqlText(SubType)
        FileName = EscapeSqlText(FileName)

        If Len(Trim$(SubType)) > 0 Then
            SubTypeList = "' and SubType = '" & SubType & "'"
        Else
            SubTypeList = "'"
        End If

        Select Case Index
            Case 0  'SSB
                ' Only the variable for the chosen mode is filled in, so a newly inserted row
                ' holds this one message file and empty strings in the other columns.
                If Len(Trim$(FileName)) = 0 Then
                    SSBMessages = "SSB Default Messages.mc"
                Else
                    SSBMessages = Trim$(FileName)
                End If

            Case 1  ' CW
                If Len(Trim$(FileName)) = 0 Then
                    CWMessages = "CW Default Messages.mc"
                Else
                    CWMessages = Trim$(FileName)
                End If

            Case 2  ' Digi
                If Len(Trim$(FileName)) = 0 Then
                    DigiMessages = "Digi Default Messages.mc"
                Else
                    DigiMessages = Trim$(FileName)
                End If
        End Select

        SQLstring = "Select ContestName from FileNames where ContestName = '" & ContestName & SubTypeList

        Try
            SQLDataReader = AdminDb.ExecuteQuery(SQLstring)

            If Not SQLDataReader.HasRows Then
                SQLstring = "Insert into FileNames (ContestName, SubType, MasterDTA, CallHist, CWMessages, SSBMessages, DigiMessages, Goals)"
                SQLstring = SQLstring & " values ('" & ContestName & "', '" & SubType & "', '" & MasterDTA & "', '" & CallHist & "', '" & CWMessages & "', '" & SSBMessages & "', '" & DigiMessages & "', '" & Goals & "')"
            Else
                ' An existing row has only the chosen mode's column updated, which leaves the
                ' other two message files as they were.
                Select Case Index
                    Case 0  'SSB
                        SQLstring = "Update FileNames set SSBMessages = '" & SSBMessages & "' where ContestName  = '" & ContestName & SubTypeList
                    Case 1  ' CW
                        SQLstring = "Update FileNames set CWMessages = '" & CWMessages & "' where ContestName  = '" & ContestName & SubTypeList
                    Case 2  ' Digi
                        SQLstring = "Update FileNames set DigiMessages = '" & DigiMessages & "' where ContestName  = '" & ContestName & SubTypeList
                End Select
            End If

            AdminDb.ExecuteNonQuery(SQLstring)

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Sub

    ''' <summary>
    ''' Maps Index 0, 1 and 2 to the SSBMessages, CWMessages and DigiMessages columns and to the
    ''' matching default file names. The column name is placed straight into the SELECT text, so
    ''' Mode also names the field read back.
    ''' </summary>
    Public Function FunctionKeyFileFor(ByVal ContestName As String, ByVal Index As Integer, ByVal SubType As String) As String

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String = ""
        Dim SubTypeList As String
        Dim Mode As String = ""
        Dim DefaultFileName As String = ""

        ContestName = EscapeSqlText(ContestName)
        SubType = EscapeSqlText(SubType)

        If Len(Trim$(SubType)) > 0 Then
            SubTypeList = "' and SubType = '" & SubType & "'"
        Else
            SubTypeList = "'"
        End If

        Select Case Index
            Case 0  'SSB
                Mode = "SSBMessages"
                DefaultFileName = "SSB Default Messages.mc"
            Case 1  ' CW
                Mode = "CWMessages"
                DefaultFileName = "CW Default Messages.mc"
            Case 2  ' Digi
                Mode = "DigiMessages"
                DefaultFileName = "Digi Default Messages.mc"
        End Select

        SQLstring = "Select " & Mode & " from FileNames where ContestName = '" & ContestName & SubTypeList

        Try
            SQLDataReader = AdminDb.ExecuteQuery(SQLstring)

            Dim rVal As String
            If Not SQLDataReader.HasRows Then
                rVal = ""
            Else
                SQLDataReader.Read()
                rVal = NullsOk(SQLDataReader(Mode))
            End If

            ' A missing row and a stored blank value are handled the same way: both return the
            ' default file for the mode, for example "CW Default Messages.mc" for Index 1.
            If Len(Trim$(rVal)) = 0 Then
                rVal = DefaultFileName
            End If

            Return rVal

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Function

    ''' <summary>
    ''' Upserts the MasterDTA column in the same way SetCallHistoryFile handles CallHist. A new row
    ''' stores FileName untrimmed, while an update stores it trimmed.
    ''' </summary>
    Public Sub SetMasterDTAFile(ByVal ContestName As String, ByVal SubType As String, ByVal FileName As String)

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim SubTypeList As String
        Dim CallHist As String = ""
        Dim CWMessages As String = ""
        Dim SSBMessages As String = ""
        Dim DigiMessages As String = ""
        Dim Goals As String = ""

        ContestName = EscapeSqlText(ContestName)
        SubType = EscapeSqlText(SubType)
        FileName = EscapeSqlText(FileName)

        If Len(Trim$(SubType)) > 0 Then
            SubTypeList = "' and SubType = '" & SubType & "'"
        Else
            SubTypeList = "'"
        End If
        SQLstring = "Select ContestName from FileNames where ContestName = '" & ContestName & SubTypeList

        Try
            SQLDataReader = AdminDb.ExecuteQuery(SQLstring)

            If Not SQLDataReader.HasRows Then
                SQLstring = "Insert into FileNames (ContestName, SubType, MasterDTA, CallHist, CWMessages, SSBMessages, DigiMessages, Goals)"
                SQLstring = SQLstring & " values ('" & ContestName & "', '" & SubType & "', '" & FileName & "', '" & CallHist & "', '" & CWMessages & "', '" & SSBMessages & "', '" & DigiMessages & "', '" & Goals & "')"
            Else
                SQLstring = "Update FileNames set MasterDTA = '" & Trim$(FileName) & "' where ContestName  = '" & ContestName & SubTypeList
            End If

            AdminDb.ExecuteNonQuery(SQLstring)

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Sub

    ''' <summary>
    ''' Falls back to FilePathMgr.Master_Scp.FileName when no row matches or the stored MasterDTA is
    ''' empty.
    ''' </summary>
    Public Function MasterDTAFor(ByVal ContestName As String, ByVal SubType As String) As String

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim SubTypeList As String

        ContestName = EscapeSqlText(ContestName)
        SubType = EscapeSqlText(SubType)

        If Len(Trim$(SubType)) > 0 Then
            SubTypeList = "' and SubType = '" & SubType & "'"
        Else
            SubTypeList = "'"
        End If
        SQLstring = "Select MasterDTA from FileNames where ContestName = '" & ContestName & SubTypeList

        Try
            SQLDataReader = AdminDb.ExecuteQuery(SQLstring)
            Dim rVal As String
            If Not SQLDataReader.HasRows Then
                rVal = FilePathMgr.Master_Scp.FileName
            Else
                SQLDataReader.Read()
                rVal = NullsOk(SQLDataReader("MasterDTA"))
            End If

            ' This test is true exactly when rVal has length 0. A value of only spaces is returned
            ' as stored.
            If CDbl(Trim$(CStr(Len(rVal)))) = 0 Then
                rVal = FilePathMgr.Master_Scp.FileName
            End If

            Return rVal

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Function

    ''' <summary>
    ''' Upserts the Goals column. In the insert below, the empty Goals variable fills the MasterDTA
    ''' position and FileName fills the Goals column, so a new row has only its Goals file set.
    ''' </summary>
    Public Sub SetGoalsFile(ByVal ContestName As String, ByVal SubType As String, ByVal FileName As String)

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim SubTypeList As String
        Dim CallHist As String = ""
        Dim CWMessages As String = ""
        Dim SSBMessages As String = ""
        Dim DigiMessages As String = ""
        Dim Goals As String = ""

        ContestName = EscapeSqlText(ContestName)
        SubType = EscapeSqlText(SubType)
        FileName = EscapeSqlText(FileName)

        If Len(Trim$(SubType)) > 0 Then
            SubTypeList = "' and SubType = '" & SubType & "'"
        Else
            SubTypeList = "'"
        End If
        SQLstring = "Select ContestName from FileNames where ContestName = '" & ContestName & SubTypeList

        Try
            SQLDataReader = AdminDb.ExecuteQuery(SQLstring)

            If Not SQLDataReader.HasRows Then
                SQLstring = "Insert into FileNames (ContestName, SubType, MasterDTA, CallHist, CWMessages, SSBMessages, DigiMessages, Goals)"
                SQLstring = SQLstring & " values ('" & ContestName & "', '" & SubType & "', '" & Goals & "', '" & CallHist & "', '" & CWMessages & "', '" & SSBMessages & "', '" & DigiMessages & "', '" & FileName & "')"
            Else
                SQLstring = "Update FileNames set Goals = '" & Trim$(FileName) & "' where ContestName  = '" & ContestName & SubTypeList
            End If

            AdminDb.ExecuteNonQuery(SQLstring)

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the stored Goals value trimmed, or "" when no row matches; unlike the message and
    ''' master getters, it has no default file name.
    ''' </summary>
    Public Function GoalsFor(ByVal ContestName As String, ByVal SubType As String) As String

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim SubTypeList As String

        ContestName = EscapeSqlText(ContestName)
        SubType = EscapeSqlText(SubType)

        If Len(Trim$(SubType)) > 0 Then
            SubTypeList = "' and SubType = '" & SubType & "'"
        Else
            SubTypeList = "'"
        End If
        SQLstring = "Select Goals from FileNames where ContestName = '" & ContestName & SubTypeList

        Try
            SQLDataReader = AdminDb.ExecuteQuery(SQLstring)

            Dim rVal As String
            If Not SQLDataReader.HasRows Then
                rVal = ""
            Else
                SQLDataReader.Read()
                rVal = NullsOk(SQLDataReader("Goals"))
            End If

            rVal = Trim$(rVal)
            Return rVal

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Function
    ''' <summary>
    ''' Returns the category fields, SentExchange and Operators of the most recent matching
    ''' ContestInstance row as strings, in SELECT order (11 entries), or Nothing when no row
    ''' matches.
    ''' </summary>
    Public Function GetRowFromContestInstance(ByVal ContestName As String, ByVal SubTypeStr As String) As String()

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim rtnArray As String()
        Dim aContestInstance As New ContestInstance

        ' Subtypes are kept only for "QSOPARTY". Any other contest is looked up with SubType = '',
        ' so rows stored with a non-empty subtype for those contests are not found.
        If ContestName <> "QSOPARTY" Then SubTypeStr = ""
        ContestName = EscapeSqlText(ContestName)
        SubTypeStr = EscapeSqlText(SubTypeStr)
        ' The literal spans two source lines, so the SQL contains a line break and indentation,
        ' which SQLite treats as whitespace.
        SQLstring = "Select OperatorCategory, BandCategory, PowerCategory, ModeCategory,  OverlayCategory, StationCategory, AssistedCategory,
                    TransmitterCategory,TimeCategory,SentExchange, Operators from ContestInstance where ContestName = '" & ContestName & "' and SubType = '" & SubTypeStr & "' order by ContestID Desc"

        Try
            SQLDataReader = DXLogDb.ExecuteQuery(SQLstring)

            ' Ordering by ContestID descending means the single row read is the one with the
            ' highest ContestID.
            If SQLDataReader.Read() = False Then Return Nothing
            rtnArray = New String(SQLDataReader.FieldCount - 1) {}
            For i = 0 To SQLDataReader.FieldCount - 1
                ' ToString turns a NULL column into an empty string, so each array slot holds a
                ' string.
                rtnArray(i) = SQLDataReader(i).ToString
            Next

            Return rtnArray

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Function

    ''' <summary>
    ''' ContestNR = -99999 selects by contest name and start date; any other value selects by
    ''' ContestNr alone and ignores ContestName and ContestDate. Only the first matching row is
    ''' loaded through FromRow.
    ''' </summary>
    Public Function ContestInstance(ByVal ContestName As String, ByVal ContestDate As String, ByVal ContestNR As Long) As ContestInstance

        Dim SQLDataReader As SQLiteDataReader = Nothing
        Dim SQLstring As String
        Dim aContestInstance As New ContestInstance

        ContestName = EscapeSqlText(ContestName)

        ' SQLite's date(StartDate) yields "YYYY-MM-DD", so uDate must produce that same form for
        ' the comparison to match. CDate throws on an unparsable ContestDate, and that exception
        ' is not caught here.
        If ContestNR = -99999 Then SQLstring = "Select * from ContestInstance where ContestName = '" & ContestName & "' and date(StartDate) = '" & uDate(CDate(ContestDate)) & "'" Else SQLstring = "Select * from ContestInstance where ContestNr = " & ContestNR

        Try
            SQLDataReader = DXLogDb.ExecuteQuery(SQLstring)

            If SQLDataReader.Read() = False Then Return Nothing
            aContestInstance.FromRow(SQLDataReader)
            Return aContestInstance

        Finally
            CloseSQLiteDataReader(SQLDataReader)
        End Try

    End Function

    ''' <summary>
    ''' "replace into" makes SQLite delete any row that conflicts on a unique key before inserting,
    ''' so the call both adds and overwrites. The name is stored uppercased, so "cqww" and "CQWW"
    ''' end up as the same key.
    ''' </summary>
    Public Sub AddChangeContest(ByVal name As String, ByVal DisplayName As String, ByVal CabrilloName As String, ByVal Mode As String, ByVal DupeType As Integer, ByVal Multiplier1Name As String, ByVal Multiplier2Name As String, ByVal Multiplier3Name As String, ByVal Period As Integer, ByVal PointsPerContact As Integer, ByVal CabrilloVersion As String)

        name = EscapeSqlText(name)
        DisplayName = EscapeSqlText(DisplayName)
        CabrilloName = EscapeSqlText(CabrilloName)
        Mode = EscapeSqlText(Mode)
        Multiplier1Name = EscapeSqlText(Multiplier1Name)
        Multiplier2Name = EscapeSqlText(Multiplier2Name)
        Multiplier3Name = EscapeSqlText(Multiplier3Name)
        CabrilloVersion = EscapeSqlText(CabrilloVersion)

        Try
            Dim SQLstring = "replace into Contest (Name, DisplayName, CabrilloName, Mode, DupeType, Multiplier1Name, Multiplier2Name, Period, PointsPerContact, Multiplier3Name, CabrilloVersion)"
            ' DupeType, Period and PointsPerContact are concatenated as bare numbers, while every
            ' text value is quoted. The value order matches the column list above, with
            ' Multiplier3Name after PointsPerContact.
            SQLstring = SQLstring & " values ('" & UCase(name) & "', '" & DisplayName & "', '" & CabrilloName & "', '" & Mode & "', " & DupeType & ", '" & Multiplier1Name & "', '" & Multiplier2Name & "', "
            SQLstring = SQLstring & Period & ", " & PointsPerContact & ", '" & Multiplier3Name & "','" & CabrilloVersion & "')"

            DXLogDb.ExecuteNonQuery(SQLstring)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Does the same write as AddChangeContest, but stores Mode uppercased and normalized: "Both"
    ''' becomes "MIXED" and "both+dig" becomes "MIXED+DIG"; any other mode is stored uppercased as
    ''' given.
    ''' </summary>
    Public Sub AddChangeContest_solvevan(ByVal name As String, ByVal DisplayName As String, ByVal CabrilloName As String, ByVal Mode As String, ByVal DupeType As Integer, ByVal Multiplier1Name As String, ByVal Multiplier2Name As String, ByVal Multiplier3Name As String, ByVal Period As Integer, ByVal PointsPerContact As Integer, ByVal CabrilloVersion As String)

        Dim SQLstring As String
        Dim ModeU As String = Mode.ToUpper

        name = EscapeSqlText(name)
        DisplayName = EscapeSqlText(DisplayName)
        CabrilloName = EscapeSqlText(CabrilloName)
        ModeU = EscapeSqlText(ModeU)
        Multiplier1Name = EscapeSqlText(Multiplier1Name)
        Multiplier2Name = EscapeSqlText(Multiplier2Name)
        Multiplier3Name = EscapeSqlText(Multiplier3Name)
        CabrilloVersion = EscapeSqlText(CabrilloVersion)

        Try
            ' These comparisons run after ToUpper, so they match any casing of the input.
            If ModeU = "BOTH" Then ModeU = "MIXED"
            If ModeU = "BOTH+DIG" Then ModeU = "MIXED+DIG"
            SQLstring = "Replace into Contest (Name, DisplayName, CabrilloName, Mode, DupeType, Multiplier1Name, Multiplier2Name, Period, PointsPerContact, Multiplier3Name, CabrilloVersion)"
            SQLstring = SQLstring & " values ('" & UCase(name) & "', '" & DisplayName & "', '" & CabrilloName & "', '" & ModeU & "', " & DupeType & ", '" & Multiplier1Name & "', '" & Multiplier2Name & "', "
            SQLstring = SQLstring & Period & ", " & PointsPerContact & ", '" & Multiplier3Name & "','" & CabrilloVersion & "')"

            DXLogDb.ExecuteNonQuery(SQLstring)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Public Sub BlackListCall(ByVal CallToken As String)

        ' Deleting before inserting keeps one "BADSPOTS" entry per call. Blacklisting the same
        ' call again refreshes the recorded operator and timestamp.
        AdminDb.LookupTable.DeleteByTypeAndAbbreviation("BADSPOTS", CallToken)
        ' The stored detail is CurrentOperator, a space, and the current GMT time formatted by
        ' uTS.
        AdminDb.LookupTable.InsertInto("BADSPOTS", CallToken, CurrentOperator & " " & uTS(GMTNow()))

    End Sub

    Public Sub BlackListSpotter(ByVal CurrentSpotter As String)

        ' Uses the same delete-then-insert pattern as BlackListCall, but under type "BADSPOTTR",
        ' keyed by spotter.
        AdminDb.LookupTable.DeleteByTypeAndAbbreviation("BADSPOTTR", CurrentSpotter)
        AdminDb.LookupTable.InsertInto("BADSPOTTR", CurrentSpotter, CurrentOperator & " " & uTS(GMTNow()))

    End Sub

    ''' <summary>
    ''' Doubles each single quote, so A'B becomes A''B and reads back as A'B inside a quoted SQL
    ''' literal. Nothing is returned unchanged, and VB's &amp; operator then adds it to the SQL text
    ''' as an empty string.
    ''' </summary>
    Private Function EscapeSqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

End Module
End Namespace
