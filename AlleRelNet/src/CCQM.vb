' Defines the contest rules for a CQ-M style contest, plugged into a host through the api handle
' that Initialize stores; Initialize must run before any method that reads api. ComputePoints
' gives each QSO 2 or 3 points from the two continents, and 3 for /MM calls. ComputeScore
' multiplies the point total by the multiplier count. MultSqlString builds the SQL filter for the
' single country-prefix multiplier, counted once per band, in which RA and RA9 count together and
' /MM stations never count. A separate group of helpers maps a callsign, or the operator's own
' call, to an oblast code and then to a numbered federal district, so IsSameFederalDistrict can
' compare two stations.
Namespace AlleRel.Net
Friend Class CCQM
    Inherits IContest

    ''' <summary>
    ''' Stays False from the constructor until the first EntryWindowInfo call sets it, so the
    ''' country-file warning appears at most once per instance.
    ''' </summary>
    Private DoItOnce As Boolean

    Sub New()
        DoItOnce = False
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' api must be stored first, because every later method that asks for MyContinent, MyCall
        ' or MyCountryPrefix reads it.
        api = interface_Renamed
        api.AddChgContest("CQM", "CQ-M International DX contest (May)", "CQ-M", "BOTH", 3, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0") 'once per band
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
        Return CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    ''' <summary>
    ''' Points come from the first matching rule: a callsign ending in "/MM" scores 3, a contact on
    ''' the same continent scores 2, an EU–AS pair in either direction scores 2, and any other
    ''' continent pair scores 3.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ComputePoints = 0

        If Right(c.Callsign, 3) = "/MM" Then
            ComputePoints = 3
        ElseIf c.Country.Continent = api.MyContinent Then
            ComputePoints = 2
        ElseIf c.Country.Continent = "EU" And api.MyContinent() = "AS" Then
            ComputePoints = 2
        ElseIf c.Country.Continent = "AS" And api.MyContinent() = "EU" Then
            ComputePoints = 2
        ElseIf c.Country.Continent <> api.MyContinent Then
            ComputePoints = 3
        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Exchange1 = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The "000" pattern pads to at least three digits, so 7 becomes "007" while 1234 stays
        ' "1234"; SentExch formats the sent number the same way.
        RcvdExch = Format(c.NR, "000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = Format(c.SentNR, "000")
    End Function


    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' Maritime-mobile contacts return "EXIT" instead of a filter, so they never produce a
        ' multiplier.
        If Right(c.Callsign, 3) = "/MM" Then
            MultSqlString = "EXIT"
            Exit Function
        End If
        ' RA and RA9 share one filter, so a contact with either prefix matches logged QSOs with
        ' both, and the two count as a single multiplier.
        If c.CountryPrefix = "RA" Or c.CountryPrefix = "RA9" Then
            MultSqlString = "(CountryPrefix = 'RA' OR CountryPrefix = 'RA9')"
        Else
            ' Single quotes are doubled so that a prefix containing an apostrophe still yields a
            ' valid SQL literal.
            MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End If
        ' Logged /MM calls are excluded from the match; for prefix "DL" the full result is
        ' "CountryPrefix = 'DL' and Call NOT LIKE '%/MM' ".
        MultSqlString = MultSqlString & " and Call NOT LIKE '%/MM' "

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Nummults reports one multiplier, so the second and third multiplier strings always
        ' return the "EXIT" marker.
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        ' An empty result means the QSO passes; the only check flags a received number of 0.
        QsoErrorString = ""
        If c.NR = 0 Then QsoErrorString = "Missing number"
    End Function
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        ' The host passes a LogItems collection typed as Object, and the cast fails if it is
        ' anything else; items are added in the order listed, each with its own numeric argument.
        Dim [CObj] As LogItems = DirectCast(CObj_Renamed, LogItems)

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1600)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 800)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.SentNR, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.NR, 500)
        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 600)
    End Sub


    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return " Snt         SntNR        Rcv        RcvNR"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems = DirectCast(CObj_Renamed, LogItems)

        [CObj].Add(LogItem.LogItemNameType.SNTText, 650)
        [CObj].Add(LogItem.LogItemNameType.SntNrText, 750)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 650)
        [CObj].Add(LogItem.LogItemNameType.RcvNrText, 850)

        Dim c As New CountryClass
        ' The country check runs on the first entry-window build only; later calls add the four
        ' fields and skip it.
        If Not DoItOnce Then
            DoItOnce = True
            Dim MsgText As String
            ' Resolves a fixed probe callsign with the currently loaded country data; if that data
            ' does not map it to "RA", the operator is told to load the CQ-M country file.
            c.FindCountry("UA1QQQ")
            If c.CountryPrefix <> "RA" Then
                ' Operators whose own prefix is one of the listed values get the Russian-language
                ' text; everyone else gets the English text.
                Select Case api.MyCountryPrefix
                    Case "UA", "UA2", "UA9", "EU", "UN", "ER"
                        MsgText = "Для данного контеста необходимо загрузить файл cty-CQM.dat в меню Tools/Import List from downloaded file. После окончания контеста и отправки отчета не забудьте переключиться обратно на wl_cty.dat файл!"
                    Case Else
                        MsgText = "For this contest you need country file cty-CQM.dat loaded. Go to Tools/Import List from downloaded file. Do not forget to switch back to wl_cty.dat after the contest!"
                End Select
                MsgBox(MsgText)
            End If
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' The box is filled from the stored Exchange1 value for this callsign only when it is
        ' empty, so anything the operator already typed is kept.
        If Len(ExchTextBox.Text) = 0 Then
            ExchTextBox.Text = DBSupport.GetColumn(CStr(c.Callsign), "Exchange1")
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Builds the version string from Major, Minor and Revision; the Build component is left
        ' out.
        Version = My.Application.Info.Version.Major & "." & _
                  My.Application.Info.Version.Minor & "." & _
                  My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with vbSaturday as the first day returns 1 for a Saturday, so subtracting it and
        ' adding 1 steps back to the Saturday on or before the date from uDate, and the added 0.5
        ' moves to 12:00. For a Monday, Weekday returns 3, so the net shift is 2 days back to
        ' Saturday noon.
        Return Date.FromOADate(CDate(AlleRelCommon.uDate(dte)).ToOADate - Weekday(dte, vbSaturday) + 1 + 0.5)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest is taken to last exactly one day (24 hours) from the computed start.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The three multiplier counts are summed before multiplying, so 150 points with 40
        ' multipliers scores 6000.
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

    ''' <summary>
    ''' Starts from True and clears it only in the innermost Case Else, so a listed prefix, an
    ''' "RI1AN" callsign or a qualifying "/ANT" callsign all return True.
    ''' </summary>
    Private Function IsMeRus() As Boolean
        IsMeRus = True
        Select Case api.MyCountryPrefix
            Case "RA", "R1N", "R4P", "R4S", "R4U", "R4W", "R4Y", "R6E", "R6I", "R6J", "R6P", "R6Q", "R6W", "R6X", "R6Y", "R2F", "RA9", "R9W", "R9X", "R9Z", "R0F", "R0O", "R0Q", "R0W", "R0Y", "R1MV", "R1FJ"
                IsMeRus = True
            Case Else
                ' The first two arms have empty bodies on purpose: matching one of them stops the
                ' Select and keeps the initial True.
                Select Case True
                    Case Left(api.MyCall, 5) = "RI1AN"
                    Case Right(api.MyCall, 4) = "/ANT" And (Left(api.MyCall, 1) = "R" Or IsMeRusU())
                    Case Else
                        IsMeRus = False
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Same rule as IsMeRus, applied to the contact's country prefix and callsign instead of the
    ''' operator's own.
    ''' </summary>
    Private Function IsRus(ByRef c As Object) As Boolean
        Dim CP As Object
        IsRus = True
        CP = c.Country.CountryPrefix
        Select Case CP
            Case "RA", "R1N", "R4P", "R4S", "R4U", "R4W", "R4Y", "R6E", "R6I", "R6J", "R6P", "R6Q", "R6W", "R6X", "R6Y", "R2F", "RA9", "R9W", "R9X", "R9Z", "R0F", "R0O", "R0Q", "R0W", "R0Y", "R1MV", "R1FJ"
                IsRus = True
            Case Else
                Select Case True
                    Case Left(c.Callsign, 5) = "RI1AN"
                    Case Right(c.Callsign, 4) = "/ANT" And (Left(c.Callsign, 1) = "R" Or IsRusU(c))
                    Case Else
                        IsRus = False
                End Select
        End Select
    End Function

    ''' <summary>
    ''' True only when the operator's call begins with "UA".
    ''' </summary>
    Private Function IsMeRusU() As Boolean  'If prefix is UA
        Dim CP As String
        IsMeRusU = True
        CP = Left(api.MyCall, 2)
        If CP <> "UA" Then
            IsMeRusU = False
        End If
    End Function

    Private Function IsRusU(ByRef c As Object) As Boolean  'If prefix is UA
        Dim CP As String
        IsRusU = True
        CP = Left(c.Callsign, 2)
        If CP <> "UA" Then
            IsRusU = False
        End If
    End Function

    ''' <summary>
    ''' Identical oblast codes return True at once, and that includes two empty codes. Otherwise
    ''' both codes go through FedDistForObl, and codes it does not list both map to 0, so they also
    ''' compare equal.
    ''' </summary>
    Friend Function IsSameFederalDistrict(ByRef c As Object) As Boolean
        Dim Oblast1 As String
        Dim Oblast2 As String
        Dim FD1 As Short
        Dim FD2 As Short

        Oblast1 = MyOblast()
        Oblast2 = OblastFor(c)
        IsSameFederalDistrict = True

        If Oblast1 = Oblast2 Then
            Exit Function
        End If

        FD1 = FedDistForObl(Oblast1)
        FD2 = FedDistForObl(Oblast2)

        If FD1 = FD2 Then
            IsSameFederalDistrict = True
        Else
            IsSameFederalDistrict = False
        End If

    End Function

    ''' <summary>
    ''' Prefixes "R2F", "R1MV" and "R1FJ" and Antarctic calls get fixed codes; any other callsign is
    ''' looked up in the OBLAST table by a two-character key.
    ''' </summary>
    Friend Function OblastFor(ByRef c As Object) As String
        Dim i As Short

        Select Case True
            Case c.Country.CountryPrefix = "R2F" 'KA
                OblastFor = "KA" 'Kaliningrad
                Exit Function
            Case c.Country.CountryPrefix = "R1MV" 'MV
                OblastFor = "MV"
                Exit Function
            Case c.Country.CountryPrefix = "R1FJ" 'FJ
                OblastFor = "FJ"
                Exit Function
            Case Left(c.Callsign, 5) = "RI1AN"
                OblastFor = "AN" 'Antarctic
                Exit Function
            Case Right(c.Callsign, 4) = "/ANT" And (Left(c.Callsign, 1) = "R" Or IsRusU(c))
                OblastFor = "AN"
                Exit Function
            ' A callsign with a slash gets a lookup only when it ends in "/P", "/M" or "/A"; every
            ' other suffix returns an empty oblast.
            Case InStr(c.Callsign, "/") > 0
                If Not IsPortable1(c) Then
                    OblastFor = "" 'No Oblast
                    Exit Function
                End If
                ' When the fourth character from the end is also a slash, as in "UA3ABC/9/P", no
                ' oblast is returned.
                If Mid(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then '2 character portable indicator
                    OblastFor = "" 'No Oblast
                    Exit Function
                End If
                ' Scans for the first digit; the loop leaves i at that position, so "UA3ABC"
                ' yields the key "3A".
                For i = 1 To Len(c.Callsign)
                    If IsNumeric(Mid(c.Callsign, i, 1)) Then Exit For
                Next
                OblastFor = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
            Case Else
                For i = 1 To Len(c.Callsign)
                    If IsNumeric(Mid(c.Callsign, i, 1)) Then Exit For
                Next
                OblastFor = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
        End Select

    End Function

    ''' <summary>
    ''' Applies the same steps as OblastFor to the operator's own call and country prefix taken from
    ''' api.
    ''' </summary>
    Friend Function MyOblast() As String
        Dim i As Short

        Select Case True
            Case api.MyCountryPrefix = "R2F" 'KA
                MyOblast = "KA" 'Kaliningrad
                Exit Function
            Case api.MyCountryPrefix = "R1MV" 'MV
                MyOblast = "MV"
                Exit Function
            Case api.MyCountryPrefix = "R1FJ" 'FJ
                MyOblast = "FJ" 'Franz josef
                Exit Function
            Case Left(api.MyCall, 5) = "RI1AN"
                MyOblast = "AN" 'Antarctic
                Exit Function
            Case Right(api.MyCall, 4) = "/ANT" And (Left(api.MyCall, 1) = "R" Or IsMeRusU())
                MyOblast = "AN"
                Exit Function
            Case InStr(api.MyCall, "/") > 0
                If Not IsMePortable1() Then
                    MyOblast = "" 'No Oblast
                    Exit Function
                End If
                If Mid(api.MyCall, Len(api.MyCall) - 3, 1) = "/" Then '2 character portable indicator
                    MyOblast = "" 'No Oblast
                    Exit Function
                End If
                For i = 1 To Len(api.MyCall)
                    If IsNumeric(Mid(api.MyCall, i, 1)) Then Exit For
                Next
                MyOblast = DBSupport.ValidateInLookup("OBLAST", Mid(api.MyCall, i, 2), "", False)
            Case Else
                For i = 1 To Len(api.MyCall)
                    If IsNumeric(Mid(api.MyCall, i, 1)) Then Exit For
                Next
                MyOblast = DBSupport.ValidateInLookup("OBLAST", Mid(api.MyCall, i, 2), "", False)

        End Select

    End Function
    ''' <summary>
    ''' Only the exact two-character endings "/P", "/M" and "/A" count as portable; IsMePortable1
    ''' applies the same test to the operator's call.
    ''' </summary>
    Friend Function IsPortable1(ByRef c As Object) As Boolean
        Select Case Right(c.Callsign, 2)
            Case "/P", "/M", "/A"
                Return True
            Case Else
                Return False
        End Select
    End Function
    Friend Function IsMePortable1() As Boolean
        Select Case Right(api.MyCall, 2)
            Case "/P", "/M", "/A"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Maps an oblast code to a district number from 1 to 8, and any code not listed, including an
    ''' empty one, stays 0.
    ''' </summary>
    Friend Function FedDistForObl(ByRef Oblast As Object) As Short

        FedDistForObl = 0

        Select Case Oblast
            Case "HK", "EA", "SL", "MG", "AM", "CK", "PK", "YA", "KY", "KT"
                FedDistForObl = 1
            Case "NN", "SA", "PE", "SR", "UL", "KI", "TA", "MR", "MD", "UD", "CU", "PM", "OB", "BA"
                FedDistForObl = 2
            Case "SP", "LO", "KL", "AR", "NO", "VO", "NV", "PS", "MU", "KA", "KO"
                FedDistForObl = 3
            Case "AB", "UO", "TO", "OM", "NS", "KE", "AL", "GA", "KK", "TM", "EV", "BU", "IR", "CT", "HA", "TU"
                FedDistForObl = 4
            Case "CB", "SV", "HM", "TN", "YN", "KN"
                FedDistForObl = 5
            Case "MA", "MO", "OR", "LP", "TV", "--", "SM", "YR", "KS", "TL", "VR", "TB", "RA", "IV", "VL", "KU", "KG", "BR", "BO"
                FedDistForObl = 6
            Case "VG", "KR", "KM", "RO", "AO", "AD", "RK", "SE"
                FedDistForObl = 7
            Case "KC", "ST", "SO", "CN", "IN", "DA", "KB"
                FedDistForObl = 8
        End Select

    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub


End Class
End Namespace
