' Defines the contest rules for the WAG contest, with two modes chosen by comparing the operator's
' own country prefix to "DL". Initialize must run first, because it stores the interface that
' IamDL, ComputePoints and the export methods read. IamDL picks the scoring, workable stations and
' multiplier column. IsendDOK checks whether the sent exchange is a DOK or a serial number, which
' sets the log columns, entry fields, header text and exported sent exchange. QsoErrorString
' checks each received exchange and fills Sect. MultSqlString then builds the multiplier filter
' from Sect or CountryPrefix.
Namespace AlleRel.Net
Friend Class CWAG
    Inherits IContest
    ''' <summary>
    ''' Tells the host to show the multiplier window keyed on DOK.
    ''' </summary>
    Friend Overloads Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "DOK"
        End Get
    End Property

    ''' <summary>
    ''' Keeps the interface in api, which every later call that reaches IamDL needs, then registers
    ''' the contest with three bands and multiplier and point settings of 1.
    ''' </summary>
    Friend Overloads Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed
        '// Main interface for CYRETEC Logger routines with common info
        api.AddChgContest("WAG", "Worked All Germany contest", "WAG", "BOTH", 3, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")

        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overloads Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overloads Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overloads Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overloads Overrides Function SetSentExch(ByRef aStr As Object) As String
        'Handle any differences between the string passed in and what's put in the record.
        'For example, if you store a numbers as '001' but just want to send '1' then do it
        'here.  The default version just returns the string passed to it.

        Return aStr

    End Function

    Friend Overloads Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Scores a contact by where both stations are. A DL operator gets 1 point for a DL contact, 3
    ''' for the same continent and 5 otherwise. Any other operator gets a flat 3, because IsWorkable
    ''' only lets them log DL stations.
    ''' </summary>
    Friend Overloads Overrides Function ComputePoints(ByRef c As Object) As Integer
        If IamDL() Then
            If c.CountryPrefix = "DL" Then
                Return 1
            ElseIf api.IsSameContinent(c) Then
                Return 3
            Else
                Return 5
            End If
        Else
            Return 3
        End If
    End Function

    ''' <summary>
    ''' Stores the raw received text unchanged; RcvdExch and QsoErrorString read it back from
    ''' Exchange1.
    ''' </summary>
    Friend Overloads Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        c.Exchange1 = aStr


    End Sub

    ''' <summary>
    ''' A numeric exchange is shown as a three-digit serial, so "7" becomes "007". Anything else
    ''' shows the Sect that QsoErrorString derived.
    ''' </summary>
    Friend Overloads Overrides Function RcvdExch(ByRef c As Object) As String

        Dim tmpStr As String

        tmpStr = ""

        If IsNumeric(c.Exchange1) Then
            tmpStr = Format(Val(c.Exchange1), "000")
        Else
            tmpStr = c.Sect
        End If

        Return tmpStr

    End Function

    ''' <summary>
    ''' Returns the contact's Sect when a DOK is being sent. Otherwise it returns the serial number
    ''' padded to three digits, so 42 becomes "042".
    ''' </summary>
    Friend Overloads Overrides Function SentExch(ByRef c As Object) As String
        If IsendDOK() Then
            Return c.Sect
        Else
            Return Format(c.SentNR, "000")
        End If

    End Function

    Friend Overloads Overrides Function SectionADIFName() As String

        Return "DISTRIKT"

    End Function

    ''' <summary>
    ''' Only one multiplier is counted, so MultSqlString2 and MultSqlString3 return "EXIT" to stop
    ''' the second and third multiplier lookups.
    ''' </summary>
    Friend Overloads Overrides Function Nummults() As Short

        Return 1

    End Function

    ''' <summary>
    ''' Builds the filter that decides if a contact is a new multiplier. A DL operator counts
    ''' country prefixes. Other operators count Sect, and if Sect is empty they fall back to the
    ''' FirstAlpha part of Exchange1. An "NM" exchange gives an empty filter and clears Sect, so it
    ''' never counts. Values pass through SqlText before quoting.
    ''' </summary>
    Friend Overloads Overrides Function MultSqlString(ByRef c As Object) As String

        Dim tmpStr As String

        tmpStr = ""

        If IamDL() Then
            tmpStr = "CountryPrefix = '" & SqlText(c.CountryPrefix) & "'"
        ElseIf c.Exchange1 <> "NM" Then
            If c.Sect = "" Then
                If Len(c.Exchange1) > 0 And Len(AlleRelCommon.FirstAlpha(c.Exchange1)) > 0 Then
                    tmpStr = "Sect = '" & SqlText(AlleRelCommon.FirstAlpha(c.Exchange1)) & "'"
                End If
            Else
                tmpStr = "Sect = '" & SqlText(c.Sect) & "'"
            End If
        Else
            c.Sect = ""
        End If

        Return tmpStr

    End Function

    Friend Overloads Overrides Function MultSqlString2(ByRef c As Object) As String
        'This contest doesn't use a multiplier.  This function should do nothing
        Return "EXIT"

    End Function

    Friend Overloads Overrides Function MultSqlString3(ByRef c As Object) As String
        'This contest doesn't use a multiplier.  This function should do nothing
        Return "EXIT"

    End Function

    ''' <summary>
    ''' Returns an empty string when the contact is acceptable and the error text otherwise.
    ''' ShowStatus also shows each problem.
    ''' </summary>
    Friend Overloads Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim tmpstr As String

        tmpstr = ""

        'NM stations work as regular exchange
        If c.CountryPrefix = "DL" Then
            ' A numeric exchange from a DL station only raises a status message; tmpstr stays
            ' empty, so the contact is still accepted.
            If IsNumeric(c.Exchange1) Then
                ShowStatus("DL station sending a number, not a DOK", False, False, 1, False)
            ElseIf c.Exchange1 <> "NM" Then
                ' Sect is set here, before the checks, so MultSqlString and RcvdExch can use it
                ' even when the DOK is rejected.
                c.Sect = FirstAlpha(c.Exchange1)
                If Len(c.Exchange1) < 2 Then
                    ShowStatus("Minimum length DOK = 2", False, False, 1, False)
                    tmpstr = "Minimum length DOK = 2"
                Else
                    ' An empty result from the "DOK" lookup means the exchange is not a known DOK.
                    If Len(DBSupport.ValidateInLookup("DOK", c.Exchange1, "", False)) = 0 Then
                        ShowStatus("Missing/Invalid DOK", False, False, 1, False)
                        tmpstr = "Missing/Invalid DOK "
                    End If
                End If
            End If
            'Non-DL stations work qsl's, but not dupe checks.
        ElseIf IamDL() Then
            If Not IsNumeric(c.Exchange1) Then
                ShowStatus("Not a number", False, False, 1, False)
                tmpstr = "Not a number"
            End If
        ElseIf c.CountryPrefix <> "DL" Then
            ShowStatus("Only DL stations allowed.", False, False, 1, False)
            tmpstr = "Only DL stations allowed."

        End If


        Return tmpstr

    End Function

    ''' <summary>
    ''' Sets the log grid columns and their widths. The DOK layout has no SentNR or Section columns
    ''' and gives Exchange1 800 instead of 700.
    ''' </summary>
    Friend Overloads Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim itemList As LogItems

        itemList = CObj_Renamed

        If IsendDOK() Then
            itemList.Add(LogItem.LogItemNameType.TimeStamp, CShort(1600))
            itemList.Add(LogItem.LogItemNameType.CallSign, CShort(1200))
            itemList.Add(LogItem.LogItemNameType.Frequency, CShort(900))
            itemList.Add(LogItem.LogItemNameType.Mode, CShort(500))
            itemList.Add(LogItem.LogItemNameType.SentReport, CShort(500))
            itemList.Add(LogItem.LogItemNameType.ReceiveReport, CShort(500))
            itemList.Add(LogItem.LogItemNameType.Exchange1, CShort(800))
            itemList.Add(LogItem.LogItemNameType.CountryPrefix, CShort(500))
            itemList.Add(LogItem.LogItemNameType.IsMultiplier1, CShort(400))
            itemList.Add(LogItem.LogItemNameType.Points, CShort(500))
        Else
            itemList.Add(LogItem.LogItemNameType.TimeStamp, CShort(1600))
            itemList.Add(LogItem.LogItemNameType.CallSign, CShort(1200))
            itemList.Add(LogItem.LogItemNameType.Frequency, CShort(900))
            itemList.Add(LogItem.LogItemNameType.Mode, CShort(500))
            itemList.Add(LogItem.LogItemNameType.SentReport, CShort(500))
            itemList.Add(LogItem.LogItemNameType.SentNR, CShort(500))
            itemList.Add(LogItem.LogItemNameType.ReceiveReport, CShort(500))
            itemList.Add(LogItem.LogItemNameType.Exchange1, CShort(700))
            itemList.Add(LogItem.LogItemNameType.Section, CShort(400))
            itemList.Add(LogItem.LogItemNameType.IsMultiplier1, CShort(400))
            itemList.Add(LogItem.LogItemNameType.Points, CShort(500))

        End If


    End Sub

    ''' <summary>
    ''' Header text that lines up with the entry fields added by EntryWindowInfo for the same
    ''' IsendDOK mode.
    ''' </summary>
    Friend Overloads Overrides Function FrameText(ByRef c As Object) As String
        If IsendDOK() Then
            Return "Snt        Rcv        Nr/DOK "
        Else
            Return "Snt        Rcv       SentNR    DOK"
        End If
    End Function

    Friend Overloads Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim itemList As LogItems

        itemList = CObj_Renamed

        If IsendDOK() Then
            itemList.Add(LogItem.LogItemNameType.SNTText, CShort(600))
            itemList.Add(LogItem.LogItemNameType.RCVText, CShort(600))
            itemList.Add(LogItem.LogItemNameType.Exchange1Text, CShort(800))
        Else
            itemList.Add(LogItem.LogItemNameType.SNTText, CShort(600))
            itemList.Add(LogItem.LogItemNameType.RCVText, CShort(600))
            itemList.Add(LogItem.LogItemNameType.SntNrText, CShort(600))
            itemList.Add(LogItem.LogItemNameType.Exchange1Text, CShort(800))
        End If
    End Sub

    Friend Overloads Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overloads Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)


    End Sub

    Friend Overloads Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)


    End Sub

    Friend Overloads Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overloads Overrides Function Version() As String

        ' The version is built from Major, Minor and Revision; the Build part is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overloads Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    ''' <summary>
    ''' Weekday counted from Saturday gives Saturday = 1 and Sunday = 2. Subtracting it and adding 1
    ''' moves back to the Saturday on or before dte, so a Sunday goes back one day. Adding 10/16 =
    ''' 0.625 of a day adds 15 hours.
    ''' </summary>
    Friend Overloads Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Saturday of the contest weekend, 15h00 UTC
        StartOfContest = Date.FromOADate(CDate(uDate(dte)).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 10 / 16)

    End Function

    Friend Overloads Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest runs for exactly one day (24 hours) after StartOfContest.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 1)

    End Function

    Friend Overloads Overrides Function MinimumOffTime() As Short

        'Contest can specify a minimum off time when logging contacts
        'This value gets set by the radios on the main form when changing
        '  frequencies
        'Contest can have a different value for a Run, than a S&P and different by band

        Return 30

    End Function

    Friend Overloads Overrides Function CabrilloFormat() As Short

        Return 99

    End Function

    ''' <summary>
    ''' A DL operator may log anyone. Everyone else may log only DL stations, which is also why
    ''' ComputePoints gives them a flat 3 points.
    ''' </summary>
    Friend Overloads Overrides Function IsWorkable(ByRef c As Object) As Boolean

        If IamDL() Then
            Return True
        Else
            Return c.CountryPrefix = "DL"
        End If

    End Function

    ''' <summary>
    ''' The caller appends this clause to its dupe query, so the same call on another mode is not a
    ''' dupe. Band handling is left to the caller.
    ''' </summary>
    Friend Overloads Overrides Function DupeSqlString(ByRef c As Object) As String

        'this string should make the entire check for dupes.  
        'Mults/points are computed for non-dupes by CheckForMultsAndPoints and only
        'for non-dupes

        Return " and mode='" & SqlText(c.mode) & "'"

    End Function

    ''' <summary>
    ''' The default exchange matches what IsendDOK tests: "#" sends serial numbers and "DOK" sends a
    ''' DOK.
    ''' </summary>
    Friend Overloads Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        If IamDL() Then
            Return "DOK"
        Else
            Return "#"
        End If

    End Function

    Friend Overloads Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        Return IContest.MultPer.OncePerBandAndMode

    End Function

    Friend Overloads Overrides Function UsesWAECountries() As Boolean

        Return True

    End Function

    Friend Overloads Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        'This function should modify the sent time of the contact if necessary and
        'return the modified time.  See WAEDC for an example.
        'This is called before a contact is written to the database.
        Return ""
    End Function

    ''' <summary>
    ''' Multiplies points by the sum of all multiplier counts; for example 100 points with counts
    ''' 20, 0 and 0 gives 2000.
    ''' </summary>
    Friend Overloads Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))

    End Function

    ''' <summary>
    ''' The label follows MultSqlString: country prefixes (DXC) for a DL operator, or sections (Dst)
    ''' for everyone else.
    ''' </summary>
    Friend Overloads Overrides Function ScoreSummaryMultNames() As String

        If IamDL() Then
            Return "DXC"
        Else
            Return "Dst"
        End If
    End Function

    ''' <summary>
    ''' Builds a fixed-width QSO line. Own call is padded to 13, report to 3 and sent exchange to 4,
    ''' then the other call to 13, report to 3 and Exchange1 to 8. The sent field is the configured
    ''' DOK text or the three-digit serial.
    ''' </summary>
    Friend Overloads Overrides Function CabrilloString(ByRef c As Object) As String

        Dim tmpStr As String

        tmpStr = api.StrPad(api.MyCall(), 13)
        tmpStr = tmpStr + api.StrPad(c.SNT, 3)

        If IsendDOK() Then
            tmpStr += api.StrPad(api.ContestSentExch(), 4)
        Else
            tmpStr += api.StrPad(Format(c.SentNR, "000"), 4)
        End If

        tmpStr = tmpStr + api.StrPad(c.Callsign, 13)
        tmpStr = tmpStr + api.StrPad(c.RCV, 3)
        tmpStr = tmpStr + api.StrPad(c.Exchange1, 8)

        ' Multi-op logs get a station marker. Multi-two appends Run1Run2 minus 1, so runs 1 and 2
        ' become 0 and 1. Multi-multi appends the networked computer number. If both flags are
        ' set, both values are appended.
        Select Case api.OperatorCategory
            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    tmpStr &= c.Run1Run2 - 1
                End If
                If api.IsMultiMulti Then
                    tmpStr &= c.ContactNetworkedCompNr
                End If
        End Select

        CabrilloString = tmpStr

    End Function

    ''' <summary>
    ''' Builds a fixed-column print line: date, time, then the frequency right-aligned in 9
    ''' characters, so 14025.5 becomes "  14025.5". After that come mode, sent report, sent
    ''' exchange, call, received report, received number, multiplier and points.
    ''' </summary>
    Friend Overloads Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim tmpStr As String

        tmpStr = ""

        tmpStr = tmpStr & Format(c.Timestamp, "yyyyMMdd")
        tmpStr = tmpStr & " " & Format(c.Timestamp, "HHmm")
        tmpStr = tmpStr & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        tmpStr = tmpStr & " " & Left(c.Mode & Space(4), 4)
        tmpStr = tmpStr & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)

        If IsendDOK() Then
            tmpStr &= " " & Left(Station.CurrentContestInstance.SentExchange & Space(6), 6)
        Else
            ' Keeps the serial column the same width: three digits after two spaces below 1000,
            ' four digits after one space from 1000 up.
            If c.SentNR < 1000 Then
                tmpStr = tmpStr & "  " & Format(c.SentNR, "000")
            Else
                tmpStr = tmpStr & " " & Format(c.SentNR, "0000")
            End If
        End If


        tmpStr = tmpStr & "  " & c.Callsign & Space(15 - Len(c.Callsign))

        tmpStr = tmpStr & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)

        ' The received exchange goes through Val, is padded to three digits and right-aligned in
        ' six characters.
        tmpStr = tmpStr & Right(Space(6) & Format(Val(c.Exchange1), "000"), 6)

        ' The multiplier column is filled only for multiplier contacts, using the same field that
        ' MultSqlString counts for the operator's mode.
        If c.IsMultiplier1 Then
            If IamDL() Then
                tmpStr = tmpStr & " " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
            Else
                tmpStr = tmpStr & " " & c.Sect & Space(6 - Len(Left(c.Sect, 6)))
            End If
        Else
            tmpStr = tmpStr & " " & Space(6)
        End If

        tmpStr = tmpStr & " " & c.Points

        GenericPrintString = tmpStr

    End Function

    Private Function IamDL() As Boolean

        If api.MyCountryPrefix = "DL" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The sent exchange, trimmed, counts as a serial number when it is "#" or numeric. Any other
    ''' text counts as a DOK, so "#" or "5" gives False and "A01" gives True.
    ''' </summary>
    Private Function IsendDOK() As Boolean

        If Station.CurrentContestInstance.SentExchange.Trim = "#" OrElse
            IsNumeric(Station.CurrentContestInstance.SentExchange.Trim) Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Shared Function SqlText(ByVal value As Object) As String

        ' Joining with "" turns Nothing into an empty string. Doubling single quotes keeps the
        ' value inside its quoted SQL literal, so O'X becomes O''X.
        Return CStr(value & "").Replace("'", "''")

    End Function

    Friend Overloads Overrides Function IsQsoNumbersByBand() As Boolean

        '/// <summary>
        '/// Bool value - true if QSO numbers reset with every band change
        '/// </summary>


        Return False

    End Function

    Friend Overloads Overrides Function GenericPrintStringHeader() As String

        '/// <summary>
        '/// Generic print string header - print only
        '/// </summary>
        '/// <returns>string</returns>

        Return ""

    End Function

    Friend Overloads Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function

    Friend Overloads Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overloads Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    ''' <summary>
    ''' Returns True so a log can hold both serial-number contacts and DOK contacts, matching the
    ''' two modes of IsendDOK.
    ''' </summary>
    Friend Overloads Overrides Function IsMixedSerialNumberContest() As Boolean

        '/// <summary>
        '/// Should return true if this contest can have both serial number and non-serial number contacts,
        '/// False otherwise.  Check WAEDC
        '/// </summary>
        Return True

    End Function

End Class
End Namespace
