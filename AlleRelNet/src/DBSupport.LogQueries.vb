Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Module DBSupport

    ''' <summary>The call history row of a call (Admin database, CallHist table).</summary>
    Public Function CallHistRecordset(ByVal aCall As String) As SQLiteDataReader
        Return AdminDb.ExecuteQuery("Select * from CallHist where Call = @Call", New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", aCall)})
    End Function

    ''' <summary>The contest number a new contest instance takes: one above the highest in use.</summary>
    Public Function NextContestNR(Optional ByVal unused As String = "") As Integer
        Dim highest As Object = DXLogDb.ExecuteScalar("Select max(ContestNR) from ContestInstance", New List(Of SQLiteParameter))
        Return If(highest Is Nothing OrElse IsDBNull(highest), 0, CInt(highest)) + 1
    End Function

    Public Function NumberOfContacts(ByVal contestNr As Integer) As Integer
        Dim n As Object = DXLogDb.ExecuteScalar("Select count(*) from DXLog where ContestNR = @ContestNR",
                                                New List(Of SQLiteParameter) From {New SQLiteParameter("@ContestNR", contestNr)})
        Return If(n Is Nothing OrElse IsDBNull(n), 0, CInt(n))
    End Function

    ''' <summary>How often the call was logged in the current contest before the time.</summary>
    Public Function NumberOfContactsForCallsign(ByVal aCall As String, ByVal before As Date) As Integer
        Dim n As Object = DXLogDb.ExecuteScalar("Select count(*) from DXLog where ContestNR = @ContestNR and Call = @Call and TS < @TS",
                                                New List(Of SQLiteParameter) From {
                                                    New SQLiteParameter("@ContestNR", Station.CurrentContestInstance.ContestNR),
                                                    New SQLiteParameter("@Call", aCall), New SQLiteParameter("@TS", uTS(before))})
        Return If(n Is Nothing OrElse IsDBNull(n), 0, CInt(n))
    End Function

    ''' <summary>
    ''' The abbreviation a lookup list gives for a key, the reverse of ValidateInLookup; "" when
    ''' the key is not in the list.
    ''' </summary>
    Public Function ReverseValidateInLookup(ByVal Typ As String, ByVal key As String, Optional ByVal SubType As String = "") As String
        Dim sql As String = "Select Abbreviation from lookup where Type = @Type and Key = @Key"
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Type", UCase(Typ)), New SQLiteParameter("@Key", key)}
        If Len(SubType) > 0 Then
            sql &= " and SubType = @SubType"
            p.Add(New SQLiteParameter("@SubType", UCase(SubType)))
        End If
        Dim abbreviation As Object = AdminDb.ExecuteScalar(sql, p)
        Return If(abbreviation Is Nothing OrElse IsDBNull(abbreviation), "", CStr(abbreviation))
    End Function

    ''' <summary>
    ''' The score of the current contest by band and mode (WAE: and QSO type), and a total row
    ''' (band 900000000, mode "Both"), with the columns ScoreRow.FromRow reads. Dupes do not count;
    ''' unclaimed QSOs count only with IsIncludeUnclaimed.
    ''' </summary>
    Public Function ScoreRecordset(ByVal IsIncludeUnclaimed As Boolean) As SQLiteDataReader
        Dim isWAE As Boolean = Station.CurrentContest.IsWAE
        Dim sums As String = "sum(IsMultiplier1) as m1, sum(IsMultiplier2) as m2, sum(IsMultiplier3) as m3, " &
                             "count(*) as TotalContacts, sum(Points) as TotalPoints from DXLog " &
                             "where ContestNR = @ContestNR and ifnull(ContactType, '') <> 'D'" &
                             If(IsIncludeUnclaimed, "", " and CLAIMEDQSO = 1")
        Dim sql As String = "Select Band, Mode as strmode" & If(isWAE, ", Exchange1", "") & ", " & sums &
                            " group by Band, Mode" & If(isWAE, ", Exchange1", "") &
                            " union all Select 900000000 as Band, 'Both' as strmode" & If(isWAE, ", 'All' as Exchange1", "") & ", " & sums
        Return DXLogDb.ExecuteQuery(sql, New List(Of SQLiteParameter) From {New SQLiteParameter("@ContestNR", Station.CurrentContestInstance.ContestNR)})
    End Function

    ''' <summary>Shows in the status bar how many QTCs went to and came from the call (WAE).</summary>
    Public Sub ShowTotalQTCs(ByVal aCall As String, Optional ByVal prefix As String = "")
        If Len(Trim(aCall)) = 0 Then Return
        Dim p As New List(Of SQLiteParameter) From {
            New SQLiteParameter("@ContestNR", Station.CurrentContestInstance.ContestNR), New SQLiteParameter("@Call", aCall)}
        Dim sent As Object = DXLogDb.ExecuteScalar("Select count(*) from DXLog where ContestNR = @ContestNR and Call = @Call and Exchange1 = 'SQTC'", p)
        Dim received As Object = DXLogDb.ExecuteScalar("Select count(*) from DXLog where ContestNR = @ContestNR and Call = @Call and Exchange1 = 'RQTC'", p)
        ShowStatus(String.Format("{0}QTCs with {1}: {2} sent, {3} received", prefix, aCall, CInt(If(sent, 0)), CInt(If(received, 0))), False, False, 1, False)
    End Sub

End Module
End Namespace
