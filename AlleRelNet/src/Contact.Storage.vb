' Saves, deletes and queries one contest contact in the SQLite log table, and keeps the running
' score, caches, backup log and log window in step with each change. ToRow is the write path. It
' works out multiplier flags and dupe points, writes the whole row with REPLACE, and then commits,
' updates the score and notifies listeners. It opens and commits its own transaction unless the
' caller marks the save as part of a bulk update. Deletes either mark a row with contest number -1
' or, for a row already marked that way, remove it. The query helpers build their SQL from the
' current contest's filter and the contact's timestamp and call.
Imports System.Data.SQLite
Imports NorveNix
Imports System.Runtime.InteropServices

Namespace AlleRel.Net
Partial Public Class Contact
#Region "Events"
    ''' <summary>
    ''' The parameters are ByRef, so a handler can assign new values to them.
    ''' </summary>
    Public Delegate Sub CallsignChangedEventHandler(ByRef oldCallSign As String, ByRef newCallSign As String)
    Public Delegate Sub ContactLoggedEventHandler(ByRef c As Contact)
    Public Delegate Sub GridChangedEventHandler(ByRef c As Contact)
#End Region
#Region "Fields"

#End Region

#Region "Contact Data"

    ''' <summary>
    ''' Writes this contact as one dxlog row and returns a flag set from the statement's result.
    ''' When rdr holds an existing row, that row is deleted and its timestamp is kept, so an edit
    ''' replaces the row in place. NoLookup stores the values already held, with no multiplier, dupe
    ''' or prefix lookups. PartOfBulkUpdate leaves the transaction, score and events to the caller.
    ''' ReEditQSO selects the edit branches of the backup log and the log window update.
    ''' </summary>
    Public Function ToRow(ByRef rdr As SQLiteDataReader,
                         Optional ByRef TriggerEvent As Boolean = True,
                         Optional ByRef NoLookup As Boolean = False,
                         Optional ByRef ReEditQSO As Boolean = False,
                         Optional aDB As DXLogDatabase = Nothing,
                         Optional PartOfBulkUpdate As Boolean = False,
                         Optional IsResyncQSO As Boolean = False) As Boolean

        Dim db As DXLogDatabase

        ' aDB lets a caller write to a database other than the default log.
        If aDB Is Nothing Then
            db = DXLogDb
        Else
            db = aDB
        End If

        Using qsoTrace = PerformanceTraceHelper.LogStart("Contact.ToRow: {0}", CallSign)

            Try
                ToRow = True

                ' In a bulk update the caller owns the transaction and the pre-save event.
                ' Beginning one here would nest inside it.
                If PartOfBulkUpdate = False Then
                    Station.RaisePreContactSaved(Me)
                    db.BeginTransaction()
                End If
                Dim contactTs As Date

                If rdr Is Nothing Then
                    contactTs = Timestamp
                Else
                    ' The existing row's timestamp becomes both DeleteTs and the saved timestamp,
                    ' so an edited contact keeps its original time. Later code compares DeleteTs
                    ' with contactTs to spot a moved timestamp.
                    DeleteTs = rdr("ts")
                    contactTs = DeleteTs
                    db.ExecuteNonQuery("Delete from DxLog where TS='" & uTS(rdr("ts")) & "' and call='" & Replace(rdr("Call").ToString(), "'", "''") & "'")
                End If

                ' A contact not stamped within one second of now, such as an edit or an import,
                ' clears the multiplier and dupe caches before the checks below run. For example,
                ' a contact saved ten minutes after its timestamp clears them; a live contact
                ' saved at once does not.
                If Math.Abs((contactTs - GMT()).TotalSeconds) > 1 Then
                    ClearAllMultiplierAndDupeCaches()
                End If

                Dim sqlParams As New List(Of SQLiteParameter)

                AddSqlParam(sqlParams, "@TS", DbType.DateTime, contactTs)
                AddSqlParam(sqlParams, "@Call", DbType.String, CallSign)
                AddSqlParam(sqlParams, "@Freq", DbType.Double, Freq)
                AddSqlParam(sqlParams, "@QSXFreq", DbType.Double, XmitFrequency)
                AddSqlParam(sqlParams, "@Mode", DbType.String, Mode)
                AddSqlParam(sqlParams, "@ContestName", DbType.String, ContestName)
                AddSqlParam(sqlParams, "@SNT", DbType.String, SNT)
                AddSqlParam(sqlParams, "@RCV", DbType.String, RCV)
                ' With NoLookup the backing field is stored directly, so the CountryPrefix
                ' property is not read.
                If NoLookup Then
                    AddSqlParam(sqlParams, "@CountryPrefix", DbType.String, mvarCountryPrefix)
                Else
                    AddSqlParam(sqlParams, "@CountryPrefix", DbType.String, CountryPrefix)
                End If
                AddSqlParam(sqlParams, "@StationPrefix", DbType.String, StationPrefix)
                AddSqlParam(sqlParams, "@QTH", DbType.String, QTH)
                AddSqlParam(sqlParams, "@Name", DbType.String, Left(Name, 20))
                AddSqlParam(sqlParams, "@Comment", DbType.String, Comment)
                AddSqlParam(sqlParams, "@Nr", DbType.Int32, NR)
                AddSqlParam(sqlParams, "@Sect", DbType.String, Sect)
                AddSqlParam(sqlParams, "@Prec", DbType.String, Prec)
                AddSqlParam(sqlParams, "@CK", DbType.Byte, CK)
                AddSqlParam(sqlParams, "@ZN", DbType.Byte, ZN)
                AddSqlParam(sqlParams, "@SentNr", DbType.Int32, SentNR)
                Select Case Exchange1
                    ' A QTC exchange never counts as a multiplier, whatever the call and band.
                    Case "RQTC", "SQTC"
                        'Old RQTCs from an old log imported into a live log at the contest
                        'were being flagged dupe because the call and band matched a real contact, but modes differed.
                        'Fixing this by returning false for RQTCs, no matter what.
                        IsMultiplier1 = 0
                        IsMultiplier2 = 0
                        IsMultiplier3 = 0
                    Case Else
                        If Not NoLookup Then
                            ' CShort(True) is -1 in VB, so the product is 1 for a multiplier and 0
                            ' otherwise.
                            IsMultiplier1 = -1 * CShort(IsMultiplier(Me))
                            ' For WAE the multiplier flag is scaled by band. A new multiplier on
                            ' 3.5 stores 4, on 7 stores 3, on 14, 21 or 28 stores 2, and on any
                            ' other band stores 0.
                            If Station.CurrentContest.IsWAE Then
                                Select Case Band
                                    Case 3.5
                                        IsMultiplier1 = IsMultiplier1 * 4
                                    Case 7
                                        IsMultiplier1 = IsMultiplier1 * 3
                                    Case 14, 21, 28
                                        IsMultiplier1 = IsMultiplier1 * 2
                                    Case Else
                                        IsMultiplier1 = 0
                                End Select
                            End If
                            IsMultiplier2 = -1 * CShort(IsMultiplierTwo(Me))
                            IsMultiplier3 = -1 * CShort(IsMultiplierThree(Me))
                        End If
                End Select
                ' A dupe is saved with 0 points. With NoLookup the dupe check is skipped. It follows the
                ' multiplier flags, as the rescore does, since IsDupe's workable test reads them.
                If NoLookup = False Then
                    ' This test runs after the multiplier flags are set, so IsDupe sees the values
                    ' that will be saved.
                    If IsDupe() Then
                        Points = 0
                    End If
                End If
                AddSqlParam(sqlParams, "@Points", DbType.Int32, Points)
                AddSqlParam(sqlParams, "@IsMultiplier1", DbType.Byte, IsMultiplier1)
                AddSqlParam(sqlParams, "@Ismultiplier2", DbType.Int32, IsMultiplier2)
                AddSqlParam(sqlParams, "@Ismultiplier3", DbType.Int32, IsMultiplier3)
                AddSqlParam(sqlParams, "@Power", DbType.String, Power)
                AddSqlParam(sqlParams, "@Band", DbType.Decimal, Band)
                AddSqlParam(sqlParams, "@WPXPrefix", DbType.String, WPXPrefix)
                AddSqlParam(sqlParams, "@Exchange1", DbType.String, Exchange1)
                AddSqlParam(sqlParams, "@RadioNr", DbType.Byte, RadioNr)
                AddSqlParam(sqlParams, "@NetworkedCompNr", DbType.Int32, ContactNetworkedCompNr)
                AddSqlParam(sqlParams, "@ContestNr", DbType.Int32, ContestNR)
                ' Each optional text column below takes the contact's value when it is set. When
                ' it is empty, an edit keeps the stored column value and a new contact gets a
                ' single space.
                If Len(Op) > 0 Then
                    AddSqlParam(sqlParams, "@Operator", DbType.String, Op)
                Else
                    If rdr Is Nothing Then
                        AddSqlParam(sqlParams, "@Operator", DbType.String, " ")
                    Else
                        AddSqlParam(sqlParams, "@Operator", DbType.String, rdr("Operator"))
                    End If
                End If
                If Len(GridSquare) > 0 Then
                    AddSqlParam(sqlParams, "@GridSquare", DbType.String, GridSquare)
                Else
                    If rdr Is Nothing Then
                        AddSqlParam(sqlParams, "@GridSquare", DbType.String, " ")
                    Else
                        AddSqlParam(sqlParams, "@GridSquare", DbType.String, rdr("GridSquare"))
                    End If
                End If
                If Len(MiscText) > 0 Then
                    AddSqlParam(sqlParams, "@MiscText", DbType.String, MiscText)
                Else
                    If rdr Is Nothing Then
                        AddSqlParam(sqlParams, "@MiscText", DbType.String, " ")
                    Else
                        AddSqlParam(sqlParams, "@MiscText", DbType.String, rdr("MiscText"))
                    End If
                End If
                If Len(Continent) > 0 Then
                    AddSqlParam(sqlParams, "@Continent", DbType.String, Continent)
                Else
                    If rdr Is Nothing Then
                        AddSqlParam(sqlParams, "@Continent", DbType.String, " ")
                    Else
                        AddSqlParam(sqlParams, "@Continent", DbType.String, rdr("Continent"))
                    End If
                End If
                If Len(ContactType) > 0 Then
                    AddSqlParam(sqlParams, "@ContactType", DbType.String, ContactType)
                Else
                    If rdr Is Nothing Then
                        AddSqlParam(sqlParams, "@ContactType", DbType.String, " ")
                    Else
                        AddSqlParam(sqlParams, "@ContactType", DbType.String, rdr("ContactType"))
                    End If
                End If
                AddSqlParam(sqlParams, "@Run1Run2", DbType.Byte, Run1Run2)
                If Len(RoverLocation) > 0 Then
                    AddSqlParam(sqlParams, "@RoverLocation", DbType.String, RoverLocation)
                Else
                    If rdr Is Nothing Then
                        AddSqlParam(sqlParams, "@RoverLocation", DbType.String, " ")
                    Else
                        AddSqlParam(sqlParams, "@RoverLocation", DbType.String, rdr("RoverLocation"))
                    End If
                End If
                AddSqlParam(sqlParams, "@RadioInterfaced", DbType.Int32, RadioInterfaced)

                ' An empty NetBiosName means the contact was made on this computer, so it is
                ' stamped with the local host name and flagged as original.
                If (Trim(NetBiosName).Length = 0) Then
                    NetBiosName = Utility.LocalHostName()
                    IsOriginal = True
                End If
                AddSqlParam(sqlParams, "@NetBiosName", DbType.String, NetBiosName)
                If IsOriginal Then
                    AddSqlParam(sqlParams, "@IsOriginal", DbType.Boolean, True)
                Else
                    AddSqlParam(sqlParams, "@IsOriginal", DbType.Boolean, False)
                End If
                AddSqlParam(sqlParams, "@IsRunQSO", DbType.Byte, IsRunQSO)
                ' An empty Id is logged and reported, then replaced with a fresh GUID so the row
                ' still gets a key.
                If Id = Guid.Empty Then
                    Dim msg = $"Contact.ToRow attempted to log an ID that was not in the format of a GUID: Call: '{mvarCallSign}', contest Sql:'{Station.CurrentContest.SQLWhereString()}', ID:'{mvarId}'"
                    LogError(msg, "", False)
                    ShowMessage(msg & vbCrLf & "A new GUID was assigned.  Please notifiy the developers if you see this message.", AppStyles.MultColor)
                    mvarId = Guid.NewGuid()
                End If

                ' The "N" format writes the GUID as 32 hex digits with no hyphens.
                AddSqlParam(sqlParams, "@ID", DbType.String, Id.ToString("N"))

                AddSqlParam(sqlParams, "@CLAIMEDQSO", DbType.Byte, IsClaimedQso)

                ' The reader is closed only after its last column read, the RoverLocation and
                ' other fallbacks above, and before the write.
                CloseSQLiteDataReader(rdr)

                Dim rc As Integer = 0

                rc = db.ExecuteNonQuery("REPLACE INTO [dxlog] (TS, Call, Freq, QSXFreq, Mode, ContestName, SNT, RCV, CountryPrefix, StationPrefix, QTH, Name, " &
                                        "Comment, Nr, Sect, Prec, CK, ZN, SentNr, Points, IsMultiplier1, Ismultiplier2, Ismultiplier3, Power, Band, WPXPrefix, Exchange1, " &
                                        "RadioNr, NetworkedCompNr, ContestNr, Operator, GridSquare, MiscText, Continent, ContactType, Run1Run2, RoverLocation, RadioInterfaced, NetBiosName, IsOriginal, IsRunQSO, ID, CLAIMEDQSO) VALUES (@TS, @Call, @Freq, @QSXFreq, @Mode, " &
                                        "@ContestName, @SNT, @RCV, @CountryPrefix, @StationPrefix, @QTH, @Name, @Comment, @Nr, @Sect, @Prec, @CK, @ZN, @SentNr, @Points, @IsMultiplier1, @Ismultiplier2, @Ismultiplier3, @Power, @Band, @WPXPrefix, @Exchange1, " &
                                        "@RadioNr, @NetworkedCompNr, @ContestNr, @Operator, @GridSquare, @MiscText, @Continent, @ContactType, @Run1Run2, @RoverLocation, @RadioInterfaced, @NetBiosName, @IsOriginal, @IsRunQSO, @ID, @CLAIMEDQSO)",
                                           sqlParams)

                ' Bulk saves skip the backup log unless they are edits.
                If (PartOfBulkUpdate = False) Or ReEditQSO Then
                    If ReEditQSO Then
                        ' If the timestamp or call changed, the backup log gets a delete record
                        ' under the old key followed by a new QSO record. That way a replay of the
                        ' log does not keep both versions.
                        If (DeleteTs <> contactTs) Or (OldCall <> CallSign) Then
                            'need to use the DeleteTS and callsign because the QSO may have been modified.
                            BackupLog("DeletedQSO%" & PctAppend(uTS(DeleteTs)) & PctAppend(OldCall) & PctAppend(NetBiosName) & PctAppend(ContestNR) & PctAppend(Station.CurrentContest.Name))
                            BackupLog("QSO%" & PctAppend(uTS(contactTs)) & QSOString())

                        Else
                            'if we are here, we may have a new logged timestamp if the person slopped on the keyboard, so log it under the "new" timestamp
                            'this new timestamp propogates to TS on screen which then allowa "browsing" in the Edit dialog.
                            BackupLog("ReEditQSO%" & PctAppend(uTS(contactTs)) & QSOString())
                        End If
                        ' The broadcast uses the old call and timestamp so the receiving program
                        ' can find the contact it is replacing.
                        If N1MMIF.IsBroadcastContact Then
                            'we need to use the oldCall and OldTS so that DXLOG can find the QSO to replace.  The 'new' call and timestamp may be different.
                            'Not doing the right thing here could result in that contact being in duplicate on DXLOG. One with the previous callsign, once with the corrected calls
                            BroadcastContactIfEnabled(True, OldCall, uTS(DeleteTs))
                        End If
                    Else
                        BackupLog("QSO%" & PctAppend(uTS(contactTs)) & QSOString())
                    End If
                End If

                ToRow = rc = 0

                If PartOfBulkUpdate = False Then

                    ' When ReEditRadioNr equals the focus window number, the whole score is
                    ' rebuilt. Otherwise the contact is added to the existing score, or the score
                    ' is rebuilt when none exists or when AddContact returns nothing. Contacts of
                    ' type "D" leave the score unchanged.
                    If ReEditRadioNr <> Station.FocusWindowNr Then
                        If IsNotObject(Score) Then
                            RebuildScore()
                            Station.RaiseContactLogged(Me)
                        ElseIf ContactType = "D" Then
                            'we handled deleting the db entry elsewhere.  We want to delete
                            'a whole subset of things for dupes. (e.g. mults, ---QSO ready to go switch to turn off)
                        Else
                            If IsNotObject(Score.AddContact(Me)) Then
                                RebuildScore()
                            End If
                            Station.RaiseContactLogged(Me)
                        End If
                    Else
                        'In reEditQSO mode need to recalculate the entire score to adjust for obsolete mults
                        'due to callsign change.
                        RebuildScore()

                    End If
                    CYRETECTracer.Information("Contact_ToRow Before CommitTransaction")
                    ' The commit comes after the score update, so both settle within the same
                    ' save.
                    db.CommitTransaction()
                    CYRETECTracer.Information("Contact_ToRow After CommitTransaction")

                    AddACall(CallSign)

                    ' Only saves made without a source reader reach the log window. A new contact
                    ' is added as a separate Contact filled by CopyFrom, while an edit raises a
                    ' change event for this instance.
                    If rdr Is Nothing Then
                        If Not ReEditQSO Then
                            Dim newContact As New Contact
                            newContact.CopyFrom(Me)
                            ' The second argument is False for resync contacts.
                            LogWindowContacts.AddAContact(newContact, Not IsResyncQSO)
                        Else
                            If PartOfBulkUpdate = False Then
                                LogWindowContacts.RaiseContactChanged(Me)
                            End If
                        End If
                    End If

                End If

            Catch ex As Exception
                Dim nErr As Integer = Err.Number
                Dim sErr As String = Err.Description
                LogError("ToRow " & nErr & " " & CallSign & " " & Timestamp, "", False)
                ' The rollback only runs when this method began the transaction.
                If Not PartOfBulkUpdate Then
                    db.RollbackTransaction()
                End If
                ' For these two error numbers a one-time message about duplicate timestamps is
                ' shown. ErrorOnce keeps an import from repeating it for every row.
                If nErr = 3022 Or nErr = 3167 Then
                    If Not ErrorOnce Then
                        ErrorOnce = True
                        MsgBox("Error " & nErr & " - " & Err.Description & vbCr & vbCr &
                           "If importing an ADIF file, QSO's with the same time stamp can not be imported into this database. " &
                           "They can only be imported in a different or new database." & vbCr & vbCr &
                           "If not importing ADIF, please send the ErrorLog.txt to CYRETEC after the contest.",
                           MsgBoxStyle.OkOnly, "Important But Non-Fatal Error Occurred")
                    End If
                End If
                HandleError(ex, "", "", "")
                ToRow = True
            End Try
        End Using
    End Function

    ''' <summary>A new score, built from the whole log in the database.</summary>
    Private Sub RebuildScore()
        ' The score is replaced before loading, so a failed load leaves an empty score rather than
        ' the old one.
        Score = New ScoreClass
        Dim sr As SQLiteDataReader = Nothing
        Try
            sr = ScoreRecordset(False)
            Score.init(sr)
        Finally
            ' The reader is closed even when init throws.
            CloseSQLiteDataReader(sr)
        End Try
    End Sub

    Public Sub RaiseContactLogged()
        Station.RaiseContactLogged(Me)
    End Sub

    ''' <summary>
    ''' Returns True only when the user confirms. An empty call, or a contact logged by another
    ''' networked station, returns False with nothing deleted.
    ''' </summary>
    Public Function DeleteContact() As Boolean

        DeleteContact = False
        If CallSign = "" Then Exit Function
        If IsMultiUserAndMultiOpMgrMyStation() AndAlso Not NetBiosName = MultiOpMgr.MyStation().ComputerName Then
            MsgBox("You may not delete contacts logged by another station " &
                       "while in Networked-computer mode.  Ask the operator of " &
                       NetBiosName & " to delete it.",
                       MsgBoxStyle.OkOnly + MsgBoxStyle.Critical,
                       "Delete not performed!")
            Exit Function

        End If
        Dim msg As String
        ' ContestNR -1 marks a contact that has already been moved to deleted contacts. Deleting
        ' such a contact removes its row for good.
        If ContestNR = -1 Then
            msg = "Are you sure you want to PERMANENTLY delete this contact with "
        Else
            msg = "Are you sure you want to move to DELETEDQS this contact with "
        End If
        If MsgBoxResult.Yes = MsgBox(msg &
                                         CallSign & " at " & uTS(Timestamp) &
                                         "?",
                                         MsgBoxStyle.YesNo, "Confirm Contact Delete") Then
            Dim refresh As Boolean = False
            ' The local variable refresh (False) is passed as the ntwk parameter, so the row is
            ' matched by RadioNr and a backup record is written. The caches are refreshed.
            DeleteContactNoPrompt(refresh, True)

            DeleteContact = True
            ' After the local delete, the delete is passed to the other networked stations.
            If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then
                MultiOpMgr.DeleteQSO(Me)
            End If
        End If

    End Function

    ''' <summary>
    ''' ntwk matches the row by the logging computer's NetBiosName, for contacts deleted on behalf
    ''' of another station. Otherwise it matches by RadioNr. Either way a contact with a contest
    ''' number is moved to -1, and one already at -1 is removed.
    ''' </summary>
    Public Sub DeleteContactNoPrompt(Optional ByRef ntwk As Boolean = False, Optional refresh As Boolean = True)
        Dim sql As String

        Station.RaisePreContactSaved(Me)

        If ntwk Then
            If ContestNR = -1 Then
                sql = "Delete from DXLog where  TS = '" & uTS(Timestamp) & "'  and " &
                   "Call = '" & Replace(CallSign, "'", "''") & "' and NetBiosName = '" & Replace(NetBiosName, "'", "''") & "'"
            Else
                sql = "update dxlog set contestnr = -1 where  TS = '" & uTS(Timestamp) & "'  and " &
                    "Call = '" & Replace(CallSign, "'", "''") & "' and NetBiosName = '" & Replace(NetBiosName, "'", "''") & "'"
            End If
        Else
            If ContestNR = -1 Then
                sql = "Delete from DXLog where  TS = '" & uTS(Timestamp) & "'  and " &
                  "Call = '" & Replace(CallSign, "'", "''") & "' and RadioNR = " & RadioNr
            Else
                sql = "update dxlog set contestnr = -1 where  TS = '" & uTS(Timestamp) & "'  and " &
                    "Call = '" & Replace(CallSign, "'", "''") & "' and RadioNR = " & RadioNr
            End If
        End If

        ' This runs outside any transaction.
        DXLogDb.ExecuteNonQuery(sql)

        'JTDX
        BroadcastDeleteIfEnabled(CallSign, uTS(Timestamp))
        'end JTDX
        If Not ntwk Then
            'Backup Log here
            BackupLog("DeletedQSO%" & PctAppend(uTS(Timestamp)) & PctAppend(CallSign) & PctAppend(NetBiosName) & PctAppend(ContestNR) & PctAppend(Station.CurrentContest.Name))
        End If

        ' The caches are cleared before the deleted event, so listeners see recomputed dupes and
        ' multipliers.
        If refresh Then
            ClearAllMultiplierAndDupeCaches()
            Station.RaiseContactDeleted(CallSign, Freq, Mode)
        End If

    End Sub

    Public Sub SpotContact(Optional ByRef IsWorked As Boolean = True)
        ' An unworked spot gets " Local spot" appended to its spot text.
        If IsWorked Then
            Packet.AddRowForImmediateProcessing(CallSign, Timestamp, Freq, Station.CurrentContest.contestobj.SpotInfo(Me), XmitFrequency, Station.MyCall, IsWorked, True, Me, False)
        Else
            Packet.AddRowForImmediateProcessing(CallSign, Timestamp, Freq, Station.CurrentContest.contestobj.SpotInfo(Me) & " Local spot", XmitFrequency, Station.MyCall, IsWorked, True, Me, False)
        End If
        Station.RaiseStoreCallsignForSCP(CallSign, "")
    End Sub


    ''' <summary>
    ''' Fills the time, frequencies, mode, radio and contest details from the given radio and the
    ''' current station. Points are computed only once a call has been entered.
    ''' </summary>
    Public Sub UpdateContactInfoOn(ByRef radio As RadioInterface)
        With radio
            Timestamp = SharedCode.GMTNow()
            Freq = .Frequency
            XmitFrequency = .SplitFrequency
            Mode = .Mode
            ' This assignment replaces the mode read from the radio on the line before.
            Mode = ModeClass.ContactMode(.RadioNr, .Frequency)
            RadioNr = .RadioNr
            ContactNetworkedCompNr = MyNetworkedCompNr
            ContestName = Station.CurrentContest.Name
            ContestNR = Station.CurrentContestInstance.ContestNR
            StationPrefix = Station.MyCall
            If CallSign <> "" Then
                ComputePoints()
            End If

            ' A rover location is copied only in rover mode, so any existing value stays
            ' otherwise.
            If Station.CurrentContestInstance.IsRoverMode Then
                RoverLocation = Station.RoverQTH
            End If

        End With

    End Sub

#End Region
#Region "XAML Properties"
    'Below here are routines and props only needed for XAML interface

    Public Function Mult1Image() As Drawing.Image
        ' ToRow stores positive values from 1 to 4 for a multiplier, so any positive value shows
        ' the check mark.
        If IsMultiplier1 > 0 Then
            Return AppStyles.CheckMark
        Else
            Return Nothing
        End If
    End Function
    Public Function Mult2Image() As Drawing.Image
        If IsMultiplier2 > 0 Then
            Return AppStyles.CheckMark
        Else
            Return Nothing
        End If

    End Function
    Public Function Mult3Image() As Drawing.Image
        If IsMultiplier3 > 0 Then
            Return AppStyles.CheckMark
        Else
            Return Nothing
        End If

    End Function

#End Region

#Region "Contact Queries"

    ''' <summary>
    ''' Returns a reader already positioned on the matching row, and the caller must close it. When
    ''' no row matches or the query fails, the reader is closed here and Nothing is returned.
    ''' </summary>
    Public Function GetContactReader() As SQLiteDataReader
        Dim rdr As SQLiteDataReader = Nothing
        Try
            rdr = DXLogDb.ExecuteQuery(String.Format("Select * from dxlog where call='{0}' and TS='{1}' and {2} ", Replace(CallSign, "'", "''"), uTS(Timestamp), Station.CurrentContest.SQLWhereString()))
            If rdr.Read() Then
                Return rdr
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        CloseSQLiteDataReader(rdr)
        Return Nothing
    End Function

    ''' <summary>
    ''' A soft delete limited to the current contest: the row's contest number becomes -1. Unlike
    ''' DeleteContactNoPrompt, it writes no backup record and raises no deleted event.
    ''' </summary>
    Friend Sub Delete()
        Station.RaisePreContactSaved(Me)
        DXLogDb.ExecuteNonQuery(String.Format("Update DXLog  Set Contestnr = -1 where {0} and TS = '{1}' and Call= '{2}'", Station.CurrentContest.SQLWhereString(), uTS(Timestamp), Replace(CallSign, "'", "''")))
        ClearAllMultiplierAndDupeCaches()
    End Sub

    ''' <summary>
    ''' Counts the current contest's contacts with an earlier timestamp, giving this contact's
    ''' zero-based position. For example, three earlier contacts give 3, and contacts with the same
    ''' timestamp are not counted. Returns -1 when no row comes back or the query fails.
    ''' </summary>
    Friend Function ContactIndex() As Integer
        Dim rdr As SQLiteDataReader = Nothing
        Try
            Dim sql As String = String.Format("Select count(*) as Cnt from DXLog where {0} and ts < '{1}'", Station.CurrentContest.SQLWhereString(), uTS(Timestamp))
            rdr = DXLogDb.ExecuteQuery(sql)
            If Not rdr.Read() Then
                Return -1
            End If
            Return CInt(rdr("Cnt"))
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return -1
        Finally
            CloseSQLiteDataReader(rdr)
        End Try
    End Function

    ''' <summary>
    ''' An empty string means the contact may be edited. Otherwise the text gives the reason it may
    ''' not.
    ''' </summary>
    Friend Function IsEditableString() As String
        Dim notConnected As String = "The station that logged the contact is not yet connected"
        If Not IsMultiUser Then
            Return ""
        ElseIf NetBiosName = SharedCode.ComputerName() Then
            Return ""
        ElseIf IsMultiUser And MultiOpMgr Is Nothing Then
            Return notConnected
        Else
            ' A contact from another station is editable only while that station's writer is
            ' connected.
            Dim loggingStation As MultiStation = MultiOpMgr.StationNamed(NetBiosName)
            If loggingStation Is Nothing Then
                Return notConnected
            ElseIf loggingStation.IsWriterConnected() Then
                Return ""
            Else
                Return notConnected
            End If
        End If
    End Function

    ''' <summary>
    ''' Only sets flags to 1 and never clears them, so a flag that is already set stays set when the
    ''' test now fails.
    ''' </summary>
    Friend Sub SetAllIsMult()
        If IsMultiplier(Me) Then
            IsMultiplier1 = 1
        End If
        If IsMultiplierTwo(Me) Then
            IsMultiplier2 = 1
        End If
        If IsMultiplierThree(Me) Then
            IsMultiplier3 = 1
        End If
    End Sub

#End Region

End Class
End Namespace
