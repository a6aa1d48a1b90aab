' Implements the IARU HF contest rules for the plug-in host: it registers the contest and sets the
' log and entry-window layout, scores each contact, builds SQL filters for its two multipliers and
' writes Cabrillo lines. The received exchange lives in Sect, where a numeric value is an ITU zone
' and anything else is an HQ or society identifier. SetRcvdExch stores it, QsoErrorString pads it
' to two digits and copies it into ZN, and ComputePoints, MultSqlString (zones) and MultSqlString2
' (HQ) read it. ConvertZone supplies a default zone from the country record; SpacePressed and
' MultSqlString use it when Sect is empty.
Option Strict Off
Option Explicit On
Namespace AlleRel.Net
Friend Class CIaru
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "IARU"
        End Get
    End Property

    Dim LastSection As String

    Public Sub New()

    End Sub
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        api.AddChgContest("IARU", "Internatl Amateur Radio Union HF Contest", "IARU-HF", "Both", 3, "ZN", "HQ", "N/A", 2, 1, "3.0")

        UsesDigitalTimeRoutine = False

    End Sub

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

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        With c
            Select Case True
                Case Not IsNumeric(.Sect)
                    ComputePoints = 1
                Case Val(.sect) > 99
                    .sect = 0
                    ComputePoints = 0
                ' The cases are tested in order, so the earlier Val > 99 case keeps CShort within
                ' range here. Example: with our zone 8 and "28" received from another continent
                ' the contact scores 5; from the same continent it scores 3; with "08" it falls to
                ' Else and scores 1.
                Case Not api.IsSameContinent(c) And api.IARUZone <> CShort(.Sect)
                    ComputePoints = 5
                Case api.IsSameContinent(c) And api.IARUZone <> CShort(.Sect)
                    ComputePoints = 3
                Case Else
                    ComputePoints = 1
            End Select
        End With
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Val gives 0 for a non-numeric HQ exchange, so only a zone number yields a non-zero
        ' IARUZone, while Sect keeps the raw text.
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsNumeric(api.ContestSentExch()) Then
            ' A numeric sent exchange is padded to two digits, for example "8" becomes "08".
            Return Format$(CInt(api.ContestSentExch()), "00")
        Else
            Return Format$(api.ContestSentExch, "00")
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "ITUZ"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        MultSqlString = "EXIT"

        ' A non-empty, non-numeric Sect is an HQ multiplier handled by MultSqlString2, so "EXIT"
        ' is returned. Past this test Sect is empty or numeric, which lets the CInt calls below
        ' succeed.
        If Not (Len(c.Sect) > 0 And Not IsNumeric(c.Sect)) Then

            Select Case TypeName(c)
                Case Is = "Contact"
                    ' if all alpha, then assume it's a callsign
                    If AllAlpha(c.CallSign) AndAlso Len(c.CallSign) > 2 Then
                        MultSqlString = "Sect = '" & c.CallSign & "'"

                        ' otherwise, if section entered, select the section as new mult
                    ElseIf Len(c.Sect) > 0 Then
                        MultSqlString = "Sect = '" & Format$(CInt(c.Sect), "00") & "'"
                    End If
                Case Else
                    ' An empty Sect is first filled with the default zone, so the filter always
                    ' has a value, for example "Sect = '08'".
                    If Len(c.Sect) = 0 Then c.Sect = Format$(ConvertZone(c), "00")
                    MultSqlString = "Sect = '" & Format$(CInt(c.Sect), "00") & "'"
            End Select
        End If

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim ErrStr As String = ""
        With c
            If Len(.Sect) = 0 Then
                ErrStr = "Invalid Exchange"
            Else
                ' check if 1 digit Zone with leading "0" - if so, add it
                If Len(.Sect) = 1 And Val(.Sect) < 10 Then
                    .Sect = "0" & .Sect
                End If

                ' Zone "00" is rejected; non-numeric HQ strings skip this check.
                If IsNumeric(.Sect) And Val(.Sect) = 0 Then ErrStr = "Invalid Zone"
                If ErrStr = "" Then
                    If IsNumeric(.Sect) Then
                        If CStr(.ZN) <> .Sect Then
                            ' For a numeric Sect, ZN is made equal to Sect, so both fields hold
                            ' the same zone text.
                            .zn = .sect ' backwards compatibility fix
                        End If
                    End If
                End If
            End If

        End With

        Return ErrStr
    End Function

    Friend Overrides Function CheckForIsFilled(ByRef c As Object, Optional ByRef f As Object = Nothing) As String
        Dim ErrStr As String = ""
        With c
            ' An empty exchange fails first, whether or not a form is passed.
            If Len(.Sect) = 0 Then
                ErrStr = "Invalid Exchange"
                Return ErrStr
            End If

            ' With a form, the result is "" only while focus is in SectionText and "Not"
            ' otherwise; without a form an exchange that is present returns "".
            If Not f Is Nothing Then

                If f.ActiveControl.Name = "SectionText" Then
                    ErrStr = ""
                Else
                    ErrStr = "Not"
                End If
            End If
        End With
        Return ErrStr
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        With CType(CObj_Renamed, LogItems)

            ' Columns are added in display order, each with its width.
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.Section, 1000)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            .Add(LogItem.LogItemNameType.Points, 500)

        End With

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt    Rcv    ITU-Zone"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.SNTText, 450)
            .Add(LogItem.LogItemNameType.RCVText, 450)
            .Add(LogItem.LogItemNameType.SectionText, 1500)
        End With
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)


    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)



        ' Only an empty section box is filled, so a zone the operator typed is never overwritten.
        If Len(SectionTextBox.Text) = 0 Then

            SectionTextBox.Text = Format$(ConvertZone(c), "00")

            ' The filled-in zone is marked for overwrite, so typing replaces it instead of
            ' appending.
            Station.FocusWindow.SetForOverwrite(SectionTextBox, "")

        End If

    End Sub
    Friend Function ConvertZone(ByRef c As Object) As Short
        With c
            ConvertZone = .Country.IARUZone

            ' Need alternate zones
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                Dim PP As String = WpxPrefixFromCall(.CallSign)
                ' An empty prefix keeps the zone from the country record.
                If PP = "" Then Exit Function
                ' Example: W1AW gives prefix "W1" and zone 8, K5ZD gives "K5" and zone 7, W6 falls
                ' to Else and gets zone 6; digits 6 and 7 also map to 6.
                Select Case Mid$(PP, Len(PP))
                    Case "1", "2", "3", "4", "8", "9"
                        ConvertZone = 8
                    Case "5", "0"
                        ConvertZone = 7
                    Case Else
                        ConvertZone = 6
                End Select
            End If
        End With

    End Function

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        ExchTextBox.Text = c.Sect
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Built from the running assembly's major, minor and revision numbers, for example
        ' "3.0.12".
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = CStr(api.IARUZone)
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True ' Not important for this contest
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Format and CDate drop the time of day. Weekday counted from Saturday runs from 1 for
        ' Saturday to 7 for Friday, so subtracting it and adding 1.5 days gives noon on the latest
        ' Saturday on or before dte. Examples: Saturday gives -1 + 1.5, which is the same Saturday
        ' at 12:00; Sunday gives -2 + 1.5, the day before at 12:00; Friday gives -7 + 1.5, the
        ' Saturday six days earlier at 12:00.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - DateAndTime.Weekday(dte, FirstDayOfWeek.Saturday) + Date.FromOADate(1.5).ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest lasts exactly one day, ending Sunday at 12:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Every multiplier counts once per band.
        Return IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = ""
        Dim AStr As String

        AStr = "EXIT"

        Select Case TypeName(c)
            Case Is = "Contact"
                ' For a Contact, an empty Sect returns "" instead of "EXIT".
                If c.Sect = "" Then Exit Function
                ' A numeric Sect leaves "EXIT", because zones belong to MultSqlString.
                If Not IsNumeric(c.Sect) Then
                    ' The codes R1, R2, R3 and AC match on Sect alone; any other HQ string must
                    ' also match the country prefix. Single quotes are doubled so the values stay
                    ' inside the SQL literal.
                    If c.Sect = "R1" OrElse c.Sect = "R2" OrElse c.Sect = "R3" OrElse c.Sect = "AC" Then
                        AStr = "Sect = '" & c.Sect & "'"

                    Else
                        AStr = "Sect = '" & Replace(c.Sect, "'", "''") & "' and CountryPrefix = '" & Replace(c.countryprefix, "'", "''") & "'"

                    End If
                End If
            Case Else
                ' Non-Contact objects return "EXIT" both for an empty Sect and for a numeric one.
                If c.Sect <> "" And Not IsNumeric(c.Sect) Then
                    If c.Sect = "R1" OrElse c.Sect = "R2" OrElse c.Sect = "R3" OrElse c.Sect = "AC" Then
                        AStr = "Sect = '" & c.Sect & "'"
                    Else
                        AStr = "Sect = '" & Replace(c.Sect, "'", "''") & "' and CountryPrefix = '" & Replace(c.countryprefix, "'", "''") & "'"
                    End If
                End If
        End Select

        MultSqlString2 = AStr

    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        MultSqlString3 = "EXIT"

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        SetSentTimeForContact = ""

    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points times the sum of all multipliers, for example 300 × (40 + 10 + 0) = 15000.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The same formula as ComputeScore, computed in SQL over the logged multiplier flags and
        ' points.
        ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "ITU,HQ"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Fixed-width fields: own call 13, sent RST 3, sent exchange 5, a space, worked call 13,
        ' received RST 3, then the received exchange.
        CabrilloString = api.StrPad(api.MyCall(), 13)
        CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
        ' Only the last space-separated token of the sent exchange is used; numeric tokens are
        ' padded to two digits, and text is trimmed and uppercased.
        If IsNumeric(LastToken(api.ContestSentExch, " ")) Then
            CabrilloString = CabrilloString & api.StrPad(Format$(CInt(LastToken(api.ContestSentExch, " ")), "00"), 5)
        Else
            CabrilloString = CabrilloString & api.StrPad(Trim(UCase$(LastToken(api.ContestSentExch, " "))), 5)
        End If
        CabrilloString = CabrilloString & " "
        CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
        ' Sect is cut or padded to 8 characters before being padded to 9.
        CabrilloString = CabrilloString & api.StrPad(Left$(c.Sect & Space(8), 8), 9)

        ' In multi-two operation a transmitter number is appended as Run1Run2 minus 1.
        If Api.IsMultiTwo Then
            CabrilloString = CabrilloString & api.StrPad(c.Run1Run2 - 1, 2)
        End If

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
        Return kAllHFContestBands
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    Friend Overrides Function ExchLookupQuery() As String

        ' The lookup type is the literal "IARU", so the query selects the keys stored under that
        ' type.
        ExchLookupQuery = String.Format("Select Key from lookup where type = '{0}'", "IARU")

    End Function

    Friend Overrides Function SCPTextBoxName() As String
        Return "SECT"
    End Function


End Class
End Namespace
