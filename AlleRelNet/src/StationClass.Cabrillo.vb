' Swaps the active and second radio, forwards status text to listeners as events, builds the
' Cabrillo log header and exports the current contest's log to a Cabrillo file. Radio swapping
' exchanges the ActiveRadio and SecondRadio references, then raises a radio-changed event and
' re-routes mic audio for the new active radio. On export, the log rows for the current contest
' are queried and a file name is chosen. The score is recomputed so that ClaimedScore is set
' before CabrilloString builds the header, and an encoding is picked. Then the header, one line
' per contact and the END-OF-LOG line are written.
Imports System.Text
Imports NorveNix

Namespace AlleRel.Net
Partial Friend Class StationClass

    ''' <summary>
    ''' Exchanges which radio is active without sending any frequency to either radio. It does
    ''' nothing when the active radio has no port object.
    ''' </summary>
    Public Sub SwapRadiosWithoutSettingFrequency()

        'Shortcircuit in the case where we have a SO2V instance, we are running transverter, and we press the SO2R button.
        'We then replace 144 with 432
        'ticket 126
        If IsNotObject(ActiveRadio.Port) Then Exit Sub

        ' For the two SO2V types that pair 144 with a higher band in transverter mode, the radios
        ' are not exchanged at all; only the VFO frequencies are swapped.
        If (ActiveRadio.Port.RadioType = RadioType.SO2V_432_144 OrElse ActiveRadio.Port.RadioType = RadioType.SO2V_1296_144) And (ActiveRadio.RadioInterfaceType = RadioInterFaceType.TransverterRadio) Then
            ' Shortcircuit:

            SwapVFOFreqs(True)
            Exit Sub
        End If

        ' Three-step swap through R; afterwards SecondRadio holds the radio that was active before
        ' the call.
        Dim R As RadioInterface = ActiveRadio
        ActiveRadio = SecondRadio
        SecondRadio = R

        ' In SO2V the focused window number follows the newly active radio.
        If IsSO2V Then
            FocusWindowNr = ActiveRadio.RadioNr
        End If

        ' Raised only after both references are exchanged, so handlers see the new ActiveRadio.
        RaiseRadioChanged()

        ' ticket 528
        SwitchMicAudio()
    End Sub

    ''' <summary>
    ''' Acts only when the active radio's mode ends in "SB" (for example "USB" or "LSB") and the
    ''' NAudio option is 2. It then re-points the active window's wave player device and reapplies
    ''' the volume. Other modes leave audio routing unchanged.
    ''' </summary>
    Private Sub SwitchMicAudio()
        ' ticket 528
        If (Right(ActiveRadio.Mode, 2) = "SB") AndAlso
            (AlleRelCommon.SO2RNaudioOption = 2) Then
            Station.ActiveWindow().SetWavePlayerDeviceNr()
            NAudioPlayer.SetVolume()
        End If
    End Sub


    ''' <summary>
    ''' No swap happens when RadioNR is already active. Any other number triggers one swap, so the
    ''' result is the other radio of the pair. With the transverter shortcut in the swap, the active
    ''' radio does not change at all.
    ''' </summary>
    Public Sub MakeRadioActive(RadioNR As Integer)
        If ActiveRadio.RadioNr <> RadioNR Then
            SwapRadiosWithoutSettingFrequency()
        End If
    End Sub

    ''' <summary>
    ''' These Raise methods let code outside the class fire this class's events; each passes its
    ''' arguments through unchanged.
    ''' </summary>
    Public Sub RaiseAudioPlayBackTimerStartStop(B As Boolean)
        RaiseEvent AudioPlayBackTimerStartStopArrived(B)

    End Sub

    Public Sub RaiseInfoWindowStatusText(TextStr As String)
        RaiseEvent InfoWindowStatusText(TextStr)
    End Sub
    Public Sub RaiseAudioMonitorMessageArrived(S As String, Color As Drawing.Color)
        RaiseEvent AudioMonitorMessageArrived(S, Color)
    End Sub

    Public Sub RaiseAudioPlayerMessageArrived(S As String, Color As Drawing.Color)
        RaiseEvent AudioPlayerMessageArrived(S, Color)
    End Sub

    Public Sub RaiseAudioRecorderMessageArrived(S As String, Color As Drawing.Color)
        RaiseEvent AudioRecorderMessageArrived(S, Color)
    End Sub


    Public Sub RaiseMessageArrived(S As String, Color As Drawing.Color)
        RaiseEvent MessageArrived(S, Color)
    End Sub
    ''' <summary>
    ''' Network messages are dropped entirely until the first load of all forms has completed. After
    ''' that, the NetworkStatus window is opened if needed, so it is open before the event is
    ''' raised.
    ''' </summary>
    Public Sub RaiseNetworkMessageArrived(S As String, Color As Drawing.Color)
        Dim F As NetworkStatus = Nothing
        If IsAllFormsFirstLoadCompleted Then

            If Not SharedLib.TryGetFormIfOpen(F) Then
                ShowAWindow(Of NetworkStatus)(Nothing, True)
            End If
            RaiseEvent NetworkMessageArrived(S, Color)
        End If

    End Sub
    ''' <summary>
    ''' Unlike network messages there is no first-load check here; the Talk window is opened
    ''' whenever it is not already open.
    ''' </summary>
    Public Sub RaiseTalkMessageArrived(S As String, Color As Drawing.Color)
        Dim F As Talk = Nothing

        If Not SharedLib.TryGetFormIfOpen(F) Then
            ShowAWindow(Of Talk)(Nothing, True)
        End If

        RaiseEvent TalkMessageArrived(S, Color)
    End Sub

    Public Sub RaiseWWVArrived(S As String)
        RaiseEvent WWVArrived(S)
    End Sub
    ''' <summary>
    ''' aContact is untyped, so the member access is late-bound. The country prefix is read directly
    ''' from the contact.
    ''' </summary>
    Public Function IsSameCountry(aContact) As Boolean
        Return MyCountry.CountryPrefix = aContact.CountryPrefix

    End Function

    ''' <summary>
    ''' Here the continent is read through the contact's Country object, not from the contact
    ''' itself.
    ''' </summary>
    Public Function IsSameContinent(aContact) As Boolean
        Return MyCountry.Continent = aContact.Country.Continent
    End Function

    ''' <summary>
    ''' Builds the header as CRLF-separated lines. The result is empty when CabrilloVersion is
    ''' neither "2.0" nor "3.0". The final CREATED-BY line has no trailing CRLF; the export's
    ''' WriteLine supplies it.
    ''' </summary>
    Public Function CabrilloString() As String
        Dim Certificate As Boolean
        Dim IsVHF As Boolean

        Dim Email As String = ""
        CabrilloString = ""

        Select Case Station.CurrentContest.CabrilloVersion
            Case "2.0"
                CabrilloString = "START-OF-LOG: 2.0" & vbCrLf
                ' A non-blank section is written as is. When it is blank, a US/VE station gets a
                ' message box and no section line; any other station is written as DX.
                If Len(Trim(ARRLSection)) > 0 Then
                    CabrilloString += "ARRL-SECTION: " & Trim(ARRLSection) & vbCrLf
                Else
                    If Station.IsUSVE() Then
                        MsgBox("Enter your ARRL Section in the Station dialog and re-run", MsgBoxStyle.Critical)
                    Else
                        CabrilloString += "ARRL-SECTION: DX" & vbCrLf
                    End If
                End If
                CabrilloString += "CALLSIGN: " & MyCall & vbCrLf
                CabrilloString += "CLUB: " & Club & vbCrLf
                ' The Florida QSO party gets a fixed contest name. Other QSO parties join SubType
                ' and CabrilloName, so SubType "OH" with CabrilloName "QSO-PARTY" gives "CONTEST:
                ' OH-QSO-PARTY". All other contests append the contest's own CabrilloString as is.
                Select Case CurrentContestInstance.ContestName
                    Case "QSOPARTY"
                        Select Case CurrentContestInstance.SubType
                            Case "FL"
                                CabrilloString += "CONTEST: FCG-FQP" & vbCrLf
                            Case Else
                                CabrilloString += "CONTEST: " & CurrentContestInstance.SubType & "-" _
                                        & CurrentContest.CabrilloName & vbCrLf
                        End Select
                    Case Else
                        CabrilloString += CurrentContest.CabrilloString
                End Select

                ' Instance-specific header lines follow the contest line.
                CabrilloString += CurrentContestInstance.CabrilloString

                ' These tests check only for Nothing, so an empty Name still writes a "NAME: "
                ' line. Street2 alone also requires a non-empty value.
                If Not IsNothing(Name) Then
                    CabrilloString += "NAME: " & Name & vbCrLf
                End If

                If Not IsNothing(Street1) Then
                    CabrilloString += "ADDRESS: " & Street1 & vbCrLf
                End If

                If Not IsNothing(Street2) AndAlso Len(Street2) > 0 Then
                    CabrilloString += "ADDRESS: " & Street2 & vbCrLf
                End If

                ' Version 2.0 puts city, state and zip on one ADDRESS line, for example "City, ST
                ' 12345".
                If Not IsNothing(City) And Not IsNothing(State) Then
                    CabrilloString += "ADDRESS: " & City & ", " & State & " " & Zip & vbCrLf
                End If

                If Not IsNothing(Country) Then
                    CabrilloString += "ADDRESS: " & Country & vbCrLf
                End If


                CabrilloString += "CREATED-BY: " & "CYRETEC Logger+ " & SharedLib.AppVersion()

            Case "3.0"
                CabrilloString = "START-OF-LOG: 3.0" & vbCrLf

                ' Version 3.0 writes LOCATION instead of ARRL-SECTION. For the listed Russian
                ' contests, a station with prefix UA, UA2 or UA9 gets a fixed Russian-language
                ' LOCATION line instead of its section. A station from any other country gets no
                ' LOCATION line at all.
                If Len(Trim(ARRLSection)) > 0 Then
                    Select Case CurrentContestInstance.ContestName
                        Case "RUSSIAN160"
                            Select Case MyCountry.CountryPrefix
                                Case "UA", "UA2", "UA9"
                                    CabrilloString += "LOCATION: RDA идентификатор Вашего региона." & vbCrLf
                                Case Else
                            End Select
                        Case "SAMOVAR", "RFCHAMPCW", "RFCHAMPSSB", "SRR-JR"
                            Select Case MyCountry.CountryPrefix
                                Case "UA", "UA2", "UA9"
                                    CabrilloString += "LOCATION: Аббревиатура Вашего региона." & vbCrLf
                                Case Else
                            End Select
                        Case "RDAC"
                            Select Case MyCountry.CountryPrefix
                                Case "UA", "UA2", "UA9"
                                    CabrilloString += "LOCATION: Идентификатор Вашего района." & vbCrLf
                                Case Else
                            End Select
                        Case Else
                            CabrilloString += "LOCATION: " & Trim(ARRLSection) & vbCrLf
                    End Select
                Else
                    If Station.IsUSVE() Then
                        MsgBox("Enter your ARRL Section in the Station dialog and re-run", MsgBoxStyle.Critical)
                    Else
                        CabrilloString += "LOCATION: DX" & vbCrLf
                    End If
                End If
                CabrilloString += "CALLSIGN: " & MyCall & vbCrLf
                CabrilloString += "CLUB: " & Club & vbCrLf
                ' Same mapping as in 2.0, plus a fixed name for the WA QSO party.
                Select Case CurrentContestInstance.ContestName
                    Case "QSOPARTY"
                        Select Case CurrentContestInstance.SubType
                            Case "FL"
                                CabrilloString += "CONTEST: FCG-FQP" & vbCrLf
                            Case "WA"
                                CabrilloString += "CONTEST: WA-SALMON-RUN" & vbCrLf
                            Case Else
                                CabrilloString += "CONTEST: " & CurrentContestInstance.SubType & "-" _
                                    & CurrentContest.CabrilloName & vbCrLf
                        End Select
                    Case Else
                        CabrilloString += CurrentContest.CabrilloString
                End Select
                CabrilloString += CurrentContestInstance.CabrilloString

                If Not IsNothing(Name) Then
                    CabrilloString += "NAME: " & Name & vbCrLf
                End If

                If Not IsNothing(Street1) Then
                    CabrilloString += "ADDRESS: " & Street1 & vbCrLf
                End If

                If Not IsNothing(Street2) AndAlso Len(Street2) > 0 Then
                    CabrilloString += "ADDRESS: " & Street2 & vbCrLf
                End If

                ' Version 3.0 splits the address into separate fields. The postal code line is
                ' written even when Zip is empty.
                If Not IsNothing(City) Then
                    CabrilloString += "ADDRESS-CITY: " & City & vbCrLf
                End If

                If Not IsNothing(State) Then
                    CabrilloString += "ADDRESS-STATE-PROVINCE: " & State & vbCrLf
                End If

                CabrilloString += "ADDRESS-POSTALCODE: " & Zip & vbCrLf

                If Not IsNothing(Country) Then
                    CabrilloString += "ADDRESS-COUNTRY: " & Country & vbCrLf
                End If

                If Not IsNothing(GridSquare) Then
                    CabrilloString += "GRID-LOCATOR: " & GridSquare & vbCrLf
                End If

                ' The email comes from settings with an empty default. The "NoEmailProvided" value
                ' becomes a single space, so an EMAIL line is always written.
                Email = CommonWithPost.GetCYRETECSetting("emailAddress", "")
                If Email = "NoEmailProvided" Then Email = " "
                CabrilloString += "EMAIL: " & Email & vbCrLf
                If IsVHF Then
                    'following needs to be localized
                    If Certificate Then
                        CabrilloString += "CERTIFICATE: YES" & vbCrLf
                    Else
                        CabrilloString += "CERTIFICATE: NO" & vbCrLf
                    End If
                End If


                CabrilloString += "CREATED-BY: " & "CYRETEC Logger+ " & SharedLib.AppVersion()
        End Select

    End Function

    ''' <summary>
    ''' The ADIF header text ends with an "&lt;EOH&gt;" line, which closes an ADIF header. The time
    ''' comes from GMTNow through uTS, with "Z" appended to mark UTC.
    ''' </summary>
    Public Function ADIFString(ContestString As String) As String
        ADIFString = "ADIF Export from " & SharedLib.AppInfo() & vbCrLf
        ADIFString += MyCall & " logs generated @ " & AlleRelCommon.uTS(GMTNow()) & "Z" & vbCrLf
        ADIFString += "Contest Name: " & ContestString & vbCrLf
        ADIFString += "<EOH>" & vbCrLf
    End Function

    ''' <summary>
    ''' Holds only the closing tag without CRLF; the export writes it with WriteLine.
    ''' </summary>
    Public Function CabrilloEndString() As String
        CabrilloEndString = "END-OF-LOG:"
    End Function

    ''' <summary>
    ''' Returns True only when the whole file has been written. FileName is ByRef, so the caller
    ''' gets the chosen path, or an empty string after a cancel. IsResetRadios is set first,
    ''' whatever the outcome.
    ''' </summary>
    Public Function TryExportCabrilloToFile(ByRef FileName As String) As Boolean

        Dim SaveFileDialog As New Windows.Forms.SaveFileDialog
        Dim ctr As Long
        Dim cLogRecord As Contact
        Dim IsPostCabrillo As Boolean
        Dim line As String
        Dim q As SQLite.SQLiteDataReader = Nothing
        Dim Encoder As Text.Encoding = Nothing
        IsResetRadios = True

        Try
            ' Rows are limited by the contest's SQL filter and ordered by TS, so contacts are
            ' written in time order. An empty result shows a message and returns False before any
            ' file dialog appears.
            q = DXLogDb.ExecuteQuery(String.Format("Select * from DXLog where {0} order by TS", Station.CurrentContest.SQLWhereString))
            If q.HasRows = False Then
                MsgBox("Nothing to export", MsgBoxStyle.Exclamation, "Cabrillo Export")
                Return False
            End If
            ' The suggested name is built from the callsign. An empty result means the user
            ' cancelled.
            FileName = ChooseFilteredFile("Cabrillo Files (*.log)|*.log|All Files(*.*)|*.*", Station.MyCallAsFileName & ".log",
                                          False, SharedCode.FilePathMgr.FolderPathUserAdifCabrilloFiles,
                                          "Cabrillo Export", False, True, False)

            If Len(FileName) = 0 Then Return False
            Using op = PerformanceTraceHelper.LogStart("ExportCabrilloToFileCore")
                Try
                    Cursor.Current = Cursors.WaitCursor
                    ctr = 0
                    cLogRecord = New Contact
                    ' The score is read from the log (as the score summary reads it), so it holds
                    ' a rescore's points. ClaimedScore is set before the header is built below.
                    Score = New ScoreClass
                    Using sr As SQLite.SQLiteDataReader = ScoreRecordset(False)
                        Score.init(sr)
                    End Using
                    Station.CurrentContestInstance.ClaimedScore = Score.Score
                    ' Only these contests ask Contact.CabrilloString for the post-Cabrillo form of
                    ' each contact line.
                    Select Case Station.CurrentContest.Name
                        Case "CQWWCW", "CQWWSSB", "CQWWRTTY", "ARRLDXCW", "ARRLDXSSB", "CQWPXCW", "CQWPXSSB",
                             "CQWPXRTTY", "IARU", "CQ160CW", "CQ160SSB", "ARRL160", "ARRL10M", "RUSSIANDX", "UKEIDX",
                             "NAQPCW", "NAQPSSB", "NAQPRTTY", "SSCW", "SSSSB"
                            IsPostCabrillo = True
                        Case Else
                            IsPostCabrillo = False
                    End Select
                    ' The Russian contests use UTF8 so that Cyrillic header text survives; .NET's
                    ' Encoding.UTF8 makes StreamWriter write a byte-order mark at the start. The
                    ' others use ASCII, where .NET writes any non-ASCII character as "?".
                    Select Case Station.CurrentContest.Name
                        Case "EUAS-CHAMP", "SAMOVAR", "MINITEST40", "MINITEST80", "MOROZ", "RUSFIELD", "RRTC", "RRTCT", "RUSSIAN160",
                             "SRR-JR", "FD-RCC-CW", "FD-RCC-SSB", "RDAC"
                            Encoder = Text.Encoding.UTF8
                        Case Else
                            Encoder = Text.Encoding.ASCII

                    End Select

                    ' FileMode.Create truncates a file that already exists at that path.
                    Using fs As New IO.FileStream(FileName, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
                        Using objwriter As New IO.StreamWriter(fs, Encoder)

                            ' The header is written first; it reads ClaimedScore, which was set
                            ' just above.
                            objwriter.WriteLine(CabrilloString())

                            Do While q.Read

                                ' A single Contact object is reused for every row, and FromRow
                                ' overwrites its fields each time.
                                cLogRecord.FromRow(q, True)
                                ctr += 1
                                ' This is true only for multiples of 100, because \ is integer
                                ' division. For example (250 \ 100) * 100 = 200, which is not 250,
                                ' but 300 gives 300. So status shows every 100th contact.
                                If (ctr \ 100) * 100 = ctr Then
                                    ShowStatus("Exporting contact #" & CStr(ctr), False, False, 1, False)
                                End If

                                line = cLogRecord.CabrilloString(IsPostCabrillo)

                                ' On this marker text the export stops and returns False. The file
                                ' is still closed by the Using blocks and keeps the header and the
                                ' lines written so far.
                                If line = "Bad Sent Exchange" Then
                                    cLogRecord = Nothing
                                    Return False
                                End If
                                objwriter.WriteLine(line)
                            Loop
                            ' The end marker follows the last contact line.
                            objwriter.WriteLine(CabrilloEndString())

                            ShowStatus("Exported " & CStr(ctr) & " contacts to " & FileName, False, False, 1, False)

                        End Using
                    End Using

                    cLogRecord = Nothing

                Finally

                    ' The wait cursor is reset whether the write finished, returned early or
                    ' threw.
                    Cursor.Current = Cursors.Default
                End Try
            End Using

            Return True

        Catch ex As Exception
            ' Any exception, including a failed query, is reported with this message and gives
            ' False. The Finally below closes the reader on every path, including the early
            ' returns.
            MsgBox("Error opening " & FileName & " -- Export aborted", MsgBoxStyle.Critical, "Open Error")
            Return False
        Finally
            If q IsNot Nothing Then q.Close()
        End Try
    End Function

End Class

End Namespace
