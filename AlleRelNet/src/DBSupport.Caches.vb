' Reads single contacts from the DXLog table and keeps in-memory caches for multiplier, dupe and
' dupe-table lookups. PriorContact, NextContact and GetNextContact each run a one-row query
' ordered by timestamp and filtered by the current contest's where string, and each closes its
' reader in a Finally block. FixZeroGuid works inside a transaction: it commits when no matching
' row exists or after the row has been handled, and rolls back when an exception interrupts it.
' The five caches are lazily created singletons, and ClearAllMultiplierAndDupeCaches empties all
' of them together.
Option Strict On
Option Explicit On
Imports System.Data.SQLite
Imports System.Runtime.Caching


Namespace AlleRel.Net
Partial Module DBSupport


    ''' <summary>
    ''' Retrieves the preceding contact based on timestamp
    ''' </summary>
    Public Function PriorContact(ByVal aTs As DateTime) As Contact
        Dim cont As New Contact()
        Dim sqlr As SQLiteDataReader = Nothing
        ' result refers to the same object as cont, so when no row matches, an empty Contact is
        ' returned rather than Nothing.
        Dim result As Contact = cont
        Try 'to read a contact from the database table
            ' Strict less-than with descending order and limit 1 selects the newest row before
            ' aTs, so a row with exactly the same timestamp is skipped.
            sqlr = DXLogDb.ExecuteQuery("Select * from DXLog where TS < '" & uTS(aTs) & "' and" & Station.CurrentContest.SQLWhereString & " order by ts desc limit 1")
            If sqlr.HasRows Then
                sqlr.Read()
                cont.FromRow(sqlr, True)
            End If
        Finally
            ' Runs whether the query succeeded or threw, so the reader is always handed back for
            ' closing.
            CloseSQLiteDataReader(sqlr)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Retrieves the contact following the contact with the incoming timestamp
    ''' </summary>
    Public Function NextContact(ByVal aTs As DateTime) As Contact
        Dim cont As New Contact()
        Dim sqlr As SQLiteDataReader = Nothing
        Dim result As Contact = cont
        Try 'to read a contact from the database table
            ' This mirrors PriorContact: ascending order with a strict greater-than returns the
            ' earliest row after aTs.
            sqlr = DXLogDb.ExecuteQuery("Select * from DXLog where TS > '" & uTS(aTs) & "' and" & Station.CurrentContest.SQLWhereString & " order by ts limit 1")
            If sqlr.HasRows Then
                sqlr.Read()
                cont.FromRow(sqlr, True)
            End If
        Finally
            CloseSQLiteDataReader(sqlr)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Finds a QSO stored with an all-zero unique ID and writes it back with a valid one.
    ''' </summary>
    Public Sub FixZeroGuid()
        Dim DoCommit As Boolean = False
        Const IdEquals As String = "id = '"
        Dim result As String, where_clause As String
        Dim NilGuidNotation As Guid = Guid.Empty
        ' The "N" format writes the GUID as digits with no hyphens, so only IDs stored in that
        ' form will match.
        where_clause = IdEquals + NilGuidNotation.ToString("N") + "'"
        result = "Select * from DxLog where " + where_clause
        Try
            DXLogDb.BeginTransaction()
            ' If the reader has no rows, Exit Try disposes it and jumps to Finally with DoCommit
            ' set, so the empty transaction is committed.
            Using sqlr As SQLiteDataReader = DXLogDb.ExecuteQuery(result)
                If Not sqlr.HasRows Then
                    DoCommit = True
                    Exit Try
                End If
                Dim cont As New Contact()
                ' Only the first matching row is loaded, even if several share the same ID.
                sqlr.Read()
                cont.FromRow(sqlr, True)
                cont.ToRow(sqlr, False, True, False, Nothing, True, False)
                MsgBox("QSO found with an invalid unique ID. It was fixed." & vbCrLf & "Call=" & cont.CallSign & " @ " & cont.Timestamp)
                ' The flag is set only after every step has succeeded; an exception before this
                ' point leaves it False, so Finally rolls back.
                DoCommit = True
            End Using
        Catch ex As Exception
            ' The exception is handled here and not rethrown, so callers never see it.
            HandleError(ex, "", "", "")
        Finally
            If DoCommit = True Then
                DXLogDb.CommitTransaction()
            Else
                DXLogDb.RollbackTransaction()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Retrieves the next QSO on the same band and mode after the passed QSO.
    ''' </summary>
    Friend Function GetNextContact(ByVal ct As Contact) As Contact
        Dim sqlr As SQLiteDataReader = Nothing
        Dim contact As New Contact
        Try
            ' Unlike NextContact, this also requires the same netbiosname, and single quotes in
            ' that name are doubled so the SQL literal stays intact.
            sqlr = DXLogDb.ExecuteQuery(String.Format("Select * from DXLog where {0} and ts > '{1}' and netbiosname = '{2}' order by TS limit 1", Station.CurrentContest.SQLWhereString(), uTS(ct.Timestamp), Replace(ct.NetBiosName, "'", "''")))
            ' A missing row yields Nothing rather than an empty Contact; the Return still passes
            ' through Finally, so the reader is closed.
            If Not sqlr.Read Then Return Nothing
            contact.FromRow(sqlr, True)
        Finally
            CloseSQLiteDataReader(sqlr)
        End Try
        Return contact
    End Function

    ''' <summary>
    ''' When value is omitted, the parameter is added with a Nothing value.
    ''' </summary>
    Friend Sub AddSqlParam(ByVal list As List(Of SQLiteParameter), ByVal paramName As String, ByVal paramType As DbType, Optional ByVal value As Object = Nothing)
        Dim p As New SQLiteParameter(paramName, paramType)
        p.Value = value
        list.Add(p)
    End Sub

    ''' <summary>
    ''' Each GetInstance call creates its cache on first use, so calling this before any lookup just
    ''' builds empty caches.
    ''' </summary>
    Friend Sub ClearAllMultiplierAndDupeCaches()
        IsMultiplierCache.GetInstance().InvalidateAllCacheItems()
        IsMultiplier2Cache.GetInstance().InvalidateAllCacheItems()
        IsMultiplier3Cache.GetInstance().InvalidateAllCacheItems()
        IsDupeCache.GetInstance().InvalidateAllCacheItems()
        DupeTableCache.GetInstance().InvalidateAllCacheItems()
    End Sub

    ' Simple cache class for IsMultiplier()
    Friend MustInherit Class IsMultiplierCacheBase
        ''' <summary>
        ''' Each subclass supplies its own name, which gives it a separate MemoryCache.
        ''' </summary>
        Protected cache As MemoryCache = Nothing
        Private memoryCacheName As String = Nothing

        Public Function WasCachedBefore(ByVal value As String) As Boolean
            ' A key stored through AddToCache maps to True, so any non-Nothing result means the
            ' key was added and has not been removed since.
            Return cache.Get(value) IsNot Nothing
        End Function

        Public Sub AddToCache(ByVal key As String)
            ' A default CacheItemPolicy sets no expiration, so an entry stays until
            ' InvalidateAllCacheItems runs or the MemoryCache evicts it.
            cache.Set(New CacheItem(key, True), New CacheItemPolicy())
        End Sub

        Public Sub InvalidateAllCacheItems()
            ' ToList takes a snapshot first, so entries are removed from a copy of the list rather
            ' than from the collection being enumerated.
            cache.ToList().ForEach(Function(a) cache.Remove(a.Key))
        End Sub

        Protected Sub New(ByVal memoryCacheName As String)
            cache = New MemoryCache(memoryCacheName)
            Me.memoryCacheName = memoryCacheName
        End Sub
    End Class
    Friend Class IsMultiplierCache : Inherits IsMultiplierCacheBase
        ''' <summary>
        ''' The instance is created on the first GetInstance call and reused afterwards; the same
        ''' pattern repeats in each cache class below.
        ''' </summary>
        Private Shared _instance As IsMultiplierCache = Nothing

        Public Shared Function GetInstance() As IsMultiplierCache
            If _instance Is Nothing Then
                _instance = New IsMultiplierCache()
            End If
            Return _instance
        End Function

        Private Sub New()
            MyBase.New("IsMultiplierCache")
        End Sub
    End Class
    Friend Class IsMultiplier2Cache : Inherits IsMultiplierCacheBase
        Private Shared _instance As IsMultiplier2Cache = Nothing

        Public Shared Function GetInstance() As IsMultiplier2Cache
            If _instance Is Nothing Then
                _instance = New IsMultiplier2Cache()
            End If
            Return _instance
        End Function

        Private Sub New()
            MyBase.New("IsMultiplier2Cache")
        End Sub
    End Class
    Friend Class IsMultiplier3Cache : Inherits IsMultiplierCacheBase
        Private Shared _instance As IsMultiplier3Cache = Nothing

        Public Shared Function GetInstance() As IsMultiplier3Cache
            If _instance Is Nothing Then
                _instance = New IsMultiplier3Cache()
            End If
            Return _instance
        End Function

        Private Sub New()
            MyBase.New("IsMultiplier3Cache")
        End Sub
    End Class

    ' Simple cache class for IsDupe()
    Friend Class IsDupeCache : Inherits IsMultiplierCacheBase
        Private Shared _instance As IsDupeCache = Nothing

        Public Shared Function GetInstance() As IsDupeCache
            If _instance Is Nothing Then
                _instance = New IsDupeCache()
            End If
            Return _instance
        End Function

        Private Sub New()
            MyBase.New("IsDupeCache")
        End Sub
    End Class

    ' Simple cache class for DupeTable()
    Friend NotInheritable Class DupeTableCache
        ''' <summary>
        ''' This cache stands apart from the base class because it stores Contact arrays instead of
        ''' a True flag.
        ''' </summary>
        Protected cache As MemoryCache = Nothing

        Private Shared _instance As DupeTableCache = Nothing

        Public Shared Function GetInstance() As DupeTableCache
            If _instance Is Nothing Then
                _instance = New DupeTableCache()
            End If
            Return _instance
        End Function

        Private Sub New()
            cache = New MemoryCache("DupeTableCache")
        End Sub

        Public Function GetCachedValue(ByVal value As String) As Contact()
            ' A key that is not present makes cache.Get return Nothing, and CType passes that
            ' through, so callers receive Nothing on a miss.
            Return CType(cache.Get(value), Contact())
        End Function

        Public Sub AddToCache(ByVal key As String, ByVal contacts As Contact())
            cache.Set(New CacheItem(key, contacts), New CacheItemPolicy())
        End Sub

        Public Sub InvalidateAllCacheItems()
            cache.ToList().ForEach(Function(a) cache.Remove(a.Key))
        End Sub
    End Class

    Private Structure indx
        Public start As Long
    End Structure

    Private Structure timeOnOff
        Public report As String
        Public totalOn As String
        Public totalOff As String
    End Structure

End Module
End Namespace
