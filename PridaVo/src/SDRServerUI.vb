' Shows one grid column per SDR held by SDRManager and keeps it current by polling. Load parses
' the command line, colors the form, adds and starts every SDR, builds the table, adopts the
' manager's UDPHandler and starts Timer1. Each column has six label rows and two button rows.
' Controls are matched to SDRs by a one-based number in their Name and a zero-based index in their
' Tag, so the column order must follow the order of SDRMgr.SDRs. Timer ticks and incoming UDP
' messages both refresh the grid through UpdateWindowControls. Closing the form stops the timer
' before closing the manager.
Imports System.IO

Public Class SDRServerUI
    ''' <summary>
    ''' Pixel width of each SDR column, its labels, and the per-SDR share of the form width.
    ''' </summary>
    Private ColumnWidth As Integer = 280
    Private WithEvents SDRMgr As New SDRManager
    Private IsServerGC = System.Runtime.GCSettings.IsServerGC
    Private IsStarted As Boolean = False
    ''' <summary>
    ''' Set by /STARTALL or /DLLNAME; makes the first timer tick call SetParms on every SDR.
    ''' </summary>
    Private IsStartAll As Boolean = False
    ''' <summary>
    ''' Declared WithEvents, so the UDPMessage handler follows it when Load swaps in the manager's
    ''' listener.
    ''' </summary>
    Public WithEvents UDPListener As New UDPHandler

    Private Sub SDRServerUI_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Set before ParseCommandLine, whose error box uses MainWindow as its owner.
        MainWindow = Me

        Try
            ' Runs before the SDRs start and before the first tick, so IsStartAll, SDRRadioNr and
            ' the other shared values are already set when they are read.
            ParseCommandLine()
            ' The table stays hidden while it is built; SDRServerUI_ResizeEnd makes it visible
            ' again.
            SDRTLP.Visible = False
            Me.Text = AppInfo()
            SetColors(Me, UIBackgroundColor)
            MenuStrip1.BackColor = UIBackgroundColor
            For Each ToolStripMenuItem1 As ToolStripMenuItem In MenuStrip1.Items
                SetColors(ToolStripMenuItem1, UIBackgroundColor)
            Next
            ' SDRs must be added before SetUpTLP, because the layout is sized from SDRs.Count.
            SDRMgr.AddAllSDRs()
            SetUpTLP()
            SDRMgr.StartAllSDRs()
            ' From here on, the Address labels show the manager's listener port and UDP events
            ' come from that listener.
            UDPListener = SDRMgr.UDPListener
            Timer1.Start()
            ' With no SDRs, the window closes right after loading (queued: Mono refuses Close
            ' inside Load).
            If SDRMgr.SDRs.Count = 0 Then
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            End If


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
    Private Sub SetUpTLP()
        Try
            SDRTLP.Left = 10
            Me.WindowState = FormWindowState.Normal
            SDRTLP.ColumnStyles(0).Width = 150.0F
            ' The client area needs the table height, the menu height and a 10-pixel margin; the
            ' window frame is then added on top.
            Me.Height = 10 + SDRTLP.Height + Me.Height - Me.ClientSize.Height + MenuStrip1.Height
            ' For example, with 3 SDRs: 280 * 3 + 150 = 990 pixels.
            Me.Width = (ColumnWidth * SDRMgr.SDRs.Count) + SDRTLP.ColumnStyles(0).Width
            SDRTLP.Width = Me.ClientSize.Width - 20

            For Each anSDR As SDRServer In SDRMgr.SDRs
                AddSDRControls(anSDR)
            Next

            Dim i As Integer
            i = 0


            ' Column 0 (150 wide) holds no SDR, so only columns 1 and up get ColumnWidth.
            For i = 1 To SDRMgr.SDRs.Count - 1
                SDRTLP.ColumnStyles(i).Width = ColumnWidth
            Next
            ' One column per SDR plus the leading column 0.
            SDRTLP.ColumnCount = SDRMgr.SDRs.Count + 1
            SDRTLP.RowCount += 1
            ' Starts minimized; UpdateWindowControls skips label updates until the window is
            ' restored.
            Me.WindowState = FormWindowState.Minimized

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub AddSDRControls(ByVal sdr As SDRServer)
        ' Static, so the count keeps going across calls: the first SDR gets column 1, the second
        ' gets column 2, and so on. This matches the counter i in UpdateWindowControls.
        Static z As Integer = 0

        Try

            z += 1
            SDRTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, ColumnWidth))
            ' Rows 0 to 5 hold status labels; rows 6 and 7 below hold the two buttons.
            For i As Integer = 0 To 5
                AddLabel(sdr, z, i)
            Next i
            AddButton(sdr, z, 6)
            AddButton(sdr, z, 7)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub AddLabel(ByVal sdr As SDRServer, ByVal col As Integer, ByVal row As Integer)
        Dim aLabel As New Label

        Try
            With aLabel
                .TextAlign = ContentAlignment.MiddleCenter
                .Visible = True
                .Width = ColumnWidth
                .Font = UILabelFont
                .Dock = DockStyle.Fill
                ' The Tag holds the zero-based SDR index read by the click handlers, while the
                ' Name ends in the one-based column number.
                .Tag = (col - 1).ToString
                Select Case row

                    Case 0
                        .Font = New Font("Arial", 8)
                        .Padding = New Padding(0, 0, 0, 0)
                        .Margin = New Padding(0, 0, 0, 0)
                        .Name = "DLLFN" & col
                        .AutoSize = False
                        .Size = New Size(ColumnWidth, 30)
                        .Anchor = AnchorStyles.None
                        .Text = Path.GetFileNameWithoutExtension(sdr.DLLFilename)
                        .TextAlign = ContentAlignment.BottomCenter

                    Case 1
                        .Name = "Address" & col
                        .Text = sdr.Owner & " (" & UDPListener.ReceivePort & ")"

                    Case 2
                        .Name = "SampRate" & col
                        .Text = sdr.SampleFrequency

                    Case 3
                        .Name = "Frequency" & col
                        ' Shown in thousands with three decimals, for example 14050000 becomes
                        ' 14,050.000 in an en-US culture.
                        .Text = (sdr.Frequency / 1000.0).ToString("N3")

                    Case 4
                        .Name = "ZoomIndex" & col
                        .Text = sdr.ExtIOZoomFactor

                    Case 5
                        .Name = "BuffRecd" & col.ToString
                        .Text = sdr.TotalBuffersReceived

                End Select
            End With

            SDRTLP.Controls.Add(aLabel, col, row)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub AddButton(ByVal sdr As SDRServer, ByVal col As Integer, ByVal row As Integer)
        Dim aButton As New Button
        Try
            With aButton
                .TextAlign = ContentAlignment.MiddleCenter
                .Visible = True
                .Font = UIButtonFont
                ' Row 6 is the Start button; any other row gets the UI toggle button.
                If row = 6 Then
                    .Name = "StartSDR" & col
                    .Text = "Start SDR"
                    AddHandler aButton.Click, AddressOf StartButton_Click
                Else
                    .Name = "Open/Close UI" & col
                    ' These DLL families get the label "Open UI"; all others get "Open/Close UI".
                    If StartsWithAnyMarker(sdr.DLLFilename, {"Native_SDRplay_RSP1A", "RSP1A", "RSP1"}) OrElse
                    StartsWithAnyMarker(sdr.DLLFilename, {"Native_SDRplay_RSPduo", "RSPduo"}) OrElse
                    StartsWithAnyMarker(sdr.DLLFilename, {"Native_AirspyHF", "AirspyHF"}) Then
                        .Text = "Open UI"
                    Else
                        .Text = "Open/Close UI"
                    End If
                    AddHandler aButton.Click, AddressOf OpenUIButton_Click
                End If
                .Tag = (col - 1).ToString
                .AutoSize = True
                .Anchor = AnchorStyles.None
            End With
            SDRTLP.Controls.Add(aButton, col, row)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub StartButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' Val turns the Tag string back into the SDR index. The fixed values here match the
            ' start-all pass in Timer1_Tick, except that the radio number is 1 instead of
            ' SDRRadioNr.
            SDRMgr.SDRs.Item(Val(sender.tag)).SetParms(SDRMgr.SDRs.Item(Val(sender.tag)).DLLFilename, 14050000, 1, 16384, 1024, False, False, 255, "127.0.0.1", 0)
            ' Refreshes the button states right away instead of waiting for the next tick.
            Timer1_Tick(sender, e)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub OpenUIButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            SDRMgr.SDRs.Item(Val(sender.tag)).HideShowGUI()
            Timer1_Tick(sender, e)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Static and set False after one pass, so the start-all SetParms runs only once per form
        ' lifetime.
        Static NeedToClear As Boolean = True
        Try
            ' The timer stays stopped while SetParms and the refresh run, then restarts at the end
            ' of the pass.
            Timer1.Stop()
            If IsStartAll AndAlso NeedToClear = True Then
                For Each sdr As SDRServer In SDRMgr.SDRs
                    sdr.SetParms(sdr.DLLFilename, 14050000, SDRRadioNr, 16384, 1024, False, False, 255, "127.0.0.1", 0)
                Next
                NeedToClear = False
            End If
            UpdateWindowControls()
            Timer1.Start()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Pairs each SDR, in list order, with the controls whose Name ends in the counter i. It scans
    ''' every control in the table once per SDR.
    ''' </summary>
    Public Sub UpdateWindowControls()
        Dim i As Integer

        Try
            ' Exit Sub sits inside the Try, so the Finally still runs and restarts Timer1; polling
            ' goes on while the window is minimized.
            If Me.WindowState = FormWindowState.Minimized Then
                Exit Sub
            End If
            Timer1.Stop()
            i = 1
            Me.SuspendLayout()
            For Each sdr As SDRServer In SDRMgr.SDRs
                For Each aControl In SDRTLP.Controls
                    If TypeOf aControl Is Label Then
                        Select Case aControl.name
                            Case "DLLFN" & i.ToString
                                ' Strips a leading ".\" so a relative DLL path is shown without
                                ' it.
                                If sdr.DLLFilename.Substring(0, 2) = ".\" Then
                                    aControl.text = sdr.DLLFilename.Substring(2)
                                Else
                                    aControl.text = sdr.DLLFilename

                                End If
                            Case "Address" & i.ToString
                                aControl.text = sdr.Owner & " (" & UDPListener.ReceivePort & ")"
                            Case "BuffRecd" & i.ToString
                                aControl.text = sdr.TotalBuffersReceived.ToString
                            Case "SampRate" & i.ToString
                                aControl.Text = sdr.SampleFrequency
                            Case "Frequency" & i.ToString
                                ' Unlike AddLabel, this uses the default number format, not N3.
                                aControl.Text = (sdr.Frequency / 1000.0).ToString
                            Case "ZoomIndex" & i.ToString
                                aControl.Text = sdr.ExtIOZoomFactor
                        End Select
                    End If
                    Select Case aControl.name
                        Case "StartSDR" & i.ToString
                            ' Start is enabled only when the hardware is open, not yet started,
                            ' and its GUI is closed.
                            aControl.enabled = sdr.anExtIO.IsHardwareOpen AndAlso Not sdr.anExtIO.IsHardwareStarted AndAlso Not sdr.IsGUIOpen
                        Case "Open/Close UI" & i.ToString
                            ' The UI toggle is enabled once the hardware is started, or while the
                            ' GUI is already open so it can still be closed.
                            aControl.enabled = sdr.anExtIO.IsHardwareStarted OrElse sdr.IsGUIOpen
                    End Select
                Next
                i += 1
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' Always resumes layout and restarts the timer, even after an exception or the early
            ' exit.
            Me.ResumeLayout()
            Timer1.Start()
        End Try
    End Sub

    Private Sub SDRServerUI_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Timer1.Stop()
            ' The timer is stopped first so no tick can read SDRs while the manager closes them.
            SDRMgr.Close()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub HelpTextBox()
        ' Shown when the menu strip is clicked; MB_Topmost is passed as a MessageBoxOptions value
        ' to keep the box on top.
        MessageBox.Show(Me, "First time use:" + vbCrLf + "1. In the Spectrum setup dialog, " &
                        "select 'CYRETEC SDR Server'" + vbCrLf + "2. If serving more than one SDR with CYRETEC SDR " &
                        "Server, they will need separate UDP ports.   These should be assigned automatically." + vbCrLf + "3. The source will have " &
                        "the same name as the dll that is controlling the spectrum. ",
                        "Setup Instructions", MessageBoxButtons.OK, MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1, CType(MB_Topmost, MessageBoxOptions))

    End Sub

    Private Sub MenuStrip1_Click(sender As Object, e As EventArgs) Handles MenuStrip1.Click
        HelpTextBox()

    End Sub


    Private Sub UDPListener_UDPMessage(Freq As Double, RadioNr As Integer, Frequencybins As Integer, DLLName As String, DisplayBins As Integer, ZoomIn As Boolean, ZoomOut As Boolean, RefLevel As Integer, IPAddr As String, Zoomindex As Integer) Handles UDPListener.UDPMessage
        ' All message fields are ignored; the handler only asks for a grid refresh, calling
        ' UpdateWindowControls by name through GenericInvoker.
        GenericInvoker(Me, "UpdateWindowControls")

    End Sub

    ''' <summary>
    ''' Colors this control, then recurses only into children that have children of their own; a
    ''' child with no children is not assigned the color in this loop.
    ''' </summary>
    Private Sub SetColors(ByVal aControl As Control, ByVal aColor As Color)
        Try
            aControl.BackColor = aColor
            For Each i As Control In aControl.Controls
                If i.Controls.Count > 0 Then
                    SetColors(i, aColor)
                End If
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Menu overload: colors the item and only its direct drop-down items, one level deep.
    ''' </summary>
    Friend Sub SetColors(ByVal aMenu As ToolStripMenuItem, ByVal aColor As Color)
        Try
            aMenu.BackColor = aColor
            For Each i In aMenu.DropDownItems
                i.backcolor = aColor
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SDRServerUI_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        ' Focus reuses the resize logic, which also re-shows the table.
        SDRServerUI_ResizeEnd(Me, New EventArgs)

    End Sub

    Private Sub SDRServerUI_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If WindowState <> FormWindowState.Minimized Then
            Try
                SDRTLP.Visible = False
                Me.SuspendLayout()
                ' Unlike SetUpTLP, this adds no 10-pixel margin, and the width uses a fixed 200
                ' for column 0; for example, 2 SDRs give 280 * 2 + 200 = 760.
                Me.Height = SDRTLP.Height + Me.Height - Me.ClientSize.Height + MenuStrip1.Height
                Me.Width = ColumnWidth * SDRMgr.SDRs.Count + 200
                SDRTLP.Width = Me.ClientSize.Width - 20


            Catch ex As Exception
                HandleError(ex, "", "", "")

            Finally
                Me.ResumeLayout()
                SDRTLP.Visible = True
            End Try
        End If
    End Sub

    Private Sub ParseCommandLine()
        Dim Args As String() = System.Environment.GetCommandLineArgs()
        ' Starts at 1 because element 0 is the program path.
        For i As Integer = 1 To Args.Count - 1
            ' Upper-cased here, so stored values such as StartDLLName are upper-case. For example,
            ' /DLLName:foo stores FOO.
            Dim arg1 As String = Args(i).ToUpper
            Select Case True
                Case arg1.StartsWith("/STARTALL", StringComparison.InvariantCultureIgnoreCase)
                    IsStartAll = True

                Case arg1.StartsWith("/DLLNAME", StringComparison.InvariantCultureIgnoreCase)
                    Dim arg2 As String() = arg1.Split(CType(":", Char))
                    ' Naming a DLL also turns on start-all.
                    IsStartAll = True
                    SharedCode.StartDLLName = arg2(1)
                Case arg1.StartsWith("/RADIONR", StringComparison.InvariantCultureIgnoreCase)
                    SharedCode.SDRRadioNr = arg1.Split(CType(":", Char))(1)
                Case arg1.StartsWith("/PORT", StringComparison.InvariantCultureIgnoreCase)
                    Dim arg2 As String() = arg1.Split(CType(":", Char))
                    ' The port is taken only when the argument splits into exactly two parts, such
                    ' as /PORT:5000.
                    If arg2.Count = 2 Then
                        SharedCode.PassedPort = arg2(1)
                        UDPListener.ReceivePort = SharedCode.PassedPort
                    End If
                Case Else
                    ' After this message the form closes, but the loop still goes on to the
                    ' remaining arguments.
                    MessageBox.Show(MainWindow, "Unknown argument: " & arg1 & vbCrLf & vbCrLf & "Format is PridaVo.exe /DLLName:dllname /Port:nnnn /RadioNr:n", "Invalid argument(s)", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, CType(MB_Topmost, MessageBoxOptions))
                    Me.Close()
            End Select
        Next
    End Sub

    Private Sub SDRServerUI_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Cleared so that nothing keeps using the closed form as the main window.
        MainWindow = Nothing
    End Sub

    Private Sub SDRMgr_Shutdown(anStr As String) Handles SDRMgr.Shutdown
        ' Closes whether OK or Cancel is chosen.
        MessageBox.Show(Me, anStr & vbCrLf & " - SDRServer is Exiting", _
        "SDR Server Runtime Error", MessageBoxButtons.OKCancel, MessageBoxIcon.Stop)
        Me.Close()
    End Sub
End Class
