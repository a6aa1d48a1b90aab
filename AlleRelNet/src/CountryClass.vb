Namespace AlleRel.Net
''' <summary>
''' The country of one call, looked up in the country tables that LoadCtyData fills (CTYDAT,
''' Prefixes, CtyPrefix) through the caches of AdminDb. Longitudes are positive to the west, as
''' in the country file and in LongFromGrid.
''' </summary>
Public Class CountryClass

    Public Property CountryPrefix As String = ""
    Public Property CountryName As String = ""
    Public Property Continent As String = ""
    Public Property CQZone As Integer
    Public Property IARUZone As Integer
    Public Property Latitude As Double
    Public Property Longitude As Double
    Public Property GMTCorrection As Double
    ''' <summary>The zone was given for the call or its prefix, not only for the whole country.</summary>
    Public Property IsSpecificCQZone As Boolean
    Public Property IsSpecificIARUZone As Boolean

    Private Sub Clear()
        CountryPrefix = ""
        CountryName = ""
        Continent = ""
        CQZone = 0
        IARUZone = 0
        Latitude = 0
        Longitude = 0
        GMTCorrection = 0
        IsSpecificCQZone = False
        IsSpecificIARUZone = False
    End Sub

    ''' <summary>
    ''' Finds the country of aCall: an exact call entry first, then the longest matching prefix of
    ''' the part of the call that names the country (PA/K1ABC gives PA, K1ABC/VE3 gives VE3).
    ''' Zones given with the prefix, or in the CtyPrefix table of the country, replace the
    ''' country's own. Returns False, with every field cleared, when nothing matches.
    ''' </summary>
    Public Function FindCountry(ByVal aCall As String) As Boolean
        Clear()
        If AdminDb Is Nothing OrElse Len(Trim(aCall)) = 0 Then Return False
        Dim theCall As String = UCase(Trim(aCall))
        Dim found As AdminDatabase.DbPrefix = Nothing

        If Not (AdminDb.TryGetPrefix(theCall, 0, found) AndAlso found.IsCall) Then
            found = Nothing
            Dim key As String = CountryPartOfCall(theCall)
            If key.Length = 0 Then Return False
            For isStarred As Byte = 0 To 1
                For n As Integer = key.Length To 1 Step -1
                    Dim p As AdminDatabase.DbPrefix = Nothing
                    If AdminDb.TryGetPrefix(Left(key, n), isStarred, p) AndAlso Not p.IsCall Then
                        found = p
                        Exit For
                    End If
                Next
                If found IsNot Nothing Then Exit For
            Next
            If found Is Nothing Then Return False
            theCall = key
        End If

        Dim cty As AdminDatabase.DbCtyDat = Nothing
        If Not AdminDb.TryGetCtyDat(found.MasterPrefix, cty) Then Return False
        CountryPrefix = cty.MasterPrefix
        CountryName = cty.Name
        Continent = cty.Continent
        CQZone = cty.CqZone
        IARUZone = cty.IaruZone
        Latitude = cty.Latitude
        Longitude = cty.Longitude
        GMTCorrection = cty.GMTCorrection
        IsSpecificCQZone = found.CqZone > 0
        IsSpecificIARUZone = found.IaruZone > 0
        If IsSpecificCQZone Then CQZone = found.CqZone
        If IsSpecificIARUZone Then IARUZone = found.IaruZone

        Dim zones As Dictionary(Of String, AdminDatabase.DbCtyPrefix) = Nothing
        If AdminDb.TryGetMasterPrefixToPrefixDictionary(found.MasterPrefix, zones) Then
            For n As Integer = theCall.Length To 1 Step -1
                Dim z As AdminDatabase.DbCtyPrefix = Nothing
                If zones.TryGetValue(Left(theCall, n), z) Then
                    If z.CqZone.HasValue Then CQZone = z.CqZone.Value : IsSpecificCQZone = True
                    If z.IaruZone.HasValue Then IARUZone = z.IaruZone.Value : IsSpecificIARUZone = True
                    Exit For
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' The part of a call that decides its country. Suffixes such as /P, /M, /QRP or a lone call
    ''' area digit are dropped; a shorter part beside the call (PA/K1ABC, K1ABC/VE3) is taken as
    ''' the prefix, and a single digit replaces the call area (K1ABC/4 gives K4). Maritime and
    ''' aeronautical mobile have no country.
    ''' </summary>
    Private Shared Function CountryPartOfCall(ByVal aCall As String) As String
        If InStr(aCall, "/") = 0 Then Return aCall
        Dim parts As New List(Of String)
        Dim areaDigit As String = ""
        For Each part As String In aCall.Split("/"c)
            Select Case part
                Case "MM", "AM"
                    Return ""
                Case "", "P", "M", "QRP", "A", "B", "J", "R", "LH", "LGT"
                Case Else
                    If part.Length = 1 AndAlso Char.IsDigit(part(0)) Then
                        areaDigit = part
                    Else
                        parts.Add(part)
                    End If
            End Select
        Next
        If parts.Count = 0 Then Return ""
        Dim key As String = parts(0)
        For Each part As String In parts
            If part.Length < key.Length Then key = part
        Next
        If parts.Count = 1 AndAlso areaDigit.Length > 0 Then
            ' Replace the digit of the call's prefix with the new call area.
            Dim digitAt As Integer = -1
            For i As Integer = key.Length - 1 To 0 Step -1
                If Char.IsDigit(key(i)) Then
                    digitAt = i
                    Exit For
                End If
            Next
            If digitAt > 0 Then key = key.Substring(0, digitAt) & areaDigit
        End If
        Return key
    End Function

    Public Function DefaultCQZone(ByVal aContact As Contact) As Integer
        Return CQZone
    End Function

    Public Function DefaultIARUZone(ByVal aContact As Contact) As Integer
        Return IARUZone
    End Function

    Public Function CountryDescription(Optional ByVal IsShort As Boolean = False) As String
        If Len(CountryPrefix) = 0 Then Return ""
        If IsShort Then Return CountryName
        Return String.Format("{0} ({1}) {2}, CQ {3}, ITU {4}", CountryName, CountryPrefix, Continent, CQZone, IARUZone)
    End Function

    ''' <summary>
    ''' Short-path heading in degrees from the station to the country.
    ''' </summary>
    Public Function Heading() As Single
        If Len(CountryPrefix) = 0 Then Return 0
        Return Bearing(Station.Latitude, Station.Longitude, Latitude, Longitude)
    End Function

    Public Function LPHeading() As Single
        If Len(CountryPrefix) = 0 Then Return 0
        Return (Heading() + 180.0!) Mod 360.0!
    End Function

    ''' <summary>
    ''' Heading, long path and distance to the country. In the US and Canada, or when IsState is
    ''' set, the position of the state or section (or of the call area of a call) is used instead;
    ''' "" when that has no known position or no country was found.
    ''' </summary>
    Public Function BearingDescription(ByVal StateOrCallSign As String, ByVal IsState As Boolean) As String
        If Len(CountryPrefix) = 0 AndAlso Not IsState Then Return ""
        Dim lat As Double = Latitude
        Dim lon As Double = Longitude
        If IsState OrElse CountryPrefix = "K" OrElse CountryPrefix = "VE" Then
            If Len(StateOrCallSign) = 0 Then Return ""
            lat = LatitudeForState(StateOrCallSign)
            lon = LongitudeForState(StateOrCallSign)
            If lat = 180 OrElse lon = 360 Then Return ""
        End If
        Dim sp As Single = Bearing(Station.Latitude, Station.Longitude, lat, lon)
        Dim km As Double = DistanceFrom(Station.Latitude, Station.Longitude, lat, lon)
        Return String.Format("{0}° LP {1}° {2} km {3} mi", Format(sp, "0"), Format((sp + 180) Mod 360, "0"),
                             Format(km, "0"), Format(km * MilePerKM, "0"))
    End Function

    ''' <summary>
    ''' Today's sunrise and sunset (UTC) at the country's position, e.g. " SR 0512 SS 1903".
    ''' </summary>
    Public Function SunDescription(Optional ByVal IsLeadingSpace As Boolean = True) As String
        If Len(CountryPrefix) = 0 Then Return ""
        Dim rise, setting As Double
        Dim s As String
        Select Case SunTimes(Latitude, Longitude, SharedCode.GMTNow(), rise, setting)
            Case 1
                s = "Sun up all day"
            Case -1
                s = "Sun down all day"
            Case Else
                s = "SR " & HourText(rise) & " SS " & HourText(setting)
        End Select
        Return If(IsLeadingSpace, " ", "") & s
    End Function

    Private Shared Function HourText(ByVal hours As Double) As String
        Dim minutes As Integer = CInt(Math.Round(hours * 60)) Mod 1440
        If minutes < 0 Then minutes += 1440
        Return (minutes \ 60).ToString("00") & (minutes Mod 60).ToString("00")
    End Function

    ''' <summary>
    ''' Sunrise and sunset in UTC hours for a day (NOAA approximation, sun 0.833° below the horizon).
    ''' West longitudes are positive. Returns 0 for a normal day, 1 when the sun never sets and -1
    ''' when it never rises.
    ''' </summary>
    Friend Shared Function SunTimes(ByVal lat As Double, ByVal lonWest As Double, ByVal day As Date, ByRef rise As Double, ByRef setting As Double) As Integer
        Dim gamma As Double = 2 * Math.PI / 365 * (day.DayOfYear - 1)
        Dim eqTime As Double = 229.18 * (0.000075 + 0.001868 * Math.Cos(gamma) - 0.032077 * Math.Sin(gamma) -
                                         0.014615 * Math.Cos(2 * gamma) - 0.040849 * Math.Sin(2 * gamma))
        Dim decl As Double = 0.006918 - 0.399912 * Math.Cos(gamma) + 0.070257 * Math.Sin(gamma) - 0.006758 * Math.Cos(2 * gamma) +
                             0.000907 * Math.Sin(2 * gamma) - 0.002697 * Math.Cos(3 * gamma) + 0.00148 * Math.Sin(3 * gamma)
        Dim latRad As Double = lat * Math.PI / 180
        Dim cosH As Double = (Math.Cos(90.833 * Math.PI / 180) - Math.Sin(latRad) * Math.Sin(decl)) / (Math.Cos(latRad) * Math.Cos(decl))
        If cosH < -1 Then Return 1
        If cosH > 1 Then Return -1
        Dim ha As Double = Math.Acos(cosH) * 180 / Math.PI
        Dim noonMinutes As Double = 720 + 4 * lonWest - eqTime
        rise = (noonMinutes - 4 * ha) / 60
        setting = (noonMinutes + 4 * ha) / 60
        Return 0
    End Function

End Class
End Namespace
