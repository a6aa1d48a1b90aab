' Contest plug-in that defines scoring and logging rules for an Oceania DX contest in CW and SSB
' modes. Initialize stores the host API in api, which IsMeOceania and IsQsoNumbersByBand query
' later, so Initialize must run before those are used. Each contact gets band-based points from
' ComputePoints and one WPX-prefix multiplier from MultSqlString, counted once per band.
' ComputeScore then multiplies the point total by the multiplier count. Whether a contact scores
' depends on whether either station is in Oceania, judged by continent code OC or the 9M7 prefix.
Option Explicit On


Namespace AlleRel.Net
    Friend Class COceania
        Inherits IContest
        Public Sub New()

        End Sub

        Friend Overrides ReadOnly Property MultWindowType() As String
            Get
                Return "Section"
            End Get
        End Property

        ''' <summary>
        ''' The host interface is kept in api for the private helpers and IsQsoNumbersByBand, so
        ''' these must not be called before this runs.
        ''' </summary>
        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            api = interface_Renamed
            ' Registers the CW and SSB variants with the same settings apart from their
            ' identifiers, titles and mode, both naming WPXPrefix as the multiplier field.
            api.AddChgContest("OceaniaCW", "Oceania DX  CW", "Oceania-DX-CW", "CW", CShort(2), "WPXPrefix", "N/A", "N/A", 2, 2, "3.0")
            api.AddChgContest("OceaniaSSB", "Oceania DX SSB", "Oceania-DX-SSB", "SSB", CShort(2), "WPXPrefix", "N/A", "N/A", 2, 2, "3.0")
            UsesDigitalTimeRoutine = False
        End Sub

        Friend Overrides Function IsShowMyCountryStations() As Boolean
            'Region "IsShowMyCountryStations"
            Return True
        End Function

        Friend Overrides Function IsShowWARCBands() As Boolean
            Return False
        End Function

        Friend Overrides Function ZoneType() As String
            'Region "ZoneType"
            Return "CQ"
        End Function

        Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
            'Region "SetSentExch"
            Return CStr(aStr)
        End Function

        Friend Overrides Function IsCQZoneMultContest() As Boolean
            'Region "IsCQZoneMultContest"
            Return False
        End Function

        Friend Overrides Function Nummults() As Short
            'Region "Nummults"
            Return 1
        End Function

        ''' <summary>
        ''' A contact scores only if this station or the other station counts as Oceania. The
        ''' conditions are joined with Or, not OrElse, so all three are evaluated and c.Country must
        ''' be present even when IsMeOceania already returned True.
        ''' </summary>
        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            'Region "ComputePoints"
            If IsMeOceania() Or c.Country.Continent = "OC" Or IsOceania(c) Then
                Dim myfreq As Object = c.Freq
                ' Range ends are inclusive and are checked in order. For example, Freq 7025 misses
                ' the first two ranges and matches the third, so it scores 5.
                If myfreq >= 1600.0 AndAlso myfreq <= 2000.0 Then
                    Return 20
                ElseIf myfreq >= 3500.0 AndAlso myfreq <= 4000.0 Then
                    Return 10
                ElseIf myfreq >= 7000.0 AndAlso myfreq <= 7500.0 Then
                    Return 5
                ElseIf myfreq >= 14000.0 AndAlso myfreq <= 14500.0 Then
                    Return 1
                ElseIf myfreq >= 21000.0 AndAlso myfreq <= 21500.0 Then
                    Return 2
                ElseIf myfreq >= 28000.0 AndAlso myfreq <= 29999.0 Then
                    Return 3
                Else
                    ' Any frequency outside these six ranges scores nothing, for example 10100,
                    ' which matches that WARC bands are not shown.
                    Return 0
                End If
            Else
                ' When neither station is in Oceania, the contact scores zero, which is the same
                ' result IsWorkable gives for such contacts.
                Return 0
            End If
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
            'Region "SetRcvdExch"
            Return
        End Sub

        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            'Region "RcvdExch"
            Return Format$(c.NR, "000")
        End Function

        Friend Overrides Function SentExch(ByRef c As Object) As String
            'Region "SentExch"
            Return Format$(c.SentNR, "000")
        End Function

        Friend Overrides Function SectionADIFName() As String
            Return "STATE"
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            'Region "MultSqlString"
            If IsMeOceania() Or c.Country.Continent = "OC" Or IsOceania(c) Then
                ' Appending an empty string turns a missing prefix into empty text, and doubling
                ' single quotes keeps the SQL literal intact. For example, prefix VK2 yields
                ' WPXPrefix = 'VK2'.
                Return "WPXPrefix = '" & Replace(CStr(c.WPXPrefix & ""), "'", "''") & "'"
            Else
                ' Contacts that cannot score return the EXIT marker, the same value the second and
                ' third multiplier queries always return.
                Return "EXIT"
            End If

        End Function

        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            'Region "MultSqlString2"
            Return "EXIT"
        End Function

        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            'Region "MultSqlString3"
            Return ("EXIT")
        End Function

        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            'Region "QsoErrorString"
            Dim outString As String = ""

            ' A serial number of zero is treated as not entered. Any non-zero value passes, and an
            ' empty result means no error.
            If c.NR = 0 Then
                outString = "Missing/Invalid Serial Number"
            End If
            Return outString
        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            'Region "CreateKeysSQLString"
            Return ("")
        End Function

        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            'Region "LogInfo"
            Dim myLogItems As LogItems = CType(CObj_Renamed, LogItems)

            With myLogItems
                ' Columns are added in display order, and each number is that column's width.
                .Add(LogItem.LogItemNameType.Timestamp, 1500)
                .Add(LogItem.LogItemNameType.CallSign, 1200)
                .Add(LogItem.LogItemNameType.Frequency, 900)
                .Add(LogItem.LogItemNameType.SentNR, 600)
                .Add(LogItem.LogItemNameType.NR, 600)
                .Add(LogItem.LogItemNameType.WPXPrefix, 600)
                .Add(LogItem.LogItemNameType.IsMultiplier1, 500)
                .Add(LogItem.LogItemNameType.Points, 500)
            End With
        End Sub

        Friend Overrides Function FrameText(ByRef c As Object) As String
            'Region "FrameText"
            Return (" Snt        SntNR        Rcv       RcvNR")
        End Function

        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            'Region "EntryWindowInfo"
            Dim myEntryWindowItems As LogItems = CType(CObj_Renamed, LogItems)

            With myEntryWindowItems
                .Add(LogItem.LogItemNameType.SNTText, 600)
                .Add(LogItem.LogItemNameType.SntNrText, 800)
                .Add(LogItem.LogItemNameType.RCVText, 600)
                .Add(LogItem.LogItemNameType.RcvNrText, 800)
            End With
        End Sub

        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
            'Region "Exchange1Changed"
            Return
        End Sub

        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
            'Region "SpacePressed"
            Return
        End Sub

        Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
            'Region "UpdateContactInfoFromContact"
            Return
        End Sub

        Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
            'Region "GenericLogInfo"
            Return
        End Sub

        ''' <summary>
        ''' Builds a major.minor.revision string from the assembly version and leaves out the build
        ''' number.
        ''' </summary>
        Friend Overrides Function Version() As String
            'Region "Version"
            Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Function

        Friend Overrides Function SpotInfo(ByRef c As Object) As String
            'Region "SpotInfo"
            Return ""
        End Function

        Friend Overrides Function CabrilloFormat() As Short
            Return 1
        End Function

        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            'Region "DefaultContestExchange"
            Return "#"
        End Function

        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            'Region "IsWorkable"
            If IsMeOceania() = True Then
                Return (True) 'Me in Oceania so all calls are workable.
            Else
                ' From outside Oceania, only stations that IsOceania accepts are workable.
                Return (IsOceania(c))
            End If
        End Function

        Friend Overrides Function SpecialInstructions() As String
            Return ("")
        End Function

        Friend Overrides Function DupeSqlString(ByRef c As Object) As String
            Return ("")
        End Function

        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
            ' Formatting to a date string drops the time of day. With Saturday as the first
            ' weekday, Weekday returns 1 for Saturday, so subtracting one less than that steps
            ' back to the same or the previous Saturday. Adding 0.25 day then sets 06:00. For
            ' example, a Monday gives 3, steps back 2 days, and returns Saturday 06:00.
            Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, Microsoft.VisualBasic.FirstDayOfWeek.Saturday) - 1) + 0.25)
        End Function

        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            ' The contest runs exactly one day, ending Sunday 06:00 when the start is Saturday
            ' 06:00.
            Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
        End Function

        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
            Return MultPer.Onceperband
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            Return (60) 'Minutes
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean
            Return True
        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            'region "SetSentTimeForContact"
            Return ""
        End Function

        ''' <summary>
        ''' Points are multiplied by the sum of all three multiplier counts. For example, 150 points
        ''' with 40 prefixes and the other counts at 0 gives 6000.
        ''' </summary>
        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            'Region "ComputeScore"
            Return CType(PointTotal * (Mult1Count + mult2Count + Mult3Count), Decimal)
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            Return ("Pfx")
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            Return ("")
        End Function

        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            Return ("")
        End Function

        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            ' Serial numbers run separately per band only for multi-multi and multi-two entries,
            ' and run continuously for every other category.
            If api.IsMultiMulti() Or api.IsMultiTwo() Then
                Return (True)
            Else
                Return (False)
            End If
        End Function

        Friend Overrides Function GenericPrintStringHeader() As String
            Return ("")
        End Function

        Friend Overrides Function MultiplierBands() As Short
            Return (kAllHFContestBands)
        End Function


        ''' <summary>
        ''' The operator counts as Oceania either by continent code or by a 9M7 WPX prefix derived
        ''' from the operator's own call.
        ''' </summary>
        Private Function IsMeOceania() As Boolean
            If api.MyContinent() = "OC" Then Return (True)
            Dim MyWPXPrefix As String = AlleRelCommon.WpxPrefixFromCall(api.MyCall())
            If MyWPXPrefix = "9M7" Then Return (True)
            Return (False)
        End Function

        ''' <summary>
        ''' Applies the same two tests to the contact's own continent and prefix fields.
        ''' ComputePoints and MultSqlString also check c.Country.Continent separately.
        ''' </summary>
        Private Function IsOceania(ByRef c As Object) As Boolean
            If c.continent = "OC" Then Return (True)
            If c.wpxprefix = "9M7" Then Return (True)
            Return (False)
        End Function

        Friend Overrides Sub CallsignChanged(ByRef c As Object)
            'Region "CallsignChanged"
            ' Do nothing here
        End Sub


        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
            'Do nothing
        End Sub
    End Class
End Namespace
