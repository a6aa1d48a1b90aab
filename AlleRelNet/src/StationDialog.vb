Namespace AlleRel.Net
''' <summary>
''' The station's own data (call, name, address, grid, section, zones, club). OK stores it in the
''' Station row and looks up the call's country; a changed grid square moves the station's latitude
''' and longitude with it.
''' </summary>
Public Class StationDialog
    Inherits CYRETECBaseForm

    Private Shared ReadOnly Fields As String(,) = {
        {"MyCall", "Call"}, {"Name", "Name"}, {"Street1", "Street"}, {"Street2", ""}, {"City", "City"},
        {"State", "State"}, {"Zip", "Zip"}, {"Country", "Country"}, {"GridSquare", "Grid Square"},
        {"ARRLSection", "Section"}, {"CQZone", "CQ Zone"}, {"IARUZone", "ITU Zone"}, {"Club", "Club"}}

    Private ReadOnly Boxes As List(Of TextBox)

    Public Sub New()
        InitializeComponent()
        Boxes = AddFieldRows(FieldTable, Fields)
    End Sub

    Private Sub StationDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
        End If
        For i As Integer = 0 To Boxes.Count - 1
            Boxes(i).Text = CStr(NullsOk(CallByName(Station, Fields(i, 0), CallType.Get)))
        Next
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Try
            Dim oldGrid As String = Station.GridSquare
            Dim oldCall As String = Station.MyCall
            For i As Integer = 0 To Boxes.Count - 1
                Dim name As String = Fields(i, 0)
                Dim text As String = Trim(Boxes(i).Text)
                If Station.GetType().GetProperty(name).PropertyType Is GetType(String) Then
                    CallByName(Station, name, CallType.Let, If(name = "MyCall" OrElse name = "GridSquare", text.ToUpperInvariant(), text))
                Else
                    CallByName(Station, name, CallType.Let, CInt(Val(text)))
                End If
            Next
            If Station.GridSquare <> oldGrid AndAlso Station.GridSquare.Length >= 4 Then
                Station.Latitude = LatFromGrid(Station.GridSquare)
                Station.Longitude = LongFromGrid(Station.GridSquare)
            End If
            Station.ToRow()
            Station.InitCountry()
            ' The station's call stays the operator until Ctrl+O names another (a first start has neither).
            If CurrentOperator = oldCall Then CurrentOperator = Station.MyCall
            ' The log made before the station had a call (the first start's) takes it as its operators.
            With Station.CurrentContestInstance
                If Len(.Operators) = 0 Then .Operators = Station.MyCall : .ToRow()
            End With
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.FieldTable = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelStationButton = New System.Windows.Forms.Button()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FieldTable
        '
        Me.FieldTable.ColumnCount = 2
        Me.FieldTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.FieldTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FieldTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldTable.Name = "FieldTable"
        Me.FieldTable.Padding = New System.Windows.Forms.Padding(4)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.AutoSize = True
        Me.ButtonPanel.Controls.Add(Me.CancelStationButton)
        Me.ButtonPanel.Controls.Add(Me.OKButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.ButtonPanel.Name = "ButtonPanel"
        '
        'OKButton
        '
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        '
        'CancelStationButton
        '
        Me.CancelStationButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelStationButton.Name = "CancelStationButton"
        Me.CancelStationButton.Text = "Cancel"
        '
        'StationDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelStationButton
        Me.ClientSize = New System.Drawing.Size(320, 400)
        Me.Controls.Add(Me.FieldTable)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StationDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Station Information"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents FieldTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelStationButton As System.Windows.Forms.Button
End Class
End Namespace
