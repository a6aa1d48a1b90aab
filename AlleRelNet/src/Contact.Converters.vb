' Turns one contact's fields into log-export text and recomputes its scoring. ADIFParm builds a
' single ADIF tag, REG1TESTString builds a semicolon-delimited REG1TEST line, and the two Cabrillo
' setters fill a structure the caller passes in. For VHF and up, the standard setter gets its band
' label from CabrilloBandString. Rescore runs the country, band, multiplier, zone, duplicate and
' points logic again, and sets IsChanged whenever a value differs from before.
Imports System.Diagnostics.CodeAnalysis

Namespace AlleRel.Net
Partial Public Class Contact

#Region "Converters"


    ''' <summary>
    ''' Returns an empty string when aStr is empty, because a non-empty length counts as True.
    ''' Otherwise it returns a leading space, then the tag, the length and the value. For example,
    ''' Typ "CALL" with aStr "K1ABC" gives " &lt;CALL:5&gt;K1ABC".
    ''' </summary>
    Public Function ADIFParm(ByRef Typ As String, ByRef aStr As String) As String
        Dim ADIFPrm As String = ""

        If Len(aStr) Then ADIFPrm = " <" & Typ & ":" & Len(aStr) & ">" & aStr

        Return ADIFPrm

    End Function

    ''' <summary>
    ''' Fields are added in a fixed order, each ending in a semicolon except the last flag, so an
    ''' empty field still takes its place in the line.
    ''' </summary>
    Public Function REG1TESTString() As String
        Dim REG1String As String = ""
        REG1String = REG1String & Format(Timestamp, "yyMMdd") & ";"
        REG1String = REG1String & Format(Timestamp, "HHmm") & ";"
        REG1String = REG1String & CallSign & ";"
        Dim modevalue As String
        ' A mode not listed here gives an empty mode field, but its semicolon is still written.
        Select Case Mode
            Case "USB", "LSB"
                modevalue = "1"
            Case "CW", "CW-R"
                modevalue = "2"
            Case "AM"
                modevalue = "5"
            Case "FM"
                modevalue = "6"
            Case "RTTY", "RTTY-R"
                modevalue = "7"
            Case Else
                modevalue = ""
        End Select
        REG1String = REG1String & modevalue & ";"   ' Id for Mode
        REG1String = REG1String & SNT & ";"         ' Send Signal Report
        ' For VHFNAC both serial-number fields are left empty. Otherwise they are zero-padded to
        ' three digits, so SentNR 7 becomes "007".
        If ContestName = "VHFNAC" Then
            REG1String = REG1String & ";"
        Else
            REG1String = REG1String & Format(SentNR, "000") & ";"
        End If

        REG1String = REG1String & RCV & ";"         ' Received Signal Report
        If ContestName = "VHFNAC" Then
            REG1String = REG1String & ";"
        Else
            REG1String = REG1String & Format(NR, "000") & ";"
        End If

        If Exchange1.Length > 0 Then
            REG1String = REG1String & Exchange1 & ";"
        Else
            REG1String = REG1String & ";"
        End If

        REG1String = REG1String & GridSquare.Trim & ";"    ' Square Qth Locator
        REG1String = REG1String & Points & ";"      ' Old Contact Point Value
        REG1String = REG1String & ";"               ' Not in Log
        ' The nationality marker "N" is written only when Sect is non-empty.
        If Len(Sect) Then
            REG1String = REG1String & "N;"             ' Nationality (N for Nationality)
        Else
            REG1String = REG1String & ";"             ' Nationality (N for Nationality)
        End If

        REG1String = REG1String & ";"             ' OM Re. Equipment (not used by logger)
        ' A zero-point contact ends the line with "D". Any other contact ends just after the last
        ' semicolon.
        If Points = 0 Then
            REG1String = REG1String & "D"             ' Regioni Doppi flag (not used by logger)
        Else
            REG1String = REG1String & ""             ' Regioni Doppi flag (not used by logger)
        End If

        REG1TESTString = REG1String

    End Function
    ''' <summary>
    ''' The listed Band values map to labels that differ from the number, such as 420 to "432" or
    ''' 1240 to "1.2G". Any other Band is printed as a plain integer, so 144 gives "144".
    ''' </summary>
    Private Function CabrilloBandString() As String
        Dim bandString As String = ""

        Select Case Band
            Case 420
                bandString = "432"
            Case 1240
                bandString = "1.2G"
            Case 2300
                bandString = "2.3G"
            Case 3300
                bandString = "3.4G"
            Case 5650
                bandString = "5.7G"
            Case 10000
                bandString = "10G"
            Case 24000
                bandString = "24G"
            Case 47000
                bandString = "47G"
            Case 76000
                bandString = "75G"
            Case 122250
                bandString = "123G"
            Case 134000
                bandString = "134G"
            Case 241000
                bandString = "241G"
            Case 400000000
                bandString = "LIGHT"
            Case Else
                bandString = Format(Band, "0")

        End Select
        Return bandString
    End Function

    ''' <summary>
    ''' Fills a standard Cabrillo QSO structure passed by reference. The IsClaimedQso flag chooses
    ''' between "QSO:" and "X-QSO:".
    ''' </summary>
    Private Sub SetStdCabrilloFields(ByRef c As AlleRelCommon.CabrilloQSOStd, Optional ByRef CheckForNonIntfcRadio As Boolean = False)
        If Me.IsClaimedQso = 1 Then
            c.QSO = "QSO:"
        Else
            c.QSO = "X-QSO:"
        End If

        ' At 50000 and above, the frequency column holds the band label instead of a frequency.
        ' Padding with five spaces and keeping the rightmost five right-aligns it, so "1.2G"
        ' becomes " 1.2G".
        If Freq >= 50000 Then
            c.Freq = Right(Space(5) & CabrilloBandString(), 5)
        Else
            ' Below 50000, AbsBandBottom(Freq) replaces the logged frequency only when the radio
            ' is not interfaced and the caller asked for this check.
            If RadioInterfaced = 0 And CheckForNonIntfcRadio = True Then 'This is a contact made using a non-intfc radio and QSYed and SAP contest
                c.Freq = Right(Space(5) & Format(AbsBandBottom(Freq), "0"), 5)
            Else
                c.Freq = Right(Space(5) & Format(Freq, "0"), 5)
            End If
        End If

        Select Case Mode
            Case "CW", "CW-R"
                c.Mode = "CW"
            Case "USB", "LSB", "AM", "SSB"
                c.Mode = "PH"
            Case "RTTY", "RTTY-R"
                c.Mode = "RY"

            ' For PSK modes, DigitalModeSqlString is called with a fresh Contact that carries only
            ' the mode. An empty result gives "PK", or a per-contest code for the named contests.
            ' A non-empty result gives "DG" for three contests and "RY" for all others.
            Case "PSK31", "PSK63", "PSK125"
                Dim c1 As New Contact
                c1.Mode = Me.Mode
                Dim ModeOut As String = Station.CurrentContest.DigitalModeSqlString(c1)
                If ModeOut = "" Then
                    c.Mode = "PK"
                    Select Case Station.CurrentContest.Name
                        Case "RSGB80MCC", "EAPSK"
                            c.Mode = "PS"
                        Case "RUS-WW-PSK", "RUSDXPSK", "EUPSKDX", "RFCDIGI", "SRRCUPDIGI", "EPCRUDX", "EPCPSK63QP", "RUS-WW-MM", "RUS-WW-DIG", "EPCFDXRTTY", "EPCFRRTTY", "EPCFEURTTY", "ARKTDIGI"
                            Select Case Mode
                                Case "PSK31"
                                    c.Mode = "PS"
                                Case "PSK63"
                                    c.Mode = "PM"
                                Case "PSK125"
                                    c.Mode = "PO"
                            End Select
                    End Select
                Else
                    Select Case Station.CurrentContest.Name
                        Case "ARRLRTTY", "FTROUNDUP", "WFD"
                            Select Case Mode
                                Case "PSK31"
                                    c.Mode = "DG"
                                Case "PSK63"
                                    c.Mode = "DG"
                                Case "PSK125"
                                    c.Mode = "DG"
                            End Select
                        Case Else
                            c.Mode = "RY"
                    End Select
                End If
            Case "QPSK31", "QPSK63", "QPSK125", "QPSK250"
                If Station.CurrentContest.Name = "CISDXQPSK" Then
                    c.Mode = "QM"
                Else
                    c.Mode = "QP"
                End If

            Case "JT9", "JT65", "FT8", "WSPR-2", "T10", "QRA64", "ISCAT", "MSK144", "FT4", "FT2", "Q65"
                c.Mode = "DG"
            Case Else
                ' Unlisted modes use the first two characters of their name, so "FM" stays "FM".
                c.Mode = Left(Me.Mode, 2)

        End Select

        c.aDate = Format(Timestamp, "yyyy-MM-dd")
        c.Time = Format(Timestamp, "HHmm")
        c.sentCall = Station.MyCall
        ' Both signal reports are cut to three characters and followed by a space.
        c.SentRST = Mid(SNT, 1, 3) & " "
        c.RcvdCall = CallSign
        c.RcvdRST = Mid(RCV, 1, 3) & " "
        ' Select Case 1 = 1 compares against True, so the first Case whose expression is True
        ' wins. Multi-one and multi-two entries both get Run1Run2 - 1.
        Select Case 1 = 1
            Case Station.CurrentContestInstance.IsMultiOne()
                c.stationnr = Run1Run2 - 1
            Case Station.CurrentContestInstance.IsMultiTwo
                c.stationnr = Run1Run2 - 1
            Case Else
                c.stationnr = " " ' it seems for the feb sprint there is no transmitter #
        End Select

    End Sub

    ''' <summary>
    ''' Cabrillo setter for the CabrilloQSOSS structure. The frequency is always numeric and
    ''' zero-padded to five digits, so 7025 gives "07025", with no band label. Modes not listed
    ''' leave c.Mode untouched, and no report fields are set.
    ''' </summary>
    Private Sub SetStdSSCabrilloFields(ByRef c As AlleRelCommon.CabrilloQSOSS,
                                       Optional ByRef CheckForNonIntfcRadio As Boolean = False)
        If Me.IsClaimedQso = 1 Then
            c.QSO = "QSO:"
        Else
            c.QSO = "X-QSO:"
        End If
        If RadioInterfaced = 0 And CheckForNonIntfcRadio = True Then 'This is a contact made using a non-intfc radio
            c.Freq = Format(AbsBandBottom(Freq), "00000")
        Else
            c.Freq = Format(Freq, "00000")
        End If
        Select Case Mode
            Case "CW", "CW-R"
                c.Mode = "CW"
            Case "USB", "LSB", "PH", "SSB"
                c.Mode = "PH"
            Case "RTTY", "RTTY-R"
                c.Mode = "RY"
            ' These digital modes are written as "RY" in this layout.
            Case "JT9", "JT65", "FT8", "WSPR-2", "T10", "QRA64", "ISCAT", "MSK144", "FT4", "FT2", "Q65"
                c.Mode = "RY"
        End Select

        c.aDate = Format(Timestamp, "yyyy-MM-dd")
        c.Time = Format(Timestamp, "HHmm")
        c.sentCall = Station.MyCall
        c.RcvdCall = CallSign

    End Sub

#End Region
#Region "Adjust Points"
    ''' <summary>
    ''' Country and band are updated before the multiplier and duplicate checks, which are handed Me
    ''' and so see the updated fields.
    ''' </summary>
    Public Sub Rescore() 'sets is changed flag;
        Dim oldContinent As String
        Dim oldCountryPrefix As String
        Dim l As Int32  'holding variable

        ' The old values are saved before FindCountry runs, so that changes can be detected
        ' afterward.
        oldContinent = mvarContinent
        oldCountryPrefix = mvarCountryPrefix

        ' IsChanged is reset here, so it reflects only this call's differences.
        IsChanged = False

        Country.FindCountry(CallSign)
        CountryPrefix = Country.CountryPrefix

        ' The band is derived again from the frequency and is only assigned when it differs.
        If Band <> BandFor(Freq) Then
            Band = BandFor(Freq)
            IsChanged = True
        End If

        If CountryPrefix <> oldCountryPrefix Then IsChanged = True
        If Country.Continent <> oldContinent Then
            Continent = Country.Continent
            IsChanged = True
        End If

        Dim tf As Short = TFasNum(DBSupport.IsMultiplier(Me))
        ' Contests whose name contains "WAE" skip the first-multiplier update.
        If Station.CurrentContest.Name.Contains("WAE") = False Then
            If tf <> IsMultiplier1 Then
                IsMultiplier1 = tf
                IsChanged = True
            End If
        End If
        Select Case Station.CurrentContest.Name
            Case "IARU", "WRTC"
                ' ZN is overwritten from Sect only when the contact has no error string and Sect
                ' is numeric.
                If Station.CurrentContest.QsoErrorString(Me) = "" Then 'Don't mess with ZN if contact has an error!
                    If IsNumeric(Sect) Then
                        If ZN.ToString <> Sect Then
                            IsChanged = True
                            ZN = Sect
                        End If
                    End If
                End If
            ' Exchange1 is rebuilt from Sect when NR is 0, otherwise from NR. This branch never
            ' sets IsChanged.
            Case "ARRLRTTY"
                If NR = 0 Then
                    Exchange1 = Sect
                Else
                    Exchange1 = NR
                End If
            Case "9ADX"
                If Station.CurrentContest.QsoErrorString(Me) = "" Then
                    If IsNumeric(Exchange1) Then
                        If ZN.ToString <> Exchange1 Then
                            IsChanged = True
                            ZN = Exchange1
                        End If
                    End If
                End If
        End Select

        With Station.CurrentContest
            ' The second multiplier is checked only when Nummults is above 1, and the third only
            ' when Nummults is exactly 3.
            If .Nummults > 1 Then
                tf = TFasNum(DBSupport.IsMultiplierTwo(Me))
                If tf <> IsMultiplier2 Then
                    IsMultiplier2 = tf
                    IsChanged = True
                End If

                If .Nummults = 3 Then
                    tf = TFasNum(DBSupport.IsMultiplierThree(Me))
                    If tf <> IsMultiplier3 Then
                        IsMultiplier3 = tf
                        IsChanged = True

                    End If
                End If
            End If

            ' l keeps the old ZN. A ZN of 0 is replaced by Country.DefaultCQZone(Me), and a
            ' difference from l marks the change.
            l = ZN
            If ZN = 0 Then ZN = Country.DefaultCQZone(Me)
            If l <> ZN Then IsChanged = True
        End With

        Dim sCType As String = ContactType
        ' A duplicate gets zero points and type "D". Otherwise CForceComputePoints is set before
        ' ComputePoints, and IsWorkable then picks type "" or "N".
        If DBSupport.IsDuplicate(Me) Then
            l = Points
            Points = 0
            ContactType = "D"
            If l <> Points Then IsChanged = True
        Else
            l = Points
            UserDefContest.CForceComputePoints = True
            ComputePoints()
            If Points <> l Then IsChanged = True

            If IsWorkable() Then
                ContactType = ""
            Else
                ContactType = "N"
            End If
        End If

        ' ContactType is compared with the value saved before either branch ran.
        If sCType <> ContactType Then IsChanged = True

    End Sub

    ''' <summary>
    ''' Turns a value that is tested as a Boolean into 1 or 0, so it can be compared with the Short
    ''' multiplier flags.
    ''' </summary>
    Private Function TFasNum(ByRef aBoolean As Object) As Short
        If aBoolean Then
            Return (1)
        Else
            Return (0)
        End If
    End Function

#End Region

End Class
End Namespace
