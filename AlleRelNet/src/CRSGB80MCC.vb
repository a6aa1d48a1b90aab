' Defines one contest's rules as an overridable plug-in: how the contest is registered, its
' exchange, scoring, timing, display columns and log export. Initialize must run first, because it
' stores the plug-in API that CabrilloString later uses for padding, the operator's call and the
' operator category. Exchanges are three-digit serial numbers, and each QSO scores one point with
' no multipliers. The RSGB prefix check is used by two methods: IsWorkable blocks a QSO before
' logging, and QsoErrorString reports the same rule afterwards.
Imports System.Windows.Forms

Namespace AlleRel.Net
Friend Class CRSGB80MCC
    Inherits IContest

    Public Sub New()

    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Keep the API reference, because CabrilloString relies on it to pad fields and read the
        ' operator's call and category.
        api = interface_Renamed

        api.AddChgContest("RSGB80MCC", "RSGB 80M CC", "RSGB-80M-CC", "Both", 3, "N/A", "N/A", "N/A", 1, 1, "3.0")

        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub


    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function


    Friend Overrides Function ZoneType() As [String]
        Return "CQ"
    End Function


    Friend Overrides Function SetSentExch(ByRef aStr As Object) As [String]
        ' Returns the six characters that start at the 49th character of the given text (Mid$
        ' counts from 1).
        Return Mid$(aStr, 49, 6)
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub


    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 0
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As [String]
        ' The "000" format zero-pads the sent serial, so 7 is shown as "007".
        Return Format(c.SentNR, "000")
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As [String]
        Return Format(c.NR, "000")
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Return 1
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return ""
    End Function


    ''' <summary>
    ''' Each of the three multiplier SQL hooks returns "EXIT", which matches Nummults returning
    ''' zero.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "EXIT"

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"

    End Function


    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim retval As String = ""
        ' A serial is rejected if it is zero, longer than three characters or not numeric.
        If (c.NR = 0 Or Len(c.nr) > 3 Or Not IsNumeric(c.NR)) Then
            retval = "Missing/Invalid Serial Number"
        End If

        ' This check runs after the serial check, so if both fail, its message replaces the
        ' serial-number message.
        If Not IsMeRSGB() Then
            If Not IsRSGB(c) Then
                retval = "At least one RSGB-station needed in qso"
            End If
        End If

        Return retval

    End Function


    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        ' An operator inside the RSGB prefixes can work anyone; any other operator can only work
        ' stations inside those prefixes.
        IsWorkable = True

        If Not IsMeRSGB() Then
            If Not IsRSGB(c) Then
                IsWorkable = False
            End If
        End If

    End Function


    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function


    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim c As LogItems
        c = CType(CObj_Renamed, LogItems)

        ' Columns are added in this order, each with the width given as the second argument.
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.Mode, 500)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.SentNR, 600)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.NR, 600)
        c.Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt     SentNr    Rcv     RcvNr"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CType(CObj_Renamed, LogItems)

        c.Add(LogItem.LogItemNameType.SNTText, 500)
        c.Add(LogItem.LogItemNameType.SntNrText, 700)
        c.Add(LogItem.LogItemNameType.RCVText, 500)
        c.Add(LogItem.LogItemNameType.RcvNrText, 700)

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

    ''' <summary>
    ''' Weekday with Monday as day one gives 1 to 7. Subtracting it and adding 1 moves back to that
    ''' week's Monday, and the date round-trip drops the time. For a Wednesday, Weekday is 3, so the
    ''' date moves back 2 days. The start time is 20:00 in February or March and 19:00 in any other
    ''' month.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        If Month(dte) = 2 Or Month(dte) = 3 Then
            Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Monday) + 1 + 20 / 24)
        End If
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Monday) + 1 + 19 / 24)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest lasts 1.5 hours, so a 20:00 start ends at 21:30.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1.5 / 24.0)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The multiplier counts are ignored, so the score equals the point total, matching the
        ' Sum(points) used in ScoreSqlString.
        Return PointTotal
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "Sum(points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ""
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String


        ' Builds a fixed-layout line by passing field widths to StrPad: 13 for our call, 3 for the
        ' sent report, 6 for the zero-padded sent serial, 13 for their call, 3 for the received
        ' report and 4 for the received serial.
        CabrilloString = api.StrPad(api.MyCall, 13)
        CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
        CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 6)
        CabrilloString = CabrilloString & api.StrPad(c.Callsign, 13)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
        CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)

        ' Only multi-operator logs get an extra trailing field: Run1Run2 minus one for multi-two,
        ' or the networked computer number for multi-multi.
        Select Case api.OperatorCategory
            Case "MULTI-OP"
                If (api.IsMultiTwo) Then
                    CabrilloString = CabrilloString & (c.Run1Run2 - 1)
                End If
                If (api.IsMultiMulti) Then
                    CabrilloString = CabrilloString & c.ContactNetworkedCompNr
                End If
        End Select

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        ' Right-aligns the frequency in nine characters and pads our call to twelve and their call
        ' to fifteen. Each report is cut to three characters and right-aligned in four, and the
        ' serials are zero-padded to three digits, to line up with GenericPrintStringHeader.
        Return "" & Format(c.Timestamp, "yyyyMMdd") & " " & Format(c.Timestamp, "HHmm") & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0") & " " & Left$(c.Mode & Space(4), 4) & "  " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall)) & Space(4 - Len(Left$(c.SNT, 3))) & Left$(c.SNT, 3) & "  " & Format(c.SentNR, "000") & "  " & c.Callsign & Space(15 - Len(c.Callsign)) & Space(4 - Len(Left$(c.RCV, 3))) & Left$(c.RCV, 3) & "  " & Format(c.NR, "000") & "  " & c.Points
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time   Freq   Md    MyCall       Exch      Call            Exch     Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Private Function IsRSGB(ByRef c As Object) As Boolean
        IsRSGB = False
        Select Case c.Country.CountryPrefix
            ' This list of eight prefixes also appears in IsMeRSGB, and the two lists must be kept
            ' the same.
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsRSGB = True
        End Select
    End Function

    Private Function IsMeRSGB() As Boolean
        IsMeRSGB = False
        ' Checks the operator's own country prefix rather than the contacted station's.
        Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsMeRSGB = True
        End Select

    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub


End Class
End Namespace
