Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' A paper-style dupe sheet: every call worked on the radio's current band (and mode, where the
''' contest counts modes apart), in call order, kept current as contacts are logged, edited or
''' deleted and as the radio changes band.
''' </summary>
Public Class VisibleDupesheet
    Inherits CYRETECBaseForm

    Private WithEvents Radio As RadioInterface
    Private WithEvents stn As StationClass
    Private ShownBand As Single = -1

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The radio whose band the sheet follows.
    ''' </summary>
    Public Sub InitRadio(ByVal aRadio As RadioInterface)
        Radio = aRadio
        stn = Station
        ShownBand = -1
        RefreshSheet()
    End Sub

    Private Sub VisibleDupesheet_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            Calls.BackColor = AppStyles.GridMainColor
            Calls.ForeColor = AppStyles.DupeColor
        End If
        RestoreFormPosition(Me, CStr(If(Radio Is Nothing, 1, Radio.RadioNr)), "")
        RestoreFormSize(Me, CStr(If(Radio Is Nothing, 1, Radio.RadioNr)), "")
    End Sub

    Private Sub VisibleDupesheet_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim nr As String = CStr(If(Radio Is Nothing, 1, Radio.RadioNr))
        SaveFormPosition(Me, nr, "")
        SaveFormSize(Me, nr, "")
        If LeftVisibleDupesheet Is Me Then LeftVisibleDupesheet = Nothing
        If RightVisibleDupesheet Is Me Then RightVisibleDupesheet = Nothing
        Radio = Nothing
        stn = Nothing
    End Sub

    Private Sub Radio_RadioInterrupt() Handles Radio.RadioInterrupt
        If Radio Is Nothing Then Exit Sub
        If BandFor(Radio.Frequency()) <> ShownBand Then InvokeIfRequired(Me, Sub() RefreshSheet())
    End Sub

    Private Sub stn_ContactLogged(ByVal c As Contact) Handles stn.ContactLogged
        InvokeIfRequired(Me, Sub() RefreshSheet())
    End Sub

    Private Sub stn_ContactChanged(ByRef c As Contact) Handles stn.ContactChanged
        InvokeIfRequired(Me, Sub() RefreshSheet())
    End Sub

    Private Sub stn_ContactDeleted(ByRef Callsign As String, ByRef Freq As Double, ByRef Mode As String) Handles stn.ContactDeleted
        InvokeIfRequired(Me, Sub() RefreshSheet())
    End Sub

    ''' <summary>
    ''' Reads the calls of the band from the log.
    ''' </summary>
    Friend Sub RefreshSheet()
        If Radio Is Nothing OrElse IsDisposed Then Exit Sub
        Try
            ShownBand = BandFor(Radio.Frequency())
            Dim sql As String = "SELECT distinct Call from dxlog where band = @band and " & Station.CurrentContest.ClaimedQSOSQLWhereString() & " order by Call"
            Dim items As New List(Of String)
            Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery(sql, New List(Of SQLiteParameter) From {New SQLiteParameter("@band", ShownBand)})
                While reader.Read()
                    items.Add(CStr(NullsOk(reader(0))))
                End While
            End Using
            Calls.BeginUpdate()
            Calls.Items.Clear()
            Calls.Items.AddRange(items.ToArray())
            Calls.EndUpdate()
            Text = "Dupe Sheet " & CStr(ShownBand) & " MHz - " & CStr(items.Count) & " calls"
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.Calls = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'Calls
        '
        Me.Calls.ColumnWidth = 90
        Me.Calls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Calls.IntegralHeight = False
        Me.Calls.MultiColumn = True
        Me.Calls.Name = "Calls"
        '
        'VisibleDupesheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 300)
        Me.Controls.Add(Me.Calls)
        Me.Name = "VisibleDupesheet"
        Me.ShowInTaskbar = False
        Me.Text = "Dupe Sheet"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Calls As System.Windows.Forms.ListBox
End Class
End Namespace
