' Builds the per-contact field section of a Cabrillo QSO line for a set of QSO-party contest
' subtypes, using a fixed-width column layout chosen by api.SubType. Station-wide values such as
' own call, sent exchange, rover mode and multi-two mode come from api, and per-contact values
' come from the late-bound contact object c. Each field is padded with api.StrPad. A sent exchange
' that still holds "?" outside rover mode produces an error text in place of the record. Unlisted
' subtypes return an empty string.
Namespace AlleRel.Net
Partial Class CQSOpartyNr

    Inherits IContest


    ''' <summary>
    ''' c is typed Object, so SNT, RCV, Callsign, RoverLocation, SentNR, NR, name and Run1Run2 are
    ''' resolved at run time, and a contact lacking one fails only when its subtype's branch reads
    ''' it.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        '0         10        20        30        40        50
        '123456789012345678901234567890123456789012345678901234567890
        Dim tempstring As String
        ' Rover mode takes the sent location from c.RoverLocation, so an unfinished sent exchange
        ' only blocks output in fixed-station mode.
        If api.ContestSentExch.Contains("?") AndAlso Not api.IsRoverMode Then
            tempstring =
                "    User error, correct contest dialog Sent Exchange:  " & api.ContestSentExch
            ' The field ok lets the warning reach entry window 1 only while it is False. Setting
            ' it True afterwards makes later contacts return the error text without repeating the
            ' message.
            If ok = False Then
                AlleRelCommon.Station.EntryWindowFor(1).NIMBAppendTextInvoke(
                    vbCr & "Invalid Cabrillo generated." & vbCr & "View the output file then correct contest dialog Sent Exchange!!",
                    AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
            End If

            ok = True
            Return tempstring
        End If

        Select Case api.SubType
            Case "AC", "AL", "AZ", "AR", "BC", "CO", "CP", "CT", "DE", "FL", "GA",
                 "HI", "IA", "ID", "IL", "IN", "IN7QPNE", "KS", "KY", "LA", "MARAC", "MCC", "ME",
                 "MI", "MO", "MS", "MT", "NC", "ND", "NE", "NEWE", "NH", "NJ", "NM", "NV", "NY",
                 "OH", "OK", "ON", "QC", "SC", "SD", "TN", "TX", "VT", "WA", "WV", "7QP"
                ' With RST, the sent block is 15+3+6 = 24 columns (call, report, location).
                ' Without it, the block drops to 21. The received exchange contributes only the
                ' token picked by LastToken.
                If IsRST() Then
                    If Not api.IsRoverMode() Then
                        tempstring = api.StrPad(api.MyCall, 15) & api.StrPad(c.SNT, 3) &
                                     api.StrPad(AlleRelCommon.LastToken(api.ContestSentExch, " "), 6) &
                                     api.StrPad(c.Callsign, 15) & api.StrPad(c.RCV, 3) &
                                     api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 18)
                    Else
                        tempstring = api.StrPad(api.MyCall, 15) & api.StrPad(c.SNT, 3) &
                                     api.StrPad(c.RoverLocation, 6) &
                                     api.StrPad(c.Callsign, 15) & api.StrPad(c.RCV, 3) &
                                     api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 18)
                    End If
                Else
                    If Not api.IsRoverMode() Then
                        tempstring = api.StrPad(api.MyCall, 15) &
                                     api.StrPad(AlleRelCommon.LastToken(api.ContestSentExch, " "), 6) &
                                     api.StrPad(c.Callsign, 15) &
                                     api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 18)
                    Else
                        tempstring = api.StrPad(api.MyCall, 15) & api.StrPad(c.RoverLocation, 6) &
                                     api.StrPad(c.Callsign, 15) &
                                     api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 18)
                    End If
                End If

            ' Same layout as the non-RST branch above, except the received location is padded to 6
            ' columns instead of 18.
            Case "WI"
                If Not api.IsRoverMode() Then
                    tempstring = api.StrPad(api.MyCall, 15) &
                                 api.StrPad(AlleRelCommon.LastToken(api.ContestSentExch, " "), 6) &
                                 api.StrPad(c.Callsign, 15) &
                                 api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 6)
                Else
                    tempstring = api.StrPad(api.MyCall, 15) & api.StrPad(c.RoverLocation, 6) &
                                 api.StrPad(c.Callsign, 15) &
                                 api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 6)
                End If

            Case "CA", "MAQP", "PA", "VA"
                If Not api.IsRoverMode() Then
                    ' Format "0000" zero-pads serials, so 7 becomes "0007". With the following
                    ' space, the location is padded to 5 so the sent block stays 15+4+1+5 = 25
                    ' columns.
                    tempstring = api.StrPad(api.MyCall, 15) & Format(c.SentNR, "0000") & " " &
                                 api.StrPad(AlleRelCommon.LastToken(api.ContestSentExch, " "), 5) &
                                 api.StrPad(c.Callsign, 15) & Format(c.NR, "0000") & " " &
                                 api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 18)
                Else
                    tempstring = api.StrPad(api.MyCall, 15) & Format(c.SentNR, "0000") & " " &
                                 api.StrPad(c.RoverLocation, 5) &
                                 api.StrPad(c.Callsign, 15) & Format(c.NR, "0000") & " " &
                                 api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 18)
                End If

            ' MN sends the first token of the sent exchange in a 10-column field, followed by the
            ' location. The received side uses c.name and the first, not last, token of the
            ' received exchange.
            Case "MN"
                tempstring = api.StrPad(api.MyCall, 15) &
                             api.StrPad(AlleRelCommon.FirstToken(api.ContestSentExch, " "), 10)
                If api.IsRoverMode() Then
                    tempstring &= api.StrPad(c.RoverLocation, 6)
                Else
                    tempstring &= api.StrPad(AlleRelCommon.LastToken(api.ContestSentExch, " "), 6)
                End If
                tempstring &= api.StrPad(c.Callsign, 15) &
                              api.StrPad(c.name, 10) &
                              api.StrPad(AlleRelCommon.FirstToken(RcvdExch(c), " "), 18)

            ' MD has no report or serial. The sent location uses the first token of the sent
            ' exchange, and both locations are 5 columns wide.
            Case "MD"
                tempstring = api.StrPad(api.MyCall, 15)
                If api.IsRoverMode() Then
                    tempstring &= api.StrPad(c.RoverLocation, 5)
                Else
                    tempstring &= api.StrPad(AlleRelCommon.FirstToken(api.ContestSentExch, " "), 5)
                End If
                tempstring &= api.StrPad(c.Callsign, 15) &
                              api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 5)

            Case Else
                ' An empty result marks an unsupported subtype and also skips the multi-two suffix
                ' below.
                tempstring = ""
        End Select

        If Len(tempstring) > 0 Then
            ' Run1Run2 minus one is appended as the transmitter number, so run 1 gives "0" and run
            ' 2 gives "1". The & operator converts the number to text.
            If api.IsMultiTwo() Then tempstring &= c.Run1Run2 - 1
        End If

        Return tempstring
    End Function

End Class
End Namespace
