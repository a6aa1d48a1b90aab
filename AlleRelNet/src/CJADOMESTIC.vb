' Runs a Japan-only domestic contest as a plug-in: Initialize registers it through the host API
' and stores that API in the api field, which later members read. Each received exchange is
' checked in QsoErrorString, which strips its last character, validates the rest against the "JA"
' lookup and stores it in c.Sect. MultSqlString turns that section into the only multiplier,
' counted once per band. Every contact scores one point, and the score is points times the
' multiplier count. The contest runs from the Friday midnight found by StartOfContest to two days
' later.
Namespace AlleRel.Net
Class CJADOMESTIC : Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "JA"
        End Get
    End Property

	''' <summary>
	''' Members that read api, such as SentExch, QsoErrorString, CabrilloString and
	''' GenericPrintString, depend on this assignment having happened first.
	''' </summary>
	Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
		api = interface_Renamed
		api.AddChgContest("JADOMESTIC", "Japan (only) domestic contest", "JA-DOMESTIC", "Both", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
		AlleRelCommon.UsesDigitalTimeRoutine = False 'Required for DigiKeyer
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

	''' <summary>
	''' Hands the sent exchange back unchanged, with no formatting or validation.
	''' </summary>
	Friend Overrides Function SetSentExch(ByRef aStr As Object) As string
		Return aStr
	End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

	''' <summary>
	''' Every contact is worth one point whatever its band or station, so with ComputeScore 50
	''' contacts and 20 sections give 50 * 20 = 1000.
	''' </summary>
	Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
		Return 1
	End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    ''' <summary>
    ''' Returns the stored section, which lacks the trailing letter of the typed exchange because
    ''' QsoErrorString and SpacePressed remove it before storing.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
		Return api.ContestSentExch
	End Function

	Friend Overrides Function SectionADIFName() As String
		Return "SECTION"
	End Function

    ''' <summary>
    ''' Returns "EXIT" when no section is set; otherwise it returns a filter on the Sect column, so
    ''' a section value X becomes Sect = 'X'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As string
        Dim s As String = ""
        MultSqlString = "EXIT"
        If Len(c.Sect) = 0 Then Exit Function
        If Len(c.Sect) <> 0 Then
            s = s & "Sect = '" & c.Sect & "'"
            MultSqlString = s
            Exit Function
        End If
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As string
		Return "EXIT"
	End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As string
		Return "EXIT"
	End Function

    ''' <summary>
    ''' The checks run in order and the first failure is returned: empty exchange, own station not
    ''' JA, worked station not JA, bad trailing letter, unknown section. An empty result accepts the
    ''' contact, and c.Sect is written only on that path.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As string
		Dim Exchange1 As String
		Dim sentLetter As String
		Dim rcvdLetter As String

        QsoErrorString = ""

        If Len(c.Exchange1) = 0 Then
            QsoErrorString = "Missing Section"
        ElseIf Not IsMeJA() Then
            QsoErrorString = "Contest for JA stations only"
        ElseIf Not IsJA(c) Then
            QsoErrorString = "Not a JA station"
        Else

            ' The received letter is checked only when our own sent exchange ends in P, M, H or L;
            ' otherwise any last character passes, though it is still stripped below.
            sentLetter = Right(api.ContestSentExch, 1)
            If sentLetter = "P" OrElse sentLetter = "M" OrElse sentLetter = "H" OrElse sentLetter = "L" Then
                rcvdLetter = Right(c.Exchange1, 1)
                If rcvdLetter <> "P" AndAlso rcvdLetter <> "M" AndAlso rcvdLetter <> "H" AndAlso rcvdLetter <> "L" Then
                    QsoErrorString = "Letter must be H, M, L or P"
                    Exit Function
                End If
            End If

            ' The last character is removed whatever it is, so "12H" is looked up as "12".
            ' Exchange1 cannot be empty here because the first branch handles length zero.
            Exchange1 = Left$(c.Exchange1, Len(c.Exchange1) - 1)

            ' An empty lookup result means the remaining text is not a known entry in the "JA"
            ' table.
            If Len(api.ValidateViaLookup("JA", Exchange1)) = 0 Then
                QsoErrorString = "Missing/Invalid Section"
            Else
                c.Sect = Exchange1
            End If

        End If
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As string
		CreateKeysSQLString = ""
	End Function

	Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

		Dim LogItems As LogItems = CObj_Renamed

		LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
		LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
		LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
		LogItems.Add(LogItem.LogItemNameType.Mode, 500)
		LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
		LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
		LogItems.Add(LogItem.LogItemNameType.Exchange1, 600)
		LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
		LogItems.Add(LogItem.LogItemNameType.Points, 500)

	End Sub

	Friend Overrides Function FrameText(ByRef c As Object) As String
		' The header labels the three entry fields that EntryWindowInfo adds.
		FrameText = "Snt    Rcv      Exchange"
	End Function

	Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

		Dim LogItems As LogItems = CObj_Renamed

		LogItems.Add(LogItem.LogItemNameType.SNTText, 500)
		LogItems.Add(LogItem.LogItemNameType.RCVText, 500)
		LogItems.Add(LogItem.LogItemNameType.Exchange1Text, 900)

	End Sub

	Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
	End Sub

    ''' <summary>
    ''' With an empty exchange box, this prefills the box from the stored Exchange1 column for this
    ''' callsign. If that is still empty and call-history lookup is on, it falls back to the history
    ''' section. Otherwise it derives the section from c.Exchange1, not from the box text, by
    ''' dropping the last character as QsoErrorString does.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If (Len(ExchTextBox.Text) = 0) Then
            ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")

            If Len(ExchTextBox.Text) = 0 AndAlso AlleRelCommon.IsCallHistoryLookup Then
                ExchTextBox.Text = AlleRelCommon.Station.ActiveContact().CallHist.Sect
            End If
        Else
            c.Sect = Left(c.Exchange1, Len(c.Exchange1) - 1)
        End If

    End Sub

	Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
	End Sub

	Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
	End Sub

	Friend Overrides Function Version() As String
		Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
	End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As string
		Return ""
	End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "Section"
    End Function

    ''' <summary>
    ''' Only countries with prefix JA, JD/M or JD/O are marked workable.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
		IsWorkable = False
		If IsJA(c) Then IsWorkable = True
	End Function

    Friend Overrides Function SpecialInstructions() As string
		Return ""
	End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As string
		Return ""
	End Function

	Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime

		' Truncates the date to midnight, then steps back by the weekday counted from Saturday
		' (Saturday 1, Sunday 2, Friday 7) Mod 7. A Saturday or a Sunday lands on the Friday just
		' before, and a Friday stays on the same day, so the result is always a Friday at 00:00
		' on or before the given day.
		StartOfContest = DateTime.FromOADate((CDate(Format(dte, "yyyy-MM-dd")).ToOADate) - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7))

	End Function

	''' <summary>
	''' Ends exactly two days after the start, so a Friday 00:00 start ends at Sunday 00:00.
	''' </summary>
	Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime

		EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)

	End Function

	Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
		IsMultPer = MultPer.Onceperband
	End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False

    End Function

	Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
		SetSentTimeForContact = ""
	End Function

	Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
		' Only the first multiplier count enters the score; the other counts are ignored, which
		' matches Nummults returning 1.
		ComputeScore = PointTotal * Mult1Count
	End Function

    Friend Overrides Function ScoreSummaryMultNames() As string
		Return ""
	End Function

	''' <summary>
	''' Builds fixed-width fields: own call padded to 13, SNT to 3, the trimmed upper-cased sent
	''' exchange to 8, the worked call to 13, RCV to 3 and Exchange1 to 8.
	''' </summary>
	Friend Overrides Function CabrilloString(ByRef c As Object) As String

		Dim s As String = api.StrPad(api.MyCall, 13)
		s = s & api.StrPad(c.SNT, 3)
		s = s & api.StrPad(Trim(UCase(api.ContestSentExch)), 8)
		s = s & api.StrPad(c.Callsign, 13)
		s = s & api.StrPad(c.RCV, 3)
		s = s & api.StrPad(c.Exchange1, 8)
		Select Case api.OperatorCategory
			Case "MULTI-OP"
				' Multi-two appends Run1Run2 minus one, so 1 becomes 0, and multi-multi appends
				' the networked computer number. Both are appended if both flags are set, and
				' other categories end after the exchange.
				If (api.IsMultiTwo) Then s = s & (c.Run1Run2 - 1)
				If (api.IsMultiMulti) Then s = s & c.ContactNetworkedCompNr
		End Select


		CabrilloString = s


	End Function

    ''' <summary>
    ''' The columns line up with GenericPrintStringHeader.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As string
		Dim s As String = ""

		s = s & Format$(c.Timestamp, "yyyyMMdd")
		s = s & " " & Format$(c.Timestamp, "HHmm")
		' Frequency is right-aligned in nine characters with one decimal, so 7025.5 gives three
		' spaces then "7025.5".
		s = s & Space(9 - Len(Format$(c.Freq, "0.0"))) & Format$(c.Freq, "0.0")
		s = s & " " & Left((c.Mode & Space(4)), 4)
		s = s & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
		s = s & Space(4 - Len(Left((c.SNT), 3))) & Left((c.SNT), 3)

        If Len(api.ContestSentExch) = 0 Then
            s = s & Space(8)
        Else
            ' A non-blank sent exchange is written as two spaces, the trimmed text, then padding
            ' to six characters; a blank one takes eight spaces, the same width as a two-character
            ' gap plus six.
            s = s & "  " & Trim(api.ContestSentExch) & Space(6 - Len(Trim(api.ContestSentExch)))
        End If


        s = s & "  " & c.Callsign & Space(15 - Len(c.Callsign))
		s = s & Space(4 - Len(Left((c.RCV), 3))) & Left((c.RCV), 3)
		s = s & "   " & c.Exchange1 & Space(6 - Len(Left((c.Exchange1), 6)))
        ' The section column is filled only for contacts flagged as the first multiplier and is
        ' left blank otherwise.
        If c.IsMultiplier1 Then
            s = s & "   " & c.Sect & Space(6 - Len(Left((c.Sect), 6)))
        Else
            s = s & "   " & Space(6)
        End If

		s = s & " " & c.Points
		Return s
	End Function

	Friend Overrides Function IsQsoNumbersByBand() As Boolean
		Return True
	End Function

	Friend Overrides Function GenericPrintStringHeader() As String
		Return "Date     Time   Freq   Mode MyCall       Snt Exch   Call            Rcvd Exch     Mult   Pts"
	End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    ''' <summary>
    ''' Returns True only for country prefix JA, JD/M or JD/O; any other prefix gives False.
    ''' </summary>
    Private Function IsJA(ByRef c As Object) As Boolean
        Dim tmp1 As Object

        IsJA = True

        tmp1 = c.Country.CountryPrefix
        If (tmp1 <> "JA" And tmp1 <> "JD/M" And tmp1 <> "JD/O") Then
            IsJA = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Accepts only JA and JD/M for our own station, so an own prefix of JD/O fails the
    ''' QsoErrorString check even though IsJA accepts JD/O for worked stations.
    ''' </summary>
    Private Function IsMeJA() As Boolean
        Dim tmp1 As String

        IsMeJA = True

        tmp1 = AlleRelCommon.Station.MyCountry.CountryPrefix

        If (tmp1 <> "JA" AndAlso tmp1 <> "JD/M") Then
            IsMeJA = False
        End If
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
End Class
End Namespace
