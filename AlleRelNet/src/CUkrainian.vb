' Holds the scoring, exchange validation, entry-window layout and contest-timing rules for a
' Ukrainian contest, which the host reaches through the overridden IContest members. Initialize
' must run first, because it stores the ContestPlugInAPI reference that the scoring, validation
' and lookup methods call. Nearly every decision turns on two checks: whether the operator's own
' country prefix is UR (ISMEUKRAINIAN) and whether the worked station's is (ISUKRAINIAN). The
' ending of the current contest name selects the DX or the digital rules. A received exchange is
' either a serial number kept in NR or a looked-up region code kept in Sect, and NR equal to zero
' marks the region case when the contact is shown again.
Imports AlleRel.AlleRelCommon

Namespace AlleRel.Net
Friend Class CUkrainian
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "UKRAINIAN"
        End Get
    End Property
    ''' <summary>
    ''' Registers three contest entries that share every argument after their names, with
    ''' CountryPrefix as the first multiplier column and Sect as the second. The stored api
    ''' reference is used by most later methods.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        api.AddChgContest("UKRAINDX", "UKRAINIAN DX", "UKRAINIAN-DX", "BOTH", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("UKRAINDIGI", "UKRAINIAN DIGI", "UKRAINIAN-DIGI", "BOTH", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("UKRAINRTTY", "UKRAINIAN DIGI", "UKRAINIAN-DIGI", "BOTH", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")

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
        Return CStr(aStr)
    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function
    ''' <summary>
    ''' Select Case True runs the first case whose condition holds, so the order of the cases sets
    ''' precedence. A Ukrainian contact is scored before the same-country and same-continent tests
    ''' are reached. Any contest name not ending in DX takes the second outer branch.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim tPoints As Integer = 0

        If Right(Station.CurrentContest.Name, 2) = "DX" Then
            If ISMEUKRAINIAN() = True Then
                Select Case True
                    Case ISUKRAINIAN(c) = True : tPoints = 1
                    Case api.IsSameContinent(c) : tPoints = 2
                    Case Not api.IsSameContinent(c) : tPoints = 3
                End Select
            Else
                ' For an operator outside Ukraine in the DX variant: a Ukrainian contact scores
                ' 10, the operator's own country 1, the own continent 2 and anywhere else 3.
                Select Case True
                    Case ISUKRAINIAN(c) = True : tPoints = 10
                    Case api.IsSameCountry(c) : tPoints = 1
                    Case api.IsSameContinent(c) : tPoints = 2
                    Case Not api.IsSameContinent(c) : tPoints = 3
                End Select
            End If
        Else
            If ISMEUKRAINIAN() = True Then
                Select Case True
                    Case ISUKRAINIAN(c) = True : tPoints = 1
                    Case api.IsSameContinent(c) : tPoints = 1
                    Case Not api.IsSameContinent(c) : tPoints = 3
                End Select
            Else
                Select Case True
                    ' This case must come before the plain Ukrainian case. An operator on
                    ' continent EU gets 5 for a Ukrainian contact, and operators elsewhere get 10.
                    Case ISUKRAINIAN(c) And Station.MyCountry.Continent = "EU" : tPoints = 5
                    Case ISUKRAINIAN(c) : tPoints = 10
                    Case api.IsSameCountry(c) : tPoints = 1
                    Case api.IsSameContinent(c) : tPoints = 1
                    Case Not api.IsSameContinent(c) : tPoints = 3
                End Select
                ' This runs after the Select, so a /MM suffix replaces whatever points were
                ' chosen, including the Ukrainian values, with 5.
                If Right(c.Callsign, 3) = "/MM" Then
                    tPoints = 5
                End If
                ' Doubling runs last, on whatever the earlier steps left, and both bounds are
                ' exclusive. For example, a European operator working a Ukrainian station at
                ' frequency 3550 gets 5 and then 10, and a /MM contact there gets 5 and then 10.
                ' Ukrainian operators never reach this step.
                If c.Freq > 3500 And c.Freq < 4000 Then
                    tPoints *= 2
                End If
            End If
        End If
        Return tPoints
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub
    ''' <summary>
    ''' A numeric exchange is shown with at least three digits, so "7" becomes "007" and "1234"
    ''' stays "1234". Region codes pass through unchanged.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsNumeric(c.Exchange1) Then
            Return Format(CType(c.Exchange1, Integer), "000")
        Else
            Return CStr(c.Exchange1)
        End If
    End Function
    ''' <summary>
    ''' Ukrainian operators send the contest exchange configured in the host. Everyone else sends
    ''' the serial number padded to three digits, so 5 becomes "005".
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If ISMEUKRAINIAN() = True Then
            Return api.ContestSentExch()
        Else
            Return Format(c.SentNR, "000")
        End If
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return "OBLAST"
    End Function
    ''' <summary>
    ''' Builds a SQL condition on the contact's prefix, doubling any single quote so the value stays
    ''' inside the string literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function
    ''' <summary>
    ''' Ukrainian operators get an empty string, so they have no second-multiplier condition. For
    ''' other operators, a Ukrainian contact yields a condition on Sect and any other contact yields
    ''' the literal EXIT.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim tStr As String = ""
        If ISMEUKRAINIAN() = False Then
            If ISUKRAINIAN(c) Then
                tStr = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            Else
                tStr = "EXIT"
            End If
        End If
        Return tStr
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    ''' <summary>
    ''' Returns an empty string when the contact passes, otherwise the first message that applies.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim ErrorString As String = ""
        Dim tString As String
        If ISMEUKRAINIAN() = True Then
            If ISUKRAINIAN(c) Then
                tString = api.ValidateViaLookup("UKRAINIAN", c.Exchange1)
                If Len(tString) = 0 Then
                    ErrorString = "Missing/Invalid Oblasts!!"
                End If
            Else
                If Not IsNumeric(c.Exchange1) Then
                    ErrorString = "Missing/Invalid Number!!"
                End If
            End If
        Else
            ' This is the same test as ISUKRAINIAN. A successful lookup also writes the normalized
            ' value into Sect, which MultSqlString2 later reads, so validating the contact changes
            ' it.
            If c.Country.CountryPrefix = "UR" Then
                tString = api.ValidateViaLookup("UKRAINIAN", c.Exchange1)
                If Len(tString) = 0 Then
                    ErrorString = "Missing/Invalid Prefecture"
                    Return ErrorString
                Else
                    c.Sect = tString
                End If
            Else
                If Not IsNumeric(c.Exchange1) Then
                    ErrorString = "Missing/Invalid Number!!"
                    Return ErrorString
                End If
            End If

            ' The mode check is reached only when the exchange passed, because both failure
            ' branches above return early. It applies only to contest names ending in DIGI.
            If Right(Station.CurrentContest.Name, 4) = "DIGI" Then
                If Not (c.Mode = "RTTY" Or c.Mode = "PSK31" Or c.Mode = "PSK63" Or c.Mode = "PSK125") Then
                    ErrorString = "Wrong Mode!! Only RTTY/PSK"
                End If
            End If
        End If

        Return ErrorString

    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return " "
    End Function
    ''' <summary>
    ''' Adds the log columns with their widths. Sent NR, Section and the second multiplier flag are
    ''' added only for operators outside Ukraine, which matches MultSqlString2 giving Ukrainian
    ''' operators no second multiplier.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CType(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)

        c.Add(LogItem.LogItemNameType.Mode, 500)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        If ISMEUKRAINIAN() = False Then
            c.Add(LogItem.LogItemNameType.SentNR, 400)
        End If
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.Exchange1, 500)
        c.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        If ISMEUKRAINIAN() = False Then
            c.Add(LogItem.LogItemNameType.Section, 500)
            c.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        End If
        c.Add(LogItem.LogItemNameType.Points, 500)
    End Sub
    ''' <summary>
    ''' The header text lines up with the fields EntryWindowInfo adds: three for Ukrainian operators
    ''' and four, including the sent serial, for others.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If ISMEUKRAINIAN() = True Then
            Return "Snt     Rcv     Exch"
        Else
            Return "Snt    SntNR   Rcv   Exch"
        End If
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CType(CObj_Renamed, LogItems)
        If ISMEUKRAINIAN() = True Then
            c.Add(LogItem.LogItemNameType.SNTText, 450)
            c.Add(LogItem.LogItemNameType.RCVText, 450)
            c.Add(LogItem.LogItemNameType.Exchange1Text, 600)
        Else
            c.Add(LogItem.LogItemNameType.SNTText, 450)
            c.Add(LogItem.LogItemNameType.SntNrText, 600)
            c.Add(LogItem.LogItemNameType.RCVText, 450)
            c.Add(LogItem.LogItemNameType.Exchange1Text, 615)
        End If
    End Sub

    ''' <summary>
    ''' A numeric entry becomes the serial number and clears Sect. Any other entry is looked up, and
    ''' when it is found the normalized code replaces both Sect and Exchange1 and NR is set to 0.
    ''' When the lookup returns an empty string, the contact is left as it was.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        With c
            If IsNumeric(.Exchange1) Then
                .NR = .Exchange1
                .Sect = ""
            Else
                Dim tSect As String
                tSect = api.ValidateViaLookup("UKRAINIAN", .Exchange1)

                If Len(tSect) > 0 Then
                    .Sect = tSect
                    .Exchange1 = tSect
                    .NR = 0
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Fills an empty exchange box from three sources, each tried only while the box is still
    ''' empty. The first is the previously logged Exchange1: any value is used for a dupe, but only
    ''' a non-numeric one otherwise, since an old serial number would be wrong for a new contact.
    ''' The second is the call-history Sect when that lookup is enabled. The third is a code derived
    ''' from the callsign of a Ukrainian station.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        With ExchTextBox
            If Len(.Text) = 0 Then
                Dim tStr As String = DBSupport.GetColumn(c.Callsign, "Exchange1")
                Select Case True
                    Case IsDupe
                        .Text = tStr
                    Case Else
                        If Not IsNumeric(tStr) Then .Text = tStr
                End Select
            End If
            If IsCallHistoryLookup And Len(.Text) = 0 Then
                .Text = Station.ActiveContact.CallHist.Sect
            End If
            If Len(.Text) = 0 And ISUKRAINIAN(c) Then
                ' The fourth character of the trimmed callsign chooses the code.
                Dim tOblast = Mid(Trim(c.Callsign), 4, 1)
                Select Case True
                    ' The UU prefix is checked before the letter table, so it wins over any fourth
                    ' character.
                    Case Left(c.Callsign, 2) = "UU" : .Text = "KR"
                    Case tOblast = "A" : .Text = "SU"
                    Case tOblast = "B" : .Text = "TE"
                    Case tOblast = "C" : .Text = "CH"
                    Case tOblast = "D" : .Text = "ZA"
                    Case tOblast = "E" : .Text = "DN"
                    Case tOblast = "F" : .Text = "OD"
                    Case tOblast = "G" : .Text = "HE"
                    Case tOblast = "H" : .Text = "PO"
                    Case tOblast = "I" : .Text = "DO"
                    Case tOblast = "J" : .Text = "SL"
                    Case tOblast = "K" : .Text = "RI"
                    Case tOblast = "L" : .Text = "HA"
                    Case tOblast = "M" : .Text = "LU"
                    Case tOblast = "N" : .Text = "VI"
                    Case tOblast = "P" : .Text = "VO"
                    Case tOblast = "Q" : .Text = "ZP"
                    Case tOblast = "R" : .Text = "CR"
                    Case tOblast = "S" : .Text = "IF"
                    Case tOblast = "T" : .Text = "HM"
                    Case tOblast = "V" : .Text = "KI"
                    Case tOblast = "W" : .Text = "LV"
                    Case tOblast = "X" : .Text = "ZH"
                    Case tOblast = "Y" : .Text = "CN"
                    Case tOblast = "Z" : .Text = "MY"
                    ' The letter U is handled separately. The second character R or S gives KO,
                    ' and every other case gives KV.
                    Case Mid(Trim(c.Callsign), 4, 1) = "U"
                        If Mid(Trim(c.Callsign), 2, 1) = "R" Or Mid(Trim(c.Callsign), 2, 1) = "S" Then
                            .Text = "KO"
                        ElseIf Left(c.Callsign, 3) = "U5U" Then
                            .Text = "KV"
                        Else
                            .Text = "KV"
                        End If
                    Case Else
                        .Text = ""
                End Select
            End If
        End With
    End Sub
    ''' <summary>
    ''' This mirrors Exchange1Changed: NR of 0 means the exchange was a region code, so Sect is
    ''' shown; otherwise the serial number is shown.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        With c
            If .NR = 0 Then
                ExchTextBox.Text = .Sect
            Else
                ExchTextBox.Text = .NR
            End If
        End With
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        Return
    End Sub
    ''' <summary>
    ''' Builds major.minor.revision from the assembly version, leaving out the build number.
    ''' </summary>
    Friend Overrides Function Version() As String
        Return CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Revision)
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function
    ''' <summary>
    ''' Ukrainian operators are prompted for a region, and everyone else is prompted for a serial
    ''' number.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If ISMEUKRAINIAN() Then
            Return "Your Oblast"
        Else
            Return "#"
        End If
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
    ''' <summary>
    ''' Formatting the date and converting it back drops the time of day. Weekday with Saturday as
    ''' the first day returns 1 for Saturday through 7 for Friday, and 1.5 days is then added back.
    ''' For a Sunday: midnight minus 2 plus 1.5 gives Saturday 12:00. For a Friday: minus 7 plus 1.5
    ''' gives the previous Saturday 12:00. The result is therefore the latest Saturday noon on or
    ''' before the given date's day.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Return DateTime.FromOADate(CType(Format(dte, "yyyy-MM-dd"), Date).ToOADate - Weekday(dte, vbSaturday) + DateTime.FromOADate(1.5).ToOADate)
    End Function
    ''' <summary>
    ''' Adding one day to the start gives the following Sunday at 12:00.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        Return (DateTime.FromOADate(StartOfContest(dte).ToOADate + 1))
    End Function
    ''' <summary>
    ''' Names ending in DIGI count multipliers once per band and mode, and all other names count
    ''' them once per band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        If Right(Station.CurrentContest.Name, 4) = "DIGI" Then
            Return MultPer.OncePerBandAndMode
        Else
            Return MultPer.Onceperband
        End If
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 30S
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' The score is total points times the sum of all multiplier counts. For example, 100 points
    ''' with 20, 10 and 0 multipliers gives 3000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return CType(PointTotal * (Mult1Count + mult2Count + Mult3Count), Decimal)
    End Function
    ''' <summary>
    ''' Computes the same product in SQL from the stored flags and points. Only two multiplier
    ''' columns exist here, matching MultSqlString3 returning EXIT.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String
        Return "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function
    ''' <summary>
    ''' The order of the names follows the multiplier numbering: the first is the country prefix and
    ''' the second is the region.
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "WAE,Obl"
    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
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
    ''' <summary>
    ''' Compares only the contact's country prefix with UR.
    ''' </summary>
    Friend Function ISUKRAINIAN(ByRef c As Object) As Boolean
        Dim result As Boolean = False
        If c.Country.CountryPrefix = "UR" Then
            result = True
        End If
        Return result
    End Function
    ''' <summary>
    ''' The value is returned by assigning to the function's own name, which starts as False.
    ''' </summary>
    Private Function ISMEUKRAINIAN() As Boolean
        ISMEUKRAINIAN = False
        If Station.MyCountry.CountryPrefix = "UR" Then
            ISMEUKRAINIAN = True
        End If
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)
        Return
    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function
End Class
End Namespace
