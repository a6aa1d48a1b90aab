' Scores and validates log entries for two 160-meter contests, STEWPERRY and RUSSIAN160, through
' the overrides of IContest. Each behaviour first asks IsSTEWPERRY or IsRUSSIAN160, which compare
' api.ContestName() with the names that Initialize registers, so Initialize must run before
' anything that touches api. Points come from the grid distance, then a power factor in STEWPERRY
' or a mode factor in RUSSIAN160. Only RUSSIAN160 has multipliers: MultSqlString builds a
' condition on Sect for Russian stations, and MultSqlString2 builds one on CountryPrefix.
' ComputeScore and ScoreSqlString must agree on how points and multiplier counts combine.
Option Explicit On
Option Compare Binary

Imports System.Data.SqlClient
Imports System.Math

Namespace AlleRel.Net
Friend Class CStewPerry
    Inherits IContest

    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Dim Result As String = ""
            Return (Result)
        End Get
    End Property

    ''' <summary>
    ''' Registers both contests. Only the RUSSIAN160 entry names the Sect and CountryPrefix columns
    ''' that MultSqlString and MultSqlString2 later filter on.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef Interface_Renamed As ContestPlugInAPI)
        api = Interface_Renamed

        api.AddChgContest("STEWPERRY", "Stew Perry 160 meter", "STEW-PERRY", "CW", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("RUSSIAN160", "Russian 160 meter, RU3AX Memorial", "RADIO-160", "BOTH", 3, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False


    End Sub

    ''' <summary>
    ''' Self-spotting is allowed only in RUSSIAN160, and only while the active radio is in LSB.
    ''' STEWPERRY and any other contest get False.
    ''' </summary>
    Friend Overrides Function SelfSpotAllowed() As Boolean
        Dim Result As Boolean = False

        Select Case True
            Case IsRUSSIAN160()
                If AlleRelCommon.Station.ActiveRadio.Mode = "LSB" Then Result = True
            Case Else
                Result = False
        End Select

        Return (Result)
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Dim Result As Boolean = True
        Return (Result)
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Dim Result As Boolean = False
        Return (Result)
    End Function

    Friend Overrides Function ZoneType() As String
        Dim Result As String = "CQ"
        Return (Result)
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        Dim Result As String = CStr(aStr)
        Return (Result)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Dim Result As Boolean = False
        Return (Result)
    End Function

    ''' <summary>
    ''' The argument M is ignored. RUSSIAN160 counts each multiplier once per band and mode, and
    ''' every other contest counts it once per band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef M As Short) As IContest.MultPer
        Dim Result As IContest.MultPer

        Select Case True
            Case IsRUSSIAN160()
                Result = IContest.MultPer.OncePerBandAndMode
            Case Else
                Result = IContest.MultPer.Onceperband
        End Select

        Return (Result)

    End Function

    ''' <summary>
    ''' Returns 2 for RUSSIAN160, matching its two multiplier queries (Sect and CountryPrefix), and
    ''' 0 otherwise, so STEWPERRY scores without multipliers.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Dim Result As Short

        Select Case True
            Case IsRUSSIAN160()
                Result = 2
            Case Else
                Result = 0
        End Select
        Return (Result)
    End Function

    ''' <summary>
    ''' The base point value is 1 plus one point per whole 500 km between the contact and the first
    ''' four characters of our own grid. For example, 1234 km gives Int(1234/500)+1 = 3.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim Result As Integer = 0

        Dim Point As Short
        Point = CShort(Int(CShort(c.KMDistance(Left(api.MyGridSquare(), 4))) / 500) + 1)
        Select Case True
            Case IsSTEWPERRY()
                ' Scales by power category. HIGH keeps the base value, LOW multiplies it by 1.5
                ' and rounds with CInt, and any other category triples it. With 3 base points, LOW
                ' gives CInt(4.5) = 4, because CInt rounds halves to even, and the Else branch
                ' gives 9.
                Select Case api.PowerCategory
                    Case "HIGH"
                        Result = Point
                    Case "LOW"
                        Result = CInt(Point * 1.5)
                    Case Else
                        Result = Point * 3
                End Select
            Case IsRUSSIAN160()
                ' The base value is at least 1 for any distance that is not negative, so
                ' RUSSIAN160 shifts it to start at 10. Three base points become 12, and an LSB
                ' contact doubles that to 24.
                If Point >= 1 Then
                    Point = CShort(10 + (Point - 1))
                End If
                If c.Mode = "LSB" Then
                    Result = Point * 2
                Else
                    Result = Point
                End If
        End Select

        Return (Result)

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Dim Result As String

        Result = c.GridSquare
        Return (Result)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Dim Result As String

        Result = Trim(api.ContestSentExch())
        Return (Result)
    End Function

    ''' <summary>
    ''' Does nothing, so the received exchange is read back from GridSquare by RcvdExch rather than
    ''' parsed here.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function SectionADIFName() As String
        Dim Result As String = "GRID"
        Return (Result)
    End Function

    ''' <summary>
    ''' Returns "EXIT" unless the contest is RUSSIAN160, the call does not end in /MM and IsRus
    ''' accepts the station. In that case it returns a Sect condition with any single quotes doubled
    ''' for the SQL literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim Result As String
        Dim Obl As String
        Result = "EXIT"

        Select Case True
            Case IsSTEWPERRY()

            Case IsRUSSIAN160()
                Result = "EXIT"
                If Right(c.Callsign, 3) <> "/MM" Then
                    If IsRus(c) Then
                        ' Fills c.Sect as a side effect, so later log columns see the region. A
                        ' two-letter, non-numeric Exchange1 on a Contact wins first.
                        If TypeName(c) = "Contact" And Len(c.Exchange1) = 2 And Not IsNumeric(c.Exchange1) Then
                            c.Sect = c.Exchange1
                        End If
                        ' When Sect is still empty, an Exchange1 value stored earlier for the same
                        ' callsign is tried next. Only when that lookup is empty does OblastFor
                        ' derive the region from the callsign.
                        If (Len(AlleRelCommon.suffix(c.Callsign)) > 0 And c.Sect = "") Then
                            Obl = ""
                            Obl = DBSupport.GetColumn(c.Callsign, "Exchange1")
                            If Obl <> "" Then
                                c.Sect = Obl
                            Else
                                c.Sect = OblastFor(c)
                            End If
                        End If

                        Result = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                    End If
                End If
        End Select

        Return (Result)

    End Function


    ''' <summary>
    ''' In RUSSIAN160 every non-/MM station, Russian or not, yields a CountryPrefix condition, so
    ''' the country multiplier applies to all stations. STEWPERRY falls through to "EXIT".
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim Result As String = "EXIT"

        Select Case True
            Case IsSTEWPERRY()

            Case IsRUSSIAN160()
                If Right(c.Callsign, 3) <> "/MM" Then

                    Result = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"

                End If
        End Select

        Return (Result)

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim Result As String = ""
        Dim Band As Integer

        ' The band check is skipped when MeterBandFor returns 0. Any other band except 160 rejects
        ' the contact before the grid is checked.
        If AlleRelCommon.MeterBandFor(CDbl(c.Freq)) <> 0 Then
            Band = AlleRelCommon.MeterBandFor(CDbl(c.Freq))
            If Band <> 160 Then
                Result = "No contest on this band!"
                Return Result
            End If
        End If

        ' The grid is validated at four characters, matching the four-character grid used for
        ' distances in ComputePoints.
        If Not api.IsValidGrid(c.GridSquare, 4) Then
            Result = "Grid range is: AA00 - RR99"
        End If

        Return (Result)

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Dim Result As String = ""

        Return (Result)
    End Function

    ''' <summary>
    ''' Adds log columns in display order, each with a width. Report columns and the Section and
    ''' multiplier columns appear only for RUSSIAN160, and IsMultiplier2 is listed before
    ''' IsMultiplier1.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim Temp As LogItems = CType(CObj_Renamed, LogItems)
        Temp.Add(LogItem.LogItemNameType.Timestamp, 1500)
        Temp.Add(LogItem.LogItemNameType.CallSign, 1200)
        Temp.Add(LogItem.LogItemNameType.Frequency, 900)
        If IsRUSSIAN160() Then
            Temp.Add(LogItem.LogItemNameType.SentReport, 500)
            Temp.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        End If
        Temp.Add(LogItem.LogItemNameType.GridSquare, 1000)
        If IsRUSSIAN160() Then
            Temp.Add(LogItem.LogItemNameType.Section, 1000)
            Temp.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            Temp.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        End If
        Temp.Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Dim Result As String
        If IsRUSSIAN160() Then
            Result = "Sent Rcv Grid"
        Else
            Result = "Grid"
        End If
        Return (Result)
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim Temp As LogItems = CType(CObj_Renamed, LogItems)

        ' RUSSIAN160 adds sent and received text boxes ahead of the grid box, matching the "Sent
        ' Rcv Grid" heading in FrameText.
        If IsRUSSIAN160() Then
            Temp.Add(LogItem.LogItemNameType.SNTText, 500)
            Temp.Add(LogItem.LogItemNameType.RCVText, 500)
        End If

        Temp.Add(LogItem.LogItemNameType.GridSquareText, 900)

        If IsRUSSIAN160() Then
            ' #12/30/1899# is OLE Automation date zero. ResetDupes is called only while
            ' ResetDupesTime still holds that value.
            If AlleRelCommon.ResetDupesTime = #12/30/1899# Then
                EntryWindow.ResetDupes("1700/200")
            End If
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object,
                            ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Dim Result As String
        ' The version string is built from the Major, Minor and Revision parts only, so the Build
        ' number is left out.
        Result = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        Return (Result)

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Dim Info As String = ""
        Return (Info)
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Dim Result As Short = 1
        Return (Result)
    End Function

    ''' <summary>
    ''' Proposes the first four characters of our own grid as the exchange. If no grid is set, it
    ''' returns a text prompt instead.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim grid As String

        If Len(api.MyGridSquare()) > 0 Then
            grid = Trim(Left(api.MyGridSquare(), 4))
        Else
            grid = "4 digit Grid"
        End If

        Return (grid)
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        ' Only contacts whose Band value is below 3.5 are treated as workable.
        Return c.Band < 3.5
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Dim Result As String = ""
        ' Shows the Russian-language reminder about the LOCATION line only when the contest is
        ' RUSSIAN160 and our own station passes IsMeRus.
        If IsRUSSIAN160() And IsMeRus() Then
            Result = "Пожалуйста, проверьте, что в строке LOCATION стоит ваш RDA."
        End If
        Return (Result)
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Dim Result As String = ""
        Return (Result)
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        Select Case True
            Case IsSTEWPERRY()
                ' Format and CDate drop the time of day. Weekday with vbSaturday is 1 on Saturday,
                ' so subtracting it and adding 1 moves back to the Saturday on or before dte, and
                ' 0.625 of a day adds 15:00. A Monday gives Weekday 3, which moves back two days.
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + 0.625)
            Case Else
                ' Weekday with vbFriday gives 1 for Friday, so this lands on the Friday on or
                ' before dte. The 0.7083 day offset is 17:00.
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbFriday) + 1 + 0.7083333333333334)
        End Select

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        Select Case True
            Case IsSTEWPERRY()
                ' The STEWPERRY end is derived from StartOfContest, so it is always exactly one
                ' day after the start.
                EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
            Case Else
                ' Uses the same Friday as StartOfContest, and 0.9583 of a day is 23:00. The window
                ' is therefore 17:00 to 23:00 on that Friday.
                EndOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbFriday) + 1 + 0.9583333333333334)
        End Select

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Dim Result As Short = (30)
        Return (Result)
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Dim Result As Boolean = (True)
        Return (Result)
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Dim Result As String
        Result = "EXIT"
        Return (Result)
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ("")
    End Function


    ''' <summary>
    ''' STEWPERRY scores the point total alone. Any other contest multiplies points by the sum of
    ''' all three multiplier counts, so 500 points with counts 30, 20 and 0 gives 25000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Dim Result As Decimal
        Select Case True
            Case IsSTEWPERRY()
                Result = PointTotal
            Case Else
                Result = PointTotal * (Mult1Count + mult2Count + Mult3Count)
        End Select
        Return (Result)
    End Function

    ''' <summary>
    ''' Mirrors ComputeScore in SQL, with RUSSIAN160 adding both multiplier column sums before
    ''' multiplying by the summed points.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String
        Dim Result As String

        Select Case True
            Case IsRUSSIAN160()
                Result = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
            Case Else
                Result = "Sum(points) as TotalScore"
        End Select
        Return (Result)

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Dim Result As String

        Select Case True
            Case IsRUSSIAN160()
                Result = "OBL, DXC"
            Case Else
                Result = ""
        End Select

        Return (Result)
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim Result As String = ""
        Return (Result)
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim Result As String = ""
        Return (Result)
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Dim Result As Boolean = False
        Return (Result)
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Dim Result As String = ""
        Return (Result)
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Dim Result As Short = kAllHFContestBands
        Return (Result)
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub


    ''' <summary>
    ''' Derives a region code for RUSSIAN160. Four country or callsign cases map directly to fixed
    ''' codes. Other callsigns are looked up in the OBLAST table using the first digit of the call
    ''' and the character after it.
    ''' </summary>
    Friend Function OblastFor(ByRef c As Object) As String

        Dim Result As String
        Dim i As Int16

        Select Case True
            Case c.Country.CountryPrefix = "UA2"
                Return "KA"
            Case c.Country.CountryPrefix = "R1MV"
                Return "MV"
            Case c.Country.CountryPrefix = "R1FJ"
                Return "FJ"
            Case "R1AN" = Left(c.Callsign, 4)
                Return "AN"
            Case "/ANT" = Right(c.Callsign, 4) And (Left(c.Callsign, 1) = "R" Or IsRusU(c))
                Return ("AN")
            ' A call containing "/" is looked up only when IsPortable1 accepts its ending and the
            ' fourth character from the end is not "/". "RA3ABC/P" is looked up with "3A", but
            ' "R1AB/3/P" gives an empty result.
            Case 0 < InStr(c.Callsign, "/")
                If Not IsPortable1(c) Then
                    Result = ""
                Else
                    If Mid(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then
                        Result = ""
                    Else
                        ' If the call has no digit, the loop ends with i one past the length, and
                        ' the lookup key becomes an empty string.
                        For i = 1 To Len(c.Callsign)
                            If IsNumeric(Mid(c.Callsign, i, 1)) = True Then Exit For
                        Next
                        Result = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
                    End If
                End If

            Case Else

                For i = 1 To Len(c.Callsign)
                    If IsNumeric(Mid(c.Callsign, i, 1)) = True Then Exit For
                Next
                Result = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)


        End Select

        Return (Result)

    End Function

    ''' <summary>
    ''' Starts as True, and the empty Case bodies leave it True. Only stations that match none of
    ''' the listed prefixes or callsign patterns get False.
    ''' </summary>
    Private Function IsRus(ByRef c As Object) As Boolean
        Dim Result As Boolean = True

        Select Case c.Country.CountryPrefix
            Case "UA", "UA2", "UA9", "R1MV", "R1FJ"
            Case Else
                Select Case True
                    Case "R1AN" = Left(c.Callsign, 4)
                    Case "RI1AN" = Left(c.Callsign, 5)
                    Case "/ANT" = Right(c.Callsign, 4) And (Left(c.Callsign, 1) = "R" Or IsRusU(c))
                    Case Else
                        Result = False
                End Select
        End Select
        Return (Result)
    End Function

    ''' <summary>
    ''' Applies the same checks as IsRus to our own call and country prefix. SpecialInstructions
    ''' uses the result.
    ''' </summary>
    Private Function IsMeRus() As Boolean
        Dim Result As Boolean = True

        Select Case api.MyCountryPrefix()
            Case "UA", "UA2", "UA9", "R1MV", "R1FJ"
            Case Else
                Select Case True
                    Case "R1AN" = Left(api.MyCall(), 4)
                    Case "RI1AN" = Left(api.MyCall(), 5)
                    Case "/ANT" = Right(api.MyCall(), 4) And (Left(api.MyCall(), 1) = "R" Or IsMeRusU())
                    Case Else
                        Result = False
                End Select
        End Select

        Return (Result)

    End Function

    ''' <summary>
    ''' True only when the first two letters of the call fall in the listed UA through UI group. It
    ''' is used only inside the /ANT checks.
    ''' </summary>
    Private Function IsRusU(ByRef c As Object) As Boolean
        Dim Result As Boolean = True

        Select Case Left(c.Callsign, 2)
            Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
            Case Else
                Result = False
        End Select
        Return (Result)
    End Function
    Private Function IsMeRusU() As Boolean
        Dim Result As Boolean = True

        Select Case Left(api.MyCall(), 2)
            Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
            Case Else
                Result = False
        End Select
        Return (Result)
    End Function

    Friend Function IsPortable1(ByRef c As Object) As Boolean

        'This function tests to see if a callsign has a portable suffix.  This included /A, /M, and /P only.
        Dim Suffix As String = Right(c.Callsign, 2)

        If Suffix = "/P" Or Suffix = "/M" Or Suffix = "/A" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Compares against the exact name registered in Initialize, so any change to that registration
    ''' must be matched here. IsRUSSIAN160 follows the same rule.
    ''' </summary>
    Friend Function IsSTEWPERRY() As Boolean
        Dim Result As Boolean = api.ContestName() = "STEWPERRY"
        Return (Result)
    End Function

    Friend Function IsRUSSIAN160() As Boolean
        Dim Result As Boolean = api.ContestName() = "RUSSIAN160"
        Return (Result)
    End Function


End Class
End Namespace
