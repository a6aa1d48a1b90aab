Imports System.Data.SQLite
Imports System.Windows.Forms

''' <summary>The jobs of the main entry window, driven through its own handlers on its thread.</summary>
<Collection("Logger")>
Public Class EntryWindowTests
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
    End Sub

    ''' <summary>The call typed into the call box and Enter pressed (no ESM: Enter logs).</summary>
    Private Sub EnterCall(ByVal aCall As String)
        logger.OnUi(Sub()
                        w.CallSign.Text = aCall
                        w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                    End Sub)
    End Sub

    ''' <summary>The serial numbers the call was logged with in the current contest.</summary>
    Private Function SerialsOf(ByVal aCall As String) As List(Of Integer)
        Dim serials As New List(Of Integer)
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", aCall), New SQLiteParameter("@NR", Station.CurrentContestInstance.ContestNR)}
        Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select SentNr from DXLOG where Call = @Call and ContestNr = @NR", p)
            While rdr.Read()
                serials.Add(CInt(rdr("SentNr")))
            End While
        End Using
        Return serials
    End Function

    <Fact>
    Public Sub EnterInTheCallBoxLogsTheContactWithTheNextSerialNumber()
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", Station.CurrentContestInstance.ContestNR)}
        Dim last As Integer = CInt(DXLogDb.ExecuteScalar("Select ifnull(max(SentNr), 0) from DXLOG where ContestNr = @NR", p))
        EnterCall("K1ABC")
        Assert.Equal(last + 1, Assert.Single(SerialsOf("K1ABC")))
        ' The window is wiped for the next contact, which gets the next number.
        Assert.Equal("", logger.OnUi(Function() w.CallSign.Text))
        EnterCall("W1AW")
        Assert.Equal(last + 2, Assert.Single(SerialsOf("W1AW")))

        ' The contest rules refuse a call with a "?" unless forced: nothing is logged.
        EnterCall("K1A?")
        Assert.Empty(SerialsOf("K1A?"))
        Assert.Equal("K1A?", logger.OnUi(Function() w.CallSign.Text))
        logger.OnUi(Sub() w.CallSign.Text = "")
    End Sub

    <Fact>
    Public Sub TheCheckWindowListsTheMasterCallsMatchingTheCallBeingTyped()
        logger.OnUi(Sub() w.mnu_WindowCheck.PerformClick())
        Dim check As SuperCheckPartial = logger.OnUi(Function() Application.OpenForms.OfType(Of SuperCheckPartial).Single)
        Try
            logger.OnUi(Sub() w.CallSign.Text = "W1A")
            Dim results = Function() check.Controls.OfType(Of RichTextBox).Single.Text.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' The exact match first, then the call one letter off; the other master calls are too far.
            Dim expected As String() = {"W1AW", "W1MX"}
            Assert.True(logger.WaitFor(Function() results().SequenceEqual(expected)), "the check window shows: " & String.Join(" ", logger.OnUi(results)))
        Finally
            logger.OnUi(Sub()
                            w.CallSign.Text = ""
                            check.Close()
                        End Sub)
        End Try
    End Sub

    ''' <summary>A cluster line as the cluster sends it, at the given UTC time.</summary>
    Private Shared Function SpotLine(ByVal aCall As String, ByVal freq As String, ByVal at As Date) As String
        Return "DX de K1TTT-#:    " & freq & "  " & aCall & "       CW 12 dB 25 WPM CQ      " & at.ToString("HHmm") & "Z" & vbCr & vbLf
    End Function

    <Fact>
    Public Sub TheTelnetWindowTurnsSpotLinesIntoBandmapSpotsThatAgeOut()
        logger.OnUi(Sub() w.mnu_WindowTelnet.PerformClick())
        Dim telnet As TelnetClient = logger.OnUi(Function() Application.OpenForms.OfType(Of TelnetClient).Single)
        Try
            Dim now As Date = SharedCode.GMTNow()
            Dim before As Integer = PacketManager.count
            ' The lines as the cluster connection hands them to the window, in turn; an
            ' announcement is no spot.
            telnet.EnqueueReceivedPacketMessage("To ALL de K1TTT: 14025.0 is busy" & vbCr & vbLf)
            telnet.EnqueueReceivedPacketMessage(SpotLine("DL1ABC", "14025.0", now))
            telnet.EnqueueReceivedPacketMessage(SpotLine("DL2OLD", "14030.0", now.AddMinutes(-40)))
            Dim spot = Function(aCall As String) PacketManager.AllSpots().FirstOrDefault(Function(ps) ps.CallSign = aCall)
            Assert.True(logger.WaitFor(Function() spot("DL1ABC") IsNot Nothing AndAlso spot("DL2OLD") IsNot Nothing), "the spots did not reach the bandmap")
            Assert.Equal(before + 2, PacketManager.count)
            Dim ps1 As PacketSpot = spot("DL1ABC")
            Assert.Equal((14025.0, "K1TTT-#", "CW", 14.0!), (ps1.Freq, ps1.Spotter, ps1.Mode, ps1.Band))

            ' The entry window's spot timer ages spots out after MaxSpotAge minutes.
            logger.OnUi(Sub() PacketManager.DeleteOldSpots(30, False))
            Assert.Null(spot("DL2OLD"))
            Assert.NotNull(spot("DL1ABC"))
        Finally
            logger.OnUi(Sub() telnet.Close())
        End Try
    End Sub

    <Fact>
    Public Sub ASkinsColoursReachTheEntryWindowWhenTheyChange()
        Dim skin As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserSkinsAndLayouts, "TestSkin.xml")
        File.WriteAllText(skin, "<Styles><FormBackColor>#203040</FormBackColor></Styles>")
        Dim raised As Integer = 0
        Dim counter As ApplicationStyles.ColorsChangedEventHandler = Sub() raised += 1
        AddHandler AppStyles.ColorsChanged, counter
        Try
            ' A fonts-only load leaves the colours alone.
            logger.OnUi(Sub() AppStyles.LoadSkin(skin, "Fonts"))
            Assert.Equal(0, raised)
            logger.OnUi(Sub() AppStyles.LoadSkin(skin, "Colors"))
            Assert.Equal(1, raised)
            Assert.Equal(Color.FromArgb(&H20, &H30, &H40).ToArgb, logger.OnUi(Function() w.BackColor.ToArgb))
            ' The same colours again change nothing, so the windows aren't redrawn.
            logger.OnUi(Sub() AppStyles.LoadSkin(skin, "Colors"))
            Assert.Equal(1, raised)
        Finally
            RemoveHandler AppStyles.ColorsChanged, counter
        End Try
    End Sub

    <Fact>
    Public Sub TheExchangeFrameShowsTheContestsWordsOnceEachOverItsBox()
        logger.OnUi(Sub()
                        ' The DX log: its words are the frame's one caption line, no exchange label shows.
                        Dim caption As String = w.DXLOGFrame.Text
                        Dim words As String() = caption.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Assert.Equal({"Snt", "Rcv", "Name", "Comment"}, words)
                        Assert.DoesNotContain(w.DXLOGFrame.Controls.OfType(Of Label)(), Function(l) l.Visible)
                        Dim boxes As TextBox() = {w.SNTText, w.RCVText, w.NameText, w.CommentText}
                        For i As Integer = 0 To 3
                            ' Each word starts within a few pixels of its box's left edge, under the caption.
                            Dim upTo As String = caption.Substring(0, caption.IndexOf(words(i), StringComparison.Ordinal)) & words(i)
                            Dim at As Integer = 6 + TextRenderer.MeasureText(upTo, w.DXLOGFrame.Font).Width - TextRenderer.MeasureText(words(i), w.DXLOGFrame.Font).Width
                            Assert.InRange(at, boxes(i).Left - 8, boxes(i).Left + 8)
                            Assert.True(boxes(i).Top >= w.DXLOGFrame.Font.Height)
                        Next
                        ' A repaint of part of the frame (a window moved off it) draws the caption where a full one does.
                        Dim paint As Reflection.MethodInfo = GetType(GroupBoxEx).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        Dim painted = Function(clip As Rectangle) As Bitmap
                                          Dim bmp As New Bitmap(w.DXLOGFrame.Width, w.DXLOGFrame.Font.Height)
                                          Using g As Graphics = Graphics.FromImage(bmp)
                                              g.SetClip(clip)
                                              paint.Invoke(w.DXLOGFrame, {New PaintEventArgs(g, clip)})
                                          End Using
                                          Return bmp
                                      End Function
                        Dim from As Integer = boxes(0).Left + boxes(0).Width \ 2
                        Using full As Bitmap = painted(New Rectangle(0, 0, w.DXLOGFrame.Width, w.DXLOGFrame.Height)), part As Bitmap = painted(New Rectangle(from, 0, w.DXLOGFrame.Width - from, w.DXLOGFrame.Height))
                            For x As Integer = from To full.Width - 1
                                For y As Integer = 0 To full.Height - 1
                                    Assert.Equal(full.GetPixel(x, y), part.GetPixel(x, y))
                                Next
                            Next
                        End Using
                    End Sub)
    End Sub

    ''' <summary>The window's macro button of that index (the buttons are private to the window).</summary>
    Private Function SendButton(ByVal i As Integer) As Button
        Dim all As Object = GetType(EntryWindow).GetField("SendBtn", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(w)
        Return CType(all.Item(i), Button)
    End Function

    <Fact>
    Public Sub AMacroSetOfFiveKeysLeavesTheOtherButtonsBlank()
        Try
            logger.OnUi(Sub() w.LoadButtons(False, True, False))
            Assert.NotEqual("", logger.OnUi(Function() SendButton(5).Text))
            ' Each set keeps its first five keys.
            logger.OnUi(Sub()
                            For Each setName As String In {"CWBUTTON", "SSBBUTTON", "RTTYBTN"}
                                AdminDb.ExecuteNonQuery("Delete from lookup where Type = @Type and AutoNR not in (Select AutoNR from lookup where Type = @Type order by AutoNR limit 5)",
                                                        New List(Of SQLiteParameter) From {New SQLiteParameter("@Type", setName)})
                            Next
                            w.LoadButtons(False, True, False)
                        End Sub)
            Assert.NotEqual("", logger.OnUi(Function() SendButton(4).Text))
            For i As Integer = 5 To 11
                Assert.Equal("", logger.OnUi(Function() SendButton(i).Text))
                Assert.Equal("", logger.OnUi(Function() CStr(SendButton(i).Tag)))
            Next
        Finally
            logger.OnUi(Sub()
                            LoadFunctionKeyMacros()
                            w.LoadButtons(False, True, False)
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TheNeededMultsQueryLosesItsModeClauseAndKeepsItsBandClause()
        Dim sql As Object() = {"CountryPrefix = 'DL' and band = 14 and Mode = 'CW'"}
        logger.OnUi(Sub() GetType(EntryWindow).GetMethod("ShowNeededMults1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w, sql))
        Assert.Equal("CountryPrefix = 'DL' and band = 14", sql(0))
    End Sub

    <Fact>
    Public Sub TheCallsOfACheckWindowLineBeyondLine255AreFoundForYanking()
        Dim calls As List(Of CallResult) = logger.OnUi(Function()
                                                           Using tb As New RichTextBox
                                                               tb.Text = String.Join(vbLf, Enumerable.Range(0, 300).Select(Function(i) "K" & i & "AA"))
                                                               Dim state As New TextBoxYankState(tb, {New CallResult("K280AA", Byte.MaxValue)}, tb.Rtf)
                                                               Return state.GetCallsForLine(280)
                                                           End Using
                                                       End Function)
        Assert.Equal("K280AA", Assert.Single(calls).CallSign)
    End Sub

    ''' <summary>
    ''' Answers the copy's question (into the DX contest, each contest on its own, cancel) with its
    ''' second button, ahead of the start-up answerer, which presses the first.
    ''' </summary>
    Private NotInheritable Class EachContestOnItsOwn
        Implements IMessageFilter
        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            For Each box As CustomMessageBox In Application.OpenForms.OfType(Of CustomMessageBox)()
                box.AcceptButton = box.Controls.OfType(Of FlowLayoutPanel).Single.Controls.OfType(Of Button).Single(Function(b) b.DialogResult = DialogResult.No)
            Next
            Return False
        End Function
    End Class

    <Fact>
    Public Sub CopyAllContestsCopiesAContestWithoutASoapbox()
        EnterCall("K1CPA")
        Dim nr As Integer = Station.CurrentContestInstance.ContestNR
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@NR", nr)}
        Dim target As String = Path.Combine(SharedCode.FilePathMgr.FolderPathUserDatabases, "copyall-target.s3db")
        StartedLogger.CopyOfLogWithoutContacts(target)
        ' A log carried over from an older program holds no soapbox for the contest.
        DXLogDb.ExecuteNonQuery("Update ContestInstance set Soapbox = NULL where ContestNR = @NR", p)
        Dim answer As New EachContestOnItsOwn
        Try
            logger.TypedAnswer = Path.GetFileName(target)
            logger.OnUi(Sub()
                            Application.AddMessageFilter(answer)
                            logger.MenuItem("mnu_CopyAllContestsToAnotherDatabase").PerformClick()
                        End Sub)
        Finally
            logger.OnUi(Sub() Application.RemoveMessageFilter(answer))
            DXLogDb.ExecuteNonQuery("Update ContestInstance set Soapbox = '' where ContestNR = @NR", p)
        End Try
        Using conn As New SQLiteConnection("Data Source=" & target)
            conn.Open()
            Using cmd As New SQLiteCommand("Select count(*) from DXLOG where Call = 'K1CPA'", conn)
                Assert.Equal(1L, CLng(cmd.ExecuteScalar()))
            End Using
        End Using
    End Sub
End Class
