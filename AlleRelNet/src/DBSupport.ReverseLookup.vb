' Builds and runs parameterized SQLite lookups over the contest log table DXLOG (through DXLogDb)
' and, on request, the CallHist table (through AdminDb). It also assembles dupe-check SQL text,
' reads the previous or latest logged contact, and fetches one column for a call. RevCallLookUp
' carries most of the flow: it chooses a select list from the target entry field, adds one LIKE
' filter per non-empty field, reads the log, then runs a second query that unions up to three
' CallHist subqueries. Every contest-scoped query splices in Station.CurrentContest.SQLWhereString
' or ClaimedQSOSQLWhereString as text, so it depends on the current contest being set. Readers
' returned by CurrentContestRdr, CurrentStationRdr and CurrentComputers are left open for the
' caller, who can release them with CloseSQLiteDataReader.
Imports System.Text
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Module DBSupport
    ''' <summary>
    ''' Returns (Call, ExchData) pairs, where ExchData is the column named by TextBoxName. The other
    ''' selected columns only widen what Distinct compares, so the same call can appear once per
    ''' distinct combination. Log rows come first, capped at 100. CallHist rows follow when
    ''' IsCallHistoryLookup is set, with each union part capped at 100.
    ''' </summary>
    Public Function RevCallLookUp(ByVal IsWildCard As Boolean, ByVal IsCallHistoryLookup As Boolean, ByVal Calltext As String, ByVal Exch1Text As String, ByVal GridSqText As String, ByVal SectText As String, ByVal MiscText As String, ByVal NameText As String, ByVal TextBoxName As String) As List(Of Tuple(Of String, String))
        Dim cList As New List(Of Tuple(Of String, String))
        Dim sb As New StringBuilder()
        ' When IsWildCard is False, each pattern is wrapped in % for a contains match. When it is
        ' True, the text goes to LIKE exactly as given, so the caller supplies its own wildcards.
        ' For example, Calltext "K1A" becomes "%K1A%" when False and stays "K1A" when True.
        Dim wild1 = ""
        If Not IsWildCard Then
            wild1 = "%"
        End If

        ' The Select Case labels are upper case, so upper-casing here makes the text box name
        ' match regardless of its case.
        Dim TargetColumn = SharedCode.UCase(TextBoxName)

        Dim cmdList As New List(Of SQLiteParameter)

        ' In every branch the target column is appended last, because the " as ExchData" alias
        ' added below attaches to whatever column directly precedes it.
        sb.Append("Select Distinct Call, ")

        Select Case TargetColumn
            Case "EXCHANGE1"
                If Len(GridSqText) > 0 Then
                    sb.Append("GridSquare, ")
                End If
                If Len(SectText) > 0 Then
                    sb.Append("Sect, ")
                End If
                If Len(MiscText) > 0 Then
                    sb.Append("MiscText, ")
                End If
                If Len(NameText) > 0 Then
                    sb.Append("Name, ")
                End If
                sb.Append("Exchange1 ")
            Case "SECT"
                If Len(Exch1Text) > 0 Then
                    sb.Append("Exchange1, ")
                End If
                If Len(GridSqText) > 0 Then
                    sb.Append("GridSquare, ")
                End If
                If Len(MiscText) > 0 Then
                    sb.Append("MiscText, ")
                End If
                If Len(NameText) > 0 Then
                    sb.Append("Name, ")
                End If
                sb.Append("Sect ")
            Case "NAME"
                If Len(Exch1Text) > 0 Then
                    sb.Append("Exchange1, ")
                End If
                If Len(GridSqText) > 0 Then
                    sb.Append("GridSquare, ")
                End If
                If Len(SectText) > 0 Then
                    sb.Append("Sect, ")
                End If
                If Len(MiscText) > 0 Then
                    sb.Append("MiscText, ")
                End If
                sb.Append("Name ")
            Case "GRIDSQUARE"
                If Len(Exch1Text) > 0 Then
                    sb.Append("Exchange1, ")
                End If
                If Len(SectText) > 0 Then
                    sb.Append("Sect, ")
                End If
                If Len(MiscText) > 0 Then
                    sb.Append("MiscText, ")
                End If
                If Len(NameText) > 0 Then
                    sb.Append("Name, ")
                End If
                sb.Append("GridSquare ")
            Case "MISCTEXT"
                If Len(Exch1Text) > 0 Then
                    sb.Append("Exchange1, ")
                End If
                If Len(GridSqText) > 0 Then
                    sb.Append("GridSquare, ")
                End If
                If Len(SectText) > 0 Then
                    sb.Append("Sect, ")
                End If
                If Len(NameText) > 0 Then
                    sb.Append("Name, ")
                End If
                sb.Append("MiscText ")
        End Select

        ' Example with target SECT and only NameText filled: "Select Distinct Call, Name, Sect  as
        ' ExchData from DXLOG where <contest> and Call like @WildCardCall and Name like
        ' @WildCardName Limit 100".
        sb.AppendFormat(" as ExchData from DXLOG where {0} and Call like @WildCardCall", Station.CurrentContest.SQLWhereString)
        ' The call filter is always present. With IsWildCard False and an empty Calltext, the
        ' pattern is "%%", so only the other filters narrow the result.
        AddSqlParam(cmdList, "@WildCardCall", DbType.String, String.Format("{0}{1}{0}", wild1, Calltext))
        ' These Len checks mirror the ones in the select list, so a field joins both the
        ' projection and the filter only when it has text. Len of Nothing is 0, so Nothing counts
        ' as empty.
        If Len(Exch1Text) > 0 Then
            sb.Append(" and Exchange1 like @WildCardExchange1")
            AddSqlParam(cmdList, "@WildCardExchange1", DbType.String, String.Format("{0}{1}{0}", wild1, Exch1Text))
        End If
        If Len(SectText) > 0 Then
            sb.Append(" and Sect like @WildCardSect")
            AddSqlParam(cmdList, "@WildCardSect", DbType.String, String.Format("{0}{1}{0}", wild1, SectText))
        End If
        If Len(NameText) > 0 Then
            sb.Append(" and Name like @WildCardName")
            AddSqlParam(cmdList, "@WildCardName", DbType.String, String.Format("{0}{1}{0}", wild1, NameText))
        End If
        If Len(GridSqText) > 0 Then
            sb.Append(" and GridSquare like @WildCardGridSquare")
            AddSqlParam(cmdList, "@WildCardGridSquare", DbType.String, String.Format("{0}{1}{0}", wild1, GridSqText))
        End If
        If Len(MiscText) > 0 Then
            sb.Append(" and MiscText like @WildCardMiscText")
            AddSqlParam(cmdList, "@WildCardMiscText", DbType.String, String.Format("{0}{1}{0}", wild1, MiscText))
        End If
        sb.Append(" Limit 100")

        Dim rdr As SQLiteDataReader = Nothing
        Try
            ' An exception is passed to HandleError and not rethrown. Rows read before the failure
            ' stay in cList, and the CallHist lookup still runs.
            rdr = DXLogDb.ExecuteQuery(sb.ToString, cmdList)
            While rdr.Read
                Dim wCall = Trim(CType(rdr("Call"), String))
                Dim wExchangeData As String = Nothing
                ' A NULL target value leaves Item2 as Nothing rather than an empty string.
                If Not IsDBNull(rdr("ExchData")) Then
                    wExchangeData = Trim(CType(rdr("ExchData"), String))
                End If
                cList.Add(New Tuple(Of String, String)(wCall, wExchangeData))
            End While
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally
            ' Closing happens in Finally, so the reader is released on both success and error.
            CloseSQLiteDataReader(rdr)
            rdr = Nothing
        End Try
        ' The builder and parameter list are reused for the CallHist query. Clearing them keeps
        ' the first query's SQL and parameters from leaking into it.
        cmdList.Clear()
        sb.Clear()

        '*******************************************************************************
        ' Also look up matching calls in the CallHistory database

        '*******************************************************************************

        If IsCallHistoryLookup Then

            ' Each part is wrapped in "Select * From (...)" so that its own Limit 100 applies
            ' inside the subquery. In SQLite, a LIMIT written on a bare compound select would
            ' apply to the whole union. Union also drops duplicate rows across the parts.
            sb.Append("Select * From (Select Call,")


            ' This mirrors the DXLOG select list, except that CallHist grid data is read from
            ' Locator1 where DXLOG uses GridSquare.
            Select Case TargetColumn
                Case "EXCHANGE1"
                    If Len(GridSqText) > 0 Then
                        sb.Append("Locator1, ")
                    End If
                    If Len(SectText) > 0 Then
                        sb.Append("Sect, ")
                    End If
                    If Len(MiscText) > 0 Then
                        sb.Append("MiscText, ")
                    End If
                    If Len(NameText) > 0 Then
                        sb.Append("Name, ")
                    End If
                    sb.Append("Exchange1 as ExchData from CallHist where Call like @WildCardCall ")
                Case "SECT"
                    If Len(Exch1Text) > 0 Then
                        sb.Append("Exchange1, ")
                    End If
                    If Len(GridSqText) > 0 Then
                        sb.Append("Locator1, ")
                    End If
                    If Len(MiscText) > 0 Then
                        sb.Append("MiscText, ")
                    End If
                    If Len(NameText) > 0 Then
                        sb.Append("Name, ")
                    End If
                    sb.Append("Sect as ExchData from CallHist where Call like @WildCardCall ")
                Case "NAME"
                    If Len(Exch1Text) > 0 Then
                        sb.Append("Exchange1, ")
                    End If
                    If Len(GridSqText) > 0 Then
                        sb.Append("Locator1, ")
                    End If
                    If Len(SectText) > 0 Then
                        sb.Append("Sect, ")
                    End If
                    If Len(MiscText) > 0 Then
                        sb.Append("MiscText, ")
                    End If
                    sb.Append("Name as ExchData from CallHist where Call like @WildCardCall ")
                Case "GRIDSQUARE"
                    If Len(Exch1Text) > 0 Then
                        sb.Append("Exchange1, ")
                    End If
                    If Len(SectText) > 0 Then
                        sb.Append("Sect, ")
                    End If
                    If Len(MiscText) > 0 Then
                        sb.Append("MiscText, ")
                    End If
                    If Len(NameText) > 0 Then
                        sb.Append("Name, ")
                    End If
                    sb.Append("Locator1 as ExchData from CallHist where Call like @WildCardCall ")
                Case "MISCTEXT"
                    If Len(Exch1Text) > 0 Then
                        sb.Append("Exchange1, ")
                    End If
                    If Len(GridSqText) > 0 Then
                        sb.Append("Locator1, ")
                    End If
                    If Len(SectText) > 0 Then
                        sb.Append("Sect, ")
                    End If
                    If Len(NameText) > 0 Then
                        sb.Append("Name, ")
                    End If
                    sb.Append("MiscText as ExchData from CallHist where Call like @WildCardCall ")
            End Select


            ' These parameters are added once and shared by every union part, because the later
            ' parts reuse the same parameter names.
            AddSqlParam(cmdList, "@WildCardCall", DbType.String, String.Format("{0}{1}{0}", wild1, Calltext))
            If Len(Exch1Text) > 0 Then
                sb.Append(" and Exchange1 like @WildCardExchange1")
                AddSqlParam(cmdList, "@WildCardExchange1", DbType.String, String.Format("{0}{1}{0}", wild1, Exch1Text))
            End If
            If Len(SectText) > 0 Then
                sb.Append(" and Sect like @WildCardSect")
                AddSqlParam(cmdList, "@WildCardSect", DbType.String, String.Format("{0}{1}{0}", wild1, SectText))
            End If
            If Len(NameText) > 0 Then
                sb.Append(" and Name like @WildCardName")
                AddSqlParam(cmdList, "@WildCardName", DbType.String, String.Format("{0}{1}{0}", wild1, NameText))
            End If
            If Len(GridSqText) > 0 Then
                sb.Append(" and Locator1 like @WildCardGridSquare")
                AddSqlParam(cmdList, "@WildCardGridSquare", DbType.String, String.Format("{0}{1}{0}", wild1, GridSqText))
            End If
            If Len(MiscText) > 0 Then
                sb.Append(" and MiscText like @WildCardMiscText")
                AddSqlParam(cmdList, "@WildCardMiscText", DbType.String, String.Format("{0}{1}{0}", wild1, MiscText))
            End If
            sb.Append(" Limit 100)")

            ' The second part matches SectText against State instead of Sect. State always takes
            ' the position Sect held in the first part, which keeps the column counts equal as
            ' Union requires. For example, target EXCHANGE1 gives "Sect, ..., Exchange1" first and
            ' "State, ..., Exchange1" here.
            If Len(SectText) > 0 Then
                sb.Append(" Union Select * From (Select Call,")
                Select Case TargetColumn
                    Case "EXCHANGE1"
                        If Len(GridSqText) > 0 Then
                            sb.Append("Locator1, ")
                        End If
                        sb.Append("State, ")
                        If Len(MiscText) > 0 Then
                            sb.Append("MiscText, ")
                        End If
                        If Len(NameText) > 0 Then
                            sb.Append("Name, ")
                        End If
                        sb.Append("Exchange1 as ExchData from CallHist where Call like @WildCardCall ")
                    Case "SECT"
                        If Len(Exch1Text) > 0 Then
                            sb.Append("Exchange1, ")
                        End If
                        If Len(GridSqText) > 0 Then
                            sb.Append("Locator1, ")
                        End If
                        If Len(MiscText) > 0 Then
                            sb.Append("MiscText, ")
                        End If
                        If Len(NameText) > 0 Then
                            sb.Append("Name, ")
                        End If
                        sb.Append("State as ExchData from CallHist where Call like @WildCardCall ")
                    Case "NAME"
                        If Len(Exch1Text) > 0 Then
                            sb.Append("Exchange1, ")
                        End If
                        If Len(GridSqText) > 0 Then
                            sb.Append("Locator1, ")
                        End If
                        sb.Append("State, ")
                        If Len(MiscText) > 0 Then
                            sb.Append("MiscText, ")
                        End If
                        sb.Append("Name as ExchData from CallHist where Call like @WildCardCall ")
                    Case "GRIDSQUARE"
                        If Len(Exch1Text) > 0 Then
                            sb.Append("Exchange1, ")
                        End If
                        sb.Append("State, ")
                        If Len(MiscText) > 0 Then
                            sb.Append("MiscText, ")
                        End If
                        If Len(NameText) > 0 Then
                            sb.Append("Name, ")
                        End If
                        sb.Append("Locator1 as ExchData from CallHist where Call like @WildCardCall ")
                    Case "MISCTEXT"
                        If Len(Exch1Text) > 0 Then
                            sb.Append("Exchange1, ")
                        End If
                        If Len(GridSqText) > 0 Then
                            sb.Append("Locator1, ")
                        End If
                        sb.Append("State, ")
                        If Len(NameText) > 0 Then
                            sb.Append("Name, ")
                        End If
                        sb.Append("MiscText as ExchData from CallHist where Call like @WildCardCall ")
                End Select

                ' Exchange1, Name, Locator1 and MiscText are guarded by the same Len checks that
                ' added their parameters above, so they reuse those bindings. Only @WildCardState
                ' is new.
                If Len(Exch1Text) > 0 Then
                    sb.Append(" and Exchange1 like @WildCardExchange1")
                End If
                sb.Append(" and State like @WildCardState")
                AddSqlParam(cmdList, "@WildCardState", DbType.String, String.Format("{0}{1}{0}", wild1, SectText))

                If Len(NameText) > 0 Then
                    sb.Append(" and Name like @WildCardName")
                End If
                If Len(GridSqText) > 0 Then
                    sb.Append(" and Locator1 like @WildCardGridSquare")
                End If
                If Len(MiscText) > 0 Then
                    sb.Append(" and MiscText like @WildCardMiscText")
                End If
                sb.Append(" Limit 100)")

            End If
            ' The third part matches the grid text against Locator2 instead of Locator1. Locator2
            ' sits in Locator1's position, so the column count again lines up with the first part.
            If Len(GridSqText) > 0 Then
                sb.Append(" Union Select * From (Select Call,")
                Select Case TargetColumn
                    Case "EXCHANGE1"
                        sb.Append("Locator2, ")
                        If Len(SectText) > 0 Then
                            sb.Append("Sect, ")
                        End If
                        If Len(MiscText) > 0 Then
                            sb.Append("MiscText, ")
                        End If
                        If Len(NameText) > 0 Then
                            sb.Append("Name, ")
                        End If
                        sb.Append("Exchange1 as ExchData from CallHist where Call like @WildCardCall ")
                    Case "SECT"
                        If Len(Exch1Text) > 0 Then
                            sb.Append("Exchange1, ")
                        End If
                        sb.Append("Locator2, ")
                        If Len(MiscText) > 0 Then
                            sb.Append("MiscText, ")
                        End If
                        If Len(NameText) > 0 Then
                            sb.Append("Name, ")
                        End If
                        sb.Append("Sect as ExchData from CallHist where Call like @WildCardCall ")
                    Case "NAME"
                        If Len(Exch1Text) > 0 Then
                            sb.Append("Exchange1, ")
                        End If
                        sb.Append("Locator2, ")
                        If Len(SectText) > 0 Then
                            sb.Append("Sect, ")
                        End If
                        If Len(MiscText) > 0 Then
                            sb.Append("MiscText, ")
                        End If
                        sb.Append("Name as ExchData from CallHist where Call like @WildCardCall ")
                    Case "GRIDSQUARE"
                        If Len(Exch1Text) > 0 Then
                            sb.Append("Exchange1, ")
                        End If
                        If Len(SectText) > 0 Then
                            sb.Append("Sect, ")
                        End If
                        If Len(MiscText) > 0 Then
                            sb.Append("MiscText, ")
                        End If
                        If Len(NameText) > 0 Then
                            sb.Append("Name, ")
                        End If
                        sb.Append("Locator2 as ExchData from CallHist where Call like @WildCardCall ")
                    Case "MISCTEXT"
                        If Len(Exch1Text) > 0 Then
                            sb.Append("Exchange1, ")
                        End If
                        sb.Append("Locator2, ")
                        If Len(SectText) > 0 Then
                            sb.Append("Sect, ")
                        End If
                        If Len(NameText) > 0 Then
                            sb.Append("Name, ")
                        End If
                        sb.Append("MiscText as ExchData from CallHist where Call like @WildCardCall ")
                End Select

                ' Sect, not State, is filtered here, so when both section and grid are given this
                ' part still needs a Sect match.
                If Len(Exch1Text) > 0 Then
                    sb.Append(" and Exchange1 like @WildCardExchange1")
                End If
                If Len(SectText) > 0 Then
                    sb.Append(" and Sect like @WildCardSect")
                End If
                If Len(NameText) > 0 Then
                    sb.Append(" and Name like @WildCardName")
                End If
                ' The pattern is the same as @WildCardGridSquare, but it is bound under its own
                ' name.
                sb.Append(" and Locator2 like @WildLocator2")
                AddSqlParam(cmdList, "@WildLocator2", DbType.String, String.Format("{0}{1}{0}", wild1, GridSqText))
                If Len(MiscText) > 0 Then
                    sb.Append(" and MiscText like @WildCardMiscText")
                End If
                sb.Append(" Limit 100)")
            End If

            Try
                ' CallHist is read from AdminDb, and its rows are appended after the DXLOG rows.
                ' Union deduplicates only within CallHist, so a pair found in both databases can
                ' appear twice in cList.
                rdr = AdminDb.ExecuteQuery(sb.ToString, cmdList)
                While rdr.Read
                    Dim wCall = Trim(CType(rdr("Call"), String))
                    Dim wExchangeData As String = Nothing
                    If Not IsDBNull(rdr("ExchData")) Then
                        wExchangeData = Trim(CType(rdr("ExchData"), String))
                    End If
                    cList.Add(New Tuple(Of String, String)(wCall, wExchangeData))
                End While
            Catch ex As Exception
                SharedCode.HandleError(ex, "", "", "")
            Finally
                ' CloseSQLiteDataReader takes the reader ByRef, so rdr is already Nothing
                ' afterwards.
                CloseSQLiteDataReader(rdr)
            End Try
        End If
        Return cList
    End Function

    ''' <summary>
    ''' Because rdr is ByRef, the caller's variable is cleared too. A second call on the same
    ''' variable is therefore a no-op.
    ''' </summary>
    Public Sub CloseSQLiteDataReader(ByRef rdr As SQLiteDataReader)
        If rdr IsNot Nothing Then
            rdr.Close()
            rdr = Nothing
        End If
    End Sub
    ''' <summary>
    ''' This method, DisposeSqliteAdapter and DisposeSqliteCommandBuilder all forward to
    ''' DisposeDisposableObject, which does the null check.
    ''' </summary>
    Public Sub DisposeSqliteCommand(ByRef cmd As SQLiteCommand)
        DisposeDisposableObject(cmd)
    End Sub

    Public Sub DisposeSqliteAdapter(ByRef adapter As SQLiteDataAdapter)
        DisposeDisposableObject(adapter)
    End Sub

    Public Sub DisposeSqliteCommandBuilder(ByRef builder As SQLiteCommandBuilder)
        DisposeDisposableObject(builder)
    End Sub
    ''' <summary>
    ''' Dispose runs only when a reference is present, so these helpers can be called
    ''' unconditionally from Finally blocks even if creation failed.
    ''' </summary>
    Public Sub DisposeDisposableObject(ByRef obj As IDisposable)
        If obj IsNot Nothing Then
            obj.Dispose()
            obj = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns every row of the current contest in ascending TS order. The open reader belongs to
    ''' the caller.
    ''' </summary>
    Public Function CurrentContestRdr() As SQLiteDataReader
        Dim cmd As String = String.Format("Select * from DXLog where {0} order by TS", Station.CurrentContest.SQLWhereString)
        Return DXLogDb.ExecuteQuery(cmd)
    End Function

    ''' <summary>
    ''' Same ordering as CurrentContestRdr, but limited to rows whose NetBiosName equals aComputer,
    ''' which is bound as a parameter.
    ''' </summary>
    Public Function CurrentStationRdr(aComputer As String) As SQLiteDataReader
        Dim cmdList As New List(Of SQLiteParameter)
        Dim cmd As String = String.Format("Select * from DXLog where {0} and NetBiosName = @NetBiosName order by TS", Station.CurrentContest.SQLWhereString)
        AddSqlParam(cmdList, "@NetBiosName", DbType.String, aComputer)
        Return DXLogDb.ExecuteQuery(cmd, cmdList)
    End Function

    Public Function CurrentComputers() As SQLiteDataReader
        ' Returns each distinct NetBiosName that has logged rows in the current contest, sorted by
        ' name.
        Dim cmd As String = String.Format("Select distinct NetBiosName from DXLog where {0} order by NetBiosName", Station.CurrentContest.SQLWhereString)
        Return DXLogDb.ExecuteQuery(cmd)
    End Function

    ''' <summary>
    ''' Only builds SQL text and never runs it. The result is "" for empty input with no focus grid,
    ''' for 1–2 character input, or when an exception occurs, because DupeSQL is set to "" before
    ''' the Try.
    ''' </summary>
    Friend Function DupeSQL(ByRef aString As String, Optional ByVal AllQSOs As Boolean = False) As String
        Dim aBuild As String = ""
        Dim aCallString As String = ""
        Dim whereCritTot As String = ""
        ' AllQSOs chooses between the full contest filter and the claimed-QSO filter.
        If AllQSOs Then
            ' Display all QSOs regardless of claimed bit.
            whereCritTot = Station.CurrentContest.SQLWhereString
        Else
            whereCritTot = Station.CurrentContest.ClaimedQSOSQLWhereString
        End If
        DupeSQL = ""

        Try
            ' Empty input searches by the focus contact's grid, and one or two characters return
            ' "" with no query. Three or more characters use either a LIKE pattern or the
            ' FindCalls list.
            Select Case Len(aString)
                Case 0
                    If Len(Station.FocusContact.GridSquare) > 0 Then
                        ' The grid is embedded as a quoted literal, so each single quote is
                        ' doubled. For example, grid FN31 yields "gridsquare like   '%FN31%'".
                        aBuild = "Select * from dxlog where gridsquare like   '%" & Replace(Station.FocusContact.GridSquare, "'", "''") & "%'" & " and " & whereCritTot
                    Else
                        Return ""
                    End If
                Case 1, 2
                    Return ""
                Case Else
                    If InStr(aString, "?") > 0 Or InStr(aString, "*") > 0 Then
                        ' User wildcards are translated to LIKE syntax before quotes are doubled.
                        ' For example, "K?AB*" becomes "K_AB%".
                        aBuild = String.Format("select * From DXLog WHERE {0} and call like '{1}'", whereCritTot, Replace(Replace(Replace(aString, "*", "%"), "?", "_"), "'", "''"))

                    Else
                        ' FindCalls output goes straight inside "in (...)", so it must already be
                        ' valid content for an SQL IN list.
                        aCallString = FindCalls(aString)
                        If Len(aCallString) > 0 Then
                            aBuild = "select * From DXLog " & " WHERE call in (" & aCallString & ")" & " and " & whereCritTot
                        Else
                            'if we didn't find any calls then punch back a bogus where clause.
                            aBuild = "Select * from dxlog where contestnr = 99999999"
                        End If
                    End If
            End Select

            ' For contest names starting with "WAE", a QTCMode of "QSO" keeps only rows whose
            ' Exchange1 is 'QSO'. Any other mode excludes those rows.
            If Left(Station.CurrentContest.Name, 3) = "WAE" Then
                If QTCMode = "QSO" Then
                    aBuild = aBuild & " and Exchange1 = 'QSO'"
                Else
                    aBuild = aBuild & " and Exchange1 <> 'QSO'"
                End If
            End If

            ' This branch is taken exactly when the contest name contains "QSOPARTY" or "VHF".
            ' Those contests sort newest first per call, without mode and band. Either way at most
            ' 50 rows are returned.
            If Station.CurrentContest.Name.Contains("QSOPARTY") Or Station.CurrentContest.Name.Contains("VHF") Then
                aBuild = aBuild & " ORDER BY contestnr, call, ts desc " & " limit 50"
            Else
                aBuild = aBuild & " ORDER BY contestnr, call, mode, band, ts " & " limit 50"
            End If
            ' The WAE filter must come before ORDER BY and limit, which have to close the
            ' statement. The early Return "" paths skip both.
            DupeSQL = aBuild
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Function

    Friend Function GetPriorContact(ct As Contact) As Contact
        Dim rdr As SQLiteDataReader = Nothing
        Dim aContact As New Contact
        Dim cmdList As New List(Of SQLiteParameter)
        AddSqlParam(cmdList, "@TS", DbType.String, uTS(ct.Timestamp))
        AddSqlParam(cmdList, "@NetBiosName", DbType.String, ct.NetBiosName)
        Try
            rdr = DXLogDb.ExecuteQuery(String.Format("Select * from DXLog where {0} and ts < @TS and NetBiosName = @NetBiosName order by TS Desc limit 1", Station.CurrentContest.SQLWhereString), cmdList)
            ' A Return inside Try still runs Finally, so the reader is closed on this early exit
            ' too.
            If rdr.Read = False Then Return Nothing
            aContact.FromRow(rdr, True)
        Finally
            CloseSQLiteDataReader(rdr)
        End Try
        Return aContact

    End Function

    Friend Function CTYDATVersionPrefix(Force As Boolean) As String
        ' The Static value persists across calls. It is "" until the first call with Force True,
        ' and later calls without Force return the cached prefix.
        Static rslt As String = ""

        If Force Then

            Dim ccls As New CountryClass
            ' Looks up the entry "VERSION" through CountryClass and keeps its CountryPrefix as the
            ' result.
            ccls.FindCountry("VERSION")
            rslt = ccls.CountryPrefix

        End If

        Return rslt

    End Function

    ''' <summary>
    ''' Returns the aStr column from the newest claimed row whose call equals aCall exactly. The
    ''' result is "" when no row matches and Nothing when an exception is handled.
    ''' </summary>
    Friend Function GetColumn(ByVal aCall As String, ByVal aStr As String) As String
        Dim rdr As SQLiteDataReader = Nothing
        Dim cmd As String
        Dim cmdList As New List(Of SQLiteParameter)
        GetColumn = ""
        Try
            ' aStr is spliced in as a column name because SQL parameters can bind only values, not
            ' identifiers. It must name an existing DXLog column.
            cmd = "Select Call, TS, " & aStr & " from DXLog where call = @Call and " _
                  & Station.CurrentContest.ClaimedQSOSQLWhereString & " order by ts desc"
            AddSqlParam(cmdList, "@Call", DbType.String, aCall)
            rdr = DXLogDb.ExecuteQuery(cmd, cmdList)
            If rdr.HasRows = False Then Return GetColumn
            rdr.Read()
            ' A NULL value comes back as "", since DBNull.ToString returns an empty string.
            Return rdr(aStr).ToString
        Catch ex As Exception

            SharedCode.HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(rdr)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Always returns a Contact object. If the current contest has no rows, that object is the new,
    ''' unfilled Contact, because LastContact is assigned before the query. Exceptions propagate
    ''' after the reader is closed.
    ''' </summary>
    Public Function LastContact() As Contact
        'should return a contact from the currently selected contest
        Dim aContact As New Contact
        Dim rdr As SQLiteDataReader = Nothing
        LastContact = aContact
        Try
            rdr = DXLogDb.ExecuteQuery("Select * from DXLog where " & Station.CurrentContest.SQLWhereString & " order by ts desc limit 1")
            If rdr.HasRows = False Then Exit Function
            rdr.Read()
            aContact.FromRow(rdr, True)
        Finally
            CloseSQLiteDataReader(rdr)
        End Try
    End Function

End Module
End Namespace
