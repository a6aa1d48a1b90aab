' ScoreRow holds one line of a score summary: a QSO count, points and up to three multiplier
' counts for one band and mode. It is filled either one contact at a time through AddContact or in
' one step from a SQLite result row through FromRow. It is then rendered as a fixed-width text
' line by Description or as qso, mult and point XML elements by XMLDescription. The contest in
' Station.CurrentContest decides which columns exist, how multipliers are weighted and how the
' score is computed, so it must be set before rows are filled or printed. A Band value of
' 900000000 marks the totals row.
Namespace AlleRel.Net
Friend Class ScoreRow
    Public Property Mult1() As Integer = 0
    Public Property Mult2() As Integer = 0
    Public Property Mult3() As Integer = 0
    Public Property ValidQs() As Integer = 0
    Public Property TotalQs() As Integer = 0
    Public Property TotalPoints() As Integer = 0
    Public Property Mode() As String = ""
    Public Property Band() As Double = 0
    Public Property QSOType() As String = ""

    Public Function RowName() As String
        ' A Band value of 400000000 is labelled "Light" instead of showing a number.
        If Band = 400000000 Then
            RowName = "Light  " & Mode
        Else
            ' Formatting to one decimal and then stripping ".0" or ",0" drops whole-number
            ' decimals whatever the locale's separator is, so 14 gives "14" while 3.5 stays "3.5".
            RowName = Replace(Replace(Format(Band, "0.0"), ".0", ""), ",0", "") & " " & Mode
        End If
        'If contest is WAE, add QSO Type.
        If Len(QSOType) > 0 Then
            RowName = RowName & " " & QSOType
        End If
    End Function
    Public Function Description()
        Dim tempString As String

        If IsTotalRow() Then
            tempString = " Total  "
        Else
            ' Only the band part of RowName is kept and right-aligned in six characters, so "14
            ' CW" becomes "    14".
            tempString = Strings.Right("       " & FirstToken(RowName(), " "), 6) & "  "
        End If
        If IsModeCatgryMixedOrDigital() Then
            ' Mode is padded or cut to exactly four characters so the later columns stay aligned.
            tempString = tempString & Strings.Left(Mode & "     ", 4)
        End If

        If Station.CurrentContest.IsWAE Then
            tempString = tempString & Strings.Right("      " & QSOType, 5)
        End If

        tempString = tempString & Strings.Right("     " & ValidQs, 6)
        tempString = tempString & Strings.Right("        " & TotalPoints, 8)

        If Station.CurrentContest.Nummults >= 1 Then
            tempString = tempString & Strings.Right("     " & Mult1, 5)
        End If
        If Station.CurrentContest.Nummults >= 2 Then
            tempString = tempString & Strings.Right("     " & Mult2, 5)
        End If
        If Station.CurrentContest.Nummults >= 3 Then
            tempString = tempString & Strings.Right("     " & Mult3, 5)
        End If

        Select Case Station.CurrentContest.Name
            Case "ARRL-222", "MAKRORTTY"
                ' Average points per valid QSO, such as 150 / 60 giving "2.5". It is right-aligned
                ' in eight characters for these two contests and in six otherwise.
                tempString = tempString & Strings.Right("      " & Strings.Format(TotalPoints / ValidQs, "0.0"), 8)
            Case Else
                tempString = tempString & Strings.Right("      " & Strings.Format(TotalPoints / ValidQs, "0.0"), 6)
        End Select

        If IsTotalRow() Then
            ' The totals row gets a second line carrying the final score.
            tempString = tempString & vbCrLf & "Score: " & ScoreString()
        End If
        Return tempString

    End Function
    Public Function ScoreString() As String
        ' Total is formatted with digit grouping, so 1234567 shows as "1,234,567" under a
        ' comma-grouping culture.
        ScoreString = Format(Total, "#,##0")
    End Function
    Private Function IsTotalRow() As Boolean
        Return (Band = 900000000)
    End Function
    Public Function Total() As Decimal
        ' The score formula belongs to the contest. This row only supplies its points and
        ' multiplier counts.
        Return Station.CurrentContest.ComputeScore(TotalPoints, Mult1, Mult2, Mult3)
    End Function

    Public Sub AddContact(ByRef c As Contact)
        With c
            ' ValidQs counts dupes too. Only non-dupe contacts add points or multipliers.
            ValidQs += 1
            If Not c.IsDupe Then
                TotalPoints += .Points

                If Station.CurrentContest.IsWAE Then
                    ' Each WAE contact overwrites QSOType, so the row keeps the last contact's
                    ' Exchange1.
                    QSOType = c.Exchange1

                    ' WAE weights a Multiplier1 contact by band: 4 on 3.5, 3 on 7 and 2 on 14, 21
                    ' or 28. Any other band adds nothing, and Mult2 and Mult3 are never touched
                    ' here.
                    Select Case c.Band
                        Case 3.5
                            If .IsMultiplier1 Then
                                Mult1 += 4
                            End If
                        Case 7
                            If .IsMultiplier1 Then
                                Mult1 += 3
                            End If
                        Case 14, 21, 28
                            If .IsMultiplier1 Then
                                Mult1 += 2
                            End If
                    End Select
                Else
                    If .IsMultiplier1 Then
                        Mult1 += 1
                    End If
                    If .IsMultiplier2 Then
                        Mult2 += 1
                    End If
                    If .IsMultiplier3 Then
                        Mult3 += 1
                    End If
                End If

            End If
        End With
    End Sub
    Public Sub FromRow(ByRef rdr As SQLite.SQLiteDataReader)

        ' Multiplier columns m1 to m3 are read only up to the contest's Nummults, and the rest
        ' keep their current values. Val turns any non-numeric text into 0.
        Band = rdr("Band")
        Mode = NullsOk(rdr("strmode"))

        If Station.CurrentContest.IsWAE Then
            QSOType = rdr("Exchange1")
        End If

        If Station.CurrentContest.Nummults >= 1 Then
            Mult1 = Val(NullsOk(rdr("m1")))
        End If

        If Station.CurrentContest.Nummults >= 2 Then
            Mult2 = Val(NullsOk(rdr("m2")))
        End If
        If Station.CurrentContest.Nummults >= 3 Then
            Mult3 = Val(NullsOk(rdr("m3")))
        End If

        TotalQs = Val(NullsOk(rdr("TotalContacts")))
        TotalPoints = Val(NullsOk(rdr("TotalPoints")))
        ' ValidQs and TotalQs are both taken from the TotalContacts column.
        ValidQs = Val(NullsOk(rdr("TotalContacts")))
    End Sub
    Public Function XMLDescription() As String
        ' Each element repeats the band and mode attributes so it can be read on its own.
        Dim tempString As String = vbTab & vbTab & "<qso band=""" & XMLMeterBandFor(Band) & """ mode=""" & XMLMode() & """>" & ValidQs & "</qso>" & vbCrLf
        ' One mult element is written for each multiplier index from 1 to Nummults. MultCount and
        ' Multtype return Nothing and "" for indexes outside 1 to 3.
        For j As Int16 = 1 To Station.CurrentContest.Nummults()
            tempString = tempString & vbTab & vbTab & "<mult band=""" & XMLMeterBandFor(Band) & """ mode=""" & XMLMode() & """ type=""" & Multtype(j) & """>" & MultCount(j) & "</mult>" & vbCrLf
        Next
        tempString = tempString & vbTab & vbTab & "<point band=""" & XMLMeterBandFor(Band) & """ mode=""" & XMLMode() & """>" & TotalPoints & "</point>" & vbCrLf
        XMLDescription = tempString
    End Function
    Private Function MultCount(ByRef i As Int16)
        MultCount = Nothing
        Select Case i
            Case 1
                MultCount = Mult1
            Case 2
                MultCount = Mult2
            Case 3
                MultCount = Mult3
        End Select

    End Function
    Private Function Multtype(ByRef i As Short) As String
        Multtype = ""
        Select Case i
            Case 1
                ' Names are upper-cased before lookup because TransMult compares them against
                ' upper-case literals.
                Multtype = TransMult(UCase(Station.CurrentContest.Multiplier1Name))
            Case 2
                Multtype = TransMult(UCase(Station.CurrentContest.Multiplier2Name))
            Case 3
                Multtype = TransMult(UCase(Station.CurrentContest.Multiplier3Name))
        End Select
    End Function

    Private Function TransMult(ByRef name As String) As String

        ' The ADIF spec calls for these to be set to a certain value; so if
        ' <appdefinedfield is "SECT" or "ZN" xlate them to ADIF compatible values

        TransMult = name
        Select Case True
            Case name = "COUNTRYPREFIX" : TransMult = "country"
            Case name = "SECT" : TransMult = "state"
            Case name = "ZN" : TransMult = "zone"
            Case Else : TransMult = name
        End Select
    End Function
    Private Function XMLMeterBandFor(ByRef AFreq As Double) As String

        Select Case True
            ' The totals row is written with band "total".
            Case AFreq = 900000000
                XMLMeterBandFor = "total"
            ' Case order matters. Values from 221 up to 225 reach the 1.25 case, and a value of
            ' exactly 24251 falls to the default.
            Case AFreq > 225 And AFreq < 24251
                XMLMeterBandFor = MeterBandFor(AFreq * 1000) / 100
            Case AFreq > 24251 And AFreq < 250001
                ' Above 24251 the band comes from MMeterBandFor and is scaled by 1000 rather than
                ' 100.
                XMLMeterBandFor = MMeterBandFor(AFreq * 1000) / 1000
            Case AFreq > 221 And AFreq < 226
                XMLMeterBandFor = 1.25
            Case Else
                XMLMeterBandFor = MeterBandFor(AFreq * 1000)
        End Select


    End Function

    Private Function XMLMode()

        '<!-- DIG .. digital (RTTY et al) -->
        '<!-- SSB .. single sideband (LSB/USB) -->
        '<!-- CW ... Morse -->
        '<!-- ALL . any mode or mixed mode (per band totals) -->
        '<!-- AM ... amplitude modulation -->
        '<!-- FM ... frequency modulation -->
        '<!-- SSTV .. slow scan TV -->
        '<!-- ATV ... amateur TV -->
        '<!-- MISC . any mode not easily classified above -->

        Select Case Mode
            ' Modes are reduced to a small set of labels. Every phone mode becomes "PH", the
            ' reverse variants fold into their base mode, and any mode not listed is reported as
            ' "ALL".
            Case "CW", "RCW"
                XMLMode = "CW"
            Case "USB", "LSB", "SSB", "AM", "FM", "WFM"
                XMLMode = "PH"
            Case "RTTY", "RTTY-R"
                XMLMode = "RTTY"
            Case "PSK31"
                XMLMode = "PSK31"
            Case "PSK61"
                XMLMode = "PSK61"
            Case "FT4"
                XMLMode = "FT4"
            Case "FT8"
                XMLMode = "FT8"
            Case "FT2"
                XMLMode = "FT2"
            Case "JTTY"
                XMLMode = "JTTY"
            Case Else
                XMLMode = "ALL"
        End Select

    End Function
End Class
End Namespace
