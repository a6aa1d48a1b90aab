Imports System.Data.SQLite
Imports System.IO

Namespace AlleRel.Net
''' <summary>
''' Edits the rows of one lookup list (Type and SubType of the admin database's lookup table) as
''' a two-column grid: Abbreviation and Key, captioned AbbrevLabel and KeyLabel. Save replaces the
''' list; with FileButtons the list can be read from or written to a comma-separated text file.
''' dataUpdated tells the caller whether anything was saved.
''' </summary>
Public Class EditLookupTable
    Inherits CYRETECBaseForm

    Public Typ As String = ""
    Public SubType As String = ""
    Public AbbrevLabel As String = "Abbreviation"
    Public KeyLabel As String = "Key"
    Public Caption As String = ""
    Public FileButtons As Boolean
    Public dataUpdated As Boolean
    ''' <summary>Row order of the list (a lookup column).</summary>
    Public OrderBy As String = "Abbreviation"

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub EditLookupTable_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = If(Caption <> "", Caption, "Edit " & Typ)
        Grid.Columns(0).HeaderText = AbbrevLabel
        Grid.Columns(1).HeaderText = KeyLabel
        ImportButton.Visible = FileButtons
        ExportButton.Visible = FileButtons
        RestoreFormSize(Me, "", "")
        LoadRows()
    End Sub

    Private Sub EditLookupTable_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveFormSize(Me, "", "")
    End Sub

    Private Sub LoadRows()
        Grid.Rows.Clear()
        Try
            Using reader As SQLiteDataReader = If(SubType.Trim.Length = 0,
                                                  AdminDb.LookupTable.SelectByType(Typ, OrderBy, ""),
                                                  AdminDb.LookupTable.SelectByTypeAndSubType(Typ, SubType, OrderBy, ""))
                While reader.Read()
                    Grid.Rows.Add(CStr(NullsOk(reader("Abbreviation"))), CStr(NullsOk(reader("Key"))))
                End While
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the list with the grid's rows (empty rows are dropped, an empty cell is stored as a space).
    ''' </summary>
    Private Sub SaveRows()
        If SubType.Trim.Length = 0 Then
            AdminDb.LookupTable.DeleteByType(Typ)
        Else
            AdminDb.LookupTable.DeleteByTypeAndSubType(Typ, SubType)
        End If
        For Each row As DataGridViewRow In Grid.Rows
            If row.IsNewRow Then Continue For
            Dim abbrev As String = Trim(CStr(If(row.Cells(0).Value, "")))
            Dim key As String = Trim(CStr(If(row.Cells(1).Value, "")))
            If abbrev.Length = 0 AndAlso key.Length = 0 Then Continue For
            AdminDb.LookupTable.InsertInto(Typ, If(abbrev.Length = 0, " ", abbrev), If(key.Length = 0, " ", key), SubType.Trim)
        Next
        dataUpdated = True
    End Sub

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveButton.Click
        Try
            Grid.EndEdit()
            SaveRows()
            Close()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    ''' <summary>
    ''' Reads "abbreviation,key" lines into the grid (replacing its rows).
    ''' </summary>
    Private Sub ImportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportButton.Click
        Using dlg As New OpenFileDialog With {.Filter = "Text files (*.txt;*.csv)|*.txt;*.csv|All files (*.*)|*.*"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Grid.Rows.Clear()
            For Each line In File.ReadAllLines(dlg.FileName)
                If Trim(line).Length = 0 Then Continue For
                Dim i As Integer = line.IndexOf(","c)
                If i < 0 Then
                    Grid.Rows.Add(Trim(line), "")
                Else
                    Grid.Rows.Add(Trim(line.Substring(0, i)), Trim(line.Substring(i + 1)))
                End If
            Next
        End Using
    End Sub

    Private Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        Using dlg As New SaveFileDialog With {.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*", .FileName = Typ & ".txt"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim lines As New List(Of String)
            For Each row As DataGridViewRow In Grid.Rows
                If row.IsNewRow Then Continue For
                lines.Add(CStr(If(row.Cells(0).Value, "")) & "," & CStr(If(row.Cells(1).Value, "")))
            Next
            File.WriteAllLines(dlg.FileName, lines)
        End Using
    End Sub

    Private Sub InitializeComponent()
        Me.Grid = New System.Windows.Forms.DataGridView()
        Me.AbbrevColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KeyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ImportButton = New System.Windows.Forms.Button()
        Me.ExportButton = New System.Windows.Forms.Button()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.Grid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AbbrevColumn, Me.KeyColumn})
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.Name = "Grid"
        Me.Grid.RowHeadersWidth = 25
        '
        'AbbrevColumn
        '
        Me.AbbrevColumn.HeaderText = "Abbreviation"
        Me.AbbrevColumn.Name = "AbbrevColumn"
        '
        'KeyColumn
        '
        Me.KeyColumn.HeaderText = "Key"
        Me.KeyColumn.Name = "KeyColumn"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.AutoSize = True
        Me.ButtonPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.CloseButton, Me.SaveButton, Me.ExportButton, Me.ImportButton})
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.ButtonPanel.Name = "ButtonPanel"
        '
        'SaveButton
        '
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Text = "Save"
        '
        'CloseButton
        '
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Text = "Cancel"
        '
        'ImportButton
        '
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Text = "Import..."
        '
        'ExportButton
        '
        Me.ExportButton.Name = "ExportButton"
        Me.ExportButton.Text = "Export..."
        '
        'EditLookupTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 420)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Name = "EditLookupTable"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit List"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents AbbrevColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KeyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton As System.Windows.Forms.Button
End Class
End Namespace
