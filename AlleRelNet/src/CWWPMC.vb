' Contest plug-in for the WWPMC contest, where each received exchange is either a CQ zone number
' from 1 to 40 or a three-character PMC abbreviation checked against the "WWPMC" lookup table.
' ComputePoints sorts the received exchange with IsCQ and IsPMC, then compares it with the
' station's own PMC or zone from HomePMC to pick 5, 10 or 25 points. MultSqlString turns PMC
' exchanges into a per-mode SQL condition. QsoErrorString validates the exchange and rewrites
' zones as two digits, and CabrilloString builds the log export line. IsPMC shares OldExch and
' MyValidLookup as a one-entry cache, so repeated checks of the same text skip the database.
' Initialize must run before SentExch or CabrilloString, because it assigns api.
Namespace AlleRel.Net
Class CWWPMC
    Inherits IContest

    ''' <summary>
    ''' Last exchange text IsPMC examined, kept together with MyValidLookup as its cached verdict.
    ''' </summary>
    Private OldExch As String
    Private MyValidLookup As Boolean

    Friend Overrides ReadOnly Property MultWindowType As String
        Get

            Return "WWPMC"

        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("WWPMC", "World Wide Peace Messenger Contest", "WWPMC", "Both", 3, "Sect", "N/A", "N/A", 1, 1, "3.0")

        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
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


    ''' <summary>
    ''' A single multiplier kind is counted, and ScoreSummaryMultNames labels it "Mlt".
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    ''' <summary>
    ''' A zone exchange scores 5 and stores the zone in zn. For a valid PMC, own PMC "XYZ" receiving
    ''' "XYZ" scores 5, receiving any other PMC scores 10, and a station whose HomePMC fell back to
    ''' a zone such as "14" scores 25. Anything else scores 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim MyCallArea As String

        MyCallArea = HomePMC()

        ComputePoints = 0
        If IsCQ(c.exchange1) Then
            c.zn = CInt(c.exchange1)
            c.sect = ""
            ComputePoints = 5
        ElseIf IsPMC(c.Exchange1) Then
            c.sect = c.Exchange1
            If MyCallArea = c.Exchange1 Then
                ComputePoints = 5
            ElseIf MyCallArea.Length = 3 Then
                ComputePoints = 10
            ElseIf IsCQ(MyCallArea) Then
                ComputePoints = 25
            End If
        End If
        Exit Function

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Exchange1.text.ToString
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "WWPMC"
    End Function

    ''' <summary>
    ''' Only PMCs act as multipliers: a zone exchange yields the marker "EXIT" instead of a
    ''' condition. Single quotes are doubled so a value such as O'X becomes the SQL literal 'O''X'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Dim cString As String

        If IsCQ(c.Exchange1) Then
            cString = "EXIT"
        Else
            cString = "Exchange1  = '" & Replace(CStr(c.Exchange1), "'", "''") & "'"
            cString = cString & " and Mode = '" & Replace(CStr(c.Mode), "'", "''") & "'"
        End If

        Return cString

    End Function

    ''' <summary>
    ''' Besides reporting errors, this rewrites a valid zone in place, so "5" is stored as "05".
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim t As String = ""

        If Len(c.Exchange1) = 0 Then
            t = "Empty exchange"
        Else
            If Not (IsCQ(c.Exchange1) Or IsPMC(c.Exchange1)) Then
                t = "Invalid PMC or CQ zone"
            End If
        End If

        If IsCQ(c.Exchange1) Then
            c.Exchange1 = Format(Val(c.Exchange1), "00")
        End If

        Return t

    End Function

    ''' <summary>
    ''' A numeric sent exchange means the station has no PMC and uses its own CQ zone. Otherwise the
    ''' lookup result is trusted only if it is three characters long, and any other result also
    ''' falls back to the zone.
    ''' </summary>
    Private Function HomePMC() As String

        Dim t As String
        Dim Lookup As String

        t = AlleRelCommon.Station.CurrentContestInstance.SentExchange

        If IsNumeric(t) Then
            Return AlleRelCommon.Station.CQZone
        Else
            Lookup = DBSupport.ValidateInLookup("WWPMC", t, "", False)
            If (Lookup.Length = 3) Then
                Return Lookup
            Else
                Return AlleRelCommon.Station.CQZone
            End If

        End If

    End Function
    ''' <summary>
    ''' A null, empty or non-three-character value fails immediately and still updates the cache. A
    ''' value equal to OldExch returns the cached verdict without querying the lookup table.
    ''' Exceptions go to HandleError and count as not a PMC.
    ''' </summary>
    Private Function IsPMC(ByRef ExchStr As String) As Boolean
        Try
            If String.IsNullOrEmpty(ExchStr) OrElse ExchStr.Length <> 3 Then
                MyValidLookup = False
                OldExch = ExchStr
                Return False
            End If
            If OldExch = ExchStr Then
                Return MyValidLookup
            End If
            MyValidLookup = DBSupport.ValidateInLookup("WWPMC", ExchStr, "", False).Length = 3
            OldExch = ExchStr
            Return MyValidLookup
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' The range is inclusive, so "1" and "40" pass, while "0", "41" and non-numeric text fail.
    ''' </summary>
    Private Function IsCQ(ByRef exchange As String) As Boolean

        If Not IsNumeric(exchange) Then
            Return False
        End If
        If CDbl(exchange) < 1 Or CDbl(exchange) > 40 Then
            Return False
        End If

        Return True

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    ''' <summary>
    ''' Defines the log columns for this contest, each paired with a display width.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim Loginfo As LogItems = CType(CObj_Renamed, LogItems)

        Loginfo.Add(LogItem.LogItemNameType.Timestamp, 1500)
        Loginfo.Add(LogItem.LogItemNameType.CallSign, 1200)
        Loginfo.Add(LogItem.LogItemNameType.Frequency, 900)
        Loginfo.Add(LogItem.LogItemNameType.SentReport, 500)
        Loginfo.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        Loginfo.Add(LogItem.LogItemNameType.Exchange1, 600)
        Loginfo.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        Loginfo.Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv   PMC(CqZone)"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim EntryWindowItems As LogItems = CType(CObj_Renamed, LogItems)

        EntryWindowItems.Add(LogItem.LogItemNameType.SNTText, 600)
        EntryWindowItems.Add(LogItem.LogItemNameType.RCVText, 600)
        EntryWindowItems.Add(LogItem.LogItemNameType.Exchange1Text, 1380)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    ''' <summary>
    ''' When the exchange box is empty, it is first filled from the Exchange1 previously logged for
    ''' this callsign. Numeric values are shown without padding, so "05" becomes "5". If the box is
    ''' still empty and a callsign exists, the country's CQ zone is used unless it is 0.
    ''' SetForOverwrite lets the operator simply type over the suggestion.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        Dim TempStr As String = ""
        Dim t As Short


        ''If exchange is empty see if we have this exchange in the database.
        If ExchTextBox.Text.length = 0 Then

            TempStr = DBSupport.GetColumn(c.CallSign, "Exchange1")

            If TempStr.Length > 0 Then

                If IsNumeric(TempStr) Then
                    ExchTextBox.Text = Format(Val(TempStr), "0")
                Else
                    ExchTextBox.Text = TempStr
                End If
                Station.FocusWindow.SetForOverwrite(ExchTextBox, "")
            End If
        End If

        If ExchTextBox.Text.length = 0 AndAlso Len(c.CallSign) <> 0 Then
            t = CShort(c.Country.CQZone)
            If t <> 0 Then
                ExchTextBox.Text = t.ToString
                Station.FocusWindow.SetForOverwrite(ExchTextBox, "")
            End If
        End If

    End Sub


    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    ''' <summary>
    ''' Reports Major.Minor.Revision, leaving out the build component.
    ''' </summary>
    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "PMC abbr. or CQZone"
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

    ''' <summary>
    ''' Weekday with vbSaturday counts Saturday as 1, so subtracting it and adding 1 lands on the
    ''' Saturday on or before dte, and the extra 0.5 day gives 12:00. A Sunday date yields the
    ''' previous day at noon, while a Friday date goes back six days.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + 0.5)
    End Function
    ''' <summary>
    ''' The contest lasts exactly 24 hours, from Saturday noon to Sunday noon.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.OncePerBandAndMode
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        UsesWAECountries = False

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        Return "EXIT"

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Return "EXIT"

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        SetSentTimeForContact = ""

    End Function

    ''' <summary>
    ''' Only the first multiplier count matters, so 200 points with 15 multipliers scores 3000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        Return CDec(PointTotal * Mult1Count)

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "Mlt"

    End Function

    ''' <summary>
    ''' Fields are added in this order, each run through api.StrPad: own call (width 13), sent
    ''' report (3), the last space-separated token of the sent exchange (4), received call (13) and
    ''' received report (3). The received exchange follows unpadded unless it is a zone, which is
    ''' right-aligned in three characters, so "5" becomes "  5".
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim ReturnString As String
        Dim StringValue As String

        ReturnString = api.StrPad(api.MyCall, 13) & api.StrPad(c.SNT, 3)

        StringValue = LastToken(api.ContestSentExch, " ")
        ReturnString &= api.StrPad(StringValue, 4)

        ReturnString &= api.StrPad(c.Callsign, 13) & api.StrPad(c.RCV, 3)

        StringValue = c.Exchange1
        If IsCQ(StringValue) Then
            StringValue = Strings.Right(Strings.Space(2) & Format(Val(StringValue), "0"), 3)
        End If
        ReturnString &= StringValue

        Select Case api.OperatorCategory
            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    ' Run1Run2 is reduced by one before it is appended to the line.
                    ReturnString &= c.Run1Run2 - 1
                End If
                If api.IsMultiMulti Then
                    ReturnString &= c.ContactNetworkedCompNr
                End If
        End Select

        CabrilloString = ReturnString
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

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
