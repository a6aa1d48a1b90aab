Namespace AlleRel.Net
''' <summary>
''' Chooses the bands and modes an Available Mults and Qs window shows. The bands are the bits of
''' MultBandDisplay(inst) (see AvailableMultsAndQs.BandToMBD), the modes the bits of
''' ShowModeOption(inst) (1 CW, 2 phone, 4 RTTY, 8 PSK, 16 radio's mode, 32 contest mode; 0 all).
''' Each change is applied to the calling window at once.
''' </summary>
Public Class BandSelectionDialog
    Inherits CYRETECBaseForm

    Public CachedHandle As IntPtr
    Public callingAMQ As AvailableMultsAndQs
    Private ReadOnly inst As Integer
    Private ReadOnly BandChecks As New List(Of CheckBox)
    Private ReadOnly ModeChecks As New List(Of CheckBox)
    Private IsSetting As Boolean
    Private Shared ReadOnly ModeNames As String() = {"CW", "Phone", "RTTY", "PSK", "Radio's mode", "Contest mode"}

    Public Sub New(ByVal instance As Integer)
        inst = instance
        InitializeComponent()
        Name = "BandSelectionDialog " & CStr(instance)
        Text = "Bands and Modes " & CStr(instance)
        For i As Integer = 0 To BandButtonSelectionDialog.BandNames.Length - 1
            Dim cb As New CheckBox With {.Text = BandButtonSelectionDialog.BandNames(i), .AutoSize = True, .Tag = BandButtonSelectionDialog.BandValues(i)(0)}
            AddHandler cb.CheckedChanged, AddressOf Selection_CheckedChanged
            BandChecks.Add(cb)
            BandFlow.Controls.Add(cb)
        Next
        For i As Integer = 0 To ModeNames.Length - 1
            Dim cb As New CheckBox With {.Text = ModeNames(i), .AutoSize = True, .Tag = 1 << i}
            AddHandler cb.CheckedChanged, AddressOf Selection_CheckedChanged
            ModeChecks.Add(cb)
            ModeFlow.Controls.Add(cb)
        Next
    End Sub

    Private Sub BandSelectionDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        CachedHandle = Handle
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
        End If
        RestoreFormPosition(Me, "", "")
        RefreshAllModeSelections()
    End Sub

    Private Sub BandSelectionDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveFormPosition(Me, "", "")
    End Sub

    ''' <summary>
    ''' Sets the boxes from the window's current band and mode masks.
    ''' </summary>
    Public Sub RefreshAllModeSelections()
        IsSetting = True
        Try
            For Each cb In BandChecks
                cb.Checked = (MultBandDisplay(inst) And AvailableMultsAndQs.BandToMBD(CSng(cb.Tag))) <> 0
            Next
            For Each cb In ModeChecks
                cb.Checked = (ShowModeOption(inst) And CInt(cb.Tag)) <> 0
            Next
        Finally
            IsSetting = False
        End Try
    End Sub

    Private Sub Selection_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If IsSetting Then Exit Sub
        Dim bands As Integer = 0
        For Each cb In BandChecks
            If cb.Checked Then bands = bands Or AvailableMultsAndQs.BandToMBD(CSng(cb.Tag))
        Next
        Dim modes As Integer = 0
        For Each cb In ModeChecks
            If cb.Checked Then modes = modes Or CInt(cb.Tag)
        Next
        MultBandDisplay(inst) = bands
        ShowModeOption(inst) = modes
        If callingAMQ IsNot Nothing AndAlso Not callingAMQ.IsDisposed Then callingAMQ.Redisplay()
    End Sub

    ''' <summary>
    ''' Closes the dialog from any thread.
    ''' </summary>
    Public Sub CloseMe()
        InvokeIfRequired(Me, Sub() Close())
    End Sub

    Private Sub InitializeComponent()
        Me.BandFlow = New System.Windows.Forms.FlowLayoutPanel()
        Me.ModeFlow = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'BandFlow
        '
        Me.BandFlow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BandFlow.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.BandFlow.Name = "BandFlow"
        '
        'ModeFlow
        '
        Me.ModeFlow.Dock = System.Windows.Forms.DockStyle.Right
        Me.ModeFlow.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.ModeFlow.Name = "ModeFlow"
        Me.ModeFlow.Size = New System.Drawing.Size(110, 300)
        '
        'BandSelectionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(250, 330)
        Me.Controls.Add(Me.BandFlow)
        Me.Controls.Add(Me.ModeFlow)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "BandSelectionDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Bands and Modes"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents BandFlow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ModeFlow As System.Windows.Forms.FlowLayoutPanel
End Class
End Namespace
