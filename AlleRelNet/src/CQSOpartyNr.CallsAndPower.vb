' Supplies the subtype-specific rules for a state or province QSO party: a mode filter for SQL
' queries, the bonus-station message text, exchange helpers, US/VE/KL/KH6 classification,
' country-prefix correction for portable and mobile calls, and the power multiplier. Most methods
' branch on api.SubType, but CorrectCountryPrefix branches on api.ContestSubType. The QSO argument
' c is a late-bound Object, so members such as Sect, CountryPrefix and Mode are resolved at
' runtime. QSOPartyBonusString, QsoPartyDoneOnce and BonusStationCallsign are class members that
' this code reads or sets.
Imports AlleRel.DBSupport
Imports AlleRel.Interfaces

Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr
    Inherits IContest


    ''' <summary>
    ''' Returns a fragment starting with " and" to append to an existing WHERE clause, or an empty
    ''' string for unlisted subtypes so that no mode filter is applied.
    ''' </summary>
    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String

        Dim sqlstring As String = ""
        Select Case api.SubType
            Case "7QP", "AR", "AZ", "BC", "CO", "CT", "HI", "IA", "ID", "IN7QPNE", "KS", "KY", "MD", "MO", "MS", "MT", "NC", "ND", "NE", "NJ", "NM", "NV", "NY", "OK", "SC", "SD", "TN", "TX", "VA", "WV"
                ' In the first group, a CW QSO is matched only against CW; any other mode is
                ' matched against the digital list.
                If Not c.Mode = "CW" Then
                    sqlstring = " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125' or Mode = 'FT4' or Mode = 'FT8' or Mode = 'FT2')"
                Else
                    sqlstring = " and Mode = 'CW'"
                End If
            Case "DE", "GA", "IL", "LA", "MN", "NEWE", "NH"
                ' This group ignores c.Mode and always matches CW together with the older digital
                ' modes.
                sqlstring = " and (Mode = 'CW' or Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
        End Select

        Return sqlstring

    End Function


    Private Sub CurrentBonusStationCalls()

        ' The flag is reset to -1 every time the bonus message is rebuilt.
        QsoPartyDoneOnce = -1

        Select Case api.SubType
            Case "KY", "PA", "QC"
                QSOPartyBonusString = "The current bonus station callsign(s) are " & _
                     BonusStationCallsign & "." & vbCr & vbCr & "All forms of these callsigns CALL/M, CALL/CTY, etc. will be counted as a valid bonus station QSO."
            Case Else
                QSOPartyBonusString = "The current bonus station callsigns are: " & _
                     BonusStationCallsign & vbCr & vbCr & "To update the bonus station callsigns enter BONUS in the Entrywindow callsign box and press Enter."
        End Select

    End Sub

    ''' <summary>
    ''' Only an exchange of exactly "DX" changes anything; otherwise str keeps the caller's value
    ''' and c.Sect is untouched.
    ''' </summary>
    Private Sub PopulateDxExch(ByVal c As Object, ByVal ExchText As String, ByRef str As String)

        If ExchText = "DX" Then
            str = "DX"
            c.Sect = "DX"
        End If
    End Sub

    ''' <summary>
    ''' Order matters: a section equal to the country prefix returns False before the US/VE test can
    ''' run. Example: Sect "DX", CountryPrefix "K", IsUSVE true gives True through the last test.
    ''' </summary>
    Private Function IsCallUsVeKlKh6(ByVal c As Object) As Boolean

        IsCallUsVeKlKh6 = False

        If c.Sect = c.CountryPrefix Then
            Return False
        End If

        If Len(c.Sect) > 0 And c.Sect <> "DX" Then
            IsCallUsVeKlKh6 = True
        End If

        If c.IsUSVE Or c.CountryPrefix = "KH6" Or c.CountryPrefix = "KL" Then
            IsCallUsVeKlKh6 = True
        End If

    End Function

    ''' <summary>
    ''' Same rules as IsCallUsVeKlKh6 but tests IsUS, so a VE station with an empty or "DX" section
    ''' returns False.
    ''' </summary>
    Private Function IsCallUsKlKh6(ByVal c As Object) As Boolean

        IsCallUsKlKh6 = False

        If c.Sect = c.CountryPrefix Then
            Return False
        End If

        If Len(c.Sect) > 0 And c.Sect <> "DX" Then
            IsCallUsKlKh6 = True
        End If

        If c.IsUS Or c.CountryPrefix = "KH6" Or c.CountryPrefix = "KL" Then
            IsCallUsKlKh6 = True
        End If

    End Function


    Private Sub CorrectCountryPrefix(ByVal c As Object)

        If InStr(c.Callsign, "/") > 0 Then
            ' This branch runs only when three or more characters follow the slash. Example:
            ' "W1AW/ESX" has the slash at 5 and length 8, and 8 > 7.
            If Len(c.Callsign) > InStr(c.Callsign, "/") + 2 Then

                ' The text after the slash is looked up in the QSOPARTY list for this subtype, and
                ' a non-empty result counts as a match.
                If Len(DBSupport.ValidateInLookup("QSOPARTY", Mid(c.Callsign, InStr(c.Callsign, "/") + 1), api.ContestSubType, False)) > 0 Then
                    Select Case api.ContestSubType
                        Case "BC", "MCC", "ON", "QC"
                            c.Country.CountryPrefix = "VE"
                        Case Else
                            c.Country.CountryPrefix = "K"
                    End Select
                    ' Returning here skips the /R and /M check once a lookup match has set the
                    ' prefix.
                    Return
                End If
            ElseIf Len(c.Callsign) = InStr(c.Callsign, "/") + 1 AndAlso (InStr(c.Callsign, "/R") > 0 Or InStr(c.Callsign, "/M") > 0) Then

                Select Case api.ContestSubType
                    Case "BC", "MCC", "ON", "QC"
                        c.Country.CountryPrefix = "VE"
                    Case Else
                        c.Country.CountryPrefix = "K"
                End Select

            End If

        End If

    End Sub

    ''' <summary>
    ''' Starts at 1, so an unlisted subtype or power class scores as 1.
    ''' </summary>
    Private Function PwrMultiplier() As Double

        'Multiplier
        PwrMultiplier = 1

        Select Case api.SubType
            Case "DE", "KY"
                Select Case api.ContestPower
                    Case "HIGH"
                        PwrMultiplier = 1
                    Case "LOW"
                        PwrMultiplier = 2
                    Case "QRP"
                        PwrMultiplier = 3
                End Select
            Case "NJ"
                Select Case api.ContestPower
                    Case "HIGH"
                        PwrMultiplier = 1
                    Case "LOW"
                        PwrMultiplier = 2
                    Case "QRP"
                        PwrMultiplier = 4
                End Select
            Case "PA"
                Select Case api.ContestPower
                    Case "QRP"
                        PwrMultiplier = 2
                    Case Else
                        PwrMultiplier = 1
                End Select
            Case "VT"
                Select Case api.ContestPower
                    Case "QRP"
                        PwrMultiplier = 2
                    Case "LOW"
                        PwrMultiplier = 1.5
                    Case Else
                        PwrMultiplier = 1
                End Select
            Case "WI"
                Select Case api.ContestPower
                    Case "HIGH"
                        PwrMultiplier = 1
                    Case "LOW"
                        PwrMultiplier = 1.5
                    Case "QRP"
                        PwrMultiplier = 2
                End Select
            Case "MD"
                Select Case api.ContestPower
                    Case "LOW"
                        PwrMultiplier = 2
                    Case "QRP"
                        PwrMultiplier = 3
                    Case Else
                        PwrMultiplier = 1
                End Select

                ' Only for MD is the power factor multiplied by a station-category factor.
                ' Example: LOW (2) as ROVER (4) gives 8.
                Select Case AlleRelCommon.Station.CurrentContestInstance.StationCategory

                    Case "ROVER"
                        PwrMultiplier *= 4
                    Case "PORTABLE"
                        PwrMultiplier *= 3
                    Case "MOBILE"
                        PwrMultiplier *= 2
                End Select
        End Select

    End Function

    Private Function GetFirstExchangeText(ByVal EXCH As String) As String

        ' Returns the text before the first slash, so "ESX/NY" gives "ESX". Input without a slash,
        ' including an empty string, is returned as is.
        If InStr(EXCH, "/") = 0 Then Return EXCH
        Dim parts() As String = Split(EXCH, "/")
        Return parts(0)

    End Function

    ''' <summary>
    ''' Empty override, so name changes have no effect for this contest.
    ''' </summary>
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    Friend Overrides Function ExchangeErrorString(ByVal aContestName As String, ByVal aSentExch As String) As String

        Dim txt As String

        ' Any "?" in the sent exchange marks it as incomplete. An empty return means there is no
        ' error to show.
        If aSentExch.Contains("?") Then
            txt = "The Sent Exchange needs to be corrected for this contest!" & vbCr & vbCr & "  " & aSentExch
        Else
            txt = ""
        End If

        Return txt
    End Function

    Friend Overrides Function OtherCountyMultString() As String
        Dim mult As String = ""

        ' Only these four subtypes name a lookup list; every other subtype gets an empty string.
        Select Case api.SubType
            Case "7QP"
                Return "7QPLIST"
            Case "IN"
                Return "INLIST"
            Case "NEWE"
                Return "NEWELIST"
            Case "DE"
                Return "DELIST"
        End Select

        Return mult

    End Function


End Class
End Namespace
