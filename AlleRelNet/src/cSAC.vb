' Scores and validates contacts for the Scandinavian Activity Contest in its CW and SSB forms,
' switching most rules on whether the operator's own country prefix is in the IsSACPrefix list.
' Stations inside that list score and multiply on other countries. Stations outside it score and
' multiply on SAC call areas built by SACcallarea and checked through ValidateViaLookup into
' c.Sect. Initialize must run first, because the scoring, multiplier, validation and layout
' methods all read the home prefix or continent through api.
Namespace AlleRel.Net
Friend Class cSAC
    Inherits IContest

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "SAC"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef Interface_Renamed As ContestPlugInAPI)

        ' Every later call through api depends on this assignment, so nothing else works before
        ' Initialize.
        api = Interface_Renamed

        ' Registers the CW and SSB variants with identical arguments apart from the key, titles
        ' and mode.
        api.AddChgContest("SACCW", "Scandinavian Activity Contest, SAC - CW", "SAC-CW", "CW", 2, "CountryPrefix", "N/A", "N/A", 2, 3, "3.0")

        api.AddChgContest("SACSSB", "Scandinavian Activity Contest, SAC - SSB", "SAC-SSB", "SSB", 2, "CountryPrefix", "N/A", "N/A", 2, 3, "3.0")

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
        Return 1
    End Function

    ''' <summary>
    ''' Points depend on which side each station is on. SAC home: a SAC contact scores 0, Europe
    ''' scores 2, elsewhere 3. Non-SAC home: only SAC contacts score, 1 from Europe, and from
    ''' outside Europe 1 at 14000 or above and 3 below. For example, a non-European station working
    ''' SAC at 7000 gets 3. Contacts between two stations on the same side score 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0

        If IsSACPrefix(api.MyCountryPrefix()) Then
            If IsSACPrefix(c.CountryPrefix) = True Then
                ComputePoints = 0
            Else
                If c.Country.Continent = "EU" Then
                    ComputePoints = 2
                Else
                    ComputePoints = 3
                End If
            End If
        Else
            If IsSACPrefix(c.CountryPrefix) Then
                If api.MyContinent = "EU" Then
                    ComputePoints = 1
                Else
                    If c.Freq >= 14000 Then
                        ComputePoints = 1
                    Else
                        ComputePoints = 3
                    End If
                End If
            End If
        End If
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' A two-character report gets an extra space so that "59" and "599" line up, giving "59
        ' 0012" and "599 0012".
        If Len(c.RCV) = 2 Then
            RcvdExch = c.RCV & "  " & Format(c.NR, "0000")
        Else
            RcvdExch = c.RCV & " " & Format(c.NR, "0000")
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = Format(c.SentNR, "0000")
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String
        Return "SAC"
    End Function

    ''' <summary>
    ''' Builds a SQL filter for the first multiplier, with single quotes doubled so the value stays
    ''' a valid literal. A SAC home station counts each non-SAC country prefix, and a non-SAC
    ''' station counts each SAC call area held in Sect. Contacts that score no points return "EXIT"
    ''' instead of a filter.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        If (True = IsSACPrefix(api.MyCountryPrefix)) Then
            If (True = IsSACPrefix(c.CountryPrefix)) Then
                MultSqlString = "EXIT"
            Else
                MultSqlString = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
            End If
        Else
            If (True = IsSACPrefix(c.CountryPrefix)) Then
                MultSqlString = "Sect = '" & Replace(SACcallarea(c), "'", "''") & "'"
            Else
                MultSqlString = "EXIT"
            End If
        End If
    End Function

    ''' <summary>
    ''' A non-SAC home station must work a callsign whose call area passes the "SAC" lookup, and
    ''' this also stores the area in c.Sect for MultSqlString and logging. After that, a positive
    ''' number or any typed serial text is accepted. Only when both are missing is the contact
    ''' reported as "Invalid NR".
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""

        If IsSACPrefix(api.MyCountryPrefix()) Then
            If (c.NR > 0) Then Exit Function
            If (c.EnteredSerialNrText <> "") Then Exit Function
        Else
            c.Sect = api.ValidateViaLookup("SAC", SACcallarea(c))
            If Len(c.Sect) = 0 Then
                QsoErrorString = "Not a SAC Station"
                Exit Function
            End If


            If (c.NR > 0) Then Exit Function
            If (c.EnteredSerialNrText <> "") Then Exit Function
        End If
        QsoErrorString = "Invalid NR"


    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""

    End Function

    ''' <summary>
    ''' Column widths for the log view. The last exchange column follows the multiplier type: a
    ''' country prefix for SAC home stations, a section for the others.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)

        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.SentNR, 500)

        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.NR, 500)

        If IsSACPrefix(api.MyCountryPrefix()) Then
            [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 600)
        Else
            [CObj].Add(LogItem.LogItemNameType.Section, 600)
        End If

        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt    SentNr     Rcv    RcvNr"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.SNTText, 450)
        [CObj].Add(LogItem.LogItemNameType.SntNrText, 700)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 450)
        [CObj].Add(LogItem.LogItemNameType.RcvNrText, 700)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    ''' <summary>
    ''' Fills c.Sect as soon as the space key is pressed, using the same lookup as QsoErrorString.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        c.Sect = api.ValidateViaLookup("SAC", SACcallarea(c))
    End Sub


    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function


    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function


    ''' <summary>
    ''' Any pairing that ComputePoints scores as 0, such as SAC working SAC, counts as not workable.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = ComputePoints(c) > 0
    End Function
    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Needs an exact match with one of the listed strings. Anything else is false, including
    ''' longer prefixes or a different letter case.
    ''' </summary>
    Friend Function IsSACPrefix(ByRef aStr As String) As Boolean
        Select Case aStr
            Case "OH", "OH0", "OJ0", "SM", _
                 "LA", "JW", "JX", "OX", "OY", "TF", "OZ"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Weekday counted from Saturday gives Saturday = 1, so subtracting Weekday - 1 days moves back
    ''' to the Saturday on or before the date. Monday gives 3, which moves back two days. The 12
    ''' hours are then added to reach noon.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        'Saturday 12 Noon to Sunday 1200

        StartOfContest = DateAdd(DateInterval.Hour, 12, DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1))

    End Function
    ''' <summary>
    ''' An OLE date value of +1 is exactly 24 hours, which ends the contest Sunday noon.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        'Saturday 12 Noon to Sunday 1200

        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)


    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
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

    ''' <summary>
    ''' The score is points times the sum of all multiplier counts. For example, 100 points with 20,
    ''' 0 and 0 multipliers gives 2000. Only the first count is ever filled here, since the second
    ''' and third multiplier filters return "EXIT".
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function


    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' Serial numbers run separately on each band only for multi-multi entries.
        If Station.CurrentContestInstance.IsMultiMulti Then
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

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    Friend Function SACcallarea(ByRef c As Object) As String
        Dim I As Integer
        For I = 2 To Len(c.Callsign)
            If IsNumeric(Mid(c.Callsign, I, 1)) Then
                If IsNumeric(Right(c.countryprefix, 1)) Then
                    Return c.countryprefix
                Else
                    Return c.CountryPrefix & Mid(c.callsign, I, 1)
                End If
            End If
        Next I
        Return Left(c.CallSign, I)
    End Function

End Class
End Namespace
