' Contest rules for two Thracian Rose Club events: Initialize registers a DX variant and a DIGI
' variant, and the other overrides supply scoring, exchange handling, QSO checks, log layout and
' Cabrillo lines. SetRcvdExch stores the received exchange in Sect, and most later rules depend on
' whether Sect equals "TRC". IsMeTRC works out membership again from the sent exchange on every
' call, so points and Cabrillo output follow any edit to that exchange. Multipliers are countries,
' plus countries among TRC contacts, and ComputeScore adds them together.
Imports AlleRel.Net

Namespace AlleRel.Net
Friend Class CTRCDX
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef Interface_Renamed As ContestPlugInAPI)
        ' Api must be assigned before AddChgContest is called, and before any other override that
        ' reads Api runs.
        Api = Interface_Renamed
        Api.AddChgContest("TRCDX", "Bulgaria, Thracian Rose Club - TRCDX", "TRCDX", "Both", 3, _
                          "CountryPrefix", "CountryPrefix", "N/A", 2, 1, "3.0")
        Api.AddChgContest("TRCDIGI", "Bulgaria, Thracian Rose Club - TRC DIGI", "TRC-DIGI", "RTTY", 3, _
                          "CountryPrefix", "CountryPrefix", "N/A", 2, 1, "3.0")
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
        Return 2
    End Function

    ''' <summary>
    ''' Points depend on membership on both sides: a TRC contact is worth 10 to a non-member but
    ''' only 1 to a member, and any other contact scores 1 on the operator's own continent and 2
    ''' elsewhere.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim ThisContactWorkedSame As Object
        ComputePoints = 1
        If c.Sect = "TRC" Then
            If IsMeTRC() Then
                ComputePoints = 1
            Else
                ComputePoints = 10
            End If
        Else
            ' ThisContactWorkedSame is an Object that holds the Boolean result of comparing the
            ' contact's continent with the operator's.
            ThisContactWorkedSame = c.Country.Continent = Api.MyContinent
            If ThisContactWorkedSame = True Then
                ComputePoints = 1
            ElseIf ThisContactWorkedSame = False Then
                ComputePoints = 2
            End If
        End If

    End Function

    ''' <summary>
    ''' The same text feeds both fields: "15" gives IARUZone 15 and Sect "15", while "TRC" gives
    ''' Sect "TRC" and IARUZone 0, because Val stops at the first non-numeric character.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect()
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' A numeric sent exchange is zero-padded to two digits, so "7" is sent as "07"; any other
        ' text, such as one containing TRC, is returned unchanged.
        If IsNumeric(Api.ContestSentExch()) Then Return Format(CInt(Api.ContestSentExch()), "00")
        Return Api.ContestSentExch()
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "ITUZ"
    End Function

    ''' <summary>
    ''' The first multiplier is counted per country prefix of the contact.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        MultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
    End Function

    ''' <summary>
    ''' The second multiplier counts countries only among contacts whose Sect is "TRC"; every other
    ''' contact returns "EXIT" instead of a condition.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        If c.Sect = "TRC" Then
            MultSqlString2 = "Sect = 'TRC' and " & "CountryPrefix = '" & c.CountryPrefix & "'"
        Else
            MultSqlString2 = "EXIT"
        End If
    End Function

    ''' <summary>
    ''' The checks run in order and the last message assigned wins. A zero serial skips every other
    ''' check. Otherwise a non-empty Sect other than "TRC" is flagged, and in a contest whose name
    ''' ends in "DIGI" a mode other than RTTY or PSK63 replaces that message.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If c.NR = 0 Then
            QsoErrorString = "Invalid serial #"
        Else
            If c.Sect <> "" Then
                If c.Sect <> "TRC" Then
                    QsoErrorString = "Invalid ID, need TRC"
                End If
            End If
            If Right(Station.CurrentContest.Name, 4) = "DIGI" Then
                If Not (c.Mode = "RTTY" Or c.Mode = "PSK63") Then
                    QsoErrorString = "Wrong Mode!! Only RTTY/PSK63"
                End If
            End If
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim x As LogItems
        x = CObj_Renamed
        x.Add(LogItem.LogItemNameType.Timestamp, 1500)
        x.Add(LogItem.LogItemNameType.CallSign, 1200)
        x.Add(LogItem.LogItemNameType.Frequency, 900)
        x.Add(LogItem.LogItemNameType.Mode, 500)
        x.Add(LogItem.LogItemNameType.SentReport, 500)
        x.Add(LogItem.LogItemNameType.SentNR, 500)
        x.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        x.Add(LogItem.LogItemNameType.NR, 500)
        x.Add(LogItem.LogItemNameType.Section, 600)
        x.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        x.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        x.Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    ''' <summary>
    ''' The header labels the five entry fields that EntryWindowInfo adds, in the same order, with
    ''' Exchange1 shown as NR.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = " Snt       SentNr     Rcv       NR   TRC"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim x As LogItems
        x = CObj_Renamed
        x.Add(LogItem.LogItemNameType.SNTText, 600)
        x.Add(LogItem.LogItemNameType.SntNrText, 600)
        x.Add(LogItem.LogItemNameType.RCVText, 600)
        x.Add(LogItem.LogItemNameType.Exchange1Text, 600)
        x.Add(LogItem.LogItemNameType.SectionText, 500)
    End Sub

    ''' <summary>
    ''' Exchange1 supplies the received serial c.NR, which QsoErrorString requires to be non-zero.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsNumeric(ExchTextBox.Text) = True Then
            'While typing it still may be not numeric
            c.NR = Val(ExchTextBox.Text)
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "#"

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True

    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return "This contest is using Categories that are not listed in the Cabrillo" & _
            " Specification. Please correct them manually before submitting your log. For TRC " & _
             "members: add 'CATEGORY-OVERLAY: TRC' line."
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    ''' <summary>
    ''' With Saturday as the first day, Weekday returns 1 for Saturday up to 7 for Friday.
    ''' Subtracting it and adding 1 steps back to the Saturday on or before the day returned by
    ''' uDate, and 0.25 of a day adds 06:00. A Monday has weekday 3, so it moves back 2 days.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Return DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.25)
    End Function

    ''' <summary>
    ''' The same arithmetic with 2 added lands on the Sunday after that Saturday, and 0.75 of a day
    ''' gives 18:00, so with StartOfContest the window runs from Saturday 06:00 to Sunday 18:00.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        Return DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 2 + 0.75)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.OncePerBandAndMode
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' Multiplier counts are added, not multiplied together: 200 points with 40 countries and 6 TRC
    ''' countries score 200 × 46 = 9200.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,TRC"
    End Function

    ''' <summary>
    ''' Calls go through StrPad with width 13 and reports with width 3, and serials are formatted to
    ''' three digits. TRC is appended straight onto a serial with no space, so a member's own serial
    ''' 7 becomes "007TRC". On the received side, TRC is added only when Sect is "TRC".
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim temp As String
        temp = Api.StrPad(Api.MyCall, 13)
        temp = temp & Api.StrPad(c.SNT, 3)
        If IsMeTRC() Then
            temp = temp & Format(c.SentNR(), "000") & "TRC"
        Else
            temp = temp & Format(c.SentNR(), "000")
        End If
        temp = temp & " "
        temp = temp & Api.StrPad(c.Callsign, 13)
        temp = temp & Api.StrPad(c.RCV, 3)
        temp = temp & Format(c.NR(), "000")
        If c.Sect = "TRC" Then temp = temp & "TRC"
        CabrilloString = temp
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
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
    ''' Membership holds only when the last space-separated token that LastToken returns from the
    ''' sent exchange is exactly "TRC". ComputePoints and CabrilloString call this on every use.
    ''' </summary>
    Private Function IsMeTRC() As Boolean
        IsMeTRC = True
        Dim CurrentExchString As String
        CurrentExchString = LastToken(Api.ContestSentExch, " ")
        If CurrentExchString <> "TRC" Then IsMeTRC = False
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
