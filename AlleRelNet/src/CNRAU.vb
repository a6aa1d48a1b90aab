' Registers four contests (NRAUCW, NRAUSSB, NRAU10M, NRAUVHF) and supplies their exchange,
' scoring, multiplier, validation, display and export rules to the host through the api object.
' Almost every member branches on IsNRAU10M_OR_VHF, which reads api.ContestName. CW and SSB use a
' section plus three-digit serial, 2 points per contact, and points multiplied by multipliers. 10M
' and VHF use a grid square, distance points and 500 per multiplier. Initialize must run first
' because it stores the api that the other members read. For NRAU10M, EntryWindowInfo sets the
' hourly dupe reset and the per-session flag that MultSqlString checks.
Namespace AlleRel.Net
Friend Class CNRAU
	Inherits IContest

	'put routines here
	Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
		' The other members read api, so this assignment must happen before any of them is called.
		api = interface_Renamed
		' The first argument of each registration is the key that api.ContestName is compared with
		' everywhere in this class.
		api.AddChgContest("NRAUCW", "Nordic Radio Amateur Union-Baltic - CW", "NRAU-CW", "CW", 2, "Sect", "N/A", "N/A", 2, 2, "3.0")
		api.AddChgContest("NRAUSSB", "Nordic Radio Amateur Union-Baltic - SSB", "NRAU-SSB", "SSB", 2, "Sect", "N/A", "N/A", 2, 2, "3.0")
		api.AddChgContest("NRAU10M", "Nordic Radio Amateur Union-Baltic - 10 meters", "NRAU-10M", "BOTH", 3, "Sect", "CountryPrefix", "N/A", 2, 2, "3.0")
		api.AddChgContest("NRAUVHF", "Nordic Radio Amateur Union-Baltic - VHF", "NRAU-VHF", "BOTH", 3, "Sect", "CountryPrefix", "N/A", 2, 2, "3.0")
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

	Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
		Return aStr
	End Function

	Friend Overrides Function IsCQZoneMultContest() As Boolean
		Return False
	End Function

	Friend Overrides Function Nummults() As Short
		' Both branches return 1, so every contest variant counts a single multiplier.
		If IsNRAU10M_OR_VHF Then
			Return 1
		Else
			Return 1
		End If
	End Function

	Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
		' The default of 2 is the final score for CW and SSB, and for 10M/VHF contacts whose grid
		' is neither 4 nor 6 characters long.
		ComputePoints = 2
		If IsNRAU10M_OR_VHF Then
			If Len(c.GridSquare) = 6 Or Len(c.GridSquare) = 4 Then
				' This is an exact string match, so a 4-character grid never equals a 6-character
				' own grid and is scored by distance instead.
				If c.GridSquare = api.MyGridSquare() Then
					ComputePoints = 1
				Else
					' Any other grid scores its distance in km. CInt rounds it to the nearest km,
					' so 123.6 km becomes 124 points.
					ComputePoints = CInt(c.KMDistance(api.MyGridSquare))
					' On VHF the distance is multiplied by a band factor. For example, 124 km on a
					' band in the 2300 to 2450 case gives 248. A band outside the listed cases
					' keeps the plain distance.
					If api.ContestName = "NRAUVHF" Then
						Select Case AlleRelCommon.BandFor(CDbl(c.Freq))
							Case 2300 To 2450
								ComputePoints = ComputePoints * 2
							Case 3300 To 3500
								ComputePoints = ComputePoints * 3
							Case 5650 To 5925
								ComputePoints = ComputePoints * 4
							Case 10000 To 10500
								ComputePoints = ComputePoints * 5
							Case 24000 To 24250
								ComputePoints = ComputePoints * 6
							Case 47000 To 47200
								ComputePoints = ComputePoints * 7
						End Select
					End If
				End If
			End If
		End If
	End Function

	Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
		' The whole received text is stored as the section. The serial is not split out here.
		c.Sect = aStr
	End Sub

	Friend Overrides Function RcvdExch(ByRef c As Object) As String
		' For example, section "AB" with NR 7 gives "AB007".
		Return c.Sect & Format(c.NR, "000")
	End Function

	Friend Overrides Function SentExch(ByRef c As Object) As String
		' Only the last token (the section) of the trimmed sent exchange is kept, followed by the
		' serial zero-padded to three digits.
		Return LastToken(Trim(AlleRelCommon.Station.CurrentContestInstance.SentExchange), " ") & Format(c.SentNR, "000")
	End Function

	Friend Overrides Function SectionADIFName() As String
		If IsNRAU10M_OR_VHF() Then
			Return "GRID"
		Else
			Return "SECTION"
		End If
	End Function

	Friend Overrides Function MultSqlString(ByRef c As Object) As String
		'Multiplier string is section

		MultSqlString = "EXIT"
		' For CW/SSB with an empty section, the "EXIT" default is returned unchanged.
		If IsNRAU10M_OR_VHF() = False Then
			If c.Sect <> "" Then
				' Single quotes are doubled so the value can sit inside an SQL string literal.
				MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
			End If
		Else
			' Only the first four grid characters are matched. A 6-character grid therefore counts
			' as its 4-character square, so "JO65AB" yields "GridSquare like 'JO65%'".
			MultSqlString = "GridSquare like '" & Replace(Left(CStr(c.GridSquare), 4), "'", "''") & "%'"
			If api.ContestName() = "NRAU10M" Then
				' When a dupe reset time is set and multipliers are per session, the query is
				' limited to the contact's clock hour. A 14:37 contact matches 14:00:00 to
				' 14:59:59, so the same square can count again each hour. #1/1/1900# is the unset
				' value that EntryWindowInfo also tests.
				If ResetDupesTime <> #1/1/1900# And UserDefContest.CIsMultPerSession = True Then
					MultSqlString = MultSqlString & " and TS >= '" & uTS_Hour(c.Timestamp) & "'"
					MultSqlString = MultSqlString & " and TS <= '" & uTS_Hour_Plus(c.Timestamp) & "'"
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Second and third multipliers are disabled for every variant.
	''' </summary>
	Friend Overrides Function MultSqlString2(ByRef c As Object) As String
		'Don't use the second mult
		MultSqlString2 = "EXIT"
	End Function

	Friend Overrides Function MultSqlString3(ByRef c As Object) As String
		MultSqlString3 = "EXIT"
	End Function


	Friend Overrides Function QsoErrorString(ByRef c As Object) As String
		'Look for the error condition and return the appropriate string.
		Dim result As Object
		Dim CPX As String

		QsoErrorString = ""
		' A zero serial is reported only for CW/SSB, and it ends the check before the country
		' test.
		If IsNRAU10M_OR_VHF() = False And c.NR = 0 Then
			QsoErrorString = "Missing/Invalid Serial Number"
			Exit Function
		End If

		If IsNRAU10M_OR_VHF() = False Then
			result = c.Country.CountryPrefix
			' The thirteen accepted prefixes must stay identical to the list in IsWorkable.
			If (result = "ES" OrElse result = "JW" OrElse result = "JX" OrElse result = "LA" OrElse result = "LY" OrElse result = "OH" OrElse result = "OH0" OrElse result = "OX" OrElse result = "OY" OrElse result = "OZ" OrElse result = "SM" OrElse result = "TF" OrElse result = "YL") Then
				' An empty lookup result means the section was not found under the NRAU lookup.
				CPX = api.ValidateViaLookup("NRAU", c.Sect)
				If Len(CPX) = 0 Then
					QsoErrorString = "Missing/Invalid Section!!"
				End If
			Else
				QsoErrorString = "Only NRAU-Baltic stations workable!!"
			End If
		Else
			' On 10 m and VHF, any frequency below 28000.0 is rejected before the grid is
			' checked.
			If c.Freq < 28000.0 Then
				QsoErrorString = "QSO on wrong band!"
				Exit Function
			End If
			' Whatever text GridErrorString returns becomes this contact's error string.
			CPX = api.GridErrorString(c.GridSquare, 6)
			QsoErrorString = CPX
		End If
	End Function

	Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
		Return ""
	End Function

	Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
		Dim LogItems As LogItems = CObj_Renamed
		' Columns appear in the order they are added. Serials and section are added only for
		' CW/SSB and the grid only for 10M/VHF, matching FrameText and EntryWindowInfo.
		LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
		LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
		LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
		LogItems.Add(LogItem.LogItemNameType.Mode, 500)
		LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
		If IsNRAU10M_OR_VHF() = False Then LogItems.Add(LogItem.LogItemNameType.SentNR, 600)
		LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
		If IsNRAU10M_OR_VHF() = False Then
			LogItems.Add(LogItem.LogItemNameType.NR, 600)
			LogItems.Add(LogItem.LogItemNameType.Section, 600)
		End If
		LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
		If IsNRAU10M_OR_VHF() Then
			LogItems.Add(LogItem.LogItemNameType.GridSquare, 700)
		End If
		LogItems.Add(LogItem.LogItemNameType.Points, 500)
	End Sub

	Friend Overrides Function FrameText(ByRef c As Object) As String
		If IsNRAU10M_OR_VHF() Then
			Return " Snt       Rcv    Grid"
		Else
			Return " Snt       SntNR    Rcv    RcvdNR  Section"
		End If
	End Function

	Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
		'Set up the section/state/zones for the entry screen
		Dim LogItems As LogItems = CObj_Renamed
		LogItems.Add(LogItem.LogItemNameType.SNTText, 600)
		If IsNRAU10M_OR_VHF() = False Then LogItems.Add(LogItem.LogItemNameType.SntNrText, 600)
		LogItems.Add(LogItem.LogItemNameType.RCVText, 600)
		If IsNRAU10M_OR_VHF() = False Then
			LogItems.Add(LogItem.LogItemNameType.RcvNrText, 600)
			LogItems.Add(LogItem.LogItemNameType.SectionText, 600)
		Else
			LogItems.Add(LogItem.LogItemNameType.GridSquareText, 1100)
		End If

		' For NRAU10M, the "0000/60" reset and per-session multipliers are set only while
		' ResetDupesTime still holds the unset date, so a value already set is kept. MultSqlString
		' needs both settings for its hourly window.
		If api.ContestName() = "NRAU10M" Then
			If AlleRelCommon.ResetDupesTime = #1/1/1900# Then
				EntryWindow.ResetDupes("0000/60")
				UserDefContest.CIsMultPerSession = True
			End If
		End If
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
		' Builds major.minor.revision and leaves out the build number.
		Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
	End Function

	Friend Overrides Function SpotInfo(ByRef c As Object) As String
		Return ""
	End Function

	Friend Overrides Function CabrilloFormat() As Short
		Return 99
	End Function

	Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
		If IsNRAU10M_OR_VHF() = False Then
			' Of "001 XX", SentExch, CabrilloString and GenericPrintString keep only the last
			' token, "XX", as the section. 10M/VHF default to the station's own grid.
			Return "001 XX"
		Else
			Return api.MyGridSquare
		End If
	End Function

	Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
		IsWorkable = False
		If IsNRAU10M_OR_VHF() = False Then
			Dim result As Object

			result = c.Country.CountryPrefix
			If (result = "ES" OrElse result = "JW" OrElse result = "JX" OrElse result = "LA" OrElse result = "LY" OrElse result = "OH" OrElse result = "OH0" OrElse result = "OX" OrElse result = "OY" OrElse result = "OZ" OrElse result = "SM" OrElse result = "TF" OrElse result = "YL") Then
				Return True
			Else
				Return False
			End If
		Else
			' The 28000.0 threshold matches QsoErrorString. Below it, the False set at the start
			' is returned.
			If c.Freq >= 28000.0 Then Return True
		End If
	End Function

	Friend Overrides Function SpecialInstructions() As String
		'INSTRUCTIONS:  Overwrite this function with the user defined contest
		'general instructions.  These will display in the help-about box.
		Return ""
	End Function
	Friend Overrides Function DupeSqlString(ByRef c As Object) As String
		'this default string is used for partial check only contests (such as WPX and CQ-M )
		'used to see if this callsign has been worked before.
		'c is obviously the contact before it is added to the database
		Return ""
	End Function

	Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
		Select Case api.ContestName
			Case "NRAUCW"
				' Formatting to yyyy-MM-dd drops the time. Subtracting Weekday counted from
				' Saturday and adding 1 gives the Saturday on or before dte; a Monday (Weekday 3)
				' steps back 2 days. CW then adds 8/24 of a day (08:00) and SSB 5.5/24 (05:30);
				' the other variants start at midnight.
				Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 8 / 24)
			Case "NRAUSSB"
				Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 5.5 / 24)
			Case Else
				Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
		End Select
	End Function

	Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
		' OLE Automation dates count in days, so +2 is 48 hours. A Saturday 08:00 start ends
		' Monday 08:00.
		Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
	End Function

	Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
		' NRAU10M counts a multiplier once per band and mode; the others count once per band.
		If api.ContestName() = "NRAU10M" Then
			Return MultPer.OncePerBandAndMode
		Else
			Return MultPer.Onceperband
		End If
	End Function

	Friend Overrides Function MinimumOffTime() As Short
		Return 30
	End Function

	Friend Overrides Function UsesWAECountries() As Boolean
		Return True
	End Function

	Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
		Return ""
	End Function
	Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
		If IsNRAU10M_OR_VHF() = False Then
			' CW/SSB example: 100 points with 20 multipliers gives 2000. 10M/VHF example: 5000
			' distance points plus 12 squares gives 5000 + 6000 = 11000.
			Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
		Else
			Return PointTotal + (Mult1Count * 500)
		End If
	End Function

	Friend Overrides Function ScoreSummaryMultNames() As String
		Return "SEC"
	End Function

	Friend Overrides Function CabrilloString(ByRef c As Object) As String
		' Each field is padded to a fixed width with StrPad. For CW/SSB the sent section is the
		' last token of the sent exchange. For 10M/VHF the whole sent exchange, the grid, fills 7
		' characters.
		CabrilloString = api.StrPad(api.MyCall, 13)
		CabrilloString &= api.StrPad(c.SNT, 3)
		If Not IsNRAU10M_OR_VHF() Then
			CabrilloString &= api.StrPad(Format(c.SentNR, "000"), 4)
			CabrilloString &= api.StrPad(LastToken(api.ContestSentExch, " "), 4)
		Else
			CabrilloString &= api.StrPad(api.ContestSentExch, 7)
		End If
		CabrilloString &= api.StrPad(c.Callsign, 13)
		CabrilloString &= api.StrPad(c.RCV, 3)
		If Not IsNRAU10M_OR_VHF() Then
			CabrilloString &= api.StrPad(Format(c.NR, "000"), 4)
		End If

		If Not IsNRAU10M_OR_VHF() Then
			CabrilloString &= api.StrPad(c.Sect, 6)
		Else
			CabrilloString &= api.StrPad(c.GridSquare, 7)
		End If
		' For multi-op, the transmitter number is appended as Run1Run2 minus 1 for multi-two and
		' the networked computer number for multi-multi. Both are appended if both flags are true.
		Select Case api.OperatorCategory
			Case "MULTI-OP"
				If api.IsMultiTwo Then
					CabrilloString &= c.Run1Run2 - 1
				End If
				If api.IsMultiMulti Then
					CabrilloString &= c.ContactNetworkedCompNr
				End If
		End Select
	End Function

	Friend Overrides Function GenericPrintString(ByRef c As Object) As String
		GenericPrintString = ""

		GenericPrintString &= Format(c.Timestamp, "yyyyMMdd")
		GenericPrintString &= " " & Format(c.Timestamp, "HHmm")
		' Frequency is right-aligned in 9 characters with one decimal. 14025.0 has length 7, so
		' two spaces are prepended.
		GenericPrintString &= Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
		GenericPrintString &= " " & Left(c.Mode & Space(4), 4)
		GenericPrintString &= " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
		GenericPrintString &= Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)

		If Not IsNRAU10M_OR_VHF() Then
			' Serials below 1000 get two spaces and three digits; larger ones get one space and
			' four digits. Both forms are the same width up to 9999.
			If c.SentNR < 1000 Then
				GenericPrintString &= "  " & Format(c.SentNR, "000")
			Else
				GenericPrintString &= " " & Format(c.SentNR, "0000")
			End If
			GenericPrintString &= " " & LastToken(api.ContestSentExch, " ")
		Else
			GenericPrintString &= "  " & api.ContestSentExch
		End If

		GenericPrintString &= "  " & c.Callsign & Space(15 - Len(c.Callsign))
		GenericPrintString &= Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)

		If Not IsNRAU10M_OR_VHF() Then
			If c.NR < 1000 Then
				GenericPrintString &= "  " & Format(c.NR, "000")
			Else
				GenericPrintString &= " " & Format(c.NR, "0000")
			End If
		End If

		If Not IsNRAU10M_OR_VHF() Then
			' Right of three spaces plus the value right-aligns the section in 4 characters (the
			' grid in 7) and keeps only the last characters if the value is longer.
			GenericPrintString &= Right(Space(3) & c.Sect, 4)
		Else
			GenericPrintString &= Right(Space(3) & c.GridSquare, 7)
		End If

		' The multiplier column shows the section, or the grid's first four characters, only on
		' contacts flagged as new multipliers. Otherwise it is filled with blanks of the same
		' width.
		If c.IsMultiplier1 Then
			If Not IsNRAU10M_OR_VHF() Then
				GenericPrintString &= "  " & c.Sect & Space(4 - Len(Left(c.Sect, 4)))
			Else
				GenericPrintString &= "  " & Left(c.GridSquare, 4) & Space(5 - Len(Left(c.GridSquare, 4)))
			End If
		Else
			GenericPrintString &= "  " & Space(4)
		End If
		If c.IsMultiplier2 Then
			GenericPrintString &= "  " & c.CountryPrefix & Space(4 - Len(Left(c.CountryPrefix, 4)))
		Else
			GenericPrintString &= "  " & Space(4)
		End If
		GenericPrintString &= " " & c.Points
		' Any contact scored 0 points is labeled DUPE.
		If c.Points = 0 Then GenericPrintString &= " DUPE"
	End Function

	Friend Overrides Function IsQsoNumbersByBand() As Boolean
		Return False
	End Function

	Friend Overrides Function GenericPrintStringHeader() As String
		If IsNRAU10M_OR_VHF() = False Then
			Return "Date     Time   Freq   Mode MyCall       RST  SntExch  Call           RST  Exch   Mult Pts"
		Else
			Return "Date     Time   Freq   Mode MyCall       RST       Call            RST  Exch   Mult1/2    Pts"
		End If
	End Function

	Friend Overrides Function MultiplierBands() As Short
		Return kAllHFContestBands
	End Function

	Friend Overrides Sub CallsignChanged(ByRef c As Object)
	End Sub

	Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
	End Sub

	'------------------
	'private routines
	'------------------
	Private Function IsNRAU10M_OR_VHF() As Boolean
		' Every variant-specific branch in the class depends on this comparison of the registered
		' contest key.
		If api.ContestName() = "NRAU10M" Or api.ContestName() = "NRAUVHF" Then
			IsNRAU10M_OR_VHF = True
		Else
			IsNRAU10M_OR_VHF = False
		End If
	End Function

	Friend Overrides ReadOnly Property MultWindowType() As String
		Get
			' CW/SSB use the "NRAU" multiplier window; 10M/VHF use none.
			If IsNRAU10M_OR_VHF() Then
				Return ""
			Else
				Return "NRAU"
			End If
		End Get
	End Property
	''' <summary>
	''' These bounds are compared as text against TS in MultSqlString. That works because the
	''' fixed-width yyyy-MM-dd HH layout sorts in time order.
	''' </summary>
	Friend Function uTS_Hour(ByRef aDate As Date) As String
		Return Format(aDate, "yyyy-MM-dd HH") & ":00:00"
	End Function
	Friend Function uTS_Hour_Plus(ByRef aDate As Date) As String
		Return Format(aDate, "yyyy-MM-dd HH") & ":59:59"
	End Function
End Class
End Namespace
