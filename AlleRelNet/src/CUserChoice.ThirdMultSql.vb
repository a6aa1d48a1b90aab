Imports NorveNix.contest

Namespace AlleRel.Net
Partial Class CUserChoice
    Inherits IContest


    ''' <summary>
    ''' return true if multiplier is needed (not already taken)
    ''' 3rd form (string)  Only
    ''' </summary>
    ''' <param name="c">NorveNix.contest.Contact</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Function MultSqlString3(ByRef c) As String

        'code a return value of exit so that we know its not a dup
        MultSqlString3 = "EXIT"

        'Define multiplier criteria
        If CMultSqlString3 <> "N/A" Then
            ' Upper-casing lets the InStr keyword tests below match however the rule was typed.
            CMultSqlString3 = UCase(CMultSqlString3)

            'use country prefix
            '  'put the counters near the top to maximize performance
            If Len(CCountMultOnlyFor3) > 0 And InStr(CCountMultOnlyFor3, c.CountryPrefix) = 0 Then Exit Function
            If Len(CDoNotCountMultOnlyFor3) > 0 And InStr(CDoNotCountMultOnlyFor3, c.CountryPrefix) > 0 Then Exit Function
            If Len(CCountMultOnlyForSec3) > 0 And InStr(CCountMultOnlyForSec3, c.Sect) = 0 Then Exit Function

            ' ls and les are used only by the session window at the end.
            Dim ls As DateTime
            Dim les As DateTime
            Select Case True
                Case InStr(CMultSqlString3, "COUNTRY") > 0
                    ' An empty field leaves "EXIT", so the contact is never looked up as a mult.
                    If c.CountryPrefix <> "" Then
                        'Do not count this QSO as a mult when _my_CountryPrefix = c.CountryPrefix.
                        If CDoNotCountMeAsMult3 And c.CountryPrefix = api.MyCountryPrefix Then Exit Function
                        ' Single quotes are doubled so the value stays inside the SQL string
                        ' literal.
                        MultSqlString3 = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
                    End If

                Case InStr(CMultSqlString3, "CQZONE") > 0
                    If c.Country.CQZone <> 0 Then
                        'Do not count this QSO as a mult when my CQ zone = c.Country.CQZone.
                        If CDoNotCountMeAsMult3 And c.Country.CQZone = Station.CQZone Then Exit Function
                        ' The zone is numeric, so it is not quoted.
                        MultSqlString3 = "ZN = " & c.Country.CQZone
                    End If

                Case InStr(CMultSqlString3, "IARUZONE") > 0
                    If c.MiscText <> "" Then
                        'Do not count this QSO as a mult when my IARU zone = c.MiscText.
                        If CDoNotCountMeAsMult3 And c.MiscText = CStr(Station.IARUZone) Then Exit Function
                        ' Formats the zone to two digits, so 5 is stored and compared as "05".
                        MultSqlString3 = "MiscText = '" & Format(ConvertZone(c), "00") & "'"
                    End If

                Case InStr(CMultSqlString3, "SECTION") > 0
                    If c.Sect <> "" Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.Sect.
                        If (CDoNotCountMeAsMult3 And c.Sect = Trim(LastToken(api.ContestSentExch, " "))) Or
                           (CDoNotCountMeAsMult3 And c.Sect = Trim(FirstToken(api.ContestSentExch, " "))) Then Exit Function
                        ' For Russian oblasts the lookup uses the call area and letter from the
                        ' callsign, not the logged section.
                        If (CMultWindowType = "OBLAST") And IsRus(c) Then
                            If api.ValidateViaLookup(CMultWindowType, CallAreaAndLetterFor(c.CallSign)) = "" Then Exit Function
                        Else
                            If Len(api.ValidateViaLookup(CMultWindowType, c.Sect)) = 0 Then Exit Function
                        End If
                        MultSqlString3 = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                    End If

                Case InStr(CMultSqlString3, "SGRID") > 0
                    If c.GridSquare <> "" Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.GridSquare.
                        If (CDoNotCountMeAsMult3 And c.GridSquare = Trim(LastToken(api.ContestSentExch, " "))) Or
                           (CDoNotCountMeAsMult3 And c.GridSquare = Trim(FirstToken(api.ContestSentExch, " "))) Then Exit Function
                        MultSqlString3 = "GridSquare = '" & Replace(c.GridSquare, "'", "''") & "'"
                    End If

                ' SGRID must be tested first, because every "SGRID" rule also contains "GRID" and
                ' the first true Case wins.
                Case InStr(CMultSqlString3, "GRID") > 0
                    If c.GridSquare <> "" Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.GridSquare.
                        If (CDoNotCountMeAsMult3 And c.GridSquare = Trim(LastToken(api.ContestSentExch, " "))) Or
                           (CDoNotCountMeAsMult3 And c.GridSquare = Trim(FirstToken(api.ContestSentExch, " "))) Then Exit Function
                        ' Matches on the four-character square, so FN31pr gives "FN31%" and any
                        ' subsquare of it counts as already worked.
                        MultSqlString3 = "GridSquare like '" & Replace(Left(c.GridSquare, 4), "'", "''") & "%'"
                    End If

                Case InStr(CMultSqlString3, "FIELD") > 0
                    If c.GridSquare <> "" Then
                        If (CDoNotCountMeAsMult3 And Left$(c.GridSquare, 2) = Left$(Trim$(LastToken(api.ContestSentExch, " ")), 2)) Or
                           (CDoNotCountMeAsMult3 And Left$(c.GridSquare, 2) = Left$(Trim$(FirstToken(api.ContestSentExch, " ")), 2)) Then Exit Function
                        ' Matches on the two-letter field only, so FN31 gives "FN%".
                        MultSqlString3 = "GridSquare like '" & Replace(Left(c.GridSquare, 2), "'", "''") & "%'"
                    End If

                Case InStr(CMultSqlString3, "COMMENT") > 0
                    If c.Comment <> "" Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.Comment.
                        If (CDoNotCountMeAsMult3 And c.Comment = Trim(LastToken(api.ContestSentExch, " "))) Or
                           (CDoNotCountMeAsMult3 And c.Comment = Trim(FirstToken(api.ContestSentExch, " "))) Then Exit Function
                        MultSqlString3 = "Comment = '" & Replace(c.Comment, "'", "''") & "'"
                    End If

                Case InStr(CMultSqlString3, "MISC") > 0
                    If c.MiscText <> "" And c.MiscText <> " " Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.MiscText.
                        If (CDoNotCountMeAsMult3 And c.MiscText = Trim(LastToken(api.ContestSentExch, " "))) Or
                           (CDoNotCountMeAsMult3 And c.MiscText = Trim(FirstToken(api.ContestSentExch, " "))) Then Exit Function
                        MultSqlString3 = "MiscText = '" & Replace(c.MiscText, "'", "''") & "'"
                    End If

                Case InStr(CMultSqlString3, "WPXPREFIX") > 0
                    If c.WPXPrefix <> "" Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.WPXPrefix.
                        If (CDoNotCountMeAsMult3 And c.WPXPrefix = Left(api.MyCall, Len(c.WPXPrefix))) Then Exit Function
                        MultSqlString3 = "WPXPrefix = '" & Replace(c.WPXPrefix, "'", "''") & "'"
                    End If

                Case InStr(CMultSqlString3, "2LPREFIX") > 0
                    If c.WPXPrefix <> "" Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.WPXPrefix.
                        If (CDoNotCountMeAsMult3 And c.WPXPrefix = Left(api.MyCall, Len(c.WPXPrefix))) Then Exit Function
                        ' The condition is built only when the call's first two letters are in the
                        ' allowed list. Otherwise the result stays "EXIT".
                        If InStr(CCountMultOnlyFor3, Left$(c.CallSign, 2)) > 0 Then
                            ' c is passed ByRef, so the stored contact carries the same value the
                            ' query compares.
                            c.MiscText = Left$(c.CallSign, 2)
                            MultSqlString3 = "MiscText = '" & Replace(Left$(c.CallSign, 2), "'", "''") & "'"
                        End If
                    End If

                Case InStr(CMultSqlString3, "LASTLETTER") > 0
                    If c.WPXPrefix <> "" Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.WPXPrefix.
                        If (CDoNotCountMeAsMult3 And c.WPXPrefix = Left(api.MyCall, Len(c.WPXPrefix))) Then Exit Function
                        ' The last letter of the call is saved on the contact so that later
                        ' queries on MiscText find it.
                        c.MiscText = Right$(c.CallSign, 1)
                        MultSqlString3 = "MiscText = '" & Replace(Right$(c.CallSign, 1), "'", "''") & "'"
                    End If

                Case InStr(CMultSqlString3, "CALLSIGN") > 0
                    ' When suffix gives nothing, MiscText is left as it was and the query uses
                    ' that value.
                    If Len(suffix(c.CallSign)) > 0 Then c.MiscText = c.CallSign
                    MultSqlString3 = "Call = '" & Replace(c.MiscText, "'", "''") & "'"

                Case InStr(CMultSqlString3, "CALLHIST") > 0
                    If IsCallHistoryLookup Then
                        If Len(suffix(c.CallSign)) > 0 Then
                            ' Only calls found in the call history build a condition.
                            If Station.ActiveContact.CallHist.Lookup(c.CallSign) Then
                                c.MiscText = c.CallSign
                                MultSqlString3 = "Call = '" & Replace(c.MiscText, "'", "''") & "'"
                            End If
                        End If
                    End If

                Case InStr(CMultSqlString3, "EXCHANGE") > 0
                    If c.Exchange1 <> "" Then
                        'Do not count this QSO as a mult if &_msendtokens(exch(comp-term-mycont-top-?mycall))= c.Exchange1.
                        If (CDoNotCountMeAsMult3 And c.Exchange1 = Trim(LastToken(api.ContestSentExch, " "))) Or
                           (CDoNotCountMeAsMult3 And c.Exchange1 = Trim(FirstToken(api.ContestSentExch, " "))) Then Exit Function
                        MultSqlString3 = "Exchange1 = '" & Replace(c.Exchange1, "'", "''") & "'"
                    End If

            End Select

            'Include Band if appropriate
            If InStr(CMultSqlString3, "BAND") > 0 And MultSqlString3 <> "EXIT" Then MultSqlString3 &= " and band = " & uNum(BandFor(c.Freq))

            'Include multonlyfor if appropriate
            If Len(CCountMultOnlyFor3) > 0 And MultSqlString3 <> "EXIT" Then MultSqlString3 &= MultForSql(CCountMultOnlyFor3)

            ' #1/1/1900# means no reset time is set. When a reset time exists and mults count per
            ' session, the query is limited to the session the contact belongs to.
            If ResetDupesTime <> #1/1/1900# And MultSqlString3 <> "EXIT" And CIsMultPerSession Then
                ' A contact after the reset only needs the contacts since that reset.
                If c.Timestamp > ResetDupesTime Then
                    MultSqlString3 &= " and TS > '" & uTS(ResetDupesTime) & "'"
                Else
                    ls = ResetDupesTime
                    les = ls
                    ' Steps back one session length at a time until ls is at or before the
                    ' contact. For example, with a reset at 12:00, 60-minute sessions and a
                    ' contact at 10:30, the window ends as 10:00 to 11:00. TourDurationMin must be
                    ' positive or this loop cannot end.
                    While c.Timestamp < ls
                        les = ls
                        ls = CDate(DateAdd(DateInterval.Minute, -TourDurationMin, ls))
                    End While
                    MultSqlString3 &= " and TS > '" & uTS(ls) & "'"
                    MultSqlString3 &= " and TS < '" & uTS(les) & "'"
                End If
            End If
        End If

    End Function

End Class
End Namespace
