' Copies one ADIF field, given as its tag name and value, onto a Contact, and is called once per
' field of a record. Text values are trimmed, often upper-cased and cut to a fixed length, and
' numbers are read with Val or invariant-culture parsing. The Timestamp is built up across calls:
' date fields add a date at midnight plus the ticks already present, and time fields add a
' TimeSpan. So when Timestamp starts at zero ticks, date and time can arrive in either order.
' Module-level flags let the *_OFF fields win over QSO_DATE and TIME_ON, and CurrentContest steers
' how several exchange fields are stored.
Imports System.Globalization
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Data.SQLite


Namespace AlleRel.Net
Partial Module AlleRelCommon
    ''' <summary>
    ''' Returns the tag name when the field is handled or ignored, "**ERROR**" when the file's
    ''' contest does not fit the current contest, and "" when a date or time field is skipped
    ''' because its *_OFF counterpart was already seen.
    ''' </summary>
    Function ProcessNextADIFVariable(ct As Contact, ByVal adifToken As String, ByVal dta As String) As String
        ProcessNextADIFVariable = ""

        Select Case adifToken
            Case "CALL"
                ct.CallSign = Trim(Left(UCase(dta), 15))
            Case "QSO_DATE_OFF"
                ' Reads the date as eight digits: characters 1 to 4 are the year, 5 and 6 the
                ' month, 7 and 8 the day. Adding the old ticks keeps any time of day that a TIME
                ' field has already added.
                ct.Timestamp = New DateTime(Integer.Parse(dta.Substring(0, 4), CultureInfo.InvariantCulture), Integer.Parse(dta.Substring(4, 2), CultureInfo.InvariantCulture), Integer.Parse(dta.Substring(6, 2), CultureInfo.InvariantCulture)).AddTicks((ct.Timestamp.Ticks))
            Case "QSO_DATE"
                ' QSODateOffFound is set outside this function. Once it is set, QSO_DATE is
                ' ignored and the function returns "".
                If QSODateOffFound Then
                    Exit Function
                End If
                ct.Timestamp = New DateTime(Integer.Parse(dta.Substring(0, 4), CultureInfo.InvariantCulture), Integer.Parse(dta.Substring(4, 2), CultureInfo.InvariantCulture), Integer.Parse(dta.Substring(6, 2), CultureInfo.InvariantCulture)).AddTicks((ct.Timestamp.Ticks))
            Case "TIME_OFF"
                Dim TempTS As TimeSpan
                ' "1432" gives 14 h 32 min, and "143205" gives 14:32:05. Any other length leaves
                ' TempTS at zero, so the Timestamp does not change.
                If Len(dta) = 4 Then
                    TempTS = New TimeSpan(Integer.Parse(dta.Substring(0, 2), CultureInfo.InvariantCulture), Integer.Parse(dta.Substring(2, 2), CultureInfo.InvariantCulture), 0)
                End If
                If Len(dta) = 6 Then
                    TempTS = New TimeSpan(Integer.Parse(dta.Substring(0, 2), CultureInfo.InvariantCulture), Integer.Parse(dta.Substring(2, 2)), Integer.Parse(dta.Substring(4, 2)))
                End If
                ct.Timestamp = ct.Timestamp.Add(TempTS)
                agy = 0
                ' ImportedTimestamp holds the timestamp as it stands after the time of day is
                ' added.
                ImportedTimestamp = ct.Timestamp
            Case "TIME_ON"
                ' When TIME_OFF has been seen, TIME_ON is skipped in the same way QSO_DATE is, and
                ' the function returns "".
                If TimeOffFound Then Exit Function
                Dim TempTS As TimeSpan
                If Len(dta) = 4 Then
                    TempTS = New TimeSpan(Integer.Parse(dta.Substring(0, 2), CultureInfo.InvariantCulture), Integer.Parse(dta.Substring(2, 2), CultureInfo.InvariantCulture), 0)
                End If
                If Len(dta) = 6 Then
                    TempTS = New TimeSpan(Integer.Parse(dta.Substring(0, 2), CultureInfo.InvariantCulture), Integer.Parse(dta.Substring(2, 2)), Integer.Parse(dta.Substring(4, 2)))
                End If
                ct.Timestamp = ct.Timestamp.Add(TempTS)
                agy = 0
                ImportedTimestamp = ct.Timestamp
            Case "CONTEST_ID"
                ' Party names longer than 11 characters and ending in QSO-PARTY are reduced to the
                ' bare "QSO-PARTY". For example, "FL-QSO-PARTY" (12 characters) becomes
                ' "QSO-PARTY".
                If Right(dta, 9) = "QSO-PARTY" Then
                    If dta.Length > 11 Then
                        dta = "QSO-PARTY"
                    End If
                End If
                ' The name is cut to the longer of the current contest's two name lengths and must
                ' equal one of them. The DX and HAMCATION contests accept any name. A mismatch
                ' shows a message and returns "**ERROR**".
                ct.ContestName = Trim(Left(dta, Max(Len(CurrentContest.CabrilloName), Len(CurrentContest.Name))))
                If ct.ContestName <> CurrentContest.CabrilloName And ct.ContestName <> CurrentContest.Name And CurrentContest.Name <> "DX" And CurrentContest.Name <> "HAMCATION" Then
                    MsgBox("This file must be imported into a contest of type: " & dta, MsgBoxStyle.Critical, "ADIF Import Error")
                    Return "**ERROR**"
                End If
            Case "MODE"
                ct.Mode = Trim(Left(UCase(dta), 6))
            Case "SUBMODE"
                ct.Mode = Trim(Left(UCase(dta), 6))
            Case "FREQ"
                Dim d As Double
                ' FREQ is in MHz and is stored in kHz rounded to two places, so "14.0255" becomes
                ' 14025.5. If parsing fails, Freq keeps its earlier value.
                If dta.TryParseFromCultureIndependentString(d) Then
                    ct.Freq = Math.Round((d * 1000), 2)
                End If
                ' A bare round figure is replaced here. 10000, 18000 and 24000 become the values
                ' the BAND case uses for 30M, 17M and 12M, and 220000 becomes 222000. This happens
                ' before the band lookup.
                If ct.Freq = 10000 Then
                    ct.Freq = 10100
                End If
                If ct.Freq = 18000 Then
                    ct.Freq = 18068
                End If
                If ct.Freq = 24000 Then
                    ct.Freq = 24890
                End If
                If ct.Freq = 220000 Then
                    ct.Freq = 222000
                End If
                ' XmitFrequency copies Freq only when nothing has set it yet. A FREQ_RX that comes
                ' later still overwrites it.
                If ct.XmitFrequency = 0 Then
                    ct.XmitFrequency = ct.Freq
                End If

                ' Band is set only here, from the final Freq. The BAND field sets Freq alone.
                ct.Band = BandFor(ct.Freq)
            Case "FREQ_RX"
                Dim rxFreq As Double
                If Not dta.TryParseFromCultureIndependentString(rxFreq) Then
                    Exit Select
                End If
                ' Like FREQ, the value is converted from MHz to kHz and rounded to two places. A
                ' value that cannot be parsed leaves XmitFrequency as it was.
                ct.XmitFrequency = Math.Round((rxFreq * 1000), 2)
                Exit Select
            Case "BAND"
                ' BAND only supplies a Freq when no FREQ was seen earlier in the record. Values
                ' are in kHz, so "20M" gives 14000. A band name that is not listed leaves Freq at
                ' 0.
                If ct.Freq <> 0 Then Exit Select
                Select Case UCase(dta)
                    Case "2190M"
                        ct.Freq = 136
                    Case "160M"
                        ct.Freq = 1800
                    Case "80M"
                        ct.Freq = 3500
                    Case "60M"
                        ct.Freq = 5250
                    Case "40M"
                        ct.Freq = 7000
                    Case "30M"
                        ct.Freq = 10100
                    Case "20M"
                        ct.Freq = 14000
                    Case "17M"
                        ct.Freq = 18068
                    Case "15M"
                        ct.Freq = 21000
                    Case "12M"
                        ct.Freq = 24890
                    Case "10M"
                        ct.Freq = 28000
                    Case "6M"
                        ct.Freq = 50000
                    Case "4M"
                        ct.Freq = 70000
                    Case "2M"
                        ct.Freq = 144000
                    Case "1.25M"
                        ct.Freq = 220000
                    Case "70CM"
                        ct.Freq = 432000
                    Case "33CM"
                        ct.Freq = 902000
                    Case "23CM"
                        ct.Freq = 1296000
                    Case "13CM"
                        ct.Freq = 2304000
                    Case "9CM"
                        ct.Freq = 3300000
                    Case "6CM"
                        ct.Freq = 5660000
                    Case "3CM"
                        ct.Freq = 10000000
                    Case "1.25CM"
                        ct.Freq = 24000000
                    Case "6MM"
                        ct.Freq = 47000000
                    Case "4MM"
                        ct.Freq = 75000000
                    Case "2.5MM"
                        ct.Freq = 119980000
                    Case "2MM"
                        ct.Freq = 142000000
                    Case "1MM"
                        ct.Freq = 241000000
                    Case "LIGHT"
                        ct.Freq = 400000000000
                    Case Else
                End Select
            ' All of these tags write the same Sect field, cut to 8 characters. If a record holds
            ' more than one of them, the last one wins.
            Case "ARI_PROV", "ARRL_SECT", "DIG", "DISTRIKT", "DOK", "IOTA", "KDA", "NavClubMbr", "OBLAST", "RDA", "SAC", "SECT", "STATE", "IARU_ZONE", "ITUZ", "SECTION", "NAQSO_SECT", "VE_PROV", "APP_CYRETEC_SECT", "APP_CYRETEC_HQ", "UKEI", "WWPMC"
                ct.Sect = Trim(Left(UCase(dta), 8))
            Case "PFX"
                ct.WPXPrefix = Trim(Left(UCase(dta), 8))
            Case "APP_CYRETEC_PREC", "PRECEDENCE"
                ct.Prec = Trim(Left(UCase(dta), 1))
            Case "APP_CYRETEC_CK", "CHECK"
                ' Val reads the leading number, so "59A" gives 59 and text with no digits gives 0.
                ct.CK = CInt(Val(dta))
            Case "CLASS"
                ct.Exchange1 = dta
            Case "COMMENT"
                ct.Comment = Trim(Left(dta, 60))
            Case "CQZ"
                ct.ZN = CInt(Val(dta))
            Case "GRIDSQUARE"
                ct.GridSquare = Trim(Left(UCase(dta), 6))
            Case "NAME"
                ct.Name = Trim(Left(dta, 20))
            Case "RST_RCVD"
                ' For Field Day logs from WSJT-X or JTDX, RST_RCVD carries the exchange. It is
                ' stored in Exchange1 instead of RCV.
                If LoggedviaWSJTJTDX And (CurrentContest.Name = "FD" Or CurrentContest.Name = "FDGOTA") Then
                    ct.Exchange1 = dta
                    Exit Select
                End If
                ct.RCV = Trim(Left(UCase(dta), 15))
            Case "RST_SENT"
                ct.SNT = Trim(Left(UCase(dta), 10))
            Case "TX_PWR"
                ' The sent power goes to the module variable SPowe, not to the contact. It is
                ' stored only when the trimmed text is present and numeric.
                If Len(Trim(Left(UCase(dta), 15))) > 0 And IsNumeric(Trim(Left(UCase(dta), 15))) Then
                    SPowe = Trim(Left(UCase(dta), 15))
                End If
            Case "RX_PWR"
                ' The RX_PWR value is stored as the contact's Power.
                ct.Power = Trim(Left(UCase(dta), 8))
            Case "SRX"
                ct.NR = CInt(Val(dta))
            Case "STX"
                ct.SentNR = CInt(Val(dta))
            Case "QTH"
                ct.QTH = Trim(Left(dta, MaxQTHLen))
            Case "APP_CYRETEC_EXCHANGE1", "EXCHANGE1"
                ct.Exchange1 = Trim(Left(UCase(dta), 20))
                ' In RDAC and SCCRTTY the exchange is also the section.
                If CurrentContest.Name = "RDAC" Or CurrentContest.Name = "SCCRTTY" Then
                    ct.Sect = ct.Exchange1
                End If
                ' In the UKEI contests a non-numeric exchange keeps only its last two characters,
                ' in both Sect and Exchange1, so "12AB" gives "AB". A numeric one becomes NR, and
                ' Exchange1 is cleared.
                If CurrentContest.Name = "UKEIDXCW" Or CurrentContest.Name = "UKEIDXSSB" Then
                    If Not IsNumeric(ct.Exchange1) Then
                        ct.Sect = Right(ct.Exchange1, 2)
                        ct.Exchange1 = ct.Sect
                    Else
                        ct.NR = CInt(Val(ct.Exchange1))
                        ct.Exchange1 = ""
                    End If
                End If
            Case "APP_CYRETEC_RADIO_NR", "RADIO_NR"
                ct.RadioNr = Val(dta)
            Case "APP_CYRETEC_POINTS", "POINTS"
                ct.Points = CInt(Val(dta))
            Case "OPERATOR"
                ct.Op = Trim(Left(UCase(dta), 20))
            Case "APP_CYRETEC_MISCTEXT"
                ct.MiscText = Trim(Left(UCase(dta), 20))
            Case "APP_CYRETEC_CONTINENT"
                ct.Continent = Trim(Left(UCase(dta), 2))
            Case "APP_CYRETEC_CONTACTTYPE"
                ct.ContactType = Trim(Left(UCase(dta), 1))
            Case "APP_CYRETEC_RUN1RUN2"
                ct.Run1Run2 = CInt(Val(dta))
            Case "APP_CYRETEC_RADIOINTERFACED"
                ct.RadioInterfaced = CShort(Val(dta))
            Case "APP_CYRETEC_ROVERQTH"
                ct.RoverLocation = Trim(Left(UCase(dta), 10))
            Case "APP_CYRETEC_NETBIOSNAME"
                ct.NetBiosName = dta.Trim.ToUpperInvariant
            Case "APP_CYRETEC_ISORIGINAL"
                ' CBool accepts "TRUE", "FALSE" or numeric text. Any other value throws an
                ' InvalidCastException out of this function.
                ct.IsOriginal = CBool(dta.Trim.ToUpperInvariant)
            Case "APP_CYRETEC_ISRUNQSO"
                ct.IsRunQSO = CShort(Val(dta))
            Case "AGE"
                ' AGE is used only in the ALL ASIA contests. Passing it through Val and back to
                ' text removes leading zeros and spaces, so "045" becomes "45".
                If CurrentContest.Name = "ALLASIACW" Or CurrentContest.Name = "ALLASIASSB" Then
                    ct.Exchange1 = CStr(Val(dta))
                End If
            Case "APP_CYRETEC_ID"
                Dim newSerialGuid As Guid = Nothing
                ' A value that is not a valid GUID, or is the empty GUID, is replaced by a new
                ' one. The contact therefore always gets a non-empty id.
                If Not Guid.TryParse(dta, newSerialGuid) Then
                    newSerialGuid = Guid.NewGuid()
                End If
                If newSerialGuid = Guid.Empty Then
                    newSerialGuid = Guid.NewGuid()
                End If
                ct.SetIdProperty(newSerialGuid)
            Case "APP_CYRETEC_CLAIMEDQSO"
                ct.IsClaimedQso = CShort(Val(dta))
            ' EOR and unknown tags change nothing on the contact, but they still return their tag
            ' name as handled.
            Case "EOR"
            Case Else
        End Select
        ProcessNextADIFVariable = adifToken
    End Function

End Module
End Namespace
