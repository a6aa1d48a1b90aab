' Maps a short region code to a longitude in decimal degrees, with places west of Greenwich given
' as positive numbers (California comes back as 119.355165, not -119.355165). The codes are
' two-letter US state and Canadian province codes, plus longer regional codes that split some
' states and provinces into sections. The single function checks a fixed table first and hands any
' code it does not know to LongitudeOfState. Callers get 360, a value outside any real longitude,
' when the input is empty.
Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' The parameter is compared whole against each Case label, so a call sign or a padded code
    ''' such as "CA " matches no label and goes to the Case Else branch. The result is built by
    ''' assigning to the function name; no early Return is used.
    ''' </summary>
    Public Function LongitudeForState(StateOrCallSign As String) As Double
        ' This is the result for empty input, because the function exits on the next check with
        ' this value still in place. Since 360 is never a valid longitude, callers can test for
        ' it.
        LongitudeForState = 360

        ' Len returns 0 for both an empty string and Nothing, so either input returns 360 without
        ' reaching the table or LongitudeOfState.
        If Len(StateOrCallSign) = 0 Then Exit Function

        ' Select Case stops at the first label that matches. Each label here appears only once, so
        ' its order decides nothing, but a new label that repeats an existing one would never be
        ' reached.
        Select Case StateOrCallSign
            Case "AL"
                LongitudeForState = 86.766233
            Case "AK"
                LongitudeForState = 148.716968
            Case "AZ"
                LongitudeForState = 111.828711
            Case "AR"
                LongitudeForState = 92.576816
            Case "CA"
                LongitudeForState = 119.355165
            Case "CO"
                LongitudeForState = 105.203628
            Case "CT"
                LongitudeForState = 72.874365
            Case "DE"
                LongitudeForState = 75.561908
            Case "FL"
                LongitudeForState = 81.634622
            Case "GA"
                LongitudeForState = 83.868887
            ' Some rows list two codes that share one coordinate, so both spellings give the same
            ' answer. Here, "PAC" returns the Hawaii value 157.524452.
            Case "HI", "PAC"
                LongitudeForState = 157.524452
            Case "ID"
                LongitudeForState = 115.133222
            Case "IL"
                LongitudeForState = 88.380238
            Case "IN"
                LongitudeForState = 86.261515
            Case "IA"
                LongitudeForState = 93.049161
            Case "KS"
                LongitudeForState = 96.536052
            Case "KY"
                LongitudeForState = 85.241819
            Case "LA"
                LongitudeForState = 91.457133
            Case "ME"
                LongitudeForState = 69.719931
            Case "MD", "MDC"
                LongitudeForState = 76.797396
            Case "MA"
                LongitudeForState = 71.363628
            Case "MI"
                LongitudeForState = 84.170753
            Case "MN"
                LongitudeForState = 93.583003
            Case "MS"
                LongitudeForState = 89.593164
            Case "MO"
                LongitudeForState = 92.15377
            Case "MT"
                LongitudeForState = 111.209708
            Case "NE"
                LongitudeForState = 97.403875
            Case "NV"
                LongitudeForState = 116.304648
            Case "NH"
                LongitudeForState = 71.463342
            Case "NJ"
                LongitudeForState = 74.428055
            Case "NM"
                LongitudeForState = 106.342108
            Case "NY"
                LongitudeForState = 74.645228
            Case "NC"
                LongitudeForState = 79.667654
            Case "ND"
                LongitudeForState = 99.334736
            Case "OH"
                LongitudeForState = 82.749366
            Case "OK"
                LongitudeForState = 96.834653
            Case "OR"
                LongitudeForState = 122.579524
            Case "PA"
                LongitudeForState = 77.075925
            Case "RI"
                LongitudeForState = 71.448902
            Case "SC"
                LongitudeForState = 81.032387
            Case "SD"
                LongitudeForState = 99.043799
            Case "TN"
                LongitudeForState = 86.397772
            Case "TX"
                LongitudeForState = 97.388631
            Case "UT"
                LongitudeForState = 111.90016
            Case "VT"
                LongitudeForState = 72.814309
            Case "VA"
                LongitudeForState = 77.835857
            Case "WA"
                LongitudeForState = 121.624501
            Case "WV"
                LongitudeForState = 80.820221
            Case "WI"
                LongitudeForState = 89.001006
            Case "WY"
                LongitudeForState = 107.008835
            ' From here the two-letter codes are Canadian provinces and territories. All of them
            ' use the same west-positive convention, for example 123.138565 for BC.
            Case "AB" 'Canada
                LongitudeForState = 113.490028
            Case "BC"
                LongitudeForState = 123.138565
            Case "LB"
                LongitudeForState = 60.416667
            Case "MB"
                LongitudeForState = 97.138397
            Case "NB"
                LongitudeForState = 64.803056
            Case "NS"
                LongitudeForState = 63.6099
            Case "NU"
                LongitudeForState = 68.519722 'Nunavut
            Case "ON"
                LongitudeForState = 79.386757
            Case "PE"
                LongitudeForState = 63.199
            Case "QC"
                LongitudeForState = 73.5853 'not 100% sure on this value
            Case "SK"
                LongitudeForState = 106.670204
            Case "NT", "TER"
                LongitudeForState = 114.37 'NW Territories
            ' The three-letter ON* codes and the GTA/GH pair give separate points inside Ontario.
            ' The plain "ON" row stays at 79.386757.
            Case "GTA", "GH"
                LongitudeForState = 79.375
            Case "ONE"
                LongitudeForState = 75.708
            Case "ONN"
                LongitudeForState = 84.792
            Case "ONS"
                LongitudeForState = 80.458
            Case "NF"
                LongitudeForState = 52.712
            Case "YT"
                LongitudeForState = 135.05
            ' CY0 and CY9 are prefixes rather than province codes. They give fixed points for the
            ' two islands named in these comments.
            Case "CY0" 'SABLE ISLND
                LongitudeForState = 59.909
            Case "CY9" 'ST PAUL
                LongitudeForState = 60.15

            ' DC has its own row, separate from the "MD"/"MDC" pair that returns 76.797396.
            Case "DC"
                LongitudeForState = 77.014001

            ' These rows cover sections of larger states, such as EMA and WMA for Massachusetts or
            ' EWA and WWA for Washington. They carry rounded one-decimal values, while the state
            ' codes use full precision, so "MA" returns 71.363628 but "EMA" returns 71.1.
            Case "EMA"
                LongitudeForState = 71.1
            Case "WMA"
                LongitudeForState = 72.6
            Case "ENY"
                LongitudeForState = 73.8
            Case "NLI"
                LongitudeForState = 73.4
            Case "NNY"
                LongitudeForState = 74.4
            Case "WNY"
                LongitudeForState = 77.2
            Case "EPA"
                LongitudeForState = 76.1
            Case "WPA"
                LongitudeForState = 78.9
            Case "EWA"
                LongitudeForState = 118.5
            Case "WWA"
                LongitudeForState = 122.3
            Case "NFL"
                LongitudeForState = 83
            Case "SFL"
                LongitudeForState = 81
            Case "WCF"
                LongitudeForState = 81.8
            Case "NNJ"
                LongitudeForState = 74.6
            Case "SNJ"
                LongitudeForState = 74.7
            Case "NTX"
                LongitudeForState = 96.9
            Case "STX"
                LongitudeForState = 97.2
            Case "WTX"
                LongitudeForState = 101.9
            Case "EB"
                LongitudeForState = 122.2
            ' The California sections are keyed by area codes such as LAX, SF, SDG and SJV, each
            ' placed near its area. A code for one of these sections never returns the statewide
            ' "CA" value.
            Case "LAX"
                LongitudeForState = 118
            Case "ORG"
                LongitudeForState = 116.8
            Case "SB"
                LongitudeForState = 118.9
            Case "SCV"
                LongitudeForState = 122.1
            Case "SDG"
                LongitudeForState = 117.1
            Case "SF"
                LongitudeForState = 122.5
            Case "SJV"
                LongitudeForState = 119.8
            Case "SV"
                LongitudeForState = 121.2
            ' Puerto Rico and the US Virgin Islands follow the same convention, giving 66.5901 and
            ' 64.8348 for points west of Greenwich.
            Case "PR"
                LongitudeForState = 66.5901
            Case "VI"
                LongitudeForState = 64.8348

            ' Any code that is not empty and matches no label ends up here. What comes back then
            ' depends entirely on LongitudeOfState, which receives the same string unchanged.
            Case Else
                LongitudeForState = LongitudeOfState(StateOrCallSign)
        End Select
    End Function

End Module
End Namespace
