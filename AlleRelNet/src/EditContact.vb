Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' Edits one contact: a box per field of ctact. With OK the values go back into the contact and,
''' when SaveContact is set, the contact replaces its old row in the log (ToRow with the old row,
''' as a re-edit).
''' </summary>
Public Class EditContact
    Inherits CYRETECBaseForm

    Public ctact As Contact
    Public SaveContact As Boolean = True

    ''' <summary>
    ''' The contact's fields as the dialog shows them, with their captions.
    ''' </summary>
    Private Shared ReadOnly Fields As String(,) = {
        {"CallSign", "Call"}, {"Timestamp", "Time (UTC)"}, {"Freq", "Frequency (kHz)"}, {"Mode", "Mode"},
        {"SNT", "RST Sent"}, {"RCV", "RST Rcvd"}, {"SentNR", "Nr Sent"}, {"NR", "Nr Rcvd"},
        {"Sect", "Section"}, {"ZN", "Zone"}, {"Prec", "Prec"}, {"CK", "Check"}, {"Name", "Name"},
        {"QTH", "QTH"}, {"GridSquare", "Grid"}, {"Power", "Power"}, {"Exchange1", "Exchange"},
        {"MiscText", "Misc"}, {"Comment", "Comment"}}

    Private ReadOnly Boxes As List(Of TextBox)
    Private OldTimestamp As Date
    Private OldCall As String = ""

    Public Sub New()
        InitializeComponent()
        Boxes = AddFieldRows(FieldTable, Fields)
    End Sub

    Private Sub EditContact_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If ctact Is Nothing Then
            Close()
            Exit Sub
        End If
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
        End If
        OldTimestamp = ctact.Timestamp
        OldCall = ctact.CallSign
        For i As Integer = 0 To Boxes.Count - 1
            Dim v As Object = CallByName(ctact, Fields(i, 0), CallType.Get)
            If TypeOf v Is Date Then
                Boxes(i).Text = uTS(CDate(v))
            Else
                Boxes(i).Text = CStr(NullsOk(v))
            End If
        Next
        Text = "Edit Contact - " & OldCall
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Try
            For i As Integer = 0 To Boxes.Count - 1
                Dim name As String = Fields(i, 0)
                Dim current As Object = CallByName(ctact, name, CallType.Get)
                Dim text As String = Trim(Boxes(i).Text)
                If TypeOf current Is Date Then
                    CallByName(ctact, name, CallType.Let, CDate(text))
                ElseIf TypeOf current Is String Then
                    CallByName(ctact, name, CallType.Let, If(name = "CallSign" OrElse name = "Mode", text.ToUpperInvariant(), text))
                Else
                    CallByName(ctact, name, CallType.Let, Val(text))
                End If
            Next
            If SaveContact Then
                Dim sql As String = "SELECT * from dxlog where TS = @ts and Call = @call"
                Dim parameters As New List(Of SQLiteParameter) From {New SQLiteParameter("@ts", uTS(OldTimestamp)), New SQLiteParameter("@call", OldCall)}
                Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(sql, parameters)
                    If rdr.Read() Then
                        ctact.ToRow(rdr, True, False, True)
                    Else
                        ctact.ToRow(Nothing, True, False, True)
                    End If
                End Using
            End If
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Edit Contact")
        End Try
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelEditButton.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub InitializeComponent()
        Me.FieldTable = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelEditButton = New System.Windows.Forms.Button()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FieldTable
        '
        Me.FieldTable.AutoScroll = True
        Me.FieldTable.ColumnCount = 2
        Me.FieldTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.FieldTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FieldTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldTable.Name = "FieldTable"
        Me.FieldTable.Padding = New System.Windows.Forms.Padding(4)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.AutoSize = True
        Me.ButtonPanel.Controls.Add(Me.CancelEditButton)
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
        'CancelEditButton
        '
        Me.CancelEditButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelEditButton.Name = "CancelEditButton"
        Me.CancelEditButton.Text = "Cancel"
        '
        'EditContact
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelEditButton
        Me.ClientSize = New System.Drawing.Size(330, 540)
        Me.Controls.Add(Me.FieldTable)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "EditContact"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Contact"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents FieldTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelEditButton As System.Windows.Forms.Button
End Class
End Namespace
