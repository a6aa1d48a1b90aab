Namespace AlleRel.Net
Friend Class CARIDx
    Inherits IContest


    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "ARI"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Keeps the host reference; every later call through api depends on this assignment.
        api = interface_Renamed
        api.AddChgContest("ARIDX", "ARI DX INT", "ARI-DX", "BOTH", 2, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return False
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        ZoneType = "CQ"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Contacts on bands below 3.5 score nothing, even though IsWorkable accepts anything above
        ' 1.8.
        If c.band < 3.5 Then Return 0
        ' For an I/IS operator, contacts with other I/IS stations score 0, same-continent contacts
        ' 1 and others 3. For everyone else, an I/IS station scores 10, their own country 0, their
        ' own continent 1 and other continents 3.
        If IamITA() Then
            If c.CountryPrefix = "I" Or c.CountryPrefix = "IS" Then Return 0
            If api.IsSameContinent(c) Then
                Return 1
            Else
                Return 3
            End If
        Else
            If c.CountryPrefix = "I" Or c.CountryPrefix = "IS" Then Return 10
            If api.IsSameCountry(c) Then
                Return 0
            Else
                If api.IsSameContinent(c) Then
                    Return 1
                Else
                    Return 3
                End If
            End If
        End If
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Exchange1 = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' For an I/IS operator, QsoErrorString rejects I/IS stations, so the other side always
        ' sends a number, zero-padded to four digits (7 becomes "0007").
        If IamITA() Then
            RcvdExch = Format(c.NR, "0000")
        ElseIf c.CountryPrefix = "I" Or c.CountryPrefix = "IS" Then
            RcvdExch = c.Sect
        Else
            RcvdExch = Format(c.NR, "0000")
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IamITA() Then
            Return c.Sect
        Else
            Return Format(c.SentNR, "0000")
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "ARI_PROV"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' A contact counts as a country multiplier only when its station is not I/IS. For I/IS
        ' stations this returns "EXIT" instead of a filter, and MultSqlString2 handles them
        ' instead. Single quotes are doubled so the prefix stays a valid SQL literal.
        If c.CountryPrefix <> "I" And c.CountryPrefix <> "IS" Then
            MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        Else
            MultSqlString = "EXIT"
        End If
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim tmp As String

        QsoErrorString = ""

        ' I/IS operators type the received number into NR. Other operators type either a number or
        ' a province into the Sect field, and it is parsed here.
        If IamITA() Then
            If c.CountryPrefix = "I" Or c.CountryPrefix = "IS" Then
                QsoErrorString = "QSO with I or IS stations not allowed"
                Exit Function
            End If

            If c.NR = 0 Then
                QsoErrorString = "Missing number"
                Exit Function
            End If
        Else
            ' Values above 32767 are rejected before they go into NR. Val reads leading digits, so
            ' a province text gives 0.
            If Val(c.Sect) > 32767 Then
                QsoErrorString = "The number should be < 32768."
                Exit Function
            End If

            ' NR is set from Sect even for I/IS stations. Their Sect is then checked against the
            ' "ARI" lookup and replaced by the value it returns, and an empty result means the
            ' entry is invalid.
            c.NR = Val(c.Sect)

            If c.CountryPrefix = "I" Or c.CountryPrefix = "IS" Then
                tmp = DBSupport.ValidateInLookup("ARI", c.Sect, "", False)
                If Len(tmp) = 0 Then
                    QsoErrorString = "Missing/Invalid ARI Province "
                    Exit Function
                Else
                    c.Sect = tmp
                End If
            Else
                ' For non-I/IS stations the parsed number must be nonzero, so a blank or
                ' non-numeric entry fails here.
                If c.NR = 0 Then
                    QsoErrorString = "Missing number"
                    Exit Function
                End If
            End If

        End If

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim lItems As LogItems = CType(CObj_Renamed, LogItems)
        ' Adds log columns with their widths. Non-I/IS operators get SentNR, Section and the
        ' second multiplier flag, while I/IS operators get only NR, since they have no province
        ' multiplier.
        lItems.Add(LogItem.LogItemNameType.Timestamp, 1600)
        lItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        lItems.Add(LogItem.LogItemNameType.Frequency, 900)
        lItems.Add(LogItem.LogItemNameType.Mode, 500)
        lItems.Add(LogItem.LogItemNameType.SentReport, 500)
        If Not IamITA() Then
            lItems.Add(LogItem.LogItemNameType.SentNR, 500)
        End If
        lItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        lItems.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        lItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        If Not IamITA() Then
            lItems.Add(LogItem.LogItemNameType.Section, 400)
            lItems.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        Else
            lItems.Add(LogItem.LogItemNameType.NR, 500)
        End If

        lItems.Add(LogItem.LogItemNameType.Points, 600)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        If IamITA() Then
            Return "Snt        Rcv        Nr "
        Else
            Return "Snt        SentNr       Rcv    Nr/Prov"
        End If

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim lItems As LogItems = CType(CObj_Renamed, LogItems)

        ' Entry fields follow the same split: I/IS operators send a report plus Sect and receive a
        ' number, while others send a serial number and receive a number or province in the
        ' section box.
        If IamITA() Then
            lItems.Add(LogItem.LogItemNameType.SNTText, 600)
            lItems.Add(LogItem.LogItemNameType.RCVText, 600)
            lItems.Add(LogItem.LogItemNameType.RcvNrText, 600)
        Else
            lItems.Add(LogItem.LogItemNameType.SNTText, 600)
            lItems.Add(LogItem.LogItemNameType.SntNrText, 600)
            lItems.Add(LogItem.LogItemNameType.RCVText, 600)
            lItems.Add(LogItem.LogItemNameType.SectionText, 700)
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' An empty exchange box is filled from the Exchange1 value stored for this call.
        If Len(ExchTextBox.Text) = 0 Then
            ExchTextBox.Text = DBSupport.GetColumn(c.CallSign, "Exchange1")
        End If

        ' For a non-I/IS station the section box holds the received number, which QsoErrorString
        ' reads from Sect. If the box still shows the value stored for the call, it is cleared so
        ' that value is not reused.
        If SectionTextBox.Text = DBSupport.GetColumn(c.CallSign, "Sect") And Not (c.CountryPrefix = "I" Or c.CountryPrefix = "IS") Then
            SectionTextBox.Text = ""
        End If

    End Sub

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as the first day gives 1 for Saturday. Subtracting it and adding 1
        ' steps back to the Saturday on or before the date from uDate, and 0.5 adds noon. Example:
        ' a Monday gives 3, so the result is two days earlier, Saturday at 12:00.
        Return Date.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1.0# + 0.5)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Adds 23 hours 59 minutes to the start, which ends the contest Sunday at 11:59.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 23.0# / 24 + 59.0# / 24 / 60)

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = c.Band > 1.8
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        DupeSqlString = ""
        ' Only Contact objects get the mode added to the dupe filter, so the same call counts as a
        ' dupe only in the same mode. Quotes are doubled as in MultSqlString.
        If TypeName(c) = "Contact" Then
            DupeSqlString = (" and Mode = '" & Replace(CStr(c.Mode), "'", "''") & "' ")
        End If

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' The province multiplier applies only when a non-I/IS operator works an I/IS station,
        ' matching the 10-point case in ComputePoints.
        If Not IamITA() And (c.CountryPrefix = "I" Or c.CountryPrefix = "IS") Then
            MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        Else
            MultSqlString2 = "EXIT"
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return String.Empty
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' Points times the sum of all multipliers: 100 points with 20 countries and 10 provinces
        ' gives 100 × 30 = 3000. ScoreSqlString computes the same product in SQL.
        Return (PointTotal * (Mult1Count + mult2Count + Mult3Count))

    End Function

    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,Pro"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim strPrint As String

        ' Fixed-width fields: own call 13, sent report 4, sent exchange 4, call 13, received
        ' report 3, received exchange 4. I/IS operators send the last space-separated token of the
        ' configured sent exchange, and others send SentNR as three digits.
        strPrint = api.StrPad(api.MyCall, 13)
        strPrint = strPrint & api.StrPad(c.SNT, 4)

        If IamITA() Then
            strPrint = strPrint & api.StrPad(Trim(LastToken(api.ContestSentExch, " ")), 4)
        Else
            strPrint = strPrint & api.StrPad(Format((c.SentNR), "000"), 4)
        End If
        strPrint = strPrint & api.StrPad(c.CallSign, 13)
        strPrint = strPrint & api.StrPad(c.RCV, 3)
        ' For I/IS stations the received province is written, otherwise the received number as
        ' three digits.
        If c.CountryPrefix = "I" Or c.CountryPrefix = "IS" Then
            strPrint = strPrint & api.StrPad(c.Sect, 4)
        Else
            strPrint = strPrint & api.StrPad(Format((c.NR), "000"), 4)
        End If
        ' Multi-multi logs append the networked computer number. Multi-one and multi-two logs
        ' append Run1Run2 minus one, so run 1 is written as 0.
        If api.IsMultiMulti = True Then
            strPrint = strPrint & c.ContactNetworkedCompNr
        ElseIf api.IsMultiOneOrTwo = True Then
            strPrint = strPrint & (c.Run1Run2 - 1)
        End If
        CabrilloString = strPrint

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' QSO numbers are kept per band only for multi-multi entries.
        If api.IsMultiMulti Then
            Return True
        Else
            Return False
        End If

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        Return ""

    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Function IamITA() As Boolean

        IamITA = False
        ' Reads the operator's own prefix through api, so every method that calls this needs
        ' Initialize to have run.
        If api.MyCountryPrefix = "I" Or api.MyCountryPrefix = "IS" Then
            IamITA = True
        End If

    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
