' Scores each contact for a family of QSO-party contests. ComputePoints first takes a positive
' bonus from SpecialPoints, then returns 0 for contacts whose error text mentions the exchange,
' and otherwise picks points by the subtype in api.SubType. Mode flags from c.Mode, the contest
' power class, this station's category or country, and QSOPARTY table lookups refine each
' subtype's score. The ME branch keeps the last province and its points in static variables shared
' across calls, so its results depend on the order contacts are scored. SetRcvdExch fills the
' Exchange1 field that scoring reads.
Namespace AlleRel.Net
Partial Class CQSOpartyNr
    Inherits IContest

    ''' <summary>
    ''' Returns the point value for contact c, whose members (Mode, Callsign, Exchange1, freq,
    ''' MiscText) are resolved late-bound at run time. Every subtype branch returns, and an unlisted
    ''' subtype scores 1 for phone-like modes and 2 otherwise.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ' Static, so the ME branch remembers the last Exchange1 it scored and that contact's
        ' points from one call to the next.
        Static VEstate As String
        Static VEpoints As Long
        Dim value As Integer
        Dim MyFM As Boolean
        Dim MyCW As Boolean
        Dim MyPH As Boolean
        Dim MyRTTY As Boolean
        Dim HighFreq As Boolean
        Dim temp As Integer

        ' Only the NV branch reads this; a freq of 50000 counts as high and 49999 does not.
        HighFreq = c.freq > 49999

        ' A positive bonus overrides every subtype rule and also the exchange error check below.
        temp = SpecialPoints(c)
        If temp > 0 Then
            Return temp
        End If

        ' MyFM is true for any mode ending in SB (USB, LSB) or exactly FM or AM. The other flags
        ' test the first two letters, so a mode like CW-R still counts as CW. Modes matching no
        ' flag fall to each branch's else case.
        MyFM = Right(c.Mode, 2) = "SB" Or c.Mode = "FM" Or c.Mode = "AM"
        MyCW = Left(c.Mode, 2) = "CW"
        MyPH = Left(c.Mode, 2) = "PS"
        MyRTTY = Left(c.Mode, 2) = "RT"
        ' Any exchange-related error text from QsoErrorString makes the contact worth 0 before
        ' subtype scoring starts.
        If InStr(QsoErrorString(c), "Exchange") > 0 Then Return 0

        Select Case api.SubType
            Case "AL", "IN"   ' original
                Return 2
            Case "DE"
                If MyFM Then
                    value = 1
                Else
                    value = 2
                End If
                ' When MyStateContest(Nothing) is true the base value stands; otherwise it is
                ' multiplied by ten, so a CW contact gives 20.
                If MyStateContest(Nothing) Then Return (value)
                Return (value * 10)
            Case "AR"
                ' Points depend on this station's own category, not on the contact: a portable or
                ' rover station scores 2 for every contact.
                Select Case AlleRelCommon.Station.CurrentContestInstance.StationCategory
                    Case "PORTABLE", "ROVER"
                        Return 2
                    Case Else
                        Return 1
                End Select
            ' Modes that are neither CW nor phone-like score the most here, 3.
            Case "NY"
                Select Case True
                    Case MyCW
                        Return 2
                    Case MyFM
                        Return 1
                    Case Else
                        Return 3
                End Select
            Case "MN"
                Select Case True
                    Case MyCW
                        Return 3
                    ' RTTY and PSK contacts score 0 in MN, and other modes that are not CW score
                    ' 2.
                    Case MyRTTY, MyPH
                        Return 0
                    Case Else
                        Return 2
                End Select
            Case "CA"   ' original
                Select Case True
                    Case MyCW
                        Return 3
                    Case MyFM
                        Return 2
                    Case Else
                        Return 0
                End Select
            Case "FL", "MT"
                ' The power class sets a base of 1, 2 or 3, which is doubled for modes that are
                ' not phone-like; for example, QRP CW gives 6.
                Select Case api.ContestPower()
                    Case "HIGH"
                        value = 1
                    Case "LOW"
                        value = 2
                    Case "QRP"
                        value = 3
                End Select
                If MyFM Then
                    Return (value)
                Else
                    Return (value * 2)
                End If
            Case "HI"
                Select Case True
                    Case MyCW
                        Return 3
                    Case MyFM
                        Return 2
                    Case Else
                        Return 3
                End Select

            Case "KS", "OK", "TX", "NC"   ' original
                If MyFM Then Return 2
                Return 3
            Case "TN"
                Return 3
            Case "MAQP"
                Select Case True
                    ' A callsign ending in /M scores 3 in any mode, because it is checked before
                    ' the mode.
                    Case Right(c.Callsign, 2) = "/M"
                        Return 3
                    Case MyFM
                        Return 1
                    Case Else
                        Return 2
                End Select
            Case "MARAC"
                ' For the K, KL and KH6 prefixes, a DX exchange scores 2, a callsign with a slash
                ' 15 and any other 1. Every other country falls through to the code below, where a
                ' DX exchange scores 0.
                Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
                    Case "K", "KL", "KH6"
                        If c.Exchange1 = "DX" Then
                            Return 2
                        End If
                        If InStr(c.Callsign, "/") > 0 Then ' Portable
                            Return 15
                        Else
                            Return 1
                        End If
                End Select
                If InStr(c.Callsign, "/") > 0 Then ' Portable
                    value = 15
                Else
                    value = 1
                End If
                If c.Exchange1 = "DX" Then
                    Return 0
                End If
                Return value
            Case "MD"
                Select Case True
                    Case MyCW
                        Return 3
                    Case MyFM
                        Return 1
                    Case Else
                        Return 0
                End Select


            Case "ME"
                ' Repeating the province just scored returns the cached points without a lookup.
                ' Two consecutive contacts with the same Exchange1 get the same value.
                If VEstate = c.Exchange1 Then
                    Return VEpoints
                End If
                ' QSO is with new VE province.
                Dim Sect As String = DBSupport.ValidateInLookup("QSOPARTY", c.Exchange1, api.ContestSubType, False)
                Dim i As Integer = Len(Sect)
                If i = 0 Then
                    value = 1
                    VEpoints = 1
                Else
                    value = 2    'special ME multiplier is calculated elsewhere
                    VEpoints = 2
                End If
                VEstate = c.Exchange1
                Return value
            Case "CO", "ON"   ' original, adds VE3ODX bonus
                Return 2
            Case "AC", "ND"
                Return 1
            Case "NV"
                Select Case True
                    ' Frequency is tested before mode, so a high-band FM contact scores 1 rather
                    ' than 2.
                    Case HighFreq
                        value = 1
                    Case MyFM
                        value = 2
                    Case Else
                        value = 3
                End Select
                If MyStateContest(Nothing) Then Return value
                ' Reached only when MyStateContest(Nothing) is false: any non-blank MiscText makes
                ' the contact worth 0.
                If c.MiscText.trim.length > 0 Then Return 0
                Return value
            Case "NJ", "AZ", "IA", "MCC", "MS", "ID", "SD", "QC"
                If MyFM Then Return 1
                Return 2
            Case "OH"   ' original
                Select Case True
                    Case MyFM
                        Return 1
                    Case MyCW
                        Return 2
                    Case Else
                        Return (0)
                End Select
            Case "PA"
                If MyFM Then
                    value = 1
                Else
                    value = 2
                End If
                If MyStateContest(Nothing) Then Return value
                If c.MiscText.trim.length > 0 Then Return (0)
                Return value
            Case "VA"
                Select Case True
                    ' A mobile callsign with a three-character Exchange1 scores 3 regardless of
                    ' mode.
                    Case (Right(c.Callsign, 2) = "/M") And (Len(c.Exchange1) = 3)
                        value = 3
                    Case MyFM
                        value = 1
                    Case Else
                        value = 2
                End Select
                Dim str As String = c.callsign
                Select Case True
                    Case InStr(str, "/") > 0
                        Select Case True
                            ' If more than three characters follow the slash, this empty case
                            ' matches and value is kept; otherwise the text after the slash is
                            ' looked up, and a hit scores 3. For W1AW/ABC the slash is at 5, and
                            ' 5+3 is not below 8, so ABC is looked up.
                            Case InStr(str, "/") + 3 < str.Length  'call sign without / section
                            Case Len(DBSupport.ValidateInLookup("QSOPARTY", Mid(str, InStr(str, "/") + 1), api.ContestSubType, False)) > 0
                                Return 3
                        End Select
                End Select
                Return value
            Case "BC", "LA"
                If MyFM Then Return 2
                Return 4
            Case "WA"
                Select Case True
                    Case MyFM
                        Return 2
                    Case MyCW
                        Return 3
                    Case Else
                        Return (0)
                End Select
            Case "NE"
                ' The base is 2 for LOW, 5 for QRP and 1 for any other power class, then
                ' multiplied by 2 for phone-like modes and by 3 for CW; QRP CW gives 15.
                Select Case api.ContestPower()
                    Case "LOW"
                        value = 2
                    Case "QRP"
                        value = 5
                    Case Else
                        value = 1
                End Select
                Select Case True
                    Case MyFM
                        Return (value * 2)
                    Case MyCW
                        Return (value * 3)
                    Case Else
                        Return (value)
                End Select
            Case "NM"
                ' The base is 1, 2 or 5 by power class and is doubled for modes that are not
                ' phone-like, so QRP CW gives 10.
                Select Case api.ContestPower()
                    Case "HIGH"
                        value = 1
                    Case "LOW"
                        value = 2
                    Case "QRP"
                        value = 5
                End Select
                If MyFM Then
                    Return (value)
                Else
                    Return (value * 2)
                End If
            Case "SC"
                ' The lookup matters only when MyStateContest(Nothing) is true: an Exchange1
                ' missing from the table scores 4 and a found one scores 2.
                If MyStateContest(Nothing) Then
                    Select Case Len(DBSupport.ValidateInLookup("QSOPARTY", c.Exchange1, api.ContestSubType, False))
                        Case 0
                            Return (4)
                        Case Else
                            Return (2)
                    End Select
                End If
                Return (2)
            Case "WI", "WV"   ' original
                If MyFM Then
                    Return (1)
                Else
                    Return (2)
                End If

            Case "7QP"
                Select Case True
                    Case MyFM
                        Return (2)
                    Case MyCW
                        Return (3)
                    Case Else
                        Return (4)
                End Select
            Case "VT"
                Select Case True
                    Case MyFM
                        Return (1)
                    Case MyCW
                        Return (3)
                    Case Else
                        Return (2)
                End Select
            Case "CP"
                Select Case True
                    ' CP scores 1 for both phone-like and CW contacts and 0 for any other mode,
                    ' such as RTTY.
                    Case MyFM, MyCW
                        Return (1)
                    Case Else
                        Return (0)
                End Select
            Case Else
                If MyFM Then
                    Return (1)
                Else
                    Return (2)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Returns 10 when the ON subtype is active and the callsign contains any of the five listed
    ''' calls, and 0 otherwise. InStr matches substrings, so a call with a prefix or suffix added
    ''' also qualifies.
    ''' </summary>
    Private Function SpecialPoints(c As Object) As Integer
        Dim iPoints As Integer = 0
        Select Case api.SubType
            Case "ON"
                If InStr(c.Callsign, "VE3ODX") > 0 Then
                    iPoints = 10
                End If
                If InStr(c.Callsign, "VA3RAC") > 0 Then
                    iPoints = 10
                End If
                If InStr(c.Callsign, "VA3CCO") > 0 Then
                    iPoints = 10
                End If
                If InStr(c.Callsign, "VE3CCO") > 0 Then
                    iPoints = 10
                End If
                If InStr(c.Callsign, "VE3RHQ") > 0 Then
                    iPoints = 10
                End If
        End Select
        Return iPoints
    End Function

    ''' <summary>
    ''' Copies the received exchange into both Exchange1, which ComputePoints reads, and Sect.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Exchange1 = aStr
        c.Sect = aStr
    End Sub
End Class
End Namespace
