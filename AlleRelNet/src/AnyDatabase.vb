' Two DBInterface subclasses each wrap one SQLite file. CYRONEXDatabase opens a fixed file under
' AppPath as soon as it is constructed. AnyDatabase only stores the path it is given and opens it
' when OpenConnection is called. Both pass any exception from opening to HandleError instead of
' letting it escape.
Imports NorveNix

Namespace AlleRel.Net

    Public Class CYRONEXDatabase
        Inherits DBInterface

        Public Sub New()
            MyBase.New()
            Try
                ' The file name is fixed and resolved against AppPath. Any exception thrown while
                ' opening is caught here and handed to HandleError, so it does not leave the
                ' constructor.
                OpenSQLConnection(AppPath & "\CYRONEX_Calls.s3db")
            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub

        Public Overrides ReadOnly Property LogicalDbName As String
            Get
                Return "CYRONEX Db"
            End Get
        End Property

        Public Overrides ReadOnly Property FolderPathUserDatabaseDDL As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overrides ReadOnly Property DBFileDetails As FilePathManagerBase.FileDetails
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overrides Sub Close()

            MyBase.Close()

        End Sub

    End Class

    Public Class AnyDatabase
        Inherits DBInterface

        ''' <summary>
        ''' Stored exactly as passed to the constructor and read only by OpenConnection.
        ''' </summary>
        Private _dbFilePath As String

        ''' <summary>
        ''' No connection is opened here; OpenConnection does that later, using the stored path.
        ''' </summary>
        Public Sub New(dbFilePath As String)

            MyBase.New()

            _dbFilePath = dbFilePath

        End Sub

        Public Overrides ReadOnly Property LogicalDbName As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overrides ReadOnly Property FolderPathUserDatabaseDDL As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overrides ReadOnly Property DBFileDetails As FilePathManagerBase.FileDetails
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Sub OpenConnection()

            Try
                ' A False result only shows a message box. Execution continues, and OnEndNew still
                ' runs whether or not the open succeeded.
                If OpenSQLConnection(_dbFilePath) = False Then
                    MsgBox("Could not open " & _dbFilePath, MsgBoxStyle.Critical, "Can't Open Database")
                End If
                OnEndNew()
            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub

    End Class

End Namespace
