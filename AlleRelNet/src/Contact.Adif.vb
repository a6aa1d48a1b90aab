' Builds one ADIF record for a contact as a single string by appending the output of ADIFParm for
' each field, then closing with an end-of-record marker. ContestName decides how the received
' section value is split into ADIF fields, and whether grid, zone and serial fields are written or
' replaced by string forms. Several branches take the tag name from
' Station.CurrentContest.contestobj.SectionADIFName, and the rover and HAMSPIR paths read
' Station.CurrentContestInstance, so those objects must exist before this runs. Mode is normalized
' first and then emitted either as MODE alone or as MODE plus SUBMODE.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net

Partial Public Class Contact

    Public Function ADIFString() As String
        Dim s As String = ""
        Dim Logmode As String
        Dim LogSect As String

        s &= ADIFParm("CALL", CallSign)
        ' The date and both times come from the same Timestamp, so TIME_OFF always equals TIME_ON.
        s &= ADIFParm("QSO_DATE", Format(Timestamp, "yyyyMMdd"))
        s &= ADIFParm("TIME_ON", Format(Timestamp, "HHmmss"))
        s &= ADIFParm("TIME_OFF", Format(Timestamp, "HHmmss"))

        If Len(Sect) > 0 Then
            Select Case ContestName
                Case "IOTA"             ' Short IOTA designator in section field
                    ' If the text after the first two characters is not numeric, CInt raises an
                    ' error and that append is skipped, so the field is left out instead of
                    ' failing the record. For example, Sect "EU5" gives IOTA "EU-005" and SECT
                    ' "EU005".
                    On Error Resume Next
                    s &= ADIFParm("IOTA", Left(Sect, 2) & "-" & Format((CInt(Mid(Sect, 3))), "000"))
                    s &= ADIFParm("SECT", Left(Sect, 2) & Format((CInt(Mid(Sect, 3))), "000"))
                    ' Restores normal error handling so later failures in this method are not
                    ' silently skipped.
                    On Error GoTo 0
                Case "IARU"             ' HQ or Section
                    ' Numeric values go under the contest's configured tag, and an empty tag
                    ' writes nothing. Non-numeric values are written as APP_CYRETEC_HQ.
                    If IsNumeric(Sect) Then
                        LogSect = Station.CurrentContest.contestobj.SectionADIFName
                        If Len(LogSect) > 0 Then
                            s &= ADIFParm(LogSect, Sect)
                        Else           ' Do nothing
                        End If
                    Else
                        s &= ADIFParm("APP_CYRETEC_HQ", Sect)
                    End If
                Case "RUSSIANDX", "RUSDXRTTY"           ' Region or State
                    ' A numeric value becomes a received serial-style field, and anything else is
                    ' logged as STATE.
                    If IsNumeric(Sect) Then
                        s &= ADIFParm("SRX", Sect)
                    Else
                        s &= ADIFParm("STATE", Sect)
                    End If

                Case "UKEIDX"           ' Region or County
                    If IsNumeric(Sect) Then
                        s &= ADIFParm("SRX", Sect)
                    Else
                        s &= ADIFParm("STATE", Sect)
                    End If
                Case "RDAC"                 ' State + County
                    ' A leading digit marks the whole value as SRX. Otherwise the first two
                    ' characters are the state, and the county joins them with the last two. For
                    ' example, "MO12" gives STATE "MO" and CNTY "MO-12".
                    If IsNumeric(Left(Sect, 1)) Then
                        s &= ADIFParm("SRX", Sect)
                    Else
                        s &= ADIFParm("STATE", Left(Sect, 2))
                        If Len(Sect) > 2 Then
                            s &= ADIFParm("CNTY", Left(Sect, 2) & "-" & Right(Sect, 2))
                        End If
                    End If

                Case "LZDX"
                    LogSect = Station.CurrentContest.contestobj.SectionADIFName
                    ' This branch does not check for an empty tag name. A non-numeric Sect writes
                    ' the fixed value "28" under that tag.
                    If IsNumeric(Sect) Then
                        s &= ADIFParm(LogSect, Sect)
                    Else
                        s &= ADIFParm(LogSect, "28")
                    End If
                Case "RCCCUP"
                    LogSect = Station.CurrentContest.contestobj.SectionADIFName
                    If IsNumeric(Sect) Then
                        s &= ADIFParm(LogSect, Sect)
                    Else
                        ' A non-numeric Sect falls back to the zone value ZN.
                        s &= ADIFParm(LogSect, ZN)
                    End If

                Case "HAMSPIRCW", "HAMSPIRSSB", "HAMSPIRIT"
                    LogSect = Station.CurrentContest.contestobj.SectionADIFName
                    If Len(LogSect) > 0 Then
                        ' Only the first two characters of Sect are logged for these contests.
                        s &= ADIFParm(LogSect, Left(Sect, 2))
                    Else           ' Do nothing
                    End If

                Case Else
                    LogSect = Station.CurrentContest.contestobj.SectionADIFName
                    If Len(LogSect) > 0 Then
                        s &= ADIFParm(LogSect, Sect)
                    Else        ' Do nothing
                    End If
            End Select
        End If

        s &= ADIFParm("BAND", ADIFBand(Freq))

        ' Sideband and reverse variants collapse to one log mode. Unlisted modes pass through
        ' unchanged.
        Select Case Mode
            Case "USB", "LSB"
                Logmode = "SSB"
            Case "CW", "CW-R"
                Logmode = "CW"
            Case "RTTY", "RTTY-R"
                Logmode = "RTTY"
            Case Else
                Logmode = Mode
        End Select

        s &= ADIFParm("STATION_CALLSIGN", Station.MyCall)
        If XmitFrequency <> 0 Then
            ' The frequency is divided by 1000 and given five decimals. Commas are then replaced
            ' so that locales using a decimal comma still emit a period. For example, 14025.5
            ' becomes "14.02550".
            s &= Replace(ADIFParm("FREQ", Format(XmitFrequency / 1000, "0.00000")), ",", ".")
        End If
        If Len(Comment) > 0 Then s &= ADIFParm("COMMENT", Comment)


        Select Case ContestName
            Case "QSOPARTY"
                ' For a QSO party, the contest id is built from the subtype, so subtype "X" gives
                ' "X-QSO-PARTY".
                s &= ADIFParm("CONTEST_ID", ContestSubType & "-QSO-PARTY")
            Case Else
                s &= ADIFParm("CONTEST_ID", ContestCabrilloName)
        End Select

        ' FREQ_RX is written even when Freq is 0, which yields "0.00000".
        s &= Replace(ADIFParm("FREQ_RX", Format(Freq / 1000, "0.00000")), ",", ".")
        If Len(Prec) > 0 Then s &= ADIFParm("PRECEDENCE", Prec)

        'Check Part
        If (Mid(ContestName, 1, 2) = "SS") Or (Mid(ContestName, 1, 2) = "RR") Then
            ' CHECK is written only when the contest name starts with "SS" or "RR".
            s &= ADIFParm("CHECK", CK)
        End If

        Select Case Logmode
            ' These digital modes are logged under a parent MODE, with the specific mode moved to
            ' SUBMODE.
            Case "FT4", "FT2", "MFSK8", "MFSK16"
                s &= ADIFParm("MODE", "MFSK")
                s &= ADIFParm("SUBMODE", Logmode)
            Case "PSK31", "PSK63", "PSK125", "PSK250", "QPSK31", "QPSK63", "QPSK125", "QPSK250"
                s &= ADIFParm("MODE", "PSK")
                s &= ADIFParm("SUBMODE", Logmode)
            Case Else
                s &= ADIFParm("MODE", Logmode)
        End Select

        If Len(Name) > 0 Then s &= ADIFParm("NAME", Name)
        If Len(QTH) > 0 Then s &= ADIFParm("QTH", QTH)


        If Len(RCV) > 0 Then s &= ADIFParm("RST_RCVD", RCV)
        If Len(SNT) > 0 Then s &= ADIFParm("RST_SENT", SNT)

        ' Station power is written only when it is a non-empty numeric string.
        If Len(Station.SPowe) > 0 And IsNumeric(Station.SPowe) Then
            s &= ADIFParm("TX_PWR", Station.SPowe)
        End If
        If Len(Power) > 0 Then s &= ADIFParm("RX_PWR", Power)


        If Len(Op) > 0 Then s &= ADIFParm("OPERATOR", Op)

        Select Case ContestName
            Case "HAMSPIRCW", "HAMSPIRSSB", "HAMSPIRIT"
            Case Else
                ' HAMSPIR contests omit GRIDSQUARE and log Sect as SRX_STRING in place of the
                ' numeric serial NR.
                If Len(Trim(GridSquare)) > 0 Then s &= ADIFParm("GRIDSQUARE", GridSquare)

        End Select

        Select Case ContestName
            Case "HAMSPIRCW", "HAMSPIRSSB", "HAMSPIRIT"
                s &= ADIFParm("SRX_STRING", Sect)
            Case Else
                If NR > 0 Then
                    s &= ADIFParm("SRX", NR)
                End If
        End Select

        If ZN > 0 Then
            Select Case ContestName
                ' These contests write no CQZ. HAMSPIR contests write the country's CQ zone rather
                ' than ZN, but still only when ZN is above 0.
                Case "RRTC", "RRTCT", "LZDX", "RUSDXRTTY", "IARU"
                Case "HAMSPIRCW", "HAMSPIRSSB", "HAMSPIRIT"
                    s &= ADIFParm("CQZ", Country.CQZone)
                Case Else
                    s &= ADIFParm("CQZ", ZN)
            End Select
        End If

        Select Case ContestName
            Case "HAMSPIRCW", "HAMSPIRSSB", "HAMSPIRIT"
                ' HAMSPIR contests log the instance's sent exchange text instead of the numeric
                ' SentNR.
                s &= ADIFParm("STX_STRING", Station.CurrentContestInstance.SentExchange)
            Case Else
                If SentNR > 0 Then
                    s &= ADIFParm("STX", SentNR)
                End If
        End Select

        If ContestName = "UKSMG" Then
            If Len(Country.CountryPrefix) > 0 Then
                ' The uppercased country prefix is written only for UKSMG.
                s &= ADIFParm("APP_CYRETEC_DXCC", SharedCode.UCase(Country.CountryPrefix))
            End If
        End If

        Select Case ContestName
            Case "ALLASIACW", "ALLASIASSB"
                If Len(Exchange1) > 0 Then
                    ' All Asian contests log Exchange1 as AGE. Every other contest keeps it in an
                    ' application field.
                    s &= ADIFParm("AGE", Exchange1)       ' Added for All Asian
                End If
            Case Else
                If Len(Exchange1) > 0 Then
                    s &= ADIFParm("APP_CYRETEC_EXCHANGE1", Exchange1)
                End If
        End Select
        ' Points, radio number and the following status fields are written for every contact,
        ' whatever their values.
        s &= ADIFParm("APP_CYRETEC_POINTS", Points)
        s &= ADIFParm("APP_CYRETEC_RADIO_NR", RadioNr)

        If Len(Trim(MiscText)) > 0 Then
            s &= ADIFParm("APP_CYRETEC_MISCTEXT", Trim(MiscText))
        End If

        If Len(Trim(Continent)) > 0 Then
            s &= ADIFParm("APP_CYRETEC_CONTINENT", Trim(Continent))
        End If

        s &= ADIFParm("APP_CYRETEC_CONTACTTYPE", ContactType)
        s &= ADIFParm("APP_CYRETEC_RUN1RUN2", Run1Run2)
        s &= ADIFParm("APP_CYRETEC_RADIOINTERFACED", RadioInterfaced)
        s &= ADIFParm("APP_CYRETEC_ISORIGINAL", IsOriginal)
        s &= ADIFParm("APP_CYRETEC_NETBIOSNAME", NetBiosName)
        s &= ADIFParm("APP_CYRETEC_ISRUNQSO", IsRunQSO)

        If Len(Trim(RoverLocation)) > 0 Then
            s &= ADIFParm("APP_CYRETEC_RoverQth", Trim(RoverLocation))
            ' RoverQth is written whenever the location is non-blank. MY_GRIDSQUARE is added only
            ' for a 4- or 6-character value that passes IsValidGridCheck.
            If Len(Trim(RoverLocation)) = 4 Or Len(Trim(RoverLocation)) = 6 Then
                If IsValidGridCheck(RoverLocation, Len(Trim(RoverLocation))) Then
                    s &= ADIFParm("MY_GRIDSQUARE", Trim(RoverLocation))
                End If
            End If
            ' A county field is added only when the lookup against the instance subtype returns a
            ' non-empty result.
            If Len(DBSupport.ValidateInLookup("QSOPARTY", Trim(RoverLocation), Station.CurrentContestInstance.SubType, False)) <> 0 Then
                s &= ADIFParm("APP_CYRETEC_ROVERCNTY", Trim(RoverLocation))
            End If
        End If

        s &= ADIFParm("PFX", Trim(WPXPrefix))
        s &= ADIFParm("APP_CYRETEC_MULT1", Trim(IsMultiplier1))
        s &= ADIFParm("APP_CYRETEC_MULT2", Trim(IsMultiplier2))
        s &= ADIFParm("APP_CYRETEC_MULT3", Trim(IsMultiplier3))
        s &= ADIFParm("APP_CYRETEC_ID", Id.ToString("N"))
        s &= ADIFParm("APP_CYRETEC_CLAIMEDQSO", IsClaimedQso)
        ' The record ends with a leading space and "<EOR>", so records appended back to back stay
        ' separated.
        s &= " <EOR>"

        Return s

    End Function

End Class

End Namespace
