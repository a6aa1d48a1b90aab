' Refreshes the band/mode label colors for the call being typed. It waits until the entry fields
' stop changing. It then runs a multiplier pass that marks each label as still needed or already
' worked. Last, it runs a dupe pass that paints labels where this call is already logged. Labels
' are matched by tags of the form "band_mode", and their colors are stored by control position in
' BandPanelColorArray. Because the dupe pass runs second, its DupeBackColor overwrites whatever
' the multiplier pass chose for the same label.
Imports AlleRel

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Snapshots seven entry fields, then sleeps 400 ms at a time until a full interval passes with
    ''' none of them changed. A burst of typing therefore causes one refresh rather than one per
    ''' keystroke. For example, keys pressed 200 ms apart keep the loop going until the first 400 ms
    ''' check that sees no new text.
    ''' </summary>
    Private Sub ThreadedUpdateBandPanel()
        Dim UsedSqlString As String

        Dim ss = CallSign.Text
        Dim cz = CQZoneText.Text
        Dim e1 = Exchange1Text.Text
        Dim m = MiscText.Text
        Dim s = SectionText.Text
        Dim g = GridSquareText.Text
        Dim se = SSExchange.Text
        Try

            CW.sSleep(400)

            While (CallSign.Text <> ss) Or (CQZoneText.Text <> cz) Or
                (Exchange1Text.Text <> e1) Or (MiscText.Text <> m) Or (SectionText.Text <> s) Or (GridSquareText.Text <> g) Or
                (SSExchange.Text <> se)
                ss = CallSign.Text
                cz = CQZoneText.Text
                e1 = Exchange1Text.Text
                m = MiscText.Text
                s = SectionText.Text
                g = GridSquareText.Text
                se = SSExchange.Text
                CW.sSleep(400)
            End While

            ' With no callsign, the method leaves the colors untouched. Within this method, this
            ' is the only path that clears IsBPTreadActive.
            If Len(CallSign.Text) = 0 Then
                IsBPTreadActive = False
                Exit Sub
            End If
            ' have updated CW text, now update displayed band plan and progress indicators
            With AlleRelCommon.Station.CurrentContest

                ' With the flag False, the first query goes to ShowNeededMults1 and the second and
                ' third go to ShowNeededMults2, even when one reads "EXIT". With the flag True,
                ' both queries go to ShowNeededMults1, and "EXIT" queries are skipped instead of
                ' passed on.
                If AlleRelCommon.Station.CurrentContest.contestobj.UseMult2AsSecondSingleMult = False Then
                    UsedSqlString = .MultSqlString(ct)
                    ShowNeededMults1(UsedSqlString)
                    UsedSqlString = .MultSqlString2(ct)
                    ShowNeededMults2(UsedSqlString, 2)
                    UsedSqlString = .MultSqlString3(ct)
                    ShowNeededMults2(UsedSqlString, 3)
                Else
                    UsedSqlString = .MultSqlString(ct)
                    If UsedSqlString.ToUpper <> "EXIT" Then
                        ShowNeededMults1(UsedSqlString)
                    End If
                    UsedSqlString = .MultSqlString2(ct)
                    If UsedSqlString.ToUpper <> "EXIT" Then
                        ShowNeededMults1(UsedSqlString)
                    End If
                End If
            End With

            ' The calls above only fill BandPanelColorArray. UpdateBandPanelColorsInvoke is called
            ' once, after all of them have finished.
            UpdateBandPanelColorsInvoke()

        Catch ex As Exception
            ' Any exception, whether from reading the fields or from a query, goes to HandleError.
            ' In that case UpdateBandPanelColorsInvoke is not called.
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Works in two phases that write BandPanelColorArray. The multiplier phase either queries
    ''' worked contacts or, for an "EXIT" or empty query, asks IsWorkable per label. The dupe phase
    ''' then overlays DupeBackColor. MultSqlString is ByRef, so the caller's variable receives any
    ''' Mode-stripped text.
    ''' </summary>
    Private Sub ShowNeededMults1(ByRef MultSqlString As String)

        ' Slots run from 0 to 36 and are indexed by LabelCount starting at 1. A 37th
        ' not-yet-worked label would index out of range and end in the Catch.
        Dim NumberNeeded(36) As Short
        Dim i As Integer
        Dim bn As Single
        Dim m As String

        Dim n As Short
        Dim MS() As String

        Dim MaskingString As String = ""
        Dim SplitArray() As String
        Dim SearchString As String
        Dim PresentBand As Single
        Dim CallToCheck As String
        Dim LoggedCall As String
        Dim ContestName = AlleRelCommon.Station.CurrentContestInstance.ContestName

        Try

            If TlpBandLabels Is Nothing Then
                Exit Sub
            End If

            ' n counts the ButtonModes entries. Mode clauses are stripped only when there is more
            ' than one mode button.
            n = UBound(ButtonModes) + 1

            With AlleRelCommon.Station.CurrentContest
                ' MultMode chooses how a returned row retires labels: 0 or 4 retires all of them,
                ' 1 by band, 2 by mode, and 3 by band and mode. Any other value retires nothing.
                Dim MultMode As Integer = .IsMultPer(1)
                If MultSqlString.ToUpper <> "EXIT" And Len(MultSqlString) > 0 Then
                    ' As a baseline, every tagged label is set to needed. The index i counts every
                    ' control, tagged or not, so BandPanelColorArray needs one slot per control in
                    ' TlpBandLabels.
                    i = -1
                    For Each c As Object In TlpBandLabels.Controls
                        i += 1
                        If c.Tag <> "" Then
                            BandPanelColorArray(i) = AlleRelCommon.AppStyles.MultBackColor
                        End If
                    Next

                    If ContestName = "RSGBBERU" Then
                        For j As Int16 = 0 To 36
                            NumberNeeded(j) = 0
                        Next j
                    End If

                    If n > 1 Then
                        ' Drops each "and"-separated clause that mentions Mode. Rows then come
                        ' back for all modes, and each row's mode is matched against the labels
                        ' below. For example, "(call='X' and Mode='CW')" becomes "(call='X'" and
                        ' then has ")" appended.
                        If InStr(1, MultSqlString, "Mode", CompareMethod.Text) > 0 Then
                            ' MaskingString keeps the unstripped query only so its leading
                            ' parenthesis can still be checked after MultSqlString is overwritten.
                            MaskingString = MultSqlString
                            MS = Split(MultSqlString, " and ", , CompareMethod.Text)
                            Dim FirstHit As Boolean = False
                            For j As Int16 = 0 To UBound(MS)
                                If InStr(1, MS(j), "Mode", CompareMethod.Text) = 0 Then
                                    If Not FirstHit Then
                                        MultSqlString = MS(j)
                                        FirstHit = True
                                    Else
                                        MultSqlString = MultSqlString & " and " & MS(j)
                                    End If
                                End If
                            Next j
                            ' Only a query whose trimmed text starts with "(" gets the closing
                            ' parenthesis back.
                            If Strings.Left(Trim(MaskingString), 1) = "(" Then
                                MultSqlString &= ")"
                            End If
                        End If
                    End If
                    ' If no rows come back, every tagged label stays at MultBackColor and the
                    ' method returns before the dupe phase.
                    Using reader = DBSupport.HaveByBandMode(MultSqlString)

                        If reader.HasRows = False Then
                            DBSupport.CloseSQLiteDataReader(reader)
                            Exit Sub
                        End If

                        While reader.Read()
                            m = AlleRelCommon.NullsOk(reader("mode"))
                            ' Modes such as "PSK31" or "QPSK63" both become "PSK", so they match a
                            ' label whose mode part is PSK.
                            If Strings.Left(m, 3) = "PSK" Or Strings.Left(m, 4) = "QPSK" Then
                                m = "PSK"
                            End If
                            bn = reader("band")
                            Select Case MultMode
                                ' Any single row counts as worked everywhere: all tagged labels
                                ' turn QBackColor and the While ends after the first row. The
                                ' early Exit For cannot trigger on that row, because the baseline
                                ' set every tagged label to MultBackColor.
                                Case 0, 4
                                    i = -1
                                    For Each c As Object In TlpBandLabels.Controls
                                        i += 1
                                        If c.Tag <> "" Then
                                            If BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor Then
                                                Exit For
                                            Else
                                                BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor
                                            End If
                                        End If
                                    Next
                                    Exit While
                                ' Band is ignored here. A row retires every label whose mode part
                                ' matches, and LSB, USB, FM and AM rows match labels tagged with
                                ' PhoneStringConst. A tag with no "_" part gives an empty
                                ' SearchString and never matches.
                                Case 2
                                    i = -1
                                    For Each c As Object In TlpBandLabels.Controls
                                        i += 1
                                        If c.Tag <> "" Then
                                            If BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor Then
                                                Continue For
                                            End If
                                            SplitArray = Split(CStr(c.Tag), "_", , CompareMethod.Text)
                                            SearchString = If(UBound(SplitArray) > 0, CStr(SplitArray(1)), "")
                                            If SearchString <> "" Then
                                                If m = "LSB" OrElse m = "USB" OrElse m = "FM" OrElse m = "AM" Then
                                                    If SearchString = PhoneStringConst Then
                                                        BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor
                                                    End If
                                                Else
                                                    If SearchString = m Then
                                                        BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                Case 1
                                    ' LabelCount numbers the tagged labels that are not yet
                                    ' QBackColor, starting from 1 on each row. A label can
                                    ' therefore get a different number on later rows once earlier
                                    ' labels are retired.
                                    Dim LabelCount As Short = 0
                                    i = -1

                                    For Each c As Object In TlpBandLabels.Controls
                                        i += 1

                                        If c.Tag <> "" Then
                                            If BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor Then
                                                Continue For
                                            End If

                                            LabelCount = LabelCount + 1

                                            SplitArray = Split(CStr(c.Tag), "_", , CompareMethod.Text)
                                            PresentBand = SplitArray(0)
                                            ' A tag "14_CW" gives PresentBand 14, which retires
                                            ' that label for a row with band 14 whatever the row's
                                            ' mode.
                                            If ContestName <> "RSGBBERU" Then
                                                If PresentBand = bn Then
                                                    BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor
                                                End If
                                            Else
                                                ' Each row adds one to the slot of every counted
                                                ' label, and a band match retires a label only once
                                                ' its slot exceeds 2. With three labels and none
                                                ' retired, rows 1 and 2 bring the slots to 1 and 2
                                                ' and retire nothing. Row 3 brings them to 3, so
                                                ' labels on row 3's band turn QBackColor.
                                                NumberNeeded(LabelCount) += 1
                                                If NumberNeeded(LabelCount) > 2 Then
                                                    If PresentBand = bn Then
                                                        BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                ' Band and mode must both match. Only the first matching label per
                                ' row is retired, so a second label with the same tag stays
                                ' needed.
                                Case 3

                                    i = -1
                                    For Each c As Object In TlpBandLabels.Controls
                                        i += 1
                                        If c.Tag <> "" Then
                                            If BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor Then
                                                Continue For
                                            End If
                                            SplitArray = Split(CStr(c.Tag), "_", , CompareMethod.Text)
                                            PresentBand = CSng(SplitArray(0))
                                            If PresentBand = bn Then
                                                SearchString = If(UBound(SplitArray) > 0, CStr(SplitArray(1)), "")
                                                If Trim(SearchString) <> "" Then
                                                    If m = "LSB" OrElse m = "USB" OrElse m = "FM" OrElse m = "AM" Then
                                                        If SearchString = PhoneStringConst Then
                                                            BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor
                                                            Exit For
                                                        End If
                                                    Else
                                                        If SearchString = m Then
                                                            BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                            End Select
                        End While
                    End Using 'Reader

                ElseIf MultSqlString.ToUpper = "EXIT" Or Len(MultSqlString) = 0 Then
                    ' No database lookup happens here. For each tagged label that has a mode part,
                    ' a copy of ct is set to that label's frequency and mode and asked IsWorkable;
                    ' ct itself is not modified. Labels without a mode part keep their earlier
                    ' color.
                    i = -1
                    Dim Ctmp As New Contact
                    Ctmp.CopyFrom(ct)
                    For Each c As Object In TlpBandLabels.Controls

                        i += 1

                        If c.Tag <> "" Then

                            SplitArray = Split(CStr(c.Tag), "_", , CompareMethod.Text)
                            PresentBand = CSng(SplitArray(0))
                            SearchString = If(UBound(SplitArray) > 0, CStr(SplitArray(1)), "")
                            If Trim(SearchString) <> "" Then
                                If SearchString = PhoneStringConst Then
                                    SearchString = "SSB"
                                End If
                                ' A tag "14_CW" gives Freq 14000.001 and Mode "CW".
                                Ctmp.Freq = PresentBand * 1000 + 0.001
                                Ctmp.Mode = SearchString
                                If Ctmp.IsWorkable Then
                                    BandPanelColorArray(i) = AlleRelCommon.AppStyles.QBackColor
                                Else
                                    BandPanelColorArray(i) = AlleRelCommon.AppStyles.DupeBackColor
                                End If
                            End If
                        End If
                    Next
                End If
            End With

            ' CallToCheck is captured once so the loop below can tell when the field moves on to
            ' another call.
            CallToCheck = CallSign.Text
            MaskingString = DBSupport.DupeSQL(CallToCheck, False)

            ' An empty dupe query leaves the multiplier colors as they are.
            If MaskingString.Length = 0 Then
                Exit Sub
            End If

            If AlleRelCommon.Station.CurrentContestInstance.IsRoverMode AndAlso Len(AlleRelCommon.Station.RoverQTH) > 0 Then
                ' Replace with start 1 and count 1 inserts the filter only after the first " and
                ' ", matched case-insensitively, and single quotes in RoverQTH are doubled.
                ' "call='X' and band=14" becomes "call='X' and RoverLocation = 'Q' and band=14"
                ' when RoverQTH is Q. A query with no " and " gets no filter.
                MaskingString = Replace(MaskingString, " and ", " and RoverLocation = '" & Replace(AlleRelCommon.Station.RoverQTH, "'", "''") & "' and ", 1, 1, CompareMethod.Text)
            End If

            Using reader = AlleRelCommon.DXLogDb.ExecuteQuery(MaskingString)

                If reader.HasRows = False Then
                    DBSupport.CloseSQLiteDataReader(reader)
                    Exit Sub
                End If

                While reader.Read()

                    LoggedCall = reader("call")
                    m = AlleRelCommon.NullsOk(reader("mode"))

                    If Strings.Left(m, 3) = "PSK" Or Strings.Left(m, 4) = "QPSK" Then
                        m = "PSK"

                    End If
                    bn = reader("band")

                    ' Once the callsign field changes, the dupe phase stops, but any DupeBackColor
                    ' already written stays in the array.
                    If CallToCheck <> CallSign.Text Then Exit While

                    ' Only rows whose call exactly equals CallToCheck mark anything; other
                    ' returned rows are skipped.
                    If LoggedCall = CallToCheck Then
                        ' DupeType 3 matches band and mode, 2 matches band only, and 1 treats any
                        ' earlier contact as a dupe everywhere. Other values mark nothing.
                        Select Case AlleRelCommon.Station.CurrentContest.DupeType
                            ' Only the first label matching the row's band and mode is painted;
                            ' phone modes match the PhoneStringConst label.
                            Case 3
                                i = -1
                                For Each c As Object In TlpBandLabels.Controls
                                    i += 1
                                    If c.Tag <> "" Then

                                        SplitArray = Split(CStr(c.Tag), "_", , CompareMethod.Text)
                                        PresentBand = CSng(SplitArray(0))
                                        If PresentBand = bn Then
                                            SearchString = If(UBound(SplitArray) > 0, CStr(SplitArray(1)), "")
                                            If Trim(SearchString) <> "" Then
                                                If m = "LSB" OrElse m = "USB" OrElse m = "FM" OrElse m = "AM" Then
                                                    If SearchString = PhoneStringConst Then
                                                        BandPanelColorArray(i) = AlleRelCommon.AppStyles.DupeBackColor
                                                        Exit For
                                                    End If
                                                Else
                                                    If SearchString = m Then
                                                        BandPanelColorArray(i) = AlleRelCommon.AppStyles.DupeBackColor
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            ' Every label on the row's band is painted, whatever its mode part.
                            Case 2
                                i = -1
                                For Each c As Object In TlpBandLabels.Controls
                                    i += 1
                                    If c.Tag <> "" Then
                                        SplitArray = Split(CStr(c.Tag), "_", , CompareMethod.Text)
                                        PresentBand = CSng(SplitArray(0))
                                        If PresentBand = bn Then
                                            BandPanelColorArray(i) = AlleRelCommon.AppStyles.DupeBackColor
                                        End If

                                    End If
                                Next
                            ' One matching row paints every tagged label, then the While ends. The
                            ' For stops at the first control already DupeBackColor, and it checks
                            ' this before the tag test, so untagged controls can stop it too.
                            Case 1
                                i = -1
                                For Each c As Object In TlpBandLabels.Controls
                                    i += 1
                                    If BandPanelColorArray(i) = AlleRelCommon.AppStyles.DupeBackColor Then
                                        Exit For
                                    End If
                                    If c.Tag <> "" Then
                                        BandPanelColorArray(i) = AlleRelCommon.AppStyles.DupeBackColor
                                    End If
                                Next
                                Exit While
                        End Select
                    End If
                End While
            End Using 'reader

        Catch ex As Exception
            ' Errors from either phase end the method here, and whatever colors were already
            ' written stay in BandPanelColorArray.
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

End Class
End Namespace
