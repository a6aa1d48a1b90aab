Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' Pops up when a sked is due: call, frequency, mode and comment, with QSY (tune the focus radio
''' to the sked frequency), Snooze (move the sked 5 minutes on) and Done (mark it deleted).
''' Rowid is the sked's row in the Skeds table.
''' </summary>
Public Class SkedNotify
    Inherits CYRETECBaseForm

    Public Callsign As String = ""
    Public Comment As String = ""
    Public Frequency As Double
    Public Mode As String = ""
    Public Rowid As Long

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows the sked on top of the other windows.
    ''' </summary>
    Public Sub Display()
        SkedText.Text = Callsign & "  " & Format(Frequency, "0.0") & "  " & Mode & vbNewLine & Comment
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
            SkedText.Font = AppStyles.MediumFont
        End If
        TopMost = True
        Show()
    End Sub

    Private Sub QsyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles QsyButton.Click
        Try
            If Frequency > 0 Then Station.FocusRadio().SetFrequency(Frequency)
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SnoozeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SnoozeButton.Click
        UpdateSked("UPDATE Skeds SET TIME = @time WHERE rowid = @rowid", New SQLiteParameter("@time", uTS(DateAdd(DateInterval.Minute, 5, GMTNow()))))
    End Sub

    Private Sub DoneButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DoneButton.Click
        UpdateSked("UPDATE Skeds SET Deleted = 1 WHERE rowid = @rowid", Nothing)
    End Sub

    Private Sub UpdateSked(ByVal sql As String, ByVal extra As SQLiteParameter)
        Try
            Dim parameters As New List(Of SQLiteParameter) From {New SQLiteParameter("@rowid", Rowid)}
            If extra IsNot Nothing Then parameters.Add(extra)
            DXLogDb.ExecuteNonQuery(sql, parameters)
            Station.RaiseForceSkedsRefresh()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Close()
        SetFocusMain(True)
    End Sub

    Private Sub InitializeComponent()
        Me.SkedText = New System.Windows.Forms.Label()
        Me.ButtonPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.QsyButton = New System.Windows.Forms.Button()
        Me.SnoozeButton = New System.Windows.Forms.Button()
        Me.DoneButton = New System.Windows.Forms.Button()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SkedText
        '
        Me.SkedText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SkedText.Name = "SkedText"
        Me.SkedText.Padding = New System.Windows.Forms.Padding(6)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.AutoSize = True
        Me.ButtonPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.QsyButton, Me.SnoozeButton, Me.DoneButton})
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Name = "ButtonPanel"
        '
        'QsyButton
        '
        Me.QsyButton.Name = "QsyButton"
        Me.QsyButton.Text = "QSY"
        '
        'SnoozeButton
        '
        Me.SnoozeButton.Name = "SnoozeButton"
        Me.SnoozeButton.Text = "Snooze 5m"
        '
        'DoneButton
        '
        Me.DoneButton.Name = "DoneButton"
        Me.DoneButton.Text = "Done"
        '
        'SkedNotify
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(280, 110)
        Me.Controls.Add(Me.SkedText)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SkedNotify"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sked Due"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents SkedText As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents QsyButton As System.Windows.Forms.Button
    Friend WithEvents SnoozeButton As System.Windows.Forms.Button
    Friend WithEvents DoneButton As System.Windows.Forms.Button
End Class
End Namespace
