' Implements one contest plug-in for the host logger: Initialize stores the ContestPlugInAPI
' reference in api and registers the contest, and most later members read the station's grid, call
' or sent exchange through it, so Initialize must run first. Each QSO earns distance-based points,
' with frequencies from 50100 to 50130 scored as zero. There are three once-per-contest
' multipliers: country prefix, the four-character grid square kept in Sect, and the Comment field.
' MultSqlString through MultSqlString3 turn a contact into SQL filters for these multipliers, and
' ComputeScore and ScoreSqlString apply the same formula to the totals. The remaining members
' supply log and entry columns, Cabrillo and printed line layouts, and the weekend window.
Namespace AlleRel.Net
Friend Class CUKSMG
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ""
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        ' The three field names passed here, CountryPrefix, GridSquare and Comment, are the same
        ' fields that the three multiplier queries below filter on.
        api.AddChgContest("UKSMG", "UKSMG 50 MHz Summer", "UKSMG", "BOTH", 2, "CountryPrefix", "GridSquare", "Comment", 1, 1, "3.0")


        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean

        Return True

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

    ''' <summary>
    ''' This count of three matches MultSqlString to MultSqlString3, the IsMultiplier1 to
    ''' IsMultiplier3 columns and the three names in ScoreSummaryMultNames.
    ''' </summary>
    Friend Overrides Function Nummults() As Short

        Return 3

    End Function

    ''' <summary>
    ''' Both ends of the excluded range count, so 50100.0 and 50130.0 score 0. Only grids of exactly
    ''' 4 or 6 characters score. A grid that is string-equal to the station's own grid scores 1. Any
    ''' other grid scores its distance plus 0.5, passed through CInt; for example, 123.4 becomes
    ''' 123.9 and then 124. A 4-character grid never equals a 6-character own grid, so it always
    ''' takes the distance path.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim tmp As Integer = 0

        If (c.Freq >= 50100.0 And c.Freq <= 50130.0) Then
            tmp = 0
        Else
            If Len(c.GridSquare) = 6 Or Len(c.GridSquare) = 4 Then
                If (c.GridSquare = api.MyGridSquare()) Then
                    tmp = 1
                Else
                    tmp = CInt(CDbl(c.KMDistance(api.MyGridSquare())) + 0.5)
                End If
            End If
        End If
        Return tmp

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        Return c.GridSquare & " " & c.Comment

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        Return Trim(api.ContestSentExch)

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)


    End Sub

    Friend Overrides Function SectionADIFName() As String

        Return ""

    End Function

    ''' <summary>
    ''' Only the first failed check is reported, and an empty result means no error. A 4-character
    ''' grid is reported here as a length error, even though ComputePoints still scores it.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim QsoError As String = ""

        If c.NR = 0 Then
            QsoError = "Missing Serial Number"
        ElseIf c.Freq >= 50100.0 And c.Freq <= 50130.0 Then
            QsoError = "QSO on 50100-50130 is not allowed, will be scored with 0 pnt"
        ElseIf Len(c.GridSquare) = 6 Then
            If IsValidGridCheck(c.GridSquare, 6) = False Then
                QsoError = "Wrong format grid. Format = AA##AA"
            End If
        Else
            QsoError = "Grid length should be 6 digits"
        End If

        Return QsoError

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = CObj_Renamed

        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.Mode, 500)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.SentNR, 500)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.NR, 500)
        c.Add(LogItem.LogItemNameType.GridSquare, 800)
        c.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        c.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        c.Add(LogItem.LogItemNameType.Comment, 500)
        c.Add(LogItem.LogItemNameType.IsMultiplier3, 400)
        c.Add(LogItem.LogItemNameType.Points, 400)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' The labels follow the order of the fields added in EntryWindowInfo.
        Return "Snt    SntNR   Rcv     RcvNR        Grid         UKSMGNr"


    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = CObj_Renamed

        c.Add(LogItem.LogItemNameType.SNTText, 470)
        c.Add(LogItem.LogItemNameType.SntNrText, 500)
        c.Add(LogItem.LogItemNameType.RCVText, 470)
        c.Add(LogItem.LogItemNameType.RcvNrText, 500)
        c.Add(LogItem.LogItemNameType.GridSquareText, 800)
        c.Add(LogItem.LogItemNameType.CommentText, 600)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)


    End Sub

    Friend Overrides Function Version() As String

        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 99

    End Function

    ''' <summary>
    ''' Pre-fills the exchange with at most the first six characters of the station's own grid.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        Return Microsoft.VisualBasic.Left(api.MyGridSquare, 6)

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return True

    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return "Please make sure that information in the header of the log file is correct."

    End Function


    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Return ""

    End Function


    ''' <summary>
    ''' Weekday with vbSaturday gives 1 for Saturday through 7 for Friday. Subtracting it from the
    ''' bare date therefore lands on the latest Friday strictly before dte; a Friday dte goes back a
    ''' full week. The fraction 0.9166… of a day adds 22 hours, so for a Sunday the result is 22:00
    ''' on the Friday two days earlier.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 0.9166666666666666)

    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' 1.75 days is 42 hours, so the window ends at 16:00 on the Sunday after that Friday 22:00
        ' start.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1.75)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        Return MultPer.OncePerContest

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        Return False

    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' Single quotes are doubled so that the prefix fits inside the SQL string literal.
        Return "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"

    End Function


    ''' <summary>
    ''' This method writes to c: a 6-character grid overwrites c.Sect with its first four
    ''' characters, and any other length leaves the existing Sect. For example, "JO01AB" gives Sect
    ''' "JO01" and the filter "Sect = 'JO01'". "EXIT" is returned when Sect ends up empty.
    ''' PartialString starts empty, so the result is the single clause alone.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim tmp As String = "EXIT"
        Dim PartialString As String = ""

        If Len(c.GridSquare) = 6 Then
            c.Sect = Left(c.GridSquare, 4)
        End If

        If c.Sect <> "" Then
            PartialString = PartialString & "Sect = '" & Replace(c.Sect, "'", "''") & "'"
            tmp = PartialString
        End If

        Return tmp

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Dim tmp As String
        ' An empty comment returns "EXIT", the same no-filter marker that MultSqlString2 uses.
        If c.Comment = "" Then
            tmp = "EXIT"
        Else
            tmp = "Comment = '" & Replace(c.Comment, "'", "''") & "'"

        End If
        Return tmp

    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Every multiplier is worth 500 points, whatever its kind. For example, 10 + 20 + 5
        ' multipliers and 3000 points give 35 × 500 + 3000 = 20500. ScoreSqlString repeats this
        ' formula, so the two must change together.
        Return ((Mult1Count + mult2Count + Mult3Count) * 500) + PointTotal

    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "((Sum(IsMultiplier1) + Sum(IsMultiplier2) + Sum(IsMultiplier3)) * 500) + Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "DXC,Grd,SMG"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim SRstr As String
        Dim c1 As String = api.ContestSentExch()
        Dim result() As String
        result = Split(c1, " ")

        ' A sent exchange that splits into exactly three space-separated parts is used as it is.
        ' Otherwise " 0" is appended, so "JO01AB" becomes "JO01AB 0".
        If UBound(result) = 2 Then
            c1 = api.ContestSentExch()
        Else
            c1 = api.ContestSentExch() & " 0"
        End If

        ' Fields are padded with StrPad to fixed widths: 13 for calls, 3 for reports and 11 for
        ' the sent exchange. The serials use Format "0000", so 7 becomes "0007".
        Dim s(5) As String
        Dim sentParts(4) As String

        sentParts(0) = api.StrPad(api.MyCall(), 13)
        sentParts(1) = " "
        sentParts(2) = api.StrPad(c.SNT, 3)
        sentParts(3) = " "
        sentParts(4) = api.StrPad(Format(c.SentNR, "0000"), 4)
        s(0) = String.Concat(sentParts) & api.StrPad(Trim(c1), 11)

        s(1) = api.StrPad(c.CallSign, 13)
        s(2) = " "
        s(3) = api.StrPad(c.RCV, 3)
        s(4) = " "
        s(5) = api.StrPad(Format(c.NR, "0000"), 4)


        ' The received grid is not padded. The comment follows it, or "0" when the comment is
        ' empty.
        SRstr = String.Concat(s) & "" & c.GridSquare & " "

        If c.Comment <> "" Then
            SRstr = SRstr & c.Comment
        Else
            SRstr = SRstr & "0"
        End If
        Return SRstr

    End Function


    ''' <summary>
    ''' The columns line up under GenericPrintStringHeader. Most fields are right-aligned with
    ''' Space(width - Len(value)), and Space raises ArgumentException when the count is negative, so
    ''' a value wider than its column throws. For example, a frequency of 50150 formats as
    ''' "50150.00", eight characters, and gets one leading space.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim tmp As String = ""

        tmp = tmp & Format(c.Timestamp, "yyyyMMdd")
        tmp = tmp & " " & Format(c.Timestamp, "HHmm")

        tmp = tmp & Space(9 - Len(Format(c.Freq, "0.00"))) & Format(c.Freq, "0.00")

        tmp = tmp & Space(5 - Len(c.Mode)) & c.Mode

        tmp = tmp & " " & Station.MyCall & Space(12 - Len(Station.MyCall))

        tmp = tmp & Space(5 - Len(Microsoft.VisualBasic.Left(c.SNT, 3))) & Microsoft.VisualBasic.Left(c.SNT, 3)


        ' Both branches produce four characters: a space plus three digits below 1000, and four
        ' digits from 1000 up.
        If c.SentNR < 1000 Then
            tmp = tmp & " " & Format(c.SentNR, "000")
        Else
            tmp = tmp & Format(c.SentNR, "0000")
        End If

        tmp = tmp & Space(7 - Len(Station.GridSquare)) & Station.GridSquare

        tmp = tmp & "  " & c.CallSign & Space(15 - Len(c.CallSign))

        tmp = tmp & Space(5 - Len(Microsoft.VisualBasic.Left(c.RCV, 3))) & Microsoft.VisualBasic.Left(c.RCV, 3)


        tmp = tmp & " " & Format(c.NR, "000")

        ' Padding is based on the first six grid characters, but the full grid is printed.
        tmp = tmp & " " & c.GridSquare & Space(7 - Len(Microsoft.VisualBasic.Left(c.GridSquare, 6)))

        If c.IsMultiplier1 Then
            tmp = tmp & Space(4 - Len(c.CountryPrefix)) & c.CountryPrefix
        Else
            tmp = tmp & Space(4)
        End If

        ' The grid multiplier column shows the four-character grid square, the same value
        ' MultSqlString2 stores in Sect.
        If c.IsMultiplier2 Then
            tmp = tmp & " " & Microsoft.VisualBasic.Left(c.GridSquare, 4)
        Else
            tmp = tmp & Space(5)
        End If

        If c.IsMultiplier3 Then
            tmp = tmp & Space(5 - Len(c.Comment)) & c.Comment
        Else
            tmp = tmp & Space(5)
        End If


        ' A contact scoring zero points is printed as " DUPE". This also covers zero-point
        ' contacts from the excluded frequency range or with an unusable grid length.
        If c.Points <> 0 Then
            tmp = tmp & Space(5 - Len(CStr(c.Points))) & c.Points
        Else
            tmp = tmp & " DUPE"
        End If


        Return tmp

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False


    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        Return "Date     Time Freq     Mode MyCall        Rst  Nr Grid    Call             RST  Nr Grid   Mlt1 Mlt2 Mlt3  Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short

        ' Multipliers are tied to the single band index that contains 50100.0.
        Return BandIndexFor(50100.0)
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
