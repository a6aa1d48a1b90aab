' Contest plug-in for ARRL Field Day, its GOTA station and Winter Field Day. Initialize registers
' the three contests and keeps the host interface in api, which most later methods call, so it
' must run first. IsFd reads the current contest name and returns true for FD and FDGOTA only.
' That flag decides which classes and sections QsoErrorString accepts, how ComputeScore applies
' the power category, which log columns appear, whether Cabrillo lines are written and which
' lookup types feed exchange completion. SpacePressed and DefaultContestExchange prefill section
' and class values, and QsoErrorString later checks them.
Namespace AlleRel.Net

    Friend Class CFd
        Inherits IContest

        Friend Overrides ReadOnly Property MultWindowType As String
            Get
                Return "Section"
            End Get
        End Property

        ''' <summary>
        ''' Stores the host interface that SentExch, QsoErrorString, ComputeScore, CabrilloString,
        ''' CabrilloFormat and DefaultContestExchange rely on, then registers three contest entries
        ''' whose arguments differ only in short name, title and the third string.
        ''' </summary>
        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            api = interface_Renamed
            api.AddChgContest("FD", "ARRL Field Day (June)", "ARRL-FIELD-DAY", "Both", 3, "N/A", "N/A", "N/A", 2, 1, "3.0")
            api.AddChgContest("FDGOTA", "ARRL Field Day GOTA Station (June)", "ARRL-FIELD-DAY", "Both", 3, "N/A", "N/A", "N/A", 2, 1, "3.0")
            api.AddChgContest("WFD", "Winter Field Day (January)", "WFD", "Both", 3, "N/A", "N/A", "N/A", 2, 1, "3.0")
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

        ''' <summary>
        ''' Returns zero whatever contest is active.
        ''' </summary>
        Friend Overrides Function Nummults() As Short
            If IsFd() Then
                Return 0
            End If
            Return 0
        End Function

        ''' <summary>
        ''' FDGOTA earns a flat 5 per QSO on any mode. The other contests give 1 for a phone-mode
        ''' QSO and 2 for any other mode, so a CW contact and an FT8 contact each score 2.
        ''' </summary>
        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            If AlleRelCommon.Station.CurrentContest.Name = "FDGOTA" Then
                Return 5
            Else
                If (AlleRelCommon.IsPhoneMode(c.Mode)) Then
                    Return 1
                Else
                    Return 2
                End If
            End If
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        End Sub

        ''' <summary>
        ''' Class then section, joined by three spaces, so Exchange1 "3A" with section "MI" shows as
        ''' "3A   MI".
        ''' </summary>
        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            Return c.Exchange1 & "   " & c.Sect
        End Function

        ''' <summary>
        ''' Uses only the first and last space-separated tokens of the configured sent exchange. "1H
        ''' MI" becomes "1H     MI", and any middle tokens are dropped.
        ''' </summary>
        Friend Overrides Function SentExch(ByRef c As Object) As String
            Return AlleRelCommon.FirstToken(api.ContestSentExch(), " ") & "     " & AlleRelCommon.LastToken(api.ContestSentExch(), " ")
        End Function

        Friend Overrides Function SectionADIFName() As String
            Return "ARRL_SECT"
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            Return "EXIT"
        End Function

        ''' <summary>
        ''' Returns an empty string when the contact passes, otherwise the first failing message. On
        ''' the section-lookup path it also rewrites c.Sect, so validation has a side effect on the
        ''' contact.
        ''' </summary>
        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            Dim tstr As String

            QsoErrorString = ""

            ' The class needs at least a transmitter count and one letter, so "A" alone fails
            ' here.
            If Len(c.Exchange1) < 2 Then
                QsoErrorString = "Missing/Invalid Class"
                Exit Function
            End If

            ' In Field Day, a station outside the listed US/Canada group that sent DX is accepted
            ' after the length check alone, skipping the class-letter and section tests.
            If IsFd Then
                If Not c.IsUSVEKLKH6KP4KP2 Then
                    If c.Sect = "DX" Then Exit Function
                End If
            End If

            Dim tempExchange1 As String = Right(c.Exchange1, 1)
            tstr = UCase(tempExchange1)

            ' Field Day classes end in A through F and Winter Field Day classes end in I, O, H or
            ' M, so "2A" passes in FD but fails in WFD.
            If IsFd() Then
                If tstr <> "A" And tstr <> "B" And tstr <> "C" And tstr <> "D" And tstr <> "E" And tstr <> "F" Then
                    QsoErrorString = "Missing/Invalid Class"
                    Exit Function
                End If
            Else
                If tstr <> "I" And tstr <> "O" And tstr <> "H" And tstr <> "M" Then
                    QsoErrorString = "Missing/Invalid Class"
                    Exit Function
                End If
            End If

            ' Everything before the class letter must be numeric and nonzero: "12A" yields "12"
            ' and passes, while "0A" and "XA" fail.
            tstr = Mid(c.Exchange1, 1, Len(c.Exchange1) - 1)

            If Not IsNumeric(tstr) Then
                QsoErrorString = "Missing/Invalid Class"
                Exit Function
            End If

            If Val(tstr) = 0 Then
                QsoErrorString = "Missing/Invalid Class"
                Exit Function
            End If
            ' For Winter Field Day stations outside the listed group, a Mexican (XE) station may
            ' send MX or DX and everyone else must send DX. All remaining cases go through the
            ' SECTION lookup.
            If Not IsFd() AndAlso Not c.IsUSVEKLKH6KP4KP2 Then
                If c.CountryPrefix = "XE" Then
                    If c.Sect <> "MX" Then
                        If c.Sect <> "DX" Then
                            QsoErrorString = "Missing/Invalid Section"
                            Exit Function
                        End If
                    End If
                Else
                    If c.Sect <> "DX" Then
                        QsoErrorString = "Missing/Invalid Section"
                        Exit Function
                    End If
                End If
            Else
                tstr = api.ValidateViaLookup("SECTION", c.Sect)

                If Len(tstr) = 0 Then
                    QsoErrorString = "Missing/Invalid Section"
                    Exit Function
                End If

                ' The lookup's returned value replaces what was typed; an empty result was already
                ' rejected above.
                c.Sect = tstr
            End If

        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            CreateKeysSQLString = " "
        End Function

        ''' <summary>
        ''' Defines the log grid columns and their widths. The multiplier column is added only for
        ''' Winter Field Day.
        ''' </summary>
        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            Dim LogItems As LogItems = CObj_Renamed

            LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
            LogItems.Add(LogItem.LogItemNameType.Mode, 500)
            LogItems.Add(LogItem.LogItemNameType.Exchange1, 500)
            LogItems.Add(LogItem.LogItemNameType.Section, 600)
            If Not IsFd() Then LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            LogItems.Add(LogItem.LogItemNameType.Points, 500)
        End Sub

        Friend Overrides Function FrameText(ByRef c As Object) As String
            Return "Class     Section"
        End Function

        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim LogItems As LogItems = CObj_Renamed
            LogItems.Add(LogItem.LogItemNameType.Exchange1Text, 600)
            LogItems.Add(LogItem.LogItemNameType.SectionText, 800)
        End Sub

        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        End Sub

        ''' <summary>
        ''' Prefills the section only when the box is empty. The first rule that applies wins: WFD
        ''' Mexican stations get MX, then fixed sections by prefix, then PAC for any KH prefix, then
        ''' DX for stations outside the listed group.
        ''' </summary>
        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

            If Len(SectionTextBox.Text) <> 0 Then Exit Sub

            With c
                If Not IsFd() Then
                    If (.CountryPrefix = "XE") Then
                        SectionTextBox.Text = "MX"
                        Exit Sub
                    End If
                End If

                Select Case .CountryPrefix
                    ' K sets nothing here and falls through to the later checks.
                    Case "K"
                    Case "VE"
                        ' Canadian sections come from the ARRL8VE lookup keyed by the WPX prefix.
                        ' If that returns empty, control falls through to the later checks.
                        SectionTextBox.Text = DBSupport.ValidateInLookup("ARRL8VE", c.WPXPrefix, "", False)
                        If Len(SectionTextBox.Text) Then Exit Sub
                    Case "KP4"
                        SectionTextBox.Text = "PR"
                        Exit Sub
                    Case "KP2"
                        SectionTextBox.Text = "VI"
                        Exit Sub
                    Case "KL"
                        SectionTextBox.Text = "AK"
                        Exit Sub
                End Select

                ' Catches every KH prefix, since none of them is matched by the Select above.
                If Left(.CountryPrefix, 2) = "KH" Then
                    SectionTextBox.Text = "PAC"
                    Exit Sub
                End If

                If Not .IsUSVEKLKH6KP4KP2 Then
                    SectionTextBox.Text = "DX"
                    Exit Sub
                End If
            End With

        End Sub

        Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

        End Sub

        Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

        End Sub

        Friend Overrides Function Version() As String
            ' Builds Major.Minor.Revision and leaves out the Build part.
            Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Function

        Friend Overrides Function SpotInfo(ByRef c As Object) As String
            SpotInfo = ""
        End Function

        ''' <summary>
        ''' Field Day always uses format 1. Winter Field Day uses 1, or 99 when the host reports
        ''' rover mode.
        ''' </summary>
        Friend Overrides Function CabrilloFormat() As Short
            If IsFd Then
                Return 1
            End If
            If Not api.IsRoverMode Then
                Return 1
            Else
                Return 99
            End If
        End Function

        ''' <summary>
        ''' FD and FDGOTA default to "1A" plus the station's ARRL section. Winter Field Day starts
        ''' from "1H", switches to "1M" for a MOBILE category and replaces the section with MX for a
        ''' Mexican home country, so a mobile station in Mexico gets "1M MX".
        ''' </summary>
        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            Dim tcall As String
            Dim tSect As String

            If ci.ContestName = "FD" OrElse ci.contestname = "FDGOTA" Then
                Return "1A " & api.ARRLSection
            End If

            tcall = "1H"

            tSect = api.ARRLSection

            If ci.StationCategory = "MOBILE" Then tcall = "1M"
            If AlleRelCommon.Station.MyCountry.CountryPrefix = "XE" Then
                tSect = "MX"
            End If
            Return tcall & " " & tSect
        End Function
        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            IsWorkable = True
        End Function

        Friend Overrides Function SpecialInstructions() As String
            SpecialInstructions = ""
        End Function

        Friend Overrides Function DupeSqlString(ByRef c As Object) As String
            Return ""
        End Function

        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
            ' Formatting then reparsing drops the time of day. Weekday with Saturday as the first
            ' day gives 1 for Saturday through 7 for Friday, so subtracting it and adding 1 steps
            ' back to the latest Saturday, and 0.75 day adds 18:00. A Wednesday gives 5, moves
            ' back 4 days to Saturday and ends at 18:00.
            Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.75)
        End Function

        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

            ' 1.125 days is 27 hours after the start, so a Saturday 18:00 start ends Sunday at
            ' 21:00.
            Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1.125)

        End Function

        Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
            Return IContest.MultPer.OncePerBandAndMode
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            Return 30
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
        ''' Field Day multiplies QSO points by the power category: HIGH ×1, LOW ×2, QRP ×5. Any
        ''' other category matches no case and keeps the initial 0. Winter Field Day gives HIGH 0,
        ''' QRP ×2 and anything else ×1, so 150 points at LOW is 300 in FD but 150 in WFD.
        ''' </summary>
        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef Mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ComputeScore = 0
            Dim tStr As String

            If IsFd() Then

                tStr = api.PowerCategory()
                Select Case tStr

                    Case "HIGH"
                        Return CDec(PointTotal)
                    Case "LOW"
                        Return CDec(PointTotal * 2)
                    Case "QRP"
                        Return CDec(PointTotal * 5)
                End Select

            Else

                tStr = api.PowerCategory()
                Select Case tStr

                    Case "HIGH"
                        Return 0
                    Case "QRP"
                        Return CDec(PointTotal * 2)
                    Case Else
                        Return CDec(PointTotal)
                End Select

            End If

        End Function

        ''' <summary>
        ''' Both branches total the Points column the same way.
        ''' </summary>
        Friend Overrides Function ScoreSqlString() As String
            If IsFd Then
                Return " Sum(Points) as TotalScore"
            Else
                Return " Sum(Points) as TotalScore"
            End If
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            Return ""
        End Function

        ''' <summary>
        ''' Winter Field Day lines pad fields to fixed widths: own call 15, sent class 6, rover
        ''' location 8, worked call 15, received class 8, section 8. The sent class is the first
        ''' token of the sent exchange. Field Day returns an empty line.
        ''' </summary>
        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            If Not IsFd() Then
                CabrilloString = api.StrPad(api.MyCall, 15) &
                                    api.StrPad(AlleRelCommon.FirstToken(api.ContestSentExch(), " "), 6) &
                                    api.StrPad(c.RoverLocation, 8) &
                                    api.StrPad(c.Callsign, 15) &
                                    api.StrPad(c.Exchange1, 8) &
                                    api.StrPad(c.Sect, 8)
            Else
                CabrilloString = ""
            End If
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
        ''' Returns true only for FD and FDGOTA, so Winter Field Day and any other name take the
        ''' non-FD branches.
        ''' </summary>
        Private Function IsFd() As Boolean
            If AlleRelCommon.Station.CurrentContest.Name = "FD" OrElse AlleRelCommon.Station.CurrentContest.Name = "FDGOTA" Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Returns a clause that starts with " and" so it can be appended to an existing WHERE. CW
        ''' matches only CW, and every other mode, phone included, matches the listed digital modes.
        ''' </summary>
        Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
            Dim tstr As String

            tstr = ""

            If Not c.Mode = "CW" Then
                tstr = " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125'  or Mode = 'FT8' or Mode = 'FT4' or Mode = 'FT2')"
            Else
                tstr = " and Mode = 'CW'"
            End If
            Return tstr
        End Function
        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

        End Sub
        Friend Overrides Function SelfSpotAllowed() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Field Day offers keys of the SECTION and DX lookup types, while Winter Field Day uses
        ''' SECTION and DXMX.
        ''' </summary>
        Friend Overrides Function ExchLookupQuery() As String

            If IsFd() Then
                Return String.Format("Select Key from lookup where type = '{0}' or type = '{1}'", "SECTION", "DX")
            Else
                Return String.Format("Select Key from lookup where type = '{0}' or type = '{1}'", "SECTION", "DXMX")

            End If

        End Function

        Friend Overrides Function SCPTextBoxName() As String
            Return "SECT"
        End Function

    End Class

End Namespace
