Namespace AlleRel.Net
''' <summary>
''' The score by band and mode as ScoreClass describes it, refreshed when the scheduler asks
''' (RefreshScoreSummary), after each logged contact, a rescore and a change of contest (New Log, an import).
''' </summary>
Public Class ScoreSummary
    Inherits CYRETECBaseForm

    Private WithEvents stn As StationClass

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ScoreSummary_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        stn = Station
        If AppStyles IsNot Nothing Then
            SummaryText.BackColor = AppStyles.GridMainColor
            SummaryText.ForeColor = AppStyles.GridForeColor
        End If
        RestoreFormPosition(Me, "", "")
        RestoreFormSize(Me, "", "")
        RefreshScoreSummary()
    End Sub

    Private Sub ScoreSummary_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveFormPosition(Me, "", "")
        SaveFormSize(Me, "", "")
        stn = Nothing
    End Sub

    Private Sub stn_ContactLogged(ByVal c As Contact) Handles stn.ContactLogged
        InvokeIfRequired(Me, Sub() RefreshScoreSummary())
    End Sub

    ''' <summary>A rescore shows the score again.</summary>
    Private Sub stn_ContestScoreUpdated(ByVal sender As Object) Handles stn.ContestScoreUpdated
        InvokeIfRequired(Me, Sub() RefreshScoreSummary())
    End Sub

    ''' <summary>Another contest, or the same one loaded again after an import, shows its score.</summary>
    Private Sub stn_ContestChanged(ByRef c As Contest, ByVal IsClearSerialNumbers As Boolean) Handles stn.ContestChanged
        InvokeIfRequired(Me, Sub() RefreshScoreSummary())
    End Sub

    ''' <summary>
    ''' Scores the log again and shows the summary.
    ''' </summary>
    Public Sub RefreshScoreSummary()
        Try
            Dim s As New ScoreClass
            s.init(DBSupport.ScoreRecordset(False))
            SummaryText.Text = CStr(s.PrintDescription())
            Text = "Score Summary - " & Station.CurrentContest.Name
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.SummaryText = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'SummaryText
        '
        Me.SummaryText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SummaryText.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.SummaryText.Multiline = True
        Me.SummaryText.Name = "SummaryText"
        Me.SummaryText.ReadOnly = True
        Me.SummaryText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SummaryText.WordWrap = False
        '
        'ScoreSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 300)
        Me.Controls.Add(Me.SummaryText)
        Me.Name = "ScoreSummary"
        Me.ShowInTaskbar = False
        Me.Text = "Score Summary"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents SummaryText As System.Windows.Forms.TextBox
End Class
End Namespace
