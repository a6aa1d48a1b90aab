Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' Helps move a multiplier to other bands in a multi-operator contest: for a call (the last one
''' logged, or one typed in) it lists the contest bands and whether the station is already worked
''' there, so the operator knows where to ask it to move.
''' </summary>
Public Class MoveMultipliers
    Inherits CYRETECBaseForm

    Public CachedHandle As IntPtr
    Private WithEvents stn As StationClass
    Private Shared ReadOnly ContestBands As Single() = {1.8, 3.5, 7, 14, 21, 28}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MoveMultipliers_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        CachedHandle = Handle
        MoveMultipliersForm = Me
        stn = Station
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
        End If
        RestoreFormPosition(Me, "", "")
    End Sub

    Private Sub MoveMultipliers_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveFormPosition(Me, "", "")
        stn = Nothing
        If MoveMultipliersForm Is Me Then MoveMultipliersForm = Nothing
    End Sub

    Private Sub stn_ContactLogged(ByVal c As Contact) Handles stn.ContactLogged
        Dim aCall As String = c.CallSign
        InvokeIfRequired(Me, Sub()
                                 CallText.Text = aCall
                                 ShowBands()
                             End Sub)
    End Sub

    Private Sub CallText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CallText.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ShowBands()
        End If
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshButton.Click
        ShowBands()
    End Sub

    ''' <summary>
    ''' One line per contest band: worked (with the mode) or still needed.
    ''' </summary>
    Friend Sub ShowBands()
        Dim aCall As String = Trim(CallText.Text).ToUpperInvariant()
        BandList.Items.Clear()
        If aCall.Length = 0 Then Exit Sub
        Dim worked As New Dictionary(Of Single, String)
        Try
            Dim sql As String = "SELECT band, mode from dxlog where Call = @call and " & Station.CurrentContest.ClaimedQSOSQLWhereString()
            Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery(sql, New List(Of SQLiteParameter) From {New SQLiteParameter("@call", aCall)})
                While reader.Read()
                    Dim b As Single = CSng(Val(NullsOk(reader(0))))
                    If Not worked.ContainsKey(b) Then worked(b) = CStr(NullsOk(reader(1)))
                End While
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        For Each b In ContestBands
            Dim item As ListViewItem = BandList.Items.Add(CStr(b))
            If worked.ContainsKey(b) Then
                item.SubItems.Add("worked " & worked(b))
                item.ForeColor = If(AppStyles IsNot Nothing, AppStyles.DupeColor, Color.Gray)
            Else
                item.SubItems.Add("needed")
                item.ForeColor = If(AppStyles IsNot Nothing, AppStyles.MultColor, Color.Red)
            End If
        Next
    End Sub

    Private Sub InitializeComponent()
        Me.CallText = New System.Windows.Forms.TextBox()
        Me.RefreshButton = New System.Windows.Forms.Button()
        Me.BandList = New System.Windows.Forms.ListView()
        Me.BandHeader = New System.Windows.Forms.ColumnHeader()
        Me.StateHeader = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'CallText
        '
        Me.CallText.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CallText.Location = New System.Drawing.Point(5, 5)
        Me.CallText.Name = "CallText"
        Me.CallText.Size = New System.Drawing.Size(130, 20)
        '
        'RefreshButton
        '
        Me.RefreshButton.Location = New System.Drawing.Point(140, 3)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(70, 23)
        Me.RefreshButton.Text = "Show"
        '
        'BandList
        '
        Me.BandList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BandList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.BandHeader, Me.StateHeader})
        Me.BandList.FullRowSelect = True
        Me.BandList.Location = New System.Drawing.Point(5, 30)
        Me.BandList.Name = "BandList"
        Me.BandList.Size = New System.Drawing.Size(205, 160)
        Me.BandList.View = System.Windows.Forms.View.Details
        '
        'BandHeader
        '
        Me.BandHeader.Text = "Band"
        Me.BandHeader.Width = 60
        '
        'StateHeader
        '
        Me.StateHeader.Text = "Status"
        Me.StateHeader.Width = 130
        '
        'MoveMultipliers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(215, 195)
        Me.Controls.Add(Me.BandList)
        Me.Controls.Add(Me.RefreshButton)
        Me.Controls.Add(Me.CallText)
        Me.Name = "MoveMultipliers"
        Me.ShowInTaskbar = False
        Me.Text = "Move Multipliers"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents CallText As System.Windows.Forms.TextBox
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents BandList As System.Windows.Forms.ListView
    Friend WithEvents BandHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents StateHeader As System.Windows.Forms.ColumnHeader
End Class
End Namespace
