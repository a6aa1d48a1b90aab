' Holds the operator's station record (call, address, location, license, zones and equipment
' fields) for the partial StationClass, saves it to and loads it from the Station table of the
' SQLite log database, and formats it as text. Initialize builds the two contacts and the two
' radios and selects focus window 1. It then ensures contest and country objects exist, applies
' the stored contest through RaiseContestChanged, and fills in a missing CQ zone.
' RaiseContestChanged reloads the Contest and ContestInstance rows and rebuilds dupe and
' multiplier state before announcing the change. Most remaining members are thin wrappers that
' raise events. The swap methods exchange ActiveRadio and SecondRadio, the shared pair the rest of
' the class reads.
Imports System.Threading
Imports Timer = System.Timers.Timer
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Friend Class StationClass

    Public Property FocusWindowNr As Integer
        Get
            Return mvarFocusWindowNr
        End Get
        Set(value As Integer)
            ' Nothing happens when the same window number is assigned again. WindowFocusSwapped is
            ' raised only on a real change, whether or not the CYRETEC interface exists.
            If mvarFocusWindowNr <> value Then
                mvarFocusWindowNr = value
                ' Radio info is broadcast only when the interface object exists, the entry window
                ' has finished loading and broadcasting is enabled. In SO2R the non-focus radio
                ' also broadcasts, but only when its name is "Manual".
                If Not IsNotObject(AlleRelCommon.N1MMIF) Then
                    If IsEntryWindowLoadComplete Then
                        If AlleRelCommon.N1MMIF.IsBroadcastRadio Then
                            FocusRadio.BroadcastInfoIfEnabled()
                            If AlleRelCommon.IsSO2R Then
                                If NonFocusRadio.name = "Manual" Then
                                    NonFocusRadio.BroadcastInfoIfEnabled()
                                End If
                            End If
                        End If
                    End If
                End If
                ' The field is already updated, so handlers that read FocusWindowNr see the new
                ' number.
                RaiseWindowFocusSwapped(value)
            End If
        End Set
    End Property
    Public Property LeftContact As Contact
        Get
            Return mvarLeftContact
        End Get
        Set(value As Contact)
            mvarLeftContact = value
        End Set
    End Property
    Public Property RightContact As Contact
        Get
            Return mvarRightContact
        End Get
        Set(value As Contact)
            mvarRightContact = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return mvarName
        End Get
        Set(value As String)
            mvarName = value
        End Set
    End Property
    Public Property MyCall As String
        Get
            Return mvarMyCall
        End Get
        Set(value As String)
            mvarMyCall = value
        End Set
    End Property
    Public Property PacketNode As String
        Get
            Return mvarPacketNode
        End Get
        Set(value As String)
            mvarPacketNode = value
        End Set
    End Property
    Public Property LicenseClass As String
        Get
            Return mvarLicenseClass
        End Get
        Set(value As String)
            mvarLicenseClass = value
        End Set
    End Property
    Public Property Latitude As Double
        Get
            Return mvarLatitude
        End Get
        Set(value As Double)
            mvarLatitude = value
        End Set
    End Property
    Public Property Longitude As Double
        Get
            Return mvarLongitude
        End Get
        Set(value As Double)
            mvarLongitude = value
        End Set
    End Property
    Public Property GridSquare As String
        Get
            Return mvarGridSquare
        End Get
        Set(value As String)
            mvarGridSquare = value
        End Set
    End Property
    Public Property RoverQTH As String
        Get
            Return mvarRoverQTH
        End Get
        Set(value As String)
            mvarRoverQTH = value
        End Set
    End Property
    Public Property Zip As String
        Get
            Return mvarZip
        End Get
        Set(value As String)
            mvarZip = value
        End Set
    End Property

    Public Property Country As String
        Get
            Return mvarCountry
        End Get
        Set(value As String)
            mvarCountry = value
        End Set
    End Property

    Public Property State As String
        Get
            Return mvarState
        End Get
        Set(value As String)
            mvarState = value
        End Set
    End Property

    Public Property City As String
        Get
            Return mvarCity
        End Get
        Set(value As String)
            mvarCity = value
        End Set
    End Property

    Public Property Street1 As String
        Get
            Return mvarStreet1
        End Get
        Set(value As String)
            mvarStreet1 = value
        End Set
    End Property

    Public Property Street2 As String
        Get
            Return mvarStreet2
        End Get
        Set(value As String)
            mvarStreet2 = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the single Station row with the current property values. The delete and the insert
    ''' share one transaction, so if the insert fails the rollback also restores the deleted row.
    ''' </summary>
    Public Sub ToRow()
        Try
            ' A null or empty call shows a message box and returns before the transaction begins,
            ' so the table is left unchanged.
            If MyCall Is Nothing OrElse MyCall.Length = 0 Then
                MsgBox("Set up your station info in Config/Station", MsgBoxStyle.Critical, "Missing Station Info")
                Return
            End If
            DXLogDb.BeginTransaction()
            ' Deleting every row before the insert keeps the table at one station row, which
            ' LoadStationInfo and FromRow rely on.
            DXLogDb.ExecuteNonQuery("Delete from station")
            Dim p As New List(Of SQLiteParameter)
            Dim strSQLCommand As String
            strSQLCommand = "INSERT INTO [Station] (Call, Name, Street1, Street2, City, State, Zip, Country, PacketNode, GridSquare, Latitude, Longitude, LicenseClass, ARRLSection, Club, IARUZone, CQZone, RoverQTH, STXEq, SPowe, SAnte, SAntH1, SAntH2) VALUES (@Call, @Name, @Street1, @Street2, @City, @State, @Zip, @Country, @PacketNode, @GridSquare, @Latitude, @Longitude, @LicenseClass, @ARRLSection, @Club, @IARUZone, @CQZone, @RoverQTH, @STXEq, @SPowe, @SAnte, @SAntH1, @SAntH2)"
            ' Parameters are bound by name, so their order here need not match the column list.
            ' ARRLSection, Club, the zones and the equipment fields are members of this class kept
            ' outside these property definitions.
            AddSqlParam(p, "@Call", DbType.String, MyCall)
            AddSqlParam(p, "@Name", DbType.String, Name)
            AddSqlParam(p, "@Street1", DbType.String, Street1)
            AddSqlParam(p, "@Street2", DbType.String, Street2)
            AddSqlParam(p, "@City", DbType.String, City)
            AddSqlParam(p, "@State", DbType.String, State)
            AddSqlParam(p, "@Zip", DbType.String, Zip)
            AddSqlParam(p, "@Country", DbType.String, Country)
            AddSqlParam(p, "@PacketNode", DbType.String, PacketNode)
            AddSqlParam(p, "@GridSquare", DbType.String, GridSquare)
            AddSqlParam(p, "@Latitude", DbType.Double, Latitude)
            AddSqlParam(p, "@Longitude", DbType.Double, Longitude)
            AddSqlParam(p, "@LicenseClass", DbType.String, LicenseClass)
            AddSqlParam(p, "@ARRLSection", DbType.String, ARRLSection)
            AddSqlParam(p, "@Club", DbType.String, Club)
            ' Both zones are written as Int16, matching the Short casts FromRow uses when reading
            ' them back.
            AddSqlParam(p, "@IARUZone", DbType.Int16, IARUZone)
            AddSqlParam(p, "@CQZone", DbType.Int16, CQZone)
            AddSqlParam(p, "@RoverQTH", DbType.String, RoverQTH)
            AddSqlParam(p, "@STXEq", DbType.String, STXEq)
            AddSqlParam(p, "@SPowe", DbType.String, SPowe)
            AddSqlParam(p, "@SAnte", DbType.String, SAnte)
            AddSqlParam(p, "@SAntH1", DbType.String, SantH1)
            AddSqlParam(p, "@SAntH2", DbType.String, SantH2)
            DXLogDb.ExecuteNonQuery(strSQLCommand, p)
            DXLogDb.CommitTransaction()
        Catch ex As Exception
            ' The error is reported first and the transaction is then rolled back, undoing the
            ' delete if it already ran.
            HandleError(ex)
            DXLogDb.RollbackTransaction()
        End Try
    End Sub

    ''' <summary>
    ''' Reads only the first row of the reader. If there is no row, every property keeps its
    ''' previous value.
    ''' </summary>
    Public Sub FromRow(ByVal rdr As SQLiteDataReader)
        Try
            If Not rdr.Read Then Exit Sub
            ' Unlike the other columns, Call uses ExactCast rather than a defaulting helper. If it
            ' throws, the catch skips every later assignment and those properties keep their old
            ' values. The same partial update happens if any later cast fails.
            MyCall = ExactCast(Of String)(rdr("Call"))
            ' The cleaned call is what gets stored, and the country lookup at the end of this
            ' method uses it.
            MyCall = RemoveStationCallBadChar(MyCall)
            Name = ExactCastOrDefaultForString(rdr("Name"))
            Street1 = ExactCastOrDefaultForString(rdr("Street1"))
            Street2 = ExactCastOrDefaultForString(rdr("Street2"))
            City = ExactCastOrDefaultForString(rdr("City"))
            State = ExactCastOrDefaultForString(rdr("State"))
            Zip = ExactCastOrDefaultForString(rdr("Zip"))
            Country = ExactCastOrDefaultForString(rdr("Country"))
            PacketNode = ExactCastOrDefaultForString(rdr("PacketNode"))
            GridSquare = ExactCastOrDefaultForString(rdr("GridSquare"))
            Latitude = ExactCastOrDefaultValue(Of Double)(rdr("Latitude"))
            Longitude = ExactCastOrDefaultValue(Of Double)(rdr("Longitude"))
            LicenseClass = ExactCastOrDefaultForString(rdr("LicenseClass"))
            ARRLSection = ExactCastOrDefaultForString(rdr("ARRLSection"))
            Club = ExactCastOrDefaultForString(rdr("Club"))
            IARUZone = ExactCastOrDefaultValue(Of Short)(rdr("IARUZone"))
            CQZone = ExactCastOrDefaultValue(Of Short)(rdr("CQZone"))
            RoverQTH = ExactCastOrDefaultForString(rdr("RoverQTH"))
            STXEq = ExactCastOrDefaultForString(rdr("STXEq"))
            SPowe = ExactCastOrDefaultForString(rdr("SPowe"))
            SAnte = ExactCastOrDefaultForString(rdr("SAnte"))
            SantH1 = ExactCastOrDefaultForString(rdr("SantH1"))
            SantH2 = ExactCastOrDefaultForString(rdr("SantH2"))
            ' The country lookup runs last, after the call has been cleaned, so MyCountry reflects
            ' the stored call.
            MyCountry.FindCountry(MyCall)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds lines for call, name, street 1, an optional street 2, and a final city line with no
    ''' trailing line break. For City "Springfield", State "IL", Zip "62701" the last line is
    ''' "Springfield,  IL 62701" (two spaces after the comma). With State empty it becomes
    ''' "Springfield,  " followed by the country, and Zip is dropped.
    ''' </summary>
    Public Function NameAndAddress() As String

        Dim s As String = MyCall & vbCrLf & Name & vbCrLf & Street1 & vbCrLf
        If Street2 <> "" Then s = s & Street2 & vbCrLf
        s = s & City & ", "
        If State <> "" Then s = s & " " & State & " " & Zip Else s = s & " " & Country
        Return s
    End Function
    Public Function StationDescription() As String
        ' NameAndAddress ends without a line break, so one is added here before the detail lines.
        Dim s As String = NameAndAddress() & vbCrLf
        s = s & "License Class: " & LicenseClass & vbCrLf
        s = s & "Grid Square: " & GridSquare & vbCrLf
        ' The "0.000" format rounds to three decimals, for example 41.87654 becomes "41.877" and
        ' -87.6 becomes "-87.600".
        s = s & "Latitude: " & Latitude.ToString("0.000") & "   Longitude: " & Longitude.ToString("0.000") & vbCrLf
        ' The country's sun description is appended last, with no line break after it.
        s = s & MyCountry.SunDescription
        Return s
    End Function

    ''' <summary>
    ''' CreateAndCopyStationRow runs before the query so the Station table has a row to read. There
    ''' is no catch here, so failures from that call or from the query reach the caller. The Finally
    ''' block still closes the reader.
    ''' </summary>
    Public Sub LoadStationInfo()
        Dim rdr As SQLiteDataReader = Nothing
        Dim SQLQuery As String = "select * from Station"
        Try
            DXLogDb.CreateAndCopyStationRow()
            rdr = DXLogDb.ExecuteQuery(SQLQuery)
            FromRow(rdr)
        Finally
            CloseSQLiteDataReader(rdr)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. The radios must exist before RaiseRadioChanged, and the station's
    ''' latitude and longitude must be copied to MyCountry before RaiseContestChanged runs. Any
    ''' exception is reported through HandleError, and the steps after it are skipped.
    ''' </summary>
    Public Sub Initialize()
        Try
            LeftContact = New Contact
            RightContact = New Contact
            ' Radio 1 is the left radio and starts as the active one. Radio 2 is the right radio
            ' and starts as the second.
            leftRadio = New RadioInterface
            leftRadio.RadioNr = 1
            ActiveRadio = leftRadio
            rightRadio = New RadioInterface
            rightRadio.RadioNr = 2
            SecondRadio = rightRadio

            ' Setting FocusWindowNr goes through the property setter, which raises
            ' WindowFocusSwapped only if the stored number differs from 1.
            Stack = New StackManager
            FocusWindowNr = 1

            ' TypeName returns "Nothing" for a null reference, so contest objects that already
            ' exist are kept rather than replaced.
            If TypeName(CurrentContest) = "Nothing" Then
                CurrentContest = New Contest
            End If
            If TypeName(CurrentContestInstance) = "Nothing" Then
                CurrentContestInstance = New ContestInstance()
            End If

            If TypeName(LeftContact) = "Nothing" Then
                LeftContact = New Contact()
            End If

            If TypeName(RightContact) = "Nothing" Then
                RightContact = New Contact()
            End If

            ' Raised after both radios are assigned, so handlers receive the left radio as
            ' ActiveRadio.
            RaiseRadioChanged()

            SelectedSpot = New PacketSpot


            ' The second arguments are the fallbacks used when no contest type or number is
            ' stored: "DX" and contest 0.
            LogType = GetCYRETECSetting("Contest Type", "DX")
            Dim ContestNR As Integer = GetCYRETECSetting("Contest NR", 0)
            If TypeName(MyCountry) = "Nothing" Then
                MyCountry = New CountryClass
            End If

            MyCountry.FindCountry(MyCall)
            MyCountry.Latitude = Latitude
            MyCountry.Longitude = Longitude
            RaiseContestChanged(LogType, ContestNR)
            ' A CQ zone of 0 is treated as unset. The database rows with 0 or NULL get the default
            ' zone for the station's country, computed with an empty Contact, and the property is
            ' set to the same value. The message appears only when the log database was not newly
            ' created.
            If CQZone = 0 Then
                DXLogDb.ExecuteNonQuery("Update Station set CQZone = " & MyCountry.DefaultCQZone(New Contact) & " where (CQZone = 0) or (CQZone is null)")
                CQZone = MyCountry.DefaultCQZone(New Contact)
                If Not CreateNewDXLogDB Then
                    MsgBox("Adding your CQ Zone as " & CQZone & ". If this is incorrect, go to 'Config/Change Your Station Data' and correct it.", MsgBoxStyle.Information, "CQ Zone Set")

                End If

            End If

        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub

#Region "EventStuff"

#Region " ShowRatesFromLogEvent"
    ''' <summary>
    ''' These wrappers let code outside this class trigger the class's events, since Visual Basic
    ''' only allows RaiseEvent inside the declaring class.
    ''' </summary>
    Friend Sub RaiseShowRatesFromLog(ByVal TS As Date)
        RaiseEvent ShowRatesFromLog(TS)
    End Sub
#End Region

#Region "ForceInfoWinUpdateEvent"
    Friend Sub RaiseForceInfoWinUpdate()
        RaiseEvent ForceInfoWinUpdate()
    End Sub
#End Region

#Region "ContestChangedEvent"

    ''' <summary>
    ''' Loads the named contest and the contest instance numbered aNR, then resets the state that
    ''' depends on the contest. Notification comes last, so ContestChanged handlers see the new
    ''' contest with caches already rebuilt. Any exception stops the sequence at that step and goes
    ''' to HandleError.
    ''' </summary>
    Public Sub RaiseContestChanged(ByVal aString As String, ByVal aNR As Integer)
        Try
            ' Clearing this flag makes the SCP exchanges for the new contest load again.
            Scp_ExchangesLoaded = False
            Database_Initialize()
            ' Single quotes in the contest name are doubled, so a name such as O'Brien becomes
            ' 'O''Brien' in the query.
            Dim SQLQuery As String = "Select * from Contest where Name = '" & Replace(aString, "'", "''") & "'"
            Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(SQLQuery)
                CurrentContest.rdr = rdr
                ' The reader is advanced only when a row exists. CurrentContest.FromRow is called
                ' either way and also receives the reader through its rdr property.
                If rdr.HasRows Then rdr.Read()
                CurrentContest.FromRow(rdr)
                ' The contest number is assigned to the instance before its row is read below.
                CurrentContestInstance.ContestNR = CShort(aNR)
            End Using
            ' aNR is an Integer, so the concatenation produces only digits.
            SQLQuery = "Select * from ContestInstance where ContestNR = " & aNR
            Using rdrCI As SQLiteDataReader = DXLogDb.ExecuteQuery(SQLQuery)
                CurrentContestInstance.FromRow(rdrCI)
            End Using


            ' Spots are refreshed and the bonus call cleared only after both rows are loaded. The
            ' caches are emptied before the call list is rebuilt, so no entries from the previous
            ' contest remain.
            RaiseEvent SpotsRefreshed()
            BonusStationCallsign = ""
            ClearAllMultiplierAndDupeCaches()
            ' The dupe check's call list is the opened contest's log.
            RefillCallsHashSetFromLog()
            ' PacketManager may not exist yet, for example during Initialize, so it is updated
            ' only when present.
            If PacketManager IsNot Nothing Then
                PacketManager.SetAllIsWorkable()
            End If

            RaiseEvent ContestChanged(CurrentContest, True)
            ' Each contact's current call is passed as both the old and the new value. Whatever
            ' CallChanged does on a call change therefore runs again under the new contest for any
            ' call already entered.
            LeftContact.CallChanged(LeftContact.CallSign, LeftContact.CallSign)
            RightContact.CallChanged(RightContact.CallSign, RightContact.CallSign)
            AddCallAreas()

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
#End Region

#Region "ContestStartChangeEvent"
    Public Sub RaiseContestStart()
        RaiseEvent ContestStartChange()
    End Sub
#End Region

#Region "CWIncrChangeEvent"
    Public Sub RaiseCWIncrChange()
        RaiseEvent CWIncrChange()
    End Sub
#End Region

#Region "SpotSelectedEvent"
    ''' <summary>
    ''' The event carries the current SelectedSpot, so callers must assign SelectedSpot before
    ''' calling this.
    ''' </summary>
    Public Sub RaiseSelectSpot(ByVal RadioNR As Integer, ByVal MakeActive As Boolean)
        RaiseEvent SpotSelected(SelectedSpot, RadioNR, MakeActive)
    End Sub
#End Region

#Region "RecordLevelEvent"
    Public Sub RaiseRecordLevel(ByVal Level As Integer)
        RaiseEvent RecordLevel(Level)
    End Sub
#End Region

#Region "SelectedContestNrEvent"
    Public Sub RaiseSelectedContestNr(ByVal NR As Long)
        RaiseEvent SelectedContestNr(NR)
    End Sub
#End Region

#Region "ShutdownEvent"
    Public Sub RaiseShutdown()
        RaiseEvent Shutdown()
    End Sub
#End Region

#Region "RejectedQSONrEvent"
    Public Sub RaiseRejectedQSONr(ByVal radio As Integer)
        RaiseEvent RejectedQSONr(radio)
    End Sub
#End Region

#Region "NextDigitalElementReceived"
    Public Sub RaiseDigitalEvent(ByVal aStr As String)
        RaiseEvent NextDigitalElementReceived(aStr)
    End Sub
#End Region

#Region "PTTEvent"
    Public Sub RaisePTTEvent()
        RaiseEvent PTTEvent()
    End Sub
#End Region

#Region "NetworkStatus"
    Public Sub RaiseNetworkStatus()
        RaiseEvent NetworkStatus()
    End Sub
#End Region

#Region "StationStatusUpdate"
    Public Sub RaiseStationStatusUpdate(ByVal stn As MultiStation)
        RaiseEvent StationStatusUpdate(stn)
    End Sub
#End Region

#Region "NetworkStationsChanged"
    Public Sub RaiseNetworkStationsChanged()
        RaiseEvent NetworkStationsChanged()
    End Sub
#End Region

#Region "SpotSelectedForPreload"
    ''' <summary>
    ''' As with RaiseSelectSpot, SelectedSpot must already hold the spot to preload.
    ''' </summary>
    Public Sub RaiseSelectSpotAndPreload(ByVal RadioNR As Integer)
        RaiseEvent SpotSelectedForPreload(SelectedSpot, RadioNR)
    End Sub
#End Region

#Region "CallSelectedForPreload"
    Public Sub RaiseSelectCallAndPreload(ByVal S As String)
        RaiseEvent CallSelectedForPreload(S)
    End Sub
#End Region

#Region "CheckCallSelectedForPreload"
    Public Sub RaiseSelectCheckCallAndPreload(ByVal S As String)
        RaiseEvent CheckCallSelectedForPreload(S)
    End Sub
#End Region

#Region "CheckExchSelectedForPreload"
    Public Sub RaiseSelectCheckExchAndPreload(ByVal S As String)
        RaiseEvent CheckExchSelectedForPreload(S)
    End Sub
#End Region

#Region "CallFrameChangedEvent"
    Public Sub RaiseCallFrameChanged(ByVal S As String)
        RaiseEvent CallFrameChanged(S)
    End Sub
#End Region

#Region "ReadyForSuperCheckPartialEvent"
    Public Sub RaiseReadyForSuperCheckPartial(ByVal args As SuperCheckPartialEventArgs, radioNumber As Short)
        RaiseEvent ReadyForSuperCheckPartial(args, radioNumber)
    End Sub
#End Region

#Region "EWNoCallSignNoCallFrameEnteredEvent"
    Public Sub RaiseEWNoCallSignNoCallFrameEntered(ByVal sender As Object, radioNumber As Short)
        RaiseEvent EWNoCallSignNoCallFrameEntered(sender, radioNumber)
    End Sub
#End Region

#Region "ZoomSpectrumEvent"
    Public Sub RaiseZoomSpectrum(ByVal direction As String)
        RaiseEvent ZoomSpectrum(direction)
    End Sub
#End Region

#Region "ContestScoreUpdatedEvent"
    Public Sub RaiseContestScoreUpdated(ByVal sender As Object)
        RaiseEvent ContestScoreUpdated(sender)
    End Sub
#End Region

#Region "CallFrameOrCallSignForeColorCalculated"
    Public Sub RaiseCallFrameOrCallSignForeColorCalculated(ByVal sender As Object, ByVal callSign As String, ByVal currentCallSignForeColor As System.Drawing.Color, radioNumber As Short)
        RaiseEvent CallFrameOrCallSignForeColorCalculated(sender, callSign, currentCallSignForeColor, radioNumber)
    End Sub
#End Region

#Region "EntryWindowWipedEvent"
    Public Sub RaiseEntryWindowWiped(ByVal sender As Object, radioNumber As Short)
        RaiseEvent EntryWindowWiped(sender, radioNumber)
    End Sub
#End Region

#Region "LoadNextCheckCall"

    Public Sub RaiseLoadNextCheckCall(IsReverse As Boolean, radioNumber As Short, EWtextbox As String)
        RaiseEvent LoadNextCheckCall(IsReverse, radioNumber, EWtextbox)
    End Sub
#End Region

#Region "CheckForSpotAtFrequency"
    ''' <summary>
    ''' Find out if there is a target spot on the frequency, if so set it as the TargetspotData.
    ''' </summary>
    ''' <param name="AFreq">Frequency to look for a spot</param>
    ''' <param name="RadioNR">Which radio is the Frequency for</param>
    Public Sub RaiseCheckForSpotAtFrequency(ByVal AFreq As Double, ByVal RadioNR As Integer, Optional ByVal noSCP As Boolean = False, Optional ByVal useCachedMultCount As Boolean = True)

        ' Searches for a spot matching the call or spot in that radio's entry window, or else the
        ' best spot at AFreq. The result goes to handlers unchanged. noSCP only chooses which
        ' raiser is used, and that changes the event's third argument to True.
        Dim ps As PacketSpot = PacketManager.TryFindCallSignOrBestSpotAtFrequency(AFreq, Station.EntryWindowFor(RadioNR).CallOrSpot())
        If noSCP Then
            RaiseSpotAtFrequencyNoSCP(ps, RadioNR, useCachedMultCount)
            Return
        End If
        RaiseSpotAtFrequency(ps, RadioNR, useCachedMultCount)
    End Sub
#End Region

#Region "CheckForCallStackedAtFrequency"
    ''' <summary>
    ''' Find out if there is a call in the stack for the frequency, if so make it the current call.
    ''' </summary>
    ''' <param name="AFreq">Frequency to look for a spot</param>
    ''' <param name="RadioNR">Which radio is the Frequency for</param>
    Public Sub RaiseCheckForCallStackedAtFrequency(ByVal AFreq As Double, ByVal RadioNR As Integer)
        ' Takes the next stacked call at AFreq and always uses the SCP form of the event, with the
        ' default useCachedMultCount of True.
        Dim ps As PacketSpot = PacketManager.GetNextStackedCallAtFrequency(AFreq)
        RaiseSpotAtFrequency(ps, RadioNR)
    End Sub
#End Region

#Region "SpotAtFrequencyEvent"

    ''' <summary>
    ''' This method and RaiseSpotAtFrequencyNoSCP raise the same event and differ only in the third
    ''' argument: False here and True there.
    ''' </summary>
    Public Sub RaiseSpotAtFrequency(ByVal ps As PacketSpot, ByVal RadioNR As Integer, Optional ByVal useCachedMultCount As Boolean = True)
        RaiseEvent SpotAtFrequency(ps, RadioNR, False, useCachedMultCount)
    End Sub

    Public Sub RaiseSpotAtFrequencyNoSCP(ByVal ps As PacketSpot, ByVal RadioNR As Integer, Optional ByVal useCachedMultCount As Boolean = True)
        RaiseEvent SpotAtFrequency(ps, RadioNR, True, useCachedMultCount)
    End Sub
#End Region

#Region "RadioChanged"

    ''' <summary>
    ''' Handlers are notified first. In SO2R the new active radio then broadcasts its info.
    ''' </summary>
    Public Sub RaiseRadioChanged()
        Try
            RaiseEvent ActiveRadioChanged(ActiveRadio)
            If IsSO2R Then
                If Not IsNotObject(ActiveRadio) Then
                    ActiveRadio.BroadcastInfoIfEnabled()
                End If
                ' The sleep blocks the calling thread for the SO2R lead time. It is skipped until
                ' all forms have loaded, so startup calls such as Initialize do not wait.
                If IsAllFormsFirstLoadCompleted Then
                    sSleep(SO2RMinimumRadioSwapTransmitLeadTime)
                End If
            End If

        Catch ex As Exception
            HandleError(ex)

        End Try
    End Sub
#End Region

#Region "AddPacketSpotEvent"
    Public Sub RaiseAddPacketSpot(ByVal spots As IEnumerable(Of PacketSpot))
        RaiseEvent AddPacketSpot(spots)
    End Sub
#End Region

#Region "PreContactSaveEvent"
    Public Sub RaisePreContactSaved(ByVal c As Contact)
        RaiseEvent PreContactSaved(c)
    End Sub
#End Region

#Region "StoreCallsignForSCP"
    Public Sub RaiseStoreCallsignForSCP(ByVal Callsign As String, ByVal Comment As String)
        RaiseEvent StoreCallsignForSCP(Callsign, Comment)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' On a real radio, the FT920 without OmniRig is handled by swapping the focus radio's VFO
    ''' frequencies and returning, so ActiveRadio and SecondRadio stay as they are. For the four
    ''' listed models without OmniRig, a VFO swap command is sent and the method then continues to
    ''' exchange the radio objects as well.
    ''' </summary>
    Public Sub SwapRadios()
        If Not ActiveRadio.IsNoRadio Then
            If (ActiveRadio.Port.RadioType = RadioCodes.kFT920) And Not ActiveRadio.RadioInterfaceType = InterfaceType.OmniRig Then
                SwapVFOFreqs()
                Return
            ElseIf ((ActiveRadio.Port.RadioType = RadioCodes.kFTDX10) OrElse
                    (ActiveRadio.Port.RadioType = RadioCodes.kFT710) OrElse
                    (ActiveRadio.Port.RadioType = RadioCodes.kFT857) OrElse
                    (ActiveRadio.Port.RadioType = RadioCodes.kFT897)) And Not ActiveRadio.RadioInterfaceType = InterfaceType.OmniRig Then   'these rigs swap VFOs rather than frequencies
                Station.ActiveRadio.Output(RadioCodes.sSwapVfos(Station.ActiveRadio.RadioNr))
            End If
        End If

        ' Both radios ignore swaps until 900 TimeGetTime units from now. For example, at 10000
        ' both limits become 10900.
        ActiveRadio.IgnoreSwapsUntil = TimeGetTime() + 900
        SecondRadio.IgnoreSwapsUntil = ActiveRadio.IgnoreSwapsUntil
        Dim TempActiveRadio As RadioInterface = ActiveRadio
        ActiveRadio = SecondRadio
        SecondRadio = TempActiveRadio
        ' Outside SO2R, the newly active radio has its own frequency set again. In SO2R each radio
        ' keeps its frequency.
        If Not IsSO2R Then
            ActiveRadio.SetFrequency(ActiveRadio.Frequency, True)
        End If
        ' Mic audio follows the new active radio before handlers are told of the change.
        SwitchMicAudio()
        RaiseRadioChanged()


    End Sub

    ''' <summary>
    ''' Make the active radio switch to the other radio. This will not move the SO2R radio toggle since it does not change the focused radio. Note that this commands the transceiver.
    ''' </summary>
    Public Sub SwapActiveRadio()
        ' The exchange happens under SwapLock, so two threads cannot interleave and leave both
        ' fields on the same radio. Unlike SwapRadios, it sets no IgnoreSwapsUntil, leaves mic
        ' audio alone and raises no event.
        SyncLock SwapLock
            Dim TempActiveRadio As RadioInterface = ActiveRadio
            ActiveRadio = SecondRadio
            SecondRadio = TempActiveRadio
            If Not IsSO2R Then
                ActiveRadio.SetFrequency(ActiveRadio.Frequency, True)
            End If

        End SyncLock
    End Sub

    ''' <summary>
    ''' Both frequencies are read before the radio is told to swap, then written back crossed, so
    ''' the cached values match without waiting for a report from the rig. For example A=14.025 and
    ''' B=14.030 become A=14.030 and B=14.025. Passing False suppresses VFOFreqsSwapped.
    ''' </summary>
    Public Sub SwapVFOFreqs(Optional ByVal VFOChange As Boolean = True)
        Dim TempAFreq As Double = FocusRadio.VFOAFrequency
        Dim TempBFreq As Double = FocusRadio.VFOBFrequency
        FocusRadio.SwapVFOFreqs()
        FocusRadio.VFOAFrequency = TempBFreq
        FocusRadio.VFOBFrequency = TempAFreq
        If VFOChange Then RaiseEventVFOsChanged()
    End Sub

    ''' <summary>
    ''' Lets callers announce a VFO swap made elsewhere. SwapVFOFreqs also uses it unless VFOChange
    ''' is False.
    ''' </summary>
    Public Sub RaiseEventVFOsChanged()
        RaiseEvent VFOFreqsSwapped()
    End Sub

End Class
End Namespace
