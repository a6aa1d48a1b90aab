' Implements the ARRL 160 Meter contest rules as a contest plug-in. It registers the contest with
' the host API, then answers the host's questions on scoring, exchange handling, multiplier
' queries, validation and contest timing. Nearly every rule branches on two tests, IsMeARRL for
' the operating station and IsARRL for the contacted one, together with a check for a /MM or /AM
' callsign suffix. Initialize must run first, because it stores the api object that the exchange,
' validation and default-exchange methods call. Received exchanges go into Sect for ARRL-area
' contacts and into Exchange1 otherwise, and the validation and multiplier methods read those same
' fields.
Option Explicit On 
Namespace AlleRel.Net
Friend Class CArrl160
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ("Section")

        End Get
    End Property

    ''' <summary>
    ''' Stores the API handle before registering, because SentExch, DefaultContestExchange, IsMeARRL
    ''' and the validation methods all go through api. The registration names Sect and
    ''' CountryPrefix, the same columns that MultSqlString and MultSqlString2 query.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("ARRL160", "ARRL 160 Meter Contest", "ARRL-160", "CW", 2, "Sect", "CountryPrefix", "N/A", 2, 2, "3.0")
        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides ReadOnly Property CabrilloSubmissionEmailAddress As String
        Get
            Return ("Contest sponsor <160Meter@arrl.org>")
        End Get
    End Property

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    ''' <summary>
    ''' The sent exchange passes through unchanged.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Two multipliers, sections from MultSqlString and countries from MultSqlString2; ComputeScore
    ''' adds their counts together.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Points depend on which side is in the ARRL area. For an ARRL-area operator, an ARRL-area
    ''' contact scores 2, but 5 if its call ends in /MM or /AM, and a DX contact scores 5. For any
    ''' other operator, an ARRL-area contact scores 2 and everything else scores 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If IsMeARRL() Then
            If IsARRL(c) Then
                If Right(c.CallSign, 3) = "/MM" Or Right(c.CallSign, 3) = "/AM" Then
                    Return 5
                Else
                    Return 2
                End If
            Else
                Return 5
            End If
        Else
            If IsARRL(c) Then
                Return 2
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' ARRL-area contacts keep the exchange in Sect and all others in Exchange1; RcvdExch and
    ''' UpdateContactInfoFromContact read back from the same field.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        If IsARRL(c) Then
            c.Sect = aStr
        Else
            c.Exchange1 = aStr
        End If
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsARRL(c) Then
            RcvdExch = c.Sect
        Else
            RcvdExch = c.Exchange1
        End If
        ' A region code of R1, R2 or R3 in Exchange1 overrides the earlier choice, even for an
        ' ARRL-area contact whose Sect is set.
        Select Case c.Exchange1
            Case "R1", "R2", "R3"
                RcvdExch = c.Exchange1
        End Select
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch()
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "ARRL_SECT"
    End Function

    ''' <summary>
    ''' Builds the section-multiplier filter. The function name is preset to "EXIT", so the early
    ''' Return yields "EXIT" for a /MM, /AM or section-less Contact. Other results come from the
    ''' local string, which stays empty for non-ARRL contacts. Example: Sect "EMA" gives "Sect =
    ''' 'EMA'". Single quotes are doubled for the SQL literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim MultSqlString_Renamed As String = ""
        MultSqlString = "EXIT"

        With c

            If TypeName(c) = "Contact" Then
                If IsARRL(c) = True Then
                    If Right(.CallSign, 3) = "/MM" Or Right(.CallSign, 3) = "/AM" OrElse (Len(.Sect) = 0) Then
                        Return MultSqlString
                    End If
                    MultSqlString_Renamed &= "Sect = '" & Replace(.Sect, "'", "''") & "'"
                End If
            Else
                ' For objects that are not a Contact, Exchange1 is used when Sect is empty.
                If IsARRL(c) = True Then
                    If .Sect.length > 0 Then
                        MultSqlString_Renamed &= "Sect = '" & Replace(.Sect, "'", "''") & "'"
                    ElseIf .Exchange1.length > 0 Then
                        MultSqlString_Renamed &= "Exchange1 = '" & Replace(.Exchange1, "'", "''") & "'"
                    End If
                End If
            End If
        End With
        Return MultSqlString_Renamed
    End Function

    ''' <summary>
    ''' Builds the country-multiplier filter, which only ARRL-area operators get. An ARRL-area
    ''' contact returns "EXIT" at once. For a Contact, Exit Function also returns the preset "EXIT"
    ''' for /MM or /AM calls and for non-ARRL operators. For other objects, a non-ARRL operator gets
    ''' an empty string instead.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
        If IsARRL(c) Then Return MultSqlString2
        Dim MultSqlString_Renamed As String = ""

        With c

            If TypeName(c) = "Contact" Then
                If Right(.CallSign, 3) = "/MM" Or Right(.CallSign, 3) = "/AM" Then Exit Function
                If IsMeARRL() = False Then Exit Function
                MultSqlString_Renamed &= " CountryPrefix = '" & Replace(.CountryPrefix, "'", "''") & "'"
            Else
                If IsMeARRL() = True Then
                    MultSqlString_Renamed &= " CountryPrefix = '" & Replace(.CountryPrefix, "'", "''") & "'"
                End If
            End If
        End With
        Return MultSqlString_Renamed
    End Function

    ''' <summary>
    ''' Returns an error message, or an empty string when the contact is acceptable. When a section
    ''' passes lookup, the canonical value is written into c.Sect as a side effect.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim rstr_Renamed As String = ""
        Dim s As String
        If IsMeARRL() Then
            If IsARRL(c) Then
                If Right(c.CallSign, 3) = "/MM" Or Right(c.CallSign, 3) = "/AM" Then
                    s = c.Exchange1
                    Select Case s
                        Case "R1", "R2", "R3"
                        Case Else
                            rstr_Renamed = "Only R1, R2 or R3 are allowed"
                    End Select
                Else
                    ' An ARRL-area operator types the section into Exchange1. The lookup result is
                    ' copied to Sect so the section-multiplier query sees the normalised value.
                    s = api.ValidateViaLookup("SECTION", c.Exchange1)
                    If Len(s) = 0 Then
                        rstr_Renamed = "Missing/Invalid Section!!"
                    Else
                        c.Sect = s
                    End If
                End If
            Else
                ' For an ARRL-area operator, a /MM or /AM DX contact must carry a region code, and
                ' any other DX contact must have an empty exchange.
                If Right(c.CallSign, 3) = "/MM" Or Right(c.CallSign, 3) = "/AM" Then
                    Select Case c.Exchange1
                        Case "R1", "R2", "R3"
                        Case Else
                            rstr_Renamed = "Only R1, R2 or R3 are allowed"
                    End Select
                Else
                    If Len(c.Exchange1) Then
                        rstr_Renamed = "Please clear exchange field"
                    End If
                End If
            End If
        Else
            If IsARRL(c) Then
                ' For a non-ARRL operator the section is checked in Sect rather than Exchange1,
                ' since Exchange1Changed writes the lookup result for ARRL-area contacts straight
                ' into Sect.
                s = api.ValidateViaLookup("SECTION", c.Sect)
                If Len(s) = 0 Then
                    rstr_Renamed = "Missing/Invalid Section!!"
                Else
                    c.Sect = s
                End If
            Else
                ' A non-ARRL operator may log only ARRL-area stations, the same ones ComputePoints
                ' scores above 0.
                rstr_Renamed = "Only K, VE stations can be logged!"
            End If
        End If
        Return rstr_Renamed
    End Function

    ''' <summary>
    ''' Runs the same checks as QsoErrorString, with one extra case for a DX contact whose exchange
    ''' is empty.
    ''' </summary>
    Friend Overrides Function CheckForIsFilled(ByRef c As Object, Optional ByRef f As Object = Nothing) As String
        Dim rstr_Renamed As String = ""
        Dim s As String

        If IsMeARRL() Then
            If IsARRL(c) Then
                If Right(c.CallSign, 3) = "/MM" Or Right(c.CallSign, 3) = "/AM" Then
                    s = c.Exchange1
                    Select Case s
                        Case "R1", "R2", "R3"
                        Case Else
                            rstr_Renamed = "Only R1, R2 or R3 are allowed"
                    End Select
                Else
                    s = api.ValidateViaLookup("SECTION", c.Exchange1)
                    If Len(s) = 0 Then
                        rstr_Renamed = "Missing/Invalid Section!!"
                    Else
                        c.Sect = s
                    End If
                End If
            Else
                If Right(c.CallSign, 3) = "/MM" Or Right(c.CallSign, 3) = "/AM" Then
                    If c.Exchange1 = "R1" Or c.Exchange1 = "R2" Or
                       c.Exchange1 = "R3" Then

                    Else
                        rstr_Renamed = "Only R1, R2 or R3 are allowed"
                    End If
                Else

                    If Len(c.Exchange1) Then
                        rstr_Renamed = "Please clear exchange field"
                    Else
                        ' With no form, a blank exchange passes. With a form, it passes while
                        ' focus is in Exchange1Text; from any other control the marker "DX" is
                        ' returned instead of an error message.
                        If f Is Nothing Then
                        Else
                            If f.ActiveControl.Name = "Exchange1Text" Then
                                rstr_Renamed = ""
                            Else
                                rstr_Renamed = "DX"

                            End If
                        End If
                    End If
                End If
            End If
        Else
            If IsARRL(c) Then
                s = api.ValidateViaLookup("SECTION", c.Sect)
                If Len(s) = 0 Then
                    rstr_Renamed = "Missing/Invalid Section!!"
                Else
                    c.Sect = s
                End If
            Else
                rstr_Renamed = "Only K, VE stations can be logged!"
            End If
        End If

        Return rstr_Renamed
    End Function

    ''' <summary>
    ''' Log columns for this contest, including both multiplier flags and the country prefix that
    ''' the country multiplier uses.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim al As LogItems = CType(CObj_Renamed, LogItems)
        al.Add(LogItem.LogItemNameType.Timestamp, 1500s)
        al.Add(LogItem.LogItemNameType.CallSign, 1200)
        al.Add(LogItem.LogItemNameType.Frequency, 900)
        al.Add(LogItem.LogItemNameType.SentReport, 500s)
        al.Add(LogItem.LogItemNameType.ReceiveReport, 500s)
        al.Add(LogItem.LogItemNameType.Exchange1, 600)
        al.Add(LogItem.LogItemNameType.IsMultiplier1, 400s)
        al.Add(LogItem.LogItemNameType.IsMultiplier2, 400s)
        al.Add(LogItem.LogItemNameType.CountryPrefix, 500s)
        al.Add(LogItem.LogItemNameType.Points, 500s)
    End Sub

    ''' <summary>
    ''' Caption over the three entry boxes that EntryWindowInfo adds, in the same order.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return ("Snt        Rcv        Exch")
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim items As LogItems = CType(CObj_Renamed, LogItems)
        items.Add(LogItem.LogItemNameType.SNTText, 600s)
        items.Add(LogItem.LogItemNameType.RCVText, 600s)
        items.Add(LogItem.LogItemNameType.Exchange1Text, 700s)
    End Sub

    ''' <summary>
    ''' For ARRL-area contacts the typed text goes through the section lookup before it is stored in
    ''' Sect; other contacts keep the raw text in Exchange1.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsARRL(c) Then
            c.Sect = DBSupport.ValidateInLookup("Section", ExchTextBox.Text, "", False)
        Else
            c.Exchange1 = ExchTextBox.Text
        End If
    End Sub

    ''' <summary>
    ''' Pre-fills an empty exchange box when space is pressed and never overwrites typed text. It
    ''' tries the call-history section, then the ARRL160 table by WPX prefix, then by country
    ''' prefix. The first non-empty value wins and leaves the box set for overwrite.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim s As String
        If Len(ExchTextBox.Text) Then Exit Sub
        If c.IsUSVE AndAlso IsCallHistoryLookup Then
            s = Station.ActiveContact.CallHist.Sect

            ' A call-history section of "ON" is not copied into the box.
            If s <> "ON" Then
                ExchTextBox.Text = s
            End If

            If Len(ExchTextBox.Text) Then
                SetForOverwrite(ExchTextBox, "")
                Exit Sub
            End If

        End If

        If IsARRL(c) Then
            ' The WPX prefix is tried before the country prefix, so a more specific prefix entry
            ' wins.
            s = DBSupport.ValidateInLookup("ARRL160", c.WPXPrefix(), "", False)
            If s.Length > 0 Then
                ExchTextBox.Text = s
                SetForOverwrite(ExchTextBox, "")
                Exit Sub
            End If

            s = DBSupport.ValidateInLookup("ARRL160", c.CountryPrefix(), "", False)
            If s.Length > 0 Then
                ExchTextBox.Text = s
                SetForOverwrite(ExchTextBox, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors SetRcvdExch, showing Sect for ARRL-area contacts and Exchange1 for the rest.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        If IsARRL(c) Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.Exchange1
        End If
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' Builds the version from the assembly's major, minor and revision numbers; the build number
    ''' is left out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." &
        My.Application.Info.Version.Minor & "." &
        My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    ''' <summary>
    ''' A US or VE operator sends their ARRL section; anyone else sends their own country prefix.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If api.IsUSVE() Then
            Return api.ARRLSection()
        Else
            Return Station.MyCountry.CountryPrefix
        End If
    End Function

    ''' <summary>
    ''' A contact is workable only when its band value is below 3.5 and at least one end is in the
    ''' ARRL area, so DX-to-DX contacts are rejected.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return (c.Band < 3.5 AndAlso (IsMeARRL() OrElse IsARRL(c)))
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' With Friday as the first day, Weekday gives 1 for Friday and 2 for Saturday, so subtracting
    ''' one less than that steps back to Friday. Formatting to a date string drops the time, and 22
    ''' hours are then added. Example: a Saturday 15:30 input gives Friday 22:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        'This works only if called with a date which falls on Friday/Saturday

        Return CDate(Format(dte, "yyyy-MM-dd")).
            AddDays(-Weekday(dte, FirstDayOfWeek.Friday) + 1).
            AddHours(22)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Example: a Friday 22:00 start plus 42 hours gives Sunday 16:00.
        Return StartOfContest(dte).AddHours(42)
    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Each section or country counts once for the whole contest.
        Return MultPer.OncePerContest
    End Function
#Region "CustomRoutines"
    ''' <summary>
    ''' This list matches IsMeARRL, so a KH0 contact counts as ARRL-area everywhere this is called.
    ''' </summary>
    Friend Function IsARRL(ByRef c As Object) As Boolean
        With c
            ' Prefixes must match exactly; anything outside these lists, including an empty
            ' prefix, is non-ARRL.
            Select Case .CountryPrefix
                Case "K", "VE", "KL", "KC6", "KG4"
                    Return True
                Case "KH0", "KH1", "KH2", "KH3", "KH4", "KH5", "KH6", "KH8", "KH9"
                    Return True
                Case "KP2", "KP4"
                    Return True

                Case Else
                    Return False

            End Select
        End With
    End Function

    ''' <summary>
    ''' KH0 operators count as ARRL-area here, as IsARRL also lists KH0.
    ''' </summary>
    Friend Function IsMeARRL() As Boolean
        ' Uses the operator's own country prefix from the API, checked against the same lists as
        ' IsARRL.
        Select Case api.MyCountryPrefix
            Case "K", "VE", "KL", "KC6", "KG4"
                Return True
            Case "KH0", "KH1", "KH2", "KH3", "KH4", "KH5", "KH6", "KH8", "KH9"
                Return True
            Case "KP2", "KP4"
                Return True
            Case Else
                Return False
        End Select

    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' There is no third multiplier, so the query is always skipped and Mult3Count stays at
        ' whatever the host supplies.
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function


    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Total points times the sum of all multiplier counts. Example: 400 points, 60 sections
        ' and 12 countries give 400 × 72 = 28800.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' Labels follow the multiplier order: sections first, then countries.
        Return "Sect,Cty"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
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
        ' Multipliers are counted against the single band index that BandIndexFor returns for
        ' 1825.
        Return BandIndexFor(1825)
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

#End Region

End Class
End Namespace
