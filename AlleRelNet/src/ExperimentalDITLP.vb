Namespace AlleRel.Net
''' <summary>
''' The developer's experimental digital interface window (DevTools, "Experimental DI Window"):
''' the digital interface's main commands on one table layout panel - a line to transmit, and
''' buttons to send it, abort the transmission, clear the receive pane and grab a call.
''' </summary>
Public Class ExperimentalDITLP
    Inherits SingletonWinform

    Private ReadOnly TLP As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 4, .RowCount = 2}
    Private ReadOnly TxText As New TextBox With {.Dock = DockStyle.Fill}
    Private WithEvents SendButton As New Button With {.Text = "Send", .Dock = DockStyle.Fill}
    Private WithEvents AbortButton As New Button With {.Text = "Abort", .Dock = DockStyle.Fill}
    Private WithEvents ClearRxButton As New Button With {.Text = "Clear RX", .Dock = DockStyle.Fill}
    Private WithEvents GrabButton As New Button With {.Text = "Grab call", .Dock = DockStyle.Fill}

    Public Sub New()
        Name = "ExperimentalDITLP"
        Text = "Experimental DI Window"
        ClientSize = New Size(400, 64)
        For i As Integer = 0 To 3
            TLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 25))
        Next
        TLP.Controls.Add(TxText, 0, 0)
        TLP.SetColumnSpan(TxText, 4)
        TLP.Controls.Add(SendButton, 0, 1)
        TLP.Controls.Add(AbortButton, 1, 1)
        TLP.Controls.Add(ClearRxButton, 2, 1)
        TLP.Controls.Add(GrabButton, 3, 1)
        Controls.Add(TLP)
        AcceptButton = SendButton
    End Sub

    Private Sub SendButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendButton.Click
        If Len(TxText.Text) = 0 Then Exit Sub
        DigitalLoggerIf.DIO_SendRTTYString(TxText.Text & " ", "", 0)
        TxText.Clear()
    End Sub

    Private Sub AbortButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AbortButton.Click
        DigitalLoggerIf.DIO_AbortRttyXmit()
    End Sub

    Private Sub ClearRxButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearRxButton.Click
        DigitalLoggerIf.DIO_ClearRX()
    End Sub

    Private Sub GrabButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GrabButton.Click
        DigitalLoggerIf.DIO_GrabCallsign(False)
    End Sub

End Class
End Namespace
