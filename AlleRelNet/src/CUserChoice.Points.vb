Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Partial Friend Class CUserChoice

    ''' <summary>
    ''' The band names the PointsPerContact setting uses, by contact band (MHz).
    ''' </summary>
    Private Shared ReadOnly PointsBandNames As New Dictionary(Of Single, String) From {
        {1.8!, "160M"}, {3.5!, "80M"}, {5, "60M"}, {7, "40M"}, {10, "30M"}, {14, "20M"}, {18, "17M"},
        {21, "15M"}, {24, "12M"}, {28, "10M"}, {50, "6M"}, {70, "4M"}, {144, "2M"}, {222, "1.25M"},
        {420, "70CM"}, {902, "33CM"}, {1240, "23CM"}, {2300, "13CM"}, {3300, "9CM"}, {5650, "6CM"},
        {10000, "3CM"}, {24000, "1CM"}, {47000, "6MM"}, {76000, "4MM"}, {134000, "2MM"}, {241000, "1MM"}}

    ''' <summary>
    ''' The points of contact c by the PointsPerContact setting of the user-defined contest (see
    ''' its help in the UDC editor): a plain number for every contact, or "key, value" pairs. Of
    ''' the pairs that match, a band decides before a mode, a continent before a country, and those
    ''' before the other keys; a SectIs_ pair decides alone, a "+" value is added to the result.
    ''' A contact no pair matches scores 0. In a VHF contest the points multiply the distance in km
    ''' (except MyGrid, the points for a contact in my own grid).
    ''' </summary>
    Private Function CompPoints1(ByRef c As Object) As Single
        Dim rule As String = Trim(UserDefContest.CPointsPerContact)
        Dim isVhf As Boolean = AlleRelCommon.Station.CurrentContest.IsVhfUhf()
        If IsNumeric(rule) Then
            Return If(isVhf, CSng(rule) * CSng(c.KMDistance(api.MyGridSquare)), CSng(rule))
        End If

        Dim items() As String = Split(rule, ",")
        Dim bandPts, modePts, continentPts, countryPts, otherPts As Single?
        Dim addPts As Single = 0
        Dim mode As String = UCase(c.Mode)
        Dim bandName As String = ""
        PointsBandNames.TryGetValue(CSng(c.Band), bandName)

        For i As Integer = 0 To UBound(items) - 1 Step 2
            Dim key As String = UCase(Trim(items(i)))
            Dim value As String = Trim(items(i + 1))
            Dim isAdded As Boolean = value.StartsWith("+")
            Dim pts As Single = CSng(Val(value.TrimStart("+"c)))
            Dim matched As Boolean
            Dim target As Integer = 4 ' 0 band, 1 mode, 2 continent, 3 country, 4 other

            Select Case True
                Case key.StartsWith("SECTIS_")
                    If UCase(Trim(c.Sect)) = key.Substring(7) Then Return pts
                    Continue For
                Case key = "MYGRID"
                    If isVhf AndAlso Len(c.GridSquare) >= 4 AndAlso UCase(Left(c.GridSquare, 4)) = UCase(Left(api.MyGridSquare, 4)) Then Return pts
                    Continue For
                Case key.StartsWith("EXCHIS_")
                    matched = UCase(Trim(c.Exchange1)) = key.Substring(7)
                Case key = bandName
                    matched = True : target = 0
                Case PointsBandNames.ContainsValue(key)
                    Continue For
                Case key = "SSB"
                    matched = Right(mode, 2) = "SB" : target = 1
                Case key = "DIGI"
                    matched = mode <> "CW" AndAlso Not IsPhoneMode(mode) : target = 1
                Case key = "PSK"
                    matched = mode.StartsWith("PSK") : target = 1
                Case key = "CW", key = "RTTY", key = "FM", key = "AM"
                    matched = mode = key : target = 1
                Case key = "SAMECONTINENT"
                    matched = api.IsSameContinent(c) : target = 2
                Case key = "OTHERCONTINENT"
                    matched = Not api.IsSameContinent(c) : target = 2
                Case key = "EU", key = "AS", key = "AF", key = "NA", key = "SA", key = "OC", key = "AN"
                    matched = UCase(c.Country.Continent) = key : target = 2
                Case key = "MYCOUNTRY"
                    matched = api.IsSameCountry(c) : target = 3
                Case key = "ISMISC"
                    matched = Len(Trim(c.MiscText)) > 0
                Case key = "ISCOMMENT"
                    matched = Len(Trim(c.Comment)) > 0
                Case key = "EXCHANGE" AndAlso value = "*"
                    matched = True : pts = CSng(Val(c.Exchange1))
                Case key = "MISC" AndAlso value = "*"
                    matched = True : pts = CSng(Val(c.MiscText))
                Case key = "EXCH"
                    matched = Len(Trim(c.Exchange1)) > 0
                Case key = "EXCHISNUM"
                    matched = IsNumeric(Trim(c.Exchange1))
                Case key = "MISCISNUM"
                    matched = IsNumeric(Trim(c.MiscText))
                Case key = "EXCHISNOTNUM"
                    matched = Len(Trim(c.Exchange1)) > 0 AndAlso Not IsNumeric(Trim(c.Exchange1))
                Case key.StartsWith("/")
                    matched = UCase(c.CallSign).EndsWith(key)
                Case Else
                    matched = UCase(c.CountryPrefix) = key : target = 3
            End Select
            If Not matched Then Continue For

            If isAdded Then
                addPts += pts
                Continue For
            End If
            Select Case target
                Case 0 : If Not bandPts.HasValue Then bandPts = pts
                Case 1 : If Not modePts.HasValue Then modePts = pts
                Case 2 : If Not continentPts.HasValue Then continentPts = pts
                Case 3 : If Not countryPts.HasValue Then countryPts = pts
                Case Else : If Not otherPts.HasValue Then otherPts = pts
            End Select
        Next

        Dim points As Single = If(bandPts, If(modePts, If(continentPts, If(countryPts, If(otherPts, 0.0!))))) + addPts
        If isVhf Then points *= CSng(c.KMDistance(api.MyGridSquare))
        Return points
    End Function

End Class
End Namespace
