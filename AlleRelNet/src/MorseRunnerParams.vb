' Sets up and launches one or two external Morse simulator processes for contest practice from a
' settings form. On load it restores the last choices from stored settings and puts the station
' call into the CQ and TU messages. It hides the start controls unless the current contest is CQWW
' CW or CQ WPX CW and SO2V is off, and it closes if the executable or its database is missing. The
' start click saves the choices, launches one process per radio, connects a runner object to each
' and sends it the settings. A timer set to the session length then offers a restart, and a stop
' event raised by the station object halts that timer.
Imports System.IO

Namespace AlleRel.Net
Public Class MorseRunnerParams
    ''' <summary>
    ''' Set only when the start click runs in runner mode; the closing handler uses it to warn that
    ''' nothing was launched.
    ''' </summary>
    Private MRStarted As Boolean
    Private tempstr As String
    ''' <summary>
    ''' Receives events from the shared station object. It is bound in Load, so the stop handler at
    ''' the end can only fire after the form has loaded.
    ''' </summary>
    Friend WithEvents stn As StationClass

    Private Sub MorseRunnerParams_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        stn = Station
        MRStarted = False

        ' Settings are stored as text, and SaveCheckBoxVar writes them as "True" or "False", so a
        ' missing key leaves the box unchecked.
        QRM.Checked = GetCYRETECSetting("MRQrm", CStr(False))
        QRN.Checked = GetCYRETECSetting("MRQrn", CStr(False))
        QSB.Checked = GetCYRETECSetting("MRQsb", CStr(False))
        Flutter.Checked = GetCYRETECSetting("MRFlutter", CStr(False))
        Lids.Checked = GetCYRETECSetting("MRLids", CStr(False))
        Mute.Checked = GetCYRETECSetting("MRMute", CStr(False))
        ' Val turns the stored text into a number; the defaults are a 10 minute session and
        ' activity 4.
        Duration.Value = Val(GetCYRETECSetting("MRDuration", CStr(10)))
        Activity.Value = Val(GetCYRETECSetting("MRActivity", CStr(4)))
        Sidetone.Text = GetCYRETECSetting("MRSidetone", "450")

        tempstr = Trim(GetCYRETECSetting("MRCQ", "CQ MYCALL"))
        ' A message ending in the token MYCALL gets the station call in place of the token. "CQ
        ' MYCALL" has 9 characters, Left keeps 3, and the result is "CQ " plus the call. The start
        ' click saves the expanded text, so the token only comes back if it is typed again.
        If Strings.Right(tempstr, 6) = "MYCALL" Then
            tempstr = Strings.Left(tempstr, Len(tempstr) - 6)
            CQmsg.Text = tempstr & Station.MyCall
        Else
            CQmsg.Text = tempstr
        End If

        tempstr = Trim(GetCYRETECSetting("MRTU", "TU MYCALL"))
        If Strings.Right(tempstr, 6) = "MYCALL" Then
            tempstr = Strings.Left(tempstr, Len(tempstr) - 6)
            TUmsg.Text = tempstr & Station.MyCall
        Else
            TUmsg.Text = tempstr
        End If

        CQWW.Visible = False
        CQWPX.Visible = False
        ' Only these two contests can be started. For any other contest the start button and
        ' Flutter box are hidden, but the form stays open.
        If Station.CurrentContest.Name = "CQWWCW" OrElse Station.CurrentContest.Name = "CQWPXCW" Then
            ' OK
        Else
            WrongContest.Text = "Current Contest Must be CQWW CW or CQ WPX CW"
            WrongContest.Visible = True
            MRStart.Visible = False
            Flutter.Visible = False
        End If

        ' SO2V blocks starting even for a supported contest, and its warning overwrites any
        ' earlier one.
        If IsSO2V Then
            WrongContest.Text = "SO2V Not Supported with MorseRunner"
            WrongContest.Visible = True
            MRStart.Visible = False
            Flutter.Visible = False
        End If

        ' The contest boxes stay hidden. Any contest other than CQWW CW, including an unsupported
        ' one, selects WPX.
        If Station.CurrentContest.Name = "CQWWCW" Then
            CQWW.Checked = True
        Else
            CQWPX.Checked = True
        End If

        ' The file checks run after the download call, so they see whatever it placed in the
        ' support folder. A missing file closes the form, which also shows the not-started
        ' warning.
        DownloadMorseRunner()

        Dim mrExeFilePath As String = FilePathMgr.FolderPathUserSupportFiles & "\" & mr_filename
        Dim mrDBFilePath = FilePathMgr.FolderPathUserSupportFiles & "\" & mrdb_filename

        If Not File.Exists(mrExeFilePath) Then
            MsgBox(mr_filename & " missing from SupportFiles folder")
            Me.Close()
            Exit Sub
        End If
        If Not File.Exists(mrDBFilePath) Then
            MsgBox(mrdb_filename & " missing from SupportFiles folder")
            Me.Close()
            Exit Sub
        End If
    End Sub

    Private Sub MRStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MRStart.Click
        Dim mrExeFilePath As String = FilePathMgr.FolderPathUserSupportFiles & "\" & mr_filename

        ' Outside runner mode nothing is saved or launched, and the form just closes.
        If IsMorseRunnerMode Then
            ' The flag is set before the launch, so a failed connection below still suppresses the
            ' closing warning. On that failure the handler exits without closing the form.
            MRStarted = True
            Transceiver1Timeout = 0
            Transceiver2Timeout = 0

            ' The choices are saved before launching, so the next Load restores them even if the
            ' launch fails.
            SaveCheckBoxVar(QRM, "MRQrm")
            SaveCheckBoxVar(QRN, "MRQrn")
            SaveCheckBoxVar(QSB, "MRQsb")
            SaveCheckBoxVar(Flutter, "MRFlutter")
            SaveCheckBoxVar(Lids, "MRLids")
            SaveCheckBoxVar(Mute, "MRMute")
            SaveCYRETECSetting("MRActivity", Activity.Value)
            SaveCYRETECSetting("MRDuration", Duration.Value)
            SaveCYRETECSetting("MRCQ", UCase(Trim(CQmsg.Text)))
            SaveCYRETECSetting("MRTU", UCase(Trim(TUmsg.Text)))
            SaveCYRETECSetting("MRSidetone", UCase(Sidetone.Text))

            Dim mrStartInfo1 As New ProcessStartInfo(mrExeFilePath, "-h -r1")
            morseRunnerProcess(1) = Process.Start(mrStartInfo1)

            MRInstance(1) = New MorseRunner(1, IntPtr.Zero) ' id of 1 is next index in array
            If MRInstance(1).InitializeConnection() = False Then
                LogError("MorseRunner 1 InitializeConnection Failed", "", False)
                MessageBox.Show("MorseRunner Start Failure", "MorseRunner Did Not Start", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' The simulator runs 2 above the active radio's CW speed, for example 30 when the
            ' radio is at 28.
            MRInstance(1).SetCWSpeed(CStr(Station.ActiveRadio.CWSpeed + 2))
            MRInstance(1).SetMyCallsign(Station.MyCall)
            MRInstance(1).SetMyCQZone(Station.CQZone.ToString)
            MRInstance(1).SetBandConditions("QRM", QRM.Checked)
            MRInstance(1).SetBandConditions("QRN", QRN.Checked)
            MRInstance(1).SetBandConditions("QSB", QSB.Checked)
            MRInstance(1).SetBandConditions("FLUTTER", Flutter.Checked)
            MRInstance(1).SetBandConditions("LIDS", Lids.Checked)
            MRInstance(1).SetContestActivity(CInt(Activity.Value))
            MRInstance(1).SetDuration(CInt(Duration.Value))
            MRInstance(1).SetPitch(Sidetone.Text)
            MRInstance(1).Mute = Mute.Checked
            ' The timer fires 2 seconds after the session ends: 10 minutes gives 10*1000*60+2000 =
            ' 602000 ms. Only this first setup arms it.
            RestartTimer.Interval = CInt(Duration.Value * 1000 * 60 + 2000)
            RestartTimer.Enabled = True
            RestartTimer.Start()

            If CQWW.Checked Then
                MRInstance(1).StartCQWW()
            Else
                MRInstance(1).StartCQWPX()
            End If

            ' A single-radio setup uses listen mode 0. With SO2R the first instance takes 1 and
            ' the second takes 2.
            If IsSO2R = False Then
                MRInstance(1).SetListenMode(0)
            Else
                MRInstance(1).SetListenMode(1)
            End If

            ' The second instance repeats the first one's setup in its own process. If its
            ' connection fails, the handler exits and instance 1 keeps running.
            If IsSO2R Then
                Dim mrStartInfo2 As New ProcessStartInfo(mrExeFilePath, "-h -r2")
                morseRunnerProcess(2) = Process.Start(mrStartInfo2)
                MRInstance(2) = New MorseRunner(2, IntPtr.Zero)
                If MRInstance(2).InitializeConnection() = False Then
                    LogError("MorseRunner 2 InitializeConnection Failed", "", False)
                    MessageBox.Show("MorseRunner 2 Start Failure", "MorseRunner 2 Did Not Start", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                MRInstance(2).SetCWSpeed(CStr(Station.ActiveRadio.CWSpeed + 2))
                MRInstance(2).SetMyCallsign(Station.MyCall)
                MRInstance(2).SetMyCQZone(Station.CQZone.ToString)
                MRInstance(2).SetBandConditions("QRM", QRM.Checked)
                MRInstance(2).SetBandConditions("QRN", QRN.Checked)
                MRInstance(2).SetBandConditions("QSB", QSB.Checked)
                MRInstance(2).SetBandConditions("FLUTTER", Flutter.Checked)
                MRInstance(2).SetBandConditions("LIDS", Lids.Checked)
                MRInstance(2).SetContestActivity(CInt(Activity.Value))
                MRInstance(2).SetDuration(CInt(Duration.Value))
                MRInstance(2).SetPitch(Sidetone.Text)
                MRInstance(2).Mute = Mute.Checked

                If CQWW.Checked Then
                    MRInstance(2).StartCQWW()
                Else
                    MRInstance(2).StartCQWPX()
                End If

                MRInstance(2).SetListenMode(2)

            End If
        End If

        Me.Close()
    End Sub

    Private Sub RestartTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestartTimer.Tick
        ' Stopping first keeps more ticks from queuing while the modal question is open.
        RestartTimer.Stop()
        If MessageBox.Show("Do you want to restart MorseRunner ?", "Restart Morse Runner", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Restarting reuses the same interval for the next session.
            RestartTimer.Start()
            If CQWW.Checked Then
                MRInstance(1).StartCQWW()
            Else
                MRInstance(1).StartCQWPX()
            End If

            If IsSO2R Then
                If CQWW.Checked Then
                    MRInstance(2).StartCQWW()
                Else
                    MRInstance(2).StartCQWPX()
                End If
            End If

        Else
            ' Declining ends the instances. The SO2R flag is read again here, so its value at this
            ' point decides whether instance 2 is ended.
            RestartTimer.Enabled = False
            MRInstance(1).SetEnd()
            If IsSO2R Then
                MRInstance(2).SetEnd()
            End If
        End If
    End Sub

    Private Sub MorseRunnerParams_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This warning also shows when Load closes the form for a missing file.
        If Not MRStarted Then
            MessageBox.Show("You are Not starting MorseRunner." & vbCrLf & "If you do Not want to use MorseRunner, then you must disable MorseRunner mode in Configurer, Other tab", "MorseRunner", MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Writes the box state as the text "True" or "False", which Load reads back into Checked.
    ''' </summary>
    Private Sub SaveCheckBoxVar(ByRef aCheckBoxControl As CheckBox, ByRef aRegString As String)

        If aCheckBoxControl.Checked Then
            SaveCYRETECSetting(aRegString, "True")
        Else
            SaveCYRETECSetting(aRegString, "False")
        End If

    End Sub

    ''' <summary>
    ''' Only halts and disables the restart timer; the running instances are not touched here.
    ''' </summary>
    Private Sub stn_StopMorseRunner() Handles stn.StopMorseRunner
        RestartTimer.[Stop]()
        RestartTimer.Enabled = False
    End Sub
End Class
End Namespace
