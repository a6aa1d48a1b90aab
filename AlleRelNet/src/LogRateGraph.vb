' Shows a log-rate graph window. UpdateLogRateGraph has GraphUpdateGraph draw into GraphBox up to
' the given end time, takes back the period start, writes both bounds into labels and makes the
' form visible.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Friend Class LogRateGraph
	Inherits System.Windows.Forms.Form

    Dim savetheendingdate As DateTime
    Public Sub UpdateLogRateGraph(ByRef endingdate As Date)
        Static pb As System.Windows.Forms.Control
        Dim starttime As DateTime
        Me.savetheendingdate = endingdate

        Dim starttfront As String
        Dim endtfront As String

        pb = Me.GraphBox
        starttime = GraphUpdateGraph(pb, Nothing, endingdate)

        starttfront = Format$(starttime, "short date") & " "
        starttfront = starttfront & Format$(starttime, "HH:mm:ss") & "Z"
        PeriodStartDate.Text = starttfront

        endtfront = Format$(endingdate, "short date") & " "
        endtfront = endtfront & Format$(endingdate, "HH:mm:ss") & "Z"
        PeriodEndDate.Text = endtfront

        Me.Visible = True

    End Sub

    Private Sub GraphBox_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles GraphBox.MouseDown
        ' Integer division turns the button flag into a small number: Left (&H100000) gives 1 and
        ' Right (&H200000) gives 2.
        Dim Shift As Short = eventArgs.Button \ &H100000
        Dim Ctrl As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        If Shift = 2 Then
        End If

        ' Any mouse press redraws the graph for the last end date that was saved.
        UpdateLogRateGraph(savetheendingdate)
    End Sub

End Class

End Namespace
