' Replays a transaction log text file into the current contest log, and provides a helper that
' moves a contact's timestamp until it no longer matches a logged contact with the same call. The
' import reads the file line by line and skips lines starting with "#". It stops at any line that
' lacks the current contest's name, and sends each other line to logging or deletion based on its
' first three characters. Errors go to HandleError, and Finally closes the file.
Option Explicit On
Imports System.Data.SQLite
Imports System.Diagnostics.Eventing.Reader
Imports System.IO.Ports
Imports System.Runtime.Caching
Imports System.Threading.Thread

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Changes c itself and tries up to 20 timestamps; the seconds wrap within the minute, so
    ''' 12:00:58 becomes 12:00:59 and then 12:00:00. Returns Nothing if every try matches or the
    ''' query fails.
    ''' </summary>
    Private Function RetryTS(c As Contact) As Contact
        Try
            For i As Integer = 1 To 20
                Dim s As Integer = Second(c.Timestamp)
                If s > 58 Then
                    c.Timestamp = c.Timestamp.AddSeconds(-1 * s)
                Else
                    c.Timestamp = c.Timestamp.AddSeconds(1)
                End If
                ' A match means the same formatted timestamp and call sign; quotes in the call are
                ' doubled for the SQL literal.
                Dim strSQL = "Select count(*) as cnt from DXLog where TS = '" & uTS(c.Timestamp) & "' and Call = '" & If(c.CallSign, "").Replace("'", "''") & "'"
                Using myDXdr As SQLiteDataReader = DXLogDb.ExecuteQuery(strSQL)
                    myDXdr.Read()
                    If myDXdr("cnt") = 0 Then
                        Return c
                    End If
                End Using
            Next
            Return Nothing
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return Nothing
        End Try
    End Function

    Sub ImportTransactionLog(ByVal FileName As String)
        Dim FileNum As Integer
        Dim lineIn As String
        Dim lineType As String
        Dim line As String()

        Dim rowcount As Long

        Try
            FileNum = FreeFile()

            ' Dir returns an empty string when no normal file matches.
            If Len(Dir(FileName, FileAttribute.Normal)) = 0 Then
                MsgBox(FileName & " not found.", MsgBoxStyle.Critical, "File not found")
                Exit Sub
            End If

            FileOpen(FileNum, FileName, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            ' The first line is read before the loop and EOF is checked after each line is
            ' processed, so the last line is handled too.
            lineIn = LineInput(FileNum)
            Do
                If Not Left(lineIn, 1) = "#" Then
                    lineType = UCase(Left(lineIn, 3)).ToUpperInvariant.Trim
                    ' This check runs before the line is applied. A line from another contest
                    ' stops the import without being imported.
                    If InStr(lineIn, Station.CurrentContest.Name) = 0 Then
                        If lineIn.Trim.Length > 0 Then
                            MsgBox("Importing into wrong type of contest: " & lineIn & vbCrLf &
                                      "Aborting import")
                            Exit Sub
                        End If
                    End If
                    Select Case lineType
                        Case "QSO"
                            ' Mid is one-based, so this drops the three-letter type and one
                            ' separator character.
                            NewLogQSO(Mid(lineIn, 5), CStr(-1), False, True, False)

                        Case "REE"
                            NewLogQSO(Mid(lineIn, 11), CStr(-1), True, False, False)

                        Case "DEL"
                            Dim C As New Contact
                            ' Element 0 is the type prefix; a bad date or number throws and ends
                            ' the import through the Catch.
                            line = Strings.Split(lineIn, "%")
                            C.Timestamp = CDate(line(1))
                            C.CallSign = line(2)
                            C.NetBiosName = line(3)
                            C.ContestNR = CShort(line(4))
                            C.DeleteContactNoPrompt(True, True)

                        ' Blank lines land here and are ignored, but rowcount still counts them.
                        Case ""

                        Case Else
                            MsgBox("Error in input file: " & lineIn & vbCrLf &
                                      "Aborting import")
                            ' Leaving here still runs Finally, so the file is closed.
                            Exit Sub
                    End Select
                    rowcount += 1
                    ' The status updates every 25 rows: (50 \ 25) * 25 = 50.
                    If (((rowcount \ 25) * 25) = rowcount) Then
                        ShowStatus("Importing contact # " & rowcount, False, False, 1, False)
                    End If
                End If
                If EOF(FileNum) Then
                    Exit Do
                End If

                lineIn = LineInput(FileNum)
            Loop
            ShowStatus(rowcount & " rows read.", False, False, 1, False)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            FileClose(FileNum)
        End Try
    End Sub

End Module
End Namespace
