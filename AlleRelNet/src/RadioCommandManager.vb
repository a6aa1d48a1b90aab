Namespace AlleRel.Net
''' <summary>
''' A queue in a 1-based Collection, with the oldest command at index 1. Types below 32 are set
''' commands and types above 32 are get commands. Type 32 gets the get retry count, but the
''' get-removal routines skip it and IsIcomSetCmdOnStack does not count it.
''' </summary>
Friend Class RadioCommandManager
    Implements IEnumerable
    '-----------------------------------------------------------------
    '   Manages the command stack
    '-----------------------------------------------------------------
    Private mCol As Collection
    Private Const SetRetryCount As Byte = 3
    Private Const GetRetryCount As Byte = 1

    Private radiointf As RadioInterface

    '--------------------------------------------------------------------------------------------------
    '   Add a command object to the collection of commands
    '   takes the command type, the command, and a key (which is empty for now; in the future it may be
    '   necessary to uniquely identify commands of the same type)
    Public Function Add(ByRef CommandType As Int16, ByRef CommandString As Object, Optional ByRef sKey As String = "") As RadioCommand
        Dim objNewMember As New RadioCommand
        Try
            ' An empty string command returns a new object that is never queued. Other object
            ' types skip this check.
            If TypeName(CommandString) = "String" Then
                If Len(CommandString) = 0 Then
                    Add = objNewMember
                    Exit Function
                End If
            End If

            objNewMember.CommandType = CommandType
            objNewMember.CommandString = CommandString
            objNewMember.IsErrorOccurred = False
            objNewMember.IssueTime = TimeGetTime()
            ' Queuing a set command drops every pending get command.
            If CommandType < kSetGetCmdTypeBounds Then
                objNewMember.RetryCount = SetRetryCount
                'remove all previous get commands
                RemoveAllGetCmds()
            Else
                objNewMember.RetryCount = GetRetryCount
            End If

            If Len(sKey) = 0 Then
                mCol.Add(objNewMember)
            Else
                mCol.Add(objNewMember, sKey)
            End If

            Add = objNewMember

            objNewMember = Nothing
        Catch ex As Exception
            LogError("Icom CmdHandler Add: " & ex.ToString, "", False)
            ' A duplicate key or any other failure is logged, and the caller gets Nothing.
            Add = Nothing
        End Try

    End Function

    '--------------------------------------------------------------------------------------------------
    '   return the index'th item in the collection of Radio commantds
    Default Public ReadOnly Property item(ByVal vntIndexKey As Object) As RadioCommand
        Get
            item = CType(mCol.Item(vntIndexKey), RadioCommand)
        End Get
    End Property

    '--------------------------------------------------------------------------------------------------
    '   count returns the number of command objects in the collection
    Public ReadOnly Property count() As Integer
        Get
            count = mCol.Count()
        End Get
    End Property

    '--------------------------------------------------------------------------------------------------
    '   provides for enumerating the command collecitons, like for...each
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    Private Sub ClassInitialize()
        mCol = New Collection
    End Sub

    Public Sub New(ByVal myRadioInterface As RadioInterface)
        radiointf = myRadioInterface
        ClassInitialize()
    End Sub

    Private Sub ClassTerminate()
        mCol = Nothing
    End Sub

    ''' <summary>
    ''' Skips the add when any queued command has the same type, whatever its bytes.
    ''' </summary>
    Public Sub AddNoDupe(ByRef CommandType As Int16, ByRef CommandString As Object)

        For Each objRadioCommand As RadioCommand In mCol
            If objRadioCommand.CommandType = CommandType Then
                Exit Sub
            End If
        Next

        Add(CommandType, CommandString)
    End Sub

    '--------------------------------------------------------------------------------------------------
    '   removes the oldest command if it has been sent to the Radio
    Public Sub RemoveOldestCmdIfSent()

        ' A retry count still at its starting value means TimerPop has not sent the command yet,
        ' so it stays queued. TimerPop decrements before sending, so any lower value means it was
        ' sent at least once.
        If count = 0 Then
            Exit Sub
        End If

        With item(1)
            If .CommandType < kSetGetCmdTypeBounds Then
                If .RetryCount = SetRetryCount Then Exit Sub
            Else
                If .RetryCount = GetRetryCount Then Exit Sub
            End If

            mCol.Remove(1)
        End With

    End Sub

    '--------------------------------------------------------------------------------------------------
    '   removes the first command that is a "get" code
    Public Sub RemoveFirstGetCmd()
        Dim i As Int16

        If count = 0 Then
            Exit Sub
        End If

        For i = 1 To count
            ' The loop bound is fixed at entry, but the loop exits right after the first removal,
            ' so shifting indexes do no harm.
            If item(i).CommandType > kSetGetCmdTypeBounds Then
                mCol.Remove(i)
                Exit Sub
            End If
        Next
    End Sub

    '--------------------------------------------------------------------------------------------------
    '   Timer Popped - Get the oldest message and reload it
    Public Sub TimerPop(ByRef port As CYRETECComm)

        Dim myRadioCmd As RadioCommand
        Dim commandtosend(0) As Byte
        Try

            If count = 0 Then
                Exit Sub
            End If

            myRadioCmd = item(1)

            ' A flagged head is dropped only once its count is below zero. Otherwise it is sent
            ' again. A set command starts at 3 and is sent at 2, 1, 0 and -1, so up to 4 sends. A
            ' get command is sent at 0 and -1, so up to 2 sends.
            If myRadioCmd.IsErrorOccurred Then  'waiting for command issue confirmation or response
                If myRadioCmd.RetryCount < 0 Then
                    'Not working, remove command
                    mCol.Remove((1))
                End If

            Else    'not waiting for command issue confirmation or response
                'remove if within retry limits
                RemoveOldestCmdIfSent()
            End If

            If count = 0 Then
                Exit Sub
            End If
            myRadioCmd = item(1)
            ' The flag is cleared before each send, so only a new bad response keeps the command
            ' for another try.
            myRadioCmd.IsErrorOccurred = False
            '0=set, -1 means get once only
            myRadioCmd.RetryCount -= 1
            commandtosend = myRadioCmd.CommandString

            radiointf.SendOutput(commandtosend)
        Catch ex As Exception
            LogError("Icom CmdHandler TimerPop: " & ex.ToString, "", False)
        End Try
    End Sub

    '--------------------------------------------------------------------------------------------------
    '   Got a bad response, re-enable the get command if it exists
    Public Sub GotBadResponse()
        If count = 0 Then
            Exit Sub
        End If

        ' Only the head command is flagged, because it is the one last sent.
        item(1).IsErrorOccurred = True

    End Sub

    '--------------------------------------------------------------------------------------------------
    '    Remove any prior commands that are of the same type
    Public Sub RemoveAll(ByRef CommandType As Int16)

        Dim i As Int16

        Try

            If count = 0 Then
                Exit Sub
            End If

            ' Walking backwards keeps the remaining indexes valid after each removal.
            For i = count To 1 Step -1
                If CommandType = item(i).CommandType Then
                    mCol.Remove(i)
                End If
            Next
        Catch ex As Exception
            LogError("Icom CmdHandler RemoveAll: " & ex.ToString, "", False)
        End Try

    End Sub


    '    Remove any prior Get commands if this is a Get command
    Private Sub RemoveAllGetCmds()

        Dim i As Int16

        Try

            If count = 0 Then
                Exit Sub
            End If
            For i = count To 1 Step -1
                If item(i).CommandType > kSetGetCmdTypeBounds Then
                    mCol.Remove(i)
                End If
            Next
        Catch ex As Exception
            LogError("Icom CmdHandler RemoveAllGetCmds: " & ex.ToString, "", False)

        End Try
    End Sub

    ''' <summary>
    ''' True when any set command (type below 32) is queued.
    ''' </summary>
    Public Function IsIcomSetCmdOnStack() As Boolean
        Dim i As Int16
        IsIcomSetCmdOnStack = False

        If count = 0 Then
            Exit Function
        End If

        For i = count To 1 Step -1
            If item(i).CommandType < kSetGetCmdTypeBounds Then
                IsIcomSetCmdOnStack = True
                Exit For
            End If
        Next
    End Function

    '----------------
    Public Function Description() As String
        Dim objRadioCommand As RadioCommand
        Dim tmp As String = ""

        ' One line per command, in queue order.
        For Each objRadioCommand In Me
            tmp &= objRadioCommand.Description & vbCrLf
        Next

        Description = tmp

    End Function

End Class
End Namespace
