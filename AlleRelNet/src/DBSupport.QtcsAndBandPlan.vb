' Answers questions about the contest log and rebuilds the stored band plan. Several queries
' filter by Station.CurrentContest, so they see only rows of the contest now selected.
' IsQTCSntRcvd decides whether a station has had enough QTCs exchanged, and QTCsToSend picks which
' logged QSOs may still be sent to it. The band plan routines load the CW, SSB and digital tables,
' apply stored overrides unless defaults are asked for, and write each table back to the lookup
' table under its own type.
Imports System.Linq
Imports AlleRel
Imports System.Data.SQLite
Imports AlleRel.SharedCode


Namespace AlleRel.Net
Partial Module DBSupport
    ''' <summary>
    ''' Returns False for an empty call. Calls starting with "Busy" return True, and so do
    ''' same-continent stations in WAERTTY contests. Any other call returns True only when its QTC
    ''' rows number at least QTCNumberForBandMap.
    ''' </summary>
    Public Function IsQTCSntRcvd(c) As Boolean

        Dim dr As SQLiteDataReader = Nothing

        Dim qtccount As Int32
        Dim sSql As String

        IsQTCSntRcvd = False

        TraceStart("IsQTCSntRcvd", TraceOption.TracePerformance)

        If c.CallSign = "" Then
            TraceEnd("IsQTCSntRcvd", TraceOption.TracePerformance)
            Exit Function
        End If

        If Mid(c.CallSign, 1, 4) = "Busy" Then
            IsQTCSntRcvd = True
            TraceEnd("IsQTCSntRcvd", TraceOption.TracePerformance)
            Exit Function
        End If

        If Left(Station.CurrentContest.Name, 7) = "WAERTTY" Then
            If Station.MyCountry.Continent = c.Country.Continent Then
                IsQTCSntRcvd = True
                TraceEnd("IsQTCSntRcvd", TraceOption.TracePerformance)
                Exit Function
            End If
        End If

        ' Single quotes are doubled so the call stays inside the SQL string literal.
        sSql = "select ts from DXLog where Call = '" & Replace(c.CallSign, "'", "''") & "' and " & Station.CurrentContest.SQLWhereString

        ' WAERTTY counts QTCs in both directions. Elsewhere, non-EU stations count SQTC rows and
        ' EU stations count RQTC rows.
        If Left(Station.CurrentContest.Name, 7) = "WAERTTY" Then
            sSql &= " and (Exchange1 = 'SQTC' or Exchange1 = 'RQTC') "
        Else
            If Station.MyCountry.Continent <> "EU" Then
                sSql &= " and Exchange1 = 'SQTC'"
            Else
                sSql &= " and Exchange1 = 'RQTC'"
            End If
        End If

        sSql &= Station.CurrentContest.DupeSqlString(c)

        Try

            dr = DXLogDb.ExecuteQuery(sSql)

            If dr.HasRows = False Then
                TraceEnd("IsQTCSntRcvd", TraceOption.TracePerformance)
                Exit Function
            End If

            IsQTCSntRcvd = True

            qtccount = 0
            Do While dr.Read
                qtccount += 1
            Loop

            ' If QTCNumberForBandMap is 3 and two rows match, qtccount is 2, which is below 3, so
            ' the result goes back to False.
            If qtccount < QTCNumberForBandMap Then
                IsQTCSntRcvd = False
            End If
        Finally
            CloseSQLiteDataReader(dr)
        End Try
        dr = Nothing
        TraceEnd("IsQTCSntRcvd", TraceOption.TracePerformance)
    End Function
    ''' <summary>
    ''' The QSOs that can still go to station c in QTCs (SQTC), oldest first: not made with c and
    ''' not sent before (a SQTC row with the QSO's call and number), no more than count and no more
    ''' than the 10 that c may receive in all.
    ''' </summary>
    Public Function QTCsToSend(ByVal c As Contact, ByVal count As Integer) As List(Of Contact)
        Dim lst As New List(Of Contact)
        Dim sent As Object = DXLogDb.ExecuteScalar("select count(*) from DXLog where " & Station.CurrentContest.SQLWhereString & " and Call = @Call and Exchange1 = 'SQTC'",
                                                   New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", c.CallSign)})
        ' Caps the request at the station's remaining allowance of 10. With 7 sent and count 5,
        ' Min(5, 3) gives 3. With 10 or more sent, the result is zero or less and an empty list
        ' comes back.
        count = Math.Min(count, 10 - CInt(Val(sent & "")))
        If count <= 0 Then Return lst
        ' The NOT EXISTS skips any QSO whose call and number already appear as RCV and NR in an
        ' SQTC row of the same ContestNR, whichever station received it. The QSOs of station c
        ' itself are excluded by Call <> @Call.
        Using dr As SQLiteDataReader = DXLogDb.ExecuteQuery("select * from DXLog as q where " & Station.CurrentContest.SQLWhereString & " and Exchange1 = 'QSO' and Call <> @Call" &
                                                            " and not exists (select 1 from DXLog as s where s.ContestNR = q.ContestNR and s.Exchange1 = 'SQTC' and s.RCV = q.Call and s.NR = q.NR)" &
                                                            " order by TS limit @Count",
                                                            New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", c.CallSign), New SQLiteParameter("@Count", count)})
            Do While dr.Read
                Dim q As New Contact
                q.FromRow(dr, False)
                lst.Add(q)
            Loop
        End Using
        Return lst
    End Function

    ''' <summary>
    ''' Looks up the base call of aCall in the Callsign table. Any exception is passed to
    ''' HandleError and gives False.
    ''' </summary>
    Public Function CheckCall(ByVal aCall As String) As Boolean

        Dim dr As SQLiteDataReader = Nothing
        Try
            TimeGetTime()

            Dim sSql As String
            sSql = "Select Call from Callsign where Call = '" & Replace(BaseCall(aCall), "'", "''") & "'"
            dr = CYRONEXDb.ExecuteQuery(sSql)
            Return dr.HasRows()
        Catch ex As Exception
            HandleError(ex, "", "", "")

        Finally
            CloseSQLiteDataReader(dr)
        End Try
        Return (False)
    End Function
    ''' <summary>
    ''' Counts the QSOs the contest claims. The single Read is enough because count(*) always yields
    ''' exactly one row.
    ''' </summary>
    Friend Function TotalQsInContest() As Integer
        Dim dr As SQLiteDataReader = Nothing
        Try
            dr = DXLogDb.ExecuteQuery("Select count(*) as cnt from DXLog where " & Station.CurrentContest.ClaimedQSOSQLWhereString)
            dr.Read()
            Return CInt(dr("Cnt"))
        Finally
            CloseSQLiteDataReader(dr)
        End Try

    End Function
    ''' <summary>
    ''' limit 1 stops the query at the first matching row, since only existence matters.
    ''' </summary>
    Friend Function CurrentContestHasRows() As Boolean
        Dim dr As SQLiteDataReader = Nothing
        Try
            dr = DXLogDb.ExecuteQuery("Select TS from dxlog where " & Station.CurrentContest.SQLWhereString & " limit 1")
            Return dr.HasRows()
        Finally
            CloseSQLiteDataReader(dr)
        End Try

    End Function
    ''' <summary>
    ''' Runs the caller's full SQL unchanged, so that SQL must return DXLog rows that
    ''' Contact.FromRow can read.
    ''' </summary>
    Friend Function DupeList(ByVal SQLString As String) As List(Of Contact)
        Dim lst As New List(Of Contact)
        Dim dr As SQLiteDataReader = Nothing
        Try
            dr = DXLogDb.ExecuteQuery(SQLString)
            Do While dr.Read
                Dim c As New Contact
                c.FromRow(dr, False)
                lst.Add(c)
            Loop
        Finally
            CloseSQLiteDataReader(dr)
        End Try
        Return lst
    End Function
    ''' <summary>
    ''' For each mode, defaults are loaded first, overrides are applied next unless WithDefaults is
    ''' set, and the result is saved last. Reversing these steps would overwrite overrides with
    ''' defaults.
    ''' </summary>
    Public Sub ReInitializeBandPlanTable(Optional WithDefaults As Boolean = False)
        LoadCWBands()
        If Not WithDefaults Then
            LoadBandOverrides("CWBANDS", CWBands)
        End If
        SaveCWBands()

        LoadSSBBands()
        If Not WithDefaults Then
            LoadBandOverrides("SSBBANDS", SSBBands)
        End If
        AdminDB.LookupTable.DeleteByType("SSBBANDS")
        ' Only rows 1 to 27 are written; row 0 is not stored.
        For i As Integer = 1 To 27
            AdminDB.LookupTable.InsertInto("SSBBANDS", CStr(SSBBands(i, 0)), CStr(SSBBands(i, 1)))
        Next

        LoadDigiBands()
        If Not WithDefaults Then
            LoadBandOverrides("DIGIBANDS", DigiBands)
        End If
        SaveDigiBands()
    End Sub
    Public Sub SaveCWBands()
        AdminDB.LookupTable.DeleteByType("CWBANDS")
        For i As Integer = 1 To 27
            AdminDB.LookupTable.InsertInto("CWBANDS", CStr(CWBands(i, 0)), CStr(CWBands(i, 1)))
        Next
    End Sub
    Public Sub SaveDigiBands()
        AdminDB.LookupTable.DeleteByType("DIGIBANDS")
        For i As Integer = 1 To 27
            ' Digital rows with an empty second column are left out, whereas the CW and SSB saves
            ' write every row from 1 to 27.
            If DigiBands(i, 1) <> Nothing Then
                AdminDB.LookupTable.InsertInto("DIGIBANDS", CStr(DigiBands(i, 0)), CStr(DigiBands(i, 1)))
            End If
        Next
    End Sub

End Module
End Namespace
