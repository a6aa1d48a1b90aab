' Holds one queued radio command: its type code, the bytes to send, a retry count, the time it was
' issued, and a flag marking an error or a pending reply. Description renders all of these as one
' line of text.
Namespace AlleRel.Net
Friend Class RadioCommand

    Private mvarIsErrorOccurred As Boolean
    Private mvarIssueTime As Integer, mvarRetryCount As Int16
    Private mvarCommandString() As Byte, mvarCommandType As Int16

    Public Property CommandType() As Int16
        Get
            CommandType = mvarCommandType
        End Get
        Set(ByVal Value As Int16)
            mvarCommandType = Value
        End Set
    End Property

    Public Property CommandString() As Byte()
        Get
            CommandString = mvarCommandString
        End Get
        Set(ByVal Value As Byte())
            mvarCommandString = Value
        End Set
    End Property

    Public Property RetryCount() As SByte
        Get
            RetryCount = mvarRetryCount
        End Get
        Set(ByVal Value As SByte)
            mvarRetryCount = Value
        End Set
    End Property

    Public Property IssueTime() As Long
        Get
            IssueTime = mvarIssueTime
        End Get
        Set(ByVal Value As Long)
            mvarIssueTime = Value
        End Set
    End Property

    Public Property IsErrorOccurred() As Boolean
        Get
            IsErrorOccurred = mvarIsErrorOccurred
        End Get
        Set(ByVal Value As Boolean)
            mvarIsErrorOccurred = Value
        End Set
    End Property

    Public Function Description() As String
        ' The current TimeGetTime reading and IssueTime are each divided by 1000 and shown to
        ' three decimals, so 12345 prints as 12.345; the Waiting field shows IsErrorOccurred.
        Description = Format(TimeGetTime / 1000, "0.000") & " - " & CommandType & " - , " & Format(IssueTime / 1000, "0.000") & ", Waiting=" & IsErrorOccurred & ", Retry Count= " & RetryCount
    End Function

    Public Sub New()
        ' A new command starts with no error pending, and the other fields keep their defaults
        ' until set.
        IsErrorOccurred = False
    End Sub

End Class
End Namespace
