' Contest plug-in that serves three contests, RUSYLOM, MOROZ and RUSFIELD, from one class, and
' most methods branch on api.ContestName. Initialize stores the host API in api and registers all
' three names. Every later method reads api for the active contest and its configured sent
' exchange. In RUSYLOM the received exchange is 88 or 73, and only 88 contacts score 5 points and
' form multiplier clauses. In MOROZ and RUSFIELD the exchange is a number or NM followed by a
' letter; IsWorkable rewrites the sent letter as the log grows and passes the result to
' SpacePressed through AlleRelCommon.TmpLastSentExch.
Namespace AlleRel.Net
Friend Class CRusYLOM
    Inherits IContest
    ''' <summary>
    ''' Callsign last seen by IsWorkable; the sent-exchange rewrite there runs only when the
    ''' incoming callsign differs from this, so repeated calls for the same contact do not advance
    ''' the letter again.
    ''' </summary>
    Dim LastCall As String = ""

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ""
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("RUSYLOM", "Russian YL OM", "RUSSIAN-YL-OM", "BOTH", 3, "N/A", "N/A", "N/A", 1, 0, "3.0")
        api.AddChgContest("MOROZ", "MOROZ QRP", "MOROZ", "BOTH", 1, "N/A", "N/A", "N/A", 1, 0, "3.0")
        api.AddChgContest("RUSFIELD", "Russkoje Pole QRP", "RF", "BOTH", 1, "N/A", "N/A", "N/A", 1, 0, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Dim bRetVal As Boolean = False
        ' Self-spotting is allowed only for RUSYLOM; MOROZ and RUSFIELD return False.
        If api.ContestName = "RUSYLOM" Then bRetVal = True
        Return bRetVal
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return False
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Dim RetVal As Short

        ' One multiplier type for RUSYLOM and none for the other two; ComputeScore relies on a
        ' zero here to score points alone.
        If api.ContestName = "RUSYLOM" Then
            RetVal = 1
        Else
            RetVal = 0
        End If

        Return RetVal
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim RetVal As Integer

        ' In RUSYLOM an 88 exchange is worth 5 points and anything else 1.
        If api.ContestName = "RUSYLOM" Then
            If c.Exchange1 = "88" Then
                RetVal = 5
            Else
                RetVal = 1
            End If
        Else
            RetVal = 1
            ' A QSO with a numeric part earns 5 more. For example, "12F" gives Left "12", which is
            ' numeric, so 6 points; "NMF" gives "NM", so 1 point; an exchange shorter than 3
            ' characters stays at 1.
            If Len(c.Exchange1) >= 3 Then
                If IsNumeric(Left(c.Exchange1, Len(c.Exchange1) - 1)) Then
                    RetVal += 5
                End If
            End If
        End If
        Return RetVal
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Exchange1
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Dim RetVal As String

        ' A numeric sent exchange is formatted to at least two digits, so 5 becomes "05".
        If IsNumeric(api.ContestSentExch) Then
            RetVal = Format(CInt(api.ContestSentExch()), "00")
        Else
            RetVal = api.ContestSentExch
        End If

        RetVal = Format(api.ContestSentExch(), "00")

        Return RetVal
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' The string "EXIT" is returned whenever the contact yields no multiplier clause, which is
        ' always the case in MOROZ and RUSFIELD.
        Dim strRetval As String = "EXIT"

        If api.ContestName = "RUSYLOM" Then
            If c.Exchange1 = "88" Then
                ' Single quotes in the callsign are doubled so the value stays one SQL string
                ' literal.
                strRetval = "Call = '" & Replace(CStr(c.Callsign), "'", "''") & "'"
            End If
        End If

        Return strRetval
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim retstring As String = ""

        If api.ContestName = "RUSYLOM" Then
            ' RUSYLOM accepts only the exact strings 73 and 88.
            If Not (c.Exchange1 = "73" Or c.Exchange1 = "88") Then retstring = "Incorrect Exchange, must be 88 for YL's or 73 for OM's"
        ElseIf Not IsNumeric(Left(c.Exchange1, 2)) AndAlso Left(c.Exchange1, 2) <> "NM" Then
            retstring = "Missing NM or Number before Letter"
        ElseIf api.ContestName = "MOROZ" Then
            ' MOROZ accepts F, R, O, S or T as the final letter.
            Select Case Right(c.Exchange1, 1)
                Case "F", "R", "O", "S", "T"
                Case Else
                    retstring = "Missing Letter F,R,O,S or T at the End"

            End Select
        Else
            ' Any contest that is neither RUSYLOM nor MOROZ is checked against the RUSFIELD
            ' letters F, I, E, L or D.
            Select Case Right(c.Exchange1, 1)
                Case "F", "I", "E", "L", "D"
                Case Else
                    retstring = "Missing Letter F,I,E,L or D at the End"
            End Select
        End If

        Return retstring
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogItems As LogItems = CType(CObj_Renamed, LogItems)

        ' Log columns and their widths. MiscText holds the per-QSO sent exchange built in
        ' IsWorkable, so it is shown only for MOROZ and RUSFIELD. The multiplier flag appears only
        ' for RUSYLOM, which matches Nummults.
        LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
        LogItems.Add(LogItem.LogItemNameType.Mode, 500)
        LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
        If api.ContestName = "MOROZ" Or api.ContestName = "RUSFIELD" Then LogItems.Add(LogItem.LogItemNameType.MiscText, 600)
        LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        LogItems.Add(LogItem.LogItemNameType.Exchange1, 600)
        If api.ContestName = "RUSYLOM" Then LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        LogItems.Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt SntExch     Rcv     Exch"
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim LogItems As LogItems = CType(CObj_Renamed, LogItems)
        ' The entry window shows MiscText under the same contest condition as LogInfo, between the
        ' sent and received reports.
        LogItems.Add(LogItem.LogItemNameType.SNTText, 450)
        If api.ContestName = "MOROZ" Or api.ContestName = "RUSFIELD" Then LogItems.Add(LogItem.LogItemNameType.MiscText, 600)
        LogItems.Add(LogItem.LogItemNameType.RCVText, 450)
        LogItems.Add(LogItem.LogItemNameType.Exchange1Text, 600)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim tmp1 As String = ""
        ' In RUSYLOM the exchange box is prefilled with the Exchange1 already logged for this
        ' callsign, if one exists.
        If api.ContestName = "RUSYLOM" Then
            tmp1 = DBSupport.GetColumn(c.CallSign, "Exchange1")
            If tmp1 <> "" Then
                ExchTextBox.Text = tmp1
            End If
        Else
            ' If the last contact has no sent exchange and the leading number of the score
            ' breakdown is 0, the configured sent exchange is used. Otherwise the value IsWorkable
            ' last stored in TmpLastSentExch is used.
            If DBSupport.LastContact.MiscText = "" And Val(AlleRelCommon.FirstToken(AlleRelCommon.Score.ScoreBreakdown, " ")) = 0 Then
                c.MiscText = api.ContestSentExch
            Else
                c.MiscText = AlleRelCommon.TmpLastSentExch
            End If
            tmp1 = DBSupport.GetColumn(c.CallSign, "Exchange1")
            If tmp1 <> "" Then
                ' A stored exchange needs at least 3 characters to be prefilled. One ending in T
                ' (MOROZ) or D (otherwise) is copied whole. Any other loses its final letter, so
                ' "12R" fills "12".
                If Len(tmp1) > 2 Then
                    If api.ContestName = "MOROZ" Then
                        If Right(tmp1, 1) = "T" Then
                            ExchTextBox.Text = tmp1
                        Else
                            ExchTextBox.Text = Left(tmp1, Len(tmp1) - 1)
                        End If
                    Else
                        If Right(tmp1, 1) = "D" Then
                            ExchTextBox.Text = tmp1
                        Else
                            ExchTextBox.Text = Left(tmp1, Len(tmp1) - 1)
                        End If
                    End If
                End If
            End If

        End If


    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String
        ' Builds Major.Minor.Revision from the assembly version; the Build part is not included.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function


    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim ret As String

        ' Defaults are 73 for RUSYLOM and NMF for the other contests, both of which QsoErrorString
        ' accepts.
        If api.ContestName = "RUSYLOM" Then
            ret = "73"
        Else
            ret = "NMF"
        End If
        Return ret
    End Function


    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Dim bRetVal As Boolean = True
        Dim tmp1 As String = ""

        ' Always returns True. The work is a side effect: for a Contact with a new callsign, only
        ' in MOROZ or RUSFIELD and only when the callsign has at least 3 characters, it builds the
        ' sent exchange into c.MiscText.
        If TypeOf c Is Contact Then
            If LastCall <> c.callsign Then
                LastCall = c.callsign
                If api.ContestName <> "RUSYLOM" And Len(c.Callsign) >= 3 Then
                    Dim jj As Integer = CInt(Val(AlleRelCommon.FirstToken(AlleRelCommon.Score.ScoreBreakdown, " ")))
                    ' jj is a multiple of 5, including 0, exactly when jj / 5 has no fraction. For
                    ' example, 10 gives 2 - 2 = 0, so the letter advances; 7 gives 1.4 - 1 = 0.4,
                    ' so the last contact's letter is kept.
                    If jj / 5 - Fix(jj / 5) = 0 Then
                        If api.ContestName = "MOROZ" Then
                            ' MOROZ cycles F, R, O, S and back to F; an empty or other previous
                            ' letter restarts at F.
                            Select Case Right(DBSupport.LastContact.MiscText, 1)
                                Case "F"
                                    tmp1 = "R"
                                Case "R"
                                    tmp1 = "O"
                                Case "O"
                                    tmp1 = "S"
                                Case "S"
                                    tmp1 = "F"
                                Case Else
                                    tmp1 = "F"
                            End Select
                        Else
                            ' RUSFIELD cycles F, I, E, L and back to F; an empty or other previous
                            ' letter restarts at F.
                            Select Case Right(DBSupport.LastContact.MiscText, 1)
                                Case "F"
                                    tmp1 = "I"
                                Case "I"
                                    tmp1 = "E"
                                Case "E"
                                    tmp1 = "L"
                                Case "L"
                                    tmp1 = "F"
                                Case Else
                                    tmp1 = "F"
                            End Select
                        End If
                        ' All but the last character of the configured sent exchange is kept, and
                        ' the chosen letter is appended. For example, "NMF" with letter R becomes
                        ' "NMR".
                        c.MiscText = Left(api.ContestSentExch, Len(api.ContestSentExch) - 1) & tmp1
                    Else
                        c.MiscText = Left(api.ContestSentExch, Len(api.ContestSentExch) - 1) & Right(DBSupport.LastContact.MiscText, 1)
                    End If
                    ' Stored so SpacePressed can reuse this sent exchange once the log already has
                    ' contacts.
                    AlleRelCommon.TmpLastSentExch = c.MiscText

                End If
            End If
        End If
        Return bRetVal
    End Function
    Friend Overrides Function SpecialInstructions() As String
        Dim ret As String
        ' A soapbox reminder is returned only for MOROZ.
        If api.ContestName = "RUSYLOM" Or api.ContestName = "RUSFIELD" Then
            ret = ""
        Else
            ret = "Do not forget to mention minimum temperature in the SOAPBOX in your log. Не забудьте указать минимальное значение температуры в отчете в строке SOAPBOX."
        End If
        Return ret
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Dim ret As String
        ' In MOROZ and RUSFIELD, a repeat QSO counts as a dupe only if the received exchange and
        ' the sent MiscText also match; the fragment starts with " and" so it can be appended to
        ' another condition.
        If api.ContestName = "RUSYLOM" Then
            ret = ""
        Else
            ' Quotes are doubled in both values, and MiscText is trimmed before the comparison.
            ret = " and Exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "' " & " and MiscText = '" & Replace(Trim(c.MiscText), "'", "''") & "' "
        End If

        Return ret
    End Function
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as day 1 steps back to the Saturday on or before dte, then adds
        ' 7/24 of a day. For example, a Monday has weekday 3, so the date minus 2 days plus 7
        ' hours gives Saturday 07:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 7 / 24)
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest lasts 2 hours from StartOfContest, so it ends at 09:00 on that Saturday.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 2 / 24)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Dim strRetval As MultPer

        ' RUSYLOM multipliers count once per band and mode; the other contests count them once per
        ' contest.
        If api.ContestName = "RUSYLOM" Then
            strRetval = MultPer.OncePerBandAndMode
        Else
            strRetval = MultPer.OncePerContest
        End If

        Return strRetval
    End Function


    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of all three multiplier counts. For example, 40 points
        ' with 3, 0 and 0 gives 120. Contests without multipliers score points alone.
        If Nummults() = 0 Then Return CDec(PointTotal)
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Dim strRetVal As String = ""

        ' Only RUSYLOM has a multiplier to name in the score summary.
        If api.ContestName = "RUSYLOM" Then
            strRetVal = "YLs"
        End If

        Return strRetVal
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim r As String
        ' Fixed-width QSO line made of own call 13, sent report 3, sent exchange, their call 13,
        ' received report 3 and exchange 5. RUSYLOM sends the configured exchange in 5 characters.
        ' The other contests send the per-QSO MiscText in 6 characters, because IsWorkable changes
        ' it between contacts.
        r = api.StrPad(api.MyCall(), 13)
        r = r & api.StrPad(c.SNT, 3)
        If api.ContestName = "RUSYLOM" Then
            r = r & api.StrPad(api.ContestSentExch, 5)
        Else
            r = r & api.StrPad(c.MiscText, 6)
        End If
        r = r & api.StrPad(c.Callsign, 13)
        r = r & api.StrPad(c.RCV, 3)
        r = r & api.StrPad(c.Exchange1, 5)
        Return r

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""

    End Function
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function
    Friend Function IsYL(ByRef c As Object) As Boolean
        ' Uses the same "88" test that ComputePoints and MultSqlString apply to YL contacts.
        Return (c.Exchange1 = "88")
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class

End Namespace
