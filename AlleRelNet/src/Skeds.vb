Imports System.Data.SQLite
Imports System.Drawing
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>
''' The schedules of the current contest (the Skeds table): a list of the open skeds, a line to
''' enter a new one, and Delete. Skeds are shared with the networked stations (SKED messages); the
''' list is read again when the station asks for it (ForceSkedsRefresh).
''' </summary>
Public Class Skeds
    Inherits SingletonWinform

    Private WithEvents stn As StationClass
    Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Private ReadOnly TimeText As New TextBox With {.Width = 110}
    Private ReadOnly CallText As New TextBox With {.Width = 90, .CharacterCasing = CharacterCasing.Upper}
    Private ReadOnly FreqText As New TextBox With {.Width = 70}
    Private ReadOnly ModeText As New TextBox With {.Width = 50, .CharacterCasing = CharacterCasing.Upper}
    Private ReadOnly CommentText As New TextBox With {.Width = 140}
    Private WithEvents AddButton As New Button With {.Text = "Add", .AutoSize = True}
    Private WithEvents DeleteButton As New Button With {.Text = "Delete", .AutoSize = True}

    Public Sub New()
        Name = "Skeds"
        Text = "Skeds"
        ClientSize = New Size(560, 260)
        Dim entry As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        entry.Controls.AddRange(New Control() {TimeText, CallText, FreqText, ModeText, CommentText, AddButton, DeleteButton})
        Controls.Add(Grid)
        Controls.Add(entry)
        stn = Station
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            Grid.BackgroundColor = AppStyles.GridMainColor
        End If
        TimeText.Text = Format(SharedCode.GMTNow().AddMinutes(10), "yyyy-MM-dd HH:mm")
        If Station IsNot Nothing AndAlso Station.ActiveRadio IsNot Nothing Then
            FreqText.Text = Format(Station.ActiveRadio.Frequency, "0.0")
            ModeText.Text = Station.ActiveRadio.Mode
        End If
        RefreshSkeds()
    End Sub

    Private Sub stn_ForceSkedsRefresh() Handles stn.ForceSkedsRefresh
        If IsHandleCreated Then BeginInvoke(Sub() RefreshSkeds())
    End Sub

    Private Sub RefreshSkeds()
        If DXLogDb Is Nothing OrElse Station Is Nothing Then Return
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Contest", Station.CurrentContest.Name)}
        Dim table As New DataTable
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select GUID, Time, Call, Frequency, Mode, OriginStation, Comment from Skeds " &
                                                             "where Deleted = 0 and ContestName = @Contest order by Time", p)
            If rdr IsNot Nothing Then table.Load(rdr)
        End Using
        Grid.DataSource = table
        If Grid.Columns.Contains("GUID") Then Grid.Columns("GUID").Visible = False
    End Sub

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Dim at As Date
        If Len(Trim(CallText.Text)) = 0 OrElse Not Date.TryParse(TimeText.Text, at) Then
            MsgBox("Enter a call and a time (UTC) for the sked.", MsgBoxStyle.Exclamation, "Skeds")
            Return
        End If
        Save(Guid.NewGuid().ToString(), False, at, Trim(CallText.Text), Trim(FreqText.Text), Trim(ModeText.Text), Trim(CommentText.Text))
        CallText.Clear()
        CommentText.Clear()
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteButton.Click
        For Each row As DataGridViewRow In Grid.SelectedRows
            Save(CStr(row.Cells("GUID").Value), True, CDate(row.Cells("Time").Value), CStr(row.Cells("Call").Value),
                 CStr(row.Cells("Frequency").Value), CStr(row.Cells("Mode").Value), CStr(row.Cells("Comment").Value))
        Next
    End Sub

    ''' <summary>Writes a sked here and sends it to the networked stations.</summary>
    Private Sub Save(ByVal id As String, ByVal IsDeleted As Boolean, ByVal at As Date, ByVal aCall As String, ByVal freq As String, ByVal aMode As String, ByVal aComment As String)
        Dim p As New List(Of SQLiteParameter) From {
            New SQLiteParameter("@GUID", id), New SQLiteParameter("@Contest", Station.CurrentContest.Name),
            New SQLiteParameter("@Deleted", If(IsDeleted, 1, 0)), New SQLiteParameter("@Time", uTS(at)),
            New SQLiteParameter("@Call", aCall), New SQLiteParameter("@Frequency", freq), New SQLiteParameter("@Mode", aMode),
            New SQLiteParameter("@Origin", Station.MyCall), New SQLiteParameter("@Comment", aComment)}
        DXLogDb.ExecuteNonQuery("Delete from Skeds where GUID = @GUID", p)
        DXLogDb.ExecuteNonQuery("Insert into Skeds (GUID, ContestName, Deleted, Time, Call, Frequency, Mode, OriginStation, Comment) " &
                                "Values (@GUID, @Contest, @Deleted, @Time, @Call, @Frequency, @Mode, @Origin, @Comment)", p)
        If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then
            MultiOpMgr.SendSked(PctAppend(id) & PctAppend(Station.CurrentContest.Name) & PctAppend(Utility.LocalHostName) &
                                PctAppend(IsDeleted) & PctAppend(uTS(at)) & PctAppend(aCall) & PctAppend(freq) & PctAppend(aMode) &
                                PctAppend(Station.MyCall) & PctAppend(aComment))
        End If
        RefreshSkeds()
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        stn = Nothing
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
