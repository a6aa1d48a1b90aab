' Builds the SQL used to spot a duplicate contact, shaped by contest subtype. AR and
' high-frequency NV contacts get a complete DXLog query prefixed "SqlStr= "; other paths yield
' only a fragment starting " and " for exchange1 or MiscText. Contact values have single quotes
' doubled before entering quoted literals. Subtypes that don't return early fall through to a
' shared block that picks the final fragment.
Imports AlleRel.AlleRelCommon
Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr
    Inherits IContest


    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Dim SqlString As String = ""
        Dim idx As Integer

        Select Case api.ContestSubType
            Case "AR"
                Dim sb As New System.Text.StringBuilder
                sb.AppendFormat("SqlStr= select * from DXLog where {0} and Call = '{1}' ", AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString, Replace(c.CallSign, "'", "''"))
                ' FM matches only FM, USB and LSB match each other, and other modes use the
                ' contest's digital-mode clause if non-empty, else an exact mode match.
                Select Case c.mode
                    Case "FM"
                        sb.AppendFormat(" and band = {0} and Mode = 'FM'", AlleRelCommon.uNum(AlleRelCommon.BandFor(c.Freq)))
                    Case "USB", "LSB"
                        sb.AppendFormat(" and band = {0} and (Mode = 'USB' or Mode = 'LSB')", AlleRelCommon.uNum(AlleRelCommon.BandFor(c.Freq)))
                    Case Else
                        If AlleRelCommon.Station.CurrentContest.DigitalModeSqlString(c) = "" Then
                            sb.AppendFormat(" and band = {0} and Mode = '{1}'", AlleRelCommon.uNum(AlleRelCommon.BandFor(c.Freq)), Replace(c.Mode, "'", "''"))
                        Else
                            sb.AppendFormat(" and band = {0}{1}", AlleRelCommon.uNum(AlleRelCommon.BandFor(c.Freq)), AlleRelCommon.Station.CurrentContest.DigitalModeSqlString(c))
                        End If
                End Select
                ' A blank exchange adds no exchange1 condition, so call, band and mode alone
                ' decide.
                If Trim(c.Exchange1).Length > 0 Then
                    sb.AppendFormat(" and exchange1 = '{0}' ", Replace(Trim(c.Exchange1), "'", "''"))
                End If
                SqlString = sb.ToString
                Return SqlString
            Case "DE", "IN", "7QP", "NEWE"
                ' Returns early only when MiscText is non-blank; otherwise control reaches the
                ' shared exchange1 logic below.
                If MyStateContest(Nothing) = True Then
                    If Trim(c.MiscText).Length > 0 Then
                        SqlString = " and MiscText = '" + Replace(Trim(c.MiscText), "'", "''") + "' "
                        Return SqlString
                    End If
                End If
            ' PA does not return here, so the shared block may overwrite this fragment.
            Case "PA"
                If MyStateContest(Nothing) = True Then
                    If Trim(c.MiscText).Length > 0 Then
                        SqlString = " and MiscText = '" + Replace(Trim(c.MiscText), "'", "''") + "' "
                    End If
                End If
            Case "NV"
                ' Above 49999 the full query is returned, but a qualifying MiscText replaces it
                ' with a bare fragment.
                If c.freq > 49999 Then
                    SqlString = "SqlStr= Select * from DXLog where" &
                        AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString & "and Call = '" &
                        Replace(c.CallSign, "'", "''") & "' and Band>49 and Exchange1 = '" &
                        Replace(Trim(c.Exchange1), "'", "''") & "' "
                    If MyStateContest(Nothing) = True Then
                        If Trim(c.MiscText).Length > 0 Then
                            SqlString = " and MiscText = '" + Replace(Trim(c.MiscText), "'", "''") + "' "
                        End If

                    End If
                    Return SqlString
                Else
                    If MyStateContest(Nothing) = True Then
                        If Trim(c.MiscText).Length > 0 Then
                            SqlString = " and MiscText = '" + Replace(Trim(c.MiscText), "'", "''") + "' "
                        End If
                    End If
                End If

        End Select

        ' A non-blank exchange takes precedence over any fragment set above. With a blank exchange
        ' and no "/" in the call, SqlString keeps its earlier value, possibly "".
        If Trim(c.Exchange1).Length > 0 Then
            SqlString = " and exchange1 = '" + Replace(Trim(c.Exchange1), "'", "''") + "' "
        Else
            idx = InStr(c.Callsign, "/")
            If idx <> 0 Then
                If idx = c.callsign.length Then
                    GoTo skip
                End If
                If idx < c.callsign.length Then
                    ' For "K1ABC/XYZ", idx is 6 and "XYZ" is looked up; a non-empty result leaves
                    ' SqlString unchanged.
                    Dim suffixLookup = DBSupport.ValidateInLookup("QSOPARTY", Mid(c.Callsign, idx + 1), api.ContestSubType, False)
                    If suffixLookup.Length > 0 Then
                        GoTo skip
                    End If
                End If

                Select Case api.ContestSubType()
                    Case "DE", "IN", "7QP", "NEWE"
                        If MyStateContest(Nothing) = True Then
                            SqlString = " and MiscText = '" + Replace(Trim(c.MiscText), "'", "''") + "' "
                        End If
                    Case Else
                        ' Exchange1 is blank on this path, so this yields " and exchange1 = '' ".
                        SqlString = " and exchange1 = '" + Replace(Trim(c.Exchange1), "'", "''") + "' "
                End Select
skip:
            End If

        End If


        DupeSqlString = SqlString

    End Function

End Class
End Namespace
