' Configures a user-defined contest from comma-separated settings in UserDefContest and routes
' typed exchange text into the contact object. LogInfo builds the log columns: fixed items first,
' then name/number pairs parsed from CLogInfo. EntryWindowInfo does the same for entry-window
' fields from CEntryWindowInfo. It also records some field names in LastEntryWindowinfo, sets up
' Last2L and LastCallSuff defaults, and computes the PointsMultAtTime begin and end times, using
' 1/1/1900 to mean unset. Exchange1Changed decides per keystroke whether the exchange text is
' stored as the section or as a number.
Imports AlleRel.AlleRelCommon
Imports AlleRel.PPT

Namespace AlleRel.Net
Partial Class CUserChoice : Inherits IContest
    ''' <summary>
    ''' Fills the LogItems passed in as an Object; each Add pairs an item type with a Short value.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim myLogItems As LogItems


        ' The argument must hold a LogItems; otherwise CType throws InvalidCastException.
        myLogItems = CType(CObj_Renamed, LogItems)

        ' These items are always added first and in this order, before any configured ones;
        ' RoverLocation is inserted only while rover mode is on.
        myLogItems.Add(LogItem.LogItemNameType.Timestamp, CType(1500, Short))
        myLogItems.Add(LogItem.LogItemNameType.CallSign, CType(1200, Short))
        myLogItems.Add(LogItem.LogItemNameType.Frequency, CType(900, Short))
        If api.IsRoverMode() Then
            myLogItems.Add(LogItem.LogItemNameType.RoverLocation, CType(800, Short))
        End If
        myLogItems.Add(LogItem.LogItemNameType.Mode, CType(500, Short))

        ' CLogInfo is read as alternating name,number tokens, e.g. "SentReport,600,NR,400" gives
        ' Info = {SentReport,600,NR,400} and adds SentReport 600 and NR 400.
        Dim Info() As String = Split(UserDefContest.CLogInfo, ",")
        ' UBound must exceed 1, so at least three tokens are needed; a lone pair such as
        ' "Points,400" (UBound 1) adds nothing.
        If UserDefContest.CLogInfo <> "" And UBound(Info) > 1 Then
            For i = 0 To UBound(Info) - 1
                ' Only a non-numeric token followed by a numeric one forms a pair; numeric tokens
                ' fall through, so the loop effectively steps pairwise, and unknown names are
                ' silently dropped.
                If Not IsNumeric(Info(i)) And IsNumeric(Info(i + 1)) Then
                    Select Case Trim(Info(i))
                        Case "SentReport"
                            myLogItems.Add(LogItem.LogItemNameType.SentReport, CShort(Info(i + 1)))
                        Case "SentNR"
                            myLogItems.Add(LogItem.LogItemNameType.SentNR, CShort(Info(i + 1)))
                        Case "ReceiveReport"
                            myLogItems.Add(LogItem.LogItemNameType.ReceiveReport, CShort(Info(i + 1)))
                        Case "NR"
                            myLogItems.Add(LogItem.LogItemNameType.NR, CShort(Info(i + 1)))
                        Case "IsMultiplier1"
                            myLogItems.Add(LogItem.LogItemNameType.IsMultiplier1, CShort(Info(i + 1)))
                        Case "IsMultiplier2"
                            myLogItems.Add(LogItem.LogItemNameType.IsMultiplier2, CShort(Info(i + 1)))
                        Case "IsMultiplier3"
                            myLogItems.Add(LogItem.LogItemNameType.IsMultiplier3, CShort(Info(i + 1)))
                        Case "CountryPrefix"
                            myLogItems.Add(LogItem.LogItemNameType.CountryPrefix, CShort(Info(i + 1)))
                        Case "GridSquare"
                            myLogItems.Add(LogItem.LogItemNameType.GridSquare, CShort(Info(i + 1)))
                        Case "Exchange1"
                            myLogItems.Add(LogItem.LogItemNameType.Exchange1, CShort(Info(i + 1)))
                        Case "MiscText"
                            myLogItems.Add(LogItem.LogItemNameType.MiscText, CShort(Info(i + 1)))
                        Case "Points"
                            myLogItems.Add(LogItem.LogItemNameType.Points, CShort(Info(i + 1)))
                        Case "opname"
                            myLogItems.Add(LogItem.LogItemNameType.opname, CShort(Info(i + 1)))
                        Case "Comment"
                            myLogItems.Add(LogItem.LogItemNameType.Comment, CShort(Info(i + 1)))
                        ' The configured name "SectionText" maps to the Section log item, unlike
                        ' the entry window where "SectText" maps to SectionText.
                        Case "SectionText"
                            myLogItems.Add(LogItem.LogItemNameType.Section, CShort(Info(i + 1)))
                    End Select
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the configured frame text as is; the contact argument is not used.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return UserDefContest.CFrameText


    End Function
    ''' <summary>
    ''' Adds entry-window fields from CEntryWindowInfo, then derives per-session exchange and
    ''' points-multiplier settings from the other UserDefContest strings.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim j As Integer = 0
        Dim myLogItems As LogItems

        ' InitVars runs only when a dupe interval is configured whose first character is not "0",
        ' and only once while VarsSet stays False.
        If UserDefContest.CDupeQSOMinutesAgo <> "" And Left(UserDefContest.CDupeQSOMinutesAgo, 1) <> "0" Then
            If Not VarsSet Then
                InitVars()
            End If
        End If

        myLogItems = CType(CObj_Renamed, LogItems)

        ' Same name,number format and three-token minimum as CLogInfo in LogInfo.
        Dim Info() As String = Split(UserDefContest.CEntryWindowInfo, ",")
        If UserDefContest.CEntryWindowInfo <> "" And UBound(Info) > 1 Then
            For i = 0 To UBound(Info) - 1
                If Not IsNumeric(Info(i)) And IsNumeric(Info(i + 1)) Then
                    Select Case Trim(Info(i))
                        Case "SNTText"
                            myLogItems.Add(LogItem.LogItemNameType.SNTText, CShort(Info(i + 1)))
                        Case "SntNrText"
                            myLogItems.Add(LogItem.LogItemNameType.SntNrText, CShort(Info(i + 1)))
                        Case "RCVText"
                            myLogItems.Add(LogItem.LogItemNameType.RCVText, CShort(Info(i + 1)))
                        Case "RcvNrText"
                            myLogItems.Add(LogItem.LogItemNameType.RcvNrText, CShort(Info(i + 1)))
                            ' For RcvNrText, Exchange1Text, CommentText, NameText and MiscText the
                            ' field name is also stored in LastEntryWindowinfo at index j, in the
                            ' order they appear, so "RcvNrText,5,NameText,6" fills slots 0 and 1.
                            LastEntryWindowinfo(j) = Trim(Info(i))
                            j += 1
                        Case "GridSquareText"
                            myLogItems.Add(LogItem.LogItemNameType.GridSquareText, CShort(Info(i + 1)))
                        Case "Exchange1Text"
                            myLogItems.Add(LogItem.LogItemNameType.Exchange1Text, CShort(Info(i + 1)))
                            LastEntryWindowinfo(j) = Trim(Info(i))
                            j += 1
                        Case "CommentText"
                            myLogItems.Add(LogItem.LogItemNameType.CommentText, CShort(Info(i + 1)))
                            LastEntryWindowinfo(j) = Trim(Info(i))
                            j += 1
                        Case "NameText"
                            myLogItems.Add(LogItem.LogItemNameType.NameText, CShort(Info(i + 1)))
                            LastEntryWindowinfo(j) = Trim(Info(i))
                            j += 1
                        Case "MiscText"
                            myLogItems.Add(LogItem.LogItemNameType.MiscText, CShort(Info(i + 1)))
                            LastEntryWindowinfo(j) = Trim(Info(i))
                            j += 1
                        Case "SectText"
                            myLogItems.Add(LogItem.LogItemNameType.SectionText, CShort(Info(i + 1)))
                    End Select
                End If
            Next
        End If

        ' The 1/1/1900 value of ResetDupesTime is taken as "not reset yet"; only then, and only
        ' with a non-blank CMultipleSessions, are dupes reset for those sessions.
        If AlleRelCommon.ResetDupesTime = #1/1/1900# And Trim(UserDefContest.CMultipleSessions) <> "" Then
            AlleRelCommon.MainEntryWindow.ResetDupes(UserDefContest.CMultipleSessions)
        End If

        ' Last2L needs an exact match, whereas LastCallSuff below only needs the text anywhere in
        ' the setting.
        If UserDefContest.CDefaultcontestexchange = "Last2L" Then
            UseLast2L = True
            Dim call1 = DBSupport.LastContact().CallSign
            If call1 = "" Then
                ' With no last contact logged, the operator's own call supplies the starting
                ' value.
                Last2L = GetLast2L(api.MyCall())
            Else
                Last2L = GetLast2L(call1)
            End If
        End If

        If InStr(UserDefContest.CDefaultcontestexchange, "LastCallSuff") > 0 Then
            UseLastCallSuff = True
            Dim call1 = DBSupport.LastContact().CallSign
            If call1 = "" Then
                ' With no last contact logged, the suffix defaults to "QRP".
                LastCallSuff = "QRP"
            Else
                LastCallSuff = AlleRelCommon.GetLastCallSuff(call1)
            End If
        End If

        ' Expected form is "HHMM,HHMM,x": two four-character times and a non-empty third field,
        ' e.g. "1830,2000,2".
        If Trim(UserDefContest.CPointsMultAtTimeLocal) <> "" Then
            Info = Split(UserDefContest.CPointsMultAtTimeLocal, ",")
            If UBound(Info) = 2 And Len(Trim(Info(0))) = 4 And Len(Trim(Info(1))) = 4 And Len(Trim(Info(2))) > 0 Then
                If IsNumeric(Info(0)) Then
                    ' Exit Sub ends the whole method, so the GMT setting below is then not
                    ' processed either.
                    If CShort(Info(0)) >= 2400 Then
                        AlleRelCommon.ShowStatus("Value is too high (> 2400) - " & Info(0), True, False, 1, False)
                        Exit Sub
                    End If
                    ' "1830" becomes "18:30:00"; Date.Parse gives that time on the current date,
                    ' which is then converted from local time to UTC.
                    PointsMultAtTimeLocalBegin = Date.Parse(Left(Trim(Info(0)), 2) & ":" & Right(Trim(Info(0)), 2) & ":" & "00")
                    PointsMultAtTimeGMTBegin = TimeZoneInfo.ConvertTimeToUtc(PointsMultAtTimeLocalBegin, TimeZoneInfo.Local)
                Else
                    AlleRelCommon.ShowStatus("Wrong parameter for PointsMultAtTimeLocal begin - " & Info(0), True, False, 1, False)
                    ' 1/1/1900 marks the begin time as unset.
                    PointsMultAtTimeLocalBegin = #1/1/1900#
                    PointsMultAtTimeGMTBegin = #1/1/1900#
                End If
                If IsNumeric(Trim(Info(1))) Then
                    If CShort(Info(1)) >= 2400 Then
                        AlleRelCommon.ShowStatus("Value is too high (> 2400) - " & Info(1), True, False, 1, False)
                        Exit Sub
                    End If
                    PointsMultAtTimeLocalEnd = Date.Parse(Left(Trim(Info(1)), 2) & ":" & Right(Trim(Info(1)), 2) & ":" & "00")
                    PointsMultAtTimeGMTEnd = TimeZoneInfo.ConvertTimeToUtc(PointsMultAtTimeLocalEnd, TimeZoneInfo.Local)
                Else
                    AlleRelCommon.ShowStatus("Wrong parameter for PointsMultAtTimeLocal end - " & Info(1), True, False, 1, False)
                    ' Only the GMT end is cleared here; PointsMultAtTimeLocalEnd keeps its earlier
                    ' value.
                    PointsMultAtTimeGMTEnd = #1/1/1900#
                End If
            Else
                ' A malformed setting clears both GMT times and leaves the local times untouched.
                PointsMultAtTimeGMTBegin = #1/1/1900#
                PointsMultAtTimeGMTEnd = PointsMultAtTimeGMTBegin
            End If
        End If

        ' The GMT setting is parsed without time-zone conversion and, when present, overwrites the
        ' GMT times just derived from the local setting.
        If Trim(UserDefContest.CPointsMultAtTimeGMT) <> "" Then
            Info = Split(UserDefContest.CPointsMultAtTimeGMT, ",")
            If UBound(Info) = 2 And Len(Trim(Info(0))) = 4 And Len(Trim(Info(1))) = 4 And Len(Trim(Info(2))) > 0 Then
                If IsNumeric(Info(0)) Then
                    If CShort(Info(0)) >= 2400 Then
                        AlleRelCommon.ShowStatus("Value is too high (> 2400) - " & Info(0), True, False, 1, False)
                        Exit Sub
                    End If
                    PointsMultAtTimeGMTBegin = Date.Parse(Left(Trim(Info(0)), 2) & ":" & Right(Trim(Info(0)), 2) & ":" & "00")
                Else
                    AlleRelCommon.ShowStatus("Wrong parameter for PointsMultAtTimeGMT begin - " & Info(0), True, False, 1, False)
                    PointsMultAtTimeGMTBegin = #1/1/1900#
                End If
                If IsNumeric(Trim(Info(1))) Then
                    If CShort(Info(1)) >= 2400 Then
                        AlleRelCommon.ShowStatus("Value is too high (> 2400) - " & Info(1), True, False, 1, False)
                        Exit Sub
                    End If
                    PointsMultAtTimeGMTEnd = Date.Parse(Left(Trim(Info(1)), 2) & ":" & Right(Trim(Info(1)), 2) & ":" & "00")
                Else
                    AlleRelCommon.ShowStatus("Wrong parameter for PointsMultAtTimeGMT end - " & Info(1), True, False, 1, False)
                    PointsMultAtTimeGMTEnd = #1/1/1900#
                End If
            Else
                PointsMultAtTimeGMTBegin = #1/1/1900#
                PointsMultAtTimeGMTEnd = PointsMultAtTimeGMTBegin
            End If
        End If
    End Sub
    ''' <summary>
    ''' Operator precedence groups the test as: text not numeric, OR exchange neither "001" nor "#",
    ''' OR (contest EPCFDXRTTY AND prefix "F"). Any of these stores the text as section, and
    ''' contests whose name starts with "PVRC" then store nothing. Otherwise the text becomes the
    ''' number, e.g. exchange "001" with "123" sets NR to 123. The c and ExchTextBox members are
    ''' resolved late-bound at run time.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If IsNumeric(ExchTextBox.Text) = False OrElse _
           UserDefContest.CDefaultcontestexchange <> "001" AndAlso _
           UserDefContest.CDefaultcontestexchange <> "#" OrElse _
           UserDefContest.CName = "EPCFDXRTTY" And c.CountryPrefix = "F" Then
            If Left(UserDefContest.CName, 4) <> "PVRC" Then
                c.Sect = ExchTextBox.Text
            End If
        Else
            ' Val returns the numeric value of the text, which has already passed IsNumeric here.
            c.NR = Val(ExchTextBox.Text)
        End If
    End Sub
End Class


End Namespace
