' Defines how the European Sprint contest, in CW and SSB variants, plugs into the logging host
' through the IContest overrides. Initialize must run first, because it stores the host API in the
' shared api field and registers both variants. Nearly every other method reads that api field.
' Scoring is points only, so the multiplier hooks return zero, empty or "EXIT" values. A serial
' number plus operator name is the whole exchange, and it runs through the display, entry,
' validation and Cabrillo methods. The contest window is derived from any date in the contest
' week.
Option Explicit On

Namespace AlleRel.Net
    Friend Class CEUSprint
        Inherits IContest

        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

            ' Every later call to api depends on this assignment, so the host must call Initialize
            ' before any other override.
            api = interface_Renamed

            ' The two registrations differ only in their codes, titles and mode argument, so both
            ' variants share the same rules below.
            api.AddChgContest("EUSCW", "European Sprint CW", "EU-Sprint-CW", "CW", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
            api.AddChgContest("EUSSSB", "European Sprint SSB", "EU-Sprint-SSB", "SSB", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")

            AlleRelCommon.UsesDigitalTimeRoutine = False
        End Sub

        Friend Overrides Function IsShowMyCountryStations() As Boolean
            Return True
        End Function

        Friend Overrides Function IsShowWARCBands() As Boolean
            Return False
            'This contest does not use the WARC bands
        End Function

        Friend Overrides Function ZoneType() As String
            'Returns CQ or ITU depending on what zone is used in the contest.
            Return "CQ"
        End Function

        Friend Overrides Function IsCQZoneMultContest() As Boolean
            'This contest is not a CQ Zone contest.
            Return False
        End Function

        Friend Overrides Function NumMults() As Short
            Return 0
        End Function

        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            'Calculate the number of points for the current contact
            Return api.ContestPointsPerContact()
        End Function

        ''' <summary>
        ''' Zero-pads the received serial to four digits before the name, so NR 7 with name "JOHN"
        ''' shows as "0007 JOHN".
        ''' </summary>
        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            'Return received exchange
            Return Format(c.NR, "0000") & " " & c.name
        End Function

        ''' <summary>
        ''' Mid from position 4 drops the first three characters of the configured sent exchange and
        ''' keeps the rest, so "001 BOB" with SentNR 42 becomes "0042 BOB".
        ''' </summary>
        Friend Overrides Function SentExch(ByRef c As Object) As String
            'Return sent exchange
            Return Format(c.SentNR, "0000") & Mid(api.ContestSentExch(), 4)
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
            'The contest exchange was changed by the operator, update the logitem
            'data to match.
        End Sub

        Friend Overrides Function SectionADIFName() As String
            Return ""
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            ' MultSqlString, MultSqlString2 and MultSqlString3 all return this same text,
            ' consistent with NumMults reporting zero multipliers.
            Return "EXIT"
        End Function

        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            'Check contact for contest error such as out of country, etc.
            Dim aStr As String

            ' An empty result means the contact has no error; at most one message is returned,
            ' with the checks tried in the order below.
            aStr = ""
            ' European operators may work any continent, so only the exchange fields are checked;
            ' the serial is tested before the name, so a contact missing both reports only the
            ' serial.
            If api.MyContinent() = "EU" Then
                If c.NR = 0 Then
                    aStr = "Missing Serial Number!"
                ElseIf c.name = "" Then
                    aStr = "Missing Name!"
                End If
            Else
                ' For non-European operators the continent test comes first, so a non-European
                ' contact is flagged that way even when its exchange is also incomplete; the Case
                ' Else branch cannot be reached with a Boolean selector.
                Select Case (c.Country.Continent = "EU")
                    Case False
                        aStr = "Non-European station!"
                    Case True
                        If c.NR = 0 Then
                            aStr = "Missing Serial Number!"
                        ElseIf c.name = "" Then
                            aStr = "Missing Name!"
                        End If
                    Case Else
                        'Should NEVER get here.
                End Select
            End If

            Return aStr

        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            'Used to create a sqlite keys string used when saving qso data.
            Return ""
        End Function

        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            'Create the LogInfo Object for this contest. This is the definition for
            'the structure used to describe the information displayed in the Log window
            'for each contact.
            Dim ci As LogItems
            ci = DirectCast(CObj_Renamed, LogItems)

            ' The columns follow the exchange: sent serial, received serial, then operator name,
            ' with each number giving that column's width.
            ci.Add(LogItem.LogItemNameType.TimeStamp, 1500)
            ci.Add(LogItem.LogItemNameType.CallSign, 1200)
            ci.Add(LogItem.LogItemNameType.Frequency, 900)
            ci.Add(LogItem.LogItemNameType.Mode, 500)
            ci.Add(LogItem.LogItemNameType.SentNR, 600)
            ci.Add(LogItem.LogItemNameType.NR, 600)
            ci.Add(LogItem.LogItemNameType.opname, 1200)
            ci.Add(LogItem.LogItemNameType.Points, 600)
        End Sub

        Friend Overrides Function FrameText(ByRef c As Object) As String
            ' These labels head the three entry fields that EntryWindowInfo adds in the same
            ' order.
            Return "SntNR     RcvNR     Name"
        End Function

        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim ci As LogItems
            ci = CType(CObj_Renamed, LogItems)
            ci.Add(LogItem.LogItemNameType.SntNrText, 700)
            ci.Add(LogItem.LogItemNameType.RcvNrText, 700)
            ci.Add(LogItem.LogItemNameType.NameText, 1000)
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
            'Return the version number of this IContest. Just return the text string.
            Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

        End Function

        Friend Overrides Function SpotInfo(ByRef c As Object) As String
            Return ""
            'Used to format information in response to a SPOT command from DXlab
        End Function

        Friend Overrides Function CabrilloFormat() As Short

            'cabrillo FORMAT - 99 = Special Name
            Return 99
        End Function

        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            Return "OpName"
        End Function

        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

            ' Applies the same continent rule as QsoErrorString, so a contact judged unworkable
            ' here is also the one flagged "Non-European station!".
            If api.MyContinent = "EU" Then
                Return True
            Else
                Return (c.Country.Continent = "EU")
            End If
        End Function

        Friend Overrides Function SpecialInstructions() As String
            Return ""
        End Function

        Friend Overrides Function DupeSqlString(ByRef c As Object) As String
            Return ""
        End Function

        ''' <summary>
        ''' Accepts only upper-case ASCII A to Z (codes 65 to 90), so "DL1" fails at "1" (code 49)
        ''' and lower case fails too. An empty string returns True because the loop never runs.
        ''' </summary>
        Friend Function ValidChars(ByRef aStr As String) As Boolean
            'Checks to see if the called string contains only A to Z
            ValidChars = True
            Dim i As Short
            Dim c As Short
            For i = 1 To Len(aStr)
                c = Asc(Mid(aStr, i, 1))
                If ((c < 65) Or (c > 90)) Then
                    ValidChars = False
                    Exit For
                End If
            Next i
        End Function

        Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
            ' Weekday with Saturday as the first day gives 1 for Saturday up to 7 for Friday.
            ' Subtracting it and adding 1 steps back to the Saturday on or before dte, and 0.625
            ' of a day adds 15:00. A Tuesday gives 4, so the date moves back 3 days to Saturday
            ' 15:00.
            StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.625)

        End Function

        Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
            ' One sixth of a day is four hours, so the window ends at 19:00 on the same Saturday.
            EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 0.16666666666666666)
        End Function

        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
            Return MultPer.OncePerContest
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            Return 30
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
            ' The score is the point total alone; the multiplier counts are ignored because the
            ' contest has no multipliers.
            Return PointTotal
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            Return ""
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            Dim aStr As String
            ' Builds fixed-width columns: own call padded to 10, sent serial as four digits, and
            ' the last space-separated token of the configured sent exchange (the operator's name)
            ' padded to 14. The same layout follows for the other station's call, serial and name.
            aStr = api.StrPad(api.MyCall(), 10) & Format(c.SentNR, "0000") & " " & api.StrPad(AlleRelCommon.LastToken(api.ContestSentExch(), " "), 14) &
                   api.StrPad(c.CallSign, 10) & Format(c.NR, "0000") & " " & api.StrPad(c.name, 14)

            Return aStr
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
            Return kAllHFContestBands
        End Function

        Friend Overrides Sub CallsignChanged(ByRef c As Object)

        End Sub

        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

        End Sub
        Friend Overrides ReadOnly Property MultWindowType() As String
            Get
                Return ""
            End Get
        End Property

    End Class

End Namespace
