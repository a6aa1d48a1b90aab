' Computes the bonus points for one contact from two user-defined contest rule strings. The first,
' CBonusPoints, is a comma-separated list read as overlapping key/value pairs. Its keys are tested
' against the contact's prefix, call, suffix, mode, comment, multiplier status, continent,
' exchange and misc text, and most matches return at once. The second, CBonusPoints2, names a text
' file whose entries grant points to listed calls or grid squares. Both flags AddBonus and
' MultBonus are reset on every call, and the grid-file rule sets AddBonus from the sign in its
' first field.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports AlleRel.AlleRelCommon

Namespace AlleRel.Net
Partial Friend Class CUserChoice
    Inherits IContest

    ''' <summary>
    ''' Returns the bonus total for contact c, which is late-bound and must expose CallSign,
    ''' CountryPrefix, mode, Comment, Country.Continent, Exchange1, misctext and GridSquare. With no
    ''' matching rule the result is 0.
    ''' </summary>
    Private Function CompPoints2(ByRef c As Object) As Integer

        Dim i As Short
        Dim iBonus As Integer
        Dim BonusList() As String
        Dim dbResult As Boolean
        iBonus = 0


        AddBonus = False 'Set to true in compare to determine if we should add or subtract the dupe points.
        MultBonus = False


        ' Calls shorter than three characters earn nothing, and no rule string is read for them.
        If Len(c.CallSign) < 3 Then Return iBonus

        'Bonus Points Compare
        If UserDefContest.CBonusPoints <> "" Then
            ' The rule string is split on commas only, so spaces around tokens survive here and
            ' are removed by the Trim calls below.
            BonusList = Split(UserDefContest.CBonusPoints, ",")
            If UserDefContest.CBonusPoints <> "" And UBound(BonusList) >= 1 Then
                ' The index advances by one, so every adjacent pair is examined. For "CW,2,DL,5":
                ' i=0 tests CW/2, i=1 skips 2/DL because its key is numeric, and i=2 tests DL/5.
                ' The last token is never a key.
                For i = 0 To UBound(BonusList) - 1
                    ' A pair counts as a rule only when its key is non-numeric and its value is
                    ' numeric. IsNumeric accepts a leading sign, so "+5" qualifies.
                    If Not IsNumeric(BonusList(i)) And IsNumeric(BonusList(i + 1)) Then
                        dbResult = True
                        ' Select Case True runs only the first Case whose comparison holds, so
                        ' order matters. EXCHIS_EMPTY and EXCHIS* must stay ahead of the plain
                        ' EXCHIS prefix test, which would otherwise catch them.
                        Select Case dbResult
                            ' A prefix match replaces the running total without returning, so
                            ' later pairs can still overwrite it or add to it.
                            Case Trim(BonusList(i)) = c.CountryPrefix
                                iBonus = AddBonusPoints(BonusList(i + 1))
                            ' An exact call match adds to any earlier prefix points and ends the
                            ' scan.
                            Case Trim(BonusList(i)) = c.CallSign
                                iBonus = iBonus + AddBonusPoints(BonusList(i + 1))
                                Return iBonus
                            ' The /P or /M key must equal the call's last two characters, as in
                            ' "DL1ABC/P".
                            Case UCase(Trim(BonusList(i))) = Right(c.CallSign, 2) And (UCase(Trim(BonusList(i))) = "/P" Or UCase(Trim(BonusList(i))) = "/M")
                                iBonus = AddBonusPoints(BonusList(i + 1))
                                Return iBonus
                            Case UCase(Trim(BonusList(i))) = Right(c.CallSign, 4) And UCase(Trim(BonusList(i))) = "/QRP"
                                iBonus = AddBonusPoints(BonusList(i + 1))
                                Return iBonus
                            Case UCase(Trim(BonusList(i))) = Right(c.CallSign, 5) And UCase(Trim(BonusList(i))) = "/QRPP"
                                iBonus = AddBonusPoints(BonusList(i + 1))
                                Return iBonus
                            Case UCase(Trim(BonusList(i))) = "SSB" 'SSB QSO Points
                                ' Matching on the last two characters accepts SSB, USB and LSB
                                ' alike.
                                If Right(c.mode, 2) = "SB" Then
                                    iBonus = AddBonusPoints(BonusList(i + 1))
                                    Return iBonus
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "CW" 'CW QSO Points
                                ' Unlike SSB, the other mode keys need the logged mode to match
                                ' exactly.
                                If c.mode = "CW" Then
                                    iBonus = AddBonusPoints(BonusList(i + 1))
                                    Return iBonus
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "DIGI" 'DIGI Points
                                If c.mode = "DIGI" Then
                                    iBonus = AddBonusPoints(BonusList(i + 1))
                                    Return iBonus
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "RTTY" 'RTTY QSO Points
                                If c.mode = "RTTY" Then
                                    iBonus = AddBonusPoints(BonusList(i + 1))
                                    Return iBonus
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "PSK" 'PSK QSO Points
                                If c.mode = "PSK" Then
                                    iBonus = AddBonusPoints(BonusList(i + 1))
                                    Return iBonus
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "FM" 'FM QSO Points
                                If c.mode = "FM" Then
                                    iBonus = AddBonusPoints(BonusList(i + 1))
                                    Return iBonus
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "AM" 'AM QSO Points
                                If c.mode = "AM" Then
                                    iBonus = AddBonusPoints(BonusList(i + 1))
                                    Return iBonus
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "ISCOMMENT" 'Comment QSO Points
                                If IsNumeric(BonusList(i + 1)) Then
                                    ' The value is already known to be numeric here, so only a
                                    ' non-empty comment is needed for the points.
                                    If c.Comment <> "" Then
                                        iBonus = AddBonusPoints(BonusList(i + 1))
                                        Return iBonus
                                    End If
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "ISMULT1"
                                If IsNumeric(BonusList(i + 1)) Then
                                    ' Multiplying by -1 gives 1 only when the call returns -1, the
                                    ' numeric value of a VB True.
                                    If DBSupport.IsMultiplier(c) * -1 = 1 Then
                                        ' ISMULT1 replaces the running total, while ISMULT2 and
                                        ' ISMULT3 add to it. None of them returns, so several can
                                        ' accumulate.
                                        iBonus = AddBonusPoints(BonusList(i + 1))
                                    End If
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "ISMULT2"
                                If IsNumeric(BonusList(i + 1)) Then
                                    If DBSupport.IsMultiplierTwo(c) * -1 = 1 Then
                                        iBonus = iBonus + AddBonusPoints(BonusList(i + 1))
                                    End If
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "ISMULT3"
                                If IsNumeric(BonusList(i + 1)) Then
                                    If DBSupport.IsMultiplierThree(c) * -1 = 1 Then
                                        iBonus = iBonus + AddBonusPoints(BonusList(i + 1))
                                    End If
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = c.Country.Continent
                                iBonus = AddBonusPoints(BonusList(i + 1))
                                Return iBonus
                            Case UCase(Trim(BonusList(i))) = "EXCHISNOTNUM"
                                If IsNumeric(BonusList(i + 1)) Then
                                    ' A numeric exchange skips this pair. Any other exchange,
                                    ' including an empty one, earns the points.
                                    If IsNumeric(c.Exchange1) Then
                                        Continue For
                                    Else
                                        iBonus = AddBonusPoints(BonusList(i + 1))
                                        Return iBonus
                                    End If

                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "EXCHISNUM"
                                If IsNumeric(BonusList(i + 1)) Then
                                    If IsNumeric(c.Exchange1) Then
                                        iBonus = AddBonusPoints(BonusList(i + 1))
                                        Return iBonus
                                    Else
                                        Continue For
                                    End If

                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "/MM"
                                If IsNumeric(BonusList(i + 1)) Then
                                    If Right(c.callsign, 3) = "/MM" Then
                                        iBonus = AddBonusPoints(BonusList(i + 1))
                                        Return iBonus
                                    Else
                                        Continue For
                                    End If
                                End If
                                Continue For
                            Case UCase(Trim(BonusList(i))) = "EXCHIS_EMPTY"
                                ' Whitespace-only exchanges count as empty.
                                If Trim(c.Exchange1) = "" Then
                                    iBonus = AddBonusPoints(BonusList(i + 1))
                                    Return iBonus
                                End If
                                Continue For
                            ' "EXCHIS*" plus text is a substring test. The first seven characters
                            ' are dropped, so "EXCHIS*NY" searches for "NY" and matches the
                            ' exchange "NYC".
                            Case Left(UCase(Trim(BonusList(i))), 7) = "EXCHIS*"
                                If Len(Trim(BonusList(i))) > 7 Then
                                    If InStr(c.exchange1, Right(UCase(Trim(BonusList(i))), Len(Trim(BonusList(i))) - 7)) <> 0 Then
                                        ' The value token becomes the total directly through
                                        ' CShort rather than through AddBonusPoints.
                                        iBonus = CShort(BonusList(i + 1))
                                        Return iBonus
                                    Else
                                        Continue For
                                    End If
                                End If
                                Continue For
                            Case Left(UCase(Trim(BonusList(i))), 6) = "EXCHIS"
                                ' Seven characters are skipped, which drops "EXCHIS" plus one
                                ' separator. "EXCHIS=NY" therefore requires the exchange to equal
                                ' "NY" exactly.
                                If Len(Trim(BonusList(i))) > 7 Then
                                    If c.exchange1 = Right(UCase(Trim(BonusList(i))), Len(Trim(BonusList(i))) - 7) Then
                                        iBonus = AddBonusPoints(BonusList(i + 1))
                                        Return iBonus
                                    Else
                                        Continue For
                                    End If
                                End If
                                Continue For
                            Case Left(UCase(Trim(BonusList(i))), 6) = "MISCIS"
                                ' Works like the EXCHIS rule, applied to the misc text:
                                ' "MISCIS=ABC" compares with "ABC".
                                If Len(Trim(BonusList(i))) > 7 Then
                                    If c.misctext = Right(UCase(Trim(BonusList(i))), Len(Trim(BonusList(i))) - 7) Then
                                        iBonus = AddBonusPoints(BonusList(i + 1))
                                        Return iBonus
                                    Else
                                        Continue For
                                    End If
                                End If
                                Continue For
                        End Select
                    ElseIf UCase(Trim(BonusList(i))) = "ISCOMMENT" Then


                        ' This branch is reached when the ISCOMMENT value is not numeric. With
                        ' "*", the comment's first word becomes the total, so the comment "15
                        ' extra" gives 15.
                        If Trim(BonusList(i + 1)) = "*" And IsNumeric(AlleRelCommon.FirstToken(c.Comment, " ")) Then
                            iBonus = CShort(AlleRelCommon.FirstToken(c.Comment, " "))
                        ElseIf IsNumeric(AlleRelCommon.FirstToken(c.Comment, " ")) Then
                            ' "+*" and "**" put a sign before the comment's first word and pass it
                            ' to AddBonusPoints. Any other value leaves the total unchanged.
                            Select Case Trim(BonusList(i + 1))
                                Case "+*"
                                    iBonus = AddBonusPoints("+" + AlleRelCommon.FirstToken(c.Comment, " "))
                                Case "**"
                                    iBonus = AddBonusPoints("*" + AlleRelCommon.FirstToken(c.Comment, " "))
                                Case Else
                                    Continue For
                            End Select

                        End If
                    ElseIf UCase(Trim(BonusList(i))) = c.CountryPrefix Then

                        ' A prefix key is also honoured when the pair fails the rule test, for
                        ' example when its value is non-numeric. The raw value token is passed on
                        ' unchanged.
                        iBonus = AddBonusPoints(BonusList(i + 1))

                    End If

                Next
            End If

        End If

        ' The second rule string adds to whatever the first one produced, except where a
        ' first-string rule has already returned.
        If UserDefContest.CBonusPoints2 <> "" Then
            BonusList = Split(UserDefContest.CBonusPoints2, ",")
            If UBound(BonusList) >= 1 Then
                ' Applies when the first token is numeric and the second is not, or when the first
                ' token contains "*", as in "+3,CALLS.TXT". The InStr result counts as true when
                ' it is nonzero.
                If (IsNumeric(BonusList(0)) And Not IsNumeric(BonusList(1))) Or InStr(BonusList(0), "*") Then

                    Select Case UCase(Trim(BonusList(1)))
                        ' The file name is compared trimmed and uppercased, but it is passed to
                        ' StringExistsInFile as written.
                        Case "GRIDS.TXT"
                            ' FoundString is cleared so the split below cannot read a value left
                            ' over from an earlier lookup.
                            FoundString = ""
                            ' Only the first four grid characters are looked up. And binds tighter
                            ' than Or, so the lookup needs either GRID multipliers with this
                            ' contact marked as multiplier 1, or a multiplier setting of "N/A".
                            If StringExistsInFile(Left(c.GridSquare, 4), BonusList(1)) And _
                            (Trim(UserDefContest.CMultSqlString) = "GRID" And c.IsMultiplier1 = 1 Or Trim(UserDefContest.CMultSqlString) = "N/A") Then
                                ' AddBonus records whether the rule's first field carries a "+".
                                If InStr(BonusList(0), "+") Then
                                    AddBonus = True
                                Else
                                    AddBonus = False
                                End If
                                BonusList = Split(FoundString, ",")
                                ' The points come from the second comma field of the matched
                                ' entry, so "JO31,10" adds 10. Val yields 0 for a non-numeric
                                ' field.
                                iBonus = iBonus + Val(BonusList(1))
                            End If
                        Case Else
                            ' For any other file, a listed call earns the points from the first
                            ' field, added to the total.
                            If StringExistsInFile(c.CallSign, BonusList(1)) Then
                                iBonus = iBonus + AddBonusPoints(BonusList(0))
                            End If
                    End Select

                End If

            End If
        End If

        ' Reached only when the scan of the first string ended without an early return.
        CompPoints2 = iBonus

    End Function
End Class

End Namespace
