' Helpers for two SQLite databases, AdminDb and DXLogDb. They fill call-area codes into the lookup
' table's subtype column, run callsign lookups that pair a call with one exchange field from the
' log and optionally call history, produce per-band totals and two text reports, read single
' lookup types (CTY version, favorites, frequency offsets), write Settings defaults back and
' restore the newest deleted contact. Nearly every query is built as text from
' Station.CurrentContest or Station.CurrentContestInstance at call time, so results follow
' whichever contest is current when each method runs. Readers returned by the Calls* functions
' stay open and belong to the caller.
Imports System.Data.SQLite
Namespace AlleRel.Net
Partial Module DBSupport


    ''' <summary>
    ''' Each UPDATE touches only lookup rows whose type is in TypeList() and gives a fixed set of
    ''' keys one code. Most passes fill a subtype only when it is null, empty or 'UNK', so a code
    ''' that is already set is kept. Rerunning the whole sub changes nothing that has already been
    ''' coded.
    ''' </summary>
    Private Sub SetSubTypeCallArea()
        Dim CmdString As String

        CmdString = "Update lookup set subtype = '1' where type in " & TypeList() & " and key in ('CT', 'MA', 'EMA', 'WMA', 'RI', 'VT', 'NH', 'ME') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '2' where type in " & TypeList() & " and key in ('ENY', 'NLI', 'NNJ', 'NNY', 'SNJ', 'WNY', 'NY', 'NJ', 'VI') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        ' This is the only pass that replaces an existing numeric code: a VI row already holding
        ' '4' is moved to '2'. The pass above cannot do this, because it only fills unset rows.
        CmdString = "Update lookup set subtype = '2' where type in " & TypeList() & " and key in ('VI') and (subtype ='4')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '3' where type in " & TypeList() & " and key in ('DE', 'EPA', 'MDC', 'WPA', 'DC', 'MD', 'PA', 'BALT') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '4' where type in " & TypeList() & " and key in ('AL', 'GA', 'KY', 'NC', 'FL', 'NFL', 'SC', 'SFL', 'WCF', 'TN', 'VA', 'PR') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '5' where type in " & TypeList() & " and key in ('AR', 'LA', 'MS', 'NM', 'TX', 'WTX', 'NTX', 'OK', 'STX') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '6' where type in " & TypeList() & " and key in ('HI', 'CA', 'PAC', 'EB', 'LAX', 'ORG', 'SB', 'SCV', 'SDG', 'SF', 'SJV', 'SV') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '7' where type in " & TypeList() & " and key in ('AK', 'AZ', 'ID', 'MT', 'NV', 'OR', 'UT', 'WA', 'EWA', 'WWA', 'WY') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '8' where type in " & TypeList() & " and key in ('MI', 'OH', 'WV') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '9' where type in " & TypeList() & " and key in ('IL', 'IN', 'WI') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = '0' where type in " & TypeList() & " and key in ('CO', 'IA', 'KS', 'MN', 'MO', 'NE', 'ND', 'SD' ) and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = 'VE' where type in " & TypeList() & " and key in ('NWT','MAR','YUK','MR','NL','PQ','ON','ONE','ONN','ONS','GTA','GH','MB','SK','AB','BC','YT','LB','NB','NF','NS','NT','TER','NU','PE','QC','PEI','SAB', 'VE0', 'VE1', 'VE2', 'VE3', 'VE4', 'VE5', 'VE6', 'VE7', 'VE8', 'VE9', 'VO1', 'VO2') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        ' The three XE passes also accept a plain 'XE' subtype, so a generic value is refined into
        ' XE1, XE2 or XE3 according to the key.
        CmdString = "Update lookup set subtype = 'XE1' where type in " & TypeList() & " and key in ('COL', 'CMX', 'EMX','GTO','HGO','JAL','MIC','MOR','NAY', 'PUE','QRO','TLX','VER') and (subtype is null or subtype = '' or subtype = 'UNK' or subtype = 'XE')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = 'XE2' where type in " & TypeList() & " and key in ('AGS','BAC','BCS','CHH','COA','DGO','NLE','SLP','SIN','SON','TAM','ZAC') and (subtype is null or subtype = '' or subtype = 'UNK' or subtype = 'XE')"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = 'XE3' where type in " & TypeList() & " and key in ('CAM','CHI','GRO','OAX','QUI','TAB','YUC') and (subtype is null or subtype = '' or subtype = 'UNK' or subtype = 'XE' )"
        AdminDb.Execute(CmdString)
        CmdString = "Update lookup set subtype = 'MM' where type in " & TypeList() & " and key in ('R1', 'R2', 'R3') and (subtype is null or subtype = '' or subtype = 'UNK')"
        AdminDb.Execute(CmdString)
        ' Runs last and marks every row still null or empty as 'UNK'. Because the earlier passes
        ' treat 'UNK' as unset, a key added to one of the lists later still gets its code on the
        ' next run.
        CmdString = "Update lookup set subtype = 'UNK' where type in " & TypeList() & " and (subtype is null or subtype = '')"
        AdminDb.Execute(CmdString)
        ' This delete uses a fixed type and key and is not limited by TypeList(), so it runs on
        ' every call.
        CmdString = "Delete from lookup where type = '50SDC14PX' and key = 'E'"
        AdminDb.Execute(CmdString)
    End Sub

    ''' <summary>
    ''' Select Case True tests the branches in order, and the first true branch wins. Four named
    ''' window types and the prefix-numeric pattern all lead to SetSubTypeCallArea; any other type
    ''' clears the subtypes through ClearSubtype.
    ''' </summary>
    Public Sub AddCallAreas()
        Select Case True

            ' UCase makes the comparison case-insensitive, so "state" and "State" both match the
            ' STATE branch below.
            Case (SharedCode.UCase(Station.CurrentContest.MultWindowType()) = "SECTION")
                SetSubTypeCallArea()
                Exit Sub

            Case (SharedCode.UCase(Station.CurrentContest.MultWindowType()) = "STATE")
                SetSubTypeCallArea()
                Exit Sub

            Case (SharedCode.UCase(Station.CurrentContest.MultWindowType()) = "PROVINCE")
                SetSubTypeCallArea()
                Exit Sub

            Case (SharedCode.UCase(Station.CurrentContest.MultWindowType()) = "CQWWRTTYS")
                SetSubTypeCallArea()
                Exit Sub

            ' Matches a type that is not numeric as a whole but whose first two characters are
            ' numeric. For example "50SDC14PX": Left gives "50", which is numeric, while the full
            ' string is not, so call areas are set.
            Case (IsNumeric(Station.CurrentContest.MultWindowType()) = False And IsNumeric(Left(Station.CurrentContest.MultWindowType(), 2)) = True)
                SetSubTypeCallArea()
                Exit Sub

            Case Else
                ClearSubtype()
                Exit Sub
        End Select

    End Sub
    ''' <summary>
    ''' Produces a SQL IN list of four fixed types plus the current mult window type. With a window
    ''' type of "STATE" the result is ('SECTION', 'STATE', 'PROVINCE', 'CQWWRTTYS', 'STATE'), and
    ''' the repeated entry does not change what IN matches.
    ''' </summary>
    Public Function TypeList() As String

        Dim temp As String

        temp = "('SECTION', 'STATE', 'PROVINCE', 'CQWWRTTYS', '" & Station.CurrentContest.MultWindowType() & "')"

        Return temp
    End Function

    ''' <summary>
    ''' aType picks the query. "Qs", "Points" and "BestDX" are aggregates that return a single row,
    ''' and the value comes from that row. "GridSquares" and "Countries" return one row per distinct
    ''' value, and the result is the number of rows read. Any other aType shows a message and
    ''' returns 0 without querying.
    ''' </summary>
    Public Function VHFReg1Count(aType As String, Band As Double) As Long

        Dim cmdstring As String
        Dim temp1 As Integer
        Dim temp2 As Long

        temp2 = 0

        Select Case aType
            Case "Qs"
                cmdstring = "Select count(*) as x from DXLOG where "
                cmdstring = cmdstring & Station.CurrentContest.ClaimedQSOSQLWhereString()
                ' Band is appended as a number, so the filter compares against the band column
                ' without quotes.
                cmdstring = cmdstring & " and band=" & Band
            Case "Points"
                cmdstring = "Select sum (Points) as x from DXLOG where "
                cmdstring = cmdstring & Station.CurrentContest.ClaimedQSOSQLWhereString()
                cmdstring = cmdstring & " and band=" & Band
            Case "GridSquares"
                cmdstring = "Select distinct GridSquare from DXLOG where "
                cmdstring = cmdstring & Station.CurrentContest.ClaimedQSOSQLWhereString()
                cmdstring = cmdstring & " and band=" & Band
            Case "Countries"
                cmdstring = "Select distinct CountryPrefix from DXLOG where "
                cmdstring = cmdstring & Station.CurrentContest.ClaimedQSOSQLWhereString()
                cmdstring = cmdstring & " and band=" & Band
            Case "BestDX"
                cmdstring = "Select max (Points) as x from DXLOG where "
                cmdstring = cmdstring & Station.CurrentContest.ClaimedQSOSQLWhereString()
                cmdstring = cmdstring & " and band=" & Band
            Case Else
                MsgBox("Invalid type: " & aType)
                Return 0
        End Select

        Using thisRead = DXLogDb.ExecuteQuery(cmdstring)
            temp1 = 0
            While thisRead.Read
                temp1 += 1
                ' Only the first row is kept for the aggregate types. The loop still counts every
                ' row so the distinct cases below can use that count.
                If temp1 = 1 And aType <> "GridSquares" And aType <> "Countries" Then temp2 = thisRead.Item("X")
            End While
            Select Case aType
                Case "GridSquares", "Countries"
                    ' Three distinct grid squares on the band give three rows, so temp1 and the
                    ' result are 3.
                    temp2 = temp1
                    Return temp2
            End Select
        End Using

        Return temp2

    End Function
    ''' <summary>
    ''' Apostrophes are doubled so that values containing them can sit inside the quoted literals.
    ''' With IsWildCard the call and grid must start with the given text; otherwise they only need
    ''' to contain it. For example "K1" matches "K1ABC" in both modes, but "WK1X" only in the
    ''' second. With IsCallHistoryLookup, CallHist rows are added twice, once matching Locator1 and
    ''' once matching Locator2, and UNION drops duplicate pairs. The returned reader is open, and
    ''' the caller must close it.
    ''' </summary>
    Public Function CallsAndGrids(CallSign As String, grid As String, IsWildCard As Boolean, IsCallHistoryLookup As Boolean) As SQLiteDataReader

        Dim temp As String

        CallSign = Replace(CallSign, "'", "''")
        grid = Replace(grid, "'", "''")

        If IsWildCard Then
            temp = "Select Distinct Top 100 call, GridSquare as ExchData from DXLOG where "
            temp &= Station.CurrentContest.SQLWhereString
            temp &= " and call like '" & CallSign & "%' and GridSquare like '" & grid & "%'"
            If IsCallHistoryLookup Then
                temp &= " Union"
                temp &= " Select Top 100 call, Locator1 as ExchData from CallHist where "
                temp &= " call like '" & CallSign & "%' and Locator1 like '" & grid & "%'"
                temp &= " Union"
                temp &= " Select Top 100 call, Locator2 as ExchData from CallHist where "
                temp &= " call like '" & CallSign & "%' and Locator2 like '" & grid & "%'"
            End If
        Else
            temp = "Select Distinct Top 100 call, GridSquare as ExchData from DXLOG where "
            temp &= Station.CurrentContest.SQLWhereString
            temp &= " and call like '%" & CallSign & "%' and GridSquare like '%" & grid & "%'"
            If IsCallHistoryLookup Then
                temp &= " Union"
                temp &= " Select Top 100 call, Locator1 as ExchData from CallHist where "
                temp &= " call like '%" & CallSign & "%' and Locator1 like '%" & grid & "%'"
                temp &= " Union"
                temp &= " Select Top 100 call, Locator2 as ExchData from CallHist where "
                temp &= " call like '%" & CallSign & "%' and Locator2 like '%" & grid & "%'"
            End If
        End If

        ' The combined query runs on AdminDb, not DXLogDb, even though it names DXLOG and
        ' CallHist.
        CallsAndGrids = AdminDb.ExecuteQuery(temp)

    End Function

    ''' <summary>
    ''' Follows the same pattern as CallsAndGrids, with Exchange1 as the second column. CallHist
    ''' contributes a single Exchange1 branch when call history is requested.
    ''' </summary>
    Public Function CallsAndExch1(CallSign As String, temp As String, IsWildCard As Boolean, IsCallHistoryLookup As Boolean) As SQLiteDataReader

        Dim temp2 As String

        CallSign = Replace(CallSign, "'", "''")
        temp = Replace(temp, "'", "''")

        If IsWildCard Then
            temp2 = "Select Distinct Top 100 Call, Exchange1 as ExchData from DXLOG where "
            temp2 = temp2 & Station.CurrentContest.SQLWhereString
            temp2 = temp2 & " and Call like '" & CallSign & "%' and Exchange1 like '" & temp & "%'"
            If IsCallHistoryLookup Then
                temp2 &= " Union"
                temp2 &= " Select Top 100 Call, Exchange1 as ExchData from CallHist where "
                temp2 = temp2 & " Call like '" & CallSign & "%' and Exchange1 like '" & temp & "%'"
            End If
        Else
            temp2 = "Select Distinct Top 100 Call, Exchange1 as ExchData from DXLOG where "
            temp2 = temp2 & Station.CurrentContest.SQLWhereString
            temp2 = temp2 & " and Call like '%" & CallSign & "%' and Exchange1 like '%" & temp & "%'"
            If IsCallHistoryLookup Then
                temp2 &= " Union"
                temp2 &= " Select Top 100 Call, Exchange1 as ExchData from CallHist where "
                temp2 = temp2 & " Call like '%" & CallSign & "%' and Exchange1 like '%" & temp & "%'"
            End If
        End If

        CallsAndExch1 = AdminDb.ExecuteQuery(temp2)

    End Function

    ''' <summary>
    ''' Follows the same prefix-or-substring pattern, using the Sect column in both DXLOG and
    ''' CallHist.
    ''' </summary>
    Public Function CallsAndSect(CallSign As String, temp As String, IsWildCard As Boolean, IsCallHistoryLookup As Boolean) As SQLiteDataReader

        Dim temp2 As String

        CallSign = Replace(CallSign, "'", "''")
        temp = Replace(temp, "'", "''")

        If IsWildCard Then
            temp2 = "Select Distinct Top 100 Call, Sect as ExchData from DXLOG where "
            temp2 = temp2 & Station.CurrentContest.SQLWhereString
            temp2 = temp2 & " and Call like '" & CallSign & "%' and Sect like '" & temp & "%'"
            If IsCallHistoryLookup Then
                temp2 &= " Union"
                temp2 &= " Select Top 100 Call, Sect as ExchData from CallHist where "
                temp2 = temp2 & " Call like '" & CallSign & "%' and Sect like '" & temp & "%'"
            End If
        Else
            temp2 = "Select Distinct Top 100 Call, Sect as ExchData from DXLOG where "
            temp2 = temp2 & Station.CurrentContest.SQLWhereString
            temp2 = temp2 & " and Call like '%" & CallSign & "%' and Sect like '%" & temp & "%'"
            If IsCallHistoryLookup Then
                temp2 &= " Union"
                temp2 &= " Select Top 100 Call, Sect as ExchData from CallHist where "
                temp2 = temp2 & " Call like '%" & CallSign & "%' and Sect like '%" & temp & "%'"
            End If
        End If

        CallsAndSect = AdminDb.ExecuteQuery(temp2)

    End Function


    ''' <summary>
    ''' Follows the same prefix-or-substring pattern, using MiscText as the paired field.
    ''' </summary>
    Public Function CallsAndMisc(CallSign As String, temp As String, IsWildCard As Boolean, IsCallHistoryLookup As Boolean) As SQLiteDataReader

        Dim tempString As String

        CallSign = Replace(CallSign, "'", "''")
        temp = Replace(temp, "'", "''")

        If IsWildCard Then
            tempString = "Select Distinct Top 100 Call, MiscText as ExchData from DXLOG where "
            tempString = tempString & Station.CurrentContest.SQLWhereString
            tempString = tempString & " and Call like '" & CallSign & "%' and MiscText like '" & temp & "%'"
            If IsCallHistoryLookup Then
                tempString &= " Union"
                tempString &= " Select Top 100 Call, MiscText as ExchData from CallHist where "
                tempString = tempString & " Call like '" & CallSign & "%' and MiscText like '" & temp & "%'"
            End If
        Else
            tempString = "Select Distinct Top 100 Call, MiscText as ExchData from DXLOG where "
            tempString = tempString & Station.CurrentContest.SQLWhereString
            tempString = tempString & " and Call like '%" & CallSign & "%' and MiscText like '%" & temp & "%'"
            If IsCallHistoryLookup Then
                tempString &= " Union"
                tempString &= " Select Top 100 Call, MiscText as ExchData from CallHist where "
                tempString = tempString & " Call like '%" & CallSign & "%' and MiscText like '%" & temp & "%'"
            End If
        End If

        CallsAndMisc = AdminDb.ExecuteQuery(tempString)

    End Function

    ''' <summary>
    ''' Follows the same prefix-or-substring pattern, using Name as the paired field.
    ''' </summary>
    Public Function CallsAndName(CallSign As String, temp As String, IsWildCard As Boolean, IsCallHistoryLookup As Boolean) As SQLiteDataReader

        Dim tempString As String

        CallSign = Replace(CallSign, "'", "''")
        temp = Replace(temp, "'", "''")

        If IsWildCard Then
            tempString = "Select Distinct Top 100 Call, Name as ExchData from DXLOG where "
            tempString = tempString & Station.CurrentContest.SQLWhereString
            tempString = tempString & " and Call like '" & CallSign & "%' and Name like '" & temp & "%'"
            If IsCallHistoryLookup Then
                tempString &= " Union"
                tempString &= " Select Top 100 Call, Name as ExchData from CallHist where "
                tempString = tempString & " Call like '" & CallSign & "%' and Name like '" & temp & "%'"
            End If
        Else
            tempString = "Select Distinct Top 100 Call, Name as ExchData from DXLOG where "
            tempString = tempString & Station.CurrentContest.SQLWhereString
            tempString = tempString & " and Call like '%" & CallSign & "%' and Name like '%" & temp & "%'"
            If IsCallHistoryLookup Then
                tempString &= " Union"
                tempString &= " Select Top 100 Call, Name as ExchData from CallHist where "
                tempString = tempString & " Call like '%" & CallSign & "%' and Name like '%" & temp & "%'"
            End If
        End If

        CallsAndName = AdminDb.ExecuteQuery(tempString)

    End Function
    Public Function VaryingZones() As String

        ' A query for finding in a contest a station logging multiple zones.

        Dim cmdstring As String
        Dim returnstr As String


        ' A.ZN appears twice, and the loop reads columns by position. Item(3) is the second A.ZN
        ' and Item(4) is B.ZN, so moving columns changes the report.
        cmdstring = "SELECT A.ZN, A.TS, A.Call, A.ZN, B.ZN, A.Operator"
        cmdstring = cmdstring & " FROM DXLOG as A INNER JOIN DXLOG AS B ON A.Call = B.Call"
        ' Only A is limited to the current contest number. B can come from any contest with the
        ' same ContestName, which is why the second zone may come from another contest. A.ZN <
        ' B.ZN drops matching zones and lists each differing pair once per A row.
        cmdstring = cmdstring & " WHERE A.ZN < B.ZN and A.ContestNr=" & CStr(Station.CurrentContestInstance.ContestNR)
        cmdstring = cmdstring & " and A.ContestName = b.ContestName"


        Using rdr = DXLogDb.ExecuteQuery(cmdstring)
            returnstr = "Varying Zones" & vbCr
            returnstr = returnstr & "First zone is zone from this contest, second zone is zone from any other contest or this contest." & vbCr & vbCr
            While rdr.Read
                ' Zones are padded to two digits, so zone 5 prints as "05". Header lines end in
                ' vbCr, while each data row ends in vbCrLf.
                returnstr = returnstr & Format(rdr.Item(3), "00") & " " & Format(rdr.Item(4), "00") & " " & uTS(CDate(rdr.Item("ts"))) & " " & rdr.Item("Call") & " logged by " & rdr.Item("Operator") & vbCrLf
            End While
        End Using

        VaryingZones = returnstr


    End Function

    ''' <summary>
    ''' Looks for a PREFIXES entry that is a whole call matching the row's call and country prefix.
    ''' When one exists, it overwrites the caller's CQ and IARU zones through ByRef. When none
    ''' exists, both zones keep the values the caller passed in.
    ''' </summary>
    Private Sub SuspectZones_ChkExceptCall(rdr As SQLiteDataReader, ByRef CQZone As Integer, ByRef IARUZone As Integer)

        Dim cmdstring As String

        cmdstring = "Select CQZone, IARUZone From PREFIXES WHERE"
        cmdstring = cmdstring & " Prefix='" & rdr.Item("Call") & "' and MasterPrefix='" & rdr.Item("CountryPrefix") & "'"
        cmdstring = cmdstring & " and IsCall = YES"

        Using myrdr = AdminDb.ExecuteQuery(cmdstring)
            If myrdr.HasRows Then
                myrdr.Read()
                CQZone = myrdr.Item("CQZone")
                IARUZone = myrdr.Item("IARUZone")
                Exit Sub
            End If
        End Using

    End Sub
    ''' <summary>
    ''' Pairs each current-contest QSO (A) with a later QSO (B) in the same contest, to the same
    ''' call, on a different band, less than five minutes later. Each pair counts as one completed
    ''' pass from A's band. For example, a station worked on 14 at 12:00 and on 21 at 12:03 adds one
    ''' pass to band 14 for A's operator. Mults sums B's ismultiplier1.
    ''' </summary>
    Public Function PassedQSOs() As String

        Dim cmdstring As String
        Dim returnstr As String

        cmdstring = "SELECT a.operator AS Operator, a.band AS [Pass From Band], count(*) AS [Completed Passes],"
        cmdstring = cmdstring & " sum(b.ismultiplier1) as [Mults]"
        ' The Trim()ed contest WHERE string is glued straight after "A.", so its first column name
        ' becomes qualified to table A. This only works if that string starts with a column name.
        cmdstring = cmdstring & " FROM DXLOG AS A, DXLOG AS B where A."
        cmdstring = cmdstring & Trim(Station.CurrentContestInstance.SQLWhereString)
        cmdstring = cmdstring & " and A.contestnr = B.contestnr"
        cmdstring = cmdstring & " and A.call = b.Call"
        cmdstring = cmdstring & " and a.band  <> b.band"
        cmdstring = cmdstring & " and B.ts > A.ts"
        cmdstring = cmdstring & " and B.ts < DATETIME( A.ts, '+5 minutes')"
        cmdstring = cmdstring & " GROUP BY a.band, a.operator"


        Using rdr = DxLogDb.ExecuteQuery(cmdstring)
            returnstr = "Passed QSOs" & vbCr
            returnstr = returnstr & "Operator" & vbTab & "Band" & vbTab & "  QSOs" & vbTab & "  Mults" & vbCrLf
            While rdr.Read
                ' Operator is cut to 10 characters. Right(Space(n) & value, n) right-aligns the
                ' other values, so 42 in a width of 5 becomes "   42"; values longer than the
                ' width lose their leading characters.
                returnstr = returnstr & Microsoft.VisualBasic.Left(rdr.Item(0), 10) & vbTab & Microsoft.VisualBasic.Right(Space(10) & rdr.Item(1), 10) & vbTab & _
                    Microsoft.VisualBasic.Right(Space(5) & rdr.Item(2), 5) & vbTab & Microsoft.VisualBasic.Right(Space(5) & rdr.Item(3), 5) & vbCrLf
            End While
        End Using

        PassedQSOs = returnstr

    End Function

    ''' <summary>
    ''' Returns the key of the first CTYDAT lookup row, or an empty string when there is none.
    ''' </summary>
    Public Function CTYDATVersion() As String

        Using rdr = AdminDb.LookupTable.SelectByType("CTYDAT", "", "")
            If rdr.HasRows = False Then
                Return ""
            End If

            rdr.Read()
            CTYDATVersion = rdr.Item("key")
        End Using

    End Function
    ''' <summary>
    ''' Rebuilds SpecialCallsList from the FAVORITES lookup type. When there are no rows, it exits
    ''' before Clear(), so the existing list is kept. Each entry is reduced by BaseCall and
    ''' uppercased, and repeated results are added once.
    ''' </summary>
    Public Sub ReadSpecialCalls()
        Dim temp As String

        Using rdr = AdminDb.LookupTable.SelectByType("FAVORITES", "", "")

            If rdr.HasRows = False Then Exit Sub

            SpecialCallsList.Clear()

            Do Until rdr.Read = False
                temp = BaseCall(rdr.Item("abbreviation"))
                temp = temp.ToUpper
                If SpecialCallsList.Contains(temp) = False Then
                    SpecialCallsList.Add(temp)
                End If

            Loop
        End Using

    End Sub
    ''' <summary>
    ''' For each Settings row, saves the row's Default value under its keyy name through
    ''' SaveCYRETECSetting. An exception goes to HandleError and stops the loop, so later rows are
    ''' not written.
    ''' </summary>
    Public Sub ClearSettings()

        Try
            Dim cmdstring As String
            cmdstring = "Select * from Settings"
            Using rdr = AdminDb.ExecuteQuery(cmdstring)

                While rdr.Read
                    CommonWithPost.SaveCYRETECSetting(CStr(rdr.Item("keyy")), rdr.Item("Default"))
                End While

            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Exact, case-sensitive membership test on the shared Calls collection that AddACall fills.
    ''' </summary>
    Public Function FindExactCall(aCall As String) As Boolean
        Return Calls.Contains(aCall)
    End Function

    Public Sub AddACall(aCall As String)
        Calls.Add(aCall)
    End Sub
    ''' <summary>
    ''' Reads the named column through NullsOk. If reading fails, for example because the column
    ''' does not exist, the error is reported and an empty string is returned instead.
    ''' </summary>
    Public Function GetElement(aCall As String, element As String, rdr As SQLiteDataReader) As String

        Try
            GetElement = NullsOk(rdr.Item(element))
            Exit Function
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        GetElement = ""

    End Function
    ''' <summary>
    ''' Deleted contacts are rows whose ContestNR is -1. This finds the newest one for the focused
    ''' radio and the current contest name, refuses it if it is more than one day old, and asks for
    ''' confirmation before restoring it.
    ''' </summary>
    Public Sub UnDeleteContact()
        Try
            Dim Answer As Integer
            Dim CmdString As String
            Dim DateTS As Date

            CmdString = "SELECT * From DXLOG WHERE  "
            CmdString = CmdString & " ContestNR = -1 AND RadioNr = " & Station.FocusWindowNr
            CmdString = CmdString & " AND ContestName = '" & Station.CurrentContest.Name & "' order by TS desc limit 1 "
            ' TS is copied out while the reader is still open, because the update below runs after
            ' the Using block has disposed the reader.
            DateTS = Nothing
            Using rdr = DXLogDb.ExecuteQuery(CmdString)
                If Not rdr.HasRows Then
                    MsgBox("No contacts to Undelete!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Undelete Contact")
                    Exit Sub
                End If

                rdr.Read()
                DateTS = rdr.Item("TS")
                ' DateDiff with "d" counts day boundaries crossed, so only a gap of two or more
                ' days is rejected.
                If DateDiff("d", rdr.Item("ts"), GMTNow) > 1 Then
                    MsgBox("No contacts to Undelete!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Undelete Contact")
                    Exit Sub
                End If

                Answer = MsgBox("Undelete contact with " & rdr.Item("Call") & " at " & rdr.Item("ts") & " ?", MsgBoxStyle.YesNo, "Undelete")
            End Using
            If Answer = vbYes Then
                ' The row is found again by its timestamp among rows marked -1, and it is given
                ' the current contest instance's number.
                CmdString = String.Format("Update DXLog set contestnr ={0} where contestnr = -1 and TS = '{1}'", Station.CurrentContestInstance.ContestNR, uTS(DateTS))
                DXLogDb.ExecuteNonQuery(CmdString)
                ' Clearing the multiplier and dupe caches and then refreshing the grid makes the
                ' restored QSO count again as a dupe or multiplier and show in the log.
                ClearAllMultiplierAndDupeCaches()
                Station.RaiseRefreshLogGrid()
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub
    ''' <summary>
    ''' Counts every DXLOG row across all contests. The Finally block closes the reader even when
    ''' the query fails, and because there is no Catch, the exception still reaches the caller.
    ''' </summary>
    Public Function DXLOGSize() As Long
        Dim cmdstring As String
        Dim rdr As SQLiteDataReader = Nothing

        cmdstring = "Select count(*) as rowcnt from dxlog"
        Try
            rdr = DXLogDb.ExecuteQuery(cmdstring)
            rdr.Read()
            Return rdr.Item("rowcnt")
        Finally
            CloseSQLiteDataReader(rdr)
        End Try

    End Function

    ''' <summary>
    ''' Scans the OFFSETS lookup rows in order, skipping any row with an empty abbreviation or key.
    ''' The first row whose abbreviation value lies between BandBottom and BandTop for Band * 1000
    ''' sets the offset to abbreviation minus key. For example, Band 144 checks against limits for
    ''' 144000, and a row with abbreviation 144100 and key 28100 inside them gives 116000. If no row
    ''' matches, or an error occurs, the result is 0.
    ''' </summary>
    Public Function OffsetForBand(Band As Long) As Double
        Dim rdr As SQLiteDataReader = Nothing
        Dim Offset As Double

        Offset = 0.0#

        Try
            rdr = AdminDb.LookupTable.SelectByType("OFFSETS", "", "")
            If rdr.HasRows = False Then Exit Try

            Do Until rdr.Read = False
                If NullsOk(rdr.Item("abbreviation")).Length > 0 And NullsOk(rdr.Item("key")).Length > 0 Then
                    If Val(rdr.Item("abbreviation")) >= BandBottom(Band * 1000, "") And Val(rdr.Item("abbreviation")) <= BandTop(Band * 1000, "") Then
                        Offset = Val(rdr.Item("abbreviation")) - Val(rdr.Item("key"))
                        Exit Do
                    End If
                End If
            Loop
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(rdr)
        End Try

        Return Offset
    End Function

End Module
End Namespace
