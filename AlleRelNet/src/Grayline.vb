Namespace AlleRel.Net
''' <summary>
''' World map with the night side shaded and the gray line (the day/night terminator) drawn for
''' the current UTC time, with the station's own position marked. Redrawn every minute.
''' </summary>
Public Class Grayline
    Inherits CYRETECBaseForm

    Public CachedHandle As IntPtr
    Private WorldMap As Image

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Grayline_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        CachedHandle = Handle
        GraylineForm = Me
        RestoreFormPosition(Me, "", "")
        RestoreFormSize(Me, "", "")
        Try
            If WorldMapFname <> "" AndAlso IO.File.Exists(WorldMapFname) Then WorldMap = Image.FromFile(WorldMapFname)
        Catch ex As Exception
            WorldMap = Nothing
        End Try
        MinuteTimer.Enabled = True
    End Sub

    Private Sub Grayline_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        MinuteTimer.Enabled = False
        SaveFormPosition(Me, "", "")
        SaveFormSize(Me, "", "")
        If GraylineForm Is Me Then GraylineForm = Nothing
        If WorldMap IsNot Nothing Then WorldMap.Dispose()
    End Sub

    Private Sub MinuteTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles MinuteTimer.Tick
        MapBox.Invalidate()
    End Sub

    Private Sub MapBox_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MapBox.Resize
        MapBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Sun's declination and the longitude where the sun is overhead, in degrees, for a UTC time.
    ''' </summary>
    Friend Shared Sub SubSolarPoint(ByVal utc As Date, ByRef declination As Double, ByRef longitude As Double)
        Dim dayOfYear As Double = utc.DayOfYear + (utc.Hour + utc.Minute / 60.0) / 24.0
        declination = -23.44 * Math.Cos(2 * Math.PI / 365.0 * (dayOfYear + 10))
        longitude = -15.0 * (utc.Hour + utc.Minute / 60.0 + utc.Second / 3600.0 - 12.0)
    End Sub

    ''' <summary>
    ''' Latitude of the terminator at a longitude (degrees).
    ''' </summary>
    Friend Shared Function TerminatorLatitude(ByVal lon As Double, ByVal declination As Double, ByVal sunLongitude As Double) As Double
        Dim d As Double = declination * Math.PI / 180
        If Math.Abs(d) < 0.0001 Then d = 0.0001
        Dim h As Double = (lon - sunLongitude) * Math.PI / 180
        Return Math.Atan(-Math.Cos(h) / Math.Tan(d)) * 180 / Math.PI
    End Function

    Private Sub MapBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MapBox.Paint
        Dim w As Integer = MapBox.ClientSize.Width, h As Integer = MapBox.ClientSize.Height
        If w < 2 OrElse h < 2 Then Exit Sub
        Dim g As Graphics = e.Graphics
        If WorldMap IsNot Nothing Then
            g.DrawImage(WorldMap, 0, 0, w, h)
        Else
            g.Clear(Color.SteelBlue)
        End If
        Dim decl As Double, sunLon As Double
        SubSolarPoint(GMTNow(), decl, sunLon)
        ' The night side lies toward the pole the sun does not reach.
        Dim points As New List(Of PointF)
        For x As Integer = 0 To w
            Dim lon As Double = -180 + 360.0 * x / w
            Dim lat As Double = TerminatorLatitude(lon, decl, sunLon)
            points.Add(New PointF(x, CSng((90 - lat) / 180.0 * h)))
        Next
        Dim line As PointF() = points.ToArray()
        If decl > 0 Then
            points.Add(New PointF(w, h))
            points.Add(New PointF(0, h))
        Else
            points.Add(New PointF(w, 0))
            points.Add(New PointF(0, 0))
        End If
        Using night As New SolidBrush(Color.FromArgb(110, Color.Black))
            g.FillPolygon(night, points.ToArray())
        End Using
        Using p As New Pen(Color.Gray, 2)
            g.DrawLines(p, line)
        End Using
        If Station IsNot Nothing Then
            ' The station's longitude counts west positive (LongFromGrid), the map east positive.
            Dim sx As Single = CSng((180 - Station.Longitude) / 360.0 * w)
            Dim sy As Single = CSng((90 - Station.Latitude) / 180.0 * h)
            g.FillEllipse(Brushes.Red, sx - 4, sy - 4, 8, 8)
        End If
        Text = "Gray Line  " & Format(GMTNow(), "HH:mm") & "z"
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MapBox = New System.Windows.Forms.PictureBox()
        Me.MinuteTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.MapBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MapBox
        '
        Me.MapBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MapBox.Name = "MapBox"
        '
        'MinuteTimer
        '
        Me.MinuteTimer.Interval = 60000
        '
        'Grayline
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 360)
        Me.Controls.Add(Me.MapBox)
        Me.Name = "Grayline"
        Me.ShowInTaskbar = False
        Me.Text = "Gray Line"
        CType(Me.MapBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents MapBox As System.Windows.Forms.PictureBox
    Friend WithEvents MinuteTimer As System.Windows.Forms.Timer
End Class
End Namespace
