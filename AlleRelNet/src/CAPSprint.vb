' Contest plugin for the Asia Pacific Sprint in CW and SSB. Initialize stores the host api and
' registers both contest variants; QsoErrorString, IsWorkable and ComputePoints rely on that
' stored api afterwards. QsoErrorString and IsWorkable apply the same rule, built from IsAPMult
' and IsUA0Prefix. If the operator's own station is Asia-Pacific, any contact counts and only a
' missing serial is flagged. Otherwise only Asia-Pacific contacts are accepted. The single
' multiplier is the WPX prefix, counted once per contest, and the contest window runs from the
' Saturday on or before a date to two days later.
Namespace AlleRel.Net
Friend Class CAPSprint
    Inherits IContest


#Region "Contestwide Routines"

    Public Sub New()

    End Sub

   
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' The api reference must be stored before any other override that calls it, such as
        ' ComputePoints, QsoErrorString or IsWorkable, is used.
        api = interface_Renamed
        api.AddChgContest("APSCW", "Asia Pacific Sprint CW", "AP-Sprint-CW", "CW", 2, "WPXprefix", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("APSSSB", "Asia Pacific Sprint SSB", "AP-Sprint-SSB", "SSB", 2, "WPXprefix", "N/A", "N/A", 1, 1, "3.0")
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

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ' Each contact scores whatever per-contact value the host api reports; the contact itself
        ' is not inspected.
        Return api.ContestPointsPerContact()

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The "000" format pads the serial to at least three digits, so 7 becomes "007", while
        ' 1234 stays "1234".
        Return Format(c.NR, "000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Format(c.SentNR, "000")
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String
        Return "PFX"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Builds a SQL condition matching contacts with the same WPX prefix. Appending "" turns a
        ' Nothing prefix into an empty string, and each single quote is doubled so it stays inside
        ' the literal.
        Return "WPXPrefix = '" & Replace(c.WPXPrefix & "", "'", "''") & "'"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
     
        ' VB's Or evaluates both sides, so both checks always run. The operator counts as
        ' Asia-Pacific by country prefix, or by a Russian zero-district WPX prefix derived from
        ' the operator's own call.
        If IsAPMult(api.MyCountryPrefix()) Or IsUA0Prefix(AlleRelCommon.WpxPrefixFromCall(api.MyCall)) Then

            ' An Asia-Pacific operator may work anyone, so the only check left is a serial number
            ' of zero.
            If c.NR = 0 Then
                QsoErrorString = "Missing Serial Number!"
            End If

        Else

            ' Outside Asia-Pacific, the contacted station must pass the same two tests, applied to
            ' its country prefix and WPX prefix.
            Select Case IsAPMult(c.CountryPrefix) Or IsUA0Prefix(c.WPXPrefix)
                Case True
                    If c.NR = 0 Then
                        QsoErrorString = "Missing Serial Number!"
                    End If

                Case False
                    QsoErrorString = "Non Asia-Pacific Station!"
                Case Else
            End Select

        End If
    End Function

Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
    Return ""
End Function


    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Each Add pairs a log column with a width value; the WPXPrefix and IsMultiplier1 columns
        ' expose the multiplier data used by MultSqlString and ComputeScore.
        Dim Items As LogItems = CObj_Renamed
        Items.Add(LogItem.LogItemNameType.Timestamp, 1500)
        Items.Add(LogItem.LogItemNameType.CallSign, 1200)
        Items.Add(LogItem.LogItemNameType.Frequency, 900)
        Items.Add(LogItem.LogItemNameType.Mode, 500)
        Items.Add(LogItem.LogItemNameType.SentNR, 600)
        Items.Add(LogItem.LogItemNameType.NR, 600)
        Items.Add(LogItem.LogItemNameType.WPXPrefix, 600)
        Items.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        Items.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    SentNr     Rcv    RcvNr"
    End Function

#End Region

#Region "EntryWindowDriverRoutines"

    ' This sub is called any time a new entry window is created.  We
    ' use it to customize the number and size of fields used for contest

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        ' Each Add pairs an entry-window field with a width value, giving sent and received report
        ' boxes plus sent and received serial number boxes.
        Dim Items As LogItems = CObj_Renamed
        Items.Add(LogItem.LogItemNameType.SNTText, 450)
        Items.Add(LogItem.LogItemNameType.SntNrText, 700)
        Items.Add(LogItem.LogItemNameType.RCVText, 450)
        Items.Add(LogItem.LogItemNameType.RcvNrText, 700)
    End Sub

 
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

#End Region

#Region "Generic Log Routines"

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

#End Region

    Friend Overrides Function Version() As String
        ' The version string uses the Major, Minor and Revision fields and leaves out the Build
        ' field.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

#Region "Spot Routines"
    'This function returns a string to """spot""" a contact

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""
    End Function
#End Region

#Region "Export Routines"
    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function

#End Region

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' Mirrors QsoErrorString: an Asia-Pacific operator finds every station workable, while any
        ' other operator can only work Asia-Pacific stations.
        If IsAPMult(api.MyCountryPrefix()) Or IsUA0Prefix(AlleRelCommon.WpxPrefixFromCall(api.MyCall)) Then
            Return True
        Else
            Return IsAPMult(c.CountryPrefix) Or IsUA0Prefix(c.WPXPrefix)
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Exact string match against a fixed list of Asia-Pacific country prefixes; a prefix must
    ''' appear exactly as listed to count.
    ''' </summary>
    Friend Function IsAPMult(ByRef aStr As String) As Boolean
        Select Case aStr

            Case "3D2", "4W", "1S", "9M0", "9M2", "9M6", "9M8", "9V", "BV", "BV9", "BY", "BS", "C2", "DU", "FK", "FW",
                "H4", "HL", "HS", "JA", "JD/O", "JD/M", "KH2", "KH9", "KH0", "P29", "T2", "T30", "T33", "T8", "UA0", "V6",
                "V7", "V8", "VK1", "VK2", "VK3", "VK4", "VK5", "VK6", "VK7", "VK8", "VK9L", "VK9M", "VK9N", "VK9W", "VR",
                "XU", "XV", "3W", "XX9", "YB", "YJ", "ZL", "ZL9"
                Return True

            ' These prefixes return False explicitly, just as any unlisted prefix does through
            ' Case Else.
            Case "VK9C", "VK9X", "VK9Y", "ZL7", "ZL8"
                Return False
            Case Else
                IsAPMult = False
        End Select

    End Function

    ''' <summary>
    ''' Recognises Russian zero-district WPX prefixes of the forms U?0 and R?0, such as "UA0" or
    ''' "RZ0", plus the bare "U0" and "R0". Any other string gives False.
    ''' </summary>
    Friend Function IsUA0Prefix(ByRef aStr As String) As Boolean
        Select Case aStr
            Case "UA0", "UB0", "UC0", "UD0", "UE0", "UF0", "UG0", "UH0", "UI0", "U0"
                Return True
            Case "RA0", "RB0", "RC0", "RD0", "RE0", "RF0", "RG0", "RH0", "RI0", "RJ0", "RK0", "RL0", "RM0", "RN0", "RO0", "RP0", "RQ0", "RR0", "RS0", "RT0", "RU0", "RV0", "RW0", "RX0", "RY0", "RZ0", "R0"
                Return True
            Case Else
                Return False
        End Select

    End Function


   
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Formatting to yyyy-MM-dd and converting back removes the time of day. Weekday with a
        ' Saturday start gives 1 for Saturday up to 7 for Friday, so weekday minus one days are
        ' subtracted. For example, a Monday gives 3, and stepping back two days lands on Saturday
        ' at midnight.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Two OA-date days after the start, for example Saturday midnight to Monday midnight.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        ' Every multiplier number m is counted once per contest, never once per band or mode.
        IsMultPer = MultPer.OncePerContest
        Return IsMultPer

    End Function
#Region "MinimumOffTime"
    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function
#End Region
  
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Nummults reports a single multiplier, so only MultSqlString carries a real condition;
        ' the second and third return the literal "EXIT".
        Return "EXIT"
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function
  
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Score is points times the sum of all three multiplier counts. With only prefixes
        ' counting, 120 points and 45 prefixes give 120 × (45 + 0 + 0) = 5400.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "WPX"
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

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Prefix"
        End Get
    End Property

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

End Class

End Namespace
