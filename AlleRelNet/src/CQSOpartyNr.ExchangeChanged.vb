' Validates and classifies the first exchange field of a QSO party contact as it is edited,
' deciding the contact's section, exchange and auxiliary text. It first warns when the chosen
' party does not match whether the station is in-state, then resolves the typed text against the
' QSOPARTY lookup, then a state/province list, then per-contest DX rules. A later stage refines
' the section through contest-specific lookups, and a final step stores the resolved value in
' Exchange1 or marks the section as "ERR". The result in ambiguousSect drives every later stage,
' and an empty value at the end means the exchange could not be resolved.
Imports AlleRel
Imports AlleRel.TelnetSupport
Imports AlleRel.DBSupport

Namespace AlleRel.Net
Partial Class CQSOpartyNr
    Inherits IContest

    ''' <summary>
    ''' Works on the contact object c and the exchange text box late-bound. Results land in c.Sect,
    ''' c.MiscText and c.Exchange1.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' Cleared first so values from an earlier edit never survive when the new text resolves to
        ' nothing.
        c.Sect = ""
        c.MiscText = ""

        Dim ambiguousSect As String
        Dim nsect As String
        Dim msg As String

        Select Case api.SubType()
            Case "7QP", "NEWE", "IN", "DE"
                ' For these parties an out-of-state station has chosen an in-state party, so the
                ' box is emptied and the warning is written to entry window 1.
                If Not MyStateContest(Nothing) Then
                    ' This is a QSO Party out of state station.
                    ExchTextBox.text = ""
                    msg = "Invalid contest selection. Logging is disabled. Select QSO Party: " & _
                          "IN7QPNE or correct your ARRL Section."
                    AlleRelCommon.Station.EntryWindowFor(1).NIMBAppendTextInvoke(msg, AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
                End If
            Case "IN7QPNE"
                ' The combined party is the reverse case: an in-state station must pick its own
                ' party instead.
                If MyStateContest(Nothing) Then
                    ' This is an in-state QSO party station
                    ExchTextBox.text = ""
                    msg = "Invalid contest selection. Logging is disabled. Select your in-state QSO Party " & _
                          "or correct your ARRL Section."
                    AlleRelCommon.Station.EntryWindowFor(1).NIMBAppendTextInvoke(msg, AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
                End If
        End Select


        Dim text = GetFirstExchangeText(c.Exchange1)
        ' A non-empty result means the text is a known county or area code for this contest
        ' subtype; each later stage tests that emptiness.
        ambiguousSect = DBSupport.ValidateInLookup("QSOPARTY", text, api.ContestSubType(), False)


        Select Case api.SubType()
            Case "7QP", "AC", "CP", "MARAC", "NEWE", "PA", "MAQP", "IN7QPNE"  'QSO Parties
            ' Contests outside the QSO party list use their own subtype name as the section
            ' whenever the text matched.
            Case Else
                If Len(ambiguousSect) > 0 Then
                    c.Sect = api.SubType()
                End If
        End Select

        Select Case api.SubType()
            Case "MARAC"
                ' Do nothing. exchange should be put into c.Sect.
            Case Else
                ' Only unmatched text of two or more characters is retried, and only for an
                ' in-state contest, a contact outside my state, and a US/VE/KL/KH6/KP4/KP2 or
                ' slashed call.
                If ambiguousSect.Length = 0 AndAlso text.Length > 1 Then
                    If MyStateContest(Nothing) AndAlso Not IsQsoMyState(api.MyState(), text, c.CountryPrefix) AndAlso (c.IsUSVEKLKH6KP4KP2 _
                        Or InStr(c.Callsign, "/") <> 0) Then
                        ' The state/province code replaces the section, so a matching out-of-state
                        ' entry resolves as its state.
                        ambiguousSect = DBSupport.ValidateInLookup(StateProvinceListName(), text, "", False)
                        c.Sect = ambiguousSect
                    End If
                End If
        End Select

        ' Reached only when nothing has matched yet, so these branches decide whether an in-state
        ' station logged a DX contact.
        If Len(ambiguousSect) = 0 And MyStateContest(Nothing) Then  'nope, not DX
            Select Case api.SubType()
                Case "AC", "AR", "BC", "CA", "CO", "CP", "GA", "HI", "IA", "IN", "KS", "KY", "MI", "MN", _
                     "MO", "MT", "NC", "ND", "NJ", "NY", "OH", "QC", "SC", "WI"
                    ' A call outside K, KH6, KL and VE counts as DX here; an empty callsign is
                    ' skipped because its prefix is not yet known.
                    If c.CountryPrefix <> "K" And _
                            c.CountryPrefix <> "KH6" And _
                            c.CountryPrefix <> "KL" And _
                            c.CountryPrefix <> "VE" And _
                            c.Callsign <> "" Then
                        PopulateDxExch(c, text, ambiguousSect)
                    End If

                Case "MAQP"
                    If c.CountryPrefix <> "K" And _
                            c.CountryPrefix <> "KH6" And _
                            c.CountryPrefix <> "KL" And _
                            c.CountryPrefix <> "VE" And _
                            c.Callsign <> "" Then
                        ' MAQP shows "DX" in the box but records the country prefix as the
                        ' section.
                        ambiguousSect = "DX"
                        ExchTextBox.Text = ambiguousSect
                        c.Sect = c.CountryPrefix
                    End If


                Case "MARAC"
                    If c.CountryPrefix <> "K" And _
                            c.CountryPrefix <> "KH6" And _
                            c.CountryPrefix <> "KL" And _
                            c.Callsign <> "" Then
                        PopulateDxExch(c, text, ambiguousSect)
                    End If
                Case "MCC"
                    ' MCC accepts the typed text only when it equals the contact's own prefix,
                    ' excluding CY0 and CY9.
                    If c.CountryPrefix <> "CY0" And _
                            c.CountryPrefix <> "CY9" And _
                            c.CountryPrefix = text Then
                        ambiguousSect = text
                    End If
                Case "PA"
                    If Not c.IsUSVEKLKH6KP4KP2 And c.Callsign <> "" Then
                        PopulateDxExch(c, text, ambiguousSect)
                    End If

                Case Else
                    If c.CountryPrefix = text Then
                        ambiguousSect = text
                    End If


                    'The following are contests that don't use QP abbreviations for DX
                    Select Case api.ContestSubType()
                        ' This inner choice uses ContestSubType rather than SubType. A typed "DX"
                        ' is accepted; a typed prefix is cleared, and that later check wins.
                        Case "VA", "NH", "NV", "DE", "ME", "NEWE", "7QP"
                            If ExchTextBox.Text = "DX" Then
                                ambiguousSect = ExchTextBox.Text
                            End If
                            If ExchTextBox.Text = c.CountryPrefix Then
                                ambiguousSect = ""
                            End If

                    End Select
            End Select
        End If


        ' Skipped when the box reads "DX", so DX entries keep the section set earlier.
        If Len(ambiguousSect) > 0 And MyStateContest(Nothing) And ExchTextBox.Text <> "DX" Then

            Select Case api.ContestSubType()
                Case "AC"
                    nsect = DBSupport.ValidateInLookup("AC_EXCH", text, "", False)
                    If nsect.Length > 0 Then
                        c.sect = nsect
                    End If
                Case "CP"
                    nsect = DBSupport.ValidateInLookup("CP_EXCH", text, "", False)
                    If nsect.Length > 0 Then
                        c.sect = nsect
                    End If
                Case "DE", "MAQP"
                    ' Right keeps the last two characters of the lookup result, e.g. "XYZDE" gives
                    ' "DE". Exit Sub skips the final step, so Exchange1 is set here instead.
                    nsect = Right(DBSupport.ValidateInLookup("QSOPARTY", ambiguousSect, api.ContestSubType(), False), 2)
                    If Len(nsect) > 0 Then
                        c.Sect = nsect
                        c.MiscText = ambiguousSect
                        c.Exchange1 = ambiguousSect
                        Exit Sub
                    End If
                Case "IN", "7QP", "NEWE", "MARAC"
                    ' Left keeps the first two characters. Exiting leaves Exchange1 as typed.
                    nsect = Left(DBSupport.ValidateInLookup("QSOPARTY", ambiguousSect, api.ContestSubType(), False), 2)
                    If Len(nsect) > 0 Then
                        c.Sect = nsect
                        c.MiscText = ambiguousSect
                        Exit Sub
                    End If
                Case "PA"
                    ' The reverse lookup's last three characters become the section only if they
                    ' are "EPA" or "WPA"; other results keep the earlier section.
                    nsect = Right(DBSupport.ReverseValidateInLookup("QSOPARTY", ambiguousSect, api.ContestSubType()), 3)
                    If (nsect = "EPA" OrElse nsect = "WPA") Then
                        c.Sect = nsect
                    End If

            End Select
        End If

        If Len(ambiguousSect) > 0 Then
            If Not (MyStateContest(Nothing)) Then

                Select Case api.ContestSubType()
                    Case "IN7QPNE"
                        ' For out-of-state stations in the combined party, a 3-character code
                        ' ending "DE" maps to section DE. A 5-character code uses its first two
                        ' characters, so "ABCDE" gives "AB".
                        Select Case Len(ambiguousSect)
                            Case 3
                                If ambiguousSect.Length = 3 AndAlso Right(ambiguousSect, 2) = "DE" Then
                                    c.Sect = "DE"
                                    c.MiscText = ambiguousSect
                                End If
                            Case 5
                                c.Sect = Left(ambiguousSect, 2)
                                c.MiscText = ambiguousSect
                        End Select
                End Select

            Else

                Select Case api.ContestSubType()
                    Case "DE", "IN", "7QP", "NEWE", "MARAC"
                        ' In-state stations of these parties keep the raw typed text as MiscText.
                        c.MiscText = text
                End Select


            End If
        End If


        ' A resolved value is stored as the normalized exchange. Otherwise the section "ERR" marks
        ' the entry as invalid.
        If Len(ambiguousSect) > 0 Then
            c.Exchange1 = ambiguousSect
        Else
            c.Sect = "ERR"
        End If
    End Sub


End Class
End Namespace
