' Holds contacts read from the SQLite log table in a dictionary keyed by position, and turns add,
' change and delete notices into events through the two subclasses at the end. Contacts are loaded
' in bulk by ReplaceContactsFromCacheOrDatabase (through the shared query cache), page by page by
' AddToContactList, or one at a time by AddAContact. InvalidateQSOKeys drops every contact at or
' after a timestamp. mvarContactCount is shared state: -1 means unknown and makes ContactCount ask
' the database, and AddAContact uses its current value as the next key. The Raise methods are
' empty hooks that the subclasses override.
Namespace AlleRel.Net
Public Class ContactManager

    ''' <summary>
    ''' Keys are positions: 0..n-1 after a bulk load, or offset plus row index for paged loads.
    ''' </summary>
    Private mCol As New Dictionary(Of Integer, Contact)

    Public Property SortColumn As String = "TS"
    Public Property Order As String = ""
    ''' <summary>
    ''' -1 stands for "not yet counted". Clear resets it to -1, and the adding and deleting methods
    ''' move it up or down by one.
    ''' </summary>
    Public mvarContactCount As Integer = -1
    Public Property IsChanged As Boolean = False

    Public ReadOnly Property ContactCount() As Integer
        Get
            ' The database is counted only the first time, or after Clear, and the result is kept
            ' until then.
            If mvarContactCount = -1 Then
                mvarContactCount = DBSupport.NumberOfContacts(Station.CurrentContestInstance.ContestNR)
            End If
            ContactCount = mvarContactCount
        End Get
    End Property

    Public Property Col() As Dictionary(Of Integer, Contact)
        Get
            Col = mCol
        End Get
        Set(value As Dictionary(Of Integer, Contact))
            mCol = value
        End Set
    End Property

    Public ReadOnly Property count() As Long
        Get
            count = mCol.Count
        End Get
    End Property

    ''' <summary>
    ''' A missing key gives Nothing instead of the dictionary's KeyNotFoundException.
    ''' </summary>
    Default Public ReadOnly Property item(vntIndexKey As Integer) As Contact
        Get
            item = Nothing
            If mCol.ContainsKey(vntIndexKey) Then item = mCol(vntIndexKey)
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds N1MMIF.QSOData from every contact of the current contest. If the query returns no
    ''' rows, the data is left cleared and empty.
    ''' </summary>
    Public Sub ResubmitLog()
        Using Tracer = PerformanceTraceHelper.LogStart("ReplaceContactsFromCacheOrDatabase")
            Dim ct As Contact = Nothing
            Dim rs As SQLite.SQLiteDataReader = Nothing
            Dim nr As Integer = 0

            N1MMIF.QSOData.Clear()
            Try
                rs = DXLogDB.ExecuteQuery("Select * from dxlog where " & Station.CurrentContest.SQLWhereString)
                If rs.HasRows Then
                    Do While rs.Read
                        ct = New Contact()
                        ct.FromRow(rs, False)

                        ' The first row's delete-log record goes in before any contact record, so
                        ' a consumer drops the old log before the contacts are sent again.
                        If nr = 0 Then
                            Score.AddQSOData(ct.BuildDeleteLog)
                        End If

                        Score.AddQSOData(ct.BuildContactXml("contactinfo", ct.CallSign, ct.Timestamp))
                        nr = nr + 1
                    Loop
                End If
            Finally
                DBSupport.CloseSQLiteDataReader(rs)
            End Try
        End Using
    End Sub

    Public Sub ReplaceContactsFromCacheOrDatabase(SQLString As String)
        Using Tracer = PerformanceTraceHelper.LogStart("ReplaceContactsFromCacheOrDatabase")
            Dim cacheResultsFrom As String
            Dim contactArray As Contact() = Nothing

            ' Clearing first means the keys below restart at 0 and no rows from an earlier query
            ' are kept.
            Col.Clear()

            ' try to fetch data from cache
            Dim cachedContacts As Contact() = DBSupport.DupeTableCache.GetInstance().GetCachedValue(SQLString)

            ' A cache hit skips the costly FromRow step. A query with no rows is never cached, so
            ' it goes to the database each time.
            If Not cachedContacts Is Nothing Then
                contactArray = cachedContacts
                cacheResultsFrom = $"fetched {contactArray.Length} records from cache"
            Else
                ' fetch data from database
                Dim rs As SQLite.SQLiteDataReader = Nothing
                Dim ct As Contact
                Dim nr As Integer = 0

                Try
                    rs = DXLogDB.ExecuteQuery(SQLString)
                    If rs.HasRows = True Then
                        Dim contactList As New List(Of Contact)
                        Do While rs.Read
                            ct = New Contact()
                            ct.FromRow(rs, False) ' this call is really expensive
                            contactList.Add(ct)
                            nr = nr + 1
                        Loop
                        contactArray = contactList.ToArray
                        DBSupport.DupeTableCache.GetInstance.AddToCache(SQLString, contactArray)
                    End If
                    cacheResultsFrom = $"fetched {nr} records from db incl. Contact.FromRow"
                Finally
                    DBSupport.CloseSQLiteDataReader(rs)
                End Try
            End If

            Dim ix As Integer

            ' contactArray stays Nothing when no rows came back, which leaves Col empty and raises
            ' no events.
            If Not contactArray Is Nothing Then
                For ix = 0 To contactArray.Length - 1
                    Dim nextContact As Contact = contactArray(ix)
                    Col.Add(ix, nextContact)
                    ' Every contact from a bulk load is announced with IsRefresh True.
                    RaiseContactAdded(nextContact, True)
                Next
            End If

            Tracer.LogEnd(cacheResultsFrom)
        End Using
    End Sub

    ''' <summary>
    ''' Returns True only when the aspect may vary for this prefix, all contacts share one callsign,
    ''' and at least two contacts hold different values of the aspect. An empty Col gives False.
    ''' </summary>
    Friend Function IsVarying(aspect As String, prefix As String) As Boolean
        Dim Val As String
        Dim retval As Boolean = True
        Dim aval As String = "***"
        Dim ContactOpString As String = ""

        If Not IsVaryingAspect(aspect, prefix) Then
            retval = False
            Return retval
        End If

        ' Check if opString is the same for all contacts in logsession

        For Each q As Contact In (ColAsList)
            ' As soon as any contact's callsign differs from the one before it, the function ends
            ' with False.
            If (ContactOpString.Length > 0 And ContactOpString <> q.CallSign) Then retval = False : Exit Function

            ContactOpString = q.CallSign

        Next q

        For Each q As Contact In (ColAsList)

            ' aspect must be the name of a readable Contact property, because it is read by late
            ' binding.
            Val = CallByName(q, aspect, CallType.Get).ToString

            Select Case aspect

                Case "Power"
                    ' Different spellings of a kilowatt are treated as equal. For example, "KW"
                    ' and "1000" both become "K" and count as the same value, while "100" against
                    ' "K" counts as varying.
                    If (Val = "K" OrElse Val = "KW" OrElse Val = "1000") Then
                        Val = "K"
                    End If

                Case "Exchange1"
                    Select Case Station.CurrentContest.Name
                        Case "RAC"
                            ' Always varying
                            If IsNumeric(Val) Then retval = False : Exit Function
                    End Select

            End Select

            If (aval = "***") Then
                aval = Val
            ElseIf aval <> Val Then
                ' The jump skips the reset to False, so retval stays True.
                GoTo VARYING
            End If
        Next q

        retval = False

VARYING:
        Return retval

    End Function

    ''' <summary>
    ''' Only Exchange1 is restricted: for HADX it needs prefix "HA", and for XERTTY it needs "XE".
    ''' Every other aspect or contest gives True, as a Boolean boxed in Object.
    ''' </summary>
    Public Function IsVaryingAspect(aspect As String, prefix As String) As Object
        Dim ContestFamily As String
        ContestFamily = Station.CurrentContest.Name.ToUpper

        Select Case aspect

            Case "Exchange1"
                Select Case ContestFamily

                    Case "HADX"

                        If prefix <> "HA" Then
                            Return False
                        End If

                    Case "XERTTY"
                        If prefix <> "XE" Then
                            Return False
                        End If

                End Select

        End Select

        Return True

    End Function

    Public Sub Clear()
        mvarContactCount = -1

        ' Any contact dated on or after 1900-01-01 is dropped, which also sets IsChanged. The
        ' Clear below then empties the dictionary in any case.
        InvalidateQSOKeys(#1900-01-01#)

        mCol.Clear()
    End Sub

    Friend Function Contains(n As Integer) As Boolean
        Return Col.ContainsKey(n)
    End Function

    ''' <summary>
    ''' Loads one page sorted by SortColumn and Order. For example, Start=100 and num=50 ask for 50
    ''' rows from offset 100 and store them under keys 100..149. Keys already present are kept, not
    ''' overwritten.
    ''' </summary>
    Friend Sub AddToContactList(Start As Integer, num As Integer)
        Dim rs As SQLite.SQLiteDataReader = Nothing
        Dim contactList As New List(Of Contact)
        Dim ct As Contact
        Dim LoopCount As Integer = 0
        Static housekeepingTime As Date = #1900-01-01#
        Static UINumber As Integer = -1
        Dim sSQLString As String

        ' SortColumn and Order are placed straight into the SQL text, so they must hold a valid
        ' column name and sort keyword.
        sSQLString = String.Format("Select * from Dxlog  where {0} order by contestnr, {1} {2}  limit {3} offset {4}", Station.CurrentContest.SQLWhereString, SortColumn, Order, num, Start)

        UINumber = Start

        Try
            rs = DXLogDB.ExecuteQuery(sSQLString)

            Using Tracer = PerformanceTraceHelper.LogStart("AddToContactList")
                If rs.HasRows = True Then
                    Do While rs.Read
                        ct = New Contact()
                        ct.FromRow(rs, False)
                        housekeepingTime = ct.Timestamp
                        If Col.ContainsKey(Start + LoopCount) = False Then
                            Col.Add(Start + LoopCount, ct)
                        End If
                        LoopCount = LoopCount + 1
                    Loop
                End If
                Tracer.LogEnd("fetched {0} records incl. Contact.FromRow", LoopCount)
            End Using
        Finally
            DBSupport.CloseSQLiteDataReader(rs)
        End Try

    End Sub

    ''' <summary>
    ''' The log has changed, so every cached query result is thrown away first. Then all contacts at
    ''' or after the new contact's time are removed, so later rows can be reloaded in order.
    ''' </summary>
    Friend Sub AddAContact(ByVal ct As Contact, IsRefresh As Boolean)
        Using Tracer As PerformanceTraceHelper = PerformanceTraceHelper.LogStart("ContactManager_AddAContact: {0}", ct.CallSign)
            ' IsChanged is reset here so that it afterwards shows whether InvalidateQSOKeys
            ' actually removed anything. Only then is ContactChanged raised.
            IsChanged = False

            DBSupport.DupeTableCache.GetInstance().InvalidateAllCacheItems()

            InvalidateQSOKeys(ct.Timestamp)

            ' The key is the count before the increment. For example, with a count of 120 the
            ' contact is stored under 120 and the count becomes 121.
            Col.Add(mvarContactCount, ct)
            mvarContactCount += 1

            If IsChanged Then
                RaiseContactChanged(ct)
            End If
            IsChanged = True

            CYRETECTracer.Information("ContactManager_AddAContact Before RaiseContactAdded")

            RaiseContactAdded(ct, IsRefresh)
        End Using

    End Sub
    Public Overridable Sub RaiseContactAdded(ByRef ct As Contact, IsRefresh As Boolean)

    End Sub
    Public Overridable Sub RaiseContactChanged(ByRef ct As Contact)

    End Sub
    Public Overridable Sub RaiseContactDeleted(ByRef ct As Contact)

    End Sub

    ''' <summary>
    ''' Drops the contact and every later one from memory and lowers the count by one. It then
    ''' notifies both the subclass hook and Station.
    ''' </summary>
    Public Sub DeleteContact(c As Contact)

        InvalidateQSOKeys(c.Timestamp)

        mvarContactCount -= 1

        RaiseContactDeleted(c)

        Station.RaiseContactDeleted(c.CallSign, c.Freq, c.Mode)

    End Sub
    ''' <summary>
    ''' This overload takes Object. DeleteContact passes a Contact, so it binds to the ByRef Contact
    ''' overload, which is the one the subclasses override.
    ''' </summary>
    Public Overridable Sub RaiseContactDeleted(ct As Object)

    End Sub

    Public Sub DecrementContactCount()
        mvarContactCount -= 1
    End Sub

    Public Sub InvalidateQSOKeys(ts As Date)

        ' Enumerable.Reverse buffers a copy of the entries, so removing keys from Col inside this
        ' loop does not break the enumeration.
        For Each kvp As KeyValuePair(Of Integer, Contact) In Col.Reverse

            If kvp.Value.Timestamp >= ts Then
                Col.Remove(kvp.Key)
                IsChanged = True
            End If

        Next

    End Sub
    ''' <summary>
    ''' Returns a snapshot, so callers can loop over it while Col is changed.
    ''' </summary>
    Public Function ColAsList() As List(Of Contact)
        Dim l As New List(Of Contact)
        For Each de As KeyValuePair(Of Integer, Contact) In Col
            l.Add(de.Value)
        Next
        Return l
    End Function

    ''' <summary>
    ''' Looks for an earlier contact with the same callsign that the contest's first multiplier rule
    ''' counts as the same slot. Modes are compared by their last two characters, so "USB" and "LSB"
    ''' both give "SB" and match.
    ''' </summary>
    Friend Function IsDuplicate(ct As Contact, band As Single, mode As String) As Boolean
        Dim retval As Boolean = False

        For Each ctx As Contact In ColAsList()

            With ct
                If .CallSign = ctx.CallSign Then

                    '  _currentlog cannot handle alternate contest mult rules. Only check for rule on this.
                    Select Case Station.CurrentContest.IsMultPer(1)
                        Case IContest.MultPer.Onceperband
                            If (ctx.Band <> band) Then
                                Continue For
                            End If

                        Case IContest.MultPer.OncePerBandAndMode
                            If (ctx.Band <> band) Then Continue For
                            If (Right(ctx.Mode, 2) <> Right(mode, 2)) Then Continue For

                        Case IContest.MultPer.Oncepermode
                            If (Right(ctx.Mode, 2) <> Right(mode, 2)) Then Continue For

                        Case IContest.MultPer.OncePerContest
                    End Select

                    ' This compares the candidate's own Band with the band argument. When they are
                    ' equal, the result depends only on whether the candidate is marked "D".
                    If (.Band = band) Then
                        Return (ct.ContactType = "D")
                    Else
                        ' On a different band, a match on all four exchange fields counts as a
                        ' duplicate.
                        If (.Exchange1 = ctx.Exchange1 AndAlso .MiscText = ctx.MiscText AndAlso
                            .Sect = ctx.Sect AndAlso .GridSquare = ctx.GridSquare) Then Return True
                    End If
                End If
            End With

        Next ctx

        Return retval

    End Function

End Class

''' <summary>
''' Passes added, changed and deleted notices on as events for the main log view.
''' </summary>
Public Class LogContactManager
    Inherits ContactManager


    Public Event LogContactAdded(ByRef c As Contact, ByVal IsSilent As Boolean)       ' Trigger Main UI to add a row for new contact

    Public Event LogContactDeleted(ByRef c As Contact)   ' Trigger Main UI to remove a row when a contact is deleted

    Public Event LogContactChanged(ByRef c As Contact)     ' Trigger Main UI to update row in the UI

    ''' <summary>
    ''' IsRefresh is passed on as the event's IsSilent flag.
    ''' </summary>
    Public Overrides Sub RaiseContactAdded(ByRef ct As Contact, IsRefresh As Boolean)
        RaiseEvent LogContactAdded(ct, IsRefresh)
    End Sub
    Public Overrides Sub RaiseContactChanged(ByRef ct As Contact)
        RaiseEvent LogContactChanged(ct)
    End Sub
    Public Overrides Sub RaiseContactDeleted(ByRef ct As Contact)
        RaiseEvent LogContactDeleted(ct)
    End Sub

End Class

''' <summary>
''' Passes on only added and deleted notices. Changes still go to the base class's empty hook.
''' </summary>
Public Class DupeContactManager
    Inherits ContactManager

    Public Event DupeContactAdded(ByRef c As Contact)

    Public Event DupeContactDeleted(ByRef c As Contact)
    Public Overrides Sub RaiseContactAdded(ByRef ct As Contact, IsRefresh As Boolean)
        RaiseEvent DupeContactAdded(ct)
    End Sub
    Public Overrides Sub RaiseContactDeleted(ByRef ct As Contact)
        RaiseEvent DupeContactDeleted(ct)
    End Sub

End Class

End Namespace
