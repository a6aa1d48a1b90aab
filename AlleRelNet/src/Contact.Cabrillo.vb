' Loads a contact from a SQLite data reader row, checks its mode against the current contest,
' gives bearings to it, and renders it as a fixed-width Cabrillo QSO line. FromRow first resets
' every backing field to a default and then applies the row's values, mostly through properties,
' before validating the stored ID as a GUID. CabrilloString chooses a renderer from the current
' contest's CabrilloFormat number. CabrilloString1 fills a CabrilloQSOStd and hands it to
' ConvertCabrilloStructStdToString, which pads each field to a fixed column width. Scoring and
' Cabrillo output both read Station.CurrentContest and Station.CurrentContestInstance, so those
' must be set first.
Imports System.Text
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Public Class Contact

    ''' <summary>
    ''' When FindCountry is True the call is assigned through the CallSign property; when False it
    ''' goes straight into the backing field, bypassing whatever that property's setter does.
    ''' </summary>
    Public Sub FromRow(ByVal rdr As SQLiteDataReader, Optional ByVal FindCountry As Boolean = True)
        Try
            mvarTimeStamp = rdr("TS")
            mvarCountryPrefix = ""
            If FindCountry Then
                CallSign = rdr("Call")
            Else
                mvarCallSign = rdr("Call")
            End If
            ' Fields are reset before any row value is applied so nothing from a previously loaded
            ' row survives; RadioNr, Run1Run2 and RadioInterfaced default to 1 rather than 0.
            mvarFreq = 0
            mvarXmitFrequency = 0
            mvarMode = ""
            mvarContestName = ""
            mvarSNT = ""
            mvarRCV = ""
            mvarStationPrefix = ""
            mvarQTH = ""
            mvarName = ""
            mvarComment = ""
            mvarNR = 0
            mvarSect = ""
            mvarPrec = ""
            mvarCK = 0
            mvarZN = 0
            mvarSentNR = 0
            mvarPoints = 0
            mvarIsMultiplier1 = 0
            mvarIsMultiplier2 = 0
            mvarPower = ""
            mvarBand = 0
            mvarWPXPrefix = ""
            mvarExchange1 = ""
            mvarRadioNr = 1
            mvarContestNR = 0
            mvarOperator = ""
            mvarGridSquare = ""
            mvarIsMultiplier3 = 0
            mvarMiscText = ""
            mvarContinent = ""
            mvarContactType = ""
            mvarRun1Run2 = 1
            mvarRoverLocation = ""
            mvarRadioInterfaced = 1
            mvarIsOriginal = False
            mvarNetBiosName = ""
            mvarIsRunQSO = 0

            ' Freq, Band, QSXFreq, NR, CK, ZN, SentNR and Points are read without NullsOk, so a
            ' null there makes the conversion throw; the catch then stops loading and later fields
            ' keep their reset defaults.
            Freq = rdr("Freq")
            Band = rdr("Band")
            XmitFrequency = rdr("QSXFreq")
            Mode = NullsOk(rdr("Mode"))
            ContestNR = NullsOk(rdr("ContestNR"))
            ContestName = NullsOk(rdr("ContestName"))
            ' When the reader reports a CabrilloName column, the contest's Cabrillo name and
            ' subtype come from the row; otherwise they are taken from the current contest and its
            ' instance.
            If rdr.GetOrdinal("CabrilloName") <> -1 Then
                ContestCabrilloName = NullsOk(rdr("CabrilloName"))
                ContestSubType = NullsOk(rdr("SubType"))
            Else
                ContestCabrilloName = Station.CurrentContest.CabrilloName
                ContestSubType = Station.CurrentContestInstance.SubType
            End If
            SNT = NullsOk(rdr("SNT"))
            RCV = NullsOk(rdr("RCV"))
            ' The stored prefix is written to the backing field after the call sign has been set,
            ' so it replaces any prefix produced while the call was assigned.
            mvarCountryPrefix = NullsOk(rdr("CountryPrefix"))
            StationPrefix = NullsOk(rdr("StationPrefix"))
            QTH = NullsOk(rdr("QTH"))
            Name = NullsOk(rdr("name"))
            Comment = NullsOk(rdr("Comment"))
            NR = rdr("NR")
            Sect = NullsOk(rdr("Sect"))
            Prec = NullsOk(rdr("Prec"))
            CK = rdr("CK")
            ZN = rdr("ZN")
            SentNR = rdr("SentNR")
            Points = rdr("Points")
            IsMultiplier1 = NullsOk(rdr("IsMultiplier1"))
            IsMultiplier2 = NullsOk(rdr("IsMultiplier2"))
            Power = NullsOk(rdr("Power"))
            WPXPrefix = NullsOk(rdr("WPXPrefix"))
            Exchange1 = NullsOk(rdr("Exchange1"))
            ' Val turns the text into a number, so an empty or non-numeric value becomes 0.
            RadioNr = Val(NullsOk(rdr("RadioNR")))
            Op = NullsOk(rdr("Operator"))
            GridSquare = NullsOk(rdr("GridSquare"))
            IsMultiplier3 = Val(NullsOk(rdr("IsMultiplier3")))
            MiscText = NullsOk(rdr("MiscText"))
            Continent = NullsOk(rdr("Continent"))
            ContactType = NullsOk(rdr("ContactType"))
            Run1Run2 = NullsOk(rdr("Run1Run2"))
            RoverLocation = NullsOk(rdr("RoverLocation"))
            RadioInterfaced = Val(NullsOk(rdr("RadioInterfaced")))
            ContactNetworkedCompNr = Val(NullsOk(rdr("NetworkedCompNr")))
            NetBiosName = NullsOk(rdr("NetBiosName"))
            ' A null IsOriginal column is read as False.
            If IsDBNull(rdr("IsOriginal")) Then
                IsOriginal = False
            Else
                IsOriginal = rdr("IsOriginal")
            End If
            IsRunQSO = Val(NullsOk(rdr("IsRunQSO")))
            ' Cleared only after every property has been assigned, so a freshly loaded contact
            ' starts out unchanged.
            IsChanged = False

            Dim idtext = CStr(rdr("ID"))
            ' An ID that does not parse, or parses to the empty GUID, is replaced by a new GUID
            ' and logged; the contact then carries an ID that differs from the one stored in its
            ' row.
            If Not Guid.TryParse(idtext, mvarId) OrElse mvarId = Guid.Empty Then
                mvarId = Guid.NewGuid()
                LogError($"Contact.ToRow fetched an ID from the database that was not in the format of a GUID: Call: '{mvarCallSign}', contest Sql:'{Station.CurrentContest.SQLWhereString}', ID:'{idtext}'", "", False)
            End If

            mvarIsClaimedQso = NullsOk(rdr("CLAIMEDQSO"))
            ' The loaded timestamp and call are kept separately, so the values as read stay
            ' available after Timestamp or CallSign is edited.
            DeleteTs = Timestamp
            OldCall = CallSign

        Catch ex As Exception

            ' Any exception ends loading partway: fields assigned before it keep their row values
            ' and the rest keep their reset defaults.
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the backing field directly, bypassing the SNT property.
    ''' </summary>
    Public Function BaseSNT() As String

        Return mvarSNT

    End Function

    Public Function BaseRCV() As String
        Return mvarRCV
    End Function

    ''' <summary>
    ''' Points come from the contest's own scoring only when the mode fits the contest's mode
    ''' category; any other mode scores 0.
    ''' </summary>
    Public Sub ComputePoints()

        If IsCorrectMode() Then
            Points = Station.CurrentContest.ComputePoints(Me)
        Else
            Points = 0
        End If

    End Sub

    ''' <summary>
    ''' Matches Mode against the instance's mode category. For example, category "PSK" with Mode
    ''' "FT8" passes because Left("FT8", 2) is "FT". SSB accepts USB, LSB, FM, AM and SSB; DIGITAL
    ''' accepts the same digital list as MIXED but not the voice modes or CW; an unrecognised
    ''' category accepts every mode.
    ''' </summary>
    Friend Function IsCorrectMode() As Boolean
        Dim b As Boolean = False
        Select Case Station.CurrentContestInstance.ModeCategory
            Case "CW"
                b = (Mode = "CW")
            Case "SSB"
                b = (Mode = "USB" OrElse Mode = "LSB") OrElse Mode = "FM" OrElse Mode = "AM" OrElse Mode = "SSB"
            Case "RTTY"
                b = (Mode = "RTTY")
            Case "PSK"
                b = (Left(Mode, 3) = "PSK" OrElse Left(Mode, 2) = "FT")
            Case "MIXED"
                b = (Mode = "USB" OrElse Mode = "LSB" OrElse Mode = "CW" OrElse Mode = "FM" OrElse Mode = "AM" OrElse Mode = "RTTY" OrElse Left(Mode, 3) = "PSK" OrElse Left(Mode, 2) = "FT" OrElse Mode = "JT4" OrElse Mode = "JT9" OrElse Mode = "JT65" OrElse Mode = "QRA64" OrElse Mode = "ISCAT" OrElse Mode = "ISCAT" OrElse Mode = "MSK144" OrElse Mode = "WSPR" OrElse Mode = "T10" OrElse Mode = "JT10" OrElse Mode = "WSPR-2" OrElse Mode = "Q65")
            Case "DIGITAL"
                b = (Mode = "RTTY" OrElse Left(Mode, 3) = "PSK" OrElse Left(Mode, 2) = "FT" OrElse Mode = "JT4" OrElse Mode = "JT9" OrElse Mode = "JT65" OrElse Mode = "QRA64" OrElse Mode = "ISCAT" OrElse Mode = "ISCAT" OrElse Mode = "MSK144" OrElse Mode = "WSPR" OrElse Mode = "T10" OrElse Mode = "JT10" OrElse Mode = "WSPR-2" OrElse Mode = "Q65")
            Case Else
                b = True
        End Select
        Return b
    End Function

    Public Sub SetWPXPrefix()
        WPXPrefix = WpxPrefixFromCall(CallSign)
    End Sub

    ''' <summary>
    ''' Dispatches on the contest's Cabrillo format number: 1 and 7 go to CabrilloString1, 2 and 3
    ''' to CabrilloString2, 4 to 6 to CabrilloString4, and 99 to CabrilloString99. Format 0 or any
    ''' other number shows a message box and returns an empty string.
    ''' </summary>
    Public Function CabrilloString(Optional ByRef CheckForNonIntfcRadio As Boolean = False) As String

        Dim fmt As Short

        fmt = Station.CurrentContest.contestobj.CabrilloFormat
        CabrilloString = ""

        Select Case (fmt)

            Case 1, 7
                Return CabrilloString1(fmt, CheckForNonIntfcRadio)

            Case 2, 3
                Return CabrilloString2(fmt, CheckForNonIntfcRadio)

            Case 4, 5, 6
                Return CabrilloString4(fmt, CheckForNonIntfcRadio)

            Case 99
                Return CabrilloString99(CheckForNonIntfcRadio)

            Case 0
                MsgBox("Cabrillo not supported for this contest", MsgBoxStyle.Critical, "Cabrillo Export Error")
                Return ""
            Case Else
                MsgBox("Invalid Cabrillo format specified for contest", MsgBoxStyle.Critical, "Cabrillo Export Error")
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Uses the bearing from the station's grid square when the contact has a grid square;
    ''' otherwise falls back to the heading of the contact's country.
    ''' </summary>
    Public Function Heading() As Single
        If Len(GridSquare) > 0 Then
            Return GridBearing(Station.GridSquare, GridSquare)
        End If
        Return Country.Heading()
    End Function

    Public Function LPHeading() As Single
        If Len(GridSquare) > 0 Then
            ' Long path is the short-path bearing plus 180, e.g. a bearing of 90 to the contact
            ' gives (180 + 90) Mod 360 = 270.
            Return Math.Abs((180.0 + GridBearing(Station.GridSquare, GridSquare)) Mod 360.0)
        End If
        Return Country.LPHeading
    End Function

    Public Function CabrilloString1(ByRef fmt As Short, Optional ByRef CheckForNonIntfcRadio As Boolean = False) As String

        Dim recLen As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim cab As New CabrilloQSOStd
        Dim sx As String = ""

        Try
            SetStdCabrilloFields(cab, CheckForNonIntfcRadio)
            cab.SentExch = Space(6 - Len(CStr(SentNR))) & SentNR
            sx = Station.CurrentContest.SentExch(Me).Trim
            ' An exchange longer than six characters is split into an RST and the remaining
            ' exchange. For example, "599 1234" gives SentRST "599 " and SentExch "1234" padded to
            ' "1234  ", while "14" simply becomes "14    ".
            If Len(sx) > 6 Then
                cab.SentRST = Left(sx, 4)
                cab.SentExch = Left(Mid(sx, 5) & Space(6), 6)
            Else
                cab.SentExch = Left(sx & Space(6), 6)
            End If
            ' The received exchange is split into RcvdRST and RcvdExch by the same six-character
            ' rule.
            s2 = Trim(Station.CurrentContest.RcvdExch(Me))
            If Len(s2) > 6 Then
                cab.RcvdRST = Left(s2, 4)
                cab.RcvdExch = Left(Mid(s2, 5) & Space(6), 6)
            Else
                cab.RcvdExch = Left(s2 & Space(6), 6)
            End If

            If Len(cab.RcvdExch) = 0 Then
                MsgBox("Bad exchange for: " & CallSign & " @ " & Timestamp, MsgBoxStyle.Critical, "QSO Error")
            End If

            s1 = ConvertCabrilloStructStdToString(fmt, cab, recLen)
            Return Mid(s1, 1, recLen)
        Catch ex As Exception
            MsgBox("Malformed element in " & s1, MsgBoxStyle.Exclamation, "Bad data")
            HandleError(ex, "", "", "")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds one QSO line by padding each field to its column width. Format 7 leaves out both RST
    ''' columns. An exchange of six characters or fewer is padded to seven, giving one separating
    ''' space; a longer one is padded to PadExch, and a Nothing exchange adds no column. The final
    ''' length is returned through len.
    ''' </summary>
    Friend Function ConvertCabrilloStructStdToString(ByRef fmt As Short, ByVal cab As CabrilloQSOStd, ByRef len As Integer)
        Dim s As New StringBuilder

        s.Append(cab.QSO.PadRight(PadQso))
        s.Append(cab.Freq.PadRight(PadFreq))
        s.Append(cab.Mode.PadRight(PadMode))
        s.Append(cab.aDate.PadRight(PadDate))
        s.Append(cab.Time.PadRight(PadTime))
        s.Append(cab.sentCall.PadRight(PadCall))
        If fmt <> 7 Then
            s.Append(cab.SentRST.PadRight(PadRst))
        End If

        If Not cab.SentExch Is Nothing Then
            If cab.SentExch.Length > 6 Then
                s.Append(cab.SentExch.PadRight(PadExch))
            Else
                s.Append(cab.SentExch.PadRight(7))
            End If
        End If

        s.Append(cab.RcvdCall.PadRight(PadCall))
        If fmt <> 7 Then
            s.Append(cab.RcvdRST.PadRight(PadRst))
        End If

        If Not cab.RcvdExch Is Nothing Then
            If cab.RcvdExch.Length > 6 Then
                s.Append(cab.RcvdExch.PadRight(PadExch))
            Else
                s.Append(cab.RcvdExch.PadRight(7))
            End If
        End If
        s.Append(cab.stationnr.PadRight(PadStatNr))
        len = s.Length
        Return s.ToString
    End Function

    ''' <summary>
    ''' Lays out the alternate record, in which each side has its own number and two exchange
    ''' fields. The received number has a fixed width of 6 rather than a named width, and the total
    ''' length is returned through len.
    ''' </summary>
    Friend Function ConvertCabrilloStructAlternateToString(ByVal cab As CabrilloAlternate, ByRef len As Integer)
        Dim s As New StringBuilder

        s.Append(cab.QSO.PadRight(PadQso))
        s.Append(cab.Freq.PadRight(PadFreq))
        s.Append(cab.Mode.PadRight(PadMode))
        s.Append(cab.aDate.PadRight(PadDate))
        s.Append(cab.Time.PadRight(PadTime))
        s.Append(cab.sentCall.PadRight(PadCall))
        s.Append(cab.SentNR.PadRight(PadSntNr))
        s.Append(cab.SentExch1.PadRight(PadExch))
        s.Append(cab.SentExch2.PadRight(PadExch))
        s.Append(cab.RcvdCall.PadRight(PadCall))
        s.Append(cab.RcvdNr.PadRight(6))
        s.Append(cab.RcvdExch1.PadRight(PadExch))
        s.Append(cab.RcvdExch2.PadRight(PadExch))
        s.Append(cab.stationnr.PadRight(PadStatNr))
        len = s.Length
        Return s.ToString
    End Function

    ''' <summary>
    ''' Lays out the SS record, which has no RST or station-number columns. The sent exchange is
    ''' padded to PadExchSS and the received exchange to PadExch.
    ''' </summary>
    Friend Function ConvertCabrilloStructSSToString(ByVal cab As CabrilloQSOSS, ByRef len As Integer)
        Dim s As New StringBuilder

        s.Append(cab.QSO.PadRight(PadQso))
        s.Append(cab.Freq.PadRight(PadFreq))
        s.Append(cab.Mode.PadRight(PadMode))
        s.Append(cab.aDate.PadRight(PadDate))
        s.Append(cab.Time.PadRight(PadTime))
        s.Append(cab.sentCall.PadRight(PadCall))
        s.Append(cab.SentExch.PadRight(PadExchSS))
        s.Append(cab.RcvdCall.PadRight(PadCall))
        s.Append(cab.RcvdExch.PadRight(PadExch))

        len = s.Length
        Return s.ToString
    End Function

End Class
End Namespace
