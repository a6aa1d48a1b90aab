' Decides, per contest subtype, whether a contact is workable in a state or province party, and
' which exchange elements each subtype uses. IsWorkable first asks MyStateContest whether the
' station is inside the party's area. In-area stations can work any contact on an allowed band.
' Out-of-area stations may only work contacts whose country prefix matches the subtype.
' MyStateContest checks the station's ARRL section or country prefix and hands subtypes it does
' not list to api.MyStateContest. The Is* helpers are fixed lookups on api.SubType() that describe
' the exchange layout.
Imports AlleRel.AlleRelCommon


Namespace AlleRel.Net
    Partial Class CQSOpartyNr
        Inherits IContest
        ''' <summary>
        '''     Checks that QSO is workable
        ''' </summary>
        ''' <param name="c">A contact object containing info about the contact</param>
        ''' <returns>True if workable, False if not.</returns>
        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            ' Spots of the station's own CQ are never workable, whatever the subtype or band.
            If TypeName(c) = "PacketSpotMyCQ" Then Return False

            ' Inside the party's area, only the band can rule a contact out, and the contact's
            ' country is not checked.
            If MyStateContest() = True Then
                Select Case api.SubType()
                    Case "AC"
                        ' For "AC", only bands 3.5, 7, 14, 21 and 28 pass, so a contact whose
                        ' BandFor gives 1.8 returns False. Subtypes not listed here accept every
                        ' band.
                        Select Case BandFor(c.Freq)
                            Case 3.5F, 7, 14, 21, 28
                                Return True
                            Case Else
                                Return False
                        End Select
                    Case "CP"
                        Select Case BandFor(c.Freq)
                            Case 7, 14, 21, 28
                                Return True
                            Case Else
                                Return False
                        End Select
                    Case Else
                        Return True
                End Select
            Else
                ' Spots get an exchange check before the country test. "ME" and "MARAC" skip it.
                ' "AK" rejects any non-empty exchange1 that is not found in the QSOPARTY lookup
                ' for the contest subtype. Other subtypes check only when exchange1 has two or
                ' more characters, so a one-character value passes unchecked.
                If TypeName(c) = "PacketSpot" Then
                    Select Case api.SubType()
                        Case "ME", "MARAC"

                        Case "AK"
                            If c.exchange1.length > 0 AndAlso DBSupport.ValidateInLookup("QSOPARTY", c.exchange1, api.ContestSubType(), False).Length = 0 Then Return False
                        Case Else
                            If c.exchange1.length > 1 AndAlso DBSupport.ValidateInLookup("QSOPARTY", c.exchange1, api.ContestSubType(), False).Length = 0 Then Return False
                    End Select
                End If
                Dim bResult As Boolean
                ' Out of area, the contact must carry the country prefix the subtype expects, and
                ' subtypes not listed require "K".
                Select Case api.SubType()
                    Case "AC"
                        Select Case BandFor(c.Freq)
                            Case 3.5F, 7, 14, 21, 28
                                bResult = c.CountryPrefix = "VE"
                            Case Else
                                bResult = False
                        End Select
                    Case "AK"
                        bResult = c.CountryPrefix = "KL"
                    Case "BC", "ON", "QC"
                        bResult = c.CountryPrefix = "VE"
                    Case "CP"
                        Select Case BandFor(c.Freq)
                            Case 7, 14, 21, 28
                                bResult = c.CountryPrefix = "VE"
                            Case Else
                                bResult = False
                        End Select
                    Case "HI"
                        bResult = c.CountryPrefix = "KH6"
                    Case "MARC"
                        bResult = c.CountryPrefix = "K" Or c.CountryPrefix = "KL" Or c.CountryPrefix = "KH6"
                    Case "MCC"
                        bResult = c.CountryPrefix = "VE" Or c.CountryPrefix = "CY0" Or c.CountryPrefix = "CY9"
                    Case Else
                        bResult = c.CountryPrefix = "K"
                End Select
                ' A callsign ending in "/R" makes the contact workable whatever the country or
                ' band test gave above. For example, a "/R" contact on an "AC" band outside the
                ' list still returns True.
                If Right(c.Callsign, 2) = "/R" Then bResult = True
                Return bResult
            End If
        End Function


        Private Function IsNoMults() As Boolean
            Return False
        End Function
        ''' <summary>
        ''' For the listed subtypes the exchange does not use RST; for "MN", IsName returns True
        ''' instead.
        ''' </summary>
        Private Function IsRST() As Boolean
            Select Case api.SubType()
                Case "CA", "MAQP", "MD", "MN", "NC", "OR", "PA", "VA", "WI"
                    Return False
                Case Else
                    Return True
            End Select

        End Function
        ''' <summary>
        ''' True for subtypes whose exchange carries a number. "MD", "NC" and "WI" return False both
        ''' here and in IsRST, so they use neither.
        ''' </summary>
        Private Function IsNR() As Boolean
            Select Case api.SubType()
                Case "CA", "MAQP", "OR", "PA", "VA"
                    Return True
                Case Else
                    Return False
            End Select
        End Function
        Private Function IsName() As Boolean
            Select Case api.SubType()
                Case "MN"
                    Return True
                Case Else
                    Return False
            End Select
        End Function
        Private Function IsSection() As Boolean
            Return False
        End Function


        ''' <summary>
        ''' Returns an empty string, so no special instructions are supplied for any subtype.
        ''' </summary>
        Friend Overrides Function SpecialInstructions() As String
            Return ""
        End Function

        ''' <summary>
        ''' Checks to see if the current contest is a 1 state contest.
        ''' </summary>
        ''' <returns>True if My State Contest, False is not</returns>
        Private Function MyStateContest(Optional ByVal ci As Object = Nothing) As Boolean
            ' The subtype comes from ci when one is passed, otherwise from the current contest.
            Dim mySubType As String
            If IsNothing(ci) Then
                mySubType = api.ContestSubType()
            Else
                mySubType = ci.subtype()
            End If
            ' When a listed subtype's section or prefix check does not match, control leaves the
            ' Select and reaches the final Return with this False.
            Const myResult As Boolean = False

            Select Case mySubType
                Case "AC"
                    Select Case api.ARRLSection()
                        Case "NL", "PE", "NB", "NS"
                            Return True
                    End Select
                Case "MARAC"
                    ' "MARAC" counts as in-area for any station whose prefix is "K", "KL" or
                    ' "KH6".
                    If AlleRelCommon.Station.MyCountry.CountryPrefix = "K" Or AlleRelCommon.Station.MyCountry.CountryPrefix = "KL" Or AlleRelCommon.Station.MyCountry.CountryPrefix = "KH6" Then Return True
                Case "NEWE"
                    Select Case api.ARRLSection()
                        Case "CT", "EMA", "WMA", "RI", "VT", "NH", "ME"
                            Return True
                    End Select
                Case "MAQP"
                    Select Case api.ARRLSection()
                        Case "DE", "SNJ", "NNJ", "MDC", "WNY", "NLI", "NNY", "ENY", "EPA", "WPA", "VA", "WV"
                            Return True
                    End Select
                Case "MCC"
                    Select Case api.ARRLSection()
                        Case "MAR"
                            Return True
                    End Select
                    ' "MCC" is in-area for section "MAR", or failing that, for a "CY0" or "CY9"
                    ' station prefix.
                    If AlleRelCommon.Station.MyCountry.CountryPrefix = "CY0" Or AlleRelCommon.Station.MyCountry.CountryPrefix = "CY9" Then Return True
                Case "ME"
                    ' "ME" returns True for every station, without checking section or prefix.
                    Return True
                Case "7QP"
                    Select Case api.ARRLSection()
                        Case "WWA", "EWA", "OR", "MT", "ID", "NV", "UT", "WY", "AZ"
                            Return True
                    End Select
                Case "IN7QPNE"
                    Select Case api.ARRLSection()
                        Case "DE", "WWA", "EWA", "MT", "ID", "NV", "UT", "WY", "NH", "AZ", "CT", "EMA", "WMA", "RI", "NH", "ME", "IN", "OR", "VT"
                            Return True
                    End Select
                Case "CP"
                    Select Case api.ARRLSection()
                        Case "MB", "SK", "AB"
                            Return True
                    End Select
                Case Else
                    ' Subtypes not listed above leave the decision to api.MyStateContest.
                    Return api.MyStateContest()
            End Select
            Return myResult
        End Function
        ''' <summary>
        ''' Calls the no-argument form, so the subtype comes from api.ContestSubType().
        ''' </summary>
        Friend Overrides Function IsMyQPContest() As Boolean
            Return MyStateContest()
        End Function

    End Class
End Namespace
