' Turns a short region code into an approximate latitude in decimal degrees. A single Select Case
' over fixed codes supplies most answers. Any code not listed is passed to LatitudeOfState, and
' whatever that returns becomes the result. Empty input reaches neither path and gets a sentinel
' instead. The function sits in a partial module, so callers reach it unqualified alongside the
' module's other members.
Option Strict On
Option Explicit On
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports AlleRel.time

Namespace AlleRel.Net
Partial Module AlleRelCommon


    ''' <summary>
    ''' The parameter name allows a call sign, but only exact code strings are matched here. Nothing
    ''' trims, splits or reformats the text before comparison, so " CA" with a leading space misses
    ''' the "CA" case and falls through to LatitudeOfState.
    ''' </summary>
    Public Function LatitudeForState(StateOrCallSign As String) As Double

        ' 180 lies outside the -90 to 90 range any real latitude can take, so a caller can test
        ' for it to spot input that produced no position. This function returns it unchanged only
        ' for empty input.
        Dim latitude As Double = 180


        ' Len treats Nothing as length 0, so both a null and an empty string leave here with 180
        ' and skip the fallback lookup entirely.
        If Len(StateOrCallSign) = 0 Then
            Return latitude
        End If

        ' Each case assigns one fixed value. No string appears in more than one case, so
        ' reordering the cases would not change any result.
        Select Case StateOrCallSign
            Case "AL"
                latitude = 33.001471
            Case "AK"
                latitude = 61.288254
            Case "AZ"
                latitude = 33.373506
            Case "AR"
                latitude = 35.080251
            Case "CA"
                latitude = 35.458606
            Case "CO"
                latitude = 39.500656
            Case "CT"
                latitude = 41.494852
            Case "DE"
                latitude = 39.397164
            Case "FL"
                latitude = 27.79585
            Case "GA"
                latitude = 33.332208
            ' One case can list several strings; "PAC" returns 21.146768 exactly as "HI" does.
            Case "HI", "PAC"
                latitude = 21.146768
            Case "ID"
                latitude = 44.242605
            Case "IL"
                latitude = 41.278216
            Case "IN"
                latitude = 40.163935
            Case "IA"
                latitude = 41.960392
            Case "KS"
                latitude = 38.454303
            Case "KY"
                latitude = 37.808159
            Case "LA"
                latitude = 30.69927
            Case "ME"
                latitude = 44.313614
            ' Likewise "MDC" gives 39.145653, the same value as "MD".
            Case "MD", "MDC"
                latitude = 39.145653
            Case "MA"
                latitude = 42.271831
            Case "MI"
                latitude = 42.866412
            Case "MN"
                latitude = 45.210782
            Case "MS"
                latitude = 32.56642
            Case "MO"
                latitude = 38.437715
            Case "MT"
                latitude = 46.813302
            Case "NE"
                latitude = 41.183753
            Case "NV"
                latitude = 37.165965
            Case "NH"
                latitude = 43.153046
            Case "NJ"
                latitude = 40.438458
            Case "NM"
                latitude = 34.623012
            Case "NY"
                latitude = 41.507548
            Case "NC"
                latitude = 35.553334
            Case "ND"
                latitude = 47.375168
            Case "OH"
                latitude = 40.480854
            Case "OK"
                latitude = 35.59794
            Case "OR"
                latitude = 44.732273
            Case "PA"
                latitude = 40.463528
            Case "RI"
                latitude = 41.753318
            Case "SC"
                latitude = 34.034551
            Case "SD"
                latitude = 44.047502
            Case "TN"
                latitude = 35.795862
            Case "TX"
                latitude = 30.943149
            Case "UT"
                latitude = 40.438987
            Case "VT"
                latitude = 44.081127
            Case "VA"
                latitude = 37.750345
            Case "WA"
                latitude = 47.341728
            Case "WV"
                latitude = 38.767195
            Case "WI"
                latitude = 43.728544
            Case "WY"
                latitude = 42.675762
            Case "AB"
                latitude = 53.544498
            Case "BC"
                latitude = 49.263561
            Case "LB"
                latitude = 53.301944
            Case "MB"
                latitude = 49.895649
            Case "NB"
                latitude = 46.115833
            Case "NS"
                latitude = 44.67
            Case "NU"
                latitude = 63.748611
            Case "ON"
                latitude = 43.670235
            Case "PE"
                latitude = 46.24
            Case "QC"
                latitude = 45.5
            Case "SK"
                latitude = 52.129204
            ' "TER" shares the "NT" value of 62.455.
            Case "NT", "TER"
                latitude = 62.455
            ' "GTA" and "GH" both give 43.646.
            Case "GTA", "GH"
                latitude = 43.646
            Case "ONE"
                latitude = 45.396
            Case "ONN"
                latitude = 47.979
            Case "ONS"
                latitude = 43.438
            Case "NF"
                latitude = 47.56
            Case "YT"
                latitude = 60.72
            Case "CY0"
                latitude = 43.95
            Case "CY9"
                latitude = 47.202
                'United States
            Case "DC"
                latitude = 38.910092
            ' Separate cases may still carry equal values. "EMA", "WMA" and "ENY" each give 42.5,
            ' and "EPA" and "WPA" both give 40.9, so a caller can't tell these codes apart by
            ' latitude alone.
            Case "EMA"
                latitude = 42.5
            Case "WMA"
                latitude = 42.5
            Case "ENY"
                latitude = 42.5
            Case "NLI"
                latitude = 40.8
            Case "NNY"
                latitude = 44.2
                'Western New York and Nothern Oh
            Case "WNY"
                latitude = 42.7
                'Eastern Pennsyvania and Western Jersey
            Case "EPA"
                latitude = 40.9
            Case "WPA"
                latitude = 40.9
            Case "EWA"
                latitude = 47.7
            Case "WWA"
                latitude = 47.7
            Case "NFL"
                latitude = 29.8
            Case "SFL"
                latitude = 26
            Case "WCF"
                latitude = 27.6
            Case "NNJ"
                latitude = 40.8
            Case "SNJ"
                latitude = 39.8
            Case "NTX"
                latitude = 32.9
            Case "STX"
                latitude = 29.7
            Case "WTX"
                latitude = 33.3
            Case "EB"
                latitude = 38
            Case "LAX"
                latitude = 33.8
            Case "ORG"
                latitude = 34
            Case "SB"
                latitude = 34.3
            Case "SCV"
                latitude = 37.4
            Case "SDG"
                latitude = 33
            Case "SF"
                latitude = 37.7
            Case "SJV"
                latitude = 36.8
            Case "SV"
                latitude = 39.2
            Case "PR"
                latitude = 18.2208
            Case "VI"
                latitude = 17.7246
            ' Any non-empty string not listed above lands here, including a known code written in
            ' a form the cases don't match. The value from LatitudeOfState is returned without any
            ' range check in this function.
            Case Else
                'We need to do a lookup in a db of zones, and pull the latitude associated with the zone from the DB
                latitude = LatitudeOfState(StateOrCallSign)

        End Select

        ' Reached for every non-empty input, carrying either a table value or the fallback result.
        Return latitude
    End Function


End Module
End Namespace
