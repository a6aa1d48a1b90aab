Imports System.Data.SQLite
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The entry window's own jobs as the keys and buttons start them: logging, dupe check, messages,
''' recording, run/S&amp;P, wipe/note/undelete, operator, CW speed, spots, lookups.
''' </summary>
<Collection("Logger")>
Public Class EntryJobsTests
    Implements IDisposable
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow
    ''' <summary>The frequencies of the bandmap's CQ marks before the test.</summary>
    Private ReadOnly cqMarksBefore As List(Of Double)

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
        cqMarksBefore = logger.OnUi(Function() PacketManager.AllSpots().Where(Function(ps) ps.IsCQ()).Select(Function(ps) ps.Freq).ToList)
    End Sub

    ''' <summary>
    ''' The CQ marks the test made (a run click or a CQ marks the radio's frequency) are taken off,
    ''' and the window takes the mode the radio poll gives it: on a mark the poll (each second) keeps
    ''' it running, which the search-and-pounce tests that come later, in any class, do not expect.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        logger.OnUi(Sub()
                        For Each ps In PacketManager.AllSpots().Where(Function(s) s.IsCQ() AndAlso Not cqMarksBefore.Contains(s.Freq)).ToList
                            PacketManager.DeleteSpot(ps.CallSign, ps.Freq)
                        Next
                        w.SetRunBox()
                    End Sub)
    End Sub

    Private Function Ctl(Of T As Control)(ByVal name As String) As T
        Return CType(w.Controls.Find(name, True).Single, T)
    End Function

    Private Sub Key(ByVal k As Keys)
        logger.OnUi(Sub() w.EntryWindow_KeyDown(w, New KeyEventArgs(k)))
    End Sub

    ''' <summary>
    ''' Presses the key and tells whether a message plays, in the same turn of the window's thread:
    ''' on a loaded machine a short message can be over before the test's thread runs again.
    ''' </summary>
    Private Function KeyPlays(ByVal k As Keys) As Boolean
        Return logger.OnUi(Function()
                               w.EntryWindow_KeyDown(w, New KeyEventArgs(k))
                               Return NAudioPlayer.IsNAudioPlaying
                           End Function)
    End Function

    Private Sub LogCall(ByVal aCall As String)
        logger.OnUi(Sub() w.CallSign.Text = aCall)
        Key(Keys.Return)
    End Sub

    Private Function Rows(ByVal where As String, ParamArray values() As Object) As List(Of Object())
        Dim p As New List(Of SQLiteParameter)
        For i As Integer = 0 To values.Length - 1
            p.Add(New SQLiteParameter("@p" & i, values(i)))
        Next
        Dim result As New List(Of Object())
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select Call, ContestNr, Comment, Operator from DXLOG where " & where, p)
            While rdr.Read()
                result.Add({rdr(0), rdr(1), rdr(2), rdr(3)})
            End While
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Runs the action with the text typed into the first modal window that asks for one, as
    ''' the start-up answerer presses its accept button.
    ''' </summary>
    Private Sub WithTyped(ByVal text As String, ByVal action As Action)
        logger.TypedAnswer = text
        logger.OnUi(action)
        Assert.True(logger.TypedAnswer Is Nothing, "no window asked for the text")
    End Sub

    <Fact>
    Public Sub LoggingAContactWritesItsTransactionLineAndTheNewCountToTheStatusBar()
        ' The status bar's score breakdown starts with the valid contacts of the contest.
        Dim validQs = Function() CInt(Val(logger.OnUi(Function() Ctl(Of StatusStrip)("StatusStrip1").Items(1).Text)))
        Dim before As Integer = validQs()
        LogCall("K4ENT")
        Dim nr As Integer = Station.CurrentContestInstance.ContestNR
        Assert.Single(Rows("Call = @p0 and ContestNr = @p1", "K4ENT", nr))
        Assert.Equal(before + 1, validQs())
        ' The transaction log lies in its own folder, named after the log file and contest.
        Dim trn As String = SharedCode.FilePathMgr.TransactionLog.FilePath
        Assert.Equal(SharedCode.FilePathMgr.FolderPathUserTransactionLogs, Path.GetDirectoryName(trn))
        Assert.Equal(IO.Path.GetFileName(DXLogDb.FileName) & " - DX - 1900-01-01 - " & nr & ".TRN", Path.GetFileName(trn))
        Assert.Contains(File.ReadAllLines(trn), Function(l) l.StartsWith("QSO%") AndAlso l.Contains("%K4ENT%"))
    End Sub

    <Fact>
    Public Sub ACallAlreadyLoggedShowsAsADupeWhileTyped()
        LogCall("K4DUP")
        ' The dupe check looks at contacts logged before the second ahead of the one typed.
        Thread.Sleep(2100)
        Dim dupe As Label = logger.OnUi(Function() Ctl(Of Label)("lbl_Dupe"))
        Try
            logger.OnUi(Sub() w.CallSign.Text = "K4DUP")
            Assert.True(logger.OnUi(Function() dupe.Visible))
            Assert.Equal(AppStyles.DupeColor, logger.OnUi(Function() w.CallSign.ForeColor))
            logger.OnUi(Sub() w.CallSign.Text = "K4DUQ")
            Assert.False(logger.OnUi(Function() dupe.Visible))
        Finally
            logger.OnUi(Sub() w.CallSign.Text = "")
        End Try
    End Sub

    ''' <summary>A second of silence as a wav file.</summary>
    Private Shared Sub WriteSilence(ByVal fileName As String)
        Using writer As New NAudio.Wave.WaveFileWriter(fileName, New NAudio.Wave.WaveFormat(8000, 16, 1))
            writer.Write(New Byte(15999) {}, 0, 16000)
        End Using
    End Sub

    <Fact>
    Public Sub F1InVoiceModePlaysTheCQWaveOnTheSoundOutput()
        ' The program sends voice messages in capitals.
        Dim wav As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserWav, "CQ.WAV")
        WriteSilence(wav)
        Dim labels As New List(Of String)
        Dim h As StationClass.AudioPlayerMessageArrivedEventHandler = Sub(s, c) labels.Add(s)
        AddHandler Station.AudioPlayerMessageArrived, h
        Try
            Assert.Equal("USB", logger.OnUi(Function() ModeClass.ContactMode(1)))
            Assert.True(KeyPlays(Keys.F1), "nothing plays")
            Assert.NotEmpty(labels)
        Finally
            RemoveHandler Station.AudioPlayerMessageArrived, h
            ' Escape stops the message, and the window sends again.
            Key(Keys.Escape)
            Assert.True(logger.WaitFor(Function() Not IsSending AndAlso Not NAudioPlayer.IsNAudioPlaying), "still sending")
            File.Delete(wav)
        End Try
    End Sub

    <Fact>
    Public Sub CtrlShiftF3RecordsTheTUMessageUntilPressedAgainAndF3PlaysIt()
        ' The program names message files in capitals, the recording as the playback.
        Dim wav As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserWav, "TU.WAV")
        File.Delete(wav)
        Try
            Key(Keys.F3 Or Keys.Control Or Keys.Shift)
            Assert.True(NAudioPlayer.IsNaudioRecording)
            Thread.Sleep(500)
            Key(Keys.F3 Or Keys.Control Or Keys.Shift)
            Assert.False(NAudioPlayer.IsNaudioRecording)
            Using reader As New NAudio.Wave.WaveFileReader(wav)
                Assert.True(reader.TotalTime.TotalMilliseconds >= 300, "recorded " & reader.TotalTime.ToString)
            End Using
            Assert.True(KeyPlays(Keys.F3), "the recorded message does not play")
        Finally
            Key(Keys.Escape)
            logger.WaitFor(Function() Not IsSending AndAlso Not NAudioPlayer.IsNAudioPlaying)
            File.Delete(wav)
        End Try
    End Sub

    <Fact>
    Public Sub RunAndSearchAndPounceCQRepeatAndDuelingCQs()
        Dim runBox As CheckBox = logger.OnUi(Function() Ctl(Of CheckBox)("RunBox"))
        Dim wasRun As Boolean = logger.OnUi(Function() runBox.Checked)
        Dim wasRepeat As Boolean = IsCQRepeat
        Try
            ' Each click is looked at in the same turn of the window's thread: the radio poll (each
            ' second) puts the window back to running on the CQ frequency the run click marked.
            Assert.True(logger.OnUi(Function()
                                        Ctl(Of RadioButton)("btnRun").PerformClick()
                                        Return runBox.Checked
                                    End Function))
            Assert.False(logger.OnUi(Function()
                                         Ctl(Of RadioButton)("btnSP").PerformClick()
                                         Return runBox.Checked
                                     End Function), "run")

            ' Alt+R turns CQ repeat on; dueling CQs then turns it off again.
            If IsCQRepeat Then Key(Keys.R Or Keys.Alt)
            Key(Keys.R Or Keys.Alt)
            Assert.True(IsCQRepeat)
            Assert.Equal("R", logger.OnUi(Function() Ctl(Of Label)("RepeatMode").Text))
            Key(Keys.B Or Keys.Control)
            Assert.True(IsDuelingCQs)
            Assert.False(IsCQRepeat, "repeat")
            Key(Keys.B Or Keys.Control)
            Assert.False(IsDuelingCQs, "dueling")
        Finally
            If IsCQRepeat <> wasRepeat Then Key(Keys.R Or Keys.Alt)
            logger.OnUi(Sub() Ctl(Of RadioButton)(If(wasRun, "btnRun", "btnSP")).PerformClick())
        End Try
    End Sub

    <Fact>
    Public Sub InSearchAndPounceATypedCallStaysOnItsFrequencyAndAMoveOfTwoKHzWipesIt()
        Dim wasRun As Boolean = logger.OnUi(Function() Ctl(Of CheckBox)("RunBox").Checked)
        Dim freq As Double = logger.OnUi(Function() Station.leftRadio.Frequency)
        Try
            ' Away from the last CQ frequency, where the window goes back to running.
            logger.OnUi(Sub() Station.leftRadio.SetFrequency(freq + 10, False, False, False, True))
            logger.OnUi(Sub() Ctl(Of RadioButton)("btnSP").PerformClick())
            logger.OnUi(Sub() w.CallSign.Text = "K4SPA")
            ' The radio reports again from the same frequency, as at each poll.
            logger.OnUi(Sub() w.RadioInterrupt())
            Assert.Equal("K4SPA", logger.OnUi(Function() w.CallSign.Text))
            logger.OnUi(Sub() Station.leftRadio.SetFrequency(freq + 12, False, False, False, True))
            Assert.Equal("", logger.OnUi(Function() w.CallSign.Text))
        Finally
            logger.OnUi(Sub()
                            Station.leftRadio.SetFrequency(freq, False, False, False, True)
                            w.CallSign.Text = ""
                            For Each ps In PacketManager.AllSpots().Where(Function(s) s.CallSign = "K4SPA").ToList
                                PacketManager.DeleteSpot(ps.CallSign, ps.Freq)
                            Next
                            Ctl(Of RadioButton)(If(wasRun, "btnRun", "btnSP")).PerformClick()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub WipeBringsBackTheWipedCallAndANoteGoesOnTheLastContact()
        logger.OnUi(Sub() w.CallSign.Text = "K4WIP")
        Key(Keys.W Or Keys.Alt)
        Assert.Equal("", logger.OnUi(Function() w.CallSign.Text))
        ' On an empty entry, wipe brings the wiped contact back.
        Key(Keys.W Or Keys.Alt)
        Assert.Equal("K4WIP", logger.OnUi(Function() w.CallSign.Text))
        Key(Keys.W Or Keys.Alt)

        LogCall("K4NOT")
        WithTyped("QSB", Sub() w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.N Or Keys.Control)))
        Assert.Equal("QSB", Rows("Call = @p0", "K4NOT").Single()(2))
    End Sub

    <Fact>
    Public Sub CtrlShiftDUndeletesTheLastDeletedContact()
        LogCall("K4DEL")
        Dim nr As Integer = Station.CurrentContestInstance.ContestNR
        ' Deleted as the log window deletes: the row moves to contest -1.
        DXLogDb.ExecuteNonQuery("Update DXLOG set ContestNr = -1 where Call = @Call", New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", "K4DEL")})
        ' The question whether to undelete is answered yes.
        Key(Keys.D Or Keys.Control Or Keys.Shift)
        Assert.Equal(CLng(nr), CLng(Rows("Call = @p0", "K4DEL").Single()(1)))
    End Sub

    <Fact>
    Public Sub CtrlOChangesTheOperatorWhoseCallTheNextContactCarries()
        Dim before As String = CurrentOperator
        Try
            WithTyped("k4opr", Sub() w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.O Or Keys.Control)))
            Assert.Equal("K4OPR", CurrentOperator)
            LogCall("K4OPQ")
            Assert.Equal("K4OPR", Rows("Call = @p0", "K4OPQ").Single()(3))
            ' A blank or too short call leaves the operator as it is.
            WithTyped("K4", Sub() w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.O Or Keys.Control)))
            Assert.Equal("K4OPR", CurrentOperator)
        Finally
            CurrentOperator = before
        End Try
    End Sub

    <Fact>
    Public Sub TheCWSpeedBoxSetsTheRadiosSpeed()
        Dim box As NumericUpDown = logger.OnUi(Function() Ctl(Of NumericUpDown)("CWSpeed"))
        Dim before As Integer = Station.ActiveRadio.CWSpeed
        Try
            logger.OnUi(Sub() box.Value = 33)
            Assert.Equal(33, CInt(Station.ActiveRadio.CWSpeed))
        Finally
            logger.OnUi(Sub() box.Value = before)
        End Try
    End Sub

    <Fact>
    Public Sub ASecondRadioPortChosenInTheConfigurerServesRadio2()
        ' Rows 7 and 8: the CW interface keeps a port bound to its COM port for the session, and the other tests use ports 1 and 2.
        Try
            logger.OnUi(Sub()
                            SaveCYRETECSetting("ComPortNum7", 45)
                            SaveCYRETECSetting("ComPortNum8", 46)
                            CYRETECPorts.GetSettings()
                            Dim cfg As New Configurer
                            cfg.Show(w)
                            For Each row As String In {"Radio 7", "Radio 8"}
                                Dim radio As ComboBox = cfg.Frame1.Controls.OfType(Of ComboBox).Single(Function(c) c.AccessibleName = row)
                                radio.SelectedIndex = radio.FindStringExact("Kenwood")
                            Next
                            cfg.cmdOk.PerformClick()
                            Assert.True(cfg.IsDisposed, "the Configurer refused two radio ports")
                            CYRETECPorts.GetSettings()
                        End Sub)
            Assert.Equal((45, 46), logger.OnUi(Function() (CInt(CYRETECPorts.RadioPortFor(1).ComPortNum), CInt(CYRETECPorts.RadioPortFor(2).ComPortNum))))
        Finally
            logger.OnUi(Sub()
                            For Each n As Integer In {7, 8}
                                SaveCYRETECSetting("ComPortNum" & n, 0)
                                SaveCYRETECSetting("RadioType" & n, 0)
                                SaveCYRETECSetting("RadioName" & n, "Manual")
                                SaveCYRETECSetting("AssociatedRadioNr" & n, 1)
                            Next
                            CYRETECPorts.GetSettings()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub MarkAndStorePutTheFrequencyAndTheCallOnTheBandmap()
        Dim spotAt = Function(prefix As String) PacketManager.AllSpots().FirstOrDefault(Function(ps) ps.CallSign.StartsWith(prefix) AndAlso ps.Freq = Station.ActiveRadio.Frequency)
        Try
            Key(Keys.M Or Keys.Alt)
            Assert.True(logger.WaitFor(Function() spotAt("Busy@") IsNot Nothing), "no mark at the frequency")
            logger.OnUi(Sub() w.CallSign.Text = "K4STO")
            Key(Keys.O Or Keys.Alt)
            Assert.True(logger.WaitFor(Function() spotAt("K4STO") IsNot Nothing), "the call was not stored")
            Assert.Equal("", logger.OnUi(Function() w.CallSign.Text))
        Finally
            logger.OnUi(Sub()
                            For Each ps In PacketManager.AllSpots().Where(Function(s) s.CallSign.StartsWith("Busy@") OrElse s.CallSign = "K4STO").ToList
                                PacketManager.DeleteSpot(ps.CallSign, ps.Freq)
                            Next
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub AnImportedCallHistoryNameFillsTheNameOfItsCall()
        Dim was As Boolean = IsCallHistoryLookup
        Dim file As String = Path.Combine(logger.UserRoot, "names.txt")
        IO.File.WriteAllText(file, "K4CHS,Joe" & vbCrLf)
        Try
            WithTyped(file, Sub() logger.MenuItem("mnu_Import_CallHistory").PerformClick())
            IsCallHistoryLookup = True
            ' Space in the call box moves on to the exchange, filling it in.
            logger.OnUi(Sub()
                            w.CallSign.Text = "K4CHS"
                            w.CallSign_KeyPress(w.CallSign, New KeyPressEventArgs(" "c))
                        End Sub)
            Assert.Equal("Joe", logger.OnUi(Function() Ctl(Of TextBox)("NameText").Text))
        Finally
            IsCallHistoryLookup = was
            Key(Keys.W Or Keys.Alt)
            AdminDb.ExecuteNonQuery("Delete from CallHist where Call = @Call", New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", "K4CHS")})
        End Try
    End Sub

    <Fact>
    Public Sub SpaceInTheCallBoxSkipsTheFilledReportsToTheFirstBoxToType()
        Try
            logger.OnUi(Sub()
                            w.CallSign.Text = "K4SPC"
                            w.CallSign_KeyPress(w.CallSign, New KeyPressEventArgs(" "c))
                        End Sub)
            ' The DX log's reports are filled in, so the cursor stands in the name box.
            Assert.Equal("59", logger.OnUi(Function() w.SNTText.Text))
            Assert.Same(w.NameText, logger.OnUi(Function() w.ActiveControl))
        Finally
            Key(Keys.W Or Keys.Alt)
        End Try
    End Sub

    <Fact>
    Public Sub CtrlQBringsBackTheLastContactAndEnterSavesTheCorrection()
        LogCall("K4QEA")
        ' Quick edit looks at contacts before the second ahead of now.
        Thread.Sleep(2100)
        Key(Keys.Q Or Keys.Control)
        Assert.Equal("K4QEA", logger.OnUi(Function() w.CallSign.Text))
        LogCall("K4QEB")
        Assert.Empty(Rows("Call = @p0", "K4QEA"))
        Assert.Single(Rows("Call = @p0", "K4QEB"))
    End Sub

    <Fact>
    Public Sub ARemappedKeyDoesWhatItsMappingSays()
        logger.OnUi(Sub() w.CallSign.Text = "K4MAP")
        Key(Keys.F9 Or Keys.Control Or Keys.Shift Or Keys.Alt)
        Assert.Equal("K4MAP", logger.OnUi(Function() w.CallSign.Text))
        AdminDb.LookupTable.InsertInto(KeyMapsName, "Ctl+Shift+Alt+F9", "Alt+W")
        Try
            logger.OnUi(Sub() w.RemapKeyCode(0, False, False, False, True))
            Key(Keys.F9 Or Keys.Control Or Keys.Shift Or Keys.Alt)
            Assert.Equal("", logger.OnUi(Function() w.CallSign.Text))
        Finally
            AdminDb.LookupTable.DeleteByTypeAndAbbreviation(KeyMapsName, "Ctl+Shift+Alt+F9")
            logger.OnUi(Sub()
                            w.RemapKeyCode(0, False, False, False, True)
                            w.CallSign.Text = ""
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub ASkedEnteredInTheSkedsWindowIsAnnouncedWhenDue()
        logger.OnUi(Sub() w.SkedsToolStripMenuItem.PerformClick())
        Dim skedsWindow As Skeds = logger.OnUi(Function() Application.OpenForms.OfType(Of Skeds).Single)
        Try
            logger.OnUi(Sub()
                            Dim entry As FlowLayoutPanel = skedsWindow.Controls.OfType(Of FlowLayoutPanel).Single
                            Dim boxes As List(Of TextBox) = entry.Controls.OfType(Of TextBox).ToList
                            boxes(0).Text = Format(SharedCode.GMTNow().AddMinutes(-1), "yyyy-MM-dd HH:mm")
                            boxes(1).Text = "K4SKD"
                            entry.Controls.OfType(Of Button).First.PerformClick()
                        End Sub)
            Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", "K4SKD")}
            Assert.Equal(1L, CLng(DXLogDb.ExecuteScalar("Select count(*) from Skeds where Call = @Call and Deleted = 0", p)))
            ' The entry window's minute check announces the sked that is due.
            logger.OnUi(Sub() w.SkedCheck())
            Assert.Contains(logger.OnUi(Function() Application.OpenForms.OfType(Of SkedNotify).Select(Function(n) n.Callsign).ToList), Function(c) c = "K4SKD")
        Finally
            logger.OnUi(Sub()
                            For Each f In Application.OpenForms.OfType(Of SkedNotify).ToList
                                f.Close()
                            Next
                            skedsWindow.Close()
                        End Sub)
            DXLogDb.ExecuteNonQuery("Delete from Skeds where Call = @Call", New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", "K4SKD")})
        End Try
    End Sub

    <Fact>
    Public Sub WithCQRepeatOnTheCQIsSentAgainAfterTheRepeatTime()
        Dim wav As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserWav, "CQ.WAV")
        WriteSilence(wav)
        Dim sent As Integer = 0
        Dim h As StationClass.AudioPlayerMessageArrivedEventHandler = Sub(s, c) sent += 1
        Dim wasTime As Integer = RepeatTime
        AddHandler Station.AudioPlayerMessageArrived, h
        Try
            If Not IsCQRepeat Then Key(Keys.R Or Keys.Alt)
            RepeatTime = 300
            Key(Keys.F1)
            Assert.True(logger.WaitFor(Function() sent >= 2), "the CQ was sent " & sent & " times")
        Finally
            RemoveHandler Station.AudioPlayerMessageArrived, h
            If IsCQRepeat Then Key(Keys.R Or Keys.Alt)
            Key(Keys.Escape)
            RepeatTime = wasTime
            logger.WaitFor(Function() Not IsSending AndAlso Not NAudioPlayer.IsNAudioPlaying AndAlso Not w.RepeatTimer.Enabled)
            File.Delete(wav)
        End Try
    End Sub

    <Fact>
    Public Sub ANewUsersFirstStartHasHisLogDatabaseCreatedAndRemembered()
        ' The start found no log database: the load had one made (the save dialog's name, answered)
        ' and the station asked for, and the name is kept for the next start.
        Assert.False(CreateNewDXLogDB)
        Assert.Equal("ham.s3db", SharedCode.FilePathMgr.DxLogDb.FileName)
        Assert.Equal("ham.s3db", GetCYRETECSetting("DXLog Name", ""))
    End Sub

    <Fact>
    Public Sub CtrlAltGStacksTheCallWhileRunningAndTheStackGivesItBack()
        Dim wasRun As Boolean = logger.OnUi(Function() Ctl(Of CheckBox)("RunBox").Checked)
        Try
            logger.OnUi(Sub() Ctl(Of RadioButton)("btnRun").PerformClick())
            logger.OnUi(Sub() w.CallSign.Text = "K4STK")
            Key(Keys.G Or Keys.Control Or Keys.Alt)
            Assert.Equal("", logger.OnUi(Function() w.CallSign.Text))
            Dim stack As CallStack = logger.OnUi(Function() Application.OpenForms.OfType(Of CallStack).Single)
            Assert.Contains("K4STK", logger.OnUi(Function() stack.Controls.OfType(Of ListBox).Single.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToList))
            ' On an empty entry the next stacked call comes back.
            logger.OnUi(Sub() w.SOCallStack())
            Assert.Equal("K4STK", logger.OnUi(Function() w.CallSign.Text))
        Finally
            logger.OnUi(Sub()
                            w.CallSign.Text = ""
                            Ctl(Of RadioButton)(If(wasRun, "btnRun", "btnSP")).PerformClick()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub AnFKeyMacroKeepsTheTextAroundItAndTheHalfOfItsRadio()
        ' The text before the macro comes again inside its first half.
        Assert.Equal("CQ CQ TEST K", logger.OnUi(Function() StringSubstitutions("CQ {FKEY(CQ TEST%QRZ)} K", "", "", "", "", "", "", "", "", RadioNr:=1)))
    End Sub

    <Fact>
    Public Sub AQuestionMarkInTheDupeCheckStandsForOneCharacterOfTheCall()
        LogCall("K4WLD")
        Dim calls As List(Of String) = logger.OnUi(Function()
                                                      Dim found As New List(Of String)
                                                      Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery(DBSupport.DupeSQL("K4?LD", True))
                                                          While rdr.Read()
                                                              found.Add(CStr(rdr("Call")))
                                                          End While
                                                      End Using
                                                      Return found
                                                  End Function)
        Assert.Contains("K4WLD", calls)
    End Sub

    <Fact>
    Public Sub AReceivedNumberTooLongForAnIntegerIsCappedAt32767()
        ' A number grabbed from a digital window is put in the box as it stands, past its length.
        Try
            logger.OnUi(Sub() Ctl(Of TextBox)("RcvNrText").Text = "99999999999")
            Assert.Equal(32767, logger.OnUi(Function() Station.CurrentContact(1).NR))
        Finally
            logger.OnUi(Sub() Ctl(Of TextBox)("RcvNrText").Text = "")
        End Try
    End Sub

    <Fact>
    Public Sub ACallColouredInADecodeWindowShowsAsADupeOnceLogged()
        ' A decode window asks for the colour of each call it shows, before and after it is logged.
        Dim colour As Func(Of Color) = Function() logger.OnUi(Function() DigitalLoggerIf.DIO_GetContactStatusColor("K4DCW", 1))
        Assert.NotEqual(AppStyles.DupeColor, colour())
        LogCall("K4DCW")
        ' The dupe check looks at contacts logged before the second ahead of the one coloured.
        Thread.Sleep(2100)
        Assert.Equal(AppStyles.DupeColor, colour())
    End Sub

    <Fact>
    Public Sub ADecodedCallLoggedWithASectionButNoZoneIsColouredOnAnotherBand()
        logger.OnUi(Sub()
                        w.CallSign.Text = "K4ZNE"
                        Ctl(Of TextBox)("SectionText").Text = "CT"
                    End Sub)
        Key(Keys.Return)
        ' A log carried over from an older program holds no zone for the contact.
        DXLogDb.ExecuteNonQuery("Update DXLOG set ZN = NULL where Call = 'K4ZNE'")
        Assert.Equal("CT", logger.OnUi(Function() DBSupport.GetColumn("K4ZNE", "Sect")))
        Dim freq As Double = logger.OnUi(Function() Station.RadioFor(1).Frequency())
        Try
            ' On another band the call is no dupe: its section and zone are looked up in the log.
            logger.OnUi(Sub() w.CallSign.Text = CStr(If(freq > 10000, 7025, 14025)))
            Key(Keys.Return)
            Assert.NotEqual(AppStyles.DupeColor, logger.OnUi(Function() DigitalLoggerIf.DIO_GetContactStatusColor("K4ZNE", 1)))
        Finally
            logger.OnUi(Sub() w.CallSign.Text = CStr(freq))
            Key(Keys.Return)
        End Try
    End Sub
End Class
