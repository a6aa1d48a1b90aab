' Maps a short region code or single digit to a latitude in degrees, as a Double, inside the
' shared AlleRelCommon module. Known two-letter codes and digits are answered from a fixed table,
' empty input gets a sentinel value, and any other string is passed on to LatitudeOfUAOblast.
Imports AlleRel.N1MMQSO
Imports System.IO.Compression

Namespace AlleRel.Net
Partial Module AlleRelCommon

    Public Function LatitudeForUAOblast(ByVal UAOblastOrCallSign As String) As Double

        ' The sentinel 180 lies outside every real latitude, so callers can tell a failed lookup
        ' apart; only the empty-input exit returns it, since every Select branch returns its own
        ' value.
        LatitudeForUAOblast = 180

        ' Len returns 0 for Nothing as well as for "", so a null argument also leaves with 180
        ' instead of reaching the Select.
        If Len(UAOblastOrCallSign) < 1 Then Exit Function

        ' Each Case compares the whole argument, so "SPB" or " SP" does not match "SP" and drops
        ' through to Case Else.
        Select Case UAOblastOrCallSign

            ' Several codes share one value (for example "SP" and "LO" both give 59.6), so the
            ' table cannot be inverted to recover a code from a latitude.
            Case "SP" : Return (59.6)
            Case "LO" : Return (59.6)
            Case "KL" : Return (61.8)
            Case "AR" : Return (64.3)
            Case "NO" : Return (67.8)
            Case "VO" : Return (59.1)
            Case "NV" : Return (58.3)
            Case "PS" : Return (57.5)
            Case "MU" : Return (68.8)
            Case "MA" : Return (55.5)
            Case "MO" : Return (55.5)
            Case "OR" : Return (52.6)
            Case "LP" : Return (52.4)
            Case "TV" : Return (56.5)
            Case "SM" : Return (54.5)
            Case "YR" : Return (57.4)
            Case "KS" : Return (57.5)
            Case "TL" : Return (54.1)
            Case "VR" : Return (51.4)
            Case "TB" : Return (52.4)
            Case "RA" : Return (54.4)
            Case "NN" : Return (56.2)
            Case "IV" : Return (57.1)
            Case "VL" : Return (56.1)
            Case "KU" : Return (51.4)
            Case "KG" : Return (54.3)
            Case "BR" : Return (53.2)
            Case "BO" : Return (50.4)
            Case "VG" : Return (48.4)
            Case "SA" : Return (51.3)
            Case "PE" : Return (53.1)
            Case "SR" : Return (53.1)
            Case "UL" : Return (54.2)
            Case "KI" : Return (58.4)
            Case "TA" : Return (55.5)
            Case "MR" : Return (56.6)
            Case "MD" : Return (54.1)
            Case "UD" : Return (57.1)
            Case "CU" : Return (56.8)
            Case "KR" : Return (45.1)
            Case "KC" : Return (43.8)
            Case "ST" : Return (45.2)
            Case "KM" : Return (46.2)
            Case "SO" : Return (43.1)
            Case "RO" : Return (47.1)
            Case "CN" : Return (43.2)
            Case "IN" : Return (43.2)
            Case "AO" : Return (46.2)
            Case "DA" : Return (43.1)
            Case "KB" : Return (43.7)
            Case "AD" : Return (44.4)
            Case "UO" : Return (52.8)
            Case "AB" : Return (50.8)
            Case "CB" : Return (55.1)
            Case "SV" : Return (56.5)
            Case "PM" : Return (58.1)
            Case "KP" : Return (58.8)
            Case "TO" : Return (56.3)
            Case "HM" : Return (61.1)
            Case "YN" : Return (66.7)
            Case "TN" : Return (57.1)
            Case "OM" : Return (54.6)
            Case "NS" : Return (54.5)
            Case "KN" : Return (55.6)
            Case "OB" : Return (51.5)
            Case "KE" : Return (55.2)
            Case "BA" : Return (54.4)
            Case "KO" : Return (61.7)
            Case "AL" : Return (53.2)
            Case "GA" : Return (51.9)
            Case "KK" : Return (56.1)
            Case "TM" : Return (69.3)
            Case "HK" : Return (48.3)
            Case "EA" : Return (48.8)
            Case "SL" : Return (46.9)
            Case "EV" : Return (64.5)
            Case "MG" : Return (59.3)
            Case "AM" : Return (50.2)
            Case "CK" : Return (64.5)
            Case "PK" : Return (43.1)
            Case "BU" : Return (51.9)
            Case "YA" : Return (62.1)
            Case "IR" : Return (52.2)
            Case "CT" : Return (52.3)
            Case "HA" : Return (53.6)
            Case "KY" : Return (59.3)
            Case "TU" : Return (51.4)
            Case "KT" : Return (53.1)
            Case "ZK" : Return (53.0)
            Case "RK" : Return (45.3)
            Case "SE" : Return (44.6)
            Case "HE" : Return (46.7)
            Case "DO" : Return (48.0)
            Case "LU" : Return (48.9)
            Case "ZP" : Return (47.3)

            ' Only a one-character digit string matches here; "3" returns 55.8 and "9" returns
            ' 55.0, while a longer string containing a digit goes to Case Else.
            Case "1", "2", "3", "4", "5", "6" : Return (55.8)
            Case "7", "8", "9", "0" : Return (55.0)

            Case Else
                ' Whatever LatitudeOfUAOblast returns is passed back unchanged, so that function
                ' decides the result for every code not listed above.
                Return (LatitudeOfUAOblast(UAOblastOrCallSign))
        End Select

    End Function

End Module
End Namespace
