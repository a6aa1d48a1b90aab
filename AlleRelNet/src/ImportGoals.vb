Imports System.IO

Namespace AlleRel.Net
''' <summary>
''' "Import Goals...": reads a goals file into the GOAL list that the info window draws its goal
''' chart from. A line holds the contest day and hour (dhh) and the Q's wanted in that hour,
''' "dhh,goal", as Edit/Export Goals writes them; other lines are skipped. The contest's own goals
''' file is read the same way when the contest is chosen.
''' </summary>
Public Class ImportGoals
    Inherits CYRETECBaseForm

    Private ReadOnly FileText As New TextBox With {.Dock = DockStyle.Fill}
    Private WithEvents BrowseButton As New Button With {.Text = "...", .Width = 30, .Dock = DockStyle.Right}
    Private WithEvents ImportButton As New Button With {.Text = "Import"}
    Private ReadOnly CloseButton As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Name = "ImportGoals"
        Text = "Import Goals"
        ClientSize = New Size(420, 90)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Dim fileRow As New Panel With {.Dock = DockStyle.Top, .Height = 24, .Padding = New Padding(6, 0, 6, 0)}
        fileRow.Controls.Add(FileText)
        fileRow.Controls.Add(BrowseButton)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        buttons.Controls.AddRange(New Control() {CloseButton, ImportButton})
        Controls.Add(fileRow)
        Controls.Add(New Label With {.Text = "Goals file (lines of day+hour and Q's: dhh,goal)", .Dock = DockStyle.Top, .Height = 20, .Padding = New Padding(6, 4, 0, 0)})
        Controls.Add(buttons)
        AcceptButton = ImportButton
        CancelButton = CloseButton
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        Using dlg As New OpenFileDialog With {.Filter = "Goal files (*.txt)|*.txt|All files (*.*)|*.*", .InitialDirectory = FilePathMgr.FolderPathUserGoalFiles}
            If dlg.ShowDialog(Me) = DialogResult.OK Then FileText.Text = dlg.FileName
        End Using
    End Sub

    Private Sub ImportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportButton.Click
        Try
            If Not File.Exists(FileText.Text) Then
                MsgBox("Pick the goals file to import.", MsgBoxStyle.Exclamation, Text)
                Exit Sub
            End If
            Dim count As Integer = ImportGoalsFile(FileText.Text)
            MsgBox(If(count = 0, "The file holds no goals; the goals were left as they were.", CStr(count) & " goals imported."), MsgBoxStyle.Information, Text)
            If count > 0 Then
                DialogResult = DialogResult.OK
                Close()
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the goals with those of the file and returns how many it held; a file without any
    ''' leaves the goals as they were.
    ''' </summary>
    Public Shared Function ImportGoalsFile(ByVal path As String) As Integer
        Dim goals As New List(Of String())
        For Each line As String In File.ReadAllLines(path)
            Dim f() As String = line.Split(New Char() {","c, ChrW(9), " "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length < 2 OrElse Not IsNumeric(f(0)) OrElse Not IsNumeric(f(1)) Then Continue For
            goals.Add(New String() {Trim(f(0)), Trim(f(1))})
        Next
        If goals.Count = 0 Then Return 0
        AdminDb.LookupTable.DeleteByType("GOAL")
        For Each g As String() In goals
            AdminDb.LookupTable.InsertInto("GOAL", g(0), g(1))
        Next
        Return goals.Count
    End Function

End Class
End Namespace
