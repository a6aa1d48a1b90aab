' Scoring and exchange rules for the CIS DX contest in four mode variants, plugged into the logger
' through the IContest overrides. Initialize must run first, because it stores the API reference
' that SentExch, Exchange1Changed, GenericPrintString and IsMixedSerialNumberContest read later.
' The received exchange is a number that Exchange1Changed passes through a "CISDX" lookup and
' copies into both Sect and Exchange1. Sect is the single multiplier, counted once per band.
' Points come from comparing the operator's and the contact's country prefixes against one fixed
' prefix list.
Namespace AlleRel.Net
Friend Class CCISDX
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "CISDX"
        End Get

    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' The reference is stored before the four registrations because they are made through it.
        api = interface_Renamed
        api.AddChgContest("CISDXCW", "CIS DX CW", "CISDX-CW", "CW", 2, "CountryPrefix", "Sect", "N/A", 1,
                          1, "3.0")
        api.AddChgContest("CISDXSSB", "CIS DX SSB", "CISDX-SSB", "SSB", 2, "CountryPrefix", "Sect", "N/A", 1,
                          1, "3.0")
        api.AddChgContest("CISDXRTTY", "CIS DX RTTY", "CISDX-RTTY", "RTTY", 2, "Sect", "N/A", "N/A", 1,
                          1, "3.0")
        ' The QPSK63 variant is registered under the "RTTY" mode string and uses the same field
        ' layout as the RTTY variant.
        api.AddChgContest("CISDXQPSK", "CIS QPSK63 DX", "CIS-QPSK63-DX", "RTTY", 2, "Sect", "N/A", "N/A", 1,
                          1, "3.0")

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
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    ''' <summary>
    ''' Own station in the list gives 1 point for every contact; otherwise a listed contact gives 3
    ''' and any other gives 1. Example: own prefix "DL", contact "UA9" gives 3.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If IsMeCISDX() Then
            Return 1
        Else
            If IsCISDX(c) Then
                Return 3
            Else
                Return 1
            End If
        End If
    End Function


    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Dim RetStr As String
        ' Numeric exchanges are zero-padded to four digits, so "25" becomes "0025"; anything else
        ' is returned unchanged.
        If IsNumeric(c.Exchange1) Then
            RetStr = Format(CInt(c.Exchange1), "0000")
        Else
            RetStr = c.Exchange1
        End If

        Return RetStr
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECT"
    End Function

    ''' <summary>
    ''' Builds a condition matching the contact's Sect, with single quotes doubled for the SQL
    ''' literal, so O'X becomes Sect = 'O''X'. It returns an empty string when the object is not a
    ''' Contact or Sect is blank.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim RetStr As String

        RetStr = ""

        If TypeName(c) = "Contact" Then
            If c.Sect <> "" Then
                RetStr = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If

        Return RetStr
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    ''' <summary>
    ''' The checks run in order and only the first failure is reported; an empty string means the
    ''' exchange passed.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim RetStr As String
        '*************** Error checking here  *******************************
        RetStr = ""

        '*************** DxDaNumberMissing *******************************
        If Len(c.Exchange1) = 0 Then
            RetStr = "Missing DXDA Number!"
            Return RetStr
        End If
        '**************** DxDaInvalid ***********************************
        If Not IsNumeric(c.Exchange1) Then
            RetStr = "Invalid DXDA Number!"
            Return RetStr
        End If

        '*********** Not Valid Section ********************************
        If Val(c.Exchange1) > 3777 Then
            RetStr = "Invalid DXDA Number!"
            Return RetStr
        End If

        Return RetStr
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = " "
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim LogItems As LogItems
        ' Object is converted to LogItems at run time; any other type throws here.
        LogItems = CObj_Renamed
        With LogItems
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.Section, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            .Add(LogItem.LogItemNameType.CountryPrefix, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            .Add(LogItem.LogItemNameType.Points, 500)

        End With
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt       Rcv    Exchange"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        ' This sets the labels and controls lengths for the QSO Entry window
        Dim LogItems As LogItems
        LogItems = CObj_Renamed
        With LogItems
            .Add(LogItem.LogItemNameType.SNTText, 550)
            .Add(LogItem.LogItemNameType.RCVText, 550)
            .Add(LogItem.LogItemNameType.Exchange1Text, 700)
        End With

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        With c
            ' The lookup result replaces the typed value in both fields, so Sect and Exchange1
            ' stay equal, and NR is reset to 0.
            Dim SectStr As String = api.ValidateViaLookup("CISDX", .Exchange1)
            .Sect = SectStr
            .Exchange1 = SectStr
            .NR = 0          'NR
        End With
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object,
                                      ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object,
                                      ByRef GridSquareTextBox As Object)

        ' The box is filled from the stored Exchange1 column for this callsign only when it is
        ' empty, so a typed value is never overwritten.
        If Len(ExchTextBox.Text) = 0 Then
            'Exchange1 is blank
            ExchTextBox.Text = DBSupport.GetColumn(c.CallSign, "Exchange1")
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        With c
            ' Shows Sect rather than Exchange1; Exchange1Changed keeps the two equal.
            ExchTextBox.Text = .Sect
        End With
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        ' Returns a string that appears after a spot.
        Return ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "DXDA_Nr"
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function
    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Uses the date part of dte minus its weekday counted from Saturday (Saturday 1 to Friday
        ' 7), plus 1.5 days. The result is noon on the Saturday on or before dte. Example: a
        ' Tuesday has weekday 4, so date - 4 + 1.5 lands on the previous Saturday at 12:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + (Date.FromOADate(1.5)).ToOADate)
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window is exactly one day, Saturday noon to Sunday noon.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer,
                                           ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer,
                                           ByRef Mult3Count As Integer) As Decimal
        ' Total points multiplied by the sum of all three multiplier counts, so 100 points with
        ' 20, 0 and 0 multipliers scores 2000.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function
    Friend Overrides Function ScoreSqlString() As String
        ' The score is computed in SQL from the stored IsMultiplier1 and Points columns, using
        ' only the first multiplier.
        ScoreSqlString = "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXD"
    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Builds one fixed-width line laid out to match GenericPrintStringHeader.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
        GenericPrintString = GenericPrintString & Format(c.Timestamp, "yyyyMMdd")
        GenericPrintString = GenericPrintString & " " & Format(c.Timestamp, "HHmm")
        ' Frequency is right-aligned in nine characters with one decimal place.
        GenericPrintString = GenericPrintString & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        GenericPrintString = GenericPrintString & " " & Left(c.Mode & Space(4), 4)
        GenericPrintString = GenericPrintString & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        ' Only the first three characters of each report are printed, right-aligned in four
        ' columns.
        GenericPrintString = GenericPrintString & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        GenericPrintString = GenericPrintString & "  " & Trim(api.ContestSentExch) & Space(4 - Len(Trim(api.ContestSentExch)))
        GenericPrintString = GenericPrintString & "  " & c.CallSign & Space(15 - Len(c.CallSign))
        GenericPrintString = GenericPrintString & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        If IsNumeric(c.Exchange1) Then
            ' Numeric exchanges are padded to three digits and right-aligned in six characters, so
            ' "25" prints as "   025".
            GenericPrintString = GenericPrintString & Right(Space(6) & Format(CInt(c.Exchange1), "000"), 6)
        Else
            GenericPrintString = GenericPrintString & Right(Space(6) & c.Exchange1, 6)
        End If

        ' The section is printed only on contacts flagged as a first multiplier; other lines get
        ' blanks in that column.
        If CBool(c.IsMultiplier1) Then
            ' Padding is based on the first six characters, but the full Sect is appended, so a
            ' longer section widens the line.
            GenericPrintString = GenericPrintString & " " & c.Sect & Space(6 - Len(Left(c.Sect, 6)))
        Else
            GenericPrintString = GenericPrintString & " " & Space(6)
        End If
        GenericPrintString = GenericPrintString & " " & c.Points
        Return GenericPrintString
    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False

    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time  Freq    Mode MyCall       RST  Snt   Call            RST  Rcvd   Mult  Pts"
    End Function
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function
    ''' <summary>
    ''' Tests the contact's prefix with exact string comparison; IsMeCISDX tests the operator's own
    ''' country against the same list.
    ''' </summary>
    Friend Function IsCISDX(ByRef c As Object) As Boolean
        IsCISDX = False
        Select Case c.CountryPrefix
            Case "4J"
                IsCISDX = True
            Case "EK", "ER", "EU", "EY", "EX", "EZ"
                IsCISDX = True
            Case "UA", "UA2", "UA9", "UK", "UN", "UR"
                IsCISDX = True
        End Select
    End Function
    Friend Function IsMeCISDX() As Boolean
        IsMeCISDX = False
        Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
            Case "4J"
                IsMeCISDX = True
            Case "EK", "ER", "EU", "EY", "EX", "EZ"
                IsMeCISDX = True
            Case "UA", "UA2", "UA9", "UK", "UN", "UR"
                IsMeCISDX = True
        End Select
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object,
                                     ByRef NameTextBox As Object)

    End Sub
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        ' Only the RTTY variant reports true; the QPSK variant returns false even though it shares
        ' the RTTY mode.
        If api.ContestName = "CISDXRTTY" Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
