Imports Microsoft.VisualBasic.PowerPacks

''' <summary>
''' The main window: a compass drawn with line shapes, one heading line for each rotor (the
''' selected one red), the list of rotors with their headings, Stop, and Setup on the menu. A
''' click on the compass turns the selected rotor to that bearing.
''' </summary>
Friend Class RotorForm
    Inherits System.Windows.Forms.Form

    Private Const Radius As Integer = 90
    Private ReadOnly Center As New Point(125, 105)
    Public WithEvents MainMenu1 As MenuStrip
    Public WithEvents SetupMenu As ToolStripMenuItem
    Public WithEvents OnTopMenu As ToolStripMenuItem
    Public WithEvents ExitMenu As ToolStripMenuItem
    Public WithEvents ShapeContainer1 As ShapeContainer
    Public WithEvents RotorList As ListBox
    Public WithEvents StopButton As Button
    Public WithEvents StatusBar1 As StatusStrip
    Public WithEvents _StatusBar1_Panel1 As ToolStripStatusLabel
    Private WithEvents RefreshTimer As Timer
    Private ReadOnly listed As New List(Of Rotor)
    Private ReadOnly lines As New List(Of LineShape)
    Private ReadOnly ticks As New List(Of LineShape)

    Public Sub New()
        InitializeComponent()
        For a As Integer = 0 To 330 Step 30
            Dim s As Double = Math.Sin(a * Math.PI / 180), c As Double = Math.Cos(a * Math.PI / 180)
            ticks.Add(New LineShape With {.X1 = Center.X + CInt((Radius - 8) * s), .Y1 = Center.Y - CInt((Radius - 8) * c), .X2 = Center.X + CInt(Radius * s), .Y2 = Center.Y - CInt(Radius * c)})
        Next
        ShapeContainer1.Shapes.AddRange(ticks.ToArray())
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then DisposeShapeContainer(ShapeContainer1)
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        MainMenu1 = New MenuStrip()
        SetupMenu = New ToolStripMenuItem("&Setup")
        OnTopMenu = New ToolStripMenuItem("Always on &top")
        ExitMenu = New ToolStripMenuItem("E&xit")
        ShapeContainer1 = New ShapeContainer()
        RotorList = New ListBox()
        StopButton = New Button()
        StatusBar1 = New StatusStrip()
        _StatusBar1_Panel1 = New ToolStripStatusLabel()
        RefreshTimer = New Timer() With {.Interval = 250}
        SuspendLayout()
        MainMenu1.Items.AddRange(New ToolStripItem() {SetupMenu, OnTopMenu, ExitMenu})
        ShapeContainer1.Location = New Point(0, 24)
        ShapeContainer1.Size = New Size(250, 210)
        ShapeContainer1.Name = "ShapeContainer1"
        RotorList.Location = New Point(4, 238)
        RotorList.Size = New Size(242, 58)
        RotorList.Name = "RotorList"
        StopButton.Location = New Point(95, 300)
        StopButton.Size = New Size(60, 24)
        StopButton.Text = "Stop"
        StopButton.Name = "StopButton"
        _StatusBar1_Panel1.Spring = True
        _StatusBar1_Panel1.TextAlign = ContentAlignment.MiddleLeft
        StatusBar1.Items.Add(_StatusBar1_Panel1)
        ClientSize = New Size(250, 352)
        Controls.AddRange(New Control() {ShapeContainer1, RotorList, StopButton, StatusBar1, MainMenu1})
        MainMenuStrip = MainMenu1
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        Name = "RotorForm"
        Text = "Rotors"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Private Sub RotorForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        SetColors(Me)
        ApplyOnTop()
        RefreshTimer.Start()
        Rotors.Listen()
    End Sub

    Private Sub RotorForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        RefreshTimer.Stop()
        SaveFormPosition(Me)
        Rotors.Close()
    End Sub

    Private Sub ApplyOnTop()
        OnTopMenu.Checked = IsAlwaysOnTop
        Try
            SetTopMostWindow(Handle.ToInt32(), IsAlwaysOnTop)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            TopMost = IsAlwaysOnTop
        End Try
    End Sub

    Private Sub OnTopMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OnTopMenu.Click
        IsAlwaysOnTop = Not IsAlwaysOnTop
        WritePrivateProfileString("Settings", "AlwaysOnTop", CStr(IsAlwaysOnTop), INIFileName)
        ApplyOnTop()
    End Sub

    Private Sub SetupMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetupMenu.Click
        Using f As New Setup()
            f.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ExitMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitMenu.Click
        Close()
    End Sub

    Private Function SelectedRotor() As Rotor
        If RotorList.SelectedIndex < 0 OrElse RotorList.SelectedIndex >= listed.Count Then Return Nothing
        Return listed(RotorList.SelectedIndex)
    End Function

    Private Sub StopButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopButton.Click
        For Each r As Rotor In If(SelectedRotor() Is Nothing, listed, New List(Of Rotor) From {SelectedRotor()})
            r.StopRotor()
        Next
    End Sub

    Private Sub ShapeContainer1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ShapeContainer1.MouseDown
        IsMouseDown = True
    End Sub

    Private Sub ShapeContainer1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ShapeContainer1.MouseUp
        If Not IsMouseDown Then Exit Sub
        IsMouseDown = False
        Dim r As Rotor = SelectedRotor()
        If r Is Nothing Then
            ShowStatus("Select a rotor first")
            Exit Sub
        End If
        Dim bearing As Double = (Math.Atan2(e.X - Center.X, Center.Y - e.Y) * 180 / Math.PI + 360) Mod 360
        r.GoAzi(r.TargetFor(bearing, 0, False))
        Try
            SetFocusMain()
        Catch ex As EntryPointNotFoundException
        End Try
    End Sub

    Private Sub ShapeContainer1_ForeColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ShapeContainer1.ForeColorChanged
        For Each t As LineShape In ticks
            t.BorderColor = ShapeContainer1.ForeColor
        Next
    End Sub

    Private Sub ShapeContainer1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles ShapeContainer1.Paint
        Using p As New Pen(ShapeContainer1.ForeColor), b As New SolidBrush(ShapeContainer1.ForeColor)
            e.Graphics.DrawEllipse(p, Center.X - Radius, Center.Y - Radius, 2 * Radius, 2 * Radius)
            Dim f As Font = ShapeContainer1.Font
            e.Graphics.DrawString("N", f, b, Center.X - 5, Center.Y - Radius + 9)
            e.Graphics.DrawString("S", f, b, Center.X - 5, Center.Y + Radius - 24)
            e.Graphics.DrawString("W", f, b, Center.X - Radius + 9, Center.Y - 7)
            e.Graphics.DrawString("E", f, b, Center.X + Radius - 20, Center.Y - 7)
        End Using
    End Sub

    ''' <summary>Shows each set-up rotor's heading in the list and on the compass.</summary>
    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshTimer.Tick
        Dim active As List(Of Rotor) = Enumerable.Range(1, 16).Select(Function(i) Rotors(i)).Where(Function(r) r.RotorType > 0).ToList()
        If Not active.SequenceEqual(listed) Then
            For Each l As LineShape In lines
                ShapeContainer1.Shapes.Remove(l)
            Next
            lines.Clear()
            listed.Clear()
            listed.AddRange(active)
            RotorList.Items.Clear()
            For Each r As Rotor In listed
                RotorList.Items.Add("")
                lines.Add(New LineShape With {.X1 = Center.X, .Y1 = Center.Y, .X2 = Center.X, .Y2 = Center.Y})
                ShapeContainer1.Shapes.Add(lines.Last())
            Next
            If listed.Count > 0 Then RotorList.SelectedIndex = 0
        End If
        For k As Integer = 0 To listed.Count - 1
            Dim r As Rotor = listed(k)
            Dim heading As Single = r.Heading
            Dim text As String = "Com" & r.Index & "  " & RotorTypeName(r.RotorType) & "  " & r.Description & "  " & If(heading < 0, "?", Format(heading Mod 360, "0.0") & "°")
            If CStr(RotorList.Items(k)) <> text Then RotorList.Items(k) = text
            Dim a As Double = heading * Math.PI / 180
            lines(k).Visible = heading >= 0
            lines(k).X2 = Center.X + CInt(Radius * Math.Sin(a))
            lines(k).Y2 = Center.Y - CInt(Radius * Math.Cos(a))
            lines(k).BorderColor = If(k = RotorList.SelectedIndex, Color.Red, Color.Gray)
            lines(k).BorderWidth = If(k = RotorList.SelectedIndex, 3, 2)
        Next
    End Sub
End Class
