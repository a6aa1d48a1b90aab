' Fills an empty exchange field for a state or province QSO party when space is pressed, trying
' one source after another. The sources, in order, are: the text after a slash in the callsign; a
' province lookup for stations flagged IsVE; fixed values for a few country prefixes; a "DX" or
' country-prefix default for stations outside the home area; and finally the state or section from
' call history. Each stage runs only while the field is still empty, and each skips values the
' contest subtype wants left blank. Values set from the prefix stage onward go through
' AlleRelCommon.SetForOverwrite before the method returns.
Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr
    Inherits IContest


    ''' <summary>
    ''' The callsign record c and the text boxes are late-bound Objects. Only c and ExchTextBox are
    ''' read or written here.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object, ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Text already in the exchange field is never replaced; the whole method does nothing in
        ' that case.
        If Len(ExchTextBox.Text) = 0 Then
            Dim ret As String
            Dim x As Integer = InStr(c.Callsign, "/")
            ' At least two characters must follow the slash. For example, "K1ABC/ME" gives x = 6
            ' and length 8 > 7, so "ME" is looked up. "K1ABC/M" has length 7, which is not > 7, so
            ' it is skipped.
            If x > 0 AndAlso Len(c.Callsign) > x + 1 Then
                ' A non-empty result from the QSOPARTY list for this subtype is used as the
                ' exchange. An empty result leaves the field for the stages below.
                ret = ValidateInLookup("QSOPARTY", Mid(c.Callsign, x + 1), api.ContestSubType())
                If Len(ret) > 0 Then ExchTextBox.Text = ret
            End If

            ' Every later stage is nested under this check. A value found by the slash lookup or
            ' the province lookup therefore leaves the method without reaching SetForOverwrite.
            If len(exchtextbox.Text)=0 Then
                if c.IsVE then
                    ' The province comes from the station's WPX prefix matched against the
                    ' state/province list.
                    ret = ValidateInLookup(StateProvinceListName, c.WPXPrefix)
                    If Len(ret) > 0 Then
                        Select Case SubType()
                            Case "AC"
                                Select Case ret
                                    ' These provinces get nothing here, so the field stays empty
                                    ' and the prefix, DX and call-history stages below still run.
                                    Case "NL", "PE", "NB", "NS"

                                    Case Else
                                        ' Other provinces are filled only when MyStateContest() is
                                        ' true.
                                        If MyStateContest() Then ExchTextBox.Text = ret
                                End Select
                            Case "BC", "ON", "QC"
                                ' A station in the contest's own province is left blank. For
                                ' example, in "ON" a lookup result of "ON" is skipped, while "QC"
                                ' is written.
                                If SubType() <> ret Then ExchTextBox.Text = ret
                            Case "CP"
                                Select Case ret
                                    Case "MB", "SK", "AB"

                                    Case Else
                                        ' As with "AC", the province is written only when
                                        ' MyStateContest() is true.
                                        If MyStateContest() Then ExchTextBox.Text = ret
                                End Select
                            Case "MCC"
                                Select Case ret
                                    Case "NB", "NS", "PE"

                                    Case Else
                                        ' For "MCC" every province except the three above is
                                        ' written without any MyStateContest() check.
                                        ExchTextBox.Text = ret
                                End Select
                            Case "PA"
                                Select Case ret
                                    ' In "PA", Ontario stations are left blank; any other province
                                    ' is written.
                                    Case "ON"
                                    Case Else
                                        ExchTextBox.Text = ret
                                End Select


                            Case Else
                                ' Subtypes with no rule of their own take any province the lookup
                                ' returns.
                                ExchTextBox.Text = ret
                        End Select
                    End If
                End If

                If Len(ExchTextBox.Text) = 0 Then
                    Select Case SubType()
                        ' For "MCC", the CY0 and CY9 prefixes map to fixed codes whether or not
                        ' MyStateContest() is true.
                        case "MCC"
                            Select Case c.CountryPrefix
                                Case "CY0"
                                    ExchTextBox.Text = "HAL"
                                Case "CY9"
                                    ExchTextBox.Text = "VIS"
                            End Select
                    End Select

                    if len(exchtextbox.text)=0 then
                        ' The prefix-to-exchange mapping below applies only when MyStateContest()
                        ' is true.
                        If MyStateContest() Then
                            Select Case SubType()
                                ' "PA" maps four prefixes. "HI" and "AK" each map only the other's
                                ' prefix, so a station from the contest's own state stays blank.
                                Case "PA"
                                    Select Case c.CountryPrefix
                                        Case "KH6"
                                            ExchTextBox.Text = "PAC"
                                        Case "KL"
                                            ExchTextBox.Text = "AK"
                                        Case "KP4"
                                            ExchTextBox.Text = "PR"
                                        Case "KP2"
                                            exchtextbox.text="VI"
                                    End Select
                                Case "HI"
                                    If c.CountryPrefix = "KL" Then
                                        exchtextbox.text="AK"
                                    End If
                                Case "AK"
                                    If c.CountryPrefix = "KH6" Then
                                        exchtextbox.text="HI"
                                    End If
                                ' These two subtypes get no prefix mapping.
                                Case "IN7QPNE", "MARAC"
                                Case Else
                                    Select Case c.CountryPrefix
                                        Case "KH6"
                                            ExchTextBox.Text = "HI"
                                        Case "KL"
                                            ExchTextBox.Text = "AK"
                                    End Select
                            End Select
                        End If

                        ' A value set by the prefix mappings is handed to SetForOverwrite and ends
                        ' the method.
                        If Len(ExchTextBox.Text) <> 0 Then
                            AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                            Exit Sub
                        End If

                        ' This choice reads api.ContestSubType, whereas the inner choices call
                        ' SubType().
                        Select Case api.ContestSubType
                            Case "MARAC"
                                If MyStateContest() Then
                                    ' MARAC tests IsUS rather than IsUSVE, so stations flagged
                                    ' IsVE also get "DX" here. KH6 and KL are excluded from "DX"
                                    ' in both branches.
                                    If Not c.IsUS And c.CountryPrefix <> "KH6" And c.CountryPrefix <> "KL" Then 'this satement will skip doing a DX state
                                        If InStr(c.Callsign, "/") = 0 Then
                                            ExchTextBox.Text = "DX"
                                        End If
                                    End If
                                End If
                            Case Else
                                If MyStateContest() Then
                                    If Not c.IsUSVE And c.CountryPrefix <> "KH6" And c.CountryPrefix <> "KL" Then 'this satement will skip doing a DX state
                                        Select Case subtype()
                                            Case "AC", "AR", "BC", "CA", "CO", "CP", "DE", "GA", "HI", "IA", "IN", "KS", "KY",
                                                 "MAQP", "ME", "MI", "MN", "MO", "MT", "NEWE", "NC", "ND", "NH", "NJ", "NY", "NV",
                                                 "OH", "QC", "SC", "VA", "WI", "7QP"
                                                ' A callsign containing a slash never gets a "DX"
                                                ' default.
                                                If InStr(c.Callsign, "/") = 0 Then
                                                    ExchTextBox.Text = "DX"
                                                End If
                                            Case "MCC"
                                                ' MCC sends the country prefix itself. CY0 and CY9
                                                ' are excluded because they map to fixed codes
                                                ' above.
                                                If InStr(c.Callsign, "/") = 0 And c.CountryPrefix <> "CY0" And c.CountryPrefix <> "CY9" Then
                                                    ExchTextBox.Text = c.CountryPrefix
                                                End If
                                            Case "PA"
                                                ' KP2 and KP4 are excluded from "DX" because PA maps
                                                ' them above.
                                                If InStr(c.Callsign, "/") = 0 And c.CountryPrefix <> "KP2" And c.CountryPrefix <> "KP4" Then
                                                    ExchTextBox.Text = "DX"
                                                End If
                                            Case Else
                                                If InStr(c.Callsign, "/") = 0 Then
                                                    ' Subtypes without a listed rule send the raw
                                                    ' country prefix instead of "DX".
                                                    ExchTextBox.Text = c.CountryPrefix
                                                End If
                                        End Select
                                    End If
                                End If
                        End Select

                        ' A DX or country default is handed to SetForOverwrite and ends the
                        ' method.
                        If Len(ExchTextBox.Text) <> 0 Then
                            AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                            Exit Sub
                        End If

                        ' The call-history fill needs the lookup enabled, valid history,
                        ' MyStateContest() and a US station. The Ands evaluate all their operands.
                        ' The field is always empty at this point, so in practice only the MARAC
                        ' test can block the fill.
                        If AlleRelCommon.IsCallHistoryLookup AndAlso
                                (c.CallHist.CallHistoryValid And
                                MyStateContest() And
                                c.IsUS) _
                                AndAlso Not (Len(ExchTextBox.Text) <> 0 Or SubType() = "MARAC") _
                                Then

                            Select Case SubType()
                                Case "NEWE"
                                    ret = c.CallHist.State
                                    ' Stations whose history state is one of these six are left
                                    ' blank; any other state is written.
                                    If ret = "CT" OrElse
                                        ret = "MA" OrElse
                                        ret = "RI" OrElse
                                        ret = "VT" OrElse
                                        ret = "NH" OrElse
                                        ret = "ME" Then

                                    Else
                                        ExchTextBox.Text = ret
                                        If Len(exchtextbox.text)>0 Then
                                            AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                                            Exit Sub
                                        End If
                                    End If
                                Case "MAQP"
                                    ret = c.CallHist.State
                                    Select Case ret
                                        ' MAQP leaves the seven listed states blank.
                                        Case "DE", "NJ", "MD", "NY", "PA", "VA", "WV"

                                        Case Else
                                            ExchTextBox.Text = ret
                                            If Len(exchtextbox.text)>0 Then
                                                AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                                                Exit Sub
                                            End If
                                    End Select
                                Case "7QP"
                                    ret = c.CallHist.State
                                    Select Case ret
                                        ' 7QP leaves its eight listed states blank.
                                        Case "WA", "OR", "MT", "ID", "NV", "UT", "WY", "AZ"

                                        Case Else
                                            ExchTextBox.Text = ret
                                            If Len(exchtextbox.text)>0 Then
                                                AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                                                Exit Sub
                                            End If
                                    End Select
                                Case "IN7QPNE"
                                    ret = c.CallHist.State
                                    Select Case ret

                                        'Check for DE
                                        Case "DE"

                                            'Check for IN7QP states
                                        Case "WA", "OR", "MT", "ID", "NV", "UT", "WY", "AZ"

                                            'Check for New England.
                                        Case "CT", "MA", "RI", "VT", "NH", "ME"

                                        ' For IN7QPNE, Delaware, the 7QP states, the New England
                                        ' states and Indiana are all left blank. Only other states
                                        ' are written.
                                        Case "IN" ' Indiana is OK


                                        Case Else
                                            ExchTextBox.Text = ret
                                            If Len(exchtextbox.text)>0 Then
                                                AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                                                Exit Sub
                                            End If
                                    End Select

                                Case "PA"
                                    ' PA uses the history section, not the state, and leaves EPA
                                    ' and WPA blank.
                                    ret = c.CallHist.Sect
                                    If ret = "EPA" OrElse ret = "WPA" Then

                                    Else
                                        ExchTextBox.Text = ret
                                        If Len(exchtextbox.text)>0 Then
                                            AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                                            Exit Sub
                                        End If
                                    End If
                                Case Else
                                    ret = c.CallHist.State
                                    ' A history state equal to the subtype is skipped. For
                                    ' example, in "OH" a history state of "OH" stays blank. This
                                    ' is the last stage, so no Exit Sub is needed after it.
                                    If SubType() <> ret Then ' skip the value we just did.
                                        ExchTextBox.Text = ret
                                        If Len(exchtextbox.text)>0 Then
                                            AlleRelCommon.SetForOverwrite(ExchTextBox, "")

                                        End If
                                    End If
                            End Select
                        End If
                    End If
                End If
            End If
        End If
    End Sub
End Class
End Namespace
