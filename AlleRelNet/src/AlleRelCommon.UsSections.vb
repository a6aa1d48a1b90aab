' Decides whether a code is one of a fixed list of section abbreviations, matching it exactly
' after trimming and upper-casing it.
Imports System.Data.SQLite
Imports System.Runtime.CompilerServices
Imports System.Numerics
Imports AlleRel.ClusterClient
Imports System.Net.Sockets
Imports AlleRel.AlleRelCommon
Imports AlleRel.SharedCode
Imports AlleRel.RadioNames
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports AlleRel.ITUZones
Imports AlleRel.DXMarathon
Imports AlleRel.GroundGain
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Runtime.Caching

Namespace AlleRel.Net
Partial Module AlleRelCommon

    Public Function IsUsSection(ByVal Sect As String) As Boolean
        Dim SectString As String
        ' Only outer spaces are removed and case is ignored, so " ak " matches as "AK", but "E MA"
        ' does not match "EMA".
        SectString = UCase(Trim(Sect))

        Select Case SectString
            ' Only codes in this list match; for example "NTX" returns True, while "TX" is not
            ' listed and falls to Case Else.
            Case "AK", "AL", "AR", "AZ", "CT", "CO", "DE", "GA", "HI", "IA", "ID", "IL", "IN", "KS", "KY", "LA", "MD", "ME", "MI", "MN",
                "MO", "MS", "MT", "NC", "ND", "NE", "NH", "NM", "NV", "OH", "OK", "OR", "RI", "SC", "SD", "TN", "UT", "VA", "VT", "WI", "WY", "WV", "EMA",
                "WMA", "ENY", "NLI", "NNY", "WNY", "EPA", "WPA", "EWA", "WWA", "MDC", "NFL", "SFL", "WCF", "NNJ", "SNJ", "NTX", "STX", "WTX", "EB", "LAX", "ORG",
                "SB", "SCV", "SDG", "SF", "SJV", "SV", "PAC"
                Return True
            ' A blank code or any code not listed returns False.
            Case Else
                Return False
        End Select

    End Function


End Module
End Namespace
