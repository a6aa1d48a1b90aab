Imports System.Data.SQLite

Namespace AlleRel.Net
Public Class CallHistory

    Private mvarCallSign As String
    Private mvarLocator1 As String
    Private mvarLocator2 As String
    Private mvarName As String
    Private mvarSect As String
    Private mvarCK As Short
    Private mvarState As String
    Private mvarExchange1 As String
    Private mvarMiscText As String
    Private mvarUserText As String
    Private mvarLastUpdateNote As String
    Private mvarBirthDate As DateTime
    Private mvarCallHistoryValid As Boolean
    Private mvarPower As String
    Private mvarCqZone As Short
    Private mvarITUZone As Short

    Public Property CallSign() As String
        Get
            CallSign = mvarCallSign
        End Get
        Set(ByVal value As String)
            mvarCallSign = value
        End Set
    End Property


    Public Property Locator1() As String
        Get
            Locator1 = mvarLocator1
        End Get
        Set(ByVal value As String)
            mvarLocator1 = value
        End Set
    End Property

    Public Property Locator2() As String
        Get
            Locator2 = mvarLocator2
        End Get
        Set(ByVal value As String)
            mvarLocator2 = value
        End Set
    End Property

    Public Property name() As String
        Get
            name = mvarName
        End Get
        Set(ByVal value As String)
            mvarName = value
        End Set
    End Property

    Public Property CK() As Short
        Get
            CK = mvarCK
        End Get
        Set(ByVal value As Short)
            mvarCK = value
        End Set
    End Property

    Public Property Sect() As String
        Get
            Sect = mvarSect
        End Get
        Set(ByVal value As String)
            mvarSect = value
        End Set
    End Property

    Public Property State() As String
        Get
            State = mvarState
        End Get
        Set(ByVal value As String)
            mvarState = value
        End Set
    End Property

    Public Property Exchange1() As String
        Get
            Exchange1 = mvarExchange1
        End Get
        Set(ByVal value As String)
            mvarExchange1 = value
        End Set
    End Property

    Public Property MiscText() As String
        Get
            MiscText = mvarMiscText
        End Get
        Set(ByVal value As String)
            mvarMiscText = value
        End Set
    End Property

    Public Property Power() As String
        Get
            Power = mvarPower
        End Get
        Set(ByVal value As String)
            mvarPower = value
        End Set
    End Property

    Public Property CqZone() As Short
        Get
            CqZone = mvarCqZone
        End Get
        Set(ByVal value As Short)
            mvarCqZone = value
        End Set
    End Property

    Public Property ITUZone() As Short
        Get
            ITUZone = mvarITUZone
        End Get
        Set(ByVal value As Short)
            mvarITUZone = value
        End Set
    End Property

    Public Property LastUpdateNote() As String
        Get
            LastUpdateNote = mvarLastUpdateNote
        End Get
        Set(ByVal value As String)
            mvarLastUpdateNote = value
        End Set
    End Property

    Public Property UserText() As String
        Get
            UserText = mvarUserText
        End Get
        Set(ByVal value As String)
            mvarUserText = value
        End Set
    End Property


    Public Property BirthDate() As DateTime
        Get
            BirthDate = mvarBirthDate
        End Get
        Set(ByVal value As DateTime)
            mvarBirthDate = value
        End Set
    End Property


    Public Property CallHistoryValid() As Boolean
        Get
            CallHistoryValid = mvarCallHistoryValid
        End Get
        Set(ByVal value As Boolean)
            mvarCallHistoryValid = value
        End Set
    End Property

    Public Sub FromRow(ByRef rdr As SQLiteDataReader)

        ClearCallHistory()

        CallSign = AlleRelCommon.TrimNullsOk(rdr("Call"))
        Locator1 = AlleRelCommon.TrimNullsOk(rdr("Locator1"))
        Locator2 = AlleRelCommon.TrimNullsOk(rdr("Locator2"))
        name = AlleRelCommon.TrimNullsOk(rdr("name"))
        CK = AlleRelCommon.NullsOkInt(rdr("CK"))
        Sect = AlleRelCommon.TrimNullsOk(rdr("Sect"))
        State = AlleRelCommon.TrimNullsOk(rdr("State"))
        BirthDate = AlleRelCommon.NullsOkDate(rdr("BirthDate"))
        Exchange1 = AlleRelCommon.TrimNullsOk(rdr("Exchange1"))
        MiscText = AlleRelCommon.TrimNullsOk(rdr("MiscText"))
        Power = AlleRelCommon.TrimNullsOk(rdr("Power"))
        CqZone = AlleRelCommon.NullsOkInt(rdr("CqZone"))
        ITUZone = AlleRelCommon.NullsOkInt(rdr("ITUZone"))
        UserText = AlleRelCommon.TrimNullsOk(rdr("UserText"))

    End Sub

    Public Sub ClearCallHistory()

        mvarCallSign = ""
        mvarLocator1 = ""
        mvarLocator2 = ""
        mvarName = ""
        mvarCK = -1
        mvarSect = ""
        mvarState = ""
        mvarBirthDate = New DateTime(599266080000000000L)
        mvarExchange1 = ""
        mvarMiscText = ""
        mvarPower = ""
        mvarCqZone = -1
        mvarITUZone = -1
        mvarUserText = ""
        mvarLastUpdateNote = ""

    End Sub

    Public Function Lookup(ByRef CallSignStr As String) As Boolean

        Dim rdr As SQLiteDataReader = Nothing
        Lookup = False

        Try

            If CallSignStr = CallSign Then
                Return CallHistoryValid
            End If

            rdr = DBSupport.CallHistRecordset(CallSignStr)
            If rdr.HasRows = False Then
                CallHistoryValid = False
                ClearCallHistory()
                CallSign = CallSignStr

            Else
                CallHistoryValid = True
                rdr.Read()
                FromRow(rdr)

            End If
            Return CallHistoryValid

        Catch ex As Exception
            HandleError(ex, "", "", "")

        Finally
            DBSupport.CloseSQLiteDataReader(rdr)

        End Try

    End Function

    Public Function Description() As String

        Description = ""

        If Len(name) > 0 Then
            Description = Description & name & " "
        End If

        If Len(Locator1) > 0 Then
            Description = Description & Locator1 & " "
        End If

        If Len(Locator2) > 0 Then
            Description = Description & Locator2 & " "
        End If

        If CK >= 0 Then
            Description = Description & "CK " & CK & " "
        End If

        If Len(State) > 0 Then
            Description = Description & State & " "
        End If

        If Len(Sect) > 0 Then
            Description = Description & Sect & " "
        End If

        If Len(Exchange1) > 0 Then
            Description = Description & Exchange1 & " "
        End If

        If Len(MiscText) > 0 Then
            Description = Description & MiscText & " "
        End If

        If Age() < 100 Then
            Description = Description & "Age " & Age() & " "
        End If

        Return Description

    End Function


    Public Function DescriptionNoGridSq() As String

        DescriptionNoGridSq = ""

        If Len(name) > 0 Then
            DescriptionNoGridSq = DescriptionNoGridSq & name & " "
        End If

        If CK >= 0 Then
            DescriptionNoGridSq = DescriptionNoGridSq & "CK " & CK & " "
        End If

        If Len(State) > 0 Then
            DescriptionNoGridSq = DescriptionNoGridSq & State & " "
        End If

        If Len(Sect) > 0 And State <> Sect Then
            DescriptionNoGridSq = DescriptionNoGridSq & Sect & " "
        End If



        If Len(Exchange1) > 0 And
            Exchange1 <> State And Exchange1 <> Sect Then
            DescriptionNoGridSq = DescriptionNoGridSq & Exchange1 & " "
        End If

        If Len(MiscText) > 0 Then
            DescriptionNoGridSq = DescriptionNoGridSq & MiscText & " "
        End If

        If Age() < 100 Then
            DescriptionNoGridSq = DescriptionNoGridSq & "Age " & Age() & " "
        End If

        Return DescriptionNoGridSq

    End Function

    Public Function Age() As Short

        Dim myAge As Short

        myAge = DateDiff(DateInterval.Year, BirthDate, GMTNow())
        Age = myAge
        If Month(GMTNow()) <= Month(BirthDate) Then
            If Month(GMTNow()) < Month(BirthDate) Then
                Age = myAge - 1
            Else
                If GMTNow().DayOfYear < BirthDate.DayOfYear Then
                    Age = myAge - 1
                End If
            End If
        End If

    End Function

    Private Sub Class_Initialize_Renamed()
        CK = -1
    End Sub


    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Public Sub ToRow()

        Dim pListSQL As New List(Of SQLiteParameter)
        Dim sqlQuery As String = "REPLACE INTO [CallHist] (Call, Locator1, Locator2, Name, Ck, Sect, State, BirthDate, Exchange1, MiscText, LastUpdateNote, UserText, Power, CqZone, ITUZone) " & _
         "VALUES (@Call, @Locator1, @Locator2, @Name, @Ck, @Sect, @State, @BirthDate, @Exchange1, @MiscText, @LastUpdateNote, @UserText,@Power,@CqZone,@ITUZone)"


        DBSupport.AddSqlParam(pListSQL, "@Call", DbType.String, CallSign)
        DBSupport.AddSqlParam(pListSQL, "@Locator1", DbType.String, Locator1)
        DBSupport.AddSqlParam(pListSQL, "@Locator2", DbType.String, Locator2)
        DBSupport.AddSqlParam(pListSQL, "@Name", DbType.String, name)
        DBSupport.AddSqlParam(pListSQL, "@Ck", DbType.Int32, CK)
        DBSupport.AddSqlParam(pListSQL, "@Sect", DbType.String, Sect)
        DBSupport.AddSqlParam(pListSQL, "@State", DbType.String, State)
        DBSupport.AddSqlParam(pListSQL, "@BirthDate", DbType.DateTime, BirthDate)
        DBSupport.AddSqlParam(pListSQL, "@Exchange1", DbType.String, Exchange1)
        DBSupport.AddSqlParam(pListSQL, "@MiscText", DbType.String, MiscText)
        DBSupport.AddSqlParam(pListSQL, "@LastUpdateNote", DbType.String, LastUpdateNote)
        DBSupport.AddSqlParam(pListSQL, "@UserText", DbType.String, UserText)
        DBSupport.AddSqlParam(pListSQL, "@Power", DbType.String, Power)
        DBSupport.AddSqlParam(pListSQL, "@CqZone", DbType.Int32, CqZone)
        DBSupport.AddSqlParam(pListSQL, "@ITUZone", DbType.Int32, ITUZone)
        AlleRelCommon.AdminDb.ExecuteNonQuery(sqlQuery, pListSQL)

    End Sub


End Class
End Namespace
