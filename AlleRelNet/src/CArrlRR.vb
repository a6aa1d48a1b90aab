' Contest plug-in for the ARRL Rookie Roundup in CW, SSB and RTTY. Initialize stores the host API
' and registers the three mode variants. Typed exchange text is parsed into the contact's name,
' check and section: by InterpretRRExchange in one free-form field for CW and SSB, or from
' separate fields on RTTY. The parsed check and the year of the contest start decide who counts as
' a rookie, and that result drives both QSO points and whether a section becomes a multiplier.
' IsCallChanged is the only state kept between calls; the parser sets it and FrameText reads it.
Namespace AlleRel.Net
Class CArrlRR
    Inherits IContest
    ''' <summary>
    ''' Set by InterpretRRExchange when a callsign token was found in the exchange text; FrameText
    ''' then puts that call before the name in the prompt.
    ''' </summary>
    Dim IsCallChanged As Boolean

    Sub New()

    End Sub

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            MultWindowType = "50SDC13P2"
        End Get
    End Property

    ''' <summary>
    ''' Must run before any member that uses api. The three calls differ only in mode and names, so
    ''' a change to shared settings belongs in all three.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        api.AddChgContest("RRCW", "ARRL Rookie Roundup - CW", "ARRL-RR-CW", "CW", CShort(2), "Sect", "N/A", "N/A", CShort(2), CShort(2), "3.0")
        api.AddChgContest("RRSSB", "ARRL Rookie Roundup - SSB", "ARRL-RR-SSB", "SSB", CShort(2), "Sect", "N/A", "N/A", CShort(2), CShort(2), "3.0")
        api.AddChgContest("RRRTTY", "ARRL Rookie Roundup - RTTY", "ARRL-RR-RTTY", "RTTY", CShort(2), "Sect", "N/A", "N/A", CShort(2), CShort(2), "3.0")
        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean

        SelfSpotAllowed = True

    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean

        IsShowMyCountryStations = True

    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean

        IsShowWARCBands = False

    End Function

    Friend Overrides Function ZoneType() As String

        ZoneType = "CQ"

    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        SetSentExch = aStr

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        IsCQZoneMultContest = False

    End Function

    Friend Overrides Function Nummults() As Short

        Nummults = 1

    End Function

    ''' <summary>
    ''' Rookie status of the other station wins: 2 points. If only this station is a rookie, 1
    ''' point. If neither is, the last test forces 0. With the contest in 2024, a check of 22 gives
    ''' 24-22=2, a rookie, while a check of 21 gives 3, not a rookie.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If IsRookie(c) Then
            ComputePoints = 2
        ElseIf IsMeRookie() Then
            ComputePoints = 1
        End If

        If Not IsMeRookie() And Not IsRookie(c) Then
            ComputePoints = 0
        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SentExch(ByRef c As Object) As String

        SentExch = api.ContestSentExch()

    End Function

    Friend Overrides Function SectionADIFName() As String

        SectionADIFName = "STATE"

    End Function

    ''' <summary>
    ''' Returns "EXIT" when neither side is a rookie or the section is shorter than two characters,
    ''' so such contacts add no multiplier. Otherwise it returns a SQL filter on Sect, with any
    ''' single quote doubled so the literal stays well formed.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        MultSqlString = "EXIT"
        If Not IsMeRookie() And Not IsRookie(c) Then

            MultSqlString = "EXIT"
        ElseIf Len(c.Sect) >= 2 Then
            MultSqlString = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
        End If

    End Function

    ''' <summary>
    ''' Only the first problem found is reported, checked in order: name, then check, then state.
    ''' The CK read is wrapped on its own so a failing late-bound access skips only the check test.
    ''' RTTY contacts are never flagged for a missing state.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""

        Try
            If Len(c.name) = 0 Then
                QsoErrorString = "Missing Name"
                Exit Function
            End If

            Try
                If c.CK = -1 Then
                    QsoErrorString = "Missing/Invalid Check"
                    Exit Function
                End If

            Catch ex As Exception

            End Try

            If Not IsRTTY() Then
                If Len(c.Sect) = 0 Then
                    QsoErrorString = "Missing/Invalid State/Prov"
                End If
            End If

        Catch ex As Exception
            HandleError(ex, "", "ARRL RR contest, QsoErrorString error", "")
        End Try


    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = " "

    End Function

    ''' <summary>
    ''' Adds log columns in display order, each with its width.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim l2 As LogItem.LogItemNameType
        Dim lo As LogItems

        lo = CObj_Renamed

        l2 = LogItem.LogItemNameType.Timestamp
        lo.Add(l2, CShort(1500))
        l2 = LogItem.LogItemNameType.CallSign
        lo.Add(l2, CShort(1200))
        l2 = LogItem.LogItemNameType.Frequency
        lo.Add(l2, CShort(900))
        l2 = LogItem.LogItemNameType.opname
        lo.Add(l2, CShort(950))
        l2 = LogItem.LogItemNameType.CK
        lo.Add(l2, CShort(500))
        l2 = LogItem.LogItemNameType.Section
        lo.Add(l2, CShort(600))
        l2 = LogItem.LogItemNameType.IsMultiplier1
        lo.Add(l2, CShort(400))
        l2 = LogItem.LogItemNameType.Points
        lo.Add(l2, CShort(500))

    End Sub

    ''' <summary>
    ''' Builds the prompt shown over the single exchange field. It shows placeholders until a
    ''' callsign exists. A check of 5 shows as "05", and a negative check shows the "Ck"
    ''' placeholder. RTTY always gets the fixed header.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String

        If Not IsRTTY() Then
            Dim name1 As String = "Name"
            Dim St As String = "St/Pr/DX"
            If Len(c.name) > 0 Then
                name1 = c.name
            End If
            If Len(c.Sect) > 0 Then
                St = c.Sect
            End If

            If Len(c.Callsign) = 0 Then
                FrameText = "Name   CK   St/Pr/DX"
            Else
                If IsCallChanged Then
                    name1 = c.Callsign & "   " & name1
                End If

                If c.CK < 0 Then
                    FrameText = Trim(name1 & "   Ck   " & St)
                Else
                    FrameText = Trim(name1 & "   " & Format(c.CK, "00") & "   " & St)
                End If
            End If
        Else
            FrameText = "Name             CK     St/Pr/DX"
        End If

    End Function

    ''' <summary>
    ''' RTTY gets separate name, number and exchange fields. Other modes get one wide field whose
    ''' text InterpretRRExchange parses.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim lo As LogItems
        Dim l2 As LogItem.LogItemNameType

        lo = CObj_Renamed
        If IsRTTY() Then
            l2 = LogItem.LogItemNameType.NameText
            lo.Add(l2, CShort(900))
            l2 = LogItem.LogItemNameType.RcvNrText
            lo.Add(l2, CShort(450))
            l2 = LogItem.LogItemNameType.Exchange1Text
            lo.Add(l2, CShort(700))
        Else
            l2 = LogItem.LogItemNameType.SSExchange
            lo.Add(l2, CShort(3000))
        End If

    End Sub

    ''' <summary>
    ''' On RTTY the check comes from the number field, capped at 99, so 123 becomes 99. A "DX"
    ''' entry, in any case, sets the section directly. Other text is checked against the same lookup
    ''' list named by MultWindowType; text that is not found leaves Sect unchanged.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If Not IsRTTY() Then
            InterpretRRExchange(c, ExchTextBox)
            Exit Sub
        End If

        c.CK = -1
        If Len(c.NR) > 0 Then
            c.CK = Format(Min(CInt(Val(c.NR)), 99), "00")
        End If

        With ExchTextBox
            Dim s As String
            s = UCase(.Text)
            If s = "DX" Then
                c.Sect = "DX"
                Exit Sub
            End If
        End With

        Dim str As String
        If Len(ExchTextBox.Text) > 0 Then
            str = api.ValidateViaLookup("50SDC13P2", ExchTextBox.Text)
            If Len(str) > 0 Then
                c.Sect = str
            End If
        End If

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    ''' <summary>
    ''' Rebuilds "name check section" for the exchange field outside RTTY. When only a check of 0 is
    ''' present the text is " 00", which trims to "00", so the field is left alone.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        Dim str As String = ""
        If Not IsRTTY() Then
            If Len(c.name) > 0 Then
                str &= c.name
            End If
            If c.CK <> -1 Then
                str &= " " & Format(c.CK, "00")
            End If
            If Len(c.Sect) > 0 Then
                str &= " " & c.Sect
            End If
            If Trim(str) <> "00" Then
                ExchTextBox.Text = str
            End If
        End If


    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' Parses tokens from right to left, so for each field the rightmost matching token wins; the
    ''' empty-value guards keep later tokens from overwriting it. The Select Case True order
    ''' matters, because only the first matching case runs. For "JOHN 22 CT", CT goes to the lookup
    ''' (case four), 22 becomes the check, and JOHN becomes the name if the lookup finds nothing for
    ''' it.
    ''' </summary>
    Private Sub InterpretRRExchange(ByRef c As Object, ByRef ExchTextBox As Object)
        Dim excString As String
        Dim CkString As String
        Dim State As String
        Dim Name1 As String

        excString = ExchTextBox.Text

        CkString = ""
        State = ""
        Name1 = ""
        IsCallChanged = False
        ' Every pass removes one token, so the loop ends once only spaces remain.
        While Len(Trim(excString)) > 0

            Dim tokenFromRight As String
            tokenFromRight = LastToken(excString, " ")
            excString = AllButLastToken(excString, " ")

            Select Case True
                Case UCase(tokenFromRight) = "DX"
                    If State = "" Then
                        State = "DX"
                    End If

                Case IsCallsign(tokenFromRight)
                    If Not IsCallChanged Then
                        c.Callsign = tokenFromRight
                        IsCallChanged = True
                    End If

                ' Three-character tokens that end in a digit, such as "AB1", are only ever tried
                ' as a state; they can never become the name.
                Case Len(tokenFromRight) = 3 And Not IsNumeric(tokenFromRight) And
                    IsNumeric(Mid(tokenFromRight, Len(tokenFromRight)))
                    If State = "" Then
                        State = api.ValidateViaLookup("50SDC13P2", tokenFromRight)
                    End If

                ' "AL" is kept out of this case so the last two cases can choose between state and
                ' name for it.
                Case Len(tokenFromRight) > 1 And Not IsNumeric(tokenFromRight) And tokenFromRight <> "AL"
                    Dim str1 As String
                    str1 = api.ValidateViaLookup("50SDC13P2", tokenFromRight)

                    If Len(State) = 0 And Len(str1) > 0 Then
                        State = str1
                    ElseIf Name1 = "" And str1 = "" AndAlso IsContainsJustLetters(tokenFromRight) Then
                        Name1 = tokenFromRight
                    End If
                Case IsNumeric(tokenFromRight)
                    If CkString = "" Then
                        CkString = Val(tokenFromRight)
                    End If

                ' Since tokens arrive right to left, in "AL 22 CT" CT becomes the state first, so
                ' AL becomes the name.
                Case Len(tokenFromRight) > 1 And IsContainsJustLetters(tokenFromRight) And tokenFromRight = "AL" And Len(State) > 0
                    If Name1 = "" Then
                        Name1 = tokenFromRight
                    End If
                Case Len(tokenFromRight) > 1 And IsContainsJustLetters(tokenFromRight) And tokenFromRight = "AL" And Len(State) = 0
                    State = tokenFromRight
            End Select

        End While

        ' Every parse resets these fields before filling them, so a part of the exchange that was
        ' deleted also clears the stored value, even when nothing was found.
        c.CK = -1
        c.NR = 0

        If Len(CkString) > 0 Then c.CK = Min(CInt(Val(CkString)), 99)
        c.Sect = State
        c.name = Name1

    End Sub
    ''' <summary>
    ''' Returns False only when some single character is numeric. Punctuation still counts as
    ''' letters, and an empty string returns True.
    ''' </summary>
    Private Function IsContainsJustLetters(ByRef str_Renamed As String) As Boolean
        Dim index As Short
        IsContainsJustLetters = True
        For index = 1 To Len(str_Renamed)
            If IsNumeric(Mid(str_Renamed, index, 1)) Then
                IsContainsJustLetters = False
                Exit For
            End If
        Next index
    End Function
    ''' <summary>
    ''' Anything from the first "/" on is ignored, so "W1AW/4" is tested as "W1AW". The remaining
    ''' text needs at least three characters, an uppercase first and last letter, and a digit
    ''' between them. "JOHN" fails because it has no digit.
    ''' </summary>
    Private Function IsCallsign(ByRef aCall As String) As Boolean
        Dim i As Short
        Dim c As String

        c = aCall
        IsCallsign = False
        i = InStr(c, "/")
        If i > 0 Then c = Mid(c, 1, i - 1)
        If Len(c) >= 3 Then
            Select Case Mid(c, 1, 1)
                Case "A" To "Z"
                    Select Case Mid(c, Len(c))
                        Case "A" To "Z"
                            For i = 2 To Len(c) - 1
                                If IsNumeric(Mid(c, i, 1)) Then
                                    IsCallsign = True
                                    Exit For
                                End If
                            Next i
                    End Select
            End Select
        End If

    End Function

    Friend Overrides Function Version() As String

        ' The build number is left out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        SpotInfo = ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        CabrilloFormat = 6

    End Function

    ''' <summary>
    ''' Starts with the first word of the station name in upper case and a check of 99. The ending
    ''' is the state for US, VE, KL and KH6, the call area for XE, and "DX" for everyone else.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        Dim str As String

        If IsMeUSVEAKHI() Then
            str = FirstToken(Station.Name, " ")

            DefaultContestExchange = Trim(UCase(str)) & " 99 " & Station.MyState
        Else
            If Station.MyCountry.CountryPrefix = "XE" Then
                str = FirstToken(Station.Name, " ")
                DefaultContestExchange = Trim(UCase(str)) & " 99 " & Station.MyCallArea
            Else
                str = FirstToken(Station.Name, " ")
                DefaultContestExchange = Trim(UCase(str)) & " 99 DX"
            End If
        End If

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        IsWorkable = True

    End Function

    Friend Overrides Function SpecialInstructions() As String

        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        DupeSqlString = ""

    End Function

    ''' <summary>
    ''' Weekday counts Saturday as 1, so subtracting it and adding 1 gives the Saturday on or before
    ''' dte: a Tuesday is 4 and steps back 3 days. The added 0.75 day is 18:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.75)
    End Function

    ''' <summary>
    ''' Ends 0.25 day, six hours, after the start, at midnight.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 0.25)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        Return MultPer.OncePerContest

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        MinimumOffTime = 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        UsesWAECountries = False

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        MultSqlString2 = "EXIT"

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        MultSqlString3 = "EXIT"

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        SetSentTimeForContact = ""

    End Function

    ''' <summary>
    ''' The three multiplier counts are summed before multiplying: 40 points with 10 section
    ''' multipliers scores 400.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        ScoreSummaryMultNames = "Mlt"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        GenericPrintString = ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        IsQsoNumbersByBand = False

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        GenericPrintStringHeader = ""

    End Function

    Friend Overrides Function MultiplierBands() As Short

        MultiplierBands = kAllHFContestBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        DigitalModeSqlString = ""

    End Function
    ''' <summary>
    ''' Only stations that pass IsMeUSVEAKHIXE can be rookies. The test reads the check from the
    ''' sent exchange. With the default exchange the check is 99, so in 2024 the difference is
    ''' 24-99=-75 and the station is not a rookie until the check is edited.
    ''' </summary>
    Private Function IsMeRookie() As Boolean
        IsMeRookie = False
        If IsMeUSVEAKHIXE() Then
            If (Year(Station.CurrentContestInstance.StartDate) - 2000 - CShort(CheckFromExch(api.ContestSentExch)) < 3) And Year(Station.CurrentContestInstance.StartDate) - 2000 - CShort(CheckFromExch(api.ContestSentExch())) > -1 Then
                IsMeRookie = True
            End If
        End If
    End Function
    Private Function IsRookie(ByRef cc As Object) As Boolean
        IsRookie = False
        On Error GoTo L0
        ' The other station counts as rookie when year minus 2000 minus its check is 0 to 2. Any
        ' late-bound failure on cc.CK jumps to L0 and leaves the result False.
        If (Year(Station.CurrentContestInstance.StartDate) - 2000) - cc.CK < 3 And (Year(Station.CurrentContestInstance.StartDate) - 2000 - cc.CK) > -1 Then
            IsRookie = True
        End If

L0:
    End Function
    ''' <summary>
    ''' True when the API reports US or VE, or when the prefix is KL or KH6.
    ''' </summary>
    Private Function IsMeUSVEAKHI() As Boolean
        IsMeUSVEAKHI = True
        If Not api.IsUSVE AndAlso Not (api.MyCountryPrefix = "KL") AndAlso Not (api.MyCountryPrefix = "KH6") Then
            IsMeUSVEAKHI = False
        End If
    End Function
    Private Function IsMeUSVEAKHIXE() As Boolean
        IsMeUSVEAKHIXE = True
        If Not api.IsUSVE AndAlso Not (api.MyCountryPrefix = "XE") AndAlso Not (api.MyCountryPrefix = "KL") AndAlso Not (api.MyCountryPrefix = "KH6") Then
            IsMeUSVEAKHIXE = False
        End If
    End Function
    ''' <summary>
    ''' Looks at the contact's own country prefix, and is true for the five listed prefixes only.
    ''' </summary>
    Private Function IsUSVEAKHIXE(ByRef c As Object) As Boolean
        IsUSVEAKHIXE = True
        Select Case c.CountryPrefix
            Case "K", "KH6", "KL", "VE", "XE"

            Case Else
                IsUSVEAKHIXE = False
        End Select
    End Function
    ''' <summary>
    ''' Returns "10" unless the exchange splits into exactly three space-separated parts with a
    ''' numeric middle part. It then keeps the last two characters, so "JOHN 2022 CT" gives "22".
    ''' </summary>
    Private Function CheckFromExch(ByRef aString As String) As String
        Dim parts() As String

        CheckFromExch = "10"
        parts = Split(aString, " ")
        If UBound(parts) = 2 Then
            If IsNumeric(Trim(parts(1))) Then
                CheckFromExch = Right(Trim(parts(1)), 2)
            End If
        End If

    End Function

    ''' <summary>
    ''' Only RTTY copies the name field here, because on other modes InterpretRRExchange sets the
    ''' name.
    ''' </summary>
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        If IsRTTY() Then
            c.name = NameTextBox.Text
        End If
    End Sub
End Class
End Namespace
