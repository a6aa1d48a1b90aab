' Contest plug-in that the host drives through IContest overrides: it registers the contest, fills
' and checks the zone exchange, scores contacts, builds multiplier SQL filters and writes Cabrillo
' lines. Initialize must run first, because it sets Api, which the scoring, exchange,
' default-exchange and Cabrillo members read. The received exchange is kept as raw text in Sect,
' with its numeric value in IARUZone. Sect is then read by validation, the multiplier filters and
' the Cabrillo output. The score is the point total times the sum of the multiplier counts, in
' both ComputeScore and ScoreSqlString.
Option Explicit On

Namespace AlleRel.Net
Friend Class CWRTC2010
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "IARU"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        Api = interface_Renamed
        ' Registers the contest with the host; the members below that use Api depend on this
        ' assignment having happened.
        Api.AddChgContest("WRTC", "World Radiosport Team Championship - WRTC", "IARU-HF", "Both", 3, "Cty", "HQ", "N/A", 2, 1, "3.0")
        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "IARU"

    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = aStr
    End Function

    Friend Overrides Function IsCqZoneMultContest() As Boolean
        IsCqZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' The mode test picks the same value in both branches, so a contact is worth 2 points on
        ' the operator's own continent and 5 otherwise.
        If Api.IsSameContinent(c) = True Then
            If Left(c.Mode, 2) = "CW" Then
                ComputePoints = 2
            Else
                ComputePoints = 2
            End If
        Else
            If Left(c.Mode, 2) = "CW" Then
                ComputePoints = 5
            Else
                ComputePoints = 5
            End If
        End If
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Val reads leading digits only, so "08" stores zone 8 and a text exchange such as "R1"
        ' stores 0; Sect keeps the exact text for the filters and the Cabrillo line.
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' A numeric last token is written as two digits, and a text exchange in upper case.
        If IsNumeric(LastToken(Api.ContestSentExch, " ")) Then
            ' With a last token of "8", the sent exchange is written as "08".
            SentExch = Format(CInt(LastToken(Api.ContestSentExch, " ")), "00")
        Else
            SentExch = Trim(UCase(LastToken(Api.ContestSentExch, " ")))
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "ITUZ"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        ' A filter is built only when Sect is empty or numeric; when neither inner test matches,
        ' the result stays "EXIT".
        If Not (Len(c.Sect) > 0 And Not IsNumeric(c.Sect)) Then
            If AllAlpha(c.Callsign) = True OrElse c.Callsign = "R1" OrElse c.Callsign = "R2" OrElse c.CallSign = "R3" Then
                MultSqlString = "Sect = '" & c.Callsign & "'"
            ElseIf IsNumeric(c.Sect) = True Then
                ' For example, Sect "08" on a callsign that is not all letters gives a filter on
                ' the contact's country prefix with a positive zone.
                MultSqlString = "CountryPrefix = '" & c.CountryPrefix & "' and CAST(Sect As integer) > 0 "
            End If
        End If
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        With c
            ' c is changed in place: a one-character Sect such as "8" is rewritten as "08" before
            ' the zero check.
            If Len(.Sect) = 0 Then
                QsoErrorString = "Section"
            ElseIf Len(.Sect) = 1 And Val(.Sect) < 10 Then
                .Sect = "0" & .Sect
            End If
            ' Runs after the padding step, so "0" becomes "00" and then overrides any earlier
            ' message with "Invalid Zone".
            If IsNumeric(.Sect) And Val(.Sect) = 0 Then
                QsoErrorString = "Invalid Zone"
            End If
        End With
    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        ' Adds the log columns in this order, each with its width; IsMultiplier2 is added before
        ' IsMultiplier1.
        Dim lit As LogItem.LogItemNameType
        c = CObj_Renamed
        lit = LogItem.LogItemNameType.Timestamp
        c.Add(lit, 1500)
        lit = LogItem.LogItemNameType.CallSign
        c.Add(lit, 1200)
        lit = LogItem.LogItemNameType.Frequency
        c.Add(lit, 900)
        lit = LogItem.LogItemNameType.Mode
        c.Add(lit, 500)
        lit = LogItem.LogItemNameType.SentReport
        c.Add(lit, 500)
        lit = LogItem.LogItemNameType.ReceiveReport
        c.Add(lit, 500)
        lit = LogItem.LogItemNameType.Section
        c.Add(lit, 1000)
        lit = LogItem.LogItemNameType.IsMultiplier2
        c.Add(lit, 400)
        lit = LogItem.LogItemNameType.IsMultiplier1
        c.Add(lit, 400)
        lit = LogItem.LogItemNameType.Points
        c.Add(lit, 500)
    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv    ITU-Zone"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        Dim lit As LogItem.LogItemNameType
        c = CObj_Renamed
        lit = LogItem.LogItemNameType.SNTText
        c.Add(lit, 450)
        lit = LogItem.LogItemNameType.RCVText
        c.Add(lit, 450)
        lit = LogItem.LogItemNameType.SectionText
        c.Add(lit, 1500)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CqzoneTextBox As Object, ByRef GridsquareTextBox As Object)
        If Len(SectionTextBox.Text) = 0 Then
            ' Only an empty box is filled: a zone of 8 is shown as "08", and the box is then set
            ' so that typing replaces it.
            SectionTextBox.Text = Format(ConvertZone(c), "00")
            Station.FocusWindow.SetForOverwrite(SectionTextBox, "")
        End If
    End Sub
    ''' <summary>
    ''' Starts from the country's zone. For a K country without its own specific zone, it uses the
    ''' last character of the call's prefix instead; an empty prefix keeps the country zone.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        With c
            ConvertZone = .Country.IARUZone
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                Dim Prefix As String = WpxPrefixFromCall(.Callsign)
                If Prefix = "" Then Exit Function
                ' Mid with the length as start takes the last character: a prefix ending in 1–4, 8
                ' or 9 gives 8, one ending in 5 or 0 gives 7, and any other ending gives 6.
                Select Case Mid(Prefix, Len(Prefix))
                    Case "1" ' New England
                        Return 8
                    Case "2"
                        Return 8
                    Case "3"
                        Return 8
                    Case "4"
                        Return 8
                    Case "5" 'Texas
                        Return 7
                    Case "8"
                        Return 8
                    Case "9"
                        Return 8
                    Case "0"
                        Return 7
                    Case Else
                        Return 6
                End Select
            End If
        End With
    End Function
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ExchTextBox.Text = c.Sect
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

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = Api.IARUZone
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday counts Saturday as 1, and the OLE date of 31 Dec 1899 noon is 1.5. The result is
        ' the date minus (weekday − 1) days at 12:00: a Monday (weekday 3) maps to the Saturday
        ' two days earlier at noon, and a Saturday maps to itself.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + CDate(#12/31/1899 12:00:00 PM#).ToOADate)
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest ends one day after the start, on Sunday at 12:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Every multiplier counts once on each band.
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim Where As String = ""
        MultSqlString2 = "EXIT"
        If TypeName(c) = "Contact" Then
            ' Returns "EXIT" only here. Below, Return Where replaces that value, so a non-Contact
            ' object or a numeric Sect yields an empty string.
            If c.Sect = "" Then Exit Function
            If Not IsNumeric(c.sect) Then
                ' These four values are matched on Sect alone. Any other text must also match the
                ' country prefix, and single quotes in it are doubled for the SQL literal.
                If c.Sect = "R1" OrElse c.Sect = "R2" OrElse c.Sect = "R3" OrElse c.Sect = "AC" Then
                    Where = "Sect = '" & c.Sect & "'"
                Else
                    Where = "Sect = '" & Replace(c.Sect, "'", "''") & "' and CountryPrefix = '" & c.countryprefix & "'"
                End If
            End If
        End If
        Return Where
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' For example, 100 points with 10, 5 and 0 multipliers gives 100 × 15 = 1500.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' Same formula as ComputeScore, taken over the stored multiplier flags and points.
        Return "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Cty,HQ"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim txt As String
        ' The line is built by appending fields in a fixed order, each passed through Api.StrPad
        ' with its width. The sent exchange is formatted the same way as in SentExch.
        txt = Api.StrPad(Api.MyCall, 13)
        txt &= Api.StrPad(c.SNT, 3)
        If IsNumeric(LastToken(Api.ContestSentExch, " ")) Then
            txt &= Api.StrPad(Format(CInt(LastToken(Api.ContestSentExch, " ")), "00"), 5)
        Else
            txt &= Api.StrPad(Trim(UCase(LastToken(Api.ContestSentExch, " "))), 5)
        End If
        txt &= " "
        txt &= Api.StrPad(c.Callsign, 13)
        txt &= Api.StrPad(c.RCV, 3)
        ' Appending eight spaces and then cutting to eight characters fixes the field at eight
        ' characters, so "08" becomes "08" followed by six spaces.
        txt &= Api.StrPad(Left(c.Sect & Space(8), 8), 9)
        ' The stored run value is written one lower, so 1 becomes 0.
        txt &= Api.StrPad(c.Run1Run2 - 1, 2)
        CabrilloString = txt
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

    Friend Overrides Function MultiplierBands() As Int16
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
