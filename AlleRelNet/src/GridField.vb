' Shows an 18 by 18 map of two-letter grid fields (AA to RR) for the focus radio's current band
' and colours each field by its state. That state lives in the inherited Mults dictionary, keyed
' by field, whose first array element is a code: 0 (no fill), 1 (worked), -1 or -2 (spotted and
' needed, the negated spot MultCount), or -10 (expected from the lookup table). ShowMults rebuilds
' every code in a fixed order: zero, mark expected, mark logged as worked, then overlay needed
' spots. Log and spot events patch single codes in between. TLPPaint draws the result over a
' world-map background, and a click on a spotted cell tunes a radio to the spot.
Imports System.IO
Imports NorveNix
Imports AlleRel.AlleRelCommon
Imports AlleRel.SharedCode


Namespace AlleRel.Net
    Friend Class GridField : Inherits MultsByBand
        ''' <summary>
        ''' Single shared form. GetInstance creates it on demand, and FormClosing sets it back to
        ''' Nothing so the next call builds a fresh window.
        ''' </summary>
        Private Shared _instance As GridField = Nothing
        Friend GridMapLabelsListForCleanup As New SimplifiedConcurrentList(Of Label)
        Private GridMapRows As Integer
        Private GridMapColumns As Integer
        ''' <summary>
        ''' Cell sizes in pixels, set by BuildTLPs. They stay 0 until the first layout, and
        ''' MultForMouseClick divides by the size plus one, so the 0 start cannot divide by zero.
        ''' </summary>
        Private GridBoxWidth As Integer = 0
        Private GridBoxHeight As Integer = 0

        Public Shared Function GetInstance() As GridField
            If _instance Is Nothing Then
                _instance = New GridField
            End If
            Return _instance
        End Function


        ''' <summary>
        ''' Private so that GetInstance is the only way to obtain the form.
        ''' </summary>
        Private Sub New()
            MultMenuStrip.Renderer = New MyRenderer
        End Sub

        Friend Overrides Sub FormLoad()
            Name = "GridField"
            WindowName = "Grid Field - Current Band & Mode"

            ' MultType names both a property read through CallByName on Contact and PacketSpot
            ' objects and a column of the dxlog table, so it must exist under the same name in
            ' both places.
            Select Case Station.CurrentContest.Name
                Case "HAMSPIRCW", "HAMSPIRSSB", "HAMSPIRIT"
                    MultType = "MiscText"
                Case Else
                    MultType = "GridSquare"
            End Select
            ' Assigning the WithEvents Radio field hooks Radio_RadioInterrupt to the focus radio's
            ' events.
            Radio = Station.FocusRadio
            DownloadWorldMap()
        End Sub

        Friend Overrides Sub EditExpectedMultiplierListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditExpectedMultiplierListToolStripMenuItem.Click
            ' The table type is the first nine characters of MultType in upper case; for
            ' "GridSquare" that is "GRIDSQUAR". AddExpectedMults reads the same type, so entries
            ' saved here become -10 cells once ShowMults runs.
            EditALookUpTable("Enter List of Mults and Bands That You Expect to Work", Strings.Left(MultType.ToUpperInvariant(), 9), Strings.Left(MultType, 9), "Comma-delimited band list (blank for all). Use 1.8 & 3.5 for 160/80", " ", True)
            ShowMults()
            BuildTLPs()
            ShowCaption()
        End Sub

        ''' <summary>
        ''' Full rebuild. ShowMults recomputes the codes, BuildTLPs lays out and repaints the panel,
        ''' and stn_SpotsRefreshed then zeroes and recomputes the codes once more before updating
        ''' the caption.
        ''' </summary>
        Friend Overrides Sub RefreshGrids()
            Dim s As Stopwatch = Stopwatch.StartNew
            ShowMults()
            BuildTLPs()
            ShowCaption()
            stn_SpotsRefreshed()
        End Sub

        Friend Overrides Sub stn_ContactChanged(ByRef c As Contact)
            If IsCurrentBand(c.Freq) Then
                ' Only contacts with a non-empty mult value matter. A non-zero Length is read as
                ' True.
                If Strings.Left(CallByName(c, MultType, CallType.Get), 2).Length Then
                    ' A changed contact may have moved to another field. The worked marks are
                    ' cleared first, so ShowMults can set them again from the log alone, while
                    ' expected and spotted codes are left alone.
                    ResetWorkedCellsToUnworked()
                    ShowMults()
                End If
            End If
        End Sub

        ''' <summary>
        ''' A deletion can unwork a field, so the worked codes are cleared and then rebuilt from the
        ''' log query, but only when the deletion is on the band being shown.
        ''' </summary>
        Friend Overrides Sub stn_ContactDeleted(ByRef Callsign As String, ByRef Freq As Double, ByRef Mode As String)
            If IsCurrentBand(Freq) Then
                ResetWorkedCellsToUnworked()
                ShowMults()
            End If
        End Sub

        ''' <summary>
        ''' Marks the logged field worked in place, without running the log query. For example, a
        ''' contact in "FN31" on the shown band sets Mults("FN")(0) to 1. Fields that are not keys
        ''' in Mults are ignored.
        ''' </summary>
        Friend Overrides Sub stn_ContactLogged(c As Contact)
            If IsCurrentBand(c.Freq) Then
                Dim ss As String = CallByName(c, MultType, CallType.Get)
                ss = Strings.Left(ss, 2)
                If ss.Length Then
                    If Mults.Keys.Contains(ss) Then
                        ' Already worked: nothing changes, so there is no need to restart the
                        ' timer.
                        If Mults.Item(ss)(0) = 1 Then Exit Sub
                        ' Only a mode the log query (ModeSQL) counts marks the field worked.
                        If IndexforMode(c.Mode) < 0 Then Exit Sub
                        Mults.Item(ss)(0) = 1
                        TimerOn(False)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Zeroes every code and lets ShowMults rebuild expected, worked and spotted states from
        ''' scratch, so spots that are no longer listed lose their colour.
        ''' </summary>
        Friend Overrides Sub stn_SpotsRefreshed()
            For Each pair As KeyValuePair(Of String, Array) In Mults
                Mults.Item(pair.Key)(0) = 0
            Next
            ShowMults()

            ShowCaption()
        End Sub

        ''' <summary>
        ''' Handles newly arrived spots incrementally. It applies the same filters as
        ''' SetAllTelnetMults, plus a check that the spot is on the focus radio's band, all inside
        ''' one suspended layout.
        ''' </summary>
        Friend Overrides Sub stn_StationSpotted(spots As IEnumerable(Of PacketSpot))
            SharedCode.DoWhileSuspendLayout(Me, Sub()
                                                    NorveNix.SharedCode.ForEach(spots, Sub(ps)
                                                                      If ps.IsDupe Then Exit Sub
                                                                      If Strings.Right(ps.CallSign, 2) = "/B" Then Exit Sub
                                                                      If ps.IsBustedSpot() Then Exit Sub
                                                                      If ps.IsBusy Then Exit Sub
                                                                      If ps.IsMyCall Then Exit Sub
                                                                      If ps.IsMult = False Then Exit Sub
                                                                      If ps.IsWorkable = False Then Exit Sub

                                                                      ' Spots on other bands are ignored because the map
                                                                      ' only ever shows the focus radio's band.
                                                                      If BandFor(Station.FocusRadio.Frequency()) <> BandFor(ps.Freq) Then Exit Sub

                                                                      Dim MultString As String
                                                                      MultString = Strings.Left(CallByName(ps, MultType, CallType.Get), 2)

                                                                      If MultString IsNot Nothing AndAlso MultString.Length > 0 Then

                                                                          Dim changed As Boolean = False
                                                                          If Mults.Keys.Contains(MultString) AndAlso IsSameContestMode(ps.Mode) Then
                                                                              ' Codes below 1 are 0, -1, -2 or -10. A worked field
                                                                              ' (1) is never downgraded to needed, while an
                                                                              ' expected field gives way to the needed colour.
                                                                              ' With MultCount 2 the code becomes -2 and the cell
                                                                              ' uses the double-mult brush.
                                                                              If Mults.Item(MultString)(0) < 1 Then
                                                                                  Mults.Item(MultString)(0) = -1 * ps.MultCount
                                                                                  changed = True
                                                                              End If
                                                                          End If

                                                                          ' The panel is redrawn only when a code actually
                                                                          ' changed, which keeps large spot batches from
                                                                          ' repainting for each spot.
                                                                          If changed Then Me.Refresh()
                                                                      End If

                                                                  End Sub)

                                                End Sub)

        End Sub

        ''' <summary>
        ''' Click handler for a per-field Label, whose first two characters of text are the field.
        ''' It uses the same logic as TLPMouseDown, which finds the field from pixel coordinates
        ''' instead.
        ''' </summary>
        Friend Sub GridCellMouseDown(sender As Object, e As MouseEventArgs)
            Dim BoxClicked As Label = sender
            Dim ss As String = ""
            Dim PSRadio As RadioInterface


            Try
                ss = Strings.Left(BoxClicked.Text, 2)
                ss = ss.Trim
                Select Case e.Button
                    Case System.Windows.Forms.MouseButtons.Left

                        If ss.Trim.Length < 2 Then Exit Sub
                        If Not Mults.Keys.Contains(ss) Then Exit Sub
                        ' Only spotted needed fields (-1, -2) can be clicked through. Unworked,
                        ' worked and expected-only cells have no spot to tune to.
                        If Mults.Item(ss)(0) > -1 OrElse
                            Mults.Item(ss)(0) = -10 Then Exit Sub

                        ' The search first looks for a spot of this field on the active radio's
                        ' band and mode. If there is none, it falls back to the most recent spot
                        ' of the field on any band.
                        Dim m As PacketSpot = PacketManager.FindMultOnThisBand(MultType, ss, Station.ActiveRadio.Band, Station.ActiveRadio.Mode)
                        If m Is Nothing Then
                            m = PacketManager.FindLatestMult(MultType, ss)
                        End If
                        If m Is Nothing Then
                            Const SpotDelay As Integer = 2000
                            Dim cmb As New CustomMessageBox("Mult Not Found", "Couldn't find mult " & ss & " on this band ", "Ok", "", "", Me) With {.AutoCloseMsec = SpotDelay, .x = Left + Width / 2, .y = Top + Height / 2}
                            cmb.Show()
                            ShowStatus("Couldn't find mult on this band", False, False, 1, False)
                            Exit Sub
                        End If
                        ' With two radios, the spot goes to the inactive radio by default. When
                        ' the radios are on different bands, it goes to whichever radio is already
                        ' on the spot's band, so neither radio is forced to change band when one
                        ' of them matches.
                        If IsSO2R Then
                            With Station
                                PSRadio = .InActiveRadio
                                If .leftRadio.Band <> .rightRadio.Band Then
                                    If BandFor(m.Freq) = .rightRadio.Band Then PSRadio = .rightRadio
                                    If BandFor(m.Freq) = .leftRadio.Band Then PSRadio = .leftRadio
                                End If
                                PSRadio.QsyMainReceiver(m, True)
                                ' With follow-spot on, focus moves to the entry window of the
                                ' radio that was tuned, but only when the spot is on the inactive
                                ' radio's band.
                                If IsSo2rFollowSpot AndAlso BandFor(m.Freq) = .InActiveRadio.Band Then
                                    If PSRadio.RadioNr = 1 Then
                                        MainEntryWindow.SwapFocus(True, -1)
                                    Else
                                        SO2RWindow.SwapFocus(True, -1)
                                    End If
                                End If
                            End With
                        Else
                            Station.FocusRadio.QsyMainReceiver(m, True)
                        End If

                    Case System.Windows.Forms.MouseButtons.Right
                        ' A right-click only records the field. The context-menu items act on
                        ' SelectedMult.
                        SelectedMult = ss
                End Select
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Converts a pixel position inside the panel to a field. Each cell is one pixel wider and
        ''' taller than its box because of the single border. Example: with GridBoxWidth 19 and
        ''' GridBoxHeight 14, x=50 gives column 2 ("C"), and y=45 gives row 3, Chr(82-3) = "O", so
        ''' the result is "CO". Row 0 is the top and maps to "R".
        ''' </summary>
        Friend Function MultForMouseClick(ByVal x As Integer, ByVal y As Integer) As String
            Dim r As Integer = CInt(Math.Floor(y / (GridBoxHeight + 1)))
            Dim c As Integer = CInt(Math.Floor(x / (GridBoxWidth + 1)))
            Return Chr(c + 65) & Chr(82 - r)
        End Function

        Friend Sub TLPMouseDown(sender As Object, e As MouseEventArgs)
            Dim ss As String = ""
            Dim PSRadio As RadioInterface

            Try
                ' The panel receives clicks directly and the field comes from the coordinates.
                ' Everything after this point matches GridCellMouseDown.
                ss = MultForMouseClick(e.X, e.Y)
                Select Case e.Button
                    Case System.Windows.Forms.MouseButtons.Left

                        If ss.Trim.Length < 2 Then Exit Sub
                        If Not Mults.Keys.Contains(ss) Then Exit Sub
                        If Mults.Item(ss)(0) > -1 OrElse
                            Mults.Item(ss)(0) = -10 Then Exit Sub

                        Dim m As PacketSpot = PacketManager.FindMultOnThisBand(MultType, ss, Station.ActiveRadio.Band, Station.ActiveRadio.Mode)
                        If m Is Nothing Then
                            m = PacketManager.FindLatestMult(MultType, ss)
                        End If
                        If m Is Nothing Then
                            Const SpotDelay As Integer = 2000
                            Dim cmb As New CustomMessageBox("Mult Not Found", "Couldn't find mult " & ss & " on this band ", "Ok", "", "", Me) With {.AutoCloseMsec = SpotDelay, .x = Left + Width / 2, .y = Top + Height / 2}
                            cmb.Show()
                            ShowStatus("Couldn't find mult on this band", False, False, 1, False)
                            Exit Sub
                        End If
                        If IsSO2R Then
                            With Station
                                PSRadio = .InActiveRadio
                                If .leftRadio.Band <> .rightRadio.Band Then
                                    If BandFor(m.Freq) = .rightRadio.Band Then PSRadio = .rightRadio
                                    If BandFor(m.Freq) = .leftRadio.Band Then PSRadio = .leftRadio
                                End If
                                PSRadio.QsyMainReceiver(m, True)
                                If IsSo2rFollowSpot AndAlso BandFor(m.Freq) = .InActiveRadio.Band Then
                                    If PSRadio.RadioNr = 1 Then
                                        MainEntryWindow.SwapFocus(True, -1)
                                    Else
                                        SO2RWindow.SwapFocus(True, -1)
                                    End If
                                End If
                            End With
                        Else
                            Station.FocusRadio.QsyMainReceiver(m, True)
                        End If

                    Case System.Windows.Forms.MouseButtons.Right
                        SelectedMult = ss
                End Select
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Empty overrides. This view keeps no per-label list and needs no sorting, since cell
        ''' positions follow from the field letters.
        ''' </summary>
        Friend Overrides Sub ReadLabels()
        End Sub

        Friend Overrides Sub SortMultList()
        End Sub

        Friend Overrides Sub ReShowMultsTimer_Tick(sender As Object, e As EventArgs) Handles ReshowMultsTimer.Tick
            ' Runs once per trigger. The timer disables itself and sets a short 100 ms interval
            ' for the next time it is enabled.
            ReshowMultsTimer.Enabled = False
            ReshowMultsTimer.Interval = 100

            SharedCode.DoWhileSuspendLayoutAndDrawing(Me, Sub()
                                                              ReadLabels()
                                                              ShowMults()
                                                              BuildTLPs()

                                                          End Sub)
        End Sub

        Friend Overrides Sub SetContextMenuVisibility()
            ' Calls Worked needs a field picked by right-click. The menu items hidden below are
            ' not offered in this view.
            ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
            ShowBeamHeadingToGridMenuItem.Visible = True
            ShowBeamHeadingToGridMenuItem.Enabled = True

            SetBandsModesToBeDisplayedToolStripMenuItem.Visible = False
            ShowOnlyExpectedMultsToolStripMenuItem.Visible = False
            SetGridSqMapCenterToolStripMenuItem.Visible = False
            SetRoverQTHToolStripMenuItem.Visible = False
            ShowZonesCountriesToolStripMenuItem.Visible = False
        End Sub

        Private Sub GridSquareMults_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyClass.FormClosing
            _instance = Nothing
        End Sub

        Private Sub SetRoverQTHToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetRoverQTHToolStripMenuItem.Click
            Station.RoverQTH = SelectedMult
            Station.GridSquare = SelectedMult
            Station.Latitude = LatFromGrid(SelectedMult)
            Station.Longitude = LongFromGrid(SelectedMult)
            Station.ToRow()
            PacketManager.ReSpotAll()
        End Sub


        ''' <summary>
        ''' Rebuilds every cell code for the focus radio's band. The order decides precedence.
        ''' Logged fields (1) overwrite expected ones (-10), and SetAllTelnetMults only changes
        ''' codes below 1, so spots can override expected cells but never worked ones.
        ''' </summary>
        Friend Overrides Sub ShowMults()
            ' Re-entry guard. DoEvents and ReleaseControl can let another event call ShowMults
            ' while the reader loop is still running, and this flag makes that nested call return
            ' at once. Finally always clears it.
            Static ShowMultsBusy As Boolean = False
            Dim cnt As Integer
            Const GiveWindowTimeEvery As Integer = 100

            ' Nothing is done before BuildGridFieldTLP has created the panel and filled Mults.
            If UBound(Panels) = -1 Then Exit Sub
            If ShowMultsBusy Then Exit Sub
            ShowMultsBusy = True

            Try
                ReleaseControl("NotCW", False)

                For Each pair As KeyValuePair(Of String, Array) In Mults
                    pair.Value(0) = 0
                Next

                AddExpectedMults()


                ' DISTINCT over field, band and mode lets each locator appear once per band and
                ' mode. The claimed-QSO filter, the current band and the mode clause are appended
                ' to this query.
                Dim SQLQuery As String = String.Format("SELECT distinct {0}, band, mode from dxlog where {0} <> '' and ", MultType)


                SQLQuery &= Station.CurrentContest.ClaimedQSOSQLWhereString()
                SQLQuery &= " and band = " & uNum(BandFor(Station.FocusRadio.Frequency()))
                SQLQuery &= ModeSQL()
                SQLQuery &= " Order by " & MultType

                Using Reader As SQLite.SQLiteDataReader = DXLogDb.ExecuteQuery(SQLQuery)
                    While Reader.Read
                        If Trim(NullsOk(Reader.Item(0))).Length Then
                            ' The field is the locator's first two characters ("FN31" is field "FN").
                            If Mults.Keys.Contains(Strings.Left(CStr(Reader.Item(0)), 2)) Then
                                Mults.Item(Strings.Left(CStr(Reader.Item(0)), 2))(0) = 1
                            End If
                            cnt += 1
                            ' Every 100 non-empty rows, pending window messages are processed so
                            ' that long logs do not freeze the form.
                            If cnt Mod GiveWindowTimeEvery = 0 Then
                                Application.DoEvents()
                            End If
                        End If
                    End While
                End Using
                SetAllTelnetMults()
                TimerOn(False)

                ' A transparent panel colour lets the world-map background image show through the
                ' cells.
                Panels(0).BackColor = Color.Transparent

            Catch ex As Exception
                HandleError(ex, "", "", "")
            Finally
                ShowMultsBusy = False
            End Try
        End Sub

        ''' <summary>
        ''' Sets code -10 for each lookup-table row whose Abbreviation exactly matches a field key
        ''' and whose Key column is blank (all bands) or contains the current band as text. For
        ''' example, band 3.5 matches a Key of "1.8,3.5". Rows whose abbreviation is longer than two
        ''' characters match no field.
        ''' </summary>
        Friend Overrides Sub AddExpectedMults()
            Try
                Dim CurrentBand As Single

                CurrentBand = BandFor(Station.FocusRadio.Frequency())

                Using Reader As SQLite.SQLiteDataReader = AdminDb.LookupTable.SelectByType(Strings.Left(MultType.ToUpperInvariant(), 9), "", "")
                    While Reader.Read
                        If Trim(NullsOk(Reader.Item("Abbreviation"))).Length Then
                            If Mults.Keys.Contains(CStr(Reader.Item("Abbreviation"))) Then
                                If NullsOk(Reader.Item("Key").ToString.Trim.Length = 0 OrElse
                                           InStr(Reader.Item("Key"), CurrentBand) > 0) Then
                                    Mults.Item(CStr(Reader.Item("Abbreviation")))(0) = -10
                                End If
                            End If
                        End If
                    End While
                End Using
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Sub

        Friend Overrides Sub ShowMults(ByRef c As Contact)

        End Sub

        ''' <summary>
        ''' Overlays spot states onto the codes for every spot on the focus radio's band, with the
        ''' same filters as stn_StationSpotted. Every 150 spots on the band, ReleaseControl is
        ''' called so the interface stays responsive. The count includes spots that are filtered out
        ''' afterwards.
        ''' </summary>
        Friend Sub SetAllTelnetMults()

            Const GiveWindowTimeEvery As Integer = 150
            Dim cnt As Integer

            Dim Spots As List(Of PacketSpot) = PacketManager.AllMults
            Dim CurrentBand As Single = BandFor(Station.FocusRadio.Frequency())
            Dim MultQSOString As String
            For Each p As PacketSpot In Spots
                With p
                    ' Only spots on the band being shown count, so a needed field spotted on
                    ' another band stays uncoloured.
                    If CurrentBand = BandFor(.Freq) Then
                        cnt += 1
                        If cnt Mod GiveWindowTimeEvery = 0 Then
                            ReleaseControl("NotCW", False)
                        End If
                        If .IsDupe Then Continue For
                        If .IsBustedSpot Then Continue For
                        If .IsBusy Then Continue For
                        If .IsMyCall Then Continue For
                        If Strings.Right(.CallSign, 2) = "/B" Then Continue For
                        If .IsMult = False Then Continue For
                        If .IsWorkable = False Then Continue For
                        MultQSOString = Strings.Left(CallByName(p, MultType, CallType.Get), 2)
                        If MultQSOString IsNot Nothing AndAlso MultQSOString.Length Then
                            If Mults.Keys.Contains(MultQSOString) AndAlso
                                IsSameContestMode(.Mode()) AndAlso
                               Mults.Item(MultQSOString)(0) < 1 Then Mults.Item(MultQSOString)(0) = -1 * .MultCount
                        End If

                    End If
                End With
            Next
        End Sub

        ''' <summary>
        ''' Sizes the 18 by 18 grid to the window and repaints it. It is skipped while the form is
        ''' minimised, because the display rectangle then gives no usable size.
        ''' </summary>
        Friend Overrides Sub BuildTLPs()
            If Me.WindowState = FormWindowState.Minimized Then Exit Sub
            TimeGetTime()

            If Me.IsDisposed Then Exit Sub

            Try
                BandsAndModes.Text = ""
                ' Panels are hidden during the rebuild. Finally makes Panels(0) visible again even
                ' if layout fails.
                NetTLPRows = -1

                For Each pan As ExTableLayoutPanel In Panels
                    pan.Visible = False
                Next

                SharedCode.DoWhileSuspendLayout(Me, Sub()
                                                        Dim MultMapTop As Int32 = LegendLayoutPanel.Top + LegendLayoutPanel.Height + 5

                                                        GridMapRows = 18
                                                        GridMapColumns = 18

                                                        ' The rows share the height below the legend, with 1
                                                        ' px per row reserved for the border and at least 5
                                                        ' px per box. Example: height 400 with MultMapTop 40
                                                        ' gives floor((400-40-18)/18) = 19. Width 600 gives
                                                        ' floor((600-5-18)/18) = 32.
                                                        GridBoxHeight = Max(5, CInt(Math.Floor((Me.DisplayRectangle.Height - MultMapTop - 1 * GridMapRows) / GridMapRows)))
                                                        GridBoxWidth = Max(5, CInt(Math.Floor((Me.DisplayRectangle.Width - 5 - 1 * GridMapColumns) / GridMapColumns)))
                                                        ' The panel and the Mults keys are created only
                                                        ' once. Later resizes only change the existing row
                                                        ' and column styles.
                                                        If Panels.Count = 0 Then BuildGridFieldTLP(GridMapRows, GridMapColumns, GridBoxHeight, GridBoxWidth)

                                                        RepaintGridFieldTLP(GridMapRows, GridMapColumns, GridBoxHeight, GridBoxWidth)
                                                        ShowMults()
                                                        MultsWarning.Visible = Not Panels(0).Visible
                                                    End Sub)

                IsLoaded = True

            Catch ex As Exception
                HandleError(ex, "", "", "")
            Finally
                Panels(0).Visible = True
            End Try

        End Sub

        ''' <summary>
        ''' Turns worked codes (1) back to 0 for every cell whose Tag is a Mults key. Expected (-10)
        ''' and spotted (-1, -2) codes are left as they are, so a following ShowMults can remark
        ''' worked fields from the log.
        ''' </summary>
        Friend Sub ResetWorkedCellsToUnworked()
            ''This sub just checks for cells already worked and turns them back to unworked.
            Dim cell As Object

            If Panels Is Nothing OrElse Panels.Count = 0 Then Exit Sub
            'OK, the grid IS already set up, so we just look for worked cells.
            For Each cell In (Panels(0).Controls)
                If Mults.ContainsKey(cell.tag) Then
                    If Mults.Item(cell.tag)(0) = 1 Then Mults.Item(cell.tag)(0) = 0
                End If
            Next
        End Sub

        ''' <summary>
        ''' Loads the world map only once, since an image already on the panel is kept. A file of
        ''' 300000 bytes or less is treated as a failed download and is reported instead of loaded.
        ''' </summary>
        Private Sub SetBackgroundImage()
            Try
                With Panels(0)
                    If .BackgroundImage Is Nothing AndAlso IO.File.Exists(WorldMapFname) Then
                        Dim f As New FileInfo(WorldMapFname)
                        If f.Length > 300000 Then
                            .BackgroundImage = Image.FromFile(WorldMapFname)
                            .BackgroundImageLayout = ImageLayout.Stretch
                        Else
                            ShowMessage(WorldMapFname & " did not download correctly.  Check for working internet connection, delete the file and reopen Mult Field window.")
                        End If
                    End If
                End With
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Creates the one grid panel and one Mults key per field. Columns run A onward from the
        ''' left, and rows run from R at the top downward, so with 18 by 18 there are 324 keys, AA
        ''' to RR. Mults is cleared first, so Add cannot hit duplicate keys on a rebuild.
        ''' </summary>
        Friend Sub BuildGridFieldTLP(ByVal rows As Integer, ByVal cols As Integer, ByVal GridBoxHeight As Integer, GridBoxWidth As Integer)

            Dim r As Integer
            Dim c As Integer
            Dim RowLetter As String = ""
            Dim ColLetter As String = ""
            Dim GridMapString As String = ""

            ' Exactly one panel is kept. Panels(0) is replaced below.
            If Panels.Count <> 1 Then ReDim Preserve Panels(0)
            Mults.Clear()
            Try

                Panels(0) = New ExTableLayoutPanel
                ToolTip1.SetToolTip(Panels(0), "Right-Click for options")
                With Panels(0)
                    SetBackgroundImage()
                    .Font = MultFont
                    .AutoSize = False
                    .Top = LegendLayoutPanel.Top + LegendLayoutPanel.Height + 5
                    .Height = (GridMapRows) * (GridBoxHeight + 1) + 1
                    .Width = GridMapColumns * (GridBoxWidth + 1) + 1
                    .CellBorderStyle = TableLayoutPanelCellBorderStyle.Single
                    .Left = 5
                    .ContextMenuStrip = MultMenuStrip

                    'Start with row 0 and column zero
                    'Add the number of rows wanted
                    .ColumnCount = cols
                    .RowCount = rows
                    For r = 0 To .RowCount - 1
                        .RowStyles.Add(New RowStyle(SizeType.Absolute, GridBoxHeight))
                    Next r

                    For c = 0 To .ColumnCount - 1
                        ColLetter = Chr(c + 65) 'OK, if col = 0 then "A" which is what we want. 65 is A, but we start with 0
                        .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, GridBoxWidth))

                        For r = 0 To .RowCount - 1
                            RowLetter = Chr(82 - r) 'OK, if Row = 0 then "R" which is what I want.
                            GridMapString = ColLetter & RowLetter

                            Dim lbl As New System.Windows.Forms.Label()
                            lbl.Name = Panels(0).Name & "-Desc" & CStr(0)
                            lbl.Text = GridMapString
                            lbl.Tag = GridMapString
                            ' Each key starts at 0 (no fill) until ShowMults fills in the codes.
                            Mults.Add(lbl.Tag, New Integer() {0})

                            'put each mult in a list for color changing for whichever band we're on
                            'OK, this sets the needed color to the label color according to worked/not-needed
                            '                                       to unworked/needed
                            Mults.Item(lbl.Tag)(0) = 0

                            lbl = Nothing
                            Panels(0).Visible = True

                        Next r
                    Next c

                    .Padding = New Padding(0, 0, 0, 0)
                End With

                Me.Controls.Add(Panels(0))

                'This assignation makes the UI more responsive
                'The right-click menu is a main deal.
                'Right-click can request a deep scan of all callhistory, and you get the "Wait" 
                'cursor all the time.
                'With this softlink, we should be able to get out of that mess
                aPanel = Panels(0)
                ' aPanel is the WithEvents alias of Panels(0). TLPPaint draws the colours and
                ' labels, and TLPMouseDown turns clicks into fields.
                AddHandler aPanel.Paint, New PaintEventHandler(AddressOf TLPPaint)
                AddHandler aPanel.MouseDown, New MouseEventHandler(AddressOf TLPMouseDown)

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Paints the cell fills first and then the field names centred on top, so the text stays
        ''' readable over the coloured cells and the map.
        ''' </summary>
        Private Sub TLPPaint(sender As Object, e As PaintEventArgs) Handles aPanel.Paint
            Dim myTimer As Stopwatch = Stopwatch.StartNew
            If MultFont IsNot Nothing Then


                Static mf As Font = Nothing
                mf = MultFont
                If mf Is Nothing Then
                    mf = New Font(MultFont, FontStyle.Bold)
                End If
                Dim g As Graphics = e.Graphics
                Dim rect As New Rectangle

                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

                ' The cell pitch is the style size plus 1 px of border, the same spacing that
                ' MultForMouseClick and ColorGridFieldMults use.
                rect.Width = aPanel.ColumnStyles.Item(0).Width + 1
                rect.Height = aPanel.RowStyles.Item(0).Height + 1

                ColorGridFieldMults(g)
                For r = 0 To 17
                    For c = 0 To 17
                        rect.Y = (r * rect.Height)
                        rect.X = c * rect.Width
                        Dim GridMapString = Chr(c + 65) & Chr(82 - r)
                        g.DrawString(GridMapString, mf, Brushes.Black, rect, sf)
                    Next
                Next

                SharedCode.CYRETECDebug("ColorGridFieldMults " & SharedCode.ElapsedMicroSeconds(myTimer))
            End If
        End Sub

        ''' <summary>
        ''' Colors the mult squares based on their status
        ''' </summary>
        ''' <param name="gr">Graphics - so all cells can be changed in one shot</param>
        ''' <remarks></remarks>
        Friend Sub ColorGridFieldMults(gr As Graphics)
            Try
                ' Cell color determines if Working, etc.
                Static alphaApplied As Boolean = False
                Dim cellRect As Rectangle

                ' The four shared brushes are set to alpha 128 on the first paint, so the fills
                ' are half transparent over the background map. The static flag keeps this to a
                ' single pass.
                If Not alphaApplied Then
                    WorkedBrush.Color = Color.FromArgb(128, WorkedBrush.Color)
                    neededMultBrush.Color = Color.FromArgb(128, neededMultBrush.Color)
                    expectedMultBrush.Color = Color.FromArgb(128, expectedMultBrush.Color)
                    neededDoubleMultBrush.Color = Color.FromArgb(128, neededDoubleMultBrush.Color)
                End If
                alphaApplied = True


                cellRect = New Rectangle

                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

                cellRect.Width = aPanel.ColumnStyles.Item(0).Width + 1
                cellRect.Height = aPanel.RowStyles.Item(0).Height + 1
                For Each pair As KeyValuePair(Of String, Array) In Mults
                    cellRect.X = (Asc(Strings.Left(pair.Key, 1)) - 65) * (GridBoxWidth + 1)
                    cellRect.Y = (82 - Asc(Strings.Right(pair.Key, 1))) * (GridBoxHeight + 1)

                    'This sets the needed color to the label color according to worked/not-needing-call
                    'to unworked/needing-call
                    Select Case pair.Value(0)
                        Case 0
                        Case 1
                            gr.FillRectangle(WorkedBrush, cellRect)
                        Case -1
                            gr.FillRectangle(neededMultBrush, cellRect)
                        Case -2
                            gr.FillRectangle(neededDoubleMultBrush, cellRect)
                        Case -10
                            gr.FillRectangle(expectedMultBrush, cellRect)
                    End Select

                Next

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub


        ''' <summary>
        ''' Resizes the existing panel and its row and column styles to new box sizes without
        ''' recreating the labels or the Mults keys. The parameters hide the fields of the same
        ''' names, but BuildTLPs passes the field values.
        ''' </summary>
        Friend Sub RepaintGridFieldTLP(ByVal rows As Integer, ByVal cols As Integer, ByVal GridBoxHeight As Integer, GridBoxWidth As Integer)
            Try
                Panels(0).Hide()
                SharedCode.DoWhileSuspendLayout(Panels(0), Sub()
                                                               With Panels(0)
                                                                   .Height = (GridMapRows) * (GridBoxHeight + 1) + 1
                                                                   .Width = (GridMapColumns) * (GridBoxWidth + 1) + 1
                                                                   .ContextMenuStrip = MultMenuStrip
                                                                   For Each rs As RowStyle In Panels(0).RowStyles
                                                                       rs.Height = GridBoxHeight
                                                                   Next
                                                                   For Each cs As ColumnStyle In Panels(0).ColumnStyles
                                                                       cs.Width = GridBoxWidth
                                                                   Next

                                                                   For Each c In Panels(0).Controls
                                                                       c.font = .Font 'Probably should assign this on creation so I'm just reassigning to default
                                                                   Next
                                                               End With
                                                           End Sub)
                Panels(0).Visible = True
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Decides whether a spot's mode counts toward the current contest's mult scheme. VHF1,
        ''' QSO, Continent, State, DXCC and Count_in_list always count. VHF2 counts a spot only when
        ''' its mode family matches the focus radio's mode. Any other MultPer value returns False.
        ''' </summary>
        Friend Function IsSameContestMode(ByVal PsMode As String) As Boolean
            Dim myMode As String

            IsSameContestMode = False
            Select Case Station.CurrentContest.IsMultPer(IsMultPerType)

                Case IContest.MultPer.VHF1, IContest.MultPer.QSO
                    Return True

                Case IContest.MultPer.VHF2

                    myMode = Station.FocusRadio.Mode

                    ' Mode families for VHF2: CW matches CW or CW-R on the radio, and USB or LSB
                    ' spots match USB, LSB, FM or AM. A RTTY spot matches a radio mode containing
                    ' RTTY or AFSK, and a PSK spot matches one containing PSK or AFSK.
                    Select Case PsMode
                        Case "CW"
                            If myMode = "CW" OrElse myMode = "CW-R" Then Return True
                        Case "USB", "LSB"
                            If myMode = "USB" OrElse myMode = "LSB" OrElse myMode = "FM" OrElse myMode = "AM" Then Return True
                        Case Else 'Digital modes
                            If InStr(PsMode, "RTTY") > 0 Then
                                If InStr(myMode, "RTTY") > 0 OrElse InStr(myMode, "AFSK") > 0 Then Return True
                            End If
                            If InStr(PsMode, "PSK") > 0 Then
                                If InStr(myMode, "PSK") > 0 OrElse InStr(myMode, "AFSK") > 0 Then Return True
                            End If
                    End Select

                Case IContest.MultPer.Continent,
                 IContest.MultPer.State,
                 IContest.MultPer.DXCC,
                 IContest.MultPer.Count_in_list
                    Return True

            End Select
        End Function

        ''' <summary>
        ''' Writes MultVal into arr(0) under the same mode families as IsSameContestMode. Here
        ''' MultPer values not listed also write the value, and under VHF2 a mode that does not
        ''' match leaves arr(0) unchanged.
        ''' </summary>
        Public Sub SetMult(ByVal arr() As Integer, ByVal Contact_Mode As String, ByVal MultVal As Integer)
            Select Case Station.CurrentContest.IsMultPer(IsMultPerType)
                Case IContest.MultPer.VHF1, IContest.MultPer.QSO, IContest.MultPer.Count_in_list
                    arr(0) = MultVal
                Case IContest.MultPer.VHF2
                    Select Case Contact_Mode
                        Case "CW"
                            If Station.FocusRadio.Mode = "CW" OrElse _
                            Station.FocusRadio.Mode = "CW-R" Then arr(0) = MultVal
                        Case "USB", "LSB"
                            If Station.FocusRadio.Mode = "USB" OrElse
                            Station.FocusRadio.Mode = "LSB" OrElse
                            Station.FocusRadio.Mode = "FM" OrElse
                            Station.FocusRadio.Mode = "AM" Then arr(0) = MultVal
                        Case Else 'Digital modes
                            If InStr(Contact_Mode, "RTTY") > 0 Then
                                If InStr(Station.FocusRadio.Mode, "RTTY") > 0 OrElse InStr(Station.FocusRadio.Mode, "AFSK") > 0 Then
                                    arr(0) = MultVal
                                End If
                            End If
                            If InStr(Contact_Mode, "PSK") > 0 Then
                                If InStr(Station.FocusRadio.Mode, "PSK") > 0 OrElse InStr(Station.FocusRadio.Mode, "AFSK") > 0 Then
                                    arr(0) = MultVal
                                End If
                            End If
                    End Select
                Case Else 'All else.  For example, Multpers of Continent, State, DXCC, or inList.
                    arr(0) = MultVal
            End Select

        End Sub

        ''' <summary>
        ''' Compares bands, not exact frequencies, so any contact on the band shown affects the map.
        ''' </summary>
        Private Function IsCurrentBand(ContactFreq As Double) As Boolean
            Return (BandFor(ContactFreq) = BandFor(Station.FocusRadio.Frequency()))

        End Function

        ''' <summary>
        ''' Redraws only when the band changes, after the form has loaded. lastFreq persists between
        ''' calls and includes the transverter offset, so tuning within a band does no work.
        ''' </summary>
        Private Sub Radio_RadioInterrupt() Handles Radio.RadioInterrupt
            Static lastFreq As Double = 0.0
            Dim freq As Double = Station.FocusRadio.Frequency() +
                            Station.FocusRadio.TrvrOffset

            Radio = Station.FocusRadio
            If BandFor(freq) <> BandFor(lastFreq) And IsLoaded Then
                lastFreq = freq
                ShowMults()
                BuildTLPs()
                ShowCaption()
            End If
        End Sub

        ''' <summary>
        ''' WithEvents is what lets the Handles clause on Radio_RadioInterrupt receive events from
        ''' whichever radio was last assigned.
        ''' </summary>
        Private WithEvents Radio As RadioInterface

    End Class

End Namespace
