' Two independent predicates that check whether a text code belongs to a fixed set. Each function
' trims and upper-cases its argument, then compares it with a hard-coded list using short-circuit
' OrElse, returning on the first match. IsArrlSection accepts 90 section codes and IsUs50State
' accepts 50 two-letter state codes. They share no state and need no call order, and 42 two-letter
' codes appear in both lists.
Imports AlleRel.Structures

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Returns True only when the normalized code is one of the listed sections. Eight state codes
    ''' are absent here: MA, NY, PA, WA, FL, NJ, TX and CA. Those areas are represented by longer
    ''' codes such as EMA or NTX, so IsArrlSection("MA") is False while IsUs50State("MA") is True.
    ''' </summary>
    Public Function IsArrlSection(ByVal Sect As String) As Boolean
        Dim tmp As String
        ' Normalizing first makes the match ignore case and surrounding spaces, so " wma " becomes
        ' "WMA" and returns True. VB's Trim turns Nothing into an empty string, so a Nothing or
        ' blank argument matches no code and yields False instead of throwing.
        tmp = UCase(Trim(Sect))
        ' The codes are grouped as the shared two-letter states, then multi-letter split-state
        ' codes, then further codes that include Canadian ones such as QC, ONE and GTA. Adding a
        ' code means adding one more OrElse term, and the order does not affect the result.
        If tmp = "AK" OrElse
                tmp = "AL" OrElse
                tmp = "AR" OrElse
                tmp = "AZ" OrElse
                tmp = "CT" OrElse
                tmp = "CO" OrElse
                tmp = "DE" OrElse
                tmp = "GA" OrElse
                tmp = "HI" OrElse
                tmp = "IA" OrElse
                tmp = "ID" OrElse
                tmp = "IL" OrElse
                tmp = "IN" OrElse
                tmp = "KS" OrElse
                tmp = "KY" OrElse
                tmp = "LA" OrElse
                tmp = "MD" OrElse
                tmp = "ME" OrElse
                tmp = "MI" OrElse
                tmp = "MN" OrElse
                tmp = "MO" OrElse
                tmp = "MS" OrElse
                tmp = "MT" OrElse
                tmp = "NC" OrElse
                tmp = "ND" OrElse
                tmp = "NE" OrElse
                tmp = "NH" OrElse
                tmp = "NM" OrElse
                tmp = "NV" OrElse
                tmp = "OH" OrElse
                tmp = "OK" OrElse
                tmp = "OR" OrElse
                tmp = "RI" OrElse
                tmp = "SC" OrElse
                tmp = "SD" OrElse
                tmp = "TN" OrElse
                tmp = "UT" OrElse
                tmp = "VA" OrElse
                tmp = "VT" OrElse
                tmp = "WI" OrElse
                tmp = "WY" OrElse
                tmp = "WV" OrElse
                tmp = "EMA" OrElse
                tmp = "WMA" OrElse
                tmp = "ENY" OrElse
                tmp = "NLI" OrElse
                tmp = "NNY" OrElse
                tmp = "WNY" OrElse
                tmp = "EPA" OrElse
                tmp = "WPA" OrElse
                tmp = "EWA" OrElse
                tmp = "WWA" OrElse
                tmp = "MDC" OrElse
                tmp = "NFL" OrElse
                tmp = "SFL" OrElse
                tmp = "WCF" OrElse
                tmp = "NNJ" OrElse
                tmp = "SNJ" OrElse
                tmp = "NTX" OrElse
                tmp = "STX" OrElse
                tmp = "WTX" OrElse
                tmp = "EB" OrElse
                tmp = "LAX" OrElse
                tmp = "ORG" OrElse
                tmp = "SB" OrElse
                tmp = "SCV" OrElse
                tmp = "SDG" OrElse
                tmp = "SF" OrElse
                tmp = "SJV" OrElse
                tmp = "SV" OrElse
                tmp = "PAC" OrElse
                tmp = "PR" OrElse
                tmp = "VI" OrElse
                tmp = "MAR" OrElse
                tmp = "NL" OrElse
                tmp = "QC" OrElse
                tmp = "ONE" OrElse
                tmp = "ONN" OrElse
                tmp = "ONS" OrElse
                tmp = "GTA" OrElse
                tmp = "GH" OrElse
                tmp = "MB" OrElse
                tmp = "SK" OrElse
                tmp = "AB" OrElse
                tmp = "BC" OrElse
                tmp = "NT" OrElse
                tmp = "TER" OrElse
                tmp = "PE" OrElse
                tmp = "NB" OrElse
                tmp = "NS" Then
            Return True
        End If
        ' Reached only when no term matched, for example "XX" or an empty string.
        Return False
    End Function

    ''' <summary>
    ''' Accepts exactly the 50 state codes, so "DC", "PR" and "VI" return False. Each multi-letter
    ''' section code such as "EMA" or "NTX" also returns False, which lets callers tell a state from
    ''' a section that only covers part of one.
    ''' </summary>
    Public Function IsUs50State(ByVal State As String) As Boolean
        Dim tmp As String
        ' Uses the same normalization as IsArrlSection, so both functions agree on the 42 shared
        ' codes whatever their case or padding.
        tmp = UCase(Trim(State))
        ' The first 42 terms mirror IsArrlSection's list and the last eight add the states that
        ' the section list splits up.
        If tmp = "AK" OrElse
                tmp = "AL" OrElse
                tmp = "AR" OrElse
                tmp = "AZ" OrElse
                tmp = "CT" OrElse
                tmp = "CO" OrElse
                tmp = "DE" OrElse
                tmp = "GA" OrElse
                tmp = "HI" OrElse
                tmp = "IA" OrElse
                tmp = "ID" OrElse
                tmp = "IL" OrElse
                tmp = "IN" OrElse
                tmp = "KS" OrElse
                tmp = "KY" OrElse
                tmp = "LA" OrElse
                tmp = "MD" OrElse
                tmp = "ME" OrElse
                tmp = "MI" OrElse
                tmp = "MN" OrElse
                tmp = "MO" OrElse
                tmp = "MS" OrElse
                tmp = "MT" OrElse
                tmp = "NC" OrElse
                tmp = "ND" OrElse
                tmp = "NE" OrElse
                tmp = "NH" OrElse
                tmp = "NM" OrElse
                tmp = "NV" OrElse
                tmp = "OH" OrElse
                tmp = "OK" OrElse
                tmp = "OR" OrElse
                tmp = "RI" OrElse
                tmp = "SC" OrElse
                tmp = "SD" OrElse
                tmp = "TN" OrElse
                tmp = "UT" OrElse
                tmp = "VA" OrElse
                tmp = "VT" OrElse
                tmp = "WI" OrElse
                tmp = "WY" OrElse
                tmp = "WV" OrElse
                tmp = "MA" OrElse
                tmp = "NY" OrElse
                tmp = "PA" OrElse
                tmp = "WA" OrElse
                tmp = "FL" OrElse
                tmp = "NJ" OrElse
                tmp = "TX" OrElse
                tmp = "CA" Then
            Return True
        End If
        ' Any code outside the 50 states falls through to here.
        Return False
    End Function

End Module
End Namespace
