' Estimates where a call sign's operator is and how far two points are apart. The two private
' functions reduce a call sign to its WPX prefix and then its base prefix. When the base prefix
' starts with V, they use a province lookup. Otherwise the district digit picks one representative
' state whose coordinates are used. DistanceFrom converts any two coordinate pairs into a
' great-circle distance, and DistanceToState feeds it the station's own position and a state's
' coordinates.
Imports System.IO.Ports
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Reflection
Imports System.Net.Sockets
Imports AlleRel.Net.CYRETECCallsignServer
Imports AlleRel.Net.IcomRigControl

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Every branch assigns a value, so a call sign with no recognised district still gets a point
    ''' near a central line rather than the initial 180.
    ''' </summary>
    Private Function LatitudeOfState(CallSign As String) As Double

        LatitudeOfState = 180
        Dim e As String
        Dim f As String
        e = WpxPrefixFromCall(CallSign)
        f = VEBasePrefixPrim(e)
        ' The length test looks at the whole call sign, but the province is looked up from the
        ' base prefix.
        If Left(f, 1) = "V" Then
            If Len(CallSign) > 2 Then
                LatitudeOfState = LatitudeForState(VEProvinceFromCallsign(f))
            Else
                LatitudeOfState = 44.35    'this is Canada's center
            End If
        Else
            ' The last character of the WPX prefix is the district digit, so a prefix ending in 6
            ' is placed at the CA coordinates.
            Select Case Right(e, 1)
                Case "1"
                    LatitudeOfState = LatitudeForState("MA")
                Case "2"
                    LatitudeOfState = LatitudeForState("NY")
                Case "3"
                    LatitudeOfState = LatitudeForState("MD")
                Case "4"
                    LatitudeOfState = LatitudeForState("GA")
                Case "5"
                    LatitudeOfState = LatitudeForState("TX")
                Case "6"
                    LatitudeOfState = LatitudeForState("CA")
                Case "7"
                    LatitudeOfState = LatitudeForState("UT")
                Case "8"
                    LatitudeOfState = LatitudeForState("OH")
                Case "9"
                    LatitudeOfState = LatitudeForState("IL")
                Case "0"
                    LatitudeOfState = LatitudeForState("KS")
                ' This branch is reached when the prefix does not end in a digit.
                Case Else
                    LatitudeOfState = 37.53    'this is the U.S. center line
            End Select
        End If

    End Function

    ''' <summary>
    ''' Mirrors LatitudeOfState branch for branch, so the two must be changed together to keep a
    ''' call sign's latitude and longitude describing the same place.
    ''' </summary>
    Private Function LongitudeOfState(CallSign As String)

        LongitudeOfState = 360
        Dim e As String
        Dim f As String
        e = WpxPrefixFromCall(CallSign)

        f = VEBasePrefixPrim(e)
        If Left(f, 1) = "V" Then
            If Len(CallSign) > 2 Then
                LongitudeOfState = LongitudeForState(VEProvinceFromCallsign(f))
            Else
                ' Both fallbacks are positive numbers, so values from LongitudeForState must use
                ' the same sign convention for DistanceFrom to be correct.
                LongitudeOfState = 78.75
            End If
        Else
            Select Case Right(e, 1)
                Case "1"
                    LongitudeOfState = LongitudeForState("MA")
                Case "2"
                    LongitudeOfState = LongitudeForState("NY")
                Case "3"
                    LongitudeOfState = LongitudeForState("MD")
                Case "4"
                    LongitudeOfState = LongitudeForState("GA")
                Case "5"
                    LongitudeOfState = LongitudeForState("TX")
                Case "6"
                    LongitudeOfState = LongitudeForState("CA")
                Case "7"
                    LongitudeOfState = LongitudeForState("UT")
                Case "8"
                    LongitudeOfState = LongitudeForState("OH")
                Case "9"
                    LongitudeOfState = LongitudeForState("IL")
                Case "0"
                    LongitudeOfState = LongitudeForState("KS")
                Case Else
                    LongitudeOfState = 91.67    'this is the U.S. center line

            End Select
        End If

    End Function

    ''' <summary>
    ''' The same string is passed to both lookups, with the station's position as the origin.
    ''' </summary>
    Public Function DistanceToState(StateOrCallSign As String) As Double

        DistanceToState = DistanceFrom(Station.Latitude, Station.Longitude,
                                       LatitudeForState(StateOrCallSign),
                                       LongitudeForState(StateOrCallSign))

    End Function

    ''' <summary>
    ''' Uses the spherical law of cosines: the cosine of the central angle is built from sines and
    ''' cosines of the latitudes and the longitude difference.
    ''' </summary>
    Public Function DistanceFrom(ByVal alat As Double, ByVal alon As Double, ByVal blat As Double, ByVal blon As Double) As Double

        Dim alatRadians As Double
        Dim alonRadians As Double
        Dim blatRadians As Double
        Dim blonRadians As Double
        Dim x As Double
        Dim sinalat As Double
        Dim sinblat As Double
        Dim cosalat As Double
        Dim cosblat As Double
        Dim cosDelta As Double
        Dim angle As Double

        ' Identical points return exactly 0, so rounding in x cannot push the arc cosine off 1.
        If alat = blat And alon = blon Then
            Return 0
        End If

        alatRadians = PI * alat / 180
        alonRadians = PI * alon / 180
        blatRadians = PI * blat / 180
        blonRadians = PI * blon / 180

        sinalat = Math.Sin(alatRadians)
        sinblat = Math.Sin(blatRadians)
        cosalat = Math.Cos(alatRadians)
        cosblat = Math.Cos(blatRadians)

        ' Only the longitude difference enters, so both longitudes just need the same convention.
        cosDelta = Math.Cos(blonRadians - alonRadians)

        x = sinalat * sinblat + cosalat * cosblat * cosDelta

        angle = ArcCos(x)

        ' The distance is proportional to the central angle, scaled so that antipodal points
        ' (angle PI) give 20016; for (0,0) and (0,90), x is 0, the angle is PI/2 and the result is
        ' 10008.
        Return 20016 * angle / PI

    End Function

End Module
End Namespace
