' Holds the settings for one logged contest: categories, claimed score, operators, soapbox and
' sent exchange. It loads them from a SQLite reader or from DataTable rows, writes them back with
' REPLACE or INSERT, and builds the Cabrillo 2.0 or 3.0 header lines. The category predicates read
' OperatorCategory under Cabrillo 2.0 and the separate Transmitter/Assisted categories under other
' versions, and the band-change rules are built on those predicates. BandChangeCountMax,
' BandChangeTimerDuration and IsCountableBandChange choose per-contest values by ContestName,
' while the private change checks keep the last band, mode and timestamp per run slot in three
' shared arrays, which ClearLastQSOBands resets. Several methods read Station.CurrentContest or
' Station.CurrentContestInstance, so their results depend on which contest is current.
Imports System
Imports System.Linq
Imports System.Text
Imports System.Data.SQLite

Namespace AlleRel.Net
Public Class ContestInstance
    ''' <summary>
    ''' Slot 0 holds the band of the last QSO from any transmitter, and slots 1 and 2 hold it per
    ''' Run1Run2 value, as written by SetLastData. A value of 0 means no QSO is recorded, and the
    ''' change checks treat that as a first QSO rather than as a band change.
    ''' </summary>
    Private LastQSOBand(2) As Double
    ''' <summary>
    ''' Timestamp of the last QSO in each slot, indexed the same way as LastQSOBand. It is passed to
    ''' IsSameHourOrPeriod to decide whether a change still counts.
    ''' </summary>
    Private LastQSOTS(2) As DateTime
    ''' <summary>
    ''' Mode of the last QSO in each slot. The mode-aware checks treat an empty entry the same way
    ''' as an unset band. ClearLastQSOBands does not reset these entries.
    ''' </summary>
    Private LastQSOMode(2) As String
    Private mvarContestID As Integer
    Private mvarContestName As String
    Private mvarStartDate As Date
    Private mvarOperatorCategory As String
    Private mvarBandCategory As String
    Private mvarPowerCategory As String
    ''' <summary>
    ''' Starts as an empty string, so the ModeCategory getter reports SSB until a value is set.
    ''' </summary>
    Private mvarModeCategory As String = ""
    Private mvarOverlayCategory As String
    Private mvarStationCategory As String

    Private mvarTransmitterCategory As String
    Private mvarAssistedCategory As String
    Private mvarTimeCategory As String
    Private mvarClaimedScore As Decimal
    Private mvarOperators As String
    Private mvarSoapbox As String
    Private mvarSentExchange As String

    'These variables are not stored in the db
    Private mvarContestNR As Short = 0  'current contest number

    ''' <summary>
    ''' ContestNR ties contacts and lookup rows to this instance: SQLWhereString, OffTimes and
    ''' NumContacts all filter by it, and ToRow writes it.
    ''' </summary>
    Property ContestNR() As Short
        Get
            Return mvarContestNR
        End Get
        Set(ByVal value As Short)
            mvarContestNR = value
        End Set
    End Property
    Property SentExchange() As String
        Get
            Return mvarSentExchange
        End Get
        Set(ByVal value As String)
            mvarSentExchange = value
        End Set
    End Property
    Property Soapbox() As String
        Get
            Return mvarSoapbox
        End Get
        Set(ByVal value As String)
            mvarSoapbox = value
        End Set
    End Property
    Property Operators() As String
        Get
            Return mvarOperators
        End Get
        Set(ByVal value As String)
            mvarOperators = value
        End Set
    End Property

    Property ClaimedScore() As Decimal
        Get
            Return mvarClaimedScore
        End Get

        Set(ByVal value As Decimal)
            mvarClaimedScore = value
        End Set
    End Property
    Property OverlayCategory() As String
        Get
            Return mvarOverlayCategory
        End Get

        Set(ByVal value As String)
            mvarOverlayCategory = value
        End Set
    End Property
    Property TransmitterCategory() As String
        Get
            Return mvarTransmitterCategory
        End Get

        Set(ByVal value As String)
            mvarTransmitterCategory = value
        End Set
    End Property
    Property AssistedCategory() As String
        Get
            Return mvarAssistedCategory
        End Get

        Set(ByVal value As String)
            mvarAssistedCategory = value
        End Set
    End Property
    Property StationCategory() As String
        Get
            Return mvarStationCategory
        End Get

        Set(ByVal value As String)
            mvarStationCategory = value
        End Set
    End Property
    Property TimeCategory() As String
        Get
            Return mvarTimeCategory
        End Get

        Set(ByVal value As String)
            mvarTimeCategory = value
        End Set
    End Property

    Property ModeCategory() As String
        Get
            ' The getter runs the stored value through SharedCode.UCase and substitutes SSB when
            ' the result is Nothing or empty, so a blank ModeCategory column reads back as SSB.
            ' The setter stores the value unchanged.
            ModeCategory = SharedCode.UCase(mvarModeCategory)
            If IsNothing(ModeCategory) Or ModeCategory = "" Then
                ModeCategory = "SSB"
            End If
        End Get

        Set(ByVal Value As String)
            mvarModeCategory = Value
        End Set
    End Property

    Property PowerCategory() As String
        Get
            PowerCategory = mvarPowerCategory
        End Get

        Set(ByVal Value As String)
            mvarPowerCategory = Value
        End Set
    End Property

    Property BandCategory() As String
        Get
            BandCategory = mvarBandCategory
        End Get

        Set(ByVal Value As String)
            mvarBandCategory = Value
        End Set
    End Property

    Property OperatorCategory() As String
        Get
            OperatorCategory = mvarOperatorCategory
        End Get

        Set(ByVal Value As String)
            mvarOperatorCategory = Value
        End Set
    End Property

    Property StartDate() As Date
        Get
            StartDate = mvarStartDate
        End Get

        Set(ByVal Value As Date)
            mvarStartDate = Value
        End Set
    End Property

    Property ContestName() As String
        Get
            ContestName = mvarContestName
        End Get

        Set(ByVal Value As String)
            mvarContestName = Value
        End Set
    End Property

    Property ContestID() As Integer
        Get
            ContestID = mvarContestID
        End Get

        Set(ByVal Value As Integer)
            mvarContestID = Value
        End Set
    End Property

    Private mvarSubType As String
    Public Property SubType() As String
        Get
            SubType = mvarSubType
        End Get
        Set(ByVal value As String)
            mvarSubType = value
        End Set
    End Property

    Function SQLWhereString() As String
        ' Returns a WHERE fragment padded with a space on each side so it can be concatenated into
        ' a larger query; for ContestNR 5 it gives ContestNR = 5 between two spaces.
        SQLWhereString = " ContestNR = " & CStr(ContestNR) & " "
    End Function

    Function ClaimedQSOSQLWhereString() As String
        ' Applies the same filter narrowed to rows whose CLAIMEDQSO column is 1, for example
        ' ContestNR = 5 and CLAIMEDQSO = 1.
        ClaimedQSOSQLWhereString = " ContestNR = " & CStr(ContestNR) & " and CLAIMEDQSO = 1 "
    End Function

    Sub Initialize()
        ' called when initial instance of this object is created in CYRETEC.vb startup global
        Try
            ' Sets the defaults for a new contest. StartDate 1/1/1900 is the same placeholder
            ' FromRow uses for a missing date, and Operators starts as the station call. If an
            ' exception occurs it goes to HandleError, and the properties after the failing line
            ' keep their previous values.
            ContestName = "DX"
            StartDate = #1/1/1900#
            ContestNR = 0
            SubType = ""
            OperatorCategory = "SINGLE-OP"
            BandCategory = "ALL"
            PowerCategory = "HIGH"
            ModeCategory = "MIXED"
            OverlayCategory = "N/A"
            TransmitterCategory = ""
            AssistedCategory = ""
            StationCategory = ""
            TimeCategory = ""
            ClaimedScore = 0
            SentExchange = ""
            Operators = Station.MyCall
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Sub FromRow(ByRef rdr As SQLiteDataReader)
        Dim TestTime As String = ""
        Try
            ' Only the first row the reader returns is consumed. When the reader has no rows, the
            ' object keeps all of its current values.
            If Not rdr.HasRows Then
                Exit Sub
            End If
            rdr.Read()
            ContestID = CInt(rdr("ContestID"))
            ContestName = CStr(rdr("ContestName"))
            ' A blank StartDate becomes the 1/1/1900 placeholder. A value that CDate cannot
            ' convert is logged and replaced the same way, so one bad date does not abort the
            ' whole load.
            Try
                TestTime = CStr(rdr("StartDate"))
                If Trim(TestTime) = "" Then
                    StartDate = #1/1/1900#
                Else
                    StartDate = CDate(rdr("StartDate"))
                End If
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
                LogError("ContestInstance FromRow bad StartTime read from DB = " & TestTime, "", False)
                StartDate = #1/1/1900#
            End Try
            ' CShort limits ContestNR to -32768..32767. A larger stored value raises an exception
            ' that the outer Catch hands to HandleError, and the fields after this line stay
            ' unread.
            ContestNR = CShort(rdr("ContestNR"))
            SubType = ""
            OperatorCategory = NullsOk(rdr("OperatorCategory"))
            BandCategory = NullsOk(rdr("BandCategory"))
            PowerCategory = NullsOk(rdr("PowerCategory"))
            ModeCategory = NullsOk(rdr("ModeCategory"))
            OverlayCategory = NullsOk(rdr("OverlayCategory"))
            TransmitterCategory = NullsOk(rdr("TransmitterCategory"))
            AssistedCategory = NullsOk(rdr("AssistedCategory"))
            StationCategory = NullsOk(rdr("StationCategory"))
            TimeCategory = NullsOk(rdr("TimeCategory"))
            ClaimedScore = CDec(NullsOk(rdr("ClaimedScore")))
            SentExchange = NullsOk(rdr("SentExchange"))
            Operators = NullsOk(rdr("Operators"))
            Soapbox = NullsOk(rdr("Soapbox"))
            ' SubType is read only for these three contest names and is forced empty for every
            ' other name. BandChangeTimerDuration reads SubType for QSOPARTY.
            If ContestName = "QSOPARTY" Or ContestName = "EARTTY" Or ContestName = "EAPSK" Then
                SubType = NullsOk(rdr("SubType"))
            Else
                SubType = ""
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Function FromDataTableRow(ByRef found_rows As Data.DataRow(), ByRef rowindex As Integer) As Boolean
        FromDataTableRow = True

        ' Returns False without touching any property when the array is empty or when rowindex
        ' falls outside 0..Count-1.
        If found_rows.Count = 0 Then
            FromDataTableRow = False
            Exit Function
        End If

        If rowindex < 0 Then
            FromDataTableRow = False
            Exit Function
        End If

        If rowindex > found_rows.Count - 1 Then
            FromDataTableRow = False
            Exit Function
        End If

        ' There is no Try here, unlike FromRow, so a failed conversion reaches the caller after
        ' some properties have already been overwritten. Only the Transmitter, Assisted, Station
        ' and Time categories and SubType go through NullsOk.
        ContestID = CInt(found_rows(rowindex)("ContestID"))
        ContestName = CStr(found_rows(rowindex)("ContestName"))
        StartDate = CDate(found_rows(rowindex)("StartDate"))
        ContestNR = CShort(found_rows(rowindex)("ContestNR"))
        SubType = ""
        OperatorCategory = CStr(found_rows(rowindex)("OperatorCategory"))
        BandCategory = CStr(found_rows(rowindex)("BandCategory"))
        PowerCategory = CStr(found_rows(rowindex)("PowerCategory"))
        ModeCategory = CStr(found_rows(rowindex)("ModeCategory"))
        OverlayCategory = CStr(found_rows(rowindex)("OverlayCategory"))
        TransmitterCategory = NullsOk(found_rows(rowindex)("TransmitterCategory"))
        AssistedCategory = NullsOk(found_rows(rowindex)("AssistedCategory"))
        StationCategory = NullsOk(found_rows(rowindex)("StationCategory"))
        TimeCategory = NullsOk(found_rows(rowindex)("TimeCategory"))
        ClaimedScore = CDec(found_rows(rowindex)("ClaimedScore"))
        SentExchange = CStr(found_rows(rowindex)("SentExchange"))
        Operators = CStr(found_rows(rowindex)("Operators"))
        Soapbox = CStr(found_rows(rowindex)("Soapbox"))
        ' SubType was cleared above, so for any other contest name it stays empty.
        If ContestName = "QSOPARTY" Or ContestName = "EARTTY" Or ContestName = "EAPSK" Then
            SubType = NullsOk(found_rows(rowindex)("SubType"))
        End If
    End Function

    Function IsMultiOp() As Boolean
        ' This is a substring test, so MULTI-ONE, MULTI-TWO and MULTI-MULTI all count as multi-op.
        ' IsSingleOp is simply its negation.
        IsMultiOp = InStr(OperatorCategory, "MULTI") > 0
    End Function
    Function IsMultiTwo() As Boolean

        ' note the Cabrillo version doesn't apply for 
        ' contest instance created by contest select dialog
        ' As this object is not fully populated at that time.
        IsMultiTwo = False
        ' Cabrillo 2.0 carries the transmitter count inside OperatorCategory, so the full string
        ' is compared; any other version reads TransmitterCategory instead. For example,
        ' OperatorCategory MULTI-OP with TransmitterCategory TWO is multi-two under 3.0 but not
        ' under 2.0. Single-op gives False under every version.
        If IsMultiOp() Then
            Select Case Station.CurrentContest.CabrilloVersion
                Case "2.0"
                    Return (OperatorCategory = "MULTI-TWO")
                Case Else
                    Return (TransmitterCategory = "TWO")
            End Select
        End If
    End Function

    Function IsMultiOne() As Boolean
        IsMultiOne = False
        ' Returns False for single-op without consulting the version. Otherwise it matches
        ' MULTI-ONE under 2.0, and TransmitterCategory ONE under other versions.
        If IsMultiOp() Then
            Select Case Station.CurrentContest.CabrilloVersion
                Case "2.0"
                    Return (OperatorCategory = "MULTI-ONE")
                Case Else
                    Return (TransmitterCategory = "ONE")
            End Select
        End If
    End Function

    Function IsMultiMulti() As Boolean
        IsMultiMulti = False
        ' Under versions other than 2.0, multi-multi means TransmitterCategory UNLIMITED.
        If IsMultiOp() Then
            Select Case Station.CurrentContest.CabrilloVersion
                Case "2.0"
                    Return (OperatorCategory = "MULTI-MULTI")
                Case Else
                    Return (TransmitterCategory = "UNLIMITED")
            End Select
        End If
    End Function
    Function IsMultiOneOrTwo() As Boolean
        ' Or evaluates both predicates. At most one of them can be true for a given pair of
        ' category values.
        IsMultiOneOrTwo = (IsMultiOne() Or IsMultiTwo())
    End Function
    Function IsMultiMultiOrMultiTwo() As Boolean
        IsMultiMultiOrMultiTwo = (IsMultiMulti() Or IsMultiTwo())
    End Function

    Function IsSingleOp() As Boolean
        Return Not IsMultiOp()
    End Function

    Function IsSingleOpAssisted() As Boolean
        IsSingleOpAssisted = False
        ' Under 2.0 the hyphenated OperatorCategory alone decides and no multi check is made.
        ' Other versions need a non-multi OperatorCategory together with AssistedCategory
        ' ASSISTED.
        Select Case Station.CurrentContest.CabrilloVersion
            Case "2.0"
                Return (OperatorCategory = "SINGLE-OP-ASSISTED")
            Case Else
                Return (Not IsMultiOp() And AssistedCategory = "ASSISTED")
        End Select
    End Function

    Function IsSingleOp_NotAssisted() As Boolean
        IsSingleOp_NotAssisted = False
        ' Under versions other than 2.0 both fields must match exactly, so the empty
        ' AssistedCategory set by Initialize yields False.
        Select Case Station.CurrentContest.CabrilloVersion
            Case "2.0"
                Return (OperatorCategory = "SINGLE-OP")
            Case Else
                Return ((OperatorCategory = "SINGLE-OP") And (AssistedCategory = "NOT-ASSISTED"))
        End Select
    End Function

    Sub ToRow(Optional ByVal addnew As Boolean = False)
        'save this object in the db.
        Dim SQL As New StringBuilder
        ' Without addnew the row is written with REPLACE INTO, which in SQLite replaces any row
        ' that conflicts on a unique key. With addnew a plain INSERT is issued.
        If Not addnew Then
            SQL.Append("Replace into ContestInstance " & _
                "(ContestID, ContestName, StartDate, OperatorCategory, " & _
                "ContestNR, BandCategory, PowerCategory, ModeCategory, OverlayCategory, " & _
                "TransmitterCategory, AssistedCategory, StationCategory, TimeCategory, ClaimedScore, " & _
                "Operators, SentExchange, Soapbox, SubType) Values(")
        Else
            SQL.Append("Insert into ContestInstance " & _
                "(ContestID, ContestName, StartDate, OperatorCategory, " & _
                "ContestNR, BandCategory, PowerCategory, ModeCategory, OverlayCategory, " & _
                "TransmitterCategory, AssistedCategory, StationCategory, TimeCategory, ClaimedScore, " & _
                "Operators, SentExchange, Soapbox, SubType) Values(")
        End If
        ' An unset ContestID (0 or negative) is assigned before the value list is built, so the
        ' object keeps the new ID after the save. For example, a largest existing ID of 7 gives 8.
        If ContestID < 1 Then
            ContestID = MaxContestId(False) + 1
        End If
        ' Values must follow the column list order exactly, including OperatorCategory before
        ' ContestNR. Each text value has its single quotes doubled, so O'Hara is written as
        ' 'O''Hara'.
        SQL.Append(CStr(ContestID) & ",")
        SQL.Append("'" & Replace(ContestName, "'", "''") & "',")
        SQL.Append("'" & uTS(StartDate) & "',")
        SQL.Append(SpaceOrValue(OperatorCategory))
        SQL.Append(CStr(ContestNR) & ",")
        SQL.Append(SpaceOrValue(BandCategory))
        SQL.Append(SpaceOrValue(PowerCategory))
        SQL.Append(SpaceOrValue(ModeCategory))
        SQL.Append(SpaceOrValue(OverlayCategory))
        SQL.Append(SpaceOrValue(TransmitterCategory))
        SQL.Append(SpaceOrValue(AssistedCategory))
        SQL.Append(SpaceOrValue(StationCategory))
        SQL.Append(SpaceOrValue(TimeCategory))
        SQL.Append(CStr(ClaimedScore) & ",")
        SQL.Append(SpaceOrValue(Operators))
        SQL.Append(SpaceOrValue(SentExchange))
        SQL.Append(SpaceOrValue(Soapbox))
        ' SubType is appended directly rather than through SpaceOrValue because it is the last
        ' value and closes the list with a parenthesis instead of a comma.
        SQL.Append("'" & Replace(Me.SubType, "'", "''") & "')")
        AlleRelCommon.DXLogDb.ExecuteNonQuery(SQL.ToString)
        SQL = Nothing
    End Sub
    Private Function SpaceOrValue(ByVal aStr As String)
        ' Returns the value quoted, with embedded single quotes doubled and a trailing comma, so
        ' ALL becomes 'ALL',. No return type is declared, so the result is typed as Object.
        SpaceOrValue = "'" & Replace(aStr, "'", "''") & "',"
    End Function

    Function CabrilloString() As String
        ' generates the ContestInfo part of the Cabrillo file.
        Dim cs = ""

        ' Only versions 2.0 and 3.0 produce output; any other version value returns an empty
        ' string.
        Select Case Station.CurrentContest.CabrilloVersion
            Case "2.0"
                ' The space-separated SINGLE-OP ASSISTED value is rewritten on this object itself.
                ' The correction therefore persists for later predicates and for any later ToRow,
                ' and the message box appears on each export that meets the old value.
                If OperatorCategory = "SINGLE-OP ASSISTED" Then
                    OperatorCategory = "SINGLE-OP-ASSISTED"
                    MsgBox("Invalid Category SINGLE-OP ASSISTED has been corrected. Contact CYRETEC Team at support@logger.example", MsgBoxStyle.Critical,
                        "Export Cabrillo Category Bug")
                End If
                ' Version 2.0 packs operator, band, power and mode into one CATEGORY line and
                ' reports MIXED+DIG as MIXED. With the Initialize defaults the line reads
                ' CATEGORY: SINGLE-OP ALL HIGH MIXED.
                cs = "CATEGORY: " & OperatorCategory & " " & BandCategory & " " & PowerCategory
                If ModeCategory = "MIXED+DIG" Then
                    cs = cs & " MIXED"
                Else
                    cs = cs & " " & ModeCategory
                End If
                cs = cs & vbCrLf
                ' Overlay N/A is the Initialize default and means the CATEGORY-OVERLAY line is
                ' left out.
                If OverlayCategory <> "N/A" Then
                    cs = cs & "CATEGORY-OVERLAY: " & OverlayCategory & vbCrLf
                End If
                cs = cs & "CLAIMED-SCORE: " & CStr(ClaimedScore) & vbCrLf
                Dim tempoperators As String
                ' Commas in the operator list become spaces and double spaces are then collapsed,
                ' so OP1, OP2 is written as OP1 OP2.
                tempoperators = ReplaceAll(Operators, ",", " ")
                tempoperators = ReplaceAll(tempoperators, "  ", " ")
                cs = cs & "OPERATORS: " & tempoperators & vbCrLf
                ' Upper-casing happens before the soapbox lines are added, so under 2.0 the header
                ' is upper case while the soapbox keeps its own casing. The 3.0 branch does no
                ' upper-casing.
                cs = cs.ToUpper()
                ' Carriage returns become spaces so the soapbox reads as one long text. That text
                ' is then cut into pieces by WordWrappedString with width 66, and each piece
                ' becomes one SOAPBOX line.
                Dim temp1 As String = ReplaceAll(Soapbox, vbCr, " ")
                Dim templine As String
                While Len(temp1) > 0
                    templine = WordWrappedString(temp1, 66)
                    cs = cs & "SOAPBOX: " & templine & vbCrLf
                    ' Drops the piece just written. A lone leftover space is cleared so it cannot
                    ' produce an empty SOAPBOX line, and an empty Soapbox produces no SOAPBOX
                    ' lines at all.
                    temp1 = Mid(temp1, Len(templine) + 1)
                    If temp1 = " " Then
                        temp1 = ""
                    End If
                End While
            Case "3.0"

                ' Version 3.0 writes one line per category field even when the value is empty. The
                ' exceptions are TIME and OVERLAY, which are left out when N/A.
                cs = "CATEGORY-OPERATOR: " & OperatorCategory & vbCrLf
                cs = cs & "CATEGORY-ASSISTED: " & AssistedCategory & vbCrLf
                cs = cs & "CATEGORY-BAND: " & BandCategory & vbCrLf
                Dim holdCategoryMode As String
                ' Maps mode names to the 3.0 spelling: MIXED+DIG becomes MIXED and DIGITAL becomes
                ' DIGI. Any other value is written as the ModeCategory getter returns it.
                Select Case ModeCategory
                    Case "MIXED+DIG"
                        holdCategoryMode = "MIXED"
                    Case "DIGITAL"
                        holdCategoryMode = "DIGI"
                    Case Else
                        holdCategoryMode = ModeCategory
                End Select
                cs = cs & "CATEGORY-MODE: " & holdCategoryMode & vbCrLf
                cs = cs & "CATEGORY-POWER: " & PowerCategory & vbCrLf
                cs = cs & "CATEGORY-STATION: " & StationCategory & vbCrLf
                If TimeCategory <> "N/A" Then
                    cs = cs & "CATEGORY-TIME: " & TimeCategory & vbCrLf
                End If
                cs = cs & "CATEGORY-TRANSMITTER: " & TransmitterCategory & vbCrLf
                If OverlayCategory <> "N/A" Then
                    cs = cs & "CATEGORY-OVERLAY: " & OverlayCategory & vbCrLf
                End If
                cs = cs & "CLAIMED-SCORE: " & CStr(ClaimedScore) & vbCrLf
                Dim temp As String
                temp = ReplaceAll(Operators, ",", " ")
                temp = ReplaceAll(temp, "  ", " ")
                cs = cs & "OPERATORS: " & temp & vbCrLf
                ' Adds one OFFTIME line per stored off-time for this ContestNR, after OPERATORS
                ' and before the soapbox.
                cs = cs & OffTimes()

                Dim temp1 As String = ReplaceAll(Soapbox, vbCr, " ")
                Dim templine As String
                While Len(temp1) > 0
                    templine = WordWrappedString(temp1, 66)
                    cs = cs & "SOAPBOX: " & templine & vbCrLf
                    temp1 = Mid(temp1, Len(templine) + 1)
                    If temp1 = " " Then
                        temp1 = ""
                    End If
                End While
        End Select

        Return cs
    End Function
    Function OffTimes() As String
        Dim SQLReader As SQLite.SQLiteDataReader = Nothing
        Dim TempString As String = ""
        Try
            ' Reads lookup rows of type Off Times whose sub-type is this ContestNR as text. Each
            ' row's key and abbreviation columns form one OFFTIME line, in the order the reader
            ' returns them.
            SQLReader = AdminDb.LookupTable.SelectByTypeAndSubType("Off Times", CStr(ContestNR), "AutoNR", "")
            While SQLReader.Read
                TempString = TempString & "OFFTIME: " & SQLReader("key") & " " & SQLReader("abbreviation") & vbCrLf
            End While
        Finally
            ' The reader is closed even when a read fails, and the exception then reaches the
            ' caller. With no rows the result is an empty string.
            CloseSQLiteDataReader(SQLReader)
        End Try
        Return TempString
    End Function

    Function CabrilloData(ByRef aStr As String) As String
        ' Returns the trimmed text after the first colon, so CALLSIGN: AB1CD gives AB1CD. With no
        ' colon InStr returns 0, so Mid starts at 1 and the whole string comes back trimmed.
        Return Trim(Mid(aStr, InStr(aStr, ":") + 1))
    End Function
    Function NumContacts()
        ' Delegates to NumberOfContacts for this ContestNR. No return type is declared, so callers
        ' receive an Object.
        NumContacts = NumberOfContacts(ContestNR)
    End Function

    Function IsRoverMode() As Boolean
        IsRoverMode = False
        Select Case Station.CurrentContest.CabrilloVersion
            Case "2.0"

                Return (OperatorCategory = "ROVER")

            Case Else
                ' Under 2.0 only OperatorCategory ROVER counts. Under other versions AndAlso binds
                ' tighter than OrElse, so the QSOPARTY condition applies only to EXPEDITION:
                ' MOBILE is rover mode in any contest, but EXPEDITION only in QSOPARTY.
                Return (StationCategory = "ROVER" OrElse
                StationCategory = "MOBILE" OrElse
                StationCategory = "ROVER-LIMITED" OrElse
                StationCategory = "ROVER-UNLIMITED" OrElse
                StationCategory = "EXPEDITION" AndAlso ContestName = "QSOPARTY")

        End Select
    End Function
    Public Function BandChangeCountMax() As Short
        'Return is number of band changes that can be counted between TimeChangeTimerDuration
        ' each QSO is stamped with BandChangeMaxCount at time of save based upon this routine.
        ' That stamp is used to prevent later contest definition changes from messing with stored data.

        BandChangeCountMax = 0

        ' VHF/UHF contests return 0 here, before any category is checked.
        If Station.CurrentContest.IsVhfUhf Then Exit Function
        ' Select Case True takes the first branch whose test is true, so IsSingleOp is checked
        ' before the multi cases. Multi-multi and other categories reach Case Else, where NAURYZDX
        ' gets 10 and every other name returns 0.
        Select Case True
            Case IsSingleOp()
                Select Case ContestName
                    Case "RFCDIGI"
                        Return 10
                    Case "SRRCUPDIGI"
                        Return 10
                    Case "SAMOVAR"
                        Return 10
                    Case "RUS-WW-MM"
                        Return 10
                    Case "RUS-WW-DIG"
                        Return 10
                    Case "NAURYZDX"
                        Return 10
                    Case "EUHFC"
                        ' EUHFC reads TransmitterCategory from Station.CurrentContestInstance, not
                        ' from this object. With UNLIMITED nothing is returned and the result
                        ' stays 0.
                        If Station.CurrentContestInstance.TransmitterCategory <> "UNLIMITED" Then
                            Return 10
                        End If
                    Case Else
                        ' Unlisted single-op contests take the user-defined contest's single-op
                        ' value.
                        Return UserDefContest.CSOBandChangeCountMax
                End Select
            Case IsMultiOneOrTwo()
                Select Case ContestName
                    Case "CQWWCW"
                        ' In this contest a multi-one station falls through with the default 0;
                        ' only multi-two returns 8.
                        If IsMultiTwo() Then Return 8
                    Case "CQWWSSB"
                        If IsMultiTwo() Then Return 8
                    Case "CQWPXCW"
                        ' Here multi-one also has a limit: 10, against 8 for multi-two.
                        If IsMultiTwo() Then
                            Return 8
                        Else
                            Return 10
                        End If

                    Case "CQWPXSSB"
                        If IsMultiTwo() Then
                            Return 8
                        Else
                            Return 10
                        End If
                    Case "CQWWRTTY"
                        Return 8
                    Case "CQWPXRTTY"
                        Return 8
                    Case "JIDXCW"
                        If IsMultiTwo() Then Return 8
                    Case "JIDXSSB"
                        If IsMultiTwo() Then Return 8
                    Case "RUSSIANDX"
                        If IsMultiTwo() Then Return 8
                    Case "RUSDXRTTY"
                        If IsMultiTwo() Then Return 8
                    Case "RFCCW"
                        Return 10 ' single one and two only transmitter class
                    Case "RFCSSB"
                        Return 10 ' single one and two only transmitter class
                    Case "RFCDIGI"
                        Return 10 ' single one and two only transmitter class
                    Case "SRRCUPDIGI"
                        Return 10
                    Case "RUS-WW-MM"
                        Return 10
                    Case "RUS-WW-DIG"
                        Return 10
                    Case "NAURYZDX"
                        Return 10

                    Case "FTROUNDUP" 'Finland
                        Return 6

                    Case "ARRLDXCW"
                        ' The function value is set to 6 first, so multi-two, which the If does
                        ' not return, ends with 6 while multi-one returns 10.
                        BandChangeCountMax = 6
                        If IsMultiOne() Then Return 10
                    Case "ARRLDXSSB"
                        BandChangeCountMax = 6
                        If IsMultiOne() Then Return 10
                    Case "ARRLRTTY"
                        BandChangeCountMax = 6
                        If IsMultiOne() Then Return 10
                    Case "10MRTTY"
                        Return 6
                    Case "RAEM"
                        Return 10
                    Case Else
                        ' Other multi-one and multi-two contests use the user-defined contest's
                        ' multi-op value.
                        Return UserDefContest.CMOBandChangeCountMax
                End Select

            Case Else
                Select Case ContestName
                    Case "NAURYZDX"
                        Return 10
                End Select
        End Select

    End Function
    Function BandChangeTimerDuration() As Short

        ' displayed time remaining before next QSO counts band changes.
        ' FROM RULES:
        ' After 10 minutes of no QSOs, operating for three hours is required before the
        ' next 10 minutes of no QSOs; thereafter, at least three hours is required between 10
        ' minutes of no QSOs. (Also applies to LP OA, whereas for QRP OA: “After 5 minutes 
        ' of no QSOs, operating for three hours is required before the next 5 minutes of no 
        ' QSOs; thereafter, at least three hours is required between 5 minutes of no QSOs.”)

        BandChangeTimerDuration = 0

        ' As in BandChangeCountMax, VHF/UHF contests return 0 here.
        If Station.CurrentContest.IsVhfUhf Then Exit Function

        Select Case True
            Case IsSingleOp()
                Select Case ContestName
                    Case "BARTGSRTTY"
                        ' These single-op contests return 5 unless the current instance's overlay
                        ' is EXPERT, in which case the result stays 0.
                        If Station.CurrentContestInstance.OverlayCategory <> "EXPERT" Then
                            Return 5
                        End If
                    Case "BARTGRTTYS"
                        If Station.CurrentContestInstance.OverlayCategory <> "EXPERT" Then
                            Return 5
                        End If
                    Case "BAR75RTTYS"
                        If Station.CurrentContestInstance.OverlayCategory <> "EXPERT" Then
                            Return 5
                        End If
                    Case "OKDXRTTY"  ' single transmitter class
                        Return 5
                    Case "LZBALCHIK"
                        Return 5
                    Case "UKRAINDX"
                        Return 10
                    Case "UKRAINRTTY"
                        Return 10
                    Case "UKRCHCW"
                        Return 10
                    Case "UKRCHSSB"
                        Return 10
                    Case "UKRCHRTTY"
                        Return 10
                    Case "UKRCUPLP"
                        Return 10


                    Case Else
                        ' Unlisted single-op contests use the user-defined single-op duration only
                        ' when it is positive; otherwise the result is 0.
                        If UserDefContest.CSOBandChangeTimerDuration > 0 Then
                            Return UserDefContest.CSOBandChangeTimerDuration
                        End If
                End Select
            ' For multi-one and multi-two, the explicit zeros mean no timer, while unlisted
            ' contests default to 10 below. Multi-multi and other categories match neither branch
            ' and return 0.
            Case IsMultiOneOrTwo()
                Select Case ContestName
                    Case "SCCRTTY"
                        Return 0
                    Case "ARRLDXCW"
                        Return 0
                    Case "ARRLDXSSB"
                        Return 0
                    Case "ARRLRTTY"
                        Return 0
                    Case "10MRTTY"
                        Return 0
                    Case "ARRL10M"
                        Return 0
                    Case "CQWWRTTY"
                        Return 0
                    Case "CQWPXRTTY"
                        Return 0
                    Case "EUHFC"
                        Return 0
                    Case "SPDX"  'Multi-two only Transmitter class
                        Return 0
                    Case "CQWPXCW"
                        Return 0
                    Case "CQWPXSSB"
                        Return 0
                    Case "CVADXCW"
                        Return 0
                    Case "CVADXSSB"
                        Return 0
                    Case "VOLTARTTY"
                        Return 0
                    Case "SSCW"
                        Return 0
                    Case "SSSSB"
                        Return 0
                    Case "FDREG1"
                        Return 0
                    Case "FTROUNDUP"
                        Return 0
                    Case "RDAC"
                        Return 0
                    Case "WRTC"
                        Return 0
                    Case "CQM"
                        Return 0
                    Case "ARIDX"
                        Return 10
                    Case "JIDXCW"
                        ' For these contests multi-one gets 10 (9 for the CQWW and EUDXC entries
                        ' below), while multi-two falls through to 0.
                        If IsMultiOne() Then Return 10
                    Case "JIDXSSB"
                        If IsMultiOne() Then Return 10
                    Case "RUSSIANDX"
                        If IsMultiOne() Then Return 10
                    Case "9ACW"
                        If IsMultiOne() Then Return 10
                    Case "9ADX"
                        If IsMultiOne() Then Return 10
                    Case "RUSDXRTTY"
                        If IsMultiOne() Then Return 10
                    Case "CQWWCW"
                        If IsMultiOne() Then Return 9
                    Case "CQWWSSB"
                        If IsMultiOne() Then Return 9
                    Case "EUDXC"
                        If IsMultiOne() Then Return 9
                    Case "BARTGSRTTY"
                        Return 0
                    Case "BARTGRTTYS"
                        Return 0
                    Case "BAR75RTTYS"
                        Return 0
                    Case "BARTGPSKS"
                        Return 0
                    Case "RSGBBERU"  ' No timer
                        Return 0
                    Case "RFCHAMPCW"
                        Return 0
                    Case "RFCHAMPSSB"
                        Return 0
                    Case "RFCCW"
                        Return 0
                    Case "RFCSSB"
                        Return 0
                    Case "RFCDIGI"
                        Return 0
                    Case "RRTC"
                        Return 0
                    Case "RRTCT"
                        Return 0
                    Case "IOTA"
                        Return 0
                    Case "RUS-WW-MM"
                        Return 0
                    Case "RUS-WW-DIG"
                        Return 0
                    Case "GCUP"
                        Return 0
                    Case "QSOPARTY"
                        ' QSOPARTY depends on SubType, which is loaded only for QSOPARTY, EARTTY
                        ' and EAPSK. The listed sub-types have no timer; any other sub-type,
                        ' including empty, gets 10.
                        Select Case SubType
                            Case "CA", "CO", "HI", "MCC", "NY"
                                Return 0
                            Case Else
                                Return 10
                        End Select
                    Case "DMCRTTY"
                        Return 5
                    Case "OKDXRTTY"
                        Return 5
                        ' Multi Op, unlimited rules vary.
                    Case Else
                        ' A user-defined duration is used only when a user contest name is set and
                        ' its duration is positive; otherwise the result is 10.
                        If UserDefContest.CName.Length > 0 AndAlso UserDefContest.CMOBandChangeTimerDuration > 0 Then
                            Return UserDefContest.CMOBandChangeTimerDuration
                        Else
                            Return 10
                        End If
                End Select
        End Select
    End Function

    Function IsCountableBandChange(ByRef c As Contact) As Boolean

        IsCountableBandChange = False
        ' Single-op is tested first, then multi-one, then multi-two. Multi-multi matches none of
        ' them and returns False without updating the last-QSO state.
        Select Case True
            Case IsSingleOp()
                Select Case ContestName
                    ' Listed single-op contests compare only the band. LZBALCHIK, and EUHFC when
                    ' not UNLIMITED, pass True, so a mode change on the same band also counts.
                    Case "BARTGSRTTY"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "BARTGRTTYS"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "BAR75RTTYS"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "BARTGPSKS"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "RFCHAMPCW"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "RFCHAMPSSB"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "RFCCW"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "RFCSSB"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "RFCDIGI"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "RAEM"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "OKDXRTTY"  ' single transmitter class
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "UKRCHCW"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "UKRCHSSB"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "UKRCHRTTY"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "UKRCUPLP"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "RUS-WW-MM"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "RUS-WW-DIG"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "SRRCUPDIGI"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "SAMOVAR"
                        IsCountableBandChange = IsSingleTransmitterChange(c)
                    Case "LZBALCHIK"
                        IsCountableBandChange = IsSingleTransmitterChange(c, True)
                    Case "EUHFC"
                        If Station.CurrentContestInstance.TransmitterCategory <> "UNLIMITED" Then
                            IsCountableBandChange = IsSingleTransmitterChange(c, True)
                        End If
                End Select

                ' user single op contest, might only apply to Super Ck.
                If UserDefContest.CIsSingleOpCountBandChange Then
                    ' This test runs after the Select for every single-op contest. When the flag
                    ' is set, its result replaces the name-based result, and this call sees state
                    ' already updated by any call above.
                    Return IsSingleTransmitterChange(c, UserDefContest.CIsCountBandOrModeChange)
                End If

            Case IsMultiOne()

                ' Multi-one contests treated like CQWW multi-single track each run separately
                ' through IsTwoTransmitterChange, with ARIDX also counting mode changes. The
                ' excluded names use the single-transmitter check: IARU with mode changes, and
                ' user-defined contests with their own setting.
                If IsCQWWMS() Then
                    Select Case ContestName
                        Case "ARIDX"
                            Return (IsTwoTransmitterChange(c, True))
                    End Select
                    Return (IsTwoTransmitterChange(c))
                Else
                    Select Case (ContestName)
                        Case "IARU"
                            Return (IsSingleTransmitterChange(c, True))
                    End Select

                    If UserDefContest.CIsMultiOpCountBandChange Then ' user mult one contest
                        Return IsSingleTransmitterChange(c, UserDefContest.CIsCountBandOrModeChange)
                    End If
                    Return (IsSingleTransmitterChange(c))
                End If

            Case IsMultiTwo()
                Select Case ContestName
                    Case Else
                        ' Multi-two always uses the per-run check, whatever the contest name.
                        Return (IsTwoTransmitterChange(c))
                End Select


        End Select
    End Function

    Private Function IsSingleTransmitterChange(ByRef c As Contact, Optional ByRef IncludeModeChange As Boolean = False) As Boolean

        IsSingleTransmitterChange = False


        ' And binds tighter than Or, so the QSO is not a change when its band equals the last
        ' band, or when no band is recorded yet and BandChangeCountMax is nonzero. Neither
        ' operator short-circuits, so BandChangeCountMax is evaluated every time.
        If Not IncludeModeChange Then
            'Most contests.
            If c.Band = LastQSOBand(0) Or LastQSOBand(0) = 0 And BandChangeCountMax() <> 0 Then
                SetLastData(c)
                Exit Function
            End If
        Else
            'Like LZBalchik and EUHFC, counts mode change too.
            If (c.Band = LastQSOBand(0) And c.Mode = LastQSOMode(0)) Or
                 LastQSOBand(0) = 0 And BandChangeCountMax() <> 0 Or
                 LastQSOMode(0) = "" And BandChangeCountMax() <> 0 Then
                SetLastData(c) ' set last Band and Time of QSO
                Exit Function
            End If
        End If

        ' This line is reached only for a real change: a new band, or, with IncludeModeChange, a
        ' new mode on the same band, such as 14 CW followed by 14 RTTY.
        IsSingleTransmitterChange = True


        ' When a count limit applies, a change falling outside the previous QSO's hour or period,
        ' as judged by IsSameHourOrPeriod, is not counted unless the user contest counts changes
        ' over the whole contest.
        If BandChangeCountMax() > 0 Then
            If Not IsSameHourOrPeriod(c.Timestamp, LastQSOTS(0)) And Not UserDefContest.CCountBandChangesPerContest Then
                IsSingleTransmitterChange = False
            End If
        End If

        ' The state is updated on every path, so the next QSO is always compared with this one.
        SetLastData(c)

    End Function

    Private Function IsTwoTransmitterChange(ByRef c As Contact, Optional ByRef IncludeModeChange As Boolean = False) As Boolean
        IsTwoTransmitterChange = False

        ' Only QSOs whose Run1Run2 matches Run1Run2Value() are examined; any other QSO returns
        ' False and leaves the state untouched. Run1Run2 indexes the three-slot arrays, so it must
        ' be 0, 1 or 2.
        If c.Run1Run2 = Run1Run2Value() Then
            If Not IncludeModeChange Then
                'Most contests.
                If c.Band = LastQSOBand(c.Run1Run2) Or LastQSOBand(c.Run1Run2) = 0 And BandChangeCountMax() <> 0 Then
                    SetLastData(c) ' set last Band and Time of QSO
                    Exit Function
                End If
            Else
                'Like CQP, counts mode change too.
                If (c.Band = LastQSOBand(c.Run1Run2) And c.Mode = LastQSOMode(c.Run1Run2)) OrElse
                     LastQSOBand(c.Run1Run2) = 0 And BandChangeCountMax() <> 0 OrElse
                     LastQSOMode(c.Run1Run2) = "" And BandChangeCountMax() <> 0 Then
                    SetLastData(c) ' set last Band and Time of QSO
                    Exit Function
                End If
            End If

            IsTwoTransmitterChange = True

            If BandChangeCountMax() > 0 Then ' Count only one band change max per 5 hour period.
                If Not IsSameHourOrPeriod(c.Timestamp, LastQSOTS(c.Run1Run2)) And Not UserDefContest.CCountBandChangesPerContest Then
                    IsTwoTransmitterChange = False
                End If
            End If

            SetLastData(c)
        End If

    End Function

    Private Sub SetLastData(ByRef c As Contact)

        'This takes care of both ST and MT MO.
        LastQSOBand(0) = c.Band
        ' Slot 0 always receives the newest QSO, which is then copied to the QSO's run slot. With
        ' Run1Run2 2 and band 7, slots 0 and 2 hold 7 and slot 1 keeps its old value; with
        ' Run1Run2 0 the copy rewrites slot 0.
        LastQSOTS(0) = c.Timestamp
        LastQSOMode(0) = c.Mode
        LastQSOBand(c.Run1Run2) = LastQSOBand(0)
        LastQSOTS(c.Run1Run2) = LastQSOTS(0)
        LastQSOMode(c.Run1Run2) = LastQSOMode(0)

    End Sub

    Sub ClearLastQSOBands()
        ' Resets the band and timestamp in all three slots, so the next QSO on any slot is treated
        ' as a first QSO. The LastQSOMode entries keep their values.
        For i As Short = 0 To 2
            LastQSOBand(i) = 0
            LastQSOTS(i) = System.DateTime.FromOADate(0)
        Next
    End Sub


    ' Handy for MS contests
    Function IsCQWWMS() As Boolean
        IsCQWWMS = False
        ' Only multi-one categories qualify. Among those, any contest outside the 14 listed names
        ' counts, so CQWWCW multi-one gives True and ARRLDXCW multi-one gives False.
        If Not IsMultiOne() Then Exit Function
        Return Not (ContestName = "SCCRTTY" Or
                    ContestName = "ARRLDXCW" Or
                    ContestName = "ARRLDXSSB" Or
                    ContestName = "ARRLRTTY" Or
                    ContestName = "10MRTTY" Or
                    ContestName = "CQWPXRTTY" Or
                    ContestName = "IARU" Or
                    ContestName = "SPDX" Or
                    ContestName = "RFCHAMPCW" Or
                    ContestName = "RFCHAMPSSB" Or
                    ContestName = "CQWPXCW" Or
                    ContestName = "CQWPXSSB" Or
                    ContestName = "SAMOVAR" Or
                    ContestName = "FTROUNDUP")


    End Function

    Function IsMultiOneAndIsCQWWMS() As Boolean
        IsMultiOneAndIsCQWWMS = False
        ' IsCQWWMS already requires IsMultiOne, so this returns the same result while evaluating
        ' IsMultiOne twice.
        If Me.IsMultiOne Then
            If IsCQWWMS() Then
                Return True
            End If
        End If
    End Function
    Function IsAssistedContestCategory() As Boolean
        ' Both strings must be non-Nothing, or the result is False. After that, any
        ' OperatorCategory containing ASSISTED, MULTI or CHECKLOG, or an AssistedCategory of
        ' ASSISTED, counts as assisted. With AssistedCategory Nothing even MULTI-ONE gives False,
        ' while the empty string set by Initialize passes the check.
        Return (OperatorCategory IsNot Nothing AndAlso
            AssistedCategory IsNot Nothing AndAlso
            (OperatorCategory.Contains("ASSISTED") OrElse
             OperatorCategory.Contains("MULTI") OrElse
             OperatorCategory.Contains("CHECKLOG") OrElse
             AssistedCategory = "ASSISTED"))
    End Function

End Class
End Namespace
