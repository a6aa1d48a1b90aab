Imports System.Data.SQLite
Imports System.Net

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' The earlier of two times (contest end against now).
    ''' </summary>
    Public Function Min(ByVal a As Date, ByVal b As Date) As Date
        Return If(a < b, a, b)
    End Function

    ''' <summary>
    ''' The program plays and records through its own audio engine (NAudioPlayer, "Logger+ Audio
    ''' Setup"), so the wave control of SoundModule is never used.
    ''' </summary>
    Public ReadOnly Property UseLoggerPlusAudio As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Tells the web site that the file of this post was downloaded, as the program update does.
    ''' </summary>
    Public Sub Increment_DownloadCount(ByVal postID As String)
        Try
            Using ws As New WebClient
                ws.DownloadString(CYRETECLibPrefix & "_incrementcount.php/?postid=" & postID)
            End Using
        Catch ex As Exception
            ' The count is only statistics; the download goes on without it.
            LogError("Increment_DownloadCount: " & ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The targets of the key map entry for keycode with the modifiers of e, each target as its
    ''' parts ("Ctl+Shift+F1" gives Ctl, Shift, F1). A target that is one plain character gives that
    ''' character alone. An unmapped key gives an empty array.
    ''' </summary>
    Friend Function KeymapFor(ByVal keycode As Short, ByVal e As KeyEventArgs) As String()
        If KeyMaps Is Nothing Then Return New String() {}
        Dim keyName As String = NameForKey(keycode).ToUpper
        For Each pair As String() In KeyMaps
            Dim FromArray() As String = pair(0).Split("+"c)
            If FromArray(FromArray.Length - 1).ToUpper = keyName AndAlso e.Shift = FromArray.Contains("Shift") AndAlso
               e.Alt = FromArray.Contains("Alt") AndAlso e.Control = FromArray.Contains("Ctl") Then
                Dim ToArray() As String = pair(1).Split("|"c)(0).Split("+"c)
                If ToArray.Length = 1 AndAlso ToArray(0).Length <> 1 Then
                    ' A named key ("F1", "Enter") comes back with an empty modifier part, so the
                    ' caller has the entry window press it rather than typing it.
                    Return New String() {"", ToArray(0)}
                End If
                Return ToArray
            End If
        Next
        Return New String() {}
    End Function

    ''' <summary>
    ''' The {SwapContests id id ...} macro: of the contests of the open database named by their
    ''' numbers, the one after the current contest is loaded (after the last, the first).
    ''' </summary>
    Public Sub LoadSwappedContest(ByVal contestIds() As String)
        Try
            Dim ids As New List(Of Integer)
            For Each s As String In contestIds
                If IsNumeric(Trim(s)) Then ids.Add(CInt(Trim(s)))
            Next
            If ids.Count = 0 Then Exit Sub
            Dim nextNr As Integer = ids((ids.IndexOf(Station.CurrentContestInstance.ContestNR) + 1) Mod ids.Count)
            If nextNr = Station.CurrentContestInstance.ContestNR Then Exit Sub

            Dim instance As ContestInstance = Nothing
            Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@nr", nextNr)}
            Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery("Select * from ContestInstance where ContestNR = @nr", p)
                If Not reader.HasRows Then
                    ShowStatus("{SwapContests}: no contest number " & nextNr & " in this database", True)
                    Exit Sub
                End If
                ClearUDCvariables()
                instance = New ContestInstance
                instance.FromRow(reader)
            End Using
            Station.CurrentContestInstance = instance
            SaveCYRETECSetting("Contest Type", instance.ContestName)
            SaveCYRETECSetting("Contest NR", instance.ContestNR)
            SaveContestList(instance.ContestName, instance.StartDate, FilePathMgr.DxLogDb.FilePath, CStr(instance.ContestNR), Trim(instance.SubType))
            Station.RaiseContestChanged(instance.ContestName, instance.ContestNR)
            For nr As Integer = 1 To 2
                Dim w As EntryWindow = Station.EntryWindowFor(nr)
                If w IsNot Nothing Then w.LoadFunctionKeysAndFiles(nr = 1)
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The {SPOTME} macro and bandmap command: spots this station at its frequency on the DX
    ''' cluster, where the contest allows self spotting. The bandmap acts on the focus radio, a
    ''' message on the radio that sends it.
    ''' </summary>
    Public Sub SpotMe(ByVal IsFromBandmap As Boolean)
        Try
            If Not Station.CurrentContest.SelfSpotAllowed() Then
                ShowStatus("Self spotting is not allowed in this contest", True)
                Exit Sub
            End If
            Dim radio As RadioInterface = If(IsFromBandmap, Station.FocusRadio(), Station.ActiveRadio)
            If radio Is Nothing OrElse radio.Frequency() <= 0 Then Exit Sub
            Dim spot As String = "DX " & Replace(Format(radio.Frequency(), "0.0"), ",", ".") & " " & Station.MyCall & " CQ " & Station.CurrentContest.Name
            TelnetOutput(spot)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The name shown for a recent QSO party entry that carries no subtype: the subtype stored
    ''' with that contest in its database, or "" when it cannot be read.
    ''' </summary>
    Public Function QSOPartyNameFor(ByVal setting As String) As String
        Dim dbPath As String = CTestDatabase(setting)
        If Not IsNumeric(CTestNumber(setting)) OrElse Not IO.File.Exists(dbPath) Then Return ""
        Try
            Using cnn As New SQLiteConnection("Data Source=" & dbPath & ";Read Only=True", True)
                cnn.Open()
                Using cmd As New SQLiteCommand("Select SubType from ContestInstance where ContestNR = @nr", cnn)
                    cmd.Parameters.AddWithValue("@nr", CInt(CTestNumber(setting)))
                    Dim result As Object = cmd.ExecuteScalar()
                    If result Is Nothing OrElse IsDBNull(result) Then Return ""
                    Return Trim(CStr(result))
                End Using
            End Using
        Catch ex As Exception
            LogError("QSOPartyNameFor: " & ex.Message, "", False)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' True where the contest's multi-one category has a run and a multiplier station: the band
    ''' changes of its multi-one class are bound by time only (a band change timer and no count),
    ''' as ContestInstance sets them up for CQWW.
    ''' </summary>
    Public Function IsContestMult1HaveRunAndMult() As Boolean
        With Station.CurrentContestInstance
            Return .IsMultiOne() AndAlso .BandChangeCountMax() = 0 AndAlso .BandChangeTimerDuration() > 0
        End With
    End Function

    ''' <summary>
    ''' The SKED message body for one sked of the Skeds table, in the field order that
    ''' MultiOpManager.WriteUpdateSked reads and Skeds.Save sends.
    ''' </summary>
    Public Function SkedString(ByVal skedGuid As Guid) As String
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@GUID", skedGuid.ToString())}
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select * from Skeds where GUID = @GUID", p)
            If rdr Is Nothing OrElse Not rdr.Read() Then Return PctAppend(skedGuid.ToString())
            Dim at As Object = rdr("Time")
            Return PctAppend(rdr("GUID")) & PctAppend(rdr("ContestName")) & PctAppend(Utility.LocalHostName) &
                   PctAppend(CBool(rdr("Deleted"))) & PctAppend(If(TypeOf at Is Date, uTS(CDate(at)), CStr(at))) &
                   PctAppend(rdr("Call")) & PctAppend(rdr("Frequency")) & PctAppend(rdr("Mode")) &
                   PctAppend(rdr("OriginStation")) & PctAppend(rdr("Comment"))
        End Using
    End Function

End Module

''' <summary>
''' The developer tools' rolling text view that the Pause menu item opens after its timing run: a
''' read-only text box.
''' </summary>
Public Class RollingRTB
    Inherits Form

    Public Sub New()
        Text = "Rolling text"
        Controls.Add(New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True})
    End Sub

End Class
End Namespace
