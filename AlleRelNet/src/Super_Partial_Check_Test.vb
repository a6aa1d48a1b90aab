Namespace AlleRel.Net
''' <summary>
''' The developer's check-window timing test (DevTools, "SCP performance test form"): a call is
''' looked up in the contest's master file the way the check window's passes do (calls that hold
''' it, then calls like it), and the time and number of matches of each pass are shown.
''' </summary>
Public Class Super_Partial_Check_Test
    Inherits SingletonWinform

    Private ReadOnly CallText As New TextBox With {.Dock = DockStyle.Fill, .CharacterCasing = CharacterCasing.Upper}
    Private WithEvents RunButton As New Button With {.Text = "Run", .Dock = DockStyle.Right}
    Private ReadOnly Results As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

    Public Sub New()
        Name = "Super_Partial_Check_Test"
        Text = "SCP performance test"
        ClientSize = New Size(360, 240)
        Dim top As New Panel With {.Dock = DockStyle.Top, .Height = 24}
        top.Controls.Add(CallText)
        top.Controls.Add(RunButton)
        Controls.Add(Results)
        Controls.Add(top)
        AcceptButton = RunButton
    End Sub

    Private Sub RunButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RunButton.Click
        Try
            Dim typed As String = Trim(CallText.Text)
            Dim calls As String() = MasterDtaCallsArray.GetInstance().Array
            Results.Items.Clear()
            If typed.Length < 2 OrElse calls Is Nothing Then
                Results.Items.Add("Type two characters or more; the master file must be loaded.")
                Exit Sub
            End If
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Dim partialCalls As String() = SuperCheckPartialManager.GetPartialMatchCalls(calls, typed)
            Results.Items.Add(String.Format("Partial: {0} of {1} calls in {2} ms", partialCalls.Length, calls.Length, watch.ElapsedMilliseconds))
            watch.Restart()
            Dim similar As SuperCheckPartialSearchResult = New SuperCheckPartialManager().GetSimilarMatchCalls(calls, typed, 21, 0)
            Results.Items.Add(String.Format("Similar: {0} calls in {1} ms", similar.UnsortedResults.Length, watch.ElapsedMilliseconds))
            For Each r As CallResult In similar.UnsortedResults.OrderBy(Function(x) x.DistanceValue)
                Results.Items.Add("  " & r.CallSign & " (" & r.DistanceValue & ")")
            Next
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

End Class
End Namespace
