' Checks whether a string is one of a fixed set of accepted state or section codes.
Imports System.IO.Ports

Namespace AlleRel.Net
Partial Module AlleRelCommon
    ''' <summary>
    ''' No trimming is done, so " CA" returns False while "CA" returns True.
    ''' </summary>
    Public Function IsValidStateOrSection(ByVal SectString As String) As Boolean
        ' A Nothing argument compares like an empty string, which matches no listed code, so the
        ' result is False.
        Select Case SectString
            ' To accept a new code, add it to this list; the order of the codes does not matter.
            Case "AL", "AK", "AZ", "AR", "CA", "CO", "CT", "DE", "FL", "GA", "HI",
                 "PAC", "ID", "IL", "IN", "IA", "KS", "KY", "LA", "ME", "MD", "MDC", "DC", "MA", "MI",
                 "MN", "MS", "MO", "MT", "NE", "NV", "NH", "NJ", "NM", "NY", "NC", "ND",
                 "OH", "OK", "OR", "PA", "RI", "SC", "SD", "TN", "TX", "UT", "VT",
                 "VA", "WA", "WV", "WI", "WY", "EMA", "WMA", "ENY", "NLI", "NNY",
                 "WNY", "EPA", "WPA", "EWA", "WWA", "NFL", "SFL", "WCF", "NNJ", "SNJ",
                 "NTX", "STX", "WTX", "EB", "LAX", "ORG", "SB", "SCV", "SDG", "SF", "SJV",
                 "SV", "PR", "VI", "AB", "BC", "LB", "MB", "NB", "NS", "NU", "ON", "PE",
                 "QC", "SK", "NT", "NF", "YT", "CY0", "CY9", "GTA", "GH", "ONE", "ONN", "ONS",
                 "TER"
                Return True
            ' Any value not listed falls through to False.
            Case Else
                Return False
        End Select

    End Function

End Module

End Namespace
