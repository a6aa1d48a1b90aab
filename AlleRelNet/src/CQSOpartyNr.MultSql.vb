' Formats the received and sent exchanges for state QSO party contests, names the ADIF field that
' holds the multiplier, and builds an SQL condition that identifies earlier log rows with the same
' multiplier. MultSqlString works on the late-bound contact object. It may first fill in an empty
' Exchange1 from the callsign's portable suffix. It then checks the first exchange token against
' the QSOPARTY lookup and picks a condition by contest subtype. Every early exit, and every branch
' except the final Else, leaves the sentinel "EXIT" as the result.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr
    Inherits IContest

    ''' <summary>
    ''' Joins the optional RST, the optional three-digit serial and the exchange text. For example,
    ''' an RST of "599" becomes "599  ", and a serial of 7 becomes "007 ".
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Dim strRcvdExch As String = ""

        ' Only two spaces are appended before truncating to five characters, so a two-character
        ' RST such as "59" gives four characters, not five.
        If IsRST() Then strRcvdExch = strRcvdExch & Left(c.RCV & "  ", 5)
        If IsNR() Then strRcvdExch = strRcvdExch & Format$(c.NR, "000") & " "

        Select Case api.SubType()
            ' For these subtypes the longer of MiscText and Exchange1 is used. When both are five
            ' characters long, Exchange1 wins, and on a tie at any other length Exchange1 is used
            ' as well.
            Case "DE", "IN", "MARAC", "NEWE", "7QP"
                If Len(c.MiscText) = Len(c.Exchange1) AndAlso Len(c.Exchange1) = 5 Then
                    strRcvdExch = strRcvdExch & c.Exchange1
                ElseIf Len(c.MiscText) > Len(c.Exchange1) Then
                    strRcvdExch = strRcvdExch & c.MiscText
                Else
                    strRcvdExch = strRcvdExch & c.Exchange1
                End If
            Case Else
                strRcvdExch = strRcvdExch & c.Exchange1
        End Select

        RcvdExch = strRcvdExch

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' Both the "001" and the "#" placeholders in the contest's sent-exchange template are
        ' replaced, every occurrence, with the three-digit sent serial. For example, a template of
        ' "599 #" with SentNR 42 gives "599 042".
        SentExch = Replace(Replace(api.ContestSentExch(), "001", Format$(c.SentNR, "000"), 1, -1), "#", Format$(c.SentNR, "000"), 1, -1)

    End Function
    Friend Overrides Function SectionADIFName() As String

        ' PA and NV store the multiplier under the ADIF SECTION field; every other subtype uses
        ' STATE.
        Select Case api.ContestSubType()
            Case "PA", "NV"
                SectionADIFName = "SECTION"
            Case Else
                SectionADIFName = "STATE"
        End Select

    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim strSql As String = ""
        Dim strMultSql As String
        ' Default sentinel, returned by every Exit Function below that does not assign a
        ' condition.
        MultSqlString = "EXIT"

        If TypeName(c) <> "PacketSpotMyCQ" Then
            'This part makes sure that we aren't saving dupe and/or callsign change info when it comes from a PacketSpotMyCQP

            Dim s1 As String()

            ' For a call of the form X/Y, Y is looked up as the QSO party exchange, but only when
            ' Exchange1 is still empty. Because c is passed ByRef and late bound, the found value
            ' is written back into the contact.
            s1 = c.callsign.split("/")

            If s1.Length > 1 Then
                If c.exchange1.length = 0 Then
                    c.exchange1 = DBSupport.ValidateInLookup("QSOPARTY", s1(1), api.ContestSubType, False)
                End If
            End If

            If Not IsNoMults() Then
                ' A Contact whose error text mentions "Exchange" gets no multiplier query.
                If TypeName(c) = "Contact" AndAlso InStr(QsoErrorString(c), "Exchange") > 0 Then
                    Exit Function
                End If
                If Not c.IsDupe Then

                    ' Defaults to counting the QSO as a multiplier. For the listed subtypes,
                    ' in-state operation inverts IsMyStateQSOAMult, keyed by the subtype or, for
                    ' 7QP and NEWE, by the contact's Sect.
                    Dim IsQSOAMult As Boolean = True
                    Select Case api.SubType()
                        Case "AZ", "CT", "DE", "FL", "GA", "KS", "MN"
                            If MyStateContest(Nothing) Then
                                IsQSOAMult = Not DBSupport.IsMyStateQSOAMult(c, api.SubType())
                            End If
                        Case "7QP", "NEWE"
                            If MyStateContest(Nothing) Then
                                IsQSOAMult = Not DBSupport.IsMyStateQSOAMult(c, c.Sect)
                            End If
                    End Select

                    Dim strFirstExch As String

                    strFirstExch = GetFirstExchangeText(c.Exchange1)
                    ' Single quotes are doubled so the token can sit inside an SQL string literal.
                    Dim strFirstExchSql As String = strFirstExch.Replace("'", "''")
                    Dim firstExchEmpty As Boolean = (strFirstExch.Length = 0)

                    ' strSql stays empty when the token is empty or the lookup returns nothing.
                    ' Below, an empty strSql means the exchange is not in the lookup.
                    If Not firstExchEmpty Then strSql = DBSupport.ValidateInLookup("QSOPARTY", strFirstExch, api.ContestSubType, False)

                    ' County-multiplier contests worked from outside the state ignore exchanges
                    ' that are not in the lookup.
                    If IsCountyAMult() And Not MyStateContest(Nothing) And strSql.Length = 0 Then
                        'do nothing
                    ElseIf Not IsCountyAMult() And Len(strSql) > 0 And IsQSOAMult Then
                        ' In non-county contests a valid exchange that counts only has its country
                        ' prefix corrected; no condition is built, so "EXIT" is returned.
                        CorrectCountryPrefix(c)
                    Else
                        Select Case api.SubType()
                            Case "AC", "BC", "CA", "CP", "GA", "IA", "IN", "IN7QPNE", "KY", "MT", "ND", "NY", "SC", "WI"
                                ' These subtypes give no DX multiplier: an unknown exchange from
                                ' outside US, VE, KL and KH6, or an empty exchange, ends the
                                ' check.
                                If (Len(strSql) = 0 And Not IsCallUsVeKlKh6(c)) Or firstExchEmpty Then
                                    Exit Function
                                Else
                                    If api.SubType() = "CA" AndAlso TypeName(c) = "Contact" AndAlso MyStateContest(Nothing) AndAlso DBSupport.GetNumMults(c.roverlocation, c.Timestamp, 0) > 57 Then
                                        'We want to allow people who run out of the county CA multipliers to work CA rovers.
                                        'And vice versa.  But once we hit DX for CA we don't want to allow the rover contacts.
                                        MultSqlString = "EXIT"
                                        Exit Function
                                    Else
                                        If IsQSOAMult Then
                                            ' Excludes rows whose CountryPrefix equals the
                                            ' exchange. For token "ABC" this gives "Exchange1 =
                                            ' 'ABC' and CountryPrefix <> 'ABC'".
                                            strMultSql = "Exchange1 = '" & strFirstExchSql & "' and CountryPrefix <> '" & strFirstExchSql & "'"
                                        Else
                                            strMultSql = "Exchange1 = '" & strFirstExchSql & "'"
                                        End If
                                    End If
                                End If
                            Case "AR", "CO", "KS", "MN", "MO", "NC", "NJ", "OH", "MI", "QC"
                                If Len(strSql) = 0 And Not IsCallUsVeKlKh6(c) Then
                                    ' All DX stations share one multiplier, stored under sect
                                    ' 'DX'.
                                    strMultSql = "sect = 'DX'"
                                ElseIf firstExchEmpty Then
                                    Exit Function
                                Else
                                    strMultSql = "Exchange1 = '" & strFirstExchSql & "' and CountryPrefix <> '" & strFirstExchSql & "'"
                                End If

                            Case "PA"
                                ' KP2 and KP4 calls are not sent down the DX path here, even when
                                ' their exchange is unknown.
                                If Len(strSql) = 0 And Not IsCallUsVeKlKh6(c) And c.CountryPrefix <> "KP2" And c.CountryPrefix <> "KP4" Then
                                    strMultSql = "sect = 'DX'"
                                ElseIf firstExchEmpty Then
                                    Exit Function
                                Else
                                    strMultSql = "Exchange1 = '" & strFirstExchSql & "' and CountryPrefix <> '" & strFirstExchSql & "'"
                                End If
                            Case "MCC"
                                If Len(strSql) = 0 And Not IsCallUsVeKlKh6(c) And c.CountryPrefix <> "CY0" And c.CountryPrefix <> "CY9" Then
                                    ' DX counts once per country prefix; CY0 and CY9 calls are not
                                    ' sent down this path.
                                    strMultSql = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                                ElseIf firstExchEmpty Then
                                    Exit Function
                                Else
                                    strMultSql = "Exchange1 = '" & strFirstExchSql & "' and CountryPrefix <> '" & strFirstExchSql & "'"
                                End If
                            Case "MARAC"
                                ' The check uses IsCallUsKlKh6 rather than IsCallUsVeKlKh6, and an
                                ' unknown exchange gives no multiplier at all.
                                If Len(strSql) = 0 And Not IsCallUsKlKh6(c) Then
                                    Exit Function
                                ElseIf firstExchEmpty Then
                                    Exit Function
                                Else
                                    strMultSql = "Exchange1 = '" & strFirstExchSql & "' and CountryPrefix <> '" & strFirstExchSql & "'"
                                End If
                            Case "VA"
                                If Len(strSql) = 0 And Not IsCallUsVeKlKh6(c) Then
                                    ' Outside US, VE, KL and KH6, DX multipliers are counted per
                                    ' country prefix.
                                    strMultSql = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                                Else
                                    'Routine to handle 2 mults from the same QSO.
                                    If NumMults() = 2 AndAlso TypeName(c) = "Contact" AndAlso DBSupport.IsQSOMult1Mult2(strFirstExch, 1, c.Timestamp, ContestType.NO_TYPE) Then
                                        MultSqlString = "EXIT"
                                        Exit Function
                                    Else
                                        CorrectCountryPrefix(c)
                                        If Not firstExchEmpty Then
                                            strMultSql = "Exchange1 = '" & strFirstExchSql & "' and CountryPrefix <> '" & strFirstExchSql & "'"
                                        Else
                                            Exit Function
                                        End If
                                    End If
                                End If
                            Case Else
                                If Len(strSql) = 0 And Not IsCallUsVeKlKh6(c) Then
                                    Dim MaxMults As Integer
                                    Select Case api.SubType()
                                        Case "7QP", "NH", "WA"
                                            ' A cap on DX multipliers; a value of 0 means no cap.
                                            MaxMults = 10
                                        Case "IL"
                                            MaxMults = 5
                                        Case "NV"
                                            MaxMults = 20
                                        Case Else
                                            MaxMults = 0
                                    End Select
                                    If MaxMults > 0 Then
                                        ' A cap of 10 stops new DX multipliers once 10 are logged,
                                        ' because 10 > 9.
                                        If DBSupport.NumDXMultsInLog(c.Timestamp) > MaxMults - 1 Then
                                            MultSqlString = "EXIT"
                                            Exit Function
                                        Else
                                            strMultSql = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                                        End If
                                    Else
                                        strMultSql = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                                    End If
                                Else
                                    ' The prefix is corrected before the exchange is turned into a
                                    ' condition.
                                    CorrectCountryPrefix(c)
                                    'Allowing two mults from a single exchange splits into CT type couting already so...
                                    If firstExchEmpty Then
                                        Exit Function
                                    ElseIf IsQSOAMult Then
                                        strMultSql = "Exchange1 = '" & strFirstExchSql & "' and CountryPrefix <> '" & strFirstExchSql & "'"
                                    Else
                                        strMultSql = "Exchange1 = '" & strFirstExchSql & "'"
                                    End If
                                End If
                        End Select

                        ' In-state MAQP replaces whatever condition was built above with one keyed
                        ' on Sect. When Sect equals CountryPrefix the contact is matched against
                        ' the 'DX' rows, and otherwise against the non-DX rows.
                        If MyStateContest(Nothing) Then
                            Select Case api.SubType()
                                Case "MAQP"
                                    If c.Sect = c.CountryPrefix Then
                                        strMultSql = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "' and exchange1 = 'DX'"
                                    Else
                                        strMultSql = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "' and exchange1 <> 'DX'"
                                    End If
                            End Select
                        End If
                        ' Each path that reaches this point has assigned strMultSql.
                        MultSqlString = strMultSql
                    End If

                End If
            End If
        End If

    End Function
End Class
End Namespace
