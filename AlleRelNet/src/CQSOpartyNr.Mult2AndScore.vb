' Builds the second-multiplier filter for each QSO party variant and turns point and multiplier
' counts into a score. MultSqlString2 inspects one contact and returns either the sentinel "EXIT",
' meaning the contact adds no second multiplier, or a condition over fields such as Sect,
' MiscText, CountryPrefix, Mode or RoverLocation. The branch taken depends on api.SubType(). The
' AC and CP branches also write the looked-up location into c.Sect before building the condition.
' ComputeScore and ScoreSummaryMultNames read multiplier counts and Nummults().
Namespace AlleRel.Net

    Partial Friend Class CQSOpartyNr
        Inherits IContest


        ''' <summary>
        ''' c is late-bound, so its members are resolved at run time. Each guard returns early with
        ''' the "EXIT" already held in sql, so only a branch that finishes assigns a real condition.
        ''' A subtype not listed in the Select also returns "EXIT".
        ''' </summary>
        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            Dim sql As String
            Dim Exchange As String
            sql = "EXIT"
            If Not MyStateContest(Nothing) Then Return sql
            If c.IsDupe Then Return sql

            ' Only the first exchange token is checked. For example, the length tests below
            ' compare its length against 3.
            Exchange = GetFirstExchangeText(c.Exchange1)
            Select Case api.SubType()

                Case "MAQP"
                    ' With no MiscText there is nothing to match on. The condition pairs this text
                    ' with a different CountryPrefix, so a station whose prefix equals the
                    ' exchange does not qualify. Single quotes are doubled so the text stays
                    ' inside its SQL literal.
                    If Len(c.MiscText) = 0 Then Return sql
                    sql = "MiscText = '" & Replace(c.MiscText, "'", "''") & "' and CountryPrefix <> '" & Replace(Exchange, "'", "''") & "'"
                    ' The multiplier scope narrows the match. Once per mode compares only the last
                    ' two characters of Mode. Once per band-and-mode compares the whole Mode. Band
                    ' and contest scopes add no mode clause.
                    Select Case IsMultPer(1)
                        Case MultPer.Oncepermode
                            sql = sql & " and right(Mode,2) = '" & Right(c.Mode, 2) & "'"
                        Case MultPer.OncePerBandAndMode
                            sql = sql & " and Mode = '" & c.Mode & "'"
                        Case MultPer.Onceperband
                        Case MultPer.OncePerContest
                    End Select

                Case "AC"
                    ' ValidateInLookup with the AC_EXCH table maps the exchange to a location. An
                    ' empty result means the exchange is not in the table.
                    Dim Loc As String = DBSupport.ValidateInLookup("AC_EXCH", Exchange, "", False)
                    If Loc.Length = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "AC") = False Then Return sql
                    ' The contact is changed here, so the location stays on c.Sect after this call
                    ' returns. The condition is then built from that stored value.
                    c.Sect = Loc
                    sql = "Sect = '" & c.Sect & "'"

                Case "AL"
                    ' The pattern used by most state branches is: an exchange of at least 3
                    ' characters, a match in the QSOPARTY lookup for the current ContestSubType,
                    ' and IsMyStateQSOAMult confirming the multiplier. The condition then names
                    ' the state as a fixed Sect.
                    If Exchange.Length < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "AL") = False Then Return sql
                    sql = "Sect = 'AL'"

                Case "BC"
                    If Len(Exchange) < 3 Then Return sql
                    ' BC additionally rejects contacts flagged as US before the lookup.
                    If c.IsUS Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "BC") = False Then Return sql
                    sql = "Sect = 'BC'"

                Case "CO"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "CO") = False Then Return sql
                    sql = "Sect = 'CO'"
                Case "CP"
                    Dim Loc As String = DBSupport.ValidateInLookup("CP_EXCH", Exchange, "", False)
                    If Loc.Length = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "CP") = False Then Return sql
                    c.Sect = Loc
                    sql = "Sect = '" & c.Sect & "'"


                Case "HI"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    ' Inside this case api.SubType() is "HI", so this call gets the same argument
                    ' as the literal form used by the other states.
                    If DBSupport.IsMyStateQSOAMult(c, api.SubType()) = False Then Return sql
                    sql = "Sect = 'HI'"

                Case "IA"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "IA") = False Then Return sql
                    sql = "Sect = 'IA'"

                Case "IL"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, api.SubType()) = False Then Return sql
                    sql = "Sect = 'IL'"
                Case "KY"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "KY") = False Then Return sql
                    sql = "Sect = 'KY'"
                Case "ME"
                    ' ME requires exactly 3 characters, unlike the minimum of 3 used elsewhere.
                    If Len(Exchange) <> 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "ME") = False Then Return sql
                    sql = "Sect = 'ME'"
                Case "MT"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "MT") = False Then Return sql
                    sql = "Sect = 'MT'"

                Case "NM"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "NM") = False Then Return sql
                    sql = "Sect = 'NM'"
                Case "NY"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "NY") = False Then Return sql
                    sql = "Sect = 'NY'"

                Case "NV"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "NV") = False Then Return sql
                    sql = "Sect = 'NV'"

                Case "OK"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "OK") = False Then Return sql
                    sql = "Sect = 'OK'"

                Case "PA"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "PA") = False Then Return sql
                    ' PA matches on the contact's own Sect rather than a fixed state code. An
                    ' empty Sect therefore yields no multiplier, and quotes in it are doubled.
                    If Len(c.Sect) = 0 Then Return sql
                    sql = "Sect = '" & Replace(c.Sect, "'", "''") & "'"

                Case "SC"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, api.SubType()) = False Then Return sql
                    sql = "Sect = 'SC'"

                Case "SD"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "SD") = False Then Return sql
                    sql = "Sect = 'SD'"

                Case "VA"
                    ' VA follows different steps: there is no length check, the contest must have
                    ' exactly two multipliers, and c must be a Contact object. The bonus-exchange
                    ' count for the rover location must equal 9 at the contact's timestamp.
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If Nummults() <> 2 Then Return sql
                    If TypeName(c) <> "Contact" Then Return sql
                    If DBSupport.NumBonusQsExch(c.RoverLocation, 0, 0, 0, 0, True, c.Timestamp) <> 9 Then Return sql
                    ' A rover location that IsQSOMult1Mult2 already accepts at this timestamp does
                    ' not give a second multiplier here.
                    If DBSupport.IsQSOMult1Mult2(c.RoverLocation, 0, c.Timestamp, 0) Then sql = "EXIT" : Return sql
                    sql = "RoverLocation = '" & Replace(c.RoverLocation, "'", "''") & "'"

                Case "VT"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "VT") = False Then Return sql
                    sql = "Sect = 'VT'"

                Case "WI"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "WI") = False Then Return sql
                    sql = "Sect = 'WI'"

                Case "WV"
                    If Len(Exchange) < 3 Then Return sql
                    If Len(DBSupport.ValidateInLookup("QSOPARTY", Exchange, api.ContestSubType(), False)) = 0 Then Return sql
                    If DBSupport.IsMyStateQSOAMult(c, "WV") = False Then Return sql
                    sql = "Sect = 'WV'"

            End Select

            Return sql

        End Function
        ''' <summary>
        ''' Always returns "EXIT", so this class never produces a third multiplier through this
        ''' path.
        ''' </summary>
        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            Return "EXIT"
        End Function

        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            Dim tempMultTotal As Long

            ' All three multiplier counts are added into one Long total.
            tempMultTotal = Mult1Count + mult2Count + Mult3Count
            ' A total of zero is raised to 1 so the points still count. For example, 50 points
            ' with no multipliers scores 50 × 1 × PwrMultiplier() plus BonusPoints().
            If tempMultTotal = 0 Then tempMultTotal = 1

            Select Case api.SubType()
                Case "CA"
                    ' CA caps the multiplier total at 58. For example, 100 points with 60
                    ' multipliers uses 58, giving 5800 × PwrMultiplier() + BonusPoints(). Every
                    ' other subtype uses the same formula without the cap.
                    tempMultTotal = AlleRelCommon.Min(tempMultTotal, 58)
                    Return PointTotal * tempMultTotal * PwrMultiplier() + BonusPoints()
                Case Else
                    Return PointTotal * tempMultTotal * PwrMultiplier() + BonusPoints()
            End Select

        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String

            ' The labels follow the number of multipliers in use. Any count other than 1 or 2,
            ' including 0, returns all three names.
            Select Case Nummults()
                Case 1
                    Return "Mul"
                Case 2
                    Return "Mul, Mt2"
                Case Else
                    Return "Mul, Mt2, Mt3"
            End Select

        End Function
    End Class

End Namespace
