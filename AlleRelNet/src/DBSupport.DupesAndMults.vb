' Decides whether a station is a duplicate or a new multiplier by building SQL against the DXLog
' table and checking whether any earlier matching row exists. Each check asks the current contest
' for its own WHERE fragments (dupe, multiplier and claimed-QSO filters), adds band, mode,
' rover-location and time limits, and then runs the query through DXLogDb. Positive dupe results
' and "already worked" multiplier results are kept in singleton caches keyed by the query text
' without its time filters. The caches are read only when the contact's timestamp is within one
' second of GMT(), so older contacts are always queried. Two helpers list the band and mode pairs
' already logged and let the user pick a database file.
Imports System.Data.SQLite
Imports System.Text
Imports NorveNix
Imports AlleRel.Net.AlleRelCommon

Namespace AlleRel.Net
Partial Module DBSupport

    ''' <summary>
    ''' Each flag is set once the matching IsMultiplier, IsMultiplierTwo or IsMultiplierThree has
    ''' logged a search string that contains a doubled quote, so that error is logged at most once;
    ''' nothing in this file clears them.
    ''' </summary>
    Dim MultSearchStringErrorShown As Boolean
    Dim MultSearchStringErrorShown2 As Boolean
    Dim MultSearchStringErrorShown3 As Boolean

    ''' <summary>
    ''' Returns True when an earlier qualifying row exists for this call. An empty call, or a
    ''' Contact whose exchange is SQTC or RQTC, is never a dupe, and a call beginning with "Busy"
    ''' always is. The Calls list lets a never-seen call without "/" leave before any SQL runs.
    ''' </summary>
    Public Function IsDuplicate(c As Object) As Boolean
        Dim sb As StringBuilder = Nothing
        ' Each Exit Function below returns this False.
        IsDuplicate = False
        If c.CallSign = "" Then Exit Function

        If TypeName(c) = "Contact" Then
            If c.Exchange1 = "SQTC" Then Exit Function
            If c.Exchange1 = "RQTC" Then Exit Function
        End If

        'Test for SCP Busy
        If "Busy" = Mid(c.CallSign, 1, 4) Then
            Return True
        End If

        If Station.CurrentContest.IsAllDupesAllowed Then Return False
        If IsNothing(Calls) Then Exit Function

        If Not c.callsign.contains("/") Then              ' if callsign has a "/" in it, then don't accelerate by checking the Calls list
            If Not Calls.Contains(c.callsign) Then Exit Function      ' If we haven't seen the call before, we can quick get out.
        End If

        ' From here, it's a full knock-em-dead search for a dupe.
        Dim where_block As String
        ' DupeSqlString may return one of three things: a whole query after the 8-character marker
        ' "SqlStr= ", the bare marker meaning the default call-only query, or an extra fragment
        ' appended after the band and mode terms. With the marker, no band, mode or WAE terms are
        ' added.
        where_block = Station.CurrentContest.DupeSqlString(c)
        sb = New StringBuilder

        If Left(where_block, 8) = "SqlStr= " Then
            If Len(where_block) > 8 Then
                sb.Append(Mid(where_block, 9))
            Else
                ' Single quotes in the call are doubled so the value stays inside the SQL string
                ' literal.
                sb.AppendFormat("select * from DXLog where {0} and Call = '{1}' ", Station.CurrentContest.ClaimedQSOSQLWhereString, Replace(CStr(c.CallSign), "'", "''"))
            End If
        Else
            sb.AppendFormat("select * from DXLog where {0} and Call = '{1}'", Station.CurrentContest.ClaimedQSOSQLWhereString, Replace(CStr(c.CallSign), "'", "''"))

            'NOTE: This is very likely obsolete code.  CQ WW doesn't seem to use this anymore. 
            'This needs some research to determine if the case WAE, WAEDIGI, CQWWDIGI, WPX is necessary
            If Left(Station.CurrentContest.Name, 3) = "WAE" Then
                sb.Append(" and Exchange1 = 'QSO'")
            End If

            ' Select Case True runs only the first true case. An each-band contest therefore never
            ' gets mode terms, and the mixed or digital each-band-mode case has to stay above the
            ' plain each-band-mode case or it would never run.
            Select Case True
                Case Station.CurrentContest.IsEachBand = True
                    sb.AppendFormat(" and band = {0}", uNum(BandFor(c.Freq)))
                Case Station.CurrentContest.IsEachBandMode = True And IsModeCatgryMixedOrDigital()
                    'NOTE: This section is ONLY hit for FTDIGI and WPXCW
                    If Right(c.Mode, 2) = "SB" Or c.Mode = "FM" Then
                        sb.AppendFormat(" and band = {0} and (Mode = 'USB' or Mode = 'LSB' or Mode = 'FM')", uNum(BandFor(c.Freq)))
                    Else
                        ' With no digital-mode fragment from the contest the exact mode must
                        ' match; otherwise that fragment replaces the mode term.
                        If Station.CurrentContest.DigitalModeSqlString(c) = "" Then
                            sb.AppendFormat(" and band = {0} and Mode = '{1}'", uNum(BandFor(c.Freq)), Replace(CStr(c.Mode), "'", "''"))
                        Else
                            sb.AppendFormat(" and band = {0}{1}", uNum(BandFor(c.Freq)), Station.CurrentContest.DigitalModeSqlString(c))
                        End If
                    End If
                Case Station.CurrentContest.IsEachBandMode = True
                    sb.AppendFormat(" and band = {0}", uNum(BandFor(c.Freq)))
            End Select

            sb.Append(where_block)
        End If

        ' cacheKey is the cache key. It gets the same fragments as sb except the TS filters, so it
        ' does not depend on the contact's time.
        Dim cacheKey = New StringBuilder
        Dim useCache As Boolean = True
        cacheKey.Append(sb.ToString)

        Select Case TypeName(c)

            Case "PacketSpot"
                ' A spot is matched against the station's current RoverQTH, while a Contact below
                ' uses its own RoverLocation. Both filters apply only when a RoverQTH is set, and
                ' both go into the cache key because they change which rows count.
                If Station.CurrentContestInstance.IsRoverMode Then
                    If Len(Station.RoverQTH) > 0 Then
                        Dim fragment As String
                        fragment = String.Format(" and RoverLocation = '{0}'", Replace(Station.RoverQTH, "'", "''"))
                        sb.Append(fragment)
                        cacheKey.Append(fragment)
                    End If
                End If

            Case "Contact"
                'Protect from rover location differences.
                If Station.CurrentContestInstance.IsRoverMode Then
                    If Len(Station.RoverQTH) > 0 Then
                        Dim fragment As String
                        fragment = String.Format(" and RoverLocation = '{0}'", Replace(CStr(c.RoverLocation), "'", "''"))    ' specific RoverLocation required
                        sb.Append(fragment)
                        cacheKey.Append(fragment)
                    End If
                End If

                Dim r As Contact = c
                ' Only a contact stamped within one second of GMT() may use the cache. A contact
                ' stamped ten minutes ago skips it, because a cached dupe could come from rows
                ' logged after that contact.
                Dim time_diff = r.Timestamp - GMT()
                If System.Math.Abs(time_diff.TotalSeconds) > 1 Then
                    useCache = False
                End If
                ' Only rows at least one second older than the contact count, so a row stored with
                ' this contact's own timestamp never makes it a dupe of itself.
                sb.AppendFormat(" and TS < '{0}' ", uTS(DateAdd(DateInterval.Second, -1, r.Timestamp)))

        End Select

        ' Any value other than this default means dupes were reset. Caching is turned off because
        ' the cache key carries none of the reset windows added below.
        If ResetDupesTime <> #1/1/1900# Then
            ' hmm. this may be one or two lines of code that we need to put in to
            ' enable dupe reset during a contest (right now it is unreliable)

            useCache = False

            If TypeName(c) = "Contact" Then
                ' A contact after the reset is checked only against rows logged since the reset.
                If c.Timestamp > ResetDupesTime Then
                    sb.AppendFormat(" and TS > '{0}'", uTS(ResetDupesTime))
                Else
                    ' For a contact before the reset, step back from ResetDupesTime in
                    ' TourDurationMin-minute slices until the slice holding the contact is found,
                    ' then search only that slice. Example: reset at 12:00, tour of 60 minutes,
                    ' contact at 10:30: e_date moves to 11:00 and then 10:00, so the window is
                    ' 10:00 to 11:00.
                    Dim e_date As Date = ResetDupesTime
                    Dim s_date As Date = e_date
                    Do While c.Timestamp < e_date
                        s_date = e_date
                        e_date = DateAdd(DateInterval.Minute, -TourDurationMin, e_date)
                    Loop
                    sb.AppendFormat(" and TS > '{0}'", uTS(e_date))
                    sb.AppendFormat(" and TS < '{0}'", uTS(s_date))
                End If
            End If

            ' A spot is compared only with rows logged after the reset.
            If TypeName(c) = "PacketSpot" Then
                sb.AppendFormat(" and TS > '{0}'", uTS(ResetDupesTime))
            End If
        End If

        ' All dupe contest use Call as part of their sort order.  So more often
        ' than not choosing this sort order will allow the SQLite indexes to improve performance
        '
        Dim sort_order As String = " Order by contestnr, call"
        ' The same suffix goes on both, so the cache key keeps the shape of the query.
        cacheKey.Append(sort_order)
        sb.Append(sort_order)

        ' A cache hit means this key was already found to be a dupe, so the database is skipped.
        ' Only positive results are stored, so a call that was not a dupe is queried again next
        ' time.
        Dim dup_cache As IsDupeCache = IsDupeCache.GetInstance
        If useCache AndAlso dup_cache.WasCachedBefore(cacheKey.ToString) Then
            Return True
        End If

        Dim retval As Boolean
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(sb.ToString)
            ' Any matching row at all makes the contact a dupe.
            retval = rdr.HasRows
        End Using

        If useCache Then
            If retval Then
                dup_cache.AddToCache(cacheKey.ToString)
            End If
        End If

        Return retval

    End Function

    ''' <summary>
    ''' Returns True when no earlier qualifying contact matches the contest's first multiplier
    ''' fragment. Calls starting with "@" are never multipliers. It counts rows instead of testing
    ''' HasRows so that the RSGBBERU rule below can use the count.
    ''' </summary>
    Public Function IsMultiplier(c As Object) As Boolean
        If Left(c.callsign, "@".Length) = "@" Then Return False

        IsMultiplier = False
        Dim sb As StringBuilder = Nothing
        With Station.CurrentContest
            Dim mult_per As IContest.MultPer = .IsMultPer(1)
            Dim multstring As String = .MultSqlString(c)
            ' A doubled quote in the fragment is logged once as a suspect search string, but the
            ' check still goes on with it.
            If Not MultSearchStringErrorShown AndAlso (InStr(multstring, "''") > 0) Then
                SharedCode.LogError(Station.CurrentContest.Name & ": IsMultiplier search string - " & multstring)
                MultSearchStringErrorShown = True
            End If

            ' "EXIT" in any case, an empty fragment or a zero multiplier setting all return the
            ' default False.
            If multstring.ToUpper = "EXIT" Then Exit Function                       ' explicitly asking to stop looking
            If Len(multstring) = 0 Then Exit Function
            If mult_per = 0 Then Exit Function

            sb = New StringBuilder

            sb.Append("select count(ts) from DXLog where ")
            sb.Append(Station.CurrentContest.ClaimedQSOSQLWhereString).Append(" and ")
            sb.Append(multstring)

            Dim cacheKey As New StringBuilder
            cacheKey.Append(sb.ToString)
            Dim useCache As Boolean = True

            ' Only a Contact gets a time limit, with the same one-second cache rule as the dupe
            ' check; any other object is compared against all claimed rows.
            If TypeOf c Is Contact Then
                Dim r As Contact = c
                Dim time_diff = r.Timestamp - GMT()
                If System.Math.Abs(time_diff.TotalSeconds) > 1 Then
                    useCache = False
                End If
                sb.AppendFormat(" and TS < '{0}' ", uTS(DateAdd(DateInterval.Second, -1, r.Timestamp)))
            End If

            ' The band and mode scope goes into both the query and the cache key because it
            ' changes which earlier rows count; OncePerContest adds nothing to either.
            Select Case mult_per
                Case IContest.MultPer.Onceperband
                    Dim fragment As String = String.Format(" and band = {0}", uNum(BandFor(c.Freq)))
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.Oncepermode
                    Dim fragment As String = OncePerModeSql(c)
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.OncePerBandAndMode
                    Dim fragment As String = String.Format(" and band = {0}{1}", uNum(BandFor(c.Freq)), OncePerModeSql(c))
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.OncePerContest
                    ' nothing to do here.  Multipliers per contest must avoid background checking
            End Select

            Dim mult_cache As IsMultiplierCache = IsMultiplierCache.GetInstance

            ReleaseControl("NotCW", False)
            ' A cached key means an earlier check found this multiplier already worked, so the
            ' answer is False without a query. Only "not a multiplier" results are stored, because
            ' a new multiplier stops being new once it is logged.
            If useCache AndAlso mult_cache.WasCachedBefore(cacheKey.ToString) Then
                IsMultiplier = False
            Else
                Dim retval As Integer = 0
                Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(sb.ToString)
                    If rdr.HasRows Then
                        If rdr.Read Then
                            retval = rdr(0)
                        End If
                    End If
                End Using
                ' A count of zero means nothing earlier matches, so the multiplier is new.
                IsMultiplier = (retval = 0)

                'for RSGBBERU assume if we worked 4 mults we have them all by then.
                If Not IsMultiplier AndAlso (Station.CurrentContestInstance.ContestName = "RSGBBERU") Then
                    ' Example: with 3 matching rows the result is True, and with 4 or more it is
                    ' False.
                    IsMultiplier = (retval < 4)
                End If

                ' Only a "not a multiplier" answer is stored; a True answer is queried again next
                ' time.
                If useCache AndAlso Not IsMultiplier Then
                    mult_cache.AddToCache(cacheKey.ToString)
                End If
            End If

            ReleaseControl("NotCW", False)
        End With
    End Function

    ''' <summary>
    ''' Does the same check as IsMultiplier for the second multiplier, but it tests HasRows on a
    ''' plain select instead of counting rows. A Country object is checked by leaving out rows at
    ''' the active contact's exact timestamp instead of limiting rows by time.
    ''' </summary>
    Public Function IsMultiplierTwo(c As Object) As Boolean
        If Left(c.callsign, "@".Length) = "@" Then Return False

        IsMultiplierTwo = False
        Dim sb As StringBuilder = Nothing
        With Station.CurrentContest
            Dim mult_per As IContest.MultPer = .IsMultPer(2)
            Dim multstring As String = .MultSqlString2(c)
            If Not MultSearchStringErrorShown2 AndAlso (InStr(multstring, "''") > 0) Then
                SharedCode.LogError(Station.CurrentContest.Name & ": IsMultiplierTwo search string - " & multstring)
                MultSearchStringErrorShown2 = True
            End If
            ' Any one of these conditions returns the default False without querying.
            If multstring.ToUpper = "EXIT" Or Len(multstring) = 0 Or mult_per = IContest.MultPer.NoMults Then Exit Function
            sb = New StringBuilder

            sb.Append("select ts from DXLog where ")
            sb.Append(Station.CurrentContest.ClaimedQSOSQLWhereString).Append(" and ")
            sb.Append(multstring)

            Dim cacheKey As New StringBuilder
            cacheKey.Append(sb.ToString)
            Dim useCache As Boolean = True

            Select Case TypeName(c)
                Case "Country"
                    ' For a Country, caching depends on Station.ActiveContact's time, and the TS
                    ' <> filter keeps that contact's own row out. Neither time fragment goes into
                    ' the cache key.
                    Dim time_diff = (Station.ActiveContact.Timestamp - GMT()).TotalSeconds
                    If System.Math.Abs(time_diff) > 1 Then
                        useCache = False
                    End If
                    Dim fragment As String = String.Format(" and TS <> '{0}' ", uTS(Station.ActiveContact.Timestamp))
                    sb.Append(fragment)
                Case "Contact"
                    Dim r As Contact = c
                    Dim time_diff = (r.Timestamp - GMT()).TotalSeconds
                    If System.Math.Abs(time_diff) > 1 Then
                        useCache = False
                    End If
                    ' Only rows at least one second older than the contact count, as in the dupe
                    ' check.
                    Dim fragment As String = String.Format(" and TS < '{0}' ", uTS(DateAdd(DateInterval.Second, -1, c.Timestamp)))
                    sb.Append(fragment)
            End Select

            ' The scope fragments change which rows count, so they go into both the query and the
            ' cache key.
            Select Case mult_per
                Case IContest.MultPer.Onceperband
                    Dim fragment As String = String.Format(" and band = {0}", uNum(BandFor(c.Freq)))
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.Oncepermode
                    Dim fragment As String = OncePerModeSql(c)
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.OncePerBandAndMode
                    Dim fragment As String = String.Format(" and band = {0}{1}", uNum(BandFor(c.Freq)), OncePerModeSql(c))
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.OncePerContest
                    ' nothing to do here.  Multipliers per contest must avoid background checking
            End Select

            Dim mult_cache As IsMultiplier2Cache = IsMultiplier2Cache.GetInstance
            ' Cached keys are multipliers already worked, so a hit returns False; only False
            ' results are added below.
            If useCache AndAlso mult_cache.WasCachedBefore(cacheKey.ToString) Then
                IsMultiplierTwo = False
            Else
                Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(sb.ToString)
                    ' Any earlier matching row means the second multiplier is already worked.
                    IsMultiplierTwo = Not rdr.HasRows
                End Using

                If useCache AndAlso Not IsMultiplierTwo Then
                    mult_cache.AddToCache(cacheKey.ToString)
                End If
            End If

            ReleaseControl("NotCW", False)
        End With
    End Function

    ''' <summary>
    ''' Mirrors IsMultiplierTwo for the third multiplier, using MultSqlString3, the third error flag
    ''' and its own cache instance, so results never mix with the other two checks.
    ''' </summary>
    Public Function IsMultiplierThree(c As Object) As Boolean
        If Left(c.callsign, "@".Length) = "@" Then Return False

        IsMultiplierThree = False
        Dim sb As StringBuilder = Nothing
        With Station.CurrentContest
            Dim mult_per As IContest.MultPer = .IsMultPer(3)
            Dim multstring As String = .MultSqlString3(c)
            If Not MultSearchStringErrorShown3 AndAlso (InStr(multstring, "''") > 0) Then
                SharedCode.LogError(Station.CurrentContest.Name & ": IsMultiplierThree search string - " & multstring)
                MultSearchStringErrorShown3 = True
            End If
            If multstring.ToUpper = "EXIT" Or Len(multstring) = 0 Or mult_per = IContest.MultPer.NoMults Then Exit Function
            sb = New StringBuilder

            sb.Append("select ts from DXLog where ")
            sb.Append(Station.CurrentContest.ClaimedQSOSQLWhereString).Append(" and ")
            sb.Append(multstring)

            Dim cacheKey As New StringBuilder
            cacheKey.Append(sb.ToString)
            Dim useCache As Boolean = True

            Select Case TypeName(c)
                Case "Country"
                    ' A Country is judged against the active contact: its exact timestamp is left
                    ' out and its age decides whether the cache may be used.
                    Dim time_diff = (Station.ActiveContact.Timestamp - GMT()).TotalSeconds
                    If System.Math.Abs(time_diff) > 1 Then
                        useCache = False
                    End If
                    Dim fragment As String = String.Format(" and TS <> '{0}' ", uTS(Station.ActiveContact.Timestamp))
                    sb.Append(fragment)
                Case "Contact"
                    Dim r As Contact = c
                    Dim time_diff = (r.Timestamp - GMT()).TotalSeconds
                    If System.Math.Abs(time_diff) > 1 Then
                        useCache = False
                    End If
                    ' The time limit stays out of the cache key, so cached entries do not depend
                    ' on the contact's time.
                    Dim fragment As String = String.Format(" and TS < '{0}' ", uTS(DateAdd(DateInterval.Second, -1, c.Timestamp)))
                    sb.Append(fragment)
            End Select

            Select Case mult_per
                Case IContest.MultPer.Onceperband
                    Dim fragment As String = String.Format(" and band = {0}", uNum(BandFor(c.Freq)))
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.Oncepermode
                    Dim fragment As String = OncePerModeSql(c)
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.OncePerBandAndMode
                    Dim fragment As String = String.Format(" and band = {0}{1}", uNum(BandFor(c.Freq)), OncePerModeSql(c))
                    sb.Append(fragment)
                    cacheKey.Append(fragment)
                Case IContest.MultPer.OncePerContest
                    ' nothing to do here.  Multipliers per contest must avoid background checking
            End Select

            Dim mult_cache As IsMultiplier3Cache = IsMultiplier3Cache.GetInstance
            ' A hit means this third multiplier was already found worked, so no query runs.
            If useCache AndAlso mult_cache.WasCachedBefore(cacheKey.ToString) Then
                IsMultiplierThree = False
            Else
                Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(sb.ToString)
                    IsMultiplierThree = Not rdr.HasRows
                End Using

                If useCache AndAlso Not IsMultiplierThree Then
                    mult_cache.AddToCache(cacheKey.ToString)
                End If
            End If
            ReleaseControl("NotCW", False)
        End With
    End Function

    ''' <summary>
    ''' Returns an open reader over the distinct band and mode pairs already logged that match the
    ''' caller's fragment within the claimed-QSO filter. For RSGBBERU the call is selected too, so
    ''' each call gives its own row. The caller gets the reader and has to dispose of it.
    ''' </summary>
    Public Function HaveByBandMode(ByVal MultSqlString As String) As SQLiteDataReader
        Dim query As String

        If Station.CurrentContestInstance.ContestName <> "RSGBBERU" Then
            query = "SELECT DISTINCT Band, mode from DXLOG "
        Else
            query = "SELECT DISTINCT Band, mode, Call from DXLOG "
        End If

        ' The caller's fragment must be a complete SQL condition, because it is placed straight
        ' after WHERE and followed by " and ".
        query = query & "Where " & MultSqlString
        query = query & " and " & Station.CurrentContest.ClaimedQSOSQLWhereString
        Return DXLogDb.ExecuteQuery(query)
    End Function

    ''' <summary>
    ''' Opens the dialog in the user database folder with SQLite files as the first filter and
    ''' DBDefault as the suggested name. It returns the chosen path, or an empty string on cancel or
    ''' on any exception, which is passed to SharedCode.HandleError.
    ''' </summary>
    Public Function ChooseDatabase(ByVal dlg As OpenFileDialog, Optional ByVal IsSave As Boolean = False, Optional ByVal DBDefault As String = "ham.s3db", Optional IncludeMdbFiles As Boolean = True) As String
        ChooseDatabase = ""
        Try
            With dlg
                .InitialDirectory = FilePathManager.GetInstance.FolderPathUserDatabases
                ' Classic .mdb files are offered as a second filter only when IncludeMdbFiles is
                ' True.
                If IncludeMdbFiles Then
                    .Filter = "SQLite|*.s3db|Classic|*.mdb"
                Else
                    .Filter = "SQLite|*.s3db"
                End If

                ' FilterIndex is 1-based, so 1 selects the SQLite entry.
                .FilterIndex = 1
                .FileName = DBDefault
            End With
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ChooseDatabase = dlg.FileName
            End If
        Catch ex As Exception
            SharedCode.HandleError(ex)
        End Try
    End Function

End Module
End Namespace
