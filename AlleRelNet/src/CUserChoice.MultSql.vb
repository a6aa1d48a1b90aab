' Builds a SQL filter fragment that selects the logged contacts counting as the same multiplier as
' contact c, or returns the literal "EXIT" when c cannot count as a multiplier. Control passes
' through three stages: country, continent and section gates that can reject early; a Select Case
' True that picks the multiplier kind from the upper-cased CMultSqlString; then optional band,
' country-restriction and per-session time clauses. The multiplier kind is matched by substring,
' so the first matching case wins and case order matters. Some branches write normalized values
' back into c (Sect, MiscText), which the ByRef caller sees.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Friend Class CUserChoice
    Inherits IContest

    ''' <summary>
    ''' c is late bound (Option Strict Off), so members such as CountryPrefix, Sect and MiscText are
    ''' resolved at run time.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String


        Dim ResultMultSqlString As String
        Dim TS As Date
        Dim SaveTS As Date

        ' "EXIT" is the sentinel for "not a multiplier". The appending steps after the Select only
        ' run while the result differs from it.
        ResultMultSqlString = "EXIT"

        ' This test runs before upper-casing, so only the exact text "N/A" skips all processing.
        If CMultSqlString = "N/A" Then Return ResultMultSqlString

        ' Upper-casing lets the InStr tests and exact Case labels below match whatever case the
        ' setting was written in.
        CMultSqlString = UCase(CMultSqlString)

        'YO CHANGES
        If Len(CCountMultOnlyFor) > 0 And InStr(CCountMultOnlyFor, c.CountryPrefix) = 0 Then Return ResultMultSqlString
        'YO CHANGES
        If Len(CDoNotCountMultOnlyFor) > 0 Then
            ' InStr tests whether the value appears anywhere in the list text. For example, the
            ' list "EU,KH6" rejects any European contact, and it also rejects a contact whose
            ' prefix is "K", because "K" occurs inside "KH6".
            If InStr(CDoNotCountMultOnlyFor, c.Country.Continent) > 0 OrElse InStr(CDoNotCountMultOnlyFor, c.CountryPrefix) > 0 Then Return ResultMultSqlString
        End If
        ' When a section whitelist is set, a contact whose section text does not occur in it is
        ' rejected.
        If Len(CCountMultOnlyForSec) > 0 And InStr(CCountMultOnlyForSec, c.Sect) = 0 Then Return ResultMultSqlString

        ' Each Case is a Boolean test, so the first substring found decides the branch. "SGRID"
        ' must stay before "GRID", or "SGRID" settings would take the four-character grid path.
        Select Case True
            Case InStr(CMultSqlString, "FIRSTQSO") > 0
                If c.CountryPrefix <> "" Then
                    If CDoNotCountMeAsMult And c.CountryPrefix = api.MyCountryPrefix() Then Return ResultMultSqlString
                    ' The filter tests only ContestNR, not any exchange value, so the match does
                    ' not depend on what the contact sent.
                    ResultMultSqlString = " ContestNR <> -1 "
                End If
            Case InStr(CMultSqlString, "COUNTRY") > 0
                ' Only these exact names restrict by continent. Any other name containing COUNTRY,
                ' such as "COUNTRY_BAND", falls to Case Else and accepts every continent.
                Select Case CMultSqlString
                    Case "EU_COUNTRY"
                        ' A contact from another continent leaves the result as "EXIT".
                        If c.CountryPrefix <> "" And c.Country.Continent = "EU" Then
                            If CDoNotCountMeAsMult And c.CountryPrefix = api.MyCountryPrefix Then Return ResultMultSqlString
                            ResultMultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
                        End If
                    Case "AS_COUNTRY"
                        If c.CountryPrefix <> "" And c.Country.Continent = "AS" Then
                            If CDoNotCountMeAsMult And c.CountryPrefix = api.MyCountryPrefix Then Return ResultMultSqlString
                            ResultMultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
                        End If
                    Case "NA_COUNTRY"
                        If c.CountryPrefix <> "" And c.Country.Continent = "NA" Then
                            If CDoNotCountMeAsMult And c.CountryPrefix = api.MyCountryPrefix Then Return ResultMultSqlString
                            ResultMultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
                        End If
                    Case "SA_COUNTRY"
                        If c.CountryPrefix <> "" And c.Country.Continent = "SA" Then
                            If CDoNotCountMeAsMult And c.CountryPrefix = api.MyCountryPrefix Then Return ResultMultSqlString
                            ResultMultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
                        End If
                    Case "AF_COUNTRY"
                        If c.CountryPrefix <> "" And c.Country.Continent = "AF" Then
                            If CDoNotCountMeAsMult And c.CountryPrefix = api.MyCountryPrefix Then Return ResultMultSqlString
                            ResultMultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
                        End If
                    Case "OC_COUNTRY"
                        If c.CountryPrefix <> "" And c.Country.Continent = "OC" Then
                            If CDoNotCountMeAsMult And c.CountryPrefix = api.MyCountryPrefix Then Return ResultMultSqlString
                            ResultMultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
                        End If
                    Case Else
                        If c.CountryPrefix <> "" Then
                            If CDoNotCountMeAsMult And c.CountryPrefix = api.MyCountryPrefix Then Return ResultMultSqlString
                            ResultMultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
                        End If
                End Select
            Case InStr(CMultSqlString, "CQZONE") > 0
                ' A CQ zone of 0 is treated as unknown, and no filter is built.
                If c.Country.CQZone <> 0 Then
                    If CDoNotCountMeAsMult And c.Country.CQZone = AlleRelCommon.Station.CQZone Then Return ResultMultSqlString
                    ResultMultSqlString = "ZN = " & c.Country.CQZone
                End If
            Case InStr(CMultSqlString, "IARUZONE") > 0
                If c.MiscText <> "" Then
                    If CDoNotCountMeAsMult And c.MiscText = CStr(AlleRelCommon.Station.IARUZone) Then Return ResultMultSqlString
                    ' The own-zone check compares the raw MiscText, but the filter uses
                    ' ConvertZone's value padded to two digits. A converted zone of 5 gives
                    ' MiscText = '05'.
                    ResultMultSqlString = "MiscText = '" & Format(ConvertZone(c), "00") & "'"
                End If
            Case InStr(CMultSqlString, "SECTION") > 0
                Dim lString As String
                If c.Sect <> "" Then
                    'Added handling of ugly prefix for luk
                    If CMultWindowType = "LU-PROVIN" And c.CountryPrefix = "LU" Then
                        lString = CallAreaAndLetterFor(c.CallSign)
                        Dim FirstResult = api.ValidateViaLookup(CMultWindowType, lString)
                        If FirstResult = api.ValidateViaLookup(CMultWindowType, CallAreaAndLetterFor(api.MyCall())) Then Return ResultMultSqlString
                        ResultMultSqlString = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                        Return ResultMultSqlString
                    Else
                        ' And binds tighter than OrElse, so this reads as (flag And match on last
                        ' token) OrElse (flag And match on first token). The operator's own
                        ' section is taken from either end of the sent exchange.
                        If CDoNotCountMeAsMult And c.Sect = Trim(AlleRelCommon.LastToken(api.ContestSentExch, " ")) OrElse
                           CDoNotCountMeAsMult And c.Sect = Trim(AlleRelCommon.FirstToken(api.ContestSentExch, " ")) Then Return ResultMultSqlString
                        ' For Russian contacts in an oblast contest, validity is checked on the
                        ' call-derived area, and the logged section is kept unchanged.
                        If CMultWindowType = "OBLAST" And IsRus(c) Then ' added check because some stations copy prior year rules and send normal or 
                            'they open to mult from any area to any area. rather than am/non-am county to all 28 regions
                            'Russia sends odd or old county or other wacko exchange.
                            'a list of RU that send odd information could allow us to follow the current rules.
                            ''' Need to know which stations send different exchange.
                            lString = CallAreaAndLetterFor(c.CallSign)
                            If api.ValidateViaLookup(CMultWindowType, lString) = "" Then Return ResultMultSqlString
                        Else
                            ' The lookup both validates and normalizes the section. The normalized
                            ' value replaces c.Sect, and an empty lookup result rejects the
                            ' contact.
                            lString = api.ValidateViaLookup(CMultWindowType, c.Sect)
                            If Len(lString) = 0 Then Return ResultMultSqlString ' An invalid entry will have no effect on results
                            c.Sect = lString
                        End If
                    End If
                ElseIf CMultWindowType = "OBLAST" And IsRus(c) Then
                    ' A blank section is filled from the stored Exchange1 column for this
                    ' callsign, or failing that from OblastFor, so the filter below can still be
                    ' built.
                    If Len(suffix(c.Callsign)) > 0 And c.Sect = "" Then
                        lString = ""
                        lString = DBSupport.GetColumn(c.Callsign, "Exchange1")
                        If lString <> "" Then
                            c.Sect = lString
                        Else
                            c.Sect = OblastFor(c) 'This should handle the operation of using vanity calls
                        End If
                    End If
                End If

                ' Doubling single quotes keeps the section a valid SQL string literal. A section
                ' that is still empty leaves "EXIT".
                If c.Sect <> "" Then ResultMultSqlString = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
            Case InStr(CMultSqlString, "SGRID") > 0
                If c.GridSquare <> "" Then
                    If CDoNotCountMeAsMult And c.GridSquare = Trim(AlleRelCommon.LastToken(api.ContestSentExch, " ")) OrElse
                       CDoNotCountMeAsMult And c.GridSquare = Trim(AlleRelCommon.FirstToken(api.ContestSentExch, " ")) Then Return ResultMultSqlString
                    ResultMultSqlString = "GridSquare = '" & Replace(c.GridSquare, "'", "''") & "'"
                End If
            ' The match is on the first four characters, so a grid of "FN31pr" yields GridSquare
            ' like 'FN31%'.
            Case InStr(CMultSqlString, "GRID") > 0
                If c.GridSquare <> "" Then
                    If CDoNotCountMeAsMult And Left(c.GridSquare, 4) = Left(Trim(AlleRelCommon.LastToken(api.ContestSentExch, " ")), 4) OrElse
                       CDoNotCountMeAsMult And Left(c.GridSquare, 4) = Left(Trim(AlleRelCommon.FirstToken(api.ContestSentExch, " ")), 4) Then Return ResultMultSqlString
                    ResultMultSqlString = "GridSquare like '" & Replace(Left(c.GridSquare, 4), "'", "''") & "%'"
                End If
            ' The match is on the two-character field, so "FN31pr" yields GridSquare like 'FN%'.
            Case InStr(CMultSqlString, "FIELD") > 0
                If c.GridSquare <> "" Then
                    If CDoNotCountMeAsMult And Left(c.GridSquare, 2) = Left(Trim(AlleRelCommon.LastToken(api.ContestSentExch, " ")), 2) OrElse
                        CDoNotCountMeAsMult And Left(c.GridSquare, 2) = Left(Trim(AlleRelCommon.FirstToken(api.ContestSentExch, " ")), 2) Then Return ResultMultSqlString
                    ResultMultSqlString = "GridSquare like '" & Replace(Left(c.GridSquare, 2), "'", "''") & "%'"
                End If
            Case InStr(CMultSqlString, "COMMENT") > 0
                If c.Comment <> "" Then
                    If CDoNotCountMeAsMult And c.Comment = Trim(AlleRelCommon.LastToken(api.ContestSentExch, " ")) OrElse
                       CDoNotCountMeAsMult And c.Comment = Trim(AlleRelCommon.FirstToken(api.ContestSentExch, " ")) Then Return ResultMultSqlString
                    ResultMultSqlString = "Comment = '" & Replace(c.Comment, "'", "''") & "'"
                End If
            Case InStr(CMultSqlString, "MISC") > 0
                ' A single space is treated the same as an empty MiscText.
                If c.MiscText <> "" And c.MiscText <> " " Then
                    If CDoNotCountMeAsMult And c.MiscText = Trim(AlleRelCommon.LastToken(api.ContestSentExch, " ")) OrElse
                        CDoNotCountMeAsMult And c.MiscText = Trim(AlleRelCommon.FirstToken(api.ContestSentExch, " ")) Then Return ResultMultSqlString
                    ResultMultSqlString = "MiscText = '" & Replace(c.MiscText, "'", "''") & "'"
                End If
            Case InStr(CMultSqlString, "WPXPREFIX") > 0
                If c.WPXPrefix <> "" Then
                    ' The own-prefix test compares against the start of the operator's call, cut
                    ' to the prefix length. For example, prefix "W1" against the call "W1AW" is
                    ' rejected.
                    If CDoNotCountMeAsMult And c.WPXPrefix = Left$(api.MyCall(), Len(c.WPXPrefix)) Then Return ResultMultSqlString
                    ResultMultSqlString = "WPXPrefix = '" & c.WPXPrefix & "'"
                End If
            Case InStr(CMultSqlString, "2LPREFIX") > 0 'for OH
                If c.WPXPrefix <> "" Then
                    If CDoNotCountMeAsMult And c.WPXPrefix = Left$(api.MyCall(), Len(c.WPXPrefix)) Then Return ResultMultSqlString
                    ' A filter is built only when the first two letters of the callsign occur in
                    ' the CCountMultOnlyFor list. Those letters are stored in MiscText so that
                    ' later queries on that column can match.
                    If InStr(CCountMultOnlyFor, Left$(c.CallSign, 2)) > 0 Then
                        c.MiscText = Left$(c.CallSign, 2)
                        ResultMultSqlString = "MiscText = '" & Left$(c.CallSign, 2) & "'"
                    End If
                End If
            Case InStr(CMultSqlString, "LASTLETTER") > 0
                If c.WPXPrefix <> "" Then
                    If CDoNotCountMeAsMult And c.WPXPrefix = Left$(api.MyCall(), Len(c.WPXPrefix)) Then Return ResultMultSqlString
                    ' The last letter is stored in c.MiscText and used as the filter value.
                    c.MiscText = GetLastLetter(c)
                    ResultMultSqlString = "MiscText = '" & GetLastLetter(c) & "'"
                End If
            Case InStr(CMultSqlString, "CALLSIGN") > 0
                ' This branch has no rejection path. When the suffix is empty, the filter uses
                ' whatever MiscText already holds.
                If Len(suffix(c.CallSign)) > 0 Then
                    c.MiscText = c.CallSign
                End If
                ResultMultSqlString = "Call = '" & Replace(c.MiscText, "'", "''") & "'"
            Case InStr(CMultSqlString, "CALLHIST") > 0
                ' A filter is produced only when call-history lookup is enabled, the call has a
                ' suffix, and the active contact's history contains the call.
                If IsCallHistoryLookup Then
                    If Len(suffix(c.CallSign)) > 0 Then
                        If AlleRelCommon.Station.ActiveContact().CallHist.Lookup(c.CallSign) Then
                            c.MiscText = c.CallSign
                            ResultMultSqlString = "Call = '" & Replace(c.MiscText, "'", "''") & "'"
                        End If
                    End If
                End If
            Case InStr(CMultSqlString, "EXCHANGE") > 0
                If c.Exchange1 <> "" Then
                    If CDoNotCountMeAsMult And c.Exchange1 = Trim(AlleRelCommon.LastToken(api.ContestSentExch, " ")) OrElse
                            CDoNotCountMeAsMult And c.Exchange1 = Trim(AlleRelCommon.FirstToken(api.ContestSentExch, " ")) Then Return ResultMultSqlString
                    ResultMultSqlString = "Exchange1 = '" & Replace(c.Exchange1, "'", "''") & "'"
                End If
        End Select

        ' For settings containing BAND, the match is limited to the contact's band, so the same
        ' value on another band counts again.
        If InStr(CMultSqlString, "BAND") > 0 And ResultMultSqlString <> "EXIT" Then
            ResultMultSqlString = ResultMultSqlString & " and band = " & AlleRelCommon.uNum(AlleRelCommon.BandFor(c.Freq))
        End If

        ' The clause from MultForSql is appended as returned, with no separator added here.
        If Len(CCountMultOnlyFor) > 0 And ResultMultSqlString <> "EXIT" Then
            ResultMultSqlString = ResultMultSqlString & MultForSql(CCountMultOnlyFor)
        End If

        ' #1/1/1900# means no duplicate reset has happened, and the session window applies only
        ' when multipliers count per session.
        If (AlleRelCommon.ResetDupesTime <> #1/1/1900# And ResultMultSqlString <> "EXIT" And CIsMultPerSession) Then
            ' Contacts logged after the last reset only need to be compared with rows after that
            ' reset.
            If c.Timestamp > AlleRelCommon.ResetDupesTime Then
                ResultMultSqlString = ResultMultSqlString & " and TS > '" & AlleRelCommon.uTS(AlleRelCommon.ResetDupesTime) & "'"
            Else
                TS = AlleRelCommon.ResetDupesTime
                SaveTS = TS
                ' For an earlier contact, this steps back one session length at a time until the
                ' window contains it. With the reset at 12:00, 60-minute sessions and a contact at
                ' 10:30, TS goes 12:00 to 11:00 to 10:00 and SaveTS ends at 11:00. The filter then
                ' keeps rows between 10:00 and 11:00.
                Do While c.Timestamp < TS
                    SaveTS = TS
                    TS = DateAdd(DateInterval.Minute, -AlleRelCommon.TourDurationMin, TS)
                Loop
                ResultMultSqlString = ResultMultSqlString & " and TS > '" & AlleRelCommon.uTS(TS) & "'"
                ResultMultSqlString = ResultMultSqlString & " and TS < '" & AlleRelCommon.uTS(SaveTS) & "'"
            End If
        End If

        ' The result is either "EXIT" or a condition that can be combined with other query
        ' clauses.
        Return ResultMultSqlString
    End Function

End Class
End Namespace
