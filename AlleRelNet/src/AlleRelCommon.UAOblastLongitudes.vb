' Maps an oblast code or a call sign to a longitude, and derives a two-letter oblast code from a
' call sign. LongitudeForUAOblast looks the code up in a fixed table. Anything not in the table is
' treated as a call sign, passed through UAOblastFromCallsign and looked up again.
' UAOblastFromCallsign takes the two characters that start at the last character of the WPX
' prefix, checks them against the OBLAST lookup and keeps the last call sign and its result in
' static locals. A latitude helper for VK states replaces latitudes outside the valid range.
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.SQLite
Imports System.Reflection
Imports Microsoft.Win32

Namespace AlleRel.Net
Partial Module AlleRelCommon


#Region "Entity Support"

    ''' <summary>
    ''' Returns 360 for an empty string. A known two-letter code or single digit gets its table
    ''' value, and every table value is negative. Any other string is treated as a call sign and
    ''' gets the longitude of the oblast derived from it.
    ''' </summary>
    Public Function LongitudeForUAOblast(ByVal UAOblastOrCallSign As String) As Double
        Dim Longitude As Double = 360
        If Len(UAOblastOrCallSign) < 1 Then Return Longitude
        Select Case UAOblastOrCallSign
            Case "SP"
                Longitude = -30.3
            Case "LO"
                Longitude = -30.3
            Case "KL"
                Longitude = -34.4
            Case "AR"
                Longitude = -40.3
            Case "NO"
                Longitude = -53.1
            Case "VO"
                Longitude = -39.9
            Case "NV"
                Longitude = -31.3
            Case "PS"
                Longitude = -28.3
            Case "MU"
                Longitude = -33.5
            Case "MA"
                Longitude = -38.2
            Case "MO"
                Longitude = -38.2
            Case "OR"
                Longitude = -46.1
            Case "LP"
                Longitude = -39.6
            Case "TV"
                Longitude = -35.9
            Case "SM"
                Longitude = -32.1
            Case "YR"
                Longitude = -39.9
            Case "KS"
                Longitude = -40.9
            Case "TL"
                Longitude = -37.6
            Case "VR"
                Longitude = -39.2
            Case "TB"
                Longitude = -41.5
            Case "RA"
                Longitude = -39.8
            Case "NN"
                Longitude = -44.1
            Case "IV"
                Longitude = -41.1
            Case "VL"
                Longitude = -40.4
            Case "KU"
                Longitude = -36.2
            Case "KG"
                Longitude = -36.3
            Case "BR"
                Longitude = -34.3
            Case "BO"
                Longitude = -36.7
            Case "VG"
                Longitude = -44.5
            Case "SA"
                Longitude = -46.1
            Case "PE"
                Longitude = -45.1
            Case "SR"
                Longitude = -50.1
            Case "UL"
                Longitude = -48.4
            Case "KI"
                Longitude = -49.7
            Case "TA"
                Longitude = -49.1
            Case "MR"
                Longitude = -47.9
            Case "MD"
                Longitude = -45.2
            Case "UD"
                Longitude = -52.1
            Case "CU"
                Longitude = -47.1
            Case "KR"
                Longitude = -39.1
            Case "KC"
                Longitude = -41.8
            Case "ST"
                Longitude = -41.9
            Case "KM"
                Longitude = -44.2
            Case "SO"
                Longitude = -44.7
            Case "RO"
                Longitude = -39.7
            Case "CN"
                Longitude = -44.8
            Case "IN"
                Longitude = -44.8
            Case "AO"
                Longitude = -48.1
            Case "DA"
                Longitude = -47.6
            Case "KB"
                Longitude = -43.8
            Case "AD"
                Longitude = -40.1
            Case "UO"
                Longitude = -104.6
            Case "AB"
                Longitude = -114.3
            Case "CB"
                Longitude = -61.2
            Case "SV"
                Longitude = -60.6
            Case "PM"
                Longitude = -56.3
            Case "KP"
                Longitude = -54.6
            Case "TO"
                Longitude = -84.9
            Case "HM"
                Longitude = -69.1
            Case "YN"
                Longitude = -66.5
            Case "TN"
                Longitude = -65.5
            Case "OM"
                Longitude = -73.4
            Case "NS"
                Longitude = -83.1
            Case "KN"
                Longitude = -65.2
            Case "OB"
                Longitude = -55.1
            Case "KE"
                Longitude = -86.1
            Case "BA"
                Longitude = -55.9
            Case "KO"
                Longitude = -51.1
            Case "AL"
                Longitude = -83.8
            Case "GA"
                Longitude = -86.1
            Case "KK"
                Longitude = -83.2
            Case "TM"
                Longitude = -86.2
            Case "HK"
                Longitude = -135.1
            Case "EA"
                Longitude = -132.8
            Case "SL"
                Longitude = -142.5
            Case "EV"
                Longitude = -100.8
            Case "MG"
                Longitude = -150.8
            Case "AM"
                Longitude = -127.6
            Case "CK"
                Longitude = -177.3
            Case "PK"
                Longitude = -131.9
            Case "BU"
                Longitude = -107.8
            Case "YA"
                Longitude = -129.8
            Case "IR"
                Longitude = -104.3
            Case "CT"
                Longitude = -113.3
            Case "HA"
                Longitude = -91.1
            Case "KY"
                Longitude = -160.1
            Case "TU"
                Longitude = -94.3
            Case "KT"
                Longitude = -157.7
            Case "ZK"
                Longitude = -117.3
            Case "RK"
                Longitude = -34.1
            Case "SE"
                Longitude = -33.6
            Case "HE"
                Longitude = -33.6
            Case "DO"
                Longitude = -37.8
            Case "LU"
                Longitude = -39.0
            Case "ZP"
                Longitude = -35.8
            ' Single digits arrive when UAOblastFromCallsign keeps the character beside a slash.
            ' Digits 1 to 6 share one value, and 7, 8, 9 and 0 share another.
            Case "1", "2", "3", "4", "5", "6"
                Longitude = -37.6
            Case "7", "8", "9", "0"
                Longitude = -83
            Case Else
                ' This recurses through LongitudeOfUAOblast, so the input is parsed again as a
                ' call sign. An empty derived code ends the recursion at the 360 guard above.
                Longitude = LongitudeOfUAOblast(UAOblastOrCallSign)
        End Select

        Return Longitude
    End Function

    ''' <summary>
    ''' Latitude counterpart of LongitudeOfUAOblast, with the table values coming from
    ''' LatitudeForUAOblast.
    ''' </summary>
    Private Function LatitudeOfUAOblast(ByVal CallSign As String) As Double
        Return LatitudeForUAOblast(UAOblastFromCallsign(CallSign))
    End Function

    ''' <summary>
    ''' Called from the Case Else branch of LongitudeForUAOblast, which feeds the derived code back
    ''' into the same table lookup.
    ''' </summary>
    Private Function LongitudeOfUAOblast(ByVal CallSign As String) As Double
        Return LongitudeForUAOblast(UAOblastFromCallsign(CallSign))
    End Function

    Public Function UAOblastFromCallsign(ByVal CallSign As String) As String
        ' These static locals keep the last call sign and its result across calls. A repeated call
        ' with the same call sign returns the cached oblast without touching the prefix parser or
        ' the database. Each path after the cache check updates both values.
        Static LastLineEdited As String
        Static LastDOK As String

        If CallSign = LastLineEdited Then
            Return LastDOK
        End If

        LastLineEdited = CallSign
        Dim UAOblast = ""

        ' Call signs shorter than three characters yield an empty code, which LongitudeForUAOblast
        ' turns into 360.
        If Len(CallSign) < 3 Then
            LastDOK = UAOblast
            Return UAOblast
        End If

        ' A call sign with a slash whose portable designator is shorter than three characters also
        ' yields an empty code.
        If InStr(CallSign, "/") > 0 Then
            If Len(PortableDesignator(CallSign)) < 3 Then
                LastDOK = UAOblast
                Return UAOblast
            End If
        End If

        ' Mid is 1-based, so starting at the prefix length keeps the last character of the prefix.
        ' With a three-character prefix and the call sign ABCDEF, Mid gives CDEF and Left keeps
        ' CD.
        Dim TempString As String = Left(Mid(CallSign, Len(WpxPrefixFromCall(CallSign))), 2)

        ' One character means nothing follows the prefix, and a slash means a portable separator
        ' was reached. The character that is not a slash is kept, which is how a lone digit
        ' reaches the digit cases of LongitudeForUAOblast. A single character without a slash
        ' leaves the code empty.
        If Len(TempString) = 1 Or InStr(TempString, "/") > 0 Then
            If Right(TempString, 1) = "/" Then
                UAOblast = Left(TempString, 1)
            End If
            If Left(TempString, 1) = "/" Then
                UAOblast = Right(TempString, 1)
            End If
        Else
            ' Two characters without a slash are validated against the OBLAST lookup, and whatever
            ' that call returns becomes the result and the cached value.
            UAOblast = DBSupport.ValidateInLookup("OBLAST", TempString, "", False)
        End If
        LastDOK = UAOblast
        Return UAOblast

    End Function

    ''' <summary>
    ''' Returns Object rather than Double. Any latitude from LatitudeForVKState beyond plus or minus
    ''' 90 is replaced by -22.0.
    ''' </summary>
    Private Function LatitudeOfVKState(ByVal CallSign As String) As Object
        Dim Latitude = LatitudeForVKState(VKStateFromCallsign(CallSign))
        If Math.Abs(Latitude) > 90 Then Latitude = -22.0
        Return Latitude
    End Function

#End Region
End Module
End Namespace
