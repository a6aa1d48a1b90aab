' Keeps the shared sub-band tables (CWBands, SSBBands, DigiBands) and offers small frequency, band
' and call-sign helpers used around them. Each table is indexed 1 to 28 by band, with column 0 as
' the low edge and column 1 as the high edge, in the kHz units the editor labels show. The
' EditBands routines open the lookup-table editor through EditALookUpTable and then rebuild every
' table with LoadBands. LoadBands loads built-in defaults and then applies database overrides,
' mode by mode. CW and digital overrides can also push SSB low edges upward, so the three tables
' are not independent. MMeterBandFor keeps a one-entry cache in module fields, and
' EditALookUpTable can raise the shared IsResetRadios flag.
Imports AlleRel.Providers
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ' Arrays to hold band summary information

    Public Function GetZoneFromState(State As String) As Integer
        ' A state code that is not in any list, including an empty string, leaves the result at 0.
        Dim ARetVal As Integer = 0

        Select Case State
            Case "CT", "DC", "DE", "FL", "GA", "MA", "MD", "ME", "NC", "NH", "NJ", "NY", "PA", "RI", "SC", "VA", "VT", _
                 "WV"
                ARetVal = 5
            Case "AL", "AR", "CO", "IA", "IL", "IN", "KS", "KY", "LA", "MI", "MN", "MO", "MS", "MT", "ND", "NE", "NM", _
                 "OH", "OK", "SD", "TN", "TX", "WI", "WY"
                ARetVal = 4
            Case "AZ", "CA", "ID", "NV", "OR", "UT", "WA"

                ARetVal = 3
        End Select
        Return ARetVal
    End Function

    ''' <summary>
    ''' Brings up the Admin program and switches it to the Lookup Table form, and shows the requested table.
    ''' The admin program should show the table in an editable form.
    ''' </summary>
    ''' <param name="Caption"></param>
    ''' <param name="Typ"></param>
    Public Function EditALookUpTable(Caption As String, Typ As String, _
                                     Optional Abbrev As String = "Abbreviation", _
                                     Optional key As String = "Key", _
                                     Optional SubType As String = "", _
                                     Optional IsShowFileButtons As Boolean = False) As Boolean
        ' The dialog is modal, so every setting below must be in place before ShowDialog. Type and
        ' subtype are passed upper-cased whatever case the caller uses.
        Dim AdminForm As New EditLookupTable
        AdminForm.Typ = Typ.ToUpperInvariant
        AdminForm.AbbrevLabel = Abbrev
        AdminForm.KeyLabel = key
        AdminForm.SubType = SubType.ToUpperInvariant
        AdminForm.Caption = Caption
        AdminForm.FileButtons = IsShowFileButtons
        AdminForm.ShowDialog()
        ' IsResetRadios is only ever set here, never cleared, so a cancelled edit leaves any
        ' earlier request standing.
        If (AdminForm.dataUpdated = True) Then
            IsResetRadios = True
        End If
        ' The flag is read before Dispose so the form is not touched after it is released.
        Dim updated As Boolean = AdminForm.dataUpdated
        AdminForm.Dispose()
        Return updated

    End Function


    ''' <summary>
    ''' Calculates the band intexes for a frequency. Limits to MHz bands only (no 4B, 3M, etc).
    ''' </summary>
    ''' <param name="Frequency"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private gLastMMeterBandForFrequency As Double
    ''' <summary>
    ''' One-entry cache: the last frequency asked for and the result returned for it. Both start at
    ''' 0, so a first call with 0 returns 0 without calling BandFor.
    ''' </summary>
    Private gLastMMeterBandForBand As Single
    Public Function MMeterBandFor(Frequency As Double) As Single
        Dim retVal As Single
        ' Repeated calls with the same frequency skip BandFor and the range tests entirely.
        If gLastMMeterBandForFrequency = Frequency Then
            Return gLastMMeterBandForBand
        End If
        gLastMMeterBandForFrequency = Frequency
        Dim band As Single = BandFor(Frequency)
        ' The ranges are tested against BandFor's value, not against the frequency. For example, a
        ' band value of 76000 falls in 75500 to 81000 and yields 4.0. Values outside every range,
        ' including gaps between them, yield 0.
        If band >= 47000 AndAlso band <= 47200 Then
            retVal = 6.4
        ElseIf band >= 75500 AndAlso band <= 81000 Then
            retVal = 4.0
        ElseIf band >= 122250 AndAlso band <= 123000 Then
            retVal = 2.5
        ElseIf band >= 134000 AndAlso band <= 141000 Then
            retVal = 2.0
        ElseIf band >= 241000 AndAlso band <= 250000 Then
            retVal = 1.2
        ElseIf band >= 399990000 AndAlso band <= 410000000 Then
            retVal = 0.00075
        Else
            retVal = 0
        End If
        gLastMMeterBandForBand = retVal
        Return retVal
    End Function

    ''' <summary>
    ''' Remove a portable number from the Call Sign if one exists
    ''' </summary>
    ''' <param name="SCall"></param>
    ''' <returns></returns>
    Public Function RemovePortableNum(ByVal SCall As String) As String
        RemovePortableNum = SCall

        ' Only a slash followed by one digit is removed, so "W1AW/3" becomes "W1AW" while "W1AW/P"
        ' and "W1AW/33" are returned unchanged. Strings shorter than two characters never match.
        Select Case Right(SCall, 2)
            Case "/0", "/1", "/2", "/3", "/4", "/5", "/6", "/7", "/8", "/9"
                RemovePortableNum = Mid(SCall, 1, Len(SCall) - 2)
        End Select
    End Function

    ''' <summary>
    ''' Returns LSB or USB based on the passed frequency.
    ''' </summary>
    ''' <param name="AFreq"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NormalSSBMode(AFreq As Double) As String
        Dim ARetVal As String
        ' The second test overrides the first: below 1800 gives "", 1800 up to 9000 gives LSB, and
        ' 9000 or more gives USB. For example, 7100 gives LSB and 14200 gives USB.
        If AFreq >= 9000 Then
            ARetVal = "USB"
        Else
            ARetVal = "LSB"
        End If
        If AFreq < 1800 Then
            ARetVal = ""
        End If
        Return ARetVal

    End Function

    ''' <summary>
    ''' Launches the form to edit the sub bands for CW
    ''' </summary>
    Public Sub EditBandsCW()
        ' LoadBands runs whether or not the edit was saved, so the table is always rebuilt from
        ' defaults plus whatever rows are stored.
        EditALookUpTable("Change CW Sub Bands", "CWBANDS", "Low (kHz)", "High (kHz)", , True)
        LoadBands()
    End Sub

    ''' <summary>
    ''' Launches the form to edit the sub bands for SSB
    ''' </summary>
    Public Sub EditBandsSSB()
        EditALookUpTable("Change SSB Sub Bands", "SSBBANDS", "Low (kHz)", "High (kHz)", , True)
        LoadBands()
    End Sub

    ''' <summary>
    ''' Launches the form to edit the sub bands for Digital
    ''' </summary>
    Public Sub EditBandsDigi()
        EditALookUpTable("Change Digital Sub Bands", "DIGIBANDS", "Low (kHz)", "High (kHz)", , True)
        LoadBands()
    End Sub

    ''' <summary>
    ''' Loads the arrays CWBands(), DigiBands() and SSBBands() with the sub bands.
    ''' </summary>
    Public Sub LoadBands()

        'I put these here to make sure that the logic goes SSB first, then overwritten CW and then FT8.  This way if any mode
        'defines a band overlaping another band, the opposite should correct it.  For instance CW and FT8 almost always overlap
        'with SSB.  So the SSB band goes to the TOP of the CW band then.
        LoadSSBBands()
        ' Each default loader overwrites its whole table, so every override pass must follow its
        ' own defaults. The CW and digital passes also raise SSB low edges, so they must run after
        ' the SSB pass.
        LoadBandOverrides("SSBBANDS", SSBBands)
        LoadCWBands()
        LoadBandOverrides("CWBANDS", CWBands)
        LoadDigiBands()
        LoadBandOverrides("DIGIBANDS", DigiBands)
    End Sub


    ''' <summary>
    ''' Reads every stored row of the given type. The abbreviation column is the low edge and the
    ''' key column is the high edge, matching the editor labels. Each edge goes into the row that
    ''' BandIndexFor picks for that edge's own value, so one stored row may touch two different
    ''' bands.
    ''' </summary>
    Public Sub LoadBandOverrides(Typ As String, arr(,) As Double)
        Dim dr As SQLiteDataReader = Nothing
        Try
            dr = AdminDb.LookupTable.SelectByType(Typ, "", "")
            Do While dr.Read
                ' Val returns 0 for text with no leading number. Any index of 0 or below is
                ' skipped, so an unusable edge leaves the default in place.
                Dim idx As Integer = BandIndexFor(Val(NullsOk(dr("abbreviation"))))
                If (idx > 0) Then
                    arr(idx, 0) = Val(NullsOk(dr("abbreviation")))
                End If
                idx = BandIndexFor(Val(NullsOk(dr("key"))))
                If (idx > 0) Then
                    arr(idx, 1) = Val(NullsOk(dr("key")))
                End If
                ' if in cw and band > ssb, then set to band edge
                If Typ <> "SSBBANDS" Then
                    If arr(idx, 1) > SSBBands(idx, 0) Then
                        SSBBands(idx, 0) = arr(idx, 1)
                    End If
                End If
            Loop
        Finally
            ' Runs even if reading throws. The reader may still be Nothing if SelectByType itself
            ' failed.
            DBSupport.CloseSQLiteDataReader(dr)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the array CWBands() with the CW sub bands.
    ''' </summary>
    Public Sub LoadCWBands()
        ' The bottoms and tops are split into two loaders but are always called together here.
        LoadCWBandBottoms()
        LoadCWBandTops()
    End Sub

    ''' <summary>
    ''' Column 0 gets the low edge for indexes 1 to 28, in ascending order, with the same index
    ''' layout as SSBBands and DigiBands.
    ''' </summary>
    Public Sub LoadCWBandBottoms()

        ' standard US segments
        CWBands(1, 0) = 1800
        CWBands(2, 0) = 3500
        CWBands(3, 0) = 5000
        CWBands(4, 0) = 7000
        CWBands(5, 0) = 10100
        CWBands(6, 0) = 14000
        CWBands(7, 0) = 18068
        CWBands(8, 0) = 21000
        CWBands(9, 0) = 24890
        CWBands(10, 0) = 28000
        CWBands(11, 0) = 50000

        CWBands(12, 0) = 70000
        CWBands(13, 0) = 144000
        CWBands(14, 0) = 222000

        CWBands(15, 0) = 420000
        CWBands(16, 0) = 902000
        CWBands(17, 0) = 1240000
        CWBands(18, 0) = 2300000
        CWBands(19, 0) = 3300000
        CWBands(20, 0) = 5650000
        CWBands(21, 0) = 10000000
        CWBands(22, 0) = 24000000
        CWBands(23, 0) = 47000000

        CWBands(24, 0) = 75500000
        CWBands(25, 0) = 122250000
        CWBands(26, 0) = 134000000
        CWBands(27, 0) = 241000000
        CWBands(28, 0) = 400000000000

    End Sub
    ''' <summary>
    ''' For most of indexes 1 to 16 these tops equal the SSB bottoms, so the two segments meet edge
    ''' to edge. From index 17 upward, top equals bottom, which leaves a zero-width CW segment.
    ''' </summary>
    Public Sub LoadCWBandTops()

        ' standard US segments
        CWBands(1, 1) = 1840 ' this will adjust after the band occurs
        CWBands(2, 1) = 3600
        CWBands(3, 1) = 5001
        CWBands(4, 1) = 7125
        CWBands(5, 1) = 10150
        CWBands(6, 1) = 14150
        CWBands(7, 1) = 18110
        CWBands(8, 1) = 21200
        CWBands(9, 1) = 24930
        CWBands(10, 1) = 28300
        CWBands(11, 1) = 50100

        CWBands(12, 1) = 70100
        CWBands(13, 1) = 144100
        CWBands(14, 1) = 222100

        CWBands(15, 1) = 420100
        CWBands(16, 1) = 902100
        CWBands(17, 1) = 1240000
        CWBands(18, 1) = 2300000
        CWBands(19, 1) = 3300000
        CWBands(20, 1) = 5650000
        CWBands(21, 1) = 10000000
        CWBands(22, 1) = 24000000
        CWBands(23, 1) = 47000000

        CWBands(24, 1) = 75500000
        CWBands(25, 1) = 122250000
        CWBands(26, 1) = 134000000
        CWBands(27, 1) = 241000000
        CWBands(28, 1) = 400000000000

    End Sub

    ''' <summary>
    ''' Loads the array DigiBands() with the digital sub bands.
    ''' </summary>
    Public Sub LoadDigiBands()

        ' standard US segments
        DigiBands(1, 0) = 0
        ' Every digital edge is zero, so digital segments are empty unless LoadBandOverrides fills
        ' them from stored DIGIBANDS rows.
        DigiBands(1, 1) = 0
        DigiBands(2, 0) = 0
        DigiBands(2, 1) = 0
        DigiBands(3, 0) = 0
        DigiBands(3, 1) = 0
        DigiBands(4, 0) = 0
        DigiBands(4, 1) = 0
        DigiBands(5, 0) = 0
        DigiBands(5, 1) = 0
        DigiBands(6, 0) = 0
        DigiBands(6, 1) = 0
        DigiBands(7, 0) = 0
        DigiBands(7, 1) = 0
        DigiBands(8, 0) = 0
        DigiBands(8, 1) = 0
        DigiBands(9, 0) = 0
        DigiBands(9, 1) = 0
        DigiBands(10, 0) = 0
        DigiBands(10, 1) = 0
        DigiBands(11, 0) = 0
        DigiBands(11, 1) = 0

        DigiBands(12, 0) = 0
        DigiBands(12, 1) = 0
        DigiBands(13, 0) = 0
        DigiBands(13, 1) = 0
        DigiBands(14, 0) = 0
        DigiBands(14, 1) = 0

        DigiBands(15, 0) = 0
        DigiBands(15, 1) = 0
        DigiBands(16, 0) = 0
        DigiBands(16, 1) = 0
        DigiBands(17, 0) = 0
        DigiBands(17, 1) = 0
        DigiBands(18, 0) = 0
        DigiBands(18, 1) = 0
        DigiBands(19, 0) = 0
        DigiBands(19, 1) = 0
        DigiBands(20, 0) = 0
        DigiBands(20, 1) = 0
        DigiBands(21, 0) = 0
        DigiBands(21, 1) = 0
        DigiBands(22, 0) = 0
        DigiBands(22, 1) = 0
        DigiBands(23, 0) = 0
        DigiBands(23, 1) = 0

        DigiBands(24, 0) = 0
        DigiBands(24, 1) = 0

        DigiBands(25, 0) = 0
        DigiBands(25, 1) = 0
        DigiBands(26, 0) = 0
        DigiBands(26, 1) = 0
        DigiBands(27, 0) = 0
        DigiBands(27, 1) = 0
        DigiBands(28, 0) = 0
        DigiBands(28, 1) = 0

    End Sub

    ''' <summary>
    ''' Loads the array SSBBands() with the SSB sub bands.
    ''' </summary>
    Public Sub LoadSSBBands()
        ' Must run before the CW and digital override passes, because those can raise the low
        ' edges it writes.
        LoadSSBBandBottoms()
        LoadSSBBandTops()
    End Sub

    ''' <summary>
    ''' These bottoms match the CW tops for most indexes. Index 5 has equal bottom and top, so its
    ''' SSB segment has zero width.
    ''' </summary>
    Public Sub LoadSSBBandBottoms()

        ' standard US segments
        SSBBands(1, 0) = 1840
        SSBBands(2, 0) = 3600
        SSBBands(3, 0) = 5000
        SSBBands(4, 0) = 7125
        SSBBands(5, 0) = 10150
        SSBBands(6, 0) = 14150
        SSBBands(7, 0) = 18110
        SSBBands(8, 0) = 21200
        SSBBands(9, 0) = 24930
        SSBBands(10, 0) = 28300
        SSBBands(11, 0) = 50100

        SSBBands(12, 0) = 70100
        SSBBands(13, 0) = 144100
        SSBBands(14, 0) = 222100

        SSBBands(15, 0) = 420100
        SSBBands(16, 0) = 902100
        SSBBands(17, 0) = 1240000
        SSBBands(18, 0) = 2300000
        SSBBands(19, 0) = 3300000
        SSBBands(20, 0) = 5650000
        SSBBands(21, 0) = 10000000
        SSBBands(22, 0) = 24000000
        SSBBands(23, 0) = 47000000

        SSBBands(24, 0) = 75500000
        SSBBands(25, 0) = 122250000
        SSBBands(26, 0) = 134000000
        SSBBands(27, 0) = 241000000
        SSBBands(28, 0) = 400000000000
    End Sub

    ''' <summary>
    ''' Column 1 holds the high edge for each index, and LoadBandOverrides never changes these SSB
    ''' tops when it applies CW or digital rows.
    ''' </summary>
    Public Sub LoadSSBBandTops()

        'standard US segments
        SSBBands(1, 1) = 2000
        SSBBands(2, 1) = 4000
        SSBBands(3, 1) = 5999
        SSBBands(4, 1) = 7300
        SSBBands(5, 1) = 10150
        SSBBands(6, 1) = 14350
        SSBBands(7, 1) = 18168
        SSBBands(8, 1) = 21450
        SSBBands(9, 1) = 24990
        SSBBands(10, 1) = 29700
        SSBBands(11, 1) = 54000

        SSBBands(12, 1) = 70500
        SSBBands(13, 1) = 148000
        SSBBands(14, 1) = 225000

        SSBBands(15, 1) = 450000
        SSBBands(16, 1) = 928000
        SSBBands(17, 1) = 1300000
        SSBBands(18, 1) = 2450000
        SSBBands(19, 1) = 3500000
        SSBBands(20, 1) = 5925000
        SSBBands(21, 1) = 10500000
        SSBBands(22, 1) = 24250000
        SSBBands(23, 1) = 47200000

        SSBBands(24, 1) = 81000000
        SSBBands(25, 1) = 123000000
        SSBBands(26, 1) = 141000000
        SSBBands(27, 1) = 250000000
        SSBBands(28, 1) = 410000000000
    End Sub

    ''' <summary>
    ''' Returns the starting frequency of the band above AFreq, which is used to step through bands.
    ''' Frequencies at the top of the ranges wrap back to the lowest band.
    ''' </summary>
    Public Function DefaultFreqUp(AFreq As Double, amode As String) As Double
        Dim ARetVal As Double
        Dim isCW As Integer
        Dim lastIsShowWARCBands As Boolean

        ' This is fixed at True, so the WARC check below fires only when the current contest has
        ' IsShowWARCBands set to False.
        lastIsShowWARCBands = True

        ' CW modes get offset 0 and land on the band bottom. Any other mode gets offset 1, which
        ' multiplies a per-band step into the phone part of the band. For example, 7050 in a
        ' non-DX contest gives 14000 for "CW" and 14150 for "USB".
        If Mid(amode, 1, 2) = "CW" Then
            isCW = 0
        Else
            isCW = 1
        End If
        Select Case AFreq

            ' A value in the hundredths gaps between ranges, such as 1799.995, matches no case and
            ' falls to Case Else, which gives the same result as this first case.
            Case 0 To 1799.99
                ARetVal = 1800 + (isCW * 40)
            Case 1800 To 3499.99
                ARetVal = 3500 + (isCW * 300)
            Case 3500 To 6999.99
                ARetVal = 7000 + (isCW * 150)
            Case 7000 To 9999.99
                ' Only DX contests step into the 10100, 18068 and 24890 starts. Other contests
                ' jump straight past them.
                If Station.CurrentContest.IsDX Then
                    ARetVal = 10100
                Else
                    ARetVal = 14000 + (isCW * 150)
                End If
            Case 10000 To 13999.99
                ARetVal = 14000 + (isCW * 150)
            Case 14000 To 18067.99
                If Station.CurrentContest.IsDX Then
                    ARetVal = 18068
                Else
                    ARetVal = 21000 + (isCW * 150)
                End If
            Case 18068 To 20999.99
                ARetVal = 21000 + (isCW * 200)
            Case 21000 To 24879.99
                If Station.CurrentContest.IsDX Then
                    ARetVal = 24890
                Else
                    ARetVal = 28000 + (isCW * 150)
                End If
            Case 24890 To 27999.99
                ARetVal = 28000 + (isCW * 450)
            Case 28000 To 49999.99
                ' Above the 28000 range, HF wraps back to the start of the first band.
                ARetVal = 1800 + (isCW * 40)
                ' 6 meters
            Case 50000 To 143999.99
                ' The next start is 144000, so the index-12 band that begins at 70000 is never
                ' reached by stepping up.
                ARetVal = 144000
                ' 2 meters
            Case 144000 To 221999.99
                ARetVal = 222000
                ' 1.25 meters
            Case 222000 To 419999.99
                ARetVal = 420000
                ' 70 CM
            Case 420000 To 901999.99
                ARetVal = 902000
                ' 33 cm
            Case 902000 To 1239999.99
                ARetVal = 1240000
                ' 23 cm
            Case 1240000 To 2299999.99
                ARetVal = 2300000
                ' 13 cm
            Case 2300000 To 3299999.99
                ARetVal = 3300000
                ' 9 cm
            Case 3300000 To 5649999.99
                ARetVal = 5650000
                ' 5 cm
            Case 5650000 To 9999999.99
                ARetVal = 10000000
                ' 3 cm
            Case 10000000 To 23999999.99
                ARetVal = 24000000
                ' 1.2 cm
            Case 24000000 To 46999999.99
                ARetVal = 47000000
                ' 6mm
            Case 47000000 To 75499999.99
                ARetVal = 75500000
                ' 4mm LF
            Case 75500000 To 122249999.99
                ARetVal = 122250000
            Case 122250000 To 133999999.99
                ARetVal = 134000000
            Case 134000000 To 240999999.99
                ARetVal = 241000000
            Case 241000000 To 250999999.99
                ' Values from 251000000 to just below 399990000000 match no case and fall to Case
                ' Else, which returns to the first band.
                ARetVal = 400000000000

            Case 399990000000 To 1.0E+21
                ' The top range wraps back to 50100.
                ARetVal = 50100


            Case Else
                ARetVal = 1800 + (isCW * 40)
        End Select
        ' Make sure that if WARC doesn't exist in this contest that it's not used.

        If lastIsShowWARCBands <> Station.CurrentContest.IsShowWARCBands Then
            ' When BandFor reports 10, 18 or 24 for the result, the function recurses from that
            ' result to step one band further. For example, 10100 falls in 10000 to 13999.99 and
            ' becomes 14000 plus the mode offset.
            If (BandFor(ARetVal) = 10 Or BandFor(ARetVal) = 18 Or BandFor(ARetVal) = 24) Then
                ARetVal = DefaultFreqUp(ARetVal, amode)
            End If
        End If

        Return ARetVal
    End Function

End Module
End Namespace
