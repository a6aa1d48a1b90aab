' Answers multiplier and bonus questions by querying the contest log table DXLog. Each function
' starts from the current contest's claimed-QSO WHERE clause and adds filters for mode group,
' band, exchange or location, and a time cutoff. It then runs the SQL through
' AlleRelCommon.DXLogDb.ExecuteQuery and reads either a count or whether any rows came back. Text
' placed inside SQL literals has its single quotes doubled. Failures go to HandleError, and the
' function returns whatever it held at that point, which is usually False or 0.
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Module DBSupport

    ''' <summary>
    ''' Returns True when no matching earlier claimed contact exists, so the caller's state counts
    ''' as a new multiplier. AC, CP and PA expand to several sections; any other value is used as
    ''' the section itself. Band and mode filters follow the contest's rule for multiplier 1. If the
    ''' query fails, the result stays False.
    ''' </summary>
    Public Function IsMyStateQSOAMult(ByVal c As Object, ByVal MyQSOPartyState As String) As Boolean
        Dim results As Boolean = False
        Dim SqlCmd As String

        Try


            Dim SqlStr As String
            ' The multiplier rule is read once here; the Select below adds no filter for a value
            ' it does not list.
            Dim mpr As IContest.MultPer = AlleRelCommon.Station.CurrentContest.IsMultPer(1)

            Select Case MyQSOPartyState
                Case "AC"
                    SqlStr = "select ts from DXLog where " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and (Sect = 'NL' or Sect = 'PE' or Sect = 'NB' or Sect = 'NS')"
                Case "CP"
                    SqlStr = "select ts from DXLog where " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and (Sect = 'AB' or Sect = 'MB' or Sect = 'SK')"
                Case "PA"
                    SqlStr = "select ts from DXLog where " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and (Sect = 'EPA' or Sect = 'WPA')"
                Case Else
                    SqlStr = "select ts from DXLog where " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Sect = '" + Replace(MyQSOPartyState, "'", "''") + "'"
            End Select

            ' c is late-bound, so c.Timestamp, c.Freq and c.Mode are resolved at run time. Only a
            ' Contact gets a time cutoff; any other object is checked against the whole log.
            If TypeName(c) = "Contact" Then
                ' The cutoff is one second before the contact. For a contact at 12:00:05 this
                ' keeps rows with TS before 12:00:04, so the contact being scored does not match
                ' itself.
                SqlStr += " and TS < '" + uTS(DateAdd("s", -1, c.Timestamp)) + "' "
            End If

            Select Case mpr
                Case IContest.MultPer.Onceperband
                    SqlStr += " and band = " & uNum(BandFor(c.Freq))
                Case IContest.MultPer.Oncepermode
                    SqlStr += OncePerModeSql(c)
                Case IContest.MultPer.OncePerBandAndMode
                    ' Any mode ending in SB (USB or LSB) is treated as one sideband mode for the
                    ' band-and-mode rule.
                    If Microsoft.VisualBasic.Right(c.Mode, 2) = "SB" Then
                        SqlStr += " and band = " & uNum(BandFor(c.Freq)) & " and (Mode = 'USB' or Mode = 'LSB')"
                    Else
                        SqlStr += " and band = " & uNum(BandFor(c.Freq)) & " and Mode = '" & Replace(c.Mode, "'", "''") & "'"
                    End If

                ' Once-per-contest and always add no band or mode filter, so any earlier contact
                ' in the section blocks the multiplier.
                Case IContest.MultPer.OncePerContest
                Case IContest.MultPer.Always

            End Select

            SqlCmd = SqlStr

            Using reader As SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(SqlCmd)
                ' No rows means the section has not been worked under this rule yet.
                results = Not reader.HasRows
            End Using

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

        Return results

    End Function

    ''' <summary>
    ''' Counts claimed, point-scoring contacts with the comma-separated calls, running one query per
    ''' call. QsoLimitPerCall caps each call and TotalQsoLimit caps the sum; 0 means no cap for
    ''' either. Example: "W1AW, K1ABC" with a per-call limit of 1, where W1AW was worked 3 times and
    ''' K1ABC once, gives 2.
    ''' </summary>
    Public Function NumBonusQs(CallStr As String, Optional ByVal ModeStrSelect As Integer = 0,
                               Optional ByVal TotalQsoLimit As Integer = 0,
                               Optional ByVal FreqBand As Single = 0,
                               Optional ByVal QsoLimitPerCall As Integer = 0, Optional ByVal ExactCallsign As Boolean = True) As Integer
        Dim RetCnt As Integer = 0
        Dim Sqlcmd As String
        RetCnt = 0
        Try
            ' An empty list returns 0 without touching the database.
            If Len(CallStr) = 0 Then Exit Function

            ' Empty pieces, as from a trailing comma, become a query for an empty call.
            Dim calls() As String = Split(CallStr, ",")
            Dim call1 As String
            Dim i As Integer
            For Each call1 In calls
                call1 = Trim(call1)
                If ExactCallsign Then
                    ' With one value, IN behaves as equality, so only the exact call matches.
                    Sqlcmd = "Select call from dxlog where call in ('" + Replace(call1, "'", "''") + "') and " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0"
                Else
                    ' The inexact form also matches portable forms such as CALL/P through LIKE.
                    ' Any % or _ in the call acts as a wildcard here.
                    Sqlcmd = "Select call from dxlog where ((call = '" + Replace(call1, "'", "''") + "') OR (call like '" + Replace(call1, "'", "''") + "/%')) and " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0"
                End If

                ' Mode codes: 0 means no filter, 1 CW, 2 phone (USB/LSB/FM), 3 RTTY, 4
                ' PSK31/63/125, 5 RTTY plus PSK. Other values add no filter.
                Select Case ModeStrSelect
                    Case 0
                    Case 1 'CW
                        Sqlcmd = Sqlcmd + " and Mode = 'CW' "
                    Case 2 'Fone
                        Sqlcmd = Sqlcmd + " and (Mode = 'USB' or Mode = 'LSB' or Mode = 'FM')"
                    Case 3 'Rtty
                        Sqlcmd = Sqlcmd + " and Mode = 'RTTY' "
                    Case 4 'PSK
                        Sqlcmd = Sqlcmd + " and (Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
                    Case 5 'Rtty & PSK
                        Sqlcmd = Sqlcmd + " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
                End Select

                ' FreqBand is a frequency that BandFor turns into the band number stored in the
                ' log; 0 skips the band filter.
                If FreqBand > 0 Then Sqlcmd += " and band = " & uNum(BandFor(FreqBand))

                Using reader As SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(Sqlcmd)
                    If reader.HasRows Then
                        ' The per-call counter restarts for each call, so the limit applies to
                        ' each call separately.
                        i = 0
                        While reader.Read()
                            If QsoLimitPerCall = 0 Then
                                RetCnt += 1
                            Else
                                i += 1
                                RetCnt += 1
                                ' Stops reading this call's rows once it reaches its limit; later
                                ' calls still count.
                                If i >= QsoLimitPerCall Then Exit While
                            End If
                        End While
                    End If
                End Using
            Next
            ' Example: three calls contribute 4 with TotalQsoLimit 3, so 3 is returned.
            If TotalQsoLimit > 0 And RetCnt > TotalQsoLimit Then RetCnt = TotalQsoLimit
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return RetCnt
    End Function

    ''' <summary>
    ''' Counts claimed, point-scoring contacts for each comma-separated exchange. The exchange is
    ''' matched against Exchange1, or against RoverLocation when UseSentExch is set. The default
    ''' timestamp of 1/1/1900 means no time cutoff. Per-exchange and total limits apply as in
    ''' NumBonusQs.
    ''' </summary>
    Public Function NumBonusQsExch(Exchanges As String, Optional ByVal ModeStrSelect As Integer = 0,
                                   Optional ByVal TotalQsoLimit As Integer = 0,
                                   Optional ByVal FreqBand As Single = 0,
                                   Optional ByVal QsoLimitPerExch As Integer = 0,
                                   Optional UseSentExch As Boolean = False,
                                   Optional TimeStamp As DateTime = #1/1/1900#) As Integer

        Dim RetCnt As Integer = 0
        Dim Sqlcmd As String
        Try
            If Len(Exchanges) = 0 Then Exit Function

            Dim exch() As String = Split(Exchanges, ",")
            Dim exch1 As String
            Dim i As Integer
            For Each exch1 In exch
                exch1 = Trim(exch1)
                If UseSentExch Then
                    Sqlcmd = "Select count(*) as NumQsos from dxlog where RoverLocation = ('" + Replace(exch1, "'", "''") + "') and " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0"
                Else
                    Sqlcmd = "Select count(*) as NumQsos from dxlog where Exchange1 = ('" + Replace(exch1, "'", "''") + "') and " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0"
                End If

                Select Case ModeStrSelect
                    Case 0
                    Case 1 'CW
                        Sqlcmd = Sqlcmd + " and Mode = 'CW' "
                    Case 2 'Fone
                        Sqlcmd = Sqlcmd + " and (Mode = 'USB' or Mode = 'LSB' or Mode = 'FM')"
                    Case 3 'Rtty
                        Sqlcmd = Sqlcmd + " and Mode = 'RTTY' "
                    Case 4 'PSK
                        Sqlcmd = Sqlcmd + " and (Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
                    Case 5 'Rtty & PSK
                        Sqlcmd = Sqlcmd + " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
                End Select

                If FreqBand > 0 Then Sqlcmd += " and band = " & uNum(BandFor(FreqBand))

                If TimeStamp <> #1/1/1900# Then
                    Sqlcmd = Sqlcmd + " And TS < '" & uTS(DateAdd("s", -1, TimeStamp)) & "'"
                End If

                Using reader As SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(Sqlcmd)
                    ' count(*) always returns exactly one row, so reading without checking HasRows
                    ' is sound.
                    reader.Read()
                    i = reader("NumQsos")
                    If QsoLimitPerExch = 0 Then
                        RetCnt += i
                    Else
                        ' Example: 5 contacts with a per-exchange limit of 2 add 2 to the total.
                        If i > QsoLimitPerExch Then
                            RetCnt += QsoLimitPerExch
                        Else
                            RetCnt += i
                        End If
                    End If
                End Using
            Next
            If TotalQsoLimit > 0 And RetCnt > TotalQsoLimit Then RetCnt = TotalQsoLimit
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return RetCnt
    End Function

    ''' <summary>
    ''' Counts distinct RoverLocation values among claimed, point-scoring contacts. When MinQsoCount
    ''' is 2 or more, a location counts only if it has at least that many contacts. Example: with
    ''' MinQsoCount 3, location A with 5 contacts and location B with 2 give 1.
    ''' </summary>
    Public Function NumBonusCounties(MinQsoCount As Integer) As Integer
        Dim NumCounties As Integer
        Dim Sqlcmd As String
        Dim RCount As Integer = 0
        NumCounties = 0
        Try
            Sqlcmd = "Select distinct RoverLocation from DXLOG where " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0"

            Using reader As SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(Sqlcmd)
                If reader.HasRows Then
                    ' A minimum below 2 is met by any location that appears, so the distinct rows
                    ' are just counted.
                    If MinQsoCount < 2 Then
                        While reader.Read()
                            RCount += 1
                        End While
                        NumCounties = RCount
                    Else
                        NumCounties = 0
                        While reader.Read()
                            ' This runs a second query while the outer reader is still open, one
                            ' query per location. A null location reads back as empty text here.
                            Sqlcmd = "Select count(*) as X from dxlog where RoverLocation = '" & Replace(reader("RoverLocation").ToString(), "'", "''") & "' and " & AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() & " and Points > 0"
                            Using rdr As SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(Sqlcmd)
                                rdr.Read()
                                If rdr("X") >= MinQsoCount Then
                                    NumCounties += 1
                                End If
                            End Using
                        End While
                    End If
                End If
            End Using

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return NumCounties
    End Function

    ''' <summary>
    ''' Looks at earlier claimed contacts whose RoverLocation equals Exchange. It returns True if
    ''' any of them was flagged as multiplier 1 (IsCheckMult1 = 0, which also requires Exchange1 to
    ''' equal Exchange) or as multiplier 2 (any other value). It returns False when no contacts
    ''' match, when Exchange is empty, or on error.
    ''' </summary>
    Public Function IsQSOMult1Mult2(Exchange As String, IsCheckMult1 As Integer,
                                    TimeStamp As Date,
                                    Optional ByVal ModeStrSelect As Integer = 0) As Boolean
        Try
            If Exchange.Length = 0 Then Exit Function
            Dim Sqlcmd As String = "Select count(*) as NumQsos, sum(isMultiplier1) as M1, sum(isMultiplier2) as M2 from dxlog where RoverLocation = ('" + Replace(Exchange, "'", "''") + "') and " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0 "
            If IsCheckMult1 = 0 Then
                Sqlcmd += " and Exchange1 = ('" & Replace(Exchange, "'", "''") & "')"
            End If

            Select Case ModeStrSelect
                Case 0
                Case 1 'CW
                    Sqlcmd += " and Mode = 'CW' "
                Case 2 'Fone
                    Sqlcmd += " and (Mode = 'USB' or Mode = 'LSB' or Mode = 'FM')"
                Case 3 'Rtty
                    Sqlcmd += " and Mode = 'RTTY' "
                Case 4 'PSK
                    Sqlcmd += " and (Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
                Case 5 'Rtty & PSK
                    Sqlcmd += " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
            End Select

            ' Unlike NumBonusQsExch, the time cutoff is always applied here.
            Sqlcmd += " And TS < '" & uTS(DateAdd("s", -1, TimeStamp)) & "'"

            Using reader As SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(Sqlcmd)
                reader.Read()
                ' NumQsos is checked first because sum() over zero rows gives NULL, not 0.
                If reader("NumQsos") = 0 Then
                    IsQSOMult1Mult2 = False
                    Exit Function
                End If
                If IsCheckMult1 = 0 Then
                    If reader("M1") > 0 Then
                        IsQSOMult1Mult2 = True
                        Exit Function
                    End If
                Else
                    If reader("M2") > 0 Then
                        IsQSOMult1Mult2 = True
                        Exit Function
                    End If
                End If
                IsQSOMult1Mult2 = False
            End Using

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Function

    ''' <summary>
    ''' Counts earlier claimed, point-scoring contacts flagged as multiplier 1. A blank or
    ''' whitespace-only location counts across the whole log; otherwise only rows with that
    ''' RoverLocation are counted. Mode codes match NumBonusQs.
    ''' </summary>
    Public Function GetNumMults(SntLocation As String, TimeStamp As Date,
                                ModeStrSelect As Integer) As Integer

        Dim Count As Integer = 0
        Dim SqlCmd As String

        Try

            If SntLocation.Trim.Length = 0 Then
                SqlCmd = "Select count(*) as NumMults from dxlog where " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " And Points > 0 "
            Else
                SqlCmd = "Select count(*) As NumMults from dxlog where RoverLocation = ('" + Replace(SntLocation, "'", "''") + "') and " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0 "
            End If

            Select Case ModeStrSelect
                Case 0
                Case 1 'CW
                    SqlCmd += " and Mode = 'CW' "
                Case 2 'Fone
                    SqlCmd += " and (Mode = 'USB' or Mode = 'LSB' or Mode = 'FM')"
                Case 3 'Rtty
                    SqlCmd += " and Mode = 'RTTY' "
                Case 4 'PSK
                    SqlCmd += " and (Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
                Case 5 'Rtty & PSK
                    SqlCmd += " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
            End Select

            SqlCmd += " And isMultiplier1 = 1 and (TS < '" & uTS(DateAdd("s", -1, TimeStamp)) & "')"

            Using reader As SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(SqlCmd)
                reader.Read()
                Count = reader("NumMults")
            End Using

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return Count

    End Function

    ''' <summary>
    ''' Builds the mode clause for once-per-mode multipliers. USB, LSB and FM are grouped as one
    ''' phone mode. The listed digital modes and CW use the contest's DigitalModeSqlString when it
    ''' returns text, and an exact mode match otherwise. Any other mode is matched exactly.
    ''' </summary>
    Public Function OncePerModeSql(c As Object) As String
        Dim Response As String

        Select Case c.Mode
            Case "USB", "LSB", "FM"
                Response = " and (Mode = 'USB' or Mode = 'LSB' or Mode = 'FM')"
            Case "RTTY", "PSK31", "PSK63", "PSK125", "CW", "FT8"
                If AlleRelCommon.Station.CurrentContest.DigitalModeSqlString(c) = "" Then
                    Response = " and Mode = '" & Replace(c.Mode, "'", "''") & "'"
                Else
                    Response = AlleRelCommon.Station.CurrentContest.DigitalModeSqlString(c)
                End If
            Case Else
                Response = " and Mode = '" & Replace(c.Mode, "'", "''") & "'"
        End Select

        Return Response

    End Function

    ''' <summary>
    ''' The spot version also puts PH into the phone group. For exact matches it uses SelectedMode
    ''' rather than the spot's own mode.
    ''' </summary>
    Public Function OncePerModeSql(c As PacketSpot, SelectedMode As String) As String
        Dim Response As String

        Select Case c.Mode
            Case "USB", "LSB", "FM", "PH"
                Response = " and (Mode = 'USB' or Mode = 'LSB' or Mode = 'FM')"
            Case "RTTY", "PSK31", "PSK63", "PSK125", "CW", "FT8"
                If AlleRelCommon.Station.CurrentContest.DigitalModeSqlString(c) = "" Then
                    Response = " and Mode = '" & Replace(SelectedMode, "'", "''") & "'"
                Else
                    Response = AlleRelCommon.Station.CurrentContest.DigitalModeSqlString(c)
                End If
            Case Else
                Response = " and Mode = '" & Replace(SelectedMode, "'", "''") & "'"
        End Select

        Return Response

    End Function

    ''' <summary>
    ''' Counts claimed, point-scoring rows flagged as multiplier 1, optionally limited to one band
    ''' and to contacts before the timestamp; 1/1/1900 skips the cutoff. The result stays 0 on
    ''' error.
    ''' </summary>
    Public Function NumCtyMultsInLog(Timestamp As Date, Optional ByVal FreqBand As Single = 0) As Integer
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

        Dim reader As SQLiteDataReader = Nothing
        NumCtyMultsInLog = 0
        Try
            Dim sqlstr As String = "Select Count(*) as rowcnt from DXLOG where " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0 and isMultiplier1 = 1"

            If FreqBand > 0 Then sqlstr += " and band = " & uNum(BandFor(FreqBand))

            If Timestamp <> #1/1/1900# Then
                sqlstr += " And TS < '" & uTS(DateAdd("s", -1, Timestamp)) & "'"
            End If

            reader = AlleRelCommon.DXLogDb.ExecuteQuery(sqlstr)
            reader.Read()
            Return reader("rowcnt")

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' Finally closes the reader on both the return path and the error path, which is why
            ' the reader is declared outside the Try.
            CloseSQLiteDataReader(reader)
        End Try

    End Function

    ''' <summary>
    ''' Counts distinct country prefixes worked before the timestamp, leaving out K, VE, KH6 and KL.
    ''' </summary>
    Public Function NumDXMultsInLog(Timestamp As Date) As Integer
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

        Dim reader As SQLiteDataReader = Nothing
        NumDXMultsInLog = 0
        Try
            Dim sqlstr As String = "Select Count(*) as rowcnt from (Select Distinct CountryPrefix from DXLOG where " + AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString() + " and Points > 0 and CountryPrefix <> 'K' and CountryPrefix <> 'VE' and CountryPrefix <> 'KH6'  and CountryPrefix <> 'KL' and TS < '" & uTS(DateAdd("s", -1, Timestamp)) & "')"
            reader = AlleRelCommon.DXLogDb.ExecuteQuery(sqlstr)
            reader.Read()
            Return reader("rowcnt")

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(reader)
        End Try

    End Function

    ''' <summary>
    ''' Inspects the contest's digital-mode clause built for a blank Contact. An empty clause
    ''' returns 0. Otherwise the result starts at -1 and gains 1 for each of CW, RTTY and PSK found,
    ''' ignoring case. Example: a clause naming RTTY and PSK gives 1, and the possible range is -1
    ''' to 2.
    ''' </summary>
    Public Function DigitalModeRule() As Integer
        Dim Sqlstr As String = AlleRelCommon.Station.CurrentContest.DigitalModeSqlString(New Contact)
        If Sqlstr = "" Then Return 0
        DigitalModeRule = -1
        If InStr(1, Sqlstr, "CW", CompareMethod.Text) > 0 Then DigitalModeRule += 1
        If InStr(1, Sqlstr, "RTTY", CompareMethod.Text) > 0 Then DigitalModeRule += 1
        If InStr(1, Sqlstr, "PSK", CompareMethod.Text) > 0 Then DigitalModeRule += 1
    End Function

End Module
End Namespace
