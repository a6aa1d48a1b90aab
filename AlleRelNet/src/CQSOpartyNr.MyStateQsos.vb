' Decides, for state QSO party contests, whether a received exchange counts as in the home area
' and how often multipliers are counted. Each method branches on a contest subtype read from the
' shared api object. AlleRelCommon.StateForSection maps sections to states, and DBSupport lookups
' normalize exchanges for the Atlantic and Canada Day contests. IsCountyAMult and IsMultPer also
' call MyStateContest to treat in-state and out-of-state entries differently. The methods keep no
' state of their own, so no call order is required among them.
Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr
    Inherits IContest

#Region "Not Used"
#End Region

#Region "Used"
    ''' <summary>
    ''' Returns True when the exchange aStr, with the station prefix, falls in the contest's home
    ''' area. The branch is chosen by api.ContestSubType, while the SubType argument is used only by
    ''' the fallback equality test.
    ''' </summary>
    Private Function IsQsoMyState(ByVal SubType As String, ByVal aStr As String, ByVal prefix As String) As Boolean

        Dim Retcode As Boolean = False

        Select Case api.ContestSubType
            Case "AC"
                Select Case aStr
                    Case "NL", "PE", "NB", "NS"
                        Retcode = True
                    Case Else
                        Dim r As String
                        ' When the raw exchange is not one of the four codes, it is passed through
                        ' the AC_EXCH lookup and the result is tested again, so any alias the
                        ' table maps to NS, for example, still counts.
                        r = DBSupport.ValidateInLookup("AC_EXCH", aStr, "", False)
                        Select Case r
                            Case "NL", "PE", "NB", "NS"
                                Retcode = True
                            Case Else
                                'everything else has no multiplier for Atlantic contest
                        End Select
                End Select
            Case "CP"
                Select Case aStr
                    Case "MB", "SK", "AB"
                        Retcode = True
                    Case Else
                        Dim r As String
                        ' Same two-step check as the AC branch, using the CP_EXCH table.
                        r = DBSupport.ValidateInLookup("CP_EXCH", aStr, "", False)
                        Select Case r
                            Case "MB", "SK", "AB"
                                Retcode = True
                            Case Else
                                'everything else has no multiplier for Canada Day contest
                        End Select
                End Select

            Case "HI"
                ' The section is mapped to a state first; if that does not give HI, the literal
                ' exchange KH6 is still accepted.
                Select Case AlleRelCommon.StateForSection(aStr, prefix)
                    Case "HI"
                        Retcode = True
                    Case Else
                        If aStr = "KH6" Then
                            Retcode = True
                        End If
                End Select
            Case "MD"
                Select Case aStr
                    Case "MDC"
                        Retcode = True
                End Select
            Case "ME"
                Select Case aStr
                    Case "ME"
                        Retcode = True
                End Select
            Case "NEWE"
                Select Case AlleRelCommon.StateForSection(aStr, prefix)
                    Case "CT", "MA", "RI", "VT", "NH", "ME"
                        Retcode = True
                End Select
            Case "MAQP"
                Select Case AlleRelCommon.StateForSection(aStr, prefix)
                    Case "DE", "MD", "DC", "NJ", "NY", "PA", "VA", "WV"
                        Retcode = True
                End Select
            Case "MCC"
                Select Case aStr
                    ' Matches the raw exchange with no lookup, so only these exact spellings
                    ' count.
                    Case "NB", "NS", "PE", "PEI", "MAR", "CY0", "CY9"
                        Retcode = True
                End Select
            Case "7QP"
                Select Case AlleRelCommon.StateForSection(aStr, prefix)
                    Case "WA", "OR", "WY", "MT", "ID", "UT", "NV", "AZ"
                        Retcode = True
                End Select
            Case "PA"
                Select Case AlleRelCommon.StateForSection(aStr, prefix)
                    Case "PA"
                        Retcode = True
                End Select
            Case Else
                ' Any other subtype counts as home only when the exchange equals the SubType
                ' argument exactly, e.g. SubType "OH" with exchange "OH".
                If SubType = aStr Then
                    Retcode = True
                End If
        End Select
        Return Retcode
    End Function

    Private Function IsCountyAMult() As Boolean
        ' Counties are multipliers unless the subtype is listed below and MyStateContest reports
        ' an in-state entry, in which case False is returned.
        Dim Retcode As Boolean = True

        Select Case api.SubType
            Case "AK", "AZ", "CA", "CP", "CT", "DE", "FL", "GA", "ID", "KS", "MN", "NEWE", "OR", "7QP"
                If MyStateContest(Nothing) Then
                    Retcode = False
                End If
            Case Else
                'Everything is a mult
        End Select
        Return Retcode
    End Function

    ''' <summary>
    ''' Maps api.SubType to how often a multiplier may be counted. For an in-state AC entry, m = 1
    ''' gives once per band and any other value gives once per band and mode; m is only read here
    ''' despite ByRef.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        Select Case api.SubType
            Case "CP", "NV", "ON", "QC", "TN"
                Return IContest.MultPer.Onceperband
            Case "AL", "CO", "GA", "MARAC", "MI", "MN", "MT", "OH", "OR",
                 "FL", "ID", "IN", "VT", "IN7QPNE" 'VT for ME QTC
                Return IContest.MultPer.Oncepermode
            Case "AC"
                If MyStateContest(Nothing) Then
                    If m = 1 Then
                        Return IContest.MultPer.Onceperband
                    End If
                    Return IContest.MultPer.OncePerBandAndMode
                Else
                    Return IContest.MultPer.Onceperband
                End If
            Case "AZ"
                If MyStateContest(Nothing) Then
                    Return IContest.MultPer.Oncepermode
                Else
                    Return IContest.MultPer.OncePerBandAndMode
                End If
            Case "HI"
                ' In-state HI and NH entrants count each multiplier once per contest, while others
                ' count it once per band.
                If MyStateContest(Nothing) Then
                    Return IContest.MultPer.OncePerContest
                Else
                    Return IContest.MultPer.Onceperband
                End If

            Case "BC", "LA", "MCC", "ME", "SC"
                Return IContest.MultPer.OncePerBandAndMode
            Case "NH"
                If MyStateContest(Nothing) Then
                    Return IContest.MultPer.OncePerContest
                Else
                    Return IContest.MultPer.Onceperband
                End If
        End Select

            ' Subtypes with no case above count each multiplier once per contest.
            Return IContest.MultPer.OncePerContest
    End Function
#End Region

End Class
End Namespace
