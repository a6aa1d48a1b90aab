' Supplies CUserChoice's contest rules from its settings fields, overriding the IContest members
' for contest times, multiplier kinds, off-time, sent time, score and Cabrillo lines. Start and
' end times are counted from the Saturday-to-Friday week that contains a given date. EndOfContest
' falls back on StartOfContest when its own setting is malformed. ComputeScore and ScoreSqlString
' use the same test to choose between a plain sum of points and a multiplied score. CabrilloString
' builds each log line from name,width pairs and reads the fields of the late-bound contact object
' it is given.
Namespace AlleRel.Net
Partial Class CUserChoice
    Inherits IContest

    ''' <summary>
    ''' Counts from the day before the Saturday that opens dte's week, then adds a day offset and an
    ''' hour offset read from CStartOfContest as "days,hours". For a Wednesday, Weekday(..,
    ''' vbSaturday) is 5, so subtracting it lands on the previous Friday, and "1,12" then gives
    ''' Saturday 12:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Default when no start is configured.
        StartOfContest = #1/1/1900#
        If CStartOfContest <> "" Then

            Dim Temparray As String()

            Temparray = Split(CStartOfContest, ",")

            If UBound(Temparray) = 1 AndAlso IsNumeric(Temparray(0)) AndAlso IsNumeric(Temparray(1)) Then
                ' Formatting to yyyy-MM-dd and converting back drops the time of day, so the
                ' offsets count from midnight; the hour part may be fractional, so "2,1.5" gives
                ' Sunday 01:30.
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) +
                    CShort(Temparray(0)) + (CDbl(Trim(Temparray(1))) / 24))
            Else
                ' A malformed setting, including one with more or fewer than two parts, falls back
                ' to Saturday 00:00 of that week.
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
            End If
        End If
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Default when no end is configured.
        EndOfContest = #12/31/2099#
        If CEndOfContest <> "" Then

            Dim Temparray As String()

            Temparray = Split(CEndOfContest, ",")

            If UBound(Temparray) = 1 AndAlso IsNumeric(Temparray(0)) AndAlso IsNumeric(Temparray(1)) Then

                ' Uses the same "days,hours" rule as StartOfContest, read from CEndOfContest, so
                ' "2,24" gives Monday 00:00.
                EndOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) +
                    CShort(Temparray(0)) + (CDbl(Trim(Temparray(1))) / 24))
            Else
                ' A malformed end setting becomes two days after the start; if CStartOfContest is
                ' empty, this is 3 January 1900.
                EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 2)
            End If
        End If
    End Function

    ''' <summary>
    ''' m selects multiplier 1, 2 or 3, and that multiplier's own setting is used only when it is
    ''' non-zero; otherwise, and for any other m, the general CIsMultPer setting decides. Codes 0 to
    ''' 4 map to the enumeration, and any other value gives NoMults.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.NoMults
        If m = 1 And CIsMult1Per <> 0 Then
            Select Case CIsMult1Per
                Case "0"
                    IsMultPer = MultPer.NoMults
                Case "1"
                    IsMultPer = MultPer.Onceperband
                Case "2"
                    IsMultPer = MultPer.Oncepermode
                Case "3"
                    IsMultPer = MultPer.OncePerBandAndMode
                Case "4"
                    IsMultPer = MultPer.OncePerContest
                Case Else
                    IsMultPer = MultPer.NoMults
            End Select
        ElseIf m = 2 And CIsMult2Per <> 0 Then
            Select Case CIsMult2Per
                Case "0"
                    IsMultPer = MultPer.NoMults
                Case "1"
                    IsMultPer = MultPer.Onceperband
                Case "2"
                    IsMultPer = MultPer.Oncepermode
                Case "3"
                    IsMultPer = MultPer.OncePerBandAndMode
                Case "4"
                    IsMultPer = MultPer.OncePerContest
                Case Else
                    IsMultPer = MultPer.NoMults
            End Select
        ElseIf m = 3 And CIsMult3Per <> 0 Then
            Select Case CIsMult3Per
                Case "0"
                    IsMultPer = MultPer.NoMults
                Case "1"
                    IsMultPer = MultPer.Onceperband
                Case "2"
                    IsMultPer = MultPer.Oncepermode
                Case "3"
                    IsMultPer = MultPer.OncePerBandAndMode
                Case "4"
                    IsMultPer = MultPer.OncePerContest
                Case Else
                    IsMultPer = MultPer.NoMults
            End Select
        Else
            Select Case CIsMultPer
                Case "0"
                    IsMultPer = MultPer.NoMults
                Case "1"
                    IsMultPer = MultPer.Onceperband
                Case "2"
                    IsMultPer = MultPer.Oncepermode
                Case "3"
                    IsMultPer = MultPer.OncePerBandAndMode
                Case "4"
                    IsMultPer = MultPer.OncePerContest
                Case Else
                    IsMultPer = MultPer.NoMults
            End Select

        End If

    End Function

    ''' <summary>
    ''' A setting of zero or less gives the default of 30.
    ''' </summary>
    Friend Overrides Function MinimumOffTime() As Short
        If CMinimumOffTime > 0 Then
            Return CMinimumOffTime
        Else
            Return 30
        End If
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return CUsesWAECountries
    End Function

    ''' <summary>
    ''' When enabled, returns the current GMT time as HHmm and records it as an integer for the
    ''' focused window, so 09:05 returns "0905" and stores 905. When disabled, it returns an empty
    ''' string and records nothing.
    ''' </summary>
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        If CSetSentTimeForContact = True Then

            Dim dt As String
            dt = Format(GMTNow, "HHmm")
            Dim cs As String = c.CallSign
            LastTimeLogged(Station.FocusWindowNr) = CInt(dt)
            Return dt
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Multiplies the point total by a weighted multiplier count and then scales the result by
    ''' PowerMult; the count arguments are only read. For example, 100 points with 10 first and 5
    ''' second multipliers, weighted 1 and 2, give 100 × 20 = 2000 before PowerMult.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        'This function computes the score.
        If CIsMultPer = 0 And CMultMult = 0 And CMultMult2 = 0 And CMultMult3 = 0 Then
            'with no multiplier, score is sum of points
            ComputeScore = PointTotal
        Else
            Dim MultCount As Integer = Mult1Count * CMultMult + mult2Count * CMultMult2 + Mult3Count * CMultMult3
            ' A weighted count of zero is treated as 1, so a log with points but no multipliers
            ' keeps its points instead of scoring zero.
            If MultCount = 0 Then MultCount = 1
            ComputeScore = PointTotal * MultCount
        End If
        ComputeScore = ComputeScore * PowerMult

    End Function

    ''' <summary>
    ''' Returns the score expression for a SQL query over contact rows, using the same no-multiplier
    ''' test as ComputeScore; the multiplied form uses only the IsMultiplier1 and Points columns.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String

        If CIsMultPer = 0 And CMultMult = 0 And CMultMult2 = 0 And CMultMult3 = 0 Then
            'with no multiplier, score is sum of points
            Return " Sum(Points) as TotalScore"
        Else
            Return "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
        End If


    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return Trim(CScoreSummaryMultNames)
    End Function

    ''' <summary>
    ''' Builds one Cabrillo line for contact c: the station's own call padded to 13, then the fields
    ''' listed in CCabrilloString as name,width pairs, such as "CallSign,13,RcvNr,4".
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim sc As String = api.StrPad(api.MyCall(), 13)
        Dim Temparray As String()
        Temparray = Split(CCabrilloString, ",")
        ' More than two elements are required, so a setting that holds a single pair is ignored
        ' and only the own call is written.
        If CCabrilloString <> "" And UBound(Temparray) > 1 Then
            ' Every position is tested, and a field is written only where a non-numeric name is
            ' followed by a numeric width; unknown names add nothing, so a misspelled field drops
            ' silently from the line.
            For i As Integer = 0 To UBound(Temparray) - 1
                If Not IsNumeric(Temparray(i)) And IsNumeric(Temparray(i + 1)) Then
                    Select Case Trim(Temparray(i))
                        Case "Space"
                            sc &= Space(CShort(Temparray(i + 1)))
                        Case "SentExch"
                            ' In rover mode, the contact's rover location replaces the fixed sent
                            ' exchange.
                            If Not api.IsRoverMode Then
                                sc &= api.StrPad(api.ContestSentExch(), CShort(Temparray(i + 1)))
                            Else
                                sc &= api.StrPad(c.RoverLocation, CShort(Temparray(i + 1)))
                            End If
                        Case "SNT"
                            sc &= api.StrPad(c.SNT, CShort(Temparray(i + 1)))
                        Case "CallSign"
                            sc &= api.StrPad(c.CallSign, CShort(Temparray(i + 1)))
                        Case "RCV"
                            sc &= api.StrPad(c.RCV, CShort(Temparray(i + 1)))
                        Case "RcvNr"
                            ' Serial numbers are zero-filled to three digits before padding, so 7
                            ' becomes "007".
                            sc &= api.StrPad(Format(c.NR, "000"), CShort(Temparray(i + 1)))
                        Case "SentNr"
                            sc &= api.StrPad(Format(c.SentNR, "000"), CShort(Temparray(i + 1)))
                        Case "GridSquare"
                            sc &= api.StrPad(c.GridSquare, CShort(Temparray(i + 1)))
                        Case "Exchange1"
                            sc &= api.StrPad(c.Exchange1, CShort(Temparray(i + 1)))
                        Case "Comment"
                            sc &= api.StrPad(c.Comment, CShort(Temparray(i + 1)))
                        Case "Name"
                            sc &= api.StrPad(c.name, CShort(Temparray(i + 1)))
                        Case "Misc"
                            If CUsesLASTEXCHmacro Then
                                If IsAllNumeric(c.MiscText) Then
                                    ' All-numeric misc text is split into its first and last three
                                    ' characters, so "123456" becomes "123 456".
                                    sc &= api.StrPad(Left(c.MiscText, 3) & " " & Right(c.MiscText, 3), CShort(Temparray(i + 1)))
                                Else
                                    sc &= api.StrPad(c.MiscText, CShort(Temparray(i + 1)))
                                End If
                            Else
                                sc &= api.StrPad(c.MiscText, CShort(Temparray(i + 1)))
                            End If
                        Case "SentExchPart1"
                            ' Parts 1 to 3 take the tokens at indexes 0, 1 and 2 of the sent
                            ' exchange.
                            sc &= api.StrPad(Trim(TokenNumber(api.ContestSentExch(), 0)), CShort(Temparray(i + 1)))
                        Case "SentExchPart2"
                            sc &= api.StrPad(Trim(TokenNumber(api.ContestSentExch(), 1)), CShort(Temparray(i + 1)))
                        Case "SentExchPart3"
                            sc &= api.StrPad(Trim(TokenNumber(api.ContestSentExch(), 2)), CShort(Temparray(i + 1)))
                        Case "LastExch"
                            sc &= api.StrPad(c.Exchange1, CShort(Temparray(i + 1)))
                        Case "Sect"
                            sc &= api.StrPad(c.Sect, CShort(Temparray(i + 1)))

                    End Select
                End If
            Next
        End If
        ' Station-mode suffixes come after the padded fields: multi-multi adds the contact's
        ' networked computer number and multi-two adds its Run1Run2 value, and both may apply.
        If Station.CurrentContestInstance.IsMultiMulti Then
            sc &= c.ContactNetworkedCompNr
        End If
        If Station.CurrentContestInstance.IsMultiTwo Then
            sc &= c.Run1Run2
        End If
        Return sc
    End Function
End Class

End Namespace
