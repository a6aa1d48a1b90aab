' Implements the RCC Cup rules as an IContest plug-in: scoring, exchange checks, multiplier SQL
' filters, entry and log layout, and Cabrillo output. Initialize must run first, because it stores
' the ContestPlugInAPI in api, which the points, sent-exchange, default-exchange and Cabrillo
' methods read. The received exchange is kept in Sect as either a zone number or an RCC membership
' string. QsoErrorString normalizes Sect, MultSqlString builds the zone multiplier filter from
' numeric values, and MultSqlString2 builds the RCC filter from non-numeric ones. ConvertZone
' supplies a zone when none was entered.
Imports AlleRel.Net

Namespace AlleRel.Net
Friend Class CRCC
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "RCC"
        End Get
    End Property

    ''' <summary>
    ''' Stores the host API in api and registers the contest with the host; this must happen before
    ''' any method that reads api is called.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("RCCCUP", "RCC Cup", "RCC-CUP", _
                          "Both", 3, "Sect", _
                          "RCC", "N/A", 2, _
                          1, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False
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
        ZoneType = "IARU"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' A non-numeric Sect scores 10 if it begins with "R", otherwise 0, and the continent cases are
    ''' then not tried. A numeric Sect scores 5 for another continent and 3 for the same one, as
    ''' judged by api.IsSameContinent. For example, "RCC12" gives 10 and "08" from another continent
    ''' gives 5.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0
        With c
            Select Case True
                Case Not IsNumeric(.Sect)
                    If Left(.Sect, 1) = "R" Then
                        ComputePoints = 10
                    End If
                Case Not api.IsSameContinent(c)
                    ComputePoints = 5
                Case api.IsSameContinent(c)
                    ComputePoints = 3
                Case Else
                    ComputePoints = 1
            End Select
        End With
    End Function

    ''' <summary>
    ''' Val reads only leading digits, so "15" sets IARUZone to 15 while "RCC12" sets it to 0; Sect
    ''' keeps the raw text either way.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect
    End Function

    ''' <summary>
    ''' A numeric sent exchange is padded to two digits, so "7" becomes "07"; an RCC string is sent
    ''' as entered.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsNumeric(api.ContestSentExch) Then
            SentExch = Format(CInt(api.ContestSentExch), "00")
        Else
            SentExch = api.ContestSentExch
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "ITUZ"
    End Function

    ''' <summary>
    ''' Zone multiplier filter. A non-empty, non-numeric Sect (an RCC number) leaves "EXIT", so only
    ''' an empty or numeric Sect can produce a clause.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        If Not (Len(c.Sect) > 0 And Not IsNumeric(c.Sect)) Then
            ' For a Contact, an all-letter call longer than two characters becomes the key in
            ' place of the zone. Otherwise a numeric Sect of "5" yields "Sect = '05'", and an
            ' empty Sect stays "EXIT".
            If TypeName(c) = "Contact" Then
                If AllAlpha(c.CallSign) AndAlso Len(c.CallSign) > 2 Then
                    MultSqlString = "Sect = '" & c.CallSign & "'"
                Else
                    If Len(c.Sect) > 0 Then
                        MultSqlString = "Sect = '" & Format(CInt(c.Sect), "00") & "'"
                    End If
                End If
            Else
                ' Any other object with an empty Sect gets it filled from ConvertZone before the
                ' clause is built, which writes the derived zone back into c.
                If Len(c.Sect) = 0 Then
                    c.Sect = Format(ConvertZone(c), "00")
                End If
                MultSqlString = "Sect = '" & Format(CInt(c.Sect), "00") & "'"
            End If
        End If
    End Function

    ''' <summary>
    ''' RCC multiplier filter. Only a non-empty, non-numeric Sect gives a clause, with single quotes
    ''' doubled for SQL, so "RCC12" gives "Sect = 'RCC12'". Numeric zones yield "EXIT", so they
    ''' count only toward the zone multiplier.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim tempString As String
        tempString = "EXIT"
        If TypeName(c) = "Contact" Then
            If IsNumeric(c.Sect) Or c.Sect = "" Then
                MultSqlString2 = "EXIT"
                Exit Function
            Else
                tempString = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
            End If
        Else
            If c.Sect <> "" And Not IsNumeric(c.Sect) Then
                tempString = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
            End If
        End If
        MultSqlString2 = tempString
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        Dim ThisObject As Object
        ' The short form "R" plus a digit is expanded in place, so "R12" is stored as "RCC12"
        ' before the checks below.
        If Len(c.Sect) > 1 And Left(c.Sect, 1) = "R" And IsNumeric(Mid(c.Sect, 2, 1)) Then
            c.Sect = Replace(c.Sect, "R", "RCC")
        End If
        ThisObject = c
        With ThisObject
            If Len(.Sect) = 0 Then
                QsoErrorString = "Section"
                Exit Function
            Else
                ' A single-digit zone is zero-padded, so "7" becomes "07", matching the two-digit
                ' form the multiplier filters use.
                If Len(.Sect) = 1 And Val(.Sect) < 10 Then
                    .Sect = "0" & .Sect
                End If
                If IsNumeric(.Sect) And Val(.Sect) = 0 Then
                    QsoErrorString = "Invalid Zone"
                End If
                ' A non-numeric entry must be "RCC" followed by numeric text starting at position
                ' 4. "RCC12" passes, while "RXX" returns "Invalid RCC #".
                If Not IsNumeric(.Sect) And Len(.Sect) > 0 Then
                    If Left(.Sect, 3) <> "RCC" Or Not IsNumeric(Mid(.Sect, 4, 5)) Then
                        QsoErrorString = "Invalid RCC #"
                    End If
                End If
            End If
        End With
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    ''' <summary>
    ''' Adds the log grid columns in display order with their widths; note that IsMultiplier2 comes
    ''' before IsMultiplier1.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.Section, 1200)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 400)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt    Rcv    ITU-Zone/RCC#"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        'sets boxes size in CONTACTFORM and order of appearance
        Dim [CObj] As LogItems = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.SNTText, 450)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 450)
        [CObj].Add(LogItem.LogItemNameType.SectionText, 1000)
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, _
                                      ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' If the section box is empty when space is pressed, it is prefilled with the two-digit
        ' zone from ConvertZone, so 8 becomes "08".
        If Len(SectionTextBox.Text) = 0 Then
            SectionTextBox.Text = Format(ConvertZone(c), "00")
        End If
    End Sub

    ''' <summary>
    ''' Starts from the country's IARU zone. For "K"-prefix countries without a specific zone, it
    ''' uses the last character of the WPX prefix instead: 1, 2, 3, 4, 8 or 9 give 8; 0 or 5 give 7;
    ''' anything else gives 6. For example, prefix "K6" gives 6 and "W1" gives 8. An empty prefix
    ''' keeps the country zone.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        ConvertZone = 0
        With c
            ConvertZone = .Country.IARUZone
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                'see if there is a WPX prefix
                Dim tmpstr As String
                tmpstr = WpxPrefixFromCall(.CallSign)
                If Len(tmpstr) > 0 Then
                    Select Case Mid(tmpstr, Len(tmpstr))
                        Case "1"
                            ConvertZone = 8
                        Case "9"
                            ConvertZone = 8
                        Case "2"
                            ConvertZone = 8
                        Case "3"
                            ConvertZone = 8
                        Case "4"
                            ConvertZone = 8
                        Case "8"
                            ConvertZone = 8
                        Case "0"
                            ConvertZone = 7
                        Case "5"
                            ConvertZone = 7
                        Case Else
                            ConvertZone = 6
                    End Select
                End If
            End If
        End With
    End Function

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As Windows.Forms.TextBox)
        ExchTextBox.Text = c.Sect
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub


    ''' <summary>
    ''' Built from the Major, Minor and Revision parts of the application version; the Build part is
    ''' left out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & _
            My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = api.IARUZone()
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
    ''' Strips the time, subtracts Weekday counted from Saturday (Saturday is 1, Friday is 7) and
    ''' adds 2. This lands on the Sunday of that Saturday-to-Friday week, and the extra 0.125 day
    ''' adds 03:00. A Saturday gives the next day at 03:00, and a Friday gives the Sunday five days
    ''' earlier.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 2 + 0.125)
    End Function
    ''' <summary>
    ''' Uses the same Sunday as StartOfContest plus 0.375 day, so the end is 09:00 and the window
    ''' lasts six hours.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        EndOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 2 + 0.375)
    End Function
    ''' <summary>
    ''' Each multiplier counts once per band, across the bands given by MultiplierBands.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30 '30 minutes
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""

    End Function

    ''' <summary>
    ''' Total points times the sum of all multiplier counts; for example, 100 points with 20 zones
    ''' and 5 RCC numbers gives 2500.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The SQL form of the ComputeScore formula, summed over the two multiplier flag columns
        ' and the points column.
        ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "ITU,RCC"
    End Function

    ''' <summary>
    ''' Builds one QSO line from own call, sent report and the last space-separated token of the
    ''' sent exchange. A numeric token is padded to two digits in a 5-wide field; an RCC token is
    ''' uppercased in a 7-wide field. Then come a space, the other call, the received report, and
    ''' Sect cut or padded to 8 characters in a 9-wide field.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = api.StrPad(api.MyCall, 13) & api.StrPad(c.SNT, 3)
        If IsNumeric(LastToken(api.ContestSentExch, " ")) Then
            CabrilloString = CabrilloString & api.StrPad(Format(CInt(LastToken(api.ContestSentExch, " ")), "00"), 5)
        Else
            CabrilloString = CabrilloString & api.StrPad(Trim(UCase(LastToken(api.ContestSentExch, " "))), 7)
        End If
        CabrilloString = CabrilloString & " "
        CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
        CabrilloString = CabrilloString & api.StrPad(Left(c.Sect & Space(8), 8), 9)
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

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
