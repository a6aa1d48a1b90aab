' A contest plug-in that registers five contest variants with the host API and supplies their
' rules. Every rule method branches on api.ContestName. "EUAS-CHAMP" takes its own path:
' 6-character grids, distance points with per-band rules, and a score of points times grid
' multipliers. The other variants use 4-character grids, serial numbers, distance-tier points and
' a section bonus. Contacts arrive as late-bound objects, so members such as Sect, GridSquare and
' NR are resolved at run time. ComputePoints and MultSqlString write c.Sect from the grid, and
' that value then serves as the section multiplier key and the received exchange.
Option Strict Off
Option Explicit On

Imports AlleRel.Net.LogItem
Imports System.Data
Imports System.Data.SQLite

Namespace AlleRel.Net
Class CRFC
    Inherits IContest
    ''' <summary>
    ''' Set on the first call to EntryWindowInfo so that the country-file check and its prompt run
    ''' at most once per instance of this class.
    ''' </summary>
    Dim DoItOnce As Boolean = False

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get

            Dim retval As String
            retval = ""
            Return (retval)

        End Get
    End Property


    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        ' The first argument of each registration is the name that api.ContestName is compared
        ' with below. The substring test for "DIGI" matches both RFCDIGI and SRRCUPDIGI.
        api.AddChgContest("RFCCW", "Cup of the Russian Federation - CW", "RF-CUP-CW", "CW", 2, "Sect", "N/A", "N/A", 2, 1, "3.0")

        api.AddChgContest("RFCSSB", "Cup of the Russian Federation - SSB", "RF-CUP-SSB", "SSB", 2, "Sect", "N/A", "N/A", 2, 1, "3.0")

        api.AddChgContest("RFCDIGI", "Russian Federation Digital contest", "RFC-DIGI", "BOTH", 3, "Sect", "N/A", "N/A", 2, 1, "3.0")

        api.AddChgContest("SRRCUPDIGI", "SRR Cup Digital", "SRR-CUP-DIGI", "RTTY", 2, "Sect", "N/A", "N/A", 2, 1, "3.0")

        api.AddChgContest("EUAS-CHAMP", "Eurasia Championship", "EURASIA-CHAMP", "BOTH", 3, "Sect", "N/A", "N/A", 2, 1, "3.0")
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

        SetSentExch = CStr(aStr)

    End Function


    Friend Overrides Function IsCQZoneMultContest() As Boolean


        IsCQZoneMultContest = False

    End Function

    Friend Overrides Function Nummults() As Short

        Nummults = 1
    End Function

    ''' <summary>
    ''' For the non-EUAS variants, the distance is rounded to whole kilometres and mapped to a tier,
    ''' with each later If overriding the earlier one. For example, 4500.2 km becomes 4501 after
    ''' adding 0.5 and rounding, which sets 38, 42 and then 47, and the &gt;5000 test fails, so the
    ''' result is 47.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim R As Double
        ComputePoints = 0

        ' The first two grid characters become the section, which MultSqlString uses as the
        ' multiplier key.
        c.Sect = Left(c.GridSquare, 2)
            If api.ContestName <> "EUAS-CHAMP" Then
            '4 char grid square for all the bands
            If Len(c.GridSquare) = 4 Then
                R = c.KMDistance(api.MyGridSquare)
                R = R + 0.5
                R = Math.Round(R)

                If R <= 2000 Then ComputePoints = 35
                If R > 2000 Then ComputePoints = 38
                If R > 3000 Then ComputePoints = 42
                If R > 4000 Then ComputePoints = 47
                If R > 5000 Then ComputePoints = 52
                If R > 6000 Then ComputePoints = 57
                If R > 7000 Then ComputePoints = 62

                ' This tests the operator's own latitude, not the contact's. The product is
                ' assigned to an Integer result, so 47 becomes 51.7 and then 52.
                If Station.Latitude > 66 Then
                    ComputePoints = ComputePoints * 1.1
                End If

            End If

            ' A contact flagged as a new multiplier adds a flat 100 on top of the distance tier.
            If c.IsMult Then ComputePoints = ComputePoints + 100

        Else
            ''EUAS-CHAMP
            If Len(c.GridSquare) = 6 Then
                R = c.KMDistance(api.MyGridSquare)
                R = R + 0.5
                R = Math.Round(R)

                ' Band rules raise the raw distance. On 1.8 with R=1234, Int(1234/500)=2, so
                ' 0.2*1234=246.8, plus 0.5 gives 247.3, which rounds to 247 and makes R=1481. On
                ' 7/14/21, distances strictly between 100 and 800 are multiplied by 5 (300 becomes
                ' 1500). On 28 they are multiplied by 10.
                Select Case c.band
                    Case 1.8F               'PGB rule for 1.8
                        If R > 500 Then
                            R = R + Math.Round((Int(R / 500) * 0.1 * R) + 0.5)
                        End If
                    Case 3.5F               'PGB rule for 3.5
                        If R > 1000 Then
                            R = R + Math.Round((Int(R / 1000) * 0.1 * R) + 0.5)
                        End If
                    Case 7, 14, 21          'PGB rule for 7,14,21,28
                        If R > 100 And R < 800 Then
                            R = 5 * R
                        End If
                    Case 28
                        If R > 100 And R < 800 Then
                            R = 10 * R
                        End If
                End Select

            End If
            ' If the grid was not 6 characters, R keeps its Double default of 0, so the contact
            ' scores 0 before any bonus.
            ComputePoints = R

            ' The second multiplier is the 4-character grid prefix matched by MultSqlString2.
            If c.IsMultiplier2 Then ComputePoints = ComputePoints + 1000

        End If
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Sect = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' For example, Sect "KO" with NR 7 gives "KO007".
        RcvdExch = c.Sect & Format(c.NR, "000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' Takes the first three characters of the configured sent exchange and appends the sent
        ' serial, zero-padded to three digits.
        SentExch = Left(Trim(Station.CurrentContestInstance.SentExchange), 3) & Format(c.SentNR, "000")

    End Function
    Friend Overrides Function SectionADIFName() As String

        SectionADIFName = "SECTION"

    End Function
    ''' <summary>
    ''' For a Contact the filter uses its stored section, and an empty section returns the literal
    ''' "EXIT" instead of a filter. For other objects the section is derived from the grid and
    ''' written back into the object. Single quotes are doubled so the value stays inside the SQL
    ''' string literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        MultSqlString = ""

        If TypeName(c) = "Contact" Then
            If c.Sect = "" Then
                MultSqlString = "EXIT"
                Exit Function
            Else
                MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        Else
            ' An empty grid leaves the result as an empty string, not "EXIT".
            If Left(c.GridSquare, 2) = "" Then
            Else
                c.Sect = Left(c.GridSquare, 2)
                MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If

        End If

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        MultSqlString2 = "EXIT"
        If api.ContestName = "EUAS-CHAMP" Then
            ' For example, a contact grid "KO85ab" produces GridSquare like 'KO85%', so any
            ' 6-character grid in the same 4-character square counts as the same multiplier.
            MultSqlString2 = "GridSquare like '" & Replace(Left(CStr(c.GridSquare), 4), "'", "''") & "%'"
        End If

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        MultSqlString3 = "EXIT"

    End Function
    ''' <summary>
    ''' Returns the first problem found, or an empty string when the contact passes. The EUAS checks
    ''' return early, so none of the checks below apply to that contest.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim strDupe As String
        Dim retval As String = ""

        'Return ("You have already worked this station.") for Dupe test
        'Return ("Invalid input - int to prefill rig frequency incorrect.") for frequency input test
        'Return ("This is a bogus QSO Error") for any other QSO input error

        If api.ContestName = "EUAS-CHAMP" Then
            '==============================================
            'Eurasia champ validation
            '==============================================
            If Len(c.GridSquare) <> 6 Then
                retval = "6 character grid required!"
            Else
                ' Grid length is checked first, so IsValidGrid only sees 6-character input.
                If api.IsValidGrid(c.GridSquare, 6) = False Then
                    retval = "Grid range is: AA00aa - RR99xx"
                End If
            End If
            Return (retval)
        End If


        ' The non-digital variants refuse logging when the operator's own country is not in the
        ' IsMeRu list.
        If InStr(api.ContestName, "DIGI") = 0 And Not IsMeRu() Then
            retval = "Only Russian stations can participate in this contest. But you are in " + Station.MyCountry.CountryPrefix

            Return (retval)

        End If

        '===============================================
        'Check if this contact is workable in this log
        '===============================================

        If IsWorkable(c) Then
            ' Field checks are reached only when IsWorkable passes. They run in order: length,
            ' grid range, serial number, so only the first failure is reported.
            If Len(c.GridSquare) <> 4 Then
                retval = "4 character grid required!"
                Return (retval)
            End If
            If api.IsValidGrid(c.GridSquare, 4) = False Then
                retval = "Grid range is: AA00 - RR99"
                Return (retval)
            End If
            ' A serial of 0 is treated as not entered.
            If c.NR = 0 Then
                retval = "Missing Serial Number"
                Return (retval)
            End If
        Else
            retval = "Only Russian stations allowed."
            Return (retval)
        End If

        '=======================================================
        'Check if this is a DUPE in the current log
        '=======================================================
        If InStr(api.ContestName, "DIGI") <> 0 And Not c.IsDupe() Then
            ' For a non-dupe contact in a DIGI variant, this reads the sent serial of the stored
            ' contact with the same call. If the current sent serial is exactly one higher (for
            ' example 41 then 42), the station is being worked back to back. The contact is then
            ' rejected when the stored frequency falls on the same band.
            strDupe = DBSupport.GetColumn(c.CallSign, "SentNR")
            If strDupe <> "" Then
                If c.SentNR = CInt(strDupe) + 1 Then
                    Dim freq As Double
                    ' The column value is converted implicitly to Double, which is allowed because
                    ' Option Strict is Off.
                    freq = DBSupport.GetColumn(c.CallSign, "Freq")
                    If c.Band = BandFor(freq) Then
                        Return ("Not allowed - you just worked this stn on same band/other mode.")
                    End If

                End If
            End If
        End If

        Return (retval)

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = ""

    End Function


    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)


        ' Column widths for the log view. The Mode column appears only for the DIGI variants and
        ' EUAS, and the serial-number columns are left out for EUAS, which exchanges grids
        ' instead.
        Dim cList As LogItems = CObj_Renamed

        With cList
            .Add(LogItemNameType.Timestamp, 1500)
            .Add(LogItemNameType.CallSign, 1200)
            .Add(LogItemNameType.Frequency, 900)
            If InStr(api.ContestName, "DIGI") <> 0 Or api.ContestName = "EUAS-CHAMP" Then .Add(LogItemNameType.Mode, 600)
            If api.ContestName <> "EUAS-CHAMP" Then
                .Add(LogItemNameType.SentNR, 600)
            End If
            .Add(LogItemNameType.GridSquare, 800)
            .Add(LogItemNameType.IsMultiplier1, 400)
            If api.ContestName <> "EUAS-CHAMP" Then
                .Add(LogItemNameType.NR, 600)
            End If
            .Add(LogItemNameType.Points, 700)
        End With

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        If api.ContestName = "EUAS-CHAMP" Then
            ' The header labels follow the entry fields added in EntryWindowInfo: text fields for
            ' EUAS, number fields for the others.
            FrameText = "Snt      Rcvd       Grid"
        Else
            FrameText = "SntNR      RcvdNR       Grid"
        End If

    End Function


    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim cList As LogItems = CObj_Renamed
        If (api.ContestName = "EUAS-CHAMP") Then
            cList.Add(LogItem.LogItemNameType.SNTText, 470)
            cList.Add(LogItem.LogItemNameType.RCVText, 470)
        Else
            cList.Add(LogItem.LogItemNameType.SntNrText, 700)
            cList.Add(LogItem.LogItemNameType.RcvNrText, 800)


        End If
        cList.Add(LogItem.LogItemNameType.GridSquareText, 1000)

        If api.ContestName <> "EUAS-CHAMP" Then

            ' Dupe reset settings are applied only while ResetDupesTime still holds the sentinel
            ' date literal compared here, so an existing setting is not overwritten. SRRCUPDIGI
            ' gets its own argument string.
            If AlleRelCommon.ResetDupesTime = #1/1/1900# Then
                Select Case api.ContestName
                    Case "SRRCUPDIGI"
                        EntryWindow.ResetDupes("1500/1500")
                    Case Else
                        EntryWindow.ResetDupes("1300/1500")
                End Select
            End If
        End If
        Dim x As CountryClass = New CountryClass

        ' The flag is set before the check, so a declined prompt is not shown again. Looking up
        ' "UA1ZZ" with a fresh CountryClass and getting prefix "RA" is the condition that triggers
        ' the reload offer. The Russian-language text is chosen for the prefixes listed, and
        ' English for everyone else.
        If Not DoItOnce Then
            DoItOnce = True
            x.FindCountry("UA1ZZ")
            If x.CountryPrefix = "RA" Then
                Dim answer As Long
                Select Case api.MyCountryPrefix()
                    Case "RA", "RA2", "RA9", "EU", "UN", "ER"
                        answer = MsgBox("Загружен неправильный country файл cty-CQM.dat. " + vbCrLf + "Некоторые страны будут определяться неправильно." _
             + vbCrLf + vbCrLf + "Хотите загрузить правильный wl_cty.dat?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, "Неправильный Country файл!")
                    Case Else
                        answer = MsgBox("Incorrect country file cty-CQM.dat is loaded. " + vbCrLf + "Some contry determinations may not be accurate until this is completed." _
             + vbCrLf + vbCrLf + "Would you like to import correct country list wl_cty.dat now?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, "Wrong Country File!")
                End Select
                ' Only a Yes answer reloads the country data. A No answer leaves the current
                ' country data in place.
                If answer = vbYes Then
                    DBSupport.LoadCtyData(True)
                End If

            End If
        End If

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)


    End Sub


    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)


        '==============================================
        'Fill currently known data about this station into fields when space bar is pressed
        '==============================================

        If Len(c.Callsign) >= 3 Then
            ' Prefill happens only for calls of at least three characters, and only when the
            ' database already holds a non-empty grid for that call.
            Dim GridFromDB As String = DBSupport.GetColumn(c.Callsign, "GridSquare")
            If GridFromDB <> "" Then
                GridSquareTextBox.Text = GridFromDB
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

        '==============================================
        'Allows for "generic" QSO data to be stored in a database as unique columns. 
        'CObj as Contact - A contact in the database
        'CInfo as ContactInfoStuct
        'c as Contact - The contact in the QSO window
        '==============================================
    End Sub

    Friend Overrides Function Version() As String

        Dim retval As String
        ' The version string is built from Major, Minor and Revision, and the Build number is
        ' skipped.
        retval = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        Return (retval)

    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ("")

    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        'The default exchange (or contents of the exchange 1 field.)
        If ci.ContestName = "EUAS-CHAMP" Then
            ' EUAS sends the full operator grid. The others default to serial "001" followed by
            ' the 4-character grid.
            DefaultContestExchange = api.MyGridSquare()
        Else
            DefaultContestExchange = ("001 " + Left(api.MyGridSquare(), 4))
        End If
    End Function

    ''' <summary>
    ''' All calls are workable in EUAS and the DIGI variants. In the remaining variants only calls
    ''' whose country IsRu accepts are workable, and any other call falls through to the default
    ''' False.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        If api.ContestName <> "EUAS-CHAMP" Then
            If InStr(api.ContestName, "DIGI") <> 0 Then
                IsWorkable = True
            Else
                If IsRu(c) = True Then
                    IsWorkable = True
                End If
            End If
        Else
            IsWorkable = True
        End If

    End Function

    Friend Overrides Function SpecialInstructions() As String

        If api.ContestName = "EUAS-CHAMP" Then
            Return "Проверьте правильность заполнения полей GRID-LOCATOR (QTH Локатор - 6 знаков) и добавьте строки OFFTIME (тайм-ауты более 60 минут, можно взять из файла View/Off Times)." + vbCrLf + "Check GRID-LOCATOR (6 char grid) and add OFFTIME lines - take them from View/Off Times file."
        Else
            Return ("")
        End If

    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        DupeSqlString = ""

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        If api.ContestName = "EUAS-CHAMP" Then
            ' Weekday with Saturday as the first day returns 1 for Saturday, so subtracting it and
            ' adding 1 moves back to the Saturday on or before dte at midnight. For example, a
            ' Monday gives 3, so the date moves back 2 days. For EUAS, adding 0.125 day moves the
            ' start 3 hours later.
            StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, 7) + 1 + 0.125) 'Saturday at 3UTC
        Else
            StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, 7) + 1)
        End If

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        If api.ContestName = "EUAS-CHAMP" Then
            ' EUAS lasts 0.375 day (9 hours) from its start. The other variants last 2 days from
            ' Saturday midnight.
            EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 0.375)
        Else
            EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 2)
        End If

    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' In EUAS, the first multiplier (section) counts once per band and mode, and every other
        ' multiplier counts once per contest. The other variants count every multiplier once per
        ' band.
        If api.ContestName = "EUAS-CHAMP" Then
            If m = 1 Then
                Return (MultPer.OncePerBandAndMode)
            Else
                Return (MultPer.OncePerContest)
            End If
        Else
            Return (MultPer.Onceperband)
        End If
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        If api.ContestName = "EUAS-CHAMP" Then
            ' This is the shortest gap, in minutes, treated as an off period. It matches the
            ' 60-minute OFFTIME note that SpecialInstructions shows for EUAS.
            Return (60)
        Else
            Return (30)
        End If
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        Return (True)

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function
    ''' <summary>
    ''' Only EUAS multiplies by the first multiplier count. In the other variants, multipliers
    ''' already add bonus points in ComputePoints.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If api.ContestName = "EUAS-CHAMP" Then
            Return (PointTotal * Mult1Count)
        Else
            Return (PointTotal)
        End If
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        If api.ContestName = "EUAS-CHAMP" Then
            Return ("Grd")
        Else
            Return ("")
        End If
    End Function

    ''' <summary>
    ''' Serials under 1000 get a leading space and three digits, so the field stays four characters
    ''' wide: 42 becomes " 042" and 1234 becomes "1234". EUAS uses the SNT/RCV text fields and
    ''' 6-character grids, and the others use serials and 4-character grids.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim ReturnString As String
        ReturnString = api.StrPad(api.MyCall, 13)
        If api.ContestName = "EUAS-CHAMP" Then
            ReturnString = ReturnString & api.StrPad(c.SNT, 4)
            ReturnString = ReturnString & "  " & Left(api.MyGridSquare(), 6)
        Else
            If c.SentNR < 1000 Then ReturnString = ReturnString & " " & Format(c.SentNR, "000") Else ReturnString = ReturnString & Format(c.SentNR, "0000")
            ReturnString = ReturnString & "  " & Left(api.MyGridSquare(), 4)
        End If
        ReturnString = ReturnString & " " & api.StrPad(c.CallSign, 14)
        If api.ContestName = "EUAS-CHAMP" Then
            ReturnString = ReturnString & api.StrPad(c.RCV, 3)
            ReturnString = ReturnString & "  " & Left(c.GridSquare, 6)
        Else
            If c.NR < 1000 Then ReturnString = ReturnString & " " & Format(c.NR, "000") Else ReturnString = ReturnString & Format(c.NR, "0000")
            ReturnString = ReturnString & "  " & Left(c.GridSquare, 4)
        End If

        CabrilloString = ReturnString
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        GenericPrintString = ""

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        GenericPrintStringHeader = ""

    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return (kAllHFContestBands)
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub


    ''' <summary>
    ''' IsMeRu checks the operator's own country, while IsRu checks the contact's country. Both use
    ''' the same prefix list, so a change to one list should be made to the other.
    ''' </summary>
    Friend Function IsMeRu() As Boolean
        IsMeRu = False
        Select Case Station.MyCountry.CountryPrefix
            Case "UA", "UA2", "UA9", "R1FJ", "R1MV"
                IsMeRu = True
        End Select
    End Function

    Friend Function IsRu(ByRef c As Object) As Boolean
        IsRu = False
        Select Case c.CountryPrefix
            Case "UA", "UA2", "UA9", "R1FJ", "R1MV"
                IsRu = True
        End Select
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
