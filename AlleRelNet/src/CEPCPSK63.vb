' Defines the scoring, logging and export rules for a PSK63 contest by overriding the IContest
' hooks. Initialize registers the contest with the host and keeps the API object, which
' CabrilloString uses later, so it has to run first. Several hooks repeat one test on the current
' instance's sent exchange: text starting with "001" or "#" turns on serial numbers, which adds a
' SentNR column, header text and entry box, and switches what is sent. The received exchange sets
' points, Exchange1Changed copies non-numeric exchange text into MiscText, and MultSqlString keys
' multipliers on that field.
Option Explicit On
Imports AlleRel


Namespace AlleRel.Net
Friend Class CEPCPSK63
	Inherits IContest
	Public Sub New()
		
	End Sub
	
  Friend Overrides ReadOnly Property MultWindowType() As String
    Get
      Return "Section"
    End Get
  End Property

  Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
    ' Kept in api so that CabrilloString can call ContestSentExch, StrPad and MyCall later.
    api = interface_Renamed
		api.AddChgContest("EPCPSK63QP", "EPC PSK63 QSO Party (February)", "EPC-PSK63", "PSK", 2, "MiscText", "N/A", "N/A", 1, 1, "3.0")
		' Writes a shared flag in AlleRelCommon, so this affects other code that reads it, not
		' just this class.
		AlleRelCommon.UsesDigitalTimeRoutine = False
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
		Return CStr(aStr)
	End Function
	
	Friend Overrides Function IsCQZoneMultContest() As Boolean
		Return False
	End Function
	
	Friend Overrides Function Nummults() As Short
		Return 1
	End Function

	Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
		' The comparison is case-sensitive, so only "EPC" or "epc" earns 5 points: "EPC123" gives
		' 5, while "Epc1", "NJ" or an empty exchange give 1.
		Dim a As String = Left$(CStr(c.Exchange1), 3)
		If a = "EPC" OrElse a = "epc" Then
			Return 5
		Else
			Return 1
		End If
	End Function
	
	Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
	End Sub
	
	Friend Overrides Function RcvdExch(ByRef c As Object) As String
		RcvdExch = CStr(c.Exchange1)
	End Function
	
	Friend Overrides Function SentExch(ByRef c As Object) As String
    ' Serial mode pads the number to four digits, so SentNR 7 becomes "0007". Otherwise the fixed
    ' sent text is returned unchanged.
    If Left$(Station.CurrentContestInstance.SentExchange, 3) = "001" OrElse
        Left$(Station.CurrentContestInstance.SentExchange, 1) = "#" Then
      Return Format$(c.SentNR, "0000")
    Else
      Return Station.CurrentContestInstance.SentExchange
    End If
	End Function
	
	Friend Overrides Function SectionADIFName() As String
    Return "COMMENT"
	End Function
	
  Friend Overrides Function MultSqlString(ByRef c As Object) As String
    Dim whereClause As String
    ' With no MiscText there is no filter, and it returns the same "EXIT" value that
    ' MultSqlString2 and MultSqlString3 always return.
    If c.MiscText = "" Then
      whereClause = "EXIT"
    Else
      ' Single quotes are doubled so the value stays one SQL literal, for example O'K becomes
      ' 'O''K'.
      whereClause = "MiscText = '" & Replace(CStr(c.MiscText), "'", "''") & "'"
    End If
    Return whereClause
  End Function

  Friend Overrides Function QsoErrorString(ByRef c As Object) As String
    QsoErrorString = ""
		If Len(c.Exchange1) < 1 Then
			QsoErrorString = "Missing/Invalid Exchange"
		End If
    ' This check runs after the exchange check and overwrites its message, so a QSO with both
    ' faults reports only the mode error.
    If c.Mode <> "PSK63" Then
      QsoErrorString = "Wrong Mode PSK63 Only"
    End If
  End Function

	Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
    CreateKeysSQLString = ""
	End Function
	Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
		Dim c As LogItems = CType(CObj_Renamed, LogItems)

		' Columns are added in display order with their widths. SentNR is included only under the
		' same serial-mode test used by SentExch and FrameText, so the log columns match the
		' header.
		c.Add(LogItem.LogItemNameType.Timestamp, 1500)
		c.Add(LogItem.LogItemNameType.CallSign, 1200)
		c.Add(LogItem.LogItemNameType.Frequency, 900)
		c.Add(LogItem.LogItemNameType.Mode, 500)
		c.Add(LogItem.LogItemNameType.SentReport, 500)
		c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
    If Left$(Station.CurrentContestInstance.SentExchange, 3) = "001" OrElse
        Left$(Station.CurrentContestInstance.SentExchange, 1) = "#" Then
      c.Add(LogItem.LogItemNameType.SentNR, 600)
    End If
    c.Add(LogItem.LogItemNameType.Exchange1, 1000)
    c.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
		c.Add(LogItem.LogItemNameType.Points, 500)
	End Sub
	
  Friend Overrides Function FrameText(ByRef c As Object) As String
    If Left$(Station.CurrentContestInstance.SentExchange, 3) = "001" OrElse
            Left$(Station.CurrentContestInstance.SentExchange, 1) = "#" Then
      FrameText = "Snt    Rcv  SentNr Exchange"
    Else
      FrameText = "Snt    Rcv     Exchange"
    End If
  End Function


	
	Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
		Dim c As LogItems = CType(CObj_Renamed, LogItems)
		c.Add(LogItem.LogItemNameType.SNTText, 450)
		c.Add(LogItem.LogItemNameType.RCVText, 450)
    If Left$(Station.CurrentContestInstance.SentExchange, 3) = "001" OrElse
        Left$(Station.CurrentContestInstance.SentExchange, 1) = "#" Then
      c.Add(LogItem.LogItemNameType.SntNrText, 600)
    End If
    c.Add(LogItem.LogItemNameType.Exchange1Text, 1000)
	End Sub
	
	Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
		' A numeric exchange such as "123" leaves MiscText unchanged, so the multiplier filter
		' keeps whatever value was there before, or "EXIT" if it was empty.
		If Not IsNumeric(ExchTextBox.Text) Then
			c.MiscText = ExchTextBox.Text
		End If
		
	End Sub
	
	Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
		' This fills the box only when it is empty, so typed text is never replaced. The stored
		' Exchange1 for the call is copied only if it contains "EPC" anywhere, ignoring case,
		' which is looser than the test in ComputePoints.
		If Len(ExchTextBox.Text) = 0 Then
			Dim a As String = DBSupport.GetColumn(CStr(c.Callsign), "Exchange1")
			If InStr(1, a, "EPC", CompareMethod.Text) > 0 Then
				ExchTextBox.Text = DBSupport.GetColumn(CStr(c.Callsign), "Exchange1")
			Else
				ExchTextBox.Text = ""
			End If
		End If
	End Sub
	
	Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
	End Sub
	
  Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
  End Sub

	Friend Overrides Function Version() As String
    Return My.Application.Info.Version.Major & "." &
      My.Application.Info.Version.Minor & "." &
      My.Application.Info.Version.Revision
	End Function
	
	Friend Overrides Function SpotInfo(ByRef c As Object) As String
		SpotInfo = ""
	End Function
	
	Friend Overrides Function CabrilloFormat() As Short
		Return 99S
	End Function
	
	Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
		DefaultContestExchange = ""
	End Function
	
	Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
		Return True
	End Function
	
	Friend Overrides Function SpecialInstructions() As String
		SpecialInstructions = ""
	End Function
	
	Friend Overrides Function DupeSqlString(ByRef c As Object) As String
		DupeSqlString = ""
	End Function
	
	Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
		' Formatting to a date string drops the time. Weekday with Saturday as day 1 then steps
		' back to the Saturday on or before dte: for a Monday, Weekday is 3, so the result is the
		' date minus 2.
		StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, Microsoft.VisualBasic.FirstDayOfWeek.Saturday) + 1)
	End Function
	
	Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
		' The end is exactly one day after the Saturday midnight start, which is Sunday 00:00.
		EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 1)
	End Function
	
	Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
		' Each multiplier counts once on every band.
		Return MultPer.Onceperband
	End Function
	
	Friend Overrides Function MinimumOffTime() As Short
		Return 30S
	End Function
	
	Friend Overrides Function UsesWAECountries() As Boolean
		Return False
	End Function
	
	Friend Overrides Function MultSqlString2(ByRef c As Object) As String
		Return "EXIT"
	End Function
	
	Friend Overrides Function MultSqlString3(ByRef c As Object) As String
		Return "EXIT"
	End Function
	
	Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
		Return ""
	End Function
	
  Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
    ' The second and third multiplier counts are ignored, so 40 points and 12 multipliers give
    ' 480.
    Return CDec(PointTotal * Mult1Count)
  End Function

  Friend Overrides Function ScoreSqlString() As String
    ' This is the SQL form of ComputeScore: the count of multiplier QSOs times the sum of points.
    Return "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
  End Function
  Friend Overrides Function ScoreSummaryMultNames() As String
    Return "EPC"
  End Function

  Friend Overrides Function CabrilloString(ByRef c As Object) As String
    Dim number As String
    Dim exch As String
    Dim paddedExch As String

    exch = api.ContestSentExch()
    ' "#" is handled the same way as a serial exchange that starts at "001".
    If exch = "#" Then exch = "001"
    If (exch.Length) >= 3 AndAlso (exch.Length) < 8 Then
      ' Anything after the first three characters is read as a number and padded to five digits,
      ' so "EPC42" becomes "EPC00042". Exchanges of 8 or more characters pass through unchanged.
      number = Format$(Val(Right$(exch, exch.Length - 3)), "00000")
      paddedExch = Left$(exch, 3) & Trim$(number)
    Else
      paddedExch = exch
    End If
    CabrilloString = api.StrPad(api.MyCall(), 13)
    CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)

    ' In serial mode the number is at least three digits wide, padded to 7, plus a space. That
    ' takes the same 8 columns as the padded exchange, so the fields after it stay aligned.
    If Left$(exch, 3) = "001" Then
      CabrilloString = CabrilloString & api.StrPad(Format$(c.SentNR, "000"), 7) & " "
    Else
      CabrilloString = CabrilloString & api.StrPad(paddedExch, 8)
    End If
    CabrilloString = CabrilloString & api.StrPad(c.Callsign, 13)
    CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
    ' The received exchange is appended unpadded, followed by a trailing space.
    CabrilloString = CabrilloString & c.Exchange1 & " "
  End Function
	
	Friend Overrides Function GenericPrintString(ByRef c As Object) As String
		GenericPrintString = ""
	End Function
	
	Friend Overrides Function IsQsoNumbersByBand() As Boolean
		Return False
	End Function
	
	Friend Overrides Function GenericPrintStringHeader() As String
		GenericPrintStringHeader = ""
	End Function
	
	Friend Overrides Function MultiplierBands() As Short
		Return kAllHFContestBands
	End Function
	
	Friend Overrides Sub CallsignChanged(ByRef c As Object)
	End Sub
	
	Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
    DigitalModeSqlString = ""
  End Function

  Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
  End Sub

  Friend Overrides Function IsMixedSerialNumberContest() As Boolean
    Return True
  End Function

End Class
End Namespace
