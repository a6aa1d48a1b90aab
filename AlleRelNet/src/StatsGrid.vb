Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' Contest statistics: contacts per UTC hour (rows) and band (columns), with totals, from the
''' claimed contacts of the current contest. Refresh reads the log again.
''' </summary>
Public Class StatsGrid
    Inherits CYRETECBaseForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub StatsGrid_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me, "", "")
        RestoreFormSize(Me, "", "")
        FillGrid()
    End Sub

    Private Sub StatsGrid_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveFormPosition(Me, "", "")
        SaveFormSize(Me, "", "")
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshButton.Click
        FillGrid()
    End Sub

    ''' <summary>
    ''' The hour-by-band table; the last row and column hold the totals.
    ''' </summary>
    Friend Sub FillGrid()
        Try
            Dim counts As New SortedDictionary(Of String, Dictionary(Of Single, Integer))
            Dim bands As New SortedSet(Of Single)
            Dim sql As String = "SELECT strftime('%Y-%m-%d %H:00', TS) as hr, band, count(*) from dxlog where " & Station.CurrentContest.ClaimedQSOSQLWhereString() & " group by hr, band"
            Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery(sql)
                While reader.Read()
                    Dim hr As String = CStr(NullsOk(reader(0)))
                    Dim b As Single = CSng(Val(NullsOk(reader(1))))
                    If Not counts.ContainsKey(hr) Then counts(hr) = New Dictionary(Of Single, Integer)
                    counts(hr)(b) = CInt(reader(2))
                    bands.Add(b)
                End While
            End Using
            Dim table As New DataTable
            table.Columns.Add("Hour (UTC)", GetType(String))
            For Each b In bands
                table.Columns.Add(CStr(b), GetType(Integer))
            Next
            table.Columns.Add("Total", GetType(Integer))
            Dim bandTotals As New Dictionary(Of Single, Integer)
            Dim grand As Integer = 0
            For Each pair In counts
                Dim row As DataRow = table.NewRow()
                row(0) = pair.Key
                Dim total As Integer = 0
                For Each b In bands
                    Dim n As Integer = If(pair.Value.ContainsKey(b), pair.Value(b), 0)
                    row(CStr(b)) = n
                    total += n
                    bandTotals(b) = If(bandTotals.ContainsKey(b), bandTotals(b), 0) + n
                Next
                row("Total") = total
                grand += total
                table.Rows.Add(row)
            Next
            Dim totalRow As DataRow = table.NewRow()
            totalRow(0) = "Total"
            For Each b In bands
                totalRow(CStr(b)) = bandTotals(b)
            Next
            totalRow("Total") = grand
            table.Rows.Add(totalRow)
            Grid.DataSource = table
            Text = "Statistics - " & CStr(grand) & " contacts"
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.Grid = New System.Windows.Forms.DataGridView()
        Me.RefreshButton = New System.Windows.Forms.Button()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.AllowUserToAddRows = False
        Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.Name = "Grid"
        Me.Grid.ReadOnly = True
        Me.Grid.RowHeadersVisible = False
        '
        'RefreshButton
        '
        Me.RefreshButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Text = "Refresh"
        '
        'StatsGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 400)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.RefreshButton)
        Me.Name = "StatsGrid"
        Me.ShowInTaskbar = False
        Me.Text = "Statistics"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
End Class
End Namespace
